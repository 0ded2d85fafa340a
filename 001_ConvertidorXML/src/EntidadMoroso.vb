''' <summary>
''' Typed record of one parsed line: a Short line number, Integer codes, three Decimal amounts, a
''' day count and a Short code.
''' </summary>
Friend Class EntidadMoroso
    Public numLinea As Short
    Public coInquilino As Integer
    Public coInmueble As Integer
    Public moCuentaCobrar As Decimal
    Public moEstimacionIncobrable As Decimal
    Public moSaldoCuentaOrden As Decimal
    Public nuDiasAntiguedad As Integer
    Public coProcesoJudicial As Short
End Class
