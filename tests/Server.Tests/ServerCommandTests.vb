Imports PelreTo.PririRia
Imports LanraTor.LanraTor

''' <summary>
''' Requests of each command family sent over a real connection to the server on 127.0.0.1, each
''' checked on the files the server wrote.
''' </summary>
<Collection("Server")>
Public Class ServerCommandTests
    Private ReadOnly S As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub Handshake_SendsConnectionInfoAndAnswersAfterClientInfo()
        Using c As New TestClient(S.Port)
            Assert.Equal("ENTERPRISE", c.ConnInfo.ServerType)
            Assert.Contains(c.ConnInfo.AppDomains, Function(a) a.m_ApplicationDomainName = ServerFixture.Domain)
            Assert.NotNull(c.ConnInfo.UserRoles.Users.Item(ServerFixture.User))
            Dim reply = c.Request("SERVER_DOESFILEEXIST", S.DomainFile("CRJobStatus.xml"), "SERVER_DOESFILEEXIST")
            Assert.Equal("YES", reply.ObjectToProcess)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownCommand_GetsServerError()
        Using c As New TestClient(S.Port)
            Dim cmd As New CRProcessCommand("ADMIN_NOSUCHCOMMAND", CRProcessCommand.CRCommandState.Request)
            c.Conn.Send(cmd)
            Dim reply = c.WaitFor("PROCESSSERVERERROR")
            Assert.Equal("PROCESSSERVERERROR", reply.Command)
            Assert.Contains("ADMIN_NOSUCHCOMMAND", CType(reply.ObjectToProcess, CRServerError).ErrorMessage)
        End Using
    End Sub

    <Fact>
    Public Sub AppDomainList_HoldsTheDomain()
        Using c As New TestClient(S.Port)
            Dim reply = c.Request("ADMIN_REQUESTAPPDOMAINLIST", Nothing, "ADMIN_PROCESSAPPDOMAINLIST")
            Dim domains = CType(reply.ObjectToProcess, CRApplicationDomain())
            Assert.Contains(domains, Function(a) a.m_ApplicationDomainName = ServerFixture.Domain)
        End Using
    End Sub

    <Fact>
    Public Sub AppDomain_AddEditDelete_UpdatesTheDomainFiles()
        Dim registry As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppDomains.xml")
        Using c As New TestClient(S.Port)
            Dim ad As New CRApplicationDomain
            ad.m_ApplicationDomainName = "AddDom"
            ad.m_FilePath = S.Root
            ad.m_UserWhoCreated = "administrator"
            Dim added = CType(c.Request("ADMIN_ADDAPPDOMAIN", ad, "ADMIN_PROCESSAPPDOMAINLIST").ObjectToProcess, CRApplicationDomain())
            Assert.Contains(added, Function(a) a.m_ApplicationDomainName = "AddDom")
            Assert.True(File.Exists(Path.Combine(S.RootDir, "AddDom", "CRJobStatus.xml")))
            Assert.Contains("AddDom", File.ReadAllText(registry))

            ad.m_UserWhoCreated = "editor"
            Dim edited = CType(c.Request("ADMIN_EDITAPPDOMAIN", ad, "ADMIN_PROCESSAPPDOMAINLIST").ObjectToProcess, CRApplicationDomain())
            Assert.Equal("editor", edited.Single(Function(a) a.m_ApplicationDomainName = "AddDom").m_UserWhoCreated)

            Dim left = CType(c.Request("ADMIN_DELETEAPPDOMAIN", "AddDom", "ADMIN_PROCESSAPPDOMAINLIST").ObjectToProcess, CRApplicationDomain())
            Assert.DoesNotContain(left, Function(a) a.m_ApplicationDomainName = "AddDom")
            Assert.DoesNotContain("AddDom", File.ReadAllText(registry))
            Assert.Contains(ServerFixture.Domain, File.ReadAllText(registry))
        End Using
    End Sub

    <Fact>
    Public Sub UsersAndRoles_AddUserAndPutInRole()
        Dim usersFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "conf", "Users.dat")
        Using c As New TestClient(S.Port)
            Dim before As Date = File.GetLastWriteTimeUtc(usersFile)
            Dim msg As New CRSimpleMessage("roleuser")
            msg.UDF1 = "pw12345"
            msg.UDF2 = "False"
            Assert.Equal("OK", CType(c.Request("ADMIN_ADDUSERS", msg, "PROCESSADDUSERS").ObjectToProcess, CRSimpleMessage).Message)
            Dim toRole As New CRSimpleMessage("roleuser")
            toRole.UDF1 = "Design"
            toRole.UDF2 = ServerFixture.Domain
            Assert.Equal("OK", CType(c.Request("ADMIN_ADDUSERTOROLE", toRole, "PROCESSADDUSERTOROLE").ObjectToProcess, CRSimpleMessage).Message)

            Dim data = CType(c.Request("ADMIN_REQUESTUSERSANDROLES", New CRSimpleMessage(""), "PROCESSUSERSANDROLES").ObjectToProcess, DralaVio.LanraTor.CRUsersAndRoleData)
            Assert.NotNull(data.Users.Item("roleuser"))
            Assert.True(data.UserRoles.IsUserInRole("roleuser", "Design", ServerFixture.Domain))
            Assert.True(File.GetLastWriteTimeUtc(usersFile) >= before)
        End Using
    End Sub

    <Fact>
    Public Sub Design_SaveThenOpen_WritesAndReadsTheDesignFile()
        Using c As New TestClient(S.Port)
            Dim de As New RemoteDesignObject
            de.FilePath = S.Root & ServerFixture.Domain & "\Jobs\DesignJob.xml"
            de.JobName = "DesignJob"
            de.JobType = "Job"
            de.AppDomainName = ServerFixture.Domain
            de.MemStream = New MemoryStream(System.Text.Encoding.Default.GetBytes("<design>one</design>"))
            Assert.Equal("OK", CType(c.Request("FILEIO_PROCESSSAVEDESIGN", de, "PROCESSSAVEDESIGN").ObjectToProcess, CRSimpleMessage).Message)
            Assert.Equal("<design>one</design>", File.ReadAllText(S.DomainFile("Jobs", "DesignJob.xml")))

            Dim open As New RemoteDesignObject
            open.FilePath = de.FilePath
            Dim got = CType(c.Request("FILEIO_PROCESSOPENDESIGN", open, "PROCESSOPENDESIGN").ObjectToProcess, RemoteDesignObject)
            Assert.Equal("<design>one</design>", System.Text.Encoding.Default.GetString(got.MemStream.ToArray()))
        End Using
    End Sub

    <Fact>
    Public Sub JobStatusFile_ListsTheResetJob()
        Using c As New TestClient(S.Port)
            Dim de As New RemoteDesignObject
            de.FilePath = S.Root & ServerFixture.Domain & "\Jobs\StatusJob.xml"
            de.JobName = "StatusJob"
            de.AppDomainName = ServerFixture.Domain
            de.MemStream = New MemoryStream(New Byte() {65})
            c.Request("FILEIO_PROCESSSAVEDESIGN", de, "PROCESSSAVEDESIGN")
            Dim reset As New CRSimpleMessage(de.FilePath)
            reset.UDF1 = "StatusJob"
            reset.UDF2 = ServerFixture.Domain
            reset.UDF3 = "Job"
            c.Request("ADMIN_RESETPROCESS", reset, "PROCESSRESETPPROCESS")
            Assert.Contains("StatusJob", File.ReadAllText(S.DomainFile("CRJobStatus.xml")))

            Dim reply = c.Request("ADMIN_REQUESTJOBSTATUSFILE", New CRSimpleMessage(S.Root & ServerFixture.Domain & "\CRJobStatus.xml"), "PROCESSJOBSTATUSFILE")
            Dim col = CType(reply.ObjectToProcess, CRJobStatusCollection)
            Assert.Contains(col.Cast(Of CRJobStatus), Function(j) j.JobName = "StatusJob")
        End Using
    End Sub

    <Fact>
    Public Sub JobLog_ReturnsTheEventsOfTheLogFile()
        Dim log As New CRLogEventFunctions(S.Root & "joblog.crf", 30)
        log.CreateNew()
        log.AddLogEvent("LogJob", CRLogEvent.LogEventTypes.Informational, "hello from the job")
        log.ManualFlush()
        log.Cleanup()
        Using c As New TestClient(S.Port)
            Dim reply = c.Request("ADMIN_REQUESTJOBLOG", New CRSimpleMessage(S.Root & "joblog.crf"), "PROCESSREQUESTLOG")
            Dim events = CType(reply.ObjectToProcess, CRLogEventCollection)
            Assert.Contains(events.Cast(Of CRLogEvent), Function(e) e.LogEventMessage = "hello from the job")
        End Using
    End Sub

    <Fact>
    Public Sub DirectoryInfo_ListsTheDomainFolder()
        Using c As New TestClient(S.Port)
            Dim reply = c.Request("SENDDIRECTORYINFO", New CRSimpleMessage(Path.Combine(S.RootDir, ServerFixture.Domain)), "PROCESSDIRECTORYINFO")
            Dim info = CType(reply.ObjectToProcess, CRServerDirectoryInfo)
            Assert.Contains(info.ServerFiles.Cast(Of FileInfo), Function(f) f.Name = "CRJobStatus.xml")
        End Using
    End Sub

    <Fact>
    Public Sub Schedule_SaveReadClear()
        Dim schedPath As String = S.Root & ServerFixture.Domain & "\CRScheduler.xml"
        Using c As New TestClient(S.Port)
            Dim so As New CRScheduler.CRServerObjects.CRSchedulerObject
            so.SchedulerPath = schedPath
            so.JobName = "SchedJob"
            so.SchedulerObj = New CRScheduler.CRServerObjects.CRScheduler
            so.SchedulerObj.JobName = "SchedJob"
            so.SchedulerObj.rdoEvery = True
            so.SchedulerObj.lstDays = "Monday"
            Assert.Equal("OK", CType(c.Request("ADMIN_SAVESCHEDULE", so, "PROCESSSAVESCHEDULE").ObjectToProcess, CRSimpleMessage).Message)
            Assert.Contains("SchedJob", File.ReadAllText(S.DomainFile("CRScheduler.xml")))

            Dim ask As New CRSimpleMessage(schedPath)
            ask.UDF1 = "SchedJob"
            Dim got = CType(c.Request("ADMIN_REQUESTSCHEDULE", ask, "PROCESSSCHEDULE").ObjectToProcess, CRScheduler.CRServerObjects.CRScheduler)
            Assert.Equal("Monday", got.lstDays)

            Dim clear As New CRSimpleMessage("SchedJob")
            clear.UDF1 = schedPath
            c.Request("ADMIN_CLEARSCHEDULE", clear, "PROCESSCLEARSCHEDULE")
            Assert.DoesNotContain("SchedJob", File.ReadAllText(S.DomainFile("CRScheduler.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub MetaData_DuplicateOntoAnExistingName_IsRefusedAndKeepsTheFile()
        Dim folder As String = S.Root & ServerFixture.Domain & "\MetaData"
        Directory.CreateDirectory(S.DomainFile("MetaData"))
        Using c As New TestClient(S.Port)
            For Each name As String In New String() {"DupSource", "DupTarget"}
                Dim md As New CRFileStructureMetaData
                md.Name = name
                md.Tablename = name & "Table"
                md.ApplicationDomain = ServerFixture.Domain
                md.FilePath = folder & "\"
                c.Request("ADMIN_SAVEFSMETADATA", md, "PROCESSSAVEMETADATASTATUS")
            Next

            'the folder as given without its trailing backslash
            Dim dup As New CRSimpleMessage("DupSource")
            dup.UDF1 = folder
            dup.UDF2 = folder & "\DupSource.xml"
            dup.UDF3 = ServerFixture.Domain
            dup.UDF4 = "DupTarget"
            Dim cmd As New CRProcessCommand("ADMIN_DUPLICATEFSMETADATA", CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = dup
            c.Conn.Send(cmd)
            Assert.Equal("PROCESSSERVERERROR", c.WaitFor("PROCESSDUPLICATEFSMETADATA").Command)
            Assert.Contains("DupTargetTable", File.ReadAllText(S.DomainFile("MetaData", "DupTarget.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub UploadAssembly_IsWrittenIntoTheServerFolderOnly()
        Using c As New TestClient(S.Port)
            Dim up As New UploadCompiledJob
            up.MemStream = New MemoryStream(New Byte() {1, 2, 3})
            up.FilePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Uploaded.dll")
            c.Request("FILEIO_UPLOADASSEMBLY", up, "PROCESSUPLOADASSEMBLY")
            Assert.Equal(3, File.ReadAllBytes(up.FilePath).Length)
            File.Delete(up.FilePath)

            up.FilePath = Path.Combine(S.RootDir, "Uploaded.dll")
            Dim cmd As New CRProcessCommand("FILEIO_UPLOADASSEMBLY", CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = up
            c.Conn.Send(cmd)
            Assert.Equal("PROCESSSERVERERROR", c.WaitFor("PROCESSUPLOADASSEMBLY").Command)
            Assert.False(File.Exists(up.FilePath))
        End Using
    End Sub

    <Fact>
    Public Sub CacheBlock_ReturnsTheRecordsAndNothingMore()
        Dim cacheFile As String = Path.Combine(S.RootDir, "Block.cache")
        File.WriteAllText(cacheFile, "AB" & vbCrLf & "CD" & vbCrLf & "EF")
        Dim ccw As New CRKernel.CRServerObjects.CRCacheWorker
        ccw.JobCacheFile = cacheFile
        Assert.Equal("AB" & vbCrLf & "CD", System.Text.Encoding.ASCII.GetString(ccw.ReadBlock(1, 2).ToArray()))
    End Sub
End Class
