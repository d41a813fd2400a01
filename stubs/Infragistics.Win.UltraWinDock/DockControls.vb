' Stand-in (not the vendor's code): the controls that Infragistics.Win.UltraWinDock puts on the
' host form, written from the calls the project makes. A WindowDockingArea is the strip docked to a
' side (its inner edge can be dragged to resize it); a DockableWindow shows one pane: a caption with
' the pane's text and a close button above the pane's control, and a right-click menu on the
' caption to dock the pane's area to another side or float it. The unpinned-tab areas and the
' auto-hide control take no room: panes are never unpinned here.
Imports System.Drawing.Drawing2D

Namespace Infragistics.Win.UltraWinDock

    Public Class WindowDockingArea
        Inherits Panel

        Friend Const SplitterSize As Integer = 4

        Private m_Owner As UltraDockManager
        Private m_Area As DockAreaPane
        Private m_Dragging As Boolean
        Private m_DragStart As Point
        Private m_StartSize As Size

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property Owner() As UltraDockManager
            Get
                Return m_Owner
            End Get
            Set(ByVal value As UltraDockManager)
                m_Owner = value
                If value IsNot Nothing Then value.RegisterDockingArea(Me)
            End Set
        End Property

        Friend Property Area() As DockAreaPane
            Get
                Return m_Area
            End Get
            Set(ByVal value As DockAreaPane)
                m_Area = value
            End Set
        End Property

        ' Room for the splitter on the side that faces the rest of the host.
        Protected Overrides Sub OnDockChanged(ByVal e As EventArgs)
            MyBase.OnDockChanged(e)
            Select Case Dock
                Case DockStyle.Left : Padding = New Padding(0, 0, SplitterSize, 0)
                Case DockStyle.Right : Padding = New Padding(SplitterSize, 0, 0, 0)
                Case DockStyle.Top : Padding = New Padding(0, 0, 0, SplitterSize)
                Case DockStyle.Bottom : Padding = New Padding(0, SplitterSize, 0, 0)
                Case Else : Padding = New Padding(0)
            End Select
        End Sub

        Private Function OnSplitter(ByVal p As Point) As Boolean
            Select Case Dock
                Case DockStyle.Left : Return p.X >= Width - SplitterSize
                Case DockStyle.Right : Return p.X < SplitterSize
                Case DockStyle.Top : Return p.Y >= Height - SplitterSize
                Case DockStyle.Bottom : Return p.Y < SplitterSize
            End Select
            Return False
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left AndAlso OnSplitter(e.Location) Then
                m_Dragging = True
                m_DragStart = Control.MousePosition
                m_StartSize = Size
                Capture = True
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_Dragging Then
                Dim p As Point = Control.MousePosition
                Dim dx As Integer = p.X - m_DragStart.X
                Dim dy As Integer = p.Y - m_DragStart.Y
                Select Case Dock
                    Case DockStyle.Left : Width = Math.Max(SplitterSize + 20, m_StartSize.Width + dx)
                    Case DockStyle.Right : Width = Math.Max(SplitterSize + 20, m_StartSize.Width - dx)
                    Case DockStyle.Top : Height = Math.Max(SplitterSize + 20, m_StartSize.Height + dy)
                    Case DockStyle.Bottom : Height = Math.Max(SplitterSize + 20, m_StartSize.Height - dy)
                End Select
            ElseIf OnSplitter(e.Location) Then
                Cursor = If(Dock = DockStyle.Left OrElse Dock = DockStyle.Right, Cursors.VSplit, Cursors.HSplit)
            Else
                Cursor = Cursors.Default
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not m_Dragging Then Return
            m_Dragging = False
            Capture = False
            If m_Area IsNot Nothing Then
                If Dock = DockStyle.Left OrElse Dock = DockStyle.Right Then
                    m_Area.Size = New Size(Width - SplitterSize, m_Area.Size.Height)
                Else
                    m_Area.Size = New Size(m_Area.Size.Width, Height - SplitterSize)
                End If
            End If
        End Sub

    End Class

    Public Class DockableWindow
        Inherits Panel

        Private Const CaptionHeight As Integer = 18

        Private m_Owner As UltraDockManager
        Private m_Pane As DockableControlPane
        Private ReadOnly m_Menu As New ContextMenuStrip()

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
            Padding = New Padding(0, CaptionHeight + 1, 0, 0)
            AddMenuItem("Dock Left", DockedLocation.DockedLeft)
            AddMenuItem("Dock Right", DockedLocation.DockedRight)
            AddMenuItem("Dock Top", DockedLocation.DockedTop)
            AddMenuItem("Dock Bottom", DockedLocation.DockedBottom)
            AddMenuItem("Floating", DockedLocation.Floating)
            m_Menu.Items.Add(New ToolStripSeparator())
            Dim closeItem As New ToolStripMenuItem("Close")
            AddHandler closeItem.Click, Sub(s As Object, e As EventArgs) ClosePane()
            m_Menu.Items.Add(closeItem)
            AddHandler m_Menu.Opening, AddressOf MenuOpening
        End Sub

        Private Sub AddMenuItem(ByVal text As String, ByVal location As DockedLocation)
            Dim mi As New ToolStripMenuItem(text)
            mi.Tag = location
            AddHandler mi.Click, AddressOf DockItemClick
            m_Menu.Items.Add(mi)
        End Sub

        Public Property Owner() As UltraDockManager
            Get
                Return m_Owner
            End Get
            Set(ByVal value As UltraDockManager)
                m_Owner = value
            End Set
        End Property

        Friend Property Pane() As DockableControlPane
            Get
                Return m_Pane
            End Get
            Set(ByVal value As DockableControlPane)
                m_Pane = value
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property CaptionRect() As Rectangle
            Get
                Return New Rectangle(0, 0, Width, CaptionHeight)
            End Get
        End Property

        Private ReadOnly Property CloseRect() As Rectangle
            Get
                Return New Rectangle(Width - CaptionHeight, 1, CaptionHeight - 2, CaptionHeight - 2)
            End Get
        End Property

        Private ReadOnly Property CanClose() As Boolean
            Get
                Return m_Pane Is Nothing OrElse m_Pane.Settings.AllowClose <> Infragistics.Win.DefaultableBoolean.False
            End Get
        End Property

        Private Function CaptionAppearance() As Infragistics.Win.Appearance
            If m_Pane IsNot Nothing AndAlso m_Pane.Settings.HasApp("ActiveCaption") Then Return m_Pane.Settings.ActiveCaptionAppearance
            If m_Owner IsNot Nothing AndAlso m_Owner.DefaultPaneSettings.HasApp("ActiveCaption") Then Return m_Owner.DefaultPaneSettings.ActiveCaptionAppearance
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As Rectangle = CaptionRect
            Dim app As Infragistics.Win.Appearance = CaptionAppearance()
            Dim c1 As Color = If(app IsNot Nothing AndAlso Not app.BackColor.IsEmpty, app.BackColor, SystemColors.ActiveCaption)
            Dim c2 As Color = If(app IsNot Nothing AndAlso Not app.BackColor2.IsEmpty, app.BackColor2, c1)
            Using b As New LinearGradientBrush(New Rectangle(r.X, r.Y, Math.Max(1, r.Width), Math.Max(1, r.Height)), c1, c2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(b, r)
            End Using
            Dim text As String = If(m_Pane IsNot Nothing, m_Pane.Text, Text)
            Dim textRect As Rectangle = New Rectangle(r.X + 3, r.Y, r.Width - 6 - If(CanClose, CaptionHeight, 0), r.Height)
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
            If app IsNot Nothing AndAlso app.TextHAlign = Infragistics.Win.HAlign.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
            Dim fore As Color = If(app IsNot Nothing AndAlso Not app.ForeColor.IsEmpty, app.ForeColor, SystemColors.ControlText)
            TextRenderer.DrawText(e.Graphics, text, Font, textRect, fore, flags)
            If CanClose Then
                Dim cr As Rectangle = CloseRect
                Using p As New Pen(fore, 1.5F)
                    e.Graphics.DrawLine(p, cr.Left + 4, cr.Top + 4, cr.Right - 4, cr.Bottom - 4)
                    e.Graphics.DrawLine(p, cr.Right - 4, cr.Top + 4, cr.Left + 4, cr.Bottom - 4)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not CaptionRect.Contains(e.Location) Then Return
            If e.Button = MouseButtons.Left AndAlso CanClose AndAlso CloseRect.Contains(e.Location) Then
                ClosePane()
            ElseIf e.Button = MouseButtons.Right AndAlso m_Pane IsNot Nothing Then
                m_Menu.Show(Me, e.Location)
            End If
        End Sub

        ' A double click on the caption floats a docked pane, or docks a floating one where the
        ' area's pane was docked at first.
        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If m_Pane Is Nothing OrElse m_Owner Is Nothing OrElse m_Pane.Area Is Nothing OrElse Not CaptionRect.Contains(e.Location) Then Return
            If m_Pane.Area.DockedLocation = DockedLocation.Floating Then
                m_Owner.ChangeDock(m_Pane, DockedLocation.DockedLeft)
            Else
                m_Owner.ChangeDock(m_Pane, DockedLocation.Floating)
            End If
        End Sub

        Private Sub MenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            For Each item As ToolStripItem In m_Menu.Items
                If TypeOf item.Tag Is DockedLocation Then
                    DirectCast(item, ToolStripMenuItem).Checked = (m_Pane IsNot Nothing AndAlso m_Pane.Area IsNot Nothing AndAlso m_Pane.Area.DockedLocation = DirectCast(item.Tag, DockedLocation))
                ElseIf TypeOf item Is ToolStripMenuItem Then
                    item.Enabled = CanClose
                End If
            Next
        End Sub

        Private Sub DockItemClick(ByVal sender As Object, ByVal e As EventArgs)
            If m_Pane Is Nothing OrElse m_Owner Is Nothing Then Return
            m_Owner.ChangeDock(m_Pane, DirectCast(DirectCast(sender, ToolStripItem).Tag, DockedLocation))
        End Sub

        Private Sub ClosePane()
            If m_Pane IsNot Nothing Then m_Pane.Close()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Menu.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ' Where unpinned panes would show their tabs; panes are never unpinned here, so it stays empty.
    Public Class UnpinnedTabArea
        Inherits Panel

        Private m_Owner As UltraDockManager

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property Owner() As UltraDockManager
            Get
                Return m_Owner
            End Get
            Set(ByVal value As UltraDockManager)
                m_Owner = value
            End Set
        End Property

    End Class

    ' Where an unpinned pane would slide out; it is never needed here, so it stays hidden.
    Public Class AutoHideControl
        Inherits Panel

        Private m_Owner As UltraDockManager

        Public Sub New()
            MyBase.New()
            Visible = False
        End Sub

        Public Property Owner() As UltraDockManager
            Get
                Return m_Owner
            End Get
            Set(ByVal value As UltraDockManager)
                m_Owner = value
            End Set
        End Property

        Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
            MyBase.SetVisibleCore(False)
        End Sub

    End Class

End Namespace
