''' <summary>
''' Holds one record's values as public fields, with no methods or checks; callers fill and read the
''' fields directly, and the Boolean flags at the end mark which optional values are absent.
''' </summary>
Friend Class EntidadAuxiliarCustodia
    Public coDepositarioCustodio As String
    Public noDepositarioCustodio As String
    Public nuCuentaDelCliente As String
    Public nuCuentaDelClienteDepositario As String
    Public coTipoIdentificacion As String
    Public coIdentificacion As String
    Public coTipoInstrumento As Integer
    Public coMoneda As String
    Public nuIndicadorEstandarizacion As Integer
    Public coISIN As String
    Public coNemotecnicoInstrumento As String
    Public coNemotecnicoEmisor As String
    Public feFechaVencimiento As Date
    Public nuValorNumerico As Double
    Public nuCantidades As Double
    Public nuTasaInteres As Double
    Public nuPeriodicidad As Integer
    Public nuPremio As Double
    Public nuSerie As String
    Public nuPrecioCompra As Double
    Public nuPrecioVector As Double
    Public coEstadoInstrumento As String
    ''' <summary>
    ''' Each flag pairs with the field of the same name minus Null; Date, Double and Integer cannot
    ''' hold Nothing, so only the flag distinguishes an absent value from zero or the default date.
    ''' </summary>
    Public nuIndicadorEstandarizacionNull As Boolean
    Public feFechaVencimientoNull As Boolean
    Public nuCantidadesNull As Boolean
    Public nuTasaInteresNull As Boolean
    Public nuPeriodicidadNull As Boolean
    Public nuPremioNull As Boolean
    ''' <summary>
    ''' nuSerie is a String, unlike the other flagged fields, so it gets a flag even though it can
    ''' itself hold Nothing.
    ''' </summary>
    Public nuSerieNull As Boolean
End Class
