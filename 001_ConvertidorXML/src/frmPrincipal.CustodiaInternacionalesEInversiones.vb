' Drives three tabs of the main form (Auxiliar de Custodia, Operaciones Internacionales and
' Inversiones de Empresas), each following the same path: create a package, include files as nodes
' of a TreeView, then generate an XML file in the destination folder and show a log through
' ControlBitacora. The tree is the package's state: a root keyed "idPadre", one child per
' participant keyed "idPaquete_<package>_<participant>", and info nodes under it whose texts
' (path, line count, package, capital requirement) are read back when the XML is built. Controller
' objects (ControlAuxiliarCustodia, cntrlOperInter, ControlInversionesEmpresas) carry the package
' settings between the create, include and generate steps, and the shared counter numHijos numbers
' the info-node keys. A package must exist before files can be included, and generation refuses a
' tree with no participant child.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports NORREVAN.Ingresadores.ValidacionesAC
Imports System.Text
Imports VB = Microsoft.VisualBasic

Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "AUXILIAR CUSTODIA"


    ''' <summary>
    ''' Builds the Auxiliar de Custodia XML from the tree and writes it to disk. The document and
    ''' target path are both empty before the call and are read afterwards as what ProcesarArbol
    ''' produced, so the save code depends on that call having set them.
    ''' </summary>
    Private Sub iProcesarArchivoAuxiliarCustodia()


        ' An empty string means the tree was processed without errors; any other text sends
        ' control to the branch that only shows the log.
        Dim msg_error As String
        Dim archivoeXML As String = String.Empty
        Dim archivoAuxiliarCustodiaXML As XmlDocument = Nothing


        Try
            ' The empty-text check comes first, so Directory.Exists is reached only with a
            ' non-empty folder path.
            If DirDestinoTxt.Text = "" Then
                MsgBox("Debe especificar un directorio destino.", MsgBoxStyle.Exclamation, "Atención")
                Exit Sub
            End If

            If (System.IO.Directory.Exists(DirDestinoTxt.Text)) Then
                ' A tree without a root, or a root without files, shows the dialog.
                If ArbolAuxiliarCustodia.Nodes.Count > 0 Then
                    If ArbolAuxiliarCustodia.Nodes(0).Nodes.Count > 0 Then

                        ' The loading GIF and wait cursor are hidden right after the call, and
                        ' again in Finally, so an exception on any path still restores the cursor.
                        LoadingACFileShow()


                        ' Passes the destination folder, the tree nodes, the periodicity stored on
                        ' the controller, the date from the picker and the progress bar.
                        msg_error = ControlAuxiliarCustodia.ProcesarArbol(DirDestinoTxt.Text,
                                                                   ArbolAuxiliarCustodia.Nodes,
                                                                   archivoAuxiliarCustodiaXML,
                                                                   ControlAuxiliarCustodia.CoPeriodicidadProyectoAuxiliarCustodia,
                                                                   DTPFechaAuxiliarCustodia.Value,
                                                                   archivoeXML, ProgressBarAC)
                        LoadingACFileHide()

                        If (msg_error = "") Then
                            ' An existing target file needs confirmation; answering No leaves the
                            ' tree and the package untouched and writes nothing.
                            If File.Exists(archivoeXML) Then
                                If MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then

                                    Try

                                        ' FileMode.Truncate opens the existing file and empties it
                                        ' before writing. It requires the file to exist, which the
                                        ' File.Exists check above established.
                                        Dim fileStream As FileStream = New FileStream(archivoeXML, FileMode.Truncate, FileAccess.Write, FileShare.Read)

                                        Dim cadena As String = archivoAuxiliarCustodiaXML.InnerXml
                                        ' The text is written with Encoding.Default, unlike the
                                        ' investments tab further down, which writes UTF-8.
                                        Dim writer As StreamWriter = New StreamWriter(fileStream, System.Text.Encoding.Default)
                                        ' WriteLine adds a line terminator after the XML text.
                                        writer.WriteLine(cadena)
                                        ' Closing the writer flushes the buffered text and closes
                                        ' the underlying stream, so the stream is already closed
                                        ' when the next line runs.
                                        writer.Close()
                                        fileStream.Close()
                                    Catch ex As Exception
                                        ' Any exception while opening or writing is reported with
                                        ' this same message, whatever its cause.
                                        System.Windows.Forms.MessageBox.Show("El archivo está siendo utilizando por otra aplicación",
                                                                             "Error al salvar archivo",
                                                                             MessageBoxButtons.OK,
                                                                             MessageBoxIcon.Error)
                                        LoadingACFileHide()
                                        ' Exit Sub still runs the outer Finally, so hiding the
                                        ' indicator again there does no harm.
                                        Exit Sub
                                    End Try

                                    ' A failed overwrite ends above and keeps the package; after a
                                    ' save the log is written and the package cleared.
                                    ControlBitacora.CrearBitacoraXMLAuxiliarCustodia("\ConvertidorXML.log",
                                                                                      archivoeXML)
                                    ' Appends to the new log a report that
                                    ' GenerarReporteXMLAuxiliarCustodia builds from the document
                                    ' just saved and its path.
                                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log",
                                                                           ControlAuxiliarCustodia.GenerarReporteXMLAuxiliarCustodia(archivoAuxiliarCustodiaXML,
                                                                                                                                     archivoeXML))
                                    ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                    ' Clearing the package after a successful save means a second
                                    ' click cannot write the same package again.
                                    iBorrarPaqueteAuxiliarCustodia()
                                End If
                            Else
                                ' CreateNew throws if the file appeared after the File.Exists
                                ' check. That exception reaches the outer bare Catch and shows the
                                ' generic message.
                                Dim fileStream As FileStream = New FileStream(archivoeXML, FileMode.CreateNew, FileAccess.Write, FileShare.Read)
                                Dim cadena As String = archivoAuxiliarCustodiaXML.InnerXml
                                Dim writer As StreamWriter = New StreamWriter(fileStream, System.Text.Encoding.Default)
                                writer.WriteLine(cadena)
                                writer.Close()
                                fileStream.Close()

                                ControlBitacora.CrearBitacoraXMLAuxiliarCustodia("\ConvertidorXML.log",
                                                                                  archivoeXML)
                                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log",
                                                                       ControlAuxiliarCustodia.GenerarReporteXMLAuxiliarCustodia(archivoAuxiliarCustodiaXML,
                                                                                                                                 archivoeXML))
                                ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                iBorrarPaqueteAuxiliarCustodia()
                            End If
                        Else
                            ' On failure only the log is shown; the text returned in msg_error is
                            ' not displayed itself.
                            ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                        End If
                    Else
                        ' A root with no participant children gets the same message as a tree with
                        ' no root at all.
                        MsgBox("No ha incluido ningún archivo de Auxiliar de Custodia al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                    End If
                Else
                    MsgBox("No ha incluido ningún archivo de Auxiliar de Custodia al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                End If
            Else
                MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido.", MsgBoxStyle.Exclamation, "Atención")
            End If

        Catch
            ' The bare Catch turns any failure, including a null document, into this one generic
            ' message.
            MsgBox("Hubo un error no determinado.", MsgBoxStyle.Exclamation, "Atención")
        Finally
            LoadingACFileHide()
        End Try

    End Sub
    ''' <summary>
    ''' Selecting the first participant and package on entry keeps their SelectedIndex from being -1
    ''' when later code reads the combos.
    ''' </summary>
    Private Sub _Tabs_TabPage4_Enter(sender As Object, e As EventArgs) Handles _Tabs_TabPage4.Enter
        If Me.ReguladoAuxiliarCustodiaCmbo.SelectedIndex = -1 Then
            If Me.ReguladoAuxiliarCustodiaCmbo.Items.Count > 0 Then
                Me.ReguladoAuxiliarCustodiaCmbo.SelectedIndex = 0
            End If
        End If

        If Me.PaqueteAuxiliarCustodiaCmbo.SelectedIndex = -1 Then
            If Me.PaqueteAuxiliarCustodiaCmbo.Items.Count > 0 Then
                Me.PaqueteAuxiliarCustodiaCmbo.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pairs with LoadingACFileShow; it resets the cursor of the current thread to the default
    ''' arrow.
    ''' </summary>
    Private Sub LoadingACFileHide()
        GIFLoadingAC.Hide()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    Private Sub LoadingACFileShow()
        GIFLoadingAC.Show()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    End Sub

#End Region

    ''' <summary>
    ''' The combo text has the form "code:description". The part before the first colon is converted
    ''' to Short and used to fill the periods combo, so text that does not start with a number makes
    ''' CType throw.
    ''' </summary>
    Private Sub PaqueteIMCmbo_SelectedValueChanged(sender As Object, e As EventArgs) Handles PaqueteIMCmbo.SelectedValueChanged

        If PaqueteIMCmbo.Text <> "" Then
            ControlAdminXML.LlenarPeriodosIM(PeriodoIMCmbo,
                                             CType(Split(PaqueteIMCmbo.Text, ":")(0), Short)
                                            )
        End If

    End Sub

