''' <summary>
''' Holds a package of delinquency records keyed by tenant code and property code joined with an
''' underscore, rejecting duplicates and offering lookup by key or position, a count and a
''' per-property filter. Lookups rely on On Error: a missing key raises an error that the handlers
''' turn into an add, False or Nothing.
''' </summary>
Friend Class EntidadPaqMorosidad
    Dim morososCollection As New Collection
    Dim numMorosos As Short
    Public Sub setMorosoPaquete(ByVal numLinea As Short, ByRef moroso As EntidadMoroso, ByRef mensajes As String)
        On Error GoTo errores
        ' numLinea is passed ByVal, so the incremented value is only used in the duplicate
        ' message.
        numLinea = numLinea + 1

        'validamos que el Moroso no se haya agregado anteriormente
        Dim keyMoroso As String
        keyMoroso = moroso.coInquilino & "_" & moroso.coInmueble

        Dim tmpMoroso As EntidadMoroso
        ' A key not yet present raises an error here, so control jumps to errores, which adds the
        ' record; reaching the next line means a duplicate.
        tmpMoroso = Me.morososCollection.Item(keyMoroso)
        If Not tmpMoroso Is Nothing Then
            mensajes = mensajes & " - Línea " & numLinea & ": La información de Morosidad del Inquilino código " & moroso.coInquilino & " del Inmueble código " & moroso.coInmueble & " no puede estar duplicado" & vbNewLine & vbNewLine
        End If
        Exit Sub

errores:
        morososCollection.Add(moroso, keyMoroso)
        numMorosos = numMorosos + 1
    End Sub

    Public Function hasMoroso(ByRef key As String) As Boolean
        On Error GoTo errores

        Dim tmpMoroso As EntidadMoroso
        tmpMoroso = Me.morososCollection.Item(key)

        Return True

errores:
        Return False
    End Function

    Public Function getMorosoPaquete_Index(ByRef pos As Short) As EntidadMoroso
        On Error GoTo errores
        ' Collection positions start at 1; an out-of-range position returns Nothing.
        Return morososCollection.Item(pos)

errores:
        Return Nothing
    End Function

    Public Function getMorosoPaquete_Key(ByRef key As String) As EntidadMoroso
        On Error GoTo errores
        Return morososCollection.Item(key)

errores:
        Return Nothing
    End Function

    Public Function count() As Short
        ' numMorosos grows only when a record is added, so rejected duplicates are not counted.
        Return numMorosos
    End Function

    Public Function getMorososByInmueble(ByRef inmuebleId As Integer) As Collection
        Dim tmpCandidatosCollection As New Collection

        For Each morosoTmp As EntidadMoroso In morososCollection
            If morosoTmp.coInmueble = inmuebleId Then
                Dim moKey As String
                moKey = morosoTmp.coInquilino & "_" & morosoTmp.coInmueble
                tmpCandidatosCollection.Add(morosoTmp, moKey)
            End If
        Next

        Return tmpCandidatosCollection
    End Function

End Class
