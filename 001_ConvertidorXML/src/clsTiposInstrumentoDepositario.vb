''' <summary>
''' Public class with two string fields, CoTipoInstrumentoDepositario and
''' DeTipoInstrumentoDepositario, and no methods.
''' </summary>
Public Class clsTiposInstrumentoDepositario
    Public CoTipoInstrumentoDepositario As String
    Public DeTipoInstrumentoDepositario As String
End Class
