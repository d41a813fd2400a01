' Keeps an ordered list of sticky-note objects in CollectionBase's InnerList, with lookup and
' removal by position, by reference or by the m_Alias string. Clone makes a deep copy by running
' the whole collection through a BinaryFormatter into memory and back, so every stored note must
' itself be binary-serializable. Option Strict Off lets the Object returned by Deserialize and the
' untyped InnerList elements be assigned to typed variables without casts.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Namespace AldaZo
''' <summary>
''' XmlInclude tells an XmlSerializer that the collection's elements are xmlStickyNoteObject
''' instances, so they can be written and read back as that type.
''' </summary>
<Serializable(), XmlInclude(GetType(StickyNotes.Controls.xmlStickyNoteObject))> Public Class StickyNoteDefinitionCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The cast runs before storing, so a value that is not an xmlStickyNoteObject throws
    ''' InvalidCastException and never enters the list, while Nothing passes the cast and is stored.
    ''' </summary>
    Public Overloads Sub Add(ByVal Value As Object)
        Me.InnerList.Add(CType(Value, StickyNotes.Controls.xmlStickyNoteObject))
    End Sub

    Public Overloads Function Add(ByVal Value As StickyNotes.Controls.xmlStickyNoteObject) As StickyNotes.Controls.xmlStickyNoteObject
        Me.InnerList.Add(Value)
        Return Value
    End Function

    Public Function Clone() As StickyNoteDefinitionCollection
        Dim myBin As BinaryFormatter
        Dim str As MemoryStream
        Dim myRet As StickyNoteDefinitionCollection

        myBin = New BinaryFormatter()
        str = New MemoryStream()
        myBin.Serialize(str, Me)
        ' Serialize leaves the stream at its end; without rewinding to 0, Deserialize would find
        ' no data.
        str.Seek(0, SeekOrigin.Begin)
        myRet = myBin.Deserialize(str)
        Return myRet
    End Function

    Public Function StickyNoteCount() As Integer
        Return Me.InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As StickyNotes.Controls.xmlStickyNoteObject
        Get
            Return CType(Me.InnerList.Item(idx), StickyNotes.Controls.xmlStickyNoteObject)
        End Get
        Set(ByVal Value As StickyNotes.Controls.xmlStickyNoteObject)
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' The scan does not stop at a match, so if several notes share an alias the last one wins; no
    ''' match returns Nothing.
    ''' </summary>
    Public Function ItemData(ByVal Index As String) As StickyNotes.Controls.xmlStickyNoteObject
        Dim myCmp As StickyNotes.Controls.xmlStickyNoteObject
        Dim myRet As StickyNotes.Controls.xmlStickyNoteObject
        Dim idx As Integer = -1

        For Each myCmp In Me.InnerList
            If myCmp.m_Alias = Index Then
                idx = Me.InnerList.IndexOf(myCmp)
            End If
        Next
        If idx < 0 Then Return Nothing
        myRet = CType(Me.InnerList.Item(idx), StickyNotes.Controls.xmlStickyNoteObject)
        Return myRet
    End Function

    ''' <summary>
    ''' sn must be in the list, because IndexOf gives -1 otherwise and the indexer then throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function ItemData(ByVal sn As StickyNotes.Controls.xmlStickyNoteObject) As StickyNotes.Controls.xmlStickyNoteObject
        Dim idx As Integer
        Dim myRet As StickyNotes.Controls.xmlStickyNoteObject

        idx = Me.InnerList.IndexOf(sn)
        myRet = CType(Me.InnerList.Item(idx), StickyNotes.Controls.xmlStickyNoteObject)
        Return myRet
    End Function

    Public Function IndexOf(ByVal sn As StickyNotes.Controls.xmlStickyNoteObject) As Integer
        Dim idx As Integer
        idx = Me.InnerList.IndexOf(sn)
        Return idx
    End Function

    Public Sub Remove(ByVal sn As StickyNotes.Controls.xmlStickyNoteObject)
        Me.InnerList.Remove(sn)
    End Sub

    ''' <summary>
    ''' Removes the last note whose alias matches; any exception is swallowed, and Nothing is
    ''' returned in every case, including after a successful removal.
    ''' </summary>
    Public Function Remove(ByVal Index As String) As StickyNotes.Controls.xmlStickyNoteObject
        Dim myCmp As StickyNotes.Controls.xmlStickyNoteObject
        Dim myRet As StickyNotes.Controls.xmlStickyNoteObject
        Dim idx As Integer = -1

        Try
            For Each myCmp In Me.InnerList
                If myCmp.m_Alias = Index Then
                    idx = Me.InnerList.IndexOf(myCmp)
                End If
            Next
            If idx >= 0 Then
                myRet = CType(Me.InnerList.Item(idx), StickyNotes.Controls.xmlStickyNoteObject)

                If (myRet IsNot Nothing) Then
                    Me.InnerList.Remove(myRet)
                End If
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' An index outside 0 to Count-1 throws from the indexer; the element found is then removed by
    ''' value through ArrayList.Remove.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim myRet As StickyNotes.Controls.xmlStickyNoteObject
        myRet = CType(Me.InnerList.Item(Index), StickyNotes.Controls.xmlStickyNoteObject)
        If (myRet IsNot Nothing) Then
            Me.InnerList.Remove(myRet)
        End If
    End Sub

End Class
End Namespace
