''' <summary>
''' Plain data holder with two string fields, CoModeloNegocio and DeModeloNegocio.
''' </summary>
Friend Class ModeloNegocio
    Public CoModeloNegocio As String
    Public DeModeloNegocio As String
End Class
