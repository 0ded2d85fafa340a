''' <summary>
''' Two public string fields, CoTipoDepositario and DeTipoDepositario, with no methods defined.
''' </summary>
Friend Class clsTiposDepositario
    Public CoTipoDepositario As String
    Public DeTipoDepositario As String
End Class
