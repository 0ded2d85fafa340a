' Handles the main form's toolbar actions that start a package tree and attach validated text
' files to it. There are three trees: portfolios (ArbolXML), real estate (ArbolIM) and custodial
' auxiliary (ArbolAuxiliarCustodia). Each create routine checks the form's selections, clears the
' tree after confirmation, and adds a root keyed "idPadre". The include routines look up that root
' to hang file nodes under, so a package must be created before any file is included. Shared
' counters (numHijos, numHijosAuxiliarCustodia) make child keys unique, and the project
' periodicity, reset to 0 on a new package, makes later files match the first one.
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports NORREVAN.Ingresadores.ValidacionesAC
Partial Friend Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "   Funciones del Menú de Barra de Herramientas"
    ''' <summary>
    ''' Returns False when the package check fails. Otherwise it looks in tablaFechasCorte for an
    ''' entry with the same package code and cut-off date. Finding none does not block the action:
    ''' the user decides, and answering Yes keeps the result True.
    ''' </summary>
    Private Function ChequearFechasAuxiliarCustodia(ByRef tipoInfo As String) As Boolean
        Dim i As Short
        Dim coPaquete As Short
        Dim existe As Boolean
        If ChequearPaqueteAuxiliarCustodia() Then
            ' The package code is the text before the first ":" of the combo, so "12:Name" gives
            ' 12. CShort raises an error if that part is not numeric.
            coPaquete = CShort(Split(PaqueteAuxiliarCustodiaCmbo.Text, ":")(0))
            ChequearFechasAuxiliarCustodia = True
            existe = False
            If UBound(tablaFechasCorte) > 0 Then
                For i = 0 To (UBound(tablaFechasCorte) - 1)
                    ' Empty slots in the table are skipped, so a sparsely filled array does not
                    ' raise a null reference error.
                    If Not tablaFechasCorte(i) Is Nothing Then
                        If coPaquete = tablaFechasCorte(i).CoPaquete Then
                            ' Dates are compared as dd/MM/yyyy strings, so the time of day on
                            ' either value is ignored and only the calendar day has to match.
                            If tablaFechasCorte(i).FeCorte.ToString("dd/MM/yyyy") = DTPFechaAuxiliarCustodia.Value.ToString("dd/MM/yyyy") Then
                                existe = True
                            End If
                        End If
                    End If
                Next
            End If
            ' existe stays False unless some entry matched both the package and the day.
            If Not existe Then
                If MsgBox("La fecha que ha especificado no es una fecha de corte regular. ¿Desea continuar?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                    ChequearFechasAuxiliarCustodia = True
                Else
                    ChequearFechasAuxiliarCustodia = False
                End If
            End If
        Else
            ChequearFechasAuxiliarCustodia = False
        End If
    End Function

    ''' <summary>
    ''' The checks run in order: package, then period, then year. The first empty combo shows its
    ''' own warning and returns False, and True is returned only when all three have text.
    ''' </summary>
    Private Function ChequearPaqueteDoc() As Boolean
        ChequearPaqueteDoc = False
        If PaqueteDocCmbo.Text = "" Then
            MsgBox("Debe escoger un paquete de Información Documental.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If
        If PeriodoDocCmbo.Text = "" Then
            MsgBox("Debe escoger un Periodo de envío.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If
        If AnoDocCmbo.Text = "" Then
            MsgBox("Debe escoger el Año al que corresponde la información.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If
        ChequearPaqueteDoc = True
    End Function

    ''' <summary>
    ''' Same three-step check as the documental package, applied to the real-estate combos, with the
    ''' first missing field reported and False returned.
    ''' </summary>
    Private Function ChequearPaqueteIM() As Boolean
        ChequearPaqueteIM = False
        If PaqueteIMCmbo.Text = "" Then
            MsgBox("Debe escoger un paquete de Información Inmobiliaria.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If
        If PeriodoIMCmbo.Text = "" Then
            MsgBox("Debe escoger un Periodo de envío.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If
        If AnoIMCmbo.Text = "" Then
            MsgBox("Debe escoger el Año al que corresponde la información.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If
        ChequearPaqueteIM = True
    End Function

    ''' <summary>
    ''' Starts a new portfolio package once ChequearFechas("IC") passes. If the tree already has
    ''' nodes, the user must answer OK, because Clear discards them; Cancel leaves the tree and all
    ''' settings untouched. Both branches then run the same steps.
    ''' </summary>
    Private Sub iCrearPaquete()
        If ChequearFechas("IC") Then
            If ArbolXML.Nodes.Count >= 1 Then
                If MsgBox("¿Desea eliminar el paquete que estaba editando?", MsgBoxStyle.OkCancel, "Nuevo Paquete") = MsgBoxResult.Ok Then
                    ' The portfolio date is stored before the root label is built, because the
                    ' label reads it back from ControlAdminXML.
                    ControlAdminXML.FechaDeCartera = FechaCartera.Value
                    ArbolXML.Nodes.Clear()
                    ' The new project takes the periodicity of its first file.
                    ControlCarterasFondos.CoPeriodicidadProyecto = 0
                    ' The "idPadre" key is what iIncluirArchivo searches for when it attaches a
                    ' file node, so it must not change.
                    ArbolXML.Nodes.Add("idPadre", "Carteras de " & ControlAdminXML.CoParticipante & " para la fecha " & ControlAdminXML.FechaDeCartera.ToString("dd/MM/yyyy"), icoPaquete, icoPaquete)
                    ArbolXML.Nodes("idPadre").Expand()
                    ArbolXML.SelectedNode = ArbolXML.Nodes("idPadre")
                    ' Restarts the counter that numbers child-node keys for the included files.
                    Me.numHijos = 1
                    ' Locking the date keeps every file in the package tied to the date shown in
                    ' the root label.
                    FechaCartera.Enabled = False
                    TBPrincipal.Items(1).Enabled = False
                End If
            Else
                ControlAdminXML.FechaDeCartera = FechaCartera.Value
                ArbolXML.Nodes.Clear()
                ControlCarterasFondos.CoPeriodicidadProyecto = 0
                ArbolXML.Nodes.Add("idPadre", "Carteras de " & ControlAdminXML.CoParticipante & " para la fecha " & ControlAdminXML.FechaDeCartera.ToString("dd/MM/yyyy"), icoPaquete, icoPaquete)
                ArbolXML.Nodes("idPadre").Expand()
                ArbolXML.SelectedNode = ArbolXML.Nodes("idPadre")
                Me.numHijos = 1
                FechaCartera.Enabled = False
                TBPrincipal.Items(1).Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a real-estate package after ChequearPaqueteIM passes, with the same
    ''' confirm-before-clear rule as the portfolio package. It also stores the package's
    ''' periodicity, the period number and the year in ControlCarterasInmobiliarias.
    ''' </summary>
    Private Sub iCrearPaqueteIM()
        Dim idpaquete As Int16
        If ChequearPaqueteIM() Then
            If ArbolIM.Nodes.Count >= 1 Then
                If MsgBox("¿Desea eliminar el paquete que estaba editando?", MsgBoxStyle.OkCancel, "Nuevo Paquete") = MsgBoxResult.Ok Then
                    ArbolIM.Nodes.Clear()
                    ' The label takes the text after the first ":" of the period combo. For "2:
                    ' Segundo" it reads "...para el periodo Segundo del ..."; a period text
                    ' without ":" makes Split(...)(1) raise an index error.
                    ArbolIM.Nodes.Add("idPadre", "Información Inmobiliaria de " & ControlAdminXML.CoParticipante & " para el periodo" & Split(PeriodoIMCmbo.Text, ":")(1) & " del " & AnoIMCmbo.Text, icoPaquete, icoPaquete)
                    ArbolIM.Nodes("idPadre").Expand()
                    ArbolIM.SelectedNode = ArbolIM.Nodes("idPadre")
                    Me.numHijos = 1
                    PeriodoIMCmbo.Enabled = False
                    AnoIMCmbo.Enabled = False

                    ' The package id is the part before ":", converted implicitly to Int16.
                    idpaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                    ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = ControlAdminXML.getPeriodicidadXPaqueteIM(idpaquete)
                    ' The period number is the part before ":" of the period combo, so "2:
                    ' Segundo" stores 2.
                    ControlCarterasInmobiliarias.NuPeriodoProyectoIM = CShort(Split(PeriodoIMCmbo.Text, ":")(0))
                    ControlCarterasInmobiliarias.NuAnoProyectoIM = AnoIMCmbo.Text
                    TBPrincipal.Items(1).Enabled = False
                End If
            Else
                ArbolIM.Nodes.Clear()
                ArbolIM.Nodes.Add("idPadre", "Información Inmobiliaria de " & ControlAdminXML.CoParticipante & " para el periodo" & Split(PeriodoIMCmbo.Text, ":")(1) & " del " & AnoIMCmbo.Text, icoPaquete, icoPaquete)
                ArbolIM.Nodes("idPadre").Expand()
                ArbolIM.SelectedNode = ArbolIM.Nodes("idPadre")
                Me.numHijos = 1
                PeriodoIMCmbo.Enabled = False
                AnoIMCmbo.Enabled = False

                idpaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = ControlAdminXML.getPeriodicidadXPaqueteIM(idpaquete)
                ControlCarterasInmobiliarias.NuPeriodoProyectoIM = CShort(Split(PeriodoIMCmbo.Text, ":")(0))
                ControlCarterasInmobiliarias.NuAnoProyectoIM = AnoIMCmbo.Text
                TBPrincipal.Items(1).Enabled = False
            End If
            ' Runs whenever the checks passed, after either branch, so the package choice is
            ' locked from then on.
            PaqueteIMCmbo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any runtime error jumps to the label at the end, which shows it. Nodes added before the
    ''' error stay in the tree.
    ''' </summary>
    Private Sub iIncluirArchivo()
        On Error GoTo Err_iIncluirArchivo
        Dim numLineas As Int16
        Dim periodicidad As Int16
        Dim paquete As Int16
        Dim rolDelRegulado As Int16
        Dim coRegulado As String
        Dim coIdNodoRegulado As String
        Dim existe As Boolean

        ' existe starts True and is set False only by a periodicity mismatch, which then skips the
        ' rest of the inclusion.
        existe = True

        ' The nested checks require, in order: a created package, a source file, a package, a
        ' regulated entity, a value at risk, and a capital requirement for a Puesto or SAFI. Each
        ' failure shows the matching message in the Else branches below.
        If ArbolXML.Nodes.Count > 0 Then
            If ArchOrigenTxt.Text <> "" Then
                If PaqueteCmbo.Text <> "" Then
                    If ReguladoCmbo.Text <> "" Then
                        If Trim(txtValorRiesgo.Text) <> "" Then

                            ' The code is the trimmed text before the first ":". With no ":" InStr
                            ' returns 0 and Mid gets length -1, which raises an error handled at
                            ' the end.
                            coRegulado = Trim(Mid(ReguladoCmbo.Text, 1, InStr(ReguladoCmbo.Text, ":") - 1))
                            rolDelRegulado = ControlAdminXML.getRolRegulado(coRegulado)
                            ' Roles other than Puesto and SAFI always pass. Puesto and SAFI pass
                            ' only when the capital requirement has non-blank text.
                            If (rolDelRegulado <> RolRegulado.Puesto And rolDelRegulado <> RolRegulado.SAFI) Or ((rolDelRegulado = RolRegulado.Puesto Or rolDelRegulado = RolRegulado.SAFI) And Trim(txtReqCapital.Text) <> "") Then
                                paquete = Split(PaqueteCmbo.Text, ":")(0)
                                periodicidad = ControlAdminXML.getPeriodicidadXPaqueteCartera(paquete)
                                ' A project periodicity of 0 means no file has fixed it yet, so
                                ' any package is accepted. For example, project 1 with a package
                                ' of periodicity 2 is rejected.
                                If ControlCarterasFondos.CoPeriodicidadProyecto > 0 Then
                                    If ControlCarterasFondos.CoPeriodicidadProyecto <> periodicidad Then
                                        MsgBox("El paquete que desea agregar posee periodicidad diferente a los paquetes incluidos en el proyecto." & vbCrLf & "Por favor, seleccione otro paquete.")
                                        existe = False
                                    End If
                                End If

                                If existe Then
                                    If ControlAdminXML.RolEntregaPaquete(rolDelRegulado, paquete) Then
                                        ' The file is validated against the package's portfolio
                                        ' date. numLineas is shown in a child label afterwards.
                                        If ControlCarterasFondos.ValidarArchivo(ArchOrigenTxt.Text, ControlAdminXML.FechaDeCartera, numLineas, Nothing) Then
                                            ' The key joins package and regulated code, for
                                            ' example "idPaquete_5_ABC", so each regulated entity
                                            ' appears once per package.
                                            coIdNodoRegulado = "idPaquete_" & paquete & "_" & coRegulado
                                            ' Find with True searches every level of the tree, not
                                            ' just the root's direct children.
                                            If ArbolXML.Nodes.Find(coIdNodoRegulado, True).Length > 0 Then
                                                MsgBox("Ya existe un nodo para el regulado seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                                            Else
                                                'asigno la periodicidad al proyecto
                                                If ArbolXML.Nodes.Count = 1 Then
                                                    paquete = Split(PaqueteCmbo.Text, ":")(0)
                                                    ' Fixing the periodicity here is what makes the
                                                    ' check above reject later files with a different
                                                    ' periodicity.
                                                    ControlCarterasFondos.CoPeriodicidadProyecto = ControlAdminXML.getPeriodicidadXPaqueteCartera(paquete)
                                                End If

                                                'Creo un nodo para el archivo
                                                ArbolXML.Nodes.Find("idPadre", True)(0).Nodes.Add(coIdNodoRegulado, ReguladoCmbo.Text, icoFolderFull, icoFolderOpen)

                                                'creo nodos hijo
                                                ArbolXML.Nodes.Find(coIdNodoRegulado, True)(0).Nodes.Add("idInfo" & numHijos & "Path", "Ubicación: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
                                                ' numHijos in each key keeps children of different
                                                ' files distinct, for example "idInfo1Lineas" and
                                                ' "idInfo2Lineas".
                                                ArbolXML.Nodes.Find(coIdNodoRegulado, True)(0).Nodes.Add("idInfo" & numHijos & "Lineas", "Cantidad de Operaciones presentes en el archivo: " & numLineas, icoFile, icoFileWritten)
                                                ArbolXML.Nodes.Find(coIdNodoRegulado, True)(0).Nodes.Add("idInfo" & numHijos & "Paq", "Paquete de información código " & PaqueteCmbo.Text, icoFile, icoFileWritten)
                                                ArbolXML.Nodes.Find(coIdNodoRegulado, True)(0).Nodes.Add("idInfo" & numHijos & "VerAbs", "Valor en Riesgo: " & txtValorRiesgo.Text, icoFile, icoFileWritten)
                                                ' Adds the capital child only for the roles that
                                                ' were required to enter it.
                                                If rolDelRegulado = RolRegulado.Puesto Or rolDelRegulado = RolRegulado.SAFI Then
                                                    ArbolXML.Nodes.Find(coIdNodoRegulado, True)(0).Nodes.Add("idInfo" & numHijos & "ReqCap", "Requerimiento de Capital: " & txtReqCapital.Text, icoFile, icoFileWritten)
                                                End If
                                                ' Incremented only after all children exist, so the
                                                ' next file gets the next number.
                                                numHijos = numHijos + 1

                                                'Reinicia los valores de Versión Absoluta y Requerimiento de Capital
                                                txtValorRiesgo.Text = ""
                                                ' Both fields are cleared, so the next file cannot
                                                ' reuse this file's figures by accident.
                                                txtReqCapital.Text = ""
                                                ArbolXML.ExpandAll()
                                            End If
                                        Else
                                            ' A failed validation adds nothing to the tree; the
                                            ' log written by the validator is shown instead.
                                            MostrarBitacora("\ConvertidorTXT.log")
                                        End If
                                    Else
                                        MsgBox("El regulado seleccionado (" & Trim(coRegulado) & ")" & " no está destinado a entregar el paquete seleccionado (" & paquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
                                    End If
                                End If
                            Else
                                MsgBox("Todo Puesto o SAFI debe ingresar el Requerimiento de Capital de la cartera.", MsgBoxStyle.Exclamation, "Advertencia")

                            End If
                        Else
                            MsgBox("Debe ingresar el Valor en Riesgo de la cartera.", MsgBoxStyle.Exclamation, "Advertencia")
                        End If
                    Else
                        MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la cartera.", MsgBoxStyle.Exclamation, "Advertencia")
                    End If

                Else
                    MsgBox("Debe escoger un paquete de información.", MsgBoxStyle.Exclamation, "Advertencia")
                End If
            Else
                MsgBox("Debe seleccionar un archivo de texto de Carteras.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        Else
            MsgBox("Debe crear un paquete antes de incluir archivos de carteras.", MsgBoxStyle.Exclamation, "Advertencia")
        End If

        ' Keeps the normal path from running into the error handler below.
        Exit Sub

Err_iIncluirArchivo:
        ' Shows the runtime error text. Nodes already added stay in the tree.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Atención")
    End Sub

    ''' <summary>
    ''' Only a Puesto or a SAFI reports a capital requirement with its portfolio, so the field is
    ''' open for them alone.
    ''' </summary>
    Private Sub ReguladoCmbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ReguladoCmbo.SelectedIndexChanged
        ' SelectedIndex is -1 when the combo is cleared. Exiting here avoids parsing empty text,
        ' which would give Mid a negative length.
        If ReguladoCmbo.SelectedIndex < 0 Then Exit Sub
        ' The code is taken the same way as in iIncluirArchivo: the trimmed text before the first
        ' ":".
        Dim rolDelRegulado As Int16 = ControlAdminXML.getRolRegulado(Trim(Mid(ReguladoCmbo.Text, 1, InStr(ReguladoCmbo.Text, ":") - 1)))
        txtReqCapital.Enabled = (rolDelRegulado = RolRegulado.Puesto Or rolDelRegulado = RolRegulado.SAFI)
        ' Clearing the field when it is disabled keeps a stale value from a previous Puesto or
        ' SAFI from being carried over.
        If Not txtReqCapital.Enabled Then txtReqCapital.Text = ""
    End Sub

    ''' <summary>
    ''' Checks the selections, validates the file with a progress bar, then checks periodicity, role
    ''' and duplicates before adding three child nodes. An IOException and any other exception each
    ''' end in their own message box.
    ''' </summary>
    Private Sub iIncluirArchivoAuxiliarCustodia()
        Dim numLineas As Long
        Dim periodicidad As Int16
        Dim paquete As Int16
        Dim rolDelRegulado As Int16
        Dim coRegulado As String = String.Empty

        Dim puedeIncluirAC As Boolean
        Dim coFechaInvalida As String = String.Empty

        Try
            puedeIncluirAC = True


            ' The selection checks happen before validation, so a missing choice never starts
            ' reading the file.
            If Me.ReguladoAuxiliarCustodiaCmbo.Text = "" Then
                MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un archivo de Auxiliar de Custodia.", MsgBoxStyle.Exclamation, "Advertencia")
                Exit Sub
            End If

            If Me.ArchOrigenTxt.Text = "" Then
                MsgBox("Debe escoger un archivo de Auxiliar de Custodia para remitir.", MsgBoxStyle.Exclamation, "Advertencia")
                Exit Sub
            End If


            ProgressBarAC.Minimum = 0
            ProgressBarAC.Value = 0

            ' The file is read here, before the tree is checked for a package. numLineas and
            ' coFechaInvalida are passed along with the progress bar.
            If ControlAuxiliarCustodia.ValidarAuxiliarCustodia(ArchOrigenTxt.Text, DTPFechaAuxiliarCustodia.Value, coFechaInvalida, numLineas, Nothing, ProgressBarAC) Then

                If Me.ArbolAuxiliarCustodia.Nodes.Count <= 0 Then
                    MsgBox("Debe crear un paquete antes de adjuntar archivos de Auxiliar de Custodia.", MsgBoxStyle.Exclamation, "Advertencia")
                Else

                    coRegulado = Trim(Mid(ReguladoAuxiliarCustodiaCmbo.Text, 1, InStr(ReguladoAuxiliarCustodiaCmbo.Text, ":") - 1))
                    rolDelRegulado = ControlAdminXML.getRolRegulado(coRegulado)

                    ' The package id is the part before ":", converted implicitly to Int16.
                    paquete = Split(PaqueteAuxiliarCustodiaCmbo.Text, ":")(0)
                    periodicidad = ControlAdminXML.getPeriodicidadXPaqueteAuxiliarCustodia(paquete)

                    ' Unlike the portfolio check, there is no exemption for 0. The package's
                    ' periodicity must equal the project value exactly.
                    If ControlAuxiliarCustodia.CoPeriodicidadProyectoAuxiliarCustodia <> periodicidad Then
                        MsgBox("No se puede agregar el paquete pues posee periodicidad diferente a los paquetes ya incluidos en el proyecto.")
                        puedeIncluirAC = False
                    End If

                    If puedeIncluirAC Then
                        If ControlAdminXML.RolEntregaPaquete(rolDelRegulado, paquete) Then
                            ' Uses the same package-plus-code key scheme as the portfolio tree,
                            ' but in its own tree, so the two never collide.
                            If ArbolAuxiliarCustodia.Nodes.Find("idPaquete_" & paquete & "_" & coRegulado, True).Length > 0 Then
                                MsgBox("Ya existe un nodo para el Participante/Producto seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                            Else
                                'Creo un nodo para el archivo
                                ArbolAuxiliarCustodia.Nodes.Find("idPadre", True)(0).Nodes.Add("idPaquete_" & paquete & "_" & coRegulado, ReguladoAuxiliarCustodiaCmbo.Text, icoFolderFull, icoFolderOpen)

                                'creo nodos hijo
                                ArbolAuxiliarCustodia.Nodes.Find("idPaquete_" & paquete & "_" & coRegulado, True)(0).Nodes.Add("idInfo" & numHijosAuxiliarCustodia & "Paq", "Paquete de información código " & PaqueteAuxiliarCustodiaCmbo.Text, icoFile, icoFileWritten)
                                ' numHijosAuxiliarCustodia is separate from numHijos, so custodial
                                ' child keys are numbered independently of portfolio keys.
                                ArbolAuxiliarCustodia.Nodes.Find("idPaquete_" & paquete & "_" & coRegulado, True)(0).Nodes.Add("idInfo" & numHijosAuxiliarCustodia & "Lineas", "Cantidad de Operaciones presentes en el archivo: " & numLineas, icoFile, icoFileWritten)
                                ArbolAuxiliarCustodia.Nodes.Find("idPaquete_" & paquete & "_" & coRegulado, True)(0).Nodes.Add("idInfo" & numHijosAuxiliarCustodia & "Path", "Ubicación: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
                                ' Incremented after the three children are added, so the next file
                                ' gets fresh keys.
                                numHijosAuxiliarCustodia = numHijosAuxiliarCustodia + 1
                                ArbolAuxiliarCustodia.ExpandAll()

                                MessageBox.Show("Se incluyó el archivo al paquete.", "Revisión finalizada.")
                                ProgressBarAC.Minimum = 0
                                ProgressBarAC.Value = 0

                            End If
                        Else
                            MsgBox("El Participante/Producto seleccionado (" & Trim(coRegulado) & ")" & " no está destinado a entregar el paquete seleccionado (" & paquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
                        End If
                    End If
                End If
            Else
                ' Se ha producido un error en la validación.
                MostrarBitacora("\ConvertidorTXT.log")
                ' After a failed validation the log is shown first, then the user is told a report
                ' was produced.
                MessageBox.Show("Revisión finalizada, se ha generado un informe de la validación.")

            End If
            ' The progress bar is reset after any outcome of validation, so the next run starts
            ' from zero.
            ProgressBarAC.Minimum = 0
            ProgressBarAC.Value = 0

        Catch ioex As IO.IOException
            ' A file locked by another program raises an IOException, which gets its own message
            ' before the general handler below.
            MessageBox.Show("Archivo está siendo utilizado por otro programa. Debe cerrarlo para proceder con la validación.")
            Exit Sub
        Catch ex As Exception
            MessageBox.Show("Hubo un error no identificado. Favor contactar a la Mesa de Ayuda.")
            Exit Sub
        End Try

    End Sub


#End Region


End Class
