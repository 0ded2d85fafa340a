''' <summary>
''' Wraps a single public string field, nmInstrumentoSuby, and has no other behavior.
''' </summary>
Friend Class clsInstrumento
    Public nmInstrumentoSuby As String
End Class
