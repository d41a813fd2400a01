Namespace AldaZo
Partial Class MappingForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If dotNetProjectResolver IsNot Nothing Then
                dotNetProjectResolver.Dispose()

                ' Explicitly removing the project from the cache is
                ' not required since the project resolver's Dispose() method disposes
                ' all projects currently in the cache.  However, is is often a good
                ' idea to periodically explicitly prune the cache since a resolver may
                ' contain a large number of projects in its cache that are candidates 
                ' for garbage collection
                dotNetProjectResolver.PruneCache()
            End If

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If language IsNot Nothing Then
                language.Dispose()
                language = Nothing
            End If
            If CSharpSyntaxLanguage1 IsNot Nothing Then
                CSharpSyntaxLanguage1.Dispose()
                CSharpSyntaxLanguage1 = Nothing
            End If

        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents editor As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents CSharpSyntaxLanguage1 As ActiproSoftware.SyntaxEditor.Addons.CSharp.CSharpSyntaxLanguage
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents pnlInputs As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlOutputs As System.Windows.Forms.Panel
    Friend WithEvents lblInputs As System.Windows.Forms.Label
    Friend WithEvents lblOutputs As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents MapperImages As System.Windows.Forms.ImageList
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnCreateTableWizard As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnAutoMapping As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MappingForm))
        Dim Document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Me.pnlFooter = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnCreateTableWizard = New System.Windows.Forms.Button
        Me.pnlInputs = New System.Windows.Forms.Panel
        Me.lblInputs = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlOutputs = New System.Windows.Forms.Panel
        Me.lblOutputs = New System.Windows.Forms.Label
        Me.MapperImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnAutoMapping = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.editor = New ActiproSoftware.SyntaxEditor.SyntaxEditor
        Me.CSharpSyntaxLanguage1 = New ActiproSoftware.SyntaxEditor.Addons.CSharp.CSharpSyntaxLanguage(Me.components)
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlFooter.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlInputs.SuspendLayout()
        Me.pnlOutputs.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFooter
        '
        Me.pnlFooter.Controls.Add(Me.Panel4)
        Me.pnlFooter.Controls.Add(Me.Panel2)
        Me.pnlFooter.Controls.Add(Me.Panel1)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 530)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(792, 32)
        Me.pnlFooter.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(172, 32)
        Me.Panel4.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(584, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(104, 32)
        Me.Panel2.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(24, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(688, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(104, 32)
        Me.Panel1.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(12, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnCreateTableWizard
        '
        Me.btnCreateTableWizard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCreateTableWizard.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCreateTableWizard.Location = New System.Drawing.Point(200, 44)
        Me.btnCreateTableWizard.Name = "btnCreateTableWizard"
        Me.btnCreateTableWizard.Size = New System.Drawing.Size(120, 23)
        Me.btnCreateTableWizard.TabIndex = 0
        Me.btnCreateTableWizard.Text = "Create Table Wizard"
        Me.ToolTip1.SetToolTip(Me.btnCreateTableWizard, "Create table wizard for output data objects")
        '
        'pnlInputs
        '
        Me.pnlInputs.AutoScroll = True
        Me.pnlInputs.BackColor = System.Drawing.Color.White
        Me.pnlInputs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlInputs.Controls.Add(Me.lblInputs)
        Me.pnlInputs.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlInputs.Location = New System.Drawing.Point(0, 80)
        Me.pnlInputs.Name = "pnlInputs"
        Me.pnlInputs.Size = New System.Drawing.Size(200, 450)
        Me.pnlInputs.TabIndex = 2
        '
        'lblInputs
        '
        Me.lblInputs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInputs.Location = New System.Drawing.Point(0, 0)
        Me.lblInputs.Name = "lblInputs"
        Me.lblInputs.Size = New System.Drawing.Size(196, 24)
        Me.lblInputs.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 80)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 450)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'pnlOutputs
        '
        Me.pnlOutputs.AutoScroll = True
        Me.pnlOutputs.BackColor = System.Drawing.Color.White
        Me.pnlOutputs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOutputs.Controls.Add(Me.lblOutputs)
        Me.pnlOutputs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOutputs.Location = New System.Drawing.Point(206, 80)
        Me.pnlOutputs.Name = "pnlOutputs"
        Me.pnlOutputs.Size = New System.Drawing.Size(586, 339)
        Me.pnlOutputs.TabIndex = 6
        '
        'lblOutputs
        '
        Me.lblOutputs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblOutputs.Location = New System.Drawing.Point(0, 0)
        Me.lblOutputs.Name = "lblOutputs"
        Me.lblOutputs.Size = New System.Drawing.Size(582, 24)
        Me.lblOutputs.TabIndex = 1
        '
        'MapperImages
        '
        Me.MapperImages.ImageStream = CType(resources.GetObject("MapperImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MapperImages.TransparentColor = System.Drawing.Color.Transparent
        Me.MapperImages.Images.SetKeyName(0, "")
        Me.MapperImages.Images.SetKeyName(1, "")
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.btnAutoMapping)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.btnHelp)
        Me.Panel3.Controls.Add(Me.btnCreateTableWizard)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(792, 80)
        Me.Panel3.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 76)
        Me.Label3.TabIndex = 6
        '
        'btnAutoMapping
        '
        Me.btnAutoMapping.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAutoMapping.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAutoMapping.Location = New System.Drawing.Point(68, 44)
        Me.btnAutoMapping.Name = "btnAutoMapping"
        Me.btnAutoMapping.Size = New System.Drawing.Size(120, 23)
        Me.btnAutoMapping.TabIndex = 5
        Me.btnAutoMapping.Text = "Automatic mapping"
        Me.ToolTip1.SetToolTip(Me.btnAutoMapping, "Automatically map input columns to output column by name or position")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(64, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(496, 32)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Drag and Drop input columns to the appropriate output columns.  Click the code bu" & _
            "tton in each of the output column cells to add or modify the output code.  Click" & _
            " Help for additional information >>"
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(753, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 76)
        Me.btnHelp.TabIndex = 3
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'editor
        '
        Me.editor.Dock = System.Windows.Forms.DockStyle.Bottom
        Document1.ReadOnly = True
        Me.editor.Document = Document1
        Me.editor.Location = New System.Drawing.Point(206, 425)
        Me.editor.Name = "editor"
        Me.editor.Size = New System.Drawing.Size(586, 105)
        Me.editor.TabIndex = 12
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(206, 419)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(586, 6)
        Me.Splitter2.TabIndex = 13
        Me.Splitter2.TabStop = False
        '
        'MappingForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(792, 562)
        Me.Controls.Add(Me.pnlOutputs)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.editor)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlInputs)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.pnlFooter)
        Me.HelpProvider1.SetHelpKeyword(Me, "Mapping.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MappingForm"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlFooter.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlInputs.ResumeLayout(False)
        Me.pnlOutputs.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
