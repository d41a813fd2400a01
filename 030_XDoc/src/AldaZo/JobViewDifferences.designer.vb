Namespace AldaZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobViewDifferences
 Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(JobViewDifferences))
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.lblLeftStatus = New System.Windows.Forms.Label
		Me.lblLeftCompile = New System.Windows.Forms.Label
		Me.lblLeftSave = New System.Windows.Forms.Label
		Me.lblLeftJob = New System.Windows.Forms.Label
		Me.lblLeftAppDomain = New System.Windows.Forms.Label
		Me.lblLeftServer = New System.Windows.Forms.Label
		Me.Panel4 = New System.Windows.Forms.Panel
		Me.lblRightStatus = New System.Windows.Forms.Label
		Me.lblRightCompile = New System.Windows.Forms.Label
		Me.lblRightSave = New System.Windows.Forms.Label
		Me.lblRightJob = New System.Windows.Forms.Label
		Me.lblRightAppDomain = New System.Windows.Forms.Label
		Me.lblRightServer = New System.Windows.Forms.Label
		Me.Panel3.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.SuspendLayout()
		'
		'Panel3
		'
		Me.Panel3.BackColor = System.Drawing.Color.White
		Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel3.Controls.Add(Me.Label1)
		Me.Panel3.Controls.Add(Me.Label3)
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel3.Location = New System.Drawing.Point(0, 0)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(544, 48)
		Me.Panel3.TabIndex = 17
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(64, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(448, 23)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "Job Comparison - displays the differences between two jobs"
		'
		'Label3
		'
		Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
		Me.Label3.Location = New System.Drawing.Point(0, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(56, 44)
		Me.Label3.TabIndex = 4
		'
		'Panel1
		'
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 198)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(544, 16)
		Me.Panel1.TabIndex = 18
		'
		'Panel2
		'
		Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel2.Controls.Add(Me.lblLeftStatus)
		Me.Panel2.Controls.Add(Me.lblLeftCompile)
		Me.Panel2.Controls.Add(Me.lblLeftSave)
		Me.Panel2.Controls.Add(Me.lblLeftJob)
		Me.Panel2.Controls.Add(Me.lblLeftAppDomain)
		Me.Panel2.Controls.Add(Me.lblLeftServer)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
		Me.Panel2.Location = New System.Drawing.Point(0, 48)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(272, 150)
		Me.Panel2.TabIndex = 19
		'
		'lblLeftStatus
		'
		Me.lblLeftStatus.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblLeftStatus.Location = New System.Drawing.Point(0, 115)
		Me.lblLeftStatus.Name = "lblLeftStatus"
		Me.lblLeftStatus.Size = New System.Drawing.Size(268, 23)
		Me.lblLeftStatus.TabIndex = 4
		Me.lblLeftStatus.Text = "Current Status"
		Me.lblLeftStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLeftCompile
		'
		Me.lblLeftCompile.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblLeftCompile.Location = New System.Drawing.Point(0, 92)
		Me.lblLeftCompile.Name = "lblLeftCompile"
		Me.lblLeftCompile.Size = New System.Drawing.Size(268, 23)
		Me.lblLeftCompile.TabIndex = 3
		Me.lblLeftCompile.Text = "Save Compile"
		Me.lblLeftCompile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLeftSave
		'
		Me.lblLeftSave.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblLeftSave.Location = New System.Drawing.Point(0, 69)
		Me.lblLeftSave.Name = "lblLeftSave"
		Me.lblLeftSave.Size = New System.Drawing.Size(268, 23)
		Me.lblLeftSave.TabIndex = 2
		Me.lblLeftSave.Text = "Last Save"
		Me.lblLeftSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLeftJob
		'
		Me.lblLeftJob.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblLeftJob.Location = New System.Drawing.Point(0, 46)
		Me.lblLeftJob.Name = "lblLeftJob"
		Me.lblLeftJob.Size = New System.Drawing.Size(268, 23)
		Me.lblLeftJob.TabIndex = 1
		Me.lblLeftJob.Text = "Job Name"
		Me.lblLeftJob.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLeftAppDomain
		'
		Me.lblLeftAppDomain.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblLeftAppDomain.Location = New System.Drawing.Point(0, 23)
		Me.lblLeftAppDomain.Name = "lblLeftAppDomain"
		Me.lblLeftAppDomain.Size = New System.Drawing.Size(268, 23)
		Me.lblLeftAppDomain.TabIndex = 5
		Me.lblLeftAppDomain.Text = "AppDomain"
		Me.lblLeftAppDomain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLeftServer
		'
		Me.lblLeftServer.BackColor = System.Drawing.Color.White
		Me.lblLeftServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblLeftServer.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblLeftServer.Location = New System.Drawing.Point(0, 0)
		Me.lblLeftServer.Name = "lblLeftServer"
		Me.lblLeftServer.Size = New System.Drawing.Size(268, 23)
		Me.lblLeftServer.TabIndex = 0
		Me.lblLeftServer.Text = "Left Server"
		Me.lblLeftServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Panel4
		'
		Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel4.Controls.Add(Me.lblRightStatus)
		Me.Panel4.Controls.Add(Me.lblRightCompile)
		Me.Panel4.Controls.Add(Me.lblRightSave)
		Me.Panel4.Controls.Add(Me.lblRightJob)
		Me.Panel4.Controls.Add(Me.lblRightAppDomain)
		Me.Panel4.Controls.Add(Me.lblRightServer)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(272, 48)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(272, 150)
		Me.Panel4.TabIndex = 20
		'
		'lblRightStatus
		'
		Me.lblRightStatus.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblRightStatus.Location = New System.Drawing.Point(0, 115)
		Me.lblRightStatus.Name = "lblRightStatus"
		Me.lblRightStatus.Size = New System.Drawing.Size(268, 23)
		Me.lblRightStatus.TabIndex = 5
		Me.lblRightStatus.Text = "Current Status"
		Me.lblRightStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblRightCompile
		'
		Me.lblRightCompile.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblRightCompile.Location = New System.Drawing.Point(0, 92)
		Me.lblRightCompile.Name = "lblRightCompile"
		Me.lblRightCompile.Size = New System.Drawing.Size(268, 23)
		Me.lblRightCompile.TabIndex = 4
		Me.lblRightCompile.Text = "Last Compile"
		Me.lblRightCompile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblRightSave
		'
		Me.lblRightSave.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblRightSave.Location = New System.Drawing.Point(0, 69)
		Me.lblRightSave.Name = "lblRightSave"
		Me.lblRightSave.Size = New System.Drawing.Size(268, 23)
		Me.lblRightSave.TabIndex = 3
		Me.lblRightSave.Text = "Save Save"
		Me.lblRightSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblRightJob
		'
		Me.lblRightJob.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblRightJob.Location = New System.Drawing.Point(0, 46)
		Me.lblRightJob.Name = "lblRightJob"
		Me.lblRightJob.Size = New System.Drawing.Size(268, 23)
		Me.lblRightJob.TabIndex = 2
		Me.lblRightJob.Text = "Job Name"
		Me.lblRightJob.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblRightAppDomain
		'
		Me.lblRightAppDomain.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblRightAppDomain.Location = New System.Drawing.Point(0, 23)
		Me.lblRightAppDomain.Name = "lblRightAppDomain"
		Me.lblRightAppDomain.Size = New System.Drawing.Size(268, 23)
		Me.lblRightAppDomain.TabIndex = 6
		Me.lblRightAppDomain.Text = "App Domain"
		Me.lblRightAppDomain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblRightServer
		'
		Me.lblRightServer.BackColor = System.Drawing.Color.White
		Me.lblRightServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblRightServer.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblRightServer.Location = New System.Drawing.Point(0, 0)
		Me.lblRightServer.Name = "lblRightServer"
		Me.lblRightServer.Size = New System.Drawing.Size(268, 23)
		Me.lblRightServer.TabIndex = 1
		Me.lblRightServer.Text = "Right Server"
		Me.lblRightServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'JobViewDifferences
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(544, 214)
		Me.Controls.Add(Me.Panel4)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.Panel3)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "JobViewDifferences"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Job Comparison"
		Me.Panel3.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.Panel4.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents lblLeftServer As System.Windows.Forms.Label
	Friend WithEvents lblRightServer As System.Windows.Forms.Label
	Friend WithEvents lblLeftJob As System.Windows.Forms.Label
	Friend WithEvents lblRightJob As System.Windows.Forms.Label
	Friend WithEvents lblLeftSave As System.Windows.Forms.Label
	Friend WithEvents lblLeftCompile As System.Windows.Forms.Label
	Friend WithEvents lblLeftStatus As System.Windows.Forms.Label
	Friend WithEvents lblRightSave As System.Windows.Forms.Label
	Friend WithEvents lblRightCompile As System.Windows.Forms.Label
	Friend WithEvents lblRightStatus As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLeftAppDomain As System.Windows.Forms.Label
    Friend WithEvents lblRightAppDomain As System.Windows.Forms.Label

#End Region

End Class
End Namespace
