Option Explicit On
Option Strict On

Namespace AldaZo
Partial Class ParametersInterface
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ug As Infragistics.Win.UltraWinGrid.UltraGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim UltraWinGridCaption1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParametersInterface))
        Me.ug = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlAppDomains = New System.Windows.Forms.Panel()
        Me.lblAppDomains = New System.Windows.Forms.Label()
        Me.cboAppDomains = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlTools = New System.Windows.Forms.Panel()
        Me.btnDeleteRow = New System.Windows.Forms.Button()
        Me.btnSaveToFile = New System.Windows.Forms.Button()
        Me.btnOpenFromFile = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.ug, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.pnlAppDomains.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlTools.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'ug
        '
        Me.ug.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        UltraWinGridCaption1.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        UltraWinGridCaption1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
        UltraWinGridCaption1.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalForward
        Me.ug.DisplayLayout.CaptionAppearance = UltraWinGridCaption1
        Me.ug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ug.Location = New System.Drawing.Point(0, 0)
        Me.ug.Name = "ug"
        Me.ug.Size = New System.Drawing.Size(579, 417)
        Me.ug.TabIndex = 0
        Me.ug.Text = "Job Parameters"
        Me.ug.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(12, 9)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(93, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.pnlAppDomains)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.btnHelp)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(638, 53)
        Me.Panel3.TabIndex = 16
        '
        'pnlAppDomains
        '
        Me.pnlAppDomains.Controls.Add(Me.lblAppDomains)
        Me.pnlAppDomains.Controls.Add(Me.cboAppDomains)
        Me.pnlAppDomains.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlAppDomains.Location = New System.Drawing.Point(329, 0)
        Me.pnlAppDomains.Name = "pnlAppDomains"
        Me.pnlAppDomains.Size = New System.Drawing.Size(270, 49)
        Me.pnlAppDomains.TabIndex = 5
        '
        'lblAppDomains
        '
        Me.lblAppDomains.AutoSize = True
        Me.lblAppDomains.Location = New System.Drawing.Point(14, 5)
        Me.lblAppDomains.Name = "lblAppDomains"
        Me.lblAppDomains.Size = New System.Drawing.Size(101, 13)
        Me.lblAppDomains.TabIndex = 1
        Me.lblAppDomains.Text = "Application Domain:"
        '
        'cboAppDomains
        '
        Me.cboAppDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAppDomains.FormattingEnabled = True
        Me.cboAppDomains.Location = New System.Drawing.Point(14, 22)
        Me.cboAppDomains.Name = "cboAppDomains"
        Me.cboAppDomains.Size = New System.Drawing.Size(250, 21)
        Me.cboAppDomains.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 49)
        Me.Label3.TabIndex = 4
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(599, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 49)
        Me.btnHelp.TabIndex = 3
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'btnAddRow
        '
        Me.btnAddRow.Image = CType(resources.GetObject("btnAddRow.Image"), System.Drawing.Image)
        Me.btnAddRow.Location = New System.Drawing.Point(4, 21)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(40, 40)
        Me.btnAddRow.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnAddRow, "Add a new Parameter row")
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(4, 135)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveUp.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnMoveUp, "Move the current row up")
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(4, 181)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveDown.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btnMoveDown, "Move the current row down")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 470)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(638, 39)
        Me.Panel1.TabIndex = 20
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(460, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(178, 39)
        Me.Panel2.TabIndex = 0
        '
        'pnlTools
        '
        Me.pnlTools.Controls.Add(Me.btnDeleteRow)
        Me.pnlTools.Controls.Add(Me.btnSaveToFile)
        Me.pnlTools.Controls.Add(Me.btnOpenFromFile)
        Me.pnlTools.Controls.Add(Me.btnMoveUp)
        Me.pnlTools.Controls.Add(Me.btnAddRow)
        Me.pnlTools.Controls.Add(Me.btnMoveDown)
        Me.pnlTools.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTools.Location = New System.Drawing.Point(0, 53)
        Me.pnlTools.Name = "pnlTools"
        Me.pnlTools.Size = New System.Drawing.Size(48, 417)
        Me.pnlTools.TabIndex = 21
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.Image = CType(resources.GetObject("btnDeleteRow.Image"), System.Drawing.Image)
        Me.btnDeleteRow.Location = New System.Drawing.Point(4, 67)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(40, 40)
        Me.btnDeleteRow.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnDeleteRow, "Delete the current row")
        '
        'btnSaveToFile
        '
        Me.btnSaveToFile.Image = CType(resources.GetObject("btnSaveToFile.Image"), System.Drawing.Image)
        Me.btnSaveToFile.Location = New System.Drawing.Point(5, 296)
        Me.btnSaveToFile.Name = "btnSaveToFile"
        Me.btnSaveToFile.Size = New System.Drawing.Size(40, 40)
        Me.btnSaveToFile.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.btnSaveToFile, "Save these parameters to a file for later use")
        '
        'btnOpenFromFile
        '
        Me.btnOpenFromFile.Image = CType(resources.GetObject("btnOpenFromFile.Image"), System.Drawing.Image)
        Me.btnOpenFromFile.Location = New System.Drawing.Point(4, 251)
        Me.btnOpenFromFile.Name = "btnOpenFromFile"
        Me.btnOpenFromFile.Size = New System.Drawing.Size(40, 40)
        Me.btnOpenFromFile.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnOpenFromFile, "Load parameters from a previously saved file")
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ug)
        Me.Panel5.Controls.Add(Me.Panel4)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(48, 53)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(590, 417)
        Me.Panel5.TabIndex = 22
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(579, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(11, 417)
        Me.Panel4.TabIndex = 14
        '
        'ParametersInterface
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(638, 509)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.pnlTools)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.HelpProvider1.SetHelpKeyword(Me, "Parameters.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParametersInterface"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parameters:"
        CType(Me.ug, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.pnlAppDomains.ResumeLayout(False)
        Me.pnlAppDomains.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlTools.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnOpenFromFile As System.Windows.Forms.Button
    Friend WithEvents btnSaveToFile As System.Windows.Forms.Button
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Friend WithEvents pnlAppDomains As System.Windows.Forms.Panel
    Friend WithEvents lblAppDomains As System.Windows.Forms.Label
    Friend WithEvents cboAppDomains As System.Windows.Forms.ComboBox
End Class
End Namespace
