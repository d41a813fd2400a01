Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRFilePackager.MIVEZOPackages
Imports XDoc.AldaZo

''' <summary>
''' Build › Package Job on one server and Build › Load Job Package on a second one, as the main
''' program sends them; the job then runs on the second server from the files the package brought.
''' </summary>
<Collection("Server")>
Public Class PackageTests
    Private ReadOnly S As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        S = fixture
    End Sub

    ''' <summary>
    ''' Starts the job as Job Control does and returns the end its log (as Job Control reads it) tells
    ''' next: the status file can't tell, a loaded package's job is Complete there before it runs.
    ''' </summary>
    Private Shared Function RunToEnd(ByVal c As TestClient, ByVal jw As CRJobWorld) As String
        Dim ends As Func(Of String()) = Function() CType(c.Request("ADMIN_REQUESTJOBLOG", New CRSimpleMessage(jw.LogFileName) With {.UDF1 = jw.JobName}, "PROCESSREQUESTLOG").ObjectToProcess, CRLogEventCollection).Cast(Of CRLogEvent).Select(Function(e) e.LogEventMessage).Where(Function(m) m.StartsWith("Job " & jw.JobName & " ended")).ToArray
        Dim before As Integer = ends().Length
        Assert.Equal("OK", CType(c.Request("ADMIN_STARTPROCESS", New CRSimpleMessage(jw.JobPath) With {.UDF1 = ""}, "PROCESSSTARTPROCESS").ObjectToProcess, CRSimpleMessage).Message)
        For i As Integer = 1 To 120
            If ends().Length > before Then Return ends().Last
            Threading.Thread.Sleep(500)
        Next
        Return "no end logged"
    End Function

    <Fact>
    Public Sub PackagedJob_LoadedOnSecondServer_RunsThere()
        Const JobName As String = "PackedCopy"
        Dim outFile As String = Path.Combine(S.RootDir, "packed.csv")
        File.WriteAllText(Path.Combine(S.RootDir, "packin.csv"), "Name" & vbLf & "Ann" & vbLf & "Bob" & vbLf)
        Dim jw As CRJobWorld
        Dim pkg As VISFilePackageTransport
        Using c As New TestClient(S.Port)
            jw = JobRunTests.BuildOnServer(c, S, JobName, Path.Combine(S.RootDir, "packin.csv"), outFile)
            Assert.Equal("Job PackedCopy ended: Finished", RunToEnd(c, jw))   ' packaged when Finished
            File.Delete(outFile)
            Dim msg As New CRSimpleMessage(jw.JobDesignFile) With {.UDF1 = ServerFixture.Domain, .UDF2 = JobName}
            pkg = CType(c.Request("FILEIO_PACKAGEJOB", msg, "PROCESSPACKAGEDFILE").ObjectToProcess, VISFilePackageTransport)
        End Using

        ' the second server, with a domain of its own
        Dim port2 As Integer
        Dim root2 As String = S.Root & "second\"
        Dim second As SmartListener = ServerFixture.StartServer("127.0.0.1", port2)
        Try
            Using c As New TestClient(port2)
                Dim ad As New CRApplicationDomain With {.m_ApplicationDomainName = "SrvTest2", .m_FilePath = root2, .m_UserWhoCreated = "administrator"}
                c.Request("ADMIN_ADDAPPDOMAIN", ad, "ADMIN_PROCESSAPPDOMAINLIST")
                Dim jw2 As New CRJobWorld(JobName, "\", "SrvTest2", root2)
                pkg.SelectedJobPath = jw2.JobDesignFile
                pkg.SelectedAppDomain = "SrvTest2"
                pkg.SelectedJobName = JobName
                Assert.Equal("OK", CType(c.Request("FILEIO_UNPACKAGEJOB", pkg, "PROCESSUNPACKAGEDFILE").ObjectToProcess, CRSimpleMessage).Message)

                Assert.Equal("Job PackedCopy ended: Finished", RunToEnd(c, jw2))
                Dim st = CType(c.Request("ADMIN_REQUESTJOBSTATUSFILE", New CRSimpleMessage(jw2.JobStatusFileName), "PROCESSJOBSTATUSFILE").ObjectToProcess, CRJobStatusCollection).ItemData(JobName)
                Assert.Equal(CRJobStatus.StatusTypes.Finished, st.JobStatus)   ' as Job Control there reads it, with the run's end
                Assert.False(String.IsNullOrEmpty(st.RunToTime), "the run did not reach the second server's status file")
            End Using
        Finally
            ServerFixture.CloseServer(second)
        End Try
        Assert.Equal(New String() {"Ann", "Bob"}, File.ReadAllLines(outFile))
    End Sub
End Class
