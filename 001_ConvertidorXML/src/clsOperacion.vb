''' <summary>
''' Holds two public string fields, CoOperacion and DeOperacion; it is data only.
''' </summary>
Friend Class clsOperacion
    Public CoOperacion As String
    Public DeOperacion As String
End Class
