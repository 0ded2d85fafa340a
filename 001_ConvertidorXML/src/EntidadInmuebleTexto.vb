''' <summary>
''' Holds a property line as raw text before conversion; allowNulldeterioro defaults to True.
''' </summary>
Class EntidadInmuebleTexto

#Region "Atributos"
    Public coInmueble As String
    Public financiamiento As String
    Public mejoras As String
    Public plusvalia As String
    Public libros As String
    Public costo As String
    Public poOcupacion As String
    Public ampliaciones As String
    Public deterioro As String
    Public allowNulldeterioro As Boolean = True
#End Region

End Class
