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

    ''' <summary>
    ''' Shared because it is the package date for every test here, and the date against which
    ''' ValidarArchivo checks operation dates. The 29 November attempt below is the only other date
    ''' used.
    ''' </summary>
    Friend Shared ReadOnly FechaCorte As New Date(2026, 11, 30)

    Public Sub New()
        Assert.NotNull(Ventana)
    End Sub

    ''' <summary>
    ''' A new package for the cut-off date, created as the toolbar's first button does.
    ''' </summary>
    Private Sub NuevoPaquete()
        Ventana.FechaCartera.Enabled = True
        Ventana.FechaCartera.Value = FechaCorte
        Ventana.PaqueteCmbo.SelectedIndex = 0
        Responder(DialogResult.OK, Sub() Llamar("iCrearPaquete"))
    End Sub

    ''' <summary>
    ''' Sets the regulated-entity combo index, source file, value at risk and capital requirement,
    ''' then runs the inclusion answering DialogResult.OK. The tests pass index 0 for SAFI01 and 1
    ''' for FONDO01.
    ''' </summary>
    Private Function Incluir(ByVal regulado As Integer, ByVal ruta As String, ByVal valorRiesgo As String, ByVal reqCapital As String) As List(Of String)
        Ventana.ReguladoCmbo.SelectedIndex = regulado
        Ventana.ArchOrigenTxt.Text = ruta
        Ventana.txtValorRiesgo.Text = valorRiesgo
        Ventana.txtReqCapital.Text = reqCapital
        Return Responder(DialogResult.OK, Sub() Llamar("iIncluirArchivo"))
    End Function

    <Fact>
    Public Sub CrearPaqueteCompruebaLaFechaDeCorte()
        ' The tree is cleared so that the zero-node check reflects only this attempt, not a
        ' package left by an earlier test.
        Ventana.ArbolXML.Nodes.Clear()
        Ventana.FechaCartera.Enabled = True
        Ventana.FechaCartera.Value = New Date(2026, 11, 29)
        Ventana.PaqueteCmbo.SelectedIndex = 0

        ' With 29/11/2026 the routine gives exactly one message, "no es una fecha de corte
        ' regular", and creates nothing. The same steps with 30/11/2026 then produce the root
        ' node.
        Dim mensajes = Responder(DialogResult.No, Sub() Llamar("iCrearPaquete"))

        Assert.Contains("no es una fecha de corte regular", Assert.Single(mensajes))
        Assert.Equal(0, Ventana.ArbolXML.Nodes.Count)
        NuevoPaquete()
        Assert.Equal("Carteras de SAFI01 para la fecha 30/11/2026", Ventana.ArbolXML.Nodes("idPadre").Text)
        Assert.False(Ventana.FechaCartera.Enabled)
        ' A created package disables both the date picker and the second toolbar button.
        ' BorrarPaqueteVaciaElArbol checks that deletion re-enables them.
        Assert.False(Ventana._TBPrincipal_Button2.Enabled)
    End Sub

    <Fact>
    Public Sub BorrarPaqueteVaciaElArbol()
        NuevoPaquete()

        Responder(DialogResult.Yes, Sub() Llamar("iBorrarPaquete"))

        Assert.Equal(0, Ventana.ArbolXML.Nodes.Count)
        Assert.True(Ventana.FechaCartera.Enabled)
        Assert.True(Ventana._TBPrincipal_Button2.Enabled)
    End Sub

    <Fact>
    Public Sub ValidarArchivoDelFormularioInformaElExito()
        Ventana.FechaCartera.Value = FechaCorte
        ' The middle line is blank and the third differs only in 1002 for 1001, and the file still
        ' validates. This shows a blank line between data lines is not an error.
        Ventana.ArchOrigenTxt.Text = Archivo(".txt", LineaBuena, "", LineaBuena.Replace("1001", "1002"))

        Assert.Contains("La validación del archivo de Carteras ha sido exitosa.", Responder(DialogResult.OK, Sub() Llamar("iValidarArchivoCarteras")))
    End Sub

    <Fact>
    Public Sub IncluirArchivoAgregaUnNodoPorReguladoDelPaquete()
        ' As a project of another periodicity leaves it.
        ControlCarterasFondos.CoPeriodicidadProyecto = 4
        NuevoPaquete()

        ' SAFI01 gets a two-line file with value at risk 125.5 and capital requirement 300.
        ' FONDO01 gets one line, 80, and no requirement.
        Assert.Empty(Incluir(0, Archivo(".txt", LineaBuena, LineaBuena), "125.5", "300"))
        Assert.Empty(Incluir(1, Archivo(".txt", LineaBuena), "80", ""))

        Dim safi As TreeNode = Ventana.ArbolXML.Nodes.Find("idPaquete_1_SAFI01", True)(0)
        ' The SAFI node's children at indices 1, 3 and 4 carry the line count and the two amounts,
        ' exactly as typed, with the point kept in 125.5.
        Assert.Equal({"Cantidad de Operaciones presentes en el archivo: 2", "Valor en Riesgo: 125.5", "Requerimiento de Capital: 300"},
                     {safi.Nodes(1).Text, safi.Nodes(3).Text, safi.Nodes(4).Text})
        ' The fund's node has only four children, while the SAFI node has at least five, in line
        ' with the capital requirement being asked only of Puestos and SAFI.
        Assert.Equal(4, Ventana.ArbolXML.Nodes.Find("idPaquete_1_FONDO01", True)(0).Nodes.Count)
        ' The periodicity of 4 set above does not survive: after creating the package and
        ' including files it reads 3, the value the exported header also carries.
        Assert.Equal(3, ControlCarterasFondos.CoPeriodicidadProyecto)
    End Sub

    <Fact>
    Public Sub IncluirArchivoRechazaLoQueElPaqueteNoAdmite()
        NuevoPaquete()
        Dim ruta As String = Archivo(".txt", LineaBuena)

        ' The same one-line file is tried four times. First it is rejected for lacking a capital
        ' requirement, then accepted with 5, then refused as a duplicate node.
        Assert.Contains("Todo Puesto o SAFI debe ingresar el Requerimiento de Capital de la cartera.", Incluir(0, ruta, "10", ""))
        Assert.Empty(Incluir(0, ruta, "10", "5"))
        Assert.Contains("Ya existe un nodo para el regulado seleccionado.", Incluir(0, ruta, "10", "5"))
        Ventana.PaqueteCmbo.SelectedIndex = 1
        ' With the second package selected, the single message names package (2) as one SAFI01
        ' does not deliver.
        Assert.Contains("no está destinado a entregar el paquete seleccionado (2)", Assert.Single(Incluir(0, ruta, "10", "5")))
        ' The first package is selected again, so the form is left as the other tests expect.
        Ventana.PaqueteCmbo.SelectedIndex = 0
    End Sub

    <Fact>
    Public Sub ElRequerimientoDeCapitalSoloSePideAPuestosYSAFI()
        Ventana.ReguladoCmbo.SelectedIndex = 0
        Ventana.txtReqCapital.Text = "300"
        Assert.True(Ventana.txtReqCapital.Enabled)

        ' Switching to the fund disables the capital requirement box and clears the 300 typed for
        ' the SAFI.
        Ventana.ReguladoCmbo.SelectedIndex = 1

        Assert.False(Ventana.txtReqCapital.Enabled)
        Assert.Equal("", Ventana.txtReqCapital.Text)
    End Sub

    <Fact>
    Public Sub ExcluirArchivoQuitaElNodoSeleccionado()
        NuevoPaquete()
        Incluir(1, Archivo(".txt", LineaBuena), "80", "")
        Ventana.ArbolXML.SelectedNode = Ventana.ArbolXML.Nodes.Find("idPaquete_1_FONDO01", True)(0)

        Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivo"))

        Assert.Equal(0, Ventana.ArbolXML.Nodes(0).Nodes.Count)
        ' After the fund's node is removed, the selection returns to the root. Excluding again
        ' with the root selected yields no messages.
        Assert.Equal("idPadre", Ventana.ArbolXML.SelectedNode.Name)
        Assert.Empty(Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivo")))
    End Sub

    <Fact>
    Public Sub GuardarYExportarEscribeElArchivoICYSuBitacora()
        NuevoPaquete()
        Incluir(0, Archivo(".txt", LineaBuena), "125.5", "300")
        Incluir(1, Archivo(".txt", LineaBuena, LineaBuena), "80", "")
        Dim salida As String = Destino()

        ' Processing writes one IC file for the whole package, with one REGULADO per included
        ' entity, in inclusion order: SAFI01, then FONDO01.
        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivo"))

        Dim xml As New XmlDocument
        xml.Load(Path.Combine(salida, "IC_SAFI01_5_3_334_2026.xml"))
        Assert.Equal("3", xml.SelectSingleNode("INFORMACIONCARTERAS/ENCABEZADO/PERIODICIDAD").InnerText)
        Dim regulados As XmlNodeList = xml.SelectNodes("INFORMACIONCARTERAS/REGULADO")
        Assert.Equal({"SAFI01", "FONDO01"}, regulados.Cast(Of XmlNode).Select(Function(r) r("CO_REGULADO").InnerText).ToArray())
        Assert.Equal({"125.5", "300"}, {regulados(0)("MO_VALOR_RIESGO").InnerText, regulados(0)("MO_REQUERIMIENTO_CAPITAL").InnerText})
        ' The line's book value 995000,5, written with a decimal comma, is exported as 995000.5.
        Assert.Equal("995000.5", regulados(0).SelectSingleNode("PAQUETE/LINEA_CARTERA/MO_VALOR_LIBROS").InnerText)
        ' No CO_CUENTA_PRODUCTO element is written for this line.
        Assert.Null(regulados(0).SelectSingleNode("PAQUETE/LINEA_CARTERA/CO_CUENTA_PRODUCTO"))
        ' Three LINEA_CARTERA elements: one from the SAFI's file and two from the fund's.
        Assert.Equal(3, xml.SelectNodes("//LINEA_CARTERA").Count)
        Dim log As String = Bitacora(ARCH_RESULTADOS_XML)
        Assert.Contains("Número de carteras exportadas: 2", log)
        Assert.Contains("Número de operaciones de cartera presentes: 2", log)
        ' A successful export empties the tree.
        Assert.Equal(0, Ventana.ArbolXML.Nodes.Count)
    End Sub

    <Fact>
    Public Sub ElListadoDeCustodiosMuestraLosDeLaConfiguracion()
        Using custodios As New frmCustodios
            custodios.Show()
            ' The custodian list shows three entries from the installed configuration, with
            ' INTERCLEAR first.
            Assert.Equal(3, custodios.LstCustodios.Items.Count)
            Assert.StartsWith("INTERCLEAR", custodios.LstCustodios.Items(0))
        End Using
    End Sub

    <Fact>
    Public Sub ValidarArchivoRechazaLosArchivosQueNoPuedeLeer()
        ' Three files are rejected before any line rule runs: a path that does not exist, a .csv
        ' extension, and a file with only a blank and a whitespace line. Each case writes its own
        ' message to the results log.
        Assert.False(ControlCarterasFondos.ValidarArchivo("/no/existe.txt", FechaCorte))
        Assert.Contains("El archivo '/no/existe.txt' seleccionado no existe.", Bitacora(ARCH_RESULTADOS_TXT))
        Assert.False(ControlCarterasFondos.ValidarArchivo(Archivo(".csv", LineaBuena), FechaCorte))
        Assert.Contains("no es un archivo de Texto", Bitacora(ARCH_RESULTADOS_TXT))
        Assert.False(ControlCarterasFondos.ValidarArchivo(Archivo(".txt", "", "   "), FechaCorte))
        Assert.Contains("No se permite cargar archivos sin líneas.", Bitacora(ARCH_RESULTADOS_TXT))
    End Sub

    <Fact>
    Public Sub ValidarArchivoAplicaLasReglasDeFormatoYCatalogo()
        Dim lineas() As String = {
            LineaBuena,
            LineaBuena.Replace("CRC", "XXX").Replace("1000000", "10a0").Replace("INTERCLEAR", ""),
            LineaBuena.Replace("15/11/2026", "01/12/2026").Replace("995000,5", "995000,555"),
            LineaBuena.Replace(vbTab & "1000000" & vbTab, vbTab & "1E6" & vbTab).Replace("SCR" & vbTab & "AA+", "SCR" & vbTab & "BBB"),
            LineaBuena.Replace(vbTab & "P" & vbTab & "1001", vbTab & "T" & vbTab & "1001").Replace(vbTab & "N" & vbTab, vbTab & "S" & vbTab)}

        Assert.False(ControlCarterasFondos.ValidarArchivo(Archivo(".txt", lineas), FechaCorte))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        ' Line numbers in the log count from 1, and the untouched first line produces no message.
        Assert.DoesNotContain("Línea 1", log)
        Assert.Contains(" - Línea 2: La Moneda (XXX) no es válida.", log)
        Assert.Contains(" - Línea 2: El valor (10a0) identificado como Valor Facial no corresponde a un formato numérico válido.", log)
        Assert.Contains(" - Línea 2: El Custodio no puede ser nulo.", log)
        ' The cut-off date is printed with dashes, 30-11-2026, while the operation date keeps the
        ' slashes it had in the file.
        Assert.Contains(" - Línea 3: La Fecha de Operación (01/12/2026) no debe ser mayor que la Fecha de la Cartera (30-11-2026).", log)
        ' 995000,555 has three decimals, one more than the two allowed.
        Assert.Contains(" - Línea 3: El valor (995000,555) identificado como Costo de Adquisición no puede tener más de 2 decimales.", log)
        Assert.Contains(" - Línea 4: El valor (1E6) identificado como Valor Facial no debe expresarse en notación científica.", log)
        Assert.Contains(" - Línea 4: El Código de la Calificación (BBB) no corresponde a la Sociedad Calificadora especificada (SCR).", log)
        Assert.Contains(" - Línea 5: El Indicador de Recompra (S) no corresponde al Canal de Venta (T).", log)
    End Sub

End Class
