' Stand-in (not the vendor's code): the toolbars manager of Infragistics.Win.UltraWinToolbars,
' written from the calls the project makes. It shows its toolbars on Windows Forms tool strips in
' the dock area at the top of DockWithinContainer: the main menu bar as a MenuStrip of drop-down
' menus, the other toolbars as ToolStrips of buttons. Each button or menu item stands for a tool;
' clicking it (or pressing the tool's shortcut) raises ToolClick with that tool, a state button
' first flips its Checked state. Changes to a root tool's shared properties (Enabled, Visible,
' Caption, ToolTipText, image, Checked) show at once on every placement of the tool.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinToolbars

    Public Class ToolbarSettings

        Private m_AllowCustomize As Infragistics.Win.DefaultableBoolean
        Private m_Appearance As Infragistics.Win.Appearance
        Private m_BorderStyleDocked As Infragistics.Win.UIElementBorderStyle
        Private m_CaptionPlacement As Infragistics.Win.TextPlacement
        Private m_DockedAppearance As Infragistics.Win.Appearance
        Private m_FloatingAppearance As Infragistics.Win.Appearance
        Private m_GrabHandleStyle As GrabHandleStyle
        Private m_ToolSpacing As Integer

        Public Property AllowCustomize() As Infragistics.Win.DefaultableBoolean
            Get
                Return m_AllowCustomize
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                m_AllowCustomize = value
            End Set
        End Property

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Infragistics.Win.Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearance = value
            End Set
        End Property

        Public Property BorderStyleDocked() As Infragistics.Win.UIElementBorderStyle
            Get
                Return m_BorderStyleDocked
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                m_BorderStyleDocked = value
            End Set
        End Property

        Public Property CaptionPlacement() As Infragistics.Win.TextPlacement
            Get
                Return m_CaptionPlacement
            End Get
            Set(ByVal value As Infragistics.Win.TextPlacement)
                m_CaptionPlacement = value
            End Set
        End Property

        Public Property DockedAppearance() As Infragistics.Win.Appearance
            Get
                If m_DockedAppearance Is Nothing Then m_DockedAppearance = New Infragistics.Win.Appearance()
                Return m_DockedAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_DockedAppearance = value
            End Set
        End Property

        Public Property FloatingAppearance() As Infragistics.Win.Appearance
            Get
                If m_FloatingAppearance Is Nothing Then m_FloatingAppearance = New Infragistics.Win.Appearance()
                Return m_FloatingAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_FloatingAppearance = value
            End Set
        End Property

        Public Property GrabHandleStyle() As GrabHandleStyle
            Get
                Return m_GrabHandleStyle
            End Get
            Set(ByVal value As GrabHandleStyle)
                m_GrabHandleStyle = value
            End Set
        End Property

        Public Property ToolSpacing() As Integer
            Get
                Return m_ToolSpacing
            End Get
            Set(ByVal value As Integer)
                m_ToolSpacing = value
            End Set
        End Property

    End Class

    Public Class UltraToolbar

        Private ReadOnly m_Key As String
        Private ReadOnly m_Tools As New ToolsCollection(Nothing)
        Private ReadOnly m_Settings As New ToolbarSettings()
        Private m_Text As String = ""
        Private m_DockedColumn As Integer
        Private m_DockedRow As Integer
        Private m_IsMainMenuBar As Boolean

        Public Sub New(ByVal key As String)
            m_Key = If(key, "")
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
            End Set
        End Property

        Public Property DockedColumn() As Integer
            Get
                Return m_DockedColumn
            End Get
            Set(ByVal value As Integer)
                m_DockedColumn = value
            End Set
        End Property

        Public Property DockedRow() As Integer
            Get
                Return m_DockedRow
            End Get
            Set(ByVal value As Integer)
                m_DockedRow = value
            End Set
        End Property

        Public Property IsMainMenuBar() As Boolean
            Get
                Return m_IsMainMenuBar
            End Get
            Set(ByVal value As Boolean)
                m_IsMainMenuBar = value
            End Set
        End Property

        Public ReadOnly Property Settings() As ToolbarSettings
            Get
                Return m_Settings
            End Get
        End Property

        Public ReadOnly Property Tools() As ToolsCollection
            Get
                Return m_Tools
            End Get
        End Property

    End Class

    Public Class ToolbarsCollection
        Implements IEnumerable

        Private ReadOnly m_Manager As UltraToolbarsManager
        Private ReadOnly m_List As New List(Of UltraToolbar)

        Friend Sub New(ByVal manager As UltraToolbarsManager)
            m_Manager = manager
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraToolbar
            Get
                Return m_List(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Sub AddRange(ByVal toolbars() As UltraToolbar)
            For Each tb As UltraToolbar In toolbars
                If tb IsNot Nothing Then m_List.Add(tb)
            Next
            m_Manager.ToolsChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function

    End Class

    ' The strip along one side of the window that holds the docked toolbars.
    Public Class UltraToolbarsDockArea
        Inherits Panel

        Private m_DockedPosition As DockedPosition = DockedPosition.Top
        Private m_ToolbarsManager As UltraToolbarsManager

        Public Sub New()
            MyBase.New()
            Dock = DockStyle.Top
        End Sub

        Public Property DockedPosition() As DockedPosition
            Get
                Return m_DockedPosition
            End Get
            Set(ByVal value As DockedPosition)
                m_DockedPosition = value
                Select Case value
                    Case DockedPosition.Top : Dock = DockStyle.Top
                    Case DockedPosition.Bottom : Dock = DockStyle.Bottom
                    Case DockedPosition.Left : Dock = DockStyle.Left
                    Case DockedPosition.Right : Dock = DockStyle.Right
                    Case Else : Dock = DockStyle.None
                End Select
            End Set
        End Property

        Public Property ToolbarsManager() As UltraToolbarsManager
            Get
                Return m_ToolbarsManager
            End Get
            Set(ByVal value As UltraToolbarsManager)
                m_ToolbarsManager = value
                If value IsNot Nothing Then value.RegisterDockArea(Me)
            End Set
        End Property

        ' Holds the given strips, first one outermost, and takes their size.
        Friend Sub SetStrips(ByVal strips As List(Of ToolStrip))
            SuspendLayout()
            Controls.Clear()
            Dim horizontal As Boolean = (m_DockedPosition = DockedPosition.Top OrElse m_DockedPosition = DockedPosition.Bottom)
            ' Docked controls are laid out from the last added, so the strip meant outermost is
            ' added last.
            For i As Integer = strips.Count - 1 To 0 Step -1
                Dim s As ToolStrip = strips(i)
                If horizontal Then
                    s.Dock = If(m_DockedPosition = DockedPosition.Top, DockStyle.Top, DockStyle.Bottom)
                Else
                    s.Dock = If(m_DockedPosition = DockedPosition.Left, DockStyle.Left, DockStyle.Right)
                    s.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
                End If
                Controls.Add(s)
            Next
            Dim total As Integer = 0
            For Each s As ToolStrip In strips
                total += If(horizontal, s.PreferredSize.Height, s.PreferredSize.Width)
            Next
            If horizontal Then Height = total Else Width = total
            ResumeLayout()
        End Sub

    End Class

    <DefaultEvent("ToolClick")>
    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize

        Private Const MdiListTag As String = "MdiWindowListTool"

        Private ReadOnly m_Tools As ToolsCollection
        Private ReadOnly m_Toolbars As ToolbarsCollection
        Private ReadOnly m_ToolbarSettings As New ToolbarSettings()
        Private ReadOnly m_DockAreas As New List(Of UltraToolbarsDockArea)
        ' Every button and menu item shown, by the key of its tool.
        Private ReadOnly m_Items As New Dictionary(Of String, List(Of ToolStripItem))(StringComparer.Ordinal)
        Private m_DockWithinContainer As Control
        Private m_AlwaysShowFullMenus As Boolean = True
        Private m_ImageSizeSmall As Size = New Size(16, 16)
        Private m_ShowFullMenusDelay As Integer
        Private m_ShowQuickCustomizeButton As Boolean = True
        Private m_Style As ToolbarStyle
        Private m_Initializing As Boolean
        Private m_Built As Boolean
        Private m_KeyForm As Form

        Public Event ToolClick As ToolClickEventHandler

        Public Sub New()
            MyBase.New()
            m_Tools = New ToolsCollection(Me)
            m_Toolbars = New ToolbarsCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Tools() As ToolsCollection
            Get
                Return m_Tools
            End Get
        End Property

        Public ReadOnly Property Toolbars() As ToolbarsCollection
            Get
                Return m_Toolbars
            End Get
        End Property

        Public ReadOnly Property ToolbarSettings() As ToolbarSettings
            Get
                Return m_ToolbarSettings
            End Get
        End Property

        Public Property DockWithinContainer() As Control
            Get
                Return m_DockWithinContainer
            End Get
            Set(ByVal value As Control)
                m_DockWithinContainer = value
                ToolsChanged()
            End Set
        End Property

        Public Property AlwaysShowFullMenus() As Boolean
            Get
                Return m_AlwaysShowFullMenus
            End Get
            Set(ByVal value As Boolean)
                m_AlwaysShowFullMenus = value
            End Set
        End Property

        Public Property ImageSizeSmall() As Size
            Get
                Return m_ImageSizeSmall
            End Get
            Set(ByVal value As Size)
                m_ImageSizeSmall = value
                ToolsChanged()
            End Set
        End Property

        Public Property ShowFullMenusDelay() As Integer
            Get
                Return m_ShowFullMenusDelay
            End Get
            Set(ByVal value As Integer)
                m_ShowFullMenusDelay = value
            End Set
        End Property

        Public Property ShowQuickCustomizeButton() As Boolean
            Get
                Return m_ShowQuickCustomizeButton
            End Get
            Set(ByVal value As Boolean)
                m_ShowQuickCustomizeButton = value
            End Set
        End Property

        Public Property Style() As ToolbarStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As ToolbarStyle)
                m_Style = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            Build()
        End Sub

        Friend Sub RegisterDockArea(ByVal area As UltraToolbarsDockArea)
            If Not m_DockAreas.Contains(area) Then m_DockAreas.Add(area)
            ToolsChanged()
        End Sub

        ' Tools or toolbars were added: the strips are built again (outside BeginInit/EndInit).
        Friend Sub ToolsChanged()
            If m_Initializing Then Return
            If m_Built OrElse m_Toolbars.Count > 0 Then Build()
        End Sub

        ' Raises ToolClick for the tool as placed; a state button flips first.
        Protected Overridable Sub OnToolClick(ByVal e As ToolClickEventArgs)
            RaiseEvent ToolClick(Me, e)
        End Sub

        Private Sub ClickTool(ByVal tool As ToolBase)
            Dim root As ToolBase = tool.Root
            If Not root.SharedProps.Enabled Then Return
            Dim sb As StateButtonTool = TryCast(tool, StateButtonTool)
            If sb IsNot Nothing Then sb.Checked = Not sb.Checked
            OnToolClick(New ToolClickEventArgs(tool))
        End Sub

        Private Sub Build()
            m_Built = True
            m_Items.Clear()
            ' Tools on toolbars and in menus learn their manager, so they share their root's props.
            For Each tb As UltraToolbar In m_Toolbars
                AttachAll(tb.Tools)
            Next
            For Each t As ToolBase In m_Tools
                Dim pm As PopupMenuTool = TryCast(t, PopupMenuTool)
                If pm IsNot Nothing Then AttachAll(pm.Tools)
            Next

            Dim area As UltraToolbarsDockArea = Nothing
            For Each a As UltraToolbarsDockArea In m_DockAreas
                If a.DockedPosition = DockedPosition.Top Then area = a : Exit For
            Next
            If area Is Nothing AndAlso m_DockWithinContainer IsNot Nothing Then
                area = New UltraToolbarsDockArea()
                area.DockedPosition = DockedPosition.Top
                m_DockAreas.Add(area)
                m_DockWithinContainer.Controls.Add(area)
            End If
            If area Is Nothing Then Return

            Dim bars As New List(Of UltraToolbar)
            For Each tb As UltraToolbar In m_Toolbars
                bars.Add(tb)
            Next
            bars.Sort(Function(a As UltraToolbar, b As UltraToolbar)
                          If a.DockedRow <> b.DockedRow Then Return a.DockedRow.CompareTo(b.DockedRow)
                          Return a.DockedColumn.CompareTo(b.DockedColumn)
                      End Function)

            Dim strips As New List(Of ToolStrip)
            Dim menuStrip As MenuStrip = Nothing
            For Each tb As UltraToolbar In bars
                Dim strip As ToolStrip
                If tb.IsMainMenuBar Then
                    menuStrip = New MenuStrip()
                    strip = menuStrip
                Else
                    strip = New ToolStrip()
                    strip.GripStyle = If(tb.Settings.GrabHandleStyle = GrabHandleStyle.None, ToolStripGripStyle.Hidden, ToolStripGripStyle.Visible)
                    strip.ImageScalingSize = m_ImageSizeSmall
                End If
                strip.Text = tb.Text
                strip.Name = tb.Key
                strip.Stretch = True
                AddItems(strip.Items, tb.Tools, Not tb.IsMainMenuBar, tb.Settings.CaptionPlacement)
                strips.Add(strip)
            Next
            area.SetStrips(strips)

            Dim f As Form = TryCast(m_DockWithinContainer, Form)
            If f IsNot Nothing AndAlso menuStrip IsNot Nothing Then f.MainMenuStrip = menuStrip
            HookShortcuts(f)
        End Sub

        Private Sub AttachAll(ByVal tools As ToolsCollection)
            For Each t As ToolBase In tools
                t.Manager = Me
            Next
        End Sub

        ' onToolbar: buttons of a toolbar; otherwise items of a menu.
        Private Sub AddItems(ByVal items As ToolStripItemCollection, ByVal tools As ToolsCollection, ByVal onToolbar As Boolean, ByVal placement As Infragistics.Win.TextPlacement)
            For Each t As ToolBase In tools
                Dim root As ToolBase = t.Root
                If t.InstanceProps.IsFirstInGroup AndAlso items.Count > 0 Then items.Add(New ToolStripSeparator())
                Dim item As ToolStripItem
                If TypeOf root Is MdiWindowListTool OrElse TypeOf t Is MdiWindowListTool Then
                    ' A hidden mark: the menu lists the MDI children there when it opens.
                    item = New ToolStripMenuItem()
                    item.Tag = MdiListTag
                    item.Visible = False
                    items.Add(item)
                    Continue For
                ElseIf TypeOf root Is PopupMenuTool Then
                    Dim pm As PopupMenuTool = DirectCast(root, PopupMenuTool)
                    Dim dropItems As ToolStripItemCollection
                    If onToolbar Then
                        Dim arrow As DropDownArrowStyle = DirectCast(t, PopupMenuTool).DropDownArrowStyle
                        If arrow = DropDownArrowStyle.Default Then arrow = pm.DropDownArrowStyle
                        Dim b As ToolStripDropDownItem
                        If arrow = DropDownArrowStyle.Segmented Then b = New ToolStripSplitButton() Else b = New ToolStripDropDownButton()
                        dropItems = b.DropDownItems
                        item = b
                    Else
                        Dim mi As New ToolStripMenuItem()
                        dropItems = mi.DropDownItems
                        item = mi
                    End If
                    AddItems(dropItems, pm.Tools, False, placement)
                    AddHandler DirectCast(item, ToolStripDropDownItem).DropDownOpening, AddressOf DropDownOpening
                ElseIf onToolbar Then
                    Dim b As New ToolStripButton()
                    b.CheckOnClick = False
                    item = b
                    AddHandler item.Click, AddressOf ItemClick
                Else
                    item = New ToolStripMenuItem()
                    AddHandler item.Click, AddressOf ItemClick
                End If
                item.Tag = t
                If onToolbar AndAlso placement = Infragistics.Win.TextPlacement.BelowImage Then item.TextImageRelation = TextImageRelation.ImageAboveText
                Register(root.Key, item)
                items.Add(item)
                Apply(t, item)
            Next
        End Sub

        Private Sub Register(ByVal key As String, ByVal item As ToolStripItem)
            Dim list As List(Of ToolStripItem) = Nothing
            If Not m_Items.TryGetValue(key, list) Then
                list = New List(Of ToolStripItem)
                m_Items(key) = list
            End If
            list.Add(item)
        End Sub

        ' Shows the tool's shared properties on one of its buttons or menu items.
        Private Sub Apply(ByVal tool As ToolBase, ByVal item As ToolStripItem)
            Dim sp As SharedProps = tool.SharedProps
            Dim img As Image = sp.AppearancesSmall.Image
            Dim onToolbar As Boolean = Not TypeOf item Is ToolStripMenuItem
            item.Text = sp.Caption
            item.Image = img
            item.ToolTipText = If(sp.ToolTipText.Length > 0, sp.ToolTipText, sp.Caption.Replace("&", ""))
            If onToolbar Then
                If img IsNot Nothing AndAlso sp.Caption.Length > 0 Then
                    item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                ElseIf img IsNot Nothing Then
                    item.DisplayStyle = ToolStripItemDisplayStyle.Image
                Else
                    item.DisplayStyle = ToolStripItemDisplayStyle.Text
                    ' A button with neither image nor caption shows its tooltip (else its key).
                    If sp.Caption.Length = 0 Then item.Text = If(sp.ToolTipText.Length > 0, sp.ToolTipText, tool.Key)
                End If
            End If
            item.Enabled = sp.Enabled
            item.Visible = sp.Visible AndAlso tool.InstanceProps.Visible <> Infragistics.Win.DefaultableBoolean.False
            Dim mi As ToolStripMenuItem = TryCast(item, ToolStripMenuItem)
            Dim sb As StateButtonTool = TryCast(tool, StateButtonTool)
            If mi IsNot Nothing Then
                If sb IsNot Nothing Then mi.Checked = sb.Checked
                If sp.Shortcut <> Shortcut.None AndAlso Not mi.HasDropDownItems Then
                    ' Shown in the menu; the manager itself handles the key (HookShortcuts).
                    mi.ShortcutKeyDisplayString = New KeysConverter().ConvertToString(CType(sp.Shortcut, Keys))
                End If
            End If
            Dim tb As ToolStripButton = TryCast(item, ToolStripButton)
            If tb IsNot Nothing AndAlso sb IsNot Nothing Then tb.Checked = sb.Checked
        End Sub

        ' A root tool's shared properties changed: every placement shows them again.
        Friend Sub SyncTool(ByVal key As String)
            Dim list As List(Of ToolStripItem) = Nothing
            If Not m_Items.TryGetValue(key, list) Then Return
            For Each item As ToolStripItem In list
                Dim t As ToolBase = TryCast(item.Tag, ToolBase)
                If t IsNot Nothing Then Apply(t, item)
            Next
        End Sub

        Private Sub ItemClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim t As ToolBase = TryCast(DirectCast(sender, ToolStripItem).Tag, ToolBase)
            If t IsNot Nothing Then ClickTool(t)
        End Sub

        ' Before a menu opens, its window list (if any) is filled with the MDI children.
        Private Sub DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            Dim owner As ToolStripDropDownItem = DirectCast(sender, ToolStripDropDownItem)
            Dim items As ToolStripItemCollection = owner.DropDownItems
            Dim markIndex As Integer = -1
            For i As Integer = items.Count - 1 To 0 Step -1
                If TypeOf items(i).Tag Is Form Then
                    items.RemoveAt(i)
                ElseIf MdiListTag.Equals(items(i).Tag) Then
                    markIndex = i
                End If
            Next
            If markIndex < 0 Then Return
            Dim f As Form = TryCast(m_DockWithinContainer, Form)
            If f Is Nothing OrElse Not f.IsMdiContainer Then Return
            Dim n As Integer = 0
            For Each child As Form In f.MdiChildren
                n += 1
                Dim mi As New ToolStripMenuItem(n.ToString() & " " & child.Text)
                mi.Tag = child
                mi.Checked = (child Is f.ActiveMdiChild)
                AddHandler mi.Click, AddressOf MdiChildClick
                items.Insert(markIndex + n, mi)
            Next
        End Sub

        Private Sub MdiChildClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim child As Form = TryCast(DirectCast(sender, ToolStripItem).Tag, Form)
            If child IsNot Nothing Then child.Activate()
        End Sub

        ' The shortcut keys of the root tools work while the window (or one of its MDI children)
        ' has the focus; Form.KeyPreview must be on for the window itself.
        Private Sub HookShortcuts(ByVal f As Form)
            If m_KeyForm Is f Then Return
            If m_KeyForm IsNot Nothing Then RemoveHandler m_KeyForm.KeyDown, AddressOf FormKeyDown
            m_KeyForm = f
            If f IsNot Nothing Then AddHandler f.KeyDown, AddressOf FormKeyDown
        End Sub

        Private Sub FormKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.Handled OrElse e.KeyData = Keys.None Then Return
            For Each t As ToolBase In m_Tools
                Dim sp As SharedProps = t.SharedProps
                If sp.Shortcut <> Shortcut.None AndAlso CType(sp.Shortcut, Keys) = e.KeyData AndAlso sp.Enabled AndAlso sp.Visible Then
                    e.Handled = True
                    ClickTool(t)
                    Return
                End If
            Next
        End Sub

    End Class

End Namespace
