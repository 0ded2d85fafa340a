''' <summary>
''' Pairs a Short CoEstandarizacion with a string DeEstandarizacion; it holds data only.
''' </summary>
Friend Class clsEstandarizacion
    Public CoEstandarizacion As Short
    Public DeEstandarizacion As String
End Class
