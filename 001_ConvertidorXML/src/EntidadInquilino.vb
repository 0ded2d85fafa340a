''' <summary>
''' Holds one typed tenant line: tenant and property codes, rent, area and justification, each with
''' an Is...Null flag, plus the line number.
''' </summary>
Class EntidadInquilino
    Public numLinea As Short
    Public coInquilino As Integer
    Public coInmueble As Integer
    Public renta As Decimal
    Public area As Single
    Public deJustificacion As String


    Public IsCoInquilinoNull As Boolean
    Public IsCoInmuebleNull As Boolean
    Public IsRentaNull As Boolean
    Public IsAreaNull As Boolean
    Public IsDeJustificacionNull As Boolean

End Class
