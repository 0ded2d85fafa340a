' Packs the files chosen in a tree view into one XML export, with each file embedded as Base64 in
' a PAQUETE element under its own REGULADO entry. ProcesarArbol is the entry point and calls
' ProcesarArbolDocumentos, which builds a fresh document and adds an ENCABEZADO header from
' GenerarEncabezadoXML. For every package node, that function checks the file with
' ValidarDocumento, builds the package with ProcesarPaqueteDocumental and ReadBinData, and wraps
' it with GenerarReguladoXML. Each node is created by the XmlDocument it is later appended to.
' Files that fail the check are logged and returned as text instead of exported, and
' GenerarReporteXMLDocumental summarises a finished document.
Imports System.Xml
Imports System.IO
Module ControlInfoDocumental
    ''' <summary>
    ''' ValidarDocumento rejects a length equal to or above this, so the largest accepted file is
    ''' 1048575 bytes.
    ''' </summary>
    Private Const MAX_DOC_SIZE As Integer = 1048576                'Tamaño maximo : 1 MB

    Public CoPeriodicidadProyectoDoc As Short
    Public NuPeriodoProyectoDoc As Short
    Public NuAnoProyectoDoc As Short


    ''' <summary>
    ''' Builds a detached ENCABEZADO node holding PERIODICIDAD, PERIODO, ANIO and an ENCARGADO
    ''' block, and the caller must append it. Pass the target document, because a node created by a
    ''' different XmlDocument cannot be appended to it.
    ''' </summary>
    Public Function GenerarEncabezadoXML(ByRef CoReg As String,
                                         ByRef CoRol As Short,
                                         ByRef CoPeriodicidad As Short,
                                         ByRef NuPeriodo As Short,
                                         ByRef NuAno As Short,
                                         Optional ByRef documento As XmlDocument = Nothing) As XmlNode
        Dim docXML As XmlDocument
        If (documento Is Nothing) Then
            docXML = New XmlDocument
        Else
            docXML = documento
        End If

        '----Se obtiene el encabezado
        Dim encaXML As XmlNode = docXML.CreateNode(XmlNodeType.Element, "ENCABEZADO", "")

        Dim NodoAUX As XmlNode = docXML.CreateNode(XmlNodeType.Text, "PERIODICIDAD", "")
        ' The Short is converted implicitly to its decimal text, so a periodicity of 3 becomes
        ' "3".
        NodoAUX.InnerText = CoPeriodicidad
        Dim NodoAUX2 As XmlNode = docXML.CreateNode(XmlNodeType.Element, "PERIODICIDAD", "")
        NodoAUX2.AppendChild(NodoAUX)
        encaXML.AppendChild(NodoAUX2)

        NodoAUX = docXML.CreateNode(XmlNodeType.Text, "PERIODO", "")
        NodoAUX.InnerText = NuPeriodo
        NodoAUX2 = docXML.CreateNode(XmlNodeType.Element, "PERIODO", "")
        NodoAUX2.AppendChild(NodoAUX)
        encaXML.AppendChild(NodoAUX2)

        NodoAUX = docXML.CreateNode(XmlNodeType.Text, "ANIO", "")
        NodoAUX.InnerText = NuAno
        NodoAUX2 = docXML.CreateNode(XmlNodeType.Element, "ANIO", "")
        NodoAUX2.AppendChild(NodoAUX)
        encaXML.AppendChild(NodoAUX2)

        'Creación del reporte XML para el caso de los documentos
        Dim regXML, regNodo2, regNodo3 As XmlNode
        regXML = docXML.CreateNode(XmlNodeType.Element, "ENCARGADO", "")
        regNodo2 = docXML.CreateNode(XmlNodeType.Text, "CO_REGULADO", "")
        regNodo2.InnerText = Trim(CoReg)
        regNodo3 = docXML.CreateNode(XmlNodeType.Element, "CO_REGULADO", "")
        regNodo3.AppendChild(regNodo2)
        regXML.AppendChild(regNodo3)

        regNodo2 = docXML.CreateNode(XmlNodeType.Text, "TIPO_REGULADO", "")
        regNodo2.InnerText = Trim(CoRol)
        regNodo3 = docXML.CreateNode(XmlNodeType.Element, "TIPO_REGULADO", "")
        regNodo3.AppendChild(regNodo2)
        regXML.AppendChild(regNodo3)

        encaXML.AppendChild(regXML)

        GenerarEncabezadoXML = encaXML
        docXML = Nothing
    End Function
    ''' <summary>
    ''' Builds a detached REGULADO node with CO_REGULADO and TIPO_REGULADO in that order. The caller
    ''' appends PAQUETE as the third child, and GenerarReporteXMLDocumental reads the children by
    ''' these positions.
    ''' </summary>
    Public Function GenerarReguladoXML(ByRef CoReg As String,
                                      ByRef CoRol As Short,
                                      ByRef documento As XmlDocument) As XmlNode
        ' The static is overwritten on every call, so nothing carries over between calls; with
        ' documento Nothing, the node belongs to a throwaway document.
        Static docXML As XmlDocument = New XmlDocument
        If (documento Is Nothing) Then
            docXML = New XmlDocument
        Else
            docXML = documento
        End If


        'Creación del reporte XML para el caso de los documentos
        Dim reguXML, reguNodo2, reguNodo3 As XmlNode
        reguXML = docXML.CreateNode(XmlNodeType.Element, "REGULADO", "")
        reguNodo2 = docXML.CreateNode(XmlNodeType.Text, "CO_REGULADO", "")
        reguNodo2.InnerText = Trim(CoReg)
        reguNodo3 = docXML.CreateNode(XmlNodeType.Element, "CO_REGULADO", "")
        reguNodo3.AppendChild(reguNodo2)
        reguXML.AppendChild(reguNodo3)

        reguNodo2 = docXML.CreateNode(XmlNodeType.Text, "TIPO_REGULADO", "")
        reguNodo2.InnerText = Trim(CoRol)
        reguNodo3 = docXML.CreateNode(XmlNodeType.Element, "TIPO_REGULADO", "")
        reguNodo3.AppendChild(reguNodo2)
        reguXML.AppendChild(reguNodo3)

        Return reguXML
    End Function

    ''' <summary>
    ''' Rebuilds DocumentosXML from scratch, replacing the caller's document through ByRef, and
    ''' returns the collected rejection text, which is empty when every file passed. nodos(0) must
    ''' exist; ProcesarArbol checks the count before calling.
    ''' </summary>
    Public Function ProcesarArbolDocumentos(ByRef nodos As TreeNodeCollection,
                          ByRef DocumentosXML As XmlDocument,
                          ByRef CoPeriodicidad As Short,
                          ByRef NuPeriodo As Short,
                          ByRef NuAno As Short) As String
        Dim informacionDocumentalXML As XmlNode
        Static paqueteDocumentalXML As XmlNode = New XmlDocument

        Dim VarRegulado As String
        Dim VarCoRolReguladoSegunDir As Short
        Dim CoPaquete As Short


        Static nombArchivo As String
        ' Each rejection is added here, so the return value holds every failure of this
        ' export; each export starts with none.
        Dim regErrs As String = ""

        'Para el xml
        Dim reguXML As XmlNode
        Dim encaXML As XmlNode
        Dim pi As XmlProcessingInstruction

        DocumentosXML = New XmlDocument

        ' Declares ISO-8859-1 in the XML declaration, which becomes the first child, ahead of the
        ' root appended after the loop.
        pi = DocumentosXML.CreateProcessingInstruction("xml", "version='1.0' encoding='ISO-8859-1'")
        DocumentosXML.AppendChild(pi)

        informacionDocumentalXML = DocumentosXML.CreateNode(XmlNodeType.Element, "INFORMACIONDOCUMENTAL", "")
        ' The header takes the participant code and role from ControlAdminXML, not the regulated
        ' entity of each package.
        encaXML = GenerarEncabezadoXML(ControlAdminXML.CoParticipante, ControlAdminXML.CoRolParticipante, CoPeriodicidad, NuPeriodo, NuAno, DocumentosXML)


        informacionDocumentalXML.AppendChild(encaXML)

        ' Starts the log before the loop so that the rejection messages below are appended to the
        ' same file.
        CrearBitacoraXMLDocumental("\ConvertidorXML.log", "Todos los archivos del proyecto")

        ' Only the children of the first tree node are scanned, and children whose Name lacks
        ' "idPaquete" are skipped without any message.
        For n As Short = 0 To nodos(0).Nodes.Count - 1
            If InStr(nodos(0).Nodes(n).Name, "idPaquete") > 0 Then
                ' The first child's text starts with the "Ubicación: " label, which Mid drops, so
                ' "Ubicación: D:\x\a.pdf" yields "D:\x\a.pdf".
                nombArchivo = Mid(nodos(0).Nodes(n).Nodes(0).Text, Len("Ubicación: ") + 1)
                'Se verifica el tamaño del archivo
                Dim errDoc As String = ""
                If (ValidarDocumento(nombArchivo, errDoc)) Then

                    ' construyo el contenido a exportar
                    VarRegulado = Split(Mid(nodos(0).Nodes(n).Name, Len("idPaquete") + 1), "_")(2)

                    ' The package code lies between the 30-character prefix "Paquete de
                    ' información código " and the first colon of the second child's text. For
                    ' "Paquete de información código 12: ..." the colon is at 33, so 2 characters
                    ' from position 31 give "12". Non-numeric text makes CShort throw.
                    CoPaquete = CShort(Mid(nodos(0).Nodes(n).Nodes(0).NextNode.Text, Len("Paquete de información código ") + 1, InStr(nodos(0).Nodes(n).Nodes(0).NextNode.Text, ":") - 1 - Len("Paquete de información código ")))
                    ' Replaces paqueteDocumentalXML with a new PAQUETE node created by
                    ' DocumentosXML, so each package gets its own node that can be appended below.
                    ProcesarPaqueteDocumental(CoPaquete, nombArchivo, paqueteDocumentalXML, DocumentosXML)

                    VarCoRolReguladoSegunDir = ControlAdminXML.getRolRegulado(VarRegulado)
                    reguXML = GenerarReguladoXML(VarRegulado, VarCoRolReguladoSegunDir, DocumentosXML)

                    reguXML.AppendChild(paqueteDocumentalXML)

                    informacionDocumentalXML.AppendChild(reguXML)

                Else
                    ' ValidarDocumento has already written the reason into errDoc, and a separator
                    ' line and the file name follow it.
                    errDoc += vbNewLine + "-----------------------------------------------------------------------------" + vbNewLine + " Errores en el documento " + nombArchivo + vbNewLine
                    regErrs += errDoc
                    AdjuntarTextoBitacora("\ConvertidorXML.log", errDoc)
                End If
            End If
        Next

        ' The root is attached only after the loop, so until then the document holds just the
        ' declaration.
        DocumentosXML.AppendChild(informacionDocumentalXML)

        Return regErrs

    End Function

    ''' <summary>
    ''' Returns the rejection text from ProcesarArbolDocumentos and hands back the built document
    ''' and target file name through ByRef; it does not write the file. With an empty collection,
    ''' finalXML and NombreArch are left unchanged.
    ''' </summary>
    Public Function ProcesarArbol(ByRef dirDestino As String,
                                  ByRef nodos As Object,
                                  ByRef finalXML As XmlDocument,
                                  ByRef CoPeriodicidad As Short,
                                  ByRef NuPeriodo As Short,
                                  ByRef NuAno As Short,
                                  ByRef NombreArch As String) As String
        Static resum As String
        Static mGenXML As XmlDocument
        If nodos.count > 0 Then
            resum = ProcesarArbolDocumentos(nodos, mGenXML, CoPeriodicidad, NuPeriodo, NuAno)

            ' Mid with start Len gives the last character, and a missing backslash is added so the
            ' name is not joined straight onto the folder.
            If Mid(dirDestino, Len(dirDestino)) <> "\" Then
                dirDestino = dirDestino + "\"
            End If
            ' The name joins participant, role, periodicity, period and year with underscores:
            ' participant P1, role 2, periodicity 1, period 3 and year 5 give "ID_P1_2_1_3_5.xml"
            ' inside dirDestino.
            NombreArch = dirDestino + "ID_" + ControlAdminXML.CoParticipante + "_" + CStr(ControlAdminXML.CoRolParticipante) + "_" + CStr(CoPeriodicidad) + "_" + CStr(NuPeriodo) + "_" + CStr(NuAno) + ".xml"
            finalXML = mGenXML
        Else
            resum = "No ha sido creado ningún proyecto."
        End If
        ProcesarArbol = resum
    End Function
    ''' <summary>
    ''' Builds a PAQUETE node with CO_PAQUETE, NO_ARCHIVO and CONTENIDO and returns it through
    ''' paqueteXML. The whole file is read into memory, so its size is checked with ValidarDocumento
    ''' first.
    ''' </summary>
    Public Sub ProcesarPaqueteDocumental(ByVal CoPaq As Short,
                       ByVal rutaNombre As String,
                       ByRef paqueteXML As XmlNode,
                       ByRef documento As XmlDocument)
        Dim NodoAUX As XmlNode
        Dim NodoAUX2 As XmlNode
        Dim docXML As XmlDocument
        If (documento Is Nothing) Then
            docXML = New XmlDocument
        Else
            docXML = documento
        End If

        paqueteXML = docXML.CreateNode(XmlNodeType.Element, "PAQUETE", "")
        NodoAUX = docXML.CreateNode(XmlNodeType.Text, "CO_PAQUETE", "")
        NodoAUX.InnerText = CoPaq
        NodoAUX2 = docXML.CreateNode(XmlNodeType.Element, "CO_PAQUETE", "")
        NodoAUX2.AppendChild(NodoAUX)
        paqueteXML.AppendChild(NodoAUX2)

        NodoAUX = docXML.CreateNode(XmlNodeType.Text, "NO_ARCHIVO", "")
        'El rutaNombre puede llegar con \ (contenedores) y sin \ (los docId)
        If rutaNombre.EndsWith("\") Then
            ' Path.GetFileName returns an empty string for a path ending in a separator, so the
            ' trailing backslash is removed first: "C:\a\b\" gives "b".
            NodoAUX.InnerText = Path.GetFileName(rutaNombre.Remove(rutaNombre.Length - 1, 1))
        Else
            NodoAUX.InnerText = Path.GetFileName(rutaNombre)
        End If

        NodoAUX2 = docXML.CreateNode(XmlNodeType.Element, "NO_ARCHIVO", "")
        NodoAUX2.AppendChild(NodoAUX)
        paqueteXML.AppendChild(NodoAUX2)

        NodoAUX = docXML.CreateNode(XmlNodeType.Element, "CONTENIDO", "")
        ' Base64 turns every 3 bytes into 4 characters, so a file just under the 1 MB limit
        ' becomes about 1.4 million characters. The temporary element is discarded, and only its
        ' text is copied into the text node appended below.
        NodoAUX.InnerText = Convert.ToBase64String(ReadBinData(rutaNombre))
        NodoAUX2 = docXML.CreateNode(XmlNodeType.Text, "CONTENIDO", "")
        NodoAUX2.InnerText = NodoAUX.InnerText
        NodoAUX = docXML.CreateNode(XmlNodeType.Element, "CONTENIDO", "")
        NodoAUX.AppendChild(NodoAUX2)
        paqueteXML.AppendChild(NodoAUX)
    End Sub

    ''' <summary>
    ''' Returns True for lengths from 1 to MAX_DOC_SIZE minus 1. On rejection descripcion gets the
    ''' reason, and otherwise it is left untouched. A missing or unreadable file raises from
    ''' FileOpen rather than returning False.
    ''' </summary>
    Public Function ValidarDocumento(ByVal rutaNombreArchivo As String, ByRef descripcion As String) As Boolean
        Dim numArchivo As Short
        Dim largo As Integer
        Dim devol As Boolean
        devol = True

        numArchivo = FreeFile() ' OBTENER UN NUMERO DISPONIBLE PARA USARLO
        FileOpen(numArchivo, rutaNombreArchivo, OpenMode.Binary, OpenAccess.Read)
        largo = FileLen(rutaNombreArchivo)
        FileClose(numArchivo)

        If largo <= 0 Then
            descripcion = "No se permite incluir documentos con longitud de cero bytes."
            devol = False
        Else
            If largo >= MAX_DOC_SIZE Then
                descripcion = "No se permite incluir documentos con longitud mayor a " & MAX_DOC_SIZE & " bytes."
                devol = False
            End If
        End If

        Return devol
    End Function
    ''' <summary>
    ''' Reads the whole file into an array sized to its length, and callers limit the size through
    ''' ValidarDocumento.
    ''' </summary>
    Public Function ReadBinData(ByRef rutaNombreArchivo As String) As Byte()
        'Devuelve Binary Array sin limite de tamanho
        Dim datos() As Byte
        Dim numArchivo As Short
        Dim largo As Integer       '   As Long

        numArchivo = FreeFile() ' OBTENER UN NUMERO DISPONIBLE PARA USARLO
        FileOpen(numArchivo, rutaNombreArchivo, OpenMode.Binary, OpenAccess.Read)
        largo = FileLen(rutaNombreArchivo) ' LEE CANTIDAD CARACTERES/BYTES

        ' VB array bounds are inclusive, so the upper bound largo - 1 gives exactly largo bytes
        ' for FileGet to fill.
        ReDim datos(largo - 1)

        ' METER EL ARCHIVO AL ARRAY DE BYTE
        FileGet(numArchivo, datos)

        FileClose(numArchivo)

        Return datos
    End Function
    ''' <summary>
    ''' Summarises an export built by ProcesarArbolDocumentos: it counts REGULADO entries, one per
    ''' exported file, and lists each package code and file name. Children are read by position, so
    ''' it depends on the order in which GenerarReguladoXML and ProcesarPaqueteDocumental create
    ''' them.
    ''' </summary>
    Public Function GenerarReporteXMLDocumental(ByRef carteraXML As XmlDocument, ByRef nombre As String) As String
        Dim strTexto As String

        Dim noRegulados As XmlNodeList = carteraXML.DocumentElement.ChildNodes
        Dim noReg As XmlNode

        Dim datos As XmlNode

        strTexto = ""
        Dim contadorDAtos As Short = 0

        For Each noReg In noRegulados
            ' This name test skips the ENCABEZADO child of the root.
            If noReg.Name = "REGULADO" Then
                contadorDAtos += 1
                strTexto += " - Regulado o Producto: " + noReg.ChildNodes(0).ChildNodes(0).InnerText + vbNewLine

                ' Child 2 is the PAQUETE element, and the name tests pass over CONTENIDO.
                For Each datos In noReg.ChildNodes(2).ChildNodes
                    If datos.Name = "CO_PAQUETE" Then
                        strTexto += "   Código de Paquete: " + datos.ChildNodes(0).InnerText + vbNewLine
                    ElseIf datos.Name = "NO_ARCHIVO" Then
                        strTexto += "   Nombre del documento: " + datos.ChildNodes(0).Value + vbNewLine + vbNewLine
                    End If

                Next


            End If
        Next

        GenerarReporteXMLDocumental = "Archivo: " + nombre + vbNewLine + vbNewLine
        GenerarReporteXMLDocumental = GenerarReporteXMLDocumental + "Número de documentos exportados: " + CStr(contadorDAtos) + vbNewLine + vbNewLine
        GenerarReporteXMLDocumental += strTexto

    End Function
End Module
