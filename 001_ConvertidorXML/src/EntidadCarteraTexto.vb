''' <summary>
''' Holds one portfolio line as text: every field, including dates, rates, amounts and codes, is a
''' String. The field names match those of EntidadCartera, which adds the typed values, the line
''' number and the Is...Null flags. This class has no flags, so whether a field is empty can only be
''' judged from its text.
''' </summary>
Class EntidadCarteraTexto

#Region "Atributos"

    Public feOperacion As String
    Public coCanalVenta As String
    Public nuOperacion As String
    Public coTipoTitulo As String
    Public nmEmisor As String
    Public noEmisor As String
    Public nmInstrumento As String
    Public noInstrumento As String
    Public idEstandarizacion As String
    Public coSectorEmisor As String
    Public coCalificadoraRiesgo As String
    Public coCalificacion As String
    Public coMoneda As String
    Public inRecompras As String
    Public feVencimiento As String
    Public fePagoInteres As String
    Public coPeriodicidad As String
    Public poTasaNeta As String
    Public poPremio As String
    Public nuDiasBaseCalculo As String
    Public moValorFacial As String
    Public moCostoAdquisicion As String
    Public moPrimasDescuentos As String
    Public moGananciasPerdidas As String
    Public moValorLibros As String
    Public moInteresesAcumulados As String
    Public moPrecioMercadoSAFI As String
    Public MoDeterioro As String
    Public CoCustodio As String
    Public CoISIN As String
    Public NuSerie As String
    Public CoTipoMercado As String
    Public CoModeloNegocio As String
    Public CoCuentaModelo As String
    Public CoCuentaDeterioro As String
    Public CoCuentaProducto As String
#End Region

End Class
