''' <summary>
''' Holds the same seven values as EntidadMoroso, except numLinea, all kept as raw strings.
''' </summary>
Friend Class EntidadMorosoTexto
    Public coInquilino As String
    Public coInmueble As String
    Public moCuentaCobrar As String
    Public moEstimacionIncobrable As String
    Public moSaldoCuentaOrden As String
    Public nuDiasAntiguedad As String
    Public coProcesoJudicial As String
End Class
