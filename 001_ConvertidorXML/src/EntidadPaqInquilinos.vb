''' <summary>
''' Keeps a package's tenant lines in a VB Collection keyed by tenant code and property code joined
''' with an underscore, so a tenant can appear once for each property. Adds and lookups rely on On
''' Error: reading a missing key raises an error, and the handlers turn that into an insert, False
''' or Nothing. numInquilinos counts successful inserts.
''' </summary>
Class EntidadPaqInquilinos
    Private inquilinosCollection As New Collection
    Private numInquilinos As Short

    'Agrega un inquilino al paquete, si ya existe uno con el mismo código no lo permite
    Public Sub setInquilinoPaquete(ByVal numLinea As Short, ByRef inquilino As EntidadInquilino, ByRef mensajes As String)

        On Error GoTo Err_Collection
        ' Turns the line number into a one-based value for the message; numLinea is ByVal, so the
        ' caller's value does not change.
        numLinea = numLinea + 1
        Dim LlaveCompuesta As String
        Dim inquilinoEncontrado As EntidadInquilino
        ' Example: tenant 15 in property 3 gives the key "15_3", and the same tenant in property 4
        ' gets a different key.
        LlaveCompuesta = CStr(inquilino.coInquilino) & "_" & CStr(inquilino.coInmueble)
        ' An unknown key throws here and jumps to Err_Collection, which does the insert. A known
        ' key falls through to the duplicate message and Exit Sub.
        inquilinoEncontrado = inquilinosCollection(LlaveCompuesta)
        'Si lo encontró da error
        If inquilinoEncontrado IsNot Nothing Then
            ' A duplicate is reported by adding a message and a blank line to mensajes, and the
            ' tenant is not stored.
            mensajes = mensajes & " - Línea " & numLinea & ": La información del Inquilino código " & inquilino.coInquilino & " del inmueble código " & inquilino.coInmueble & " no puede estar duplicado" & vbCrLf & vbCrLf
        End If
        Exit Sub
Err_Collection:
        'Si no lo encontró lo agrega
        inquilinosCollection.Add(inquilino, LlaveCompuesta)
        numInquilinos = numInquilinos + 1

    End Sub

    'Determina si el inquilino la llave existe en la colección de inquilinos
    Public Function hasInquilino(ByRef key As String) As Boolean

        On Error GoTo Err_Collection2
        Dim objetoInquilino As EntidadInquilino
        objetoInquilino = inquilinosCollection(key)
        Return True

Err_Collection2:
        Return False

    End Function

    Public Function getInquilinoPaquete_Index(ByRef pos As Short) As EntidadInquilino

        On Error GoTo Err_Collection1
        ' VB Collection indexes start at 1, and an out-of-range pos returns Nothing.
        Return CType(inquilinosCollection.Item(pos), EntidadInquilino)

Err_Collection1:
        Return Nothing

    End Function

    Public Function getInquilinoPaquete_Key(ByRef key As String) As EntidadInquilino

        On Error GoTo Err_Collection1
        Return CType(inquilinosCollection.Item(key), EntidadInquilino)

Err_Collection1:
        Return Nothing

    End Function

    ' Cuenta el número de inquilinos del paquete
    Public Function count() As Short

        Return numInquilinos

    End Function

    Public Function getInquilinosByInmueble(ByRef inmuebleId As Integer) As Collection
        Dim resultado As New Collection
        Dim entidad As EntidadInquilino
        Dim key As String
        ' Walks all stored tenants and copies those of the given property into a new Collection
        ' under the same composite key.
        For Each entidad In Me.inquilinosCollection
            If entidad.coInmueble = inmuebleId Then
                key = CStr(entidad.coInquilino) & "_" & CStr(entidad.coInmueble)
                resultado.Add(entidad, key)
            End If
        Next
        Return resultado
    End Function
End Class
