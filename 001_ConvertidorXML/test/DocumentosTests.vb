''' <summary>
''' Tab 2, Información Documental, through the form's own routines.
''' </summary>
Public Class DocumentosTests

    Public Sub New()
        Assert.NotNull(Ventana)
        ' Year choices are loaded once onto the shared form; later test instances find them
        ' already filled.
        If Ventana.AnoDocCmbo.Items.Count = 0 Then Llamar("MostrarAños")
    End Sub

    ''' <summary>
    ''' Package 4 for the second half of the current year, as the toolbar creates it.
    ''' </summary>
    Private Sub NuevoPaquete()
        Ventana.PaqueteDocCmbo.SelectedIndex = 0
        ' Runs the package combo's Leave handler directly, since setting SelectedIndex in code
        ' moves no focus and would not raise Leave.
        Llamar("PaqueteDocCmbo_Leave", Nothing, EventArgs.Empty)
        ' Index 1 is the second half of the year and year index 0 is the current year, so every
        ' package here has the same period.
        Ventana.PeriodoDocCmbo.SelectedIndex = 1
        Ventana.AnoDocCmbo.SelectedIndex = 0
        Ventana.ReguladoDocCmbo.SelectedIndex = 0
        ' Creation shows a message box; OK answers it so the call does not block.
        Responder(DialogResult.OK, Sub() Llamar("iCrearPaqueteDoc"))
    End Sub

    Private Function Incluir(ByVal ruta As String) As List(Of String)
        Ventana.ArchOrigenTxt.Text = ruta
        ' Returns the texts of every message box the inclusion showed; an empty list means it was
        ' accepted without a message.
        Return Responder(DialogResult.OK, Sub() Llamar("iIncluirArchivoDoc"))
    End Function

    <Fact>
    Public Sub CrearYBorrarPaquete()
        NuevoPaquete()
        Assert.StartsWith("Paquetes de Información Documental de SAFI01 para el periodo", Ventana.ArbolDocs.Nodes(0).Text)
        Assert.False(Ventana.PeriodoDocCmbo.Enabled)

        Responder(DialogResult.Yes, Sub() Llamar("iBorrarPaqueteDoc"))

        Assert.Equal(0, Ventana.ArbolDocs.Nodes.Count)
        Assert.True(Ventana.PeriodoDocCmbo.Enabled)
    End Sub

    <Fact>
    Public Sub IncluirValidaElTamanoDelDocumento()
        NuevoPaquete()
        Dim vacio As String = Archivo(".pdf")
        File.WriteAllBytes(vacio, New Byte() {})

        Assert.Contains("No se permite incluir documentos con longitud de cero bytes.", Incluir(vacio))
        Dim grande As String = Archivo(".pdf")
        ' VB array bounds are inclusive, so this writes 1048577 bytes, one more than the limit in
        ' the expected message.
        File.WriteAllBytes(grande, New Byte(1048576) {})
        Assert.Contains("No se permite incluir documentos con longitud mayor a 1048576 bytes.", Incluir(grande))
        Dim abierto As String = Archivo(".pdf", "%PDF-1.4 informe")
        ' An exclusive lock keeps the inclusion from reading the file; Record.Exception absorbs
        ' whatever it throws, and only the node count below is checked.
        Using bloqueo As New FileStream(abierto, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Record.Exception(Sub() Incluir(abierto))
        End Using
        ' None of the three refused files added a node under the package.
        Assert.Equal(0, Ventana.ArbolDocs.Nodes(0).Nodes.Count)

        Assert.Empty(Incluir(Archivo(".pdf", "%PDF-1.4 informe")))
        ' Found by name anywhere in the tree; the one accepted document leaves two child nodes
        ' under the package node.
        Assert.Equal(2, Ventana.ArbolDocs.Nodes.Find("idPaquete_4_SAFI01", True)(0).Nodes.Count)
    End Sub

    <Fact>
    Public Sub ExcluirQuitaElDocumento()
        NuevoPaquete()
        Incluir(Archivo(".pdf", "%PDF-1.4 informe"))
        ' Exclusion acts on the selected node, so the package node is selected first.
        Ventana.ArbolDocs.SelectedNode = Ventana.ArbolDocs.Nodes.Find("idPaquete_4_SAFI01", True)(0)

        Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoDoc"))

        Assert.Equal(0, Ventana.ArbolDocs.Nodes(0).Nodes.Count)
        ' A second exclusion, with nothing left, shows no message box.
        Assert.Empty(Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoDoc")))
    End Sub

    <Fact>
    Public Sub GuardarYExportarIncrustaElDocumento()
        NuevoPaquete()
        Dim documento As String = Archivo(".pdf", "%PDF-1.4 informe")
        Incluir(documento)
        Dim salida As String = Destino()

        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoDoc"))

        Dim xml As New XmlDocument
        ' The export file name ends with the current year of the package created above.
        xml.Load(Path.Combine(salida, "ID_SAFI01_5_5_2_" & Now.Year & ".xml"))
        Dim paquete As XmlNode = xml.SelectSingleNode("INFORMACIONDOCUMENTAL/REGULADO/PAQUETE")
        Assert.Equal(Path.GetFileName(documento), paquete("NO_ARCHIVO").InnerText)
        ' CONTENIDO holds the document's bytes as Base64.
        Assert.Equal(File.ReadAllBytes(documento), Convert.FromBase64String(paquete("CONTENIDO").InnerText))
        Assert.Contains("Número de documentos exportados: 1", Bitacora(ARCH_RESULTADOS_XML))
    End Sub

    <Fact>
    Public Sub UnaExportacionRechazadaNoAfectaALaSiguiente()
        NuevoPaquete()
        Dim cambiado As String = Archivo(".pdf", "%PDF-1.4 informe")
        Incluir(cambiado)
        ' Emptied after inclusion, so only a check made again at export time can catch it.
        File.WriteAllBytes(cambiado, New Byte() {})
        Dim salida As String = Destino()
        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoDoc"))
        Assert.Contains("No se permite incluir documentos con longitud de cero bytes.", Bitacora(ARCH_RESULTADOS_XML))

        ' A new package exporting to the same folder shows that the refused export left nothing
        ' blocking the next one.
        NuevoPaquete()
        Incluir(Archivo(".pdf", "%PDF-1.4 informe"))
        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoDoc"))

        Assert.True(File.Exists(Path.Combine(salida, "ID_SAFI01_5_5_2_" & Now.Year & ".xml")))
    End Sub

End Class
