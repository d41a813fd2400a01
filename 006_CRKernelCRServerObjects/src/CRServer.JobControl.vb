Imports System.Runtime
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports LanraTor.LanraTor
Imports PelreTo.PririRia
Imports CyleVik.CRMultiColumn
Imports CyleVik.CRTree
Imports CREvaluator.CREvaluationCode
Imports CRServerInit.CR
Imports DralaVio.DralaVio
Imports XDoc.XMLClass
Imports CRScheduler.CRServerObjects
Imports CRText.CRTextTools


Partial Public Class CRServer
	Inherits SmartConnection
	Implements PelreTo.PririRia.IServer, PelreTo.PririRia.IServerFactory

#Region "    Server Specific Processing Methods"

	'************************************************************
	' Procedure:	ProcessJobStatisticsFile
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method retrieves the Job Statistics File from the server
	'				and sends the Job Statistics Collection back to the client
	'************************************************************
	Private Sub ProcessJobStatisticsFile(ByVal obj As Object)
		Dim szProcName As String = "ProcessJobStatisticsFile"
		Dim szErrStep As String = ""
		Dim brtn As Boolean
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim pJobStats As LanraTor.LanraTor.CRJobStatisticsCollection
		Dim pJobStatsFunc As LanraTor.LanraTor.CRJobStatisticsFunctions

		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessJobStatisticsFile"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				brtn = True
				szErrStep = "c. Attempting to load Job Statistics File"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)
				pJobStatsFunc = New LanraTor.LanraTor.CRJobStatisticsFunctions(prsMsg.Message, nTimeOut)
				brtn = pJobStatsFunc.LoadJobStatisticsList()
				If brtn Then
					pJobStats = pJobStatsFunc.JobStatisticsCollection
				Else
					pJobStats = New LanraTor.LanraTor.CRJobStatisticsCollection
				End If
				If pJobStats Is Nothing Then
					pJobStats = New LanraTor.LanraTor.CRJobStatisticsCollection
				End If
				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSJOBSTATISTICSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = pJobStats
				Send(prsCmd)
				pJobStatsFunc.Cleanup()
				pJobStatsFunc = Nothing
			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, "")
			Finally
				If pJobStatsFunc IsNot Nothing Then
					pJobStatsFunc.Cleanup()
					pJobStatsFunc = Nothing
				End If
			End Try
		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If

	End Sub

	'************************************************************
	' Procedure:	ProcessStartProcess
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method start the specified process
	'************************************************************
	Private Sub ProcessStartProcess(ByVal obj As Object)
		Dim szProcName As String = "ProcessStartProcess"
		Dim szErrStep As String = ""
		Dim msgCom As PelreTo.PririRia.CRSimpleMessage
		Dim brtn As Boolean
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim sender As PelreTo.PririRia.CRSimpleMessage

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessStartProcess"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Dim JobControl As LanraTor.LanraTor.CRProcess
			Try
				Dim szProcess As String
				Dim szParam As String

				brtn = True
				szErrStep = "c. Attempting to start process"
				msgCom = CType(obj, PelreTo.PririRia.CRSimpleMessage)

				szProcess = CRScheduler.CRServerObjects.CRSchedulerProcess.NativePath(msgCom.Message)
				szParam = msgCom.UDF1

				JobControl = New LanraTor.LanraTor.CRProcess(szProcess, szParam)
				JobControl.RunNoWait()

				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSSTARTPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				sender = New PelreTo.PririRia.CRSimpleMessage("OK")
				prsCmd.ObjectToProcess = sender
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, msgCom.Message)
			Finally
				JobControl = Nothing
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If

	End Sub

	'************************************************************
	' Procedure:	ProcessStopProcess
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method stops the specified process
	'************************************************************
	Private Sub ProcessStopProcess(ByVal obj As Object)
		Dim szProcName As String = "ProcessStopProcess"
		Dim szErrStep As String = ""
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim brtn As Boolean
		Dim sender As PelreTo.PririRia.CRSimpleMessage

		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		Dim pJobController As LanraTor.LanraTor.CRJobControl

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessStopProcess"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				Dim szProcess As String

				brtn = True
				szErrStep = "c. Attempting to Stop process"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)

				szProcess = prsMsg.Message

				pJobController = New LanraTor.LanraTor.CRJobControl(szProcess, nTimeOut)

				pJobController.SetFlag(0)

				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSSTOPPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				sender = New PelreTo.PririRia.CRSimpleMessage("OK")
				prsCmd.ObjectToProcess = sender
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, prsMsg.Message)
			Finally
				If pJobController IsNot Nothing Then
					pJobController.CleanUp()
					pJobController = Nothing
				End If
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If

	End Sub

	'************************************************************
	' Procedure:	ProcessResetProcess
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method resets the specified process
	'************************************************************
	Private Sub ProcessResetProcess(ByVal obj As Object)
		Dim szProcName As String = "ProcessResetProcess"
		Dim szErrStep As String = ""
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim synCommand As String
		Dim brtn As Boolean
		Dim sender As PelreTo.PririRia.CRSimpleMessage

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessResetProcess"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				brtn = True
				szErrStep = "c. Attempting to Reset process"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)

				synCommand = ResetJobFiles(prsMsg.Message, prsMsg.UDF1, prsMsg.UDF3, prsMsg.UDF2, True, False)
				If synCommand = "OK" Then
					prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSRESETPPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
					sender = New PelreTo.PririRia.CRSimpleMessage("OK")
					prsCmd.ObjectToProcess = sender
					Send(prsCmd)
				Else
					CRServer_SendError("Error updating the Job status files", 0, szProcName, "b. Attempting to reset status files", synCommand)
				End If

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, prsMsg.Message & " - " & prsMsg.UDF1)
			Finally
				prsMsg = Nothing
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If
	End Sub

	'************************************************************
	' Procedure:	ProcessForceResetProcess
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method resets the specified process completely
	'************************************************************
	Private Sub ProcessForceResetProcess(ByVal obj As Object)
		Dim szProcName As String = "ProcessForceResetProcess"
		Dim szErrStep As String = ""
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim synCommand As String
		Dim brtn As Boolean
		Dim sender As PelreTo.PririRia.CRSimpleMessage

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessForceResetProcess"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				brtn = True
				szErrStep = "c. Attempting to Reset process"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)

				synCommand = ForceResetJobFiles(prsMsg.Message, prsMsg.UDF1, prsMsg.UDF3, prsMsg.UDF2, True, False)
				If synCommand = "OK" Then
					prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSFORCERESETPPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
					sender = New PelreTo.PririRia.CRSimpleMessage("OK")
					prsCmd.ObjectToProcess = sender
					Send(prsCmd)
				Else
					CRServer_SendError("Error updating the Job status files", 0, szProcName, "b. Attempting to reset status files", synCommand)
				End If

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, prsMsg.Message & " - " & prsMsg.UDF1)
			Finally
				prsMsg = Nothing
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If
	End Sub

