Imports System
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.Collections
Imports System.Data

' This file contains the definition of the process info collection and the system info object.
' These objects represent data about the individual processes running on the system.


<Serializable(), XmlInclude(GetType(CRProcessInfo))> _
Public Class CRProcessInfoCollection
    Inherits CollectionBase


    ' Add new Item to Collection
    Sub Add(ByVal Value As [Object])
        ' The cast throws InvalidCastException for anything other than a CRProcessInfo, which
        ' keeps the list to one element type.
        InnerList.Add(CType(Value, CRProcessInfo))
    End Sub

    ' Overload Sub Add to handle adding a new entry
    Function Add(ByVal Value As CRProcessInfo) As CRProcessInfo
        InnerList.Add(Value)
        Return Value
    End Function

    ' Return Process Count
    Function ProcessCount() As Integer
        ProcessCount = InnerList.Count
    End Function


    ' Replace Item in Collection
    Default Property Item(ByVal idx As Integer) As CRProcessInfo
        Get
            Item = CType(InnerList(idx), CRProcessInfo)
        End Get
        Set(ByVal Value As CRProcessInfo)
            InnerList(idx) = CType(Value, CRProcessInfo)
        End Set
    End Property

    ' Get item by process ID
    Function ItemData(ByVal Index As String) As CRProcessInfo
        Dim curItem As CRProcessInfo
        Dim tmpIndex As Integer = -1
        Dim tmpItem As CRProcessInfo

        Dim iEnum As IEnumerator = InnerList.GetEnumerator()

        ' The loop does not stop at a match, so when several entries share a process ID, the
        ' last one in the list is returned.
        While iEnum.MoveNext = True
            curItem = CType(iEnum.Current, CRProcessInfo)
            If curItem.processID = Index Then
                tmpIndex = InnerList.IndexOf(curItem)
            End If
        End While

        ' An unknown process ID yields Nothing rather than an exception.
        If tmpIndex = -1 Then Return Nothing

        tmpItem = CType(InnerList(tmpIndex), CRProcessInfo)
        If tmpItem IsNot Nothing Then Return tmpItem

    End Function

    Sub SetSystemIdleTime(ByVal Index As String, ByVal CPUPerc As Double)
        Dim curItem As CRProcessInfo
        Dim iEnum As IEnumerator = InnerList.GetEnumerator()

        ' Only the first entry with this ID is updated, and an unknown ID is ignored without
        ' error.
        While iEnum.MoveNext()
            curItem = CType(iEnum.Current, CRProcessInfo)
            If curItem.processID = Index Then
                curItem.processCPUPercent = CPUPerc
                Exit Sub
            End If
        End While
    End Sub

    ''' <summary>
    ''' Fills the N1/D1 pair, while SetCPUAndMemory2 fills N2/D2. Both overwrite processBytes,
    ''' so memory reflects whichever call ran last.
    ''' </summary>
    Sub SetCPUAndMemory1(ByVal Index As String, ByVal lMem As Long, ByVal lCPU As Long, ByVal timeSlice As Long)

        Dim curItem As CRProcessInfo
        Dim iEnum As IEnumerator = InnerList.GetEnumerator()

        While iEnum.MoveNext()
            curItem = CType(iEnum.Current, CRProcessInfo)
            If curItem.processID = Index Then
                curItem.N1 = lCPU
                curItem.D1 = timeSlice
                curItem.processBytes = lMem
                Exit Sub
            End If
        End While
    End Sub


    Sub SetCPUAndMemory2(ByVal Index As String, ByVal lMem As Long, ByVal lCPU As Long, ByVal timeSlice As Long)

        Dim curItem As CRProcessInfo
        Dim iEnum As IEnumerator = InnerList.GetEnumerator()

        While iEnum.MoveNext()
            curItem = CType(iEnum.Current, CRProcessInfo)
            If curItem.processID = Index Then
                curItem.N2 = lCPU
                curItem.D2 = timeSlice
                curItem.processBytes = lMem
                Exit Sub
            End If
        End While
    End Sub

    ' Get item by object
    Function ItemData(ByVal prc As CRProcessInfo) As CRProcessInfo

        Dim tmpIndex As Integer
        Dim tmpItem As CRProcessInfo

        ' If prc is not in the list, IndexOf gives -1 and the lookup below throws
        ' ArgumentOutOfRangeException.
        tmpIndex = InnerList.IndexOf(prc)
        tmpItem = CType(InnerList(tmpIndex), CRProcessInfo)

        Return tmpItem

    End Function

    Function IndexOf(ByVal prc As CRProcessInfo) As Integer

        Dim tmpIndex As Integer
        tmpIndex = InnerList.IndexOf(prc)

        Return tmpIndex

    End Function


    ' Remove Item from collection
    Sub Remove(ByVal prc As CRProcessInfo)
        InnerList.Remove(prc)
    End Sub

    ' Remove Item from collection
    Function Remove(ByVal Index As String) As CRProcessInfo

        Dim curItem As CRProcessInfo
        Dim tmpIndex As Integer = -1
        Dim tmpItem As CRProcessInfo

        Dim iEnum As IEnumerator = InnerList.GetEnumerator()

        ' As in ItemData, only the last entry with this process ID is removed, and earlier
        ' duplicates stay in the list.
        While iEnum.MoveNext = True
            curItem = CType(iEnum.Current, CRProcessInfo)
            If curItem.processID = Index Then
                tmpIndex = InnerList.IndexOf(curItem)
            End If

        End While

        If tmpIndex = -1 Then Return Nothing

        tmpItem = CType(InnerList(tmpIndex), CRProcessInfo)
        If tmpItem IsNot Nothing Then InnerList.Remove(tmpItem)
        Return tmpItem

    End Function

    ' Remove Item from collection
    Sub Remove(ByVal Index As Integer)

        ' Check to see if there is an item at the supplied index.
        Dim tmpItem As CRProcessInfo
        ' An index outside 0 to Count-1 throws here. Removal is by position, so it deletes the
        ' entry at Index even when the same entry also sits earlier in the list.
        tmpItem = CType(InnerList(Index), CRProcessInfo)
        If tmpItem IsNot Nothing Then InnerList.RemoveAt(Index)

    End Sub

