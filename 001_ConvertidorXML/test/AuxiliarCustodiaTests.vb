''' <summary>
''' Tab 4, Auxiliar de Custodia: the form's own routines, and the 002 library's rules as the program
''' reaches them through CntrlValidacionesAClocal.
''' </summary>
Public Class AuxiliarCustodiaTests

    ''' <summary>
    ''' 14 columns: depositary, its name, securities account, internal account, identification
    ''' type and number, client, client type, ISIN, issuer, settlement price, face and book value,
    ''' instrument state.
    ''' </summary>
    Friend Const LineaLocal As String = "CEL" & vbTab & "" & vbTab & "123456789012345" & vbTab & "INT001" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab &
        "CRG0000B12H1" & vbTab & "Gobierno de Costa Rica" & vbTab & "100,5" & vbTab & "1000000" & vbTab & "995000" & vbTab & "DI"
    ''' <summary>
    ''' The international counterpart of LineaLocal: it fills every column, and its identification
    ''' number has the dashed form that the Jurídica rule for type 3 needs. That is why removing the
    ''' dashes in the library-rules test produces the 3-TTT-CCCCCC message.
    ''' </summary>
    Friend Const LineaInternacional As String = "CIN" & vbTab & "Euroclear" & vbTab & "ACC1" & vbTab & "INT002" & vbTab & "3" & vbTab & "3-101-123456" & vbTab &
        "Empresa X" & vbTab & "PJ" & vbTab & "US0378331005" & vbTab & "Apple Inc" & vbTab & "150" & vbTab & "1000" & vbTab & "1500" & vbTab & "DI"
    ''' <summary>
    ''' Each package in these tests is created for this date. The tree text "con corte 30/11/2026"
    ''' and the output file names asserted below depend on it.
    ''' </summary>
    Private Shared ReadOnly FechaCorte As New Date(2026, 11, 30)

    ''' <summary>
    ''' Each test instance stops at once if the shared form is not available, because every test
    ''' drives Ventana's controls.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(Ventana)
    End Sub

    ''' <summary>
    ''' The date picker is enabled first because a created package leaves it disabled, as
    ''' CrearYBorrarPaquete asserts. Without this, a second NuevoPaquete in the same test would run
    ''' against a locked date.
    ''' </summary>
    Private Sub NuevoPaquete()
        Ventana.DTPFechaAuxiliarCustodia.Enabled = True
        Ventana.DTPFechaAuxiliarCustodia.Value = FechaCorte
        Ventana.PaqueteAuxiliarCustodiaCmbo.SelectedIndex = 0
        Ventana.ReguladoAuxiliarCustodiaCmbo.SelectedIndex = 0
        Responder(DialogResult.OK, Sub() Llamar("iCrearPaqueteAuxiliarCustodia"))
    End Sub

    ''' <summary>
    ''' Points the form at the file in ruta, then runs the routine, passing DialogResult.Yes to
    ''' Responder. It returns the messages the routine produced, which the tests search for success
    ''' or error texts.
    ''' </summary>
    Private Function Ejecutar(ByVal rutina As String, ByVal ruta As String) As List(Of String)
        Ventana.ArchOrigenTxt.Text = ruta
        Return Responder(DialogResult.Yes, Sub() Llamar(rutina))
    End Function

    <Fact>
    Public Sub CrearYBorrarPaquete()
        NuevoPaquete()
        Assert.EndsWith("con corte 30/11/2026", Ventana.ArbolAuxiliarCustodia.Nodes(0).Text)
        Assert.False(Ventana.DTPFechaAuxiliarCustodia.Enabled)

        ' Deleting the package is expected to remove the root node, leaving the tree with no nodes
        ' at all.
        Responder(DialogResult.Yes, Sub() Llamar("iBorrarPaqueteAuxiliarCustodia"))

        Assert.Equal(0, Ventana.ArbolAuxiliarCustodia.Nodes.Count)
    End Sub

    <Fact>
    Public Sub ValidarInformaElExito()
        NuevoPaquete()
        ' Validation succeeds both for a local and an international line together and for a single
        ' local line. The second case only changes the issuer name.
        Assert.Contains("La validación del archivo de Auxiliar de Custodia ha sido exitosa.", Ejecutar("iValidarArchivoAuxiliarCustodia", Archivo(".txt", LineaLocal, LineaInternacional)))
        Assert.Contains("La validación del archivo de Auxiliar de Custodia ha sido exitosa.", Ejecutar("iValidarArchivoAuxiliarCustodia", Archivo(".txt", LineaLocal.Replace("Gobierno de Costa Rica", "Compañía Eléctrica Nacional"))))
    End Sub

    <Fact>
    Public Sub LasReglasDeLaBibliotecaSeAplicanConLosCatalogosInstalados()
        ' Each of the five lines breaks exactly one rule: an unknown depositary code, a
        ' 10-character ISIN, an international custodian with no name, an undashed legal-entity
        ' number, and an account written as 1,23456789E14.
        Dim lineas() As String = {
            LineaLocal.Replace("CEL", "XYZ"),
            LineaLocal.Replace("CRG0000B12H1", "CRG0000B12"),
            LineaInternacional.Replace("Euroclear", ""),
            LineaInternacional.Replace("3-101-123456", "3101123456"),
            LineaLocal.Replace("123456789012345", "1,23456789E14")}

        ' The library reports False when any line fails, and writes one message per broken rule to
        ' the results log read below.
        Assert.False(ControlAuxiliarCustodia.ValidarAuxiliarCustodia(Archivo(".txt", lineas), FechaCorte))

        Dim log As String = Bitacora(ARCH_RESULTADOS_TXT)
        Assert.Contains("El Depositario o Custodio 'XYZ' no es un código válido.", log)
        Assert.Contains("El Código ISIN (CRG0000B12) debe ser de 12 caracteres.", log)
        Assert.Contains("La Razón Social del Depositario o Custodio es obligatoria si el custodio es internacional.", log)
        Assert.Contains("El Número de Identificación no cumple con el formato para Jurídica (3-TTT-CCCCCC).", log)
        Assert.Contains("La Cuenta de Valores del Cliente (1,23456789E14) está expresada en Notación Científica.", log)
    End Sub

    <Fact>
    Public Sub IncluirExcluirYGuardar()
        NuevoPaquete()
        Ejecutar("iIncluirArchivoAuxiliarCustodia", Archivo(".txt", LineaLocal, LineaInternacional))
        ' Find with True searches every level of the tree, and (0) takes the first match. A
        ' missing regulated-entity node would throw here instead of failing an assertion.
        Dim nodo As TreeNode = Ventana.ArbolAuxiliarCustodia.Nodes.Find("idPaquete_6_SAFI01", True)(0)
        ' The node's second child reports how many lines were read from the included file: two,
        ' one local and one international.
        Assert.Equal("Cantidad de Operaciones presentes en el archivo: 2", nodo.Nodes(1).Text)
        Dim salida As String = Destino()

        ' After processing, the XML file is read back from the folder Destino returned, and the
        ' export log is expected to count the same two lines.
        Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoAuxiliarCustodia"))

        Dim xml As New XmlDocument
        xml.Load(Path.Combine(salida, "AC_SAFI01_5_3_334_2026.xml"))
        Assert.Equal("SAFI01", xml.SelectSingleNode("INFORMACIONAUXILIARCUSTODIA/REGULADO/CO_REGULADO").InnerText)
        Assert.Contains("   Número de líneas de Auxiliar de Custodia presentes: 2", Bitacora(ARCH_RESULTADOS_XML))

        NuevoPaquete()
        Ejecutar("iIncluirArchivoAuxiliarCustodia", Archivo(".txt", LineaLocal))
        ' Exclusion acts on the selected node, so the regulated entity's node is selected before
        ' calling the routine.
        Ventana.ArbolAuxiliarCustodia.SelectedNode = Ventana.ArbolAuxiliarCustodia.Nodes.Find("idPaquete_6_SAFI01", True)(0)
        Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoAuxiliarCustodia"))
        Assert.Equal(0, Ventana.ArbolAuxiliarCustodia.Nodes(0).Nodes.Count)
        ' Once the node is removed, the selection falls back to the package root, idPadre.
        Assert.Equal("idPadre", Ventana.ArbolAuxiliarCustodia.SelectedNode.Name)
        ' A second exclusion, with only the root selected, produces no messages.
        Assert.Empty(Responder(DialogResult.Yes, Sub() Llamar("iExcluirArchivoAuxiliarCustodia")))
    End Sub

    <Fact>
    Public Sub UnaSobrescrituraFallidaConservaElPaquete()
        NuevoPaquete()
        Ejecutar("iIncluirArchivoAuxiliarCustodia", Archivo(".txt", LineaLocal))
        Dim destinoXml As String = Path.Combine(Destino(), "AC_SAFI01_5_3_334_2026.xml")
        ' The target XML file is created with no content, and then held open with FileShare.None.
        ' The processing routine therefore cannot replace it.
        File.WriteAllText(destinoXml, "")
        Dim mensajes As List(Of String)

        Using bloqueo As New FileStream(destinoXml, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            mensajes = Responder(DialogResult.Yes, Sub() Llamar("iProcesarArchivoAuxiliarCustodia"))
        End Using

        ' The failed write is reported with the "in use by another application" message.
        Assert.Contains("El archivo está siendo utilizando por otra aplicación", mensajes)
        ' The package keeps its one included node, and the locked file stays at zero bytes, so
        ' nothing was half written or removed.
        Assert.Equal(1, Ventana.ArbolAuxiliarCustodia.Nodes(0).Nodes.Count)
        Assert.Equal(0, New FileInfo(destinoXml).Length)
    End Sub

End Class
