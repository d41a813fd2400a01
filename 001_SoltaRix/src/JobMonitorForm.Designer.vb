<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobMonitorForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents JobsList As System.Windows.Forms.ListView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LoopTimer As System.Windows.Forms.Timer
    Friend WithEvents StatsImages As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ctlRefreshEvery As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblJobName As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(JobMonitorForm))
        Me.JobsList = New System.Windows.Forms.ListView
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LoopTimer = New System.Windows.Forms.Timer(Me.components)
        Me.StatsImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblJobName = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ctlRefreshEvery = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ctlRefreshEvery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'JobsList
        '
        Me.JobsList.BackColor = System.Drawing.Color.White
        Me.JobsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.JobsList.ForeColor = System.Drawing.Color.Black
        Me.JobsList.FullRowSelect = True
        Me.JobsList.LabelWrap = False
        Me.JobsList.Location = New System.Drawing.Point(0, 48)
        Me.JobsList.MultiSelect = False
        Me.JobsList.Name = "JobsList"
        Me.JobsList.Size = New System.Drawing.Size(704, 245)
        Me.JobsList.TabIndex = 0
        Me.JobsList.View = System.Windows.Forms.View.Details
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'LoopTimer
        '
        Me.LoopTimer.Interval = 1000
        '
        'StatsImages
        '
        Me.StatsImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.StatsImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.StatsImages.ImageStream = CType(resources.GetObject("StatsImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.StatsImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel3, Me.Label2, Me.Panel2, Me.Label3, Me.btnHelp, Me.Label1})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(704, 48)
        Me.Panel1.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblJobName})
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(56, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(380, 44)
        Me.Panel3.TabIndex = 18
        '
        'lblJobName
        '
        Me.lblJobName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblJobName.ForeColor = System.Drawing.Color.Blue
        Me.lblJobName.Name = "lblJobName"
        Me.lblJobName.Size = New System.Drawing.Size(380, 44)
        Me.lblJobName.TabIndex = 0
        Me.lblJobName.Text = "Job Progress:  "
        Me.lblJobName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(436, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 44)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Refresh every"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.ctlRefreshEvery})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(524, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(56, 44)
        Me.Panel2.TabIndex = 16
        '
        'ctlRefreshEvery
        '
        Me.ctlRefreshEvery.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ctlRefreshEvery.Location = New System.Drawing.Point(8, 16)
        Me.ctlRefreshEvery.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.ctlRefreshEvery.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ctlRefreshEvery.Name = "ctlRefreshEvery"
        Me.ctlRefreshEvery.Size = New System.Drawing.Size(40, 20)
        Me.ctlRefreshEvery.TabIndex = 0
        Me.ctlRefreshEvery.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(580, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 44)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "seconds"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Bitmap)
        Me.btnHelp.Location = New System.Drawing.Point(660, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(40, 44)
        Me.btnHelp.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Bitmap)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 44)
        Me.Label1.TabIndex = 0
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'JobMonitorForm
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(704, 293)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.JobsList, Me.Panel1})
        Me.HelpProvider1.SetHelpKeyword(Me, "Job_Control.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "JobMonitorForm"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Job Progress: "
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.ctlRefreshEvery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
