Partial Class CodeWindow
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents pnlHelp As System.Windows.Forms.Panel
    Friend WithEvents lblHeaderHelp As System.Windows.Forms.Label
    Friend WithEvents lblDescriptiveHelp As System.Windows.Forms.Label
    Friend WithEvents lblFunctionHeader As System.Windows.Forms.Label
    Friend WithEvents lblFunctionFooter As System.Windows.Forms.Label
    Friend WithEvents TreeFields As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents editor As VISEditor.VISEditorControl
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents chkExpression As System.Windows.Forms.CheckBox
    Friend WithEvents btnCodeStore As System.Windows.Forms.Button
    Friend WithEvents btnFormatCode As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.lblHeaderHelp = New System.Windows.Forms.Label
        Me.lblDescriptiveHelp = New System.Windows.Forms.Label
        Me.lblFunctionHeader = New System.Windows.Forms.Label
        Me.lblFunctionFooter = New System.Windows.Forms.Label
        Me.TreeFields = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.editor = New VISEditor.VISEditorControl
        Me.pnlFooter = New System.Windows.Forms.Panel
        Me.chkExpression = New System.Windows.Forms.CheckBox
        Me.btnCodeStore = New System.Windows.Forms.Button
        Me.btnFormatCode = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlHelp.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHelp
        '
        Me.pnlHelp.BackColor = System.Drawing.Color.White
        Me.pnlHelp.Controls.Add(Me.lblDescriptiveHelp)
        Me.pnlHelp.Controls.Add(Me.lblHeaderHelp)
        Me.pnlHelp.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHelp.Location = New System.Drawing.Point(0, 0)
        Me.pnlHelp.Name = "pnlHelp"
        Me.pnlHelp.Size = New System.Drawing.Size(640, 52)
        Me.pnlHelp.TabIndex = 0
        '
        'lblHeaderHelp
        '
        Me.lblHeaderHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblHeaderHelp.Location = New System.Drawing.Point(8, 6)
        Me.lblHeaderHelp.Name = "lblHeaderHelp"
        Me.lblHeaderHelp.Size = New System.Drawing.Size(620, 18)
        Me.lblHeaderHelp.TabIndex = 0
        '
        'lblDescriptiveHelp
        '
        Me.lblDescriptiveHelp.Location = New System.Drawing.Point(24, 26)
        Me.lblDescriptiveHelp.Name = "lblDescriptiveHelp"
        Me.lblDescriptiveHelp.Size = New System.Drawing.Size(604, 22)
        Me.lblDescriptiveHelp.TabIndex = 1
        '
        'lblFunctionHeader
        '
        Me.lblFunctionHeader.BackColor = System.Drawing.SystemColors.Control
        Me.lblFunctionHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFunctionHeader.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.lblFunctionHeader.ForeColor = System.Drawing.Color.Blue
        Me.lblFunctionHeader.Location = New System.Drawing.Point(0, 52)
        Me.lblFunctionHeader.Name = "lblFunctionHeader"
        Me.lblFunctionHeader.Size = New System.Drawing.Size(640, 20)
        Me.lblFunctionHeader.TabIndex = 1
        Me.lblFunctionHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFunctionFooter
        '
        Me.lblFunctionFooter.BackColor = System.Drawing.SystemColors.Control
        Me.lblFunctionFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblFunctionFooter.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.lblFunctionFooter.ForeColor = System.Drawing.Color.Blue
        Me.lblFunctionFooter.Location = New System.Drawing.Point(0, 384)
        Me.lblFunctionFooter.Name = "lblFunctionFooter"
        Me.lblFunctionFooter.Size = New System.Drawing.Size(640, 20)
        Me.lblFunctionFooter.TabIndex = 4
        Me.lblFunctionFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeFields
        '
        Me.TreeFields.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeFields.Location = New System.Drawing.Point(0, 72)
        Me.TreeFields.Name = "TreeFields"
        Me.TreeFields.Size = New System.Drawing.Size(160, 312)
        Me.TreeFields.TabIndex = 2
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(160, 72)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 312)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'editor
        '
        Me.editor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.editor.Location = New System.Drawing.Point(163, 72)
        Me.editor.Name = "editor"
        Me.editor.Size = New System.Drawing.Size(477, 312)
        Me.editor.TabIndex = 3
        '
        'pnlFooter
        '
        Me.pnlFooter.Controls.Add(Me.chkExpression)
        Me.pnlFooter.Controls.Add(Me.btnCodeStore)
        Me.pnlFooter.Controls.Add(Me.btnFormatCode)
        Me.pnlFooter.Controls.Add(Me.btnOK)
        Me.pnlFooter.Controls.Add(Me.btnCancel)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 404)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(640, 40)
        Me.pnlFooter.TabIndex = 6
        '
        'chkExpression
        '
        Me.chkExpression.Location = New System.Drawing.Point(8, 10)
        Me.chkExpression.Name = "chkExpression"
        Me.chkExpression.Size = New System.Drawing.Size(150, 20)
        Me.chkExpression.TabIndex = 0
        Me.chkExpression.Text = "Output as expression"
        '
        'btnCodeStore
        '
        Me.btnCodeStore.Location = New System.Drawing.Point(190, 8)
        Me.btnCodeStore.Name = "btnCodeStore"
        Me.btnCodeStore.Size = New System.Drawing.Size(90, 24)
        Me.btnCodeStore.TabIndex = 1
        Me.btnCodeStore.Text = "Code Store..."
        '
        'btnFormatCode
        '
        Me.btnFormatCode.Location = New System.Drawing.Point(290, 8)
        Me.btnFormatCode.Name = "btnFormatCode"
        Me.btnFormatCode.Size = New System.Drawing.Size(90, 24)
        Me.btnFormatCode.TabIndex = 2
        Me.btnFormatCode.Text = "Format Code"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(468, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(554, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'CodeWindow
        '
        Me.AcceptButton = Nothing
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(640, 444)
        Me.Controls.Add(Me.editor)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeFields)
        Me.Controls.Add(Me.lblFunctionFooter)
        Me.Controls.Add(Me.lblFunctionHeader)
        Me.Controls.Add(Me.pnlHelp)
        Me.Controls.Add(Me.pnlFooter)
        Me.MinimizeBox = False
        Me.Name = "CodeWindow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Code Window"
        Me.pnlHelp.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
