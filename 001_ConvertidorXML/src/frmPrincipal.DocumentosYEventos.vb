Imports System.IO
Imports System.Xml
Imports NORREVAN.Ingresadores.ValidacionesAC
Imports System.Runtime.InteropServices
Imports OfficeOpenXml

Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "Declaraciones mdi"

    'En esta declaración va todo aquello que no corresponda con Operaciones sobre Menu, Herramientas
    'y que por otros módulos no se pueda declarar en la parte central del mdi

    Private Sub SalvarParamsConf()

        'Cerraremos con seguridad la aplicación, guardando la ultima ruta en la que se trabajó y la última ruta
        'de destino del convertidor xml.

        On Error GoTo 0
        'Obteniendo la última ruta raíz de la que se haya importado el archivo incluido
        If AbrirCartDlgOpen.FileName <> "" Then setUltimaRutaOrigen(System.IO.Path.GetDirectoryName(AbrirCartDlgOpen.FileName))
        'estableciendo la última ruta de destino
        setUltimaRutaDestino(DirDestinoTxt.Text)

    End Sub

    Private Sub iSalir()
        Me.Close()
    End Sub

    Private Sub iAcercaDe()
        Dim newAbout As New frmAbout
        newAbout.ShowDialog()
    End Sub

    Function getRutaManual() As String


        Try

            ' If the configuration cannot be read, the message is shown and String.Empty is
            ' returned instead of a path.
            getRutaManual = obtenerConf("\Conf\ConvertidorCarteras.config", "Conf/Manual")

        Catch e As Exception
            MsgBox("El archivo de configuración de la aplicación está corrupto.  No podrá acceder al manual.", MsgBoxStyle.Critical)
            getRutaManual = String.Empty
        End Try


    End Function
    Private Sub iAyuda()
        ' The parameters go as "" rather than Nothing, which Mono cannot marshal back.
        ShellExecute(Handle.ToInt32, "Open", getRutaManual(), _
      "", ".", SW_SHOWNORMAL)
    End Sub

    Private Sub iBorrarPaquete()

        'Borra todos los nodos de los arboles
        If (MsgBox("¿Desea borrar el paquete actual?", MsgBoxStyle.YesNo, "Eliminar Paquete") = MsgBoxResult.Yes) Then

            ArbolXML.Nodes.Clear() 'Borra el arbol de procesamiento

            FechaCartera.Enabled = True

            ' The toolbar item is addressed by position: the second item of TBPrincipal is the
            ' configuration update button.
            TBPrincipal.Items(1).Enabled = True

        End If

    End Sub

    Private Sub iBorrarPaqueteIM()

        'Borra todos los nodos de los arboles
        If (MsgBox("¿Desea borrar el paquete actual?", MsgBoxStyle.YesNo, "Eliminar Paquete") = MsgBoxResult.Yes) Then

            ArbolIM.Nodes.Clear() 'Borra el arbol de procesamiento

            PeriodoIMCmbo.Enabled = True
            AnoIMCmbo.Enabled = True
            ' The toolbar item is addressed by position: the second item of TBPrincipal is the
            ' configuration update button.
            TBPrincipal.Items(1).Enabled = True
            PaqueteIMCmbo.Enabled = True

        End If

    End Sub
    Private Sub iActualizarConf()

        Dim ErrConf As String = String.Empty

        AbrirConfDlgOpen.FileName = ""
        AbrirConfDlgOpen.ShowDialog()

        If AbrirConfDlgOpen.FileName <> "" Then

            ' The combos are filled again from the new configuration. After a successful load
            ' every open package is discarded before the tabs are checked, because those packages
            ' were built from the old entries. On failure ErrConf is shown and the trees stay
            ' as they were.
            If ActualizarConfiguracion(AbrirConfDlgOpen.FileName, ErrConf, ReguladoCmbo, ReguladoDocCmbo, PaqueteCmbo, PaqueteDocCmbo, PeriodoDocCmbo, FondosInmobiliariosCmbo, PaqueteIMCmbo _
           , PeriodoIMCmbo, ReguladoPACmbo, PaquetePACmbo, ReguladoAuxiliarCustodiaCmbo, PaqueteAuxiliarCustodiaCmbo, PaqueteIECombo, PeriodoIECombo, AnoIECombo, ProductosIECombo, Me) = True Then
                ' Clears all six trees without asking for confirmation, unlike the iBorrarPaquete*
                ' routines.
                BorrarTodoProyecto()
                VerificarTabs()
                MostrarNombreParticipante(DeParticipante)
                MsgBox("El archivo de configuración ha sido actualizado.")
            Else
                MsgBox(ErrConf)
            End If

        End If

    End Sub

    Private Function validarSinArboles() As Boolean

        ' True only when all six processing trees are empty.
        Return ArbolROII.Nodes.Count = 0 AndAlso ArbolAuxiliarCustodia.Nodes.Count = 0 AndAlso ArbolDocs.Nodes.Count = 0 AndAlso ArbolIM.Nodes.Count = 0 AndAlso ArbolPA.Nodes.Count = 0 AndAlso ArbolXML.Nodes.Count = 0

    End Function
    Private Sub BorrarTodoProyecto()

        ' Each routine clears one tree and enables the selectors that were locked when its package
        ' was created.
        iBorrarArbolEInicializarAC()
        iBorrarArbolEInicializarID()
        iBorrarArbolEInicializarIM()
        iBorrarArbolEInicializarPA()
        iBorrarArbolEInicializarIC()
        iBorrarArbolEInicializarSeccionROII()

    End Sub

    Private Sub iBorrarArbolEInicializarIM()

        ArbolIM.Nodes.Clear() 'Borra el arbol de procesamiento

        PaqueteIMCmbo.Enabled = True 'Habilita los combos para que se
        PeriodoIMCmbo.Enabled = True 'seleccione un proyecto
        AnoIMCmbo.Enabled = True
        FondosInmobiliariosCmbo.Enabled = True

    End Sub

    Private Sub iBorrarArbolEInicializarPA()

        'Borra todos los nodos de los arboles
        ArbolPA.Nodes.Clear() 'Borra el arbol de procesamiento

        'Habilita la fecha y el regulado para que se seleccione 
        'un proyecto
        DTPFechaPA.Enabled = True
        ReguladoPACmbo.Enabled = True
        PaquetePACmbo.Enabled = True

    End Sub

    Private Sub iBorrarArbolEInicializarIC()

        'Borra todos los nodos de los arboles
        ArbolXML.Nodes.Clear() 'Borra el arbol de procesamiento

        'Habilita la fecha y el regulado para que se seleccione 
        'un proyecto
        FechaCartera.Enabled = True
        ReguladoCmbo.Enabled = True
        PaqueteCmbo.Enabled = True
        txtValorRiesgo.Enabled = True
        txtReqCapital.Enabled = True

    End Sub

    Private Sub iBorrarArbolEInicializarAC()

        'Borra todos los nodos de los arboles
        ArbolAuxiliarCustodia.Nodes.Clear() 'Borra el arbol de procesamiento

        'Habilita la fecha y el regulado para que se seleccione 
        'un proyecto
        DTPFechaAuxiliarCustodia.Enabled = True
        ReguladoAuxiliarCustodiaCmbo.Enabled = True
        PaqueteAuxiliarCustodiaCmbo.Enabled = True

    End Sub

    Private Sub iBorrarArbolEInicializarID()

        'Borra todos los nodos de los arboles
        ArbolDocs.Nodes.Clear() 'Borra el arbol de procesamiento

        'Habilita el paquete, el periodo y el regulado para que se seleccione 
        'un proyecto
        PaqueteDocCmbo.Enabled = True
        AnoDocCmbo.Enabled = True
        PeriodoDocCmbo.Enabled = True
        ReguladoDocCmbo.Enabled = True

    End Sub

    ''' <summary>
    ''' The controller holds the included file, so it is replaced by a new one.
    ''' </summary>
    Private Sub iBorrarArbolEInicializarSeccionROII()

        ArbolROII.Nodes.Clear() 'Borra el arbol de procesamiento

        ROII_dtpicker.Enabled = True
        ROII_paqueteCmbo.Enabled = True
        ROII_rolIntermediarioCmbo.Enabled = True
        cntrlOperInter = New NORREVAN.ROII.CntrlOperacionesInternacionales.CntrlOperacionesInternacionales

    End Sub

    Private Sub frmPrincipal_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' An exception from saving the last paths is not handled here.
        SalvarParamsConf()

    End Sub


    Private Sub MostrarAños()

        Dim añoCorriente As Short 'Variable que almacena el año que está corriendo
        Dim I As Short 'Variable que almacena el índice de un for

        añoCorriente = Year(Now) 'Obteniendo el año que está corriendo

        'colocando los tres años anteriores y el año corriente en el combo de años
        For I = 0 To 3

            AnoDocCmbo.Items.Add(CStr(añoCorriente - I))
            AnoIMCmbo.Items.Add(CStr(añoCorriente - I))

        Next

    End Sub

#End Region

#Region "Funciones de Documentos"

    Private Sub iCrearPaqueteDoc()

        'Pregunta si el usuario desea crear un proyecto, indicándole claramente que un proyecto ya abierto
        'será cerrado

        If ChequearPaqueteDoc() = True Then 'Valida que no existan paquetes del mismo periodo y año
            ' A count of one or more means a package already exists, so it is replaced only after
            ' confirmation.
            If ArbolDocs.Nodes.Count >= 1 Then
                If MsgBox("¿Desea eliminar el paquete que estaba editando?", _
                MsgBoxStyle.OkCancel, "Nuevo Paquete") = vbOK Then
                    CrearPaqueteDoc()
                End If
            Else
                CrearPaqueteDoc()

            End If
        End If

    End Sub
    Private Sub CrearPaqueteDoc()

        'Se posiciona con el Arbol de procesamiento antes el paquete documental a crear
        ArbolDocs.Nodes.Clear() 'Borra el arbol de procesamiento
        ' Split(...)(1) needs a colon in the period text, or it raises an index error. The root
        ' key "idPadre" is what iIncluirArchivoDoc searches for when it adds children.
        ArbolDocs.Nodes.Add("idPadre", "Paquetes de Información Documental de " & CoParticipante & " para el periodo" & Split(PeriodoDocCmbo.Text, ":")(1) & " del " & AnoDocCmbo.Text, icoPaquete, icoPaquete)  'Pone el nodo papa

        'del proyecto documental
        ArbolDocs.Nodes("idPadre").Expand() 'Expande el nodo papa del proyecto
        ArbolDocs.SelectedNode = ArbolDocs.Nodes("idPadre")
        numHijos = 1 'Asigna en uno para la numeración de los hijos
        PeriodoDocCmbo.Enabled = False 'Deshabilita los combos para ser seleccionados
        AnoDocCmbo.Enabled = False

        'Inicializa las variables para proyectos documentales
        CoPeriodicidadProyectoDoc = getPeriodicidadXPaqueteDocumental(Split(PaqueteDocCmbo.Text, ":")(0))
        ' Period, year and periodicity are captured when the package is created. ProcesarArbol
        ' later uses them, and new entries are checked against them. This is why the period and
        ' year combos are locked just above.
        NuPeriodoProyectoDoc = CShort(Split(PeriodoDocCmbo.Text, ":")(0))
        NuAnoProyectoDoc = CShort(AnoDocCmbo.Text)

    End Sub

    Private Sub iBorrarPaqueteDoc()

        'Pregunta si el usuario desea borrar un paquete, indicándole claramente que todo el árbol
        'será borrado

        'Borra todos los nodos de los arboles
        If MsgBox("¿Desea borrar el proyecto actual?", _
            MsgBoxStyle.YesNo, "Eliminar Proyecto") = MsgBoxResult.Yes Then
            'Borra el arbol de procesamiento solicitando
            ArbolDocs.Nodes.Clear()
            'Habilita los combos de periodo y año
            PeriodoDocCmbo.Enabled = True
            AnoDocCmbo.Enabled = True
        End If

    End Sub

    Private Sub iIncluirArchivoDoc()

        'Se selecciono la opcion de incluir archivo así que se solicita el archivo o carpeta a incluir
        'validando a su vez que dicho archivo o carpeta existe

        Dim codigo As String 'Almacena el codigo del regulado
        Dim paq As Short
        Dim CoPerioPaq As Short
        Dim ErrMsg As String = String.Empty

        Dim ContinuarCargandoNodo As Boolean = True ' Bandera para saber si continuar con la carga del nodo

        If ReguladoDocCmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un documento.", _
                  MsgBoxStyle.Exclamation, "Advertencia")
            Exit Sub
        End If

        'Verificando que el paquete destino a tomar no esté vacio
        If ArchOrigenTxt.Text = "" Then
            MsgBox("Debe escoger un documento para remitir.", _
                  MsgBoxStyle.Exclamation, "Advertencia")
            Exit Sub
        End If

        If iValidarArchivoDocumental(ArchOrigenTxt.Text, ErrMsg) Then

            ' Si ya existe un paquete creado


            If ArbolDocs.Nodes.Count > 0 Then

                ' The regulated code is the trimmed text before the first colon, so "123 : Nombre"
                ' gives "123". The combo entries are expected to follow the "code:description"
                ' format.
                codigo = Trim(Mid(ReguladoDocCmbo.Text, 1, InStr(ReguladoDocCmbo.Text, ":") - 1))

                Dim rol As Short = getRolRegulado(codigo) ' 'Obtiene el rol del regulado seleccionado

                paq = CShort(Split(PaqueteDocCmbo.Text, ":")(0)) ' 'Obtiene el código del paquete a intentar insertar

                CoPerioPaq = getPeriodicidadXPaqueteDocumental(paq)

                ' Every entry in a documentary project must share the periodicity taken from the
                ' package chosen when the project was created in CrearPaqueteDoc.
                If (ControlInfoDocumental.CoPeriodicidadProyectoDoc <> CoPerioPaq) Then

                    MsgBox("No se puede agregar el paquete pues posee periodicidad diferente a los paquetes ya incluidos en el proyecto.")

                    ContinuarCargandoNodo = False


                End If


                If ContinuarCargandoNodo Then
                    If RolEntregaPaquete(rol, paq) Then
                        ' The node is added only through the error handler, set only here: when no
                        ' child has this key, Nodes(key) returns Nothing and reading Index raises
                        ' an error. That error jumps to InsertaNodo. A key that already exists
                        ' leaves Index >= 0, so the warning is shown and nothing is added.
                        On Error GoTo InsertaNodo
                        If ArbolDocs.Nodes(0).Nodes("idPaquete_" & CStr(paq) & "_" & codigo).Index >= 0 Then
                            MsgBox("Ya existe un nodo para el Participante/Producto seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                        End If
                    Else
                        MsgBox("El Participante/Producto seleccionado (" & Trim(codigo) & ") no está destinado a entregar el paquete seleccionado (" & CStr(paq) & ").", MsgBoxStyle.Exclamation, "Advertencia")
                    End If

                End If


            Else 'Como el número de hijos es cero entonces asigno la dirección del elemento inicial

                MsgBox("Debe crear un paquete antes de adjuntar documentos.", MsgBoxStyle.Exclamation, _
                    "Advertencia")

            End If

        Else

            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Advertencia")
        End If


        ' Ends the normal path here so that execution does not fall into the InsertaNodo label.
        Exit Sub

        'Sino, inserto el tipo de nodo correspondiente
InsertaNodo:

        ' Reached only through On Error from the duplicate check above, since Exit Sub keeps the
        ' normal path out. Keys follow idPaquete_<paq>_<codigo>, for example package 7 and code
        ' "123" give "idPaquete_7_123". That key lets the duplicate check find the entry again.
        ArbolDocs.Nodes.Find("idPadre", True)(0).Nodes.Add("idPaquete_" & CStr(paq) & "_" & codigo, ReguladoDocCmbo.Text, icoFolderFull, icoFolderOpen)
        ' numHijosDoc goes into the child keys and is bumped after each insert. This keeps the
        ' Path and Paq keys distinct between entries, for example idInfo1Path and then
        ' idInfo2Path.
        ArbolDocs.Nodes.Find("idPaquete_" & CStr(paq) & "_" & codigo, True)(0).Nodes.Add("idInfo" & CStr(numHijosDoc) & "Path", "Ubicación: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
        ArbolDocs.Nodes.Find("idPaquete_" & CStr(paq) & "_" & codigo, True)(0).Nodes.Add("idInfo" & CStr(numHijosDoc) & "Paq", "Paquete de información código " & PaqueteDocCmbo.Text, icoFile, icoFileWritten)
        numHijosDoc = numHijosDoc + 1
        'Expande el árbol completo
        ArbolDocs.ExpandAll()

    End Sub

    Private Sub iExcluirArchivoDoc()

        'Se selecciono la opcion de excluir archivo así que se solicita confirmación

        Try

            If ArbolDocs.Nodes.Count > 0 Then
                ' Only nodes whose key contains "idPaquete" are removed, which takes a whole
                ' participant entry along with its children. The root and the info children are
                ' ignored. If no node is selected, the error is caught and the generic message is
                ' shown.
                If InStr(ArbolDocs.SelectedNode.Name, "idPaquete") <> 0 Then


                    If MsgBox("¿Desea excluir el documento seleccionado del proyecto?", _
                    MsgBoxStyle.YesNo, "Confirmación") = MsgBoxResult.Yes Then
                        QuitarNodo(ArbolDocs.SelectedNode)
                    End If
                End If
            End If

        Catch e As Exception
            MsgBox("No se pudo eliminar el archivo del paquete.", MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    Private Sub iProcesarArchivoDoc()

        'Se posiciona sobre el Arbol de procesamiento y usando el motor de procesamiento
        'crea la estructura de destino en el disco duro

        ' Procesar el archivo XML
        Dim MsgErr As String = String.Empty

        Dim xmlDoc As XmlDocument = New XmlDocument()

        Dim NombreArch As String = String.Empty

        If DirDestinoTxt.Text = "" Then  'Detiene el flujo, el directorio destino no es valido
            MsgBox("Debe especificar un directorio destino.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        ElseIf Not Directory.Exists(DirDestinoTxt.Text) Then
            MsgBox("El directorio destino no existe. Por favor, especifique un directorio válido.", MsgBoxStyle.Exclamation, "Atención")
            Exit Sub
        Else

            If ArbolDocs.Nodes.Count > 0 Then

                'Verificando que el nodo padre este lleno

                If ArbolDocs.Nodes(0).Nodes.Count > 0 Then

                    ' An empty string means success, and the XML to write is in xmlDoc. Any other
                    ' value is treated as an error, nothing is saved, and only the log is shown.
                    MsgErr = ControlInfoDocumental.ProcesarArbol(DirDestinoTxt.Text, ArbolDocs.Nodes, xmlDoc, CoPeriodicidadProyectoDoc, NuPeriodoProyectoDoc, NuAnoProyectoDoc, NombreArch)

                    ' Si no hubo error
                    If MsgErr = "" Then
                        ' Si ya existe, preguntar antes de sobreescribir
                        If File.Exists(NombreArch) Then
                            If MsgBox("El archivo destino ya existe, ¿desea sobreescribirlo?", vbYesNo, "Atención") = MsgBoxResult.Yes Then
                                ' The file is saved first, and then the log entry and report are
                                ' written for that same path. The package is cleared last.
                                xmlDoc.Save(NombreArch)
                                CrearBitacoraXMLDocumental("\ConvertidorXML.log", NombreArch)
                                AdjuntarTextoBitacora("\ConvertidorXML.log", GenerarReporteXMLDocumental(xmlDoc, NombreArch))
                                MostrarBitacora("\ConvertidorXML.log")
                                ' iBorrarPaqueteDoc asks for confirmation again, so the user may
                                ' keep the tree after a successful save.
                                iBorrarPaqueteDoc()
                            End If
                        Else
                            xmlDoc.Save(NombreArch)
                            CrearBitacoraXMLDocumental("\ConvertidorXML.log", NombreArch)
                            AdjuntarTextoBitacora("\ConvertidorXML.log", GenerarReporteXMLDocumental(xmlDoc, NombreArch))
                            MostrarBitacora("\ConvertidorXML.log")
                            iBorrarPaqueteDoc()
                        End If
                    Else

                        MostrarBitacora("\ConvertidorXML.log")

                    End If


                Else
                    MsgBox("No ha incluido ningún documento al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                    Exit Sub


                End If
            Else
                MsgBox("No ha incluido ningún documento al proyecto.", MsgBoxStyle.Exclamation, "Resultado")
                Exit Sub
            End If

        End If

    End Sub

#End Region

#Region "Funciones de Posiciones Abiertas"

    Private Sub iCrearPaquetePA()

        'Pregunta si el usuario desea crear un paquete, indicándole que el paquete en edición
        'será eliminado

        If ChequearFechasPA("PA") Then
            Dim paquetePA As Short 'Código del paquete seleccionado
            If ArbolPA.Nodes.Count >= 1 Then
                ' Cancel keeps the package being edited unchanged.
                If MsgBox("¿Desea eliminar el paquete que estaba editando?", _
                MsgBoxStyle.OkCancel, "Nuevo Paquete") = MsgBoxResult.Ok Then
                    ArbolPA.Nodes.Clear() 'Borra el arbol de procesamiento
                    ArbolPA.Nodes.Add("idPadre", "Paquetes de Posiciones Abiertas a Plazo de " & CoParticipante & " para el periodo con corte " & DTPFechaPA.Value.ToString("dd/MM/yyyy"), icoPaquete, icoPaquete)
                    ArbolPA.Nodes("idPadre").Expand()
                    ArbolPA.SelectedNode = ArbolPA.Nodes("idPadre")
                    numHijos = 1
                    ' The cut-off date is locked so that every file in the package refers to the
                    ' same date. Only clearing the package enables it again.
                    DTPFechaPA.Enabled = False
                    ' The package code is the number before the first colon, and it sets the
                    ' project's periodicity.
                    paquetePA = CShort(Split(PaquetePACmbo.Text, ":")(0))
                    CoPeriodicidadProyectoPA = getPeriodicidadXPaquetePA(paquetePA)
                End If
            Else
                ArbolPA.Nodes.Clear() 'Borra el arbol de procesamiento
                ArbolPA.Nodes.Add("idPadre", "Paquetes de Posiciones Abiertas a Plazo de " & CoParticipante & " para el periodo con corte " & DTPFechaPA.Value.ToString("dd/MM/yyyy"), icoPaquete, icoPaquete)
                ArbolPA.Nodes("idPadre").Expand()
                ArbolPA.SelectedNode = ArbolPA.Nodes("idPadre")
                numHijos = 1
                DTPFechaPA.Enabled = False
                paquetePA = CShort(Split(PaquetePACmbo.Text, ":")(0))
                CoPeriodicidadProyectoPA = getPeriodicidadXPaquetePA(paquetePA)
            End If
        End If

    End Sub

#End Region

#Region "Manejo de eventos del sistema"
    Private Sub TBDocumentos_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TBDocumentos_Button5.Click, _TBDocumentos_Button4.Click, _TBDocumentos_Button3.Click, _TBDocumentos_Button2.Click, _TBDocumentos_Button1.Click

        Dim tsb As ToolStripItem = DirectCast(eventSender, ToolStripItem)
        ' Options go by position, counting every item in the owner's Items plus one. Adding,
        ' removing or reordering toolbar items in the designer shifts which routine each button
        ' runs. Positions without a Case do nothing.
        Dim indexOption As Short = tsb.Owner.Items.IndexOf(tsb) + 1

        Select Case indexOption
            Case 1
                iCrearPaqueteDoc()
            Case 2
                iBorrarPaqueteDoc()
            Case 3
                iIncluirArchivoDoc()
            Case 4
                iExcluirArchivoDoc()
            Case 5
                iProcesarArchivoDoc()
        End Select

    End Sub
    Private Sub TBFondos_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TBFondos_Button8.Click, _TBFondos_Button7.Click, _TBFondos_Button6.Click, _TBFondos_Button5.Click, _TBFondos_Button4.Click, _TBFondos_Button3.Click, _TBFondos_Button2.Click, _TBFondos_Button1.Click

        Dim tsb As ToolStripItem = DirectCast(eventSender, ToolStripItem)
        Dim indexOption As Short = tsb.Owner.Items.IndexOf(tsb) + 1

        Select Case indexOption
            Case 1
                iCrearPaquete()
            Case 2
                iBorrarPaquete()
            Case 3
                iValidarArchivoCarteras()
            Case 4
                iIncluirArchivo()
            Case 5
                iExcluirArchivo()
            Case 6
                iProcesarArchivo()
            Case 8
                iVerCustodios()
        End Select
    End Sub

    Private Sub TBPosAbiertas_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TBPosAbiertas_Button1.Click, _TBPosAbiertas_Button2.Click, _TBPosAbiertas_Button3.Click, _TBPosAbiertas_Button4.Click, _TBPosAbiertas_Button5.Click, _TBPosAbiertas_Button6.Click, _TBPosAbiertas_Button7.Click

        Dim tsb As ToolStripItem = DirectCast(eventSender, ToolStripItem)
        Dim indexOption As Short = tsb.Owner.Items.IndexOf(tsb) + 1

        Select Case indexOption
            Case 1
                iCrearPaquetePA()
            Case 2
                iBorrarPaquetePA()
            Case 3
                iValidarArchivoPA()
            Case 4
                iIncluirArchivoPA()
            Case 5
                iExcluirArchivoPA()
            Case 6
                iIndicarCeroOperaciones()
            Case 7
                iProcesarArchivoPA()
        End Select

    End Sub
    Private Sub TBAuxiliarDeCustodia_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TBAuxiliarCustodia_Button7.Click, _TBAuxiliarCustodia_Button5.Click, _TBAuxiliarCustodia_Button4.Click, _TBAuxiliarCustodia_Button3.Click, _TBAuxiliarCustodia_Button2.Click, _TBAuxiliarCustodia_Button1.Click

        Dim tsb As ToolStripItem = DirectCast(eventSender, ToolStripItem)
        Dim indexOption As Short = tsb.Owner.Items.IndexOf(tsb) + 1

        Select Case indexOption
            Case 1
                iCrearPaqueteAuxiliarCustodia()
            Case 2
                iBorrarPaqueteAuxiliarCustodia()
            Case 3
                iValidarArchivoAuxiliarCustodia()
            Case 4
                iIncluirArchivoAuxiliarCustodia()
            Case 5
                iExcluirArchivoAuxiliarCustodia()
            Case 6
                iProcesarArchivoAuxiliarCustodia()
        End Select
    End Sub
    ''' <summary>
    ''' Realiza el tratamiento de click sobre la barra de herramientas principal
    ''' </summary>
    ''' <param name="eventSender">Barra sobre la que se ha realizado el evento</param>
    ''' <param name="eventArgs">Argumentos del evento</param>
    ''' <remarks>Este manejador es compartido por todos los botones</remarks>
    Private Sub TBPrincipal_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TBPrincipal_Button8.Click, _TBPrincipal_Button7.Click, _TBPrincipal_Button6.Click, _TBPrincipal_Button5.Click, _TBPrincipal_Button4.Click, _TBPrincipal_Button3.Click, _TBPrincipal_Button2.Click, _TBPrincipal_Button1.Click

        Dim tsb As ToolStripItem = DirectCast(eventSender, ToolStripItem)
        Dim indexOption As Short = tsb.Owner.Items.IndexOf(tsb) + 1
        Select Case indexOption
            Case 2
                iActualizarConf()
            Case 4
                iAcercaDe()
            Case 6
                iAyuda()
            Case 8 'Le han dado click al botón de cerrar
                iSalir()
        End Select

    End Sub


#End Region

#Region "Validaciones previas a la incorporación de items"
    Private Sub TMInmuebles_ButtonClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _TMInmuebles_Button1.Click, _TMInmuebles_Button2.Click, _TMInmuebles_Button3.Click, _TMInmuebles_Button4.Click, _TMInmuebles_Button5.Click, _TMInmuebles_Button6.Click, _TMInmuebles_Button7.Click, _TMInmuebles_Button8.Click, _TMInmuebles_Button9.Click, _TMInmuebles_Button10.Click, _TMInmuebles_Button11.Click, _TMInmuebles_Button12.Click

        Dim tsb As ToolStripItem = DirectCast(eventSender, ToolStripItem)
        Dim indexOption As Short = tsb.Owner.Items.IndexOf(tsb) + 1

        Select Case indexOption
            Case 1
                iCrearPaqueteIM()
            Case 2
                iBorrarPaqueteIM()
            Case 4
                iValidarArchivoInmuebles()
            Case 5
                iValidarArchivoInquilinos()
            Case 7
                iIncluirArchivoINMUEBLE()
            Case 8
                iIncluirArchivoINQUILINO()
            Case 9
                iIncluirArchivoMOROSIDAD()
            Case 10
                iIncluirArchivoMOROSIDADVacio()
            Case 12
                iExcluirArchivoIM()
            Case 14
                iProcesarArchivoInmobiliario()
            Case 16
                iExportarEstructuraInmobiliaria()
        End Select
    End Sub
#End Region

    Private Sub PaqueteDocCmbo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PaqueteDocCmbo.Leave
        ' The period list is rebuilt from the package code before the colon. Leaving the combo
        ' empty keeps the previous periods.
        If PaqueteDocCmbo.Text <> "" Then
            Call LlenarPeriodosDoc(PeriodoDocCmbo, CShort(Split(PaqueteDocCmbo.Text, ":")(0)))
        End If
    End Sub

    ''' <summary>
    ''' The file filter is refreshed only when the tab changes. On tab 5 it depends on
    ''' ROII_chk_usar_excel, so toggling that box without switching tabs keeps the old filter.
    ''' </summary>
    Private Sub Tabs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tabs.SelectedIndexChanged

        'Variable que almacena la última pestaña visitada


        Static tabActual As Short = CShort(Tabs.SelectedIndex)

        'Selecciona el filtro adecuado según el tab al que se ingresó

        If Tabs.SelectedIndex = 0 Then

            AbrirCartDlgOpen.Filter = "Texto (*.txt)|*.txt"

        ElseIf Tabs.SelectedIndex = 1 Then

            AbrirCartDlgOpen.Filter = "Texto (*.txt)|*.txt"

        ElseIf Tabs.SelectedIndex = 2 Then
            AbrirCartDlgOpen.Filter = "Documento Word (*.doc;*.docx)|*.doc;*.docx|Documento Excel (*.xls;*.xlsx)|*.xls;*.xlsx|Presentación PowerPoint (*.ppt;*.pps;*.pptx)|*.ppt;*.pps;*.pptx|Documento Acrobat (*.pdf)|*.pdf|Texto enriquecido (*.rtf)|*.rtf|Texto (*.txt)|*.txt|Todos los archivos|*.*"
        ElseIf Tabs.SelectedIndex = 3 Then

            AbrirCartDlgOpen.Filter = "Texto (*.txt)|*.txt"
        ElseIf Tabs.SelectedIndex = 4 Then

            AbrirCartDlgOpen.Filter = "Texto (*.txt)|*.txt"
        ElseIf Tabs.SelectedIndex = 5 AndAlso ROII_chk_usar_excel.Checked Then

            AbrirCartDlgOpen.Filter = "Documento Excel (*.xlsx)|*.xlsx"
        ElseIf Tabs.SelectedIndex = 5 AndAlso Not ROII_chk_usar_excel.Checked Then

            AbrirCartDlgOpen.Filter = "Texto (*.txt)|*.txt"

        End If

        'Una vez cambiado el filtro, asigna la última pestaña visitada a la variable

        tabActual = CShort(Tabs.SelectedIndex)

    End Sub

End Class
