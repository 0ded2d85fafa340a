Imports NORREVAN.Ingresadores.ValidacionesAC

Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "AGREGAR MOROSIDAD"
    ''' <summary>
    ''' Adds a delinquency (Morosidad) file to the responsible party's package, creating the package
    ''' if it does not exist. The branch taken depends on which tree lookup raises an error, so the
    ''' handlers below are part of normal flow.
    ''' </summary>
    Private Sub iIncluirArchivoMOROSIDAD()
        ' Cut-off date of the selected period; it decides whether the regulation requires this
        ' file at all.
        Dim vFechaCorte As Date = getFechaCorteCorrectaIMSeleccionada()

        Dim lFechaVal2022 As New DateTime
        ' If the "IM_2022A" key is missing, the date gate is skipped and the file is always
        ' requested.
        If versionesNormativaIM.TryGetValue("IM_2022A", lFechaVal2022) Then
            ' Periods before the 2022A start date need no delinquency file, so the routine stops
            ' before touching the tree.
            If vFechaCorte < lFechaVal2022 Then
                MsgBox("No se requiere agregar un archivo de Morosidad para el periodo indicado pues la Normativa no lo exige.")
                Exit Sub
            End If
        End If

        Dim idInfoPaq As String
        Dim coRegulado As String = String.Empty
        Dim vIdPeriodicidadIngresada, intIdRolRegulado As Int16

        Dim intIdPaquete As Int16
        Dim pasaValidacion As Boolean = True

        ' Until the package lookup below succeeds, any error lands in the handler that creates a
        ' new package for this responsible party.
        On Error GoTo exceptionArchivoConExistente
        ' The party combo must hold text in the form "code: name"; the code before the first colon
        ' keys every node for that party.
        If FondosInmobiliariosCmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un documento.", MsgBoxStyle.Exclamation, "Advertencia")
        Else
            'Si el árbol posee elemento raíz
            If ArbolIM.Nodes.Count > 0 Then
                'Si se ha especificado un archivo de texto
                If Me.ArchOrigenTxt.Text <> "" Then
                    'Si se eligió un responsable
                    If FondosInmobiliariosCmbo.Text <> "" Then
                        ' Example: "224: Fondo X" gives "224", so the keys become "idPaquete224",
                        ' "idInfo224Paq" and "idInfo224Morosidad".
                        coRegulado = Trim(Mid(FondosInmobiliariosCmbo.Text, 1, InStr(FondosInmobiliariosCmbo.Text, ":") - 1))
                    End If
                    'Si si hay paquete (idPaquete + idInfoPaq) y existe la información genérica del proyecto, o la información genérica se está incluyendo con este paquete
                    idInfoPaq = "idInfo" & coRegulado & "Paq"
                    ' Or evaluates both sides, so hasIMNode runs even when a package is selected
                    ' in the combo.
                    If hasIMNode(idInfoPaq) Or PaqueteIMCmbo.Text <> "" Then
                        'Si se eligió un responsable
                        If FondosInmobiliariosCmbo.Text <> "" Then
                            'Se obtiene el id del paquete de estado
                            intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                            'se obtiene el Id de Rol Regulado
                            intIdRolRegulado = ControlAdminXML.getRolRegulado(coRegulado)
                            'se obtiene la periodicidad del paquete que se quiere ingresar
                            vIdPeriodicidadIngresada = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)

                            'Se verifica que no se ingresen paquetes de distinta periodicidad en el proyecto
                            If (ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM > 0) Then 'Ya existe al menos un paquete en el proyecto
                                ' A project holds packages of a single periodicity; zero means no
                                ' package has fixed it yet.
                                If ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM <> vIdPeriodicidadIngresada Then
                                    MsgBox("El paquete que desea agregar posee periodicidad diferente a los paquetes incluidos en el proyecto." & vbCrLf & "Por favor, seleccione otro paquete.")
                                    pasaValidacion = False
                                End If
                            End If

                            If pasaValidacion Then
                                ' Only roles entitled to deliver the selected package may add
                                ' files to it.
                                If (ControlAdminXML.RolEntregaPaquete(intIdRolRegulado, intIdPaquete)) Then

                                    '******************** INICIO Define si hace falta una insercion
                                    If ArbolIM.Nodes.Item(0).Nodes.Item("idPaquete" & coRegulado).Index >= 0 Then
                                        'Pregunta por sobreescritura del archivo
                                        On Error GoTo exceptionArchivoConNoExistente
                                        ' The handler was switched just above, so from here a
                                        ' failed lookup means the package exists but has no
                                        ' delinquency node yet. Nodes.Find returns an empty array
                                        ' then, and indexing it raises the error that leads to the
                                        ' add.
                                        If ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Find("idInfo" & coRegulado & "Morosidad", True)(0).Index >= 0 Then
                                            MsgBox("Ya existe un archivo de Morosidad para la SAFI o Fondo seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                                        End If
                                    End If
                                    '******************** FIN Define si hace falta una insercion
                                Else
                                    MsgBox("El Participante/Producto seleccionado (" & Trim(coRegulado) & ") no está destinado a entregar el paquete seleccionado (" & intIdPaquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
                                End If
                            End If
                        Else
                            MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la Información Inmobiliaria.", MsgBoxStyle.Exclamation, "Advertencia")
                        End If
                    Else
                        MsgBox("Debe escoger un paquete de información.", MsgBoxStyle.Exclamation, "Advertencia")
                    End If
                Else
                    MsgBox("Debe seleccionar un archivo de texto de Información de Morosidad", MsgBoxStyle.Exclamation, "Advertencia")
                End If
            Else
                MsgBox("Debe crear un paquete antes de incluir archivos de Morosidad.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        End If
        ' Keeps the normal path from running into the error handlers below.
        Exit Sub

' Reached when the party's package node exists but its delinquency node does not; only the file
' node is added.
exceptionArchivoConNoExistente:
        ' Re-read here because this path starts fresh in the handler. The date is passed to the
        ' validator.
        Dim vFechaCorteAnt As Date = getFechaCorteCorrectaIMSeleccionada()
        Dim vArchOrigenTxt As String = ArchOrigenTxt.Text
        Dim cantLineas As Int16
        Dim resEntMorosidad As EntidadPaqMorosidad = Nothing
        'Valida la estructura, tipos de datos y compatibilidad entre códigos del XML y del archivo de texto del archivo de morosidad
        If ControlCarterasInmobiliarias.ValidarArchivoMorosidad(vFechaCorteAnt, coRegulado, vArchOrigenTxt, cantLineas, resEntMorosidad) Then
            'Agrega el archivo al proyecto
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Morosidad", "Ubicación Archivo Morosidad: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
        Else
            ' On failed validation the tree is left unchanged and the conversion log is shown
            ' instead.
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If

        Exit Sub

' Reached when the party has no package node, because Nodes.Item returns Nothing and reading Index
' raises. An error raised inside this handler goes to the caller rather than back here.
exceptionArchivoConExistente:
        'Agregar el paquete y archivo del responsable regulado seleccionado
        Dim vFechaCorteNueva As Date = getFechaCorteCorrectaIMSeleccionada()
        ' Taken from the text box at this point, so the validated path matches the one shown in
        ' the node label.
        Dim vArchOrigenTxtNuevo As String = ArchOrigenTxt.Text
        ' Declared in the handler above, whose Dim lines do not run on this path, so it is reset
        ' explicitly. cantLineas keeps its default of zero here.
        resEntMorosidad = Nothing
        ' Nothing is added unless the file passes validation, so a package is never created
        ' without its file.
        If ControlCarterasInmobiliarias.ValidarArchivoMorosidad(vFechaCorteNueva, coRegulado, vArchOrigenTxtNuevo, cantLineas, resEntMorosidad) Then
            'Si es el primer archivo que se agrega, tomar el id de periodicidad para el paquete de carteras que se está creando
            If ArbolIM.Nodes.Count = 1 Then
                ' Root count of one means only the root exists. This first package then fixes the
                ' project periodicity that later packages are checked against.
                intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                'se obtiene la periodicidad (PERMANENTE) del paquete que se quiere ingresar
                ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)
            End If
            'Se agrega el código de paquete de información para la información de cartera
            ArbolIM.Nodes.Find("idPadre", True)(0).Nodes.Add("idPaquete" & coRegulado, FondosInmobiliariosCmbo.Text, icoFolderFull, icoFolderOpen)
            'Se agrega con un nodo ya reconocido como paquete de información para el archivo de morosidad
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Paq", "Paquete de información código " & PaqueteIMCmbo.Text, icoFile, icoFileWritten)
            'Se agrega con un nodo ya reconocido como archivos de morosidad
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Morosidad", "Ubicación Archivo Morosidad: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
            ' Counted only here, when a whole package is created, not when a file joins an
            ' existing package.
            numHijos = numHijos + 1
            ArbolIM.ExpandAll()
        Else
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If
    End Sub
#End Region

#Region "AGREGAR MOROSIDAD VACIO"
    ''' <summary>
    ''' Adds a "no delinquency in the period" declaration instead of a file. It uses the same
    ''' "Morosidad" key, so it counts as the file and blocks adding another.
    ''' </summary>
    Private Sub iIncluirArchivoMOROSIDADVacio()
        Dim idInfoPaq As String
        Dim coRegulado As String = String.Empty
        Dim vIdPeriodicidadIngresada, intIdRolRegulado As Int16

        Dim intIdPaquete As Int16
        Dim pasaValidacion As Boolean = True

        ' As in the file version, the first handler creates the package when the party has none.
        On Error GoTo exceptionArchivoConExistente
        If FondosInmobiliariosCmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un documento.", MsgBoxStyle.Exclamation, "Advertencia")
        Else
            'Si el árbol posee elemento raíz
            If ArbolIM.Nodes.Count > 0 Then
                If FondosInmobiliariosCmbo.Text <> "" Then
                    ' Same "code: name" split as the file routines. Here no text-box path is
                    ' required, and there is no cut-off date gate.
                    coRegulado = Trim(Mid(FondosInmobiliariosCmbo.Text, 1, InStr(FondosInmobiliariosCmbo.Text, ":") - 1))
                End If
                'Si si hay paquete (idPaquete + idInfoPaq) y existe la información genérica del proyecto, o la información genérica se está incluyendo con este paquete
                idInfoPaq = "idInfo" & coRegulado & "Paq"
                ' Or evaluates both sides, so hasIMNode runs even when a package is selected in
                ' the combo.
                If hasIMNode(idInfoPaq) Or PaqueteIMCmbo.Text <> "" Then
                    'Si se eligió un responsable
                    If FondosInmobiliariosCmbo.Text <> "" Then
                        'Se obtiene el id del paquete de estado
                        intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                        'se obtiene el Id de Rol Regulado
                        intIdRolRegulado = ControlAdminXML.getRolRegulado(coRegulado)
                        'se obtiene la periodicidad del paquete que se quiere ingresar
                        vIdPeriodicidadIngresada = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)

                        'Se verifica que no se ingresen paquetes de distinta periodicidad en el proyecto
                        If (ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM > 0) Then 'Ya existe al menos un paquete en el proyecto
                            ' A declaration package must match the project periodicity like any
                            ' file package.
                            If ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM <> vIdPeriodicidadIngresada Then
                                MsgBox("El paquete que desea agregar posee periodicidad diferente a los paquetes incluidos en el proyecto." & vbCrLf & "Por favor, seleccione otro paquete.")
                                pasaValidacion = False
                            End If
                        End If

                        If pasaValidacion Then
                            ' Only roles entitled to deliver the selected package may add the
                            ' declaration.
                            If (ControlAdminXML.RolEntregaPaquete(intIdRolRegulado, intIdPaquete)) Then

                                '******************** INICIO Define si hace falta una insercion
                                If ArbolIM.Nodes.Item(0).Nodes.Item("idPaquete" & coRegulado).Index >= 0 Then
                                    'Pregunta por sobreescritura del archivo
                                    On Error GoTo exceptionArchivoConNoExistente
                                    ' A missing delinquency node makes the indexing raise, which
                                    ' leads to adding the declaration under the existing package.
                                    If ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Find("idInfo" & coRegulado & "Morosidad", True)(0).Index >= 0 Then
                                        MsgBox("Ya existe un archivo de Morosidad para la SAFI o Fondo seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                                    End If
                                End If
                                '******************** FIN Define si hace falta una insercion
                            Else
                                MsgBox("El Participante/Producto seleccionado (" & Trim(coRegulado) & ") no está destinado a entregar el paquete seleccionado (" & intIdPaquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
                            End If
                        End If
                    Else
                        MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la Información Inmobiliaria.", MsgBoxStyle.Exclamation, "Advertencia")
                    End If
                Else
                    MsgBox("Debe escoger un paquete de información.", MsgBoxStyle.Exclamation, "Advertencia")
                End If
            Else
                MsgBox("Debe crear un paquete antes de incluir archivos de Morosidad.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        End If
        ' Keeps the normal path from running into the handlers.
        Exit Sub

' The declaration has no file to validate, so it is added directly.
exceptionArchivoConNoExistente:
        'Agrega la info al proyecto
        ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Morosidad", "Se declara que no hay Morosidad en el período", icoFile, icoFileWritten)
        ' Stops here so this path does not fall into the package-creation handler.
        Exit Sub

' Party has no package yet: create the package, its Paq node and the declaration node, in that
' order.
exceptionArchivoConExistente:
        'Si es el primer archivo que se agrega, tomar el id de periodicidad para el paquete de carteras que se está creando
        If ArbolIM.Nodes.Count = 1 Then
            ' Root count of one means this is the first package, so it fixes the project
            ' periodicity.
            intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
            'se obtiene la periodicidad (PERMANENTE) del paquete que se quiere ingresar
            ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)
        End If
        'Se agrega el código de paquete de información para la información de cartera
        ArbolIM.Nodes.Find("idPadre", True)(0).Nodes.Add("idPaquete" & coRegulado, FondosInmobiliariosCmbo.Text, icoFolderFull, icoFolderOpen)
        'Se agrega con un nodo ya reconocido como paquete de información para el archivo de morosidad
        ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Paq", "Paquete de información código " & PaqueteIMCmbo.Text, icoFile, icoFileWritten)
        'Se agrega con un nodo ya reconocido como archivos de morosidad
        ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Morosidad", "Se declara que no hay Morosidad en el período", icoFile, icoFileWritten)
        ' Counted only when a whole package is created.
        numHijos = numHijos + 1
        ArbolIM.ExpandAll()
    End Sub
#End Region

#Region "AGREGAR INMUEBLE"
    ''' <summary>
    ''' Adds a property (Inmuebles) file to the party's package, with the same error-driven
    ''' branching as the delinquency routine but no regulation-date gate.
    ''' </summary>
    Private Sub iIncluirArchivoINMUEBLE()
        Dim idInfoPaq As String
        Dim coRegulado As String = String.Empty
        Dim vIdPeriodicidadIngresada, intIdRolRegulado As Int16
        Dim intIdPaquete As Int16
        Dim pasaValidacion As Boolean = True

        ' Until the package lookup succeeds, errors lead to creating a new package.
        On Error GoTo exceptionArchivoConExistente
        If FondosInmobiliariosCmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un documento.", MsgBoxStyle.Exclamation, "Advertencia")
        Else
            'Si el árbol posee elemento raíz
            If ArbolIM.Nodes.Count > 0 Then
                'Si se ha especificado un archivo de texto
                If Me.ArchOrigenTxt.Text <> "" Then
                    'Si se eligió un responsable
                    If FondosInmobiliariosCmbo.Text <> "" Then
                        ' Example: "224: Fondo X" gives "224", so the file node key is
                        ' "idInfo224Inmuebles".
                        coRegulado = Trim(Mid(FondosInmobiliariosCmbo.Text, 1, InStr(FondosInmobiliariosCmbo.Text, ":") - 1))
                    End If
                    'Si si hay paquete (idPaquete + idInfoPaq) y existe la información genérica del proyecto, o la información genérica se está incluyendo con este paquete
                    idInfoPaq = "idInfo" & coRegulado & "Paq"
                    ' Or evaluates both sides, so hasIMNode runs even when a package is selected
                    ' in the combo.
                    If hasIMNode(idInfoPaq) Or PaqueteIMCmbo.Text <> "" Then
                        'Si se eligió un responsable
                        If FondosInmobiliariosCmbo.Text <> "" Then
                            'Se obtiene el id del paquete de estado
                            intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                            'se obtiene el Id de Rol Regulado
                            intIdRolRegulado = ControlAdminXML.getRolRegulado(coRegulado)
                            'se obtiene la periodicidad del paquete que se quiere ingresar
                            vIdPeriodicidadIngresada = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)

                            'Se verifica que no se ingresen paquetes de distinta periodicidad en el proyecto
                            If (ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM > 0) Then 'Ya existe al menos un paquete en el proyecto
                                ' A project holds packages of one periodicity; zero means none has
                                ' fixed it yet.
                                If ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM <> vIdPeriodicidadIngresada Then
                                    MsgBox("El paquete que desea agregar posee periodicidad diferente a los paquetes incluidos en el proyecto." & vbCrLf & "Por favor, seleccione otro paquete.")
                                    pasaValidacion = False
                                End If
                            End If

                            If pasaValidacion Then
                                ' Only roles entitled to deliver the selected package may add
                                ' files to it.
                                If (ControlAdminXML.RolEntregaPaquete(intIdRolRegulado, intIdPaquete)) Then

                                    '******************** INICIO Define si hace falta una insercion
                                    If ArbolIM.Nodes.Item(0).Nodes.Item("idPaquete" & coRegulado).Index >= 0 Then
                                        'Pregunta por sobreescritura del archivo
                                        On Error GoTo exceptionArchivoConNoExistente
                                        ' A missing property node makes the indexing raise, which
                                        ' leads to validating and adding the file to the existing
                                        ' package.
                                        If ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Find("idInfo" & coRegulado & "Inmuebles", True)(0).Index >= 0 Then
                                            MsgBox("Ya existe un archivo de Inmuebles para la SAFI o Fondo seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                                        End If
                                    End If
                                    '******************** FIN Define si hace falta una insercion
                                Else
                                    MsgBox("El Participante/Producto seleccionado (" & Trim(coRegulado) & ") no está destinado a entregar el paquete seleccionado (" & intIdPaquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
                                End If
                            End If
                        Else
                            MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la Información Inmobiliaria.", MsgBoxStyle.Exclamation, "Advertencia")
                        End If
                    Else
                        MsgBox("Debe escoger un paquete de información.", MsgBoxStyle.Exclamation, "Advertencia")
                    End If
                Else
                    MsgBox("Debe seleccionar un archivo de texto de Información de Inmuebles", MsgBoxStyle.Exclamation, "Advertencia")
                End If
            Else
                MsgBox("Debe crear un paquete antes de incluir archivos de Inmuebles.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        End If
        ' Keeps the normal path from running into the handlers.
        Exit Sub

' Package exists without a property file, so only the file node is added, and only after
' validation.
exceptionArchivoConNoExistente:
        Dim vFechaCorteAnt As Date = getFechaCorteCorrectaIMSeleccionada()
        Dim vArchOrigenTxt As String = ArchOrigenTxt.Text
        Dim cantLineas As Int16
        Dim resEntInmuebles As EntidadPaqInmobiliario = Nothing
        'Valida la estructura, tipos de datos y compatibilidad entre códigos del XML y del archivo de texto del archivo de inmuebles
        If ControlCarterasInmobiliarias.ValidarArchivoInmuebles(vFechaCorteAnt, coRegulado, vArchOrigenTxt, cantLineas, resEntInmuebles) Then
            'Agrega el archivo al proyecto
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Inmuebles", "Ubicación Archivo Inmuebles: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
        Else
            ' On failed validation the tree is unchanged and the log is shown.
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If

        ' Stops here so this path does not fall into the package-creation handler.
        Exit Sub

' Party has no package yet. It is created only if the file validates.
exceptionArchivoConExistente:
        'Agregar el paquete y archivo del responsable regulado seleccionado
        Dim vFechaCorte As Date = getFechaCorteCorrectaIMSeleccionada()
        Dim vArchOrigenTxtNuevo As String = ArchOrigenTxt.Text
        ' Declared in the handler above, whose Dim lines do not run on this path, so it is reset
        ' here.
        resEntInmuebles = Nothing
        'Valida la estructura, tipos de datos y compatibilidad entre códigos del XML y del archivo de texto del archivo de inmuebles
        If ControlCarterasInmobiliarias.ValidarArchivoInmuebles(vFechaCorte, coRegulado, vArchOrigenTxtNuevo, cantLineas, resEntInmuebles) Then
            'Si es el primer archivo que se agrega, tomar el id de periodicidad para el paquete de carteras que se está creando
            If ArbolIM.Nodes.Count = 1 Then
                ' Root count of one means only the root exists, so this first package fixes the
                ' project periodicity.
                intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                'se obtiene la periodicidad (PERMANENTE) del paquete que se quiere ingresar
                ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)
            End If
            'Se agrega el código de paquete de información para la información de cartera
            ArbolIM.Nodes.Find("idPadre", True)(0).Nodes.Add("idPaquete" & coRegulado, FondosInmobiliariosCmbo.Text, icoFolderFull, icoFolderOpen)
            'Se agrega con un nodo ya reconocido como paquete de información para el archivo de inmuebles
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Paq", "Paquete de información código " & PaqueteIMCmbo.Text, icoFile, icoFileWritten)
            'Se agrega con un nodo ya reconocido como archivos de inmuebles
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Inmuebles", "Ubicación Archivo Inmuebles: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
            ' Counted only when a whole package is created.
            numHijos = numHijos + 1
            ArbolIM.ExpandAll()
        Else
            ' On failed validation nothing is added and the log is shown.
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If
    End Sub

    ''' <summary>
    ''' True when the key names a node in the top-level collection of ArbolIM only; child nodes are
    ''' not searched. A missing key makes Item return Nothing, and the error from reading Index
    ''' becomes False.
    ''' </summary>
    Private Function hasIMNode(ByRef key As String) As Boolean
        On Error GoTo exceptionElsePart
        If Me.ArbolIM.Nodes.Item(key).Index >= 0 Then
            Return True
        End If
        Exit Function

