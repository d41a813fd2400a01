' Runs the scheduler as a Windows service, keeping one CRSchedulerProcess timer running for each
' application domain read through Server_ApplicationDomainFunctions. OnStart reads the domain
' list, builds each scheduler from that domain's CRScheduler.xml, starts its timer and records the
' pair as a SchedulerProcess in m_Schedulers. Custom commands reread the domain file and then add,
' restart or remove entries in that same list, matching domains by name without regard to case.
' OnStop sets every timer's stop flag and discards the list, after which custom commands do
' nothing. Failures are written to the event log rather than thrown.
Imports LanraTor.LanraTor
Imports CRScheduler.CRServerObjects

Public Class CRSchService
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Chooses which branch SyncSchedulers runs, one value per custom command code.
    ''' </summary>
    Private Enum SyncTypes
        Add
        Edit
        Delete
    End Enum

    ''' <summary>
    ''' Writes to the Application log under the source name set in InitializeComponent; every start,
    ''' stop, sync and failure message goes here.
    ''' </summary>
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog

    Private m_ServerPath As String
    ''' <summary>
    ''' Last domain list read from the file; it is replaced on every start and every sync.
    ''' </summary>
    Private m_AppDomains() As CRApplicationDomain
    ''' <summary>
    ''' Registry of running schedulers, one SchedulerProcess per domain; it is Nothing before
    ''' OnStart and after OnStop, which makes SyncSchedulers do nothing while the service is
    ''' stopped.
    ''' </summary>
    Private m_Schedulers As ArrayList

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer


    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Component Designer.
        InitializeComponent()

    End Sub

    ' The main entry point for the process
    <MTAThread()> Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' Hosts a single service instance; ServiceBase.Run blocks until the service control
        ' manager stops it.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New CRSchService}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.EventLog1 = New System.Diagnostics.EventLog()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'EventLog1
        '
        Me.EventLog1.Log = "Application"
        Me.EventLog1.Source = "VISEnterpriseScheduler"
        '
        'CRSchService
        '
        Me.ServiceName = "VISEnterpriseScheduler"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components Is Nothing)) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Set things in motion so your service can do its work.
    ''' </summary>
    ''' <param name="args">Any command line arguments passed when service started</param>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim NewLine As String = vbCrLf

        Try
            'Get server path
            m_ServerPath = System.AppDomain.CurrentDomain.BaseDirectory

            ' Ensures a trailing backslash, so "C:\Svc" becomes "C:\Svc\" while "C:\Svc\" is left
            ' as is.
            If m_ServerPath(m_ServerPath.Length - 1) <> "\" Then m_ServerPath = m_ServerPath & "\"

            'Determine if App Domains have changed
            Dim m_ADFunctions As New Server_ApplicationDomainFunctions

            m_ADFunctions.ReadAppDomainFile()
            m_AppDomains = m_ADFunctions.AppDomains

            Dim msg As String
            Dim sch As SchedulerProcess
            Dim cad As CRApplicationDomain


            ' A fresh list is built on each start; if the file yields no domains it stays empty
            ' and the service runs with no schedulers.
            m_Schedulers = New ArrayList
            If Not m_AppDomains Is Nothing Then

                ' An exception anywhere in this loop ends it at that domain; schedulers already
                ' added keep running and the service still starts, since the catch only logs.
                For Each cad In m_AppDomains
                    ' The config path is file path, domain name, then CRScheduler.xml, so a path
                    ' "D:\Areas\" and name "Sales" give "D:\Areas\Sales\CRScheduler.xml"; the
                    ' parts are joined as they are, so m_FilePath must already end with a
                    ' separator. The same 30 is passed at every creation site.
                    Dim newSch As New CRSchedulerProcess(cad.m_FilePath & cad.m_ApplicationDomainName & "\" & "CRScheduler.xml", 30)

                    newSch.StartTimer()

                    sch = New SchedulerProcess(cad, newSch)
                    m_Schedulers.Add(sch)


                    msg = "VISEnterpriseScheduler" & " started for: " & cad.m_ApplicationDomainName & NewLine
                    msg += "Config file located at: " & cad.m_FilePath & cad.m_ApplicationDomainName & "\" & "CRScheduler.xml"
                    EventLog1.WriteEntry(msg)


                Next
            End If
        Catch ex As Exception
            Dim msg As String

            msg = ProcessException(ex, "VISEnterpriseScheduler" & " In OnStart")
            EventLog1.WriteEntry(msg)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Stop this service.
    ''' </summary>
    Protected Overrides Sub OnStop()
        Dim msg As String
        Dim NewLine As String = vbCrLf

        Try
            If Not m_Schedulers Is Nothing Then
                Dim sch As SchedulerProcess


                For Each sch In m_Schedulers
                    If Not sch.Scheduler Is Nothing Then
                        ' Setting StopTimer is the only stop signal given; the reference is then
                        ' dropped and the entry's domain cleared below, so entries cannot be
                        ' reused after stopping.
                        sch.Scheduler.StopTimer = True
                        sch.Scheduler = Nothing



                        msg = "VISEnterpriseScheduler" & " stopped for: " & sch.AppDomain.m_ApplicationDomainName & NewLine
                        msg += "Config file located at: " & sch.AppDomain.m_FilePath & sch.AppDomain.m_ApplicationDomainName & "\" & "CRScheduler.xml"
                        EventLog1.WriteEntry(msg)

                    End If
                    If Not sch.AppDomain Is Nothing Then
                        sch.AppDomain = Nothing
                    End If
                Next
            End If
        Catch ex As Exception

            msg = ProcessException(ex, "VISEnterpriseScheduler" & " In OnStop")
            EventLog1.WriteEntry(msg)

        Finally
            ' Runs even after an error, so later custom commands find m_Schedulers Nothing and
            ' return without doing any work.
            If Not m_Schedulers Is Nothing Then
                m_Schedulers.Clear()
            End If
            m_Schedulers = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Synchronize the schedulers with the application domain file.
    ''' </summary>
    ''' <param name="command">201 for add, 202 for edit, 203 for delete</param>
    Protected Overrides Sub OnCustomCommand(ByVal command As Integer)
        ' Codes other than 201, 202 and 203 are ignored.
        Select Case command
            Case 201
                SyncSchedulers(SyncTypes.Add)
            Case 202
                SyncSchedulers(SyncTypes.Edit)
            Case 203
                SyncSchedulers(SyncTypes.Delete)
        End Select

    End Sub

    ''' <summary>
    ''' Rereads the domain file on every call, then compares it with m_Schedulers. Nothing happens
    ''' when the service is stopped or the file yields no domains, so a Delete never empties the
    ''' list because of a missing domain list.
    ''' </summary>
    Private Sub SyncSchedulers(ByVal SyncType As SyncTypes)
        Dim msg As String
        Dim NewLine As String = vbCrLf
        Try

            Dim m_ADFunctions As New Server_ApplicationDomainFunctions
            m_ADFunctions.ReadAppDomainFile()

            m_AppDomains = m_ADFunctions.AppDomains

            If Not m_Schedulers Is Nothing Then
                If Not m_AppDomains Is Nothing Then
                    Dim sch As SchedulerProcess
                    Dim cad As CRApplicationDomain
                    Dim bFound As Boolean
                    Dim foundSch As SchedulerProcess


                    For Each cad In m_AppDomains
                        bFound = False
                        For Each sch In m_Schedulers
                            ' Names are compared upper-cased, so "sales" matches "Sales"; if
                            ' several entries match, foundSch holds the last one.
                            If sch.AppDomain.m_ApplicationDomainName.ToUpper = cad.m_ApplicationDomainName.ToUpper Then
                                bFound = True
                                foundSch = sch
                            End If
                        Next
                        ' Add starts schedulers only for domains that have no entry; existing ones
                        ' keep running untouched.
                        If SyncType = SyncTypes.Add Then
                            'The cad is not found in the scheduler list
                            If bFound = False Then
                                Dim newSch As New CRSchedulerProcess(cad.m_FilePath & cad.m_ApplicationDomainName & "\" & "CRScheduler.xml", 30)

                                newSch.StartTimer()

                                sch = New SchedulerProcess(cad, newSch)
                                m_Schedulers.Add(sch)


                                msg = "VISEnterpriseScheduler" & " added for: " & cad.m_ApplicationDomainName & NewLine
                                msg += "Config file located at: " & cad.m_FilePath & cad.m_ApplicationDomainName & "\" & "CRScheduler.xml"
                                EventLog1.WriteEntry(msg)
                            End If
                        End If

                        If SyncType = SyncTypes.Edit Then
                            ' Runs only when a match was found. Edit restarts every matched
                            ' domain, not only ones whose settings changed, so each scheduler
                            ' rereads its config file; domains with no entry are skipped here.
                            If Not bFound = False Then
                                'Stop the scheduler and set the timer to nothing
                                foundSch.Scheduler.StopTimer = True

                                'Remove from the collection
                                m_Schedulers.Remove(foundSch)
                                'Set the object to nothing
                                foundSch = Nothing

                                Dim newSch As New CRSchedulerProcess(cad.m_FilePath & cad.m_ApplicationDomainName & "\" & "CRScheduler.xml", 30)

                                newSch.StartTimer()

                                sch = New SchedulerProcess(cad, newSch)
                                m_Schedulers.Add(sch)

                                msg = "VISEnterpriseScheduler" & " edited for: " & cad.m_ApplicationDomainName & NewLine
                                msg += "Config file located at: " & cad.m_FilePath & cad.m_ApplicationDomainName & "\" & "CRScheduler.xml"
                                EventLog1.WriteEntry(msg)
                            End If
                        End If

                        ' Deletions are handled after this loop, once every area in the file is known.


                    Next

                    ' A scheduler whose area is no longer in the file is stopped and removed. A copy
                    ' of the list is walked so entries can be removed from m_Schedulers.
                    If SyncType = SyncTypes.Delete Then
                        For Each sch In New ArrayList(m_Schedulers)
                            bFound = False
                            For Each cad In m_AppDomains
                                ' Uses the same case-insensitive name match as the add and edit
                                ' pass; an entry is kept if any domain in the file matches it.
                                If sch.AppDomain.m_ApplicationDomainName.ToUpper = cad.m_ApplicationDomainName.ToUpper Then
                                    bFound = True
                                End If
                            Next
                            If bFound = False Then
                                'Stop the scheduler and set the timer to nothing
                                sch.Scheduler.StopTimer = True

                                msg = "Removed VISEnterpriseScheduler" & " for: " & sch.AppDomain.m_ApplicationDomainName & NewLine
                                msg += "Config file located at: " & sch.AppDomain.m_FilePath & sch.AppDomain.m_ApplicationDomainName & "\" & "CRScheduler.xml"
                                EventLog1.WriteEntry(msg)

                                'Remove from the collection
                                m_Schedulers.Remove(sch)
                            End If
                        Next
                    End If

                End If
            End If

        Catch ex As Exception

            msg = ProcessException(ex, "VISEnterpriseScheduler" & " In OnStart")
            EventLog1.WriteEntry(msg)

        End Try
    End Sub

    ''' <summary>
    ''' Builds a log text from the exception message, the inner exception's message in brackets, the
    ''' caller's label, then a blank line and the stack trace; each part is skipped when it is
    ''' Nothing.
    ''' </summary>
    Private Function ProcessException(ByVal Ex As System.Exception, ByVal udf As String) As String
        Dim msg As String
        Dim NewLine As String = vbCrLf

        If Not Ex Is Nothing Then
            msg = Ex.Message
            If Not Ex.InnerException Is Nothing Then
                msg = msg & NewLine & " [" & Ex.InnerException.Message & "]"
            End If
            If Not udf Is Nothing Then
                msg = msg & NewLine & udf
            End If
            If Not Ex.StackTrace Is Nothing Then
                msg = msg & NewLine & NewLine & Ex.StackTrace
            End If
        End If

        Return msg
    End Function

End Class
