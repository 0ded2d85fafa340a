''' <summary>
''' Holds two public string fields, CoMoneda and DeMoneda; it is data only.
''' </summary>
Friend Class clsMoneda
    Public CoMoneda As String
    Public DeMoneda As String
End Class
