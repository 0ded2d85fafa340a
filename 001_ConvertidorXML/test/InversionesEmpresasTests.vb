Imports OfficeOpenXml

''' <summary>
''' Tab 6, Inversiones de Empresas, through the form's own routines and ControlInversionesEmpresas.
''' </summary>
Public Class InversionesEmpresasTests

    ''' <summary>
    ''' Title type, ISIN, issuer, instrument, currency, maturity, investment, products, model and
    ''' product accounts, tab-separated.
    ''' </summary>
    Private Shared ReadOnly Lineas() As String = {
        "1" & vbTab & "CRG0000B12H1" & vbTab & "G" & vbTab & "TP" & vbTab & "CRC" & vbTab & "15/12/2030" & vbTab & "1000000,5" & vbTab & "2500" & vbTab & "12010" & vbTab & "128010",
        "3" & vbTab & "US0378331005" & vbTab & "NA" & vbTab & "AAPL" & vbTab & "USD" & vbTab & "" & vbTab & "500000" & vbTab & "" & vbTab & "16010" & vbTab & ""}

    Public Sub New()
        Assert.NotNull(Ventana)
        ' Tab 6 is selected and Excel reading is turned off, so each test reads text files unless
        ' it turns Excel on.
        Ventana.Tabs.SelectedIndex = 6
        Ventana.IE_chk_usar_excel.Checked = False
    End Sub

    ''' <summary>
    ''' Package 7 for the third quarter of the first year offered, as the user chooses it.
    ''' </summary>
    Private Sub NuevoPaquete()
        ' Creating a package disables these combos, so they are enabled again before reuse.
        Ventana.PaqueteIECombo.Enabled = True
        Ventana.PeriodoIECombo.Enabled = True
        Ventana.AnoIECombo.Enabled = True
        ' Going through -1 makes the choice of 0 a real index change, so the combo's change
        ' handling runs again.
        Ventana.PaqueteIECombo.SelectedIndex = -1
        Ventana.PaqueteIECombo.SelectedIndex = 0
        Ventana.AnoIECombo.SelectedIndex = 0
        ' Period index 2 is the third quarter; products index 0 is SAFI01.
        Ventana.PeriodoIECombo.SelectedIndex = 2
        Ventana.ProductosIECombo.SelectedIndex = 0
        Responder(DialogResult.OK, Sub() Llamar("crearPaqueteIE"))
    End Sub

    ''' <summary>
    ''' Product 0 is SAFI01 and 1 is EMP01, in the order the products combo lists them.
    ''' </summary>
    Private Function Ejecutar(ByVal rutina As String, ByVal producto As Integer, ByVal ruta As String, Optional ByVal reqCapital As String = "") As List(Of String)
        Ventana.ProductosIECombo.SelectedIndex = producto
        Ventana.ArchOrigenTxt.Text = ruta
        ' The capital requirement box is enabled and always overwritten, so the empty default
        ' means none was entered.
        Ventana.txtReqCapital.Enabled = True
        Ventana.txtReqCapital.Text = reqCapital
        ' Yes answers confirmations as well as plain message boxes.
        Return Responder(DialogResult.Yes, Sub() Llamar(rutina))
    End Function

    <Fact>
    Public Sub LosCombosDePaqueteYPeriodoFijanLaFechaDeCorte()
        ' Clearing the periods and moving the package choice through -1 makes choosing package 0
        ' refill the period list.
        Ventana.PaqueteIECombo.SelectedIndex = -1
        Ventana.PeriodoIECombo.Items.Clear()

        Ventana.PaqueteIECombo.SelectedIndex = 0
        Ventana.PeriodoIECombo.SelectedIndex = 1
        Ventana.AnoIECombo.SelectedIndex = 0

        Assert.Equal(4, Ventana.PeriodoIECombo.Items.Count)
        Assert.Equal({"SAFI01 : SAFI Ejemplo S.A.", "EMP01 : Empresa Ejemplo S.A."}, Ventana.ProductosIECombo.Items.Cast(Of Object).Select(Function(p) p.Text).ToArray())
        ' Period index 1 gives 30 June of the selected year, and both the form's investment date
        ' and the module's cut-off date take that value.
        Dim corte As New Date(CInt(Ventana.AnoIECombo.SelectedItem), 6, 30)
        Assert.Equal(corte, ControlAdminXML.FechaDeInversion)
        Assert.Equal(corte, ControlInversionesEmpresas.fechaDeCorte)
    End Sub

    <Fact>
    Public Sub CrearYBorrarPaquete()
        NuevoPaquete()
        Assert.False(Ventana.PaqueteIECombo.Enabled)
        Assert.False(Ventana.PeriodoIECombo.Enabled)
        Assert.False(Ventana._TBPrincipal_Button2.Enabled)

        Dim raiz As TreeNode = Ventana.ArbolIE.Nodes(0)
        ' Creating again while a package exists asks to delete it; Cancel keeps the same root node
        ' object.
        Assert.Equal({"¿Desea eliminar el paquete que estaba editando?"}, Responder(DialogResult.Cancel, Sub() Llamar("crearPaqueteIE")).ToArray())
        Assert.Same(raiz, Ventana.ArbolIE.Nodes(0))

        ' Deleting unlocks the combo and the toolbar button that creation disabled.
        Responder(DialogResult.Yes, Sub() Llamar("borrarPaqueteIE"))

        Assert.Equal(0, Ventana.ArbolIE.Nodes.Count)
        Assert.True(Ventana.PaqueteIECombo.Enabled)
        Assert.True(Ventana._TBPrincipal_Button2.Enabled)
    End Sub

    <Fact>
    Public Sub ValidarInformaElExitoOCadaFalta()
        NuevoPaquete()
        Assert.Contains("La validación del archivo de Inversiones ha sido exitosa.", Ejecutar("validarArchivoIE", 1, Archivo(".txt", Lineas)))

        Ejecutar("validarArchivoIE", 1, Archivo(".txt", Lineas(0).Replace("12010", "99999"), Lineas(1).Replace("USD", "XYZ").Replace("500000", "50a0")))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 1: El Cuenta Contable (99999) debe estar dentro de los códigos de cuentas autorizados", log)
        Assert.Contains(" - Línea 2: El Código de Moneda (XYZ) es inválido, debe estar dentro de la lista de monedas autorizados.", log)
        Assert.Contains(" - Línea 2: El Valor de la Inversión debe ser un valor numérico.", log)
    End Sub

    <Fact>
    Public Sub IncluirExcluirYDeclararSinInversiones()
        ' ControlCarterasFondos keeps this value between tests; it is set to 3 before the package
        ' is created.
        ControlCarterasFondos.CoPeriodicidadProyecto = 3
        NuevoPaquete()

        ' Including EMP01's file shows no message box.
        Assert.Equal(New String() {}, Ejecutar("incluirArchivoIE", 1, Archivo(".txt", Lineas)).ToArray())
        Dim empresa As TreeNode = Ventana.ArbolIE.Nodes.Find("idPaquete_7_EMP01", True)(0)
        ' The second child of the company node counts the file's two lines.
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 2", empresa.Nodes(1).Text)
        ' SAFI01 is refused until a capital requirement is typed.
        Assert.Contains("Debe ingresar el Requerimiento de Capital de la inversión.", Ejecutar("incluirArchivoIE", 0, Archivo(".txt", Lineas)))

        Ventana.ArbolIE.SelectedNode = empresa
        ' Excludes the selected company node, which empties the package and selects idPadre.
        Ejecutar("excluirArchivoIE", 1, "x")
        Assert.Equal(0, Ventana.ArbolIE.Nodes(0).Nodes.Count)
        Assert.Equal("idPadre", Ventana.ArbolIE.SelectedNode.Name)
        ' With nothing left, a second exclusion shows no message box.
        Assert.Empty(Ejecutar("excluirArchivoIE", 1, "x"))

        ' Declaring no investments for EMP01 adds a node counting zero operations; declaring again
        ' is refused.
        Ejecutar("incluirArchivoIEVacio", 1, "")
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 0", Ventana.ArbolIE.Nodes.Find("idPaquete_7_EMP01", True)(0).Nodes(1).Text)
        Assert.Contains("Ya existe un nodo para el regulado seleccionado.", Ejecutar("incluirArchivoIEVacio", 1, ""))
    End Sub

    <Fact>
    Public Sub GuardarConUnPuestoOSAFIYUnaEmpresaSinInversiones()
        NuevoPaquete()
        ' SAFI01 with its file and a requirement of 250, then EMP01 with no investments.
        Ejecutar("incluirArchivoIE", 0, Archivo(".txt", Lineas), "250")
        Ejecutar("incluirArchivoIEVacio", 1, "")
        Dim salida As String = Destino()

        ' No message box shown during processing may start with the error prefix.
        Assert.DoesNotContain(Responder(DialogResult.Yes, Sub() Llamar("procesarArchivoIE")), Function(m) m.StartsWith("Ha ocurrido el error"))

        Dim xml As New XmlDocument
        ' The year in the name is the selected year text, not Now.Year.
        xml.Load(Path.Combine(salida, "IE_SAFI01_5_4_3_" & Ventana.AnoIECombo.Text & ".xml"))
        Dim regulados = xml.SelectNodes("INVERSIONESEMPRESAS/REGULADO")
        ' SAFI01, which holds the two lines, comes first and EMP01 with none second.
        Assert.Equal(2, regulados(0).SelectNodes("PAQUETE/LINEA_INVERSION").Count)
        Assert.Equal(0, regulados(1).SelectNodes("PAQUETE/LINEA_INVERSION").Count)
        Assert.Contains("Número de archivos de inversiones exportadas: 2", Bitacora(ARCH_RESULTADOS_XML))
    End Sub

    ''' <summary>
    ''' A workbook whose first sheet holds the given lines, one cell per field.
    ''' </summary>
    Private Function Libro(ByVal ParamArray filas() As String) As String
        ' Writes the rows with EPPlus into a sheet named Inversiones; row and column indexes start
        ' at 1.
        Dim ruta As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xlsx")
        Using paquete As New ExcelPackage(New FileInfo(ruta))
            Dim hoja = paquete.Workbook.Worksheets.Add("Inversiones")
            For f As Integer = 0 To filas.Length - 1
                Dim campos() As String = filas(f).Split(vbTab)
                ' Exactly ten columns are read, so each line needs at least ten tab-separated
                ' fields; empty fields stay blank cells.
                For c As Integer = 0 To 9
                    If campos(c) <> "" Then hoja.Cells(f + 1, c + 1).Value = campos(c)
                Next
            Next
            paquete.Save()
        End Using
        Return ruta
    End Function

    <Fact>
    Public Sub CadaLibroDeExcelSeLeeDeSuPropioArchivo()
        ' Two workbooks: one with both lines for EMP01 and one with only the second line for
        ' SAFI01.
        Dim libroEmpresa As String = Libro(Lineas)
        Dim libroSAFI As String = Libro(Lineas(1))
        NuevoPaquete()
        ' Excel reading is turned on before validating and including EMP01's workbook.
        Ventana.IE_chk_usar_excel.Checked = True

        Assert.Equal(New String() {"La validación del archivo de Inversiones ha sido exitosa."}, Ejecutar("validarArchivoIE", 1, libroEmpresa).ToArray())
        Ejecutar("incluirArchivoIE", 1, libroEmpresa)
        Ventana.IE_chk_usar_excel.Checked = False
        Ejecutar("incluirArchivoIE", 0, libroSAFI, "250")
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 2", Ventana.ArbolIE.Nodes.Find("idPaquete_7_EMP01", True)(0).Nodes(1).Text)
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 1", Ventana.ArbolIE.Nodes.Find("idPaquete_7_SAFI01", True)(0).Nodes(1).Text)
        Dim salida As String = Destino()

        Responder(DialogResult.Yes, Sub() Llamar("procesarArchivoIE"))

        Dim xml As New XmlDocument
        xml.Load(Path.Combine(salida, "IE_SAFI01_5_4_3_" & Ventana.AnoIECombo.Text & ".xml"))
        ' Each REGULADO's code and line count in file order: the company's two lines, then
        ' SAFI01's one.
        Assert.Equal({"EMP01:2", "SAFI01:1"}, xml.SelectNodes("INVERSIONESEMPRESAS/REGULADO").Cast(Of XmlNode).Select(Function(r) r("CO_REGULADO").InnerText & ":" & r.SelectNodes("PAQUETE/LINEA_INVERSION").Count).ToArray())
    End Sub

End Class
