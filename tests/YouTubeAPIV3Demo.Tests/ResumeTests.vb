''' <summary>
''' Job 7: an upload continues where the server has it, after a restart and after a failed chunk.
''' </summary>
Public Class ResumeTests

    <Fact>
    Public Sub SavedSession_IsFinishedAfterYes()
        Dim bytes = FormDriver.Mp4(1300000)
        Dim path = FormDriver.VideoFile(bytes)
        ' A session that an earlier run of the program opened and half filled before it was closed
        Dim client As New HttpClient()
        client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", FormDriver.Server.AccessToken)
        Dim location = client.PostAsync(FormDriver.Server.BaseUri & "upload/youtube/v3/videos?uploadType=resumable&part=snippet", New StringContent("{""snippet"":{""title"":""Saved""}}")).Result.Headers.Location
        Dim half As New ByteArrayContent(bytes, 0, 524288)
        half.Headers.ContentRange = New Headers.ContentRangeHeaderValue(0, 524287, bytes.Length)
        Assert.Equal(308, CInt(client.PutAsync(location, half).Result.StatusCode))

        Using driver As New FormDriver()
            Global.YouTube_API_V3_Demo.My.Settings.ResumeURI = location.AbsoluteUri
            Global.YouTube_API_V3_Demo.My.Settings.ResumeFilename = path
            driver.PrepareUpload(path)
            Dim sessions = FormDriver.Server.Sessions.Count
            driver.Click(driver.Form.btnUpload)
            Assert.Equal("Resume Upload", driver.Answer(DialogResult.Yes))
            Assert.True(driver.WaitFor(Function() driver.Form.btnStatus.Enabled))

            Dim id = driver.Ui(Function() driver.Form.txtVideoID.Text)
            Assert.Equal(bytes, FormDriver.Server.Files(id))
            Assert.Equal("Saved", CStr(FormDriver.Server.Videos(id)("snippet")("title")))
            Assert.Equal(sessions, FormDriver.Server.Sessions.Count)
            Assert.Equal("", Global.YouTube_API_V3_Demo.My.Settings.ResumeURI)
        End Using
    End Sub

    <Fact>
    Public Sub FailedChunk_IsResumedWhenTransient_AtMostThreeTimesInARow()
        Dim bytes = FormDriver.Mp4(1300000)
        ' Status and failed requests in a row: the core tries each step three times before it
        ' reports a failure, so 3 fail once, and 100 more often than the program resumes.
        For Each failure In {(Status:=500, Count:=3, Resumes:=1), (Status:=500, Count:=100, Resumes:=3), (Status:=400, Count:=1, Resumes:=0)}
            Using relay As New FailingRelay(failure.Status, failure.Count), driver As New FormDriver()
                Environment.SetEnvironmentVariable("YOUTUBE_BASE_URI", relay.BaseUri)
                Try
                    driver.PrepareUpload(FormDriver.VideoFile(bytes))
                    driver.Click(driver.Form.btnUpload)
                    Assert.True(driver.WaitFor(Function() driver.Log().Contains("End: ExecuteUploadProcess")))
                Finally
                    Environment.SetEnvironmentVariable("YOUTUBE_BASE_URI", FormDriver.Server.BaseUri)
                End Try
                Assert.Equal(failure.Resumes, driver.Log().Split(vbLf).Count(Function(line) line.EndsWith("ResumeAsync signaled")))
                Dim id = driver.Ui(Function() driver.Form.txtVideoID.Text)
                If failure.Count = 3 Then
                    Assert.Equal(bytes, FormDriver.Server.Files(id))
                Else
                    Assert.Equal("", id)
                End If
            End Using
        Next
    End Sub

End Class

''' <summary>
''' Passes requests on to the stand-in server, but answers the requests that upload or ask for
''' the second chunk with an error status, as many times in a row as it is told.
''' </summary>
Public Class FailingRelay
    Implements IDisposable

    Public ReadOnly BaseUri As String = "http://127.0.0.1:" & FormDriver.FreePort() & "/"
    Private ReadOnly listener As New HttpListener()
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    Private ReadOnly failStatus As Integer
    Private chunks, failures As Integer

    Public Sub New(failStatus As Integer, failures As Integer)
        Me.failStatus = failStatus
        Me.failures = failures
        listener.Prefixes.Add(BaseUri)
        listener.Start()
        Task.Run(AddressOf Serve)
    End Sub

    Private Async Function Serve() As Task
        While listener.IsListening
            Dim context = Await listener.GetContextAsync()
            Dim request = context.Request, response = context.Response
            Dim body As New MemoryStream()
            request.InputStream.CopyTo(body)
            If request.HttpMethod = "PUT" AndAlso body.Length > 0 Then chunks += 1
            If request.HttpMethod = "PUT" AndAlso chunks >= 2 AndAlso failures > 0 Then
                failures -= 1
                response.StatusCode = failStatus
            Else
                Dim forward As New HttpRequestMessage(New HttpMethod(request.HttpMethod), FormDriver.Server.BaseUri & request.Url.PathAndQuery.Substring(1))
                If request.HttpMethod = "PUT" OrElse request.HttpMethod = "POST" Then forward.Content = New ByteArrayContent(body.ToArray())
                For Each name In request.Headers.AllKeys.Except({"Host", "Content-Length", "Connection"})
                    If Not forward.Headers.TryAddWithoutValidation(name, request.Headers(name)) Then forward.Content?.Headers.TryAddWithoutValidation(name, request.Headers(name))
                Next
                ' The server names the session after the host it was asked at, so chunks come here too
                forward.Headers.Host = request.UserHostName
                Dim answer = Await client.SendAsync(forward)
                response.StatusCode = CInt(answer.StatusCode)
                If answer.Headers.Location IsNot Nothing Then response.AddHeader("Location", answer.Headers.Location.ToString())
                If answer.Headers.Contains("Range") Then response.AddHeader("Range", answer.Headers.GetValues("Range").First())
                response.ContentType = answer.Content.Headers.ContentType?.ToString()
                Dim bytes = Await answer.Content.ReadAsByteArrayAsync()
                response.OutputStream.Write(bytes, 0, bytes.Length)
            End If
            response.Close()
        End While
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
