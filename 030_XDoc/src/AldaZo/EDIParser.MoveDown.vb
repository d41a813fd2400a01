' Moves the segment under the tree's clicked node one place down, first in its parent segment's or
' message's Segments collection and then among the tree nodes. The click handler works on the
' clickedNode field and reorders the tree only when the collection's MoveDown returns True, so the
' model and the view keep the same order. CountNodes gives the sibling count that limits the move.
Imports System
Imports System.Windows.Forms
Imports XDoc.AldaZo.TemplatesDLL
Imports System.Data.SqlClient
Imports RTL
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports LanraTor
Imports EvmeLio.PelroDor.EvmeLio
Imports EvmeLio.PelroDor.EDISystem


Namespace AldaZo
Partial Public Class EDIParser
    Inherits System.Windows.Forms.Form

    Public Enum RunAsTypes As Integer
        AsLocal = 0
        AsJob = 1
    End Enum

    Private Structure mapStruct
        Public mapColumn As String
        Public ediColumn As String
        Public ediColumnDesc As String
    End Structure

    Private Sub cmnuMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuMoveDown.Click
        Dim result As Boolean
        Dim oldIndex As Integer
        Dim newParent As TreeNode
        Dim Segment As EvmeLio.PelroDor.EvmeLio.Segment


        If Not clickedNode Is Nothing Then

            ' This is an exact type comparison, so a Tag whose type derives from Segment does not
            ' pass here, unlike the TypeOf tests on the parent below.
            If clickedNode.Tag.GetType() Is GetType(EvmeLio.PelroDor.EvmeLio.Segment) Then
                Segment = CType(clickedNode.Tag, EvmeLio.PelroDor.EvmeLio.Segment)

                If Not clickedNode.Parent Is Nothing Then
                    If TypeOf clickedNode.Parent.Tag Is EvmeLio.PelroDor.EvmeLio.Segment Then
                        ' The parent's own Segments collection decides whether the move happens.
                        ' result stays False when the parent tag is neither a Segment nor a
                        ' Message, and then the tree is left unchanged.
                        result = CType(clickedNode.Parent.Tag, EvmeLio.PelroDor.EvmeLio.Segment).Segments.MoveDown(Segment)
                    End If
                    If TypeOf clickedNode.Parent.Tag Is EvmeLio.PelroDor.EvmeLio.Message Then
                        result = CType(clickedNode.Parent.Tag, EvmeLio.PelroDor.EvmeLio.Message).Segments.MoveDown(Segment)
                    End If
                End If

                If result Then
                    Try
                        sTree.BeginUpdate()

                        oldIndex = clickedNode.Index
                        newParent = clickedNode.Parent

                        ' The last child cannot move down. With three siblings CountNodes gives 3,
                        ' so only indexes 0 and 1 move, and index 2 fails 2 < 2.
                        If oldIndex < (CountNodes(newParent) - 1) Then
                            Dim movedNode As TreeNode = newParent.Nodes(oldIndex)
                            Dim nextNode As TreeNode = newParent.Nodes(oldIndex + 1)
                            If Not newParent Is Nothing Then
                                ' Removing the node before inserting it puts it after its old next
                                ' sibling. From index 1 the node is removed, the old index 2
                                ' shifts to 1, and the node goes back in at 2.
                                newParent.Nodes.RemoveAt(oldIndex)
                                newParent.Nodes.Insert(oldIndex + 1, movedNode)
                                sTree.SelectedNode = movedNode
                            End If
                        End If

                    Catch ex As Exception
                    Finally
                        ' EndUpdate runs in Finally, so the tree's redraw is not left suspended if
                        ' the reorder throws.
                        sTree.EndUpdate()
                    End Try
                End If

                Application.DoEvents()

                ' This runs whenever the clicked node holds a Segment, even when MoveDown returned
                ' False.
                LoadMappingsList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts only direct children by enumerating Nodes. It returns 0 for a Nothing parent, and
    ''' then the bounds check in the click handler is false.
    ''' </summary>
    Private Function CountNodes(ByVal ParentNode As TreeNode) As Integer
        Dim iCount As Integer
        Dim tn As TreeNode

        iCount = 0
        If Not ParentNode Is Nothing Then
            If Not ParentNode.Nodes Is Nothing Then
                For Each tn In ParentNode.Nodes
                    iCount = iCount + 1
                Next
            End If
        End If

        Return iCount
    End Function
End Class
End Namespace