#End Region

#Region "    Log Processing Methods"

	'************************************************************
	' Procedure:	ProcessRequestLog
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method returns the requested log to the client
	'************************************************************
	Private Sub ProcessRequestLog(ByVal obj As Object)
		Dim szProcName As String = "ProcessRequestLog"
		Dim szErrStep As String = ""
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim logEvent As LanraTor.LanraTor.CRLogEvent
		Dim logEvents As LanraTor.LanraTor.CRLogEventCollection
		Dim szLogFile As String
		Dim szSendCount As String
		Dim ncnt As Long
		Dim i As Integer

		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		Dim ll As LanraTor.LanraTor.CRLogEventFunctions

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessRequestLog"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				Dim brtn As Boolean

				brtn = True
				szErrStep = "c. Attempting to Request Log"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)

				szLogFile = prsMsg.Message
				szSendCount = prsMsg.UDF1
				If prsMsg.UDF2 Is Nothing Then prsMsg.UDF2 = "500"
				If prsMsg.UDF2 = "" Then prsMsg.UDF2 = "500"
				ncnt = CLng(prsMsg.UDF2)
				ll = New LanraTor.LanraTor.CRLogEventFunctions(szLogFile, nTimeOut)
				If ll.LogEvents IsNot Nothing Then
					logEvents = ll.LogEvents
				Else
					logEvents = New LanraTor.LanraTor.CRLogEventCollection
				End If
				If logEvents.Count > (ncnt + 1) Then
					Dim tevents As LanraTor.LanraTor.CRLogEventCollection
					tevents = New LanraTor.LanraTor.CRLogEventCollection
					For i = CInt(logEvents.Count - ncnt) To logEvents.Count - 1
						tevents.Add(logEvents.Item(i))
					Next
					logEvents = tevents
				End If

				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSREQUESTLOG", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = logEvents
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, prsMsg.Message & " - " & prsMsg.UDF1)
			Finally
				If ll IsNot Nothing Then
					ll.Cleanup()
					ll = Nothing
				End If
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If
	End Sub

	'************************************************************
	' Procedure:	ProcessClearLog
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This method clears the requested log file, logs the event
	'				and returns the new log to the client
	'************************************************************
	Private Sub ProcessClearLog(ByVal obj As Object)
		Dim szProcName As String = "ProcessClearLog"
		Dim szErrStep As String = ""
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim logEvents As LanraTor.LanraTor.CRLogEventCollection
		Dim svrLog As LanraTor.LanraTor.CRLogEventFunctions
		Dim szLogFile As String
		Dim szCreatedBy As String
		Dim i As Integer

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessClearLog"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				Dim Allevents As LanraTor.LanraTor.CRLogEventCollection
				Dim brtn As Boolean

				brtn = True
				szErrStep = "c. Attempting to Request Log"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)

				szLogFile = prsMsg.Message
				szCreatedBy = prsMsg.UDF1

				svrLog = New LanraTor.LanraTor.CRLogEventFunctions(szLogFile, nTimeOut)
				If svrLog IsNot Nothing Then
					svrLog.ClearLogEvents(szCreatedBy)
					svrLog.LoadLogEventList()
				End If
				If svrLog.LogEvents IsNot Nothing Then
					Allevents = svrLog.LogEvents
				Else
					Allevents = New LanraTor.LanraTor.CRLogEventCollection
				End If
				If Allevents.Count > 502 Then
					logEvents = New LanraTor.LanraTor.CRLogEventCollection
					For i = Allevents.Count - 501 To Allevents.Count - 1
						logEvents.Add(Allevents.Item(i))
					Next
				Else
					logEvents = Allevents
				End If

				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSREQUESTLOG", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = logEvents
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, "ProcessRequestLog", szErrStep, prsMsg.Message & " - " & prsMsg.UDF1)
			Finally
				If svrLog IsNot Nothing Then
					svrLog.Cleanup()
					svrLog = Nothing
				End If
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If
	End Sub

