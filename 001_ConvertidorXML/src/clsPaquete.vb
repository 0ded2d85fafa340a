''' <summary>
''' Holds four public fields. DescripcionCombos joins CoPaquete and DePaquete, so the values 3 and X
''' give "3 : X".
''' </summary>
Friend Class clsPaquete
    Public CoPaquete As Short
    Public DePaquete As String
    Public CoPeriodicidad As Short
    Public CoTipoPaquete As String

    Public ReadOnly Property DescripcionCombos As String
        Get
            Return CoPaquete & " : " & DePaquete
        End Get
    End Property

End Class
