''' <summary>
''' Holds one custody-account record as plain strings: depositary, client and internal accounts,
''' identification, ISIN and issuer, and price, face and book values, with no conversion or checks.
''' </summary>
Class EntidadAuxiliarCustodiaText
    Public coDepositarioCustodio As String
    Public noDepositarioCustodio As String
    Public nuCuentaDelCliente As String
    Public nuCuentaInterna As String
    Public coTipoIdentificacion As String
    Public coIdentificacion As String
    Public noCliente As String
    Public coTipoCliente As String
    Public coIsin As String
    Public noRazonSocialEmisor As String
    Public nuPrecioPromedioLiq As String
    Public nuValorFacial As String
    Public nuValorContable As String
    Public coEstadoInestrumento As String

End Class