#End Region

#Region "    Schedule Processing Methods"

	'************************************************************
	' Procedure:	ProcessRequestSchedule
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	This Method returns the requested schedule to the client
	'************************************************************
	Private Sub ProcessRequestSchedule(ByVal obj As Object)
		Dim szProcName As String = "ProcessRequestSchedule"
		Dim szErrStep As String = ""
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim colSched As CRScheduler.CRServerObjects.CRSchedulerFunctions
		Dim schedObj As CRScheduler.CRServerObjects.CRScheduler
		Dim szSchedCode As String
		Dim szSchedulerPath As String

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		szErrStep = "a. Checking for valid CRSimpleMessage Object in ProcessRequestSchedule"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				Dim brtn As Boolean

				brtn = True
				szErrStep = "c. Attempting to Load Schedule Object"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)
				szSchedulerPath = prsMsg.Message
				szSchedCode = prsMsg.UDF1

				colSched = New CRScheduler.CRServerObjects.CRSchedulerFunctions(szSchedulerPath, nTimeOut)
				colSched.LoadSchedule()
				If colSched.Schedule IsNot Nothing Then
					schedObj = colSched.Schedule.ItemData(szSchedCode)
				Else
					schedObj = Nothing
				End If
				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSSCHEDULE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = schedObj
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, prsMsg.Message & " - " & prsMsg.UDF1)
			Finally
				If colSched IsNot Nothing Then
					colSched.Cleanup()
					colSched = Nothing
				End If
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage Object", 0, szProcName, szErrStep, "")
		End If
	End Sub

	'************************************************************
	' Procedure:	ProcessSaveSchedule
	' Access:		Private
	' Parameters:	Object to Process ( Cast as CRScheduler.CRServerObjects.CRSchedulerObject )
	' Returns:		None
	' Description:	This Method saves the specified schedule and returns 
	'				the result to the client
	'************************************************************
	Private Sub ProcessSaveSchedule(ByVal obj As Object)
		Dim szProcName As String = "ProcessSaveSchedule"
		Dim szErrStep As String = ""
		Dim szCode As String
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim colSched As CRScheduler.CRServerObjects.CRSchedulerFunctions
		Dim schedObj As CRScheduler.CRServerObjects.CRSchedulerObject

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		Dim sender As PelreTo.PririRia.CRSimpleMessage

		szErrStep = "a. Checking for valid CRSchedulerObject in ProcessSaveSchedule"
		If TypeOf obj Is CRScheduler.CRServerObjects.CRSchedulerObject Then
			Try
				Dim brtn As Boolean

				brtn = True
				szErrStep = "c. Attempting to Save Scheduler Object"
				schedObj = CType(obj, CRScheduler.CRServerObjects.CRSchedulerObject)

				colSched = New CRScheduler.CRServerObjects.CRSchedulerFunctions(schedObj.SchedulerPath, nTimeOut)
				If colSched.AddScheduleRecord(schedObj.SchedulerObj) = True Then
					brtn = True
				Else
					brtn = False
				End If
				If brtn Then
					sender = New PelreTo.PririRia.CRSimpleMessage("OK")
				Else
					sender = New PelreTo.PririRia.CRSimpleMessage("Unable to save Scheduler Object - " & colSched.LastError)
				End If
				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSSAVESCHEDULE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = sender
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, "")
			Finally
				If colSched IsNot Nothing Then
					colSched.Cleanup()
					colSched = Nothing
				End If
			End Try
		Else
			CRServer_SendError("Expecting CRSchedulerObject", 0, szProcName, szErrStep, "")
		End If
	End Sub

	'************************************************************
	' Procedure:	ProcessClearSchedule
	' Access:		Private
	' Parameters:	Object to Process ( Cast as PelreTo.PririRia.CRSimpleMessage )
	' Returns:		None
	' Description:	Thie Method clears the current schedule
	'************************************************************
	Private Sub ProcessClearSchedule(ByVal obj As Object)
		Dim szProcName As String = "ProcessClearSchedule"
		Dim szErrStep As String = ""
		Dim szCode As String
		Dim prsMsg As PelreTo.PririRia.CRSimpleMessage
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim colSched As CRScheduler.CRServerObjects.CRSchedulerFunctions
		Dim szSchedulerPath As String
		Dim schedObj As CRScheduler.CRServerObjects.CRSchedulerObject

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		Dim sender As PelreTo.PririRia.CRSimpleMessage

		szErrStep = "a. Checking for valid CRSimpleMessage object in ProcessClearSchedule"
		If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
			Try
				Dim brtn As Boolean

				brtn = True
				szErrStep = "c. Attempting to Clear Scheduler Object"
				prsMsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)
				szCode = prsMsg.Message
				szSchedulerPath = prsMsg.UDF1
				colSched = New CRScheduler.CRServerObjects.CRSchedulerFunctions(szSchedulerPath, nTimeOut)
				colSched.RemoveScheduleRecord(szCode)
				schedObj = Nothing
				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSCLEARSCHEDULE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = schedObj
				Send(prsCmd)

			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, "")
			Finally
				If colSched IsNot Nothing Then
					colSched.Cleanup()
					colSched = Nothing
				End If
			End Try

		Else
			CRServer_SendError("Expecting CRSimpleMessage object", 0, szProcName, szErrStep, "")
		End If
	End Sub

