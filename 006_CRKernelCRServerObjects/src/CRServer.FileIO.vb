#Region " Imports "
Imports System.IO
Imports System.Threading
Imports System.ServiceProcess
Imports System.Text
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Data
Imports System.Data.ODBC
Imports System.Data.OleDb

Imports XDoc.Serialization
Imports XDoc

Imports Microsoft.Win32

Imports CRInterfaces = PelreTo.PririRia
Imports CRServer_ServerSettings = LanraTor.LanraTor.Server_ServerSettingsFunctions
Imports LanraTorApplicationDomainFunctions = LanraTor.LanraTor.Server_ApplicationDomainFunctions
Imports LanraTorApplicationDomain = LanraTor.LanraTor.CRApplicationDomain
Imports CRUserFunctions = DralaVio.LanraTor.CRUserFunctions
Imports DranoZoFunctions = DralaVio.LanraTor.DranoZoFunctions
Imports DranoZoAdminFunctions = DralaVio.LanraTor.CRRoleFunctions
Imports System.security.Cryptography


#End Region

Partial Public Class CRServer
    Inherits PelreTo.PririRia.SmartConnection
    Implements CRInterfaces.IServer, CRInterfaces.IServerFactory

#Region " Class Variables "
    Private CacheFilesPath As String
#End Region

