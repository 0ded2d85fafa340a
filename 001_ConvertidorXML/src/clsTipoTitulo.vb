''' <summary>
''' Pairs a Short CoTipoTitulo with a string DeTipoTitulo; it holds data only.
''' </summary>
Friend Class clsTipoTitulo
    Public CoTipoTitulo As Short
    Public DeTipoTitulo As String
End Class
