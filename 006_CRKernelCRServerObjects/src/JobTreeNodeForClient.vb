Imports System.Runtime.Serialization

''' <summary>
''' Carries a tree of TreeNodes (the job folders of FILEIO_GETJOBSTREENODES) to the client as a
''' TreeNode. Mono writes a TreeNode's children under names that its own reader and .NET's don't
''' read, so a tree written by Mono as it stands would reach the client without its folders and
''' jobs; this writes each node under the names both read (the tag as "Tag" for Mono, "UserData"
''' for .NET).
''' </summary>
<Serializable()> Friend Class JobTreeNodeForClient
    Implements ISerializable

    Private ReadOnly m_Node As TreeNode

    Public Sub New(ByVal node As TreeNode)
        m_Node = node
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.SetType(GetType(TreeNode))
        info.AddValue("Text", m_Node.Text)
        info.AddValue("IsChecked", m_Node.Checked)
        info.AddValue("ImageIndex", m_Node.ImageIndex)
        info.AddValue("SelectedImageIndex", m_Node.SelectedImageIndex)
        info.AddValue("ChildCount", m_Node.Nodes.Count)
        For i As Integer = 0 To m_Node.Nodes.Count - 1
            info.AddValue("children" & i, New JobTreeNodeForClient(m_Node.Nodes(i)), GetType(TreeNode))
        Next
        If m_Node.Tag IsNot Nothing Then
            info.AddValue("Tag", m_Node.Tag, m_Node.Tag.GetType())
            info.AddValue("UserData", m_Node.Tag, m_Node.Tag.GetType())
        End If
    End Sub
End Class
