''' <summary>
''' Runs a real Main form on a UI thread of its own, against the stand-in server, and answers its
''' modal dialogs as a person would.
''' </summary>
Public Class FormDriver
    Implements IDisposable

    Public Shared ReadOnly Server As YouTubeServer
    Private Shared ReadOnly uiControl As Control

    Public ReadOnly Form As Main

    Shared Sub New()
        Server = New YouTubeServer(FreePort(), "Test Channel", "Channel of the tests.")
        ' Off the test's synchronization context, which the token store's async code would wait on
        Task.Run(AddressOf Server.Start).Wait()
        Environment.SetEnvironmentVariable("YOUTUBE_BASE_URI", Server.BaseUri)
        Dim ready As New ManualResetEventSlim()
        Dim control As Control = Nothing
        Dim uiThread As New Thread(Sub()
                                       control = New Control()
                                       Dim handle = control.Handle
                                       ready.Set()
                                       Application.Run()
                                   End Sub) With {.IsBackground = True}
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        ready.Wait()
        uiControl = control
    End Sub

    Public Sub New()
        Global.YouTube_API_V3_Demo.My.Settings.ResumeURI = ""
        Global.YouTube_API_V3_Demo.My.Settings.ResumeFilename = ""
        Form = Ui(Function()
                      Dim f As New Main()
                      f.Show()
                      Return f
                  End Function)
    End Sub

    Public Shared Function FreePort() As Integer
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Public Function Ui(Of T)(fn As Func(Of T)) As T
        Return CType(uiControl.Invoke(fn), T)
    End Function

    Public Sub Ui(action As Action)
        uiControl.Invoke(action)
    End Sub

    ''' <summary>
    ''' Clicks without waiting for the handler, which may open a modal dialog.
    ''' </summary>
    Public Sub Click(button As Button)
        uiControl.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub

    ''' <summary>
    ''' Clicks and waits until the handler has returned to the message loop.
    ''' </summary>
    Public Sub ClickAndWait(button As Button)
        Click(button)
        Ui(Function() True)
    End Sub

    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 60) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        While Date.Now < deadline
            If Ui(condition) Then Return True
            Thread.Sleep(100)
        End While
        Return False
    End Function

    ''' <summary>
    ''' Waits for a modal dialog, answers it with the result (the open-file dialog through its own
    ''' buttons, after typing the file name) and returns its title.
    ''' </summary>
    Public Function Answer(result As DialogResult, Optional fileName As String = Nothing) As String
        Dim dialog As Form = Nothing
        Assert.True(WaitFor(Function()
                                dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                Return dialog IsNot Nothing
                            End Function), "no dialog opened")
        Dim title = Ui(Function()
                           Dim text = dialog.Text
                           ' The open-file dialog, whose controls are its own fields
                           Dim field = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form.dialogOpenFile)
                           If dialog IsNot field("form") Then
                               dialog.DialogResult = result
                           Else
                               If fileName IsNot Nothing Then CType(field("fileNameComboBox"), ComboBox).Text = fileName
                               CType(field(If(result = DialogResult.OK, "openSaveButton", "cancelButton")), Button).PerformClick()
                           End If
                           Return text
                       End Function)
        Assert.True(WaitFor(Function() Not Application.OpenForms.Cast(Of Form)().Contains(dialog) OrElse Not dialog.Visible))
        Return title
    End Function

    Public Function Log() As String
        Return Ui(Function() String.Join(vbLf, Form.lstLog.Items.Cast(Of String)()))
    End Function

    Public Sub SelectFile(fileName As String)
        Click(Form.btnSelectFile)
        Answer(DialogResult.OK, fileName)
        Assert.True(WaitFor(Function() Form.txtFilename.Text = fileName))
    End Sub

    ''' <summary>
    ''' Steps 1 to 3 and the upload fields, as a person fills them in.
    ''' </summary>
    Public Sub PrepareUpload(fileName As String, Optional title As String = "Clip", Optional recorded As Date = #2026-01-02#)
        SelectFile(fileName)
        ClickAndWait(Form.btnGetCredentials)
        ClickAndWait(Form.btnSelectCategory)
        Ui(Sub()
               Form.txtTitle.Text = title
               Form.txtDescription.Text = "A clip of the tests"
               Form.txtKeywords.Text = "one, two,three"
               Form.cmbPrivacyStatus.SelectedIndex = 2
           End Sub)
        PickDate(recorded)
    End Sub

    ''' <summary>
    ''' Opens the calendar from the Date Recorded box and chooses a day in it.
    ''' </summary>
    Public Sub PickDate(day As Date)
        Raise(Form.txtDateRecorded, "OnClick", EventArgs.Empty)
        Assert.True(Ui(Function() Form.monthCalendar.Visible))
        uiControl.BeginInvoke(New Action(Sub() Form.monthCalendar.SetDate(day)))
        Raise(Form.monthCalendar, "OnDateSelected", New DateRangeEventArgs(day, day))
    End Sub

    ''' <summary>
    ''' Raises an event of a control as its own input would, without waiting for the handlers.
    ''' </summary>
    Private Sub Raise(control As Control, onEvent As String, args As EventArgs)
        Dim method = control.GetType().GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance)
        uiControl.BeginInvoke(New Action(Sub() method.Invoke(control, {args})))
        Ui(Function() True)
    End Sub

    Public Shared Function VideoFile(bytes As Byte()) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mp4")
        File.WriteAllBytes(path, bytes)
        Return path
    End Function

    ''' <summary>
    ''' An MP4 header followed by random bytes, so that the upload takes several chunks.
    ''' </summary>
    Public Shared Function Mp4(length As Integer) As Byte()
        Dim bytes(length - 1) As Byte
        Call New Random().NextBytes(bytes)
        Text.Encoding.ASCII.GetBytes("ftypmp42").CopyTo(bytes, 4)
        Return bytes
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(AddressOf Form.Dispose)
    End Sub
End Class
