Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Threading
Imports System.IO
Imports System.Timers
Imports System.ServiceProcess.ServiceController
Imports System.ServiceProcess
Imports System.Net.Mail
Imports BradaVex.BradaVex
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRServerInit.CR
Imports CRScheduler.CRServerObjects
Imports DralaVio.CRUsers
Imports CROLEDB.CROLEDB
Imports CRODBC.CRODBC
Imports CRFilePackager.FilePackager
Imports CyleVik.CRWebControls.CRWebHelper

Partial Public Class CRServer
    Inherits SmartConnection
    Implements IServer
    Implements IServerFactory

#Region "CRServer Functions Methods"
    Private Sub ProcessRunCreateTable(ByVal obj As Object)
        Dim cmd As CRProcessCommand
        Dim table As String
        Dim success As Boolean
        Dim sm As CRSimpleMessage
        Dim smActual As CRSimpleMessage
        Try
            If Not (TypeOf obj Is CRSimpleMessage) Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessRunCreateTable", "a. Checking for valid CRSimpleMessage in ProcessRunCreateTable", "")
                Exit Sub
            Else
                Try
                    sm = New CRSimpleMessage("OK")
                    smActual = CType(obj, CRSimpleMessage)
                    If smActual.UDF1 = "ODBC" Then
                        Dim odbc As CRODBCHelper
                        odbc = New CRODBCHelper
                        success = odbc.RunDDL(smActual.Message, smActual.UDF2, table)
                        If success = False Then
                            sm.Message = "ERROR"
                            sm.UDF1 = table
                        Else
                            sm.Message = "OK"
                            sm.UDF1 = ""
                        End If
                    End If
                    If smActual.UDF1 = "OLEDB" Then
                        Dim oledb As CROLEDBHelper
                        oledb = New CROLEDBHelper
                        success = oledb.RunDDL(smActual.Message, smActual.UDF2, table)
                        If success = False Then
                            sm.Message = "ERROR"
                            sm.UDF1 = table
                        Else
                            sm.Message = "OK"
                            sm.UDF1 = ""
                        End If
                    End If
                    cmd = New CRProcessCommand("PROCESSRUNCREATETABLESTMT", CRProcessCommand.CRCommandState.Processed)
                    cmd.ObjectToProcess = sm
                    Me.Send(cmd)
                Catch ee As Exception
                    CRServer_SendError(FormatEx(ee), 0, "ProcessRunCreateTable", "b. Attempts to connect to the database and runs the create table statement", "")
                End Try
            End If
        Catch e As Exception
            CRServer_SendError(FormatEx(e), 0, "ProcessRunCreateTable", "c. Attempts to connect to the database and runs the create table statement", "")
        Finally
            smActual = Nothing
        End Try
    End Sub

    Private Sub ProcessMoveJob(ByVal obj As Object)
        '-----------------------------------------------------------------------------------
        ' A job that is running cannot be moved.
        ' 
        ' The move is handled with a FileMoveObject list which is created with all of
        ' the files that will be copied.  The copy process checks 
        ' to make sure all files get copied.  A check is made to see if the directory exists
        ' if not an attempt is made to create it.  If an attempt to create the directory fails
        ' an error is reported and the copy is halted.  For each file in the 
        ' list of files to be copied the file is copied.  In the event that the file copy
        ' fails an error is reported and the original files are kept.
        ' When all files have been successfully copied the new Job status file is created and 
        ' the scheduler file is looked at to see if an entry exists, if it does then the entry
        ' is moved from its current location to the new location.  The original files are then
        ' removed.
        '-----------------------------------------------------------------------------------
        Dim adf As CRApplicationDomain
        Dim msd As Server_ApplicationDomainFunctions
        Dim ad As CRApplicationDomain
        Dim f As CRServerInitFile
        Dim f2 As CRJobStatusFunctions
        Dim jw As CRJobWorld
        Dim ms As MemoryStream
        Dim s As CRSchedulerFunctions
        Dim tids As ArrayList
        Dim sPath As String
        Dim dPath As String
        Dim cmd As CRProcessCommand
        Dim tdi As CRServerDirectoryInfo
        Dim tfmo As FileMoveObject
        Dim jod As String
        Dim id As String
        Dim fjs As Boolean
        Dim result As String
        Dim js As CRJobStatus
        Dim njw As CRJobWorld
        Dim pjod As String
        Dim fi As FileInfo
        Dim destFile As String
        Dim sm As CRSimpleMessage
        Dim smActual As CRSimpleMessage
        Dim ok As String = "OK"
        Dim timeout As Integer = 10 * 60
        Try
            f = New CRServerInitFile
            timeout = f.ConfigSettings.ServerTimeout
            f.Cleanup()
            f = Nothing
            If timeout < 30 Then
                timeout = 30
            End If
        Catch
            timeout = 10 * 60
        Finally
            If Not f Is Nothing Then
                f.Cleanup()
                f = Nothing
            End If
        End Try
        Try
            tids = New ArrayList
            If Not (TypeOf obj Is CRSimpleMessage) Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessPackageJob", "a. Checking for valid CRSimpleMessage in ProcessMoveJob", "")
                Exit Sub
            Else
                smActual = CType(obj, CRSimpleMessage)
                jod = smActual.Message
                sPath = smActual.UDF1
                id = smActual.UDF2
                pjod = smActual.UDF3
                msd = New Server_ApplicationDomainFunctions
                msd.ReadAppDomainFile()
                For Each adf In msd.AppDomains
                    If adf.m_ApplicationDomainName = sPath Then
                        ad = adf
                        Exit For
                    End If
                Next
                If ad Is Nothing Then
                    CRServer_SendError("Application Domain not found", 0, "ProcessMoveJob", "b. Locating Application Domain in ProcessMoveJob", sPath)
                    Exit Sub
                End If
                jw = New CRJobWorld
                Dim relPath As String = jw.BuildRelativePathFromJobPath(jod)
                jw.JobName = id
                jw.RelativePath = relPath
                jw.AppDomainName = sPath
                jw.AppDomainPath = ad.m_FilePath
                jw.SetupPaths()

                njw = New CRJobWorld
                relPath = njw.BuildRelativePathFromJobPath(pjod & jw.JobName & ".xml")
                njw.JobName = id
                njw.RelativePath = relPath
                njw.AppDomainName = sPath
                njw.AppDomainPath = ad.m_FilePath
                njw.SetupPaths()

                '-----------------------------------------------------------------------------------
                ' Get the status of the Job to see if we can remove it.
                '-----------------------------------------------------------------------------------
                f2 = New CRJobStatusFunctions(jw.JobStatusFileName, timeout)
                fjs = False
                Dim jsl As Boolean
                jsl = f2.LoadJobStatusList()
                If jsl = True Then
                    For Each js In f2.JobStatusCollection
                        If js.JobName = id Then
                            If js.JobStatus = CRJobStatus.StatusTypes.Running Then
                                fjs = True
                            Else
                                fjs = False
                            End If
                            Exit For
                        End If
                    Next
                End If
                If fjs = True Then
                    CRServer_SendError("Unable to move a job that is in the Running state", 0, "ProcessMoveJob", "c. Attempting to Move a Job in ProcessMoveJob", "")
                    Exit Sub
                End If

                '-----------------------------------------------------------------------------------
                ' At this point, the only thing left that can keep us from moving the files is
                ' the job does not exist (corrupt anyway).
                '-----------------------------------------------------------------------------------
                If fjs = False Then
                    If tids Is Nothing Then
                        tids = New ArrayList
                    End If

                    '-----------------------------------------------------------------------------------
                    ' Collect all files at the top level of the job's exe directory, including any
                    ' custom code associated with this job, then add the job design file.
                    '-----------------------------------------------------------------------------------
                    tdi = New CRServerDirectoryInfo(jw.ExePathOnly)
                    If Not tdi Is Nothing AndAlso Not tdi.ServerFiles Is Nothing Then
                        For Each fi In tdi.ServerFiles
                            Try
                                If Not fi Is Nothing Then
                                    tfmo = New FileMoveObject(fi.FullName, njw.ExePathOnly & fi.Name)
                                    tids.Add(tfmo)
                                End If
                            Catch
                            End Try
                        Next
                    End If

                    tfmo = New FileMoveObject(jw.JobDesignFile, njw.JobDesignFile)
                    tids.Add(tfmo)


                    If System.IO.Directory.Exists(njw.ExePathOnly) = False Then
                        Try
                            System.IO.Directory.CreateDirectory(njw.ExePathOnly)
                        Catch ee As Exception
                            CRServer_SendError("Unable to create destination directory for job", 0, "ProcessMoveJob", "d. Attempting to Move a Job in ProcessMoveJob", StreamHelper.ParseException(ee))
                            Exit Sub
                        End Try
                    End If

                    result = ""
                    For Each tfmo In tids
                        Try
                            System.IO.File.Copy(tfmo.FromFile, tfmo.ToFile, True)
                            result &= ExtractFileName(tfmo.FromFile).PadRight(50) & vbTab & "Success" & vbCrLf
                        Catch ee As Exception
                            result &= ExtractFileName(tfmo.FromFile).PadRight(50) & vbTab & "Failed" & vbCrLf & ee.Message & vbCrLf
                        End Try
                    Next
                    If InStr(result, "Failed") > 0 Then
                        CRServer_SendError("Job move attempt failed, please see log.  The job move has been aborted and the original job still exists.", 0, "ProcessMoveJob", "e. Attempting to Move a Job in ProcessMoveJob", result)
                        '-----------------------------------------------------------------------------------
                        ' Files need to be removed form the new directory and the new directory should be
                        ' removed.
                        '-----------------------------------------------------------------------------------
                        For Each tfmo In tids
                            Try
                                If System.IO.File.Exists(tfmo.ToFile) = True Then
                                    Try
                                        System.IO.File.Delete(tfmo.ToFile)
                                    Catch ee As Exception
                                        result = ee.Message
                                    End Try
                                End If
                            Catch ee As Exception
                                result = ee.Message
                            End Try
                        Next


                        Try
                            '-----------------------------------------------------------------------------------
                            ' Clean up the directory So it does not exist.
                            '-----------------------------------------------------------------------------------
                            If System.IO.Directory.Exists(njw.ExePathOnly) Then
                                System.IO.Directory.Delete(njw.ExePathOnly, True)
                            End If
                        Catch ee As Exception
                            result = ee.Message
                        End Try
                        Exit Sub
                    End If


                    '-----------------------------------------------------------------------------------
                    ' Create a job status file if one does not exist
                    '-----------------------------------------------------------------------------------
                    If Not System.IO.File.Exists(njw.JobStatusFileName) Then
                        Try
                            If Not f2 Is Nothing Then
                                f2.Cleanup()
                            End If
                            f2 = New CRJobStatusFunctions(njw.JobStatusFileName, timeout)
                            f2.AddOrUpdateStatus(njw.JobName, CRJobStatus.StatusTypes.NotRun, CRJobStatus.JobTypes.Normal, CRJobStatusFunctions.UpdateFromToFlag.OnlyUpdateTo, "", "", "0", njw.RelativePath)
                        Catch
                        Finally
                            If Not f2 Is Nothing Then
                                f2.Cleanup()
                                f2 = Nothing
                            End If
                        End Try
                    End If


                    '-----------------------------------------------------------------------------------
                    ' Reset the job files at the new location
                    '-----------------------------------------------------------------------------------
                    ok = Me._ResetJobFiles(njw.JobName, "Job", njw.JobStatusFileName, njw.ControlFileName, njw.LogFileName, njw.StatsFileName, njw.RelativePath, True, False)


                    '-----------------------------------------------------------------------------------
                    ' If the job has a schedule entry then we will remove it and re-add it because the
                    ' path to the job will be different, just delete/add does not work as the path is
                    ' always empty on load.
                    '-----------------------------------------------------------------------------------
                    Try
                        s = New CRSchedulerFunctions(njw.SchedulerPath, timeout)
                        Dim tt As Boolean
                        tt = s.LoadSchedule()
                        ' A domain without a schedule file has no entry to carry over.
                        If tt = False Then
                            If System.IO.File.Exists(njw.SchedulerPath) Then Throw New Exception(s.LastError)
                            Exit Try
                        End If
                        Dim x As CRScheduler.CRServerObjects.CRScheduler = Nothing
                        Dim xs As CRScheduler.CRServerObjects.CRScheduler
                        For Each xs In s.Schedule
                            If xs.JobName = njw.JobName Then
                                x = New CRScheduler.CRServerObjects.CRScheduler
                                x.cboOnDate = xs.cboOnDate
                                x.JobName = xs.JobName
                                x.JobPath = njw.JobPath
                                x.LastRan = xs.LastRan
                                x.lstDays = xs.lstDays
                                x.NextRun = xs.NextRun
                                x.rdoBetween = xs.rdoBetween
                                x.rdoEvery = xs.rdoEvery
                                x.rdoExpireOn = xs.rdoExpireOn
                                x.rdoExpireOnDate = xs.rdoExpireOnDate
                                x.rdoExpireOnTime = xs.rdoExpireOnTime
                                x.rdoFrequency = xs.rdoFrequency
                                x.rdoHoldFlag = xs.rdoHoldFlag
                                x.rdoLastDayOfEachMonth = xs.rdoLastDayOfEachMonth
                                x.rdoOn = xs.rdoOn
                                x.txtBetweenFrom = xs.txtBetweenFrom
                                x.txtBetweenTo = xs.txtBetweenTo
                                x.txtMinutes = xs.txtMinutes
                                x.txtRunAt = xs.txtRunAt
                            End If
                        Next
                        If Not x Is Nothing Then
                            s.RemoveScheduleRecord(njw.JobName)
                            If s.AddScheduleRecord(x) = False Then Throw New Exception(s.LastError)
                        End If
                    Catch ee As Exception
                        CRServer_SendError("Unable to update the schedule entry for the moved job", 0, "ProcessMoveJob", "h. Attempting to move a job in ProcessMoveJob", StreamHelper.ParseException(ee))
                        Exit Sub
                    Finally
                        s.Cleanup()
                    End Try

                    '-----------------------------------------------------------------------------------
                    ' Remove the old log files so only the new files are in the new directory and they
                    ' are all referring to the correct files.
                    '-----------------------------------------------------------------------------------
                    Try
                        If System.IO.File.Exists(jw.ControlFileName) Then
                            System.IO.File.Delete(jw.ControlFileName)
                        End If
                    Catch
                    End Try
                    Try
                        If System.IO.File.Exists(jw.LogFileName) Then
                            System.IO.File.Delete(jw.LogFileName)
                        End If
                    Catch
                    End Try
                    Try
                        If System.IO.File.Exists(jw.StatsFileName) Then
                            System.IO.File.Delete(jw.StatsFileName)
                        End If
                    Catch
                    End Try
                    Try
                        If System.IO.File.Exists(jw.ParameterFileName) Then
                            System.IO.File.Delete(jw.ParameterFileName)
                        End If
                    Catch
                    End Try
                    Try
                        '-----------------------------------------------------------------------------------
                        ' Should exist, but take no chances 
                        '-----------------------------------------------------------------------------------
                        If System.IO.File.Exists(jw.JobPath) Then
                            System.IO.File.Delete(jw.JobPath)
                        End If
                    Catch
                    End Try
                    Try
                        If System.IO.File.Exists(jw.JobDesignFile) Then
                            System.IO.File.Delete(jw.JobDesignFile)
                        End If
                    Catch
                    End Try
                    Try
                        If System.IO.Directory.Exists(jw.ExePathOnly) Then
                            System.IO.Directory.Delete(jw.ExePathOnly, True)
                        End If
                    Catch
                    End Try
                    '-----------------------------------------------------------------------------------
                    ' Send a message to the Client
                    '-----------------------------------------------------------------------------------
                    cmd = New CRProcessCommand("PROCESSMOVEJOB", CRProcessCommand.CRCommandState.Processed)
                    sm = New CRSimpleMessage("OK")
                    sm.UDF1 = result
                    cmd.ObjectToProcess = sm
                    Me.Send(cmd)
                Else
                    CRServer_SendError("Unable to move job while it is running", 0, "ProcessMoveJob", "f. Attempting to move a job in ProcessMoveJob", "")
                End If
            End If
        Catch e As Exception
            CRServer_SendError(FormatEx(e), 0, "ProcessMoveJob", "g. Attempting to move a job in ProcessMoveJob", "")
        Finally
            If ms Is Nothing = False Then
                ms = Nothing
            End If
            If Not jw Is Nothing Then
                jw = Nothing
            End If
            If Not msd Is Nothing Then
                msd = Nothing
            End If
            If Not adf Is Nothing Then
                adf = Nothing
            End If
            If Not ad Is Nothing Then
                ad = Nothing
            End If
            If Not f2 Is Nothing Then
                f2.Cleanup()
                f2 = Nothing
            End If
            If Not s Is Nothing Then
                s = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessGetJobsTreeNodes(ByVal obj As Object)
        Dim cmd As CRProcessCommand
        Dim helpers As LanraTor.LanraTor.TreeHelpers
        helpers = New LanraTor.LanraTor.TreeHelpers
        Dim simple As CRSimpleMessage = Nothing
        Dim nodes As Object
        Dim msg As String
        Dim path As String
        Dim willCollapse As Boolean
        Try
            willCollapse = False
            simple = Nothing
            If TypeOf obj Is CRSimpleMessage Then
                simple = CType(obj, CRSimpleMessage)
            End If
            If Not simple Is Nothing Then
                path = simple.Message
                If Not simple.UDF1 Is Nothing AndAlso simple.UDF1 = "True" Then
                    willCollapse = True
                End If
            End If
            cmd = New CRProcessCommand("PROCESSTREENODES", CRProcessCommand.CRCommandState.Processed)
            If willCollapse = True Then
                nodes = helpers.GetDirectoryTreeNodesAndFiles(path)
            Else
                nodes = helpers.GetDirectoryTreeNodes(path)
            End If
            ' The tree goes as a TreeNode that keeps its children under Mono too.
            If nodes IsNot Nothing Then nodes = New JobTreeNodeForClient(nodes)
            cmd.ObjectToProcess = nodes
            Me.Send(cmd)
        Catch e As Exception
            msg = FormatEx(e)
            CRServer_SendError(msg, 0, "ProcessGetJobsTreeNodes", "Creation and return of Directory Info TreeNode structure", "Path sent: " & path)
        Finally
            helpers = Nothing
        End Try
    End Sub

#End Region

End Class