#Region "Operaciones Internacionales"

    ''' <summary>
    ''' Selects the first participant, package and role when none is chosen, as the Auxiliar de
    ''' Custodia tab does.
    ''' </summary>
    Private Sub _Tabs_TabPage5_Enter(sender As Object, e As EventArgs) Handles _Tabs_TabPage5.Enter
        ' An array literal of the three combos lets one line apply the rule to each of them; empty
        ' combos are left alone.
        For Each combo As ComboBox In {ROII_reguladoCmbo, ROII_paqueteCmbo, ROII_rolIntermediarioCmbo}
            If combo.SelectedIndex = -1 AndAlso combo.Items.Count > 0 Then combo.SelectedIndex = 0
        Next
    End Sub

    ''' <summary>
    ''' Starts a package for the cut-off date and gives the controller what its checks and XML
    ''' header read. A date that is not one of the packages' cut-offs is accepted only if the user
    ''' confirms it, and belongs to the period of the next cut-off.
    ''' </summary>
    Private Sub ROII_crearPaquete_Click(sender As Object, e As EventArgs) Handles ROII_crearPaquete.Click
        If ROII_paqueteCmbo.SelectedItem Is Nothing OrElse ROII_reguladoCmbo.Text = "" OrElse ROII_rolIntermediarioCmbo.SelectedItem Is Nothing Then
            MsgBox("Debe escoger el participante, el paquete y el rol de Operaciones Internacionales.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Sub
        End If

        ' Dropping the time part makes the picker value comparable with the keys of
        ' tablaPeriodosROII, both in the loop and in ContainsKey.
        Dim fechaCorte As Date = ROII_dtpicker.Value.Date
        Dim periodo As Short = 0
        ' Takes the first key, in the table's enumeration order, that falls on or after the chosen
        ' date. For example, with cut-offs A and B mapped to periods 1 and 2 and enumerated in
        ' that order, a date after A but not after B gets period 2. When no key qualifies, periodo
        ' stays 0.
        For Each corte As KeyValuePair(Of Date, Short) In tablaPeriodosROII
            If corte.Key >= fechaCorte Then
                periodo = corte.Value
                Exit For
            End If
        Next
        ' ContainsKey needs an exact cut-off match; any other date continues only if the user
        ' answers Yes.
        If Not tablaPeriodosROII.ContainsKey(fechaCorte) AndAlso MsgBox("La fecha que ha especificado no es una fecha de corte regular. ¿Desea continuar?", MsgBoxStyle.YesNo, "Atención") <> MsgBoxResult.Yes Then Exit Sub
        ' Asks only when a package already exists, and leaves it in place unless the user answers
        ' OK.
        If ArbolROII.Nodes.Count >= 1 AndAlso MsgBox("¿Desea eliminar el paquete que estaba editando?", MsgBoxStyle.OkCancel, "Nuevo Paquete") <> MsgBoxResult.Ok Then Exit Sub

        ArbolROII.Nodes.Clear()
        ' The root key "idPadre" is what other handlers look up; its text shows the participant
        ' and the cut-off as dd/MM/yyyy.
        ArbolROII.Nodes.Add("idPadre", "Paquete de Operaciones Internacionales de " & CoParticipante & " para el periodo con corte " & fechaCorte.ToString("dd/MM/yyyy"), icoPaquete, icoPaquete)
        ArbolROII.Nodes("idPadre").Expand()
        ArbolROII.SelectedNode = ArbolROII.Nodes("idPadre")
        ' numHijos restarts at 1 for each new package and goes into the keys of the info nodes
        ' added under each participant.
        numHijos = 1
        ' Locks the date, package and role so the tree and the controller settings stay consistent
        ' until the package is cleared.
        ROII_dtpicker.Enabled = False
        ROII_paqueteCmbo.Enabled = False
        ROII_rolIntermediarioCmbo.Enabled = False

        ' SelectedItem is assigned without an explicit cast; the combos are expected to hold
        ' clsPaquete and clsROII_RolIntermediario objects.
        Dim paquete As clsPaquete = ROII_paqueteCmbo.SelectedItem
        Dim rol As clsROII_RolIntermediario = ROII_rolIntermediarioCmbo.SelectedItem
        With cntrlOperInter
            ' Clearing archivo drops any file the controller kept from a previous package.
            .archivo = Nothing
            .fechaCorte = fechaCorte
            ' The periodicity is looked up from the package code, while the period comes from the
            ' cut-off loop above; both go into the output file name.
            .periodicidad = getPeriodicidadXPaqueteOperIner(paquete.CoPaquete)
            .periodo = periodo
            .coPaquete = paquete.CoPaquete
            .coRegulado = CoParticipante
            .coRol = rol.CoRol
            .deRol = rol.DeRol
            .coEntidad = rol.CoEntidad
            .MonedasISO = tablaMonedasROII
        End With
    End Sub

    Private Sub ROII_borrarPaquete_Click(sender As Object, e As EventArgs) Handles ROII_borrarPaquete.Click
        If MsgBox("¿Desea borrar el proyecto actual?", MsgBoxStyle.YesNo, "Eliminar Proyecto") = MsgBoxResult.Yes Then
            iBorrarArbolEInicializarSeccionROII()
        End If
    End Sub

    ''' <summary>
    ''' Checks the chosen file on a controller of its own, so the included file stays as it is.
    ''' </summary>
    Private Sub ROII_validarPaquete_Click(sender As Object, e As EventArgs) Handles ROII_validarPaquete.Click
        ' Dir returns an empty string when the path does not match an existing file, which is the
        ' second check.
        If ArchOrigenTxt.Text = "" Then
            MsgBox("Debe especificar un archivo de origen para validar.", MsgBoxStyle.Exclamation, "Atención")
        ElseIf Dir(ArchOrigenTxt.Text) = "" Then
            MsgBox("El archivo de origen no existe. Por favor especifique un archivo válido.", MsgBoxStyle.Exclamation, "Atención")
        Else
            ' The fresh controller gets only the cut-off date and currency table, so validating
            ' here never changes cntrlOperInter. The Excel flag comes from the checkbox.
            Dim validador As New NORREVAN.ROII.CntrlOperacionesInternacionales.CntrlOperacionesInternacionales With {.fechaCorte = ROII_dtpicker.Value, .MonedasISO = tablaMonedasROII}
            If ValidarArchivoROII(validador, ArchOrigenTxt.Text, ROII_chk_usar_excel.Checked) Then
                MsgBox("La validación del archivo de Operaciones Internacionales ha sido exitosa.", MsgBoxStyle.Information, "Resultado")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The controller holds a single file, so a package takes one file of the participant.
    ''' </summary>
    Private Sub ROII_incluirArchivo_Click(sender As Object, e As EventArgs) Handles ROII_incluirArchivo.Click
        If ROII_reguladoCmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante cuando adjunte un archivo de Operaciones Internacionales.", MsgBoxStyle.Exclamation, "Advertencia")
        ElseIf ArchOrigenTxt.Text = "" Then
            MsgBox("Debe escoger un archivo de Operaciones Internacionales para remitir.", MsgBoxStyle.Exclamation, "Advertencia")
        ElseIf ArbolROII.Nodes.Count = 0 Then
            MsgBox("Debe crear un paquete antes de adjuntar archivos de Operaciones Internacionales.", MsgBoxStyle.Exclamation, "Advertencia")
        ElseIf ArbolROII.Nodes(0).Nodes.Count > 0 Then
            MsgBox("Ya existe un archivo en el paquete de Operaciones Internacionales.", MsgBoxStyle.Exclamation, "Atención")
        ElseIf Not RolEntregaPaquete(CoRolParticipante, CShort(cntrlOperInter.coPaquete)) Then
            MsgBox("El Participante seleccionado (" & CoParticipante & ") no está destinado a entregar el paquete seleccionado (" & cntrlOperInter.coPaquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
        ElseIf ValidarArchivoROII(cntrlOperInter, ArchOrigenTxt.Text, ROII_chk_usar_excel.Checked) Then
            ' The node key contains "idPaquete", which excluir looks for. The three info nodes are
            ' added in the order package, line count, path, so the path is child index 2, where
            ' ROII_generarXML_Click reads it.
            With ArbolROII.Nodes(0).Nodes.Add("idPaquete_" & cntrlOperInter.coPaquete & "_" & CoParticipante, ROII_reguladoCmbo.Text, icoFolderFull, icoFolderOpen).Nodes
                .Add("idInfo" & CStr(numHijos) & "Paq", DescNODOPAQUETE & ROII_paqueteCmbo.Text, icoFile, icoFileWritten)
                .Add("idInfo" & CStr(numHijos) & "Lineas", "Cantidad de Operaciones presentes en el archivo: " & cntrlOperInter.cantidadLineas, icoFile, icoFileWritten)
                .Add("idInfo" & CStr(numHijos) & "Path", DescNODORUTA & ArchOrigenTxt.Text, icoFile, icoFileWritten)
            End With
            ' Advances the counter so the next participant's info-node keys differ from these.
            numHijos = numHijos + 1
            ArbolROII.ExpandAll()
        End If
    End Sub

    Private Sub ROII_excluirArchivo_Click(sender As Object, e As EventArgs) Handles ROII_excluirArchivo.Click
        ' Only a participant node (key containing "idPaquete") can be removed; the root and the
        ' info nodes are ignored.
        If ArbolROII.SelectedNode IsNot Nothing AndAlso InStr(ArbolROII.SelectedNode.Name, "idPaquete") > 0 Then
            If MsgBox("¿Desea excluir el archivo seleccionado del proyecto?", MsgBoxStyle.YesNo, "Confirmación") = MsgBoxResult.Yes Then
                ArbolROII.SelectedNode.Remove()
                ' Clearing the controller's file keeps it in step with the emptied tree.
                cntrlOperInter.archivo = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the included file again, as the other tabs do, and writes the OI package to the
    ''' destination folder.
    ''' </summary>
    Private Sub ROII_generarXML_Click(sender As Object, e As EventArgs) Handles ROII_generarXML.Click
        If DirDestinoTxt.Text = "" Then
            MsgBox("Debe especificar un directorio destino.", MsgBoxStyle.Exclamation, "Atención")
        ElseIf Not Directory.Exists(DirDestinoTxt.Text) Then
            MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido.", MsgBoxStyle.Exclamation, "Atención")
        ElseIf ArbolROII.Nodes.Count = 0 OrElse ArbolROII.Nodes(0).Nodes.Count = 0 Then
            MsgBox("No ha incluido ningún archivo de Operaciones Internacionales al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
        Else
            ' Recovers the file path by dropping the DescNODORUTA prefix: if the prefix had 6
            ' characters, Mid starts at character 7. This depends on the path being child index 2
            ' of the first participant node.
            Dim ruta As String = Mid(ArbolROII.Nodes(0).Nodes(0).Nodes(2).Text, Len(DescNODORUTA) + 1)
            ' Here the Excel reader is chosen by the file extension (upper-cased and compared with
            ' extensionXLSX), not by the checkbox. A validation failure has already shown the log,
            ' so the method just exits.
            If Not ValidarArchivoROII(cntrlOperInter, ruta, UCase(Path.GetExtension(ruta)) = extensionXLSX) Then Exit Sub

            Dim destino As String = Trim(DirDestinoTxt.Text)
            ' Mid with the string length as the start returns the last character, so "C:\out"
            ' becomes "C:\out\" and "C:\out\" stays as it is. The empty case was excluded above.
            If Mid(destino, Len(destino)) <> "\" Then destino = destino & "\"
            ' The name joins the TIPOINFO_ROII prefix, participant, role code, periodicity, period
            ' and cut-off year with underscores, then adds ".xml".
            Dim archivoXML As String = destino & TIPOINFO_ROII & "_" & CoParticipante & "_" & cntrlOperInter.coRol & "_" & cntrlOperInter.periodicidad & "_" & cntrlOperInter.periodo & "_" & cntrlOperInter.fechaCorte.Year & ".xml"
            If File.Exists(archivoXML) AndAlso MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") <> MsgBoxResult.Yes Then Exit Sub

            ' XmlDocument.Save writes to the path and replaces any existing file, which the user
            ' has already agreed to.
            cntrlOperInter.generarXML().Save(archivoXML)
            ControlBitacora.CrearBitacoraXMLOperacionesInternacionales(ARCH_RESULTADOS_XML, archivoXML)
            ControlBitacora.AdjuntarTextoBitacora(ARCH_RESULTADOS_XML, "Archivo: " & archivoXML & vbCrLf & vbCrLf & " - Regulado o Producto: " & CoParticipante & vbCrLf &
                                                  "   Código de Paquete: " & cntrlOperInter.coPaquete & vbCrLf & "   Número de Operaciones presentes: " & cntrlOperInter.cantidadLineas & vbCrLf)
            ControlBitacora.MostrarBitacora(ARCH_RESULTADOS_XML)
            ' Reuses the delete handler, so the user is asked again; answering No keeps the
            ' package after the file has been written.
            ROII_borrarPaquete_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Reads the file with the Excel or the text reader and writes ConvertidorTXT.log. True when
    ''' the library finds no fault; otherwise the log lists them by line, file-level ones first,
    ''' and is shown.
    ''' </summary>
    Private Function ValidarArchivoROII(ByVal cntrl As NORREVAN.ROII.CntrlOperacionesInternacionales.CntrlOperacionesInternacionales, ByVal ruta As String, ByVal excel As Boolean) As Boolean
        ' A new log is created for each validation, before the file is read, so faults from
        ' earlier runs are not carried over.
        ControlBitacora.CrearBitacoraTXTOperacionesInternacionales(ARCH_RESULTADOS_TXT, ruta)
        If excel Then cntrl.procesarArchivoExcel(ruta) Else cntrl.procesarArchivoTexto(ruta)
        ' With no faults the log is not shown, and the caller gives its own success message.
        If cntrl.ErroresValidacion.Count = 0 Then Return True

        For Each falta As KeyValuePair(Of String, String) In cntrl.getListaErroresOrdenada()
            ' Faults keyed ARCHIVO_KEY are labelled " - Archivo". Every other key is prefixed with
            ' ENC_LINEA, and each entry ends with FIN_LINEA.
            ControlBitacora.AdjuntarTextoBitacora(ARCH_RESULTADOS_TXT, If(falta.Key = NORREVAN.ROII.CntrlOperacionesInternacionales.Archivo.ARCHIVO_KEY, " - Archivo", ENC_LINEA & falta.Key) & ": " & falta.Value & FIN_LINEA)
        Next
        ControlBitacora.MostrarBitacora(ARCH_RESULTADOS_TXT)
        Return False
    End Function

