Imports System.ComponentModel

' The designer forms name this type LanraTor.CRMultiSelectTreeView (JobPromo), so it stands in
' namespace LanraTor rather than in this part's root namespace.
Namespace Global.LanraTor

    ''' <summary>
    ''' A tree view in which several nodes can be selected: a click selects one node, Ctrl+click adds
    ''' or removes a node, Shift+click selects the nodes between the last one clicked and this one.
    ''' SelectedNodes holds the selection in the order it was made; selected nodes are drawn
    ''' highlighted. With SelectAllChildNodesOnSelection set, selecting a node also selects all nodes
    ''' below it.
    ''' </summary>
    Public Class CRMultiSelectTreeView
        Inherits System.Windows.Forms.TreeView

        Private m_SelectedNodes As ArrayList = New SelectionList
        Private m_SelectAllChildNodesOnSelection As Boolean = False
        Private m_LastNode As TreeNode = Nothing

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New()
            If Not container Is Nothing Then container.Add(Me)
        End Sub

        Public Property SelectedNodes() As ArrayList
            Get
                Return m_SelectedNodes
            End Get
            Set(ByVal Value As ArrayList)
                UnpaintNodes()
                m_SelectedNodes = New SelectionList
                If Not Value Is Nothing Then m_SelectedNodes.AddRange(Value)
                RefreshSelectedNodes()
            End Set
        End Property

        Public Property SelectAllChildNodesOnSelection() As Boolean
            Get
                Return m_SelectAllChildNodesOnSelection
            End Get
            Set(ByVal Value As Boolean)
                m_SelectAllChildNodesOnSelection = Value
            End Set
        End Property

        ''' <summary>
        ''' Adds to count the nodes, from node down, that are selected and have no child nodes.
        ''' </summary>
        Public Sub CountSelectedNodesWithNoChildren(ByVal node As TreeNode, ByRef count As Integer)
            If node Is Nothing Then Exit Sub
            If node.Nodes.Count = 0 Then
                If m_SelectedNodes.Contains(node) Then count += 1
                Exit Sub
            End If
            For Each child As TreeNode In node.Nodes
                CountSelectedNodesWithNoChildren(child, count)
            Next
        End Sub

        ''' <summary>
        ''' Adds every node below node (not node itself) to list, parents before their children.
        ''' </summary>
        Public Sub GetAllChildNodesRecursively(ByVal node As TreeNode, ByVal list As ArrayList)
            If node Is Nothing Or list Is Nothing Then Exit Sub
            For Each child As TreeNode In node.Nodes
                list.Add(child)
                GetAllChildNodesRecursively(child, list)
            Next
        End Sub

        ''' <summary>
        ''' Draws the nodes of SelectedNodes highlighted and every other node plain.
        ''' </summary>
        Public Sub RefreshSelectedNodes()
            For Each n As TreeNode In AllNodes()
                If m_SelectedNodes.Contains(n) Then
                    n.BackColor = SystemColors.Highlight
                    n.ForeColor = SystemColors.HighlightText
                Else
                    n.BackColor = Me.BackColor
                    n.ForeColor = Me.ForeColor
                End If
            Next
        End Sub

        ''' <summary>
        ''' The path of the selected folders above node, from the highest selected one down to node's
        ''' parent, joined with the tree's separator; "" when node's parent is not selected. A job
        ''' dragged with its selected folder "A\B" so keeps "A\B" under the folder it is dropped on.
        ''' </summary>
        Public Function BuildSelectedParentPath(ByVal node As TreeNode) As String
            Dim path As String = ""
            If node Is Nothing Then Return path
            Dim p As TreeNode = node.Parent
            While Not p Is Nothing AndAlso m_SelectedNodes.Contains(p)
                If path = "" Then
                    path = p.Text
                Else
                    path = p.Text & Me.PathSeparator & path
                End If
                p = p.Parent
            End While
            Return path
        End Function

        Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
            MyBase.OnBeforeSelect(e)
            ' The tree's own single selection would paint over the highlight this control draws.
            If (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) <> 0 Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim node As TreeNode = Me.GetNodeAt(e.X, e.Y)
            If Not node Is Nothing AndAlso e.X >= node.Bounds.Left - 20 Then
                SelectByClick(node, Control.ModifierKeys)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            ' Moving with the arrow keys selects the node reached.
            If Not Me.SelectedNode Is Nothing AndAlso (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then
                SelectByClick(Me.SelectedNode, e.Modifiers)
            End If
        End Sub

        Private Sub SelectByClick(ByVal node As TreeNode, ByVal modifiers As Keys)
            UnpaintNodes()
            If (modifiers And Keys.Control) = Keys.Control Then
                If m_SelectedNodes.Contains(node) Then
                    m_SelectedNodes.Remove(node)
                Else
                    AddNode(node)
                End If
            ElseIf (modifiers And Keys.Shift) = Keys.Shift AndAlso Not m_LastNode Is Nothing Then
                ' Nodes between the two, in the order the tree shows them, when both are visible.
                Dim a As Integer = -1, b As Integer = -1, i As Integer = 0
                Dim visible As New ArrayList
                For Each n As TreeNode In AllNodes()
                    If n.IsVisible Or n Is node Or n Is m_LastNode Then
                        If n Is m_LastNode Then a = visible.Count
                        If n Is node Then b = visible.Count
                        visible.Add(n)
                    End If
                Next
                If a >= 0 And b >= 0 Then
                    For i = Math.Min(a, b) To Math.Max(a, b)
                        AddNode(CType(visible(i), TreeNode))
                    Next
                Else
                    AddNode(node)
                End If
            Else
                m_SelectedNodes.Clear()
                AddNode(node)
            End If
            If (modifiers And Keys.Shift) <> Keys.Shift Then m_LastNode = node
            RefreshSelectedNodes()
        End Sub

        Private Sub AddNode(ByVal node As TreeNode)
            If Not m_SelectedNodes.Contains(node) Then m_SelectedNodes.Add(node)
            If m_SelectAllChildNodesOnSelection Then
                Dim children As New ArrayList
                GetAllChildNodesRecursively(node, children)
                For Each c As TreeNode In children
                    If Not m_SelectedNodes.Contains(c) Then m_SelectedNodes.Add(c)
                Next
            End If
        End Sub

        Private Sub UnpaintNodes()
            For Each n As TreeNode In m_SelectedNodes
                If Not n Is Nothing Then
                    n.BackColor = Me.BackColor
                    n.ForeColor = Me.ForeColor
                End If
            Next
        End Sub

        ''' <summary>The selection; reading past its end gives Nothing, as callers test SelectedNodes(0) for "none".</summary>
        Private Class SelectionList
            Inherits ArrayList

            Default Public Overrides Property Item(ByVal index As Integer) As Object
                Get
                    If index >= Count Then Return Nothing
                    Return MyBase.Item(index)
                End Get
                Set(ByVal Value As Object)
                    MyBase.Item(index) = Value
                End Set
            End Property
        End Class

        Private Function AllNodes() As ArrayList
            Dim list As New ArrayList
            For Each n As TreeNode In Me.Nodes
                list.Add(n)
                GetAllChildNodesRecursively(n, list)
            Next
            Return list
        End Function

    End Class

End Namespace
