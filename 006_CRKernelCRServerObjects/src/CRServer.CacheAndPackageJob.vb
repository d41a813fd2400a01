Imports System.Threading
Imports LanraTor.LanraTor
Imports PelreTo.PririRia
Imports CRServerInit.CR

Partial Public Class CRServer
    Inherits PelreTo.PririRia.SmartConnection
    Implements PelreTo.PririRia.IServer
    Implements PelreTo.PririRia.IServerFactory

    Private Sub ProcessCacheJob(ByVal obj As Object)
        Dim sCmdLine As String = Nothing
        Dim sExePath As String = Nothing

        If Not TypeOf obj Is RemoteCacheObject Then
            CRServer_SendError("Expecting RemoteCacheObject Object", 0, "ProcessCacheJob", "a. Checking for valid RemoteCacheObject Object in ProcessCacheJob", "")
            Exit Sub
        End If

        Dim cp As LanraTor.LanraTor.CRProcess = Nothing

        Try
            Dim bRunning As Boolean = True
            Dim rco As RemoteCacheObject = CType(obj, RemoteCacheObject)

            If rco.TimeoutInSeconds <= 0 Then
                rco.TimeoutInSeconds = 600
            End If

            If rco.RunJobFlag Then
                Try
                    sExePath = CRScheduler.CRServerObjects.CRSchedulerProcess.NativePath(rco.ExeFile)
                    sCmdLine = ""

                    cp = New LanraTor.LanraTor.CRProcess(sExePath, sCmdLine)
                    cp.RunNoWait()
                    'Wait 2 seconds for the Memory Cache to warm Up
                    Thread.Sleep(2000)

                Catch ex As Exception
                    CRServer_SendError(FormatEx(ex), 0, "ProcessCacheJob", "ExRunAttempt: Attempting to run cache job", "Command: " & sExePath)
                    cp = Nothing
                    Exit Sub
                End Try
            End If

            Dim ccw As New CRCacheWorker
            Dim crj As CRJobStatus = Nothing
            Dim cjs As CRJobStatistics = Nothing
            Dim RecordTotal As Long
            Dim cdtStart As DateTime
            Dim dx As Integer = 0

            Dim cdt As DateTime
            Dim ts As TimeSpan
            Dim bFirstFlag As Boolean

            ccw.CacheJobName = rco.DesignName
            ccw.JobCacheFile = rco.CacheFile
            ccw.JobControlFile = rco.JobControlFile
            ccw.JobStatisticsFile = rco.JobStatisticsFile
            ccw.JobStatusFile = rco.JobStatusFile

            ccw.RecordBlockSize = rco.BlockSize

            bFirstFlag = True

            cdtStart = Now


            Do While bRunning
                crj = ccw.GetCacheJobStatus

                If crj IsNot Nothing Then
                    If crj.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Processing Or _
                        crj.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Ready Then

                        cjs = ccw.GetCacheJobStatistics

                        If cjs IsNot Nothing Then
                            RecordTotal = cjs.JobObjRecordCount
                        Else
                            RecordTotal = 0
                        End If

                        If crj.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Processing Then
                            If RecordTotal >= rco.BlockSize Then
                                Try
                                    rco.MemStream = ccw.ReadBlock(rco.BlockStart, rco.BlockEnd)
                                Catch
                                    rco.MemStream = New System.IO.MemoryStream
                                Finally
                                    rco.CurrentTotal = RecordTotal
                                    rco.IsComplete = False
                                    bRunning = False
                                End Try
                                Exit Do
                            Else
                                dx += 1
                                cdt = Now
                                ts = cdt.Subtract(cdtStart)

                                If ts.TotalSeconds >= rco.TimeoutInSeconds Then
                                    Try
                                        rco.MemStream = ccw.ReadBlock(rco.BlockStart, rco.BlockEnd)
                                    Catch
                                        rco.MemStream = New System.IO.MemoryStream
                                    Finally
                                        rco.CurrentTotal = RecordTotal
                                        rco.IsComplete = False
                                        rco.TimeoutFlag = True
                                        bRunning = False
                                    End Try

                                    Exit Do
                                End If
                            End If
                        Else
                            Try
                                rco.MemStream = ccw.ReadBlock(rco.BlockStart, rco.BlockEnd)
                            Catch ex As Exception
                                rco.MemStream = New System.IO.MemoryStream
                                CRServer_SendError(FormatEx(ex), 0, "ProcessCacheJob", "b. Attempting to read cache block", "")
                                Exit Sub
                            Finally
                                rco.CurrentTotal = RecordTotal
                                rco.IsComplete = True
                                bRunning = False
                            End Try
                            Exit Do
                        End If
                    Else
                        If crj.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Canceled Or _
                            crj.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Error Then
                            rco.MemStream = New System.IO.MemoryStream
                            rco.IsComplete = True
                            rco.TimeoutFlag = False
                            rco.JobAbortedFlag = True
                            bRunning = False
                        End If

                        dx += 1
                        cdt = Now
                        ts = cdt.Subtract(cdtStart)

                        If ts.TotalSeconds >= rco.TimeoutInSeconds Then
                            rco.MemStream = New System.IO.MemoryStream
                            rco.IsComplete = False
                            rco.TimeoutFlag = True
                            bRunning = False
                        End If
                    End If
                Else
                    dx += 1
                    cdt = Now
                    ts = cdt.Subtract(cdtStart)

                    If ts.TotalSeconds >= rco.TimeoutInSeconds Then
                        rco.MemStream = New System.IO.MemoryStream
                        rco.IsComplete = False
                        rco.TimeoutFlag = True
                        bRunning = False
                    End If
                End If
            Loop

            If rco.MemStream Is Nothing Then
                rco.MemStream = New System.IO.MemoryStream
            End If

            Dim rowtosend As New PelreTo.PririRia.CRProcessCommand("PROCESSCACHEJOB", CRProcessCommand.CRCommandState.Sending)
            rowtosend.ObjectToProcess = rco
            Send(rowtosend)
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessCacheJob", "c. Attempting to process cache file", "")
        Finally
            cp = Nothing
        End Try
    End Sub

    Private Sub ProcessDownloadComponent(ByVal obj As Object)
        Dim fs As System.IO.FileStream = Nothing
        Dim buffer() As Byte

        If Not TypeOf obj Is CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Object", 0, "ProcessDownloadComponent", "a. Checking for valid CRSimpleMessage Object in ProcessDownloadComponent", "")
            Exit Sub
        End If

        Try
            Dim row As CRSimpleMessage = CType(obj, CRSimpleMessage)
            Dim sDirectory As String = row.Message

            If Not System.IO.Directory.Exists(sDirectory) Then
                CRServer_SendError("Directory given does not exist", 0, "ProcessDownloadComponent", "b. Checking for valid directory in ProcessDownloadComponent", "[" & sDirectory & "]")
                Exit Sub
            End If

            Dim al As New ArrayList

            Dim csdi As New CRServerDirectoryInfo(sDirectory)

            If csdi IsNot Nothing Then
                If csdi.ServerFiles IsNot Nothing Then
                    For Each sd As System.IO.FileInfo In csdi.ServerFiles
                        Dim validfile As Boolean = False
                        Try
                            If sd IsNot Nothing Then
                                If sd.Extension.ToUpper = ".DLL" Then
                                    validfile = True
                                End If

                                If InStr(sd.FullName.ToUpper, "CTRL.CRF") > 0 Then
                                    validfile = True
                                End If

                                If InStr(sd.FullName.ToUpper, "PARAM.CRF") > 0 Then
                                    validfile = True
                                End If

                                If validfile Then
                                    Try
                                        Dim dfo As New DownloadFileObject

                                        dfo.FileName = sd.Name
                                        fs = New System.IO.FileStream(sd.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                                        ReDim buffer(fs.Length - 1)
                                        fs.Read(buffer, 0, buffer.Length)
                                        dfo.MemStream = New System.IO.MemoryStream(buffer)
                                        al.Add(dfo)
                                        ReDim buffer(0)
                                    Catch ex As Exception
                                        CRServer_SendError(FormatEx(ex), 0, "ProcessDownloadComponent", "Attempting to read component file in ProcessDownloadComponent", sd.FullName)
                                        Exit Sub
                                    Finally
                                        If fs IsNot Nothing Then
                                            Try
                                                fs.Close()
                                            Catch

                                            Finally
                                                fs = Nothing
                                            End Try
                                        End If
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                            'Do Nothing
                        End Try
                    Next
                End If

            End If

            Dim rowtosend As New PelreTo.PririRia.CRProcessCommand("PROCESSDOWNLOADCOMPONENT", CRProcessCommand.CRCommandState.Sending)
            rowtosend.ObjectToProcess = al
            Send(rowtosend)
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessDownloadComponent", "c. Attempting to download component", "")
        Finally
            If fs IsNot Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessRequestReflectionXml(ByVal obj As Object)
        If Not TypeOf obj Is CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Object", 0, "ProcessRequestReflectionXml", "a. Checking for valid CRSimpleMessage Object in ProcessRequestReflectionXml", "")
            Exit Sub
        End If

        Dim cm As VISEditor.PrideTec.CRCorLibMethods

        Dim sReflectionDirectory As String = StartupPath & "MetaData\"
        If Not System.IO.Directory.Exists(sReflectionDirectory) Then
            Try
                System.IO.Directory.CreateDirectory(sReflectionDirectory)
            Catch
                sReflectionDirectory = TempFilesPath
            End Try
        End If

        Dim sAssemblyName As String = Nothing

        Try
            Dim row As CRSimpleMessage = CType(obj, CRSimpleMessage)
            sAssemblyName = row.Message

            cm = Nothing

            cm = New VISEditor.PrideTec.CRCorLibMethods(sReflectionDirectory, True)

            Dim sXmlFile As String = cm.ReflectAndCreateFile(sReflectionDirectory, sAssemblyName)
            If System.IO.File.Exists(sXmlFile) Then
                'Return JUST the memory stream
                Dim rowtosend As New PelreTo.PririRia.CRProcessCommand("PROCESSREFLECTIONXML", CRProcessCommand.CRCommandState.Sending)
                Dim dfo As New DownloadFileObject

                dfo.FileName = cm.ExtractAssemblyName(sXmlFile).Trim() & ".xml"
                dfo.MemStream = cm.ReadFileIntoMemoryStream(sXmlFile)

                If dfo.MemStream Is Nothing Then
                    CRServer_SendError("Reflection failed with no error. MemoryStream is Nothing", 0, "ProcessRequestReflectionXml", "b. Attempting to load metadata file into MemoryStream", sAssemblyName)
                    Exit Sub
                Else
                    rowtosend.ObjectToProcess = dfo
                    Send(rowtosend)
                End If
            Else
                CRServer_SendError("Reflection failed with no error. Metadata file does not exist", 0, "ProcessRequestReflectionXml", "c. Attempting to Reflect on Component", sAssemblyName)
                Exit Sub
            End If
        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestReflectionXml", "d. Attempting to Reflect on Component", sAssemblyName)
        Finally
            cm = Nothing
        End Try
    End Sub

    Private Sub ProcessPackageJob(ByVal obj As Object)
        Dim ss As String = "OK"

        Dim cInitFile As CRServerInitFile = Nothing
        Dim ServerTimeout As Integer = 600

        Try
            cInitFile = New CRServerInitFile

            ServerTimeout = cInitFile.ConfigSettings.ServerTimeout
            cInitFile.Cleanup()
            cInitFile = Nothing

            If ServerTimeout < 30 Then
                ServerTimeout = 30
            End If

            GoTo cont
        Catch
            'just use a default
            ServerTimeout = 600
        Finally
            If cInitFile IsNot Nothing Then
                cInitFile.Cleanup()
                cInitFile = Nothing
            End If
        End Try
cont:

        Dim cra As CRApplicationDomain = Nothing
        Dim readaddfunc As Server_ApplicationDomainFunctions = Nothing
        Dim appfunc As CRApplicationDomain = Nothing
        Dim sd As CRScheduler.CRServerObjects.CRSchedulerFunctions = Nothing
        Dim cr As LanraTor.LanraTor.CRJobWorld = Nothing
        Dim jsf As LanraTor.LanraTor.CRJobStatusFunctions = Nothing
        Dim vis As CRFilePackager.MIVEZOPackages.VISFilePackager = Nothing
        Dim ms As System.IO.MemoryStream = Nothing

        Try
            If Not TypeOf obj Is CRSimpleMessage Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessPackageJob", "a. Checking for valid CRSimpleMessage in ProcessPackageJob", "")
                Exit Sub
            End If

            Dim row As CRSimpleMessage = CType(obj, CRSimpleMessage)

            Dim sJobPath As String = row.Message
            Dim sAppDomain As String = row.UDF1
            Dim sJobName As String = row.UDF2

            readaddfunc = New LanraTor.LanraTor.Server_ApplicationDomainFunctions
            readaddfunc.ReadAppDomainFile()

            For Each cra In readaddfunc.AppDomains
                If cra.m_ApplicationDomainName = sAppDomain Then
                    appfunc = cra
                    Exit For
                End If
            Next

            If appfunc Is Nothing Then
                CRServer_SendError("Application Domain not found", 0, "ProcessPackageJob", "b. Locating Application Domain in ProcessPackageJob", sAppDomain)
                Exit Sub
            End If


            cr = New LanraTor.LanraTor.CRJobWorld
            Dim sNewPath As String = cr.BuildRelativePathFromJobPath(sJobPath)

            cr.JobName = sJobName
            cr.RelativePath = sNewPath
            cr.AppDomainName = sAppDomain
            cr.AppDomainPath = appfunc.m_FilePath
            cr.SetupPaths()

            jsf = New LanraTor.LanraTor.CRJobStatusFunctions(cr.JobStatusFileName, ServerTimeout)

            Dim bJobRunning As Boolean = False

            Dim bSuccess As Boolean = jsf.LoadJobStatusList()
            If bSuccess Then
                For Each js As CRJobStatus In jsf.JobStatusCollection
                    If js.JobName = sJobName Then
                        If js.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Finished Or _
                            js.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.Ready Then
                            bJobRunning = False
                        Else
                            bJobRunning = True
                        End If
                        Exit For
                    End If
                Next
            End If

            If bJobRunning Then
                CRServer_SendError("Unable to package a job, must be in a Ready or Finished state", 0, "ProcessPackageJob", "c. Attempting to Package Job in ProcessPackageJob", "")
            End If

            If Not bJobRunning Then
                Dim sPackageFile As String = TempFilesPath & cr.JobName.Trim & ".pkg"
                vis = New CRFilePackager.MIVEZOPackages.VISFilePackager(sPackageFile)

                Dim sdi As New PelreTo.PririRia.CRServerDirectoryInfo(cr.ExePathOnly)

                If sdi IsNot Nothing Then
                    If sdi.ServerFiles IsNot Nothing Then
                        For Each fi As System.IO.FileInfo In sdi.ServerFiles
                            If fi.Extension.ToUpper = ".DLL" Then
                                Try
                                    If fi IsNot Nothing Then
                                        If ms IsNot Nothing Then
                                            ms = Nothing
                                        End If
                                        ms = vis.ReadFileIntoMemoryStream(fi.FullName)
                                        vis.AddFile(ms, vis.ExtractFileName(fi.FullName), cr.AppDomainName, cr.JobName, CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.DLL)


                                    End If
                                Catch ex As Exception
                                    CRServer_SendError(FormatEx(ex), 0, "ProcessPackageJob", "b. Attempting to add component to package in ProcessPackageJob", fi.FullName)
                                    Exit Sub
                                End Try
                            End If
                        Next
                    End If
                End If

                If ms IsNot Nothing Then
                    ms = Nothing
                End If
                ms = vis.ReadFileIntoMemoryStream(cr.ControlFileName)
                vis.AddFile(ms, vis.ExtractFileName(cr.ControlFileName), cr.AppDomainName, cr.JobName, CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.CTRL)

                If ms IsNot Nothing Then
                    ms = Nothing
                End If
                ms = vis.ReadFileIntoMemoryStream(cr.LogFileName)
                vis.AddFile(ms, vis.ExtractFileName(cr.LogFileName), cr.AppDomainName, cr.JobName, CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.LOG)

                If ms IsNot Nothing Then
                    ms = Nothing
                End If
                ms = vis.ReadFileIntoMemoryStream(cr.ParameterFileName)
                vis.AddFile(ms, vis.ExtractFileName(cr.ParameterFileName), cr.AppDomainName, cr.JobName, CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.PARAM)

                If ms IsNot Nothing Then
                    ms = Nothing
                End If
                ms = vis.ReadFileIntoMemoryStream(cr.JobPath)
                vis.AddFile(ms, vis.ExtractFileName(cr.JobPath), cr.AppDomainName, cr.JobName, CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.TASK)

                If ms IsNot Nothing Then
                    ms = Nothing
                End If
                ms = vis.ReadFileIntoMemoryStream(cr.JobDesignFile)
                vis.AddFile(ms, vis.ExtractFileName(cr.JobDesignFile), cr.AppDomainName, cr.JobName, CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.RPD)


                If ms IsNot Nothing Then
                    ms = Nothing
                End If

                If System.IO.File.Exists(sPackageFile) Then
                    Try
                        System.IO.File.Delete(sPackageFile)
                    Catch ex As Exception

                    End Try

                End If

                vis.WriteCollection()

                If System.IO.File.Exists(sPackageFile) Then
                    ms = vis.ReadFileIntoMemoryStream(sPackageFile)
                    Dim vpt As New CRFilePackager.MIVEZOPackages.VISFilePackageTransport
                    vpt.ms = ms

                    Dim rowtosend As New PelreTo.PririRia.CRProcessCommand("PROCESSPACKAGEDFILE", CRProcessCommand.CRCommandState.Sending)
                    rowtosend.ObjectToProcess = vpt
                    Send(rowtosend)
                Else
                    CRServer_SendError("Package File not created", 0, "ProcessPackageJob", "c. Attempting to Package Job in ProcessPackageJob", "")
                End If
            End If

        Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessPackageJob", "d. Attempting to Package Job in ProcessPackageJob", "")
        Finally
            If vis IsNot Nothing Then vis = Nothing
            If ms IsNot Nothing Then ms = Nothing
            If cr IsNot Nothing Then
                cr = Nothing
            End If
            If readaddfunc IsNot Nothing Then
                readaddfunc = Nothing
            End If
            If cra IsNot Nothing Then
                cra = Nothing
            End If
            If appfunc IsNot Nothing Then
                appfunc = Nothing
            End If
            If jsf IsNot Nothing Then
                jsf.Cleanup()
                jsf = Nothing
            End If

            If sd IsNot Nothing Then
                sd.Cleanup()
                sd = Nothing
            End If
        End Try
    End Sub
End Class
