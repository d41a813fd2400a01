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

    ''' <summary>Starts the job as Job Control does and waits for its status to say Finished.</summary>
    Private Shared Sub RunToEnd(ByVal c As TestClient, ByVal jw As CRJobWorld)
        Assert.Equal("OK", CType(c.Request("ADMIN_STARTPROCESS", New CRSimpleMessage(jw.JobPath) With {.UDF1 = ""}, "PROCESSSTARTPROCESS").ObjectToProcess, CRSimpleMessage).Message)
        Dim status As CRJobStatus = Nothing
        For i As Integer = 1 To 120
            status = CType(c.Request("ADMIN_REQUESTJOBSTATUSFILE", New CRSimpleMessage(jw.JobStatusFileName), "PROCESSJOBSTATUSFILE").ObjectToProcess, CRJobStatusCollection).ItemData(jw.JobName)
            If status.JobStatus = CRJobStatus.StatusTypes.Finished Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.Equal(CRJobStatus.StatusTypes.Finished, status.JobStatus)
    End Sub

    <Fact>
    Public Sub PackagedJob_LoadedOnSecondServer_RunsThere()
        Const JobName As String = "PackedCopy"
        Dim outFile As String = Path.Combine(S.RootDir, "packed.csv")
        File.WriteAllText(Path.Combine(S.RootDir, "packin.csv"), "Name" & vbLf & "Ann" & vbLf & "Bob" & vbLf)
        Dim compiler As New CRCompiler()
        compiler.Document = JobRunTests.CopyDesign(JobName, Path.Combine(S.RootDir, "packin.csv"), outFile)
        compiler.InstanceLocation = CRCompiler.InstanceLocations.Server
        Dim vb As String = Path.Combine(S.RootDir, JobName & ".vb")
        Assert.True(compiler.GenerateCode(vb, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CRCodeStore.xml"), CRCompiler.CodeTypes.Exe, S.Root & ServerFixture.Domain & "\CRJobStatus.xml"), compiler.ErrorString)
        Dim jw As New CRJobWorld(JobName, "\", ServerFixture.Domain, S.Root)
        Directory.CreateDirectory(jw.ExePathOnly)
        Dim pkg As VISFilePackageTransport
        Using c As New TestClient(S.Port)
            Dim up As New UploadCompiledJob With {.FilePath = jw.VBFileName, .CompileAsEXE = True, .JobType = "Job", .CompiledFilePath = jw.JobPath, .AppDomain = ServerFixture.Domain, .AppDomainPath = S.Root, .JobName = JobName, .MemStream = New MemoryStream(File.ReadAllBytes(vb))}
            Dim cro = CType(c.Request("FILEIO_UPLOADCOMPILEDJOB", up, "PROCESSUPLOADCOMPILEDJOB").ObjectToProcess, CompilationReturnObject)
            Assert.False(cro.CompileErrors.HasErrors, cro.Output)
            RunToEnd(c, jw)   ' a job is packaged when Ready or Finished
            File.Delete(outFile)
            Dim msg As New CRSimpleMessage(jw.JobDesignFile) With {.UDF1 = ServerFixture.Domain, .UDF2 = JobName}
            pkg = CType(c.Request("FILEIO_PACKAGEJOB", msg, "PROCESSPACKAGEDFILE").ObjectToProcess, VISFilePackageTransport)
        End Using

        ' the second server, with a domain of its own
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port2 As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim root2 As String = S.Root & "second\"
        Dim second As New SmartListener(New CRKernel.CRServerObjects.CRServer(), "ENTERPRISE")
        second.ListenOn(port2)
        Try
            Using c As New TestClient(port2)
                Dim ad As New CRApplicationDomain With {.m_ApplicationDomainName = "SrvTest2", .m_FilePath = root2, .m_UserWhoCreated = "administrator"}
                c.Request("ADMIN_ADDAPPDOMAIN", ad, "ADMIN_PROCESSAPPDOMAINLIST")
                Dim jw2 As New CRJobWorld(JobName, "\", "SrvTest2", root2)
                pkg.SelectedJobPath = jw2.JobDesignFile
                pkg.SelectedAppDomain = "SrvTest2"
                pkg.SelectedJobName = JobName
                Assert.Equal("OK", CType(c.Request("FILEIO_UNPACKAGEJOB", pkg, "PROCESSUNPACKAGEDFILE").ObjectToProcess, CRSimpleMessage).Message)

                RunToEnd(c, jw2)
            End Using
        Finally
            second.Close()
        End Try
        Assert.Equal(New String() {"Ann", "Bob"}, File.ReadAllLines(outFile))
    End Sub
End Class
