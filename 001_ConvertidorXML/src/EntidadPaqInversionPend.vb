'clase entidad para el manejo de lineas de inversion
Friend Class EntidadPaqInversionPend
	'operaciones de inversion  por paquete
	Private Const MAX_OPERACIONES_CARTERA As Short = 10000
	Friend Lineas As List(Of EntidadInversion)

	Public Sub New()
		Lineas = New List(Of EntidadInversion)
	End Sub

	''' <summary>
	''' Overwrites nuLinea on the passed record. Repeated numbers are added without a check.
	''' </summary>
	Public Sub setLineaInversiones(ByRef pos As Short, ByRef inversion As EntidadInversion)
		inversion.nuLinea = pos
		Lineas.Add(inversion)
	End Sub

    ''' <summary>
    ''' Returns the first match by nuLinea, or Nothing when absent.
    ''' </summary>
    Public Function getLineaInversiones(ByVal pos As Short) As EntidadInversion
        Dim found As EntidadInversion
        found = Lineas.Find(Function(x) x.nuLinea = pos)
        Return found
    End Function

	Public Function numInversiones() As Integer
		Return Lineas.Count
	End Function
End Class
