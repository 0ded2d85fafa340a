Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml.Schema
Module ControlAdminXML

    ''' <summary>
    ''' Lists used by the AC validations. The getAC_ functions build them from the
    ''' TIPOS_DEPOSITARIO_CUSTODIO, TIPOS_IDENTIFICACION_SINPE, ESTADOS_INSTRUMENTO and
    ''' TIPOS_CLIENTE sections, and each successful LeerParamsPersonalizados replaces them.
    ''' </summary>
    Public listaDepositarios As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.Depositario)
    Public listaTipoIdentificacionSinpe As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoIdentificacionSinpe)
    Public listaEstadoInstrumento As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.EstadoInstrumento)
    Public listaTipoCliente As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoCliente)
    ''' <summary>
    ''' Count of OI packages found by the last call to getPaquetesOperacionesInternacionales,
    ''' rewritten every time that function runs.
    ''' </summary>
    Public numerodePaquetesOI As Short
    ''' <summary>
    ''' ROII tables are Lists and a HashSet rather than fixed arrays, so they hold exactly the rows
    ''' of the file and have no Nothing tail to stop at.
    ''' </summary>
    Public tablaPaquetesROII As List(Of clsPaquete)
    Public tablaRolesIntermediariosROII As List(Of clsROII_RolIntermediario)
    Public tablaFormasLiquidacionROII As List(Of clsROII_FormaLiquidacion)
    Public tablaTiposIdentificacionROII As List(Of clsROII_TipoIdentificacion)
    Public tablaRolesOperacionROII As List(Of clsROII_RolOperacion)
    Public tablaMonedasROII As HashSet(Of String)
    ''' <summary>
    ''' Period number for each cut-off date of the OI packages, kept in date order because
    ''' SortedList sorts its keys.
    ''' </summary>
    Public tablaPeriodosROII As SortedList(Of Date, Short)

    ''' <summary>
    ''' Participant code, description and role. LeerParamsPersonalizados takes them from the last
    ''' regulado whose role is in ListaRolesParticipantesPermitidos, and CoRolRegulado receives the
    ''' same role.
    ''' </summary>
    Public CoParticipante As String
    Public DeParticipante As String
    Public CoRolParticipante As Short
    Public FechaDeCartera As Date
    ''' <summary>
    ''' Roles this build accepts as participant. LeerParamsPersonalizados rejects a config file in
    ''' which no regulado carries one of them.
    ''' </summary>
    Public ListaRolesParticipantesPermitidos As List(Of Short)

    Public CoRolRegulado As Short
    Public FechaDeInversion As Date
    ''' <summary>
    ''' Generation date read from FECHA_GENERACION on each successful load.
    ''' </summary>
    Public FechaConfiguracion As Date

    ''' <summary>
    ''' Integer taken from the VERSION element of the installed config on each successful load.
    ''' </summary>
    Public versionConfiguracion As Integer

    ''' <summary>
    ''' Fixed-size arrays created with ReDim to a constant bound. Filled slots come first and the
    ''' rest stay Nothing, which is how every reader finds the end.
    ''' </summary>
    Public tablaRegulados() As clsRegulado
    Public tablaCanalesVenta() As clsCanalVenta
    Public tablaTipoTitulo() As clsTipoTitulo
    Public tablaEstandarizaciones() As clsEstandarizacion
    Public tablaSectoresEmisor() As clsSectorEmisor
    Public tablaSociedadesCalificadoras() As clsSociedadClasificadora
    Public tablaMoneda() As clsMoneda
    Public tablaOperaciones() As clsOperacion
    Public tablaPeriodicidades() As clsPeriodicidad
    Public tablaBaseCalculo() As clsBaseCalculo
    Public tablaCustodios() As clsCustodio
    Public listaCustodios As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.Depositario)

    ''' <summary>
    ''' Package arrays split by the type code in each package's fourth element: IC for cartera, IM,
    ''' ID for documentales, PA, and AC for tablaPaquetesAuxiliarCustodia.
    ''' </summary>
    Public tablaPaquetesCartera() As clsPaquete
    Public tablaPaquetesIM() As clsPaquete
    Public tablaPaquetesDocumentales() As clsPaquete
    Public tablaPaquetesPA() As clsPaquete
    Public tablaInstrumentosFict() As clsInstrumentoFicticio
    ''' <summary>
    ''' Cut-off dates of every package. They are built from a List and converted to an exact-size
    ''' array, so this table has no Nothing tail.
    ''' </summary>
    Public tablaFechasCorte() As clsFechaCorte
    ''' <summary>
    ''' Flat package-and-role pairs taken from every package in the file, whatever its type.
    ''' </summary>
    Public tablaRolesPaquete() As clsRolesPaquete
    Public tablaCalificaciones() As clsCalificacion
    Public tablaFeriados() As clsFechaFeriado
    Public tablaTipoIdentificacion() As clsTipoIdentificacion
    Public tablaTipoDepositario() As clsTiposDepositario
    Public tablaTipoInstrumentoDepositario() As clsTiposInstrumentoDepositario
    Public tablaEstadosInstrumento() As clsEstadoInstrumento
    ''' <summary>
    ''' Lists sized to the rows present in their sections and replaced whole on each successful
    ''' load.
    ''' </summary>
    Public listaModelosNegocio As List(Of ModeloNegocio)
    Public listaCanalesVentaXEstadosInv As List(Of CanalVentaXEstadoInversion)

    Public listaCuentasContables As List(Of clsCuentaContable)
    Public listaEmisoresLocales As List(Of clsEmisoresLocales)
    Public tablaPuestosBNV() As clsPuestosBNV

    Public listaProcesosJudiciales As List(Of clsProcesoJudicial)

    ''' <summary>
    ''' Package counts per type, each set by the matching getPaquetes function. numerodePaquetesIE
    ''' is the exception: it holds the code of the last IE package rather than a count.
    ''' </summary>
    Public numerodePaquetesIM As Short
    Public numerodePaquetesIC As Short
    Public numerodePaquetesID As Short
    Public numerodePaquetesPA As Short
    Public numerodePaquetesAC As Short
    Public numerodePaquetesIE As Short
    Public tablaPaquetesAuxiliarCustodia() As clsPaquete

    'Fondos Inmobiliarios
    Public tablaInmuebles() As clsInmueble
    ''' <summary>
    ''' Tenants in one flat array. Each tenant refers to its inmueble and, through it, to its
    ''' regulado, which is how the XFondo functions group them.
    ''' </summary>
    Public tablaInquilinos() As clsInquilino

    ''' <summary>
    ''' Reads each TIPOS_DEPOSITARIO_CUSTODIO row as code then description, by child position. The
    ''' section is used without a Nothing check, so if it is absent, ChildNodes raises
    ''' NullReferenceException, and LeerParamsPersonalizados turns that into a failed load.
    ''' </summary>
    Public Function getAC_Depositarios() As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.Depositario)
        Dim xmlItem As XmlDocument = New XmlDocument()
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_DEPOSITARIO_CUSTODIO")

        Dim i As Short
        Dim result As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.Depositario) = New System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.Depositario)
        Dim item As NORREVAN.Ingresadores.ValidacionesAC.Depositario

        ' Rows are read by position. A row with fewer than two children makes ChildNodes(1)
        ' Nothing, and reading its InnerText throws.
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            item = New NORREVAN.Ingresadores.ValidacionesAC.Depositario
            item.CoDepositario = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText.Trim)
            item.NoDepositario = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText.Trim)
            result.Add(item)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Builds one entry per row from five children in fixed order: code, person, identification
    ''' type, format and regular-expression text. A row with fewer than five children makes the read
    ''' of the missing child throw.
    ''' </summary>
    Public Function getAC_TiposIdentificacionSinpe() As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoIdentificacionSinpe)
        Dim xmlItem As XmlDocument = New XmlDocument()
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_IDENTIFICACION_SINPE")

        Dim i As Short
        Dim result As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoIdentificacionSinpe) = New System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoIdentificacionSinpe)
        Dim item As NORREVAN.Ingresadores.ValidacionesAC.TipoIdentificacionSinpe

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            item = New NORREVAN.Ingresadores.ValidacionesAC.TipoIdentificacionSinpe
            item.CoTipoIdentificacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText.Trim)
            item.DePersona = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText.Trim)
            item.DeTipoIdentificación = Trim(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText.Trim)
            item.DeFormato = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText.Trim)
            item.DeExpresionRegular = Trim(xmlTarget.ChildNodes(i).ChildNodes(4).InnerText.Trim)
            result.Add(item)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Same two-column pattern on ESTADOS_INSTRUMENTO. getEstadosInstrumentos reads the same
    ''' section into a fixed array instead of this list.
    ''' </summary>
    Public Function getAC_EstadoInstrumento() As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.EstadoInstrumento)
        Dim xmlItem As XmlDocument = New XmlDocument()
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ESTADOS_INSTRUMENTO")

        Dim i As Short
        Dim result As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.EstadoInstrumento) = New System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.EstadoInstrumento)
        Dim item As NORREVAN.Ingresadores.ValidacionesAC.EstadoInstrumento

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            item = New NORREVAN.Ingresadores.ValidacionesAC.EstadoInstrumento
            item.CoEstadoInstrumento = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            item.DeEstadoInstrumento = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            result.Add(item)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Two-column read of TIPOS_CLIENTE into a list sized to the rows present.
    ''' </summary>
    Public Function getAC_TipoCliente() As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoCliente)
        Dim xmlItem As XmlDocument = New XmlDocument()
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_CLIENTE")

        Dim i As Short
        Dim result As System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoCliente) = New System.Collections.Generic.List(Of NORREVAN.Ingresadores.ValidacionesAC.TipoCliente)
        Dim item As NORREVAN.Ingresadores.ValidacionesAC.TipoCliente

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            item = New NORREVAN.Ingresadores.ValidacionesAC.TipoCliente
            item.CoTipoCliente = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            item.DeTipoCliente = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            result.Add(item)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Keeps only PAQUETES rows whose trimmed fourth child is OI. Unlike most package getters, it
    ''' tolerates an absent PAQUETES section and returns an empty list.
    ''' </summary>
    Public Function getPaquetesOperacionesInternacionales() As List(Of clsPaquete)
        Dim xmlItem As XmlDocument = New XmlDocument()
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim result As List(Of clsPaquete) = New List(Of clsPaquete)
        If xmlTarget IsNot Nothing Then
            For Each paquete As XmlNode In xmlTarget.ChildNodes
                If Trim(paquete.ChildNodes(3).InnerText) = "OI" Then
                    ' CoPaquete and CoPeriodicidad take the raw InnerText and rely on implicit
                    ' conversion to the property types. Only the description and the type code are
                    ' trimmed.
                    result.Add(New clsPaquete With {.CoPaquete = paquete.ChildNodes(0).InnerText, _
                                                .DePaquete = Trim(paquete.ChildNodes(1).InnerText), _
                                                .CoPeriodicidad = paquete.ChildNodes(2).InnerText, _
                                                .CoTipoPaquete = Trim(paquete.ChildNodes(3).InnerText)})
                End If
            Next

        End If

        xmlTarget = Nothing
        xmlItem = Nothing

        ' The count is stored in the module so later code knows how many OI packages the last load
        ' found.
        numerodePaquetesOI = CType(result.Count, Short)

        Return result
    End Function

    ''' <summary>
    ''' Collects the cut-off entries listed under the fifth child of every OI package. Each entry's
    ''' first child is the date key and its second child the period.
    ''' </summary>
    Public Function getPeriodos_ROII() As SortedList(Of Date, Short)
        Dim xmlItem As XmlDocument = New XmlDocument()
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim result As New SortedList(Of Date, Short)

        If xmlTarget IsNot Nothing Then
            For Each paquete As XmlNode In xmlTarget.ChildNodes
                If Trim(paquete.ChildNodes(3).InnerText) = "OI" Then
                    For Each periodo As XmlNode In paquete.ChildNodes(4).ChildNodes
                        ' A date repeated across different OI packages keeps the last package's
                        ' period. The date is parsed with the current culture, and the period
                        ' text is converted implicitly to Short.
                        result(Convert.ToDateTime(periodo.ChildNodes(0).InnerText)) = periodo.ChildNodes(1).InnerText
                    Next
                End If
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Each row gives, by position, role code, role description, entity mnemonic and entity code.
    ''' LeerParamsPersonalizados later shows DeRol in the combo and uses CoEntidad as its value.
    ''' </summary>
    Public Function getRolesIntermediarios_ROII() As List(Of clsROII_RolIntermediario)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ROII_ROLES_INTERMEDIARIO")

        Dim result As List(Of clsROII_RolIntermediario) = New List(Of clsROII_RolIntermediario)

        If xmlTarget IsNot Nothing Then
            For Each xRole As XmlNode In xmlTarget.ChildNodes
                result.Add(New clsROII_RolIntermediario With {.CoRol = Trim(xRole.ChildNodes(0).InnerText), _
                                                              .DeRol = Trim(xRole.ChildNodes(1).InnerText), _
                                                              .NemoEntidad = Trim(xRole.ChildNodes(2).InnerText), _
                                                              .CoEntidad = Trim(xRole.ChildNodes(3).InnerText)})
            Next
        End If

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Two-column read of ROII_FORMAS_LIQUIDACION. An absent section gives an empty list instead of
    ''' an error.
    ''' </summary>
    Public Function getFormasLiquidacion_ROII() As List(Of clsROII_FormaLiquidacion)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ROII_FORMAS_LIQUIDACION")

        Dim result As List(Of clsROII_FormaLiquidacion) = New List(Of clsROII_FormaLiquidacion)

        If xmlTarget IsNot Nothing Then
            For Each xItem As XmlNode In xmlTarget.ChildNodes
                result.Add(New clsROII_FormaLiquidacion With {.CoForma = Trim(xItem.ChildNodes(0).InnerText), _
                                                              .DeForma = Trim(xItem.ChildNodes(1).InnerText)})
            Next
        End If

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function


    ''' <summary>
    ''' Two-column read of ROII_TIPOS_IDENTIFICACION, tolerant of an absent section like the other
    ''' ROII getters.
    ''' </summary>
    Public Function getTiposIdentificacion_ROII() As List(Of clsROII_TipoIdentificacion)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ROII_TIPOS_IDENTIFICACION")

        Dim result As List(Of clsROII_TipoIdentificacion) = New List(Of clsROII_TipoIdentificacion)

        If xmlTarget IsNot Nothing Then
            For Each xItem As XmlNode In xmlTarget.ChildNodes
                result.Add(New clsROII_TipoIdentificacion With {.CoTipoId = Trim(xItem.ChildNodes(0).InnerText), _
                                                         .DeTipoId = Trim(xItem.ChildNodes(1).InnerText)})
            Next
        End If

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Two-column read of ROII_ROLES_OPERACION into code and description.
    ''' </summary>
    Public Function getRolesOperacion_ROII() As List(Of clsROII_RolOperacion)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ROII_ROLES_OPERACION")

        Dim result As List(Of clsROII_RolOperacion) = New List(Of clsROII_RolOperacion)

        If xmlTarget IsNot Nothing Then
            For Each xItem As XmlNode In xmlTarget.ChildNodes
                result.Add(New clsROII_RolOperacion With {.CoOperacion = Trim(xItem.ChildNodes(0).InnerText), _
                                                          .DeOperacion = Trim(xItem.ChildNodes(1).InnerText)})
            Next
        End If

        xmlTarget = Nothing
        xmlItem = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Keeps only the trimmed first child of each row. HashSet.Add ignores a code already present,
    ''' so repeated codes collapse into one entry.
    ''' </summary>
    Public Function getMonedas_ROII() As HashSet(Of String)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ROII_MONEDAS_ISO4217")

        Dim result As HashSet(Of String) = New HashSet(Of String)

        If xmlTarget IsNot Nothing Then
            For Each xItem As XmlNode In xmlTarget.ChildNodes
                result.Add(Trim(xItem.ChildNodes(0).InnerText))
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the periodicity of the first OI package with the given code, or -1 when none
    ''' matches. It walks tablaPaquetesROII, so that list must have been filled by a load first.
    ''' </summary>
    Public Function getPeriodicidadXPaqueteOperIner(ByRef coPaq As Short) As Short
        For Each paquete As clsPaquete In tablaPaquetesROII
            If paquete.CoPaquete = coPaq Then
                Return paquete.CoPeriodicidad
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Validates a file on disk against one schema file and reports only pass or fail. Unlike
    ''' VerificarContraEsquema, it discards the validation message.
    ''' </summary>
    Public Function isValid(ByRef strArchivoXML As String, ByRef strSchema As String) As Boolean
        Dim schemas As XmlSchemaSet
        Dim reader As XmlTextReader
        Dim xmlDoc As XmlDocument
        ' The outer Try turns a failure to read the schema into False, and the inner one does the
        ' same for a failure to load or validate the document. True only when Validate finishes.
        Try
            ' XmlTextReader accepts a path or URL for the schema. The reader can be closed right
            ' after Add because the set parses the schema at that point.
            reader = New XmlTextReader(strSchema)
            schemas = New XmlSchemaSet
            schemas.Add("", reader)
            reader.Close()
            xmlDoc = New XmlDocument
            Try
                With xmlDoc
                    .Schemas = schemas

                    .Load(strArchivoXML)
                    ' With no event handler, Validate throws on the first schema error, and the
                    ' inner Catch turns that into False.
                    .Validate(Nothing)
                End With
                isValid = True
            Catch ex As Exception
                isValid = False
            End Try
            reader = Nothing
            schemas = Nothing
            xmlDoc = Nothing
        Catch ex As Exception
            isValid = False
        End Try
    End Function


    ''' <summary>
    ''' Validates with a validating XmlReader rather than an XmlDocument. The whole file is read
    ''' into a string, and each Read call then checks the next node against the schema, so leaving
    ''' the loop normally means the document passed.
    ''' </summary>
    Public Function validarDocumentoContraEsquema(ByVal NombreArchivo As String, ByVal NombreArchivoSchema As String) As Boolean

        Dim schemaReader As StreamReader
        Dim esquema As FileStream = Nothing
        Dim xmlDocumento As String = String.Empty
        Dim schema As Byte() = Nothing
        Dim xmlFile As Byte() = Nothing

        Try
            Dim schemaSet As XmlSchemaSet = New XmlSchemaSet()
            ' The same FileStream variable holds the schema stream and then the document stream,
            ' so the Finally block closes only the one opened last. The schema stream is closed
            ' explicitly just above.
            esquema = File.Open(NombreArchivoSchema, FileMode.Open, FileAccess.Read)
            ' XmlSchemaSet.Add parses the schema immediately, which is why its stream can be
            ' closed on the next line.
            schemaSet.Add(String.Empty, XmlReader.Create(New StreamReader(esquema)))
            esquema.Close()

            esquema = File.Open(NombreArchivo, FileMode.Open, FileAccess.Read)
            schemaReader = New StreamReader(esquema)
            xmlDocumento = schemaReader.ReadToEnd()

            Dim settings As XmlReaderSettings = New XmlReaderSettings
            settings.Schemas = schemaSet
            settings.ValidationType = ValidationType.Schema
            Dim lectorXml As XmlReader = XmlReader.Create(New System.IO.StringReader(xmlDocumento), settings)

            ' The empty loop is what drives validation. Without it, no node after the first would
            ' be checked.
            Do While lectorXml.Read

            Loop

            Return True
        Catch ex As XmlSchemaException
            Return False
        Catch ex As Exception
            Return False
        Finally
            If (esquema IsNot Nothing) Then
                esquema.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the first validation message, or an empty string when the document passes. The
    ''' schema is loaded before the Try, so schema problems are not caught here.
    ''' </summary>
    Public Function VerificarContraEsquema(ByRef strArchivoXML As String, ByRef strSchema As String) As String
        Dim readerXML As XmlTextReader
        Dim schemas As XmlSchemaSet
        Dim xmlDoc As XmlDocument

        readerXML = New XmlTextReader(strSchema)

        schemas = New XmlSchemaSet()


        schemas.Add("", readerXML)
        readerXML.Close()

        xmlDoc = New XmlDocument
        Try
            With xmlDoc
                .Schemas = schemas 'Asignar el esquema al documento
                .Load(strArchivoXML)
                .Validate(Nothing)
            End With
            ' An empty string means the document loaded and validated, and only
            ' XmlSchemaValidationException becomes a message. Any other exception, such as
            ' malformed XML or an unreadable schema, reaches the caller. ActualizarConfiguracion
            ' shows it through Err.Description.
            VerificarContraEsquema = ""

        Catch ex As XmlSchemaValidationException
            VerificarContraEsquema = ex.Message
        End Try

        readerXML = Nothing

        schemas = Nothing

        xmlDoc = Nothing
    End Function

    ''' <summary>
    ''' Installs a configuration chosen by the user, either a .config file or a .zip that contains
    ''' one. The order is: resolve the file, check it against Conf\Regulados.xsd, copy it over the
    ''' installed file, reload everything with LeerParamsPersonalizados, then fill the IE combos.
    ''' Every path sets Desc to a message for the user, and the Boolean tells the caller whether the
    ''' new file is now in use.
    ''' </summary>
    Public Function ActualizarConfiguracion(ByVal archivo As String, ByRef Desc As String, _
                             ByRef ReguladoCmbo As ComboBox, _
                             ByRef ReguladoDocCmbo As ComboBox, _
                             ByRef PaqueteCmbo As ComboBox, _
                             ByRef PaquetesDocCmbo As ComboBox, ByRef PeriodoDocCmbo As ComboBox, _
                             ByRef FondosInmobiliariosCmbo As ComboBox, _
                             ByRef PaqueteIMCmbo As ComboBox, ByRef PeriodoIMCmbo As ComboBox, _
                             ByRef ReguladoPACmbo As ComboBox, ByRef PaquetesPACmbo As ComboBox, _
                             ByRef ReguladoAuxiliarCustodiaCmbo As ComboBox, ByRef PaquetesAuxiliarCustodiaCmbo As ComboBox, _
                             ByRef PaqueteIECombo As ComboBox, ByRef PeriodoIECombo As ComboBox, _
                             ByRef AnoIECombo As ComboBox, ByRef ProductosIECombo As ComboBox, _
                             ByRef ventana As frmPrincipal) As Boolean

        Try
            Dim val As Boolean = True

            ' The extension is compared after UCase, so .zip, .ZIP, .config and .Config are all
            ' accepted.
            If UCase(System.IO.Path.GetExtension(archivo)) = ".ZIP" Then
                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "Temp") Then
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "Temp")
                End If

                ' After extraction, only Temp\Regulados.config is looked for. An archive that does
                ' not produce a file by that name leads to the message about no configuration
                ' file.
                ModZipAPI.DescomprimirArchivoZIP(archivo, My.Application.Info.DirectoryPath & "Temp", True)

                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "Temp\" & "Regulados.config") Then
                    archivo = My.Application.Info.DirectoryPath & "Temp\" & "Regulados.config"
                Else
                    Desc = "No había ningún archivo de configuración en el archivo Zip."
                    val = False
                End If
            ElseIf UCase(System.IO.Path.GetExtension(archivo)) = ".CONFIG" Then
                ' A .config file is validated where it lies. Nothing is copied until the schema
                ' check passes.
                val = True
            Else
                Desc = "El tipo del archivo no es válido para la configuración de la aplicación"
                val = False
            End If

            If val Then
                Dim schema As String = My.Application.Info.DirectoryPath + "\Conf\Regulados.xsd"

                ' VerificarContraEsquema can also throw, for example on malformed XML. The outer
                ' Catch turns that into Desc and False.
                Dim Resultado As String = VerificarContraEsquema(archivo, schema)
                If Resultado = "" Then 'El archivo es válido
                    ' The chosen file is checked at its own path and only then copied over
                    ' Conf\Regulados.config. The copy must come before LeerParamsPersonalizados,
                    ' because every get function reads the installed path and not the file the
                    ' user picked.
                    ' The installed file is kept so that a rejected one can be taken back out.
                    Dim instalado As String = My.Application.Info.DirectoryPath + "\Conf\Regulados.config"
                    ' Holding the old bytes in memory before the copy is what lets the Else branch
                    ' restore the file exactly. When no file was installed, anterior stays Nothing
                    ' and the Else branch deletes the new one instead.
                    Dim anterior As Byte() = If(File.Exists(instalado), File.ReadAllBytes(instalado), Nothing)
                    System.IO.File.Copy(archivo, My.Application.Info.DirectoryPath + "\Conf\Regulados.config", True)
                    ' If this returns False, the previous file is put back. Only tablaRegulados
                    ' is given back its previous value in memory.
                    Dim r As Boolean = LeerParamsPersonalizados(ReguladoCmbo, ReguladoDocCmbo, PaqueteCmbo, PaquetesDocCmbo, _
                                               PeriodoDocCmbo, FondosInmobiliariosCmbo, PaqueteIMCmbo, PeriodoIMCmbo, ReguladoPACmbo, _
                                               PaquetesPACmbo, ReguladoAuxiliarCustodiaCmbo, PaquetesAuxiliarCustodiaCmbo, ventana)
                    If r Then
                        ' The IE combos are filled only after a successful reload because
                        ' CargarInversionesEmpresas reads the newly installed file. Its own result
                        ' is not checked here.
                        CargarInversionesEmpresas(PaqueteIECombo, PeriodoIECombo, AnoIECombo, ProductosIECombo)
                        Desc = "El archivo de configuración ha sido actualizado."
                        Return True
                    Else
                        If anterior Is Nothing Then File.Delete(instalado) Else File.WriteAllBytes(instalado, anterior)
                        Desc = "El archivo de configuración no pudo ser actualizado."
                        Return False
                    End If
                Else
                    ' The schema message is appended on a new line so the user sees which rule the
                    ' file broke.
                    Desc = "El archivo especificado no es un archivo válido de configuración." & vbNewLine & Resultado
                    Return False
                End If
            Else
                Return False
            End If
        Catch
            Desc = Err.Description
            Return False
        End Try
    End Function

    '''<summary>
    ''' Recupera un valor del archivo ConvertidorCarteras.config
    ''' buscando por key bajo la sección VersionesValidaciones/
    '''</summary>
    '''<param name="key">identificador del value buscado</param>
    '''<exception cref="System.Exception">En caso que no exista ningún dato con la key</exception>
    Function GetConfigKeysParaVersiones(ByVal key As String) As String
        Dim config As XmlDocument = New XmlDocument()
        config.Load(My.Application.Info.DirectoryPath + "\Conf\ConvertidorCarteras.config")

        ' The XPath starts with //, so dato elements under a VersionesValidaciones element at any
        ' depth are searched in document order, and the first one whose key matches wins. A dato
        ' without a key or value attribute makes Attributes return Nothing, and the read of Value
        ' throws.
        For Each nodo As XmlNode In config.SelectNodes("//VersionesValidaciones/dato")
            If nodo.Attributes("key").Value = key Then
                Return nodo.Attributes("value").Value
            End If
        Next
        Throw New Exception(String.Format("No se encontró en VersionesValidaciones/ del archivo {0} un valor para key= '{1}'", "\Conf\ConvertidorCarteras.config", key))
    End Function

    ''' <summary>
    ''' Returns the text of the element at the XPath etiqueta in Conf\ConvertidorCarteras.config. If
    ''' no element matches, xmlTarget is Nothing and reading InnerText throws
    ''' NullReferenceException.
    ''' </summary>
    Public Function obtenerConf(ByRef rutaXML As String, ByRef etiqueta As String) As String
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\ConvertidorCarteras.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode(etiqueta)
        obtenerConf = xmlTarget.InnerText

        xmlTarget = Nothing
        xmlItem = Nothing
    End Function

    ''' <summary>
    ''' Loads ConvertidorCarteras.config, replaces the text of the element at etiqueta, and saves to
    ''' the application folder plus rutaXML. Both setters pass that same relative path, so the file
    ''' is written back over itself. Setting InnerText replaces every child node of the element with
    ''' a single text node.
    ''' </summary>
    Private Sub modificarConf(ByRef rutaXML As String, ByRef etiqueta As String, ByRef valor As String)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\ConvertidorCarteras.config")

        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode(etiqueta)
        xmlTarget.InnerText = valor

        xmlItem.Save(My.Application.Info.DirectoryPath & rutaXML)

        xmlTarget = Nothing
        xmlItem = Nothing

    End Sub

    ''' <summary>
    ''' Stores the folder last used as source so getUltimaRutaOrigen can offer it next time. The
    ''' element must already exist in the file, or modificarConf throws.
    ''' </summary>
    Public Sub setUltimaRutaOrigen(ByRef valor As String)
        modificarConf("\Conf\ConvertidorCarteras.config", "Conf/UltimaSesion/UltimoDirOrigen", valor)
    End Sub

    ''' <summary>
    ''' Stores the last destination folder under UltimoDirDestino, with the same requirement that
    ''' the element already exists.
    ''' </summary>
    Public Sub setUltimaRutaDestino(ByRef valor As String)
        modificarConf("\Conf\ConvertidorCarteras.config", "Conf/UltimaSesion/UltimoDirDestino", valor)
    End Sub

    ''' <summary>
    ''' Reads back the source folder saved by setUltimaRutaOrigen. If the element is absent,
    ''' obtenerConf throws.
    ''' </summary>
    Public Function getUltimaRutaOrigen() As String
        Dim rutaXML As String = "\Conf\ConvertidorCarteras.config"
        Dim etiqueta As String = "Conf/UltimaSesion/UltimoDirOrigen"

        getUltimaRutaOrigen = obtenerConf(rutaXML, etiqueta)
    End Function

    ''' <summary>
    ''' Reads back the destination folder saved by setUltimaRutaDestino.
    ''' </summary>
    Public Function getUltimaRutaDestino() As String
        Dim rutaXML As String = "\Conf\ConvertidorCarteras.config"
        Dim etiqueta As String = "Conf/UltimaSesion/UltimoDirDestino"

        getUltimaRutaDestino = obtenerConf(rutaXML, etiqueta)
    End Function

    ''' <summary>
    ''' Assigning the element text to the Date result converts it with the current culture, so the
    ''' stored format must match the machine's date settings. A missing element throws before the
    ''' conversion.
    ''' </summary>
    Public Function getFechaGeneracion() As Date
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/FECHA_GENERACION")
        getFechaGeneracion = xmlTarget.InnerText

        xmlTarget = Nothing
        xmlItem = Nothing
    End Function

    ''' <summary>
    ''' Two-column read of CANALES_VENTA into a fixed array of MAX_ARREGLO_PEQ plus one slots. Rows
    ''' are written from index zero and the remaining slots stay Nothing. A file with more rows than
    ''' slots throws IndexOutOfRangeException.
    ''' </summary>
    Public Function getCanalesVenta() As clsCanalVenta()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/CANALES_VENTA")
        Dim nodeList() As clsCanalVenta
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsCanalVenta
            nodeList(i).CoCanalVenta = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeCanalVenta = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing
        Return nodeList

    End Function

    ''' <summary>
    ''' Like getCanalesVenta, but the code is converted to Int16. A non-numeric code throws
    ''' InvalidCastException, and one outside the Short range throws OverflowException.
    ''' </summary>
    Public Function getTiposTitulo() As clsTipoTitulo()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_TITULO")
        Dim nodeList() As clsTipoTitulo
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsTipoTitulo
            nodeList(i).CoTipoTitulo = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
            nodeList(i).DeTipoTitulo = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function


    ''' <summary>
    ''' Same layout as getTiposTitulo on ESTANDARIZACIONES: a Short code and a trimmed description.
    ''' </summary>
    Public Function getEstandarizaciones() As clsEstandarizacion()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ESTANDARIZACIONES")
        Dim nodeList() As clsEstandarizacion
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsEstandarizacion
            nodeList(i).CoEstandarizacion = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Short)
            nodeList(i).DeEstandarizacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Same numeric-code pattern on SECTORES_EMISOR.
    ''' </summary>
    Public Function getSectores() As clsSectorEmisor()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/SECTORES_EMISOR")
        Dim nodeList() As clsSectorEmisor
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsSectorEmisor
            nodeList(i).CoSectorEmisor = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Short)
            nodeList(i).DeSectorEmisor = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Reads three children per agency: code, description and CoInternacionalidad. A fourth child,
    ''' when present, is the rating list that getCalificaciones reads from this same section.
    ''' </summary>
    Public Function getSociedadesClasificadoras() As clsSociedadClasificadora()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/SOCIEDADES_CLASIFICADORAS")
        Dim nodeList() As clsSociedadClasificadora
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsSociedadClasificadora
            nodeList(i).CoSociedadClasificadora = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeSociedadClasificadora = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            nodeList(i).CoInternacionalidad = Trim(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function
    ''' <summary>
    ''' Flattens the rating lists of all agencies into one array, one entry per rating, with the
    ''' agency code trimmed and uppercased. pos runs across agencies, which is why the array uses
    ''' MAX_ARREGLO_MED. For example, agency X with three ratings and agency Y with two fill entries
    ''' zero to four, and the first three carry X.
    ''' </summary>
    Public Function getCalificaciones() As clsCalificacion()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/SOCIEDADES_CLASIFICADORAS")
        Dim nodeList() As clsCalificacion
        Dim i As Int16
        Dim j As Int16
        Dim pos As Short
        pos = 0
        ReDim nodeList(MAX_ARREGLO_MED)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            ' XmlNodeList returns Nothing for an index past its end, so an agency row without a
            ' fourth child is skipped instead of throwing.
            If Not xmlTarget.ChildNodes(i).ChildNodes(3) Is Nothing Then
                For j = 0 To xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes.Count - 1
                    nodeList(pos) = New clsCalificacion
                    nodeList(pos).CoCalificadora = UCase(Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText))
                    nodeList(pos).CoCalificacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).InnerText)
                    pos = pos + 1
                Next j
            End If
        Next i

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Two-column read of MONEDAS into a fixed array. It is separate from the code set that
    ''' getMonedas_ROII builds from ROII_MONEDAS_ISO4217.
    ''' </summary>
    Public Function getMonedas() As clsMoneda()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/MONEDAS")
        Dim nodeList() As clsMoneda
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsMoneda
            nodeList(i).CoMoneda = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeMoneda = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Two-column read of OPERACIONES into a fixed array that ends in Nothing.
    ''' </summary>
    Public Function getOperaciones() As clsOperacion()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/OPERACIONES")
        Dim nodeList() As clsOperacion
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsOperacion
            nodeList(i).CoOperacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeOperacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing
        Return nodeList
    End Function

    ''' <summary>
    ''' Converts PERIODICIDADES codes to Int16, the same type the package getters store in
    ''' CoPeriodicidad and the XPaquete lookups return.
    ''' </summary>
    Public Function getPeriodicidades() As clsPeriodicidad()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PERIODICIDADES")
        Dim nodeList() As clsPeriodicidad
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsPeriodicidad
            nodeList(i).CoPeriodicidad = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
            nodeList(i).DePeriodicidad = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' BASES_CALCULO rows with an Int16 code and a trimmed description. A non-numeric code throws
    ''' and fails the whole load.
    ''' </summary>
    Public Function getBasesCalculo() As clsBaseCalculo()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/BASES_CALCULO")
        Dim nodeList() As clsBaseCalculo
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsBaseCalculo
            nodeList(i).CoBaseCalculo = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
            nodeList(i).DeBaseCalculo = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' CUSTODIOS rows read as two trimmed strings. The result goes to tablaCustodios, not to
    ''' listaCustodios.
    ''' </summary>
    Public Function getCustodios() As clsCustodio()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/CUSTODIOS")
        Dim nodeList() As clsCustodio
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsCustodio
            nodeList(i).CoCustodio = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeCustodio = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' INSTRUMENTOS_FICTICIOS rows give the instrument name and its description, both trimmed.
    ''' </summary>
    Public Function getInstrumentosFicticios() As clsInstrumentoFicticio()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/INSTRUMENTOS_FICTICIOS")
        Dim nodeList() As clsInstrumentoFicticio
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsInstrumentoFicticio
            nodeList(i).NmInstrumento = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeInstrumento = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Keeps only the first child of each INSTRUMENTOS row, in an array sized with the medium
    ''' bound.
    ''' </summary>
    Public Function getInstrumentos() As clsInstrumento()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/INSTRUMENTOS")
        Dim nodeList() As clsInstrumento
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_MED)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsInstrumento
            nodeList(i).nmInstrumentoSuby = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' First child of each EMISORES row, trimmed, in a medium-bound array.
    ''' </summary>
    Public Function getEmisores() As clsEmisor()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/EMISORES")
        Dim nodeList() As clsEmisor
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_MED)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsEmisor
            nodeList(i).nmEmisor = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' First child of each PUESTOS_BNV row, trimmed, in a small-bound array.
    ''' </summary>
    Public Function getPuestosBNV() As clsPuestosBNV()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PUESTOS_BNV")
        Dim nodeList() As clsPuestosBNV
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsPuestosBNV
            nodeList(i).coPuestoContraparte = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' General TIPOS_IDENTIFICACION rows. They are kept apart from the ROII types and the
    ''' TipoIdentificacionSinpe list read elsewhere in this module.
    ''' </summary>
    Public Function getTiposIdentificacion() As clsTipoIdentificacion()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_IDENTIFICACION")
        Dim nodeList() As clsTipoIdentificacion
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsTipoIdentificacion
            nodeList(i).CoTipoIdentificacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeTipoIdentificacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Reads TIPOS_DEPOSITARIO_CUSTODIO, the same section as getAC_Depositarios, into a fixed array
    ''' of a different element type.
    ''' </summary>
    Public Function getTiposDepositarios() As clsTiposDepositario()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_DEPOSITARIO_CUSTODIO")
        Dim nodeList() As clsTiposDepositario
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsTiposDepositario
            nodeList(i).CoTipoDepositario = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeTipoDepositario = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)

        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Reads ESTADOS_INSTRUMENTO into a fixed array. getAC_EstadoInstrumento reads the same section
    ''' into a list.
    ''' </summary>
    Public Function getEstadosInstrumentos() As clsEstadoInstrumento()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/ESTADOS_INSTRUMENTO")
        Dim nodeList() As clsEstadoInstrumento
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsEstadoInstrumento
            nodeList(i).CoEstadoInstrumento = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeEstadoInstrumento = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' TIPOS_INSTRUMENTO_DEPOSITARIO rows read as two trimmed strings.
    ''' </summary>
    Public Function getTiposInstrumentoDepositario() As clsTiposInstrumentoDepositario()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/TIPOS_INSTRUMENTO_DEPOSITARIO")
        Dim nodeList() As clsTiposInstrumentoDepositario
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsTiposInstrumentoDepositario
            nodeList(i).CoTipoInstrumentoDepositario = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).DeTipoInstrumentoDepositario = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Builds a List, so its Count equals the number of MODELOS_NEGOCIO rows and no Nothing entries
    ''' appear.
    ''' </summary>
    Public Function getModelosNegocio() As List(Of ModeloNegocio)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/MODELOS_NEGOCIO")
        Dim nodeList As List(Of ModeloNegocio) = New List(Of ModeloNegocio)
        Dim i As Int16

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            Dim modNeg As ModeloNegocio = New ModeloNegocio()
            modNeg.CoModeloNegocio = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            modNeg.DeModeloNegocio = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            nodeList.Add(modNeg)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Each row pairs a sales-channel code with the trimmed InRecompra text. Any conversion to the
    ''' property's type happens on assignment.
    ''' </summary>
    Public Function getCanalesVentaXEstadoInversion() As List(Of CanalVentaXEstadoInversion)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/CANALESVENTA_X_ESTADOSINVERSION")
        Dim nodeList As List(Of CanalVentaXEstadoInversion) = New List(Of CanalVentaXEstadoInversion)
        Dim i As Int16

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            Dim modNeg As CanalVentaXEstadoInversion = New CanalVentaXEstadoInversion()
            modNeg.CoCanalVenta = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            modNeg.InRecompra = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            nodeList.Add(modNeg)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' The process code is converted to Int16. A non-numeric code throws, and the load then fails
    ''' through the Catch in LeerParamsPersonalizados.
    ''' </summary>
    Public Function getProcesosJudiciales() As List(Of clsProcesoJudicial)
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PROCESOS_JUDICIALES")
        Dim nodeList As List(Of clsProcesoJudicial) = New List(Of clsProcesoJudicial)
        Dim i As Int16

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            Dim modNeg As clsProcesoJudicial = New clsProcesoJudicial()
            modNeg.CoProcesoJudicial = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
            modNeg.DeProcesoJudicial = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            nodeList.Add(modNeg)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Each FERIADOS child is itself a date, not a row with subfields. Convert.ToDateTime parses it
    ''' with the current culture.
    ''' </summary>
    Public Function getFeriados() As clsFechaFeriado()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/FERIADOS")
        Dim nodeList() As clsFechaFeriado
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsFechaFeriado
            nodeList(i).FeFeriado = Convert.ToDateTime(xmlTarget.ChildNodes(i).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Reads REGULADOS as code, role and description only, into a small-bound array.
    ''' getInfoRegulados reads the same rows together with their inmuebles and inquilinos, and that
    ''' is the function LeerParamsPersonalizados calls.
    ''' </summary>
    Public Function getRegulados() As clsRegulado()

        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/REGULADOS")
        Dim nodeList() As clsRegulado
        Dim i As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            nodeList(i) = New clsRegulado
            nodeList(i).CoRegulado = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            nodeList(i).CoRol = CType(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText, Int16)
            nodeList(i).DeRegulado = Trim(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText)
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Keeps only IM packages, packed from index zero in file order. The Try has an empty Catch, so
    ''' a bad row stops the scan but keeps the packages already read, and j still becomes
    ''' numerodePaquetesIM. For example, rows IC 1, IM 2 and IM 3 give IM entries for 2 and 3 and a
    ''' count of two.
    ''' </summary>
    Public Function getPaquetesIM() As clsPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsPaquete
        Dim i As Int16
        Dim j As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)

        Try
            j = 0
            For i = 0 To xmlTarget.ChildNodes.Count - 1
                If Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText) = "IM" Then
                    nodeList(j) = New clsPaquete
                    nodeList(j).CoPaquete = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
                    nodeList(j).DePaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
                    nodeList(j).CoPeriodicidad = CType(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText, Int16)
                    nodeList(j).CoTipoPaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)
                    j = j + 1
                End If
            Next i
        Catch ex As Exception

        End Try

        xmlTarget = Nothing
        xmlItem = Nothing

        numerodePaquetesIM = j

        Return nodeList
    End Function

    ''' <summary>
    ''' Same as getPaquetesIM for IC packages, with the count in numerodePaquetesIC and the same
    ''' behaviour of stopping quietly on a bad row.
    ''' </summary>
    Public Function getPaquetesCartera() As clsPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsPaquete
        Dim i As Int16
        Dim j As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)

        Try
            j = 0
            For i = 0 To xmlTarget.ChildNodes.Count - 1
                If Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText) = "IC" Then
                    nodeList(j) = New clsPaquete
                    nodeList(j).CoPaquete = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
                    nodeList(j).DePaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
                    nodeList(j).CoPeriodicidad = CType(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText, Int16)
                    nodeList(j).CoTipoPaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)
                    j = j + 1
                End If
            Next i
        Catch ex As Exception

        End Try

        xmlTarget = Nothing
        xmlItem = Nothing

        numerodePaquetesIC = j
        Return nodeList
    End Function

    ''' <summary>
    ''' ID packages. Unlike the IM and IC getters there is no Try here, so an exception from a bad
    ''' row reaches the caller.
    ''' </summary>
    Public Function getPaquetesDocumentales() As clsPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsPaquete
        Dim i As Int16
        Dim j As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)

        j = 0
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            If Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText) = "ID" Then
                nodeList(j) = New clsPaquete
                nodeList(j).CoPaquete = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
                nodeList(j).DePaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
                nodeList(j).CoPeriodicidad = CType(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText, Int16)
                nodeList(j).CoTipoPaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)
                j = j + 1
            End If
        Next i
        xmlTarget = Nothing
        xmlItem = Nothing

        numerodePaquetesID = j

        Return nodeList
    End Function

    ''' <summary>
    ''' PA packages, read with the same unguarded loop as getPaquetesDocumentales and counted in
    ''' numerodePaquetesPA.
    ''' </summary>
    Public Function getPaquetesPA() As clsPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsPaquete
        Dim i As Int16
        Dim j As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)

        j = 0
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            If Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText) = "PA" Then
                nodeList(j) = New clsPaquete
                nodeList(j).CoPaquete = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)

                nodeList(j).DePaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
                nodeList(j).CoPeriodicidad = CType(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText, Int16)
                nodeList(j).CoTipoPaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)
                j = j + 1
            End If
        Next i
        xmlTarget = Nothing
        xmlItem = Nothing

        numerodePaquetesPA = j

        Return nodeList
    End Function

    ''' <summary>
    ''' AC packages, counted in numerodePaquetesAC. Exceptions from a bad row reach the caller.
    ''' </summary>
    Public Function getPaquetesAuxiliarCustodia() As clsPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsPaquete
        Dim i As Int16
        Dim j As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)

        j = 0
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            If Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText) = "AC" Then
                nodeList(j) = New clsPaquete
                nodeList(j).CoPaquete = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
                nodeList(j).DePaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
                nodeList(j).CoPeriodicidad = CType(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText, Int16)
                nodeList(j).CoTipoPaquete = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)
                j = j + 1
            End If
        Next i
        xmlTarget = Nothing
        xmlItem = Nothing

        numerodePaquetesAC = j

        Return nodeList
    End Function

    ''' <summary>
    ''' Looks for a cartera package whose type code equals tipoInfo, but only once some role entry
    ''' has the given role. The result starts at -1 and each later match overwrites it. Both
    ''' tablaRolesPaquete and tablaPaquetesCartera must be loaded and contain a Nothing slot,
    ''' because the While loops stop only there.
    ''' </summary>
    Public Function getCoPaqueteXRol(ByRef CoRol As Short, ByRef tipoInfo As String) As Short
        getCoPaqueteXRol = -1

        Dim pos As Short = 0

        Dim pos2 As Short = 0


        While Not tablaRolesPaquete(pos) Is Nothing
            If tablaRolesPaquete(pos).CoRol = CoRol Then
                While Not tablaPaquetesCartera(pos2) Is Nothing
                    If tablaPaquetesCartera(pos2).CoTipoPaquete = tipoInfo Then
                        getCoPaqueteXRol = tablaPaquetesCartera(pos2).CoPaquete
                    End If
                    pos2 += 1
                End While
            End If
            pos = pos + 1
        End While

    End Function

    ''' <summary>
    ''' Turns every package's role list, its sixth child, into one flat array of package-and-role
    ''' pairs. For example, package 5 listing roles 1 and 2 and package 6 listing role 1 give (5,1),
    ''' (5,2) and (6,1). The total number of pairs across all packages must fit the small bound.
    ''' </summary>
    Public Function getRolesPaquete() As clsRolesPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsRolesPaquete
        Dim i As Int16
        Dim j As Int16
        Dim pos As Int16
        pos = 0
        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            For j = 0 To xmlTarget.ChildNodes(i).ChildNodes(5).ChildNodes.Count - 1
                nodeList(pos) = New clsRolesPaquete
                nodeList(pos).CoPaquete = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16)
                nodeList(pos).CoRol = CInt(xmlTarget.ChildNodes(i).ChildNodes(5).ChildNodes(j).InnerText)
                pos = pos + 1
            Next j
        Next i

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function


    ''' <summary>
    ''' Builds the same pairs for one package code. coPaq has no declared type, so the comparison is
    ''' late-bound. If several rows share the code, all their roles are appended.
    ''' </summary>
    Public Function getRolesPaqueteXPaq(ByRef coPaq) As clsRolesPaquete()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsRolesPaquete
        Dim i As Int16
        Dim j As Int16
        Dim pos As Int16
        pos = 0

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            If coPaq = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16) Then
                For j = 0 To xmlTarget.ChildNodes(i).ChildNodes(5).ChildNodes.Count - 1
                    nodeList(pos) = New clsRolesPaquete
                    nodeList(pos).CoPaquete = coPaq
                    nodeList(pos).CoRol = CType(xmlTarget.ChildNodes(i).ChildNodes(5).ChildNodes(j).InnerText, Int16)
                    pos = pos + 1
                Next j
            End If
        Next i

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Reads every package's cut-off list, its fifth child, whatever the package type. Each entry
    ''' holds, by position, date, period number, period description and year.
    ''' </summary>
    Public Function getFechasCorte() As clsFechaCorte()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")

        Dim result As New List(Of clsFechaCorte)

        For Each paquete As XmlNode In xmlTarget.ChildNodes
            For Each lista As XmlNode In paquete.ChildNodes(4).ChildNodes
                Dim item As New clsFechaCorte()
                item.CoPaquete = paquete.ChildNodes(0).InnerText
                ' XmlConvert expects XML date format regardless of the machine culture. In Utc
                ' mode an offset in the text is converted to UTC before .Date drops the time of
                ' day.
                item.FeCorte = Xml.XmlConvert.ToDateTime(lista.ChildNodes(0).InnerText, Xml.XmlDateTimeSerializationMode.Utc).Date
                ' NuPeriodo and NuAno are assigned from text and converted implicitly to their
                ' property types.
                item.NuPeriodo = lista.ChildNodes(1).InnerText
                item.DePeriodo = Trim(lista.ChildNodes(2).InnerText)
                item.NuAno = lista.ChildNodes(3).InnerText
                result.Add(item)
            Next
        Next

        Return result.ToArray()
    End Function

    ''' <summary>
    ''' Cut-off dates of one package, in a small-bound array. Entries are written from index zero
    ''' each time, so if two rows share the code, the later row overwrites the first. Dates here go
    ''' through CType to Date, which follows the current culture, unlike getFechasCorte.
    ''' </summary>
    Public Function getFechasCorteXPaq(ByRef coPaq As Short) As clsFechaCorte()
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/PAQUETES")
        Dim nodeList() As clsFechaCorte
        Dim i As Int16
        Dim j As Int16

        ReDim nodeList(MAX_ARREGLO_PEQ)
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            If coPaq = CType(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText, Int16) Then
                For j = 0 To xmlTarget.ChildNodes(i).ChildNodes(4).ChildNodes.Count - 1
                    nodeList(j) = New clsFechaCorte
                    nodeList(j).CoPaquete = coPaq
                    nodeList(j).FeCorte = CType(xmlTarget.ChildNodes(i).ChildNodes(4).ChildNodes(j).ChildNodes(0).InnerText, Date)
                    nodeList(j).NuPeriodo = CType(xmlTarget.ChildNodes(i).ChildNodes(4).ChildNodes(j).ChildNodes(1).InnerText, Int16)
                    nodeList(j).DePeriodo = Trim(xmlTarget.ChildNodes(i).ChildNodes(4).ChildNodes(j).ChildNodes(2).InnerText)
                    nodeList(j).NuAno = CType(xmlTarget.ChildNodes(i).ChildNodes(4).ChildNodes(j).ChildNodes(3).InnerText, Int16)
                Next j
            End If
        Next i

        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function

    ''' <summary>
    ''' Returns the role of the regulado with the given code, with the last match winning, or -1
    ''' when there is none. CoReg is ByRef and trimmed in place, so the caller's variable changes as
    ''' well.
    ''' </summary>
    Public Function getRolRegulado(ByRef CoReg As String) As Short

        Dim pos As Short = 0

        getRolRegulado = -1

        CoReg = Trim(CoReg)

        ' Nothing slots are skipped rather than ending the scan, so gaps in the array cause no
        ' error.
        For pos = 0 To UBound(tablaRegulados) - 1

            If Not tablaRegulados(pos) Is Nothing Then
                If tablaRegulados(pos).CoRegulado = CoReg Then
                    getRolRegulado = tablaRegulados(pos).CoRol
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the periodicity of the cartera package with the given code, or -1 if none matches. A
    ''' later match overwrites an earlier one. The same shape repeats below for documental, IM, PA
    ''' and AuxiliarCustodia packages.
    ''' </summary>
    Public Function getPeriodicidadXPaqueteCartera(ByRef coPaq As Short) As Short
        getPeriodicidadXPaqueteCartera = -1

        Dim pos As Short = 0
        For pos = 0 To UBound(tablaPaquetesCartera) - 1
            If Not tablaPaquetesCartera(pos) Is Nothing Then
                If tablaPaquetesCartera(pos).CoPaquete = coPaq Then
                    getPeriodicidadXPaqueteCartera = tablaPaquetesCartera(pos).CoPeriodicidad
                End If
            End If
        Next
    End Function


    ''' <summary>
    ''' Same search over tablaPaquetesDocumentales.
    ''' </summary>
    Public Function getPeriodicidadXPaqueteDocumental(ByRef coPaq As Short) As Short
        getPeriodicidadXPaqueteDocumental = -1

        Dim pos As Short = 0
        For pos = 0 To UBound(tablaPaquetesDocumentales) - 1
            If Not tablaPaquetesDocumentales(pos) Is Nothing Then
                If tablaPaquetesDocumentales(pos).CoPaquete = coPaq Then
                    getPeriodicidadXPaqueteDocumental = tablaPaquetesDocumentales(pos).CoPeriodicidad
                End If
            End If
        Next

    End Function


    ''' <summary>
    ''' Same search over tablaPaquetesIM.
    ''' </summary>
    Public Function getPeriodicidadXPaqueteIM(ByRef coPaq As Short) As Short
        getPeriodicidadXPaqueteIM = -1

        Dim pos As Short = 0
        For pos = 0 To UBound(tablaPaquetesIM) - 1
            If Not tablaPaquetesIM(pos) Is Nothing Then
                If tablaPaquetesIM(pos).CoPaquete = coPaq Then
                    getPeriodicidadXPaqueteIM = tablaPaquetesIM(pos).CoPeriodicidad
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Same search over tablaPaquetesPA.
    ''' </summary>
    Public Function getPeriodicidadXPaquetePA(ByRef coPaq As Short) As Short
        getPeriodicidadXPaquetePA = -1

        Dim pos As Short = 0
        For pos = 0 To UBound(tablaPaquetesPA) - 1
            If Not tablaPaquetesPA(pos) Is Nothing Then
                If tablaPaquetesPA(pos).CoPaquete = coPaq Then
                    getPeriodicidadXPaquetePA = tablaPaquetesPA(pos).CoPeriodicidad
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Same search over tablaPaquetesAuxiliarCustodia.
    ''' </summary>
    Public Function getPeriodicidadXPaqueteAuxiliarCustodia(ByRef coPaq As Short) As Short
        getPeriodicidadXPaqueteAuxiliarCustodia = -1

        Dim pos As Short = 0
        For pos = 0 To UBound(tablaPaquetesAuxiliarCustodia) - 1
            If Not tablaPaquetesAuxiliarCustodia(pos) Is Nothing Then
                If tablaPaquetesAuxiliarCustodia(pos).CoPaquete = coPaq Then
                    getPeriodicidadXPaqueteAuxiliarCustodia = tablaPaquetesAuxiliarCustodia(pos).CoPeriodicidad
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' True when tablaRolesPaquete holds a pair matching both the package and the role. And
    ''' evaluates both sides, so every filled pair is compared in full.
    ''' </summary>
    Public Function RolEntregaPaquete(ByRef CoRol As Short, ByRef coPaq As Short) As Boolean
        Dim pos As Short

        RolEntregaPaquete = False

        For pos = 0 To UBound(tablaRolesPaquete) - 1
            If Not tablaRolesPaquete(pos) Is Nothing Then
                If tablaRolesPaquete(pos).CoPaquete = coPaq And _
                    tablaRolesPaquete(pos).CoRol = CoRol Then
                    RolEntregaPaquete = True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Contains compares Short values, so the role must equal a listed one exactly.
    ''' </summary>
    Public Function EsRolParticipantePermitido(ByVal pRolParticipante As Short) As Boolean
        Return ListaRolesParticipantesPermitidos.Contains(pRolParticipante)
    End Function

    ''' <summary>
    ''' Reloads every module table from the installed Regulados.config and refills the window's
    ''' combos. The regulado table is loaded first because it decides whether the file is accepted
    ''' at all. The remaining tables and combos are loaded only after that check passes. Returns
    ''' False on rejection or on any exception, after telling the user with a message box.
    ''' </summary>
    Public Function LeerParamsPersonalizados(ByRef ReguladoCmbo As ComboBox, _
                                             ByRef ReguladoDocCmbo As ComboBox, _
                                             ByRef PaquetesCarteraCmbo As ComboBox, _
                                             ByRef PaquetesDocCmbo As ComboBox, _
                                             ByRef PeriodosDocCmbo As ComboBox, _
                                             ByRef FondosInmobiliariosCmbo As ComboBox, _
                                             ByRef PaqueteIMCmbo As ComboBox, _
                                             ByRef PeriodosIMCmbo As ComboBox, _
                                             ByRef ReguladoPACmbo As ComboBox, _
                                             ByRef PaquetesPACmbo As ComboBox, _
                                             ByRef ReguladoAuxiliarCustodiaCmbo As ComboBox, _
                                             ByRef PaquetesAuxiliarCustodiaCmbo As ComboBox, _
                                             ByRef ventana As frmPrincipal) As Boolean
        Dim val As Boolean = True
        Dim pos As Short
        Dim tablaRegulados_backup() As clsRegulado

        Try
            Dim existeParticipanteEnArchivoConfig As Boolean
            ' Only the array reference is saved. getInfoRegulados builds a new array, so the saved
            ' one keeps the previous rows untouched.
            tablaRegulados_backup = tablaRegulados
            getInfoRegulados() 'Esto carga las tablaRegulados y tablaInmuebles que son usadas para llenar los combos
            existeParticipanteEnArchivoConfig = False
            pos = 0
            ' Scans up to the first Nothing or MaxProductos. Or accumulates the result, so one
            ' permitted role anywhere in the file is enough.
            While tablaRegulados(pos) IsNot Nothing And pos < MaxProductos
                existeParticipanteEnArchivoConfig = (existeParticipanteEnArchivoConfig Or EsRolParticipantePermitido(tablaRegulados(pos).CoRol))
                pos = pos + 1
            End While

            If Not existeParticipanteEnArchivoConfig Then
                MsgBox("Esta versión del ConvertidorXML no soporta el archivo de configuración que intenta añadir. Actualice su versión del ConvertidorXML descargándolo de la Ventanilla Virtual.", MsgBoxStyle.Exclamation, "Atención")
                val = False
                'Revierte la asignación de la tablaRegulados tras el llamado a getInfoRegulados() para preservar la tablaRegulados del archivo config anterior
                tablaRegulados = tablaRegulados_backup
            End If

            If val Then 'El Archivo de Configuración es válido para el Participante
                ' From here each assignment replaces a table as soon as its getter returns. An
                ' exception part way through therefore leaves the earlier tables holding data from
                ' the new file and the later ones from the old.
                versionConfiguracion = getVersion()
                FechaConfiguracion = getFechaGeneracion()
                tablaCanalesVenta = getCanalesVenta()
                tablaTipoTitulo = getTiposTitulo()
                tablaEstandarizaciones = getEstandarizaciones()
                tablaSectoresEmisor = getSectores()
                tablaSociedadesCalificadoras = getSociedadesClasificadoras()
                tablaCalificaciones = getCalificaciones()
                tablaMoneda = getMonedas()
                tablaOperaciones = getOperaciones()
                tablaPeriodicidades = getPeriodicidades()
                tablaBaseCalculo = getBasesCalculo()
                tablaCustodios = getCustodios()
                tablaInstrumentosFict = getInstrumentosFicticios()
                tablaPaquetesCartera = getPaquetesCartera()
                tablaPaquetesIM = getPaquetesIM()
                tablaPaquetesDocumentales = getPaquetesDocumentales()
                tablaPaquetesPA = getPaquetesPA()
                tablaPaquetesAuxiliarCustodia = getPaquetesAuxiliarCustodia()
                tablaFechasCorte = getFechasCorte()
                tablaRolesPaquete = getRolesPaquete()
                tablaPuestosBNV = getPuestosBNV()
                tablaFeriados = getFeriados()
                tablaTipoIdentificacion = getTiposIdentificacion()
                tablaTipoDepositario = getTiposDepositarios()
                tablaTipoInstrumentoDepositario = getTiposInstrumentoDepositario()
                tablaEstadosInstrumento = getEstadosInstrumentos()
                listaCanalesVentaXEstadosInv = getCanalesVentaXEstadoInversion()
                listaModelosNegocio = getModelosNegocio()
                listaProcesosJudiciales = getProcesosJudiciales()
                ' The AC lists are replaced here too, so their contents always come from the same
                ' file as the tables above.
                listaTipoIdentificacionSinpe = getAC_TiposIdentificacionSinpe()
                listaTipoCliente = getAC_TipoCliente()
                listaEstadoInstrumento = getAC_EstadoInstrumento()
                listaDepositarios = getAC_Depositarios()

                listaCuentasContables = getCuentasContables()
                listaEmisoresLocales = getEmisoresLocales()

                Dim TRegulados() As clsRegulado
                TRegulados = tablaRegulados
                pos = 0
                ' All four regulado combos are cleared first so a reload never duplicates entries.
                ReguladoCmbo.Items.Clear()
                ReguladoDocCmbo.Items.Clear()
                ReguladoPACmbo.Items.Clear()
                ReguladoAuxiliarCustodiaCmbo.Items.Clear()
                ' Each regulado is added to all four regulado combos. Whenever its role is
                ' permitted, the participant fields are overwritten, so the last permitted
                ' regulado in file order becomes the participant. For example, with A not
                ' permitted and B and C permitted, in that order, the participant is C.
                While TRegulados(pos) IsNot Nothing And pos < MaxProductos

                    ReguladoCmbo.Items.Add(TRegulados(pos).CoRegulado & " : " & TRegulados(pos).DeRegulado)
                    ReguladoDocCmbo.Items.Add(TRegulados(pos).CoRegulado & " : " & TRegulados(pos).DeRegulado)
                    ReguladoPACmbo.Items.Add(TRegulados(pos).CoRegulado & " : " & TRegulados(pos).DeRegulado)
                    ReguladoAuxiliarCustodiaCmbo.Items.Add(TRegulados(pos).CoRegulado & " : " & TRegulados(pos).DeRegulado)

                    If EsRolParticipantePermitido(TRegulados(pos).CoRol) Then

                        CoParticipante = TRegulados(pos).CoRegulado
                        DeParticipante = TRegulados(pos).DeRegulado

                        CoRolParticipante = TRegulados(pos).CoRol
                        CoRolRegulado = TRegulados(pos).CoRol
                    End If

                    pos += 1
                End While
                'Fondos Inmobiliarios
                pos = 0
                FondosInmobiliariosCmbo.Items.Clear()
                ' Only regulados whose row carried an inmueble list, as marked by
                ' getInfoRegulados, appear in the real-estate fund combo.
                While TRegulados(pos) IsNot Nothing And pos < MaxProductos

                    If TRegulados(pos).hasInmuebles Then
                        FondosInmobiliariosCmbo.Items.Add(TRegulados(pos).CoRegulado & " : " & TRegulados(pos).DeRegulado)
                    End If

                    pos += 1
                End While

                pos = 0
                PaquetesCarteraCmbo.Items.Clear()
                ' Each package combo lists 'code : description' for the filled slots, stopping at
                ' the first Nothing.
                While tablaPaquetesCartera(pos) IsNot Nothing And pos < UBound(tablaPaquetesCartera)

                    PaquetesCarteraCmbo.Items.Add(tablaPaquetesCartera(pos).CoPaquete & " : " & tablaPaquetesCartera(pos).DePaquete)
                    pos = pos + 1
                End While

                PaqueteIMCmbo.Items.Clear()
                pos = 0
                While tablaPaquetesIM(pos) IsNot Nothing And pos < UBound(tablaPaquetesIM)

                    PaqueteIMCmbo.Items.Add(tablaPaquetesIM(pos).CoPaquete & " : " & tablaPaquetesIM(pos).DePaquete)
                    pos = pos + 1
                End While

                pos = 0
                PaquetesDocCmbo.Items.Clear()
                While tablaPaquetesDocumentales(pos) IsNot Nothing And pos < UBound(tablaPaquetesDocumentales)

                    PaquetesDocCmbo.Items.Add(tablaPaquetesDocumentales(pos).CoPaquete & " : " & tablaPaquetesDocumentales(pos).DePaquete)
                    pos = pos + 1
                End While

                pos = 0
                PaquetesPACmbo.Items.Clear()
                While tablaPaquetesPA(pos) IsNot Nothing And pos < UBound(tablaPaquetesPA)

                    PaquetesPACmbo.Items.Add(tablaPaquetesPA(pos).CoPaquete & " : " & tablaPaquetesPA(pos).DePaquete)
                    pos = pos + 1
                End While

                ' Periods are refilled only when the package combo still shows text. Split on ':'
                ' keeps the code part, so '12 : Name' passes '12 ' to the Short parameter.
                If PaquetesDocCmbo.Text <> "" Then
                    Call LlenarPeriodosDoc(PeriodosDocCmbo, Split(PaquetesDocCmbo.Text, ":")(0))
                End If

                ' The IM periods are filled through LlenarPeriodosDoc, so this combo receives
                ' plain strings rather than the Text and Value objects that LlenarPeriodosIM
                ' builds.
                If PaqueteIMCmbo.Text <> "" Then
                    Call LlenarPeriodosDoc(PeriodosIMCmbo, Split(PaqueteIMCmbo.Text, ":")(0))
                End If
                pos = 0
                PaquetesAuxiliarCustodiaCmbo.Items.Clear()
                While tablaPaquetesAuxiliarCustodia(pos) IsNot Nothing And pos < UBound(tablaPaquetesAuxiliarCustodia)

                    PaquetesAuxiliarCustodiaCmbo.Items.Add(tablaPaquetesAuxiliarCustodia(pos).CoPaquete & " : " & tablaPaquetesAuxiliarCustodia(pos).DePaquete)
                    pos = pos + 1
                End While

                ' The ROII tables are loaded after the other tables.
                ' getPaquetesOperacionesInternacionales also resets numerodePaquetesOI.
                tablaPaquetesROII = getPaquetesOperacionesInternacionales()
                tablaRolesIntermediariosROII = getRolesIntermediarios_ROII()
                tablaFormasLiquidacionROII = getFormasLiquidacion_ROII()
                tablaTiposIdentificacionROII = getTiposIdentificacion_ROII()
                tablaRolesOperacionROII = getRolesOperacion_ROII()
                tablaMonedasROII = getMonedas_ROII()
                tablaPeriodosROII = getPeriodos_ROII()

                ventana.ROII_paqueteCmbo.Items.Clear()
                ' The combo holds the clsPaquete objects themselves and shows their
                ' DescripcionCombos property, so code that reads the selection gets the object.
                For Each paquete As clsPaquete In tablaPaquetesROII
                    ventana.ROII_paqueteCmbo.Items.Add(paquete)
                    ventana.ROII_paqueteCmbo.DisplayMember = "DescripcionCombos"
                Next

                ventana.ROII_reguladoCmbo.Items.Clear()
                ' The ROII regulado combo offers only the participant, using the fields set in the
                ' regulado loop above.
                If ((tablaRegulados IsNot Nothing) AndAlso (tablaRegulados.Length > 0)) Then
                    ventana.ROII_reguladoCmbo.Items.Add(CoParticipante & " : " & DeParticipante)
                End If

                ' Role items are the objects themselves. DeRol is shown and CoEntidad is returned
                ' as SelectedValue.
                ventana.ROII_rolIntermediarioCmbo.Items.Clear()
                For Each rolInter As clsROII_RolIntermediario In tablaRolesIntermediariosROII
                    ventana.ROII_rolIntermediarioCmbo.Items.Add(rolInter)
                    ventana.ROII_rolIntermediarioCmbo.DisplayMember = "DeRol"
                    ventana.ROII_rolIntermediarioCmbo.ValueMember = "CoEntidad"
                Next
            End If
        Catch ex As Exception
            ' Any exception during the load shows a generic message and returns False.
            ' ActualizarConfiguracion then puts the previous file back on disk.
            MsgBox("No se pudo cargar el archivo de configuración. Asegúrese de estar utilizando la versión vigente del ConvertidorXML.", MsgBoxStyle.Critical, "Atención")
            val = False
        End Try

        Return val

    End Function

    ''' <summary>
    ''' Fills a combo with 'period : description' strings for the cut-off dates of one package, in
    ''' the order they were read. It scans the whole array and skips Nothing slots, so it works with
    ''' the exact-size array built by getFechasCorte.
    ''' </summary>
    Public Sub LlenarPeriodosDoc(ByRef PeriodosCmbo As ComboBox, ByVal coPaq As Short)
        Dim sPos As Short = 0
        PeriodosCmbo.Items.Clear()
        While sPos < tablaFechasCorte.Length
            If tablaFechasCorte(sPos) IsNot Nothing Then
                If coPaq = tablaFechasCorte(sPos).CoPaquete Then
                    PeriodosCmbo.Items.Add(tablaFechasCorte(sPos).NuPeriodo & " : " & tablaFechasCorte(sPos).DePeriodo)
                End If
            End If
            sPos = sPos + 1
        End While
    End Sub

    ''' <summary>
    ''' Same filter, but each item is an anonymous object whose Text is shown and whose Value holds
    ''' the cut-off date, so the selected date can be read back without parsing text.
    ''' </summary>
    Public Sub LlenarPeriodosIM(ByRef PeriodosCmbo As ComboBox, ByVal coPaq As Short)
        Dim sPos As Short = 0
        PeriodosCmbo.Items.Clear()

        PeriodosCmbo.DisplayMember = "Text"

        While sPos < tablaFechasCorte.Length
            If tablaFechasCorte(sPos) IsNot Nothing Then
                If coPaq = tablaFechasCorte(sPos).CoPaquete Then
                    ' DisplayMember was set before adding, so each new item is shown by its Text
                    ' at once.
                    PeriodosCmbo.Items.Add(New With {.Text = tablaFechasCorte(sPos).NuPeriodo & " : " & _
                                                             tablaFechasCorte(sPos).DePeriodo, _
                                                     .Value = tablaFechasCorte(sPos).FeCorte})
                End If
            End If
            sPos = sPos + 1
        End While
    End Sub

    ''' <summary>
    ''' CInt of the VERSION text. A missing element or non-numeric text throws, which fails the
    ''' whole load.
    ''' </summary>
    Public Function getVersion() As Integer
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/VERSION")
        getVersion = CInt(xmlTarget.InnerText)

        xmlTarget = Nothing
        xmlItem = Nothing
    End Function

    ''' <summary>
    ''' Reads REGULADOS with its nested inmuebles and inquilinos into three flat arrays linked by
    ''' references. A regulado row has three children, or four when the fourth lists inmuebles. An
    ''' inmueble has two children, or three when the third lists inquilinos. The inmueble and
    ''' inquilino counters run across all regulados, not per regulado.
    ''' </summary>
    Public Sub getInfoRegulados()
        'Carga las tablaInmuebles, tablaInquilinos y tablaRegulados en base a la info en Regulados.config
        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/REGULADOS")
        Dim tabInquilinos() As clsInquilino
        Dim tabInmuebles() As clsInmueble
        Dim tabRegulados() As clsRegulado
        Dim inmuebleGeneralPos As Short = 0
        Dim inquilinoGeneralPos As Short = 0

        ' Building into locals and assigning the module fields only at the end means an exception
        ' during parsing leaves the previous tables in place.
        ReDim tabInquilinos(MAX_ARREGLO_GRA)
        ReDim tabInmuebles(MAX_ARREGLO_GRA)
        ReDim tabRegulados(MAX_ARREGLO_MED)

        Dim i As Int16
        Dim j As Int16
        Dim k As Int16

        For i = 0 To xmlTarget.ChildNodes.Count - 1
            tabRegulados(i) = New clsRegulado
            tabRegulados(i).CoRegulado = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            tabRegulados(i).CoRol = CType(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText, Int16)
            tabRegulados(i).DeRegulado = Trim(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText)
            tabRegulados(i).hasInmuebles = False
            tabRegulados(i).hasInquilinos = False

            'Verifica el "Nivel" del XML
            If xmlTarget.ChildNodes(i).ChildNodes.Count = 4 Then
                'Nivel 3: Regulado/CoRegulado/DeRegulado/Inmueble
                tabRegulados(i).hasInmuebles = True
                ' Example: R1 with inmueble I1 holding tenants T1 and T2, and inmueble I2 with
                ' none, followed by R2 without a list, give tabInmuebles I1 and I2 and
                ' tabInquilinos T1 and T2, both pointing to I1. R1 has both flags True and R2 has
                ' neither.
                For j = 0 To xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes.Count - 1
                    'Crea la Clase Inmueble con los datos del XML
                    tabInmuebles(inmuebleGeneralPos) = New clsInmueble
                    ' Inmueble and inquilino codes are converted to Int32. A non-numeric code
                    ' throws and aborts the load before any module field changes.
                    tabInmuebles(inmuebleGeneralPos).coInmueble = CType(xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).ChildNodes(0).InnerText, Int32)
                    tabInmuebles(inmuebleGeneralPos).DeInmueble = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).ChildNodes(1).InnerText)
                    'Asigna el padre del inmueble (Regulado)
                    tabInmuebles(inmuebleGeneralPos).Regulado = tabRegulados(i)
                    ' An inmueble with a third child marks its regulado as having inquilinos even
                    ' when that list is empty.
                    If xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).ChildNodes.Count = 3 Then
                        'Un inmueble tiene Inquilinos
                        tabRegulados(i).hasInquilinos = True
                        For k = 0 To xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).ChildNodes(2).ChildNodes.Count - 1
                            'Crea la Clase Inquilino con los datos del XML
                            tabInquilinos(inquilinoGeneralPos) = New clsInquilino
                            tabInquilinos(inquilinoGeneralPos).coInquilino = CType(xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).ChildNodes(2).ChildNodes(k).ChildNodes(0).InnerText, Int32)
                            tabInquilinos(inquilinoGeneralPos).DeInquilino = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).ChildNodes(j).ChildNodes(2).ChildNodes(k).ChildNodes(1).InnerText)
                            'Asigna el padre del inquilino (Inmueble)
                            tabInquilinos(inquilinoGeneralPos).inmueble = tabInmuebles(inmuebleGeneralPos)
                            'Suma el contador del dimensionamiento dinámico de los Inquilinos
                            inquilinoGeneralPos = inquilinoGeneralPos + 1
                        Next
                    End If
                    'Suma el contador del dimensionamiento dinámico de los Inmuebles
                    inmuebleGeneralPos = inmuebleGeneralPos + 1

                Next
            End If
        Next

        xmlTarget = Nothing
        xmlItem = Nothing

        ' The three assignments happen together, so the back-references between tenants, inmuebles
        ' and regulados always point into the same generation of data.
        tablaRegulados = tabRegulados
        tablaInmuebles = tabInmuebles
        tablaInquilinos = tabInquilinos

    End Sub

    'Fondos Inmobiliarios
    Public Function getInmueblesXFondo(ByRef CoReg As String) As Collection
        ' Builds a VB Collection of the inmuebles that belong to one regulado, keyed by the
        ' inmueble code as a string so callers can look one up by code. Collection.Add throws if
        ' the same code occurs twice for that regulado. CoReg must match the trimmed code stored
        ' by getInfoRegulados.
        Dim tabInmueblesXFondo As Collection = New Collection
        Dim pos As Short = 0
        For pos = 0 To UBound(tablaInmuebles) - 1
            If Not tablaInmuebles(pos) Is Nothing Then
                If CoReg = tablaInmuebles(pos).Regulado.CoRegulado Then
                    tabInmueblesXFondo.Add(tablaInmuebles(pos), CStr(tablaInmuebles(pos).coInmueble))
                End If
            End If
        Next

        Return tabInmueblesXFondo
    End Function

    'Fondos Inmobiliarios
    Public Function getInquilinosXFondo(ByRef CoReg As String) As Collection
        ' Collects the tenants of every inmueble of the regulado. The key joins the tenant and
        ' inmueble codes, so tenant 7 under inmuebles 10 and 11 gives keys 7_10 and 7_11 and both
        ' are kept. Add throws only when the same tenant appears twice under one inmueble.
        Dim tabInquilinosXFondo As Collection = New Collection
        Dim pos As Short
        Dim llave As String
        For pos = 0 To UBound(tablaInquilinos) - 1
            If Not tablaInquilinos(pos) Is Nothing Then
                If CoReg = tablaInquilinos(pos).inmueble.Regulado.CoRegulado Then
                    'NORREVAN-235 - Algunos inquilinos repetidos son distintos
                    llave = tablaInquilinos(pos).coInquilino & "_" & tablaInquilinos(pos).inmueble.coInmueble
                    tabInquilinosXFondo.Add(tablaInquilinos(pos), llave)
                End If
            End If
        Next

        Return tabInquilinosXFondo
    End Function

    Public Function hasInquilinosToReport(ByRef CoReg As String) As Boolean
        ' True when any tenant's inmueble belongs to the regulado. The scan runs to the end even
        ' after a hit.
        hasInquilinosToReport = False
        Dim pos As Short = 0
        For pos = 0 To UBound(tablaInquilinos) - 1
            If Not tablaInquilinos(pos) Is Nothing Then
                If CoReg = tablaInquilinos(pos).inmueble.Regulado.CoRegulado Then
                    hasInquilinosToReport = True
                End If
            End If
        Next
    End Function

    Public Function CargarInversionesEmpresas(ByRef PaqueteIECombo As ComboBox, ByRef PeriodoIECombo As ComboBox, _
                                              ByRef AnoIECombo As ComboBox, _
                                              ByRef ProductosIECombo As ComboBox, _
                                              Optional ByVal coPaquete As String = "")
        ' Refreshes the IE package combo. When no package code is given and the combo has items,
        ' it takes the first package's Value and fills the period, year and product combos for it.
        ' When a code is passed in, only the package combo is refilled. Any exception makes the
        ' result False, including the one raised when an IE getter returns Nothing.
        CargarInversionesEmpresas = True
        Try
            CargarCombosIE(PaqueteIECombo, "PERSONALIZACION/PAQUETES")
            If coPaquete = "" And PaqueteIECombo.Items.Count > 0 Then
                ' Items are anonymous objects, so Value is read through late binding. It holds the
                ' package code.
                coPaquete = PaqueteIECombo.Items(0).Value
                CargarCombosIE(PeriodoIECombo, "PERSONALIZACION/PAQUETES/", coPaquete)
                CargarCombosIE(AnoIECombo, "PERSONALIZACION/ANO")
                CargarCombosIE(ProductosIECombo, "PERSONALIZACION/REGULADOS", coPaquete)

            End If
        Catch ex As Exception
            CargarInversionesEmpresas = False
        End Try
    End Function

    ''' <summary>
    ''' The Lista string chooses what the combo gets. For packages, periods and regulados the items
    ''' are anonymous objects with Text and Value. DisplayMember and ValueMember are set after
    ''' filling, so the combo shows Text and returns Value.
    ''' </summary>
    Public Function CargarCombosIE(ByRef ComboACargar As ComboBox, ByVal Lista As String, _
                                   Optional ByVal CoPaquete As String = "") As Boolean
        Dim pos As Integer
        pos = 0


        ComboACargar.Items.Clear()
        Dim Arreglo() As Object

        Select Case Lista
            Case "PERSONALIZACION/PAQUETES" 'lista de Paquetes IE
                Arreglo = getPaquetesIE(Lista)
                ' pos advances only past filled slots. The array comes from ToArray and has no
                ' empty ones, so the loop ends at its length.
                While pos < Arreglo.Length
                    If Not Arreglo(pos) Is Nothing Then
                        ComboACargar.Items.Add(New With {.Text = Arreglo(pos).CoPaquete & " : " & Arreglo(pos).DePaquete, _
                                                         .Value = Arreglo(pos).CoPaquete})
                        pos = pos + 1
                    End If
                End While
            ' The trailing slash only marks the periods case. It is removed before the path is
            ' used as an XPath.
            Case "PERSONALIZACION/PAQUETES/" 'lista de Periodos de un Paquete
                Lista = "PERSONALIZACION/PAQUETES"
                Arreglo = getPeriodosIE(Lista, CoPaquete)
                While pos < Arreglo.Length
                    If Not Arreglo(pos) Is Nothing Then
                        ComboACargar.Items.Add(New With {.Text = Arreglo(pos).NuPeriodo & " : " & Arreglo(pos).DePeriodo, _
                                                         .Value = Arreglo(pos).FeCorte})
                    End If
                    pos = pos + 1
                End While
            ' Lists the current year and up to five earlier ones, newest first, stopping at the
            ' first year that is not above the fixed floor in the comparison. If the current year
            ' is two above that floor, two years appear. If it is not above it, none do.
            Case "PERSONALIZACION/ANO"  'lista de Años
                Dim anoActual As Short = CShort(Year(Now))
                For pos = 0 To 5
                    If anoActual - pos > 2024 Then
                        ComboACargar.Items.Add(CType(anoActual - pos, String))
                    Else
                        Exit For
                    End If
                Next
            ' Regulados whose role belongs to the chosen IE package, shown as 'code : description'
            ' with the code as value.
            Case "PERSONALIZACION/REGULADOS" 'lista por regulado para un paquete
                Arreglo = getProductosIE(Lista, CoPaquete)
                While pos < Arreglo.Length
                    If Not Arreglo(pos) Is Nothing Then
                        ComboACargar.Items.Add(New With {.Text = Arreglo(pos).CoRegulado & " : " & Arreglo(pos).DeRegulado, _
                                                         .Value = Arreglo(pos).CoRegulado})
                    End If
                    pos = pos + 1
                End While
            ' Any other Lista leaves the combo empty, though DisplayMember and ValueMember are
            ' still set.
            Case Else

        End Select
        ComboACargar.DisplayMember = "Text"
        ComboACargar.ValueMember = "Value"
        CargarCombosIE = True
    End Function

    ''' <summary>
    ''' Builds the IE packages from the section named by lista, in file order. Any exception yields
    ''' Nothing instead of an array, which callers must handle.
    ''' </summary>
    Public Function getPaquetesIE(ByVal lista As String) As clsPaquete()
        Dim nodeList() As clsPaquete
        Try
            Dim xmlItem As XmlDocument = New XmlDocument
            xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
            Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode(lista)
            Dim listaPaquetes As List(Of clsPaquete) = New List(Of clsPaquete)
            Dim maxCoPaquete As Short = 0
            For Each paquete As XmlNode In xmlTarget.ChildNodes
                If Trim(paquete.ChildNodes(3).InnerText.ToString) = "IE" Then
                    Dim item As New clsPaquete
                    item.CoPaquete = CType(paquete.ChildNodes(0).InnerText, Int16)
                    item.DePaquete = Trim(paquete.ChildNodes(1).InnerText)
                    item.CoPeriodicidad = CType(paquete.ChildNodes(2).InnerText, Int16)
                    item.CoTipoPaquete = Trim(paquete.ChildNodes(3).InnerText)
                    listaPaquetes.Add(item)
                    ' numerodePaquetesIE receives the code of the last IE package in file order,
                    ' not a count. For IE packages 40 then 41 it becomes 41.
                    maxCoPaquete = CShort(paquete.ChildNodes(0).InnerText)
                End If
            Next
            numerodePaquetesIE = maxCoPaquete
            nodeList = listaPaquetes.ToArray()
        Catch ex As Exception '...en caso de error
            nodeList = Nothing
        End Try

        Return nodeList
    End Function

    ''' <summary>
    ''' Returns the cut-off entries of the one IE package whose code matches. CoPaquete arrives as a
    ''' string and is compared with the Short code through numeric conversion. An empty or
    ''' non-numeric code therefore throws as soon as an IE package is met, and the function returns
    ''' Nothing.
    ''' </summary>
    Public Function getPeriodosIE(ByVal lista As String, _
                                  Optional ByVal CoPaquete As String = "") As clsFechaCorte()

        Dim nodeList() As clsFechaCorte
        Try
            Dim xmlItem As XmlDocument = New XmlDocument
            xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
            Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode(lista)
            Dim listaPeriodos As List(Of clsFechaCorte) = New List(Of clsFechaCorte)
            For Each paquete As XmlNode In xmlTarget.ChildNodes
                If Trim(paquete.ChildNodes(3).InnerText.ToString) = "IE" Then
                    If CType(paquete.ChildNodes(0).InnerText, Int16) = CoPaquete Then
                        For Each fechaFC As XmlNode In paquete.ChildNodes(4).ChildNodes
                            Dim item As New clsFechaCorte
                            item.CoPaquete = CType(paquete.ChildNodes(0).InnerText, Int16)
                            ' Dates go through XmlConvert in Utc mode and keep only the date part,
                            ' as in getFechasCorte, so the stored format is XML, not
                            ' culture-based.
                            item.FeCorte = XmlConvert.ToDateTime(fechaFC.ChildNodes(0).InnerText, XmlDateTimeSerializationMode.Utc).Date
                            item.NuPeriodo = CType(fechaFC.ChildNodes(1).InnerText, Int16)
                            item.DePeriodo = Trim(fechaFC.ChildNodes(2).InnerText)
                            item.NuAno = CType(fechaFC.ChildNodes(3).InnerText, Int16)
                            listaPeriodos.Add(item)
                        Next
                    End If
                End If
            Next
            nodeList = listaPeriodos.ToArray()
        Catch ex As Exception '...en caso de error
            nodeList = Nothing
        End Try

        Return nodeList
    End Function

    ''' <summary>
    ''' Returns the regulados whose role appears among the roles of the given IE package. For
    ''' package roles 2 and 5 and regulados A with role 2, B with 3 and C with 5, the result is A
    ''' and C. A role listed twice in the package adds the matching regulado twice.
    ''' </summary>
    Public Function getProductosIE(ByVal lista As String, _
                                  Optional ByVal CoPaquete As String = "") As clsRegulado()

        Dim nodeList() As clsRegulado

        Try
            Dim listaPaquetes As String = "PERSONALIZACION/PAQUETES"
            ' Roles are read first. An exception from getRolesPaqueteIE lands in this function's
            ' Catch and makes the result Nothing.
            Dim nodeListRoles() As clsRolesPaquete = getRolesPaqueteIE(listaPaquetes, CoPaquete)
            Dim xmlItem As XmlDocument = New XmlDocument
            xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")

            Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode(lista)
            Dim listaRegulados As List(Of clsRegulado) = New List(Of clsRegulado)

            For Each regulado As XmlNode In xmlTarget.ChildNodes

                For Each rolPaquete As clsRolesPaquete In nodeListRoles
                    If CType(regulado.ChildNodes(1).InnerText, Int16) = rolPaquete.CoRol Then
                        Dim item As New clsRegulado
                        item.CoRegulado = Trim(regulado.ChildNodes(0).InnerText)
                        item.CoRol = CType(regulado.ChildNodes(1).InnerText, Int16)
                        item.DeRegulado = Trim(regulado.ChildNodes(2).InnerText)
                        listaRegulados.Add(item)
                    End If
                Next
            Next
            nodeList = listaRegulados.ToArray()
        Catch ex As Exception '...en caso de error
            nodeList = Nothing
        End Try

        Return nodeList

    End Function

    ''' <summary>
    ''' Rereads the file through getPaquetesIE on every call and returns the periodicity of the
    ''' first matching IE package, or -1. If getPaquetesIE returns Nothing, UBound throws.
    ''' </summary>
    Public Function getPeriodicidadXPaqueteIE(ByRef coPaq As Short) As Short
        Dim paqueteArr As clsPaquete() = getPaquetesIE("PERSONALIZACION/PAQUETES")

        Dim pos As Short = 0
        For pos = 0 To UBound(paqueteArr)
            If Not paqueteArr(pos) Is Nothing Then
                If paqueteArr(pos).CoPaquete = coPaq Then
                    Return paqueteArr(pos).CoPeriodicidad
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Role pairs of one IE package, taking the first child of each role element. There is no Try
    ''' here, so errors reach the caller, and getProductosIE catches them.
    ''' </summary>
    Public Function getRolesPaqueteIE(ByVal lista As String, _
                                      Optional ByVal coPaquete As String = "") As clsRolesPaquete()

        Dim xmlItem As XmlDocument = New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode(lista)

        Dim listaRolesPaquete As List(Of clsRolesPaquete) = New List(Of clsRolesPaquete)

        For Each paquete As XmlNode In xmlTarget.ChildNodes
            If Trim(paquete.ChildNodes(3).InnerText.ToString) = "IE" Then
                ' The string coPaquete is compared numerically with the package code, so '7' and
                ' '07' both match package 7.
                If CType(paquete.ChildNodes(0).InnerText, Int16) = coPaquete Then
                    For Each rolPaquete As XmlNode In paquete.ChildNodes(5).ChildNodes
                        Dim item As New clsRolesPaquete
                        item.CoPaquete = CType(paquete.ChildNodes(0).InnerText, Int16)
                        item.CoRol = CType(rolPaquete.ChildNodes(0).InnerText, Int16)
                        listaRolesPaquete.Add(item)
                    Next
                End If
            End If
        Next
        Return listaRolesPaquete.ToArray()
    End Function

    ''' <summary>
    ''' CUENTAS_CONTABLES_IE rows: catalog, account code as Long, level as Integer, and name, each
    ''' trimmed before conversion. A non-numeric code or level throws and fails the load.
    ''' </summary>
    Public Function getCuentasContables(Optional ByVal lista As String = "") As List(Of clsCuentaContable)
        Dim xmlItem As New XmlDocument
        Dim xmlTarget As XmlNode
        Dim nodeList As New List(Of clsCuentaContable)
        Dim myCuenta As clsCuentaContable
        Dim i As Short

        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        xmlTarget = xmlItem.SelectSingleNode("PERSONALIZACION/CUENTAS_CONTABLES_IE")
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            myCuenta = New clsCuentaContable
            myCuenta.CoCatalogo = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            myCuenta.CoCuenta = CLng(Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText))
            myCuenta.NuNivel = CInt(Trim(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText))
            myCuenta.NoCuenta = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)
            nodeList.Add(myCuenta)
        Next
        xmlTarget = Nothing
        xmlItem = Nothing
        Return nodeList
    End Function

    ''' <summary>
    ''' EMISORES_LOCALES rows with four trimmed text fields read by position. A row with fewer than
    ''' four children throws.
    ''' </summary>
    Public Function getEmisoresLocales() As List(Of clsEmisoresLocales)
        Dim nodeList As New List(Of clsEmisoresLocales)
        Dim i As Short

        Dim xmlItem As New XmlDocument
        xmlItem.Load(My.Application.Info.DirectoryPath + "\Conf\Regulados.config")
        Dim xmlTarget As XmlNode = xmlItem.SelectSingleNode("PERSONALIZACION/EMISORES_LOCALES")
        For i = 0 To xmlTarget.ChildNodes.Count - 1
            Dim myEmisorL As New clsEmisoresLocales
            myEmisorL.CeIdentificacion = Trim(xmlTarget.ChildNodes(i).ChildNodes(0).InnerText)
            myEmisorL.NmNorrevan = Trim(xmlTarget.ChildNodes(i).ChildNodes(1).InnerText)
            myEmisorL.NoEmisor = Trim(xmlTarget.ChildNodes(i).ChildNodes(2).InnerText)
            myEmisorL.NmBNV = Trim(xmlTarget.ChildNodes(i).ChildNodes(3).InnerText)

            nodeList.Add(myEmisorL)
        Next
        xmlTarget = Nothing
        xmlItem = Nothing

        Return nodeList
    End Function
End Module
