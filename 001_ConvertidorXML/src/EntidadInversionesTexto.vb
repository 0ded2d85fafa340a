''' <summary>
''' Untyped counterpart of EntidadInversion, keeping each column as trimmed text.
''' </summary>
Friend Class EntidadInversionesTexto
	Public coTipoTitulo As String
	Public coISIN As String
	Public nmEmisor As String
	Public nmInstrumento As String
	Public coMoneda As String
	Public feVencimiento As String
	Public moValorInversion As String
	Public moValorProductos As String
	Public coCuentaModelo As String
	Public coCuentaProductos As String
End Class
