' Stand-in for Google's sign-in and the YouTube Data API v3 server, which can't be reached from
' these machines. It signs the user "user" in by storing a fresh token in the Google.Apis.Auth
' token store, accepts only that token, and keeps its channel, videos and upload sessions while
' it runs. Start: mono YouTubeServer.exe PORT ["channel title" ["channel description"]]; an empty
' title stands for an account that has no channel.
Public Class YouTubeServer

    Private Shared ReadOnly Categories As String(,) = {
        {"1", "Film & Animation"}, {"2", "Autos & Vehicles"}, {"10", "Music"}, {"15", "Pets & Animals"},
        {"17", "Sports"}, {"19", "Travel & Events"}, {"20", "Gaming"}, {"22", "People & Blogs"},
        {"23", "Comedy"}, {"24", "Entertainment"}, {"25", "News & Politics"}, {"26", "Howto & Style"},
        {"27", "Education"}, {"28", "Science & Technology"}}

    Public Class UploadSession
        Public Video As JObject
        Public Data As New MemoryStream()
        Public VideoId As String
    End Class

    ''' <summary>
    ''' The stored videos by id, each with the bytes that were uploaded for it.
    ''' </summary>
    Public ReadOnly Videos As New Dictionary(Of String, JObject)
    Public ReadOnly Files As New Dictionary(Of String, Byte())
    Public ReadOnly Sessions As New Dictionary(Of String, UploadSession)
    Public ReadOnly Property BaseUri As String
    Public ReadOnly Property AccessToken As String = Guid.NewGuid().ToString("N")
    Public ChannelTitle As String

    Private ReadOnly listener As New HttpListener()
    Private ReadOnly channelDescription As String
    Private ReadOnly random As New Random()

    Public Sub New(port As Integer, channelTitle As String, channelDescription As String)
        Me.BaseUri = "http://127.0.0.1:" & port & "/"
        Me.ChannelTitle = channelTitle
        Me.channelDescription = channelDescription
        listener.Prefixes.Add(BaseUri)
    End Sub

    Public Shared Sub Main(args As String())
        Dim server As New YouTubeServer(CInt(args(0)), If(args.Length > 1, args(1), "My Channel"), If(args.Length > 2, args(2), "Videos of my own."))
        server.Start()
        Console.WriteLine("YouTube stand-in server on " & server.BaseUri & "; user signed in")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Signs the user in and serves requests on a background thread.
    ''' </summary>
    Public Sub Start()
        Dim token As New TokenResponse With {.AccessToken = AccessToken, .TokenType = "Bearer", .ExpiresInSeconds = 3600, .IssuedUtc = DateTime.UtcNow}
        Call New FileDataStore("Google.Apis.Auth").StoreAsync("user", token).Wait()
        listener.Start()
        Dim thread As New Thread(AddressOf Serve) With {.IsBackground = True}
        thread.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening
                Exit While
            End Try
            Dim response = context.Response
            Try
                Handle(context.Request, response)
            Catch ex As Exception
                SendError(response, 500, ex.Message)
            End Try
            Console.WriteLine("{0} {1} -> {2}", context.Request.HttpMethod, context.Request.Url.PathAndQuery, response.StatusCode)
            response.Close()
        End While
    End Sub

    Private Sub Handle(request As HttpListenerRequest, response As HttpListenerResponse)
        ' Only the one token this server stored in Start is accepted. The real API accepts any
        ' valid OAuth token Google issued and answers 401 otherwise.
        If request.Headers("Authorization") <> "Bearer " & AccessToken Then
            SendError(response, 401, "Request had invalid authentication credentials.")
            Return
        End If
        Dim query = request.QueryString
        Select Case request.HttpMethod & " " & request.Url.AbsolutePath
            Case "GET /youtube/v3/channels"
                ' Only the mine filter is served here, whereas the real channels list also filters
                ' by id or forUsername.
                If query("mine") <> "true" Then
                    SendError(response, 400, "No filter selected. Expected one of: mine")
                    Return
                End If
                Dim channel As New JObject From {{"kind", "youtube#channel"}, {"id", "UC" & AccessToken.Substring(0, 22)},
                    {"snippet", New JObject From {{"title", ChannelTitle}, {"description", channelDescription}}}}
                Dim list As New JObject From {{"kind", "youtube#channelListResponse"}}
                If ChannelTitle <> "" Then list("items") = New JArray(channel)
                SendJson(response, 200, list)
            Case "GET /youtube/v3/videoCategories"
                ' Any non-empty regionCode gets this same list, and hl is ignored. The real API
                ' returns the categories of that region, titled in the hl language, and also
                ' accepts an id filter instead.
                If String.IsNullOrEmpty(query("regionCode")) Then
                    SendError(response, 400, "No filter selected. Expected one of: id, regionCode")
                    Return
                End If
                Dim items As New JArray()
                For i = 0 To Categories.GetUpperBound(0)
                    items.Add(New JObject From {{"kind", "youtube#videoCategory"}, {"id", Categories(i, 0)},
                        {"snippet", New JObject From {{"title", Categories(i, 1)}, {"assignable", True}}}})
                Next
                SendJson(response, 200, New JObject From {{"kind", "youtube#videoCategoryListResponse"}, {"items", items}})
            Case "GET /youtube/v3/videos"
                Dim parts = ("id," & query("part")).Split(","c)
                Dim items As New JArray()
                For Each id In If(query("id"), "").Split(","c)
                    If Videos.ContainsKey(id) Then
                        Dim item As New JObject From {{"kind", "youtube#video"}}
                        For Each p In Videos(id).Properties()
                            If parts.Contains(p.Name) Then item.Add(p.Name, p.Value.DeepClone())
                        Next
                        items.Add(item)
                    End If
                Next
                SendJson(response, 200, New JObject From {{"kind", "youtube#videoListResponse"}, {"items", items}})
            Case "DELETE /youtube/v3/videos"
                If Not Videos.Remove(If(query("id"), "")) Then
                    SendError(response, 404, "The video identified by the id parameter could not be found.")
                    Return
                End If
                Files.Remove(query("id"))
                response.StatusCode = 204
            Case "POST /upload/youtube/v3/videos"
                ' The real API also takes uploadType media and multipart. This stub answers 400 to
                ' anything but a resumable session.
                If query("uploadType") <> "resumable" Then
                    SendError(response, 400, "Only resumable uploads are served.")
                    Return
                End If
                Dim sessionId = NewId(20)
                ' Dates stay the strings that were sent
                Using reader As New Newtonsoft.Json.JsonTextReader(New StreamReader(Body(request))) With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None}
                    Sessions(sessionId) = New UploadSession With {.Video = JObject.Load(reader)}
                End Using
                response.AddHeader("Location", "http://" & request.UserHostName & "/upload/youtube/v3/videos?uploadType=resumable&part=" & query("part") & "&upload_id=" & sessionId)
                response.StatusCode = 200
            Case "PUT /upload/youtube/v3/videos"
                PutChunk(request, response)
            Case Else
                SendError(response, 404, "Not Found")
        End Select
    End Sub

    ''' <summary>
    ''' Takes a chunk named by Content-Range "bytes A-B/N", or answers "bytes */N" with where the
    ''' session stands: 308 with the Range held until all N bytes are there, then the stored video.
    ''' </summary>
    Private Sub PutChunk(request As HttpListenerRequest, response As HttpListenerResponse)
        Dim session As UploadSession = Nothing
        If Not Sessions.TryGetValue(If(request.QueryString("upload_id"), ""), session) Then
            SendError(response, 404, "Upload session not found.")
            Return
        End If
        Dim range = request.Headers("Content-Range").Substring("bytes ".Length).Split("/"c)
        Dim total = Long.Parse(range(1))
        If session.VideoId Is Nothing AndAlso range(0) <> "*" Then
            Dim first = Long.Parse(range(0).Split("-"c)(0))
            If first > session.Data.Length Then
                SendError(response, 400, "Chunk starts at " & first & " but " & session.Data.Length & " bytes are held.")
                Return
            End If
            Dim chunk As New MemoryStream()
            Body(request).CopyTo(chunk)
            Dim skip = session.Data.Length - first
            If chunk.Length > skip Then session.Data.Write(chunk.GetBuffer(), CInt(skip), CInt(chunk.Length - skip))
        End If
        If session.VideoId Is Nothing AndAlso session.Data.Length >= total Then
            session.VideoId = StoreVideo(session)
        End If
        If session.VideoId Is Nothing Then
            If session.Data.Length > 0 Then response.AddHeader("Range", "bytes=0-" & (session.Data.Length - 1))
            response.StatusCode = 308
            response.StatusDescription = "Resume Incomplete"
        ElseIf Videos.ContainsKey(session.VideoId) Then
            SendJson(response, 200, Videos(session.VideoId))
        Else
            SendError(response, 404, "The video was deleted.")
        End If
    End Sub

    ''' <summary>
    ''' Stores the uploaded video and works out its processing from the file's first bytes: an empty
    ''' file fails, one that starts as neither MP4 nor MPEG fails with a processing error.
    ''' </summary>
    Private Function StoreVideo(session As UploadSession) As String
        Dim data = session.Data.ToArray()
        ' Processing is decided at once from the first bytes, so a finished upload is immediately
        ' processed or failed. On YouTube the video is first reported as uploaded and is processed
        ' later.
        Dim isMp4 = data.Length >= 8 AndAlso Text.Encoding.ASCII.GetString(data, 4, 4) = "ftyp"
        Dim isMpeg = data.Length >= 4 AndAlso data(0) = 0 AndAlso data(1) = 0 AndAlso data(2) = 1 AndAlso (data(3) = &HBA OrElse data(3) = &HB3)
        Dim status As New JObject From {{"privacyStatus", If(session.Video.SelectToken("status.privacyStatus"), "public")}}
        Dim suggestions As New JObject()
        If data.Length = 0 Then
            status("uploadStatus") = "failed"
            status("failureReason") = "emptyFile"
        ElseIf Not (isMp4 OrElse isMpeg) Then
            status("uploadStatus") = "failed"
            status("failureReason") = "invalidFile"
            suggestions("processingErrors") = New JArray("notAVideoFile")
        Else
            status("uploadStatus") = "processed"
        End If
        Dim id = NewId(11)
        Dim video As New JObject From {{"kind", "youtube#video"}, {"id", id},
            {"snippet", If(session.Video("snippet"), New JObject())}, {"status", status},
            {"statistics", New JObject From {{"viewCount", "0"}}},
            {"recordingDetails", If(session.Video("recordingDetails"), New JObject())}, {"suggestions", suggestions}}
        Videos(id) = video
        Files(id) = data
        Return id
    End Function

    ''' <summary>
    ''' The request body, unpacked where the client sent it gzipped.
    ''' </summary>
    Private Shared Function Body(request As HttpListenerRequest) As Stream
        If request.Headers("Content-Encoding") = "gzip" Then Return New Compression.GZipStream(request.InputStream, Compression.CompressionMode.Decompress)
        Return request.InputStream
    End Function

    Private Function NewId(length As Integer) As String
        Const letters = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789-_"
        Dim id As New Text.StringBuilder()
        For i = 1 To length
            id.Append(letters(random.Next(letters.Length)))
        Next
        Return id.ToString()
    End Function

    Private Shared Sub SendError(response As HttpListenerResponse, code As Integer, message As String)
        SendJson(response, code, New JObject From {{"error", New JObject From {{"code", code}, {"message", message},
            {"errors", New JArray(New JObject From {{"message", message}, {"domain", "youtube"}})}}}})
    End Sub

    Private Shared Sub SendJson(response As HttpListenerResponse, code As Integer, json As JObject)
        Dim bytes = Text.Encoding.UTF8.GetBytes(json.ToString())
        response.StatusCode = code
        response.ContentType = "application/json; charset=UTF-8"
        response.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub

End Class