#End Region

#Region "Inversiones de Empresas"

    ''' <summary>
    ''' Dispatches on the clicked item's position in its toolstrip, counting from 1, so reordering
    ''' the buttons changes which action each one runs.
    ''' </summary>
    Private Sub TBInversiones_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TBInversiones_Button1.Click, _TBInversiones_Button2.Click, _TBInversiones_Button3.Click, _TBInversiones_Button4.Click, _TBInversiones_Button5.Click, _TBInversiones_Button6.Click, _TBInversiones_Button7.Click
        Dim Button As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        Select Case Button.Owner.Items.IndexOf(Button) + 1
            Case 1
                crearPaqueteIE()

            Case 2
                borrarPaqueteIE()

            Case 3
                validarArchivoIE()

            Case 4
                incluirArchivoIE()

            Case 5
                excluirArchivoIE()

            Case 6
                incluirArchivoIEVacio()

            Case 7
                procesarArchivoIE()

        End Select

    End Sub
    ''' <summary>
    ''' Loads the periods and products of the chosen package, as CargarInversionesEmpresas does for
    ''' the first one.
    ''' </summary>
    Private Sub PaqueteIECombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PaqueteIECombo.SelectedIndexChanged
        ' SelectedIndex is -1 when the combo is cleared or repopulated, and there is no package
        ' code to read then.
        If PaqueteIECombo.SelectedIndex < 0 Then Exit Sub
        ' SelectedItem is read late-bound; its Value holds the package code used to filter both
        ' periods and products.
        Dim coPaquete As String = PaqueteIECombo.SelectedItem.Value
        ControlAdminXML.CargarCombosIE(PeriodoIECombo, "PERSONALIZACION/PAQUETES/", coPaquete)
        ControlAdminXML.CargarCombosIE(ProductosIECombo, "PERSONALIZACION/REGULADOS", coPaquete)
    End Sub

    ''' <summary>
    ''' Sets the cut-off date that validation reads: the period's month and day in the chosen year,
    ''' as procesarArchivoIE builds it, whichever of the two is chosen last.
    ''' </summary>
    Private Sub PeriodoIECombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PeriodoIECombo.SelectedIndexChanged, AnoIECombo.SelectedIndexChanged
        ' Waits until both a period and a year are chosen, so the date is built by whichever of
        ' the two changes last.
        If PeriodoIECombo.SelectedIndex < 0 OrElse AnoIECombo.SelectedIndex < 0 Then Exit Sub
        Dim varFecha As Date = PeriodoIECombo.SelectedItem.Value
        ' Only the month and day of the period item are kept, and the year comes from the year
        ' combo. A day that the chosen year lacks makes the Date constructor throw.
        ControlAdminXML.FechaDeInversion = New Date(CInt(AnoIECombo.SelectedItem), varFecha.Month, varFecha.Day)
        ' The controller receives the date as text, in the current culture's format.
        ControlInversionesEmpresas.establecerFechaCorte(ControlAdminXML.FechaDeInversion.ToString())
    End Sub

    ''' <summary>
    ''' Exit Function returns the default False at the first empty combo, in the order package,
    ''' period, year, product, so only the first missing choice is reported.
    ''' </summary>
    Private Function ChequearPaqueteIE() As Boolean

        If PaqueteIECombo.Text = "" Then
            MsgBox("Debe escoger un paquete de Inversiones de Empresas.",
                    MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If

        If PeriodoIECombo.Text = "" Then
            MsgBox("Debe escoger un periodo de envío.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If

        If AnoIECombo.Text = "" Then
            MsgBox("Debe escoger el año al que corresponde la inversión.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If

        If ProductosIECombo.Text = "" Then
            MsgBox("Debe escoger el producto al que corresponde la inversión.", MsgBoxStyle.Exclamation, "Advertencia")
            Exit Function
        End If

        Return True
    End Function
    ''' <summary>
    ''' Asks before replacing an existing package in ArbolDocs, then calls CrearPaqueteDoc after
    ''' ChequearPaqueteDoc passes.
    ''' </summary>
    Private Sub paqueteIE()
        If ChequearPaqueteDoc() Then
            If Not ArbolDocs.Nodes.Count < 1 Then
                If MsgBox("¿Desea eliminar el paquete que estaba editando?", MsgBoxStyle.OkCancel, "Nuevo Paquete") = MsgBoxResult.Ok Then
                    CrearPaqueteDoc()
                End If
            Else
                CrearPaqueteDoc()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts an investments package. The period text has the form "number:description": the
    ''' description goes into the root's label and the number becomes NuPeriodoIE.
    ''' </summary>
    Private Sub crearPaqueteIE()
        If Not ChequearPaqueteIE() Then
            Exit Sub
        End If

        Dim coPaquete As Short
        ' With no root yet, the package is created without asking; otherwise the existing one is
        ' replaced only after the user answers OK.
        If ArbolIE.Nodes.Count = 0 Then
            ArbolIE.Nodes.Clear()
            ArbolIE.Nodes.Add("idPadre", "Inversiones de Empresas de " & ControlAdminXML.CoParticipante & " para el periodo" & Split(PeriodoIECombo.Text, ":")(1) & " del " & AnoIECombo.Text, icoPaquete, icoPaquete)
            ArbolIE.Nodes.Item("idPadre").Expand()
            ArbolIE.SelectedNode = ArbolIE.Nodes.Item("idPadre")
            numHijos = 1
            PeriodoIECombo.Enabled = False
            AnoIECombo.Enabled = False
            ' The package code before the colon selects the periodicity that incluirArchivoIE
            ' later compares against each added package.
            coPaquete = CType(Split(PaqueteIECombo.Text, ":")(0), Short)
            ControlInversionesEmpresas.CoPeriodicidadIE = ControlAdminXML.getPeriodicidadXPaqueteIE(coPaquete)
            ControlInversionesEmpresas.NuPeriodoIE = CType(Split(PeriodoIECombo.Text, ":")(0), Short)
            ' NuAnoIE takes the year combo's text as it is.
            ControlInversionesEmpresas.NuAnoIE = AnoIECombo.Text
            ' The first main toolbar item stays disabled while a package is open; borrarPaqueteIE
            ' enables it again.
            TBPrincipal.Items.Item(1).Enabled = False
        Else
            TBPrincipal.Items.Item(1).Enabled = False
            If MsgBox("¿Desea eliminar el paquete que estaba editando?", MsgBoxStyle.OkCancel, "Nuevo Paquete") = MsgBoxResult.Ok Then
                ArbolIE.Nodes.Clear()
                ArbolIE.Nodes.Add("idPadre", "Inversiones de Empresas de " & ControlAdminXML.CoParticipante & " para el periodo" & Split(PeriodoIECombo.Text, ":")(1) & " del " & AnoIECombo.Text, icoPaquete, icoPaquete)
                ArbolIE.Nodes.Item("idPadre").Expand()
                ArbolIE.SelectedNode = ArbolIE.Nodes.Item("idPadre")
                numHijos = 1
                PeriodoIECombo.Enabled = False
                AnoIECombo.Enabled = False

                coPaquete = CType(Split(PaqueteIECombo.Text, ":")(0), Short)
                ControlInversionesEmpresas.CoPeriodicidadIE = ControlAdminXML.getPeriodicidadXPaqueteIE(coPaquete)
                ControlInversionesEmpresas.NuPeriodoIE = CType(Split(PeriodoIECombo.Text, ":")(0), Short)
                ControlInversionesEmpresas.NuAnoIE = AnoIECombo.Text
                TBPrincipal.Items.Item(1).Enabled = False
            End If
        End If

        ' The package combo is locked on every path that gets past the checks, including when the
        ' user cancels the replacement.
        PaqueteIECombo.Enabled = False

    End Sub
    Private Sub borrarPaqueteIE()

        ' Clearing the tree and re-enabling the combos does not reset the controller's
        ' periodicity, period or year; crearPaqueteIE sets them again.
        If MsgBox("¿Desea borrar el paquete actual?", MsgBoxStyle.YesNo, "Eliminar Paquete") = MsgBoxResult.Yes Then
            ArbolIE.Nodes.Clear()
            TBPrincipal.Items.Item(1).Enabled = True
            PeriodoIECombo.Enabled = True
            AnoIECombo.Enabled = True
            PaqueteIECombo.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' A standalone check of the chosen file that does not touch the tree.
    ''' </summary>
    Private Sub validarArchivoIE()
        If ArchOrigenTxt.Text = "" Then
            MsgBox("Debe especificar un archivo de origen para validar.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        If Dir(ArchOrigenTxt.Text) = "" Then
            MsgBox("El archivo de origen no existe. Por favor especifique un archivo válido.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        ' Validates against the cut-off date set by the combo handlers, with no tree (Nothing) and
        ' 0 as the last argument. A failure shows the TXT log instead of a message box.
        If ControlInversionesEmpresas.validarArchivoIE(ArchOrigenTxt.Text.Trim(), ControlAdminXML.FechaDeInversion, Nothing, 0) Then
            MsgBox("La validación del archivo de Inversiones ha sido exitosa.", MsgBoxStyle.Information, "Resultado")
        Else
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If

    End Sub
    Private Sub incluirArchivoIE()

        Dim renVal As Boolean = True
        Dim coPaquete As Short
        Dim coRegulado As String
        Dim rolReg As Short
        ' This value is passed to validarArchivoIE and is also the count written in the node's
        ' operations line.
        Dim NumOperaciones As Short = 4

        Try
            If ArchOrigenTxt.Text = "" Then
                MsgBox("Debe especificar un archivo de origen a incluir.", MsgBoxStyle.Exclamation, "Atención")
                Exit Sub
            End If

            If ArbolIE.Nodes.Count > 0 Then

                If ArchOrigenTxt.Text <> "" Then
                    If PaqueteIECombo.Text <> "" Then
                        If ProductosIECombo.Text <> "" Then
                            ' Takes the text before the first colon of the product and trims it,
                            ' so "1234 : Name" gives "1234". Text with no colon makes Mid get a
                            ' negative length and throw, which the Catch below reports.
                            coRegulado = Trim(Mid(ProductosIECombo.Text, 1, InStr(ProductosIECombo.Text, ":") - 1))
                            rolReg = ControlAdminXML.getRolRegulado(coRegulado)

                            ' The condition reduces to this: a Puesto or SAFI role needs a
                            ' non-empty txtReqCapital, and any other role passes.
                            If Not ((rolReg <> RolRegulado.Puesto And rolReg <> RolRegulado.SAFI) Or ((rolReg = RolRegulado.Puesto Or rolReg = RolRegulado.SAFI) And Trim(txtReqCapital.Text) <> "")) Then
                                MsgBox("Debe ingresar el Requerimiento de Capital de la inversión.", MsgBoxStyle.Exclamation, "Advertencia")
                                Exit Sub
                            End If

                            coPaquete = CType(Split(PaqueteIECombo.Text, ":")(0), Short)
                            Dim periodicidad As Short = ControlAdminXML.getPeriodicidadXPaqueteIE(coPaquete)
                            ' A periodicity of 0 means none is recorded yet. Otherwise the chosen
                            ' package must share the project's periodicity.
                            If ControlInversionesEmpresas.CoPeriodicidadIE > 0 Then
                                If ControlInversionesEmpresas.CoPeriodicidadIE <> periodicidad Then
                                    MsgBox("El paquete que desea agregar posee " &
                                           "periodicidad diferente a los paquetes incluidos en el proyecto." & vbCrLf &
                                           "Por favor, seleccione otro paquete.")
                                    renVal = False
                                End If
                            End If
                            If renVal Then
                                If ControlAdminXML.RolEntregaPaquete(rolReg, coPaquete) Then
                                    ' The file is validated before any node is added, so a failed
                                    ' file leaves the tree unchanged and only shows the TXT log.
                                    If ControlInversionesEmpresas.validarArchivoIE(ArchOrigenTxt.Text,
                                                                                   ControlAdminXML.FechaDeInversion,
                                                                                   Nothing, NumOperaciones) Then

                                        ' agrega el elemento inversion proyecto al arbol.
                                        Dim idNodoInv As String = "idPaquete_" & CStr(coPaquete) & "_" & coRegulado
                                        ' One node per package and participant; the search covers
                                        ' the whole tree.
                                        If ArbolIE.Nodes.Find(idNodoInv, True).Length > 0 Then
                                            MsgBox("Ya existe un nodo para el regulado seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                                            Exit Sub
                                        End If

                                        ' ArbolIE.Nodes counts only root nodes, so with the single
                                        ' "idPadre" root this test holds on each inclusion and the
                                        ' periodicity is set from the chosen package.
                                        If ArbolIE.Nodes.Count = 1 Then ' si es la primera inversión agregada al proyecto solamente
                                            coPaquete = CType(Split(PaqueteIECombo.Text, ":")(0), Short)
                                            ControlInversionesEmpresas.CoPeriodicidadIE = ControlAdminXML.getPeriodicidadXPaqueteIE(coPaquete)
                                        End If

                                        ArbolIE.Nodes.Find("idPadre", True)(0).Nodes.Add(idNodoInv, ProductosIECombo.Text, icoFolderFull, icoFolderOpen)

                                        ' Info nodes here go in the order path, line count,
                                        ' package, then the optional capital requirement, which
                                        ' differs from the order used in the Operaciones
                                        ' Internacionales tree.
                                        ArbolIE.Nodes.Find(idNodoInv, True)(0).Nodes.Add("idInfo" & CStr(numHijos) & "Path",
                                                                                       "Ubicación: " & ArchOrigenTxt.Text,
                                                                                       icoFile, icoFileWritten)

                                        ArbolIE.Nodes.Find(idNodoInv, True)(0).Nodes.Add("idInfo" & CStr(numHijos) & "Lineas",
                                                                                       "Cantidad de Operaciones presentes en el archivo: " & CStr(NumOperaciones),
                                                                                       icoFile, icoFileWritten)
                                        ArbolIE.Nodes.Find(idNodoInv, True)(0).Nodes.Add("idInfo" & CStr(numHijos) & "Paq",
                                                                                       "Paquete de información código " &
                                                                                       PaqueteIECombo.Text,
                                                                                        icoFile, icoFileWritten)
                                        ' Only Puesto and SAFI participants get a
                                        ' capital-requirement node, matching the check on
                                        ' txtReqCapital above.
                                        If rolReg = RolRegulado.Puesto Or rolReg = RolRegulado.SAFI Then   'Fondo
                                            ArbolIE.Nodes.Find(idNodoInv, True)(0).Nodes.Add("idInfo" & CStr(numHijos) & "ReqCap",
                                                                                           "Requerimiento de Capital: " & txtReqCapital.Text,
                                                                                           icoFile, icoFileWritten)
                                        End If

                                        numHijos = numHijos + 1

                                        ' Both value fields are cleared after each inclusion, so
                                        ' each participant must be given its own figures.
                                        txtValorRiesgo.Text = ""
                                        txtReqCapital.Text = ""

                                        ArbolIE.ExpandAll()
                                    Else
                                        ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
                                    End If
                                Else
                                    MsgBox("El regulado seleccionado (" & Trim(coRegulado) & ") " &
                                           "no está destinado a entregar el paquete seleccionado (" & coPaquete & ").",
                                           MsgBoxStyle.Exclamation, "Advertencia")
                                End If
                            End If

                        Else
                            MsgBox("Debe escoger un Responsable para la inversión.",
                                   MsgBoxStyle.Exclamation, "Advertencia")

                        End If
                    Else
                        MsgBox("Debe escoger un paquete de inversión.",
                               MsgBoxStyle.Exclamation, "Advertencia")

                    End If
                Else
                    MsgBox("Debe seleccionar un archivo de inversión.",
                           MsgBoxStyle.Exclamation,
                           "Advertencia")

                End If
            Else
                MsgBox("Debe crear un paquete antes de incluir archivos de inversiones.",
                       MsgBoxStyle.Exclamation, "Advertencia")
            End If

        Catch ex As Exception
            ' Any exception in this method, such as a failed conversion of the combo text, is
            ' shown with its message and the tree is left as it was.
            MsgBox("Ha ocurrido el error: " & ex.Message,
                   MsgBoxStyle.Critical,
                   "Advertencia")
        End Try

    End Sub
    Private Sub excluirArchivoIE()

        ' The source-file box must be non-empty before the tree selection is looked at.
        If ArchOrigenTxt.Text = "" Then
            MsgBox("Debe especificar un archivo de origen a excluir.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        End If

        If ArbolIE.Nodes.Count > 0 Then
            ' InStr returns the match position, and any non-zero value counts as True, so only
            ' participant nodes are removed.
            If InStr(ArbolIE.SelectedNode.Name, "idPaquete") Then
                If MsgBox("¿Desea excluir la inversión seleccionada del proyecto?", MsgBoxStyle.YesNo, "Confirmación") = MsgBoxResult.Yes Then
                    ' QuitarNodo removes the selected participant node.
                    QuitarNodo(ArbolIE.SelectedNode)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Declares that the selected company holds no investments, with the checks of
    ''' incluirArchivoIE but no file. The line count of 0 makes ProcesarArbolInversiones write an
    ''' empty package without reading the empty path.
    ''' </summary>
    Private Sub incluirArchivoIEVacio()
        If ArbolIE.Nodes.Count = 0 Then
            MsgBox("Debe crear un paquete antes de incluir archivos de inversiones.", MsgBoxStyle.Exclamation, "Advertencia")
        ElseIf PaqueteIECombo.Text = "" Then
            MsgBox("Debe escoger un paquete de inversión.", MsgBoxStyle.Exclamation, "Advertencia")
        ElseIf ProductosIECombo.Text = "" Then
            MsgBox("Debe escoger un Responsable para la inversión.", MsgBoxStyle.Exclamation, "Advertencia")
        Else
            ' Parses the participant and package codes from the combos in the same way
            ' incluirArchivoIE does.
            Dim coRegulado As String = Trim(Mid(ProductosIECombo.Text, 1, InStr(ProductosIECombo.Text, ":") - 1))
            Dim rolReg As Short = ControlAdminXML.getRolRegulado(coRegulado)
            Dim coPaquete As Short = CType(Split(PaqueteIECombo.Text, ":")(0), Short)
            Dim idNodoInv As String = "idPaquete_" & CStr(coPaquete) & "_" & coRegulado
            ' The checks run in the order capital requirement, delivery role, then duplicate node,
            ' and only the first failing one is reported.
            If (rolReg = RolRegulado.Puesto Or rolReg = RolRegulado.SAFI) And Trim(txtReqCapital.Text) = "" Then
                MsgBox("Debe ingresar el Requerimiento de Capital de la inversión.", MsgBoxStyle.Exclamation, "Advertencia")
            ElseIf Not ControlAdminXML.RolEntregaPaquete(rolReg, coPaquete) Then
                MsgBox("El regulado seleccionado (" & coRegulado & ") no está destinado a entregar el paquete seleccionado (" & coPaquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
            ElseIf ArbolIE.Nodes.Find(idNodoInv, True).Length > 0 Then
                MsgBox("Ya existe un nodo para el regulado seleccionado.", MsgBoxStyle.Exclamation, "Atención")
            Else
                ' Nodes(0) is the package root. The child gets the same key pattern as a node
                ' built from a real file, so the duplicate check and exclusion treat it the same
                ' way.
                With ArbolIE.Nodes(0).Nodes.Add(idNodoInv, ProductosIECombo.Text, icoFolderFull, icoFolderOpen).Nodes
                    ' The path node holds only the DescNODORUTA prefix, which leaves an empty path
                    ' after the prefix.
                    .Add("idInfo" & CStr(numHijos) & "Path", DescNODORUTA, icoFile, icoFileWritten)
                    .Add("idInfo" & CStr(numHijos) & "Lineas", "Cantidad de Operaciones presentes en el archivo: 0", icoFile, icoFileWritten)
                    .Add("idInfo" & CStr(numHijos) & "Paq", DescNODOPAQUETE & PaqueteIECombo.Text, icoFile, icoFileWritten)
                    If rolReg = RolRegulado.Puesto Or rolReg = RolRegulado.SAFI Then .Add("idInfo" & CStr(numHijos) & "ReqCap", DescNODO_REQCAPITAL & txtReqCapital.Text, icoFile, icoFileWritten)
                End With
                numHijos = numHijos + 1
                txtReqCapital.Text = ""
                ArbolIE.ExpandAll()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds and writes the investments XML. The cut-off date is rebuilt from the combos before
    ''' any check, so a missing period or year selection throws and is reported by the Catch.
    ''' </summary>
    Private Sub procesarArchivoIE()
        Dim msg_error As String

        Dim archivoeXML As String = String.Empty
        Dim archivoInversionesXML As XmlDocument = Nothing
        Try
            Dim varFecha As Date = PeriodoIECombo.SelectedItem.Value
            Dim varAno As Integer = AnoIECombo.SelectedItem
            ControlAdminXML.FechaDeInversion = New Date(varAno, varFecha.Month, varFecha.Day)

            If DirDestinoTxt.Text = "" Then
                MsgBox("Debe especificar un directorio destino.", MsgBoxStyle.Exclamation, "Atención")
                Exit Sub
            End If

            Dim idPeriodicidad As String = ControlInversionesEmpresas.CoPeriodicidadIE
            Dim numeroPeriodo As String = ControlInversionesEmpresas.NuPeriodoIE
            Dim ano As String = ControlInversionesEmpresas.NuAnoIE

            If (System.IO.Directory.Exists(DirDestinoTxt.Text)) Then
                ' Expands the tree before processing, so the user sees every included node while
                ' the file is built.
                ArbolIE.ExpandAll()
                If ArbolIE.Nodes.Count > 0 Then
                    If ArbolIE.Nodes(0).Nodes.Count > 0 Then

                        ' The trimmed folder, the tree nodes and the rebuilt date go in; the
                        ' document and the target path are read back afterwards from the two
                        ' arguments.
                        msg_error = ControlInversionesEmpresas.ProcesarArbol(Trim(DirDestinoTxt.Text),
                                                                             ArbolIE.Nodes,
                                                                             ControlAdminXML.FechaDeInversion,
                                                                             archivoInversionesXML, archivoeXML)
                        If (msg_error = "") Then
                            If File.Exists(archivoeXML) Then

                                If MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo, "Atención") = MsgBoxResult.Yes Then
                                    ' Passing False overwrites any existing content. Encoding.UTF8
                                    ' writes a byte-order mark, and Write adds no trailing line
                                    ' break.
                                    Dim writer As StreamWriter = New StreamWriter(archivoeXML, False, System.Text.Encoding.UTF8)
                                    writer.Write(archivoInversionesXML.OuterXml)
                                    writer.Close()
                                    ControlBitacora.CrearBitacoraXMLInversiones("\ConvertidorXML.log",
                                                                                archivoeXML)
                                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log",
                                                                      ControlInversionesEmpresas.GenerarReporteXMLInversiones(archivoInversionesXML, archivoeXML))
                                    ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                    ' borrarPaqueteIE asks for confirmation again, so the package
                                    ' stays if the user declines after the file is saved.
                                    borrarPaqueteIE()

                                End If
                            Else
                                Dim writer As StreamWriter = New StreamWriter(archivoeXML, False, System.Text.Encoding.UTF8)
                                writer.Write(archivoInversionesXML.OuterXml)
                                writer.Close()
                                ControlBitacora.CrearBitacoraXMLInversiones("\ConvertidorXML.log",
                                                                                archivoeXML)
                                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log",
                                                                   ControlInversionesEmpresas.GenerarReporteXMLInversiones(archivoInversionesXML, archivoeXML))
                                ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                borrarPaqueteIE()

                            End If
                        Else
                            ' A non-empty error text shows only the XML log, with no message box.
                            ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                        End If
                    End If
                Else
                    MsgBox("No ha incluido ninguna inversión al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                End If
            Else
                MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido.", MsgBoxStyle.Exclamation, "Atención")
            End If

        Catch ex As Exception
            MsgBox("Ha ocurrido el error: " & ex.Message, MsgBoxStyle.Critical, "Advertencia")
        End Try
    End Sub
#End Region

End Class
