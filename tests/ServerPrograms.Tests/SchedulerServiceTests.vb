Imports System.Reflection
Imports System.Threading
Imports CRScheduler.CRServerObjects
Imports LanraTor.LanraTor

''' <summary>
''' The scheduler service (024) as it starts: one scheduler per application domain in
''' AppDomains.xml, each on its domain's CRScheduler.xml.
''' </summary>
Public Class SchedulerServiceTests

    ''' <summary>The service with its start and stop reachable from a test.</summary>
    Private Class TestService
        Inherits CRSchService.CRSchService
        Public Sub Start()
            OnStart(New String() {})
        End Sub
        Public Sub [Stop]()
            OnStop()
        End Sub
        Public Sub Command(ByVal code As Integer)
            OnCustomCommand(code)
        End Sub
    End Class

    <Fact>
    Public Sub ServiceStartsAScheduledJobWhenItsRunFallsDue()
        Dim root As String = Path.Combine(Path.GetTempPath(), "schtest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(root)
        Dim domain As String = "Sch" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim adf As New Server_ApplicationDomainFunctions
        Assert.True(adf.CreateNew(domain, "administrator", root & "\"))

        ' The job: a script that leaves a file behind. A second job falls due tomorrow only.
        Dim due As String = Path.Combine(root, "due.txt")
        Dim later As String = Path.Combine(root, "later.txt")
        WriteJob(Path.Combine(root, "due.sh"), due)
        WriteJob(Path.Combine(root, "later.sh"), later)

        ' Runs are matched to the minute, so stay clear of a minute's end.
        If Now.Second > 45 Then Thread.Sleep((61 - Now.Second) * 1000)
        Dim sf As New CRSchedulerFunctions(Path.Combine(root, domain, "CRScheduler.xml"), 30)
        Assert.True(sf.AddScheduleRecord(New CRScheduler.CRServerObjects.CRScheduler With {
            .JobName = "due", .JobPath = Path.Combine(root, "due.sh"),
            .rdoOn = True, .cboOnDate = Today, .txtRunAt = Now}))
        Assert.True(sf.AddScheduleRecord(New CRScheduler.CRServerObjects.CRScheduler With {
            .JobName = "later", .JobPath = Path.Combine(root, "later.sh"),
            .rdoOn = True, .cboOnDate = Today.AddDays(1), .txtRunAt = Now}))

        Dim svc As New TestService
        svc.Start()
        Try
            Dim schedulers = CType(GetType(CRSchService.CRSchService).GetField("m_Schedulers", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(svc), ArrayList)
            Dim mine As CRSchService.SchedulerProcess = Nothing
            For Each sp As CRSchService.SchedulerProcess In schedulers
                If sp.AppDomain.m_ApplicationDomainName = domain Then mine = sp
            Next
            Assert.NotNull(mine)
            ' The service checks every 58 seconds; the test checks every second.
            mine.Scheduler.IntervalSeconds = 1
            For i As Integer = 1 To 15
                If File.Exists(due) Then Exit For
                Thread.Sleep(1000)
            Next
            Assert.True(File.Exists(due), "the due job did not run: " & mine.Scheduler.LastError)
            Assert.False(File.Exists(later))
        Finally
            svc.Stop()
            adf.DeleteApplicationDomain(domain)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>The delete command (203), sent once a domain is gone from AppDomains.xml.</summary>
    <Fact>
    Public Sub DeleteCommandRemovesOnlyTheDeletedDomainsScheduler()
        Dim root As String = Path.Combine(Path.GetTempPath(), "schtest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(root)
        Dim kept As String = "Sch" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim gone As String = "Sch" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim adf As New Server_ApplicationDomainFunctions
        Assert.True(adf.CreateNew(kept, "administrator", root & "\"))
        Assert.True(adf.CreateNew(gone, "administrator", root & "\"))

        Dim svc As New TestService
        svc.Start()
        Try
            adf.DeleteApplicationDomain(gone)
            svc.Command(203)
            Dim names As New List(Of String)
            For Each sp As CRSchService.SchedulerProcess In CType(GetType(CRSchService.CRSchService).GetField("m_Schedulers", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(svc), ArrayList)
                names.Add(sp.AppDomain.m_ApplicationDomainName)
            Next
            Assert.Contains(kept, names)
            Assert.DoesNotContain(gone, names)
        Finally
            svc.Stop()
            adf.DeleteApplicationDomain(kept)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    Private Shared Sub WriteJob(ByVal script As String, ByVal marker As String)
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ran > '" & marker & "'" & vbLf)
        Process.Start("chmod", "+x '" & script & "'").WaitForExit()
    End Sub
End Class
