Namespace AldaZo
Partial Class ForTestingOutput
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
    Friend WithEvents Code As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Code = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Code
        '
        Me.Code.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Code.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Code.Multiline = True
        Me.Code.Name = "Code"
        Me.Code.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Code.Size = New System.Drawing.Size(840, 557)
        Me.Code.TabIndex = 0
        Me.Code.Text = ""
        Me.Code.WordWrap = False
        '
        'ForTestingOutput
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(840, 557)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Code})
        Me.Name = "ForTestingOutput"
        Me.Text = "ForTestingOutput"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
