' Fixed-size store of LineaAC entries with a running count. setLineaCartera writes at the
' zero-based index pos, while getLineaAC reads position pos minus one.
Imports NORREVAN.Ingresadores.ValidacionesAC

Friend Class EntidadPaqAuxiliarCustodia
    Const MAX_OPERACIONES_AC As Long = 100000
    ''' <summary>
    ''' A bound of 100000 allocates 100001 slots, indices 0 to 100000.
    ''' </summary>
    Dim Lineas(MAX_OPERACIONES_AC) As LineaAC
    Dim numAuxiliarCustodia As Long

    Public Sub setLineaCartera(ByRef pos As Long, ByRef AuxiliarCustodia As LineaAC)
        Lineas(CInt(pos)) = AuxiliarCustodia
        numAuxiliarCustodia = numAuxiliarCustodia + 1
    End Sub

    Public Function getLineaAC(ByRef pos As Long) As LineaAC
        ' A pos of 1 returns Lineas(0), the slot written by setLineaCartera(0, ...).
        Return Lineas(CInt(pos - 1))
    End Function

    Public Function numOpACs() As Long
        Return numAuxiliarCustodia
    End Function
End Class
