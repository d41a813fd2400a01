' Defines a log event record and a list of them. CRLogEvent keeps its data in public fields mapped
' to XML attributes for XmlSerializer. It also implements ISerializable: GetObjectData writes each
' field under a fixed key, and the matching constructor reads each key back, so the two must use
' the same names. CRLogEventCollection wraps CollectionBase with typed access and keeps a count of
' adds apart from the number of items.
Imports System
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

<Serializable()> _
Public Class CRLogEvent : Implements ISerializable

  ''' <summary>
  ''' The alias names share the values 0 to 3, so they are stored as the same number by
  ''' GetObjectData's CInt.
  ''' </summary>
  Public Enum LogEventTypes
    Informational   ' 0
    Warning         ' 1
    [Error]         ' 2
    Fatal           ' 3
    ' Names the viewers use for the same kinds.
    Information = Informational
    FatalError = Fatal
    Exception = [Error]
    Error_Renamed = [Error]
  End Enum

  <XmlAttribute("LogEventPID")> Public LogEventPID As Long
  <XmlAttribute("LogEventID")> Public LogEventID As Long
  <XmlAttribute("LogEventJobName")> Public LogEventJobName As String = ""
  <XmlAttribute("LogEventDateTime")> Public LogEventDateTime As Date = New Date
  <XmlAttribute("LogEventType")> Public LogEventType As LogEventTypes
  Public LogEventMessage As String

  Public Sub New()
    LogEventPID = 0
    LogEventID = 0
    LogEventDateTime = Date.Now
    LogEventType = LogEventTypes.Informational
    LogEventMessage = ""
  End Sub

  ''' <summary>
  ''' Each field is read in its own Try, so a missing or unreadable value falls back to a default
  ''' without stopping the others.
  ''' </summary>
  Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

    Try : LogEventPID = info.GetValue("LogEventPID", GetType(Long))
    Catch ex As Exception
      LogEventPID = 0
    End Try
    Try : LogEventID = info.GetValue("LogEventID", GetType(Long))
    Catch ex As Exception
      LogEventID = 0
    End Try

    Try : LogEventJobName = info.GetValue("LogEventJobName", GetType(String))
    Catch ex As Exception
      LogEventJobName = Nothing
    End Try

    Try
      LogEventDateTime = New Date
      LogEventDateTime = info.GetValue("LogEventDateTime", GetType(Date))
    Catch ex As Exception
      ' Converting Nothing to Date gives the Date type's default value.
      LogEventDateTime = CDate(Nothing)
    End Try

    Try
      ' Any stored number outside 0 to 3 becomes Informational; for example, 7 is read back as
      ' Informational.
      Select Case CInt(info.GetValue("LogEventType", GetType(Integer)))
        Case 0
          LogEventType = LogEventTypes.Informational
        Case 1
          LogEventType = LogEventTypes.Warning
        Case 2
          LogEventType = LogEventTypes.Error
        Case 3
          LogEventType = LogEventTypes.Fatal
        Case Else
          LogEventType = LogEventTypes.Informational
      End Select
    Catch ex As Exception
      LogEventType = LogEventTypes.Informational
    End Try

    Try : LogEventMessage = info.GetValue("LogEventMessage", GetType(String))
    Catch ex As Exception
      LogEventMessage = Nothing
    End Try

  End Sub

  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    info.AddValue("LogEventPID", LogEventPID)
    info.AddValue("LogEventID", LogEventID)
    info.AddValue("LogEventJobName", LogEventJobName)
    info.AddValue("LogEventDateTime", LogEventDateTime)
    info.AddValue("LogEventType", CInt(LogEventType))
    info.AddValue("LogEventMessage", LogEventMessage)

  End Sub
End Class

' Des: Collection class for <LogEvents>
'---------------------------------------------------------------------------------

<Serializable()> _
<System.Xml.Serialization.XmlInclude(GetType(CRLogEvent))> _
Public Class CRLogEventCollection
  Inherits System.Collections.CollectionBase

  ''' <summary>
  ''' Counts Add calls and is never lowered by Remove. After three adds and one remove it reads 3,
  ''' while LogEventCount returns 2. The setter lets a caller reset it.
  ''' </summary>
  Private m_LogEventCounter As Long = 0

  Public Sub Add(ByVal Value As Object)
    InnerList.Add(CType(Value, CRLogEvent))
    m_LogEventCounter += 1
  End Sub
  Public Function Add(ByVal Value As CRLogEvent) As CRLogEvent
    InnerList.Add(Value)
    m_LogEventCounter += 1
    Return Value
  End Function
  Public Property LogEventCounterID() As Long
    Get
      Return m_LogEventCounter
    End Get
    Set(ByVal Value As Long)
      m_LogEventCounter = Value
    End Set
  End Property
  Public Function LogEventCount() As Integer
    Return InnerList.Count
  End Function
  Default Public Property Item(ByVal idx As Integer) As CRLogEvent
    Get
      Return CType(InnerList(idx), CRLogEvent)
    End Get
    Set(ByVal Value As CRLogEvent)
      InnerList(idx) = Value
    End Set
  End Property
  ''' <summary>
  ''' Returns the list's own item that equals le. When there is no match, IndexOf gives -1 and the
  ''' indexer throws.
  ''' </summary>
  Public Function ItemData(ByVal le As CRLogEvent) As CRLogEvent
    Dim i As Integer
    i = InnerList.IndexOf(le)
    Return CType(InnerList(i), CRLogEvent)
  End Function
  Public Function IndexOf(ByVal le As CRLogEvent) As Integer
    Dim i As Integer
    i = InnerList.IndexOf(le)
    Return i
  End Function
  Public Sub Remove(ByVal le As CRLogEvent)
    InnerList.Remove(le)
  End Sub
  ''' <summary>
  ''' Looks up the item at Index and then removes the first occurrence of that same object from the
  ''' list.
  ''' </summary>
  Public Sub Remove(ByVal Index As Integer)
    Dim le As CRLogEvent
    le = CType(MyBase.InnerList.Item(Index), CRLogEvent)
    If Not (le Is Nothing) Then
      InnerList.Remove(le)
    End If
  End Sub
End Class
