''' <summary>
''' The format helpers of ControlCarterasFondos that every text validator rests on.
''' </summary>
Public Class ValidacionesFormatoTests

    <Fact>
    Public Sub LosCamposSeSeparanPorTabulacionHastaElFinalDeLaLinea()
        Dim indice As Integer = 1
        Dim tira As String = "a" & vbTab & vbTab & "ccc"

        Assert.Equal("", ControlCarterasFondos.carPos(tira, 7))
        Assert.Equal("a", ControlParseCarteras.getNextToken(tira, indice))
        Assert.Equal("", ControlParseCarteras.getNextToken(tira, indice))
        Assert.Equal("ccc", ControlParseCarteras.getNextToken(tira, indice))
    End Sub

    <Fact>
    Public Sub LaNotacionCientificaSeDistingueDeUnNumeroYDeUnTexto()
        Assert.True(ControlCarterasFondos.ValidarEsNotacionCientifica("1E5"))
        Assert.True(ControlCarterasFondos.ValidarEsNotacionCientifica("1,5e3"))
        Assert.False(ControlCarterasFondos.ValidarEsNotacionCientifica("12,5"))
        Assert.False(ControlCarterasFondos.ValidarEsNotacionCientifica("ABCDE"))
    End Sub

    <Fact>
    Public Sub LasFechasSeLeenComoDiaMesAnio()
        Assert.Equal("", ControlCarterasFondos.ValidarFechaCustom("15/03/2024", 1, "Fecha"))
        Assert.Contains("formato MM/dd/yyyy", ControlCarterasFondos.ValidarFechaCustom("03/15/2024", 4, "Fecha"))
        Assert.StartsWith(" - Línea 2:", ControlCarterasFondos.ValidarFechaCustom("", 2, "Fecha"))
    End Sub

    <Fact>
    Public Sub LosMontosYEnterosSoloPasanSiSeConviertenSinError()
        Assert.Equal("", ControlCarterasFondos.ValidarCurrency("1234,56", 1, "Monto"))
        Assert.Contains("(12a)", ControlCarterasFondos.ValidarCurrency("12a", 1, "Monto"))
        Assert.Equal("", ControlCarterasFondos.ValidarEntero("101", 1, "Código"))
        Assert.Contains("(7,5)", ControlCarterasFondos.ValidarEntero("7,5", 1, "Código"))
        Assert.Equal("AA+", ControlCarterasFondos.EliminarEspacios("AA +"))
    End Sub

End Class
