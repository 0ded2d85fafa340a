' Drives two tabs of the main form, Auxiliar de Custodia and Posiciones Abiertas, where a project
' is kept as a TreeView rather than in a separate data structure. A root node keyed "idPadre"
' carries the cut date, and under it sit one folder node per participant and package, keyed
' "idPaquete_<package>_<code>", each holding "idInfo<n>..." detail leaves. Files are first checked
' by the ValidarPA or ValidarAuxiliarCustodia routines, then added to or removed from the tree,
' and finally ProcesarArbol turns the Posiciones Abiertas tree into an XML document that is saved
' and logged. The date pickers stay disabled while a project is open, and the project's
' periodicity, kept on the control objects, gates which packages may join. Key filters for two
' numeric text boxes close the file.
Imports NORREVAN.Ingresadores.ValidacionesAC

Partial Friend Class frmPrincipal
    Inherits System.Windows.Forms.Form
#Region "Variables"


#End Region
#Region "Posiciones Abiertas y Ventas Eventuales"

    ''' <summary>
    ''' Starts a new Auxiliar de Custodia project by rebuilding the tree around a single "idPadre"
    ''' root. The two branches do the same work; the first one only runs after the user agrees to
    ''' drop a tree that already has nodes.
    ''' </summary>
    Private Sub iCrearPaqueteAuxiliarCustodia()

        Dim tipoFecha As String = "AC"

        ' Nothing happens unless the date check for type "AC" passes, so an invalid cut date
        ' leaves any existing tree untouched.
        If ChequearFechasAuxiliarCustodia(tipoFecha) Then
            Dim idCodigoPaquete As Short
            If ArbolAuxiliarCustodia.Nodes.Count >= 1 Then
                ' Choosing Cancel here keeps the current project exactly as it was, including its
                ' counter and disabled date picker.
                If MsgBox("¿Desea eliminar el paquete que estaba editando?", MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton1, "Nuevo Paquete") = MsgBoxResult.Ok Then

                    ProgressBarAC.Minimum = 0
                    ProgressBarAC.Value = 0

                    ArbolAuxiliarCustodia.Nodes.Clear()

                    ArbolAuxiliarCustodia.Nodes.Add(key:="idPadre",
                    text:="Paquetes de Auxiliar de Custodia de " & ControlAdminXML.CoParticipante & " para el periodo con corte " & DTPFechaAuxiliarCustodia.Value.ToString("dd/MM/yyyy"),
                    imageIndex:=icoPaquete, selectedImageIndex:=icoPaquete)

                    ArbolAuxiliarCustodia.Nodes("idPadre").Expand()
                    ArbolAuxiliarCustodia.SelectedNode = ArbolAuxiliarCustodia.Nodes("idPadre")
                    ' Child numbering restarts with the new project.
                    numHijos = 1
                    ' The cut date is frozen because it is baked into the root node's text.
                    ' iBorrarPaqueteAuxiliarCustodia enables it again.
                    DTPFechaAuxiliarCustodia.Enabled = False
                    ' The package combo text is expected to look like "code:description". For
                    ' example, "12:Auxiliar" splits to "12" and gives package 12. A first part
                    ' that is not a number makes CShort raise an error.
                    idCodigoPaquete = CShort(Split(PaqueteAuxiliarCustodiaCmbo.Text, ":")(0))
                    ' Stores the package's periodicity as the project periodicity, which later
                    ' additions are compared against.
                    ControlAuxiliarCustodia.CoPeriodicidadProyectoAuxiliarCustodia = ControlAdminXML.getPeriodicidadXPaqueteAuxiliarCustodia(idCodigoPaquete)

                End If
            Else

                ProgressBarAC.Minimum = 0
                ProgressBarAC.Value = 0

                ArbolAuxiliarCustodia.Nodes.Clear()

                ArbolAuxiliarCustodia.Nodes.Add(key:="idPadre",
                       text:="Paquetes de Auxiliar de Custodia de " & ControlAdminXML.CoParticipante & " para el periodo con corte " & DTPFechaAuxiliarCustodia.Value.ToString("dd/MM/yyyy"),
                       imageIndex:=icoPaquete)

                ArbolAuxiliarCustodia.Nodes("idPadre").Expand()
                ArbolAuxiliarCustodia.SelectedNode = ArbolAuxiliarCustodia.Nodes("idPadre")
                numHijos = 1
                DTPFechaAuxiliarCustodia.Enabled = False
                idCodigoPaquete = CShort(Split(PaqueteAuxiliarCustodiaCmbo.Text, ":")(0))
                ControlAuxiliarCustodia.CoPeriodicidadProyectoAuxiliarCustodia = ControlAdminXML.getPeriodicidadXPaqueteAuxiliarCustodia(idCodigoPaquete)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Empties the Posiciones Abiertas project after a Yes confirmation and unlocks its date picker
    ''' so a new cut date can be chosen. iProcesarArchivoPA also calls it after a successful save.
    ''' </summary>
    Private Sub iBorrarPaquetePA()

        If MsgBox("¿Desea borrar el proyecto actual?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Eliminar Proyecto") = MsgBoxResult.Yes Then
            ArbolPA.Nodes.Clear()
            DTPFechaPA.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Same as iBorrarPaquetePA for the Auxiliar de Custodia tree. It also resets the progress bar
    ''' that validation fills.
    ''' </summary>
    Sub iBorrarPaqueteAuxiliarCustodia()

        If MsgBox("¿Desea borrar el proyecto actual?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Eliminar Proyecto") = MsgBoxResult.Yes Then
            ArbolAuxiliarCustodia.Nodes.Clear()
            DTPFechaAuxiliarCustodia.Enabled = True
            ProgressBarAC.Minimum = 0
            ProgressBarAC.Value = 0
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when a source path is given, the file exists, a package is chosen and
    ''' ValidarPA accepts the file. Every other outcome shows a message or the text log and returns
    ''' False.
    ''' </summary>
    Private Function iValidarArchivoPA() As Boolean

        iValidarArchivoPA = False

        If ArchOrigenTxt.Text = "" Then

            MsgBox("Debe especificar un archivo de origen para validar.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")

        Else

            ' Dir returns an empty string when no file matches the path, so this is the existence
            ' test.
            If Dir(ArchOrigenTxt.Text) = "" Then

                MsgBox("El archivo de origen no existe. Por favor especifique un archivo válido.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")

            Else

                If PaquetePACmbo.Text <> "" Then

                    Dim nombreArchPosAbierta As String = ""
                    Dim numPosAbierta As Short = 0
                    Dim entPosAbierta As EntidadPaqPosAbierta = Nothing

                    ' The name, count and entity variables are handed to ValidarPA; this method
                    ' only uses its Boolean result.
                    If ControlPosicionesAbiertas.ValidarPA(ArchOrigenTxt.Text, DTPFechaPA.Value, nombreArchPosAbierta, numPosAbierta, entPosAbierta) Then
                        MsgBox("La validación del archivo de Posiciones Abiertas ha sido exitosa.", MsgBoxStyle.Information + MsgBoxStyle.DefaultButton1, "Resultado")
                        iValidarArchivoPA = True
                    Else
                        ' On failure the validation details are read from the TXT conversion log
                        ' rather than shown in a message box.
                        ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
                    End If

                Else
                    MsgBox("Debe escoger un paquete de información de Posiciones Abiertas.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Validates an Auxiliar de Custodia file with the same checks as iValidarArchivoPA. It also
    ''' drives a progress bar and a loading indicator while the validator runs.
    ''' </summary>
    Private Function iValidarArchivoAuxiliarCustodia() As Boolean

        iValidarArchivoAuxiliarCustodia = False

        ' The bar is reset both before and after validation, so it never shows a stale value once
        ' the method returns.
        ProgressBarAC.Minimum = 0
        ProgressBarAC.Value = 0

        If ArchOrigenTxt.Text = "" Then

            MsgBox("Debe especificar un archivo de origen para validar.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")

        Else

            If Dir(ArchOrigenTxt.Text) = "" Then

                MsgBox("El archivo de origen no existe. Por favor especifique un archivo válido.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")

            Else

                If PaqueteAuxiliarCustodiaCmbo.Text <> "" Then

                    Try

                        ' The loading indicator is shown before the potentially long validation.
                        ' The Finally block hides it even when validation fails or throws.
                        LoadingACFileShow()

                        Dim nombreArchPosAbierta As String = ""
                        Dim numPosAbierta As Long = 0
                        Dim entAuxiliarCustodia As AsientoAC = Nothing

                        ' The progress bar itself is passed to the validator, so the validator can
                        ' advance it.
                        If ControlAuxiliarCustodia.ValidarAuxiliarCustodia(ArchOrigenTxt.Text, DTPFechaAuxiliarCustodia.Value, nombreArchPosAbierta, numPosAbierta, entAuxiliarCustodia, ProgressBarAC) Then
                            LoadingACFileHide()
                            MsgBox("La validación del archivo de Auxiliar de Custodia ha sido exitosa.", MsgBoxStyle.Information + MsgBoxStyle.DefaultButton1, "Resultado")
                            iValidarArchivoAuxiliarCustodia = True
                        Else
                            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
                        End If

                    Catch ex As Exception
                        ' Any exception is reported only by its message, and the function keeps
                        ' its initial False result.
                        MessageBox.Show(ex.Message)
                    Finally
                        LoadingACFileHide()
                    End Try

                Else
                    MsgBox("Debe escoger un paquete de información de Auxiliar de Custodia.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")
                End If

            End If

        End If

        ' Runs on every path, including the early message-box exits, leaving the bar at zero.
        ProgressBarAC.Minimum = 0
        ProgressBarAC.Value = 0

    End Function

    ''' <summary>
    ''' Adds one open-position file to the project. The node-adding code sits in the error handler
    ''' below, which only the duplicate check sets.
    ''' </summary>
    Private Sub iIncluirArchivoPA()

        Dim idCodPaquete As Short
        Dim CodAgenteCustodio As String
        Dim idCodRolParticipante As Short
        Dim idCodPeriodicidad As Short
        Dim mensajeError As String = String.Empty
        Dim permisoOK As Boolean = True

        ' The participant combo and source path are checked first, so these two cheap tests run
        ' before the file is parsed.
        If ReguladoPACmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un archivo de Posiciones Abiertas.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
            Exit Sub
        End If
        If ArchOrigenTxt.Text = "" Then
            MsgBox("Debe escoger un archivo de Posiciones Abiertas para remitir.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
            Exit Sub
        End If

        Dim numLineas As Short
        Dim entPA As New EntidadPaqPosAbierta

        ' The file is validated before the tree is looked at. On failure the text log is shown and
        ' nothing is added.
        If ControlPosicionesAbiertas.ValidarPA(ArchOrigenTxt.Text, DTPFechaPA.Value, mensajeError, numLineas, entPA) Then

            If ArbolPA.Nodes.Count > 0 Then
                ' Takes the text before the first colon as the custodian code. For example, "045 :
                ' Name" gives "045". The combo text must contain a colon, otherwise Mid receives a
                ' negative length.
                CodAgenteCustodio = Trim(Mid(ReguladoPACmbo.Text, 1, InStr(ReguladoPACmbo.Text, ":") - 1))
                idCodRolParticipante = ControlAdminXML.getRolRegulado(CodAgenteCustodio)

                ' Same "code:description" parsing as in the creation routine. The package's
                ' periodicity is then looked up for comparison.
                idCodPaquete = CShort(Split(PaquetePACmbo.Text, ":")(0))
                idCodPeriodicidad = ControlAdminXML.getPeriodicidadXPaquetePA(idCodPaquete)

                ' A package whose periodicity differs from the project's stored periodicity is
                ' refused, so every package in one project shares a periodicity.
                If ControlPosicionesAbiertas.CoPeriodicidadProyectoPA <> idCodPeriodicidad Then
                    MsgBox("No se puede agregar el paquete pues posee periodicidad diferente a los paquetes ya incluidos en el proyecto.")
                    permisoOK = False
                End If

                If permisoOK Then
                    ' The participant's role must be allowed to deliver this package. If it is
                    ' not, a warning names both the code and the package number.
                    If ControlAdminXML.RolEntregaPaquete(idCodRolParticipante, idCodPaquete) Then
                        ' The participant nodes sit under idPadre, so the whole tree is searched.
                        ' When no node has this key, Find returns no node and reading the first
                        ' raises an error. That error sends control to the handler, which adds the
                        ' node. Key example: package 12 and custodian "045" give
                        ' "idPaquete_12_045".
                        On Error GoTo InsertaNodo
                        If ArbolPA.Nodes.Find("idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, True)(0).Index >= 0 Then
                            MsgBox("Ya existe un nodo para el Participante/Producto seleccionado.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")
                            Exit Sub
                        End If
                    Else
                        MsgBox("El Participante/Producto seleccionado (" & Trim(CodAgenteCustodio) & ") no está destinado a entregar el paquete seleccionado (" & idCodPaquete & ").", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
                    End If
                End If

            Else
                MsgBox("Debe crear un paquete antes de adjuntar archivos de Posiciones Abiertas.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
                Exit Sub
            End If

        Else

            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")

        End If

        Exit Sub

InsertaNodo:

        ' Creates the participant folder under the root, found by key anywhere in the tree. The
        ' same key is then used to find the folder again for each detail leaf.
        ArbolPA.Nodes.Find(key:="idPadre", searchAllChildren:=True)(0).Nodes.Add(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, text:=ReguladoPACmbo.Text, imageIndex:=icoFolderFull, selectedImageIndex:=icoFolderOpen)
        ' Detail leaf keys share the current numHijosPA value. With numHijosPA = 3, for example,
        ' they are "idInfo3Paq", "idInfo3Lineas" and "idInfo3Path".
        ArbolPA.Nodes.Find(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, searchAllChildren:=True)(0).Nodes.Add(key:="idInfo" & CStr(numHijosPA) & "Paq", text:="Paquete de información código " & PaquetePACmbo.Text, imageIndex:=icoFile, selectedImageIndex:=icoFileWritten)
        ArbolPA.Nodes.Find(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, searchAllChildren:=True)(0).Nodes.Add(key:="idInfo" & CStr(numHijosPA) & "Lineas", text:="Cantidad de Operaciones presentes en el archivo: " & CStr(numLineas), imageIndex:=icoFile, selectedImageIndex:=icoFileWritten)
        ArbolPA.Nodes.Find(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, searchAllChildren:=True)(0).Nodes.Add(key:="idInfo" & CStr(numHijosPA) & "Path", text:="Ubicación: " & ArchOrigenTxt.Text, imageIndex:=icoFile, selectedImageIndex:=icoFileWritten)
        ' Incrementing the counter keeps the next file's "idInfo" keys distinct from this file's.
        numHijosPA = numHijosPA + 1
        ArbolPA.ExpandAll()

    End Sub

    ''' <summary>
    ''' Removes a participant folder from the Posiciones Abiertas tree after confirmation. Only
    ''' nodes whose name contains "idPaquete" qualify, so the root and the "idInfo" leaves cannot be
    ''' removed this way.
    ''' </summary>
    Private Sub iExcluirArchivoPA()

        If ArbolPA.Nodes.Count > 0 Then
            ' InStr returns the match position, and any non-zero position counts as True here.
            If InStr(ArbolPA.SelectedNode.Name, "idPaquete") Then
                If MsgBox("¿Desea excluir el archivo seleccionado del proyecto?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Confirmación") = MsgBoxResult.Yes Then
                    QuitarNodo(ArbolPA.SelectedNode)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same exclusion rule for the Auxiliar de Custodia tree. It also resets the progress bar.
    ''' </summary>
    Private Sub iExcluirArchivoAuxiliarCustodia()

        If ArbolAuxiliarCustodia.Nodes.Count > 0 Then
            If InStr(ArbolAuxiliarCustodia.SelectedNode.Name, "idPaquete") Then
                If MsgBox("¿Desea excluir el archivo seleccionado del proyecto?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Confirmación") = MsgBoxResult.Yes Then

                    ProgressBarAC.Minimum = 0
                    ProgressBarAC.Value = 0

                    ' Errors raised while removing the node are caught and discarded, so the user
                    ' sees no message.
                    Try
                        QuitarNodo(ArbolAuxiliarCustodia.SelectedNode)
                    Catch ex As Exception

                    End Try

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the Posiciones Abiertas XML from the tree, saves it to the chosen directory, writes
    ''' the XML log and report, and then clears the project. The directory must exist and the root
    ''' must have at least one child before conversion starts.
    ''' </summary>
    Private Sub iProcesarArchivoPA()
        Dim MensajeBitacora As String
        Dim rutaDestino As String = String.Empty
        Dim docDestino As Xml.XmlDocument = Nothing


        If DirDestinoTxt.Text = "" Then
            MsgBox("Debe especificar un directorio destino.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")
        Else
            If System.IO.Directory.Exists(DirDestinoTxt.Text) Then
                If ArbolPA.Nodes.Count > 0 Then
                    ' Nodes(0) is the "idPadre" root, so this test requires at least one
                    ' participant folder under it.
                    If ArbolPA.Nodes(0).Nodes.Count > 0 Then

                        ' An empty return value means success. After this call the code relies on
                        ' docDestino and rutaDestino holding the document and the target path.
                        MensajeBitacora = ControlPosicionesAbiertas.ProcesarArbol(DirDestinoTxt.Text, ArbolPA.Nodes, docDestino, ControlPosicionesAbiertas.CoPeriodicidadProyectoPA, DTPFechaPA.Value, rutaDestino)
                        ' Any non-empty message means the conversion failed, and the XML log is
                        ' shown instead of saving.
                        If MensajeBitacora = "" Then
                            If System.IO.File.Exists(rutaDestino) Then
                                ' Answering No leaves both the existing file and the open project
                                ' untouched.
                                If MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Atención") = MsgBoxResult.Yes Then
                                    docDestino.Save(rutaDestino)
                                    Call ControlBitacora.CrearBitacoraXMLPA("\ConvertidorXML.log", rutaDestino)
                                    Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", ControlPosicionesAbiertas.GenerarReporteXMLPA(docDestino, rutaDestino))
                                    Call ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                    ' Clearing the project asks for its own confirmation. The
                                    ' saved file and log stay even if the user declines.
                                    iBorrarPaquetePA()
                                End If
                            Else
                                docDestino.Save(rutaDestino)
                                Call ControlBitacora.CrearBitacoraXMLPA("\ConvertidorXML.log", rutaDestino)
                                Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", ControlPosicionesAbiertas.GenerarReporteXMLPA(docDestino, rutaDestino))
                                Call ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                                iBorrarPaquetePA()
                            End If
                        Else
                            ControlBitacora.MostrarBitacora("\ConvertidorXML.log")
                        End If

                    Else
                        MsgBox("No ha incluido ningún archivo al proyecto.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Resultado")
                    End If
                Else
                    MsgBox("No ha incluido ningún archivo al proyecto.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Resultado")
                End If

            Else
                MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when a Posiciones Abiertas package is chosen, and warns otherwise. The two
    ''' functions below apply the same rule to the Auxiliar de Custodia and Carteras combos.
    ''' </summary>
    Private Function ChequearPaquetePA()

        ChequearPaquetePA = False

        If PaquetePACmbo.Text = "" Then
            MsgBox("Debe escoger un paquete de Posiciones Abiertas a Plazo.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
        Else
            ChequearPaquetePA = True
        End If

    End Function

    Private Function ChequearPaqueteAuxiliarCustodia()

        ChequearPaqueteAuxiliarCustodia = False

        If PaqueteAuxiliarCustodiaCmbo.Text = "" Then
            MsgBox("Debe escoger un paquete de Auxiliar de Custodia.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
        Else
            ChequearPaqueteAuxiliarCustodia = True
        End If

    End Function

    Private Function ChequearPaqueteIC()

        ChequearPaqueteIC = False

        If PaqueteCmbo.Text = "" Then
            MsgBox("Debe escoger un paquete de Carteras.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
        Else
            ChequearPaqueteIC = True
        End If

    End Function

    ''' <summary>
    ''' Adds a participant folder for a package that has no operations to report. It uses the same
    ''' checks as iIncluirArchivoPA but reads no source file.
    ''' </summary>
    Private Sub iIndicarCeroOperaciones()

        Dim idCodPaquete As Short
        Dim CodAgenteCustodio As String
        Dim idCodRolParticipante As Short
        Dim idCodPeriodicidad As Short
        Dim permisoOK As Boolean = True

        If ReguladoPACmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un archivo de Posiciones Abiertas.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
            Exit Sub
        End If

        If ArbolPA.Nodes.Count > 0 Then

            ' Same code and package parsing as in iIncluirArchivoPA, with the same requirement
            ' that both combo texts contain a colon.
            CodAgenteCustodio = Trim(Mid(ReguladoPACmbo.Text, 1, InStr(ReguladoPACmbo.Text, ":") - 1))
            idCodRolParticipante = ControlAdminXML.getRolRegulado(CodAgenteCustodio)

            idCodPaquete = CShort(Split(PaquetePACmbo.Text, ":")(0))
            idCodPeriodicidad = ControlAdminXML.getPeriodicidadXPaquetePA(idCodPaquete)

            If ControlPosicionesAbiertas.CoPeriodicidadProyectoPA <> idCodPeriodicidad Then
                MsgBox("No se puede agregar el paquete pues posee periodicidad diferente a los paquetes ya incluidos en el proyecto.")
                permisoOK = False
            End If

            If permisoOK Then
                If ControlAdminXML.RolEntregaPaquete(idCodRolParticipante, idCodPaquete) Then
                    ' This uses the same key lookup as the file-inclusion routine. A missing key
                    ' raises an error inside Find(...)(0), and the handler below then creates the
                    ' node.
                    On Error GoTo InsertaNodo
                    If ArbolPA.Nodes.Find("idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, True)(0).Index >= 0 Then
                        MsgBox("Ya existe un nodo para el Participante/Producto seleccionado.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Atención")
                        Exit Sub
                    End If
                Else
                    MsgBox("El Participante/Producto seleccionado (" & Trim(CodAgenteCustodio) & ") no está destinado a entregar el paquete seleccionado (" & idCodPaquete & ").", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
                End If
            End If


            Exit Sub

        Else
            MsgBox("Debe crear un paquete antes de adjuntar archivos de Posiciones Abiertas.", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Advertencia")
            Exit Sub
        End If
        Exit Sub

InsertaNodo:

        ArbolPA.Nodes.Find(key:="idPadre", searchAllChildren:=True)(0).Nodes.Add(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, text:=ReguladoPACmbo.Text, imageIndex:=icoFolderFull, selectedImageIndex:=icoFolderOpen)
        ArbolPA.Nodes.Find(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, searchAllChildren:=True)(0).Nodes.Add(key:="idInfo" & CStr(numHijosPA) & "Paq", text:="Paquete de información código " & PaquetePACmbo.Text, imageIndex:=icoFile, selectedImageIndex:=icoFileWritten)
        ' The "LineasX" key and the message take the place of the line-count and path leaves. No
        ' "Path" leaf is written because no file is attached.
        ArbolPA.Nodes.Find(key:="idPaquete_" & CStr(idCodPaquete) & "_" & CodAgenteCustodio, searchAllChildren:=True)(0).Nodes.Add(key:="idInfo" & CStr(numHijosPA) & "LineasX", text:="No hay información de Posiciones Abiertas que reportar.", imageIndex:=icoFile, selectedImageIndex:=icoFileWritten)
        ' The counter advances just as it does for a real file, so "idInfo" keys stay unique
        ' across both kinds of entries.
        numHijosPA = numHijosPA + 1
        Exit Sub

    End Sub

    ''' <summary>
    ''' Opens the custodian window modally, so this call does not return until that window is
    ''' closed.
    ''' </summary>
    Private Sub iVerCustodios()

        Dim verCustodioForm As frmCustodios

        verCustodioForm = New frmCustodios
        verCustodioForm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Limits the text box to digits and one decimal point; backspace (code 8) always passes. A
    ''' refused key has its code set to 0, which becomes a null KeyChar with Handled set to True, so
    ''' nothing is typed.
    ''' </summary>
    Private Sub txtValorRiesgo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtValorRiesgo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Const FilterString As String = "0123456789."

        ' Code 46 is the period. A second period is refused; a first one falls through unchanged.
        If KeyAscii = 46 Then 'si es punto

            If InStr(txtValorRiesgo.Text, ".") Then
                MsgBox("Solo puede digitar números y un punto decimal")
                KeyAscii = 0
                GoTo CloseEdit1
            End If

        ElseIf KeyAscii <> 8 Then

            ' Anything outside "0123456789." is refused with a message, other than the period and
            ' backspace, which are handled above.
            If InStr(FilterString, Chr(KeyAscii)) = 0 Then
                MsgBox("Solo puede digitar números y un punto decimal")
                KeyAscii = 0
                GoTo CloseEdit1 'descartar de .text
            Else
                ' The digit check looks at the whole current text, not the caret position. With
                ' "1.234", typing "5" is refused because "234" already has more than two
                ' characters.
                If Len(txtValorRiesgo.Text) > 0 And InStr(txtValorRiesgo.Text, ".") Then
                    If Len(Split(txtValorRiesgo.Text, ".")(1)) > 2 Then
                        KeyAscii = 0
                        GoTo CloseEdit1
                    Else
                        GoTo CloseEdit1
                    End If
                Else
                    GoTo CloseEdit1
                End If

            End If
        Else
            GoTo CloseEdit1
        End If

CloseEdit1:
        ' All paths meet here. Code 0 suppresses the key, and any other code writes back the same
        ' character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    ''' <summary>
    ''' Same filter as txtValorRiesgo_KeyPress, applied to the capital requirement box.
    ''' </summary>
    Private Sub txtReqCapital_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtReqCapital.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Const FilterString As String = "0123456789."

        If KeyAscii = 46 Then 'si es punto

            If InStr(txtReqCapital.Text, ".") Then
                MsgBox("Solo puede digitar números y un punto decimal")
                KeyAscii = 0
                GoTo CloseEdit1
            End If

        ElseIf KeyAscii <> 8 Then

            If InStr(FilterString, Chr(KeyAscii)) = 0 Then
                MsgBox("Solo puede digitar números y un punto decimal")
                KeyAscii = 0
                GoTo CloseEdit1 'descartar de .text
            Else
                If Len(txtReqCapital.Text) > 0 And InStr(txtReqCapital.Text, ".") Then
                    If Len(Split(txtReqCapital.Text, ".")(1)) > 2 Then
                        KeyAscii = 0
                        GoTo CloseEdit1
                    Else
                        GoTo CloseEdit1
                    End If
                Else
                    GoTo CloseEdit1
                End If

            End If
        Else
            GoTo CloseEdit1
        End If

CloseEdit1:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    ''' <summary>
    ''' The destination folder is changed only when the dialog returns OK, so cancelling keeps the
    ''' previous path.
    ''' </summary>
    Private Sub BuscarDirBtnNEW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuscarDirBtnNEW.Click

        If (FolderDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then DirDestinoTxt.Text = FolderDlg.SelectedPath
    End Sub

    ''' <summary>
    ''' Cancelling the file dialog exits early and leaves the current source path as it was.
    ''' </summary>
    Private Sub BuscarTxtBtnNEW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuscarTxtBtnNEW.Click

        If (AbrirCartDlgOpen.ShowDialog() <> Windows.Forms.DialogResult.OK) Then Exit Sub
        ArchOrigenTxt.Text = AbrirCartDlgOpen.FileName

    End Sub

#End Region
#Region "Microsoft Windows Form Designer "

#End Region

End Class
