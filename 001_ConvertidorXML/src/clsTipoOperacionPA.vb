''' <summary>
''' Two public string fields, CoTipoOperacion and DeTipoOperacion, with no methods defined.
''' </summary>
Friend Class clsTipoOperacionPA
    Public CoTipoOperacion As String
    Public DeTipoOperacion As String
End Class
