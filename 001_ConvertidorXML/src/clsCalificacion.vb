''' <summary>
''' Carries two string fields, CoCalificadora and CoCalificacion, and has no behavior.
''' </summary>
Friend Class clsCalificacion
    Public CoCalificadora As String
    Public CoCalificacion As String
End Class
