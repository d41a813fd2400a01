' Stand-in (not the vendor's code): the panes of Infragistics.Win.UltraWinDock, written from the
' calls the project makes. A DockAreaPane is one docked (or floating) area of the window; its
' DockableControlPanes each show one control. Closing, opening and re-docking them is done by the
' UltraDockManager that owns them (see UltraDockManager.vb).
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinDock

    Public Enum DockedLocation
        Floating = 0
        DockedLeft = 1
        DockedRight = 2
        DockedTop = 3
        DockedBottom = 4
    End Enum

    Public Enum CaptionStyle
        [Default] = 0
        Standard = 1
        Small = 2
    End Enum

    Public Enum ChildPaneStyle
        [Default] = 0
        SlidingGroup = 1
        TabGroup = 2
        HorizontalSplit = 3
        VerticalSplit = 4
    End Enum

    Public Class BeforeDockChangeEventArgs
        Inherits CancelEventArgs

        Private ReadOnly m_Pane As DockablePaneBase
        Private ReadOnly m_NewDockedLocation As DockedLocation

        Public Sub New(ByVal pane As DockablePaneBase, ByVal newDockedLocation As DockedLocation)
            m_Pane = pane
            m_NewDockedLocation = newDockedLocation
        End Sub

        Public ReadOnly Property Pane() As DockablePaneBase
            Get
                Return m_Pane
            End Get
        End Property

        Public ReadOnly Property NewDockedLocation() As DockedLocation
            Get
                Return m_NewDockedLocation
            End Get
        End Property

    End Class

    Public Delegate Sub BeforeDockChangeEventHandler(ByVal sender As Object, ByVal e As BeforeDockChangeEventArgs)

    Public Class DockablePaneSettings

        Private ReadOnly m_Appearances As New Dictionary(Of String, Infragistics.Win.Appearance)
        Private m_AllowClose As Infragistics.Win.DefaultableBoolean
        Private m_AllowMinimize As Infragistics.Win.DefaultableBoolean
        Private m_CanDisplayAsMdiChild As Infragistics.Win.DefaultableBoolean

        Private Function GetApp(ByVal name As String) As Infragistics.Win.Appearance
            Dim a As Infragistics.Win.Appearance = Nothing
            If Not m_Appearances.TryGetValue(name, a) Then
                a = New Infragistics.Win.Appearance()
                m_Appearances(name) = a
            End If
            Return a
        End Function

        Friend Function HasApp(ByVal name As String) As Boolean
            Return m_Appearances.ContainsKey(name)
        End Function

        Public Property ActiveCaptionAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("ActiveCaption")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("ActiveCaption") = value
            End Set
        End Property

        Public Property ActivePaneAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("ActivePane")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("ActivePane") = value
            End Set
        End Property

        Public Property ActiveSlidingGroupAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("ActiveSlidingGroup")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("ActiveSlidingGroup") = value
            End Set
        End Property

        Public Property ActiveTabAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("ActiveTab")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("ActiveTab") = value
            End Set
        End Property

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("Appearance")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("Appearance") = value
            End Set
        End Property

        Public Property CaptionAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("Caption")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("Caption") = value
            End Set
        End Property

        Public Property HotTrackingCaptionAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("HotTrackingCaption")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("HotTrackingCaption") = value
            End Set
        End Property

        Public Property HotTrackingSlidingGroupAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("HotTrackingSlidingGroup")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("HotTrackingSlidingGroup") = value
            End Set
        End Property

        Public Property HotTrackingTabAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("HotTrackingTab")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("HotTrackingTab") = value
            End Set
        End Property

        Public Property PaneAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("Pane")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("Pane") = value
            End Set
        End Property

        Public Property SlidingGroupAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("SlidingGroup")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("SlidingGroup") = value
            End Set
        End Property

        Public Property TabAppearance() As Infragistics.Win.Appearance
            Get
                Return GetApp("Tab")
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_Appearances("Tab") = value
            End Set
        End Property

        ' False hides the close button of the pane's caption.
        Public Property AllowClose() As Infragistics.Win.DefaultableBoolean
            Get
                Return m_AllowClose
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                m_AllowClose = value
            End Set
        End Property

        Public Property AllowMinimize() As Infragistics.Win.DefaultableBoolean
            Get
                Return m_AllowMinimize
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                m_AllowMinimize = value
            End Set
        End Property

        Public Property CanDisplayAsMdiChild() As Infragistics.Win.DefaultableBoolean
            Get
                Return m_CanDisplayAsMdiChild
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                m_CanDisplayAsMdiChild = value
            End Set
        End Property

    End Class

    Public MustInherit Class DockablePaneBase

        Private ReadOnly m_Key As Guid
        Private ReadOnly m_Settings As New DockablePaneSettings()
        Private m_Text As String = ""
        Private m_Closed As Boolean
        Private m_Size As Size
        Private m_Manager As UltraDockManager

        Protected Sub New(ByVal key As Guid)
            m_Key = key
        End Sub

        Public ReadOnly Property Key() As Guid
            Get
                Return m_Key
            End Get
        End Property

        Friend Property Manager() As UltraDockManager
            Get
                Return m_Manager
            End Get
            Set(ByVal value As UltraDockManager)
                m_Manager = value
            End Set
        End Property

        Public ReadOnly Property Settings() As DockablePaneSettings
            Get
                Return m_Settings
            End Get
        End Property

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                If m_Manager IsNot Nothing Then m_Manager.PaneTextChanged(Me)
            End Set
        End Property

        Public Property Closed() As Boolean
            Get
                Return m_Closed
            End Get
            Set(ByVal value As Boolean)
                If m_Closed = value Then Return
                m_Closed = value
                If m_Manager IsNot Nothing Then m_Manager.UpdateLayout()
            End Set
        End Property

        Public Property Size() As Size
            Get
                Return m_Size
            End Get
            Set(ByVal value As Size)
                m_Size = value
            End Set
        End Property

        Public Sub Close()
            Closed = True
        End Sub

    End Class

    ' A pane that shows one control.
    Public Class DockableControlPane
        Inherits DockablePaneBase

        Private ReadOnly m_ParentKey As Guid
        Private ReadOnly m_FloatingParentKey As Guid
        Private m_Control As Control
        Private m_OriginalControlBounds As Rectangle
        Private m_Area As DockAreaPane

        Public Sub New(ByVal key As Guid, ByVal floatingParentKey As Guid, ByVal floatingIndex As Integer, ByVal dockedParentKey As Guid, ByVal dockedIndex As Integer)
            MyBase.New(key)
            m_FloatingParentKey = floatingParentKey
            m_ParentKey = dockedParentKey
        End Sub

        Public Property Control() As Control
            Get
                Return m_Control
            End Get
            Set(ByVal value As Control)
                m_Control = value
            End Set
        End Property

        Public Property OriginalControlBounds() As Rectangle
            Get
                Return m_OriginalControlBounds
            End Get
            Set(ByVal value As Rectangle)
                m_OriginalControlBounds = value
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

        ' Shown: neither the pane nor its area is closed.
        Public ReadOnly Property IsVisible() As Boolean
            Get
                If Closed Then Return False
                If m_Area IsNot Nothing AndAlso m_Area.Closed Then Return False
                Return True
            End Get
        End Property

    End Class

    ' One area of docked panes along a side of the host control, or a floating window.
    Public Class DockAreaPane
        Inherits DockablePaneBase

        Private ReadOnly m_Panes As DockablePanesCollection
        Private m_DockedLocation As DockedLocation
        Private m_FloatingLocation As Point
        Private m_ChildPaneStyle As ChildPaneStyle

        Public Sub New(ByVal dockedLocation As DockedLocation, ByVal key As Guid)
            MyBase.New(key)
            m_DockedLocation = dockedLocation
            m_Panes = New DockablePanesCollection(Me)
        End Sub

        Public ReadOnly Property DockedLocation() As DockedLocation
            Get
                Return m_DockedLocation
            End Get
        End Property

        Friend Sub SetDockedLocation(ByVal value As DockedLocation)
            m_DockedLocation = value
        End Sub

        Public Property FloatingLocation() As Point
            Get
                Return m_FloatingLocation
            End Get
            Set(ByVal value As Point)
                m_FloatingLocation = value
            End Set
        End Property

        Public Property ChildPaneStyle() As ChildPaneStyle
            Get
                Return m_ChildPaneStyle
            End Get
            Set(ByVal value As ChildPaneStyle)
                m_ChildPaneStyle = value
            End Set
        End Property

        Public ReadOnly Property Panes() As DockablePanesCollection
            Get
                Return m_Panes
            End Get
        End Property

    End Class

    ' The list the panes of an area and the areas of a manager are: by position, count and
    ' enumeration; each adds to it in its own AddRange.
    Public MustInherit Class PaneList(Of T)
        Implements IEnumerable

        Protected ReadOnly m_List As New List(Of T)

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return m_List(index)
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

    Public Class DockablePanesCollection
        Inherits PaneList(Of DockablePaneBase)

        Private ReadOnly m_Area As DockAreaPane

        Friend Sub New(ByVal area As DockAreaPane)
            m_Area = area
        End Sub

        Public Sub AddRange(ByVal panes() As DockablePaneBase)
            For Each p As DockablePaneBase In panes
                If p Is Nothing Then Continue For
                Dim cp As DockableControlPane = TryCast(p, DockableControlPane)
                If cp IsNot Nothing Then cp.Area = m_Area
                p.Manager = m_Area.Manager
                m_List.Add(p)
            Next
            If m_Area.Manager IsNot Nothing Then m_Area.Manager.UpdateLayout()
        End Sub

    End Class

    Public Class DockAreasCollection
        Inherits PaneList(Of DockAreaPane)

        Private ReadOnly m_Manager As UltraDockManager

        Friend Sub New(ByVal manager As UltraDockManager)
            m_Manager = manager
        End Sub

        Public Sub AddRange(ByVal areas() As DockAreaPane)
            For Each a As DockAreaPane In areas
                If a Is Nothing Then Continue For
                a.Manager = m_Manager
                For Each p As DockablePaneBase In a.Panes
                    p.Manager = m_Manager
                Next
                m_List.Add(a)
            Next
            m_Manager.UpdateLayout()
        End Sub

    End Class

    ' The control panes of all areas, in the order of the areas and their panes.
    Public Class ControlPanesCollection
        Implements IEnumerable

        Private ReadOnly m_Manager As UltraDockManager

        Friend Sub New(ByVal manager As UltraDockManager)
            m_Manager = manager
        End Sub

        Private Function All() As List(Of DockableControlPane)
            Dim list As New List(Of DockableControlPane)
            For Each a As DockAreaPane In m_Manager.DockAreas
                For Each p As DockablePaneBase In a.Panes
                    Dim cp As DockableControlPane = TryCast(p, DockableControlPane)
                    If cp IsNot Nothing Then list.Add(cp)
                Next
            Next
            Return list
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As DockableControlPane
            Get
                Return All()(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return All().Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function

    End Class

End Namespace
