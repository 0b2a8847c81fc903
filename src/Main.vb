' Lets a user pick an MP4 or MPEG file, authorize with Google OAuth2, load channel details and the
' video category list, then upload the video with its metadata through the YouTube Data API v3.
' Controls are enabled in stages: choosing a file enables the credential button, credentials
' enable category loading, and a loaded category list enables the upload fields. The upload is
' chunked and resumable, and library events drive it: they log progress, store the session URI in
' user settings, flag transient failures for resume, and return the new video ID. That ID then
' feeds the status lookup and deletion. Each API method builds its own YouTubeService from the
' shared credential field.
Option Compare Text

Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports Google
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Requests
Imports Google.Apis.Services
Imports Google.Apis.Util
Imports Google.Apis.Upload
Imports Google.Apis.YouTube.v3
Imports Google.Apis.YouTube.v3.Data

Public Class Main

    '-- Maximum number of times to retry an upload that failed in the middle
    Const MAX_RESUME_RETRIES As Integer = 3

    '-- Maximum number of minutes to await for a response before total failure
    Const HTTP_CLIENT_TIMEOUT_MINUTES As Integer = 3

    '-- Declarations
    Private intDefaultCategoryIndex As Integer = 0
    ''' <summary>
    ''' Shared credential set only by GetCredentials and passed to every service initializer.
    ''' Nothing means not yet authorized, which the button handlers use to decide which controls to
    ''' enable.
    ''' </summary>
    Private OAUth2Credential As UserCredential = Nothing

    ''' <summary>
    ''' Declared WithEvents, but the handlers are attached with AddHandler in ExecuteUploadProcess
    ''' to each new request object, not through Handles clauses.
    ''' </summary>
    Private WithEvents videoInsertRequest As VideosResource.InsertMediaUpload
    ''' <summary>
    ''' Byte length of the file being uploaded, used as the denominator for the progress percent. At
    ''' 0 the percent stays 0.
    ''' </summary>
    Private lngFileLength As Long = 0
    ''' <summary>
    ''' This holds the highest percent already logged for the current upload. Lower or equal values
    ''' are not logged again.
    ''' </summary>
    Private dblProgressPercent As Double = 0.0
    ''' <summary>
    ''' Set by the Failed branch of videosInsertRequest_ProgressChanged when IsResumable allows it.
    ''' The loop in ExecuteUploadProcess clears it before each ResumeAsync, so only a new failure
    ''' repeats the loop.
    ''' </summary>
    Private bResumeUpload As Boolean = False
    Private CancellationToken As System.Threading.CancellationToken
    Private objExponentialBackoff As ExponentialBackOff = Nothing
    ''' <summary>
    ''' Counts consecutive resume attempts. It is reset to 0 on every Uploading progress event,
    ''' incremented per ResumeAsync, and forced to Integer.MaxValue on a non-transient HTTP error so
    ''' IsResumable returns False.
    ''' </summary>
    Private intResumeRetries As Integer


    ''' <summary>
    ''' Skips setup in the designer. DisplayMember and ValueMember bind the category combo to the
    ''' Title and Id of the CategoryClass items added by GetVideoCategories.
    ''' </summary>
    Private Sub Main_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '--  Initial window setup

        If Not Me.DesignMode Then

            '-- hide calendar
            monthCalendar.Visible = False

            '-- Set Category Display/Value members
            cmbCategory.DisplayMember = "Title"
            cmbCategory.ValueMember = "Id"

            '-- Add Privacy Status selections
            With cmbPrivacyStatus.Items
                ' These strings are sent verbatim as the API privacyStatus. ResetFormControlsState
                ' selects index 0, so "private" is the default.
                .Add("private")
                .Add("public")
                .Add("unlisted")
            End With

            '-- Set 1st form page visible
            Call ResetFormControlsState()

        End If
    End Sub

    ''' <summary>
    ''' Returns the form to its state before authorization: everything past file selection is
    ''' disabled, so each new file goes through the credential step again. The category list and
    ''' OAUth2Credential are not cleared.
    ''' </summary>
    Private Sub ResetFormControlsState()

        '-- disable controls
        btnGetCredentials.Enabled = False
        btnSelectCategory.Enabled = False
        btnUpload.Enabled = False
        btnStatus.Enabled = False
        btnDelete.Enabled = False
        cmbCategory.Enabled = False
        txtTitle.Enabled = False
        txtDescription.Enabled = False
        txtKeywords.Enabled = False
        txtDateRecorded.Enabled = False

        '-- Clear fields
        txtVideoID.Text = ""
        ' Clearing the video ID matters because btnUpload_Click enables the status button only
        ' when this text is non-empty after an upload.
        txtStatus.Text = ""

        '-- Set default values
        cmbPrivacyStatus.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' When the dialog is cancelled, the form stays fully reset. If a credential exists, category
    ''' loading is re-enabled. If categories are already loaded from an earlier round, the upload
    ''' fields come back at once.
    ''' </summary>
    Private Sub btnSelectFile_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectFile.Click
        ResetFormControlsState()

        '-- open open file dialog to select file
        btnGetCredentials.Enabled = SelectVideoFile()
        If Not btnGetCredentials.Enabled Then Exit Sub

        '-- Enable controls after selecting file
        If Not OAUth2Credential Is Nothing Then

            cmbCategory.Enabled = True
            btnSelectCategory.Enabled = True
        End If

        If cmbCategory.Items.Count > 0 Then
            EnableControlsForUpload()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with OK. The filename box is cleared first, so a
    ''' cancel leaves it empty.
    ''' </summary>
    Private Function SelectVideoFile() As Boolean
        '--  Open file dialog to select video file

        txtFilename.Text = ""

        With dialogOpenFile
            .DefaultExt = "mp4"
            ' Description and pattern come in pairs. FilterIndex is 1-based, so 1 selects the MP4
            ' entry.
            .Filter = "MP4 (*.mp4)|*.mp4|MPEG (*.mpg)|*.mpg|MPEG (*.mpeg)|*.mpeg"
            .FilterIndex = 1
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            .CheckPathExists = True
            .CheckFileExists = True

        End With

        If dialogOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtFilename.Text = dialogOpenFile.FileName
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Blocks on GetCredentials until it finishes, then reads the field it set. Clearing the field
    ''' first means the Nothing check reflects only this attempt. Because GetCredentials ends the
    ''' application on an exception, a failure normally never reaches the check.
    ''' </summary>
    Private Sub btnGetCredentials_Click(sender As System.Object, e As System.EventArgs) Handles btnGetCredentials.Click
        '--  Get Google OAUth2 Credential   

        OAUth2Credential = Nothing
        GetCredentials.Wait()

        '-- Execute channel list request
        If Not OAUth2Credential Is Nothing Then

            ' Fills the channel name and description boxes. An account with no channel gets a
            ' message instead.
            GetChannelDetail()

            '-- Enable select file button
            btnSelectCategory.Enabled = True

            '-- Enable controls for upload
            If cmbCategory.Items.Count > 0 Then EnableControlsForUpload()
        End If

    End Sub

    ''' <summary>
    ''' The list is cleared first so that GetVideoCategories appends a fresh set without duplicates,
    ''' and so the News index it computes matches positions in the new list.
    ''' </summary>
    Private Sub btnSelectCategory_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectCategory.Click

        '-- Reset dropdown items
        cmbCategory.Items.Clear()

        '-- Get video category list
        GetVideoCategories()

        '-- Enable controls for upload
        EnableControlsForUpload()

    End Sub

    ''' <summary>
    ''' The category combo is not touched here; GetVideoCategories enables it once items exist.
    ''' </summary>
    Private Sub EnableControlsForUpload()
        '-- Enable controls for upload

        txtTitle.Enabled = True
        txtDescription.Enabled = True
        txtKeywords.Enabled = True
        txtDateRecorded.Enabled = True
        btnUpload.Enabled = True

    End Sub

    ''' <summary>
    ''' Trims the three text fields and writes them back, so the uploaded metadata is the trimmed
    ''' text. All three must be non-empty and the date must parse. After the upload, the status
    ''' button is enabled only if videosInsertRequest_ResponseReceived filled in a video ID.
    ''' </summary>
    Private Async Sub btnUpload_Click(sender As System.Object, e As System.EventArgs) Handles btnUpload.Click
        '--  Analyze the file to be uploaded
        '--  Create Google YouTube V3 API object
        '--  Create upload video 
        '--  Add Delegate
        '--  Start upload

        txtTitle.Text = txtTitle.Text.Trim()
        txtDescription.Text = txtDescription.Text.Trim()
        txtKeywords.Text = txtKeywords.Text.Trim()


        If txtTitle.Text.Length = 0 OrElse txtDescription.Text.Length = 0 OrElse txtKeywords.Text.Length = 0 Then
            MsgBox("Title, Description or Keywords TextBox is empty", MsgBoxStyle.Exclamation, "Enter values")
            Exit Sub
        End If


        ' The calendar writes yyyy-MM-dd. ExecuteUploadProcess appends a time suffix to exactly
        ' this text, so the shape of the date matters beyond passing IsDate.
        If Not IsDate(txtDateRecorded.Text) Then

            MsgBox("Click Date Recorded TextBox to enter a recorded date", MsgBoxStyle.Exclamation, "Enter values")
            Exit Sub

        End If

        Await ExecuteUploadProcess()

        ' txtVideoID is set from the ResponseReceived event, so a non-empty value means the API
        ' returned the created video.
        If Me.txtVideoID.Text.Length > 0 Then

            btnStatus.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Each result contributes its ID, title, description and status on separate lines, followed by
    ''' a blank line. The delete button is enabled after any lookup, even one with no results.
    ''' </summary>
    Private Sub btnStatus_Click(sender As System.Object, e As System.EventArgs) Handles btnStatus.Click
        '--  Get video status by Video ID

        txtStatus.Text = ""
        ' The box text goes into the request's Id parameter, which the API accepts as a
        ' comma-separated list, so several results are possible.
        For Each videoresult As VideoStatusResults In GetVideoStatus(txtVideoID.Text)

            With videoresult
                txtStatus.Text &= .VideoID & vbCrLf & .Title & vbCrLf & .Description & vbCrLf & .Status & vbCrLf & vbCrLf

            End With
        Next

        '-- Enable delete video button
        btnDelete.Enabled = True

    End Sub

    ''' <summary>
    ''' DeleteVideo shows its own error box on failure. This handler only logs the outcome.
    ''' </summary>
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click

        '-- Delete Video
        If DeleteVideo(txtVideoID.Text) Then
            AddToLog(txtVideoID.Text & " Deleted")
        Else
            AddToLog(txtVideoID.Text & "Not Deleted")

        End If
    End Sub

    ''' <summary>
    ''' UI-thread version of the log. With more than 2000 items the oldest is removed before adding:
    ''' at 2001 items, removal gives 2000 and the add gives 2001 again, so the list settles at 2001.
    ''' Selecting the last item scrolls it into view.
    ''' </summary>
    Private Sub AddToLog(ByVal s As String)

        '--  Add item to log control
        Dim sItem As String = Format(Date.Now, "HH:mm:ss") & " " & s

        '-- Delete top item if > maximum
        If lstLog.Items.Count > 2000 Then lstLog.Items.RemoveAt(0)

        '-- Add item
        lstLog.Items.Add(sItem)

        '-- Select last item added
        lstLog.SelectedIndex = lstLog.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Only SelectionStart is used, so for a range the first day wins. A future date is cleared
    ''' after the warning, which then makes btnUpload_Click reject the empty text through IsDate.
    ''' </summary>
    Private Sub MonthCalendar_DateSelected(sender As Object, e As System.Windows.Forms.DateRangeEventArgs) Handles monthCalendar.DateSelected

        txtDateRecorded.Text = Format(monthCalendar.SelectionStart, "yyyy-MM-dd")
        monthCalendar.Visible = False

        '-- Set focus
        txtDateRecorded.Focus()

        '-- Check date not in future.
        If CDate(txtDateRecorded.Text) > Now.Date Then
            MsgBox("Date Recorded must not be a future date.", MsgBoxStyle.Exclamation, "Date Recorded")
            txtDateRecorded.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' BringToFront keeps the calendar above overlapping controls while it is shown.
    ''' </summary>
    Private Sub txtDateRecorded_Click(sender As System.Object, e As System.EventArgs) Handles txtDateRecorded.Click
        monthCalendar.Visible = True
        monthCalendar.BringToFront()
    End Sub

    ''' <summary>
    ''' Requests the authorized user's channels (Mine) with the id and snippet parts and shows the
    ''' first one. A failure to build the service or run the request shows a message and then End
    ''' terminates the whole application.
    ''' </summary>
    Private Sub GetChannelDetail()
        '-- List Channel Data

        AddToLog("Begin: GetChannel")

        '-- Create YouTube service
        Dim channelListResponse As ChannelListResponse = Nothing
        Dim ytService As YouTubeService

        '-- Create YouTubeService object
        Try
            '-- Create the YouTube Service object
            Dim initializer = New BaseClientService.Initializer()
            initializer.HttpClientInitializer = OAUth2Credential
            initializer.GZipEnabled = True
            ' The executing assembly's name identifies this client to the API. The same
            ' initializer pattern is repeated in every API method.
            initializer.ApplicationName = Assembly.GetExecutingAssembly.GetName.Name

            ytService = New YouTubeService(initializer)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ValidateChannel - Initialize YouTubeService")
            End

        End Try

        channelListResponse = Nothing
        Try
            '-- Execute Channel List Request

            '-- See https://developers.google.com/youtube/v3/docs/channels/list
            Dim channelListRequest As ChannelsResource.ListRequest = New ChannelsResource.ListRequest(ytService, "id,snippet")
            channelListRequest.Mine = True
            ' Limits the response body to the items array, which is all this method reads.
            channelListRequest.Fields = "items"

            '-- Execute the search request
            channelListResponse = channelListRequest.Execute

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetChannel - Channel List Request")
            End

        End Try

        ' An account without a channel gets a message and no channel details.
        If channelListResponse.Items Is Nothing OrElse channelListResponse.Items.Count = 0 Then
            MsgBox("No channel found for this account.", MsgBoxStyle.Exclamation, "GetChannel - Channel List Request")
            Exit Sub
        End If
        ' Only the first channel is shown when the account has several.
        With channelListResponse.Items(0)
            txtChannel.Text = "Channel Name=" & .Snippet.Title
            txtChannelDescription.Text = .Snippet.Description
        End With

        AddToLog("End: GetChannel")

    End Sub

    ''' <summary>
    ''' Requests the category list in English for region US and adds one CategoryClass per category.
    ''' It remembers the index of the last title containing "News" as the default selection.
    ''' String.Contains is an ordinal .NET call, so Option Compare Text does not make this match
    ''' case-insensitive. If no title matches, the previously stored index, initially 0, is used.
    ''' </summary>
    Private Sub GetVideoCategories()
        '  --  Get Video Categories
        '  --  Load category dropdownlis
        '  --  Reference  https://developers.google.com/youtube/v3/docs/videoCategories/list

        AddToLog("Begin: GetVideoCategories")

        '-- Create YouTube service
        Dim videoCategoryListResponse As VideoCategoryListResponse = Nothing
        Dim ytService As YouTubeService

        '-- Create YouTubeService object
        Try
            '-- Create the YouTube Service object
            Dim initializer = New BaseClientService.Initializer()
            initializer.HttpClientInitializer = OAUth2Credential
            initializer.GZipEnabled = True
            initializer.ApplicationName = Assembly.GetExecutingAssembly.GetName.Name

            ytService = New YouTubeService(initializer)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetVideoCategories - Initialize YouTubeService")
            End

        End Try

        '-- Execute Video Category List Request
        videoCategoryListResponse = Nothing
        Try

            '-- See https://developers.google.com/youtube/v3/docs/videoCategories/list
            Dim videoCategoryListRequest = New VideoCategoriesResource.ListRequest(ytService, "id,snippet")

            With videoCategoryListRequest
                ' Hl sets the language of the returned titles. RegionCode selects which region's
                ' categories are listed.
                .Hl = "en_US"
                .RegionCode = "US"
                videoCategoryListResponse = .Execute
            End With


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetVideoCategories - VideoCategories List Request")
            End

        End Try

        '--  For each video category, write to the combo box
        For Each item As VideoCategory In videoCategoryListResponse.Items
            ' ExecuteUploadProcess later casts SelectedItem back to CategoryClass to read its Id,
            ' so every combo item must be of this type.
            cmbCategory.Items.Add(New CategoryClass(item.Id, item.Snippet.Title))

            '-- Find the News category and set as default
            If item.Snippet.Title.Contains("News") Then intDefaultCategoryIndex = cmbCategory.Items.Count - 1

        Next


        '-- Display the News category
        cmbCategory.SelectedIndex = intDefaultCategoryIndex
        AddToLog(cmbCategory.Items.Count.ToString & " Categories loaded")

        AddToLog("End: GetVideoCategories")

        cmbCategory.Enabled = True

    End Sub

    ''' <summary>
    ''' Ensures a valid credential, builds a Video from the form fields, opens the file and starts
    ''' either a new upload or a resumed session. It attaches the progress, response and session
    ''' handlers, then awaits the upload and resumes it while the progress handler signals a
    ''' resumable failure. The stream is closed only after the resume loop ends.
    ''' </summary>
    Private Async Function ExecuteUploadProcess() As Task

        '--- Reference https://github.com/youtube/api-samples/blob/master/vb/Complete/VBUpload/VBUploadForm.vb

        '-- Set cursor to wait/hourglass
        Me.Cursor = Windows.Forms.Cursors.WaitCursor


        '-- Obtain credential if not there.
        If (OAUth2Credential Is Nothing OrElse OAUth2Credential.Token.IsExpired(OAUth2Credential.Flow.Clock)) Then

            '-- This method will prompt the user for permission and request
            '-- a verification code from Google.
            MsgBox(vbNewLine + "Click OK and use your default browser to login to Google with the Google account that the video should be uploaded to." +
                   vbNewLine + vbNewLine)

            ' GetCredentials ends the application on an exception. This Nothing check covers a
            ' call that returns without a credential.
            Await GetCredentials()

            '-- If still empty then error
            If (OAUth2Credential Is Nothing) Then
                MsgBox("Unable to retrieve/refresh credentials.", MsgBoxStyle.Critical, "Google Authorization")
                Me.Cursor = Windows.Forms.Cursors.Default
                Exit Function
            End If

            MsgBox(vbNewLine + "Get Credentials Succeeded" + vbNewLine)
        End If

        AddToLog("Begin: ExecuteUploadProcess")

        '-- Create YouTubeService
        Dim ytService As YouTubeService
        Try
            '-- Instantiate a YouTubeService object to facilitate the API request
            Dim initializer = New BaseClientService.Initializer()
            initializer.HttpClientInitializer = OAUth2Credential
            initializer.GZipEnabled = True
            initializer.ApplicationName = Assembly.GetExecutingAssembly.GetName.Name

            ytService = New YouTubeService(initializer)
        Catch ex As Exception
            MsgBox("YouTubeService error: " & ex.Message, MsgBoxStyle.Critical, "Instantiating YouTubeService")

        End Try

        ' Inside this block, .Videos refers to ytService.Videos.
        With ytService
            '-- Instantiate a Video object to hold the selected Properties
            Dim videoUpload As Video = New Video()
            videoUpload.Snippet = New VideoSnippet()
            videoUpload.Status = New VideoStatus()

            '-- Set Title
            videoUpload.Snippet.Title = txtTitle.Text

            '-- Set Description
            videoUpload.Snippet.Description = txtDescription.Text

            '-- Set Keywords
            videoUpload.Snippet.Tags = txtKeywords.Text.Split(",").ToList()

            '-- Set RecodingDetails to set the Date Recorded extension
            videoUpload.RecordingDetails = New VideoRecordingDetails()
            ' With the yyyy-MM-dd text from the calendar, this builds an ISO 8601 timestamp at
            ' midnight UTC.
            videoUpload.RecordingDetails.RecordingDate = txtDateRecorded.Text & "T00:00:00.000Z"

            '-- Set PrivacyStatus
            videoUpload.Status.PrivacyStatus = cmbPrivacyStatus.Text

            '-- Set CategoryId
            videoUpload.Snippet.CategoryId = CType(cmbCategory.SelectedItem, CategoryClass).Id

            '-- Create file stream
            Dim fsVideo As IO.FileStream = New IO.FileStream(txtFilename.Text, IO.FileMode.Open, IO.FileAccess.Read)
            ' Records the length for percent math and resets the logged percent, so the first
            ' whole percent of this upload is logged.
            lngFileLength = fsVideo.Length
            dblProgressPercent = 0.0

            '-- Set cancellationtoken to clear progress display
            Dim CancellationToken As System.Threading.CancellationToken = Nothing

            '-- Instantiate a Video Insert request.
            '-- Code will varying depending on whether new upload / resume / restart
            Dim SessionRestartURI As Uri = GetSessionRestartUri()

            If SessionRestartURI Is Nothing Then
                ' A new session sent in chunks of twice the library's minimum chunk size. Progress
                ' events come per chunk, so this also sets how often the log updates. The part
                ' list names every part that was filled in on videoUpload.
                videoInsertRequest = .Videos.Insert(videoUpload, "snippet,status,recordingDetails", fsVideo, "application/octet-stream")
                videoInsertRequest.ChunkSize = VideosResource.InsertMediaUpload.MinimumChunkSize * 2

            Else
                '-- Resume Upload
                videoInsertRequest = .Videos.Insert(videoUpload, "snippet,status,recordingDetails", fsVideo, "application/octet-stream", SessionRestartURI)

            End If

            '-- Delegage EventHandlers
            AddHandler videoInsertRequest.ProgressChanged, AddressOf videosInsertRequest_ProgressChanged
            AddHandler videoInsertRequest.ResponseReceived, AddressOf videosInsertRequest_ResponseReceived
            AddHandler videoInsertRequest.UploadSessionData, AddressOf VideoInsertRequest_UploadSessionData

            '-- Upload video
            Await videoInsertRequest.UploadAsync(CancellationToken)

            '-- Resume after a failure that videosInsertRequest_ProgressChanged found resumable
            While bResumeUpload
                bResumeUpload = False
                intResumeRetries += 1
                Await videoInsertRequest.ResumeAsync(CancellationToken)
            End While
            ' The stream stays open through every resume, because ResumeAsync reads the remaining
            ' bytes from it.
            fsVideo.Close()

        End With

        '-- Set cursor back to default
        Me.Cursor = Windows.Forms.Cursors.Default
        AddToLog("End: ExecuteUploadProcess")

    End Function

    ''' <summary>
    ''' Runs Google's browser-based authorization for the YouTube scope under the user key "user"
    ''' and stores the result in OAUth2Credential. Any exception shows a message and End terminates
    ''' the application.
    ''' </summary>
    Private Async Function GetCredentials() As Task

        Try

            AddToLog("Begin: GetCredentials")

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

            ' Logs when the token was issued, which helps tell a reused token from a freshly
            ' issued one.
            If OAUth2Credential IsNot Nothing Then
                If OAUth2Credential.Token IsNot Nothing Then
                    AddToLog("Token Issued: " & OAUth2Credential.Token.Issued.ToString())
                End If
            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical, "Google Authorization")
            End

        End Try

    End Function

    ''' <summary>
    ''' True while fewer than MAX_RESUME_RETRIES consecutive resumes have run and no cancellation is
    ''' requested on the field token.
    ''' </summary>
    Private Function IsResumable() As Boolean
        Return ((intResumeRetries < MAX_RESUME_RETRIES) AndAlso Not CancellationToken.IsCancellationRequested)
    End Function

    ''' <summary>
    ''' Called by the upload library, which may not be on the UI thread, so the log goes through
    ''' AddToLogViaInvoke. Uploading events log whole-percent increases. Failed events classify the
    ''' error and may flag a resume.
    ''' </summary>
    Private Sub videosInsertRequest_ProgressChanged(objUploadStatus As IUploadProgress)

        Dim sStatus As String
        Dim intPercentComplete As Integer

        Dim dblTemp As Double


        Select Case objUploadStatus.Status
            Case UploadStatus.Completed
                AddToLogViaInvoke("Status: Completed")

            Case UploadStatus.Starting
                AddToLogViaInvoke("Status: Starting")

            Case UploadStatus.NotStarted
                AddToLogViaInvoke("Status: Not Started")

            Case UploadStatus.Uploading
                dblTemp = 0.0

                ' Any successful chunk resets the counter, so the retry limit applies to
                ' consecutive failures only.
                intResumeRetries = 0
                Try
                    '-- Calculation percent
                    If lngFileLength > 0 Then
                        ' Example: 2,621,440 bytes sent of 10,000,000 gives 26.2144, which Int
                        ' truncates to 26. The line is logged only if 26 exceeds the whole part of
                        ' the last logged value.
                        dblTemp = 100 * objUploadStatus.BytesSent / lngFileLength

                    Else
                        dblTemp = 0
                    End If

                    intPercentComplete = Int(dblTemp)

                    '-- Only change status line when increasing.
                    If intPercentComplete > Int(dblProgressPercent) Then

                        ' intPercentComplete is at least 1 here, because it must exceed the stored
                        ' whole percent, which starts at 0. So "###" never formats a zero.
                        sStatus = "Status: Uploading " & Format(intPercentComplete, "###") & "% (" & Format(objUploadStatus.BytesSent, "###,###,###,###,###,###") & ")"

                        AddToLogViaInvoke(sStatus)
                        ' Pumps pending window messages so the log repaints during the upload.
                        Application.DoEvents()

                        dblProgressPercent = dblTemp
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "ProgressChanged Uploading")

                End Try


            ' Errors that are not GoogleApiException, or that carry no API error body, leave the
            ' retry counter unchanged, so IsResumable alone decides whether to retry them.
            Case UploadStatus.Failed
                Try
                    '-- Test for retry
                    Dim googleapi As GoogleApiException = TryCast(objUploadStatus.Exception, GoogleApiException)

                    If googleapi Is Nothing OrElse googleapi.Error Is Nothing Then
                        AddToLogViaInvoke(String.Format("Upload Failed: {0}", objUploadStatus.Exception.Message))

                    Else

                        AddToLogViaInvoke(String.Format("Upload Failed: {0}", googleapi.Error.ToString()))

                        ' Integer division by 100 gives the status class: 403 gives 4 and is
                        ' final. 501 gives 5 but is not in the list, so it is final too. 503 gives
                        ' 5 and is in the list, so it stays retryable.
                        Dim intStatusCode As Integer = CInt(googleapi.HttpStatusCode)

                        ' Don't retry if the error is not transient error.
                        If (intStatusCode \ 100 = 4) OrElse ((intStatusCode \ 100 = 5) AndAlso Not (intStatusCode = 500 Or intStatusCode = 502 Or intStatusCode = 503 Or intStatusCode = 504)) Then
                            ' Makes IsResumable return False for this failure.
                            intResumeRetries = Integer.MaxValue

                        End If

                    End If

                    If IsResumable() Then
                        bResumeUpload = True
                        AddToLogViaInvoke("ResumeAsync signaled")
                    End If

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "ProgressChanged Failed")

                End Try

        End Select

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs when the API returns the created video. It shows the ID through the UI thread and logs
    ''' it. The Finally block clears the stored session even if the display step throws, so a
    ''' finished upload is never offered for resume.
    ''' </summary>
    Private Sub videosInsertRequest_ResponseReceived(objVideo As Video)
        Try
            SetTextBoxViaInvoke(txtVideoID, objVideo.Id)
            AddToLogViaInvoke("Video ID=" & objVideo.Id & " uploaded.")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ResponseReceived")

        Finally
            My.Settings.ResumeURI = ""
            My.Settings.ResumeFilename = ""
            My.Settings.Save()

        End Try
    End Sub

    ''' <summary>
    ''' Raised when the library has a resumable session URI. The URI and the current file name are
    ''' saved at once, so GetSessionRestartUri can offer to resume the upload in a later run.
    ''' </summary>
    Private Sub VideoInsertRequest_UploadSessionData(uploadSessionData As IUploadSessionData)

        '-- Save the Upload Session URI to the user settings.
        My.Settings.ResumeURI = uploadSessionData.UploadUri.AbsoluteUri
        My.Settings.ResumeFilename = txtFilename.Text
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Offers a resume only when a session URI is stored and the stored file name equals the
    ''' current one. Under Option Compare Text this comparison ignores case. Declining starts a new
    ''' upload but keeps the stored values until a new session overwrites them or a completed upload
    ''' clears them.
    ''' </summary>
    Private Function GetSessionRestartUri() As Uri

        If My.Settings.ResumeURI.Length > 0 AndAlso My.Settings.ResumeFilename = txtFilename.Text Then
            '-- Resume from last exit?
            If MsgBox((String.Format("Resume previous upload?{0}{0}{1}", vbCrLf, txtFilename.Text)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Resume Upload") = MsgBoxResult.Yes Then
                Return New Uri(My.Settings.ResumeURI)
            Else
                Return Nothing
            End If
        Else
            Return Nothing

        End If

    End Function


    ''' <summary>
    ''' Lists the given video IDs with many parts and turns each video into a VideoStatusResults.
    ''' The status text is the upload status with any failure or rejection reason in parentheses,
    ''' then the view count, then any processing errors, hints and warnings after a blank line. Any
    ''' failure returns an empty collection after a message box.
    ''' </summary>
    Private Function GetVideoStatus(ByVal VideoIDs As String) As Collections.ObjectModel.Collection(Of VideoStatusResults)
        '--  Get video status by Video Id
        '--  Reference https://developers.google.com/youtube/v3/docs/videos/list

        Dim blnResult As Boolean = False
        Dim ytService As YouTubeService = Nothing

        Dim statusResults = New Collections.ObjectModel.Collection(Of VideoStatusResults)
        Dim videoResult As VideoStatusResults

        '-- Create YouTube service
        '-- Create YouTubeService object
        Try
            '-- Create the YouTube Service object
            Dim initializer = New BaseClientService.Initializer()
            initializer.HttpClientInitializer = OAUth2Credential
            initializer.GZipEnabled = True
            initializer.ApplicationName = Assembly.GetExecutingAssembly.GetName.Name

            ytService = New YouTubeService(initializer)
            blnResult = True

        Catch ex As Exception
            MsgBox("YouTubeService error: " & ex.Message, MsgBoxStyle.Critical, "Instantiating YouTubeService")

        End Try

        If blnResult Then
            '--  Check authentication
            '--  Execute User VideoList Request

            Dim videosListRequest = New VideosResource.ListRequest(ytService, "id,snippet,contentDetails,fileDetails,processingDetails,recordingDetails,statistics,status,suggestions")

            videosListRequest.Id = VideoIDs

            '-- Execute 1st video response list request
            Dim videoResponse As VideoListResponse = Nothing
            Try

                videoResponse = videosListRequest.Execute

            Catch ex As Exception
                blnResult = False
                MsgBox(ex.Message, MsgBoxStyle.Critical, "ListRequest")

            End Try

            If blnResult Then

                '-- Success
                AddToLog("Returned count=" & videoResponse.Items.Count.ToString)

                '--  Iterate through entire response list and print each video's snippet
                For Each vid As Video In videoResponse.Items
                    Dim sTemp As String = ""

                    videoResult = New VideoStatusResults

                    AddToLog("VideoID=" & vid.Id)

                    videoResult.VideoID = vid.Id
                    videoResult.Title = vid.Snippet.Title
                    videoResult.Description = vid.Snippet.Description

                    If Not vid.Status Is Nothing Then

                        ' Example: an upload status of "rejected" with rejection reason
                        ' "duplicate" gives "rejected(duplicate). ".
                        sTemp = vid.Status.UploadStatus

                        If Not vid.Status.FailureReason Is Nothing Then
                            sTemp &= "(" & vid.Status.FailureReason & ")"
                        End If

                        If Not vid.Status.RejectionReason Is Nothing Then
                            sTemp &= "(" & vid.Status.RejectionReason & ")"
                        End If

                        sTemp &= ". "

                    End If

                    ' Statistics is read without a Nothing check, so this relies on the statistics
                    ' part being present in the response.
                    If vid.Statistics.ViewCount.HasValue Then
                        sTemp &= "View count: " & vid.Statistics.ViewCount.ToString() & ". "
                    End If

                    videoResult.Status = sTemp

                    '-- get any Suggestion
                    sTemp = ""

                    If Not vid.Suggestions Is Nothing Then

                        If Not vid.Suggestions.ProcessingErrors Is Nothing AndAlso vid.Suggestions.ProcessingErrors.Count > 0 Then
                            sTemp = "Processing Errors:" & vbCrLf

                            For Each v In vid.Suggestions.ProcessingErrors
                                sTemp &= " " & v & vbCrLf

                            Next
                            sTemp &= vbCrLf

                        End If

                        If Not vid.Suggestions.ProcessingHints Is Nothing AndAlso vid.Suggestions.ProcessingHints.Count > 0 Then
                            sTemp &= "Processing Hints:" & vbCrLf

                            For Each v In vid.Suggestions.ProcessingHints
                                sTemp &= " " & v & vbCrLf

                            Next
                            sTemp &= vbCrLf

                        End If

                        If Not vid.Suggestions.ProcessingWarnings Is Nothing AndAlso vid.Suggestions.ProcessingWarnings.Count > 0 Then
                            sTemp &= "Processing Warnings:" & vbCrLf

                            For Each v In vid.Suggestions.ProcessingWarnings
                                sTemp &= " " & v & vbCrLf

                            Next
                            sTemp &= vbCrLf

                        End If

                    End If

                    ' Suggestions are separated from the status line by a blank line.
                    If sTemp.Length > 0 Then
                        videoResult.Status &= vbCrLf & vbCrLf & sTemp
                    End If

                    ' Example: a 3000-character status is cut to its first 2047 characters.
                    If videoResult.Status.Length > 2048 Then
                        videoResult.Status = videoResult.Status.Substring(0, 2047)
                    End If

                    '-- add object
                    statusResults.Add(videoResult)
                Next

            End If

        End If

        Return statusResults

    End Function

    ''' <summary>
    ''' Returns True only when the service was built and the delete request ran without an
    ''' exception. Errors are shown in a message box.
    ''' </summary>
    Private Function DeleteVideo(ByVal VideoId As String) As Boolean
        Dim blnResult As Boolean = False
        Dim ytService As YouTubeService = Nothing

        '-- Create YouTubeService object
        Try
            '-- Create the YouTube Service object
            Dim initializer = New BaseClientService.Initializer()
            initializer.HttpClientInitializer = OAUth2Credential
            initializer.GZipEnabled = True
            initializer.ApplicationName = Assembly.GetExecutingAssembly.GetName.Name

            ytService = New YouTubeService(initializer)
            blnResult = True

        Catch ex As Exception
            MsgBox("YouTubeService error: " & ex.Message, MsgBoxStyle.Critical, "Instantiating YouTubeService")

        End Try

        If blnResult Then

            '-- Execute Delete video request
            Dim deleteVideoRequest As VideosResource.DeleteRequest = New VideosResource.DeleteRequest(ytService, VideoId)

            Try
                deleteVideoRequest.Execute()

            Catch ex As Exception
                blnResult = False
                MsgBox(ex.Message, MsgBoxStyle.Critical, "DeleteVideo")

            End Try

        End If

        Return blnResult
    End Function

    '-- Cross-threaded Sub calls

    Private Sub AddToLogViaInvoke(ByVal s As String)
        '--  Add item to log control
        Dim delegateAddItem As AddItemDelegate
        ' The timestamp is taken on the calling thread, so it records when the event happened
        ' rather than when the UI thread got to it.
        Dim sItem As String = Format(Date.Now, "HH:mm:ss") & " " & s

        Dim o() As Object = {Me.lstLog, sItem}

        delegateAddItem = New AddItemDelegate(AddressOf Me.AddItemX)
        ' BeginInvoke runs AddItemX on the list box's UI thread. EndInvoke then blocks the caller
        ' until it has run, which keeps log lines in event order.
        Dim r As IAsyncResult = Me.lstLog.BeginInvoke(delegateAddItem, o)
        Me.lstLog.EndInvoke(r)
    End Sub

    Public Delegate Sub AddItemDelegate(ctl As ListBox, sx As String)

    ''' <summary>
    ''' UI-thread worker for AddToLogViaInvoke, with the same 2000-item cap as AddToLog.
    ''' </summary>
    Private Sub AddItemX(ctl As ListBox, sx As String)

        '-- Delete top item if > maximum
        If ctl.Items.Count > 2000 Then ctl.Items.RemoveAt(0)

        '-- Add item
        ctl.Items.Add(sx)

        '-- Select last item added
        ctl.SelectedIndex = ctl.Items.Count - 1

    End Sub

    ''' <summary>
    ''' Sets a TextBox from any thread in the same way: BeginInvoke runs SetTextBoxX on the
    ''' control's thread, and EndInvoke waits for it.
    ''' </summary>
    Private Sub SetTextBoxViaInvoke(ByRef ctl As TextBox, ByVal sx As String)
        Dim delegateSetTextBox As TextBoxDelegate
        Dim o() As Object = {ctl, sx}

        delegateSetTextBox = New TextBoxDelegate(AddressOf Me.SetTextBoxX)

        Dim r As IAsyncResult = ctl.BeginInvoke(delegateSetTextBox, o)
        ctl.EndInvoke(r)
    End Sub

    Public Delegate Sub TextBoxDelegate(ctl As TextBox, sx As String)

    Private Sub SetTextBoxX(ByVal ctl As TextBox, ByVal sx As String)
        ctl.Text = sx
    End Sub
End Class
