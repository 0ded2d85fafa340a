''' <summary>
''' Two public string fields, CoCustodio and DeCustodio, with no methods at all.
''' </summary>
Friend Class clsCustodio
    Public CoCustodio As String
    Public DeCustodio As String
End Class
