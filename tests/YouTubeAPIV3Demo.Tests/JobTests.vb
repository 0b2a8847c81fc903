<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test a job of the program, steps 1 to 6 on its buttons, through the real Main form and the
''' stand-in server.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' The assembly attribute above runs these tests one after another. They all share
    ''' FormDriver.Server, whose channel title one test changes and whose session count another
    ''' reads.
    ''' </summary>
    <Fact>
    Public Sub Start_ShowsStepOneOnly()
        Using driver As New FormDriver()
            With driver.Form
                Assert.Equal("YouTube API V3 Demo", driver.Ui(Function() .Text))
                Assert.Equal({"private", "public", "unlisted"}, driver.Ui(Function() .cmbPrivacyStatus.Items.Cast(Of String)().ToArray()))
                Assert.Equal("private", driver.Ui(Function() .cmbPrivacyStatus.Text))
                Assert.False(driver.Ui(Function() .monthCalendar.Visible))
                Assert.True(driver.Ui(Function() .btnSelectFile.Enabled))
                Assert.False(driver.Ui(Function() .btnGetCredentials.Enabled OrElse .btnSelectCategory.Enabled OrElse .btnUpload.Enabled OrElse .btnStatus.Enabled OrElse .btnDelete.Enabled))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub SelectFile_EnablesCredentials_CancelEnablesNothing()
        ' 1,000 bytes with ftyp at offset 4, so the server would take the file as MP4.
        Dim path = FormDriver.VideoFile(FormDriver.Mp4(1000))
        Using driver As New FormDriver()
            driver.SelectFile(path)
            Assert.True(driver.Ui(Function() driver.Form.btnGetCredentials.Enabled))
            driver.ClickAndWait(driver.Form.btnGetCredentials)
            driver.ClickAndWait(driver.Form.btnSelectCategory)

            ' Cancelling a second file choice clears the file name and turns every later step off
            ' again, even the steps already done above.
            driver.Click(driver.Form.btnSelectFile)
            driver.Answer(DialogResult.Cancel)
            Assert.True(driver.WaitFor(Function() driver.Form.txtFilename.Text = ""))
            Assert.False(driver.Ui(Function() driver.Form.btnGetCredentials.Enabled OrElse driver.Form.btnSelectCategory.Enabled OrElse driver.Form.btnUpload.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub GetCredentials_SignsInAndShowsTheChannel()
        Using driver As New FormDriver()
            driver.SelectFile(FormDriver.VideoFile(FormDriver.Mp4(1000)))
            driver.ClickAndWait(driver.Form.btnGetCredentials)
            Assert.Contains("Token Issued: ", driver.Log())
            ' The title and description come from the server that FormDriver builds with "Test
            ' Channel" and "Channel of the tests.".
            Assert.Equal("Channel Name=Test Channel", driver.Ui(Function() driver.Form.txtChannel.Text))
            Assert.Equal("Channel of the tests.", driver.Ui(Function() driver.Form.txtChannelDescription.Text))
            Assert.True(driver.Ui(Function() driver.Form.btnSelectCategory.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub GetCredentials_AccountWithoutChannel_GivesAMessage()
        ' With an empty title the server's channel list has no items. The Finally restores the
        ' title because the shared server outlives this test.
        FormDriver.Server.ChannelTitle = ""
        Try
            Using driver As New FormDriver()
                driver.SelectFile(FormDriver.VideoFile(FormDriver.Mp4(1000)))
                driver.Click(driver.Form.btnGetCredentials)
                ' The form answers the empty channel list with a modal message; Answer clicks OK
                ' and returns that message's title.
                Assert.Equal("GetChannel - Channel List Request", driver.Answer(DialogResult.OK))
                Assert.Equal("", driver.Ui(Function() driver.Form.txtChannel.Text))
            End Using
        Finally
            FormDriver.Server.ChannelTitle = "Test Channel"
        End Try
    End Sub

    <Fact>
    Public Sub GetCategories_ChoosesNewsAndEnablesTheUploadFields()
        Using driver As New FormDriver()
            driver.SelectFile(FormDriver.VideoFile(FormDriver.Mp4(1000)))
            driver.ClickAndWait(driver.Form.btnGetCredentials)
            driver.ClickAndWait(driver.Form.btnSelectCategory)
            With driver.Form
                ' 14 is the row count of the server's Categories table, and "News & Politics" is
                ' its row with id 25.
                Assert.Equal(14, driver.Ui(Function() .cmbCategory.Items.Count))
                Assert.Equal("News & Politics", driver.Ui(Function() .cmbCategory.Text))
                Assert.Equal("25", driver.Ui(Function() CType(.cmbCategory.SelectedItem, CategoryClass).Id))
                Assert.Contains("14 Categories loaded", driver.Log())
                Assert.True(driver.Ui(Function() .txtTitle.Enabled AndAlso .txtDescription.Enabled AndAlso .txtKeywords.Enabled AndAlso .txtDateRecorded.Enabled AndAlso .btnUpload.Enabled))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub DateRecorded_ShowsTheDay_RefusesAFutureDay()
        Using driver As New FormDriver()
            ' PickDate opens the calendar and raises DateSelected. The box then shows the day as
            ' 2026-03-04 and the calendar closes.
            driver.PickDate(#2026-03-04#)
            Assert.True(driver.WaitFor(Function() driver.Form.txtDateRecorded.Text = "2026-03-04"))
            Assert.False(driver.Ui(Function() driver.Form.monthCalendar.Visible))

            ' Tomorrow is refused with a "Date Recorded" message, after which the box is empty
            ' again.
            driver.PickDate(Date.Today.AddDays(1))
            Assert.Equal("Date Recorded", driver.Answer(DialogResult.OK))
            Assert.True(driver.WaitFor(Function() driver.Form.txtDateRecorded.Text = ""))
        End Using
    End Sub

    <Fact>
    Public Sub Upload_SendsTheFieldsAndTheWholeFile()
        ' 1,300,000 bytes is enough that the upload goes in several chunks and reports progress
        ' between them.
        Dim bytes = FormDriver.Mp4(1300000)
        Using driver As New FormDriver()
            driver.PrepareUpload(FormDriver.VideoFile(bytes), "  My clip  ")
            driver.Click(driver.Form.btnUpload)
            Assert.True(driver.WaitFor(Function() driver.Form.btnStatus.Enabled))

            Dim id = driver.Ui(Function() driver.Form.txtVideoID.Text)
            Assert.Contains("Video ID=" & id & " uploaded.", driver.Log())
            ' 524,288 of the 1,300,000 bytes is 40.3%, which the log shows as 40%.
            Assert.Contains("Status: Uploading 40% (524,288)", driver.Log())
            ' The server joined the chunks into Files under the new id, so byte equality shows
            ' that no chunk was lost or doubled.
            Assert.Equal(bytes, FormDriver.Server.Files(id))
            Dim video = FormDriver.Server.Videos(id)
            ' The title was typed as "  My clip  " and arrives trimmed.
            Assert.Equal("My clip", CStr(video("snippet")("title")))
            Assert.Equal("A clip of the tests", CStr(video("snippet")("description")))
            ' PrepareUpload's keywords "one, two,three" are split on commas only, so the space
            ' before "two" stays.
            Assert.Equal({"one", " two", "three"}, video("snippet")("tags").Select(Function(t) CStr(t)).ToArray())
            Assert.Equal("25", CStr(video("snippet")("categoryId")))
            ' Index 2 of the privacy box is unlisted, by the item order asserted in
            ' Start_ShowsStepOneOnly.
            Assert.Equal("unlisted", CStr(video("status")("privacyStatus")))
            ' This is PrepareUpload's default day, 2026-01-02, sent as midnight UTC. The server
            ' keeps date strings unparsed, so the text is compared exactly as it was sent.
            Assert.Equal("2026-01-02T00:00:00.000Z", CStr(video("recordingDetails")("recordingDate")))

            ' The file is let go after the upload, so it can be uploaded again
            driver.Click(driver.Form.btnUpload)
            ' The server gives each stored video a fresh id, so a changed txtVideoID marks the end
            ' of the second upload.
            Assert.True(driver.WaitFor(Function() driver.Form.txtVideoID.Text <> id))
            Assert.Equal(bytes, FormDriver.Server.Files(driver.Ui(Function() driver.Form.txtVideoID.Text)))
        End Using
    End Sub

    <Fact>
    Public Sub Upload_EmptyFieldOrNoDate_GivesAMessageAndNoUpload()
        Using driver As New FormDriver()
            driver.PrepareUpload(FormDriver.VideoFile(FormDriver.Mp4(1000)), "   ")
            ' The count is taken first, so an unchanged count afterwards shows that neither
            ' refused click opened an upload session.
            Dim sessions = FormDriver.Server.Sessions.Count
            driver.Click(driver.Form.btnUpload)
            Assert.Equal("Enter values", driver.Answer(DialogResult.OK))

            ' A title is now given but the date is cleared, so the second refusal comes from the
            ' missing date alone.
            driver.Ui(Sub()
                          driver.Form.txtTitle.Text = "Clip"
                          driver.Form.txtDateRecorded.Text = ""
                      End Sub)
            driver.Click(driver.Form.btnUpload)
            Assert.Equal("Enter values", driver.Answer(DialogResult.OK))
            Assert.Equal(sessions, FormDriver.Server.Sessions.Count)
            Assert.DoesNotContain("Begin: ExecuteUploadProcess", driver.Log())
        End Using
    End Sub

    <Fact>
    Public Sub Status_ShowsTheStoredVideo_AndItsProcessingErrors()
        Using driver As New FormDriver()
            driver.PrepareUpload(FormDriver.VideoFile(FormDriver.Mp4(1000)), "Good clip")
            driver.Click(driver.Form.btnUpload)
            Assert.True(driver.WaitFor(Function() driver.Form.btnStatus.Enabled))
            driver.ClickAndWait(driver.Form.btnStatus)
            Dim id = driver.Ui(Function() driver.Form.txtVideoID.Text)
            ' The MP4 clip is stored with upload status processed and the server's starting view
            ' count of 0.
            Assert.Equal(id & vbCrLf & "Good clip" & vbCrLf & "A clip of the tests" & vbCrLf & "processed. View count: 0. " & vbCrLf & vbCrLf, driver.Ui(Function() driver.Form.txtStatus.Text))
            Assert.True(driver.Ui(Function() driver.Form.btnDelete.Enabled))

            ' These bytes carry neither ftyp at offset 4 nor an MPEG start code. The server
            ' therefore stores the video as failed, with failureReason invalidFile and the
            ' processing error notAVideoFile.
            driver.PrepareUpload(FormDriver.VideoFile(Text.Encoding.ASCII.GetBytes("not a video at all")), "Text file")
            driver.Click(driver.Form.btnUpload)
            ' txtVideoID still holds the first id until the second upload ends, so the wait needs
            ' a new, non-empty id.
            Assert.True(driver.WaitFor(Function() driver.Form.txtVideoID.Text <> "" AndAlso driver.Form.txtVideoID.Text <> id))
            driver.ClickAndWait(driver.Form.btnStatus)
            Dim status = driver.Ui(Function() driver.Form.txtStatus.Text)
            Assert.Contains("failed(invalidFile). View count: 0. ", status)
            Assert.Contains("Processing Errors:" & vbCrLf & " notAVideoFile", status)
        End Using
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheVideo_AnUnknownIdIsNotDeleted()
        Using driver As New FormDriver()
            driver.PrepareUpload(FormDriver.VideoFile(FormDriver.Mp4(1000)))
            driver.Click(driver.Form.btnUpload)
            Assert.True(driver.WaitFor(Function() driver.Form.btnStatus.Enabled))
            driver.ClickAndWait(driver.Form.btnStatus)
            Dim id = driver.Ui(Function() driver.Form.txtVideoID.Text)

            driver.ClickAndWait(driver.Form.btnDelete)
            Assert.Contains(id & " Deleted", driver.Log())
            ' The delete removed the entry from the server's Videos as well as writing it to the
            ' log.
            Assert.False(FormDriver.Server.Videos.ContainsKey(id))

            ' The id is already gone, so the server answers 404. The form shows a DeleteVideo
            ' message and logs the id followed by "Not Deleted".
            driver.Click(driver.Form.btnDelete)
            Assert.Equal("DeleteVideo", driver.Answer(DialogResult.OK))
            Assert.True(driver.WaitFor(Function() driver.Log().Contains(id & "Not Deleted")))
        End Using
    End Sub

End Class
