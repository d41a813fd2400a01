Partial Class Scheduler
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoOn As System.Windows.Forms.RadioButton
    Friend WithEvents rdoEvery As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboOnDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents rdoLastDayOfEachMonth As System.Windows.Forms.RadioButton
    Friend WithEvents lstDays As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstWeekDays As System.Windows.Forms.CheckedListBox
    Friend WithEvents rdoFrequency As System.Windows.Forms.RadioButton
    Friend WithEvents txtBetweenFrom As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents txtMinutes As System.Windows.Forms.TextBox
    Friend WithEvents txtRunAt As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents cboExpireOnDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents txtExpireOnTime As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents txtBetweenTo As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents rdoExpireOn As System.Windows.Forms.CheckBox
    Friend WithEvents rdoBetween As System.Windows.Forms.CheckBox
    Friend WithEvents rdoHoldFlag As System.Windows.Forms.CheckBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnUnschedule As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Scheduler))
        Me.cboOnDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.rdoHoldFlag = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdoOn = New System.Windows.Forms.RadioButton
        Me.rdoLastDayOfEachMonth = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstDays = New System.Windows.Forms.CheckedListBox
        Me.lstWeekDays = New System.Windows.Forms.CheckedListBox
        Me.rdoEvery = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rdoBetween = New System.Windows.Forms.CheckBox
        Me.rdoFrequency = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtBetweenTo = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.txtBetweenFrom = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtMinutes = New System.Windows.Forms.TextBox
        Me.txtRunAt = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboExpireOnDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.txtExpireOnTime = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.rdoExpireOn = New System.Windows.Forms.CheckBox
        Me.btnApply = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnUnschedule = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.cboOnDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.cboExpireOnDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboOnDate
        '
        Me.cboOnDate.Location = New System.Drawing.Point(88, 24)
        Me.cboOnDate.Name = "cboOnDate"
        Me.cboOnDate.NonAutoSizeHeight = 72
        Me.cboOnDate.Size = New System.Drawing.Size(120, 21)
        Me.cboOnDate.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.rdoHoldFlag)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(560, 48)
        Me.Panel1.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.Location = New System.Drawing.Point(56, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(304, 44)
        Me.Label8.TabIndex = 5
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(508, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(48, 44)
        Me.btnHelp.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 44)
        Me.Label1.TabIndex = 0
        '
        'rdoHoldFlag
        '
        Me.rdoHoldFlag.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoHoldFlag.Location = New System.Drawing.Point(376, 16)
        Me.rdoHoldFlag.Name = "rdoHoldFlag"
        Me.rdoHoldFlag.Size = New System.Drawing.Size(128, 24)
        Me.rdoHoldFlag.TabIndex = 10
        Me.rdoHoldFlag.Text = "Hold   (do not run)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoOn)
        Me.GroupBox1.Controls.Add(Me.cboOnDate)
        Me.GroupBox1.Controls.Add(Me.rdoLastDayOfEachMonth)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 64)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'rdoOn
        '
        Me.rdoOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoOn.Location = New System.Drawing.Point(16, 24)
        Me.rdoOn.Name = "rdoOn"
        Me.rdoOn.Size = New System.Drawing.Size(56, 24)
        Me.rdoOn.TabIndex = 0
        Me.rdoOn.Text = "On "
        '
        'rdoLastDayOfEachMonth
        '
        Me.rdoLastDayOfEachMonth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoLastDayOfEachMonth.Location = New System.Drawing.Point(256, 24)
        Me.rdoLastDayOfEachMonth.Name = "rdoLastDayOfEachMonth"
        Me.rdoLastDayOfEachMonth.Size = New System.Drawing.Size(256, 24)
        Me.rdoLastDayOfEachMonth.TabIndex = 2
        Me.rdoLastDayOfEachMonth.Text = "Last day of each month"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lstDays)
        Me.GroupBox2.Controls.Add(Me.lstWeekDays)
        Me.GroupBox2.Controls.Add(Me.rdoEvery)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(16, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 160)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(216, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "OR"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstDays
        '
        Me.lstDays.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31"})
        Me.lstDays.Location = New System.Drawing.Point(256, 24)
        Me.lstDays.Name = "lstDays"
        Me.lstDays.Size = New System.Drawing.Size(80, 124)
        Me.lstDays.TabIndex = 5
        '
        'lstWeekDays
        '
        Me.lstWeekDays.Items.AddRange(New Object() {"Mon", "Tues", "Weds", "Thurs", "Fri", "Sat", "Sun"})
        Me.lstWeekDays.Location = New System.Drawing.Point(88, 24)
        Me.lstWeekDays.Name = "lstWeekDays"
        Me.lstWeekDays.Size = New System.Drawing.Size(120, 124)
        Me.lstWeekDays.TabIndex = 4
        '
        'rdoEvery
        '
        Me.rdoEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoEvery.Location = New System.Drawing.Point(16, 24)
        Me.rdoEvery.Name = "rdoEvery"
        Me.rdoEvery.Size = New System.Drawing.Size(64, 24)
        Me.rdoEvery.TabIndex = 3
        Me.rdoEvery.Text = "Every"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdoBetween)
        Me.GroupBox4.Controls.Add(Me.rdoFrequency)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.txtBetweenTo)
        Me.GroupBox4.Controls.Add(Me.txtBetweenFrom)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.txtMinutes)
        Me.GroupBox4.Location = New System.Drawing.Point(96, 344)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(256, 136)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Visible = False
        '
        'rdoBetween
        '
        Me.rdoBetween.Location = New System.Drawing.Point(112, 48)
        Me.rdoBetween.Name = "rdoBetween"
        Me.rdoBetween.TabIndex = 8
        Me.rdoBetween.Text = "Between"
        Me.rdoBetween.Visible = False
        '
        'rdoFrequency
        '
        Me.rdoFrequency.Location = New System.Drawing.Point(16, 24)
        Me.rdoFrequency.Name = "rdoFrequency"
        Me.rdoFrequency.Size = New System.Drawing.Size(80, 24)
        Me.rdoFrequency.TabIndex = 6
        Me.rdoFrequency.Text = "Frequency"
        Me.rdoFrequency.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(96, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 32)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "and"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label5.Visible = False
        '
        'txtBetweenTo
        '
        Me.txtBetweenTo.Location = New System.Drawing.Point(128, 96)
        Me.txtBetweenTo.MaskInput = "hh:mm tt"
        Me.txtBetweenTo.Name = "txtBetweenTo"
        Me.txtBetweenTo.PromptChar = " "c
        Me.txtBetweenTo.Size = New System.Drawing.Size(96, 21)
        Me.txtBetweenTo.TabIndex = 10
        Me.txtBetweenTo.Visible = False
        '
        'txtBetweenFrom
        '
        Me.txtBetweenFrom.Location = New System.Drawing.Point(128, 72)
        Me.txtBetweenFrom.MaskInput = "hh:mm tt"
        Me.txtBetweenFrom.Name = "txtBetweenFrom"
        Me.txtBetweenFrom.PromptChar = " "c
        Me.txtBetweenFrom.Size = New System.Drawing.Size(96, 21)
        Me.txtBetweenFrom.TabIndex = 9
        Me.txtBetweenFrom.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(152, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Minutes"
        Me.Label4.Visible = False
        '
        'txtMinutes
        '
        Me.txtMinutes.Location = New System.Drawing.Point(104, 24)
        Me.txtMinutes.Name = "txtMinutes"
        Me.txtMinutes.Size = New System.Drawing.Size(40, 20)
        Me.txtMinutes.TabIndex = 7
        Me.txtMinutes.Text = ""
        Me.txtMinutes.Visible = False
        '
        'txtRunAt
        '
        Me.txtRunAt.DisplayStyle = CType(3, Infragistics.Win.EmbeddableElementDisplayStyle)
        Me.txtRunAt.DropDownButtonDisplayStyle = CType(0, Infragistics.Win.ButtonDisplayStyle)
        Me.txtRunAt.Location = New System.Drawing.Point(16, 48)
        Me.txtRunAt.MaskInput = "hh:mm tt"
        Me.txtRunAt.Name = "txtRunAt"
        Me.txtRunAt.PromptChar = " "c
        Me.txtRunAt.Size = New System.Drawing.Size(128, 21)
        Me.txtRunAt.SpinButtonDisplayStyle = CType(1, Infragistics.Win.ButtonDisplayStyle)
        Me.txtRunAt.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Run at:"
        '
        'cboExpireOnDate
        '
        Me.cboExpireOnDate.Location = New System.Drawing.Point(16, 104)
        Me.cboExpireOnDate.Name = "cboExpireOnDate"
        Me.cboExpireOnDate.NonAutoSizeHeight = 72
        Me.cboExpireOnDate.Size = New System.Drawing.Size(128, 21)
        Me.cboExpireOnDate.TabIndex = 8
        '
        'txtExpireOnTime
        '
        Me.txtExpireOnTime.DisplayStyle = CType(3, Infragistics.Win.EmbeddableElementDisplayStyle)
        Me.txtExpireOnTime.DropDownButtonDisplayStyle = CType(0, Infragistics.Win.ButtonDisplayStyle)
        Me.txtExpireOnTime.Location = New System.Drawing.Point(16, 128)
        Me.txtExpireOnTime.MaskInput = "hh:mm tt"
        Me.txtExpireOnTime.Name = "txtExpireOnTime"
        Me.txtExpireOnTime.PromptChar = " "c
        Me.txtExpireOnTime.Size = New System.Drawing.Size(128, 21)
        Me.txtExpireOnTime.SpinButtonDisplayStyle = CType(1, Infragistics.Win.ButtonDisplayStyle)
        Me.txtExpireOnTime.TabIndex = 9
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(336, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(96, 24)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(448, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        '
        'rdoExpireOn
        '
        Me.rdoExpireOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoExpireOn.Location = New System.Drawing.Point(16, 80)
        Me.rdoExpireOn.Name = "rdoExpireOn"
        Me.rdoExpireOn.Size = New System.Drawing.Size(80, 24)
        Me.rdoExpireOn.TabIndex = 7
        Me.rdoExpireOn.Text = "Expire On"
        '
        'btnApply
        '
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Location = New System.Drawing.Point(224, 328)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(96, 24)
        Me.btnApply.TabIndex = 11
        Me.btnApply.Text = "View"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(16, 56)
        Me.lblStatus.Multiline = True
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.ReadOnly = True
        Me.lblStatus.Size = New System.Drawing.Size(528, 32)
        Me.lblStatus.TabIndex = 20
        Me.lblStatus.Text = ""
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtRunAt)
        Me.GroupBox3.Controls.Add(Me.txtExpireOnTime)
        Me.GroupBox3.Controls.Add(Me.rdoExpireOn)
        Me.GroupBox3.Controls.Add(Me.cboExpireOnDate)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(376, 160)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(168, 160)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        '
        'btnUnschedule
        '
        Me.btnUnschedule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUnschedule.Location = New System.Drawing.Point(16, 328)
        Me.btnUnschedule.Name = "btnUnschedule"
        Me.btnUnschedule.Size = New System.Drawing.Size(96, 24)
        Me.btnUnschedule.TabIndex = 22
        Me.btnUnschedule.Text = "Unschedule"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'Scheduler
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(560, 367)
        Me.Controls.Add(Me.btnUnschedule)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Scheduling_Jobs.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Scheduler"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scheduler"
        CType(Me.cboOnDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.cboExpireOnDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
