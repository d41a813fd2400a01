Imports BeldeTia.VISControls
Imports PelreTo.PririRia

''' <summary>
''' The VISServer library driving the server on 127.0.0.1. A job here is a small shell program the
''' test saves in the domain (design saved through the server, program put where the job runs).
''' </summary>
<Collection("Server")>
Public Class VISServerTests
    Private ReadOnly S As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        S = fixture
    End Sub

    Private Function Connected() As VISServer
        Dim v As New VISServer("127.0.0.1", CStr(S.Port), ServerFixture.User, ServerFixture.Password)
        v.ServerTimeout = 30
        Assert.True(v.Connect())
        Return v
    End Function

    ''' <summary>Saves the job's design and resets the job through the server, and puts its program in the job folder.</summary>
    Private Function PutJob(ByVal name As String, ByVal script As String) As LanraTor.LanraTor.CRJobWorld
        Using c As New TestClient(S.Port)
            Dim de As New RemoteDesignObject
            de.FilePath = S.Root & ServerFixture.Domain & "\Jobs\" & name & ".xml"
            de.JobName = name
            de.AppDomainName = ServerFixture.Domain
            de.MemStream = New MemoryStream(New Byte() {65})
            c.Request("FILEIO_PROCESSSAVEDESIGN", de, "PROCESSSAVEDESIGN")
            Dim reset As New CRSimpleMessage(de.FilePath)
            reset.UDF1 = name
            reset.UDF2 = ServerFixture.Domain
            reset.UDF3 = "Job"
            c.Request("ADMIN_RESETPROCESS", reset, "PROCESSRESETPPROCESS")
        End Using
        Dim jw As New LanraTor.LanraTor.CRJobWorld(name, "\", ServerFixture.Domain, S.Root)
        Dim exe As String = Path.Combine(S.RootDir, ServerFixture.Domain, "Jobs", "crj_" & name, name & ".exe")
        Directory.CreateDirectory(Path.GetDirectoryName(exe))
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & script & vbLf)
        Process.Start("chmod", "+x """ & exe & """").WaitForExit()
        Return jw
    End Function

    <Fact>
    Public Sub Connect_WithWrongPassword_IsRefused()
        Dim v As New VISServer("127.0.0.1", CStr(S.Port), ServerFixture.User, "wrong")
        Assert.Throws(Of VISException)(Function() v.Connect())
        Assert.False(v.IsConnected)
    End Sub

    ''' <summary>A program on the port that accepts the connection and never answers.</summary>
    <Fact>
    Public Sub Connect_ToAPortThatNeverAnswers_GivesUpAfterTheTimeout()
        Dim silent As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        silent.Start()
        Try
            Dim v As New VISServer("127.0.0.1", CStr(CType(silent.LocalEndpoint, Net.IPEndPoint).Port), ServerFixture.User, ServerFixture.Password)
            v.ServerTimeout = 2
            Dim attempt = Threading.Tasks.Task.Run(Sub() Assert.Throws(Of VISException)(Function() v.Connect()))
            Assert.True(attempt.Wait(30000), "Connect never returned")
            Assert.False(v.IsConnected)
        Finally
            silent.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub GetAppDomains_ListsTheServerDomains()
        Dim v = Connected()
        Try
            Assert.Contains(v.GetAppDomains().Cast(Of ApplicationDomain), Function(a) a.ApplicationDomainName = ServerFixture.Domain)
        Finally
            v.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RunJob_StartsTheJobProgram()
        Dim marker As String = Path.Combine(S.RootDir, "ran.txt")
        PutJob("RunMe", "echo ran > '" & marker & "'")
        Dim v = Connected()
        Try
            Assert.True(v.RunJob("RunMe", ServerFixture.Domain))
            For i As Integer = 1 To 50
                If File.Exists(marker) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(File.Exists(marker))
        Finally
            v.Close()
        End Try
    End Sub
    <Fact>
    Public Sub StopJob_SetsTheStopFlagInTheControlFile()
        PutJob("StopMe", "true")
        Dim v = Connected()
        Try
            Assert.True(v.StopJob("StopMe", ServerFixture.Domain))
            Assert.Equal("0", File.ReadAllText(Path.Combine(S.RootDir, ServerFixture.Domain, "Jobs", "crj_StopMe", "StopMeCtrl.crf")).Trim)
        Finally
            v.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResetJob_MarksTheJobStoppedAndReadyToRun()
        PutJob("ResetMe", "true")
        Dim v = Connected()
        Try
            v.StopJob("ResetMe", ServerFixture.Domain)
            Assert.True(v.ResetJob("ResetMe", ServerFixture.Domain))
            Assert.Equal("1", File.ReadAllText(Path.Combine(S.RootDir, ServerFixture.Domain, "Jobs", "crj_ResetMe", "ResetMeCtrl.crf")).Trim)
            Assert.Equal(JobStatus.JobStatusTypes.Stopped, v.GetJobStatus("ResetMe", ServerFixture.Domain).JobStatus)
        Finally
            v.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GetJobs_ListsTheJobsOfTheDomain()
        PutJob("ListMe", "true")
        Dim v = Connected()
        Try
            Assert.Contains(v.GetJobs(ServerFixture.Domain).Cast(Of JobStatus), Function(j) j.JobName = "ListMe")
        Finally
            v.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GetJobStatistics_ReturnsWhatTheJobRecorded()
        Dim jw = PutJob("StatMe", "true")
        Dim stats As New LanraTor.LanraTor.CRJobStatisticsFunctions(jw.StatsFileName, 30)
        stats.AddOrUpdateStatistics("StatMe", "Customers", "Text", LanraTor.LanraTor.CRJobStatistics.StatusTypes.Finished, 42, Now)
        stats.Cleanup()
        Dim v = Connected()
        Try
            Dim got = v.GetJobStatistics("StatMe", ServerFixture.Domain).Cast(Of JobStatistics).Single(Function(j) j.ObjectName = "Customers")
            Assert.Equal(42L, got.RecordCount)
        Finally
            v.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GetJobLogEvents_ReturnsTheJobLog()
        Dim jw = PutJob("LogMe", "true")
        Dim log As New LanraTor.LanraTor.CRLogEventFunctions(jw.LogFileName, 30)
        log.CreateNew()
        log.AddLogEvent("LogMe", LanraTor.LanraTor.CRLogEvent.LogEventTypes.Warning, "disk nearly full")
        log.ManualFlush()
        log.Cleanup()
        Dim v = Connected()
        Try
            Dim got = v.GetJobLogEvents("LogMe", ServerFixture.Domain).Cast(Of LogEvent).Single(Function(e) e.LogEventMessage = "disk nearly full")
            Assert.Equal(LogEvent.LogEventTypes.Warning, got.LogEventType)
        Finally
            v.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Parameters_SetGetClear()
        Dim jw = PutJob("ParamMe", "true")
        Dim v = Connected()
        Try
            Assert.True(v.SetParameterValue("ParamMe", ServerFixture.Domain, "Region", "North"))
            Assert.Contains("North", File.ReadAllText(Path.Combine(S.RootDir, ServerFixture.Domain, "Jobs", "crj_ParamMe", "ParamMeParam.crf")))
            Assert.Contains(v.GetParameters("ParamMe", ServerFixture.Domain).Cast(Of Parameter), Function(p) p.pName = "Region" AndAlso p.pValue = "North")
            Assert.True(v.ClearParameters("ParamMe", ServerFixture.Domain))
            Assert.Empty(v.GetParameters("ParamMe", ServerFixture.Domain))
        Finally
            v.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only the root folder is checked: Mono's TreeNode loses its child nodes when deserialized,
    ''' so the sub-folders do not cross the wire here.
    ''' </summary>
    <Fact>
    Public Sub GetJobDirectories_ReturnsTheJobsFolder()
        PutJob("DirMe", "true")
        Dim v = Connected()
        Try
            Dim root = v.GetJobDirectories(ServerFixture.Domain)
            Assert.Equal("Jobs", root.Node)
            Assert.Equal(S.Root & ServerFixture.Domain & "\Jobs\", root.Tag)
        Finally
            v.Close()
        End Try
    End Sub
End Class
