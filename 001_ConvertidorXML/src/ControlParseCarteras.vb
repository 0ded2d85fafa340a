' Splits one line of tab-separated portfolio data into fields and fills an entity from them.
' getNextToken is a cursor-based tokenizer: each call returns the text up to the next tab, CR or
' LF and moves the shared index past that delimiter. parseLineaCartera reads 34 fields in a fixed
' order and converts dates and numbers as it goes, while parseLineaCarteraTexto reads the same 34
' fields in the same order but keeps each one as trimmed text. Both start the index at 1 and read
' nothing after the 34th field.
Imports ConvertidorXML.EntidadCartera
Imports System.Windows.Forms

Module ControlParseCarteras

    ''' <summary>
    ''' The index is 1-based and passed ByRef, so it is the state carried between successive calls
    ''' on one line; the string itself is not changed. Example: on a, tab, b, c, tab with index 1,
    ''' the first call returns a and leaves the index at 3; the next returns bc and leaves it at 6.
    ''' Two tabs in a row give an empty token.
    ''' </summary>
    Public Function getNextToken(ByRef tira As String, ByRef indice As Integer) As String
        Dim resultado As String = ""
        Do While (carPos(tira, indice) <> vbTab) And (carPos(tira, indice) <> vbCr) And (carPos(tira, indice) <> vbLf) And (indice <= Len(tira))
            resultado = resultado & carPos(tira, indice)
            indice = indice + 1
        Loop
        ' Steps over the delimiter that stopped the loop so the next call starts on the following
        ' field; a CR-LF pair counts as two delimiters, so only the CR is skipped and the next
        ' call returns an empty token at the LF.
        indice = indice + 1
        Return resultado
    End Function

    Public Function parseLineaCartera(ByRef linea As String) As EntidadCartera
        Dim cartera = New EntidadCartera

        ' Tokens are assigned by position: the Nth token goes to the Nth property, so adding or
        ' removing an input column shifts every later field, and this order must match the one in
        ' parseLineaCarteraTexto.
        Dim indice As Integer = 1

        Dim campo As String = getNextToken(linea, indice)
            ' CDate, CShort, CSng and CDec parse using the current culture and throw
            ' InvalidCastException on empty or malformed text; nothing here catches it, so one bad
            ' field aborts the whole line and the exception reaches the caller.
            cartera.feOperacion = CDate(campo)
        campo = getNextToken(linea, indice)
            cartera.coCanalVenta = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.nuOperacion = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.coTipoTitulo = CShort(campo)
        campo = getNextToken(linea, indice)
            cartera.nmEmisor = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.noEmisor = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.nmInstrumento = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.noInstrumento = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.idEstandarizacion = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.coSectorEmisor = CShort(campo)
        campo = getNextToken(linea, indice)
            cartera.coCalificadoraRiesgo = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.coCalificacion = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.coMoneda = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.inRecompras = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.feVencimiento = CDate(campo)
        campo = getNextToken(linea, indice)
            cartera.coPeriodicidad = CShort(campo)
        campo = getNextToken(linea, indice)
            ' Rates are stored as Single, while the amounts that follow go to Decimal, which keeps
            ' their decimal digits exact.
            cartera.poTasaNeta = CSng(campo)
        campo = getNextToken(linea, indice)
            cartera.poPremio = CSng(campo)
        campo = getNextToken(linea, indice)
            cartera.moValorFacial = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.moCostoAdquisicion = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.moPrimasDescuentos = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.moGananciasPerdidas = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.MoDeterioro = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.moValorLibros = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.moInteresesAcumulados = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.moPrecioMercadoSAFI = CDec(campo)
        campo = getNextToken(linea, indice)
            cartera.CoCustodio = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.CoISIN = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.NuSerie = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.CoTipoMercado = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.CoModeloNegocio = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.CoCuentaModelo = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.CoCuentaDeterioro = Trim(campo)
        campo = getNextToken(linea, indice)
            cartera.CoCuentaProducto = Trim(campo)


        Return cartera

    End Function

    'Version con texto
    Public Function parseLineaCarteraTexto(ByRef linea As String) As EntidadCarteraTexto
        ' Nothing is converted here, so a line with bad dates or numbers still yields an entity;
        ' every value is trimmed, whereas parseLineaCartera trims only its text fields.
        Dim cartera = New EntidadCarteraTexto

        Dim indice As Integer = 1

        Dim campo As String = getNextToken(linea, indice)
        cartera.feOperacion = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coCanalVenta = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.nuOperacion = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coTipoTitulo = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.nmEmisor = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.noEmisor = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.nmInstrumento = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.noInstrumento = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.idEstandarizacion = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coSectorEmisor = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coCalificadoraRiesgo = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coCalificacion = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coMoneda = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.inRecompras = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.feVencimiento = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.coPeriodicidad = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.poTasaNeta = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.poPremio = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moValorFacial = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moCostoAdquisicion = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moPrimasDescuentos = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moGananciasPerdidas = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.MoDeterioro = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moValorLibros = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moInteresesAcumulados = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.moPrecioMercadoSAFI = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoCustodio = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoISIN = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.NuSerie = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoTipoMercado = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoModeloNegocio = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoCuentaModelo = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoCuentaDeterioro = Trim(campo)
        campo = getNextToken(linea, indice)
        cartera.CoCuentaProducto = Trim(campo)


        Return cartera

    End Function


End Module