#End Region

#Region "    Code Store Processing Methods"

	'************************************************************
	' Procedure:	ProcessRequestCodeStoreList
	' Access:		Private
	' Parameters:	Object to Process
	' Returns:		None
	' Description:	This Method sends the Code Store Function List to the client
	'************************************************************
	Private Sub ProcessRequestCodeStoreList(ByVal obj As Object)
		Dim szProcName As String = "ProcessRequestCodeStoreList"
		Dim szErrStep As String = ""
		Dim prsCmd As PelreTo.PririRia.CRProcessCommand
		Dim codeStore As CREvaluator.CREvaluationCode.CRCodeStoreFunctions
		Dim szAppPath As String

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		Try
			szAppPath = AppDomain.CurrentDomain.BaseDirectory
			If szAppPath(szAppPath.Length - 1) <> "\" Then szAppPath &= "\"

			codeStore = New CREvaluator.CREvaluationCode.CRCodeStoreFunctions(szAppPath & "CRCs.xml", nTimeOut)
			codeStore.LoadCodeStoreItems()
			If codeStore.CodeStoreItems IsNot Nothing Then
				prsCmd = New PelreTo.PririRia.CRProcessCommand("PROCESSCODESTORELIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.Completed)
				prsCmd.ObjectToProcess = codeStore.CodeStoreItems
				Send(prsCmd)
			Else
				CRServer_SendError("Error reading Code Store File.  No Code Store Functions exist", 0, szProcName, "c. Attempting to Load Code Store List", "")
			End If
		Catch ex As Exception
			CRServer_SendError(FormatEx(ex), 0, szProcName, "c. Attempting to Load Code Store List", "")
		Finally
			If codeStore IsNot Nothing Then
				codeStore.Cleanup()
				codeStore = Nothing
			End If
		End Try

	End Sub

	'************************************************************
	' Procedure:	ProcessAddCodeStoreItem
	' Access:		Private
	' Parameters:	Object to Process ( Cast as CREvaluator.CREvaluationCode.CREvaluatorInterface )
	' Returns:		None
	' Description:	This Method adds the item to the existing list of
	'				existing Code Store Functions
	'************************************************************
	Private Sub ProcessAddCodeStoreItem(ByVal obj As Object)
		Dim szProcName As String = "ProcessAddCodeStoreItem"
		Dim szErrStep As String = ""
		Dim codeStore As CREvaluator.CREvaluationCode.CRCodeStoreFunctions
		Dim eval As CREvaluator.CREvaluationCode.CREvaluatorInterface
		Dim szAppPath As String

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		szErrStep = "a. Checking for valid CREvaluatorInterface in ProcessAddCodeStoreItem"
		If TypeOf obj Is CREvaluator.CREvaluationCode.CREvaluatorInterface Then
			Try
				szErrStep = "c. Attempting to Add Code Store Item"
				eval = CType(obj, CREvaluator.CREvaluationCode.CREvaluatorInterface)
				szAppPath = AppDomain.CurrentDomain.BaseDirectory
				If szAppPath(szAppPath.Length - 1) <> "\" Then szAppPath &= "\"

				codeStore = New CREvaluator.CREvaluationCode.CRCodeStoreFunctions(szAppPath & "CRCs.xml", nTimeOut)
				codeStore.CreateOrReplaceCodeStoreItem(eval)
				codeStore.Cleanup()
				codeStore = Nothing
				ProcessRequestCodeStoreList(Nothing)
			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, "")
			Finally
				If codeStore IsNot Nothing Then
					codeStore.Cleanup()
					codeStore = Nothing
				End If
			End Try
		Else
			CRServer_SendError("Expecting CREvaluatorInterface", 0, szProcName, szErrStep, "")
		End If
	End Sub

	'************************************************************
	' Procedure:	ProcessEditCodeStoreItem
	' Access:		Private
	' Parameters:	Object to Process ( Cast as CREvaluator.CREvaluationCode.CREvaluatorInterface )
	' Returns:		None
	' Description:	This Method Edits the item to the existing list of
	'				existing Code Store Functions
	'************************************************************
	Private Sub ProcessEditCodeStoreItem(ByVal obj As Object)
		Dim szProcName As String = "ProcessEditCodeStoreItem"
		Dim szErrStep As String = ""
		Dim codeStore As CREvaluator.CREvaluationCode.CRCodeStoreFunctions
		Dim eval As CREvaluator.CREvaluationCode.CREvaluatorInterface
		Dim szAppPath As String

		'	retrieve the server timeout value from the config file
		'	--------------------------------------------------------
		Dim nTimeOut As Integer = 600
		Dim svrInit As CRServerInit.CR.CRServerInitFile
		Try
			svrInit = New CRServerInit.CR.CRServerInitFile
			nTimeOut = svrInit.ConfigSettings.ServerTimeout
			svrInit.Cleanup()
			svrInit = Nothing

			If nTimeOut < 30 Then nTimeOut = 30

		Catch
			nTimeOut = 600
		Finally
			If svrInit IsNot Nothing Then
				svrInit.Cleanup()
				svrInit = Nothing
			End If
		End Try

		szErrStep = "a. Checking for valid CREvaluatorInterface in ProcessEditCodeStoreItem"
		If TypeOf obj Is CREvaluator.CREvaluationCode.CREvaluatorInterface Then
			Try
				szErrStep = "c. Attempting to Edit Code Store Item"
				eval = CType(obj, CREvaluator.CREvaluationCode.CREvaluatorInterface)
				szAppPath = AppDomain.CurrentDomain.BaseDirectory
				If szAppPath(szAppPath.Length - 1) <> "\" Then szAppPath &= "\"

				codeStore = New CREvaluator.CREvaluationCode.CRCodeStoreFunctions(szAppPath & "CRCs.xml", nTimeOut)
				codeStore.CreateOrReplaceCodeStoreItem(eval)
				codeStore.Cleanup()
				codeStore = Nothing
				ProcessRequestCodeStoreList(Nothing)
			Catch ex As Exception
				CRServer_SendError(FormatEx(ex), 0, szProcName, szErrStep, "")
			Finally
				If codeStore IsNot Nothing Then
					codeStore.Cleanup()
					codeStore = Nothing
				End If
			End Try
		Else
			CRServer_SendError("Expecting CREvaluatorInterface", 0, szProcName, szErrStep, "")
		End If
	End Sub

#End Region

End Class
