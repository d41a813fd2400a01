' Keeps an ordered, serializable list of DataBeaconExclude entries. Each entry pairs an exclusion
' kind (category or measure) with a name and a command string. Callers add entries as objects or
' typed references, read them by position, by reference or by ExcludeName, and remove them in the
' same three ways. Lookups by name scan the whole list and act on the last entry whose ExcludeName
' matches. Clone builds new entry objects, so changing the copy leaves the source entries
' untouched.
Imports System.Runtime.InteropServices

Imports Infragistics.Win.UltraWinGrid
Imports System
Imports System.Collections
Imports System.Data.Sql
Imports System.Collections.Generic
Imports System.Web.Mail
Imports System.ComponentModel

Imports QueryDesignObjects

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet


Namespace AldaZo
    ''' <summary>
    ''' The XmlInclude attribute makes the DataBeaconExclude element type known to XmlSerializer, so
    ''' the list can go to XML and back.
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlInclude(GetType(XDoc.AldaZo.DataBeaconExclude))> Public Class DataBeaconExcludeCollection
        Inherits System.Collections.CollectionBase


        ''' <summary>
        ''' DirectCast throws InvalidCastException for any value that is not a DataBeaconExclude, so
        ''' no other type enters the list. Nothing passes the cast and is stored as an empty slot.
        ''' </summary>
        Public Sub Add(ByVal Value As Object)
            Me.InnerList.Add(DirectCast(Value, DataBeaconExclude))
        End Sub

        Public Function Add(ByVal Value As DataBeaconExclude) As DataBeaconExclude
            Me.InnerList.Add(Value)
            Return Value
        End Function
        ''' <summary>
        ''' Fields are copied one by one into new entries. A Nothing slot stays Nothing, so the copy
        ''' has the same count and order as the source.
        ''' </summary>
        Public Function Clone() As DataBeaconExcludeCollection
            Dim objCopy As New DataBeaconExcludeCollection
            For Each qbe As DataBeaconExclude In Me.InnerList
                Dim qbeCopy As DataBeaconExclude = Nothing
                If Not qbe Is Nothing Then
                    qbeCopy = New DataBeaconExclude
                    qbeCopy.ExcludeType = qbe.ExcludeType
                    qbeCopy.ExcludeName = qbe.ExcludeName
                    qbeCopy.DataBeaconCommand = qbe.DataBeaconCommand
                End If
                objCopy.InnerList.Add(qbeCopy)
            Next
            Return objCopy
        End Function

        Public Function ExcludesCount() As Integer
            Return Me.InnerList.Count
        End Function

        Default Public Property Item(ByVal idx As Integer) As DataBeaconExclude
            Get
                Return DirectCast(Me.InnerList(idx), DataBeaconExclude)
            End Get
            Set(ByVal value As DataBeaconExclude)
                Me.InnerList(idx) = value
            End Set
        End Property
        ''' <summary>
        ''' Every match overwrites intItem, so with duplicate names the last match in list order is
        ''' returned. When no name matches, the result is Nothing.
        ''' </summary>
        Public Function ItemData(ByVal Index As String) As DataBeaconExclude
            Dim intItem As Int32 = -1
            For Each qbe As DataBeaconExclude In Me.InnerList
                If qbe.ExcludeName = Index Then
                    intItem = CInt(Me.InnerList.IndexOf(qbe))
                End If
            Next
            If intItem < 0 Then Return Nothing
            ItemData = DirectCast(Me.InnerList(intItem), DataBeaconExclude)
        End Function

        ''' <summary>
        ''' IndexOf compares by reference, since DataBeaconExclude does not override Equals. An
        ''' entry not in the list gives -1, and the indexer then throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Function ItemData(ByVal qbe As DataBeaconExclude) As DataBeaconExclude
            Dim intItem As Int32
            intItem = Me.InnerList.IndexOf(qbe)
            ItemData = DirectCast(Me.InnerList(intItem), DataBeaconExclude)
        End Function

        Public Function IndexOf(ByVal qbe As DataBeaconExclude) As Int32
            IndexOf = Me.InnerList.IndexOf(qbe)
        End Function

        Public Sub Remove(ByVal qbe As DataBeaconExclude)
            Me.InnerList.Remove(qbe)
        End Sub

        ''' <summary>
        ''' As in ItemData, the last entry with the given name is the one removed. The result is
        ''' Nothing whether or not anything was removed.
        ''' </summary>
        Public Function Remove(ByVal Index As String) As DataBeaconExclude
            Dim intItem As Int32 = -1
            For Each qbe As DataBeaconExclude In Me.InnerList
                If qbe.ExcludeName = Index Then intItem = CInt(Me.InnerList.IndexOf(qbe))
            Next
            If intItem < 0 Then Return Nothing
            Dim curQbe As DataBeaconExclude = DirectCast(Me.InnerList(intItem), DataBeaconExclude)
            If Not curQbe Is Nothing Then
                Me.InnerList.Remove(curQbe)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' InnerList.Remove drops the first occurrence of the object found at Index. If the same
        ''' instance also sits earlier in the list, that earlier slot is the one removed. A Nothing
        ''' slot is left in place.
        ''' </summary>
        Public Sub Remove(ByVal Index As Integer)
            Dim curQbe As DataBeaconExclude = DirectCast(Me.InnerList(Index), DataBeaconExclude)
            If Not curQbe Is Nothing Then
                Me.InnerList.Remove(curQbe)
            End If
        End Sub

    End Class
    ''' <summary>
    ''' A new entry starts as a Category exclusion with an empty name and an empty command.
    ''' </summary>
    <Serializable> Public Class DataBeaconExclude
        Public ExcludeType As DataBeaconExcludeTypes = DataBeaconExcludeTypes.Category
        Public ExcludeName As String = ""
        Public DataBeaconCommand As String = ""

        Public Enum DataBeaconExcludeTypes
            Category = 0
            Measure = 1
        End Enum

    End Class

End Namespace
