''' <summary>
''' Typed form of one investment line, filled by parseLineaInversiones and numbered through nuLinea
''' when added to a package collection.
''' </summary>
Friend Class EntidadInversion
	Public nuLinea As Short
	Public coTipoTitulo As Short
	Public coISIN As String
	Public nmEmisor As String
	Public nmInstrumento As String
	Public coMoneda As String
	Public feVencimiento As Date
	Public moValorInversion As Decimal
	Public moValorProductos As Decimal
	Public coCuentaModelo As Long
	Public coCuentaProductos As Long
    ''' <summary>
    ''' Each field except nuLinea has a matching Boolean flag, since Short, Date, Decimal and Long
    ''' cannot themselves be null.
    ''' </summary>
    Public IsCoTipoTituloNull As Boolean
    Public IsNmEmisorNull As Boolean
    Public IsNmInstrumentoNull As Boolean
    Public IsCoMonedaNull As Boolean
    Public IsFeVencimientoNull As Boolean
    Public IsMoValorInversionNull As Boolean
    Public IsMoValorProductosNull As Boolean
    Public IsCoISINNull As Boolean
    Public IsCoCuentaModeloNull As Boolean
    Public IsCoCuentaProductosNull As Boolean
End Class
