' Stand-in (not the vendor's code): the tools of Infragistics.Win.UltraWinToolbars, written from
' the calls the project makes. A tool in the manager's own Tools collection is the "root" tool of
' its key and holds the shared properties (caption, image, enabled, shortcut, checked state); a tool
' of the same key placed on a toolbar or in a menu is an instance of it and shows those properties
' (see UltraToolbarsManager).
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinToolbars

    Public Enum DockedPosition
        Top = 0
        Bottom = 1
        Left = 2
        Right = 3
        Floating = 4
    End Enum

    Public Enum DropDownArrowStyle
        [Default] = 0
        Standard = 1
        Segmented = 2
        None = 3
    End Enum

    Public Enum GrabHandleStyle
        [Default] = 0
        None = 1
        Office2000 = 2
        OfficeXP = 3
    End Enum

    Public Enum ToolbarStyle
        [Default] = 0
        Office2000 = 1
        OfficeXP = 2
        Office2003 = 3
    End Enum

    Public Class ToolClickEventArgs
        Inherits EventArgs

        Private ReadOnly m_Tool As ToolBase

        Public Sub New(ByVal tool As ToolBase)
            m_Tool = tool
        End Sub

        ' The tool that was clicked, as it stands on the toolbar or menu (its Key is the root's).
        Public ReadOnly Property Tool() As ToolBase
            Get
                Return m_Tool
            End Get
        End Property

    End Class

    Public Delegate Sub ToolClickEventHandler(ByVal sender As Object, ByVal e As ToolClickEventArgs)

    Public Class AppearancesSmall

        Private ReadOnly m_Owner As SharedProps
        Private m_Appearance As Infragistics.Win.Appearance
        Private m_PressedAppearanceOnToolbar As Infragistics.Win.Appearance

        Friend Sub New(ByVal owner As SharedProps)
            m_Owner = owner
        End Sub

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Infragistics.Win.Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearance = value
                m_Owner.Changed()
            End Set
        End Property

        Public Property PressedAppearanceOnToolbar() As Infragistics.Win.Appearance
            Get
                If m_PressedAppearanceOnToolbar Is Nothing Then m_PressedAppearanceOnToolbar = New Infragistics.Win.Appearance()
                Return m_PressedAppearanceOnToolbar
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_PressedAppearanceOnToolbar = value
            End Set
        End Property

        ' The small image, when the appearance holds one.
        Friend ReadOnly Property Image() As Image
            Get
                If m_Appearance Is Nothing Then Return Nothing
                Return m_Appearance.GetImage(Nothing)
            End Get
        End Property

    End Class

    ' The properties that every instance of a tool shares with the root tool of its key.
    Public Class SharedProps

        Private ReadOnly m_Tool As ToolBase
        Private ReadOnly m_AppearancesSmall As AppearancesSmall
        Private m_Caption As String = ""
        Private m_Category As String = ""
        Private m_Enabled As Boolean = True
        Private m_ToolTipText As String = ""
        Private m_Shortcut As Shortcut = Shortcut.None
        Private m_Visible As Boolean = True

        Friend Sub New(ByVal tool As ToolBase)
            m_Tool = tool
            m_AppearancesSmall = New AppearancesSmall(Me)
        End Sub

        Friend Sub Changed()
            m_Tool.OnSharedPropsChanged()
        End Sub

        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Category() As String
            Get
                Return m_Category
            End Get
            Set(ByVal value As String)
                m_Category = If(value, "")
            End Set
        End Property

        Public ReadOnly Property AppearancesSmall() As AppearancesSmall
            Get
                Return m_AppearancesSmall
            End Get
        End Property

        Public Property Enabled() As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
                Changed()
            End Set
        End Property

        Public Property ToolTipText() As String
            Get
                Return m_ToolTipText
            End Get
            Set(ByVal value As String)
                m_ToolTipText = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Shortcut() As Shortcut
            Get
                Return m_Shortcut
            End Get
            Set(ByVal value As Shortcut)
                m_Shortcut = value
                Changed()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                Changed()
            End Set
        End Property

    End Class

    ' The properties of one placement of a tool on a toolbar or in a menu.
    Public Class InstanceProps

        Private m_IsFirstInGroup As Boolean
        Private m_Visible As Infragistics.Win.DefaultableBoolean = Infragistics.Win.DefaultableBoolean.Default

        Public Property IsFirstInGroup() As Boolean
            Get
                Return m_IsFirstInGroup
            End Get
            Set(ByVal value As Boolean)
                m_IsFirstInGroup = value
            End Set
        End Property

        Public Property Visible() As Infragistics.Win.DefaultableBoolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                m_Visible = value
            End Set
        End Property

    End Class

    Public MustInherit Class ToolBase

        Private ReadOnly m_Key As String
        Private ReadOnly m_SharedProps As SharedProps
        Private ReadOnly m_InstanceProps As New InstanceProps()
        Private m_Manager As UltraToolbarsManager

        Protected Sub New(ByVal key As String)
            m_Key = If(key, "")
            m_SharedProps = New SharedProps(Me)
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property

        ' The root tool's shared properties once this tool belongs to a manager that has a root
        ' tool of its key; until then its own.
        Public ReadOnly Property SharedProps() As SharedProps
            Get
                Dim root As ToolBase = Me.Root
                If root IsNot Me Then Return root.SharedProps
                Return m_SharedProps
            End Get
        End Property

        Public ReadOnly Property InstanceProps() As InstanceProps
            Get
                Return m_InstanceProps
            End Get
        End Property

        Friend Property Manager() As UltraToolbarsManager
            Get
                Return m_Manager
            End Get
            Set(ByVal value As UltraToolbarsManager)
                m_Manager = value
            End Set
        End Property

        Friend ReadOnly Property Root() As ToolBase
            Get
                If m_Manager Is Nothing Then Return Me
                Dim r As ToolBase = m_Manager.Tools.Find(m_Key)
                If r Is Nothing Then Return Me
                Return r
            End Get
        End Property

        Friend Sub OnSharedPropsChanged()
            If m_Manager IsNot Nothing Then m_Manager.SyncTool(m_Key)
        End Sub

    End Class

    Public Class ButtonTool
        Inherits ToolBase

        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

    End Class

    ' A button that stays pressed (Checked) until clicked again; the state is the root tool's.
    Public Class StateButtonTool
        Inherits ToolBase

        Private m_Checked As Boolean
        Private ReadOnly m_OptionSetKey As String

        Public Sub New(ByVal key As String)
            Me.New(key, "")
        End Sub

        Public Sub New(ByVal key As String, ByVal optionSetKey As String)
            MyBase.New(key)
            m_OptionSetKey = If(optionSetKey, "")
        End Sub

        Public Property Checked() As Boolean
            Get
                Dim root As StateButtonTool = TryCast(Me.Root, StateButtonTool)
                If root IsNot Nothing AndAlso root IsNot Me Then Return root.Checked
                Return m_Checked
            End Get
            Set(ByVal value As Boolean)
                Dim root As StateButtonTool = TryCast(Me.Root, StateButtonTool)
                If root IsNot Nothing AndAlso root IsNot Me Then
                    root.Checked = value
                    Return
                End If
                m_Checked = value
                OnSharedPropsChanged()
            End Set
        End Property

    End Class

    Public Class PopupMenuSettings

        Private m_IsSideStripVisible As Infragistics.Win.DefaultableBoolean
        Private m_SideStripAppearance As Infragistics.Win.Appearance
        Private m_SideStripText As String = ""

        Public Property IsSideStripVisible() As Infragistics.Win.DefaultableBoolean
            Get
                Return m_IsSideStripVisible
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                m_IsSideStripVisible = value
            End Set
        End Property

        Public Property SideStripAppearance() As Infragistics.Win.Appearance
            Get
                If m_SideStripAppearance Is Nothing Then m_SideStripAppearance = New Infragistics.Win.Appearance()
                Return m_SideStripAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_SideStripAppearance = value
            End Set
        End Property

        Public Property SideStripText() As String
            Get
                Return m_SideStripText
            End Get
            Set(ByVal value As String)
                m_SideStripText = If(value, "")
            End Set
        End Property

    End Class

    ' A menu (on the menu bar or in another menu) or a drop-down button (on a toolbar). Its items
    ' are the Tools of the root tool of its key.
    Public Class PopupMenuTool
        Inherits ToolBase

        Private ReadOnly m_Tools As ToolsCollection
        Private ReadOnly m_Settings As New PopupMenuSettings()
        Private m_DropDownArrowStyle As DropDownArrowStyle = DropDownArrowStyle.Default

        Public Sub New(ByVal key As String)
            MyBase.New(key)
            m_Tools = New ToolsCollection(Nothing)
        End Sub

        Public ReadOnly Property Tools() As ToolsCollection
            Get
                Return m_Tools
            End Get
        End Property

        Public ReadOnly Property Settings() As PopupMenuSettings
            Get
                Return m_Settings
            End Get
        End Property

        Public Property DropDownArrowStyle() As DropDownArrowStyle
            Get
                Return m_DropDownArrowStyle
            End Get
            Set(ByVal value As DropDownArrowStyle)
                m_DropDownArrowStyle = value
            End Set
        End Property

    End Class

    ' The list of the MDI child windows, shown in the menu where the tool is placed.
    Public Class MdiWindowListTool
        Inherits ToolBase

        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

    End Class

    Public Class ToolsCollection
        Implements IEnumerable

        Private ReadOnly m_Manager As UltraToolbarsManager
        Private ReadOnly m_List As New List(Of ToolBase)

        ' manager is set for the manager's own (root) collection only.
        Friend Sub New(ByVal manager As UltraToolbarsManager)
            m_Manager = manager
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ToolBase
            Get
                Return m_List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As ToolBase
            Get
                Dim t As ToolBase = Find(key)
                If t Is Nothing Then Throw New KeyNotFoundException("No tool with the key '" & key & "'.")
                Return t
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Sub AddRange(ByVal tools() As ToolBase)
            For Each t As ToolBase In tools
                If t Is Nothing Then Continue For
                If m_Manager IsNot Nothing Then t.Manager = m_Manager
                m_List.Add(t)
            Next
            If m_Manager IsNot Nothing Then m_Manager.ToolsChanged()
        End Sub

        Friend Function Find(ByVal key As String) As ToolBase
            For Each t As ToolBase In m_List
                If String.Equals(t.Key, key, StringComparison.Ordinal) Then Return t
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function

    End Class

End Namespace
