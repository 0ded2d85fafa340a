Class EntidadPaqInmobiliario
    Private inmueblesCollection As New Collection
    Private numInmuebles As Short

    'Agrega un inmueble al paquete, si ya existe uno con el mismo código no lo permite
    Public Sub setInmueblePaquete(ByVal numLinea As Short, ByRef inmueble As EntidadInmueble, ByRef mensajes As String)

        ' A Collection raises an error for a missing key, so the handler below is the normal
        ' insert path. A duplicate code only appends a message, and the first row is kept.
        On Error GoTo Err_Collection
        ' Only the message uses numLinea + 1; the caller's value is unchanged because it is passed
        ' ByVal.
        numLinea = numLinea + 1
        Dim inmuebleEncontrado As EntidadInmueble
        inmuebleEncontrado = inmueblesCollection(CStr(inmueble.coInmueble))
        'Si lo encontró da error
        If inmuebleEncontrado IsNot Nothing Then
            mensajes = mensajes & " - Línea " & numLinea & ": El Código de Inmueble " & inmueble.coInmueble & " no puede estar duplicado" & vbCrLf & vbCrLf
        End If
        Exit Sub
Err_Collection:
        'Si no lo encontró lo agrega
        inmueblesCollection.Add(inmueble, CStr(inmueble.coInmueble))
        numInmuebles = numInmuebles + 1

    End Sub

    'Determina si el inmueble la llave existe en la colección de inmuebles
    Public Function hasInmueble(ByRef key As String) As Boolean

        On Error GoTo Err_Collection2
        Dim objetoInmueble As EntidadInmueble
        objetoInmueble = inmueblesCollection(key)
        Return True

Err_Collection2:
        Return False

    End Function

    ''' <summary>
    ''' Collection positions start at 1; an out-of-range position returns Nothing.
    ''' </summary>
    Public Function getInmueblePaquete_Index(ByRef pos As Short) As EntidadInmueble

        On Error GoTo Err_Collection1
        Return CType(inmueblesCollection.Item(pos), EntidadInmueble)

Err_Collection1:
        Return Nothing

    End Function

    Public Function getInmueblePaquete_Key(ByRef key As String) As EntidadInmueble

        On Error GoTo Err_Collection1
        Return CType(inmueblesCollection.Item(key), EntidadInmueble)

Err_Collection1:
        Return Nothing

    End Function

    ' Cuenta el número de inmuebles del paquete
    Public Function count() As Short

        Return numInmuebles

    End Function

End Class
