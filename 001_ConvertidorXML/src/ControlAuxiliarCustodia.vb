' Builds one XML report with the root INFORMACIONAUXILIARCUSTODIA from text files listed in a
' TreeView, and then summarizes that report. ProcesarArbol is the entry point and calls
' ProcesarArbolPAs. That function builds the ENCABEZADO with GenerarEncabezadoXML, then walks each
' package node. For a package node it either uses a new AsientoAC, or first parses and checks the
' file named in the tree with ValidarAuxiliarCustodia; ProcesarPaqueteAuxiliarCustodia then turns
' the lines into a PAQUETE, which is wrapped in a REGULADO from GenerarReguladoXML. All nodes are
' created from the one XmlDocument passed along, because an XmlNode can only be appended inside
' the document that created it. Rejections go to the ConvertidorTXT.log and ConvertidorXML.log
' files through ControlBitacora and are also returned as text, and
' GenerarReporteXMLAuxiliarCustodia later reads the finished tree back by child position.
Imports NORREVAN.Ingresadores

Module ControlAuxiliarCustodia

    Public CoPeriodicidadProyectoAuxiliarCustodia As Short

    Public Function GenerarEncabezadoXML(ByRef CoReg As String, ByRef CoRol As Short, ByRef CoPeriodicidad As Short, _
                              ByRef fechaReporte As Date, ByRef documento As Xml.XmlDocument) As Xml.XmlNode

        ' These Static locals keep their values between calls, but each one is reassigned before
        ' it is read, so no state carries from one header to the next.
        Static documentoXML As Xml.XmlDocument
        Static EncabezadoXML As Xml.XmlNode
        Static NodoEncabezadoXML As Xml.XmlNode
        Static DetalleXML As Xml.XmlNode
        Static NodoDetalleXML As Xml.XmlNode

        ' Si el documento es nulo, se crea uno nuevo
        If documento Is Nothing Then
            ' With a fresh document the returned header belongs to that document, and appending it
            ' into any other document raises an ArgumentException, so callers that want to use the
            ' result must pass their own document.
            documentoXML = New Xml.XmlDocument()
        Else ' Se utiliza el suministrado
            documentoXML = documento
        End If

        ' Se crea el nodo Encabezado
        EncabezadoXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "ENCABEZADO", "")

        ' Se agrega el nodo Fecha + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "FECHA", "")
        ' The custom format always gives two-digit month and day with literal hyphens, so the
        ' fifth of March ends in "-03-05" whatever the machine's culture.
        DetalleXML.InnerText = fechaReporte.ToString("yyyy-MM-dd")
        ' For a Text node, CreateNode ignores the name argument, so only this element's name
        ' appears as a tag in the output; the same holds for every text node in this module.
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "FECHA", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        EncabezadoXML.AppendChild(NodoDetalleXML)

        ' Se agrega el nodo Version + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "VERSION", "")
        ' The integer 1 is turned into the string "1" by implicit conversion, so VERSION is always
        ' "1".
        DetalleXML.InnerText = 1
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "VERSION", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        EncabezadoXML.AppendChild(NodoDetalleXML)

        ' Se agrega el nodo Periodicidad + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "PERIODICIDAD", "")
        ' The Short periodicity is written as its decimal digits, e.g. 1 becomes "1";
        ' ProcesarArbol puts the same value into the file name.
        DetalleXML.InnerText = CoPeriodicidad
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "PERIODICIDAD", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        EncabezadoXML.AppendChild(NodoDetalleXML)

        ' Se agrega el nodo Periodo + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "PERIODO", "")
        ' PERIODO is the day of the year, from 1 to 366, e.g. the tenth of February gives 41;
        ' ProcesarArbol uses the same number in the output file name, so the header and the name
        ' agree.
        DetalleXML.InnerText = Microsoft.VisualBasic.DatePart(DateInterval.DayOfYear, fechaReporte)
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "PERIODO", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        EncabezadoXML.AppendChild(NodoDetalleXML)

        ' Se agrega el nodo Año + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "ANIO", "")
        ' ANIO is the four-digit year of fechaReporte, written as text.
        DetalleXML.InnerText = Microsoft.VisualBasic.DatePart(DateInterval.Year, fechaReporte)
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "ANIO", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        EncabezadoXML.AppendChild(NodoDetalleXML)

        ' Se agrega el nodo Encargado
        NodoEncabezadoXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "ENCARGADO", "")

        ' Nodo Identificación + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_REGULADO", "")
        ' Trim drops leading and trailing spaces, so a padded participant code is written without
        ' them.
        DetalleXML.InnerText = Microsoft.VisualBasic.Trim(CoReg)
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_REGULADO", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        NodoEncabezadoXML.AppendChild(NodoDetalleXML)

        ' Nodo Rol + texto
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "TIPO_REGULADO", "")
        ' Trim applied to the Short role converts it to a string first, e.g. 3 becomes "3".
        DetalleXML.InnerText = Microsoft.VisualBasic.Trim(CoRol)
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "TIPO_REGULADO", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        NodoEncabezadoXML.AppendChild(NodoDetalleXML)

        ' Se agrega el nodo Encargado al Encabezado
        EncabezadoXML.AppendChild(NodoEncabezadoXML)

        ' The header is returned detached; the caller must append it, as ProcesarArbolPAs does
        ' under the report root.
        Dim resultado As Xml.XmlNode = EncabezadoXML

        ' Se libera el recurso
        documentoXML = Nothing

        ' Clearing the static reference above leaves the returned node usable, because the node
        ' keeps its own link to its owner document.
        Return resultado

    End Function


    ''' <summary>
    ''' Builds a detached REGULADO whose children are CO_REGULADO and then TIPO_REGULADO;
    ''' ProcesarArbolPAs appends the PAQUETE as the third child, and
    ''' GenerarReporteXMLAuxiliarCustodia depends on exactly these positions 0, 1 and 2.
    ''' </summary>
    Public Function GenerarReguladoXML(ByRef CoReg As String, ByRef CoRol As Short, ByRef documento As Xml.XmlDocument) As Xml.XmlNode

        Dim documentoXML As Xml.XmlDocument
        Dim ReguladoXML As Xml.XmlNode
        ' Etiquetas
        Dim EtiquetaPrimariaXML As Xml.XmlNode
        Dim EtiquetaSecundariaXML As Xml.XmlNode

        ' Si el documento es nulo, se crea uno nuevo
        If documento Is Nothing Then
            ' As with the header, nodes built here can only be appended into the document they
            ' were created from.
            documentoXML = New Xml.XmlDocument()
        Else ' Se utiliza el suministrado
            documentoXML = documento
        End If

        ' Se crea el nodo Regulado
        ReguladoXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "REGULADO", "")

        ' Nodo Identificación + texto
        EtiquetaSecundariaXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_REGULADO", "")
        ' In ProcesarArbolPAs this is the role text cut from the package node name, so CO_REGULADO
        ' holds that text, trimmed.
        EtiquetaSecundariaXML.InnerText = Microsoft.VisualBasic.Trim(CoReg)
        EtiquetaPrimariaXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_REGULADO", "")
        EtiquetaPrimariaXML.AppendChild(EtiquetaSecundariaXML)
        ReguladoXML.AppendChild(EtiquetaPrimariaXML)

        ' Nodo Rol + texto
        EtiquetaSecundariaXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "TIPO_REGULADO", "")
        ' TIPO_REGULADO receives the numeric role that the caller looks up with
        ' ControlAdminXML.getRolRegulado for the same text.
        EtiquetaSecundariaXML.InnerText = Microsoft.VisualBasic.Trim(CoRol)
        EtiquetaPrimariaXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "TIPO_REGULADO", "")
        EtiquetaPrimariaXML.AppendChild(EtiquetaSecundariaXML)
        ReguladoXML.AppendChild(EtiquetaPrimariaXML)

        Dim resultado As Xml.XmlNode = ReguladoXML

        Return resultado

    End Function

    ''' <summary>
    ''' Builds the whole report in a new document, one REGULADO per package node. Returns the
    ''' rejection text of every file that failed, or an empty string when all passed or no file
    ''' was validated.
    ''' </summary>
    Public Function ProcesarArbolPAs(ByRef nodos As TreeNodeCollection, ByRef AuxiliarCustodiasXML As Xml.XmlDocument, ByRef CoPeriodicidad As Short, ByRef fechaReporte As Date, ByRef ProgressBar As ProgressBar) As String
        ' All locals are Static, so their values persist between calls; Result is reset at the
        ' start of each call, and the others are assigned before they are read.
        Static NodoEncabezado As Xml.XmlNode
        Static NodoAuxiliarCustodiaXML As Xml.XmlNode
        Static NodoDePaquete As Xml.XmlNode
        Static NodoRegulado As Xml.XmlNode
        Static Result As String
        Static origen As String
        Static rolRegulado As String
        Static indice As Short
        Static numLineas As Long
        Static numeroPaquete As Short
        Static AsientoCarteraPaquete As ValidacionesAC.AsientoAC
        Static ProcesarInstruction As Xml.XmlProcessingInstruction

        ' Without this reset, Result would still hold the rejection texts of the previous run,
        ' because it is Static.
        Result = ""

        ' The caller's variable is replaced right away through ByRef, so it already points to this
        ' new document even if a later step throws and leaves it half built.
        AuxiliarCustodiasXML = New Xml.XmlDocument()
        ' The declaration is added as the first child, and the report root is appended only at the
        ' very end, so the declaration always comes before the root.
        ProcesarInstruction = AuxiliarCustodiasXML.CreateProcessingInstruction("xml", "version='1.0' encoding='ISO-8859-1'")
        AuxiliarCustodiasXML.AppendChild(ProcesarInstruction)

        ' Crear nodo raíz del informe
        NodoAuxiliarCustodiaXML = AuxiliarCustodiasXML.CreateNode(Xml.XmlNodeType.Element, "INFORMACIONAUXILIARCUSTODIA", "")

        'Generar encabezado
        NodoEncabezado = GenerarEncabezadoXML(ControlAdminXML.CoParticipante, ControlAdminXML.CoRolParticipante, CoPeriodicidad, fechaReporte, AuxiliarCustodiasXML)

        'agregamos el encabezado al informe.
        NodoAuxiliarCustodiaXML.AppendChild(NodoEncabezado)

        ' Called once before the loop; every rejection text below is then appended under the same
        ' "\ConvertidorXML.log" name.
        ControlBitacora.CrearBitacoraXMLPA("\ConvertidorXML.log", "Todos los archivos del proyecto")

        ' Expected tree shape: top-level nodes whose children are package nodes, recognized by
        ' "idPaquete" anywhere in their Name; any other child is skipped.
        For indice = 0 To nodos.Count - 1
            For indice2 = 0 To nodos(indice).Nodes.Count - 1
                ' InStr returns the 1-based position of the match, or 0 when there is none, so ">
                ' 0" means the name contains the text somewhere.
                If InStr(nodos(indice).Nodes(indice2).Name, "idPaquete") > 0 Then
                    ' información del paquete
                    If InStr(nodos(indice).Nodes(indice2).Nodes(0).Name, "LineasX") > 0 Then
                        ' Worked example with first-child text "idPaquete_7_R1": Mid$ from
                        ' position 10 drops the 9-character prefix and leaves "_7_R1", and
                        ' splitting that on "_" gives "", "7", "R1", so item 2 is "R1". A text
                        ' with fewer than two underscores raises IndexOutOfRangeException.
                        rolRegulado = Split(Mid$(nodos(indice).Nodes(indice2).Nodes(0).Text, Len("idPaquete") + 1), "_", -1)(2)
                        ' On the full text "idPaquete_7_R1", item 1 is "7", which is converted to
                        ' the Short 7. A non-numeric item raises InvalidCastException.
                        numeroPaquete = Split(nodos(indice).Nodes(indice2).Nodes(0).Text, "_", -1)(1)

                        ' This branch reads no file: the package is built from a newly created
                        ' AsientoAC rather than from validated lines.
                        AsientoCarteraPaquete = New ValidacionesAC.AsientoAC

                        ' NodoDePaquete is filled through ByRef with the new detached PAQUETE.
                        ProcesarPaqueteAuxiliarCustodia(numeroPaquete, AsientoCarteraPaquete, NodoDePaquete, AuxiliarCustodiasXML)

                        'agregamos el paquete al regulado
                        ' obtiene el rol regulado del nombre del nodo del paquete 

                        NodoRegulado = GenerarReguladoXML(rolRegulado, ControlAdminXML.getRolRegulado(rolRegulado), AuxiliarCustodiasXML)
                        ' The PAQUETE becomes the third child of REGULADO, after CO_REGULADO and
                        ' TIPO_REGULADO.
                        NodoRegulado.AppendChild(NodoDePaquete)

                        ' agregamos regulado al detalle del informe.
                        NodoAuxiliarCustodiaXML.AppendChild(NodoRegulado)

                    Else
                        ' la ruta del archivo es insertada como un nodo de información en el arbol
                        origen = Microsoft.VisualBasic.Mid$(nodos(indice).Nodes(indice2).Nodes(0).NextNode.NextNode.Text, Len("Ubicación: ") + 1)

                        ' procesar el paquete antes del fin del documento
                        Try
                            'revisa si el archivo TXT es válido para agregarlo al XML
                            Dim descArchivo As String = ""
                            ' origen above is the text of the package node's third child with the
                            ' 11-character prefix "Ubicación: " removed, so "Ubicación: datos.txt"
                            ' becomes "datos.txt". The validator then replaces
                            ' AsientoCarteraPaquete through ByRef with the lines it parsed from
                            ' that file.
                            Dim validacion As Boolean = ValidarAuxiliarCustodia(origen, fechaReporte, descArchivo, numLineas, AsientoCarteraPaquete, ProgressBar)

                            If validacion = True Then
                                ' Here the role and number come from the package node's own Name
                                ' rather than from its first child's Text, but they are cut at the
                                ' same split positions.
                                rolRegulado = Split(Mid$(nodos(indice).Nodes(indice2).Name, Len("idPaquete") + 1), "_", -1)(2)
                                numeroPaquete = Split(nodos(indice).Nodes(indice2).Name, "_", -1)(1)

                                ProcesarPaqueteAuxiliarCustodia(numeroPaquete, AsientoCarteraPaquete, NodoDePaquete, AuxiliarCustodiasXML)

                                ' agregamos el paquete al regulado
                                ' obtiene el rol regulado del nombre del nodo del paquete 
                                NodoRegulado = GenerarReguladoXML(rolRegulado, ControlAdminXML.getRolRegulado(rolRegulado), AuxiliarCustodiasXML)
                                NodoRegulado.AppendChild(NodoDePaquete)

                                'agregamos el regulado al detalle del informe.
                                NodoAuxiliarCustodiaXML.AppendChild(NodoRegulado)
                            Else
                                'si el archivo no es válido se agrega el rechazo a la bitacora del XML
                                descArchivo = descArchivo & _
                                            Chr(13) & Chr(10) & "-----------------------------------------------------------------------------" & Chr(13) & Chr(10) & _
                                            " Errores en el archivo de Operaciones Abiertas " & origen & _
                                            Chr(13) & Chr(10)
                                ' descArchivo holds the validator's description, which is set only
                                ' for a blank, missing or non-.txt path, followed by a separator
                                ' and a header naming origen. Result grows by one such block for
                                ' each rejected file.
                                Result = Result & descArchivo
                                Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorXML.log", descArchivo)
                            End If
                        Catch ex As Exception
                            ' An exception during validation, such as a rethrown IOException, is
                            ' only shown to the user; that file is then neither added to the XML
                            ' nor recorded in Result, and the loop goes on with the next node.
                            MessageBox.Show(ex.Message, "Error al validar archivo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try

                    End If
                End If
            Next
        Next

        'agregamos el nodo raíz al documento de XML.
        AuxiliarCustodiasXML.AppendChild(NodoAuxiliarCustodiaXML)
        ' The root is attached only here, so an exception that escapes the loop leaves the
        ' document with the declaration but no root element.
        Return (Result)

    End Function

    ''' <summary>
    ''' nodos is typed Object, so .count is resolved at run time, and the value is converted to a
    ''' TreeNodeCollection when it is passed on to ProcesarArbolPAs.
    ''' </summary>
    Public Function ProcesarArbol(ByRef dirDestino As String, ByRef nodos As Object, ByRef finalXML As Xml.XmlDocument, ByRef CoPeriodicidad As Short, ByRef feReporte As Date, ByRef NombreArch As String, ByRef ProgressBar As ProgressBar) As String

        Static result As String
        Static AuxiliarCustodiasXML As Xml.XmlDocument

        ' With no nodes, neither NombreArch nor finalXML is touched, and only the message below is
        ' returned.
        If nodos.count > 0 Then
            Try
                ' If ProcesarArbolPAs fails, the message is shown and returned, so the caller
                ' saves nothing; the name and finalXML below are still set.
                result = ProcesarArbolPAs(nodos, AuxiliarCustodiasXML, CoPeriodicidad, feReporte, ProgressBar)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                result = ex.Message
            End Try

            ' Mid$ starting at Len gives the last character, so "salida" becomes "salida\" while
            ' "salida\" stays unchanged.
            If Mid$(dirDestino, Len(dirDestino)) <> "\" Then
                dirDestino = dirDestino & "\"
            End If

            ' Example: with participant P, role 2, periodicity 1 and day of year 41, the name is
            ' dirDestino followed by "AC_P_2_1_41_", the year and ".xml". The day and year match
            ' PERIODO and ANIO in the header.
            NombreArch = dirDestino & _
                "AC_" & _
                ControlAdminXML.CoParticipante & "_" & _
                ControlAdminXML.CoRolParticipante & "_" & _
                CoPeriodicidad & "_" & _
                DatePart(DateInterval.DayOfYear, feReporte) & "_" & _
                DatePart(DateInterval.Year, feReporte) & _
                ".xml"

            ' finalXML is set even after ProcesarArbolPAs has thrown, and then holds whatever
            ' document was built before the failure.
            finalXML = AuxiliarCustodiasXML

        Else
            result = "No ha sido creado ningún proyecto."
        End If

        ' The result is the collected rejection texts, an exception message, or the no-project
        ' message; an empty string means no file was rejected.
        Return result

    End Function

    ''' <summary>
    ''' Fills paqueteXML through ByRef with a detached PAQUETE: CO_PAQUETE comes first, then one
    ''' LINEA_AUXILIAR_CUSTODIA for each entry of paqCartera.Lineas, in list order.
    ''' </summary>
    Public Sub ProcesarPaqueteAuxiliarCustodia(ByRef coPaq As Short, ByRef paqCartera As ValidacionesAC.AsientoAC, ByRef paqueteXML As Xml.XmlNode, ByRef documento As Xml.XmlDocument)

        'Se crean los nodos que forman el paquete y sus lineas de detalle

        Static documentoXML As Xml.XmlDocument
        Dim linea As ValidacionesAC.LineaAC
        Static DetalleXML As Xml.XmlNode
        Static NodoDetalleXML As Xml.XmlNode

        Static lineasXML As Xml.XmlNode

        Static numLinea As Long

        'Si el documento es nulo, se crea uno nuevo
        If documento Is Nothing Then
            ' Nodes created here must be appended into this same document, which is why
            ' ProcesarArbolPAs passes its report document.
            documentoXML = New Xml.XmlDocument()
        Else 'Se utiliza el suministrado
            documentoXML = documento
        End If

        ' Se crea el nodo Paquete
        paqueteXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "PAQUETE", "")

        'Se crea el nodo codigo de Paquete, se toma el numero de paquete del nodo del TreeView y se adiciona como InnerText del nodo
        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_PAQUETE", "")
        ' The Short package number becomes text, e.g. 7 becomes "7".
        DetalleXML.InnerText = coPaq
        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_PAQUETE", "")
        NodoDetalleXML.AppendChild(DetalleXML)
        paqueteXML.AppendChild(NodoDetalleXML) 'Es Paquete

        'fin de inserción de Paquete
        If paqCartera.Lineas.Count > 0 Then
            Try
                ' An exception stops the loop: lines already appended stay in the PAQUETE, and the
                ' line being built is lost, because it is appended only after all of its fields.
                For Each linea In paqCartera.Lineas
                    lineasXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "LINEA_AUXILIAR_CUSTODIA", "")

                    'CO_DEPOSITARIO - tabla MRE Depositario - pos 1
                    If linea.Depositario <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_DEPOSITARIO", "")
                        DetalleXML.InnerText = linea.Depositario
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_DEPOSITARIO", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   NO_DEPOSITARIO_CUSTODIO - pos 2
                    If linea.RazónSocialDepositario <> String.Empty Then
                        ' Only this field is written as a CDATA section, so its text is wrapped in
                        ' CDATA markers instead of having markup characters escaped.
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.CDATA, "NO_DEPOSITARIO_CUSTODIO", "")
                        DetalleXML.InnerText = linea.RazónSocialDepositario
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "NO_DEPOSITARIO_CUSTODIO", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    'CO_CUENTA_DEPOSITARIO - pos 3
                    If linea.CuentaValores <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_CUENTA_DEPOSITARIO", "")
                        DetalleXML.InnerText = linea.CuentaValores
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_CUENTA_DEPOSITARIO", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    'CO_CUENTA_CUSTODIO - pos 4
                    If linea.CuentaInterna <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_CUENTA_CUSTODIO", "")
                        DetalleXML.InnerText = linea.CuentaInterna
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_CUENTA_CUSTODIO", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    'CO_TIPO_IDENTIFICACION - pos 5
                    If linea.TipoIdentificación <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_TIPO_IDENTIFICACION", "")
                        DetalleXML.InnerText = linea.TipoIdentificación
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_TIPO_IDENTIFICACION", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   CO_IDENTIFICACION - pos 6
                    If linea.NúmeroIdentificación <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_IDENTIFICACION", "")
                        DetalleXML.InnerText = linea.NúmeroIdentificación
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_IDENTIFICACION", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    'pos 7 - NO_CLIENTE
                    If linea.NombreCliente <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "NO_CLIENTE", "")
                        DetalleXML.InnerText = linea.NombreCliente
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "NO_CLIENTE", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   TIPO_CLIENTE - pos 8
                    If linea.TipoCliente <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_TIPO_CLIENTE", "")
                        DetalleXML.InnerText = linea.TipoCliente
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_TIPO_CLIENTE", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   CO_ISIN - pos 9
                    If linea.Isin <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_ISIN", "")
                        DetalleXML.InnerText = linea.Isin
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_ISIN", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   NO_RAZON_SOCIAL - pos 10
                    If linea.RazónSocialEmisor <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "NO_RAZON_SOCIAL", "")
                        DetalleXML.InnerText = linea.RazónSocialEmisor
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "NO_RAZON_SOCIAL", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   MO_PRECIO_LIQ - pos 11 
                    If linea.PrecioPromLiquidacion.HasValue Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "MO_PRECIO_LIQ", "")
                        ' The invariant culture always uses "." as the decimal separator, so
                        ' 1234.5 is written as "1234.5" on any machine; a price without a value
                        ' produces no element.
                        DetalleXML.InnerText = linea.PrecioPromLiquidacion.Value.ToString("G", System.Globalization.CultureInfo.InvariantCulture)
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "MO_PRECIO_LIQ", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    '   MO_VALOR_FACIAL - pos 12 
                    DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "MO_VALOR_FACIAL", "")
                    ' MO_VALOR_FACIAL and MO_VALOR_CONTABLE have no emptiness check and appear in
                    ' every line, formatted with the same invariant "G" rule.
                    DetalleXML.InnerText = linea.ValorFacial.ToString("G", System.Globalization.CultureInfo.InvariantCulture)
                    NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "MO_VALOR_FACIAL", "")
                    NodoDetalleXML.AppendChild(DetalleXML)
                    lineasXML.AppendChild(NodoDetalleXML)

                    '   MO_VALOR_CONTABLE - pos 13 
                    DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "MO_VALOR_CONTABLE", "")
                    DetalleXML.InnerText = linea.ValorContable.ToString("G", System.Globalization.CultureInfo.InvariantCulture)
                    NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "MO_VALOR_CONTABLE", "")
                    NodoDetalleXML.AppendChild(DetalleXML)
                    lineasXML.AppendChild(NodoDetalleXML)

                    '   CO_ESTADO_INSTRUMENTO - pos 14
                    If linea.EstadoInstrumento <> String.Empty Then
                        DetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Text, "CO_ESTADO_INSTRUMENTO", "")
                        DetalleXML.InnerText = linea.EstadoInstrumento
                        NodoDetalleXML = documentoXML.CreateNode(Xml.XmlNodeType.Element, "CO_ESTADO_INSTRUMENTO", "")
                        NodoDetalleXML.AppendChild(DetalleXML)
                        lineasXML.AppendChild(NodoDetalleXML)
                    End If

                    ' Each line's elements follow the order of the code above, with skipped
                    ' optional fields simply absent.
                    paqueteXML.AppendChild(lineasXML)
                Next
            Catch ex As Exception
                MessageBox.Show(numLinea)
            End Try

        End If

        'Liberamos el recurso
        documentoXML = Nothing

    End Sub

    ''' <summary>
    ''' Returns True only when the path is non-blank, exists, has a .TXT extension, is longer than
    ''' zero bytes, yields at least one line, and every line passes ParsearTXTyValidar. The parsed
    ''' lines come back through PaqAuxiliarCustodia and their count through numLineas.
    ''' </summary>
    Public Function ValidarAuxiliarCustodia(ByVal ruta As String, ByRef feCartera As Date, _
                                     Optional ByRef descripcion As String = "", _
                                     Optional ByRef numLineas As Long = 0, _
                                     Optional ByRef PaqAuxiliarCustodia As ValidacionesAC.AsientoAC = Nothing, _
                                     Optional ByRef barraDeProgreso As ProgressBar = Nothing) _
                                     As Boolean

        Dim resultadoValidacion As Boolean = True
        Dim msgError As String = ""
        ' These Static locals are reassigned before each use, so nothing carries over between
        ' calls.
        Static iArchLen As Integer
        Static iNumArchivo As Short

        ' Crear archivos de control interno: IRI y de errores
        Try
            ' If the log cannot be created, the user is only told so, and validation still
            ' continues.
            Call ControlBitacora.CrearBitacoraTXTAuxiliarCustodia("\ConvertidorTXT.log", ruta)
        Catch ex As Exception
            MessageBox.Show("Imposible crear archivo del informe de resultados por privilegios insuficientes " & ex.Message)
        End Try

        ' Validar
        PaqAuxiliarCustodia = New ValidacionesAC.AsientoAC
        ' The caller's package was already replaced by a new AsientoAC above, before any check, so
        ' a rejected path still comes back with a new object.
        If Trim(ruta) <> "" Then
            If IO.File.Exists(ruta) Then
                ' UCase makes the check case-insensitive, so ".txt" and ".Txt" both pass, while
                ' any other extension fails.
                If UCase(IO.Path.GetExtension(ruta)) = ".TXT" Then
                    ' Revisar tamaño del archivo
                    iNumArchivo = FreeFile()
                    FileOpen(iNumArchivo, ruta, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    ' iArchLen is the file size in bytes, converted to Integer.
                    iArchLen = CInt(FileLen(ruta))
                    FileClose(iNumArchivo)
                    ' A zero-byte file fails here, before any reading.
                    If iArchLen <= 0 Then
                        descripcion = "No se permite incluir documentos con longitud de cero bytes."
                        resultadoValidacion = False
                    Else
                        Dim contenido As String
                        Dim valid As CntrlValidacionesAClocal
                        Dim fs As IO.FileStream = Nothing
                        Try
                            fs = New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                            ' f is the reader used for line-by-line parsing. With byte-order-mark
                            ' detection on, a Unicode mark overrides the system default code page.
                            Dim f As IO.StreamReader = New IO.StreamReader(fs, System.Text.Encoding.Default, True)

                            ' This second stream reads the whole text only to learn its length in
                            ' characters for the progress bar; FileShare.Read allows both streams
                            ' to be open at once.
                            Dim fs1 As IO.FileStream = New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                            Dim f1 As IO.StreamReader = New IO.StreamReader(fs1, System.Text.Encoding.Default, True)
                            contenido = f1.ReadToEnd

                            f1.Close()
                            fs1.Close()

                            ' Inicializar la barra de progreso
                            If Not barraDeProgreso Is Nothing Then
                                barraDeProgreso.Minimum = 1
                                ' Worked example: three 10-character lines with CRLF give a length
                                ' of 36 and a Maximum of 37. After each line Value is 11, 21 and
                                ' 31, and it is then set to 37. Because the line breaks are never
                                ' added, Value cannot pass Maximum.
                                barraDeProgreso.Maximum = contenido.Length + 1
                                barraDeProgreso.Parent.Refresh()
                                barraDeProgreso.Value = 1
                            End If

                            Dim numBytes As Integer

                            valid = New CntrlValidacionesAClocal
                            ' The allowed-value lists from ControlAdminXML are handed to the
                            ' validator before any line is parsed.
                            valid.ListaDepositariosVálidos = ControlAdminXML.listaDepositarios
                            valid.ListaEstadosInstrumentosVálidos = ControlAdminXML.listaEstadoInstrumento
                            valid.ListaTipoClienteVálidos = ControlAdminXML.listaTipoCliente
                            valid.ListaTipoIdentificacionVálidos = ControlAdminXML.listaTipoIdentificacionSinpe

                            Dim linea As ValidacionesAC.LineaAC = Nothing
                            ' Line numbers start at 1 and are passed to the validator with each
                            ' line.
                            Dim numeroLinea As Long = 1

                            Do Until f.EndOfStream
                                ' Se lee cada linea del archivo txt
                                contenido = f.ReadLine
                                numBytes = contenido.Length

                                ' Avanzar barra de progreso
                                If Not barraDeProgreso Is Nothing Then
                                    With barraDeProgreso
                                        .Value += numBytes
                                        System.Windows.Forms.Application.DoEvents()
                                    End With
                                End If

                                'Parsear y validar cada línea
                                resultadoValidacion = resultadoValidacion And valid.ParsearTXTyValidar(linea, contenido, numeroLinea)

                                'Agregar la línea al paquete
                                PaqAuxiliarCustodia.AddLinea(linea)

                                'Incrementar el contador de número de línea
                                numeroLinea = numeroLinea + 1
                            Loop

                            ' ReadLine does not yield an extra empty line for a trailing line
                            ' break, so "a" followed by CRLF counts as one line.
                            numLineas = PaqAuxiliarCustodia.Lineas.Count

                            If Not barraDeProgreso Is Nothing Then
                                ' Jumping to Maximum covers the line-break characters that were
                                ' never counted.
                                barraDeProgreso.Value = barraDeProgreso.Maximum
                            End If
                            f.Close()
                            fs.Close()

                            ' Validar número de líneas
                            If numLineas = 0 Then
                                ' A file that holds only a byte-order mark passes the size check
                                ' but yields no lines, and ends up here.
                                Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", " - No se permite cargar archivos sin líneas.")
                                resultadoValidacion = False
                            End If

                            ' All collected errors are written to the TXT log as one block built
                            ' by ConvertirErroresAString.
                            If Not resultadoValidacion Then
                                ' Si hubieron errores en la validación, agregar los errores al archivo de bitácora
                                Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", ConvertirErroresAString(valid.ErroresValidacion))
                            End If

                        Catch ex As IO.IOException
                            ' The new IOException carries only the message; ProcesarArbolPAs
                            ' catches it and shows that message.
                            Throw New IO.IOException(ex.Message)
                        Finally
                            ' Finally closes the first stream on every exit, including exceptions;
                            ' closing a stream that is already closed has no effect.
                            If fs IsNot Nothing Then fs.Close()
                        End Try
                    End If
                Else
                    ' Unlike the size and line checks, this message and the two path messages
                    ' below also reach the caller through descripcion.
                    msgError = "El archivo seleccionado no es un archivo de Texto."
                    Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", msgError)
                    resultadoValidacion = False
                End If
            Else
                msgError = "El archivo '" & ruta & "' seleccionado no existe."
                Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", msgError)
                resultadoValidacion = False
            End If
        Else
            ' A blank path is reported with the same text as a missing file.
            msgError = "El archivo '" & ruta & "' seleccionado no existe."
            Call ControlBitacora.AdjuntarTextoBitacora("\ConvertidorTXT.log", msgError)
            resultadoValidacion = False
        End If

        ' descripcion is overwritten with msgError here, so it is non-empty only for the extension
        ' and path failures; details of line errors are found only in the log.
        descripcion = msgError
        ValidarAuxiliarCustodia = resultadoValidacion
    End Function

    ''' <summary>
    ''' Each error is followed by a blank line, and the result starts with a line break. With
    ''' Nothing or an empty list the result is empty.
    ''' </summary>
    Public Function ConvertirErroresAString(ByVal pErrores As List(Of ValidacionesAC.ErrorValidacion)) As String
        Dim msgError As New Text.StringBuilder
        If Not pErrores Is Nothing Then
            If pErrores.Count > 0 Then
                ' Example: errors A and B produce CRLF, then A followed by two CRLFs, then B
                ' followed by two CRLFs.
                msgError = New Text.StringBuilder(Chr(13) & Chr(10))
                Dim err As ValidacionesAC.ErrorValidacion = Nothing
                For Each err In pErrores
                    msgError.Append(err.DescripcionFull & Chr(13) & Chr(10) & Chr(13) & Chr(10))
                Next
            End If
        End If
        Return msgError.ToString
    End Function

    ''' <summary>
    ''' Requires a document with a root element, such as the one ProcesarArbolPAs appends at its
    ''' end; without one, DocumentElement is Nothing and the first access throws.
    ''' </summary>
    Public Function GenerarReporteXMLAuxiliarCustodia(ByRef carteraXML As Xml.XmlDocument, ByRef nombre As String) As String
        Static NodosReg As System.Xml.XmlNodeList
        Static NodoPaquete As Xml.XmlNode
        Static nodoReguladorXML As Xml.XmlNode
        Static info As String

        Static resultado As String

        'Obtener lista de reguladores
        NodosReg = carteraXML.DocumentElement.ChildNodes
        info = ""
        Static cantPaquetes As Short
        cantPaquetes = 0
        ' The root's children are ENCABEZADO and the REGULADO nodes; the name check skips
        ' ENCABEZADO.
        For Each nodoReguladorXML In NodosReg
            If nodoReguladorXML.Name = "REGULADO" Then
                ' Each REGULADO holds exactly one PAQUETE, so counting REGULADO nodes counts
                ' exported packages.
                cantPaquetes = cantPaquetes + 1
                ' Child 0 is CO_REGULADO, and its child 0 is the text node, so this reads the
                ' regulated code.
                info = info & _
                       " - Regulado o Producto: " & nodoReguladorXML.ChildNodes(0).ChildNodes(0).InnerText & Chr(13) & Chr(10)

                Static cantLineaDetalle As Long
                ' The Static counter is reset here for each REGULADO, so counts never mix between
                ' packages.
                cantLineaDetalle = 0
                ' Child 2 is the PAQUETE, because GenerarReguladoXML adds two children before it;
                ' a REGULADO with fewer than three children raises an exception here.
                For Each NodoPaquete In nodoReguladorXML.ChildNodes(2).ChildNodes
                    If NodoPaquete.Name = "CO_PAQUETE" Then
                        'Se utiliza para obtener el numero del paquete
                        info = info & "   Código de Paquete: " & NodoPaquete.ChildNodes(0).InnerText & Chr(13) & Chr(10)

                    ElseIf NodoPaquete.Name = "LINEA_AUXILIAR_CUSTODIA" Then
                        cantLineaDetalle = cantLineaDetalle + 1
                    End If
                Next

                ' Example: a package with 5 lines adds "   Número de líneas de Auxiliar de
                ' Custodia presentes: 5" followed by a blank line.
                If cantLineaDetalle = 0 Then
                    info = info & _
                        "   No hay Auxiliar de Custodia que reportar." & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                Else
                    info = info & _
                         "   Número de líneas de Auxiliar de Custodia presentes: " & cantLineaDetalle & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                End If


            End If
        Next

        ' Example: for two REGULADO nodes, the text opens with the file name line, then "Número de
        ' paquetes exportados: 2", then the per-package blocks.
        resultado = "Archivo: " & nombre & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        resultado = resultado & "Número de paquetes exportados: " & cantPaquetes & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        resultado = resultado & info

        Return resultado

    End Function

    ''' <summary>
    ''' Returns True when the cut-off date is before the expiry date, or when every day from the
    ''' expiry date up to the day before the cut-off is a Saturday, a Sunday or a holiday in
    ''' ControlAdminXML.tablaFeriados; otherwise it returns False.
    ''' </summary>
    Public Function ValidarFechaVencimientoCustodia(ByVal FechaCorteAC As Date, ByVal FechaVencimiento As String) As Boolean

        Dim ValidacionOK As Boolean
        Dim fechaSecuencia As Date

        Try
            ' Only the first 10 characters are kept, meant as the date part; a shorter string or
            ' Nothing throws inside the Try, and the function returns False.
            FechaVencimiento = FechaVencimiento.Substring(0, 10)
        Catch ex As Exception
            Return False
        End Try

        If FechaVencimiento <> "" Then
            ' CDate parses by the current culture; an unparseable prefix raises here, outside the
            ' Try.
            If FechaCorteAC >= CDate(FechaVencimiento) Then

                ValidacionOK = True

                fechaSecuencia = CDate(FechaVencimiento)
                ' Worked example: expiry on a Saturday with cut-off on the next Monday checks
                ' Saturday and Sunday, both skipped, and returns True. Expiry on a Friday with
                ' cut-off on Saturday checks Friday and returns False unless Friday is a holiday.
                Do While FechaCorteAC > fechaSecuencia

                    'en la siguiente estructura If valido si el día es sábado o domingo
                    If Weekday(fechaSecuencia) <> 1 And Weekday(fechaSecuencia) <> 7 Then

                        'que no sea feriado
                        If Not ControlInversionesEmpresas.EsFeriado(fechaSecuencia, ControlAdminXML.tablaFeriados) Then
                            ' The first working day that is not a holiday, found between the two
                            ' dates, ends the check with False.
                            Return False
                        End If
                    End If

                    fechaSecuencia = DateAdd(DateInterval.Day, 1, fechaSecuencia)
                Loop

                ' Also reached when both dates are equal, since the loop body then never runs.
                Return True
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Shows a MessageBox and returns False when the log cannot be created, the path is blank, the
    ''' file is missing, the extension is not .txt, or the file has zero bytes.
    ''' </summary>
    Friend Function LeerPaqueteTXT(ByVal pRutaTXT As String, _
                               ByRef pBarraProgreso As ProgressBar) As Boolean
        Dim resultado As Boolean = True
        ' contenido del documento
        Dim numBytes As Long = 0

        Dim ErroresOperaciones As New List(Of ValidacionesAC.ErrorValidacion)

        ' Crear archivos de control interno: IRI y de errores
        Try
            Call ControlBitacora.CrearBitacoraTXTAuxiliarCustodia("\ConvertidorTXT.log", pRutaTXT)
        Catch ex As Exception
            MessageBox.Show("Imposible crear archivo del informe de resultados por privilegios insuficientes " & ex.Message)
            ' Unlike ValidarAuxiliarCustodia, failing to create the log stops every further check
            ' here.
            resultado = False
        End Try

        If resultado Then
            Dim oArchTemp As System.IO.FileInfo

            ' Solo se revisan si se va a cargar un documento
            If Trim(pRutaTXT) <> String.Empty Then
                If System.IO.File.Exists(pRutaTXT) = True Then
                    If UCase(System.IO.Path.GetExtension(pRutaTXT)) = ".TXT" Then
                        ' Revisar tamaño del archivo
                        oArchTemp = New System.IO.FileInfo(pRutaTXT)
                        ' FileInfo.Length is the size in bytes, and that size is also the scale
                        ' given to the progress bar.
                        If oArchTemp.Length <= 0 Then
                            MessageBox.Show("No se permite incluir documentos con longitud de cero bytes.", "Error", MessageBoxButtons.OK)
                            Return False
                        End If

                        Try
                            ' Leer Archivo
                            Dim f As New System.IO.StreamReader(pRutaTXT)

                            ' String que almacena cada linea del txt
                            Dim linea As String = String.Empty
                            'Variable que almacena los datos de paquete cargados en el formulario
                            Dim datosPaquete As New ValidacionesAC.AsientoAC

                            ' Inicializar la barra de progreso
                            Call InicializarBarraProgreso(pBarraProgreso, oArchTemp.Length)
                            f.Close()

                        Catch ex As IO.IOException
                            ' Only the message is kept in the rethrown IOException.
                            Throw New IO.IOException(ex.Message)
                        End Try

                    Else
                        MessageBox.Show("El archivo seleccionado no es un archivo de texto (.txt).", "Error", MessageBoxButtons.OK)
                        resultado = False
                    End If
                Else
                    MessageBox.Show("No se pudo encontrar el archivo " & pRutaTXT, "Error", MessageBoxButtons.OK)
                    resultado = False
                End If
            Else
                MessageBox.Show("El nombre del archivo es vacío o inválido.", "Error", MessageBoxButtons.OK)
                resultado = False
            End If
        End If

        ' True means every check passed and the progress bar was set up for the file size.
        Return resultado

    End Function

    ''' <summary>
    ''' With Minimum 1 and Maximum equal to the size plus 1, a bar starting at 1 can take advances
    ''' adding up to the full size, e.g. a 500-byte file gives a range of 1 to 501.
    ''' </summary>
    Private Sub InicializarBarraProgreso(ByRef pBarra As ProgressBar, ByVal pFileSize As Long)
        ' Inicializar la barra de progreso
        If Not pBarra Is Nothing Then
            With pBarra
                .Minimum = 1
                .Maximum = pFileSize + 1
                .Parent.Refresh()
                .Value = 1
            End With
        End If
    End Sub


    ''' <summary>
    ''' Setting Value above Maximum raises ArgumentOutOfRangeException, so the advances must add up
    ''' to no more than what Maximum leaves; Refresh repaints the parent so the change shows at
    ''' once.
    ''' </summary>
    Private Sub AvanzarBarraProgreso(ByRef pBarra As ProgressBar, ByVal pAvance As Long)
        ' Avanzar barra de progreso
        If Not pBarra Is Nothing Then
            With pBarra
                .Value += pAvance
                .Parent.Refresh()
            End With
        End If

    End Sub

End Module
