''' <summary>
''' Holds a tenant line as raw text; conAdvertenciaColumnasInnecesarias defaults to False.
''' </summary>
Class EntidadInquilinoTexto
    Public coInquilino As String
    Public coInmueble As String
    Public renta As String
    Public area As String
    Public deJustificacion As String
    Public conAdvertenciaColumnasInnecesarias As Boolean = False

End Class
