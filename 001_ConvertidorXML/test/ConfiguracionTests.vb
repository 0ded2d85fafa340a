Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' The main toolbar's jobs and the start-up reading of the Conf files.
''' </summary>
Public Class ConfiguracionTests

    ''' <summary>
    ''' The configuration that Entorno installs when it first creates the form; tests that install
    ''' any other file reinstall this one afterwards, so the shared form and ControlAdminXML go back
    ''' to this state.
    ''' </summary>
    Private ReadOnly stubConfig As String = Path.Combine(Carpeta, "Datos", "Regulados.config")

    Public Sub New()
        ' Reading Ventana creates the shared form and installs the configuration only on first
        ' use; every later test works on the same form and on whatever state earlier tests left.
        Assert.NotNull(Ventana)
    End Sub

    <Fact>
    Public Sub ActualizarConfiguracionConUnArchivoConfigLlenaLaVentana()
        ' Instalar fills desc through its ByRef parameter; it is passed as the assertion message,
        ' so a failure shows why the installation was refused.
        Dim desc As String = ""

        Assert.True(Instalar(stubConfig, desc), desc)

        Assert.Equal("SAFI01", ControlAdminXML.CoParticipante)
        Assert.Equal(5, ControlAdminXML.CoRolParticipante)
        Assert.Equal("1 : Carteras de fondos y SAFI", Ventana.PaqueteCmbo.Items(0))
        Assert.Equal(2, Ventana.FondosInmobiliariosCmbo.Items.Count)
        Assert.Equal(1, Ventana.ROII_paqueteCmbo.Items.Count)
        Assert.Equal(1, ControlAdminXML.numerodePaquetesIM)
    End Sub

    <Fact>
    Public Sub ActualizarConfiguracionConUnZipInstalaElArchivoQueContiene()
        ' A fresh temp folder holding only a copy of the configuration becomes the archive's
        ' content.
        Dim carpetaZip As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(carpetaZip)
        File.Copy(stubConfig, Path.Combine(carpetaZip, "Regulados.config"))
        Dim zip As String = carpetaZip & ".zip"
        ' Zips the folder's files into carpetaZip & ".zip", without subfolders and with no file
        ' filter.
        Call New FastZip().CreateZip(zip, carpetaZip, False, Nothing)
        ' Overwrites the installed file with a bare element first, so the equality below only
        ' holds if Instalar extracted and installed the file from the zip.
        File.WriteAllText(Carpeta & RUTA_REGULADOS, "<PERSONALIZACION />")
        Dim desc As String = ""

        Assert.True(Instalar(zip, desc), desc)

        Assert.Equal(File.ReadAllText(stubConfig), File.ReadAllText(Carpeta & RUTA_REGULADOS))
    End Sub

    <Fact>
    Public Sub UnArchivoSinParticipantePermitidoSeRechazaYLaConfiguracionSigueInstalada()
        ' Same configuration with the participant's role changed from 5, the role the first test
        ' reads back, to 77, which the list loaded by CargarListaRolesParticipantesPermitidos is
        ' expected not to allow.
        Dim ajeno As String = Archivo(".config", File.ReadAllText(stubConfig).Replace("<CO_ROL>5</CO_ROL>", "<CO_ROL>77</CO_ROL>"))
        Dim desc As String = ""
        ' Starts True, so Assert.False proves that Instalar ran and returned False, not that the
        ' lambda never ran.
        Dim resultado As Boolean = True

        ' The refusal appears in a modal message box; Responder closes it with OK and collects its
        ' text.
        Dim mensajes = Responder(DialogResult.OK, Sub() resultado = Instalar(ajeno, desc))

        Assert.False(resultado)
        Assert.Contains(mensajes, Function(m) m.Contains("no soporta el archivo de configuración"))
        Assert.Equal(File.ReadAllText(stubConfig), File.ReadAllText(Carpeta & RUTA_REGULADOS))
        Assert.Equal(RolRegulado.SAFI, ControlAdminXML.getRolRegulado("SAFI01"))
        ' Reinstalls the Datos file so the combos are filled again for the tests that follow.
        Assert.True(Instalar(stubConfig, desc), desc)
    End Sub

    <Fact>
    Public Sub UnArchivoQueNoCumpleElEsquemaNoSeInstala()
        Dim desc As String = ""
        Dim resultado As Boolean = True

        Responder(DialogResult.OK, Sub() resultado = Instalar(Archivo(".config", "<CONFIGURACION><REGULADOS /></CONFIGURACION>"), desc))

        Assert.False(resultado)
        Assert.StartsWith("El archivo especificado no es un archivo válido de configuración.", desc)
        Assert.Equal(File.ReadAllText(stubConfig), File.ReadAllText(Carpeta & RUTA_REGULADOS))
    End Sub

    <Fact>
    Public Sub DosPaquetesOIConLasMismasFechasDeCorteSeInstalan()
        Dim texto As String = File.ReadAllText(stubConfig)
        ' Cuts out package 8's whole PAQUETE element, from its start to the end of its
        ' 10-character closing tag; for example, a start of 100 and a closing tag at 180 give a
        ' substring of 90 characters.
        Dim inicio As Integer = texto.IndexOf("<PAQUETE><CO_PAQUETE>8<")
        Dim oi As String = texto.Substring(inicio, texto.IndexOf("</PAQUETE>", inicio) + Len("</PAQUETE>") - inicio)
        Dim desc As String = ""
        Dim resultado As Boolean = False

        ' A copy renumbered 9 is placed right after the original, so both packages carry the same
        ' cut-off dates.
        Responder(DialogResult.OK, Sub() resultado = Instalar(Archivo(".config", texto.Replace(oi, oi & oi.Replace("<CO_PAQUETE>8<", "<CO_PAQUETE>9<"))), desc))

        Assert.True(resultado, desc)
        Assert.Equal(2, Ventana.ROII_paqueteCmbo.Items.Count)
        Assert.Equal(11, ControlAdminXML.tablaPeriodosROII(New Date(2026, 11, 30)))
        Assert.True(Instalar(stubConfig, desc), desc)
    End Sub

    <Fact>
    Public Sub LaBarraDeEstadoMuestraLaVersionDelFramework()
        Llamar("MostrarNombreParticipante", "SAFI Ejemplo S.A.")

        Assert.Equal(".Net Framework: 4.8 o superior", Ventana.PanelAdicional.Text)
        ' CheckFor45PlusVersion maps a release number to a version name; the test pins 461808 to
        ' 4.7.2.
        Assert.Equal("4.7.2", Llamar("CheckFor45PlusVersion", 461808))
    End Sub

    <Fact>
    Public Sub LasVersionesDeValidacionIMSeLeenDeConvertidorCarteras()
        Dim versiones = Generales.getVersionesValidacionesIM()

        Assert.Equal(New Date(2021, 1, 1), versiones("IM_2021A"))
        Assert.Equal(New Date(2022, 1, 1), versiones("IM_2022A"))
    End Sub

    <Fact>
    Public Sub LasUltimasCarpetasSeGuardanAlSalirYSeLeenAlIniciar()
        ' Saving first with no file chosen and then with one checks that the second save keeps the
        ' destination folder while adding the input folder.
        Ventana.AbrirCartDlgOpen.FileName = ""
        Ventana.DirDestinoTxt.Text = "/datos/salida"
        Llamar("SalvarParamsConf")
        Ventana.AbrirCartDlgOpen.FileName = "/datos/entrada/carteras.txt"
        Llamar("SalvarParamsConf")
        ' Cleared, so the assertion below only passes if LeerParamsConf restores it.
        Ventana.DirDestinoTxt.Text = ""

        Llamar("LeerParamsConf")

        Assert.Equal("/datos/salida", Ventana.DirDestinoTxt.Text)
        ' Only the folder of the saved file name comes back, as the open dialog's start folder.
        Assert.Equal("/datos/entrada", Ventana.AbrirCartDlgOpen.InitialDirectory)
    End Sub

    <Fact>
    Public Sub AcercaDeMuestraElParticipanteYLaFechaDeLaConfiguracion()
        ' frmAbout fills its labels when shown; Using disposes it even if an assertion fails.
        Using acerca As New frmAbout
            acerca.Show()
            Assert.Equal("Entidad: SAFI Ejemplo S.A.", acerca.LblParticipante.Text)
            Assert.EndsWith("01-12-2026", acerca.LblFechaActualiz.Text)
        End Using
    End Sub

End Class
