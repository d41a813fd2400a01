Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports XDoc.AldaZo

''' <summary>
''' A compiled job copying a large text file, started by the server: the monitor reads its statistics
''' while it runs, and a stop through the server (VISServer.StopJob, as Job Control's Stop) ends it.
''' </summary>
<Collection("Server")>
Public Class JobStopTests
    Private ReadOnly S As ServerFixture
    Private Const InRows As Integer = 3000000

    Public Sub New(ByVal fixture As ServerFixture)
        S = fixture
    End Sub

    ''' <summary>Compiles the job on the server and starts it; returns once its status is Running.</summary>
    Private Function StartLongJob(ByVal c As TestClient, ByVal JobName As String) As CRJobWorld
        Dim inFile As String = Path.Combine(S.RootDir, JobName & "In.csv")
        Using w As New StreamWriter(inFile)
            w.Write("Name" & vbLf)
            For i As Integer = 1 To InRows
                w.Write("n" & i & vbLf)
            Next
        End Using
        Dim jw As CRJobWorld = JobRunTests.BuildOnServer(c, S, JobName, inFile, Path.Combine(S.RootDir, JobName & "Out.csv"))
        Dim start As New CRSimpleMessage(jw.JobPath)
        start.UDF1 = ""
        c.Request("ADMIN_STARTPROCESS", start, "PROCESSSTARTPROCESS")
        WaitForStatus(c, jw, JobName, CRJobStatus.StatusTypes.Running)
        Return jw
    End Function

    ''' <summary>The job's status once it is Wanted, or as it stands after a minute.</summary>
    Friend Shared Function WaitForStatus(ByVal c As TestClient, ByVal jw As CRJobWorld, ByVal JobName As String, ByVal Wanted As CRJobStatus.StatusTypes) As CRJobStatus.StatusTypes
        Dim st As CRJobStatus = Nothing
        For i As Integer = 1 To 240
            st = CType(c.Request("ADMIN_REQUESTJOBSTATUSFILE", New CRSimpleMessage(jw.JobStatusFileName), "PROCESSJOBSTATUSFILE").ObjectToProcess, CRJobStatusCollection).ItemData(JobName)
            If st IsNot Nothing AndAlso st.JobStatus = Wanted Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Return st.JobStatus
    End Function

    ''' <summary>The output's line of the statistics, as the monitor asks the server for it, once it has rows.</summary>
    Private Function OutputStatistics(ByVal c As TestClient, ByVal JobName As String) As CRJobStatistics
        Dim native As String = Path.Combine(S.RootDir, ServerFixture.Domain, "Jobs", "crj_" & JobName, JobName & "Stats.crf")
        Dim jw As New CRJobWorld(JobName, "\", ServerFixture.Domain, S.Root)
        For i As Integer = 1 To 240
            If File.Exists(native) Then
                Dim all = CType(c.Request("ADMIN_REQUESTJOBSTATISTICSFILE", New CRSimpleMessage(jw.StatsFileName), "PROCESSJOBSTATISTICSFILE").ObjectToProcess, CRJobStatisticsCollection)
                Dim js As CRJobStatistics = all.Cast(Of CRJobStatistics).FirstOrDefault(Function(x) x.JobObj = "copy")
                If js IsNot Nothing AndAlso js.JobObjRecordCount > 0 Then Return js
            End If
            Threading.Thread.Sleep(250)
        Next
        Return Nothing
    End Function

    ''' <summary>Stops a job as Job Control's Stop does: VISServer.StopJob on a connection of its own.</summary>
    Friend Shared Function StopThroughServer(ByVal S As ServerFixture, ByVal JobName As String) As Boolean
        Dim v As New BeldeTia.VISControls.VISServer("127.0.0.1", CStr(S.Port), ServerFixture.User, ServerFixture.Password)
        v.ServerTimeout = 30
        Assert.True(v.Connect())
        Try
            Return v.StopJob(JobName, ServerFixture.Domain)
        Finally
            v.Close()
        End Try
    End Function

    <Fact>
    Public Sub RunningJob_StoppedThroughTheServer_EndsStoppedBeforeItsLastRow()
        Const JobName As String = "StopLong"
        Using c As New TestClient(S.Port)
            Dim jw As CRJobWorld = StartLongJob(c, JobName)
            Assert.NotNull(OutputStatistics(c, JobName))
            Assert.True(StopThroughServer(S, JobName))
            Assert.Equal(CRJobStatus.StatusTypes.Stopped, WaitForStatus(c, jw, JobName, CRJobStatus.StatusTypes.Stopped))
        End Using
        Dim outRows As Integer = File.ReadLines(Path.Combine(S.RootDir, JobName & "Out.csv")).Count
        Assert.InRange(outRows, 1, InRows - 1)
    End Sub

    <Fact>
    Public Sub RunningJob_StatisticsShowItsRowsWhileItRuns()
        Const JobName As String = "StatsLong"
        Using c As New TestClient(S.Port)
            Dim jw As CRJobWorld = StartLongJob(c, JobName)
            Try
                Dim js As CRJobStatistics = OutputStatistics(c, JobName)
                Assert.NotNull(js)
                Assert.Equal(CRJobStatistics.StatusTypes.Running, js.JobObjStatus)
                Assert.True(js.JobObjStartTime < js.JobObjCurTime)
            Finally
                c.Request("ADMIN_STOPPROCESS", New CRSimpleMessage(jw.ControlFileName), "PROCESSSTOPPROCESS")
                WaitForStatus(c, jw, JobName, CRJobStatus.StatusTypes.Stopped)
            End Try
        End Using
    End Sub
End Class
