Imports System.IO
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRServerInit.CR

Partial Public Class CRServer
    Inherits SmartConnection
    Implements IServer, IServerFactory


#Region "Private Variables"

    Private TempFilesPath As String

#End Region
#Region " Process Compiled Cache Job "

    Private Sub ProcessUploadCompiledCacheJob(ByVal obj As Object)

        Dim fs As FileStream
        Dim Forcerty As UploadCompiledJob
        Dim objAssemblyFunctions As CRAssemblyFunctions
        Dim objAssembly As CRAssembly = Nothing
        Dim cd As XDoc.AldaZo.CRCodeDom
        Dim aError As CRCompilerError
        Dim Results As Boolean

        Dim srcFile As String
        Dim dstFile As String
        Dim dumFileName As String
        Dim JobDirectory As String

        Dim JSConfig As String
        Dim CtrlName As String
        Dim LogName As String
        Dim StatsName As String
        Dim sErrMessage As String
        Dim retmsg As String

        Dim CRErrorCollection As CRCompilerErrorCollection
        Dim CRReturnValue As CompilationReturnObject
        Dim aRet As CRProcessCommand

        Dim objJobStatus As CRJobStatusFunctions
        Dim RetMessage As String

        Dim sLine As String

        'First Get Server Timeout
        Dim TimeOutSetting As Integer = 600
        Dim m_ServerInitFile As CRServerInitFile
        Try
            Dim FName As String
            Dim mFName As String

            m_ServerInitFile = New CRServerInitFile()
            TimeOutSetting = m_ServerInitFile.ConfigSettings.ServerTimeout
            m_ServerInitFile.Cleanup()
            m_ServerInitFile = Nothing

            If TimeOutSetting < 30 Then TimeOutSetting = 30
        Catch ex As Exception
            TimeOutSetting = 600
        Finally
            If Not m_ServerInitFile Is Nothing Then
                m_ServerInitFile.Cleanup()
                m_ServerInitFile = Nothing
            End If
        End Try

        If Not TypeOf (obj) Is UploadCompiledJob Then
            CRServer_SendError("Expecting UploadCompiledJob Object", 0, "ProcessUploadCompiledCacheJob", "a. Checking for valid UploadCompiledJob Object in ProcessUploadCompiledCacheJob", "")
            Exit Sub
        End If

        Try
            Forcerty = CType(obj, UploadCompiledJob)

            'Get Job Path
            JobDirectory = CacheFilesPath & Forcerty.JobName & "\"

            If Not IsPathInsideFolder(CacheFilesPath, JobDirectory) OrElse Not IsPathInsideFolder(CacheFilesPath, Forcerty.FilePath) OrElse Not IsPathInsideFolder(CacheFilesPath, Forcerty.CompiledFilePath) Then
                CRServer_SendError("Job name or file path is outside the cache folder", 0, "ProcessUploadCompiledCacheJob", "b. Checking job paths in ProcessUploadCompiledCacheJob", "")
                Exit Sub
            End If
            '---------------------------------------------------------------------------------------------------------------------------------------
            '   CREATE SAMPLE FILE OF Forcerty
            '---------------------------------------------------------------------------------------------------------------------------------------

            If Not Directory.Exists(CacheFilesPath) Then Directory.CreateDirectory(CacheFilesPath)
            If Not Directory.Exists(JobDirectory) Then Directory.CreateDirectory(JobDirectory)
            If File.Exists(Forcerty.FilePath) Then File.Delete(Forcerty.FilePath)

            fs = New FileStream(Forcerty.FilePath, FileMode.Create)

            Forcerty.MemStream.WriteTo(fs)
            fs.Flush()
            fs.Close()
            fs = Nothing

            CRReturnValue = New CompilationReturnObject()
            CRErrorCollection = New CRCompilerErrorCollection()

            CRReturnValue.Status = "OK"

            dumFileName = System.AppDomain.CurrentDomain.BaseDirectory
            If StrComp(dumFileName.Chars(dumFileName.Length - 1), "\") <> 0 Then dumFileName = dumFileName + "\"

            objAssemblyFunctions = New CRAssemblyFunctions(dumFileName + "CRAssemblies.xml", TimeOutSetting)
            Results = objAssemblyFunctions.LoadAssemblies()
            objAssemblyFunctions.Cleanup()
            objAssemblyFunctions.AssemblyCollection = AddJobLibraries(objAssemblyFunctions.AssemblyCollection, dumFileName)

            If Not objAssemblyFunctions.AssemblyCollection Is Nothing Then
                For Each objAssembly In objAssemblyFunctions.AssemblyCollection
                    If objAssembly.FromGAC = False Then
                        ' make sure the assembly file exist
                        If System.IO.File.Exists(objAssembly.AssemblyFullName) Then
                            ' copy in job folder
                            srcFile = objAssembly.AssemblyFullName
                            dstFile = JobDirectory & objAssembly.AssemblyName & ".dll"
                            Try
                                If (srcFile.ToUpper() <> dstFile.ToUpper()) Then
                                    System.IO.File.Copy(srcFile, dstFile, True)
                                End If
                            Catch ex As Exception
                                aError = New CRCompilerError()
                                CRErrorCollection.HasWarnings = True
                                aError.IsOtherError = True
                                aError.ErrorText = "Unable to shadow copy referenced assembly: " & dstFile & ControlChars.Cr & ControlChars.Lf & "[" & StreamHelper.ParseException(ex) & "]"
                                CRErrorCollection.Add(aError)
                            End Try
                        End If
                    End If
                Next
            End If

            cd = New XDoc.AldaZo.CRCodeDom(Forcerty.FilePath, Forcerty.CompiledFilePath, Forcerty.CompileAsEXE)

            If Not objAssembly Is Nothing Then cd.AdditionalAssemblies = objAssemblyFunctions.AssemblyCollection

            If cd.CompileVB() Then
                ' create the output
                Dim osb As New System.Text.StringBuilder
                Dim Val As String
                For Each Val In cd.Output
                    osb.Append(Val & Chr(13) & Chr(10))
                Next
                CRReturnValue.Output = osb.ToString()

                ' add the errors
                CRErrorCollection.BuildCollection(cd.Errors)
                CRReturnValue.CompileErrors = CRErrorCollection

                If InStr(CRReturnValue.Output, "Error") Then CRReturnValue.CompileErrors.HasErrors = True
                If InStr(CRReturnValue.Output, "Fatal") Then CRReturnValue.CompileErrors.HasErrors = True
            End If

            '---------------------------------------------------------------------------------------------------------------------------------------
            '   CREATE A DEFAULT STATUS FILE OF THE JOB
            '---------------------------------------------------------------------------------------------------------------------------------------
            JSConfig = JobDirectory & Forcerty.JobName & "JobStatus.xml"
            CtrlName = JobDirectory & Forcerty.JobName & "Ctrl.crf"
            LogName = JobDirectory & Forcerty.JobName & "Log.crf"
            StatsName = JobDirectory & Forcerty.JobName & "Stats.crf"

            If File.Exists(JSConfig) = False Then
                Try
                    objJobStatus = New CRJobStatusFunctions(JSConfig, TimeOutSetting)
                    objJobStatus.AddOrUpdateStatus(Forcerty.JobName, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.From, "", "", "0", "Cache")
                Catch

                Finally
                    If Not objJobStatus Is Nothing Then
                        objJobStatus.Cleanup()
                        objJobStatus = Nothing
                    End If
                End Try
            End If

            RetMessage = _ResetJobFiles(Forcerty.JobName, "Job", JSConfig, CtrlName, LogName, StatsName, "Cache", True, False)

            If RetMessage = "OK" Then
                CRReturnValue.Status = "OK"
            Else
                aError = New CRCompilerError()
                CRErrorCollection.HasWarnings = True
                aError.IsOtherError = True
                aError.ErrorText = "Compilation Complete, however there was an error updating the Job status files: " & RetMessage
                CRErrorCollection.Add(aError)
                CRReturnValue.Status = "ERROR"
                CRReturnValue.AdditionalMessages = "Job compiled, however there was an error updating the Job status files: " & RetMessage
            End If

            aRet = New CRProcessCommand("PROCESSUPLOADCOMPILEDJOB", CRProcessCommand.CRCommandState.Successful)
            aRet.ObjectToProcess = CRReturnValue
            Me.Send(aRet)

            Forcerty = Nothing
            Exit Sub

        Catch ex As Exception
            CRServer_SendError(Me.FormatEx(ex), 0, "ProcessUploadCompiledCacheJob", "c. Attempting to compile and save job", "")
            Exit Sub
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

    End Sub


#End Region
#Region " Reset Job Files "

    'private The is the main ResetJobFiles
    'will only reset if job is not running
    Private Function ResetJobFiles(ByVal FullJobPathAndName As String, ByVal JobName As String, ByVal JobType As String, ByVal AppDomainName As String, ByVal LogIt As Boolean, ByVal OnSave As Boolean) As String
        Dim RetMessage As String = "OK"

        Dim objAD As CRApplicationDomain
        Dim ADFns As Server_ApplicationDomainFunctions
        Dim sKey, ADName As String

        Dim bADFound As Boolean
        Dim CRAD As CRApplicationDomain

        Dim JobWorld As CRJobWorld
        Dim RelativePath As String

        'First Get Server Timeout
        Dim TimeOutSetting As Integer = 600
        Dim m_ServerInitFile As CRServerInitFile
        Try
            Dim FName As String
            Dim mFName As String

            m_ServerInitFile = New CRServerInitFile()
            TimeOutSetting = m_ServerInitFile.ConfigSettings.ServerTimeout
            m_ServerInitFile.Cleanup()
            m_ServerInitFile = Nothing

            If TimeOutSetting < 30 Then TimeOutSetting = 30
        Catch ex As Exception
            TimeOutSetting = 600
        Finally
            If Not m_ServerInitFile Is Nothing Then
                m_ServerInitFile.Cleanup()
                m_ServerInitFile = Nothing
            End If
        End Try

        Try
            ADFns = New Server_ApplicationDomainFunctions()
            ADFns.ReadAppDomainFile()

            For Each objAD In ADFns.AppDomains
                If objAD.m_ApplicationDomainName = AppDomainName Then
                    CRAD = objAD
                    Exit For
                End If
            Next

            JobWorld = New CRJobWorld()
            RelativePath = JobWorld.BuildRelativePathFromJobPath(FullJobPathAndName)
            JobWorld.JobName = JobName
            JobWorld.RelativePath = RelativePath
            JobWorld.AppDomainName = AppDomainName
            JobWorld.AppDomainPath = CRAD.m_FilePath
            JobWorld.SetupPaths()

            If Not Directory.Exists(JobWorld.ExePathOnly) Then Directory.CreateDirectory(JobWorld.ExePathOnly)

            RetMessage = _ResetJobFiles(JobName, JobType, JobWorld.JobStatusFileName, JobWorld.ControlFileName, JobWorld.LogFileName, JobWorld.StatsFileName, RelativePath, LogIt, OnSave)
        Catch ex As Exception
            RetMessage = ex.Message
        Finally
            If Not JobWorld Is Nothing Then JobWorld = Nothing
            If Not ADFns Is Nothing Then ADFns = Nothing
            If Not objAD Is Nothing Then objAD = Nothing
            If Not CRAD Is Nothing Then CRAD = Nothing
        End Try

        Return RetMessage
    End Function
    'private The is the main ResetJobFiles
    'will only reset if job is not running
    Private Function ForceResetJobFiles(ByVal FullJobPathAndName As String, ByVal JobName As String, ByVal JobType As String, ByVal AppDomainName As String, ByVal LogIt As Boolean, ByVal OnSave As Boolean) As String
        Dim RetMessage As String = "OK"

        Dim objAD As CRApplicationDomain
        Dim ADFns As Server_ApplicationDomainFunctions
        Dim sKey, ADName As String

        Dim bADFound As Boolean
        Dim CRAD As CRApplicationDomain

        Dim JobWorld As CRJobWorld
        Dim RelativePath As String

        'First Get Server Timeout
        Dim TimeOutSetting As Integer = 600
        Dim m_ServerInitFile As CRServerInitFile
        Try
            Dim FName As String
            Dim mFName As String

            m_ServerInitFile = New CRServerInitFile()
            TimeOutSetting = m_ServerInitFile.ConfigSettings.ServerTimeout
            m_ServerInitFile.Cleanup()
            m_ServerInitFile = Nothing

            If TimeOutSetting < 30 Then TimeOutSetting = 30
        Catch ex As Exception
            TimeOutSetting = 600
        Finally
            If Not m_ServerInitFile Is Nothing Then
                m_ServerInitFile.Cleanup()
                m_ServerInitFile = Nothing
            End If
        End Try

        Try
            ADFns = New Server_ApplicationDomainFunctions()
            ADFns.ReadAppDomainFile()

            For Each objAD In ADFns.AppDomains
                If objAD.m_ApplicationDomainName = AppDomainName Then
                    CRAD = objAD
                    Exit For
                End If
            Next

            JobWorld = New CRJobWorld()
            RelativePath = JobWorld.BuildRelativePathFromJobPath(FullJobPathAndName)
            JobWorld.JobName = JobName
            JobWorld.RelativePath = RelativePath
            JobWorld.AppDomainName = AppDomainName
            JobWorld.AppDomainPath = CRAD.m_FilePath
            JobWorld.SetupPaths()

            If Not Directory.Exists(JobWorld.ExePathOnly) Then Directory.CreateDirectory(JobWorld.ExePathOnly)

            RetMessage = _ForceResetJobFiles(JobName, JobType, JobWorld.JobStatusFileName, JobWorld.ControlFileName, JobWorld.LogFileName, JobWorld.StatsFileName, RelativePath, LogIt, OnSave)
        Catch ex As Exception
            RetMessage = ex.Message
        Finally
            If Not JobWorld Is Nothing Then JobWorld = Nothing
            If Not ADFns Is Nothing Then ADFns = Nothing
            If Not objAD Is Nothing Then objAD = Nothing
            If Not CRAD Is Nothing Then CRAD = Nothing
        End Try

        Return RetMessage
    End Function
    'used internally
    Private Function _ResetJobFiles(ByVal Jobname As String, ByVal JobType As String, ByVal JobStatusFile As String, ByVal JobControlFile As String, ByVal JobLogFile As String, ByVal JobStatsFile As String, ByVal RelativePath As String, ByVal LogIt As Boolean, ByVal OnSave As Boolean) As String
        Dim RetMessage As String = "OK"

        Dim JobCtrl As CRJobControl
        Dim aLog As CRLogEventFunctions
        Dim JSFns As CRJobStatusFunctions
        Dim objStatsFns As CRJobStatisticsFunctions
        Dim objJS As CRJobStatus

        'First Get Server Timeout
        Dim TimeOutSetting As Integer = 600
        Dim m_ServerInitFile As CRServerInitFile
        Try
            Dim FName As String
            Dim mFName As String

            m_ServerInitFile = New CRServerInitFile()
            TimeOutSetting = m_ServerInitFile.ConfigSettings.ServerTimeout
            m_ServerInitFile.Cleanup()
            m_ServerInitFile = Nothing

            If TimeOutSetting < 30 Then TimeOutSetting = 30
        Catch ex As Exception
            TimeOutSetting = 600
        Finally
            If Not m_ServerInitFile Is Nothing Then
                m_ServerInitFile.Cleanup()
                m_ServerInitFile = Nothing
            End If
        End Try
        Try
            JSFns = New CRJobStatusFunctions(JobStatusFile, TimeOutSetting)
            JSFns.LoadJobStatusList()

            objJS = JSFns.GetJobStatus(Jobname)
            If objJS.JobStatus <> CRJobStatus.StatusTypes.Running Then
                If OnSave = True Then
                    If Not objJS.JobStatus = CRJobStatus.StatusTypes.Never_Started Then
                        If JobType = "Batch" Then
                            JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Batch, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                        Else
                            JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                        End If
                    End If
                Else
                    If JobType = "Batch" Then
                        JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Batch, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                    Else
                        JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                    End If
                End If
                JobCtrl = New CRJobControl(JobControlFile, TimeOutSetting)
                JobCtrl.SetFlag(1)

                If LogIt Then
                    If File.Exists(JobLogFile) Then
                        aLog = New CRLogEventFunctions(JobLogFile, TimeOutSetting)
                        aLog.AddLogEvent(Jobname, CRLogEvent.LogEventTypes.Informational, "Reset called: " & Now)
                        aLog.ManualFlush()
                    Else
                        aLog = New CRLogEventFunctions(JobLogFile, TimeOutSetting)

                        aLog.CreateNew()
                        aLog.ManualFlush()

                    End If
                End If
                ' Clear the Stats file
                If File.Exists(JobStatsFile) Then
                    If OnSave = True Then
                        If Not objJS.JobStatus = CRJobStatus.StatusTypes.Never_Started Then
                            objStatsFns = New CRJobStatisticsFunctions(JobStatsFile, TimeOutSetting)
                            objStatsFns.ClearStatistics()
                        End If
                    Else
                        objStatsFns = New CRJobStatisticsFunctions(JobStatsFile, TimeOutSetting)
                        objStatsFns.ClearStatistics()
                    End If
                End If
            End If
        Catch ex As Exception
            RetMessage = ex.Message
        Finally
            If Not JSFns Is Nothing Then
                JSFns.Cleanup()
                JSFns = Nothing
            End If
            If Not JobCtrl Is Nothing Then
                JobCtrl.CleanUp()
                JobCtrl = Nothing
            End If
            If Not aLog Is Nothing Then
                aLog.Cleanup()
                aLog = Nothing
            End If
            If Not objStatsFns Is Nothing Then
                objStatsFns.Cleanup()
                objStatsFns = Nothing
            End If
        End Try

        Return RetMessage
    End Function
    Private Function _ForceResetJobFiles(ByVal Jobname As String, ByVal JobType As String, ByVal JobStatusFile As String, ByVal JobControlFile As String, ByVal JobLogFile As String, ByVal JobStatsFile As String, ByVal RelativePath As String, ByVal LogIt As Boolean, ByVal OnSave As Boolean) As String
        Dim RetMessage As String = "OK"

        Dim JobCtrl As CRJobControl
        Dim aLog As CRLogEventFunctions
        Dim JSFns As CRJobStatusFunctions
        Dim objStatsFns As CRJobStatisticsFunctions
        Dim objJS As CRJobStatus

        'First Get Server Timeout
        Dim TimeOutSetting As Integer = 600
        Dim m_ServerInitFile As CRServerInitFile
        Try
            Dim FName As String
            Dim mFName As String

            m_ServerInitFile = New CRServerInitFile()
            TimeOutSetting = m_ServerInitFile.ConfigSettings.ServerTimeout
            m_ServerInitFile.Cleanup()
            m_ServerInitFile = Nothing

            If TimeOutSetting < 30 Then TimeOutSetting = 30
        Catch ex As Exception
            TimeOutSetting = 600
        Finally
            If Not m_ServerInitFile Is Nothing Then
                m_ServerInitFile.Cleanup()
                m_ServerInitFile = Nothing
            End If
        End Try
        Try
            JSFns = New CRJobStatusFunctions(JobStatusFile, TimeOutSetting)
            JSFns.LoadJobStatusList()

            objJS = JSFns.GetJobStatus(Jobname)
            If OnSave = True Then
                If Not objJS.JobStatus = CRJobStatus.StatusTypes.Never_Started Then
                    If JobType = "Batch" Then
                        JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Batch, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                    Else
                        JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                    End If
                End If
            Else
                If JobType = "Batch" Then
                    JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Batch, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                Else
                    JSFns.AddOrUpdateStatus(Jobname, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", RelativePath)
                End If
            End If
            JobCtrl = New CRJobControl(JobControlFile, TimeOutSetting)
            JobCtrl.SetFlag(1)

            If LogIt Then
                If File.Exists(JobLogFile) Then
                    aLog = New CRLogEventFunctions(JobLogFile, TimeOutSetting)
                    aLog.AddLogEvent(Jobname, CRLogEvent.LogEventTypes.Informational, "Reset called: " & Now)
                    aLog.ManualFlush()
                Else
                    aLog = New CRLogEventFunctions(JobLogFile, TimeOutSetting)

                    aLog.CreateNew()
                    aLog.ManualFlush()

                End If
            End If
            ' Clear the Stats file
            If File.Exists(JobStatsFile) Then
                If OnSave = True Then
                    If Not objJS.JobStatus = CRJobStatus.StatusTypes.Never_Started Then
                        objStatsFns = New CRJobStatisticsFunctions(JobStatsFile, TimeOutSetting)
                        objStatsFns.ClearStatistics()
                    End If
                Else
                    objStatsFns = New CRJobStatisticsFunctions(JobStatsFile, TimeOutSetting)
                    objStatsFns.ClearStatistics()
                End If
            End If

        Catch ex As Exception
            RetMessage = ex.Message
        Finally
            If Not JSFns Is Nothing Then
                JSFns.Cleanup()
                JSFns = Nothing
            End If
            If Not JobCtrl Is Nothing Then
                JobCtrl.CleanUp()
                JobCtrl = Nothing
            End If
            If Not aLog Is Nothing Then
                aLog.Cleanup()
                aLog = Nothing
            End If
            If Not objStatsFns Is Nothing Then
                objStatsFns.Cleanup()
                objStatsFns = Nothing
            End If
        End Try

        Return RetMessage
    End Function


#End Region

#Region " Process Job Status File "

    Private Sub ProcessJobStatusFile(ByVal obj As Object)
        Dim aRet As CRProcessCommand
        Dim TmpFile As String
        Dim VISMsg As CRSimpleMessage
        Dim results As Boolean
        Dim JSFns As CRJobStatusFunctions
        Dim JobStatusCol As CRJobStatusCollection
        Dim TimeOutSetting As Integer = 10

        '------------------------------------------------------------------------------------------------------------------------
        Dim TmpTempFilesPath As String

        If Not TypeOf (obj) Is CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Object", 0, "ProcessJobStatusFile", "a. Checking for valid CRSimpleMessage Object in ProcessJobStatusFile", "")
            Exit Sub
        End If

        Try
            results = True

            VISMsg = CType(obj, CRSimpleMessage)

            Try
                'Get Temp File Name for shadow copy
                TmpFile = System.IO.Path.GetTempFileName()

                TmpTempFilesPath = TempFilesPath & ExtractFileName(TmpFile)

                If File.Exists(TmpFile) = True Then
                    Try
                        System.IO.File.Delete(TmpFile)
                    Catch ex As Exception
                        TmpFile = ""
                    End Try
                End If
            Catch ex As Exception
                TmpTempFilesPath = TempFilesPath & "VISStatus_" & CStr(Now.Ticks).Trim & ".tmp"
            End Try
            Try
                TmpFile = TmpTempFilesPath
                File.Copy(VISMsg.Message, TmpTempFilesPath, True)
                If Not File.Exists(TmpTempFilesPath) Then TmpFile = VISMsg.Message
            Catch ex As Exception
                TmpFile = VISMsg.Message
            End Try

            '------------------------------------------------------------------------------------------------------------------------
            JSFns = New CRJobStatusFunctions(TmpFile, TimeOutSetting)
            results = JSFns.LoadJobStatusList()
            If results = True Then
                JobStatusCol = JSFns.JobStatusCollection
            Else
                JobStatusCol = New CRJobStatusCollection()
            End If
            If JobStatusCol Is Nothing Then JobStatusCol = New CRJobStatusCollection()

            aRet = New CRProcessCommand("PROCESSJOBSTATUSFILE", CRProcessCommand.CRCommandState.Successful)
            aRet.ObjectToProcess = CType(JobStatusCol, CRJobStatusCollection)
            Me.Send(aRet)

            JSFns.Cleanup()
            JSFns = Nothing
            Try
                If File.Exists(TmpTempFilesPath) Then
                    System.IO.File.Delete(TmpTempFilesPath)
                End If
            Catch ex As Exception
                JSFns = Nothing
            Finally
                JSFns = Nothing
            End Try
        Catch ex As Exception
            CRServer_SendError(Me.FormatEx(ex), 0, "ProcessJobStatusFile", "c. Attempting to load Job Status File", "")
        Finally
            If Not JSFns Is Nothing Then
                JSFns.Cleanup()
                JSFns = Nothing
            End If
            Try
                If File.Exists(TmpTempFilesPath) Then
                    System.IO.File.Delete(TmpTempFilesPath)
                End If
            Catch
            End Try
        End Try
    End Sub

#End Region

#Region "Utilities"

    Private Function IsPathInsideFolder(ByVal BaseFolder As String, ByVal CandidatePath As String) As Boolean
        If CandidatePath Is Nothing OrElse CandidatePath = "" Then Return False
        Dim basePath As String = BaseFolder
        If basePath Is Nothing OrElse basePath = "" Then basePath = "."
        basePath = Path.GetFullPath(basePath)
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then basePath = basePath & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(CandidatePath)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function ExtractFileName(ByVal FullJobPathAndName As String) As String 'returns the name of the job displayed in job status screen
        Dim lenny As Integer = -1
        Dim i As Integer
        Dim dumname As String
        Dim dumsubname As String

        If FullJobPathAndName Is Nothing Then Return ""
        If FullJobPathAndName = "" Then Return ""

        Try
            dumname = FullJobPathAndName
            For i = dumname.Length - 1 To 0 Step -1
                If StrComp(dumname.Chars(i), "\") = 0 Or StrComp(dumname.Chars(i), "/") = 0 Then
                    lenny = i
                    Exit For
                End If
            Next
            dumname = FullJobPathAndName.Substring(lenny + 1) 'This is the job name with extension
            Return dumname
        Catch ex As Exception
            dumname = ""
        Finally

        End Try

        Return dumname

    End Function

    Public Function ExtractPathOnly(ByVal FullPath As String) As String

        Dim lenny As Integer
        Dim i As Integer
        Dim dumpath As String
        Dim dumsubpath As String

        If FullPath Is Nothing Then Return ""
        If FullPath Is "" Then Return ""

        Try
            dumpath = FullPath
            For i = dumpath.Length - 1 To 0 Step -1
                If StrComp(dumpath.Chars(i), "\") = 0 Then
                    lenny = i
                    Exit For
                End If
            Next
            dumpath = FullPath.Substring(0, lenny)
            Return dumpath
        Catch ex As Exception
            dumpath = ""
        Finally

        End Try

        Return dumpath
    End Function


#End Region

End Class
