''' <summary>
''' One validation version of the converter, read from VersionesValidaciones.
''' </summary>
Friend Class VersionConvertidor
    Public Id As String
    Public Version As String
    Public FechaInicio As Date
    Public Detalle As String
End Class
