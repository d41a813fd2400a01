Partial Class DMLSql
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            dotNetProjectResolver.Dispose()
            dotNetProjectResolver.PruneCache()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSQL As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents CopyAllWithParameterReplacementsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnGenerateCreateTable As System.Windows.Forms.Button
    Friend WithEvents chkDropTable As System.Windows.Forms.CheckBox
    Friend WithEvents cboDbTypesList As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents imageList As System.Windows.Forms.ImageList
    Private WithEvents toolBar As System.Windows.Forms.ToolBar
    Private WithEvents fileOpenButton As System.Windows.Forms.ToolBarButton
    Private WithEvents fileSaveButton As System.Windows.Forms.ToolBarButton
    Private WithEvents separator1 As System.Windows.Forms.ToolBarButton
    Private WithEvents filePrintButton As System.Windows.Forms.ToolBarButton
    Private WithEvents filePrintPreviewButton As System.Windows.Forms.ToolBarButton
    Private WithEvents separator2 As System.Windows.Forms.ToolBarButton
    Private WithEvents editCutButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editCopyButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editPasteButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editDeleteButton As System.Windows.Forms.ToolBarButton
    Private WithEvents separator3 As System.Windows.Forms.ToolBarButton
    Private WithEvents editUndoButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editRedoButton As System.Windows.Forms.ToolBarButton
    Private WithEvents separator4 As System.Windows.Forms.ToolBarButton
    Private WithEvents searchFindReplaceButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editOutdentButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editIndentButton As System.Windows.Forms.ToolBarButton
    Private WithEvents separator6 As System.Windows.Forms.ToolBarButton
    Private WithEvents editCommentSelectionButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editUncommentSelectionButton As System.Windows.Forms.ToolBarButton
    Private WithEvents separator7 As System.Windows.Forms.ToolBarButton
    Private WithEvents editToggleBookmarkButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editPreviousBookmarkButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editNextBookmarkButton As System.Windows.Forms.ToolBarButton
    Private WithEvents editClearBookmarksButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertParameterSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IndentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutdentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DMLSql))
        Dim document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblHeader = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.btnGenerateCreateTable = New System.Windows.Forms.Button
        Me.chkDropTable = New System.Windows.Forms.CheckBox
        Me.cboDbTypesList = New System.Windows.Forms.ComboBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.txtSQL = New ActiproSoftware.SyntaxEditor.SyntaxEditor
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.InsertParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertParameterSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.CommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UncommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.IndentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OutdentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.toolBar = New System.Windows.Forms.ToolBar
        Me.fileOpenButton = New System.Windows.Forms.ToolBarButton
        Me.fileSaveButton = New System.Windows.Forms.ToolBarButton
        Me.separator1 = New System.Windows.Forms.ToolBarButton
        Me.filePrintButton = New System.Windows.Forms.ToolBarButton
        Me.filePrintPreviewButton = New System.Windows.Forms.ToolBarButton
        Me.separator2 = New System.Windows.Forms.ToolBarButton
        Me.editCutButton = New System.Windows.Forms.ToolBarButton
        Me.editCopyButton = New System.Windows.Forms.ToolBarButton
        Me.editPasteButton = New System.Windows.Forms.ToolBarButton
        Me.editDeleteButton = New System.Windows.Forms.ToolBarButton
        Me.separator3 = New System.Windows.Forms.ToolBarButton
        Me.editUndoButton = New System.Windows.Forms.ToolBarButton
        Me.editRedoButton = New System.Windows.Forms.ToolBarButton
        Me.separator4 = New System.Windows.Forms.ToolBarButton
        Me.searchFindReplaceButton = New System.Windows.Forms.ToolBarButton
        Me.editOutdentButton = New System.Windows.Forms.ToolBarButton
        Me.editIndentButton = New System.Windows.Forms.ToolBarButton
        Me.separator6 = New System.Windows.Forms.ToolBarButton
        Me.editCommentSelectionButton = New System.Windows.Forms.ToolBarButton
        Me.editUncommentSelectionButton = New System.Windows.Forms.ToolBarButton
        Me.separator7 = New System.Windows.Forms.ToolBarButton
        Me.editToggleBookmarkButton = New System.Windows.Forms.ToolBarButton
        Me.editPreviousBookmarkButton = New System.Windows.Forms.ToolBarButton
        Me.editNextBookmarkButton = New System.Windows.Forms.ToolBarButton
        Me.editClearBookmarksButton = New System.Windows.Forms.ToolBarButton
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CopyAllWithParameterReplacementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(4, 56)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 28)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblHeader)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(904, 48)
        Me.Panel1.TabIndex = 9
        '
        'lblHeader
        '
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeader.ForeColor = System.Drawing.Color.Black
        Me.lblHeader.Location = New System.Drawing.Point(68, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(797, 44)
        Me.lblHeader.TabIndex = 13
        Me.lblHeader.Text = "DML SQL Statement to be run with this data object.  (insert, update, delete...)"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(865, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 44)
        Me.btnHelp.TabIndex = 14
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
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(108, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 28)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'btnGenerateCreateTable
        '
        Me.btnGenerateCreateTable.Location = New System.Drawing.Point(16, 20)
        Me.btnGenerateCreateTable.Name = "btnGenerateCreateTable"
        Me.btnGenerateCreateTable.Size = New System.Drawing.Size(196, 28)
        Me.btnGenerateCreateTable.TabIndex = 11
        Me.btnGenerateCreateTable.Text = "Generate Create Table Statement"
        '
        'chkDropTable
        '
        Me.chkDropTable.Location = New System.Drawing.Point(16, 60)
        Me.chkDropTable.Name = "chkDropTable"
        Me.chkDropTable.Size = New System.Drawing.Size(204, 24)
        Me.chkDropTable.TabIndex = 12
        Me.chkDropTable.Text = "Attempt to DROP TABLE first"
        '
        'cboDbTypesList
        '
        Me.cboDbTypesList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDbTypesList.Location = New System.Drawing.Point(232, 60)
        Me.cboDbTypesList.Name = "cboDbTypesList"
        Me.cboDbTypesList.Size = New System.Drawing.Size(121, 21)
        Me.cboDbTypesList.Sorted = True
        Me.cboDbTypesList.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.cboDbTypesList)
        Me.Panel2.Controls.Add(Me.chkDropTable)
        Me.Panel2.Controls.Add(Me.btnGenerateCreateTable)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 468)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(904, 100)
        Me.Panel2.TabIndex = 14
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Controls.Add(Me.btnOK)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(696, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(208, 100)
        Me.Panel3.TabIndex = 14
        '
        'txtSQL
        '
        Me.txtSQL.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQL.Document = document1
        Me.txtSQL.Location = New System.Drawing.Point(0, 76)
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.Size = New System.Drawing.Size(904, 392)
        Me.txtSQL.TabIndex = 15
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.CopyAllWithParameterReplacementsToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripMenuItem1, Me.InsertParameterToolStripMenuItem, Me.InsertParameterSeparator, Me.CommentToolStripMenuItem, Me.UncommentToolStripMenuItem, Me.ToolStripMenuItem3, Me.IndentToolStripMenuItem, Me.OutdentToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(240, 242)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = CType(resources.GetObject("CutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = CType(resources.GetObject("PasteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(236, 6)
        '
        'InsertParameterToolStripMenuItem
        '
        Me.InsertParameterToolStripMenuItem.Image = CType(resources.GetObject("InsertParameterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InsertParameterToolStripMenuItem.Name = "InsertParameterToolStripMenuItem"
        Me.InsertParameterToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.InsertParameterToolStripMenuItem.Text = "Insert Parameter"
        '
        'InsertParameterSeparator
        '
        Me.InsertParameterSeparator.Name = "InsertParameterSeparator"
        Me.InsertParameterSeparator.Size = New System.Drawing.Size(236, 6)
        '
        'CommentToolStripMenuItem
        '
        Me.CommentToolStripMenuItem.Image = CType(resources.GetObject("CommentToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CommentToolStripMenuItem.Name = "CommentToolStripMenuItem"
        Me.CommentToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.CommentToolStripMenuItem.Text = "Comment"
        '
        'UncommentToolStripMenuItem
        '
        Me.UncommentToolStripMenuItem.Image = CType(resources.GetObject("UncommentToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UncommentToolStripMenuItem.Name = "UncommentToolStripMenuItem"
        Me.UncommentToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.UncommentToolStripMenuItem.Text = "Uncomment"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(236, 6)
        '
        'IndentToolStripMenuItem
        '
        Me.IndentToolStripMenuItem.Image = CType(resources.GetObject("IndentToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IndentToolStripMenuItem.Name = "IndentToolStripMenuItem"
        Me.IndentToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.IndentToolStripMenuItem.Text = "Indent"
        '
        'OutdentToolStripMenuItem
        '
        Me.OutdentToolStripMenuItem.Image = CType(resources.GetObject("OutdentToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OutdentToolStripMenuItem.Name = "OutdentToolStripMenuItem"
        Me.OutdentToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.OutdentToolStripMenuItem.Text = "Outdent"
        '
        'imageList
        '
        Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList.Images.SetKeyName(0, "")
        Me.imageList.Images.SetKeyName(1, "")
        Me.imageList.Images.SetKeyName(2, "")
        Me.imageList.Images.SetKeyName(3, "")
        Me.imageList.Images.SetKeyName(4, "")
        Me.imageList.Images.SetKeyName(5, "")
        Me.imageList.Images.SetKeyName(6, "")
        Me.imageList.Images.SetKeyName(7, "")
        Me.imageList.Images.SetKeyName(8, "")
        Me.imageList.Images.SetKeyName(9, "")
        Me.imageList.Images.SetKeyName(10, "")
        Me.imageList.Images.SetKeyName(11, "")
        Me.imageList.Images.SetKeyName(12, "")
        Me.imageList.Images.SetKeyName(13, "")
        Me.imageList.Images.SetKeyName(14, "")
        Me.imageList.Images.SetKeyName(15, "")
        Me.imageList.Images.SetKeyName(16, "")
        Me.imageList.Images.SetKeyName(17, "")
        Me.imageList.Images.SetKeyName(18, "")
        Me.imageList.Images.SetKeyName(19, "")
        Me.imageList.Images.SetKeyName(20, "")
        Me.imageList.Images.SetKeyName(21, "")
        Me.imageList.Images.SetKeyName(22, "")
        Me.imageList.Images.SetKeyName(23, "")
        Me.imageList.Images.SetKeyName(24, "")
        Me.imageList.Images.SetKeyName(25, "")
        Me.imageList.Images.SetKeyName(26, "")
        Me.imageList.Images.SetKeyName(27, "")
        Me.imageList.Images.SetKeyName(28, "")
        Me.imageList.Images.SetKeyName(29, "")
        Me.imageList.Images.SetKeyName(30, "")
        '
        'toolBar
        '
        Me.toolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.fileOpenButton, Me.fileSaveButton, Me.separator1, Me.filePrintButton, Me.filePrintPreviewButton, Me.separator2, Me.editCutButton, Me.editCopyButton, Me.editPasteButton, Me.editDeleteButton, Me.separator3, Me.editUndoButton, Me.editRedoButton, Me.separator4, Me.searchFindReplaceButton, Me.editOutdentButton, Me.editIndentButton, Me.separator6, Me.editCommentSelectionButton, Me.editUncommentSelectionButton, Me.separator7, Me.editToggleBookmarkButton, Me.editPreviousBookmarkButton, Me.editNextBookmarkButton, Me.editClearBookmarksButton})
        Me.toolBar.DropDownArrows = True
        Me.toolBar.ImageList = Me.imageList
        Me.toolBar.Location = New System.Drawing.Point(0, 48)
        Me.toolBar.Name = "toolBar"
        Me.toolBar.ShowToolTips = True
        Me.toolBar.Size = New System.Drawing.Size(904, 28)
        Me.toolBar.TabIndex = 21
        '
        'fileOpenButton
        '
        Me.fileOpenButton.ImageIndex = 1
        Me.fileOpenButton.Name = "fileOpenButton"
        Me.fileOpenButton.Tag = "FileOpen"
        Me.fileOpenButton.ToolTipText = "Open Document"
        '
        'fileSaveButton
        '
        Me.fileSaveButton.ImageIndex = 2
        Me.fileSaveButton.Name = "fileSaveButton"
        Me.fileSaveButton.Tag = "FileSave"
        Me.fileSaveButton.ToolTipText = "Save Document"
        '
        'separator1
        '
        Me.separator1.Name = "separator1"
        Me.separator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'filePrintButton
        '
        Me.filePrintButton.ImageIndex = 3
        Me.filePrintButton.Name = "filePrintButton"
        Me.filePrintButton.Tag = "FilePrint"
        Me.filePrintButton.ToolTipText = "Print"
        '
        'filePrintPreviewButton
        '
        Me.filePrintPreviewButton.ImageIndex = 4
        Me.filePrintPreviewButton.Name = "filePrintPreviewButton"
        Me.filePrintPreviewButton.Tag = "FilePrintPreview"
        Me.filePrintPreviewButton.ToolTipText = "Print Preview"
        '
        'separator2
        '
        Me.separator2.Name = "separator2"
        Me.separator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editCutButton
        '
        Me.editCutButton.ImageIndex = 5
        Me.editCutButton.Name = "editCutButton"
        Me.editCutButton.Tag = "EditCut"
        Me.editCutButton.ToolTipText = "Cut"
        '
        'editCopyButton
        '
        Me.editCopyButton.ImageIndex = 6
        Me.editCopyButton.Name = "editCopyButton"
        Me.editCopyButton.Tag = "EditCopy"
        Me.editCopyButton.ToolTipText = "Copy"
        '
        'editPasteButton
        '
        Me.editPasteButton.ImageIndex = 7
        Me.editPasteButton.Name = "editPasteButton"
        Me.editPasteButton.Tag = "EditPaste"
        Me.editPasteButton.ToolTipText = "Paste"
        '
        'editDeleteButton
        '
        Me.editDeleteButton.ImageIndex = 8
        Me.editDeleteButton.Name = "editDeleteButton"
        Me.editDeleteButton.Tag = "EditDelete"
        Me.editDeleteButton.ToolTipText = "Delete"
        '
        'separator3
        '
        Me.separator3.Name = "separator3"
        Me.separator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editUndoButton
        '
        Me.editUndoButton.Enabled = False
        Me.editUndoButton.ImageIndex = 9
        Me.editUndoButton.Name = "editUndoButton"
        Me.editUndoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.editUndoButton.Tag = "EditUndo"
        Me.editUndoButton.ToolTipText = "Undo"
        '
        'editRedoButton
        '
        Me.editRedoButton.Enabled = False
        Me.editRedoButton.ImageIndex = 10
        Me.editRedoButton.Name = "editRedoButton"
        Me.editRedoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.editRedoButton.Tag = "EditRedo"
        Me.editRedoButton.ToolTipText = "Redo"
        '
        'separator4
        '
        Me.separator4.Name = "separator4"
        Me.separator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'searchFindReplaceButton
        '
        Me.searchFindReplaceButton.ImageIndex = 11
        Me.searchFindReplaceButton.Name = "searchFindReplaceButton"
        Me.searchFindReplaceButton.Tag = "SearchFindReplace"
        Me.searchFindReplaceButton.ToolTipText = "Find/Replace"
        '
        'editOutdentButton
        '
        Me.editOutdentButton.ImageIndex = 13
        Me.editOutdentButton.Name = "editOutdentButton"
        Me.editOutdentButton.Tag = "EditOutdent"
        Me.editOutdentButton.ToolTipText = "Outdent"
        '
        'editIndentButton
        '
        Me.editIndentButton.ImageIndex = 14
        Me.editIndentButton.Name = "editIndentButton"
        Me.editIndentButton.Tag = "EditIndent"
        Me.editIndentButton.ToolTipText = "Indent"
        '
        'separator6
        '
        Me.separator6.Name = "separator6"
        Me.separator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editCommentSelectionButton
        '
        Me.editCommentSelectionButton.ImageIndex = 15
        Me.editCommentSelectionButton.Name = "editCommentSelectionButton"
        Me.editCommentSelectionButton.Tag = "EditCommentSelection"
        Me.editCommentSelectionButton.ToolTipText = "Comment Selection"
        '
        'editUncommentSelectionButton
        '
        Me.editUncommentSelectionButton.ImageIndex = 16
        Me.editUncommentSelectionButton.Name = "editUncommentSelectionButton"
        Me.editUncommentSelectionButton.Tag = "EditUncommentSelection"
        Me.editUncommentSelectionButton.ToolTipText = "Uncomment Selection"
        '
        'separator7
        '
        Me.separator7.Name = "separator7"
        Me.separator7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editToggleBookmarkButton
        '
        Me.editToggleBookmarkButton.ImageIndex = 17
        Me.editToggleBookmarkButton.Name = "editToggleBookmarkButton"
        Me.editToggleBookmarkButton.Tag = "EditToggleBookmark"
        Me.editToggleBookmarkButton.ToolTipText = "Toggle Bookmark"
        '
        'editPreviousBookmarkButton
        '
        Me.editPreviousBookmarkButton.ImageIndex = 19
        Me.editPreviousBookmarkButton.Name = "editPreviousBookmarkButton"
        Me.editPreviousBookmarkButton.Tag = "EditPreviousBookmark"
        Me.editPreviousBookmarkButton.ToolTipText = "Previous Bookmark"
        '
        'editNextBookmarkButton
        '
        Me.editNextBookmarkButton.ImageIndex = 20
        Me.editNextBookmarkButton.Name = "editNextBookmarkButton"
        Me.editNextBookmarkButton.Tag = "EditNextBookmark"
        Me.editNextBookmarkButton.ToolTipText = "Next Bookmark"
        '
        'editClearBookmarksButton
        '
        Me.editClearBookmarksButton.ImageIndex = 21
        Me.editClearBookmarksButton.Name = "editClearBookmarksButton"
        Me.editClearBookmarksButton.Tag = "EditClearBookmarks"
        Me.editClearBookmarksButton.ToolTipText = "Clear Bookmarks"
        '
        'CopyAllWithParameterReplacementsToolStripMenuItem
        '
        Me.CopyAllWithParameterReplacementsToolStripMenuItem.Name = "CopyAllWithParameterReplacementsToolStripMenuItem"
        Me.CopyAllWithParameterReplacementsToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.CopyAllWithParameterReplacementsToolStripMenuItem.Text = "Copy All with Parameter Values"
        '
        'DMLSql
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(904, 568)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.toolBar)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "HOWTOPrePostDML.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DMLSql"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Window"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
