Namespace Global.CRJoin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindReplaceForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFind = New System.Windows.Forms.TextBox
        Me.txtReplace = New System.Windows.Forms.TextBox
        Me.chkMatchCase = New System.Windows.Forms.CheckBox
        Me.chkWholeWord = New System.Windows.Forms.CheckBox
        Me.chkSearchUp = New System.Windows.Forms.CheckBox
        Me.btnFindNext = New System.Windows.Forms.Button
        Me.btnReplace = New System.Windows.Forms.Button
        Me.btnReplaceAll = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 16)
        Me.Label1.Text = "Find what:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 16)
        Me.Label2.Text = "Replace with:"
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(96, 8)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(224, 20)
        Me.txtFind.TabIndex = 0
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(96, 36)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(224, 20)
        Me.txtReplace.TabIndex = 1
        '
        'chkMatchCase
        '
        Me.chkMatchCase.Location = New System.Drawing.Point(96, 64)
        Me.chkMatchCase.Name = "chkMatchCase"
        Me.chkMatchCase.Size = New System.Drawing.Size(232, 18)
        Me.chkMatchCase.TabIndex = 2
        Me.chkMatchCase.Text = "Match case"
        '
        'chkWholeWord
        '
        Me.chkWholeWord.Location = New System.Drawing.Point(96, 84)
        Me.chkWholeWord.Name = "chkWholeWord"
        Me.chkWholeWord.Size = New System.Drawing.Size(232, 18)
        Me.chkWholeWord.TabIndex = 3
        Me.chkWholeWord.Text = "Match whole word"
        '
        'chkSearchUp
        '
        Me.chkSearchUp.Location = New System.Drawing.Point(96, 104)
        Me.chkSearchUp.Name = "chkSearchUp"
        Me.chkSearchUp.Size = New System.Drawing.Size(232, 18)
        Me.chkSearchUp.TabIndex = 4
        Me.chkSearchUp.Text = "Search up"
        '
        'btnFindNext
        '
        Me.btnFindNext.Location = New System.Drawing.Point(332, 8)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(88, 23)
        Me.btnFindNext.TabIndex = 5
        Me.btnFindNext.Text = "Find Next"
        '
        'btnReplace
        '
        Me.btnReplace.Location = New System.Drawing.Point(332, 36)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(88, 23)
        Me.btnReplace.TabIndex = 6
        Me.btnReplace.Text = "Replace"
        '
        'btnReplaceAll
        '
        Me.btnReplaceAll.Location = New System.Drawing.Point(332, 64)
        Me.btnReplaceAll.Name = "btnReplaceAll"
        Me.btnReplaceAll.Size = New System.Drawing.Size(88, 23)
        Me.btnReplaceAll.TabIndex = 7
        Me.btnReplaceAll.Text = "Replace All"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(332, 100)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 23)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        '
        'FindReplaceForm
        '
        Me.AcceptButton = Me.btnFindNext
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(430, 134)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.txtReplace)
        Me.Controls.Add(Me.chkMatchCase)
        Me.Controls.Add(Me.chkWholeWord)
        Me.Controls.Add(Me.chkSearchUp)
        Me.Controls.Add(Me.btnFindNext)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.btnReplaceAll)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FindReplaceForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find and Replace"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents chkMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkWholeWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearchUp As System.Windows.Forms.CheckBox
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnReplaceAll As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
