''' <summary>
''' One entry of cmbCategory. Its DisplayMember and ValueMember find Title and Id by property name.
''' </summary>
Public Class CategoryClass
    Public Property Id As String
    Public Property Title As String

    Public Sub New(ByVal Id As String, ByVal Title As String)
        Me.Id = Id
        Me.Title = Title
    End Sub
End Class
