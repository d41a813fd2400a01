' Models a tree of directory and file entries for serialization. Each ValtaTecDirectoryNode
' carries its path, name parts, a directory-or-file type, a date stamp, a free Tag, and its own
' child collection, so nodes nest to any depth. ValtaTecDirectoryNodes wraps CollectionBase and
' works on InnerList directly, offering lookup and removal by full path, by node reference or by
' index.
Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Collections
Imports System.Collections.Generic

<Serializable()> _
Public Class ValtaTecDirectoryNode
    Private m_FullPath As String = ""
    Private m_Name As String = ""
    Private m_FileName As String = ""
    Private m_Extension As String = ""
    Private m_Type As NodeTypes = NodeTypes.Directory
    ''' <summary>
    ''' Every node starts with its own empty child collection, so Nodes is not Nothing unless a
    ''' caller assigns Nothing through the setter.
    ''' </summary>
    Private m_Nodes As New ValtaTecDirectoryNodes
    ''' <summary>
    ''' With binary serialization, whatever object is placed here must itself be serializable or the
    ''' whole tree fails to serialize.
    ''' </summary>
    Private m_Tag As Object = Nothing
    ''' <summary>
    ''' Defaults to the moment the node object is constructed.
    ''' </summary>
    Private m_Date As Date = Now()
    Private m_RelativePath As String = ""

    Public Enum NodeTypes
        Directory
        File
    End Enum

    Public Property FullPath() As String
        Get
            Return m_FullPath
        End Get
        Set(ByVal Value As String)
            m_FullPath = Value
        End Set
    End Property

    Public Property RelativePath() As String
        Get
            Return m_RelativePath
        End Get
        Set(ByVal Value As String)
            m_RelativePath = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property

    Public Property Extension() As String
        Get
            Return m_Extension
        End Get
        Set(ByVal Value As String)
            m_Extension = Value
        End Set
    End Property

    Public Property Type() As NodeTypes
        Get
            Return m_Type
        End Get
        Set(ByVal Value As NodeTypes)
            m_Type = Value
        End Set
    End Property

    Public Property Nodes() As ValtaTecDirectoryNodes
        Get
            Return m_Nodes
        End Get
        Set(ByVal Value As ValtaTecDirectoryNodes)
            m_Nodes = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal Value As Object)
            m_Tag = Value
        End Set
    End Property

    Public Property DateStamp() As Date
        Get
            Return m_Date
        End Get
        Set(ByVal Value As Date)
            m_Date = Value
        End Set
    End Property

End Class

<Serializable(), XmlInclude(GetType(ValtaTecDirectoryNode))> _
Public Class ValtaTecDirectoryNodes
    Inherits CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' CType throws InvalidCastException when Value is not a ValtaTecDirectoryNode.
    ''' </summary>
    Public Overloads Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, ValtaTecDirectoryNode))
    End Sub

    Public Overloads Function Add(ByVal Value As ValtaTecDirectoryNode) As ValtaTecDirectoryNode
        InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Index must lie between 0 and the current count, else ArrayList throws
    ''' ArgumentOutOfRangeException; later items shift up by one.
    ''' </summary>
    Public Overloads Sub Insert(ByVal InsertAtIndex As Integer, ByVal Value As ValtaTecDirectoryNode)
        InnerList.Insert(InsertAtIndex, Value)
    End Sub

    Public Function NodeCount() As Integer
        Return Me.InnerList.Count
    End Function

    Public Default Property Item(ByVal idx As Integer) As ValtaTecDirectoryNode
        Get
            Return CType(InnerList.Item(idx), ValtaTecDirectoryNode)
        End Get
        Set(ByVal value As ValtaTecDirectoryNode)
            InnerList.Item(idx) = value
        End Set
    End Property

    ''' <summary>
    ''' Linear scan that keeps going after a match, so with duplicate paths the last node wins: for
    ''' paths A, B, A it returns the node at index 2. Returns Nothing when no path matches.
    ''' </summary>
    Public Function ItemData(ByVal FullPath As String) As ValtaTecDirectoryNode
        Dim wItemdata As ValtaTecDirectoryNode = Nothing
        Dim wIndex As Integer = -1


        For Each wItemdata In InnerList
            If wItemdata.FullPath = FullPath Then
                wIndex = InnerList.IndexOf(wItemdata)
            End If
        Next

        If wIndex = -1 Then Return Nothing

        wItemdata = CType(InnerList.Item(wIndex), ValtaTecDirectoryNode)

        Return wItemdata

    End Function

    ''' <summary>
    ''' If dn is not in the list, IndexOf gives -1 and the indexer throws
    ''' ArgumentOutOfRangeException instead of returning Nothing.
    ''' </summary>
    Public Function ItemData(ByVal dn As ValtaTecDirectoryNode) As ValtaTecDirectoryNode
        Dim wIndex As Integer


        wIndex = InnerList.IndexOf(dn)

        Return CType(InnerList.Item(wIndex), ValtaTecDirectoryNode)

    End Function

    ''' <summary>
    ''' Matches by reference, since the node type does not override Equals; returns -1 when absent.
    ''' </summary>
    Public Function IndexOf(ByVal dn As ValtaTecDirectoryNode) As Integer
        Dim wIndex As Integer


        wIndex = InnerList.IndexOf(dn)

        Return wIndex

    End Function
    ''' <summary>
    ''' ArrayList.Remove drops only the first occurrence and does nothing when dn is absent.
    ''' </summary>
    Public Overloads Sub Remove(ByVal dn As ValtaTecDirectoryNode)
        InnerList.Remove(dn)
        Return
    End Sub
    ''' <summary>
    ''' Same last-match scan as ItemData by path; removes at most one node and returns quietly when
    ''' none matches.
    ''' </summary>
    Public Overloads Sub Remove(ByVal FullPath As String)
        Dim wIndex As Integer = -1
        Dim wItemdata As ValtaTecDirectoryNode
        For Each wItemdata In InnerList
            If wItemdata.FullPath = FullPath Then
                wIndex = InnerList.IndexOf(wItemdata)
            End If
        Next

        If wIndex = -1 Then Return

        wItemdata = CType(InnerList.Item(wIndex), ValtaTecDirectoryNode)
        If Not wItemdata Is Nothing Then
            InnerList.Remove(wItemdata)
        End If
        Return
    End Sub

    ''' <summary>
    ''' An out-of-range Index throws. Removal is by reference, so if one node object sits at
    ''' positions 0 and 3, Remove(3) deletes the entry at 0.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Index As Integer)
        Dim wItemdata As ValtaTecDirectoryNode = CType(InnerList.Item(Index), ValtaTecDirectoryNode)
        If Not wItemdata Is Nothing Then
            InnerList.Remove(wItemdata)
        End If
    End Sub

End Class
