Option Strict Off
Option Explicit On
Friend Class frmAbout
	Inherits System.Windows.Forms.Form

	Private Sub BtnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnOk.Click
		Me.Close()
	End Sub

	''' <summary>
	''' The labels are filled on each load, so they show the participant and configuration date
	''' current when the form opens.
	''' </summary>
	Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		LblPrograma.Text = My.Application.Info.ProductName
		' Version.ToString shows all four parts of the version.
		LblVersion.Text = "Versión " & My.Application.Info.Version.ToString
		LblParticipante.Text = "Entidad: " & DeParticipante
		LblFechaActualiz.Text = "Última actualización del arch. de configuración: " & FechaConfiguracion.ToString("dd-MM-yyyy")
	End Sub
End Class
