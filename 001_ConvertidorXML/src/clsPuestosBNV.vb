''' <summary>
''' Wraps a single public string field, coPuestoContraparte, and has no other behavior.
''' </summary>
Friend Class clsPuestosBNV
    Public coPuestoContraparte As String
End Class