exceptionElsePart:
        Return False
    End Function
#End Region

#Region "AGREGAR INQUILINOS"
    ''' <summary>
    ''' Adds a tenant (Inquilinos) file. Unlike the other two, its validation takes no cut-off date.
    ''' </summary>
    Private Sub iIncluirArchivoINQUILINO()
        Dim idInfoPaq As String
        Dim coRegulado As String = String.Empty
        Dim vIdPeriodicidadIngresada, intIdRolRegulado As Int16
        Dim intIdPaquete As Int16
        Dim pasaValidacion As Boolean = True

        ' Until the package lookup succeeds, errors lead to creating a new package.
        On Error GoTo exceptionArchivoConExistente
        If FondosInmobiliariosCmbo.Text = "" Then
            MsgBox("Debe seleccionar un Participante o Producto cuando adjunte un documento.", MsgBoxStyle.Exclamation, "Advertencia")
        Else
            'Si el árbol posee elemento raíz
            If ArbolIM.Nodes.Count > 0 Then
                'Si se ha especificado un archivo de texto
                If Me.ArchOrigenTxt.Text <> "" Then
                    'Si se eligió un responsable
                    If FondosInmobiliariosCmbo.Text <> "" Then
                        ' Example: "224: Fondo X" gives "224", so the file node key is
                        ' "idInfo224Inquilinos".
                        coRegulado = Trim(Mid(FondosInmobiliariosCmbo.Text, 1, InStr(FondosInmobiliariosCmbo.Text, ":") - 1))
                    End If
                    'Si si hay paquete (idPaquete + idInfoPaq) y existe la información genérica del proyecto, o la información genérica se está incluyendo con este paquete
                    idInfoPaq = "idInfo" & coRegulado & "Paq"
                    ' Or evaluates both sides, so hasIMNode runs even when a package is selected
                    ' in the combo.
                    If hasIMNode(idInfoPaq) Or PaqueteIMCmbo.Text <> "" Then
                        'Si se eligió un responsable
                        If FondosInmobiliariosCmbo.Text <> "" Then
                            'Se obtiene el id del paquete de estado
                            intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                            'se obtiene el Id de Rol Regulado
                            intIdRolRegulado = ControlAdminXML.getRolRegulado(coRegulado)
                            'se obtiene la periodicidad del paquete que se quiere ingresar
                            vIdPeriodicidadIngresada = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)

                            'Se verifica que no se ingresen paquetes de distinta periodicidad en el proyecto
                            If (ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM > 0) Then 'Ya existe al menos un paquete en el proyecto
                                ' A project holds packages of one periodicity; zero means none has
                                ' fixed it yet.
                                If ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM <> vIdPeriodicidadIngresada Then
                                    MsgBox("El paquete que desea agregar posee periodicidad diferente a los paquetes incluidos en el proyecto." & vbCrLf & "Por favor, seleccione otro paquete.")
                                    pasaValidacion = False
                                End If
                            End If

                            If pasaValidacion Then
                                ' Only roles entitled to deliver the selected package may add
                                ' files to it.
                                If ControlAdminXML.RolEntregaPaquete(intIdRolRegulado, intIdPaquete) Then

                                    '******************** INICIO Define si hace falta una insercion
                                    If ArbolIM.Nodes.Item(0).Nodes.Item("idPaquete" & coRegulado).Index >= 0 Then
                                        'Pregunta por sobreescritura del archivo
                                        On Error GoTo exceptionArchivoConNoExistente
                                        ' A missing tenant node makes the indexing raise, which
                                        ' leads to validating and adding the file to the existing
                                        ' package.
                                        If ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Find("idInfo" & coRegulado & "Inquilinos", True)(0).Index >= 0 Then
                                            MsgBox("Ya existe un archivo de Inquilinos para la SAFI o Fondo seleccionado.", MsgBoxStyle.Exclamation, "Atención")
                                        End If
                                    End If
                                    '******************** FIN Define si hace falta una insercion
                                Else
                                    MsgBox("El Participante/Producto seleccionado (" & Trim(coRegulado) & ") no está destinado a entregar el paquete seleccionado (" & intIdPaquete & ").", MsgBoxStyle.Exclamation, "Advertencia")
                                End If
                            End If
                        Else
                            MsgBox("Debe escoger un Responsable (SAFI o Fondo) para la Información Inmobiliaria.", MsgBoxStyle.Exclamation, "Advertencia")
                        End If
                    Else
                        MsgBox("Debe escoger un paquete de información.", MsgBoxStyle.Exclamation, "Advertencia")
                    End If
                Else
                    MsgBox("Debe seleccionar un archivo de texto de Información de Inquilinos.", MsgBoxStyle.Exclamation, "Advertencia")
                End If
            Else
                MsgBox("Debe crear un paquete antes de incluir archivos de Inquilinos.", MsgBoxStyle.Exclamation, "Advertencia")
            End If
        End If
        ' Keeps the normal path from running into the handlers.
        Exit Sub

' Package exists without a tenant file, so only the file node is added, and only after validation.
exceptionArchivoConNoExistente:
        Dim vArchOrigenTxt As String = ArchOrigenTxt.Text
        Dim cantLineas As Int16
        Dim resEntInquilinos As EntidadPaqInquilinos = Nothing
        'Valida la estructura, tipos de datos y compatibilidad entre códigos del XML y del archivo de texto del archivo de inquilinos
        If ControlCarterasInmobiliarias.ValidarArchivoInquilinos(coRegulado, vArchOrigenTxt, cantLineas, resEntInquilinos) Then
            'Agrega el archivo al proyecto
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Inquilinos", "Ubicación Archivo Inquilino: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
        Else
            ' On failed validation the tree is unchanged and the log is shown.
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If

        ' Stops here so this path does not fall into the package-creation handler.
        Exit Sub

' Party has no package yet. It is created only if the file validates.
exceptionArchivoConExistente:
        Dim vArchOrigenTxtNuevo As String = ArchOrigenTxt.Text
        ' Declared in the handler above, whose Dim lines do not run on this path, so it is reset
        ' here.
        resEntInquilinos = Nothing
        'Valida la estructura, tipos de datos y compatibilidad entre códigos del XML y del archivo de texto del archivo de inquilinos
        If ControlCarterasInmobiliarias.ValidarArchivoInquilinos(coRegulado, vArchOrigenTxtNuevo, cantLineas, resEntInquilinos) Then
            'Si es el primer archivo que se agrega, tomar el id de periodicidad para el paquete de carteras que se está creando
            If ArbolIM.Nodes.Item(0).Nodes.Count = 0 Then
                ' The root has no package yet. Periodicity is read from the package selected in
                ' the combo, as in the other routines.
                intIdPaquete = Split(PaqueteIMCmbo.Text, ":")(0)
                'se obtiene la periodicidad (PERMANENTE) del paquete que se quiere ingresar
                ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = ControlAdminXML.getPeriodicidadXPaqueteIM(intIdPaquete)
            End If
            'Se agrega el código de paquete de información para la información de cartera
            ArbolIM.Nodes.Find("idPadre", True)(0).Nodes.Add("idPaquete" & coRegulado, FondosInmobiliariosCmbo.Text, icoFolderFull, icoFolderOpen)
            'Se agrega con un nodo ya reconocido como paquete de información para el archivo de inquilinos
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Paq", "Paquete de información código " & PaqueteIMCmbo.Text, icoFile, icoFileWritten)
            'Se agrega con un nodo ya reconocido como archivos de inquilinos
            ArbolIM.Nodes.Find("idPaquete" & coRegulado, True)(0).Nodes.Add("idInfo" & coRegulado & "Inquilinos", "Ubicación Archivo Inquilino: " & ArchOrigenTxt.Text, icoFile, icoFileWritten)
            ' Counted only when a whole package is created.
            numHijos = numHijos + 1
            ArbolIM.ExpandAll()
        Else
            ' On failed validation nothing is added and the log is shown.
            ControlBitacora.MostrarBitacora("\ConvertidorTXT.log")
        End If
    End Sub
#End Region

#Region "Excluir Archivo"
    ''' <summary>
    ''' Removes a node and, when the selection was in it, selects the node that Windows selects in
    ''' its place: the next sibling, else the parent, else the previous sibling. Mono leaves none,
    ''' or the removed node, selected, and the next Excluir would then fail.
    ''' </summary>
    Private Sub QuitarNodo(ByVal nodo As TreeNode)
        Dim arbol As TreeView = nodo.TreeView
        Dim seleccionado As TreeNode = arbol.SelectedNode
        Dim siguiente As TreeNode = If(nodo.NextNode, If(nodo.Parent, nodo.PrevNode))
        nodo.Remove()
        If seleccionado IsNot Nothing AndAlso seleccionado.TreeView Is Nothing Then arbol.SelectedNode = siguiente
    End Sub

    ''' <summary>
    ''' Removes a whole portfolio from ArbolXML after confirmation. Only nodes whose name contains
    ''' "idPaquete" qualify, and their children go with them.
    ''' </summary>
    Private Sub iExcluirArchivo()
        'Si al menos hay un nodo en el árbol
        If ArbolXML.Nodes.Count > 0 Then
            'Si posee en su nombre idPaquete224xxxxx
            If InStr(ArbolXML.SelectedNode.Name, "idPaquete", CompareMethod.Binary) <> 0 Then
                ' Nothing is removed unless the user confirms.
                If MsgBox("¿Desea excluir la cartera seleccionada del proyecto?", MsgBoxStyle.YesNo, "Confirmación") = MsgBoxResult.Yes Then
                    QuitarNodo(ArbolXML.SelectedNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes one file node from a package in ArbolIM. When only the package's Paq node would
    ''' remain, the package itself is removed, so no package is left without files.
    ''' </summary>
    Private Sub iExcluirArchivoIM()
        'Si al menos hay un nodo en el árbol
        If ArbolIM.Nodes.Count > 0 Then
            'Si posee en su nombre idInfo224xxxx
            If InStr(ArbolIM.SelectedNode.Name, "idInfo", CompareMethod.Binary) <> 0 Then
                Dim nodoSeleccionado As TreeNode = ArbolIM.SelectedNode
                Dim nodoPadre As TreeNode = ArbolIM.SelectedNode.Parent
                ' Paq nodes, such as "idInfo224Paq", cannot be removed alone, because they
                ' describe the package rather than a file.
                If InStr(nodoSeleccionado.Name, "Paq", CompareMethod.Binary) <= 0 Then
                    If MsgBox("¿Desea excluir el archivo seleccionada del proyecto?", MsgBoxStyle.YesNo, "Confirmación") = MsgBoxResult.Yes Then
                        ' Two children means the Paq node plus this file, so removing the package
                        ' removes both. Example: Paq plus Inmuebles leaves nothing worth keeping.
                        If (ArbolIM.SelectedNode.Parent.GetNodeCount(False) = 2) Then
                            QuitarNodo(nodoPadre)
                        Else
                            ' With three or more children, only the file goes. The package is then
                            ' kept while any file remains.
                            If (InStr(nodoSeleccionado.Name, "Inmuebles", CompareMethod.Binary) > 0) Then 'es un archivo de IM y debe eliminarse correctamente
                                QuitarNodo(ArbolIM.SelectedNode)
                                ' Only the Paq node remains, so the package goes too.
                                If (nodoPadre.GetNodeCount(False) = 1) Then
                                    QuitarNodo(nodoPadre)
                                End If
                            ElseIf (InStr(nodoSeleccionado.Name, "Inquilinos", CompareMethod.Binary) > 0) Then 'es un archivo de IQ y debe eliminarse correctamente
                                ' Same rule as the property branch: drop the package if only its
                                ' Paq node is left.
                                QuitarNodo(ArbolIM.SelectedNode)
                                If (nodoPadre.GetNodeCount(False) = 1) Then
                                    QuitarNodo(nodoPadre)
                                End If
                            Else 'es un archivo de morosidad y debe eliminarse correctamente, con una segunda validación adicional
                                ' Any other non-Paq node is treated as the delinquency entry,
                                ' whether a file or the declaration.
                                QuitarNodo(ArbolIM.SelectedNode)
                                If (nodoPadre.GetNodeCount(False) = 1) Then 'NO DEBE SUCEDER
                                    QuitarNodo(nodoPadre)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Shown when the selection is the package descriptor rather than a file.
                    MsgBox("Seleccione el archivo de inmuebles, inquilinos o morosidad que desea remover", MsgBoxStyle.Exclamation, "Advertencia")
                End If
            End If
        End If
    End Sub

#End Region

End Class
