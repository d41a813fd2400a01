' Stand-in (not the vendor's code): the tree of Infragistics.Win.UltraWinTree. The project only
' imports this namespace and calls nothing in it, so the tree is a plain Windows Forms TreeView and
' its nodes are TreeNodes.
Namespace Infragistics.Win.UltraWinTree

    Public Class UltraTree
        Inherits TreeView

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    Public Class UltraTreeNode
        Inherits TreeNode

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

End Namespace
