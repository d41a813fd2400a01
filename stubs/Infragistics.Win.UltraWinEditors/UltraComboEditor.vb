' Stand-in (not the vendor's code): the combo editor of Infragistics.Win.UltraWinEditors, written
' from the calls the project makes. It is a Windows Forms drop-down list of ValueListItems: each
' shows its appearance's image and its DisplayText; SelectedItem gives the chosen ValueListItem.
Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraComboEditor
        Inherits ComboBox

        Private ReadOnly m_Items As New ValueListItemsCollection()
        Private m_ImageList As ImageList

        Public Sub New()
            MyBase.New()
            DropDownStyle = ComboBoxStyle.DropDownList
            DrawMode = DrawMode.OwnerDrawFixed
            AddHandler m_Items.Changed, AddressOf ItemsChanged
        End Sub

        Private Sub ItemsChanged(ByVal sender As Object, ByVal e As EventArgs)
            SyncItems()
        End Sub

        Public Shadows ReadOnly Property Items() As ValueListItemsCollection
            Get
                Return m_Items
            End Get
        End Property

        Public Property ImageList() As ImageList
            Get
                Return m_ImageList
            End Get
            Set(ByVal value As ImageList)
                m_ImageList = value
                If value IsNot Nothing AndAlso value.ImageSize.Height + 2 > ItemHeight Then ItemHeight = value.ImageSize.Height + 2
            End Set
        End Property

        Public Shadows Property SelectedIndex() As Integer
            Get
                SyncItems()
                Return MyBase.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                SyncItems()
                MyBase.SelectedIndex = value
            End Set
        End Property

        Public Shadows Property SelectedItem() As ValueListItem
            Get
                SyncItems()
                Return TryCast(MyBase.SelectedItem, ValueListItem)
            End Get
            Set(ByVal value As ValueListItem)
                SyncItems()
                MyBase.SelectedItem = value
            End Set
        End Property

        ' The list shown is the Items collection; it is brought up to date whenever the list is
        ' shown, opened or read.
        Private Sub SyncItems()
            Dim same As Boolean = (MyBase.Items.Count = m_Items.Count)
            If same Then
                For i As Integer = 0 To m_Items.Count - 1
                    If MyBase.Items(i) IsNot m_Items(i) Then same = False : Exit For
                Next
            End If
            If same Then Return
            Dim selected As Object = MyBase.SelectedItem
            BeginUpdate()
            MyBase.Items.Clear()
            For Each item As ValueListItem In m_Items
                MyBase.Items.Add(item)
            Next
            EndUpdate()
            If selected IsNot Nothing AndAlso MyBase.Items.Contains(selected) Then MyBase.SelectedItem = selected
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            SyncItems()
        End Sub

        Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
            SyncItems()
            MyBase.OnDropDown(e)
        End Sub

        Private Shared Function TextOf(ByVal item As ValueListItem) As String
            If item Is Nothing Then Return ""
            If Not String.IsNullOrEmpty(item.DisplayText) Then Return item.DisplayText
            If item.DataValue IsNot Nothing Then Return item.DataValue.ToString()
            Return ""
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < MyBase.Items.Count Then
                Dim item As ValueListItem = TryCast(MyBase.Items(e.Index), ValueListItem)
                Dim x As Integer = e.Bounds.X + 2
                If item IsNot Nothing AndAlso item.Appearance IsNot Nothing Then
                    Dim img As Image = item.Appearance.GetImage(m_ImageList)
                    If img IsNot Nothing Then
                        Dim h As Integer = Math.Min(img.Height, e.Bounds.Height)
                        Dim w As Integer = CInt(img.Width * h / Math.Max(1, img.Height))
                        e.Graphics.DrawImage(img, New Rectangle(x, e.Bounds.Y + (e.Bounds.Height - h) \ 2, w, h))
                        x += w + 3
                    End If
                End If
                Dim textBounds As New Rectangle(x, e.Bounds.Y, Math.Max(0, e.Bounds.Right - x), e.Bounds.Height)
                TextRenderer.DrawText(e.Graphics, TextOf(item), e.Font, textBounds, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
