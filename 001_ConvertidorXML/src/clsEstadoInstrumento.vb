''' <summary>
''' Two public string fields, CoEstadoInstrumento and DeEstadoInstrumento, with no methods defined.
''' </summary>
Friend Class clsEstadoInstrumento
    Public CoEstadoInstrumento As String
    Public DeEstadoInstrumento As String
End Class
