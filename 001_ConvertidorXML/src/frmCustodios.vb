' Shows the configuration date and lists each custodian code with its uppercased description from
' the shared tablaCustodios array, stopping at the first empty slot; OK closes the dialog.
Option Strict Off
Option Explicit On
Friend Class frmCustodios
	Inherits System.Windows.Forms.Form
	
	Private Sub BtnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnOk.Click
		Me.Close()
	End Sub
	
	
	Private Sub frmCustodios_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim I As Short
		
		Dim Espacio As String
		
		LblFechaActualiz.Text = FechaConfiguracion.ToString("dd-MM-yyyy")
		
		I = 0
		Do While Not tablaCustodios(I) Is Nothing
			
			' Codes longer than seven characters get one tab, shorter ones two, so descriptions
			' line up.
			If Len(tablaCustodios(I).CoCustodio) > 7 Then
				Espacio = vbTab
			Else
				Espacio = vbTab & vbTab
			End If

            LstCustodios.Items.Add((tablaCustodios(I).CoCustodio & Espacio & UCase(tablaCustodios(I).DeCustodio)))
			I = I + 1
		Loop
		
	End Sub
End Class
