' Message dialog whose OK button only closes the form.
Option Strict Off
Option Explicit On
Friend Class frmMensajes
	Inherits System.Windows.Forms.Form
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
		
		Me.Close()
		
	End Sub
End Class
