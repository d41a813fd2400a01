' Provides a typed list of SQLStatement objects on top of CollectionBase, with lookup and removal
' either by reference, by position or by SQL text. Text matching upper-cases both sides, so it
' ignores case. The public Add method and the Integer indexer are the members XmlSerializer uses
' to rebuild the list when it reads a file.
Option Strict On
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.soap
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()> Public Class SQLStatementCollection
    Inherits CollectionBase
    Public Function Add(ByVal Value As SQLStatement) As SQLStatement
        InnerList.Add(Value)
        Return Value
    End Function


    ''' <summary>
    ''' AddRange copies references, so both collections then share the same statement objects.
    ''' </summary>
    Public Sub AppendCollection(ByVal Objects As SQLStatementCollection)
        InnerList.AddRange(Objects)
    End Sub

    ''' <summary>
    ''' Builds a new SQLStatement for each entry and copies SQL, ErrorAction and Description into
    ''' it. Changes to the clone do not reach the original objects.
    ''' </summary>
    Public Function Clone() As SQLStatementCollection
        Dim Objects As New SQLStatementCollection
        Try
            For Each MyObject As SQLStatement In InnerList
                Dim NewObject As New SQLStatement
                NewObject.SQL = MyObject.SQL
                NewObject.ErrorAction = MyObject.ErrorAction
                NewObject.Description = MyObject.Description
                Objects.Add(NewObject)
            Next
        Catch ex As Exception
            Throw ex
        Finally
            If (Objects Is Nothing) Then
                Objects = New SQLStatementCollection
            End If
        End Try
        Return Objects
    End Function

    Public Function ObjectCount() As Integer
        Return (InnerList.Count)
    End Function

    ''' <summary>
    ''' An index outside 0 to Count-1 makes the inner ArrayList throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property Item(ByVal Idx As Integer) As SQLStatement
        Get
            Return (CType(InnerList(Idx), SQLStatement))
        End Get
        Set(ByVal Value As SQLStatement)
            InnerList(Idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans the whole list and keeps the last statement whose text matches. It returns Nothing
    ''' when no statement matches. For example, "select 1" matches "SELECT 1".
    ''' </summary>
    Public Function ItemData(ByVal SQL As String) As SQLStatement
        Dim iPos As Integer = -1
        For Each myref As SQLStatement In InnerList
            If myref.SQL.ToUpper = SQL.ToUpper Then
                iPos = InnerList.IndexOf(myref)
            End If
        Next
        If iPos <> -1 Then
            ItemData = CType(InnerList.Item(iPos), SQLStatement)
        Else
            ItemData = Nothing
        End If
    End Function

    Public Function IndexOf(ByVal TheObject As SQLStatement) As Integer
        Dim Index As Integer = InnerList.IndexOf(TheObject)
        IndexOf = Index
    End Function

    ''' <summary>
    ''' Returns -1 when nothing matches. InnerList.IndexOf returns the first position that holds the
    ''' matched object, so an object stored twice reports its earlier position.
    ''' </summary>
    Public Function IndexOf(ByVal SQL As String) As Integer
        Dim iPos As Integer = -1
        For Each myref As SQLStatement In InnerList
            If myref.SQL.ToUpper = SQL.ToUpper Then
                iPos = InnerList.IndexOf(myref)
            End If
        Next
        Return (iPos)
    End Function

    Public Sub Remove(ByVal TheObject As SQLStatement)
        InnerList.Remove(TheObject)
    End Sub

    ''' <summary>
    ''' Returns True only when a matching statement was found and removed. When several statements
    ''' match, the last one found is the one removed.
    ''' </summary>
    Public Function Remove(ByVal SQL As String) As Boolean
        Dim bRes As Boolean = True
        Dim idx As Integer = -1
        For Each myref As SQLStatement In InnerList
            If myref.SQL.ToUpper = SQL.ToUpper Then
                idx = InnerList.IndexOf(myref)
            End If
        Next
        Dim item As SQLStatement = Nothing
        If idx <> -1 Then
            item = CType(InnerList.Item(idx), SQLStatement)
        End If
        If Not item Is Nothing Then
            InnerList.Remove(item)
        Else
            bRes = False
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' The item at Index is looked up first and then removed by reference. If the same object also
    ''' sits at an earlier position, that earlier copy is the one removed.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim item As SQLStatement = CType(InnerList.Item(Index), SQLStatement)
        If Not item Is Nothing Then
            InnerList.Remove(item)
        End If
    End Sub

End Class
