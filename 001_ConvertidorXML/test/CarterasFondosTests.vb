''' <summary>
''' Tab 0, Carteras de Fondos, SAFIs y Puestos: ControlCarterasFondos as the form's handlers call it.
''' </summary>
Public Class CarterasFondosTests

    ''' <summary>
    ''' 34 tab-separated columns, as ControlParseCarteras reads them, in the users' regional format.
    ''' </summary>
    Friend Const LineaBuena As String = "15/11/2026" & vbTab & "P" & vbTab & "1001" & vbTab & "1" & vbTab & "G" & vbTab & "Gobierno" & vbTab &
        "TP" & vbTab & "Título de propiedad" & vbTab & "1" & vbTab & "1" & vbTab & "SCR" & vbTab & "AA+" & vbTab & "CRC" & vbTab & "N" & vbTab &
        "15/11/2030" & vbTab & "3" & vbTab & "8,5" & vbTab & "0" & vbTab & "1000000" & vbTab & "995000,5" & vbTab & "0" & vbTab & "0" & vbTab &
        "0" & vbTab & "995000,5" & vbTab & "1250,75" & vbTab & "0" & vbTab & "INTERCLEAR" & vbTab & "CRG0000B12H1" & vbTab & "S1" & vbTab &
        "P" & vbTab & "CA" & vbTab & "12010" & vbTab & vbTab

    Friend Shared ReadOnly FechaCorte As New Date(2026, 11, 30)

    Public Sub New()
        Assert.NotNull(Ventana)
    End Sub

    <Fact>
    Public Sub ValidarArchivoAceptaUnArchivoCorrecto()
        Dim numLineas As Short
        Dim paquete As EntidadPaqCartera = Nothing

        Assert.True(ControlCarterasFondos.ValidarArchivo(Archivo(".txt", LineaBuena, "", LineaBuena.Replace("1001", "1002")), FechaCorte, numLineas, paquete))

        Assert.Equal(2, numLineas)
        Assert.Equal(2, paquete.numCarteras)
        Assert.Equal(995000.5D, paquete.getLineaCartera(1).moValorLibros)
    End Sub

    <Fact>
    Public Sub ValidarArchivoRegistraCadaFaltaDeLaLinea()
        Dim mala As String = LineaBuena.Replace("CRC", "XXX").Replace("1000000", "10a0").Replace("INTERCLEAR", "")

        Assert.False(ControlCarterasFondos.ValidarArchivo(Archivo(".txt", LineaBuena, mala), FechaCorte, 0, Nothing))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 2: La Moneda (XXX) no es válida.", log)
        Assert.Contains(" - Línea 2: El valor (10a0) identificado como Valor Facial no corresponde a un formato numérico válido.", log)
        Assert.Contains(" - Línea 2: El Custodio no puede ser nulo.", log)
        Assert.DoesNotContain("Línea 1", log)
    End Sub

    <Fact>
    Public Sub ProcesarArbolGeneraUnReguladoPorArchivoDelArbol()
        Dim arbol As New TreeView
        Dim ruta As String = Archivo(".txt", LineaBuena, LineaBuena.Replace("1001", "1002"))
        arbol.Nodes.Add("idPadre", "Carteras")
        With arbol.Nodes(0).Nodes.Add("idPaquete_1_SAFI01", "SAFI01 : SAFI Ejemplo S.A.").Nodes
            .Add("idInfo1Path", "Ubicación: " & ruta)
            .Add("idInfo1Lineas", "Cantidad de Operaciones presentes en el archivo: 2")
            .Add("idInfo1Paq", "Paquete de información código 1 : Carteras de fondos y SAFI")
            .Add("idInfo1VerAbs", "Valor en Riesgo: 125.5")
            .Add("idInfo1ReqCap", "Requerimiento de Capital: 300")
        End With
        Dim xml As XmlDocument = Nothing
        Dim nombre As String = ""

        Assert.Equal("", ControlCarterasFondos.ProcesarArbol("/salida", arbol.Nodes, FechaCorte, xml, nombre))

        Assert.Equal("/salida\IC_SAFI01_5_3_334_2026.xml", nombre)
        Dim regulado As XmlNode = xml.SelectSingleNode("INFORMACIONCARTERAS/REGULADO")
        Assert.Equal("3", xml.SelectSingleNode("INFORMACIONCARTERAS/ENCABEZADO/PERIODICIDAD").InnerText)
        Assert.Equal("SAFI01", regulado("CO_REGULADO").InnerText)
        Assert.Equal("125.5", regulado("MO_VALOR_RIESGO").InnerText)
        Assert.Equal("300", regulado("MO_REQUERIMIENTO_CAPITAL").InnerText)
        Assert.Equal(2, regulado.SelectNodes("PAQUETE/LINEA_CARTERA").Count)
        Assert.Equal("995000.5", regulado.SelectSingleNode("PAQUETE/LINEA_CARTERA/MO_VALOR_LIBROS").InnerText)
        Assert.Null(regulado.SelectSingleNode("PAQUETE/LINEA_CARTERA/CO_CUENTA_PRODUCTO"))
        Assert.Contains("Número de operaciones de cartera presentes: 2", ControlCarterasFondos.GenerarReporteXMLCarteras(xml, nombre))
    End Sub

End Class
