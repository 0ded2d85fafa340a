' Reads the installed .NET Framework 4.5+ version from the registry and confirms that a chosen
' date is a known cut-off date for the selected package; it also declares the WithEvents control
' fields for the ROII and IE sections. Get45PlusFromRegistry reads the Release number and passes
' it to CheckFor45PlusVersion, which turns it into a version label. ChequearFechas and
' ChequearFechasPA each run their package check first. They then search the shared
' tablaFechasCorte array for an entry with the same package code and date, and ask the user
' whether to go on if none matches.
Imports Microsoft.Win32

Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls for the ROII section; WithEvents lets Handles clauses bind to their events.
    ''' </summary>
    Public WithEvents ROII_toolstrip As System.Windows.Forms.ToolStrip
    Public WithEvents ROII_crearPaquete As System.Windows.Forms.ToolStripButton
    Public WithEvents ROII_borrarPaquete As System.Windows.Forms.ToolStripButton
    Public WithEvents ROII_validarPaquete As System.Windows.Forms.ToolStripButton
    Public WithEvents ROII_incluirArchivo As System.Windows.Forms.ToolStripButton
    Public WithEvents ROII_excluirArchivo As System.Windows.Forms.ToolStripButton
    Public WithEvents ROII_generarXML As System.Windows.Forms.ToolStripButton
    Public WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents ROII_rolIntermediarioCmbo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents ROII_reguladoCmbo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents ROII_paqueteCmbo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents ArbolROII As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Controls for the IE section: the TBInversiones toolbar with its buttons,
    ''' year/product/period/package combos and a tree.
    ''' </summary>
    Public WithEvents TBInversiones As System.Windows.Forms.ToolStrip
    Public WithEvents _TBInversiones_Button1 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBInversiones_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBInversiones_Button3 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBInversiones_Button4 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBInversiones_Button5 As System.Windows.Forms.ToolStripButton
    Public WithEvents _TBInversiones_Button6 As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Public WithEvents AnoIECombo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Public WithEvents ProductosIECombo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Public WithEvents PeriodoIECombo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Public WithEvents PaqueteIECombo As System.Windows.Forms.ComboBox
    Public WithEvents ArbolIE As System.Windows.Forms.TreeView

    ''' <summary>
    ''' Returns a version label, or String.Empty when the v4\Full key or its Release value is
    ''' absent.
    ''' </summary>
    Public Function Get45PlusFromRegistry() As String
        Const subkey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\"

        ' Registry32 makes the lookup use the 32-bit view of HKLM even on a 64-bit system;
        ' OpenSubKey yields Nothing for a missing key, which the check below handles.
        Using ndpKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry32).OpenSubKey(subkey)
            'Si el encabezado existe
            If ndpKey IsNot Nothing Then
                'Si el valor existe
                If Not (ndpKey.GetValue("Release")) Is Nothing Then
                    ' CInt converts the stored Release value to an integer before it is matched
                    ' against the thresholds.
                    Return CheckFor45PlusVersion(CInt(ndpKey.GetValue("Release")))
                End If
            End If
        End Using
        ' An empty result means no v4 Full install was found.
        Return String.Empty
    End Function

    Private Function CheckFor45PlusVersion(ByVal releaseKey As Integer) As String
        ' Thresholds are tested from highest to lowest, so the first match is the newest version
        ' reached. For example, 461808 fails 528040 but passes 461808, giving "4.7.2".
        If (releaseKey >= 528040) Then
            Return "4.8 o superior"
        ElseIf (releaseKey >= 461808) Then
            Return "4.7.2"
        ElseIf (releaseKey >= 461308) Then
            Return "4.7.1"
        ElseIf (releaseKey >= 460798) Then
            Return "4.7"
        ElseIf (releaseKey >= 394802) Then
            Return "4.6.2"
        ElseIf (releaseKey >= 394254) Then
            Return "4.6.1"
        ElseIf (releaseKey >= 393295) Then
            Return "4.6"
        ElseIf (releaseKey >= 379893) Then
            Return "4.5.2"
        ElseIf (releaseKey >= 378675) Then
            Return "4.5.1"
        ElseIf (releaseKey >= 378389) Then
            Return "4.5"
        End If

        ' This line should never execute. A non-null release key should mean
        ' that 4.5 or later is installed.
        Return "No 4.5 o superior"
    End Function

    ''' <summary>
    ''' Returns False without prompting when ChequearPaqueteIC fails; otherwise True if a matching
    ''' cut-off exists or the user answers Yes to the warning.
    ''' </summary>
    Private Function ChequearFechas(ByRef tipoInfo As String) As Boolean
        Dim paquete As Int16
        Dim res As Boolean
        res = False
        Dim existeFecha As Boolean
        Dim i As Int16
        If ChequearPaqueteIC() Then
            ' The package code is the text before the first ":" in the combo; for "3:Nombre", "3"
            ' is converted to 3.
            paquete = Split(PaqueteCmbo.Text, ":")(0)
            res = True
            existeFecha = False
            ' With UBound 0 or less the scan is skipped, existeFecha stays False, and the user is
            ' always prompted; otherwise slots 0 through UBound-1 are searched and empty slots are
            ' skipped.
            If UBound(tablaFechasCorte) > 0 Then
                For i = 0 To UBound(tablaFechasCorte) - 1
                    If tablaFechasCorte(i) IsNot Nothing Then
                        If paquete = tablaFechasCorte(i).CoPaquete Then
                            ' Comparing dd/MM/yyyy strings ignores the time of day, so 15/03/2024
                            ' 10:30 matches a cut-off stored as 15/03/2024 00:00.
                            If tablaFechasCorte(i).FeCorte.ToString("dd/MM/yyyy") = FechaCartera.Value.ToString("dd/MM/yyyy") Then
                                existeFecha = True
                            End If
                        End If
                    End If
                Next
            End If
            ' No early exit on a match: the whole table is scanned, and only a miss reaches the
            ' Yes/No prompt.
            If Not existeFecha Then
                If MsgBox("La fecha que ha especificado no es una fecha de corte regular. ¿Desea continuar?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                    res = True
                Else
                    res = False
                End If
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Same check as ChequearFechas, but it takes the package from PaquetePACmbo, the date from
    ''' DTPFechaPA, and gates on ChequearPaquetePA.
    ''' </summary>
    Private Function ChequearFechasPA(ByRef tipoInfo As String) As Boolean
        Dim paquete As Int16
        Dim res As Boolean
        If ChequearPaquetePA() Then
            paquete = Split(PaquetePACmbo.Text, ":")(0)
            res = True
            Dim existeFecha As Boolean = False
            Dim i As Int16
            If UBound(tablaFechasCorte) > 0 Then
                For i = 0 To UBound(tablaFechasCorte) - 1
                    If tablaFechasCorte(i) IsNot Nothing Then
                        If paquete = tablaFechasCorte(i).CoPaquete Then
                            If tablaFechasCorte(i).FeCorte.ToString("dd/MM/yyyy") = DTPFechaPA.Value.ToString("dd/MM/yyyy") Then
                                existeFecha = True
                            End If
                        End If
                    End If
                Next
            End If

            If Not existeFecha Then
                If MsgBox("La fecha que ha especificado no es una fecha de corte regular. ¿Desea continuar?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                    res = True
                Else
                    res = False
                End If
            End If
        Else
            ' A failed package check returns False without looking at dates or prompting.
            res = False
        End If
        Return res

    End Function


End Class
