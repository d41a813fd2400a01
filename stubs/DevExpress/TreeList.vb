' Stand-in (not the vendor's code): the tree list control, written from the calls the project
' makes. It is a TreeView whose nodes are appended with their column values; a node shows its
' first value and remembers whether it should be expanded.
Namespace DevExpress.XtraTreeList

    Public Class TreeList
        Inherits TreeView

        ''' <summary>Adds a node under parentNode (or at the top level when Nothing) showing the first value.</summary>
        Public Function AppendNode(ByVal nodeData As Object, ByVal parentNode As Nodes.TreeListNode) As Nodes.TreeListNode
            Dim node As New Nodes.TreeListNode(nodeData)
            If parentNode Is Nothing Then
                Me.Nodes.Add(node)
            Else
                parentNode.Nodes.Add(node)
                ' A node set to expand before it had children opens once it has them.
                If parentNode.Expanded Then parentNode.Expand()
            End If
            Return node
        End Function

    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes

    Public Class TreeListNode
        Inherits TreeNode

        Private m_Expanded As Boolean

        Friend Sub New(ByVal nodeData As Object)
            MyBase.New()
            Dim values() As Object = TryCast(nodeData, Object())
            If values Is Nothing Then values = New Object() {nodeData}
            Text = If(values.Length > 0 AndAlso values(0) IsNot Nothing, values(0).ToString(), "")
        End Sub

        Public Property Expanded() As Boolean
            Get
                Return m_Expanded OrElse IsExpanded
            End Get
            Set(ByVal value As Boolean)
                m_Expanded = value
                If value Then Expand() Else Collapse()
            End Set
        End Property

    End Class

End Namespace
