''' <summary>
''' Turns one line of open-position data into an entity by reading seventeen tokens in a fixed order
''' through repeated getNextToken calls that share one position counter. parseLineaPA converts the
''' number, date and amount tokens to Short, Date and Decimal. parseLineaPATexto reads the same
''' field order but keeps every token as trimmed text.
''' </summary>
Module ControlParsePosAbiertas
    Function parseLineaPA(ByRef linea As String) As EntidadPosAbierta
        Dim entidad = New EntidadPosAbierta
        ' posicion starts at 1, matching VB's 1-based string positions, and the same variable goes
        ' to every getNextToken call, so the order of these calls decides which token fills which
        ' field.
        Dim posicion = 1
        Dim valor As String = ""
        valor = getNextToken(linea, posicion)
        entidad.coCanalVenta = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coPosicionAPlazo = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coTipoOperacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        ' CShort throws if the token is not numeric or lies outside -32768 to 32767, and it rounds
        ' fractions to even, so "12.5" gives 12.
        entidad.nuOperacion = CShort(valor)

        valor = getNextToken(linea, posicion)
        ' CDate and CDec read the token with the current culture's formats, so the same line can
        ' parse differently under other regional settings, and a token they cannot parse throws,
        ' so no entity is returned.
        entidad.feOperacion = CDate(valor)

        valor = getNextToken(linea, posicion)
        entidad.fePlazo = CDate(valor)

        valor = getNextToken(linea, posicion)
        entidad.coMoneda = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.moPlazo = CDec(valor)

        valor = getNextToken(linea, posicion)
        entidad.nmInstrumentoSuby = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.nmEmisor = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.feVencSuby = CDate(valor)

        valor = getNextToken(linea, posicion)
        entidad.coCliente = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coTipoIdentificacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coIdentificacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.noCliente = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coPuestoContraparte = Trim(valor)

        valor = getNextToken(linea, posicion)
        ' Text after the seventeenth token is never read, so extra fields on the line are not
        ' stored.
        entidad.CoISIN = Trim(valor)
        Return entidad
    End Function

    Function parseLineaPATexto(ByRef linea As String) As EntidadPosAbiertaTexto
        Dim entidad = New EntidadPosAbiertaTexto
        Dim posicion = 1
        Dim valor As String = ""
        valor = getNextToken(linea, posicion)
        entidad.coCanalVenta = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coPosicionAPlazo = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coTipoOperacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        ' Numbers and dates stay as trimmed strings here, so a malformed value does not throw
        ' during parsing.
        entidad.nuOperacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.feOperacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.fePlazo = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coMoneda = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.moPlazo = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.nmInstrumentoSuby = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.nmEmisor = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.feVencSuby = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coCliente = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coTipoIdentificacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coIdentificacion = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.noCliente = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.coPuestoContraparte = Trim(valor)

        valor = getNextToken(linea, posicion)
        entidad.CoISIN = Trim(valor)
        Return entidad
    End Function
End Module
