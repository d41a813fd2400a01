' Keeps CRScheduler jobs in an ordered list built on CollectionBase's InnerList, reached by
' position, by object or by job name. Name lookups scan every entry, and with duplicate names the
' last match wins. XmlInclude lets XML serialization handle the CRScheduler items.
Imports System.Xml.Serialization

<Serializable(), XmlInclude(GetType(CRScheduler))> _
Public Class CRSchedulerCollection
    Inherits System.Collections.CollectionBase

    Public Overloads Sub Add(ByVal Value As Object)
        ' A value that is not a CRScheduler throws here, before anything is added.
        Me.InnerList.Add(CType(Value, CRScheduler))
    End Sub

    Public Overloads Function Add(ByVal Value As CRScheduler) As CRScheduler
        Me.InnerList.Add(Value)
        Return Value
    End Function

    Public Function SchedulerEventCount() As Integer
        Return Me.InnerList.Count()
    End Function

    Default Public Property Item(ByVal idx As Integer) As CRScheduler
        Get
            Return CType(Me.InnerList.Item(idx), CRScheduler)
        End Get
        Set(ByVal Value As CRScheduler)
            Me.InnerList(idx) = Value
        End Set
    End Property

    Public Function ItemData(ByVal js As CRScheduler) As CRScheduler
        ' A job not in the list gives -1, and reading index -1 then throws rather than returning
        ' Nothing.
        Dim idx As Integer = InnerList.IndexOf(js)
        Return DirectCast(InnerList.Item(idx), CRScheduler)
    End Function

    Public Function ItemData(ByVal JobName As String) As CRScheduler
        Dim idx As Integer = -1
        Dim sched As CRScheduler = Nothing

        idx = IndexOf(JobName)

        If idx >= 0 Then
            sched = Me.Item(idx)
        End If

        Return sched
    End Function

    Public Function IndexOf(ByVal js As CRScheduler) As Integer
        Dim idx As Integer

        idx = InnerList.IndexOf(js)
        Return idx
    End Function

    Public Function IndexOf(ByVal Index As String) As Integer
        Dim js As CRScheduler

        Dim idx As Integer = -1
        ' The loop never exits early, so the index of the last job with this name is kept, or -1
        ' if none matches.
        For Each js In InnerList
            If js.JobName = Index Then
                idx = InnerList.IndexOf(js)
            End If
        Next
        Return idx
    End Function

    Public Overloads Sub Remove(ByVal js As CRScheduler)
        InnerList.Remove(js)
    End Sub

    Public Overloads Sub Remove(ByVal Index As Integer)
        Dim js As CRScheduler = DirectCast(InnerList.Item(Index), CRScheduler)
        If Not js Is Nothing Then
            ' Removal is by reference, so if the same object also sits earlier in the list, that
            ' earlier entry is removed.
            InnerList.Remove(js)
        End If
    End Sub

    Public Overloads Sub Remove(ByVal Index As String)
        Dim js As CRScheduler
        Dim idx As Integer = -1
        For Each js In InnerList
            If js.JobName = Index Then
                idx = InnerList.IndexOf(js)
            End If
        Next

        If idx >= 0 Then
            Remove(idx)
        End If
    End Sub

End Class
