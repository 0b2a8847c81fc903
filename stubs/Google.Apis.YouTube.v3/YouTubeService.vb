' Stand-in for the YouTube Data API v3 service of the Google.Apis.YouTube.v3 client library, which the
' package registry here does not serve. The real Google.Apis core does the HTTP, JSON, auth and
' resumable-upload work; this file only names the service, its requests and their parameters.

Namespace Google.Apis.YouTube.v3

    Public Class YouTubeService
        Inherits BaseClientService

        Public Class Scope
            Public Const Youtube As String = "https://www.googleapis.com/auth/youtube"
        End Class

        Public Sub New(initializer As Initializer)
            MyBase.New(initializer)
            Videos = New VideosResource(Me)
        End Sub

        Public ReadOnly Property Videos As VideosResource

        Public Overrides ReadOnly Property Name As String = "youtube"

        ''' <summary>
        ''' YOUTUBE_BASE_URI, where it is set, points the service at another server.
        ''' </summary>
        Public Overrides ReadOnly Property BaseUri As String
            Get
                Return If(Environment.GetEnvironmentVariable("YOUTUBE_BASE_URI"), "https://www.googleapis.com/") & BasePath
            End Get
        End Property

        Public Overrides ReadOnly Property BasePath As String = "youtube/v3/"

        Public Overrides ReadOnly Property Features As IList(Of String) = New String() {}
    End Class

    ''' <summary>
    ''' Registers every property marked RequestParameter as an optional query parameter.
    ''' </summary>
    Public MustInherit Class YouTubeBaseServiceRequest(Of TResponse)
        Inherits ClientServiceRequest(Of TResponse)

        Private ReadOnly _methodName, _httpMethod, _restPath As String

        Protected Sub New(service As IClientService, methodName As String, httpMethod As String, restPath As String)
            MyBase.New(service)
            _methodName = methodName
            _httpMethod = httpMethod
            _restPath = restPath
            InitParameters()
        End Sub

        Public Overrides ReadOnly Property MethodName As String
            Get
                Return _methodName
            End Get
        End Property

        Public Overrides ReadOnly Property HttpMethod As String
            Get
                Return _httpMethod
            End Get
        End Property

        Public Overrides ReadOnly Property RestPath As String
            Get
                Return _restPath
            End Get
        End Property

        Protected Overrides Sub InitParameters()
            MyBase.InitParameters()
            For Each prop As PropertyInfo In Me.GetType().GetProperties()
                Dim parameterAttribute = DirectCast(Attribute.GetCustomAttribute(prop, GetType(RequestParameterAttribute)), RequestParameterAttribute)
                If parameterAttribute IsNot Nothing Then
                    RequestParameters.Add(parameterAttribute.Name, New Parameter With {.Name = parameterAttribute.Name, .IsRequired = False, .ParameterType = "query"})
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A list request of one resource, with the parts of it to return.
    ''' </summary>
    Public MustInherit Class YouTubeListRequest(Of TResponse)
        Inherits YouTubeBaseServiceRequest(Of TResponse)

        Protected Sub New(service As IClientService, part As String, restPath As String)
            MyBase.New(service, "list", "GET", restPath)
            Me.Part = part
        End Sub

        <RequestParameter("part", RequestParameterType.Query)>
        Public Property Part As String
    End Class

    Public Class VideosResource
        Private ReadOnly service As IClientService

        Public Sub New(service As IClientService)
            Me.service = service
        End Sub

        ''' <summary>
        ''' With resumeUri, UploadAsync continues that saved session instead of starting a new one.
        ''' </summary>
        Public Function Insert(body As Video, part As String, stream As Stream, contentType As String, Optional resumeUri As Uri = Nothing) As InsertMediaUpload
            Return New InsertMediaUpload(service, body, part, stream, contentType, resumeUri)
        End Function

        Public Class InsertMediaUpload
            Inherits ResumableUpload(Of Video, Video)

            Private ReadOnly resumeUri As Uri

            Public Sub New(service As IClientService, body As Video, part As String, stream As Stream, contentType As String, resumeUri As Uri)
                MyBase.New(service, "/upload/" & service.BasePath & "videos", "POST", stream, contentType)
                Me.Body = body
                Me.Part = part
                Me.resumeUri = resumeUri
            End Sub

            <RequestParameter("part", RequestParameterType.Query)>
            Public Property Part As String

            ''' <summary>
            ''' The core raises its first progress event on the calling thread. Under Mono a handler that
            ''' calls Control.EndInvoke on the UI thread waits forever, so the upload and each resume
            ''' start on the thread pool. A resume's failure may be raised on the calling thread too,
            ''' when the request fails before the core first waits.
            ''' </summary>
            Public Shadows Function UploadAsync(cancellationToken As CancellationToken) As Task(Of IUploadProgress)
                If resumeUri Is Nothing Then Return Task.Run(Function() MyBase.UploadAsync(cancellationToken))
                Return Task.Run(Function() ResumeAsync(resumeUri, cancellationToken))
            End Function

            Public Overloads Function ResumeAsync(cancellationToken As CancellationToken) As Task(Of IUploadProgress)
                Return Task.Run(Function() MyBase.ResumeAsync(cancellationToken))
            End Function
        End Class

        Public Class ListRequest
            Inherits YouTubeListRequest(Of VideoListResponse)

            Public Sub New(service As IClientService, part As String)
                MyBase.New(service, part, "videos")
            End Sub

            <RequestParameter("id", RequestParameterType.Query)>
            Public Property Id As String
        End Class

        Public Class DeleteRequest
            Inherits YouTubeBaseServiceRequest(Of String)

            Public Sub New(service As IClientService, id As String)
                MyBase.New(service, "delete", "DELETE", "videos")
                Me.Id = id
            End Sub

            <RequestParameter("id", RequestParameterType.Query)>
            Public Property Id As String
        End Class
    End Class

    Public Class ChannelsResource
        Public Class ListRequest
            Inherits YouTubeListRequest(Of ChannelListResponse)

            Public Sub New(service As IClientService, part As String)
                MyBase.New(service, part, "channels")
            End Sub

            <RequestParameter("mine", RequestParameterType.Query)>
            Public Property Mine As Boolean?

            <RequestParameter("fields", RequestParameterType.Query)>
            Public Property Fields As String
        End Class
    End Class

    Public Class VideoCategoriesResource
        Public Class ListRequest
            Inherits YouTubeListRequest(Of VideoCategoryListResponse)

            Public Sub New(service As IClientService, part As String)
                MyBase.New(service, part, "videoCategories")
            End Sub

            <RequestParameter("hl", RequestParameterType.Query)>
            Public Property Hl As String

            <RequestParameter("regionCode", RequestParameterType.Query)>
            Public Property RegionCode As String
        End Class
    End Class

End Namespace
