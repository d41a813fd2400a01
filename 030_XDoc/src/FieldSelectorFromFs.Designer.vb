Partial Class FieldSelectorFromFs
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
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnRemoveOne As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddOne As System.Windows.Forms.Button
    Friend WithEvents sList As System.Windows.Forms.ListBox
    Friend WithEvents aList As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMetadata As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldSelectorFromFs))
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
    Me.btnMoveDown = New System.Windows.Forms.Button
    Me.btnMoveUp = New System.Windows.Forms.Button
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label5 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.btnCancel = New System.Windows.Forms.Button
    Me.btnOK = New System.Windows.Forms.Button
    Me.btnRemoveOne = New System.Windows.Forms.Button
    Me.btnRemoveAll = New System.Windows.Forms.Button
    Me.btnAddAll = New System.Windows.Forms.Button
    Me.btnAddOne = New System.Windows.Forms.Button
    Me.sList = New System.Windows.Forms.ListBox
    Me.aList = New System.Windows.Forms.ListBox
    Me.lblMetadata = New System.Windows.Forms.Label
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'HelpProvider1
    '
    Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
    '
    'btnMoveDown
    '
    Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
    Me.btnMoveDown.Location = New System.Drawing.Point(472, 172)
    Me.btnMoveDown.Name = "btnMoveDown"
    Me.btnMoveDown.Size = New System.Drawing.Size(28, 36)
    Me.btnMoveDown.TabIndex = 25
    '
    'btnMoveUp
    '
    Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
    Me.btnMoveUp.Location = New System.Drawing.Point(472, 120)
    Me.btnMoveUp.Name = "btnMoveUp"
    Me.btnMoveUp.Size = New System.Drawing.Size(28, 36)
    Me.btnMoveUp.TabIndex = 24
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.Color.White
    Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Panel1.Controls.Add(Me.Label3)
    Me.Panel1.Controls.Add(Me.Label5)
    Me.Panel1.Controls.Add(Me.Label4)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(512, 48)
    Me.Panel1.TabIndex = 23
    '
    'Label3
    '
    Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
    Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
    Me.Label3.Location = New System.Drawing.Point(0, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(56, 44)
    Me.Label3.TabIndex = 3
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.ForeColor = System.Drawing.Color.Black
    Me.Label5.Location = New System.Drawing.Point(72, 24)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(201, 13)
    Me.Label5.TabIndex = 2
    Me.Label5.Text = "Select the fields you would like to include"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.ForeColor = System.Drawing.Color.Black
    Me.Label4.Location = New System.Drawing.Point(72, 6)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(91, 13)
    Me.Label4.TabIndex = 1
    Me.Label4.Text = "Field Selection"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(268, 65)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(94, 13)
    Me.Label2.TabIndex = 22
    Me.Label2.Text = "Selected Fields"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(12, 65)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(96, 13)
    Me.Label1.TabIndex = 21
    Me.Label1.Text = "Available Fields"
    '
    'btnCancel
    '
    Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnCancel.Location = New System.Drawing.Point(408, 412)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(92, 28)
    Me.btnCancel.TabIndex = 20
    Me.btnCancel.Text = "Cancel"
    '
    'btnOK
    '
    Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnOK.Location = New System.Drawing.Point(308, 412)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(92, 28)
    Me.btnOK.TabIndex = 19
    Me.btnOK.Text = "OK"
    '
    'btnRemoveOne
    '
    Me.btnRemoveOne.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnRemoveOne.Location = New System.Drawing.Point(216, 272)
    Me.btnRemoveOne.Name = "btnRemoveOne"
    Me.btnRemoveOne.Size = New System.Drawing.Size(40, 24)
    Me.btnRemoveOne.TabIndex = 18
    Me.btnRemoveOne.Text = "<"
    '
    'btnRemoveAll
    '
    Me.btnRemoveAll.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnRemoveAll.Location = New System.Drawing.Point(216, 236)
    Me.btnRemoveAll.Name = "btnRemoveAll"
    Me.btnRemoveAll.Size = New System.Drawing.Size(40, 24)
    Me.btnRemoveAll.TabIndex = 17
    Me.btnRemoveAll.Text = "<<"
    '
    'btnAddAll
    '
    Me.btnAddAll.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnAddAll.Location = New System.Drawing.Point(216, 152)
    Me.btnAddAll.Name = "btnAddAll"
    Me.btnAddAll.Size = New System.Drawing.Size(40, 24)
    Me.btnAddAll.TabIndex = 16
    Me.btnAddAll.Text = ">>"
    '
    'btnAddOne
    '
    Me.btnAddOne.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnAddOne.Location = New System.Drawing.Point(216, 116)
    Me.btnAddOne.Name = "btnAddOne"
    Me.btnAddOne.Size = New System.Drawing.Size(40, 24)
    Me.btnAddOne.TabIndex = 15
    Me.btnAddOne.Text = ">"
    '
    'sList
    '
    Me.sList.Location = New System.Drawing.Point(268, 84)
    Me.sList.Name = "sList"
    Me.sList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
    Me.sList.Size = New System.Drawing.Size(192, 316)
    Me.sList.TabIndex = 14
    '
    'aList
    '
    Me.aList.Location = New System.Drawing.Point(12, 84)
    Me.aList.Name = "aList"
    Me.aList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
    Me.aList.Size = New System.Drawing.Size(192, 316)
    Me.aList.TabIndex = 13
    '
    'lblMetadata
    '
    Me.lblMetadata.Location = New System.Drawing.Point(12, 408)
    Me.lblMetadata.Name = "lblMetadata"
    Me.lblMetadata.Size = New System.Drawing.Size(290, 35)
    Me.lblMetadata.TabIndex = 26
    Me.lblMetadata.Text = "{}"
    '
    'FieldSelectorFromFs
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(512, 452)
    Me.Controls.Add(Me.lblMetadata)
    Me.Controls.Add(Me.btnMoveUp)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.btnRemoveOne)
    Me.Controls.Add(Me.btnRemoveAll)
    Me.Controls.Add(Me.btnAddAll)
    Me.Controls.Add(Me.btnAddOne)
    Me.Controls.Add(Me.sList)
    Me.Controls.Add(Me.aList)
    Me.Controls.Add(Me.btnMoveDown)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "FieldSelectorFromFs"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Field Selector"
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
