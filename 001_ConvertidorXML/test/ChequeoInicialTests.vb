''' <summary>
''' The start-up check of the Conf files that frmPrincipal_Load runs.
''' </summary>
Public Class ChequeoInicialTests

    Public Sub New()
        Assert.NotNull(Ventana)
    End Sub

    <Fact>
    Public Sub ConLaConfiguracionInstaladaNoHayErrores()
        ' manual starts True and comes back False. ChequeoInicial returns no text when the
        ' installed files are complete, and it resets this flag.
        Dim manual As Boolean = True
        Assert.Equal("", ControlCarterasFondos.ChequeoInicial(manual))
        Assert.False(manual)
    End Sub

    <Fact>
    Public Sub SinLaConfiguracionPersonalizadaSePideUnArchivo()
        Dim manual As Boolean
        Dim regulados As String = Carpeta & RUTA_REGULADOS
        ' The renamed file is moved back in Finally, so a failed assertion cannot leave later
        ' tests without the installed configuration.
        File.Move(regulados, regulados & ".bak")
        Try
            Assert.Contains("Regulados.config", ControlCarterasFondos.ChequeoInicial(manual))
            ' A missing Regulados.config is named in the result and sets manual, which asks for
            ' the file.
            Assert.True(manual)
        Finally
            File.Move(regulados & ".bak", regulados)
        End Try
    End Sub

    <Fact>
    Public Sub SinElEsquemaLaInstalacionNoSePuedeReparar()
        Dim manual As Boolean = True
        Dim esquema As String = Carpeta & RUTA_ESQUEMA_REGULADOS_CONF
        File.Move(esquema, esquema & ".bak")
        Try
            Assert.Contains("Regulados.xsd", ControlCarterasFondos.ChequeoInicial(manual))
            ' Without the schema the check names Regulados.xsd, and manual stays False even though
            ' it started True.
            Assert.False(manual)
        Finally
            File.Move(esquema & ".bak", esquema)
        End Try
    End Sub

End Class
