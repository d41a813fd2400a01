Option Explicit On


Imports System
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess

Imports PelreTo.PririRia
Imports CRServerInit.CR
Imports CRScheduler.CRServerObjects
Imports LanraTor.LanraTor
Imports ValviNor.CRUserManagement
Imports DralaVio.CRSecurity
Imports CREvaluator.CREvaluationCode
Imports ODBC.CR.ODBCFunctions
Imports OLEDB.CR.OLEDBFunctions
Imports EvmeLio

Partial Public Class CRServer
    Inherits PelreTo.PririRia.SmartConnection
    Implements PelreTo.PririRia.IServer
    Implements PelreTo.PririRia.IServerFactory

    Private Sub ProcessDeleteCodeStoreItem(ByVal obj As Object)
        Dim vCodeStoreFunctions As CREvaluator.CREvaluationCode.CRCodeStoreFunctions = Nothing
        Dim vEvaluatorInterface As CREvaluator.CREvaluationCode.CREvaluatorInterface
        Dim vFilename As String
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try

        'Check for the right object being passed in
        If (TypeOf obj Is CREvaluator.CREvaluationCode.CREvaluatorInterface) = False Then
            CRServer_SendError("Expecting CREvaluatorInterface", 0, "ProcessDeleteCodeStoreItem", "a. Checking for valid CREvaluatorInterface in ProcessDeleteCodeStoreItem", "")
            Exit Sub
        End If

        Try
            vEvaluatorInterface = CType(obj, CREvaluator.CREvaluationCode.CREvaluatorInterface)
            vFilename = System.AppDomain.CurrentDomain.BaseDirectory

            If (vFilename.Chars(vFilename.Length - 1) <> "\") Then
                vFilename += "\"
            End If
            vCodeStoreFunctions = New CREvaluator.CREvaluationCode.CRCodeStoreFunctions(vFilename + "CRCs.xml", vTimeout)
            vCodeStoreFunctions.RemoveCodeStoreItem(vEvaluatorInterface.FunctionName)
            vCodeStoreFunctions.Cleanup()
            vCodeStoreFunctions = Nothing

            ProcessRequestCodeStoreList(Nothing)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessDeleteCodeStoreItem", "c. Attempting to Delete Code Store Item", "")
        Finally
            If (vCodeStoreFunctions IsNot Nothing) Then
                vCodeStoreFunctions.Cleanup()
                vCodeStoreFunctions = Nothing
            End If
        End Try

    End Sub

    Private Sub ProcessRequestJobParameters(ByVal obj As Object)
        Dim vParameterFunctions As LanraTor.LanraTor.CRParameterFunctions = Nothing
        Dim vParametersCollection As LanraTor.LanraTor.CRParametersCollection
        Dim vFilename As String
        Dim vCmdSend As CRProcessCommand
        Dim vSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try


        Try
            If (TypeOf obj Is CRSimpleMessage) = False Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessRequestJobParameters", "a. Checking for valid CRSimpleMessage in ProcessRequestJobParameters", "")
                Exit Sub
            End If

            vSimpleMessage = CType(obj, CRSimpleMessage)
            vFilename = vSimpleMessage.Message
            vParameterFunctions = New LanraTor.LanraTor.CRParameterFunctions(vFilename, vTimeout)
            vParameterFunctions.LoadParameterList()
            vParametersCollection = vParameterFunctions.Parameters

            If (vParametersCollection IsNot Nothing) Then
                vCmdSend = New CRProcessCommand("PROCESSJOBPARAMETERS", CRProcessCommand.CRCommandState.CMD_RETURN)
                vCmdSend.ObjectToProcess = vParametersCollection
                Send(vCmdSend)
            Else
                CRServer_SendError("Error reading Parameters File", 0, "ProcessRequestJobParameters", "c. Attempting to Load Job Parameters File", vFilename)
            End If
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessRequestJobParameters", "c. Attempting to Load Job Parameters File", vFilename)
        Finally
            If (vParameterFunctions IsNot Nothing) Then
                vParameterFunctions.Cleanup()
                vParameterFunctions = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessSaveJobParameters(ByVal obj As Object)
        Dim vParameterFunctions As LanraTor.LanraTor.CRParameterFunctions = Nothing
        Dim vParametersCollection As LanraTor.LanraTor.CRParametersCollection = Nothing
        Dim vParameter As LanraTor.LanraTor.CRParameter = Nothing
        Dim vFilename As String = ""
        Dim vCmdSend As CRProcessCommand
        Dim vSimpleMessage As PelreTo.PririRia.CRSimpleMessage = Nothing
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try


        If (TypeOf obj Is CRSimpleMessage) = False Then
            CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessSaveJobParameters", "a. Checking for valid CRSimpleMessage in ProcessSaveJobParameters", "")
            Exit Sub
        End If

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)

            If (vSimpleMessage.Obj IsNot Nothing) Then

                If (TypeOf vSimpleMessage.Obj Is LanraTor.LanraTor.CRParametersCollection) = False Then
                    CRServer_SendError("Expecting CRParametersCollection", 0, "ProcessSaveJobParameters", "a. Checking for valid CRParametersCollection in ProcessSaveJobParameters", "Invalid Type")
                    Exit Sub
                End If
            Else

                CRServer_SendError("Expecting CRParametersCollection", 0, "ProcessSaveJobParameters", "a. Checking for valid CRParametersCollection in ProcessSaveJobParameters", "Value is Nothing")
                Exit Sub
            End If

            vParametersCollection = CType(vSimpleMessage.Obj, LanraTor.LanraTor.CRParametersCollection)
            vFilename = vSimpleMessage.Message
            vParameterFunctions = New LanraTor.LanraTor.CRParameterFunctions(vFilename, vTimeout)

            vParameterFunctions.ClearParameters()

            For Each vParameter In vParametersCollection
                vParameterFunctions.AddParameter(vParameter.pName, vParameter.pValue)
            Next

            vCmdSend = New CRProcessCommand("PROCESSSAVEJOBPARAMETERS", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = New PelreTo.PririRia.CRSimpleMessage("OK")
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessSaveJobParameters", "c. Attempting to Save Job Parameters", vFilename)
        Finally

            If (vParameterFunctions IsNot Nothing) Then
                vParameterFunctions.Cleanup()
                vParameterFunctions = Nothing
            End If

            If (vParametersCollection IsNot Nothing) Then
                vParametersCollection.Clear()
                vParametersCollection = Nothing
            End If

            If (vParameter IsNot Nothing) Then
                vParameter = Nothing
            End If

            If (vSimpleMessage IsNot Nothing) Then
                vSimpleMessage = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessSetJobParameter(ByVal obj As Object)
        Dim vParameterFunctions As LanraTor.LanraTor.CRParameterFunctions = Nothing
        Dim vFilename As String = ""
        Dim vSimpleMessage As PelreTo.PririRia.CRSimpleMessage = Nothing
        Dim vCmdSend As CRProcessCommand
        Dim vName As String
        Dim vValue As String
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try

        If (TypeOf obj Is CRSimpleMessage) = False Then
            CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessSetJobParameter", "a. Checking for valid CRSimpleMessage in ProcessSetJobParameter", "")
            Exit Sub
        End If

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            vFilename = vSimpleMessage.Message
            vName = vSimpleMessage.UDF1
            vValue = vSimpleMessage.UDF2

            vParameterFunctions = New LanraTor.LanraTor.CRParameterFunctions(vFilename, vTimeout)
            vParameterFunctions.AddParameter(vName, vValue)

            vCmdSend = New CRProcessCommand("PROCESSSETJOBPARAMETER", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = New PelreTo.PririRia.CRSimpleMessage("OK")
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessSetJobParameter", "c. Attempting to Set Job Parameter", vFilename)
        Finally

            If (vParameterFunctions IsNot Nothing) Then
                vParameterFunctions.Cleanup()
                vParameterFunctions = Nothing
            End If

            If (vSimpleMessage IsNot Nothing) Then
                vSimpleMessage = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessClearParameters(ByVal obj As Object)
        Dim vParameterFunctions As LanraTor.LanraTor.CRParameterFunctions = Nothing
        Dim vFilename As String
        Dim vSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim vCmdSend As CRProcessCommand
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try

        If (TypeOf obj Is CRSimpleMessage) = False Then
            CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessClearParameters", "a. Checking for valid CRSimpleMessage in ProcessClearParameters", "")
            Exit Sub
        End If

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            vFilename = vSimpleMessage.Message
            vParameterFunctions = New LanraTor.LanraTor.CRParameterFunctions(vFilename, vTimeout)

            vParameterFunctions.ClearParameters()

            vCmdSend = New CRProcessCommand("PROCESSCLEARPARAMETERS", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = New PelreTo.PririRia.CRSimpleMessage("OK")
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessClearParameters", "c. Attempting to Clear Job Parameters", vFilename)
        Finally

            If (vParameterFunctions IsNot Nothing) Then
                vParameterFunctions.Cleanup()
                vParameterFunctions = Nothing
            End If

            If (vSimpleMessage IsNot Nothing) Then
                vSimpleMessage = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessRequestJobValidationInfo(ByVal obj As Object)
        Dim vParameterFunctions As LanraTor.LanraTor.CRParameterFunctions = Nothing
        Dim vCodeStoreFunctions As CREvaluator.CREvaluationCode.CRCodeStoreFunctions = Nothing
        Dim vImportFunctions As LanraTor.LanraTor.CRImportFunctions = Nothing
        Dim vCmdSend As CRProcessCommand
        Dim vValidationInfo As PelreTo.PririRia.JobValidationInfo
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        Dim vJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim vJobStatusFunctions As LanraTor.LanraTor.CRJobStatusFunctions
        Dim vJobStatusLoaded As Boolean
        Dim vJobWorld As LanraTor.LanraTor.CRJobWorld
        Dim vServerString As String
        Dim vAssemblyFunctions As LanraTor.LanraTor.CRAssemblyFunctions = Nothing
        Dim vUniqueId As LanraTor.LanraTor.CRUniqueId = Nothing


        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try

        Try
            If (TypeOf obj Is PelreTo.PririRia.JobValidationInfo) = False Then
                CRServer_SendError("Expecting JobValidationInfo", 0, "ProcessRequestJobValidationInfo", "a. Checking for valid JobValidationInfo in ProcessRequestJobValidationInfo", "")
                Exit Sub
            End If

            vServerString = System.AppDomain.CurrentDomain.BaseDirectory

            If (vServerString.Chars(vServerString.Length - 1) <> "\") Then
                vServerString += "\"
            End If

            vValidationInfo = CType(obj, PelreTo.PririRia.JobValidationInfo)

            vJobWorld = New LanraTor.LanraTor.CRJobWorld(vValidationInfo.JobFilename, vValidationInfo.AppDomain, vValidationInfo.AppDomainPath)
            vValidationInfo.JobWorld = vJobWorld

            vCodeStoreFunctions = New CREvaluator.CREvaluationCode.CRCodeStoreFunctions(vServerString + "CRCs.xml", vTimeout)
            vCodeStoreFunctions.LoadCodeStoreItems()
            vValidationInfo.CodeStoreItems = vCodeStoreFunctions.CodeStoreItems

            If (vValidationInfo.CodeStoreItems Is Nothing) Then
                vValidationInfo.CodeStoreItems = New CREvaluator.CREvaluationCode.CRCodeStoreItems()
            End If

            vCodeStoreFunctions.Cleanup()

            If (File.Exists(vJobWorld.JobStatusFileName)) Then
                vJobStatusFunctions = New CRJobStatusFunctions(vJobWorld.JobStatusFileName, vTimeout)
                vJobStatusLoaded = vJobStatusFunctions.LoadJobStatusList()

                If (vJobStatusLoaded) Then
                    For Each vJobStatus In vJobStatusFunctions.JobStatusCollection

                        If (vJobStatus.JobName = vValidationInfo.JobName) Then
                            vValidationInfo.CurrentStatus = vJobStatus.JobStatus.ToString()
                            Exit For
                        End If
                    Next
                Else
                    vValidationInfo.CurrentStatus = "NotCompiled"
                End If

                vJobStatusFunctions.Cleanup()
            End If

            vValidationInfo.FileExists = File.Exists(vJobWorld.JobPath)

            If (File.Exists(vJobWorld.ParameterFileName)) Then
                vParameterFunctions = New LanraTor.LanraTor.CRParameterFunctions(vJobWorld.ParameterFileName, vTimeout)
                vParameterFunctions.LoadParameterList()
                vValidationInfo.Parameters = vParameterFunctions.Parameters
            End If

            vImportFunctions = New LanraTor.LanraTor.CRImportFunctions(vServerString + "CRImports.xml", vTimeout)
            vImportFunctions.LoadImports()
            vValidationInfo.VBImports = vImportFunctions.ImportsObject.VBImports
            vImportFunctions.Cleanup()


            vUniqueId = New LanraTor.LanraTor.CRUniqueId(vServerString + "CRIDS.XML", vTimeout)
            vValidationInfo.UniqueId = CStr(vUniqueId.NextVal()).Trim()

            vCmdSend = New CRProcessCommand("PROCESSJOBVALIDATIONINFO", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = vValidationInfo
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessRequestJobValidationInfo", "c. Attempting to Load JobValidationInfo", "")
        Finally

            If (vUniqueId IsNot Nothing) Then
                vUniqueId.Cleanup()
                vUniqueId = Nothing
            End If

            If (vImportFunctions IsNot Nothing) Then
                vImportFunctions.Cleanup()
                vImportFunctions = Nothing
            End If

            If (vAssemblyFunctions IsNot Nothing) Then
                vAssemblyFunctions.Cleanup()
                vAssemblyFunctions = Nothing
            End If

            If (vParameterFunctions IsNot Nothing) Then
                vParameterFunctions.Cleanup()
                vParameterFunctions = Nothing
            End If

            If (vCodeStoreFunctions IsNot Nothing) Then
                vCodeStoreFunctions.Cleanup()
                vCodeStoreFunctions = Nothing
            End If
        End Try

    End Sub

    Private Sub ProcessDeleteJob(ByVal obj As Object)
        Dim vMesg As String = "OK"
        Dim vApplicationDomainFunctions As LanraTor.LanraTor.Server_ApplicationDomainFunctions = Nothing
        Dim vApplicationDomain As LanraTor.LanraTor.CRApplicationDomain = Nothing
        Dim vApplicationDomainDesired As LanraTor.LanraTor.CRApplicationDomain = Nothing
        Dim vJobName As String
        Dim vAppDomainName As String
        Dim vFilename As String
        Dim vCmdSend As CRProcessCommand
        Dim vRelativePath As String
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600
        Dim vJobStatusFunctions As LanraTor.LanraTor.CRJobStatusFunctions = Nothing
        Dim vRunning As Boolean
        Dim vJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim vJobWorld As LanraTor.LanraTor.CRJobWorld = Nothing
        Dim vSimpleMessage As CRSimpleMessage
        Dim vSchedulerFunctions As CRScheduler.CRServerObjects.CRSchedulerFunctions = Nothing
        Dim vJobStatusLoaded As Boolean

        'Read Init File For TimeOut First
        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            myServerInitFileObject.Cleanup()
            myServerInitFileObject = Nothing

            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
                myServerInitFileObject = Nothing
            End If
        End Try

        Try
            If (TypeOf obj Is CRSimpleMessage) = False Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessDeleteJob", "a. Checking for valid CRSimpleMessage in ProcessDeleteJob", "")
                Exit Sub
            End If

            vSimpleMessage = CType(obj, CRSimpleMessage)
            vFilename = vSimpleMessage.Message
            vAppDomainName = vSimpleMessage.UDF1
            vJobName = vSimpleMessage.UDF2

            vApplicationDomainFunctions = New LanraTor.LanraTor.Server_ApplicationDomainFunctions()
            vApplicationDomainFunctions.ReadAppDomainFile()

            For Each vApplicationDomain In vApplicationDomainFunctions.AppDomains
                If (vApplicationDomain.m_ApplicationDomainName = vAppDomainName) Then
                    vApplicationDomainDesired = vApplicationDomain
                    Exit For
                End If
            Next

            If (vApplicationDomainDesired Is Nothing) Then
                CRServer_SendError("Application Domain not found", 0, "ProcessDeleteJob", "b. Locating Application Domain in ProcessDeleteJob", vAppDomainName)
                Exit Sub
            End If

            vJobWorld = New LanraTor.LanraTor.CRJobWorld()
            vRelativePath = vJobWorld.BuildRelativePathFromJobPath(vFilename)
            vJobWorld.JobName = vJobName
            vJobWorld.RelativePath = vRelativePath

            vJobWorld.AppDomainName = vAppDomainName

            vJobWorld.AppDomainPath = vApplicationDomainDesired.m_FilePath
            vJobWorld.SetupPaths()

            vJobStatusFunctions = New CRJobStatusFunctions(vJobWorld.JobStatusFileName, vTimeout)

            vRunning = False
            vJobStatusLoaded = vJobStatusFunctions.LoadJobStatusList()

            If (vJobStatusLoaded) Then
                For Each vJobStatus In vJobStatusFunctions.JobStatusCollection

                    If (vJobStatus.JobName = vJobName) Then

                        If (vJobStatus.JobStatus = LanraTor.LanraTor.CRJobStatus.StatusTypes.JOB_RUNNING) Then
                            vRunning = True
                        End If

                        Exit For
                    End If
                Next
            End If

            If (vRunning) Then
                CRServer_SendError("Unable to delete a running job, please stop and reset the job first", 0, "ProcessDeleteJob", "c. Attempting to Delete Job in ProcessDeleteJob", "")
            End If

            If (vRunning = False) Then
                vJobStatusFunctions.DeleteJob(vJobName, vRelativePath)
                vJobStatusFunctions.Cleanup()
                vSchedulerFunctions = New CRScheduler.CRServerObjects.CRSchedulerFunctions(vJobWorld.SchedulerPath, vTimeout)
                vSchedulerFunctions.RemoveScheduleRecord(vJobName)
                vSchedulerFunctions.Cleanup()

                Try
                    If (System.IO.File.Exists(vJobWorld.ControlFileName)) Then
                        System.IO.File.Delete(vJobWorld.ControlFileName)
                    End If
                Catch obException As System.Exception

                End Try

                Try
                    If (System.IO.File.Exists(vJobWorld.LogFileName)) Then
                        System.IO.File.Delete(vJobWorld.LogFileName)
                    End If
                Catch obException As System.Exception

                End Try

                Try
                    If (System.IO.File.Exists(vJobWorld.StatsFileName)) Then
                        System.IO.File.Delete(vJobWorld.StatsFileName)
                    End If
                Catch obException As System.Exception

                End Try

                Try
                    If (System.IO.File.Exists(vJobWorld.ParameterFileName)) Then
                        System.IO.File.Delete(vJobWorld.ParameterFileName)
                    End If
                Catch obException As System.Exception

                End Try


                Try
                    If (System.IO.File.Exists(vJobWorld.JobPath)) Then
                        System.IO.File.Delete(vJobWorld.JobPath)
                    End If
                Catch obException As System.Exception

                End Try


                Try
                    If (System.IO.File.Exists(vJobWorld.JobDesignFile)) Then
                        System.IO.File.Delete(vJobWorld.JobDesignFile)
                    End If
                Catch obException As System.Exception

                End Try

                Try

                    If (System.IO.Directory.Exists(vJobWorld.ExePathOnly)) Then
                        System.IO.Directory.Delete(vJobWorld.ExePathOnly, True)
                    End If
                Catch obException As System.Exception

                End Try

                vCmdSend = New CRProcessCommand("PROCESSDELETEJOBRETURN", CRProcessCommand.CRCommandState.CMD_RETURN)
                vCmdSend.ObjectToProcess = New CRSimpleMessage(vMesg)
                Send(vCmdSend)
            End If
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessDeleteJob", "c. Attempting to Delete Job in ProcessDeleteJob", "")
        Finally
            If (vJobWorld IsNot Nothing) Then
                vJobWorld = Nothing
            End If

            If (vApplicationDomainFunctions IsNot Nothing) Then
                vApplicationDomainFunctions = Nothing
            End If

            If (vApplicationDomain IsNot Nothing) Then
                vApplicationDomain = Nothing
            End If

            If (vApplicationDomainDesired IsNot Nothing) Then
                vApplicationDomainDesired = Nothing
            End If

            If (vJobStatusFunctions IsNot Nothing) Then
                vJobStatusFunctions.Cleanup()
                vJobStatusFunctions = Nothing
            End If


            If (vSchedulerFunctions IsNot Nothing) Then
                vSchedulerFunctions.Cleanup()
                vSchedulerFunctions = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessGetComponents(ByVal obj As Object)
        Dim vCmdSend As CRProcessCommand
        Dim vFusionApi As CR.Fusion.NativeFunctions.FusionApi
        Dim vAssemblares As ArrayList

        Try
            vFusionApi = New CR.Fusion.NativeFunctions.FusionApi()
            vAssemblares = vFusionApi.GetAssembliesArray()

            vCmdSend = New CRProcessCommand("PROCESSGETCOMPONENTS", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = vAssemblares
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessGetComponents", "c. Attempting to Load ArrayList in ProcessGetComponents", "")
        Finally

        End Try
    End Sub

    Private Sub ProcessReflectAssembly(ByVal obj As Object)
        Dim vAssemblyInfoFunctions As LanraTor.LanraTor.CRAssemblyInfo
        Dim vSimpleMessage As PelreTo.PririRia.CRSimpleMessage = Nothing
        Dim vArrayList As System.Collections.ArrayList
        Dim vCmdSend As CRProcessCommand
        Dim vReturn As CRSimpleMessage

        Try
            If (TypeOf obj Is PelreTo.PririRia.CRSimpleMessage) = False Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessReflectAssembly", "a. Checking for valid CRSimpleMessage in ProcessReflectAssembly", "")
                Exit Sub
            End If

            vSimpleMessage = CType(obj, PelreTo.PririRia.CRSimpleMessage)
            vArrayList = New ArrayList()
            vArrayList.Add(vSimpleMessage.Message)
            vAssemblyInfoFunctions = New LanraTor.LanraTor.CRAssemblyInfo(vArrayList)

            If (vAssemblyInfoFunctions.ReflectOnAssembly() = True) Then
                vReturn = New CRSimpleMessage("OK")
            Else
                vReturn = New CRSimpleMessage("ERROR")
            End If

            vReturn.Obj = vAssemblyInfoFunctions

            vCmdSend = New CRProcessCommand("PROCESSREFLECTASSEMBLY", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = vReturn
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessReflectAssembly", "c. Attempting to reflect an assembly in ProcessReflectAssembly", vSimpleMessage.Message)
        Finally

        End Try
    End Sub

    Private Sub ProcessReflectMultiAssemblies(ByVal obj As Object)
        Dim vAssemblyInfoFunctions As LanraTor.LanraTor.CRAssemblyInfo
        Dim vSimpleMessage As PelreTo.PririRia.CRSimpleMessage = Nothing
        Dim vArrayList As System.Collections.ArrayList
        Dim vCmdSend As CRProcessCommand
        Dim vReturn As CRSimpleMessage

        Try
            If (obj Is Nothing) Then
                CRServer_SendError("Object is Nothing, expecting CRSimpleMessage", 0, "ProcessReflectMultiAssemblies", "a. Checking for valid CRSimpleMessage in ProcessReflectMultiAssemblies", "")
                Exit Sub
            End If

            If (TypeOf obj Is PelreTo.PririRia.CRSimpleMessage) = False Then
                CRServer_SendError("Expecting CRSimpleMessage", 0, "ProcessReflectMultiAssemblies", "a. Checking for valid CRSimpleMessage in ProcessReflectMultiAssemblies", "")
                Exit Sub
            End If

            vSimpleMessage = CType(obj, PelreTo.PririRia.CRSimpleMessage)

            If (vSimpleMessage.Obj IsNot Nothing) Then
                vArrayList = CType(vSimpleMessage.Obj, ArrayList)
            Else
                vArrayList = New ArrayList()
            End If


            vAssemblyInfoFunctions = New LanraTor.LanraTor.CRAssemblyInfo(vArrayList)

            If (vAssemblyInfoFunctions.ReflectOnAssembly() = True) Then
                vReturn = New CRSimpleMessage("OK")
            Else
                vReturn = New CRSimpleMessage("ERROR")
            End If

            vReturn.Obj = vAssemblyInfoFunctions

            vCmdSend = New CRProcessCommand("PROCESSREFLECTMULTIASSEMBLIES", CRProcessCommand.CRCommandState.CMD_RETURN)
            vCmdSend.ObjectToProcess = vReturn
            Send(vCmdSend)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessReflectMultiAssemblies", "c. Attempting to reflect an assembly in ProcessReflectMultiAssemblies", "The object being passed in was a " + obj.GetType().ToString())
        Finally

        End Try
    End Sub
End Class
