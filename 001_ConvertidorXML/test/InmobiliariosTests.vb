''' <summary>
''' Tab 1, Fondos Inmobiliarios, for fund FINM01 (inmuebles 101 and 102, inquilinos 1001-1003),
''' through the form's own routines and ControlCarterasInmobiliarias.
''' </summary>
Public Class InmobiliariosTests

    ''' <summary>
    ''' Layout with the impairment column: code, cost, valuation, impairment, improvements,
    ''' extensions, book value (their sum), financing, occupancy.
    ''' </summary>
    Private Shared ReadOnly Inmuebles() As String = {
        "101" & vbTab & "1000000" & vbTab & "50000" & vbTab & "-10000" & vbTab & "20000,5" & vbTab & "5000" & vbTab & "1065000,5" & vbTab & "0" & vbTab & "95,5",
        "102" & vbTab & "500000" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "500000" & vbTab & "100000" & vbTab & "100"}
    ''' <summary>
    ''' Tenant code, property code and two amounts with a decimal comma, each line ending in a tab;
    ''' 1001 and 1002 rent 101 and 1003 rents 102, matching the fund's properties above.
    ''' </summary>
    Private Shared ReadOnly Inquilinos() As String = {
        "1001" & vbTab & "101" & vbTab & "2500,5" & vbTab & "120,75" & vbTab,
        "1002" & vbTab & "101" & vbTab & "1800" & vbTab & "80" & vbTab,
        "1003" & vbTab & "102" & vbTab & "3000" & vbTab & "200" & vbTab}
    ''' <summary>
    ''' One delinquency line for tenant 1001 on property 101; the 45 is the field the validation
    ''' calls Días de Antigüedad.
    ''' </summary>
    Private Const Moroso As String = "1001" & vbTab & "101" & vbTab & "2500" & vbTab & "-500" & vbTab & "45" & vbTab & "0" & vbTab & "0"
    ''' <summary>
    ''' 30 September of the current year, the last day of the quarter that NuevoPaquete chooses.
    ''' </summary>
    Private Shared ReadOnly FechaCorte As New Date(Now.Year, 9, 30)

    Public Sub New()
        Assert.NotNull(Ventana)
        ' Years are loaded once onto the shared form.
        If Ventana.AnoIMCmbo.Items.Count = 0 Then Llamar("MostrarAños")
    End Sub

    ''' <summary>
    ''' Package 3 for the third quarter of the current year, created as the toolbar does.
    ''' </summary>
    Private Sub NuevoPaquete(ByVal fondo As Integer)
        ' Creating a package disables this combo, so it is enabled again before reuse.
        Ventana.PaqueteIMCmbo.Enabled = True
        ' Going through -1 makes the move to 0 a real index change, so the combo's change handling
        ' runs even when 0 was already selected.
        Ventana.PaqueteIMCmbo.SelectedIndex = -1
        Ventana.PaqueteIMCmbo.SelectedIndex = 0
        ' Index 2 is the third quarter, as the node text checked in CrearYBorrarPaquete confirms.
        Ventana.PeriodoIMCmbo.SelectedIndex = 2
        Ventana.AnoIMCmbo.SelectedIndex = 0
        Ventana.FondosInmobiliariosCmbo.SelectedIndex = fondo
        ' ControlCarterasInmobiliarias keeps this value between calls, so it is set to 0 before
        ' every creation and no earlier test's value reaches iCrearPaqueteIM.
        ControlCarterasInmobiliarias.CoPeriodicidadProyectoIM = 0
        Responder(DialogResult.OK, Sub() Llamar("iCrearPaqueteIM"))
    End Sub

    Private Function Ejecutar(ByVal rutina As String, ByVal ruta As String, Optional ByVal respuesta As DialogResult = DialogResult.OK) As List(Of String)
        ' The form's routines take the source file from ArchOrigenTxt, so the path is written
        ' there before the call.
        Ventana.ArchOrigenTxt.Text = ruta
        Return Responder(respuesta, Sub() Llamar(rutina))
    End Function

    ''' <summary>
    ''' A new package with FINM01's properties, tenants and delinquency files included, as the
    ''' toolbar includes them; returns the delinquency file's path.
    ''' </summary>
    Private Function PaqueteConLosTresArchivos() As String
        ' Fund index 0 is FINM01; the three inclusions run in the order the tree shows them
        ' afterwards.
        NuevoPaquete(0)
        Ejecutar("iIncluirArchivoINMUEBLE", Archivo(".txt", Inmuebles))
        Ejecutar("iIncluirArchivoINQUILINO", Archivo(".txt", Inquilinos))
        Dim morosidad As String = Archivo(".txt", Moroso)
        Ejecutar("iIncluirArchivoMOROSIDAD", morosidad)
        Return morosidad
    End Function

    <Fact>
    Public Sub CrearYBorrarPaquete()
        NuevoPaquete(0)
        ' Double spaces in the node text are collapsed before comparing.
        Assert.Equal("Información Inmobiliaria de SAFI01 para el periodo Tercer trimestre del " & Now.Year, Ventana.ArbolIM.Nodes(0).Text.Replace("  ", " "))
        ' The package combo stays locked while a package is open and is unlocked again by deleting
        ' it.
        Assert.False(Ventana.PaqueteIMCmbo.Enabled)

        Responder(DialogResult.Yes, Sub() Llamar("iBorrarPaqueteIM"))

        Assert.Equal(0, Ventana.ArbolIM.Nodes.Count)
        Assert.True(Ventana.PaqueteIMCmbo.Enabled)
    End Sub

    <Fact>
    Public Sub ValidarInmueblesEInquilinosInformaElExito()
        NuevoPaquete(0)
        Assert.Contains("La validación del Archivo de Inmuebles ha sido exitosa.", Ejecutar("iValidarArchivoInmuebles", Archivo(".txt", Inmuebles)))
        Assert.Contains("La validación del Archivo de Inquilinos ha sido exitosa.", Ejecutar("iValidarArchivoInquilinos", Archivo(".txt", Inquilinos)))
    End Sub

    <Fact>
    Public Sub ValidarInmueblesRegistraCadaFalta()
        Dim lineas() As String = {
            Inmuebles(0).Replace("101" & vbTab & "1000000", "999" & vbTab & "1000000").Replace("0" & vbTab & "95,5", "0,125" & vbTab & "95,5"),
            Inmuebles(1).Replace("100000" & vbTab & "100", "1E5" & vbTab & "100").Replace("500000" & vbTab & "0", "5000x0" & vbTab & "0")}

        ' Validation is called directly with the cut-off date and fund code and returns False when
        ' any line fails; the details go to the text-results log in Temp.
        Assert.False(ControlCarterasInmobiliarias.ValidarArchivoInmuebles(FechaCorte, "FINM01", Archivo(".txt", lineas), 0, Nothing))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 1: El Monto de Financiamiento no puede tener más de 2 decimales.", log)
        Assert.Contains(" - Línea 2: El valor (5000x0) identificado como Costo no corresponde a un formato numérico válido.", log)
        Assert.Contains(" - Línea 2: El Monto de Financiamiento (1E5) está expresado en Notación Científica.", log)
        ' A value in scientific notation is reported only with its own message, not also as a
        ' badly formatted number.
        Assert.DoesNotContain("(1E5) identificado como Monto de Financiamiento", log)
        ' A file holding only code 999 is refused both for the unknown property and because
        ' property 101 has no line.
        Assert.False(ControlCarterasInmobiliarias.ValidarArchivoInmuebles(FechaCorte, "FINM01", Archivo(".txt", Inmuebles(0).Replace("101" & vbTab, "999" & vbTab)), 0, Nothing))
        log = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 1: El Inmueble código 999 no pertenece al fondo FINM01 seleccionado", log)
        Assert.Contains("Falta datos del inmueble código 101 para el fondo FINM01 seleccionado", log)
    End Sub

    <Fact>
    Public Sub ValidarInquilinosRegistraCadaFalta()
        Dim lineas() As String = {Inquilinos(0).Replace("2500,5", "2,5E3"), Inquilinos(1).Replace("1002" & vbTab & "101", "1002" & vbTab & "102"), Inquilinos(2)}

        Assert.False(ControlCarterasInmobiliarias.ValidarArchivoInquilinos("FINM01", Archivo(".txt", lineas), 0, Nothing))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 1: El Monto de Renta(2,5E3) está expresado en Notación Científica.", log)
        ' Run again on the moved tenant alone, so the renting message is read from a log that
        ' holds only this run.
        Assert.False(ControlCarterasInmobiliarias.ValidarArchivoInquilinos("FINM01", Archivo(".txt", Inquilinos(1).Replace("1002" & vbTab & "101", "1002" & vbTab & "102")), 0, Nothing))
        Assert.Contains("El Inquilino código 1002 no renta el inmueble código 102 para FINM01", Bitacora(ARCH_RESULTADOS_TXT))
    End Sub

    <Fact>
    Public Sub ValidarMorosidadRegistraCadaFalta()
        ' The days field 45 becomes 4,5, which is not an integer.
        Assert.False(ControlCarterasInmobiliarias.ValidarArchivoMorosidad(FechaCorte, "FINM01", Archivo(".txt", Moroso.Replace(vbTab & "45" & vbTab, vbTab & "4,5" & vbTab)), 0, Nothing))
        Assert.Contains(" - Línea 1: El valor (4,5) identificado como Días de Antigüedad no corresponde a un número entero válido.", Bitacora(ARCH_RESULTADOS_TXT))

        ' A valid line followed by tenant 2001 on property 201, neither of which belongs to
        ' FINM01.
        Assert.False(ControlCarterasInmobiliarias.ValidarArchivoMorosidad(FechaCorte, "FINM01", Archivo(".txt", Moroso, Moroso.Replace("1001" & vbTab & "101", "2001" & vbTab & "201")), 0, Nothing))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 2: El Inquilino Moroso código 2001 no renta el inmueble código 201 para FINM01", log)
        ' The previous validation wrote a Línea 1 entry and none remains, so each validation
        ' rewrites the log, and a valid line adds nothing to it.
        Assert.DoesNotContain("Línea 1", log)
    End Sub

    <Fact>
    Public Sub IncluirLosTresArchivosYGenerarElXml()
        PaqueteConLosTresArchivos()
        Dim paquete As TreeNode = Ventana.ArbolIM.Nodes.Find("idPaqueteFINM01", True)(0)
        ' A node named ...Paq comes first, then one node per included file, in inclusion order.
        Assert.Equal({"idInfoFINM01Paq", "idInfoFINM01Inmuebles", "idInfoFINM01Inquilinos", "idInfoFINM01Morosidad"}, paquete.Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray())
        Dim salida As String = Destino()

        ' Processing asks for confirmation; Yes lets it export.
        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoInmobiliario"))

        Dim xml As New XmlDocument
        ' The file name ends with the current year of the package created above.
        xml.Load(Path.Combine(salida, "IM_SAFI01_5_4_3_" & Now.Year & ".xml"))
        Assert.Equal("FINM01", xml.SelectSingleNode("//REGULADO/CO_REGULADO").InnerText)
        Dim log As String = Bitacora(ARCH_RESULTADOS_XML)
        Assert.Contains("  Número de Inquilinos presentes: 3", log)
        Assert.Contains("Número de archivos de Morosidad exportados: 1", log)
        ' A successful export clears the package tree.
        Assert.Equal(0, Ventana.ArbolIM.Nodes.Count)
    End Sub

    <Fact>
    Public Sub UnaMorosidadRechazadaSeInformaYNoSeExporta()
        Dim morosidad As String = PaqueteConLosTresArchivos()
        ' Rewritten after inclusion with a non-integer days field, so the export validates it
        ' again and refuses it.
        File.WriteAllLines(morosidad, {Moroso.Replace(vbTab & "45" & vbTab, vbTab & "4,5" & vbTab)})
        Dim salida As String = Destino()

        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoInmobiliario"))

        Assert.Contains(" Errores de validación de Información de Morosidad para FINM01 en " & morosidad, Bitacora(ARCH_RESULTADOS_XML))
        ' A refused package leaves the destination folder empty.
        Assert.Empty(Directory.GetFiles(salida))
    End Sub

    <Fact>
    Public Sub DeclararCeroMorosidadYExcluirUnArchivo()
        NuevoPaquete(0)
        Ejecutar("iIncluirArchivoINMUEBLE", Archivo(".txt", Inmuebles))
        ' No file is passed; the included node declares zero delinquency and shows the
        ' UBICACIONMOROSIDADVACIO text instead of a path.
        Ejecutar("iIncluirArchivoMOROSIDADVacio", "")
        Dim paquete As TreeNode = Ventana.ArbolIM.Nodes.Find("idPaqueteFINM01", True)(0)
        Assert.Equal(UBICACIONMOROSIDADVACIO, paquete.Nodes("idInfoFINM01Morosidad").Text)

        Ventana.ArbolIM.SelectedNode = paquete.Nodes("idInfoFINM01Inmuebles")
        ' Only the selected properties node is removed; the delinquency declaration stays.
        Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoIM"))

        Assert.Null(paquete.Nodes("idInfoFINM01Inmuebles"))
        Assert.NotNull(paquete.Nodes("idInfoFINM01Morosidad"))
        ' A second exclusion, without choosing a node, empties the package and leaves idPadre
        ' selected.
        Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoIM"))
        Assert.Equal(0, Ventana.ArbolIM.Nodes(0).Nodes.Count)
        Assert.Equal("idPadre", Ventana.ArbolIM.SelectedNode.Name)
    End Sub

    <Fact>
    Public Sub UnFondoSinMorosidadNoSeExportaConLaDeOtro()
        PaqueteConLosTresArchivos()
        ' Switching to fund index 1 puts the next inclusions under FINM02 in the same package.
        Ventana.FondosInmobiliariosCmbo.SelectedIndex = 1
        Ejecutar("iIncluirArchivoINMUEBLE", Archivo(".txt", "201" & vbTab & "800000" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "800000" & vbTab & "0" & vbTab & "100",
                                                 "202" & vbTab & "300000" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "300000" & vbTab & "0" & vbTab & "0"))
        Ejecutar("iIncluirArchivoINQUILINO", Archivo(".txt", "2001" & vbTab & "201" & vbTab & "4000" & vbTab & "500" & vbTab))
        ' Three child nodes under FINM02, none of them for delinquency.
        Assert.Equal(3, Ventana.ArbolIM.Nodes.Find("idPaqueteFINM02", True)(0).Nodes.Count)
        Dim salida As String = Destino()

        ' FINM01 is complete, yet the missing delinquency file for FINM02 stops the whole export,
        ' so nothing is written.
        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoInmobiliario"))

        Assert.Contains(" - Para FINM02 se debe proveer un archivo de Morosidad", Bitacora(ARCH_RESULTADOS_XML))
        Assert.Empty(Directory.GetFiles(salida))
    End Sub

    <Fact>
    Public Sub LaListaDeInmueblesEInquilinosSaleDeLaConfiguracion()
        ' Both lists are built from the installed configuration, one tab-separated row per item.
        Dim inmueblesLista As String = ControlCarterasInmobiliarias.ObtenerListaInmuebles()
        Dim inquilinosLista As String = ControlCarterasInmobiliarias.ObtenerListaInquilinos()

        Assert.Contains("FINM01" & vbTab & "Fondo Inmobiliario Uno" & vbTab & "101" & vbTab & "Edificio Central", inmueblesLista)
        Assert.Contains("FINM02" & vbTab & "Fondo Inmobiliario Dos" & vbTab & "202" & vbTab & "Lote Oeste", inmueblesLista)
        Assert.Contains("1003", inquilinosLista)
        Dim desc As String = ""
        ' Installs a copy with 1003 renamed 1009 and reads the list; the Datos file is reinstalled
        ' before asserting, so a failed assertion cannot leave the copy installed for later tests.
        Assert.True(Instalar(Archivo(".config", File.ReadAllText(Path.Combine(Carpeta, "Datos", "Regulados.config")).Replace("1003", "1009")), desc), desc)
        inquilinosLista = ControlCarterasInmobiliarias.ObtenerListaInquilinos()
        Assert.True(Instalar(Path.Combine(Carpeta, "Datos", "Regulados.config"), desc), desc)
        Assert.Contains("1009", inquilinosLista)
        Assert.DoesNotContain("1003", inquilinosLista)
    End Sub

End Class
