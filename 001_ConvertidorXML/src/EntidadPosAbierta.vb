''' <summary>
''' Typed form of one open forward position.
''' </summary>
Friend Class EntidadPosAbierta

    Public coCanalVenta As String					'B: Bolsa, I:INF
    Public coPosicionAPlazo As String				'Descripción Posición   C: Compra, V: Venta
    Public coTipoOperacion As String				'Tipo de Operación	    ML,RP
    Public nuOperacion As String					'Número de Operación
    ''' <summary>
    ''' Date and Decimal fields cannot hold a null. When absent they keep a default value that looks
    ''' like real data.
    ''' </summary>
    Public feOperacion As Date						'Fecha de Operación
    Public fePlazo As Date							'Fecha de Plazofeo
    Public coMoneda As String						'Código Moneda
    Public moPlazo As Decimal						'Monto de Plazofeo Stock
    Public nmInstrumentoSuby As String			'Nemotécnico Instrumento
    Public nmEmisor As String						        'Nombre del Emisor
    Public feVencSuby As Date			'Fecha de Vencimiento Instrumento
    Public coCliente As String                                          'Código Cliente
    Public coTipoIdentificacion As String		'Tipo Identificación
    Public coIdentificacion As String			'Identificación
    Public noCliente As String       		          'Nombre del Cliente
    Public coPuestoContraparte As String			'Puesto
    Public CoISIN As String							            'Código ISIN para el instrumento

    ''' <summary>
    ''' Each Is...Null flag records whether its matching field had no value. Check it before
    ''' trusting the field.
    ''' </summary>
    Public IsCoCanalVentaNull As Boolean
    Public IsCoPosicionAPlazoNull As Boolean
    Public IsCoTipoOperacionNull As Boolean
    Public IsNuOperacionNull As Boolean
    Public IsFeOperacionNull As Boolean
    Public IsFePlazoNull As Boolean
    Public IsCoMonedaNull As Boolean
    Public IsMoPlazoNull As Boolean
    Public IsNmInstrumentoSubyNull As Boolean
    Public IsNmEmisorNull As Boolean
    Public IsFeVencSubyNull As Boolean
    Public IsCoClienteNull As Boolean
    Public IsCoTipoIdentificacionNull As Boolean
    Public IsCoIdentificacionNull As Boolean
    Public IsNoClienteNull As Boolean
    Public IsCoPuestoContraparteNull As Boolean
    Public IsCoISINNull As Boolean

End Class
