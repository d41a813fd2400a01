Namespace AldaZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateCompareBuilder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DateCompareBuilder))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtNumber = New System.Windows.Forms.TextBox
        Me.cboPlusMinus = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboIncrement = New System.Windows.Forms.ComboBox
        Me.chkTime = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(259, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 78
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(169, 55)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 77
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtNumber
        '
        Me.txtNumber.Location = New System.Drawing.Point(208, 19)
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.Size = New System.Drawing.Size(42, 20)
        Me.txtNumber.TabIndex = 84
        Me.txtNumber.Text = "1"
        Me.txtNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboPlusMinus
        '
        Me.cboPlusMinus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboPlusMinus.FormattingEnabled = True
        Me.cboPlusMinus.Items.AddRange(New Object() {"Plus", "Minus"})
        Me.cboPlusMinus.Location = New System.Drawing.Point(123, 19)
        Me.cboPlusMinus.Name = "cboPlusMinus"
        Me.cboPlusMinus.Size = New System.Drawing.Size(76, 21)
        Me.cboPlusMinus.TabIndex = 83
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 16)
        Me.Label1.TabIndex = 81
        Me.Label1.Text = "System DateTime"
        '
        'cboIncrement
        '
        Me.cboIncrement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIncrement.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboIncrement.FormattingEnabled = True
        Me.cboIncrement.Items.AddRange(New Object() {"Days", "Months", "Years", "Hours", "Minutes", "Seconds"})
        Me.cboIncrement.Location = New System.Drawing.Point(257, 19)
        Me.cboIncrement.Name = "cboIncrement"
        Me.cboIncrement.Size = New System.Drawing.Size(76, 21)
        Me.cboIncrement.TabIndex = 85
        '
        'chkTime
        '
        Me.chkTime.AutoSize = True
        Me.chkTime.Checked = True
        Me.chkTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTime.Location = New System.Drawing.Point(12, 55)
        Me.chkTime.Name = "chkTime"
        Me.chkTime.Size = New System.Drawing.Size(97, 18)
        Me.chkTime.TabIndex = 86
        Me.chkTime.Text = "Strip out Time"
        Me.chkTime.UseVisualStyleBackColor = True
        '
        'DateCompareBuilder
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(350, 91)
        Me.Controls.Add(Me.chkTime)
        Me.Controls.Add(Me.cboIncrement)
        Me.Controls.Add(Me.txtNumber)
        Me.Controls.Add(Me.cboPlusMinus)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateCompareBuilder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Date Builder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents cboPlusMinus As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboIncrement As System.Windows.Forms.ComboBox
    Friend WithEvents chkTime As System.Windows.Forms.CheckBox
End Class
End Namespace
