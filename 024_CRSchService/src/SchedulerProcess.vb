' Pairs an application domain with the scheduler built for it, so the service can match schedulers
' by domain name, stop them, and rebuild their config path for log messages.
Imports CRScheduler.CRServerObjects

Public Class SchedulerProcess
    Private m_AppDomain As LanraTor.LanraTor.CRApplicationDomain
    ''' <summary>
    ''' Set to Nothing by OnStop after its timer is flagged to stop.
    ''' </summary>
    Private m_Scheduler As CRSchedulerProcess

    Public Sub New(ByVal ad As LanraTor.LanraTor.CRApplicationDomain, ByVal Sch As CRSchedulerProcess)
        m_AppDomain = ad
        m_Scheduler = Sch
    End Sub

    Public Property AppDomain() As LanraTor.LanraTor.CRApplicationDomain
        Get
            Return m_AppDomain
        End Get
        Set(ByVal Value As LanraTor.LanraTor.CRApplicationDomain)
            m_AppDomain = Value
        End Set
    End Property


    Public Property Scheduler() As CRScheduler.CRServerObjects.CRSchedulerProcess
        Get
            Return m_Scheduler
        End Get
        Set(ByVal Value As CRScheduler.CRServerObjects.CRSchedulerProcess)
            m_Scheduler = Value
        End Set
    End Property
End Class
