''' <summary>
''' Integer coInmueble and string DeInmueble, plus a clsRegulado reference held in Regulado.
''' </summary>
Friend Class clsInmueble
    Public coInmueble As Integer
    Public DeInmueble As String
    Public Regulado As clsRegulado

End Class
