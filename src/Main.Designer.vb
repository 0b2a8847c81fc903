<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtFilename = New System.Windows.Forms.TextBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.dialogOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.btnSelectCategory = New System.Windows.Forms.Button()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.btnGetCredentials = New System.Windows.Forms.Button()
        Me.txtChannel = New System.Windows.Forms.TextBox()
        Me.txtChannelDescription = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtKeywords = New System.Windows.Forms.TextBox()
        Me.lblKeywords = New System.Windows.Forms.Label()
        Me.monthCalendar = New System.Windows.Forms.MonthCalendar()
        Me.txtDateRecorded = New System.Windows.Forms.TextBox()
        Me.lblDateRecorded = New System.Windows.Forms.Label()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.txtVideoID = New System.Windows.Forms.TextBox()
        Me.lblVideoID = New System.Windows.Forms.Label()
        Me.btnStatus = New System.Windows.Forms.Button()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.cmbPrivacyStatus = New System.Windows.Forms.ComboBox()
        Me.lblPrivacyStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(12, 42)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.ReadOnly = True
        Me.txtFilename.Size = New System.Drawing.Size(670, 20)
        Me.txtFilename.TabIndex = 0
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Location = New System.Drawing.Point(12, 15)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(109, 21)
        Me.btnSelectFile.TabIndex = 1
        Me.btnSelectFile.Text = "1. &Select File"
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'btnSelectCategory
        '
        Me.btnSelectCategory.Location = New System.Drawing.Point(12, 200)
        Me.btnSelectCategory.Name = "btnSelectCategory"
        Me.btnSelectCategory.Size = New System.Drawing.Size(109, 21)
        Me.btnSelectCategory.TabIndex = 2
        Me.btnSelectCategory.Text = "3. Get &Categories"
        Me.btnSelectCategory.UseVisualStyleBackColor = True
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(127, 201)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(187, 21)
        Me.cmbCategory.TabIndex = 3
        '
        'lstLog
        '
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(773, 22)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(372, 355)
        Me.lstLog.TabIndex = 4
        '
        'btnGetCredentials
        '
        Me.btnGetCredentials.Location = New System.Drawing.Point(12, 79)
        Me.btnGetCredentials.Name = "btnGetCredentials"
        Me.btnGetCredentials.Size = New System.Drawing.Size(109, 21)
        Me.btnGetCredentials.TabIndex = 5
        Me.btnGetCredentials.Text = "2. &Get Credentials"
        Me.btnGetCredentials.UseVisualStyleBackColor = True
        '
        'txtChannel
        '
        Me.txtChannel.Location = New System.Drawing.Point(127, 79)
        Me.txtChannel.Name = "txtChannel"
        Me.txtChannel.ReadOnly = True
        Me.txtChannel.Size = New System.Drawing.Size(555, 20)
        Me.txtChannel.TabIndex = 6
        '
        'txtChannelDescription
        '
        Me.txtChannelDescription.Location = New System.Drawing.Point(127, 106)
        Me.txtChannelDescription.Multiline = True
        Me.txtChannelDescription.Name = "txtChannelDescription"
        Me.txtChannelDescription.ReadOnly = True
        Me.txtChannelDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtChannelDescription.Size = New System.Drawing.Size(555, 75)
        Me.txtChannelDescription.TabIndex = 7
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(21, 246)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(100, 20)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.Text = "Title"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(127, 246)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(555, 20)
        Me.txtTitle.TabIndex = 9
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(127, 272)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDescription.Size = New System.Drawing.Size(555, 79)
        Me.txtDescription.TabIndex = 11
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(21, 272)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(100, 20)
        Me.lblDescription.TabIndex = 10
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtKeywords
        '
        Me.txtKeywords.Location = New System.Drawing.Point(127, 357)
        Me.txtKeywords.Name = "txtKeywords"
        Me.txtKeywords.Size = New System.Drawing.Size(555, 20)
        Me.txtKeywords.TabIndex = 13
        '
        'lblKeywords
        '
        Me.lblKeywords.Location = New System.Drawing.Point(21, 357)
        Me.lblKeywords.Name = "lblKeywords"
        Me.lblKeywords.Size = New System.Drawing.Size(100, 20)
        Me.lblKeywords.TabIndex = 12
        Me.lblKeywords.Text = "Keywords"
        Me.lblKeywords.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'monthCalendar
        '
        Me.monthCalendar.Location = New System.Drawing.Point(127, 242)
        Me.monthCalendar.Name = "monthCalendar"
        Me.monthCalendar.TabIndex = 14
        '
        'txtDateRecorded
        '
        Me.txtDateRecorded.Location = New System.Drawing.Point(127, 385)
        Me.txtDateRecorded.Name = "txtDateRecorded"
        Me.txtDateRecorded.ReadOnly = True
        Me.txtDateRecorded.Size = New System.Drawing.Size(73, 20)
        Me.txtDateRecorded.TabIndex = 16
        Me.txtDateRecorded.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDateRecorded
        '
        Me.lblDateRecorded.Location = New System.Drawing.Point(21, 384)
        Me.lblDateRecorded.Name = "lblDateRecorded"
        Me.lblDateRecorded.Size = New System.Drawing.Size(100, 20)
        Me.lblDateRecorded.TabIndex = 15
        Me.lblDateRecorded.Text = "Date Recorded"
        Me.lblDateRecorded.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnUpload
        '
        Me.btnUpload.Location = New System.Drawing.Point(12, 442)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(109, 21)
        Me.btnUpload.TabIndex = 17
        Me.btnUpload.Text = "4. &Upload Video"
        Me.btnUpload.UseVisualStyleBackColor = True
        '
        'txtVideoID
        '
        Me.txtVideoID.Location = New System.Drawing.Point(127, 474)
        Me.txtVideoID.Name = "txtVideoID"
        Me.txtVideoID.ReadOnly = True
        Me.txtVideoID.Size = New System.Drawing.Size(227, 20)
        Me.txtVideoID.TabIndex = 19
        Me.txtVideoID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblVideoID
        '
        Me.lblVideoID.Location = New System.Drawing.Point(21, 474)
        Me.lblVideoID.Name = "lblVideoID"
        Me.lblVideoID.Size = New System.Drawing.Size(100, 20)
        Me.lblVideoID.TabIndex = 18
        Me.lblVideoID.Text = "YouTube Video ID"
        Me.lblVideoID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnStatus
        '
        Me.btnStatus.Location = New System.Drawing.Point(12, 519)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(109, 21)
        Me.btnStatus.TabIndex = 20
        Me.btnStatus.Text = "5. &Status"
        Me.btnStatus.UseVisualStyleBackColor = True
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(127, 520)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStatus.Size = New System.Drawing.Size(555, 109)
        Me.txtStatus.TabIndex = 21
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(12, 660)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(109, 21)
        Me.btnDelete.TabIndex = 22
        Me.btnDelete.Text = "6. &Delete Video"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cmbPrivacyStatus
        '
        Me.cmbPrivacyStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrivacyStatus.FormattingEnabled = True
        Me.cmbPrivacyStatus.Location = New System.Drawing.Point(127, 411)
        Me.cmbPrivacyStatus.Name = "cmbPrivacyStatus"
        Me.cmbPrivacyStatus.Size = New System.Drawing.Size(91, 21)
        Me.cmbPrivacyStatus.TabIndex = 23
        '
        'lblPrivacyStatus
        '
        Me.lblPrivacyStatus.Location = New System.Drawing.Point(21, 410)
        Me.lblPrivacyStatus.Name = "lblPrivacyStatus"
        Me.lblPrivacyStatus.Size = New System.Drawing.Size(100, 20)
        Me.lblPrivacyStatus.TabIndex = 24
        Me.lblPrivacyStatus.Text = "PrivacyStatus"
        Me.lblPrivacyStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1166, 743)
        Me.Controls.Add(Me.lblPrivacyStatus)
        Me.Controls.Add(Me.cmbPrivacyStatus)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.btnStatus)
        Me.Controls.Add(Me.txtVideoID)
        Me.Controls.Add(Me.lblVideoID)
        Me.Controls.Add(Me.btnUpload)
        Me.Controls.Add(Me.txtDateRecorded)
        Me.Controls.Add(Me.lblDateRecorded)
        Me.Controls.Add(Me.monthCalendar)
        Me.Controls.Add(Me.txtKeywords)
        Me.Controls.Add(Me.lblKeywords)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.txtChannelDescription)
        Me.Controls.Add(Me.txtChannel)
        Me.Controls.Add(Me.btnGetCredentials)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.cmbCategory)
        Me.Controls.Add(Me.btnSelectCategory)
        Me.Controls.Add(Me.btnSelectFile)
        Me.Controls.Add(Me.txtFilename)
        Me.Name = "Main"
        Me.Text = "YouTube API V3 Demo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents dialogOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnSelectCategory As System.Windows.Forms.Button
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents btnGetCredentials As System.Windows.Forms.Button
    Friend WithEvents txtChannel As System.Windows.Forms.TextBox
    Friend WithEvents txtChannelDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtKeywords As System.Windows.Forms.TextBox
    Friend WithEvents lblKeywords As System.Windows.Forms.Label
    Friend WithEvents monthCalendar As System.Windows.Forms.MonthCalendar
    Friend WithEvents txtDateRecorded As System.Windows.Forms.TextBox
    Friend WithEvents lblDateRecorded As System.Windows.Forms.Label
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents txtVideoID As System.Windows.Forms.TextBox
    Friend WithEvents lblVideoID As System.Windows.Forms.Label
    Friend WithEvents btnStatus As System.Windows.Forms.Button
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cmbPrivacyStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrivacyStatus As System.Windows.Forms.Label

End Class
