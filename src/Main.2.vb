Option Compare Text
Imports Google.Apis.YouTube.v3
Imports Google.Apis.Auth.OAuth2
Imports System.Threading
Imports System

Public Class Main

    Private Async Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click

        ' Trimmed values are written back so whitespace-only fields count as empty in the check
        ' below.
        txtTitle.Text = txtTitle.Text.Trim()
        txtDescription.Text = txtDescription.Text.Trim()
        txtKeywords.Text = txtKeywords.Text.Trim()


        If txtTitle.Text.Length = 0 OrElse txtDescription.Text.Length = 0 OrElse txtKeywords.Text.Length = 0 Then
            MsgBox("Title, Description or Keywords TextBox is empty", MsgBoxStyle.Exclamation, "Enter values")
            Exit Sub
        End If


        ' IsDate accepts any text that parses as a date under the current culture.
        If Not IsDate(txtDateRecorded.Text) Then

            MsgBox("Click Date Recorded TextBox to enter a recorded date", MsgBoxStyle.Exclamation, "Enter values")
            Exit Sub

        End If

        Await ExecuteUploadProcess()

        ' The status button stays disabled unless a video ID is present after the upload.
        If Me.txtVideoID.Text.Length > 0 Then

            btnStatus.Enabled = True

        End If

    End Sub

    Private Async Function ExecuteUploadProcess() As Task


        MsgBox(vbNewLine + "Click OK and use your default browser to login to Google with the Google account that the video should be uploaded to." +
               vbNewLine + vbNewLine)

        Await GetCredentials()

        MsgBox(vbNewLine + "Get Credentials Succeeded" + vbNewLine)

    End Function

    Private Async Function GetCredentials() As Task

        Try

            AddToLog("Begin: GetCredentials")

            ' The "user" key names the account whose token is requested.
            Me.OAUth2Credential = Await GoogleWebAuthorizationBroker.AuthorizeAsync(New ClientSecrets With {
                                                                                        .ClientId = "Your Client ID goes here ..............................................",
                                                                                        .ClientSecret = "Your Client Secret goes here."
                                                                                    },
                                                                                    {YouTubeService.Scope.Youtube},
                                                                                    "user",
                                                                                    CancellationToken.None,
                                                                                    Nothing,
                                                                                    Nothing)

            AddToLog("End: GetCredentials")

            ' Both checks keep the log line from throwing when no token came back.
            If OAUth2Credential IsNot Nothing Then
                If OAUth2Credential.Token IsNot Nothing Then
                    AddToLog("Token Issued: " & OAUth2Credential.Token.Issued.ToString())
                End If
            End If

        Catch ex As Exception

            ' End stops the whole application at once, so a failed sign-in never returns to
            ' ExecuteUploadProcess and "Get Credentials Succeeded" shows only after success.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Google Authorization")
            End

        End Try

    End Function

End Class