End Class

''' <summary>
''' Serializable is still required alongside ISerializable for formatters to accept this type.
''' </summary>
<Serializable()> _
Public Class CRSystemInfoObject
    Implements ISerializable

    Public ProcessInformation As CRProcessInfoCollection
    Public ActiveProcessDataTable As DataTable
    Public SystemInformation As String
    Public DNSName As String
    Public IPAddress As String

    Public Sub New()
        ' A new object has no process list, so callers must check ProcessInformation for
        ' Nothing before use.
        ProcessInformation = Nothing
        ActiveProcessDataTable = Nothing
        SystemInformation = ""
        DNSName = ""
        IPAddress = ""
    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' This constructor gets called when the object is de-serialized.
        ' Use the info to restore relevant data fields with their correct values.

        Try
            ' Each field is read in its own Try so a snapshot lacking one entry still loads. A
            ' missing key makes GetValue throw, and the field falls back to Nothing or an
            ' empty string.
            ProcessInformation = New CRProcessInfoCollection
            ProcessInformation = CType(info.GetValue("ProcessInformation", GetType(CRProcessInfoCollection)), CRProcessInfoCollection)
        Catch e As Exception
            ProcessInformation = Nothing
        End Try

        Try
            ActiveProcessDataTable = New DataTable
            ActiveProcessDataTable = CType(info.GetValue("ActiveProcessDataTable", GetType(DataTable)), DataTable)
        Catch e As Exception
            ActiveProcessDataTable = Nothing
        End Try

        Try
            SystemInformation = CType(info.GetValue("SystemInformation", GetType(String)), String)
        Catch e As Exception
            SystemInformation = ""
        End Try

        Try
            DNSName = CType(info.GetValue("DNSName", GetType(String)), String)
        Catch e As Exception
            DNSName = ""
        End Try

        Try
            IPAddress = CType(info.GetValue("IPAddress", GetType(String)), String)
        Catch e As Exception
            IPAddress = ""
        End Try


    End Sub


    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        ' This is called when the object is ready to be serialized. Otherwise called by
        ' the client. The info object should be used to store all data fields with the relevant names.

        info.AddValue("ProcessInformation", ProcessInformation)
        ' The keys added here must match those read in the deserialization constructor. A
        ' mismatch is never reported, because the constructor's Catch blocks swallow it and
        ' leave the defaults.
        info.AddValue("ActiveProcessDataTable", ActiveProcessDataTable)
        info.AddValue("SystemInformation", SystemInformation)
        info.AddValue("DNSName", DNSName)
        info.AddValue("IPAddress", IPAddress)

    End Sub


End Class
