''' <summary>
''' One log event as the grouped log viewer lists it: the event and the number of the run (same day
''' and PID in a row) it belongs to.
''' </summary>
Public Class SortedLogEvent

    Private m_Group As Int32
    Private m_LogEvent As LanraTor.LanraTor.CRLogEvent

    Public Sub New(ByVal Group As Int32, ByVal LogEvent As LanraTor.LanraTor.CRLogEvent)
        m_Group = Group
        m_LogEvent = LogEvent
    End Sub

    Public Property Group() As Int32
        Get
            Return m_Group
        End Get
        Set(ByVal Value As Int32)
            m_Group = Value
        End Set
    End Property

    Public ReadOnly Property LogEvent() As LanraTor.LanraTor.CRLogEvent
        Get
            Return m_LogEvent
        End Get
    End Property

End Class
