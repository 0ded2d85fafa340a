''' <summary>
''' Stores CoPaquete, NuPeriodo and NuAno as Short, FeCorte as Date, and DePeriodo as text.
''' </summary>
Friend Class clsFechaCorte
    Public CoPaquete As Short
    Public FeCorte As Date
    Public NuPeriodo As Short
    Public DePeriodo As String
    Public NuAno As Short
End Class
