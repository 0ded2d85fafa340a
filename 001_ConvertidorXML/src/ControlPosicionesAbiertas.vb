' Builds an XML report of open forward positions from a tree of project and package nodes, reading
' and validating one text file for each package whose tree node points to one. ProcesarArbol
' drives a run by calling ProcesarArbolPAs, which puts a header under a new root and then, for
' each package node, either builds a package from a new EntidadPaqPosAbierta or runs ValidarPA.
' ValidarPA parses each non-blank line and has ValidarDatos check it field by field. Each accepted
' package becomes a PAQUETE from ProcesarPaquetePA, wrapped in a REGULADO from GenerarReguladoXML,
' and GenerarReporteXMLPA later summarizes the finished document. Much working state lives in
' module fields, so two overlapping runs would share and overwrite the same document, messages and
' counters.
Imports System.IO
Imports System.Xml

Module ControlPosicionesAbiertas

    Public CoPeriodicidadProyectoPA As Short

    'FUNCION PARA CREAR EL ENCABEZADO DEL ARCHIVO XML

    Public Function GenerarEncabezadoXML(ByRef CoReg As String, ByRef CoRol As Short, ByRef CoPeriodicidad As Short, ByRef fechaReporte As Date, ByRef documento As Xml.XmlDocument) As XmlNode

        ' All nodes are created by documentoFinal, and XmlNode.AppendChild throws an
        ' ArgumentException for a node from another XmlDocument, so the caller must pass the
        ' document that will receive the header, as ProcesarArbolPAs does with PAsXML.
        Dim documentoFinal As Xml.XmlDocument
        Dim encabezado, nodoCampo, nodoValor, NodoEncargado, nodoAux As Xml.XmlNode

        ' With no document given, a throwaway XmlDocument owns the nodes, and the returned header
        ' can then only be attached to that document or imported into another.
        If documento Is Nothing Then

            documentoFinal = New Xml.XmlDocument

        Else

            documentoFinal = documento

        End If

        'Crear el nodo ENCABEZADO
        encabezado = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "ENCABEZADO", "")

        'Crear una fecha
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "FECHA", "")
        ' The report date is written in year-month-day order with literal hyphens.
        nodoValor.InnerText = fechaReporte.ToString("yyyy-MM-dd")

        nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "FECHA", "")
        nodoCampo.AppendChild(nodoValor)
        encabezado.AppendChild(nodoCampo)

        'La Versión a utilizar
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "VERSION", "")
        ' The Integer 1 is implicitly converted to the text "1"; the same implicit conversion
        ' turns the Short and the date parts below into text.
        nodoValor.InnerText = 1
        nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "VERSION", "")
        nodoCampo.AppendChild(nodoValor)
        encabezado.AppendChild(nodoCampo)

        'La periodicidad
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "PERIODICIDAD", "")
        nodoValor.InnerText = CoPeriodicidad
        nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "PERIODICIDAD", "")
        nodoCampo.AppendChild(nodoValor)
        encabezado.AppendChild(nodoCampo)

        'Crear el Período
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "PERIODO", "")
        ' PERIODO is the day number within the year, 1 to 366; any January date gives its own day
        ' of month, and the last day of a leap year gives 366. The week arguments only affect
        ' week-based intervals, so they change neither this value nor the year below.
        nodoValor.InnerText = DatePart(DateInterval.DayOfYear, fechaReporte, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "PERIODO", "")
        nodoCampo.AppendChild(nodoValor)
        encabezado.AppendChild(nodoCampo)


        'Crear el año
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "ANIO", "")
        ' ANIO is the calendar year of the report date, the same value as fechaReporte.Year.
        nodoValor.InnerText = DatePart(DateInterval.Year, fechaReporte, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "ANIO", "")
        nodoCampo.AppendChild(nodoValor)
        encabezado.AppendChild(nodoCampo)

        'Insertar el nombre del responsable de la inf.
        NodoEncargado = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "ENCARGADO", "")
        ' ENCARGADO has the same two children that GenerarReguladoXML builds for each regulated
        ' party, but here they name the participant producing the report.
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_REGULADO", "")
        nodoValor.InnerText = Trim(CoReg)
        nodoAux = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_REGULADO", "")
        nodoAux.AppendChild(nodoValor)
        NodoEncargado.AppendChild(nodoAux)

        'Insertar el rol del responsable de la inf.
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "TIPO_REGULADO", "")
        ' CoRol is a Short, so Trim first turns it into text; a role of 3 becomes "3".
        nodoValor.InnerText = Trim(CoRol)
        nodoAux = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "TIPO_REGULADO", "")
        nodoAux.AppendChild(nodoValor)
        NodoEncargado.AppendChild(nodoAux)
        encabezado.AppendChild(NodoEncargado)

        ' Clearing the local reference detaches nothing; the returned header still belongs to the
        ' document and is in no tree until the caller appends it.
        documentoFinal = Nothing
        Return encabezado

    End Function

    'FUNCIÓN PARA CREAR EL NODO DE UN REGULADO

    Public Function GenerarReguladoXML(ByRef CoReg As String, ByRef CoRol As Short, ByRef documento As Xml.XmlDocument) As XmlNode

        Dim documentoFinal As Xml.XmlDocument
        Dim nodoReg, nodoAux, nodoValor As Xml.XmlNode

        If documento Is Nothing Then

            documentoFinal = New Xml.XmlDocument

        Else

            documentoFinal = documento

        End If

        ' A REGULADO gets exactly two children here, CO_REGULADO then TIPO_REGULADO; the caller
        ' appends the PAQUETE third, and GenerarReporteXMLPA relies on that order when it reads
        ' ChildNodes(0) and ChildNodes(2).
        nodoReg = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "REGULADO", "")

        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_REGULADO", "")
        nodoValor.InnerText = Trim(CoReg)
        nodoAux = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_REGULADO", "")
        nodoAux.AppendChild(nodoValor)
        nodoReg.AppendChild(nodoAux)

        'Insertar el rol del responsable de la inf.
        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "TIPO_REGULADO", "")
        nodoValor.InnerText = Trim(CoRol)
        nodoAux = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "TIPO_REGULADO", "")
        nodoAux.AppendChild(nodoValor)
        nodoReg.AppendChild(nodoAux)

        ' The node is returned detached; ProcesarArbolPAs appends it under the root only after
        ' adding the package to it.
        Return nodoReg

    End Function

