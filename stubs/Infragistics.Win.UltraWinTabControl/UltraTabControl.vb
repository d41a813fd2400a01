' Stand-in (not the vendor's code): the tab control of Infragistics.Win.UltraWinTabControl, written
' from the calls the project makes. It is a Windows Forms TabControl: each UltraTab shows its
' UltraTabPageControl (a TabPage) under the tab's text, and a tab that is made invisible leaves the
' tab strip until it is made visible again, in its place among the others.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinTabControl

    Public Class UltraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Private ReadOnly m_Tabs As UltraTabsCollection
        Private m_SharedControlsPage As UltraTabSharedControlsPage
        Private m_Initializing As Boolean

        Public Sub New()
            MyBase.New()
            m_Tabs = New UltraTabsCollection(Me)
        End Sub

        Public ReadOnly Property Tabs() As UltraTabsCollection
            Get
                Return m_Tabs
            End Get
        End Property

        ' The page whose controls belong to every tab. It is no tab of its own, so it leaves the
        ' tab strip that Controls.Add put it on.
        Public Property SharedControlsPage() As UltraTabSharedControlsPage
            Get
                Return m_SharedControlsPage
            End Get
            Set(ByVal value As UltraTabSharedControlsPage)
                m_SharedControlsPage = value
                If value IsNot Nothing AndAlso TabPages.Contains(value) Then TabPages.Remove(value)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            SyncPages()
        End Sub

        ' Puts the pages of the visible tabs on the strip, in the order of the tabs, and keeps the
        ' selected page where it is still shown.
        Friend Sub SyncPages()
            If m_Initializing Then Return
            Dim selected As TabPage = SelectedTab
            Dim wanted As New List(Of TabPage)
            For Each t As UltraTab In m_Tabs
                If t.Visible AndAlso t.TabPage IsNot Nothing Then wanted.Add(t.TabPage)
            Next
            Dim same As Boolean = (wanted.Count = TabPages.Count)
            If same Then
                For i As Integer = 0 To wanted.Count - 1
                    If TabPages(i) IsNot wanted(i) Then same = False : Exit For
                Next
            End If
            If Not same Then
                SuspendLayout()
                TabPages.Clear()
                For Each p As TabPage In wanted
                    TabPages.Add(p)
                Next
                ResumeLayout()
            End If
            If selected IsNot Nothing AndAlso wanted.Contains(selected) Then SelectedTab = selected
        End Sub

    End Class

    Public Class UltraTab

        Private m_Owner As UltraTabControl
        Private m_TabPage As UltraTabPageControl
        Private m_Text As String = ""
        Private m_Visible As Boolean = True

        Public Sub New()
        End Sub

        Friend Property Owner() As UltraTabControl
            Get
                Return m_Owner
            End Get
            Set(ByVal value As UltraTabControl)
                m_Owner = value
            End Set
        End Property

        Public Property TabPage() As UltraTabPageControl
            Get
                Return m_TabPage
            End Get
            Set(ByVal value As UltraTabPageControl)
                m_TabPage = value
                If value IsNot Nothing Then value.Text = m_Text
                If m_Owner IsNot Nothing Then m_Owner.SyncPages()
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                If m_TabPage IsNot Nothing Then m_TabPage.Text = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If m_Visible = value Then Return
                m_Visible = value
                If m_Owner IsNot Nothing Then m_Owner.SyncPages()
            End Set
        End Property

    End Class

    Public Class UltraTabsCollection
        Implements IEnumerable

        Private ReadOnly m_Owner As UltraTabControl
        Private ReadOnly m_List As New List(Of UltraTab)

        Friend Sub New(ByVal owner As UltraTabControl)
            m_Owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTab
            Get
                Return m_List(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Sub AddRange(ByVal tabs() As UltraTab)
            For Each t As UltraTab In tabs
                t.Owner = m_Owner
                m_List.Add(t)
            Next
            m_Owner.SyncPages()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function

    End Class

    ' The page of one tab: a TabPage that holds the tab's controls.
    Public Class UltraTabPageControl
        Inherits TabPage

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    ' The page of the controls that every tab shows; it is no tab of its own.
    Public Class UltraTabSharedControlsPage
        Inherits UltraTabPageControl

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

End Namespace
