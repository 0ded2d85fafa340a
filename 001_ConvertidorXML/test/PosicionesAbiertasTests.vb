''' <summary>
''' Tab 3, Posiciones Abiertas a Plazo, through the form's own routines and ControlPosicionesAbiertas.
''' </summary>
Public Class PosicionesAbiertasTests

    ''' <summary>
    ''' The line has 17 tab-separated fields. Dates use dd/MM/yyyy, the amount uses a comma decimal,
    ''' and the last field is the ISIN checked in the XML.
    ''' </summary>
    Friend Const LineaBuena As String = "B" & vbTab & "C" & vbTab & "ML" & vbTab & "123" & vbTab & "15/11/2026" & vbTab & "15/12/2026" & vbTab &
        "CRC" & vbTab & "1500000,5" & vbTab & "G" & vbTab & "G" & vbTab & "15/12/2030" & vbTab & "CLI1" & vbTab & "CJ" & vbTab &
        "3101123456" & vbTab & "Cliente Uno" & vbTab & "PB01" & vbTab & "CRG0000B12H1"
    Private Shared ReadOnly FechaCorte As New Date(2026, 11, 30)

    Public Sub New()
        Assert.NotNull(Ventana)
    End Sub

    ''' <summary>
    ''' Form routines are called by name with no sender or event args. Combo index 0 selects the
    ''' package with code 5, as the node name idPaquete_5_SAFI01 shows.
    ''' </summary>
    Private Sub NuevoPaquete()
        Ventana.DTPFechaPA.Enabled = True
        Ventana.DTPFechaPA.Value = FechaCorte
        Ventana.PaquetePACmbo.SelectedIndex = 0
        Responder(DialogResult.OK, Sub() Llamar("iCrearPaquetePA"))
    End Sub

    ''' <summary>
    ''' Chooses the regulated entity by combo index, sets the source path, and answers Yes to any
    ''' confirmation. In these tests index 0 yields SAFI01 and index 1 yields FONDO01.
    ''' </summary>
    Private Function Ejecutar(ByVal rutina As String, ByVal regulado As Integer, ByVal ruta As String) As List(Of String)
        Ventana.ReguladoPACmbo.SelectedIndex = regulado
        Ventana.ArchOrigenTxt.Text = ruta
        Return Responder(DialogResult.Yes, Sub() Llamar(rutina))
    End Function

    <Fact>
    Public Sub CrearPaqueteCompruebaLaFechaDeCorteYBorrarLoVacia()
        Ventana.ArbolPA.Nodes.Clear()
        Ventana.DTPFechaPA.Enabled = True
        Ventana.DTPFechaPA.Value = FechaCorte.AddDays(-1)
        Ventana.PaquetePACmbo.SelectedIndex = 0
        ' Single requires that exactly one message appears, the non-cut-off warning. Answering No
        ' creates nothing.
        Assert.Contains("no es una fecha de corte regular", Assert.Single(Responder(DialogResult.No, Sub() Llamar("iCrearPaquetePA"))))
        Assert.Equal(0, Ventana.ArbolPA.Nodes.Count)

        NuevoPaquete()
        Assert.EndsWith("con corte 30/11/2026", Ventana.ArbolPA.Nodes(0).Text)
        ' Deleting the package, confirmed with Yes, empties the tree and re-enables the date
        ' picker for the next package.
        Responder(DialogResult.Yes, Sub() Llamar("iBorrarPaquetePA"))

        Assert.Equal(0, Ventana.ArbolPA.Nodes.Count)
        Assert.True(Ventana.DTPFechaPA.Enabled)
    End Sub

    <Fact>
    Public Sub ValidarInformaElExito()
        NuevoPaquete()
        Assert.Contains("La validación del archivo de Posiciones Abiertas ha sido exitosa.", Ejecutar("iValidarArchivoPA", 0, Archivo(".txt", LineaBuena)))

        Dim latino As String = Archivo(".txt")
        ' The file is written in ISO-8859-1 with accented letters. The assertion below only holds
        ' if ValidarPA reads that encoding, so that "Núñez" survives intact.
        File.WriteAllText(latino, LineaBuena.Replace("Cliente Uno", "Cliente Núñez"), Text.Encoding.GetEncoding("ISO-8859-1"))
        Dim paquete As EntidadPaqPosAbierta = Nothing
        ' The package argument is filled by reference: paquete starts as Nothing and holds the
        ' parsed lines afterwards, and the single line is read with index 1.
        Assert.True(ControlPosicionesAbiertas.ValidarPA(latino, FechaCorte, "", 0, paquete))
        Assert.Equal("Cliente Núñez", paquete.getLineaPA(1).noCliente)
    End Sub

    <Fact>
    Public Sub ValidarRegistraCadaFalta()
        Dim mala As String = LineaBuena.Replace("15/11/2026", "2026-11-15").Replace("1500000,5", "1,5E6").Replace("PB01", "PB99").Replace("CRC", "XXX")

        ' Nothing is passed for the package because only the result and the log are checked.
        Assert.False(ControlPosicionesAbiertas.ValidarPA(Archivo(".txt", mala), FechaCorte, "", 0, Nothing))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 1: El valor (2026-11-15) identificado como Fecha de la Operación no es una fecha válida con el formato dd/MM/yyyy. Posible diferencia de configuración regional: el valor parece estar en formato yyyy-MM-dd", log)
        Assert.Contains(" - Línea 1: El Monto a Plazo (1,5E6) no debe expresarse en notación científica.", log)
        Assert.Contains(" - Línea 1: El Código de Puesto Contraparte (PB99) no es válido.", log)
        Assert.Contains(" - Línea 1: El Código de Moneda (XXX) no es válido.", log)
    End Sub

    <Fact>
    Public Sub IncluirYExcluirArchivos()
        NuevoPaquete()
        Dim abierto As String = Archivo(".txt", LineaBuena)
        ' FileShare.None keeps the include routine from opening the file. Record.Exception absorbs
        ' anything that escapes, and the assertion after the block shows that no node was added.
        Using bloqueo As New FileStream(abierto, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Record.Exception(Sub() Ejecutar("iIncluirArchivoPA", 0, abierto))
        End Using
        Assert.Equal(0, Ventana.ArbolPA.Nodes(0).Nodes.Count)
        ' The second line differs only in the field holding 123, so both lines are counted, giving
        ' 2.
        Ejecutar("iIncluirArchivoPA", 0, Archivo(".txt", LineaBuena, LineaBuena.Replace("123", "124")))
        Dim nodo As TreeNode = Ventana.ArbolPA.Nodes.Find("idPaquete_5_SAFI01", True)(0)
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 2", nodo.Nodes(1).Text)

        Ventana.ArbolPA.SelectedNode = nodo
        Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoPA"))

        Assert.Equal(0, Ventana.ArbolPA.Nodes(0).Nodes.Count)
        ' After the exclusion the selection falls back to the root idPadre node. Excluding again
        ' with the root selected shows no message.
        Assert.Equal("idPadre", Ventana.ArbolPA.SelectedNode.Name)
        Assert.Empty(Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoPA")))
    End Sub

    <Fact>
    Public Sub UnParticipanteSoloTieneUnNodoPorPaquete()
        NuevoPaquete()
        Assert.Empty(Ejecutar("iIncluirArchivoPA", 0, Archivo(".txt", LineaBuena)))
        ' A zero-operations declaration takes a participant's node just as an included file does.
        Assert.Empty(Ejecutar("iIndicarCeroOperaciones", 1, ""))

        ' Each participant may have only one node, so both a repeated file and a repeated
        ' declaration are refused, and the count stays at 2.
        Assert.Contains("Ya existe un nodo para el Participante/Producto seleccionado.", Ejecutar("iIncluirArchivoPA", 0, Archivo(".txt", LineaBuena)))
        Assert.Contains("Ya existe un nodo para el Participante/Producto seleccionado.", Ejecutar("iIndicarCeroOperaciones", 1, ""))
        Assert.Equal(2, Ventana.ArbolPA.Nodes(0).Nodes.Count)
    End Sub

    <Fact>
    Public Sub GuardarYExportarConUnArchivoYUnaDeclaracionSinOperaciones()
        NuevoPaquete()
        Ejecutar("iIncluirArchivoPA", 0, Archivo(".txt", LineaBuena, LineaBuena.Replace("123", "124")))
        Ejecutar("iIndicarCeroOperaciones", 1, "")
        Assert.Equal("No hay información de Posiciones Abiertas que reportar.", Ventana.ArbolPA.Nodes.Find("idPaquete_5_FONDO01", True)(0).Nodes(1).Text)
        Dim salida As String = Destino()

        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoPA"))

        Dim xml As New XmlDocument
        ' The name is fixed by the SAFI01 package created for 30/11/2026 in NuevoPaquete.
        xml.Load(Path.Combine(salida, "PA_SAFI01_5_3_334_2026.xml"))
        Dim regulados As XmlNodeList = xml.SelectNodes("INFORMACIONPOSICIONESABIERTASPLAZO/REGULADO")
        ' REGULADO elements follow the order of inclusion. SAFI01 carries both file lines and
        ' FONDO01 carries none.
        Assert.Equal({"SAFI01", "FONDO01"}, regulados.Cast(Of XmlNode).Select(Function(r) r("CO_REGULADO").InnerText).ToArray())
        Assert.Equal(2, regulados(0).SelectNodes("PAQUETE/LINEA_POS_ABIERTA").Count)
        Assert.Equal("CRG0000B12H1", regulados(0).SelectSingleNode("PAQUETE/LINEA_POS_ABIERTA/CO_ISIN").InnerText)
        Assert.Equal(0, regulados(1).SelectNodes("PAQUETE/LINEA_POS_ABIERTA").Count)
        Assert.Contains("No hay Operaciones Abiertas a Plazo que reportar.", Bitacora(ARCH_RESULTADOS_XML))
    End Sub

    <Fact>
    Public Sub UnArchivoRechazadoNoSeOcultaTrasOtroValido()
        NuevoPaquete()
        Dim primero As String = Archivo(".txt", LineaBuena)
        Ejecutar("iIncluirArchivoPA", 0, primero)
        Ejecutar("iIncluirArchivoPA", 1, Archivo(".txt", LineaBuena))
        ' The first file is overwritten with an invalid currency after it was included. Processing
        ' then logs that file's errors and writes no XML, even though the second file is valid.
        File.WriteAllLines(primero, {LineaBuena.Replace("CRC", "XXX")})
        Dim salida As String = Destino()

        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoPA"))

        Assert.Contains(" Errores en el archivo de Operaciones Abiertas " & primero, Bitacora(ARCH_RESULTADOS_XML))
        Assert.Empty(Directory.GetFiles(salida))
    End Sub

End Class