#Region "Importar archivos de Carteras en TXT"

    'PROCEDIMIENTO PARA INICIAR EL PROCESO DE CONVERSIÓN DEL ARBOL ITERÁNDOLO POR ENTIDADES
    Private strReturnMessage As String

    ''' <summary>
    ''' Document under construction. ProcesarArbol passes this field ByRef to ProcesarArbolPAs,
    ''' whose parameter of the same name shadows it. The New XmlDocument assigned there therefore
    ''' lands in this field, which ProcesarArbol then hands back through finalXML.
    ''' </summary>
    Private PAsXML As Xml.XmlDocument
    Private instruccionPaXML As Xml.XmlProcessingInstruction

    ''' <summary>
    ''' Root, header, current REGULADO and current PAQUETE are kept in module fields; nodoReg and
    ''' nodoPAPaq are overwritten for each package in the loop.
    ''' </summary>
    Private nodoRaiz As Xml.XmlNode
    Private encabezadoPA As Xml.XmlNode
    Private nodoReg As Xml.XmlNode
    Private nodoPAPaq As Xml.XmlNode

    ''' <summary>
    ''' Package being converted: either a newly created entity or the one ValidarPA fills from a
    ''' text file.
    ''' </summary>
    Private PaquetePA As EntidadPaqPosAbierta

    'Función para procesar el arbol en el dataset PAsXML
    Public Function ProcesarArbolPAs(ByRef nodos As TreeNodeCollection, ByRef PAsXML As Xml.XmlDocument, ByRef CoPeriodicidad As Short, ByRef fechaReporte As Date) As String

        ' Package code parsed from the tree node name and written by ProcesarPaquetePA as
        ' CO_PAQUETE.
        Dim idLote As Short

        ' Receives the count of non-blank lines that ValidarPA read from the current file.
        Dim NumLineas As Short

        ' strReturnMessage is a module field, so it is cleared here to keep messages from an
        ' earlier run out of this one.
        strReturnMessage = ""
        Dim varParticipanteProcesado As String

        ' Each run starts from a new document. Because the parameter is ByRef, the caller's
        ' variable now points to it; when ProcesarArbol is the caller, that variable is the module
        ' field PAsXML.
        PAsXML = New Xml.XmlDocument()

        ' The XML declaration goes in first because it must precede the root element, which is
        ' appended only at the end of this function.
        instruccionPaXML = PAsXML.CreateProcessingInstruction("xml", "version='1.0' encoding='ISO-8859-1'")
        PAsXML.AppendChild(instruccionPaXML)

        Dim archivoTXT As String

        'Vaciar el contenido del TreeView y generar los archivos XML

        nodoRaiz = PAsXML.CreateNode(Xml.XmlNodeType.Element, "INFORMACIONPOSICIONESABIERTASPLAZO", "")

        'CREAR UN NODO ENCABEZADO
        encabezadoPA = GenerarEncabezadoXML(ControlAdminXML.CoParticipante, ControlAdminXML.CoRolParticipante, CoPeriodicidad, fechaReporte, PAsXML)
        ' The header is the root's first child, ahead of every REGULADO added in the loop;
        ' GenerarReporteXMLPA skips it by name.
        nodoRaiz.AppendChild(encabezadoPA)

        'Crear un archivo donde se almacenarán los resultados de la validación de archivos txt

        ControlBitacora.CrearBitacoraXMLPA("\ConvertidorXML.log", "Todos los archivos del proyecto")

        ' Two levels are walked: top-level nodes, then their direct children. Only children whose
        ' Name contains "idPaquete" are packages, and deeper nodes are read only as parts of a
        ' package.
        For i As Short = 0 To nodos.Count - 1

            For j As Integer = 0 To nodos(i).Nodes.Count - 1

                ' InStr returns the 1-based position of the text, or 0 when it is absent, so a
                ' name qualifies if it contains "idPaquete" anywhere.
                If InStr(nodos(i).Nodes(j).Name, "idPaquete") > 0 Then

                    ' On this branch no text file is read; the package is built from a freshly
                    ' created EntidadPaqPosAbierta. iIndicarCeroOperaciones puts the LineasX node
                    ' after the Paq node.
                    If InStr(nodos(i).Nodes(j).Nodes(1).Name, "LineasX") > 0 Then

                        ' Drops the first Len("idPaquete") = 9 characters of the package node's
                        ' Name and takes the third "_" token. For "idPaquete_12_ABC" the rest is "_12_ABC",
                        ' which splits into "", "12", "ABC" and gives "ABC". Fewer than three
                        ' tokens raise an IndexOutOfRangeException.
                        varParticipanteProcesado = Split(Mid(nodos(i).Nodes(j).Name, Len("idPaquete") + 1), "_")(2)


                        ' The same Name split whole gives "idPaquete", "12", "ABC", so idLote is
                        ' 12. CShort raises an exception for a non-numeric token or one outside
                        ' -32768..32767.
                        idLote = CShort(Split(nodos(i).Nodes(j).Name, "_")(1))

                        ' PaquetePA is a module field, so this assignment also drops the package
                        ' left by an earlier iteration or an earlier ValidarPA call.
                        PaquetePA = New EntidadPaqPosAbierta

                        ' nodoPAPaq is passed ByRef and comes back as the new PAQUETE node, which
                        ' must exist before it is appended to the REGULADO below.
                        ProcesarPaquetePA(idLote, PaquetePA, nodoPAPaq, PAsXML)

                        ' The role comes from getRolRegulado for the participant code taken from
                        ' the node name, not from the reporting participant named in the header.
                        nodoReg = GenerarReguladoXML(varParticipanteProcesado, ControlAdminXML.getRolRegulado(varParticipanteProcesado), PAsXML)
                        nodoReg.AppendChild(nodoPAPaq)
                        ' Each REGULADO goes under the root in tree order, so packages appear in
                        ' the XML in the order the tree lists them.
                        nodoRaiz.AppendChild(nodoReg)

                    Else

                        ' The file path is the text of the package's third child (Nodes(0) and
                        ' then two NextNode steps), with the 11-character "Ubicación: " prefix
                        ' removed; "Ubicación: datos.txt" gives "datos.txt". A package node with
                        ' fewer than three children raises an exception here.
                        archivoTXT = Mid(nodos(i).Nodes(j).Nodes(0).NextNode.NextNode.Text, Len("Ubicación: ") + 1)

                        ' ValidarPA replaces PaquetePA with a new package and gives this file's
                        ' messages in descArchivo; a rejected file's are added to strReturnMessage.
                        Dim descArchivo As String = ""
                        ' True only when every non-blank line passed, so a file with a single
                        ' failing line is dropped whole rather than converted in part.
                        If ValidarPA(archivoTXT, fechaReporte, descArchivo, NumLineas, PaquetePA) Then

                            ' Same name parsing as in the branch above; it runs only after
                            ' validation, so a rejected file's node name is never parsed.
                            varParticipanteProcesado = Split(Mid(nodos(i).Nodes(j).Name, Len("idPaquete") + 1), "_")(2)

                            idLote = CShort(Split(nodos(i).Nodes(j).Name, "_")(1))

                            ' PaquetePA now holds the package that ValidarPA filled from the file.
                            ProcesarPaquetePA(idLote, PaquetePA, nodoPAPaq, PAsXML)

                            nodoReg = GenerarReguladoXML(varParticipanteProcesado, ControlAdminXML.getRolRegulado(varParticipanteProcesado), PAsXML)
                            nodoReg.AppendChild(nodoPAPaq)
                            ' Accepted files are attached in the same REGULADO-then-PAQUETE shape
                            ' as the other branch, so the report reader sees one layout.
                            nodoRaiz.AppendChild(nodoReg)

                        Else

                            ' A file that fails validation adds no REGULADO node, so that
                            ' participant is absent from the report. This file's message is
                            ' appended to the log.
                            descArchivo = descArchivo & vbCrLf & "-----------------------------------------------------------------------------" & vbCrLf & " Errores en el archivo de Operaciones Abiertas " & archivoTXT & vbCrLf
                            ' Messages of rejected files pile up in strReturnMessage across the
                            ' whole loop and become the function's result.
                            strReturnMessage = strReturnMessage & descArchivo

                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", descArchivo)

                        End If

                    End If

                End If

            Next

        Next

        ' The whole tree is built detached and attached once at the end, after the declaration; an
        ' XmlDocument accepts only one root element.
        PAsXML.AppendChild(nodoRaiz)

        ' Empty when every file validated; otherwise the concatenated messages of the rejected
        ' files, whose packages are left out of the document.
        Return strReturnMessage

    End Function

    'Procedimiento para procesar cada proyecto
    Private varResultadoGeneracionXML As String

    ''' <summary>
    ''' nodos is typed Object, so Count is resolved late-bound at run time; the call to
    ''' ProcesarArbolPAs then needs it to convert to a TreeNodeCollection.
    ''' </summary>
    Public Function ProcesarArbol(ByRef dirDestino As String, ByRef nodos As Object, ByRef finalXML As Xml.XmlDocument, ByRef CoPeriodicidad As Short, ByRef feReporte As Date, ByRef NombreArch As String) As String

        Dim nomArchivo As String

        ' With no nodes nothing is built, and finalXML and NombreArch keep whatever the caller
        ' passed in.
        If nodos.count > 0 Then

            ' The file validation messages become this function's result, while the built document
            ' lands in the module field PAsXML through the ByRef parameter.
            varResultadoGeneracionXML = ProcesarArbolPAs(nodos, PAsXML, CoPeriodicidad, feReporte)


            ' Mid starting at Len gives the last character, so a backslash is added only when it
            ' is missing; "salida" becomes "salida\".
            If Mid(dirDestino, Len(dirDestino)) <> "\" Then

                dirDestino = dirDestino & "\"

            End If

            ' The name joins participant, role, periodicity, day of year and year with
            ' underscores. Participant "ABC", role 3, periodicity 1 and day 45 give
            ' "PA_ABC_3_1_45_", followed by the year and ".xml". The day is not zero-padded, so
            ' day 5 gives "_5_".
            nomArchivo = "PA_" & ControlAdminXML.CoParticipante & "_" & ControlAdminXML.CoRolParticipante & "_" & CoPeriodicidad & "_" & DatePart(DateInterval.DayOfYear, feReporte, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) & "_" & DatePart(DateInterval.Year, feReporte, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) & ".xml"

            NombreArch = dirDestino & nomArchivo
            ' Nothing is written to disk here; the document and the full path go back to the
            ' caller only through the ByRef parameters.
            finalXML = PAsXML

        Else

            varResultadoGeneracionXML = "No ha sido creado ningún proyecto."

        End If

        ' A non-empty result does not mean nothing was built: rejected files produce messages,
        ' while accepted ones are still in finalXML.
        Return varResultadoGeneracionXML

    End Function

    'FUNCION PARA CREAR EL NODO DE UN PAQUETE
    Public Sub ProcesarPaquetePA(ByRef coPaq As Short, ByRef paqCartera As EntidadPaqPosAbierta, ByRef paqueteXML As XmlNode, ByRef documento As Xml.XmlDocument)

        Dim documentoFinal As Xml.XmlDocument
        Dim nodoPA, nodoCampo, nodoValor As Xml.XmlNode

        Dim j, NumOpPAs As Short

        ' Same ownership rule as for the header: the document passed in must be the one that will
        ' receive the PAQUETE.
        If documento Is Nothing Then

            documentoFinal = New Xml.XmlDocument

        Else

            documentoFinal = documento

        End If

        ' paqueteXML is ByRef, so the caller's variable now refers to this new PAQUETE instead of
        ' the previous package node.
        paqueteXML = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "PAQUETE", "")

        nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_PAQUETE", "")
        ' CO_PAQUETE is always the first child, even when the package has no lines;
        ' GenerarReporteXMLPA reads the code from it.
        nodoValor.InnerText = coPaq
        nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_PAQUETE", "")
        nodoCampo.AppendChild(nodoValor)
        paqueteXML.AppendChild(nodoCampo)

        ' With zero lines the PAQUETE holds only CO_PAQUETE, and the summary then shows the "No
        ' hay Operaciones Abiertas a Plazo que reportar" text.
        If paqCartera.numOpPAs > 0 Then

            NumOpPAs = paqCartera.numOpPAs()

            ' Lines are fetched by index from 1 up to the count.
            For j = 1 To NumOpPAs

                ' Each field is written only when its null flag is false. Element order is
                ' therefore fixed, but a field that failed validation or was never set is simply
                ' missing from the line.
                nodoPA = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "LINEA_POS_ABIERTA", "")

                'Canal de Venta
                If Not paqCartera.getLineaPA(j).IsCoCanalVentaNull Then

                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_CANAL_VENTA", "")
                    If Not paqCartera.getLineaPA(j).IsCoCanalVentaNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coCanalVenta
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_CANAL_VENTA", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)
                End If

                'Posición a Plazo
                If Not paqCartera.getLineaPA(j).IsCoPosicionAPlazoNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_POS_A_PLAZO", "")
                    If Not paqCartera.getLineaPA(j).IsCoPosicionAPlazoNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coPosicionAPlazo
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_POS_A_PLAZO", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Tipo de la Operación
                If Not paqCartera.getLineaPA(j).IsCoTipoOperacionNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_TIPO_OPERACION", "")
                    If Not paqCartera.getLineaPA(j).IsCoTipoOperacionNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coTipoOperacion
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_TIPO_OPERACION", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Número de la Operación
                If Not paqCartera.getLineaPA(j).IsNuOperacionNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "NU_OPERACION", "")
                    If Not paqCartera.getLineaPA(j).IsNuOperacionNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).nuOperacion
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "NU_OPERACION", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Fecha de la Operación
                If Not paqCartera.getLineaPA(j).IsFeOperacionNull Then


                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "FE_OPERACION", "")
                    ' Dates are written year-month-day with hyphens, the same as FECHA in the
                    ' header.
                    If Not paqCartera.getLineaPA(j).IsFeOperacionNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).feOperacion.ToString("yyyy-MM-dd")
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "FE_OPERACION", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Fecha a Plazo
                If Not paqCartera.getLineaPA(j).IsFePlazoNull Then

                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "FE_PLAZO", "")
                    If Not paqCartera.getLineaPA(j).IsFePlazoNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).fePlazo.ToString("yyyy-MM-dd")
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "FE_PLAZO", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Moneda
                If Not paqCartera.getLineaPA(j).IsCoMonedaNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_MONEDA", "")
                    If Not paqCartera.getLineaPA(j).IsCoMonedaNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coMoneda
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_MONEDA", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Monto a Plazo
                If Not paqCartera.getLineaPA(j).IsMoPlazoNull Then

                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "MO_PLAZO", "")
                    If Not paqCartera.getLineaPA(j).IsMoPlazoNull Then
                        ' moPlazo is a Decimal converted with the current culture. Under a
                        ' comma-decimal culture 1234.5 becomes "1234,5", and the Replace turns it
                        ' back into "1234.5".
                        nodoValor.InnerText = paqCartera.getLineaPA(j).moPlazo
                        nodoValor.InnerText = nodoValor.InnerText.Replace(",", ".")
                    End If
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "MO_PLAZO", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Nemotécnico del Instrumento Subyacente
                If Not paqCartera.getLineaPA(j).IsNmInstrumentoSubyNull Then
                    ' Free-text names go into CDATA sections, so characters such as & or < are
                    ' written as they are instead of as entities.
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.CDATA, "NM_INSTRUMENTO", "")
                    If Not paqCartera.getLineaPA(j).IsNmInstrumentoSubyNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).nmInstrumentoSuby
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "NM_INSTRUMENTO", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Código del Emisor
                If Not paqCartera.getLineaPA(j).IsNmEmisorNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.CDATA, "NM_EMISOR", "")
                    If Not paqCartera.getLineaPA(j).IsNmEmisorNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).nmEmisor
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "NM_EMISOR", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Fecha de Vencimiento del subyacente
                If Not paqCartera.getLineaPA(j).IsFeVencSubyNull Then

                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "FE_VENC_SUBY", "")
                    If Not paqCartera.getLineaPA(j).IsFeVencSubyNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).feVencSuby.ToString("yyyy-MM-dd")
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "FE_VENC_SUBY", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Código Cliente
                If Not paqCartera.getLineaPA(j).IsCoClienteNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_CLIENTE", "")
                    If Not paqCartera.getLineaPA(j).IsCoClienteNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coCliente
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_CLIENTE", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Tipo de Identificación
                If Not paqCartera.getLineaPA(j).IsCoTipoIdentificacionNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_TIPO_IDENTIFICACION", "")
                    If Not paqCartera.getLineaPA(j).IsCoTipoIdentificacionNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coTipoIdentificacion
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_TIPO_IDENTIFICACION", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                If Not paqCartera.getLineaPA(j).IsCoIdentificacionNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_IDENTIFICACION", "")
                    If Not paqCartera.getLineaPA(j).IsCoIdentificacionNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coIdentificacion
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_IDENTIFICACION", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Nombre o Razón Social
                If Not paqCartera.getLineaPA(j).IsNoClienteNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.CDATA, "NO_CLIENTE", "")
                    If Not paqCartera.getLineaPA(j).IsNoClienteNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).noCliente
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "NO_CLIENTE", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Nemotécnico del Puesto de la contraparte

                If Not paqCartera.getLineaPA(j).IsCoPuestoContraparteNull Then
                    ' Written as an ordinary text node, not CDATA, unlike the instrument, issuer
                    ' and client names.
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "NM_PUESTO_CONTRAPARTE", "")
                    If Not paqCartera.getLineaPA(j).IsCoPuestoContraparteNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).coPuestoContraparte
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "NM_PUESTO_CONTRAPARTE", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                'Código ISIN
                If Not paqCartera.getLineaPA(j).IsCoISINNull Then
                    nodoValor = documentoFinal.CreateNode(Xml.XmlNodeType.Text, "CO_ISIN", "")
                    ' ValidarDatos always clears IsCoISINNull, so every line read from a file gets
                    ' a CO_ISIN element, which is empty when the file gave no ISIN.
                    If Not paqCartera.getLineaPA(j).IsCoISINNull Then nodoValor.InnerText = paqCartera.getLineaPA(j).CoISIN
                    nodoCampo = documentoFinal.CreateNode(Xml.XmlNodeType.Element, "CO_ISIN", "")
                    nodoCampo.AppendChild(nodoValor)
                    nodoPA.AppendChild(nodoCampo)

                End If

                ' The line is appended after all its fields, so LINEA_POS_ABIERTA elements follow
                ' CO_PAQUETE in index order.
                paqueteXML.AppendChild(nodoPA)

            Next

        End If

        ' Only the local reference is cleared; the PAQUETE stays owned by the document.
        documentoFinal = Nothing

    End Sub

    'PROCEDIMIENTO PARA VALIDAR EL FORMATO DEL ARCHIVO DE POSICIONES ABIERTAS

    Private fileReference As Short
    ''' <summary>
    ''' Module fields shared across calls hold the file number, the byte length and the line being
    ''' read; each call overwrites them.
    ''' </summary>
    Private longitud As Integer
    Private linea As String

    ''' <summary>
    ''' Returns True only when the path names an existing .txt file with at least one non-blank line
    ''' and every non-blank line passes ValidarDatos.
    ''' </summary>
    Public Function ValidarPA(ByVal ruta As String, ByRef feCartera As Date, _
                            Optional ByRef descripcion As String = "", _
                            Optional ByRef numLineas As Short = 0, _
                            Optional ByRef PaqCarteras As EntidadPaqPosAbierta = Nothing) As Boolean

        Dim estuvoOK As Boolean = True

        Dim LineasArchivo As StreamReader

        Dim varDescripcion As String = ""
        Dim ArchivoOK As Boolean = True

        ' Counts non-blank lines, whether they pass or fail. While a line is being processed it is
        ' also that line's 0-based index.
        Dim numLinea As Short = 0

        'Crear un archivo donde se almacenarán los resultados de la validación de archivos txt
        Try

            ' If the log cannot be created, only a message box is shown and validation goes on.
            ControlBitacora.CrearBitacoraTXTPA("\ConvertidorTXT.log", ruta)

        Catch ex As Exception

            MessageBox.Show("Imposible crear archivo del informe de resultados por privilegios insuficientes " & ex.Message)

        End Try

        Dim entrada As EntidadPosAbiertaTexto
        Dim salida As EntidadPosAbierta

        ' Assigned before any check, so on a missing or rejected file the caller still gets a new
        ' package holding only the lines that passed.
        PaqCarteras = New EntidadPaqPosAbierta

        ' A blank path gets the same "no existe" message as a missing file.
        If Trim(ruta) <> "" Then

            If IO.File.Exists(ruta) Then

                ' GetExtension includes the dot and UCase makes the test case-insensitive, so
                ' "datos.Txt" passes and "datos.csv" is rejected.
                If UCase(System.IO.Path.GetExtension(ruta)) = ".TXT" Then

                    'número de caracteres
                    fileReference = FreeFile()

                    'Use a quí la palabra clave Binary con la palabra clave Access para abrir en modo binario
                    FileOpen(fileReference, ruta, OpenMode.Binary, OpenAccess.Read)

                    'Recupere el número de caracteres en el archivo
                    longitud = FileLen(ruta)

                    'Obtener fileReference y numero de caracteres

                    FileClose(fileReference)

                    ' FileLen gives the size in bytes; an empty file is rejected before any reader
                    ' is opened.
                    If longitud <= 0 Then

                        descripcion = "No se permite incluir documentos con longitud de cero bytes."
                        ArchivoOK = False

                    Else

                        'Abrir el archivo


                        LineasArchivo = New StreamReader(ruta, System.Text.Encoding.Default, True)

                        ' The file is read in the machine's ANSI code page unless a byte order
                        ' mark says otherwise, as the custody ledger is, and the length limits in
                        ' ValidarDatos count decoded characters.
                        While Not LineasArchivo.EndOfStream

                            ' ReadLine strips the line ending, so a last line without a terminator
                            ' is read the same way.
                            linea = LineasArchivo.ReadLine()

                            ' Lines that are empty or hold only spaces are skipped and not
                            ' counted, so message numbers count non-blank lines, not physical
                            ' ones. If the second physical line is blank, the third is reported as
                            ' "Línea 2".
                            If Trim(linea) <> "" Then

                                ' parseLineaPATexto splits the raw line into the text fields that
                                ' ValidarDatos checks.
                                entrada = ControlParsePosAbiertas.parseLineaPATexto(linea)

                                ' ValidarDatos receives the 0-based index and numbers its messages
                                ' from 1, so the first non-blank line has numLinea 0 and its
                                ' messages say "Línea 1". Its messages are appended to
                                ' varDescripcion.
                                If ValidarDatos(entrada, feCartera, numLinea, varDescripcion, salida) Then

                                    ' salida is stored under the current index only when the line
                                    ' passed.
                                    PaqCarteras.setLineaCartera(numLinea, salida)

                                    'Si no hubiera error guardar la cartera
                                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", varDescripcion)
                                    ' Messages from failing lines collect in varDescripcion until
                                    ' a line passes. That line writes the collected text to the
                                    ' log just above and then clears it here, so each message is
                                    ' logged once.
                                    varDescripcion = ""

                                Else

                                    ArchivoOK = False

                                End If
                                ' Incremented for every non-blank line, so a failed line still
                                ' uses up its number. Being a Short, the counter overflows after
                                ' 32767 non-blank lines.
                                numLinea = numLinea + 1

                            End If

                        End While

                        LineasArchivo.Close()

                        ' A file holding only blank lines is rejected; this message goes to the
                        ' log but not into descripcion.
                        If numLinea = 0 Then

                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", " - No se permite cargar archivos sin líneas.")
                            ArchivoOK = False

                        End If

                        ' Messages collected after the last passing line are written to the log
                        ' here.
                        If Not ArchivoOK Then

                            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", varDescripcion)

                        End If


                    End If

                Else

                    varDescripcion = ("El archivo seleccionado no es un archivo de Texto.")
                    ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", varDescripcion)
                    ArchivoOK = False

                End If

            Else

                varDescripcion = ("El archivo '" & ruta & "' seleccionado no existe.")
                ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", varDescripcion)
                ArchivoOK = False

            End If

        Else

            varDescripcion = ("El archivo '" & ruta & "' seleccionado no existe.")
            ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", varDescripcion)
            ArchivoOK = False

        End If

        ' descripcion gets only what varDescripcion still holds: the messages after the last
        ' passing line, or the path or extension message.
        descripcion = varDescripcion
        ' numLineas gets the count of non-blank lines read, which is 0 for a missing or non-text
        ' file.
        numLineas = numLinea

        Return ArchivoOK

    End Function

    'Esta función anidada generará el reporte de su respectivo archivo XML creado
    Private varDescripReporte As String
    ''' <summary>
    ''' numEnts is a module field, reset at the start of each call.
    ''' </summary>
    Private numEnts As Short

    ''' <summary>
    ''' Builds a text summary by walking the finished document. It expects the layout from
    ''' ProcesarArbolPAs, where each REGULADO holds CO_REGULADO, TIPO_REGULADO and PAQUETE in that
    ''' order.
    ''' </summary>
    Public Function GenerarReporteXMLPA(ByRef carteraXML As Xml.XmlDocument, ByRef nombre As String) As String

        Dim nodos As Xml.XmlNodeList
        Dim nodo, subnodoPaq As Xml.XmlNode
        Dim varEnts As String
        Dim numPaq As Short

        ' DocumentElement is the root; its children are the header and the REGULADO nodes, and
        ' only the REGULADO nodes are counted.
        nodos = carteraXML.DocumentElement.ChildNodes

        varEnts = ""
        numEnts = 0

        For Each nodo In nodos
            If nodo.Name = "REGULADO" Then


                ' Each REGULADO holds one PAQUETE, so this count is what the summary calls
                ' exported packages.
                numEnts = numEnts + 1

                'Escribir el identificador
                varEnts = varEnts & " - Regulado o Producto: " & nodo.ChildNodes(0).ChildNodes(0).InnerText & vbCrLf
                ' numPaq counts the LINEA_POS_ABIERTA lines inside the package, restarting at 0
                ' for each REGULADO.
                numPaq = 0
                ' ChildNodes(2) is the PAQUETE appended after the two identity fields; its
                ' CO_PAQUETE gives the code and each line adds one to the count.
                For Each subnodoPaq In nodo.ChildNodes(2).ChildNodes

                    If subnodoPaq.Name = "CO_PAQUETE" Then

                        varEnts = varEnts & "   Código de Paquete: " & subnodoPaq.ChildNodes(0).InnerText & vbCrLf

                    ElseIf subnodoPaq.Name = "LINEA_POS_ABIERTA" Then

                        numPaq = numPaq + 1

                    End If

                Next

                ' A package with no lines gets the no-operations text instead of a count of 0.
                If numPaq = 0 Then

                    varEnts = varEnts & "   No hay Operaciones Abiertas a Plazo que reportar." & vbCrLf & vbCrLf

                Else

                    varEnts = varEnts & "   " & "Número de Operaciones Abiertas a Plazo presentes: " & numPaq & vbCrLf & vbCrLf

                End If

            End If

        Next

        ' The file name and total come first, then the per-REGULADO entries. Two REGULADO nodes,
        ' one with 3 lines and one with none, give a total of 2, followed by a count of 3 and a
        ' no-operations note.
        varDescripReporte = "Archivo: " & nombre & vbCrLf & vbCrLf

        varDescripReporte = varDescripReporte & "Número de paquetes exportados: " & numEnts & vbCrLf & vbCrLf

        varDescripReporte = varDescripReporte & varEnts

        Return varDescripReporte

    End Function

    ''' <summary>
    ''' Scratch strings shared across calls; each holds the last message from a date, operation-type
    ''' or amount check.
    ''' </summary>
    Private varDescripValidacion, varXX, varX As String

    ''' <summary>
    ''' Result flag for the current line, a module field reset at the start of each call.
    ''' </summary>
    Private ArchivoPAOK As Boolean


    ''' <summary>
    ''' Checks every field of one parsed line without stopping at the first failure, so one line can
    ''' yield several messages. Each valid field is copied into carteraOK with its null flag
    ''' cleared, and the result is True only if no check failed.
    ''' </summary>
    Private Function ValidarDatos(ByRef cartera As EntidadPosAbiertaTexto, ByRef feCartera As Date, ByVal numLinea As Short, ByRef mensajes As String, ByRef carteraOK As EntidadPosAbierta) As Boolean

        ' A new output entity for each line, so cleared flags from an earlier line cannot carry
        ' over.
        carteraOK = New EntidadPosAbierta

        ArchivoPAOK = True

        ' numLinea is ByVal, so this only turns the caller's 0-based index into the 1-based number
        ' shown in messages.
        numLinea = numLinea + 1

        'Validar el código de Canal de Venta
        If cartera.coCanalVenta = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Canal de Venta no puede ser nulo." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Length limits are checked after trimming, while the emptiness test uses the raw
            ' text, so a value of only spaces passes the emptiness test and then has length 0.
            If Len(Trim(cartera.coCanalVenta)) > 1 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Canal de Venta no puede ser de más de un caracter." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                'Validar el Codigo del Canal de Venta
                If Not cartera.validaCanalVenta() Then

                    ' Reached when validaCanalVenta rejects the single character.
                    mensajes = mensajes & " - Línea " & numLinea & ": El Canal de Venta (" & Trim(cartera.coCanalVenta) & ") no es válido." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    ' The sales channel is stored as read, untrimmed, unlike the name, client and
                    ' identification fields further down.
                    carteraOK.coCanalVenta = cartera.coCanalVenta
                    carteraOK.IsCoCanalVentaNull = False

                End If

            End If

        End If


        'Validar el código de la Posición a Plazo
        If cartera.coPosicionAPlazo = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": La Posición a Plazo no puede estar vacía." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Same one-character rule as for the sales channel.
            If Len(Trim(cartera.coPosicionAPlazo)) > 1 Then

                mensajes = mensajes & " - Línea " & numLinea & ": La Posición a Plazo no puede ser de más de un caracter." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                If Not cartera.validaPosicionAPlazo() Then

                    mensajes = mensajes & " - Línea " & numLinea & ": La Posición a Plazo (" & Trim(cartera.coPosicionAPlazo) & ") no es válida." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.coPosicionAPlazo = cartera.coPosicionAPlazo
                    carteraOK.IsCoPosicionAPlazoNull = False

                End If

            End If

        End If


        'Validar el código del Tipo de Operación
        If cartera.coTipoOperacion = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Tipo de Operación no puede estar vacío." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' The operation type allows up to two characters.
            If Len(Trim(cartera.coTipoOperacion)) > 2 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Tipo de Operación no puede ser de más de 2 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                ' The message comes from whatever text validaTipoOperacion leaves in varXX, not
                ' from a fixed string.
                If Not cartera.validaTipoOperacion(varXX) Then

                    mensajes = mensajes & " - Línea " & numLinea & ": " & varXX & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.coTipoOperacion = cartera.coTipoOperacion
                    carteraOK.IsCoTipoOperacionNull = False

                End If

            End If

        End If

        ' Cleared so the operation-type text does not stay in the shared field.
        varXX = ""

        'Validar el Número de Operación
        If cartera.nuOperacion = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El No. de Operación no puede ser nulo." & vbCrLf & vbCrLf

            ArchivoPAOK = False

        Else

            ' Checked before IsNumeric because IsNumeric accepts forms such as "1E5".
            If ControlCarterasFondos.ValidarEsNotacionCientifica(cartera.nuOperacion) Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Número de Operación (" & cartera.nuOperacion & ") no debe expresarse en notación científica." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                ' Up to 12 characters after trimming, counting any sign or decimal point, so
                ' "123456789012" passes and a 13-digit number fails.
                If Len(Trim(cartera.nuOperacion)) > 12 Then

                    mensajes = mensajes & " - Línea " & numLinea & ": El Número de Operación (" & cartera.nuOperacion & ") no puede ser de más de 12 dígitos." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    If Not IsNumeric(cartera.nuOperacion) Then

                        mensajes = mensajes & " - Línea " & numLinea & ": El No. de Operación (" & cartera.nuOperacion & ") no es número válido." & vbCrLf & vbCrLf
                        ArchivoPAOK = False

                    Else

                        ' Zero and negative values are rejected, so "0" and "-7" both fail here.
                        ' An accepted value is stored as text, untrimmed.
                        If CType(cartera.nuOperacion, Double) <= 0 Then

                            mensajes = mensajes & " - Línea " & numLinea & ": El Número de Operación (" & cartera.nuOperacion & ") debe ser mayor que cero." & vbCrLf & vbCrLf
                            ArchivoPAOK = False

                        Else

                            carteraOK.nuOperacion = cartera.nuOperacion
                            carteraOK.IsNuOperacionNull = False

                        End If

                    End If

                End If

            End If

        End If

        'Validar la Fecha de Operación
        If cartera.feOperacion = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": La Fecha de Operación no puede ser nula." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            varDescripValidacion = ""
            ' ValidarFechaCustom returns an empty string for a usable date and a ready-made
            ' message otherwise; the message is appended unchanged.
            varDescripValidacion = ControlCarterasFondos.ValidarFechaCustom(cartera.feOperacion, numLinea, "Fecha de la Operación")

            If varDescripValidacion = "" Then

                ' The operation date may equal the report date but not be later than it. CType
                ' parses the text with the current culture.
                If feCartera < CType(cartera.feOperacion, Date) Then

                    mensajes = mensajes & " - Línea " & numLinea & ": La Fecha de Operación (" & cartera.feOperacion.Trim & ") no debe ser mayor que la Fecha del reporte (" & feCartera.ToString("dd-MM-yyyy") & ")." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.feOperacion = CType(cartera.feOperacion, Date)
                    carteraOK.IsFeOperacionNull = False

                End If

            Else

                mensajes = mensajes & varDescripValidacion
                ArchivoPAOK = False

            End If

        End If

        'Validar la Fecha a Plazo
        If cartera.fePlazo = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": La Fecha a Plazo no puede ser nula." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            varDescripValidacion = ""
            varDescripValidacion = ControlCarterasFondos.ValidarFechaCustom(cartera.fePlazo, numLinea, "Fecha a Plazo")

            If varDescripValidacion = "" Then

                ' The forward date must be strictly later than the report date, so a forward date
                ' equal to it is rejected.
                If feCartera >= CType(cartera.fePlazo, Date) Then

                    mensajes = mensajes & " - Línea " & numLinea & ": La Fecha a Plazo (" & cartera.fePlazo.Trim & ") debe ser mayor que la Fecha del reporte (" & feCartera.ToString("dd-MM-yyyy") & ")." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.fePlazo = CType(cartera.fePlazo, Date)
                    carteraOK.IsFePlazoNull = False

                End If

            Else

                mensajes = mensajes & varDescripValidacion
                ArchivoPAOK = False

            End If

        End If

        'Validar el Codigo de la Moneda
        If cartera.coMoneda = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Moneda es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Up to three characters, then checked against the currency table in ControlAdminXML.
            If Len(Trim(cartera.coMoneda)) > 3 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Código de Moneda no puede ser de más de 3 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                If Not cartera.validaMoneda(ControlAdminXML.tablaMoneda) Then

                    mensajes = mensajes & " - Línea " & numLinea & ": El Código de Moneda (" & cartera.coMoneda & ") no es válido." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.coMoneda = cartera.coMoneda
                    carteraOK.IsCoMonedaNull = False

                End If

            End If

        End If


        'Validar el Monto a Plazo
        If cartera.moPlazo = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Monto a Plazo es un valor requerido." & vbCrLf & vbCrLf

            ArchivoPAOK = False

        Else

            If ControlCarterasFondos.ValidarEsNotacionCientifica(cartera.moPlazo) Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Monto a Plazo (" & cartera.moPlazo & ") no debe expresarse en notación científica." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                ' Length is checked on the trimmed text before ValidarCurrency parses it.
                If Len(Trim(cartera.moPlazo)) > 20 Then

                    mensajes = mensajes & " - Línea " & numLinea & ": El Monto a Plazo no puede ser de más de 20 caracteres." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    ' varXX is reused for ValidarCurrency's message, which is empty when the
                    ' amount is well formed.
                    varXX = ControlCarterasFondos.ValidarCurrency(cartera.moPlazo, numLinea, "Monto a Plazo")

                    If varXX = "" Then

                        ' The amount must be positive, so "0.00" is rejected; an accepted value is
                        ' stored as Decimal.
                        If CType(cartera.moPlazo, Double) <= 0 Then

                            mensajes = mensajes & " - Línea " & numLinea & ": El Monto a Plazo (" & cartera.moPlazo & ") debe ser mayor que cero." & vbCrLf & vbCrLf
                            ArchivoPAOK = False

                        Else

                            carteraOK.moPlazo = CType(cartera.moPlazo, Decimal)
                            carteraOK.IsMoPlazoNull = False

                        End If

                    Else

                        mensajes = mensajes & varXX
                        ArchivoPAOK = False

                    End If

                End If

            End If

        End If


        'Validar el Nemotécnico del Instrumento Subyacente
        If cartera.nmInstrumentoSuby = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Nemotécnico del Instrumento Subyacente es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Up to 12 characters, stored trimmed; the instrument is not looked up in any table.
            If Len(Trim(cartera.nmInstrumentoSuby)) > 12 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Código de Instrumento no puede ser de más de 12 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                carteraOK.nmInstrumentoSuby = Trim(cartera.nmInstrumentoSuby)
                carteraOK.IsNmInstrumentoSubyNull = False

            End If

        End If


        'Validar el código del Emisor Subyacente
        If cartera.nmEmisor = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Código del Emisor es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Up to 15 characters, stored trimmed.
            If Len(Trim(cartera.nmEmisor)) > 15 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Código de Emisor no puede ser de más de 15 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                carteraOK.nmEmisor = Trim(cartera.nmEmisor)
                carteraOK.IsNmEmisorNull = False

            End If

        End If

        'Validar la Fecha de Vencimiento del Subyacente
        If cartera.feVencSuby = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": La Fecha de Vencimiento del Subyacente no puede ser nula." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            varDescripValidacion = ""
            varDescripValidacion = ControlCarterasFondos.ValidarFechaCustom(cartera.feVencSuby, numLinea, "Fecha de Vencimiento del Subyacente")

            ' The forward date is parsed again into varX only to decide whether the two dates can
            ' be compared.
            varX = ControlCarterasFondos.ValidarFechaCustom(cartera.fePlazo, numLinea, "Fecha a Plazo")

            If varDescripValidacion = "" Then

                ' When the forward date is empty or invalid, no comparison is made and the
                ' maturity date is not stored. No extra message is added because the forward-date
                ' check already reported the problem.
                If cartera.fePlazo <> "" And varX = "" Then


                    ' The maturity date may equal the forward date but may not come before it.
                    If CType(cartera.fePlazo, Date) > CType(cartera.feVencSuby, Date) Then

                        mensajes = mensajes & " - Línea " & numLinea & ": La Fecha de Vencimiento del Subyacente (" & cartera.feVencSuby.Trim & ") debe ser mayor o igual que la Fecha a Plazo (" & cartera.fePlazo.Trim & ")." & vbCrLf & vbCrLf
                        ArchivoPAOK = False

                    Else

                        carteraOK.feVencSuby = CType(cartera.feVencSuby, Date)
                        carteraOK.IsFeVencSubyNull = False

                    End If

                End If

            Else

                mensajes = mensajes & varDescripValidacion
                ArchivoPAOK = False

            End If

        End If

        'Validar el código del Cliente
        If cartera.coCliente = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Código del Cliente es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Up to 15 characters, stored trimmed.
            If Len(Trim(cartera.coCliente)) > 15 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Código de Cliente no puede ser de más de 15 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                carteraOK.coCliente = Trim(cartera.coCliente)
                carteraOK.IsCoClienteNull = False

            End If

        End If


        'Validar el Tipo de Identificación del Cliente
        If cartera.coTipoIdentificacion = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Tipo de Identificación es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            If Len(Trim(cartera.coTipoIdentificacion)) > 2 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Tipo de Identificación no puede ser de más de 2 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                ' Checked against the identification-type table in ControlAdminXML.
                If cartera.validaTipoIdentificacion(ControlAdminXML.tablaTipoIdentificacion) Then

                    carteraOK.coTipoIdentificacion = Trim(cartera.coTipoIdentificacion)
                    carteraOK.IsCoTipoIdentificacionNull = False

                Else

                    mensajes = mensajes & " - Línea " & numLinea & ": El Tipo de Identificación (" & cartera.coTipoIdentificacion & ") no es un código válido." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                End If

            End If

        End If


        'Validar el Número de Identificación del Cliente
        If cartera.coIdentificacion = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Número de Identificación es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Up to 20 characters in general.
            If Len(Trim(cartera.coIdentificacion)) > 20 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Número de Identificación no puede ser de más de 20 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                ' For types CJ and CD, compared case-insensitively, the limit drops to 10, so an
                ' 11-character number with type "cj" fails here. The type is tested here even if
                ' its own check above failed.
                If Len(Trim(cartera.coIdentificacion)) > 10 And (UCase(Trim(cartera.coTipoIdentificacion)) = "CJ" Or UCase(Trim(cartera.coTipoIdentificacion)) = "CD") Then

                    mensajes = mensajes & " - Línea " & numLinea & ": El Número de Identificación no puede ser de más de 10 caracteres si el Tipo de Identificación es CJ o CD." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.coIdentificacion = Trim(cartera.coIdentificacion)
                    carteraOK.IsCoIdentificacionNull = False

                End If

            End If

        End If

        'Validar el Nombre del Cliente (Razón Social)
        If cartera.noCliente = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Nombre del Cliente es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            ' Up to 80 characters, stored trimmed and later written as CDATA.
            If Len(Trim(cartera.noCliente)) > 80 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Nombre de Cliente no puede ser de más de 80 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                carteraOK.noCliente = Trim(cartera.noCliente)
                carteraOK.IsNoClienteNull = False

            End If

        End If


        'Validar el Puesto de Contraparte
        If cartera.coPuestoContraparte = "" Then

            mensajes = mensajes & " - Línea " & numLinea & ": El Puesto Contraparte es un valor requerido." & vbCrLf & vbCrLf
            ArchivoPAOK = False

        Else

            If Len(Trim(cartera.coPuestoContraparte)) > 80 Then

                mensajes = mensajes & " - Línea " & numLinea & ": El Puesto Contraparte no puede ser de más de 80 caracteres." & vbCrLf & vbCrLf
                ArchivoPAOK = False

            Else

                ' Checked against ControlAdminXML.tablaPuestosBNV; the message tells the user that
                ' a newer configuration file may be needed.
                If Not cartera.validaPuestoContraparte(ControlAdminXML.tablaPuestosBNV) Then

                    mensajes = mensajes & " - Línea " & numLinea & ": El Código de Puesto Contraparte (" & cartera.coPuestoContraparte & ") no es válido. Revise que sea el correcto o actualice el archivo de configuración por otro más reciente." & vbCrLf & vbCrLf
                    ArchivoPAOK = False

                Else

                    carteraOK.coPuestoContraparte = Trim(cartera.coPuestoContraparte)
                    carteraOK.IsCoPuestoContraparteNull = False

                End If

            End If

        End If

        'Copiar el Código ISIN
        carteraOK.CoISIN = Trim(cartera.CoISIN)
        ' The ISIN is copied trimmed without any check and its flag is always cleared, so it never
        ' affects the result and always reaches the XML.
        carteraOK.IsCoISINNull = False


        ' True only if no check above set the flag to False.
        Return ArchivoPAOK

    End Function

#End Region


End Module
