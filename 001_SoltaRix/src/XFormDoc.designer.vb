Partial Class XFormDoc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbLargeIcons As System.Windows.Forms.ImageList
    Friend WithEvents tbButtons As System.Windows.Forms.ImageList
    Friend WithEvents tbSmallIcons As System.Windows.Forms.ImageList
    Friend WithEvents _XFormDocUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _XFormDocUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _XFormDocUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _XFormDocUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _XFormDocAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents dm As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents WindowDockingArea3 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(XFormDoc))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("2f676d63-08ac-4d36-b753-f21560b7f5f4"), New System.Guid("68fc4878-5921-4bad-98f0-a85144bb484c"), 0, New System.Guid("ca194e48-2615-4cd1-88f1-9ce146010f73"), 0)
        Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight, New System.Guid("ca194e48-2615-4cd1-88f1-9ce146010f73"))
        Dim DockAreaPane2 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("68fc4878-5921-4bad-98f0-a85144bb484c"))
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.tbLargeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.tbSmallIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.tbButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.dm = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._XFormDocUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._XFormDocUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._XFormDocUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._XFormDocUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._XFormDocAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl()
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.WindowDockingArea3 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        CType(Me.dm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockableWindow1.SuspendLayout()
        Me.WindowDockingArea3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.BackColor = System.Drawing.SystemColors.Control
        Me.PropertyGrid1.CommandsVisibleIfAvailable = True
        Me.PropertyGrid1.HelpVisible = False
        Me.PropertyGrid1.LargeButtons = False
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 19)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(285, 394)
        Me.PropertyGrid1.TabIndex = 5
        Me.PropertyGrid1.Text = "PropertyGrid"
        Me.PropertyGrid1.ToolbarVisible = False
        Me.PropertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window
        Me.PropertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'tbLargeIcons
        '
        Me.tbLargeIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.tbLargeIcons.ImageSize = New System.Drawing.Size(48, 48)
        Me.tbLargeIcons.ImageStream = CType(resources.GetObject("tbLargeIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbLargeIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbSmallIcons
        '
        Me.tbSmallIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.tbSmallIcons.ImageSize = New System.Drawing.Size(30, 30)
        Me.tbSmallIcons.ImageStream = CType(resources.GetObject("tbSmallIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbSmallIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbButtons
        '
        Me.tbButtons.ImageSize = New System.Drawing.Size(25, 25)
        Me.tbButtons.ImageStream = CType(resources.GetObject("tbButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbButtons.TransparentColor = System.Drawing.Color.Transparent
        '
        'dm
        '
        Me.dm.CaptionStyle = Infragistics.Win.UltraWinDock.CaptionStyle.Small
        DockAreaPane1.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane1.FloatingLocation = New System.Drawing.Point(324, 275)
        DockAreaPane1.Size = New System.Drawing.Size(381, 454)
        DockAreaPane2.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane2.Closed = True
        DockAreaPane2.FloatingLocation = New System.Drawing.Point(427, 176)
        DockableControlPane1.Closed = True
        DockableControlPane1.Control = Me.PropertyGrid1
        DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(152, 100, 236, 176)
        DockableControlPane1.Settings.AllowMinimize = Infragistics.Win.DefaultableBoolean.[True]
        DockableControlPane1.Settings.CanDisplayAsMdiChild = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane1.Size = New System.Drawing.Size(285, 413)
        DockableControlPane1.Text = "Properties"
        DockAreaPane2.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1})
        DockAreaPane2.Size = New System.Drawing.Size(285, 430)
        Me.dm.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane1, DockAreaPane2})
        Me.dm.HostControl = Me
        '
        '_XFormDocUnpinnedTabAreaLeft
        '
        Me._XFormDocUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._XFormDocUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._XFormDocUnpinnedTabAreaLeft.Location = New System.Drawing.Point(0, 0)
        Me._XFormDocUnpinnedTabAreaLeft.Name = "_XFormDocUnpinnedTabAreaLeft"
        Me._XFormDocUnpinnedTabAreaLeft.Owner = Me.dm
        Me._XFormDocUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 454)
        Me._XFormDocUnpinnedTabAreaLeft.TabIndex = 0
        '
        '_XFormDocUnpinnedTabAreaRight
        '
        Me._XFormDocUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._XFormDocUnpinnedTabAreaRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._XFormDocUnpinnedTabAreaRight.Location = New System.Drawing.Point(704, 0)
        Me._XFormDocUnpinnedTabAreaRight.Name = "_XFormDocUnpinnedTabAreaRight"
        Me._XFormDocUnpinnedTabAreaRight.Owner = Me.dm
        Me._XFormDocUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 454)
        Me._XFormDocUnpinnedTabAreaRight.TabIndex = 1
        '
        '_XFormDocUnpinnedTabAreaTop
        '
        Me._XFormDocUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._XFormDocUnpinnedTabAreaTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._XFormDocUnpinnedTabAreaTop.Location = New System.Drawing.Point(0, 0)
        Me._XFormDocUnpinnedTabAreaTop.Name = "_XFormDocUnpinnedTabAreaTop"
        Me._XFormDocUnpinnedTabAreaTop.Owner = Me.dm
        Me._XFormDocUnpinnedTabAreaTop.Size = New System.Drawing.Size(704, 0)
        Me._XFormDocUnpinnedTabAreaTop.TabIndex = 2
        '
        '_XFormDocUnpinnedTabAreaBottom
        '
        Me._XFormDocUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._XFormDocUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._XFormDocUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 454)
        Me._XFormDocUnpinnedTabAreaBottom.Name = "_XFormDocUnpinnedTabAreaBottom"
        Me._XFormDocUnpinnedTabAreaBottom.Owner = Me.dm
        Me._XFormDocUnpinnedTabAreaBottom.Size = New System.Drawing.Size(704, 0)
        Me._XFormDocUnpinnedTabAreaBottom.TabIndex = 3
        '
        '_XFormDocAutoHideControl
        '
        Me._XFormDocAutoHideControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._XFormDocAutoHideControl.Location = New System.Drawing.Point(0, 0)
        Me._XFormDocAutoHideControl.Name = "_XFormDocAutoHideControl"
        Me._XFormDocAutoHideControl.Owner = Me.dm
        Me._XFormDocAutoHideControl.TabIndex = 4
        '
        'DockableWindow1
        '
        Me.DockableWindow1.Controls.Add(Me.PropertyGrid1)
        Me.DockableWindow1.Location = New System.Drawing.Point(-10000, 17)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Owner = Me.dm
        Me.DockableWindow1.Size = New System.Drawing.Size(285, 413)
        Me.DockableWindow1.TabIndex = 0
        '
        'WindowDockingArea3
        '
        Me.WindowDockingArea3.Controls.Add(Me.DockableWindow1)
        Me.WindowDockingArea3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea3.Location = New System.Drawing.Point(4, 4)
        Me.WindowDockingArea3.Name = "WindowDockingArea3"
        Me.WindowDockingArea3.Owner = Me.dm
        Me.WindowDockingArea3.Size = New System.Drawing.Size(285, 430)
        Me.WindowDockingArea3.TabIndex = 7
        '
        'WindowDockingArea1
        '
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Right
        Me.WindowDockingArea1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea1.Location = New System.Drawing.Point(403, 0)
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.dm
        Me.WindowDockingArea1.Size = New System.Drawing.Size(386, 454)
        Me.WindowDockingArea1.TabIndex = 0
        '
        'XFormDoc
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(704, 454)
        Me.Controls.Add(Me._XFormDocAutoHideControl)
        Me.Controls.Add(Me.WindowDockingArea1)
        Me.Controls.Add(Me._XFormDocUnpinnedTabAreaTop)
        Me.Controls.Add(Me._XFormDocUnpinnedTabAreaBottom)
        Me.Controls.Add(Me._XFormDocUnpinnedTabAreaLeft)
        Me.Controls.Add(Me._XFormDocUnpinnedTabAreaRight)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "XFormDoc"
        Me.ShowInTaskbar = False
        Me.Text = "XFormDoc"
        CType(Me.dm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockableWindow1.ResumeLayout(False)
        Me.WindowDockingArea3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
