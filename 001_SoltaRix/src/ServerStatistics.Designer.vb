<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerStatistics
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

    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ServerChart As Infragistics.Win.UltraWinChart.UltraChart
    Friend WithEvents txtServerInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblServerDNSName As System.Windows.Forms.Label
    Friend WithEvents lblServerIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtClientInfo As System.Windows.Forms.TextBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lvProcesses As System.Windows.Forms.ListView
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
   
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ServerStatistics))
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lblServerIPAddress = New System.Windows.Forms.Label
        Me.lblServerDNSName = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtServerInfo = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.txtClientInfo = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lvProcesses = New System.Windows.Forms.ListView
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.ServerChart = New Infragistics.Win.UltraWinChart.UltraChart
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.btnClose)
        Me.Panel3.Controls.Add(Me.btnRefresh)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(614, 48)
        Me.Panel3.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(68, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(300, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Server information, statistics and job monitoring"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(476, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(72, 24)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.Location = New System.Drawing.Point(392, 12)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(72, 24)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Text = "Refresh"
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 44)
        Me.Label3.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 48)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(614, 387)
        Me.TabControl1.TabIndex = 18
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblServerIPAddress)
        Me.TabPage1.Controls.Add(Me.lblServerDNSName)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtServerInfo)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(606, 361)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Server Information"
        '
        'lblServerIPAddress
        '
        Me.lblServerIPAddress.BackColor = System.Drawing.Color.White
        Me.lblServerIPAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblServerIPAddress.Location = New System.Drawing.Point(120, 40)
        Me.lblServerIPAddress.Name = "lblServerIPAddress"
        Me.lblServerIPAddress.Size = New System.Drawing.Size(472, 16)
        Me.lblServerIPAddress.TabIndex = 4
        '
        'lblServerDNSName
        '
        Me.lblServerDNSName.BackColor = System.Drawing.Color.White
        Me.lblServerDNSName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblServerDNSName.Location = New System.Drawing.Point(120, 16)
        Me.lblServerDNSName.Name = "lblServerDNSName"
        Me.lblServerDNSName.Size = New System.Drawing.Size(472, 16)
        Me.lblServerDNSName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Server IP Address:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Server DNS Name:"
        '
        'txtServerInfo
        '
        Me.txtServerInfo.Location = New System.Drawing.Point(16, 72)
        Me.txtServerInfo.Multiline = True
        Me.txtServerInfo.Name = "txtServerInfo"
        Me.txtServerInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtServerInfo.Size = New System.Drawing.Size(576, 272)
        Me.txtServerInfo.TabIndex = 0
        Me.txtServerInfo.Text = ""
        Me.txtServerInfo.WordWrap = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtClientInfo)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(606, 361)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Client Information"
        '
        'txtClientInfo
        '
        Me.txtClientInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtClientInfo.Location = New System.Drawing.Point(0, 0)
        Me.txtClientInfo.Multiline = True
        Me.txtClientInfo.Name = "txtClientInfo"
        Me.txtClientInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtClientInfo.Size = New System.Drawing.Size(606, 361)
        Me.txtClientInfo.TabIndex = 1
        Me.txtClientInfo.Text = ""
        Me.txtClientInfo.WordWrap = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lvProcesses)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(606, 361)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Server Processes"
        '
        'lvProcesses
        '
        Me.lvProcesses.AllowColumnReorder = True
        Me.lvProcesses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvProcesses.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvProcesses.FullRowSelect = True
        Me.lvProcesses.Location = New System.Drawing.Point(0, 0)
        Me.lvProcesses.MultiSelect = False
        Me.lvProcesses.Name = "lvProcesses"
        Me.lvProcesses.Size = New System.Drawing.Size(606, 361)
        Me.lvProcesses.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvProcesses.TabIndex = 0
        Me.lvProcesses.View = System.Windows.Forms.View.Details
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ServerChart)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(606, 361)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Active Processes Graph"
        '
        'ServerChart
        '
        Me.ServerChart.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ServerChart.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ServerChart.Axis.X.Extent = 150
        Me.ServerChart.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gray
        Me.ServerChart.Axis.X.MinorGridLines.Color = System.Drawing.Color.Black
        Me.ServerChart.Axis.X.MinorGridLines.Visible = True
        Me.ServerChart.Axis.X.TickmarkInterval = 0
        Me.ServerChart.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:0.00>"
        Me.ServerChart.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gray
        Me.ServerChart.Axis.Y.MinorGridLines.Color = System.Drawing.Color.Gray
        Me.ServerChart.Axis.Y.TickmarkInterval = 0
        Me.ServerChart.Axis.Z.MajorGridLines.Color = System.Drawing.Color.White
        Me.ServerChart.Axis.Z.MinorGridLines.Color = System.Drawing.Color.White
        Me.ServerChart.Axis.Z.MinorGridLines.Visible = True
        Me.ServerChart.Axis.Z.TickmarkInterval = 0
        Me.ServerChart.ColorModel.ColorBegin = System.Drawing.Color.Goldenrod
        Me.ServerChart.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        Me.ServerChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ServerChart.EmptyChartText = "Example Analytics"
        Me.ServerChart.Legend.SpanPercentage = 20
        Me.ServerChart.Legend.Visible = True
        Me.ServerChart.Location = New System.Drawing.Point(0, 0)
        Me.ServerChart.Name = "ServerChart"
        Me.ServerChart.Size = New System.Drawing.Size(606, 361)
        Me.ServerChart.TabIndex = 3
        Me.ServerChart.TitleBottom.Text = "Copyright (c) 2005 - Example Analytics, Inc."
        Me.ServerChart.TitleLeft.Extent = 30
        Me.ServerChart.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ServerChart.TitleLeft.Text = "Percent of Server CPU"
        Me.ServerChart.TitleLeft.VerticalAlign = System.Drawing.StringAlignment.Far
        Me.ServerChart.TitleLeft.Visible = True
        Me.ServerChart.TitleTop.Text = "Active Server Processes <TODAY_DATETIME: MMM dd, yyyy hh:mm:ss>"
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'ServerStatistics
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(614, 435)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ServerStatistics"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Statistics"
        Me.Panel3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
