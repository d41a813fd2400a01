Imports ActiproSoftware.SyntaxEditor
Imports System.IO
Namespace AldaZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SQLEditorDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Release the resolver
            Me.dotNetProjectResolver.Dispose()

            'Prune cache because we won't be using this resolver again
            Me.dotNetProjectResolver.PruneCache()
        End If
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim txtSQL_Document As ActiproSoftware.SyntaxEditor.Document
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SQLEditorDialog))
        txtSQL_Document = New ActiproSoftware.SyntaxEditor.Document
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlTopPanel = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnParameterInfo = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnGetSPDefinition = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnCompile = New System.Windows.Forms.Button
        Me.btnPaste = New System.Windows.Forms.Button
        Me.btnCut = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.txtProcedureName = New System.Windows.Forms.TextBox
        Me.txtSchema = New System.Windows.Forms.TextBox
        Me.lblProcedureName = New System.Windows.Forms.Label
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtSQL = New ActiproSoftware.SyntaxEditor.SyntaxEditor
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlTopPanel.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 489)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(719, 43)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(489, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(230, 43)
        Me.Panel2.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(143, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(62, 10)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlTopPanel
        '
        Me.pnlTopPanel.BackColor = System.Drawing.Color.White
        Me.pnlTopPanel.Controls.Add(Me.Panel4)
        Me.pnlTopPanel.Controls.Add(Me.txtProcedureName)
        Me.pnlTopPanel.Controls.Add(Me.txtSchema)
        Me.pnlTopPanel.Controls.Add(Me.lblProcedureName)
        Me.pnlTopPanel.Controls.Add(Me.lblDatabase)
        Me.pnlTopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopPanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopPanel.Name = "pnlTopPanel"
        Me.pnlTopPanel.Size = New System.Drawing.Size(719, 100)
        Me.pnlTopPanel.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Control
        Me.Panel4.Controls.Add(Me.btnParameterInfo)
        Me.Panel4.Controls.Add(Me.btnGetSPDefinition)
        Me.Panel4.Controls.Add(Me.btnSave)
        Me.Panel4.Controls.Add(Me.btnOpen)
        Me.Panel4.Controls.Add(Me.btnCompile)
        Me.Panel4.Controls.Add(Me.btnPaste)
        Me.Panel4.Controls.Add(Me.btnCut)
        Me.Panel4.Controls.Add(Me.btnCopy)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 66)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(719, 34)
        Me.Panel4.TabIndex = 20
        '
        'btnParameterInfo
        '
        Me.btnParameterInfo.FlatAppearance.BorderSize = 0
        Me.btnParameterInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnParameterInfo.ImageIndex = 7
        Me.btnParameterInfo.ImageList = Me.ImageList1
        Me.btnParameterInfo.Location = New System.Drawing.Point(291, 4)
        Me.btnParameterInfo.Name = "btnParameterInfo"
        Me.btnParameterInfo.Size = New System.Drawing.Size(24, 24)
        Me.btnParameterInfo.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.btnParameterInfo, "Show parameter information")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Save.gif")
        Me.ImageList1.Images.SetKeyName(1, "Copy.gif")
        Me.ImageList1.Images.SetKeyName(2, "Cut.gif")
        Me.ImageList1.Images.SetKeyName(3, "Open.gif")
        Me.ImageList1.Images.SetKeyName(4, "Paste.gif")
        Me.ImageList1.Images.SetKeyName(5, "Compile.gif")
        Me.ImageList1.Images.SetKeyName(6, "getSPDefinition.gif")
        Me.ImageList1.Images.SetKeyName(7, "DisplayParameterInfo.gif")
        '
        'btnGetSPDefinition
        '
        Me.btnGetSPDefinition.FlatAppearance.BorderSize = 0
        Me.btnGetSPDefinition.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGetSPDefinition.ImageIndex = 6
        Me.btnGetSPDefinition.ImageList = Me.ImageList1
        Me.btnGetSPDefinition.Location = New System.Drawing.Point(261, 4)
        Me.btnGetSPDefinition.Name = "btnGetSPDefinition"
        Me.btnGetSPDefinition.Size = New System.Drawing.Size(24, 24)
        Me.btnGetSPDefinition.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.btnGetSPDefinition, "Get Procedure definition from the database")
        '
        'btnSave
        '
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ImageIndex = 0
        Me.btnSave.ImageList = Me.ImageList1
        Me.btnSave.Location = New System.Drawing.Point(47, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(24, 24)
        Me.btnSave.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.btnSave, "Save to a local file")
        '
        'btnOpen
        '
        Me.btnOpen.FlatAppearance.BorderSize = 0
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpen.ImageIndex = 3
        Me.btnOpen.ImageList = Me.ImageList1
        Me.btnOpen.Location = New System.Drawing.Point(17, 4)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(24, 24)
        Me.btnOpen.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.btnOpen, "Open from local file")
        '
        'btnCompile
        '
        Me.btnCompile.FlatAppearance.BorderSize = 0
        Me.btnCompile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCompile.ImageIndex = 5
        Me.btnCompile.ImageList = Me.ImageList1
        Me.btnCompile.Location = New System.Drawing.Point(210, 3)
        Me.btnCompile.Name = "btnCompile"
        Me.btnCompile.Size = New System.Drawing.Size(24, 24)
        Me.btnCompile.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.btnCompile, "Compile")
        '
        'btnPaste
        '
        Me.btnPaste.FlatAppearance.BorderSize = 0
        Me.btnPaste.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPaste.ImageIndex = 4
        Me.btnPaste.ImageList = Me.ImageList1
        Me.btnPaste.Location = New System.Drawing.Point(156, 4)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(24, 24)
        Me.btnPaste.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.btnPaste, "Paste")
        '
        'btnCut
        '
        Me.btnCut.FlatAppearance.BorderSize = 0
        Me.btnCut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCut.ImageIndex = 2
        Me.btnCut.ImageList = Me.ImageList1
        Me.btnCut.Location = New System.Drawing.Point(98, 4)
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Size = New System.Drawing.Size(24, 24)
        Me.btnCut.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.btnCut, "Cut")
        '
        'btnCopy
        '
        Me.btnCopy.FlatAppearance.BorderSize = 0
        Me.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopy.ImageIndex = 1
        Me.btnCopy.ImageList = Me.ImageList1
        Me.btnCopy.Location = New System.Drawing.Point(126, 4)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(24, 24)
        Me.btnCopy.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.btnCopy, "Copy")
        '
        'txtProcedureName
        '
        Me.txtProcedureName.Location = New System.Drawing.Point(110, 35)
        Me.txtProcedureName.Name = "txtProcedureName"
        Me.txtProcedureName.Size = New System.Drawing.Size(218, 20)
        Me.txtProcedureName.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.txtProcedureName, "Name of the Stored Procedure")
        '
        'txtSchema
        '
        Me.txtSchema.Location = New System.Drawing.Point(110, 14)
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.Size = New System.Drawing.Size(218, 20)
        Me.txtSchema.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.txtSchema, "Database where the Stored Procedure will be created")
        '
        'lblProcedureName
        '
        Me.lblProcedureName.AutoSize = True
        Me.lblProcedureName.Location = New System.Drawing.Point(14, 38)
        Me.lblProcedureName.Name = "lblProcedureName"
        Me.lblProcedureName.Size = New System.Drawing.Size(93, 13)
        Me.lblProcedureName.TabIndex = 17
        Me.lblProcedureName.Text = "Procedure Name: "
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(14, 17)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(56, 13)
        Me.lblDatabase.TabIndex = 16
        Me.lblDatabase.Text = "Database:"
        '
        'txtSQL
        '
        Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQL.Document = txtSQL_Document
        Me.txtSQL.Location = New System.Drawing.Point(0, 100)
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.Size = New System.Drawing.Size(719, 389)
        Me.txtSQL.TabIndex = 2
        '
        'SQLEditorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(719, 532)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.pnlTopPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SQLEditorDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ValtaTec Integration Studio"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlTopPanel.ResumeLayout(False)
        Me.pnlTopPanel.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlTopPanel As System.Windows.Forms.Panel
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnCut As System.Windows.Forms.Button
    Friend WithEvents btnPaste As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblProcedureName As System.Windows.Forms.Label
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents txtProcedureName As System.Windows.Forms.TextBox
    Friend WithEvents txtSchema As System.Windows.Forms.TextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnCompile As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnGetSPDefinition As System.Windows.Forms.Button
    Friend WithEvents btnParameterInfo As System.Windows.Forms.Button
    Friend WithEvents txtSQL As ActiproSoftware.SyntaxEditor.SyntaxEditor
End Class
End Namespace
