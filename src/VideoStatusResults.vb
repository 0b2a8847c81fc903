''' <summary>
''' One video as GetVideoStatus reports it to btnStatus_Click.
''' </summary>
Public Class VideoStatusResults
    Public Property VideoID As String
    Public Property Title As String
    Public Property Description As String
    Public Property Status As String
End Class
