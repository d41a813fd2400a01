Namespace AldaZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VBCodeTemplateWizard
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VBCodeTemplateWizard))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Header1 = New VIS.Gui.Wizard.Header
        Me.cboColumns = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cboOperators = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkTime = New System.Windows.Forms.CheckBox
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.btnEllipse = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkTreatAsDateTime = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Column:"
        '
        'Header1
        '
        Me.Header1.BackColor = System.Drawing.SystemColors.Control
        Me.Header1.CausesValidation = False
        Me.Header1.Description = resources.GetString("Header1.Description")
        Me.Header1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Header1.ForeColor = System.Drawing.Color.Blue
        Me.Header1.Image = CType(resources.GetObject("Header1.Image"), System.Drawing.Image)
        Me.Header1.Location = New System.Drawing.Point(0, 0)
        Me.Header1.Name = "Header1"
        Me.Header1.Size = New System.Drawing.Size(634, 73)
        Me.Header1.TabIndex = 73
        Me.Header1.Title = "Code Wizard"
        '
        'cboColumns
        '
        Me.cboColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboColumns.FormattingEnabled = True
        Me.cboColumns.Location = New System.Drawing.Point(15, 99)
        Me.cboColumns.Name = "cboColumns"
        Me.cboColumns.Size = New System.Drawing.Size(262, 21)
        Me.cboColumns.TabIndex = 74
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(457, 156)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 75
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(547, 156)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 76
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cboOperators
        '
        Me.cboOperators.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboOperators.FormattingEnabled = True
        Me.cboOperators.Items.AddRange(New Object() {"=", ">", ">=", "<", "<=", "<>"})
        Me.cboOperators.Location = New System.Drawing.Point(283, 99)
        Me.cboOperators.Name = "cboOperators"
        Me.cboOperators.Size = New System.Drawing.Size(50, 21)
        Me.cboOperators.TabIndex = 77
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(282, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 78
        Me.Label2.Text = "Operator:"
        '
        'chkTime
        '
        Me.chkTime.AutoSize = True
        Me.chkTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTime.Location = New System.Drawing.Point(15, 156)
        Me.chkTime.Name = "chkTime"
        Me.chkTime.Size = New System.Drawing.Size(235, 18)
        Me.chkTime.TabIndex = 79
        Me.chkTime.Text = "Take the time portion of dates into account"
        Me.chkTime.UseVisualStyleBackColor = True
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(340, 99)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(245, 20)
        Me.txtValue.TabIndex = 80
        '
        'btnEllipse
        '
        Me.btnEllipse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEllipse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEllipse.Location = New System.Drawing.Point(589, 97)
        Me.btnEllipse.Name = "btnEllipse"
        Me.btnEllipse.Size = New System.Drawing.Size(31, 23)
        Me.btnEllipse.TabIndex = 81
        Me.btnEllipse.Text = " ... "
        Me.btnEllipse.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.btnEllipse, "Function Builder")
        Me.btnEllipse.UseVisualStyleBackColor = True
        '
        'chkTreatAsDateTime
        '
        Me.chkTreatAsDateTime.AutoSize = True
        Me.chkTreatAsDateTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTreatAsDateTime.Location = New System.Drawing.Point(15, 135)
        Me.chkTreatAsDateTime.Name = "chkTreatAsDateTime"
        Me.chkTreatAsDateTime.Size = New System.Drawing.Size(305, 18)
        Me.chkTreatAsDateTime.TabIndex = 82
        Me.chkTreatAsDateTime.Text = "Even though this column is a String, treat it as a DateTime"
        Me.chkTreatAsDateTime.UseVisualStyleBackColor = True
        '
        'VBCodeTemplateWizard
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(634, 196)
        Me.Controls.Add(Me.chkTreatAsDateTime)
        Me.Controls.Add(Me.btnEllipse)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.chkTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboOperators)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cboColumns)
        Me.Controls.Add(Me.Header1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VBCodeTemplateWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Code Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Header1 As VIS.Gui.Wizard.Header
    Friend WithEvents cboColumns As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboOperators As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkTime As System.Windows.Forms.CheckBox
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents btnEllipse As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkTreatAsDateTime As System.Windows.Forms.CheckBox
End Class
End Namespace
