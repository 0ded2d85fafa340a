''' <summary>
''' Holds one typed property line: code, Decimal amounts, Single occupancy and line number, each
''' with an Is...Null flag. IsMoDeterioroNull starts True, so deterioro stays flagged null until a
''' caller clears the flag.
''' </summary>
Class EntidadInmueble

#Region "Atributos"
    Public numLinea As Short
    Public coInmueble As Integer
    Public financiamiento As Decimal
    Public mejoras As Decimal
    Public plusvalia As Decimal
    Public libros As Decimal
    Public costo As Decimal
    Public poOcupacion As Single
    Public ampliaciones As Decimal
    Public deterioro As Decimal
#End Region


    Public IsReguladoNull As Boolean
    Public IsCoInmuebleNull As Boolean
    Public IsFinanciamientoNull As Boolean
    Public IsMejorasNull As Boolean
    Public IsPlusvaliaNull As Boolean
    Public IsLibrosNull As Boolean
    Public IsCostoNull As Boolean
    Public IsPoOcupacionNull As Boolean
    Public IsAmpliacionesNull As Boolean
    Public IsMoDeterioroNull As Boolean = True

End Class
