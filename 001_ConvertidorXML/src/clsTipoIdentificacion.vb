''' <summary>
''' Two public string fields, CoTipoIdentificacion and DeTipoIdentificacion, with no methods
''' defined.
''' </summary>
Friend Class clsTipoIdentificacion
    Public CoTipoIdentificacion As String
    Public DeTipoIdentificacion As String
End Class
