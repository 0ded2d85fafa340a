''' <summary>
''' Pairs a Short CoBaseCalculo with a string DeBaseCalculo; it holds data only.
''' </summary>
Friend Class clsBaseCalculo
    Public CoBaseCalculo As Short
    Public DeBaseCalculo As String
End Class
