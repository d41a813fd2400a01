Partial Class CRJoin
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ug As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnJoin As System.Windows.Forms.Label
    Friend WithEvents lblFooter As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CRJoin))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblHeader = New System.Windows.Forms.Label
        Me.ug = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlTools = New System.Windows.Forms.Panel
        Me.lblFooter = New System.Windows.Forms.Label
        Me.btnClear = New System.Windows.Forms.Label
        Me.btnJoin = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.ug, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblHeader)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(192, 24)
        Me.Panel1.TabIndex = 0
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.Gray
        Me.lblHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeader.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.White
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(192, 24)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ug
        '
        Me.ug.AllowDrop = True
        Appearance35.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance35.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Me.ug.DisplayLayout.Appearance = Appearance35
        Me.ug.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset
        Me.ug.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.ug.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Vertical
        Me.ug.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.ug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ug.Location = New System.Drawing.Point(0, 24)
        Me.ug.Name = "ug"
        Me.ug.Size = New System.Drawing.Size(192, 120)
        Me.ug.TabIndex = 1
        '
        'pnlTools
        '
        Me.pnlTools.BackColor = System.Drawing.Color.Gray
        Me.pnlTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTools.Controls.Add(Me.lblFooter)
        Me.pnlTools.Controls.Add(Me.btnClear)
        Me.pnlTools.Controls.Add(Me.btnJoin)
        Me.pnlTools.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTools.Location = New System.Drawing.Point(0, 144)
        Me.pnlTools.Name = "pnlTools"
        Me.pnlTools.Size = New System.Drawing.Size(192, 24)
        Me.pnlTools.TabIndex = 2
        '
        'lblFooter
        '
        Me.lblFooter.BackColor = System.Drawing.Color.Gray
        Me.lblFooter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFooter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblFooter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFooter.ForeColor = System.Drawing.Color.White
        Me.lblFooter.Location = New System.Drawing.Point(0, 0)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(142, 22)
        Me.lblFooter.TabIndex = 3
        Me.lblFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.SystemColors.Control
        Me.btnClear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(142, 0)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(24, 22)
        Me.btnClear.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnClear, "Clear all code...")
        '
        'btnJoin
        '
        Me.btnJoin.BackColor = System.Drawing.SystemColors.Control
        Me.btnJoin.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnJoin.Image = CType(resources.GetObject("btnJoin.Image"), System.Drawing.Image)
        Me.btnJoin.Location = New System.Drawing.Point(166, 0)
        Me.btnJoin.Name = "btnJoin"
        Me.btnJoin.Size = New System.Drawing.Size(24, 22)
        Me.btnJoin.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnJoin, "Joins")
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'CRJoin
        '
        Me.Controls.Add(Me.ug)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTools)
        Me.Name = "CRJoin"
        Me.Size = New System.Drawing.Size(192, 168)
        Me.Panel1.ResumeLayout(False)
        CType(Me.ug, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
