''' <summary>
''' Three public string fields: CoSociedadClasificadora, DeSociedadClasificadora and
''' CoInternacionalidad, with no methods.
''' </summary>
Friend Class clsSociedadClasificadora
    Public CoSociedadClasificadora As String
    Public DeSociedadClasificadora As String
    Public CoInternacionalidad As String
End Class
