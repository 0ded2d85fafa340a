Imports OfficeOpenXml

''' <summary>
''' Tab 5, Operaciones Internacionales: the toolbar's handlers on the form's own controller.
''' </summary>
Public Class OperacionesInternacionalesTests

    ''' <summary>
    ''' 15 tab-separated columns, as ArchivoTexto reads them.
    ''' </summary>
    Private Const LineaBuena As String = "OP1" & vbTab & "1" & vbTab & "30/11/2026" & vbTab & "02/12/2026" & vbTab & "1" & vbTab & "US0378331005" & vbTab &
        "1000" & vbTab & "1500,25" & vbTab & "100" & vbTab & "3" & vbTab & "3-101-123456" & vbTab & "" & vbTab & "USD" & vbTab & "Custodio X" & vbTab & "Broker Y"
    ''' <summary>
    ''' The cut-off is 30/11/2026, the same date LineaBuena carries in its third field, so a line
    ''' made from it matches the package date. Tests move this date or that field to produce the
    ''' non-cut-off cases.
    ''' </summary>
    Private Shared ReadOnly FechaCorte As New Date(2026, 11, 30)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this check runs before every test. It fails
    ''' early if the shared form Ventana is not available.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(Ventana)
    End Sub

    ''' <summary>
    ''' The form's own controller of the international operations.
    ''' </summary>
    Private Function Controlador() As NORREVAN.ROII.CntrlOperacionesInternacionales.CntrlOperacionesInternacionales
        ' Reads the form's private instance field cntrlOperInter by reflection, so the tests
        ' inspect the same controller object that the handlers change. If the field is renamed,
        ' GetField returns Nothing and GetValue throws.
        Return GetType(frmPrincipal).GetField("cntrlOperInter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Ventana)
    End Function

    ''' <summary>
    ''' Invokes a form handler by name, as a click would, with a Nothing sender and EventArgs.Empty.
    ''' The respuesta value answers any confirmation the handler asks, and the texts Responder
    ''' collects are returned so tests can assert on them.
    ''' </summary>
    Private Function Boton(ByVal manejador As String, Optional ByVal respuesta As DialogResult = DialogResult.Yes) As List(Of String)
        Return Responder(respuesta, Sub() Llamar(manejador, Nothing, EventArgs.Empty))
    End Function

    ''' <summary>
    ''' Clears the three combos before the tab's Enter handler runs. The date picker and the Excel
    ''' checkbox are set after that handler, so whatever it left in them is overridden, and the
    ''' package is then created by answering OK.
    ''' </summary>
    Private Sub NuevoPaquete()
        Ventana.ROII_reguladoCmbo.SelectedIndex = -1
        Ventana.ROII_paqueteCmbo.SelectedIndex = -1
        Ventana.ROII_rolIntermediarioCmbo.SelectedIndex = -1
        Llamar("_Tabs_TabPage5_Enter", Nothing, EventArgs.Empty)
        Ventana.ROII_dtpicker.Enabled = True
        Ventana.ROII_dtpicker.Value = FechaCorte
        Ventana.ROII_chk_usar_excel.Checked = False
        Boton("ROII_crearPaquete_Click", DialogResult.OK)
    End Sub

    ''' <summary>
    ''' An empty returned list means the include handler showed no message. The tests read that as
    ''' the file being accepted.
    ''' </summary>
    Private Function Incluir(ByVal ruta As String) As List(Of String)
        Ventana.ArchOrigenTxt.Text = ruta
        Return Boton("ROII_incluirArchivo_Click")
    End Function

    <Fact>
    Public Sub CrearPaquetePreparaElControladorYBorrarLoReinicia()
        NuevoPaquete()

        Assert.Equal("Paquete de Operaciones Internacionales de SAFI01 para el periodo con corte 30/11/2026", Ventana.ArbolROII.Nodes(0).Text)
        Assert.False(Ventana.ROII_dtpicker.Enabled)
        Dim cntrl = Controlador()
        ' Each value goes through CStr so that numeric and string members fit one string array.
        ' The node name idPaquete_8_SAFI01 in later tests is built from coPaquete 8 and coRegulado
        ' SAFI01.
        Assert.Equal({"3", "11", "8", "SAFI01", "5"}, {CStr(cntrl.periodicidad), CStr(cntrl.periodo), cntrl.coPaquete, cntrl.coRegulado, cntrl.coRol})

        Boton("ROII_borrarPaquete_Click")

        Assert.Equal(0, Ventana.ArbolROII.Nodes.Count)
        Assert.True(Ventana.ROII_dtpicker.Enabled)
        ' NotSame shows that deleting the package replaces the controller with a new instance
        ' rather than clearing it.
        Assert.NotSame(cntrl, Controlador())
    End Sub

    <Fact>
    Public Sub UnaFechaQueNoEsDeCorteSeConfirma()
        Ventana.ArbolROII.Nodes.Clear()
        Ventana.ROII_dtpicker.Enabled = True
        Ventana.ROII_dtpicker.Value = FechaCorte.AddDays(-3)

        ' 27/11/2026 is not a cut-off date, so creation asks for confirmation. Answering No leaves
        ' the tree empty. Answering Yes still gives periodo 11.
        Assert.Contains("La fecha que ha especificado no es una fecha de corte regular. ¿Desea continuar?", Boton("ROII_crearPaquete_Click", DialogResult.No))
        Assert.Equal(0, Ventana.ArbolROII.Nodes.Count)
        Boton("ROII_crearPaquete_Click", DialogResult.Yes)
        Assert.Equal(11, Controlador().periodo)
    End Sub

    <Fact>
    Public Sub ValidarInformaElExitoOCadaFaltaPorLinea()
        NuevoPaquete()
        Ventana.ArchOrigenTxt.Text = Archivo(".txt", LineaBuena)
        Assert.Contains("La validación del archivo de Operaciones Internacionales ha sido exitosa.", Boton("ROII_validarPaquete_Click"))

        Ventana.ArchOrigenTxt.Text = Archivo(".txt", LineaBuena, LineaBuena.Replace("30/11/2026", "29/11/2026").Replace("OP1", "OP2"), LineaBuena.Replace("USD", "XYZ").Replace("OP1", "OP3"))
        Boton("ROII_validarPaquete_Click")

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains(" - Línea 2: El campo 'Fecha de negociación' debe ser igual a la fecha de corte 30-11-2026", log)
        Assert.Contains(" - Línea 3: El campo 'Moneda de liquidación' reporta un código de moneda (XYZ) que no pertenece a la norma ISO 4217", log)
        ' Validation alone does not attach the file to the controller.
        Assert.Null(Controlador().archivo)
    End Sub

    <Fact>
    Public Sub IncluirUnSoloArchivoYExcluirlo()
        NuevoPaquete()
        Assert.Empty(Incluir(Archivo(".txt", LineaBuena, LineaBuena.Replace("OP1", "OP2"))))
        Dim nodo As TreeNode = Ventana.ArbolROII.Nodes.Find("idPaquete_8_SAFI01", True)(0)
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 2", nodo.Nodes(1).Text)
        ' Only one file is allowed per package, so a second include is refused with a message.
        Assert.Contains("Ya existe un archivo en el paquete de Operaciones Internacionales.", Incluir(Archivo(".txt", LineaBuena)))

        Ventana.ArbolROII.SelectedNode = nodo
        Boton("ROII_excluirArchivo_Click")

        Assert.Equal(0, Ventana.ArbolROII.Nodes(0).Nodes.Count)
    End Sub

    <Fact>
    Public Sub GenerarXmlDesdeUnLibroDeExcel()
        ' A GUID name keeps repeated runs from sharing a workbook.
        Dim libro As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xlsx")
        Using paquete As New ExcelPackage(New FileInfo(libro))
            Dim hoja = paquete.Workbook.Worksheets.Add("Operaciones")
            ' Row 1 holds headers and row 2 holds data. Here the dates are real Date values and
            ' the amounts are numbers, unlike the comma-decimal text in LineaBuena.
            Dim fila() As Object = {"OP1", "1", FechaCorte, New Date(2026, 12, 2), "1", "US0378331005", 1000.5, 1500.25, 100, "3", "3-101-123456", Nothing, "USD", "Custodio X", "Broker Y"}
            For c As Integer = 1 To 15
                hoja.Cells(1, c).Value = "Campo " & c
                hoja.Cells(2, c).Value = fila(c - 1)
            Next
            hoja.Cells("C2:D2").Style.Numberformat.Format = "dd/mm/yyyy"
            paquete.Save()
        End Using
        NuevoPaquete()
        ' The checkbox is on only while including, so the include reads the workbook. It is
        ' switched off before generating.
        Ventana.ROII_chk_usar_excel.Checked = True
        Assert.Empty(Incluir(libro))
        Ventana.ROII_chk_usar_excel.Checked = False
        Dim salida As String = Destino()

        Boton("ROII_generarXML_Click")

        Dim xml As New XmlDocument
        ' The name's parts, SAFI01, 5, 3, 11 and 2026, match coRegulado, coRol, periodicidad,
        ' periodo and the cut-off year.
        xml.Load(Path.Combine(salida, "OI_SAFI01_5_3_11_2026.xml"))
        ' The Excel doubles 1500.25 and 1000.5 come out with a point decimal.
        Assert.Equal("1500.25", xml.SelectSingleNode("//LINEA_OPERACION/MO_TRANSADO").InnerText)
        Assert.Equal("1000.5", xml.SelectSingleNode("//LINEA_OPERACION/MO_FACIAL").InnerText)
        Assert.Contains("Número de Operaciones presentes: 1", Bitacora(ARCH_RESULTADOS_XML))
        ' Generating the XML clears the package tree.
        Assert.Equal(0, Ventana.ArbolROII.Nodes.Count)
    End Sub

End Class
