''' <summary>
''' Each parser reads one delimited line field by field. The order of the getNextToken calls is the
''' column layout, so reordering them maps values to the wrong fields.
''' </summary>
Module ControlParseInmobiliarios

    ''' <summary>
    ''' Columns: coInquilino, coInmueble, moCuentaCobrar, moEstimacionIncobrable, nuDiasAntiguedad,
    ''' moSaldoCuentaOrden, coProcesoJudicial.
    ''' </summary>
    Public Function parseLineaMorosidadTexto(ByRef linea As String) As EntidadMorosoTexto

        ' The parser only trims leading and trailing spaces from each value; it does no validation
        ' of its own, so blank or malformed columns reach the entity as they were read.
        Dim result As New EntidadMorosoTexto
        ' numeroToken starts at 1 and is handed to every getNextToken call, and no line here
        ' changes it, so moving from one column to the next depends entirely on getNextToken.
        Dim numeroToken As Integer = 1
        Dim valor As String
        valor = getNextToken(linea, numeroToken)
        result.coInquilino = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.coInmueble = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.moCuentaCobrar = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.moEstimacionIncobrable = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.nuDiasAntiguedad = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.moSaldoCuentaOrden = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.coProcesoJudicial = Trim(valor)

        ' The entity is returned even when columns are blank, and nothing after the seventh column
        ' is read or checked.
        Return result
    End Function


    ''' <summary>
    ''' Reads nine columns in this order: coInmueble, costo, plusvalia, deterioro, mejoras,
    ''' ampliaciones, libros, financiamiento and poOcupacion.
    ''' </summary>
    Public Function parseLineaInmuebleTextoConDeterioro(ByRef linea As String) As EntidadInmuebleTexto
        Dim result As New EntidadInmuebleTexto
        Dim numeroToken As Integer = 1
        Dim valor As String

        valor = getNextToken(linea, numeroToken)
        result.coInmueble = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.costo = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.plusvalia = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.deterioro = Trim(valor)
        ' Only the layouts that carry a deterioro column set this to False;
        ' parseLineaInmuebleTexto leaves the default.
        result.allowNulldeterioro = False
        valor = getNextToken(linea, numeroToken)
        result.mejoras = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.ampliaciones = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.libros = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.financiamiento = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        ' poOcupacion is the ninth and last column read, and anything after it is ignored without
        ' any warning.
        result.poOcupacion = Trim(valor)

        Return result
    End Function

    ''' <summary>
    ''' Column order differs from the deterioro layouts: libros is fourth, ampliaciones last, and
    ''' there is no deterioro column.
    ''' </summary>
    Public Function parseLineaInmuebleTexto(ByRef linea As String) As EntidadInmuebleTexto

        ' Reads eight columns: coInquilino's counterpart coInmueble, then costo, plusvalia,
        ' libros, mejoras, financiamiento, poOcupacion and ampliaciones; deterioro and
        ' allowNulldeterioro are never assigned here.
        Dim result As New EntidadInmuebleTexto
        Dim numeroToken As Integer = 1
        Dim valor As String

        valor = getNextToken(linea, numeroToken)
        result.coInmueble = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.costo = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.plusvalia = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.libros = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.mejoras = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.financiamiento = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.poOcupacion = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        ' Columns past the eighth are not read, and unlike the inquilino parsers this layout
        ' raises no extra-column warning.
        result.ampliaciones = Trim(valor)
        Return result

    End Function
    ''' <summary>
    ''' Same order as parseLineaInmuebleTextoConDeterioro, without the final poOcupacion column.
    ''' </summary>
    Public Function parseLineaInmuebleTextoSinPoOcupacion(ByRef linea As String) As EntidadInmuebleTexto

        ' Reads the first eight columns of the deterioro layout; because no ninth token is
        ' requested, a line that still carries poOcupacion has it silently dropped.
        Dim result As New EntidadInmuebleTexto
        Dim numeroToken As Integer = 1
        Dim valor As String

        valor = getNextToken(linea, numeroToken)
        result.coInmueble = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.costo = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.plusvalia = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.deterioro = Trim(valor)
        ' Set to False exactly as in the nine-column deterioro layout, since this layout also
        ' carries the deterioro column.
        result.allowNulldeterioro = False
        valor = getNextToken(linea, numeroToken)
        result.mejoras = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.ampliaciones = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.libros = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.financiamiento = Trim(valor)
        Return result

    End Function
    ''' <summary>
    ''' Reads coInquilino, coInmueble, renta and area, then reads a fifth column only to decide the
    ''' warning flag, so its text is never stored.
    ''' </summary>
    Public Function parseLineaInquilinoTexto(ByRef linea As String) As EntidadInquilinoTexto


        Dim result As New EntidadInquilinoTexto
        Dim numeroToken As Integer = 1
        Dim valor As String

        valor = getNextToken(linea, numeroToken)
        result.coInquilino = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.coInmueble = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        ' renta and area are trimmed text at this point; any numeric interpretation happens
        ' outside these parsers.
        result.renta = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.area = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        ' A fifth column with any non-blank text flags extra columns; one holding only spaces does
        ' not.
        result.conAdvertenciaColumnasInnecesarias = Trim(valor) <> ""

        Return result

    End Function


    ''' <summary>
    ''' Same first four columns as parseLineaInquilinoTexto, but the fifth column becomes
    ''' deJustificacion and the sixth column drives the extra-column warning.
    ''' </summary>
    Public Function parseLineaInquilinoTextoconJustificacion(ByRef linea As String) As EntidadInquilinoTexto
        Dim result As New EntidadInquilinoTexto
        Dim numeroToken As Integer = 1
        Dim valor As String

        valor = getNextToken(linea, numeroToken)
        result.coInquilino = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.coInmueble = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.renta = Trim(valor)
        valor = getNextToken(linea, numeroToken)
        result.area = Trim(valor)
        'Agregado Justificacion Metros Cuadrados Renta 
        valor = getNextToken(linea, numeroToken)
        ' Both branches end up storing the trimmed text: for example, a value of three spaces
        ' becomes String.Empty, and " 45 m2 " becomes "45 m2".
        If Trim(valor) = String.Empty Then
            result.deJustificacion = String.Empty
        Else
            result.deJustificacion = Trim(valor)
        End If
        ' This sixth token is read only to test for extra columns and is never stored on the
        ' entity.
        valor = getNextToken(linea, numeroToken)
        ' Any non-blank sixth column flags extra columns.
        result.conAdvertenciaColumnasInnecesarias = Trim(valor) <> String.Empty

        ' Columns after the sixth are never read, so a line whose sixth column is blank but whose
        ' seventh holds text still gives conAdvertenciaColumnasInnecesarias as False.
        Return result
    End Function
End Module
