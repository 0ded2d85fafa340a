''' <summary>
''' Pairs a Short CoPeriodicidad with a string DePeriodicidad; it holds data only.
''' </summary>
Friend Class clsPeriodicidad
    Public CoPeriodicidad As Short
    Public DePeriodicidad As String
End Class
