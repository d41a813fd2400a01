<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBFavorites
    Inherits System.Windows.Forms.UserControl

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
        Me.lstFavorites = New System.Windows.Forms.ListBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstFavorites
        '
        Me.lstFavorites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFavorites.IntegralHeight = False
        Me.lstFavorites.Location = New System.Drawing.Point(0, 0)
        Me.lstFavorites.Name = "lstFavorites"
        Me.lstFavorites.Size = New System.Drawing.Size(150, 127)
        Me.lstFavorites.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(0, 127)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(150, 23)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Add current"
        '
        'DBFavorites
        '
        Me.Controls.Add(Me.lstFavorites)
        Me.Controls.Add(Me.btnAdd)
        Me.Name = "DBFavorites"
        Me.Size = New System.Drawing.Size(150, 150)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstFavorites As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button

End Class
