Namespace AldaZo
Partial Class CacheWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents optExpress As System.Windows.Forms.RadioButton
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents lblWhereClause As System.Windows.Forms.Label
    Friend WithEvents txtWhereClause As System.Windows.Forms.TextBox
    Friend WithEvents lblUseCacheCode As System.Windows.Forms.Label
    Friend WithEvents txtUseCacheCode As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEnabled = New System.Windows.Forms.CheckBox
        Me.optExpress = New System.Windows.Forms.RadioButton
        Me.optCustom = New System.Windows.Forms.RadioButton
        Me.lblWhereClause = New System.Windows.Forms.Label
        Me.txtWhereClause = New System.Windows.Forms.TextBox
        Me.lblUseCacheCode = New System.Windows.Forms.Label
        Me.txtUseCacheCode = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkEnabled
        '
        Me.chkEnabled.Location = New System.Drawing.Point(8, 8)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(400, 20)
        Me.chkEnabled.TabIndex = 0
        Me.chkEnabled.Text = "Cache the database keys into memory (Update Or Insert New only)"
        '
        'optExpress
        '
        Me.optExpress.Location = New System.Drawing.Point(24, 32)
        Me.optExpress.Name = "optExpress"
        Me.optExpress.Size = New System.Drawing.Size(380, 20)
        Me.optExpress.TabIndex = 1
        Me.optExpress.Text = "Express: read all keys of the table"
        '
        'optCustom
        '
        Me.optCustom.Location = New System.Drawing.Point(24, 52)
        Me.optCustom.Name = "optCustom"
        Me.optCustom.Size = New System.Drawing.Size(380, 20)
        Me.optCustom.TabIndex = 2
        Me.optCustom.Text = "Custom: limit the keys and decide at run time"
        '
        'lblWhereClause
        '
        Me.lblWhereClause.Location = New System.Drawing.Point(8, 80)
        Me.lblWhereClause.Name = "lblWhereClause"
        Me.lblWhereClause.Size = New System.Drawing.Size(400, 16)
        Me.lblWhereClause.TabIndex = 7
        Me.lblWhereClause.Text = "WHERE clause for reading the keys"
        '
        'txtWhereClause
        '
        Me.txtWhereClause.AcceptsReturn = True
        Me.txtWhereClause.Location = New System.Drawing.Point(8, 98)
        Me.txtWhereClause.Multiline = True
        Me.txtWhereClause.Name = "txtWhereClause"
        Me.txtWhereClause.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtWhereClause.Size = New System.Drawing.Size(456, 64)
        Me.txtWhereClause.TabIndex = 3
        Me.txtWhereClause.WordWrap = False
        '
        'lblUseCacheCode
        '
        Me.lblUseCacheCode.Location = New System.Drawing.Point(8, 170)
        Me.lblUseCacheCode.Name = "lblUseCacheCode"
        Me.lblUseCacheCode.Size = New System.Drawing.Size(456, 16)
        Me.lblUseCacheCode.TabIndex = 8
        Me.lblUseCacheCode.Text = "Code that returns True when the cache is to be used"
        '
        'txtUseCacheCode
        '
        Me.txtUseCacheCode.AcceptsReturn = True
        Me.txtUseCacheCode.AcceptsTab = True
        Me.txtUseCacheCode.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.txtUseCacheCode.Location = New System.Drawing.Point(8, 188)
        Me.txtUseCacheCode.Multiline = True
        Me.txtUseCacheCode.Name = "txtUseCacheCode"
        Me.txtUseCacheCode.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtUseCacheCode.Size = New System.Drawing.Size(456, 112)
        Me.txtUseCacheCode.TabIndex = 4
        Me.txtUseCacheCode.WordWrap = False
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(304, 312)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(389, 312)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'CacheWizard
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(474, 346)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtUseCacheCode)
        Me.Controls.Add(Me.lblUseCacheCode)
        Me.Controls.Add(Me.txtWhereClause)
        Me.Controls.Add(Me.lblWhereClause)
        Me.Controls.Add(Me.optCustom)
        Me.Controls.Add(Me.optExpress)
        Me.Controls.Add(Me.chkEnabled)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CacheWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cache Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
