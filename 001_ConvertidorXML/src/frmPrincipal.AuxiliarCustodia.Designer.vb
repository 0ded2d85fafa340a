Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    Public WithEvents PaqueteAuxiliarCustodiaCmbo As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DTPFechaAuxiliarCustodia As System.Windows.Forms.DateTimePicker
End Class
