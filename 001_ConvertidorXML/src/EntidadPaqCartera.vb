Class EntidadPaqCartera
    Const MAX_OPERACIONES_CARTERA As Short = 10000

    Friend Lineas As New List(Of EntidadCartera)  'Contiene la lista de carteras

    ' Establece una linea del paquete de cartera
    Public Sub setLineaCartera(ByRef pos As Short, ByRef cartera As EntidadCartera)

        ' pos overwrites nuLinea and is the value getLineaCartera searches. With a repeated pos,
        ' getLineaCartera returns the first row added; when pos is absent it returns Nothing.
        cartera.nuLinea = pos
        Lineas.Add(cartera)

    End Sub

    ' Obtiene una linea del paquete de cartera
    Public Function getLineaCartera(ByVal pos As Short) As EntidadCartera

        Return Lineas.Find(Function(x) x.nuLinea = pos)

    End Function

    ' Cuenta el número de carteras en el paquete
    Public Function numCarteras() As Integer
        Return Lineas.Count
    End Function

End Class
