''' <summary>
''' Two public string fields, NmInstrumento and DeInstrumento, with no methods defined.
''' </summary>
Friend Class clsInstrumentoFicticio
    Public NmInstrumento As String
    Public DeInstrumento As String
End Class
