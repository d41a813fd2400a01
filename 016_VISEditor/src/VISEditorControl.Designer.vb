Partial Class VISEditorControl
    Inherits VIS.CodingWindow.TextEditorControl

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VISEditorControl))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        '
        'textAreaPanel
        '
        Me.textAreaPanel.Name = "textAreaPanel"
        Me.textAreaPanel.Size = New System.Drawing.Size(288, 256)
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'VISEditorControl
        '
        Me.Name = "VISEditorControl"
        Me.Size = New System.Drawing.Size(288, 256)

    End Sub

End Class
