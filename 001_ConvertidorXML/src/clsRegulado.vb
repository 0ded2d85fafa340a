''' <summary>
''' Regulated entity entry; the flags tell whether it holds properties and tenants.
''' </summary>
Friend Class clsRegulado
    Public CoRegulado As String
    Public CoRol As Short
    Public DeRegulado As String
    Public hasInmuebles As Boolean
    Public hasInquilinos As Boolean
End Class
