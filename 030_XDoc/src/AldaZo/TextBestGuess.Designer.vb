Namespace AldaZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextBestGuess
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
        Me.lblFile = New System.Windows.Forms.Label
        Me.rdoComma = New System.Windows.Forms.RadioButton
        Me.rdoTab = New System.Windows.Forms.RadioButton
        Me.rdoSpace = New System.Windows.Forms.RadioButton
        Me.rdoOther = New System.Windows.Forms.RadioButton
        Me.txtOther = New System.Windows.Forms.TextBox
        Me.chkFirstRowColumnHeaders = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLines = New System.Windows.Forms.TextBox
        Me.btnGuess = New System.Windows.Forms.Button
        Me.lstColumns = New System.Windows.Forms.ListBox
        Me.grdSample = New System.Windows.Forms.DataGridView
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(8, 8)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(584, 16)
        Me.lblFile.Text = ""
        '
        'rdoComma
        '
        Me.rdoComma.Location = New System.Drawing.Point(8, 30)
        Me.rdoComma.Name = "rdoComma"
        Me.rdoComma.Size = New System.Drawing.Size(64, 18)
        Me.rdoComma.TabIndex = 0
        Me.rdoComma.Text = "Comma"
        '
        'rdoTab
        '
        Me.rdoTab.Location = New System.Drawing.Point(76, 30)
        Me.rdoTab.Name = "rdoTab"
        Me.rdoTab.Size = New System.Drawing.Size(52, 18)
        Me.rdoTab.TabIndex = 1
        Me.rdoTab.Text = "Tab"
        '
        'rdoSpace
        '
        Me.rdoSpace.Location = New System.Drawing.Point(132, 30)
        Me.rdoSpace.Name = "rdoSpace"
        Me.rdoSpace.Size = New System.Drawing.Size(60, 18)
        Me.rdoSpace.TabIndex = 2
        Me.rdoSpace.Text = "Space"
        '
        'rdoOther
        '
        Me.rdoOther.Location = New System.Drawing.Point(196, 30)
        Me.rdoOther.Name = "rdoOther"
        Me.rdoOther.Size = New System.Drawing.Size(56, 18)
        Me.rdoOther.TabIndex = 3
        Me.rdoOther.Text = "Other"
        '
        'txtOther
        '
        Me.txtOther.Location = New System.Drawing.Point(254, 29)
        Me.txtOther.Name = "txtOther"
        Me.txtOther.Size = New System.Drawing.Size(40, 20)
        Me.txtOther.TabIndex = 4
        '
        'chkFirstRowColumnHeaders
        '
        Me.chkFirstRowColumnHeaders.Location = New System.Drawing.Point(304, 30)
        Me.chkFirstRowColumnHeaders.Name = "chkFirstRowColumnHeaders"
        Me.chkFirstRowColumnHeaders.Size = New System.Drawing.Size(170, 18)
        Me.chkFirstRowColumnHeaders.TabIndex = 5
        Me.chkFirstRowColumnHeaders.Text = "First row has column names"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 16)
        Me.Label1.Text = "Sample lines:"
        '
        'txtLines
        '
        Me.txtLines.Location = New System.Drawing.Point(92, 54)
        Me.txtLines.Name = "txtLines"
        Me.txtLines.Size = New System.Drawing.Size(60, 20)
        Me.txtLines.TabIndex = 6
        '
        'btnGuess
        '
        Me.btnGuess.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGuess.Location = New System.Drawing.Point(480, 28)
        Me.btnGuess.Name = "btnGuess"
        Me.btnGuess.Size = New System.Drawing.Size(112, 23)
        Me.btnGuess.TabIndex = 7
        Me.btnGuess.Text = "Guess"
        '
        'lstColumns
        '
        Me.lstColumns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstColumns.IntegralHeight = False
        Me.lstColumns.Location = New System.Drawing.Point(8, 82)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(180, 280)
        Me.lstColumns.TabIndex = 8
        '
        'grdSample
        '
        Me.grdSample.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSample.AllowUserToAddRows = False
        Me.grdSample.ReadOnly = True
        Me.grdSample.Location = New System.Drawing.Point(196, 82)
        Me.grdSample.Name = "grdSample"
        Me.grdSample.Size = New System.Drawing.Size(396, 280)
        Me.grdSample.TabIndex = 9
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(436, 370)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(517, 370)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'TextBestGuess
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.rdoComma)
        Me.Controls.Add(Me.rdoTab)
        Me.Controls.Add(Me.rdoSpace)
        Me.Controls.Add(Me.rdoOther)
        Me.Controls.Add(Me.txtOther)
        Me.Controls.Add(Me.chkFirstRowColumnHeaders)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtLines)
        Me.Controls.Add(Me.btnGuess)
        Me.Controls.Add(Me.lstColumns)
        Me.Controls.Add(Me.grdSample)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextBestGuess"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Text File Best Guess"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents rdoComma As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTab As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSpace As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOther As System.Windows.Forms.RadioButton
    Friend WithEvents txtOther As System.Windows.Forms.TextBox
    Friend WithEvents chkFirstRowColumnHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLines As System.Windows.Forms.TextBox
    Friend WithEvents btnGuess As System.Windows.Forms.Button
    Friend WithEvents lstColumns As System.Windows.Forms.ListBox
    Friend WithEvents grdSample As System.Windows.Forms.DataGridView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
