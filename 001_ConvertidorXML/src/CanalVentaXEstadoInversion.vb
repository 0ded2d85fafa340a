''' <summary>
''' Plain data holder with two public string fields, CoCanalVenta and InRecompra.
''' </summary>
Friend Class CanalVentaXEstadoInversion
    Public CoCanalVenta As String
    Public InRecompra As String
End Class
