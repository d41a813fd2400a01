' Stand-in (not the vendor's code): the list bar of Infragistics.Win.UltraWinListBar, written from
' the calls the project makes. It draws an Outlook-style bar: one header per group and, under the
' selected group's header, that group's items (image and text). Clicking a header selects its group
' and raises GroupSelected; clicking an item raises ItemSelected. Moving the mouse over an item or
' a header raises MouseEnterElement/MouseLeaveElement with an element whose context is the Item
' (or Group), so a caller can start a drag of the item's Tag from MouseMove. An item whose
' appearance has an AlphaLevel above 0 is drawn faded by that level (0-255).
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Infragistics.Win.UltraWinListBar

    Public Enum Orientation
        Vertical = 0
        Horizontal = 1
    End Enum

    ' What an item and a group share: a key, a text (a change redraws the bar) and a tag.
    Public MustInherit Class ListBarElement

        Private m_Key As String = ""
        Private m_Text As String = ""
        Private m_Tag As Object

        Public Property Key() As String
            Get
                Return m_Key
            End Get
            Set(ByVal value As String)
                m_Key = If(value, "")
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                Invalidate()
            End Set
        End Property

        Public Property Tag() As Object
            Get
                Return m_Tag
            End Get
            Set(ByVal value As Object)
                m_Tag = value
            End Set
        End Property

        ' Redraws the bar the element is on, if any.
        Friend MustOverride Sub Invalidate()

    End Class

    ' The keyed list the groups of a bar and the items of a group are: by position, by Key
    ' (ordinal), count and enumeration.
    Public MustInherit Class ListBarCollection(Of T As ListBarElement)
        Implements IEnumerable

        Protected ReadOnly m_List As New List(Of T)
        Private ReadOnly m_Kind As String

        Friend Sub New(ByVal kind As String)
            m_Kind = kind
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return m_List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As T
            Get
                For Each e As T In m_List
                    If String.Equals(e.Key, key, StringComparison.Ordinal) Then Return e
                Next
                Throw New KeyNotFoundException("No " & m_Kind & " with the key '" & key & "'.")
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function

    End Class

    Public Class Item
        Inherits ListBarElement

        Private m_Group As Group
        Private m_Appearance As Infragistics.Win.Appearance
        Private m_LargeImageIndex As Integer = -1
        Private m_SmallImageIndex As Integer = -1

        Public Sub New()
        End Sub

        Public ReadOnly Property Group() As Group
            Get
                Return m_Group
            End Get
        End Property

        Friend Sub SetGroup(ByVal g As Group)
            m_Group = g
        End Sub

        Public Property LargeImageIndex() As Integer
            Get
                Return m_LargeImageIndex
            End Get
            Set(ByVal value As Integer)
                m_LargeImageIndex = value
                Invalidate()
            End Set
        End Property

        Public Property SmallImageIndex() As Integer
            Get
                Return m_SmallImageIndex
            End Get
            Set(ByVal value As Integer)
                m_SmallImageIndex = value
                Invalidate()
            End Set
        End Property

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Infragistics.Win.Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearance = value
                Invalidate()
            End Set
        End Property

        Friend Overrides Sub Invalidate()
            If m_Group IsNot Nothing AndAlso m_Group.ListBar IsNot Nothing Then m_Group.ListBar.Invalidate()
        End Sub

    End Class

    Public Class ItemsCollection
        Inherits ListBarCollection(Of Item)

        Private ReadOnly m_Group As Group

        Friend Sub New(ByVal group As Group)
            MyBase.New("item")
            m_Group = group
        End Sub

        Public Function Add(ByVal item As Item) As Item
            item.SetGroup(m_Group)
            m_List.Add(item)
            If m_Group.ListBar IsNot Nothing Then m_Group.ListBar.Invalidate()
            Return item
        End Function

    End Class

    Public Class Group
        Inherits ListBarElement

        Private ReadOnly m_Items As ItemsCollection
        Private m_ListBar As UltraListBar
        Private m_Appearance As Infragistics.Win.Appearance
        Private m_HeaderAppearance As Infragistics.Win.Appearance
        Private m_Selected As Boolean

        Public Sub New()
            m_Items = New ItemsCollection(Me)
        End Sub

        ' selected: the group is the one shown when the bar is first drawn.
        Public Sub New(ByVal selected As Boolean)
            Me.New()
            m_Selected = selected
        End Sub

        Friend Property ListBar() As UltraListBar
            Get
                Return m_ListBar
            End Get
            Set(ByVal value As UltraListBar)
                m_ListBar = value
            End Set
        End Property

        Public ReadOnly Property Items() As ItemsCollection
            Get
                Return m_Items
            End Get
        End Property

        Friend Overrides Sub Invalidate()
            If m_ListBar IsNot Nothing Then m_ListBar.Invalidate()
        End Sub

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Infragistics.Win.Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearance = value
            End Set
        End Property

        Public Property HeaderAppearance() As Infragistics.Win.Appearance
            Get
                If m_HeaderAppearance Is Nothing Then m_HeaderAppearance = New Infragistics.Win.Appearance()
                Return m_HeaderAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_HeaderAppearance = value
            End Set
        End Property

        ' Exactly one group of a list bar is selected: selecting one clears the others.
        Public Property Selected() As Boolean
            Get
                Return m_Selected
            End Get
            Set(ByVal value As Boolean)
                If m_ListBar IsNot Nothing Then
                    If value Then m_ListBar.SelectGroup(Me, False)
                Else
                    m_Selected = value
                End If
            End Set
        End Property

        Friend Sub SetSelected(ByVal value As Boolean)
            m_Selected = value
        End Sub

        Friend ReadOnly Property HasOwnAppearance() As Boolean
            Get
                Return m_Appearance IsNot Nothing
            End Get
        End Property

        Friend ReadOnly Property HasOwnHeaderAppearance() As Boolean
            Get
                Return m_HeaderAppearance IsNot Nothing
            End Get
        End Property

    End Class

    Public Class GroupsCollection
        Inherits ListBarCollection(Of Group)

        Private ReadOnly m_ListBar As UltraListBar

        Friend Sub New(ByVal listBar As UltraListBar)
            MyBase.New("group")
            m_ListBar = listBar
        End Sub

        Public Function Add(ByVal group As Group) As Group
            group.ListBar = m_ListBar
            m_List.Add(group)
            If group.Selected OrElse m_ListBar.SelectedGroup Is Nothing Then m_ListBar.SelectGroup(group, False)
            m_ListBar.Invalidate()
            Return group
        End Function

        Friend Function IndexOf(ByVal group As Group) As Integer
            Return m_List.IndexOf(group)
        End Function

    End Class

    Public Class GroupEventArgs
        Inherits EventArgs

        Private ReadOnly m_Group As Group

        Public Sub New(ByVal group As Group)
            m_Group = group
        End Sub

        Public ReadOnly Property Group() As Group
            Get
                Return m_Group
            End Get
        End Property

    End Class

    Public Class ItemEventArgs
        Inherits EventArgs

        Private ReadOnly m_Item As Item

        Public Sub New(ByVal item As Item)
            m_Item = item
        End Sub

        Public ReadOnly Property Item() As Item
            Get
                Return m_Item
            End Get
        End Property

    End Class

    Public Delegate Sub GroupEventHandler(ByVal sender As Object, ByVal e As GroupEventArgs)
    Public Delegate Sub ItemEventHandler(ByVal sender As Object, ByVal e As ItemEventArgs)

    <DefaultEvent("ItemSelected")>
    Public Class UltraListBar
        Inherits Infragistics.Win.UltraControlBase

        Private Const HeaderHeight As Integer = 22
        Private Const ItemPadding As Integer = 4

        Private ReadOnly m_Groups As GroupsCollection
        Private m_SelectedGroup As Group
        Private m_Appearance As Infragistics.Win.Appearance
        Private m_HeaderAppearance As Infragistics.Win.Appearance
        Private m_LargeImageList As ImageList
        Private m_SmallImageList As ImageList
        Private m_Orientation As Orientation = Orientation.Vertical
        Private m_ShowContextMenus As Boolean = True
        Private m_ScrollOffset As Integer
        Private m_HotItem As Item
        Private m_PressedItem As Item
        ' What was drawn, for hit tests: headers and item cells with their rectangles.
        Private ReadOnly m_HeaderRects As New List(Of KeyValuePair(Of Group, Rectangle))
        Private ReadOnly m_ItemRects As New List(Of KeyValuePair(Of Item, Rectangle))

        Public Event GroupSelected As GroupEventHandler
        Public Event ItemSelected As ItemEventHandler

        Public Sub New()
            MyBase.New()
            m_Groups = New GroupsCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
        End Sub

        Protected Overrides ReadOnly Property DefaultSize() As Size
            Get
                Return New Size(120, 300)
            End Get
        End Property

        Public ReadOnly Property Groups() As GroupsCollection
            Get
                Return m_Groups
            End Get
        End Property

        Friend ReadOnly Property SelectedGroup() As Group
            Get
                Return m_SelectedGroup
            End Get
        End Property

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Infragistics.Win.Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearance = value
                Invalidate()
            End Set
        End Property

        Public Property HeaderAppearance() As Infragistics.Win.Appearance
            Get
                If m_HeaderAppearance Is Nothing Then m_HeaderAppearance = New Infragistics.Win.Appearance()
                Return m_HeaderAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_HeaderAppearance = value
                Invalidate()
            End Set
        End Property

        Public Property LargeImageList() As ImageList
            Get
                Return m_LargeImageList
            End Get
            Set(ByVal value As ImageList)
                m_LargeImageList = value
                Invalidate()
            End Set
        End Property

        Public Property SmallImageList() As ImageList
            Get
                Return m_SmallImageList
            End Get
            Set(ByVal value As ImageList)
                m_SmallImageList = value
                Invalidate()
            End Set
        End Property

        ' Vertical: large images above the item texts, one item under the other. Horizontal: small
        ' images beside the texts, the items side by side.
        Public Property Orientation() As Orientation
            Get
                Return m_Orientation
            End Get
            Set(ByVal value As Orientation)
                m_Orientation = value
                m_ScrollOffset = 0
                Invalidate()
            End Set
        End Property

        ' The bar offers no context menu of its own; the value is kept.
        Public Property ShowContextMenus() As Boolean
            Get
                Return m_ShowContextMenus
            End Get
            Set(ByVal value As Boolean)
                m_ShowContextMenus = value
            End Set
        End Property

        Friend Sub SelectGroup(ByVal group As Group, ByVal byUser As Boolean)
            If group Is m_SelectedGroup Then
                group.SetSelected(True)
                Return
            End If
            For Each g As Group In m_Groups
                g.SetSelected(g Is group)
            Next
            m_SelectedGroup = group
            m_ScrollOffset = 0
            Invalidate()
            If byUser Then OnGroupSelected(New GroupEventArgs(group))
        End Sub

        Protected Overridable Sub OnGroupSelected(ByVal e As GroupEventArgs)
            RaiseEvent GroupSelected(Me, e)
        End Sub

        Protected Overridable Sub OnItemSelected(ByVal e As ItemEventArgs)
            RaiseEvent ItemSelected(Me, e)
        End Sub

        ' ----- layout -----

        Private Function ItemImage(ByVal it As Item) As Image
            Dim list As ImageList = If(m_Orientation = Orientation.Vertical, If(m_LargeImageList, m_SmallImageList), If(m_SmallImageList, m_LargeImageList))
            Dim index As Integer = If(m_Orientation = Orientation.Vertical, it.LargeImageIndex, it.SmallImageIndex)
            If index < 0 Then index = If(m_Orientation = Orientation.Vertical, it.SmallImageIndex, it.LargeImageIndex)
            If list Is Nothing OrElse index < 0 OrElse index >= list.Images.Count Then Return Nothing
            Return list.Images(index)
        End Function

        Private Function ImageSize() As Size
            Dim list As ImageList = If(m_Orientation = Orientation.Vertical, If(m_LargeImageList, m_SmallImageList), If(m_SmallImageList, m_LargeImageList))
            If list Is Nothing Then Return New Size(16, 16)
            Return list.ImageSize
        End Function

        ' Lays the headers and the selected group's items out in the client area.
        Private Sub DoLayout(ByVal g As Graphics)
            m_HeaderRects.Clear()
            m_ItemRects.Clear()
            Dim client As Rectangle = ClientRectangle
            Dim count As Integer = m_Groups.Count
            If count = 0 Then Return
            Dim sel As Integer = Math.Max(0, m_Groups.IndexOf(m_SelectedGroup))
            Dim area As Rectangle
            If m_Orientation = Orientation.Vertical Then
                ' Headers down to the selected one at the top, the rest at the bottom.
                For i As Integer = 0 To count - 1
                    Dim y As Integer
                    If i <= sel Then
                        y = client.Top + i * HeaderHeight
                    Else
                        y = client.Bottom - (count - i) * HeaderHeight
                    End If
                    m_HeaderRects.Add(New KeyValuePair(Of Group, Rectangle)(m_Groups(i), New Rectangle(client.Left, y, client.Width, HeaderHeight)))
                Next
                area = Rectangle.FromLTRB(client.Left, client.Top + (sel + 1) * HeaderHeight, client.Right, client.Bottom - (count - sel - 1) * HeaderHeight)
            Else
                ' Headers side by side in one row along the top.
                Dim w As Integer = Math.Max(1, client.Width \ count)
                For i As Integer = 0 To count - 1
                    Dim x As Integer = client.Left + i * w
                    Dim r As New Rectangle(x, client.Top, If(i = count - 1, client.Right - x, w), HeaderHeight)
                    m_HeaderRects.Add(New KeyValuePair(Of Group, Rectangle)(m_Groups(i), r))
                Next
                area = Rectangle.FromLTRB(client.Left, client.Top + HeaderHeight, client.Right, client.Bottom)
            End If
            m_ItemArea = area
            If m_SelectedGroup Is Nothing OrElse area.Width <= 0 OrElse area.Height <= 0 Then Return
            Dim img As Size = ImageSize()
            Dim textHeight As Integer = Font.Height
            If m_Orientation = Orientation.Vertical Then
                Dim y As Integer = area.Top + ItemPadding - m_ScrollOffset
                For Each it As Item In m_SelectedGroup.Items
                    Dim textSize As Size = TextRenderer.MeasureText(g, it.Text, Font, New Size(area.Width - 2 * ItemPadding, 0), TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter)
                    Dim h As Integer = img.Height + Math.Max(textHeight, textSize.Height) + 2 * ItemPadding
                    m_ItemRects.Add(New KeyValuePair(Of Item, Rectangle)(it, New Rectangle(area.Left, y, area.Width, h)))
                    y += h
                Next
            Else
                Dim x As Integer = area.Left + ItemPadding - m_ScrollOffset
                Dim h As Integer = Math.Max(img.Height, textHeight) + 2 * ItemPadding
                For Each it As Item In m_SelectedGroup.Items
                    Dim w As Integer = img.Width + TextRenderer.MeasureText(g, it.Text, Font).Width + 3 * ItemPadding
                    m_ItemRects.Add(New KeyValuePair(Of Item, Rectangle)(it, New Rectangle(x, area.Top + ItemPadding, w, h)))
                    x += w
                Next
            End If
        End Sub

        Private m_ItemArea As Rectangle

        Private Sub EnsureLayout()
            Using g As Graphics = CreateGraphics()
                DoLayout(g)
            End Using
        End Sub

        ' ----- painting -----

        Private Shared Sub FillBack(ByVal g As Graphics, ByVal r As Rectangle, ByVal app As Infragistics.Win.Appearance, ByVal fallback As Color)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Dim c1 As Color = If(app IsNot Nothing AndAlso Not app.BackColor.IsEmpty, app.BackColor, fallback)
            Dim c2 As Color = If(app IsNot Nothing, app.BackColor2, Color.Empty)
            Dim style As Infragistics.Win.GradientStyle = If(app IsNot Nothing, app.BackGradientStyle, Infragistics.Win.GradientStyle.Default)
            If c2.IsEmpty OrElse style = Infragistics.Win.GradientStyle.Default OrElse style = Infragistics.Win.GradientStyle.None Then
                Using b As New SolidBrush(c1)
                    g.FillRectangle(b, r)
                End Using
            Else
                Dim mode As LinearGradientMode = If(style = Infragistics.Win.GradientStyle.Horizontal OrElse style = Infragistics.Win.GradientStyle.HorizontalBump, LinearGradientMode.Horizontal, LinearGradientMode.Vertical)
                Using b As New LinearGradientBrush(r, c1, c2, mode)
                    g.FillRectangle(b, r)
                End Using
            End If
        End Sub

        Private Shared Function Faded(ByVal it As Item) As Single
            Dim level As Integer = it.Appearance.AlphaLevel
            If level <= 0 OrElse level >= 255 Then Return 1.0F
            Return CSng(level / 255.0)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            DoLayout(g)
            FillBack(g, ClientRectangle, If(m_SelectedGroup IsNot Nothing AndAlso m_SelectedGroup.HasOwnAppearance, m_SelectedGroup.Appearance, m_Appearance), BackColor)
            ' Items, clipped to the area between the headers.
            Dim state As GraphicsState = g.Save()
            g.SetClip(m_ItemArea)
            For Each kv As KeyValuePair(Of Item, Rectangle) In m_ItemRects
                PaintItem(g, kv.Key, kv.Value)
            Next
            g.Restore(state)
            For Each kv As KeyValuePair(Of Group, Rectangle) In m_HeaderRects
                Dim grp As Group = kv.Key
                Dim r As Rectangle = kv.Value
                FillBack(g, r, If(grp.HasOwnHeaderAppearance, grp.HeaderAppearance, m_HeaderAppearance), SystemColors.Control)
                ControlPaint.DrawBorder3D(g, r, If(grp Is m_SelectedGroup, Border3DStyle.Sunken, Border3DStyle.RaisedInner))
                Using f As New Font(Font, If(grp Is m_SelectedGroup, FontStyle.Bold, FontStyle.Regular))
                    TextRenderer.DrawText(g, grp.Text, f, r, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                End Using
            Next
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintItem(ByVal g As Graphics, ByVal it As Item, ByVal r As Rectangle)
            If it Is m_HotItem Then
                Dim hot As Rectangle = Rectangle.Inflate(r, -2, -1)
                ControlPaint.DrawBorder3D(g, hot, If(it Is m_PressedItem, Border3DStyle.SunkenOuter, Border3DStyle.RaisedInner))
            End If
            Dim img As Image = ItemImage(it)
            Dim size As Size = ImageSize()
            Dim alpha As Single = Faded(it)
            Dim imgRect As Rectangle
            Dim textRect As Rectangle
            Dim flags As TextFormatFlags
            If m_Orientation = Orientation.Vertical Then
                imgRect = New Rectangle(r.Left + (r.Width - size.Width) \ 2, r.Top + ItemPadding, size.Width, size.Height)
                textRect = Rectangle.FromLTRB(r.Left + ItemPadding, imgRect.Bottom, r.Right - ItemPadding, r.Bottom - ItemPadding)
                flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top Or TextFormatFlags.WordBreak
            Else
                imgRect = New Rectangle(r.Left + ItemPadding, r.Top + (r.Height - size.Height) \ 2, size.Width, size.Height)
                textRect = Rectangle.FromLTRB(imgRect.Right + ItemPadding, r.Top, r.Right, r.Bottom)
                flags = TextFormatFlags.Left Or TextFormatFlags.VerticalCenter
            End If
            If img IsNot Nothing Then
                If alpha >= 1.0F Then
                    g.DrawImage(img, imgRect)
                Else
                    Dim cm As New ColorMatrix()
                    cm.Matrix33 = alpha
                    Using ia As New ImageAttributes()
                        ia.SetColorMatrix(cm)
                        g.DrawImage(img, imgRect, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
                    End Using
                End If
            End If
            Dim fore As Color = If(it.Appearance.ForeColor.IsEmpty, ForeColor, it.Appearance.ForeColor)
            If alpha < 1.0F Then fore = SystemColors.GrayText
            TextRenderer.DrawText(g, it.Text, Font, textRect, fore, flags)
        End Sub

        ' ----- mouse -----

        Private Function ItemAt(ByVal p As Point) As Item
            If Not m_ItemArea.Contains(p) Then Return Nothing
            For Each kv As KeyValuePair(Of Item, Rectangle) In m_ItemRects
                If kv.Value.Contains(p) Then Return kv.Key
            Next
            Return Nothing
        End Function

        Private Function HeaderAt(ByVal p As Point) As Group
            For Each kv As KeyValuePair(Of Group, Rectangle) In m_HeaderRects
                If kv.Value.Contains(p) Then Return kv.Key
            Next
            Return Nothing
        End Function

        ' The element under the point: an item (context Item and its Group) or a header (Group).
        Protected Overrides Function GetElementAt(ByVal point As Point) As Infragistics.Win.UIElement
            If m_HeaderRects.Count = 0 AndAlso m_Groups.Count > 0 Then EnsureLayout()
            For Each kv As KeyValuePair(Of Group, Rectangle) In m_HeaderRects
                If kv.Value.Contains(point) Then
                    Dim h As New Infragistics.Win.UIElement(Nothing, kv.Value, kv.Key)
                    h.Control = Me
                    Return h
                End If
            Next
            If m_ItemArea.Contains(point) Then
                For Each kv As KeyValuePair(Of Item, Rectangle) In m_ItemRects
                    If kv.Value.Contains(point) Then
                        Dim el As New Infragistics.Win.UIElement(Nothing, kv.Value, kv.Key, kv.Key.Group)
                        el.Control = Me
                        Return el
                    End If
                Next
            End If
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Dim it As Item = ItemAt(e.Location)
            If it IsNot m_HotItem Then
                m_HotItem = it
                Invalidate()
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            If m_HotItem IsNot Nothing Then
                m_HotItem = Nothing
                Invalidate()
            End If
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                m_PressedItem = ItemAt(e.Location)
                If m_PressedItem IsNot Nothing Then Invalidate()
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Dim pressed As Item = m_PressedItem
            m_PressedItem = Nothing
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim grp As Group = HeaderAt(e.Location)
            If grp IsNot Nothing Then
                If grp IsNot m_SelectedGroup Then SelectGroup(grp, True)
                Return
            End If
            Dim it As Item = ItemAt(e.Location)
            If it IsNot Nothing AndAlso it Is pressed Then
                Invalidate()
                OnItemSelected(New ItemEventArgs(it))
            End If
        End Sub

        ' The wheel scrolls the items of the selected group when they do not all fit.
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If m_ItemRects.Count = 0 Then Return
            Dim last As Rectangle = m_ItemRects(m_ItemRects.Count - 1).Value
            Dim extent As Integer
            If m_Orientation = Orientation.Vertical Then
                extent = last.Bottom + m_ScrollOffset - m_ItemArea.Top - m_ItemArea.Height + ItemPadding
            Else
                extent = last.Right + m_ScrollOffset - m_ItemArea.Left - m_ItemArea.Width + ItemPadding
            End If
            m_ScrollOffset = Math.Max(0, Math.Min(Math.Max(0, extent), m_ScrollOffset - e.Delta \ 4))
            Invalidate()
        End Sub

    End Class

End Namespace
