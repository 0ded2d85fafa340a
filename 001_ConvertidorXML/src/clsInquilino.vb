''' <summary>
''' Integer coInquilino and string DeInquilino, linked to one clsInmueble through its inmueble
''' field.
''' </summary>
Friend Class clsInquilino

    Public coInquilino As Integer
    Public DeInquilino As String
    Public inmueble As clsInmueble
End Class
