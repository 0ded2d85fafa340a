''' <summary>
''' Public rather than Friend; pairs a Short CoProcesoJudicial with a string DeProcesoJudicial.
''' </summary>
Public Class clsProcesoJudicial
    Public CoProcesoJudicial As Short
    Public DeProcesoJudicial As String
End Class
