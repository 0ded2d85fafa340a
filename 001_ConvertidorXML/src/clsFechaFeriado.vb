''' <summary>
''' Wraps one Date field, FeFeriado, with no other members or behavior.
''' </summary>
Friend Class clsFechaFeriado
    Public FeFeriado As Date
End Class
