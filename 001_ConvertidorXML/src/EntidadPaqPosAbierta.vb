''' <summary>
''' Stores open-position records in a fixed array of 10001 slots, counting each store call.
''' </summary>
Friend Class EntidadPaqPosAbierta

    Const MAX_OPERACIONES_PA As Short = 10000

    Dim Lineas(MAX_OPERACIONES_PA) As EntidadPosAbierta
    Dim numPA As Short

    Public Sub setLineaCartera(ByRef pos As Short, ByRef PA As EntidadPosAbierta)
        Lineas(pos) = PA
        numPA = numPA + 1
    End Sub

    Public Function getLineaPA(ByRef pos As Short) As EntidadPosAbierta
        ' Reads pos - 1, so a record stored at index 0 is read back with pos 1.
        getLineaPA = Lineas(pos - 1)
    End Function

    Public Function numOpPAs() As Short
        numOpPAs = numPA
    End Function

End Class
