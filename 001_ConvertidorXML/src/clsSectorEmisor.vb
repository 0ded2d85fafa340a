''' <summary>
''' Pairs a Short CoSectorEmisor with a string DeSectorEmisor; it holds data only.
''' </summary>
Friend Class clsSectorEmisor
    Public CoSectorEmisor As Short
    Public DeSectorEmisor As String
End Class
