<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RunSQLsDialog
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
        Me.components = New System.ComponentModel.Container
        Dim appearance1 As Infragistics.Win.Appearance
        Dim appearance4 As Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RunSQLsDialog))
        appearance1 = New Infragistics.Win.Appearance
        appearance4 = New Infragistics.Win.Appearance
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblConnection = New System.Windows.Forms.Label
        Me.lblDatabaseType = New System.Windows.Forms.Label
        Me.lblHeader = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDeleteRow = New System.Windows.Forms.Button
        Me.btnSaveToFile = New System.Windows.Forms.Button
        Me.btnOpenFromFile = New System.Windows.Forms.Button
        Me.btnAddRow = New System.Windows.Forms.Button
        Me.btnExecuteRow = New System.Windows.Forms.Button
        Me.btnExecuteAll = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlTools = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.ug = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.btnCopy = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlTools.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.ug, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.lblHeader)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(867, 48)
        Me.Panel1.TabIndex = 10
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblConnection)
        Me.Panel4.Controls.Add(Me.lblDatabaseType)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(511, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(352, 44)
        Me.Panel4.TabIndex = 15
        '
        'lblConnection
        '
        Me.lblConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnection.ForeColor = System.Drawing.Color.Black
        Me.lblConnection.Location = New System.Drawing.Point(22, 25)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(310, 14)
        Me.lblConnection.TabIndex = 18
        Me.lblConnection.Text = "{lblConnection}"
        Me.lblConnection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDatabaseType
        '
        Me.lblDatabaseType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabaseType.ForeColor = System.Drawing.Color.Black
        Me.lblDatabaseType.Location = New System.Drawing.Point(22, 5)
        Me.lblDatabaseType.Name = "lblDatabaseType"
        Me.lblDatabaseType.Size = New System.Drawing.Size(311, 20)
        Me.lblDatabaseType.TabIndex = 17
        Me.lblDatabaseType.Text = "{lblDatabaseType}"
        Me.lblDatabaseType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHeader
        '
        Me.lblHeader.ForeColor = System.Drawing.Color.Black
        Me.lblHeader.Location = New System.Drawing.Point(73, 21)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(338, 18)
        Me.lblHeader.TabIndex = 13
        Me.lblHeader.Text = "Enter the SQL Statements that you would like to execute"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 44)
        Me.Label2.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(74, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 18)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Run SQL"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 534)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(867, 39)
        Me.Panel2.TabIndex = 21
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Controls.Add(Me.btnOK)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(689, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(178, 39)
        Me.Panel3.TabIndex = 0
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
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(12, 9)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.Image = CType(resources.GetObject("btnDeleteRow.Image"), System.Drawing.Image)
        Me.btnDeleteRow.Location = New System.Drawing.Point(4, 102)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(40, 40)
        Me.btnDeleteRow.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnDeleteRow, "Delete the current row")
        '
        'btnSaveToFile
        '
        Me.btnSaveToFile.Image = CType(resources.GetObject("btnSaveToFile.Image"), System.Drawing.Image)
        Me.btnSaveToFile.Location = New System.Drawing.Point(4, 3)
        Me.btnSaveToFile.Name = "btnSaveToFile"
        Me.btnSaveToFile.Size = New System.Drawing.Size(40, 40)
        Me.btnSaveToFile.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.btnSaveToFile, "Save these SQL statements to a file for later use")
        '
        'btnOpenFromFile
        '
        Me.btnOpenFromFile.Image = CType(resources.GetObject("btnOpenFromFile.Image"), System.Drawing.Image)
        Me.btnOpenFromFile.Location = New System.Drawing.Point(4, 49)
        Me.btnOpenFromFile.Name = "btnOpenFromFile"
        Me.btnOpenFromFile.Size = New System.Drawing.Size(40, 40)
        Me.btnOpenFromFile.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnOpenFromFile, "Load SQL statements from a previously saved file")
        '
        'btnAddRow
        '
        Me.btnAddRow.Image = CType(resources.GetObject("btnAddRow.Image"), System.Drawing.Image)
        Me.btnAddRow.Location = New System.Drawing.Point(4, 56)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(40, 40)
        Me.btnAddRow.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnAddRow, "Add a new row")
        '
        'btnExecuteRow
        '
        Me.btnExecuteRow.Image = CType(resources.GetObject("btnExecuteRow.Image"), System.Drawing.Image)
        Me.btnExecuteRow.Location = New System.Drawing.Point(4, 171)
        Me.btnExecuteRow.Name = "btnExecuteRow"
        Me.btnExecuteRow.Size = New System.Drawing.Size(40, 40)
        Me.btnExecuteRow.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnExecuteRow, "Run the SQL in the current row")
        '
        'btnExecuteAll
        '
        Me.btnExecuteAll.Image = CType(resources.GetObject("btnExecuteAll.Image"), System.Drawing.Image)
        Me.btnExecuteAll.Location = New System.Drawing.Point(4, 217)
        Me.btnExecuteAll.Name = "btnExecuteAll"
        Me.btnExecuteAll.Size = New System.Drawing.Size(40, 40)
        Me.btnExecuteAll.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnExecuteAll, "Run all of the SQL statements")
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'pnlTools
        '
        Me.pnlTools.Controls.Add(Me.btnCopy)
        Me.pnlTools.Controls.Add(Me.btnExecuteAll)
        Me.pnlTools.Controls.Add(Me.btnExecuteRow)
        Me.pnlTools.Controls.Add(Me.Panel5)
        Me.pnlTools.Controls.Add(Me.btnDeleteRow)
        Me.pnlTools.Controls.Add(Me.btnAddRow)
        Me.pnlTools.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTools.Location = New System.Drawing.Point(0, 48)
        Me.pnlTools.Name = "pnlTools"
        Me.pnlTools.Size = New System.Drawing.Size(48, 486)
        Me.pnlTools.TabIndex = 22
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnOpenFromFile)
        Me.Panel5.Controls.Add(Me.btnSaveToFile)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 364)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(48, 122)
        Me.Panel5.TabIndex = 6
        '
        'ug
        '
        appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
        appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.ug.DisplayLayout.CaptionAppearance = appearance1
        appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        appearance4.BorderColor = System.Drawing.Color.Black
        Me.ug.DisplayLayout.Override.ActiveRowAppearance = appearance4
        Me.ug.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.ug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ug.Location = New System.Drawing.Point(48, 48)
        Me.ug.Name = "ug"
        Me.ug.Size = New System.Drawing.Size(819, 486)
        Me.ug.TabIndex = 23
        Me.ug.Text = "SQL Statements"
        Me.ug.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnCopy
        '
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.Location = New System.Drawing.Point(4, 287)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(40, 40)
        Me.btnCopy.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.btnCopy, "Copy the entire script to the clipboard")
        '
        'RunSQLsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(867, 573)
        Me.Controls.Add(Me.ug)
        Me.Controls.Add(Me.pnlTools)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RunSQLsDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL"
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlTools.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.ug, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Friend WithEvents btnSaveToFile As System.Windows.Forms.Button
    Friend WithEvents btnOpenFromFile As System.Windows.Forms.Button
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ug As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseType As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnExecuteAll As System.Windows.Forms.Button
    Friend WithEvents btnExecuteRow As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
End Class