#Region " Methods "

    Private Sub ProcessAddUserToRole(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim SimpleMessage As CRInterfaces.CRSimpleMessage
        Dim bSuccess As Boolean = False


        If Not (TypeOf (obj) Is CRInterfaces.CRSimpleMessage) Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username and role", 0, "ProcessAddUserToRole", "a. Checking for valid structure in ProcessAddUserToRole", "")
            Return
        End If

        Try
            SimpleMessage = DirectCast(obj, CRInterfaces.CRSimpleMessage)
            bSuccess = UserRoleFunctions.AddUserToRole(SimpleMessage.Message, SimpleMessage.UDF1, SimpleMessage.UDF2)
            If bSuccess Then
                msg = New CRInterfaces.CRSimpleMessage("OK")
                pce = New CRInterfaces.CRProcessCommand("PROCESSADDUSERTOROLE", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                pce.ObjectToProcess = msg
                Me.Send(pce)
            Else
                CRServer_SendError("Error attempting to add user to role", 0, "ProcessAddUserToRole", "b. Attempting to user to Role", SimpleMessage.Message & " - " & SimpleMessage.UDF1 & vbCr & vbLf & UserRoleFunctions.LastErrorString)
            End If
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessAddUserToRole", "c. Attempting to add user to Role", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
        Finally

        End Try


    End Sub


    Private Sub ProcessRemoveUserFromRole(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim SimpleMessage As CRInterfaces.CRSimpleMessage
        Dim bSuccess As Boolean = False


        If Not (TypeOf (obj) Is CRInterfaces.CRSimpleMessage) Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username and role", 0, "ProcessAddUserToRole", "a. Checking for valid structure in ProcessRemoveUserFromRole", "")
            Return
        End If

        Try
            SimpleMessage = DirectCast(obj, CRInterfaces.CRSimpleMessage)
            bSuccess = UserRoleFunctions.RemoveUserFromRole(SimpleMessage.Message, SimpleMessage.UDF1, SimpleMessage.UDF2)
            If bSuccess Then
                msg = New CRInterfaces.CRSimpleMessage("OK")
                pce = New CRInterfaces.CRProcessCommand("PROCESSREMOVEUSERFROMROLE", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                pce.ObjectToProcess = msg
                Me.Send(pce)
            Else
                CRServer_SendError("Error attempting to remove user from role", 0, "ProcessRemoveUserFromRole", "b. Attempting to Remove User From Role", SimpleMessage.Message & " - " & SimpleMessage.UDF1 & vbCr & vbLf & UserRoleFunctions.LastErrorString)
            End If
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRemoveUserFromRole", "c. Attempting to remove user from role", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
        Finally

        End Try

    End Sub


    Private Sub ProcessDirectory(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim cmd As String
        Dim direc As String
        Dim SimpleMessage As CRInterfaces.CRSimpleMessage
        Dim bSuccess As Boolean = False


        If Not (TypeOf (obj) Is CRInterfaces.CRSimpleMessage) Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with directory command", 0, "ProcessDirectory", "a. Checking for valid structure in ProcessDirectory", "")
            Return
        End If

        Try
            SimpleMessage = DirectCast(obj, CRInterfaces.CRSimpleMessage)
            cmd = SimpleMessage.Message
            direc = SimpleMessage.UDF1
            Select Case cmd
                Case "CREATEDIR"
                    If Directory.Exists(direc) Then
                        msg = New CRInterfaces.CRSimpleMessage("Folder already exists")
                        pce = New CRInterfaces.CRProcessCommand("FILEIO_DIRECTORYCREATED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                        pce.ObjectToProcess = msg
                        Me.Send(pce)
                    Else
                        Directory.CreateDirectory(direc)
                        If Directory.Exists(direc) Then
                            msg = New CRInterfaces.CRSimpleMessage("OK")
                            pce = New CRInterfaces.CRProcessCommand("FILEIO_DIRECTORYCREATED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                            pce.ObjectToProcess = msg
                            Me.Send(pce)
                        Else
                            CRServer_SendError("Error creating folder", 0, "ProcessCreateDirectory", "b. Attempting to create new folder", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
                        End If
                    End If
            End Select

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessCreateDirecotory", "c. Attempting to create new folder", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
        End Try

    End Sub


    Private Sub ProcessRemoveDirectory(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim cmd As String
        Dim direc As String
        Dim SimpleMessage As CRInterfaces.CRSimpleMessage
        Dim bSuccess As Boolean = False


        If Not (TypeOf (obj) Is CRInterfaces.CRSimpleMessage) Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with directory command", 0, "ProcessRemoveDirectory", "a. Checking for valid structure in ProcessRemoveDirectory", "")
            Return
        End If

        Try
            SimpleMessage = DirectCast(obj, CRInterfaces.CRSimpleMessage)
            cmd = SimpleMessage.Message
            direc = SimpleMessage.UDF1
            Select Case cmd
                Case "REMOVEDIR"
                    If Not Directory.Exists(direc) Then
                        msg = New CRInterfaces.CRSimpleMessage("Folder does not exist")
                        pce = New CRInterfaces.CRProcessCommand("FILEIO_DIRECTORYREMOVED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                        pce.ObjectToProcess = msg
                        Me.Send(pce)
                    Else
                        Dim strError As String
                        Try
                            strError = ""
                            Directory.Delete(direc)
                        Catch ex As Exception
                            strError = CRInterfaces.StreamHelper.ParseException(ex)
                        End Try
                        If Not Directory.Exists(direc) Then
                            msg = New CRInterfaces.CRSimpleMessage("OK")
                            pce = New CRInterfaces.CRProcessCommand("FILEIO_DIRECTORYREMOVED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                            pce.ObjectToProcess = msg
                            Me.Send(pce)
                        Else
                            If InStr(strError.ToUpper(), "EMPTY") > 0 Then
                                msg = New CRInterfaces.CRSimpleMessage("Unable to remove folder, it is not empty")
                            Else
                                msg = New CRInterfaces.CRSimpleMessage("Unable to remove folder" & vbCrLf & strError)
                            End If

                            pce = New CRInterfaces.CRProcessCommand("FILEIO_DIRECTORYREMOVED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                            pce.ObjectToProcess = msg
                            Me.Send(pce)
                        End If
                    End If
            End Select

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRemoveDirecotory", "c. Attempting to remove folder", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
        End Try

    End Sub

    Private Sub ProcessDeleteCacheDirectory(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim direc, jobcontrolfile, jobstatusfile As String
        Dim SimpleMessage As CRInterfaces.CRSimpleMessage
        Dim bSuccess As Boolean = False
        Dim Tries As Integer


        If Not (TypeOf (obj) Is CRInterfaces.CRSimpleMessage) Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with cache directory command", 0, "ProcessDeleteCacheDirectory", "a. Checking for valid structure in ProcessDeleteCacheDirectory", "")
            Return
        End If

        Try
            SimpleMessage = DirectCast(obj, CRInterfaces.CRSimpleMessage)
            direc = SimpleMessage.Message
            jobcontrolfile = SimpleMessage.UDF1
            jobstatusfile = SimpleMessage.UDF2

            If Not Directory.Exists(direc) Then
                msg = New CRInterfaces.CRSimpleMessage("Folder does not exist")
                pce = New CRInterfaces.CRProcessCommand("PROCESSDELETECACHEDIRECTORY", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                pce.ObjectToProcess = msg
                Me.Send(pce)
            Else
                If IsInCacheFilesPath(direc) Then
                    If StopJobAndVerify(jobcontrolfile, jobstatusfile) Then
                        Tries = 1
                        Do
                            Try
                                Directory.Delete(direc, True)
                                Exit Do
                            Catch ex As Exception
                                Thread.Sleep(1000)
                            End Try

                            If Tries > 10 Then
                                Exit Do
                            End If
                            Tries = Tries + 1
                        Loop While Tries <= 10
                    End If

                    If Not Directory.Exists(direc) Then
                        msg = New CRInterfaces.CRSimpleMessage("OK")
                        pce = New CRInterfaces.CRProcessCommand("PROCESSDELETECACHEDIRECTORY", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                        pce.ObjectToProcess = msg
                        Me.Send(pce)
                    Else
                        msg = New CRInterfaces.CRSimpleMessage("Unable to delete cache directory")
                        pce = New CRInterfaces.CRProcessCommand("PROCESSDELETECACHEDIRECTORY", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                        pce.ObjectToProcess = msg
                        Me.Send(pce)
                    End If
                Else
                    msg = New CRInterfaces.CRSimpleMessage("Illegal operation: Attempting to delete a directory other than cache directory (" & direc & ")")
                    pce = New CRInterfaces.CRProcessCommand("PROCESSDELETECACHEDIRECTORY", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                    pce.ObjectToProcess = msg
                    Me.Send(pce)
                End If
            End If
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessDeleteCacheDirecotory", "c. Attempting to remove cache directory", SimpleMessage.Message)
        End Try

    End Sub

    Private Function IsInCacheFilesPath(ByVal direc As String) As Boolean

        Dim sBase As String = CacheFilesPath
        If String.IsNullOrEmpty(sBase) Then sBase = "."
        sBase = Path.GetFullPath(sBase).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim sFull As String = Path.GetFullPath(direc).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        If String.Compare(sFull, sBase, StringComparison.OrdinalIgnoreCase) = 0 Then
            Return True
        End If
        Return sFull.StartsWith(sBase & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)

    End Function

    Private Function StopJobAndVerify(ByVal ControlFile As String, ByVal StatusFile As String) As Boolean

        Dim bSuccess As Boolean = False
        Try
            Dim cw As New CRCacheWorker
            cw.JobControlFile = ControlFile
            cw.JobStatusFile = StatusFile
            bSuccess = cw.StopCacheJob(60)
        Catch
            bSuccess = False
        End Try
        Return bSuccess

    End Function


    Private Sub ProcessRemoveFile(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim cmd As String
        Dim filepath As String
        Dim SimpleMessage As CRInterfaces.CRSimpleMessage
        Dim bSuccess As Boolean = False


        If Not (TypeOf (obj) Is CRInterfaces.CRSimpleMessage) Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with filepath", 0, "ProcessRemoveFile", "a. Checking for valid structure in ProcessRemoveFile", "")
            Return
        End If

        Try
            SimpleMessage = DirectCast(obj, CRInterfaces.CRSimpleMessage)
            cmd = SimpleMessage.Message
            filepath = SimpleMessage.UDF1
            Select Case cmd
                Case "REMOVEFILE"
                    If Not File.Exists(filepath) Then
                        msg = New CRInterfaces.CRSimpleMessage("File does not exist")
                        pce = New CRInterfaces.CRProcessCommand("FILEIO_FILEREMOVED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                        pce.ObjectToProcess = msg
                        Me.Send(pce)
                    Else
                        File.Delete(filepath)
                        If Not Directory.Exists(filepath) Then
                            msg = New CRInterfaces.CRSimpleMessage("OK")
                            pce = New CRInterfaces.CRProcessCommand("FILEIO_FILEREMOVED", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                            pce.ObjectToProcess = msg
                            Me.Send(pce)
                        Else
                            CRServer_SendError("Error removing file, may be in use.", 0, "ProcessRemoveFile", "b. Attempting to remove file", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
                        End If
                    End If
            End Select

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRemoveFile", "c. Attempting to remove file", SimpleMessage.Message & " - " & SimpleMessage.UDF1)
        End Try

    End Sub


    Private Sub ProcessSaveDesign(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim msg As CRInterfaces.CRSimpleMessage
        Dim fs As FileStream
        Dim de As CRInterfaces.RemoteDesignObject
        Dim sSaveAsFromJobPath As String
        Dim bSuccess As Boolean = False
        Dim sError As String

        If Not (TypeOf (obj) Is CRInterfaces.RemoteDesignObject) Then
            CRServer_SendError("Expecting RemoteDesignObject", 0, "ProcessSaveDesign", "a. Checking for valid RemoteDesignObject in ProcessSaveDesign", "")
            Return
        End If

        Try
            de = DirectCast(obj, CRInterfaces.RemoteDesignObject)
            fs = New FileStream(de.FilePath, FileMode.Create)
            de.MemStream.WriteTo(fs)
            fs.Close()

            sError = ResetJobFiles(de.FilePath, de.JobName, de.JobType, de.AppDomainName, False, True)
            If sError = "OK" Then
                msg = New CRInterfaces.CRSimpleMessage("OK")
                pce = New CRInterfaces.CRProcessCommand("PROCESSSAVEDESIGN", CRInterfaces.CRProcessCommand.CRCommandState.OK)
                pce.ObjectToProcess = msg
                Me.Send(pce)
            Else
                CRServer_SendError("Job saved, however there was an error updating the Job status files", 0, "ProcessSaveDesign", "b. Attempting to update status files on a saved design", sError)
            End If

            Try
                If de.SaveAsFlag Then
                    If de.SaveAsFromJobPath IsNot Nothing AndAlso de.SaveAsFromJobPath <> "" Then
                        sSaveAsFromJobPath = de.SaveAsFromJobPath

                        Dim sadfunc As New LanraTorApplicationDomainFunctions
                        sadfunc.ReadAppDomainFile()

                        Dim sad As LanraTorApplicationDomain
                        Dim crAppDomain As LanraTorApplicationDomain
                        For Each sad In sadfunc.AppDomains
                            If sad.m_ApplicationDomainName = de.SaveAsFromAppDomain Then
                                crAppDomain = sad
                                Exit For
                            End If
                        Next

                        Dim crSaveAsJob As New LanraTor.LanraTor.CRJobWorld
                        Dim sRelPath As String = crSaveAsJob.BuildRelativePathFromJobPath(sSaveAsFromJobPath)
                        crSaveAsJob.JobName = de.SaveAsFromDesignName
                        crSaveAsJob.RelativePath = sRelPath
                        crSaveAsJob.AppDomainName = de.SaveAsFromAppDomain
                        crSaveAsJob.AppDomainPath = crAppDomain.m_FilePath
                        crSaveAsJob.SetupPaths()

                        For Each sad In sadfunc.AppDomains
                            If sad.m_ApplicationDomainName = de.AppDomainName Then
                                crAppDomain = sad
                                Exit For
                            End If
                        Next

                        Dim crCurrentJob As New LanraTor.LanraTor.CRJobWorld
                        Dim sRelPath2 As String = crCurrentJob.BuildRelativePathFromJobPath(de.FilePath)
                        crCurrentJob.JobName = de.JobName
                        crCurrentJob.RelativePath = sRelPath2
                        crCurrentJob.AppDomainName = de.AppDomainName
                        crCurrentJob.AppDomainPath = crAppDomain.m_FilePath
                        crCurrentJob.SetupPaths()

                        Try
                            If File.Exists(crSaveAsJob.ParameterFileName) Then
                                File.Copy(crSaveAsJob.ParameterFileName, crCurrentJob.ParameterFileName, True)
                            End If
                        Catch ex As Exception
                        Finally
                            crCurrentJob = Nothing
                            crSaveAsJob = Nothing
                            sad = Nothing
                            sadfunc = Nothing

                        End Try
                    End If
                End If
            Catch ex As Exception
            Finally
                de.SaveAsFlag = False
            End Try


        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveDesign", "c. Attempting to save design document", "")
        Finally
            de = Nothing
            If fs IsNot Nothing Then fs.Close()
            fs = Nothing
        End Try

    End Sub

    Private Sub ProcessOpenDesign(ByVal obj As Object)

        Dim pce As CRInterfaces.CRProcessCommand
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim de As CRInterfaces.RemoteDesignObject
        Dim sResult As String


        If Not (TypeOf (obj) Is CRInterfaces.RemoteDesignObject) Then
            CRServer_SendError("Expecting RemoteDesignObject", 0, "ProcessSaveDesign", "a. Checking for valid RemoteDesignObject in ProcessOpenDesign", "")
            Return
        End If

        Try
            de = DirectCast(obj, CRInterfaces.RemoteDesignObject)
            fs = New FileStream(de.FilePath, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, System.Text.Encoding.Default)
            sResult = ""
            sResult = sr.ReadToEnd()
            fs.Close()
            sr.Close()
            de.MemStream = New MemoryStream(System.Text.Encoding.Default.GetBytes(sResult))

            pce = New CRInterfaces.CRProcessCommand("PROCESSOPENDESIGN", CRInterfaces.CRProcessCommand.CRCommandState.OK)
            pce.ObjectToProcess = de
            Me.Send(pce)
            fs = Nothing

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessOpenDesign", "c. Attempting to open design document", "")
        Finally
            If sr IsNot Nothing Then sr.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Sub


    ''' <summary>
    ''' The project's libraries that generated jobs use, and theirs, from the server's own folder,
    ''' added to the assemblies of CRAssemblies.xml where it does not name them: the upload copies
    ''' them beside the job, where the compiler references them and the running job loads them.
    ''' </summary>
    Private Shared Function AddJobLibraries(ByVal Assemblies As LanraTor.LanraTor.CRAssemblyCollection, ByVal BaseDir As String) As LanraTor.LanraTor.CRAssemblyCollection
        If Assemblies Is Nothing Then Assemblies = New LanraTor.LanraTor.CRAssemblyCollection
        For Each sName As String In New String() {"LanraTorLanraTor", "CRTextCRTextFiles", "CRHashCRHashTables", "CRFsCRStructure", "BradaVexCR", "CRSchedulerCRServerObjects", "DralaVioLanraTor", "CREncryption"}
            If Assemblies.ItemData(sName) Is Nothing AndAlso File.Exists(BaseDir & sName & ".dll") Then
                Assemblies.Add(New LanraTor.LanraTor.CRAssembly(sName, "", BaseDir & sName & ".dll", False))
            End If
        Next
        Return Assemblies
    End Function

    Private Sub ProcessUploadCompiledJob(ByVal obj As Object, Optional ByVal Results As CRInterfaces.CompilationReturnObjects = Nothing)

        Dim suCompileFile As CRInterfaces.UploadCompiledJob
        Dim fsCompileFile As FileStream
        Dim crCodeDom As AldaZo.CRCodeDom
        Dim crCompileError As CRInterfaces.CRCompilerError
        Dim crProcessCommand As CRInterfaces.CRProcessCommand
        Dim sFile As String
        Dim bSuccess As Boolean
        Dim crWorld As LanraTor.LanraTor.CRJobWorld
        Dim crCompileErrorCollection As CRInterfaces.CRCompilerErrorCollection
        Dim crCompilationReturnObject As CRInterfaces.CompilationReturnObject
        Dim JobStatusError As String
        Dim sBaseDir As String
        Dim sOutput As System.Text.StringBuilder
        Dim Timeout As Integer = 600
        Dim simpleConfig As CRServerInit.CR.CRServerInitFile


        'read config and get compile timeout value
        Try
            simpleConfig = New CRServerInit.CR.CRServerInitFile
            Timeout = simpleConfig.ConfigSettings.ServerTimeout
            simpleConfig.Cleanup()
            simpleConfig = Nothing
            If Timeout < 30 Then Timeout = 30
        Catch ex As Exception
            Timeout = 600
        Finally
            If Not simpleConfig Is Nothing Then
                simpleConfig.Cleanup()
                simpleConfig = Nothing
            End If
        End Try

        If Not (TypeOf (obj) Is CRInterfaces.UploadCompiledJob) Then
            CRServer_SendError("Expecting UploadCompiledJob Object", 0, "ProcessUploadCompiledJob", "a. Checking for valid UploadCompiledJob Object in ProcessUploadCompiledJob", "")
            Return
        End If

        Try
            suCompileFile = DirectCast(obj, CRInterfaces.UploadCompiledJob)
            If File.Exists(suCompileFile.FilePath) Then
                File.Delete(suCompileFile.FilePath)
            End If
            fsCompileFile = New FileStream(suCompileFile.FilePath, FileMode.Create)
            suCompileFile.MemStream.WriteTo(fsCompileFile)
            fsCompileFile.Flush()
            fsCompileFile.Close()
            fsCompileFile = Nothing

            crWorld = New LanraTor.LanraTor.CRJobWorld(suCompileFile.FilePath, suCompileFile.AppDomain, suCompileFile.AppDomainPath)
            crCompilationReturnObject = New CRInterfaces.CompilationReturnObject
            crCompileErrorCollection = New CRInterfaces.CRCompilerErrorCollection
            crCompilationReturnObject.Status = "OK"

            sBaseDir = System.AppDomain.CurrentDomain.BaseDirectory
            If sBaseDir(sBaseDir.Length - 1) <> "\" Then
                sBaseDir = sBaseDir & "\"
            End If

            Dim crAssemblyFuncs As New LanraTor.LanraTor.CRAssemblyFunctions(sBaseDir + "CRAssemblies.xml", Timeout)
            Dim bLoaded As Boolean = crAssemblyFuncs.LoadAssemblies
            crAssemblyFuncs.Cleanup()
            crAssemblyFuncs.AssemblyCollection = AddJobLibraries(crAssemblyFuncs.AssemblyCollection, sBaseDir)

            Dim crAssemblyFile As LanraTor.LanraTor.CRAssembly = Nothing
            If Not crAssemblyFuncs.AssemblyCollection Is Nothing Then
                For Each crAssemblyFile In crAssemblyFuncs.AssemblyCollection
                    If crAssemblyFile.FromGAC = False Then
                        If File.Exists(crAssemblyFile.AssemblyFullName) Then
                            Dim sSource As String = crAssemblyFile.AssemblyFullName
                            Dim sDest As String = crWorld.ExePathOnly + crAssemblyFile.AssemblyName & ".dll"
                            Try
                                If sSource.ToUpper <> sDest.ToUpper Then
                                    File.Copy(sSource, sDest, True)
                                End If
                            Catch ex As Exception
                                Dim crce As New CRInterfaces.CRCompilerError
                                crCompileErrorCollection.HasWarnings = True
                                crce.IsOtherError = True
                                crce.ErrorText = "Unable to shadow copy referenced assembly: " + sDest + vbCr + vbLf + "[" + CRInterfaces.StreamHelper.ParseException(ex) + "]"
                                crCompileErrorCollection.Add(crce)
                            End Try
                        End If
                    End If
                Next
            End If

            crCodeDom = New AldaZo.CRCodeDom(suCompileFile.FilePath, suCompileFile.CompiledFilePath, suCompileFile.CompileAsEXE)
            If Not crAssemblyFile Is Nothing Then
                crCodeDom.AdditionalAssemblies = crAssemblyFuncs.AssemblyCollection
            End If
            bSuccess = crCodeDom.CompileVB
            If bSuccess Then
                sOutput = New System.Text.StringBuilder
                For Each sFile In crCodeDom.Output
                    sOutput.Append(sFile & vbCr & vbLf)
                Next
                crCompilationReturnObject.Output = sOutput.ToString
                crCompileErrorCollection.BuildCollection(crCodeDom.Errors)
                crCompilationReturnObject.CompileErrors = crCompileErrorCollection
                If InStr(crCompilationReturnObject.Output, "Error") Then
                    crCompilationReturnObject.CompileErrors.HasErrors = True
                End If
                If InStr(crCompilationReturnObject.Output, "Fatal") Then
                    crCompilationReturnObject.CompileErrors.HasErrors = True
                End If
            End If

            JobStatusError = ResetJobFiles(suCompileFile.FilePath, suCompileFile.JobName, suCompileFile.JobType, suCompileFile.AppDomain, False, False)
            If JobStatusError = "OK" Then
                crCompilationReturnObject.Status = "OK"
            Else
                Dim crce As New CRInterfaces.CRCompilerError
                crCompileErrorCollection.HasWarnings = True
                crce.IsOtherError = True
                crce.ErrorText = "Compilation Complete, however there was an error updating the Job status files: " + JobStatusError
                crCompileErrorCollection.Add(crce)
                crCompilationReturnObject.Status = "ERROR"
                crCompilationReturnObject.AdditionalMessages = "Job compiled, however there was an error updating the Job status files: " + JobStatusError
            End If

            crProcessCommand = New CRInterfaces.CRProcessCommand("PROCESSUPLOADCOMPILEDJOB", CRInterfaces.CRProcessCommand.CRCommandState.OK)
            crProcessCommand.ObjectToProcess = crCompilationReturnObject
            If Results Is Nothing Then
                Me.Send(crProcessCommand)
            Else
                Results.Add(crCompilationReturnObject)
            End If

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessUploadCompiledJob", "c. Attempting to compile and save job", "")
        Finally
            If Not fsCompileFile Is Nothing Then
                fsCompileFile.Close()
                fsCompileFile = Nothing
            End If

        End Try

        Try
            Dim sFileName As String
            sFileName = suCompileFile.FilePath
            If File.Exists(sFileName) Then
                File.Delete(sFileName)
            End If
        Catch ex As Exception
        Finally
            suCompileFile = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' FILEIO_COMPILEJOBS (Job Promo): each job's design, already saved on this server, is generated
    ''' here as the main program generates it (this server's code store, stored code and imports)
    ''' and compiled as an uploaded job is; PROCESSCOMPILEJOBS carries one result per job.
    ''' </summary>
    Private Sub ProcessCompileJobs(ByVal obj As Object)
        Dim Results As New CRInterfaces.CompilationReturnObjects
        Dim BaseDir As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim Timeout As Integer = DesignerCommandTimeout()
        If BaseDir(BaseDir.Length - 1) <> "\" Then BaseDir &= "\"

        Try
            ' The server's imports and stored code are the same for every job.
            Dim ImportFile As New LanraTor.LanraTor.CRImportFunctions(BaseDir & "CRImports.xml", Timeout)
            ImportFile.LoadImports()
            ImportFile.Cleanup()
            Dim CodeStore As New CREvaluator.CREvaluationCode.CRCodeStoreFunctions(BaseDir & "CRCs.xml", Timeout)
            CodeStore.LoadCodeStoreItems()
            CodeStore.Cleanup()

            For Each Job As CRInterfaces.UploadCompiledJob In CType(obj, CRInterfaces.UploadCompiledJobs)
                Dim World As New LanraTor.LanraTor.CRJobWorld(Job.FilePath, Job.AppDomain, Job.AppDomainPath)
                Dim Doc As AldaZo.XDocument
                Using Reader As New StreamReader(Job.FilePath, Encoding.GetEncoding("ISO-8859-1"))
                    Doc = CType(New Xml.Serialization.XmlSerializer(GetType(AldaZo.XDocument)).Deserialize(Reader), AldaZo.XDocument)
                End Using
                Doc.InitializeSerializedMembers()
                Doc.ImportsUsingCode = ImportFile.ImportsObject.VBImports

                Dim Compiler As New AldaZo.CRCompiler
                Compiler.Document = Doc
                Compiler.InstanceLocation = AldaZo.CRCompiler.InstanceLocations.Server
                Compiler.AppDomain = New LanraTorApplicationDomain
                Compiler.AppDomain.m_ApplicationDomainName = Job.AppDomain
                Compiler.AppDomain.m_FilePath = Job.AppDomainPath
                Compiler.CodeStore = CodeStore.CodeStoreItems
                If Not Compiler.GenerateCode(World.VBFileName, BaseDir & "CRCodeStore.xml", If(Job.CompileAsEXE, AldaZo.CRCompiler.CodeTypes.AsEXE, AldaZo.CRCompiler.CodeTypes.AsDLL), Job.AppDomainPath & Job.AppDomain & "\CRJobStatus.xml") Then
                    Throw New Exception(Job.JobName & ": " & Compiler.ErrorString)
                End If

                Job.JobType = If(Doc.JobType = AldaZo.XDocument.JobTypes.BatchProcess, "Batch", "Job")
                Job.CompiledFilePath = If(Job.CompileAsEXE, World.JobPath, World.JobPathAsDll)
                Job.FilePath = World.VBFileName
                Job.MemStream = New MemoryStream(File.ReadAllBytes(World.VBFileName))
                ProcessUploadCompiledJob(Job, Results)
            Next
            SendDesignerAnswer("PROCESSCOMPILEJOBS", Results)
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessCompileJobs", "a. Generating and compiling the promoted jobs", "")
        End Try
    End Sub

#End Region

End Class
