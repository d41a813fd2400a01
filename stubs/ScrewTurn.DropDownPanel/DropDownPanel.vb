' Stand-in (not the vendor's code): the collapsible drop-down panel, written from the calls the
' project makes. A Panel with a header strip: clicking the header (or SwitchStatus) collapses the
' panel to its header or expands it back to its height. The header shows its text and icon (the
' "over" icon while the mouse is on it, with hot tracking), offers Expand / Collapse in a menu,
' can drag the panel when Moveable and collapses by itself AutoCollapseDelay ms after the mouse
' leaves (never when it is negative).
Imports System.Drawing

Namespace ScrewTurn

    Public Enum AnimationSpeed
        Fast
    End Enum

    Public Enum HotTrackStyle
        Simple
    End Enum

    Public Class DropDownPanel
        Inherits Panel

        Private m_Expanded As Boolean = True
        Private m_ExpandedHeight As Integer
        Private m_HeaderHeight As Integer = 20
        Private m_HeaderText As String = ""
        Private m_HeaderFont As Font = Control.DefaultFont
        Private m_Switching As Boolean
        Private m_MouseOverHeader As Boolean
        Private m_DragFrom As Point? = Nothing
        Private m_AutoCollapseDelay As Integer = -1
        Private ReadOnly m_CollapseTimer As New Timer()
        Private ReadOnly m_HeaderMenu As New ContextMenuStrip()

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
            Padding = New Padding(0, m_HeaderHeight, 0, 0)
            AddHandler m_CollapseTimer.Tick, AddressOf CollapseTimerTick
            m_HeaderMenu.Items.Add("Expand / Collapse", Nothing, Sub(s, e) SwitchStatus())
        End Sub

        Public Property ExpandAnimationSpeed As AnimationSpeed = AnimationSpeed.Fast
        Public Property HotTrackStyle As HotTrackStyle = HotTrackStyle.Simple
        Public Property EnableHeaderMenu As Boolean = True
        Public Property ManageControls As Boolean
        Public Property Moveable As Boolean
        Public Property HomeLocation As Point
        Public Property HeaderIconNormal As Image
        Public Property HeaderIconOver As Image

        Public Property RoundedCorners As Boolean

        Public Property AutoCollapseDelay() As Integer
            Get
                Return m_AutoCollapseDelay
            End Get
            Set(ByVal value As Integer)
                m_AutoCollapseDelay = value
            End Set
        End Property

        Public Property HeaderText() As String
            Get
                Return m_HeaderText
            End Get
            Set(ByVal value As String)
                m_HeaderText = If(value, "")
                Invalidate()
            End Set
        End Property

        Public Property HeaderFont() As Font
            Get
                Return m_HeaderFont
            End Get
            Set(ByVal value As Font)
                m_HeaderFont = If(value, Control.DefaultFont)
                Invalidate()
            End Set
        End Property

        Public Property HeaderHeight() As Integer
            Get
                Return m_HeaderHeight
            End Get
            Set(ByVal value As Integer)
                m_HeaderHeight = Math.Max(0, value)
                Padding = New Padding(0, m_HeaderHeight, 0, 0)
                If Not m_Expanded Then SetHeight(m_HeaderHeight)
                Invalidate()
            End Set
        End Property

        Public Property Expanded() As Boolean
            Get
                Return m_Expanded
            End Get
            Set(ByVal value As Boolean)
                If value = m_Expanded Then Return
                m_Expanded = value
                If value Then
                    If m_ExpandedHeight > m_HeaderHeight Then SetHeight(m_ExpandedHeight)
                Else
                    SetHeight(m_HeaderHeight)
                End If
                Invalidate()
            End Set
        End Property

        ''' <summary>Collapses an expanded panel, or expands a collapsed one.</summary>
        Public Sub SwitchStatus()
            Expanded = Not Expanded
        End Sub

        Private Sub SetHeight(ByVal value As Integer)
            m_Switching = True
            Try
                Height = value
            Finally
                m_Switching = False
            End Try
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            ' The height set while expanded is the height to come back to.
            If m_Expanded AndAlso Not m_Switching Then m_ExpandedHeight = Height
            MyBase.OnResize(e)
        End Sub

        Private Function HeaderBounds() As Rectangle
            Return New Rectangle(0, 0, Width, m_HeaderHeight)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim header As Rectangle = HeaderBounds()
            If header.Width <= 0 OrElse header.Height <= 0 Then Return
            Dim hot As Boolean = m_MouseOverHeader AndAlso HotTrackStyle = HotTrackStyle.Simple
            e.Graphics.FillRectangle(If(hot, SystemBrushes.ControlLight, SystemBrushes.Control), header)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, If(m_Expanded, Height, m_HeaderHeight) - 1)
            Dim x As Integer = 3
            Dim icon As Image = If(hot AndAlso HeaderIconOver IsNot Nothing, HeaderIconOver, HeaderIconNormal)
            If icon IsNot Nothing Then
                e.Graphics.DrawImage(icon, x, (m_HeaderHeight - icon.Height) \ 2, icon.Width, icon.Height)
                x += icon.Width + 3
            End If
            TextRenderer.DrawText(e.Graphics, m_HeaderText, m_HeaderFont, New Rectangle(x, 0, Width - x - 14, m_HeaderHeight), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            TextRenderer.DrawText(e.Graphics, If(m_Expanded, "-", "+"), m_HeaderFont, New Rectangle(Width - 14, 0, 12, m_HeaderHeight), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not HeaderBounds().Contains(e.Location) Then Return
            If e.Button = MouseButtons.Right AndAlso EnableHeaderMenu Then
                m_HeaderMenu.Show(Me, e.Location)
            ElseIf e.Button = MouseButtons.Left AndAlso Moveable Then
                m_DragFrom = e.Location
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_DragFrom.HasValue Then
                Location = New Point(Left + e.X - m_DragFrom.Value.X, Top + e.Y - m_DragFrom.Value.Y)
            End If
            Dim over As Boolean = HeaderBounds().Contains(e.Location)
            If over <> m_MouseOverHeader Then
                m_MouseOverHeader = over
                Invalidate(HeaderBounds())
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim dragged As Boolean = m_DragFrom.HasValue AndAlso (e.Location <> m_DragFrom.Value)
            m_DragFrom = Nothing
            If e.Button = MouseButtons.Left AndAlso Not dragged AndAlso HeaderBounds().Contains(e.Location) Then SwitchStatus()
        End Sub

        ''' <summary>A double click on the header of a moved panel takes it back to its home location.</summary>
        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If Moveable AndAlso HeaderBounds().Contains(e.Location) Then Location = HomeLocation
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e)
            m_CollapseTimer.Stop()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            m_MouseOverHeader = False
            Invalidate(HeaderBounds())
            If m_AutoCollapseDelay >= 0 AndAlso m_Expanded Then
                m_CollapseTimer.Interval = Math.Max(1, m_AutoCollapseDelay)
                m_CollapseTimer.Start()
            End If
        End Sub

        Private Sub CollapseTimerTick(ByVal sender As Object, ByVal e As EventArgs)
            m_CollapseTimer.Stop()
            If Not ClientRectangle.Contains(PointToClient(MousePosition)) Then Expanded = False
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                m_CollapseTimer.Dispose()
                m_HeaderMenu.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
