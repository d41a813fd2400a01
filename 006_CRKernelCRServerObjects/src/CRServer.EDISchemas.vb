Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRFilePackager.MIVEZOPackages
Imports CRScheduler.CRServerObjects
Imports System.IO
Imports CRServerInit.CR

Partial Public Class CRServer
    Inherits SmartConnection

#Region "Private Members"
    Private EDISchemasPath As String
#End Region

#Region "Process Functions"


    Private Sub ProcessUnPackageJob(ByVal obj As Object)
        Dim XIndex As String
        Dim AppDomainToLoad As String
        Dim JobToLoad As String
        Dim SelectedJobPath As String
        Dim PackageRelativeFileName As String

        Dim SD As Server_ApplicationDomainFunctions
        Dim cApDomain As CRApplicationDomain
        Dim SelectedApDomain As CRApplicationDomain
        Dim CmdToSend As CRProcessCommand
        Dim MsgToSend As String = "OK"
        Dim ReturnChars As String = vbCrLf
        Dim ServerScheduler As CRSchedulerFunctions
        Dim JS As CRJobStatusFunctions
        Dim MyJob As CRJobWorld
        Dim ms As MemoryStream
        Dim VPckager As VISFilePackager

        Dim CF As CRServerInitFile
        Dim JobTimeOut As Integer = 600
        Try
            CF = New CRServerInitFile
            JobTimeOut = CF.ConfigSettings.ServerTimeout
            CF.Cleanup()
            CF = Nothing
            If JobTimeOut < 30 Then JobTimeOut = 30

        Catch ex As Exception
            JobTimeOut = 600
        Finally
            If CF IsNot Nothing Then
                CF.Cleanup()
                CF = Nothing
            End If
        End Try

        Try
            If Not TypeOf obj Is VISFilePackageTransport Then
                CRServer_SendError("Expecting VISFilePackageTransport", 0, "ProcessUnPackageJob", "a. Checking for valid VISFilePackageTransport in ProcessUnPackageJob", "")
                Exit Sub
            End If

            Dim JobLocked As Boolean
            Dim StatusLoaded As Boolean

            Dim PackageFileName As String
            Dim TransportPkg As VISFilePackageTransport
            Dim BadFiles As Boolean
            Dim BadFilesString As String
            Dim ReplyMsg As CRSimpleMessage

            TransportPkg = DirectCast(obj, VISFilePackageTransport)

            SelectedJobPath = TransportPkg.SelectedJobPath
            AppDomainToLoad = TransportPkg.SelectedAppDomain
            JobToLoad = TransportPkg.SelectedJobName

            SD = New Server_ApplicationDomainFunctions
            SD.ReadAppDomainFile()

            For Each cApDomain In SD.AppDomains
                If cApDomain.m_ApplicationDomainName = AppDomainToLoad Then
                    SelectedApDomain = cApDomain
                    Exit For
                End If
            Next

            MyJob = New LanraTor.LanraTor.CRJobWorld

            PackageRelativeFileName = MyJob.BuildRelativePathFromJobPath(SelectedJobPath)

            MyJob.JobName = JobToLoad
            MyJob.RelativePath = PackageRelativeFileName
            MyJob.AppDomainName = AppDomainToLoad
            MyJob.AppDomainPath = SelectedApDomain.m_FilePath
            MyJob.SetupPaths()

            JS = New CRJobStatusFunctions(MyJob.JobStatusFileName, JobTimeOut)


            JobLocked = False
            StatusLoaded = JS.LoadJobStatusList()
            If StatusLoaded Then
                For Each SingleJob As CRJobStatus In JS.JobStatusCollection
                    If SingleJob.JobName = JobToLoad Then
                        If SingleJob.JobStatus = CRJobStatus.StatusTypes.Running Then
                            'It is running, don't unpackage
                            JobLocked = True
                            Exit For
                        Else
                            JobLocked = False
                            Exit For
                        End If
                    End If
                Next
            End If

            If JobLocked Then
                CRServer_SendError("Unable to unpack job, the job is currently Running", 0, "ProcessUnPackageJob", "c. Attempting to Unpack Job in ProcessUnPackageJob", "")
            End If

            If Not JobLocked Then
                PackageFileName = FileInFolder(TempFilesPath, MyJob.JobName.Trim & ".pkg")
                If File.Exists(PackageFileName) Then
                    Try
                        File.Delete(PackageFileName)
                    Catch ex As Exception
                    End Try
                End If

                VPckager = New VISFilePackager(PackageFileName)
                VPckager.DumpMemoryStreamToFile(PackageFileName, TransportPkg.ms)
                VPckager.ReadCollection()

                If Not Directory.Exists(MyJob.ExePathOnly) Then Directory.CreateDirectory(MyJob.ExePathOnly)

                BadFiles = False
                BadFilesString = ""

                For Each VSF As VISFilePiece In VPckager.FileCollection
                    Select Case VSF.PieceType
                        Case VISFilePiece.FilePieceTypes.CRDESIGN
                            XIndex = MyJob.JobDesignFile
                        Case VISFilePiece.FilePieceTypes.JOBPATH
                            XIndex = MyJob.JobPath
                        Case VISFilePiece.FilePieceTypes.INIT
                            XIndex = MyJob.ControlFileName
                        Case VISFilePiece.FilePieceTypes.LOGFILE
                            XIndex = MyJob.LogFileName
                        Case VISFilePiece.FilePieceTypes.PRM
                            XIndex = MyJob.ParameterFileName
                        Case VISFilePiece.FilePieceTypes.SUBFILE
                            XIndex = FileInFolder(MyJob.ExePathOnly, VSF.OriginalFileName)
                    End Select

                    If File.Exists(XIndex) Then
                        Try
                            File.Delete(XIndex)
                        Catch wex As Exception
                            Select Case VSF.PieceType
                                Case VISFilePiece.FilePieceTypes.JOBPATH
                                    BadFiles = True
                                    BadFilesString = BadFilesString & "Unable to overwrite " & VSF.PieceType.ToString & ": " & XIndex & ReturnChars
                                Case VISFilePiece.FilePieceTypes.CRDESIGN
                                    BadFiles = True
                                    BadFilesString = BadFilesString & "Unable to overwrite " & VSF.PieceType.ToString & ": " & XIndex & ReturnChars
                                Case VISFilePiece.FilePieceTypes.PRM
                                    BadFiles = True
                                    BadFilesString = BadFilesString & "Unable to overwrite " & VSF.PieceType.ToString & ": " & XIndex & ReturnChars
                                Case VISFilePiece.FilePieceTypes.SUBFILE
                                    BadFiles = True
                                    BadFilesString = BadFilesString & "Unable to overwrite " & VSF.PieceType.ToString & ": " & XIndex & ReturnChars
                            End Select
                        End Try
                    End If

                    If Not File.Exists(XIndex) Then
                        VPckager.DumpMemoryStreamToFile(XIndex, VSF.Piece)
                    End If

                Next
                If BadFilesString Is Nothing Then BadFilesString = ""
                If BadFilesString.Trim = "" Then
                    ReplyMsg = New CRSimpleMessage("OK")
                    JS.AddOrUpdateStatus(MyJob.JobName, CRJobStatus.StatusTypes.Idle, CRJobStatus.JobTypes.Schedule, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", MyJob.RelativePath)
                    JS.AddOrUpdateStatus(MyJob.JobName, CRJobStatus.StatusTypes.Complete, CRJobStatus.JobTypes.Schedule, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", MyJob.RelativePath)
                Else
                    ReplyMsg = New CRSimpleMessage("ERROR")
                    ReplyMsg.UDF1 = BadFilesString
                    JS.AddOrUpdateStatus(MyJob.JobName, CRJobStatus.StatusTypes.Idle, CRJobStatus.JobTypes.Schedule, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", MyJob.RelativePath)
                End If
                CmdToSend = New CRProcessCommand("PROCESSUNPACKAGEDFILE", CRProcessCommand.CRCommandState.Response)
                CmdToSend.ObjectToProcess = ReplyMsg
                Send(CmdToSend)
            End If
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessUnPackageJob", "d. Attempting to Unpack Job in ProcessUnPackageJob", "")
        Finally
            If VPckager IsNot Nothing Then VPckager = Nothing
            If ms IsNot Nothing Then ms = Nothing
            If MyJob IsNot Nothing Then MyJob = Nothing
            If SD IsNot Nothing Then SD = Nothing
            If cApDomain IsNot Nothing Then cApDomain = Nothing
            If SelectedApDomain IsNot Nothing Then SelectedApDomain = Nothing
            If JS IsNot Nothing Then
                JS.Cleanup()
                JS = Nothing
            End If
            If ServerScheduler IsNot Nothing Then
                ServerScheduler.Cleanup()
                ServerScheduler = Nothing
            End If
        End Try

    End Sub

    Private Sub ProcessRequestEDISchemas(ByVal obj As Object)
        Dim PCmd As CRProcessCommand
        Dim dInfo As CRServerDirectoryInfo
        Dim fInfo As FileInfo
        Dim SchemaList As ArrayList
        Try
            dInfo = New CRServerDirectoryInfo(EDISchemasPath)
            SchemaList = New ArrayList

            For Each fInfo In dInfo.ServerFiles
                SchemaList.Add(fInfo.Name)
            Next

            PCmd = New CRProcessCommand("PROCESSEDISCHEMALIST", CRProcessCommand.CRCommandState.Response)
            PCmd.ObjectToProcess = SchemaList
            Send(PCmd)

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestEDISchemas", "Extracts a list of available EDI Schemas", "")
        Finally
            SchemaList = Nothing
            dInfo = Nothing
        End Try
    End Sub

    Private Sub ProcessSaveLocalEDISchema(ByVal obj As Object)
        Dim SD As LanraTor.LanraTor.Server_ApplicationDomainFunctions
        Dim cApDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim AppDomainName As String
        Dim AppDomainPath As String
        Dim JobWorld As LanraTor.LanraTor.CRJobWorld
        Dim PCmd As CRProcessCommand
        Dim LocalFileNameAndPath As String
        Dim EDIFileNameAndPath As String
        Dim EDISchemaFileName As String

        Dim Message As String
        Dim JobName As String
        Dim ErrorMessage As String
        Dim CopyError As Boolean = False

        Try
            If Not TypeOf obj Is CRSimpleMessage Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessSaveLocalEDISchema", "a. Checking for valid CRSimpleMessage in ProcessSaveLocalEDISchema", "")
                Exit Sub
            End If

            Dim SimpleMSG As CRSimpleMessage

            Dim Overwrite As Boolean = False
            SimpleMSG = CType(obj, CRSimpleMessage)

            Message = SimpleMSG.Message
            AppDomainName = SimpleMSG.UDF1
            EDISchemaFileName = SimpleMSG.UDF2
            JobName = SimpleMSG.UDF3
            If SimpleMSG.UDF4 IsNot Nothing Then Overwrite = CType(IIf(SimpleMSG.UDF4 = "True", True, False), Boolean)

            SD = New LanraTor.LanraTor.Server_ApplicationDomainFunctions
            SD.ReadAppDomainFile()

            For Each cApDomain In SD.AppDomains
                If cApDomain.m_ApplicationDomainName = AppDomainName Then
                    AppDomainPath = cApDomain.m_FilePath
                    Exit For
                End If
            Next

            JobWorld = New LanraTor.LanraTor.CRJobWorld(Message, AppDomainName, AppDomainPath)
            JobWorld.JobName = JobName
            JobWorld.SetupPaths()
            LocalFileNameAndPath = FileInFolder(JobWorld.ExePathOnly, EDISchemaFileName)
            EDIFileNameAndPath = FileInFolder(EDISchemasPath, EDISchemaFileName)

            If Overwrite = False Then
                If Not File.Exists(LocalFileNameAndPath) Then
                    Try
                        File.Copy(EDIFileNameAndPath, LocalFileNameAndPath)
                    Catch ex As Exception
                        ErrorMessage = ex.Message
                        PCmd = New CRProcessCommand("PROCESSEDISCHEMALOCALCOPY", CRProcessCommand.CRCommandState.Response)
                        PCmd.ObjectToProcess = New CRSimpleMessage(ErrorMessage)
                        Send(PCmd)
                        CopyError = True
                    End Try
                End If
            Else
                If File.Exists(LocalFileNameAndPath) Then
                    Try
                        File.Delete(LocalFileNameAndPath)
                    Catch ex As Exception
                    End Try
                End If
                Try
                    File.Copy(EDIFileNameAndPath, LocalFileNameAndPath, True)
                Catch ex As Exception
                    ErrorMessage = ex.Message
                    PCmd = New CRProcessCommand("PROCESSEDISCHEMALOCALCOPY", CRProcessCommand.CRCommandState.Response)
                    PCmd.ObjectToProcess = New CRSimpleMessage(ErrorMessage)
                    Send(PCmd)
                    CopyError = True
                End Try
            End If

            If CopyError = False Then
                PCmd = New CRProcessCommand("PROCESSEDISCHEMALOCALCOPY", CRProcessCommand.CRCommandState.Response)
                PCmd.ObjectToProcess = New CRSimpleMessage("OK")
                Try
                    DirectCast(PCmd.ObjectToProcess, CRSimpleMessage).Obj = GetFileStructureFromEDIFile(LocalFileNameAndPath)
                Catch ex As Exception
                    PCmd.ObjectToProcess = New CRSimpleMessage(ex.Message)
                End Try
                Send(PCmd)
            End If

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveLocalEDISchema", "Saves a copy of the EDI schema template to the local job directory", "")
        Finally
            JobWorld = Nothing
            SD = Nothing
        End Try

    End Sub

    Private Function FileInFolder(ByVal BaseFolder As String, ByVal FileName As String) As String
        Dim CombinedPath As String = BaseFolder & FileName
        Dim FullBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(BaseFolder), ".", BaseFolder))
        If Not FullBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then FullBase &= Path.DirectorySeparatorChar
        Dim FullPath As String = Path.GetFullPath(CombinedPath)
        If Not FullPath.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New Exception("File name is outside of the expected folder: " & FileName)
        End If
        Return CombinedPath
    End Function

    Private Function GetFileStructureFromEDIFile(ByVal EdiSchemaPath As String) As CRFs.CRStructure.CRFileStructure
        If File.Exists(EdiSchemaPath) Then
            Dim MT As New EvmeLio.PelroDor.EvmeLio.MessageTransformer(EdiSchemaPath)
            Dim FS As CRText.CRTextFiles.CRTextFileStructure = MT.GetFileStructure()
            If FS IsNot Nothing Then
                Dim RetFS As New CRFs.CRStructure.CRFileStructure
                Dim TFS As CRText.CRTextFiles.TextFileStructure
                Dim NewColumn As CRFs.CRStructure.FileStructure
                For Each TFS In FS
                    NewColumn = New CRFs.CRStructure.FileStructure
                    NewColumn.ActualColumnName = TFS.ActualColumnName
                    NewColumn.AliasColumnName = TFS.AliasColumnName
                    NewColumn.ColumnDecs = TFS.ColumnDecs
                    NewColumn.ColumnSize = TFS.ColumnSize
                    NewColumn.Datatype = TFS.Datatype
                    NewColumn.IsKey = TFS.IsKey
                    RetFS.Add(NewColumn)
                Next
                Return RetFS
            Else
                Throw New Exception("Unable to extract file structure from EDI schema - return was Null")
            End If
        Else
            Throw New Exception("EDI Schema file does not exist")
        End If
    End Function

    Private Sub ProcessSendEDISchema(ByVal obj As Object)
        Dim SD As LanraTor.LanraTor.Server_ApplicationDomainFunctions
        Dim cApDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim AppDomainName As String
        Dim AppDomainPath As String
        Dim JobWorld As LanraTor.LanraTor.CRJobWorld
        Dim PCmd As CRProcessCommand
        Dim DL As PelreTo.PririRia.DownloadFileObject
        Dim LocalFileNameAndPath As String
        Dim EDISchemaName As String

        Dim Message As String
        Dim JobName As String
        Dim OverWrite As Boolean = False

        Try
            If Not TypeOf obj Is CRSimpleMessage Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessSendEDISchema", "a. Checking for valid CRSimpleMessage in ProcessSendEDISchema", "")
                Exit Sub
            End If

            Dim SimpleMSG As CRSimpleMessage

            SimpleMSG = CType(obj, CRSimpleMessage)

            Message = SimpleMSG.Message
            AppDomainName = SimpleMSG.UDF1
            EDISchemaName = SimpleMSG.UDF2
            JobName = SimpleMSG.UDF3

            SD = New LanraTor.LanraTor.Server_ApplicationDomainFunctions
            SD.ReadAppDomainFile()

            For Each cApDomain In SD.AppDomains
                If cApDomain.m_ApplicationDomainName = AppDomainName Then
                    AppDomainPath = cApDomain.m_FilePath
                    Exit For
                End If
            Next

            JobWorld = New LanraTor.LanraTor.CRJobWorld(Message, AppDomainName, AppDomainPath)
            JobWorld.JobName = JobName
            JobWorld.SetupPaths()
            LocalFileNameAndPath = FileInFolder(JobWorld.ExePathOnly, EDISchemaName)

            If File.Exists(LocalFileNameAndPath) Then
                DL = New PelreTo.PririRia.DownloadFileObject
                DL.FileName = EDISchemaName
                DL.MemStream = DL.ReadFileIntoMemoryStream(LocalFileNameAndPath)
                PCmd = New CRProcessCommand("PROCESSSENDEDISCHEMA", CRProcessCommand.CRCommandState.Response)
                PCmd.ObjectToProcess = DirectCast(DL, System.Object)
                Send(PCmd)
            Else
                PCmd = New CRProcessCommand("PROCESSSENDEDISCHEMA", CRProcessCommand.CRCommandState.Response)
                PCmd.ObjectToProcess = New CRSimpleMessage("EDI Schema does not exist in the local job directory, Please select an EDI Schema file")
                Send(PCmd)
            End If

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSendEDISchema", "Sends a copy of the Local EDI Schema to the designer client", "")
        Finally
            JobWorld = Nothing
            SD = Nothing
            DL = Nothing
        End Try

    End Sub

    Private Sub ProcessSaveClientEDISchema(ByVal obj As Object)
        Dim SD As LanraTor.LanraTor.Server_ApplicationDomainFunctions
        Dim cApDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim AppDomainName As String
        Dim AppDomainPath As String
        Dim JobWorld As LanraTor.LanraTor.CRJobWorld
        Dim PCmd As CRProcessCommand
        Dim DL As PelreTo.PririRia.DownloadFileObject
        Dim LocalFileNameAndPath As String
        Dim BackupFilePath As String
        Dim EDISchemaName As String

        Dim Message As String
        Dim JobName As String
        Dim OverWrite As Boolean = False

        Try
            If Not TypeOf obj Is CRSimpleMessage Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessSaveLocalEDISchema", "a. Checking for valid CRSimpleMessage in ProcessSaveClientEDISchema", "")
                Exit Sub
            End If

            Dim SimpleMSG As CRSimpleMessage

            SimpleMSG = CType(obj, CRSimpleMessage)

            Message = SimpleMSG.Message
            AppDomainName = SimpleMSG.UDF1
            EDISchemaName = SimpleMSG.UDF2
            JobName = SimpleMSG.UDF3
            DL = DirectCast(SimpleMSG.Obj, PelreTo.PririRia.DownloadFileObject)

            SD = New LanraTor.LanraTor.Server_ApplicationDomainFunctions
            SD.ReadAppDomainFile()

            For Each cApDomain In SD.AppDomains
                If cApDomain.m_ApplicationDomainName = AppDomainName Then
                    AppDomainPath = cApDomain.m_FilePath
                    Exit For
                End If
            Next

            JobWorld = New LanraTor.LanraTor.CRJobWorld(Message, AppDomainName, AppDomainPath)
            JobWorld.JobName = JobName
            JobWorld.SetupPaths()
            LocalFileNameAndPath = FileInFolder(JobWorld.ExePathOnly, EDISchemaName)
            BackupFilePath = FileInFolder(JobWorld.ExePathOnly, EDISchemaName & ".bak")
            ' Make an existence check for the schema file before backing it up. If it does not exist, then do not raise the error
            ' that impairs the user's ability to save and sets up a buggy system
            If IO.File.Exists(LocalFileNameAndPath) Then
                Try
                    File.Delete(BackupFilePath)
                    File.Copy(LocalFileNameAndPath, BackupFilePath)
                Catch ex As Exception
                End Try
            End If

            If File.Exists(LocalFileNameAndPath) Then
                Try
                    File.Delete(LocalFileNameAndPath)
                Catch ex As Exception
                End Try
            End If

            DL.DumpMemoryStreamToFile(LocalFileNameAndPath, DL.MemStream)
            If Not File.Exists(LocalFileNameAndPath) Then
                Try
                    File.Copy(BackupFilePath, LocalFileNameAndPath)

                    PCmd = New CRProcessCommand("PROCESSSAVELOCALEDISCHEMA", CRProcessCommand.CRCommandState.Response)
                    PCmd.ObjectToProcess = New CRSimpleMessage("-99: Unable to save EDI Schema in ProcessSaveClientEDISchema, original version restored")
                    Send(PCmd)
                    OverWrite = True
                Catch ex As Exception
                End Try
            End If

            If OverWrite = False Then
                PCmd = New CRProcessCommand("PROCESSSAVELOCALEDISCHEMA", CRProcessCommand.CRCommandState.Response)
                Dim CRMsg As New CRSimpleMessage("OK")
                CRMsg.Obj = GetFileStructureFromEDIFile(LocalFileNameAndPath)
                PCmd.ObjectToProcess = DirectCast(CRMsg, System.Object)
                Send(PCmd)
            End If

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveClientEDISchema", "Saves a copy of the Clients Local EDI Schema to the servers job directory", "")
        Finally
            JobWorld = Nothing
            SD = Nothing
            DL = Nothing
        End Try

    End Sub

    Private Sub ProcessSaveRepositoryEDISchema(ByVal obj As Object)
        Dim PCmd As CRProcessCommand
        Dim DL As PelreTo.PririRia.DownloadFileObject
        Dim LocalFileNameAndPath As String
        Dim BackupFilePath As String
        Dim EDISchemaName As String
        Dim OverWrite As Boolean = False

        Try
            If Not TypeOf obj Is CRSimpleMessage Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessSaveRepositoryEDISchema", "a. Checking for valid CRSimpleMessage in ProcessSaveRepositoryEDISchema", "")
                Exit Sub
            End If

            Dim SimpleMSG As CRSimpleMessage
            SimpleMSG = CType(obj, CRSimpleMessage)

            EDISchemaName = SimpleMSG.Message
            DL = DirectCast(SimpleMSG.Obj, PelreTo.PririRia.DownloadFileObject)
            LocalFileNameAndPath = FileInFolder(EDISchemasPath, EDISchemaName)
            BackupFilePath = FileInFolder(EDISchemasPath, EDISchemaName & ".bak")

            If IO.File.Exists(LocalFileNameAndPath) Then
                Try
                    File.Delete(BackupFilePath)
                    File.Copy(LocalFileNameAndPath, BackupFilePath)
                Catch ex As Exception
                End Try
            End If

            If File.Exists(LocalFileNameAndPath) Then
                Try
                    File.Delete(LocalFileNameAndPath)
                Catch ex As Exception
                End Try
            End If

            DL.DumpMemoryStreamToFile(LocalFileNameAndPath, DL.MemStream)

            If Not File.Exists(LocalFileNameAndPath) Then
                Try
                    File.Copy(BackupFilePath, LocalFileNameAndPath)

                    PCmd = New CRProcessCommand("PROCESSSAVEREPOSITORYEDISCHEMA", CRProcessCommand.CRCommandState.Response)
                    PCmd.ObjectToProcess = New CRSimpleMessage("-99: Unable to save EDI Schema in ProcessSaveRepositoryEDISchema, original version restored")
                    Send(PCmd)
                    OverWrite = True
                Catch ex As Exception
                End Try

            End If

            If OverWrite = False Then

                PCmd = New CRProcessCommand("PROCESSSAVEREPOSITORYEDISCHEMA", CRProcessCommand.CRCommandState.Response)
                Dim CRMsg As New CRSimpleMessage("OK")
                CRMsg.Obj = GetFileStructureFromEDIFile(LocalFileNameAndPath)
                PCmd.ObjectToProcess = DirectCast(CRMsg, System.Object)
                Send(PCmd)
            End If

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveRepositoryEDISchema", "Saves a copy of the Builder EDI Schema to the servers repository EDI directory", "")
        Finally
            DL = Nothing
        End Try

    End Sub

#End Region

End Class
