''' <summary>
''' Wraps a single public string field, nmEmisor, and has no other behavior.
''' </summary>
Friend Class clsEmisor
    Public nmEmisor As String
End Class
