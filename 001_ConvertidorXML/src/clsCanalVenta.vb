''' <summary>
''' Holds two string fields, CoCanalVenta and DeCanalVenta; data only, no methods.
''' </summary>
Friend Class clsCanalVenta
    Public CoCanalVenta As String
    Public DeCanalVenta As String
End Class
