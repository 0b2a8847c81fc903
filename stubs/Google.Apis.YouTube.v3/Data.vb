' Stand-in for the data classes of the Google.Apis.YouTube.v3 client library: only the properties
' that the program reads or sets, under the API's JSON names.
Namespace Google.Apis.YouTube.v3.Data

    ''' <summary>
    ''' Unlike the library's Video, which also has Kind, ETag and parts such as ContentDetails and
    ''' Player, this stub holds only these six properties. Its other classes likewise keep only the
    ''' fields named here.
    ''' </summary>
    Public Class Video
        <JsonProperty("id")> Public Property Id As String
        <JsonProperty("snippet")> Public Property Snippet As VideoSnippet
        <JsonProperty("status")> Public Property Status As VideoStatus
        <JsonProperty("statistics")> Public Property Statistics As VideoStatistics
        <JsonProperty("recordingDetails")> Public Property RecordingDetails As VideoRecordingDetails
        <JsonProperty("suggestions")> Public Property Suggestions As VideoSuggestions
    End Class

    Public Class VideoSnippet
        <JsonProperty("title")> Public Property Title As String
        <JsonProperty("description")> Public Property Description As String
        <JsonProperty("tags")> Public Property Tags As IList(Of String)
        <JsonProperty("categoryId")> Public Property CategoryId As String
    End Class

    Public Class VideoStatus
        <JsonProperty("privacyStatus")> Public Property PrivacyStatus As String
        <JsonProperty("uploadStatus")> Public Property UploadStatus As String
        <JsonProperty("failureReason")> Public Property FailureReason As String
        <JsonProperty("rejectionReason")> Public Property RejectionReason As String
    End Class

    Public Class VideoStatistics
        <JsonProperty("viewCount")> Public Property ViewCount As ULong?
    End Class

    Public Class VideoRecordingDetails
        <JsonProperty("recordingDate")> Public Property RecordingDate As String
    End Class

    Public Class VideoSuggestions
        <JsonProperty("processingErrors")> Public Property ProcessingErrors As IList(Of String)
        <JsonProperty("processingHints")> Public Property ProcessingHints As IList(Of String)
        <JsonProperty("processingWarnings")> Public Property ProcessingWarnings As IList(Of String)
    End Class

    Public Class VideoListResponse
        <JsonProperty("items")> Public Property Items As IList(Of Video)
    End Class

    Public Class Channel
        <JsonProperty("snippet")> Public Property Snippet As ChannelSnippet
    End Class

    Public Class ChannelSnippet
        <JsonProperty("title")> Public Property Title As String
        <JsonProperty("description")> Public Property Description As String
    End Class

    Public Class ChannelListResponse
        <JsonProperty("items")> Public Property Items As IList(Of Channel)
    End Class

    Public Class VideoCategory
        <JsonProperty("id")> Public Property Id As String
        <JsonProperty("snippet")> Public Property Snippet As VideoCategorySnippet
    End Class

    Public Class VideoCategorySnippet
        <JsonProperty("title")> Public Property Title As String
    End Class

    Public Class VideoCategoryListResponse
        <JsonProperty("items")> Public Property Items As IList(Of VideoCategory)
    End Class

End Namespace
