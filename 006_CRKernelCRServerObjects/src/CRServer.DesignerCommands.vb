Imports System.IO
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports PelreTo.PririRia
Imports CRServerInit.CR
Imports LanraTor.LanraTor

''' <summary>
''' The requests that the designer sends: all parameters of a job, text files, a job's date
''' stamps, and statements and selects against a data source. Each answers the reply command its
''' sender waits for.
''' </summary>
Partial Public Class CRServer

    ''' <summary>
    ''' The server timeout from CRServerInit.xml, at least 30 seconds; 600 when it can't be read.
    ''' </summary>
    Private Shared Function DesignerCommandTimeout() As Integer
        Dim myServerInitFileObject As CRServerInitFile = Nothing
        Dim vTimeout As Integer = 600

        Try
            myServerInitFileObject = New CRServerInitFile()
            vTimeout = myServerInitFileObject.ConfigSettings.ServerTimeout
            If (vTimeout < 30) Then vTimeout = 30
        Catch obException As System.Exception
            vTimeout = 600
        Finally
            If (myServerInitFileObject IsNot Nothing) Then
                myServerInitFileObject.Cleanup()
            End If
        End Try
        Return vTimeout
    End Function

    ''' <summary>
    ''' True when obj is the CRSimpleMessage a handler expects; otherwise the client gets the error.
    ''' </summary>
    Private Function ExpectSimpleMessage(ByVal obj As Object, ByVal Handler As String) As Boolean
        If (TypeOf obj Is CRSimpleMessage) Then Return True
        CRServer_SendError("Expecting CRSimpleMessage", 0, Handler, "a. Checking for valid CRSimpleMessage in " & Handler, "")
        Return False
    End Function

    Private Sub SendDesignerAnswer(ByVal Command As String, ByVal Answer As Object)
        Dim vCmdSend As New CRProcessCommand(Command, CRProcessCommand.CRCommandState.CMD_RETURN)
        vCmdSend.ObjectToProcess = Answer
        Send(vCmdSend)
    End Sub

    ''' <summary>
    ''' Adds the parameters of one parameter file whose names the collection doesn't hold yet.
    ''' False when the file can't be read.
    ''' </summary>
    Private Shared Function AddParametersFromFile(ByVal Parameters As CRParametersCollection, ByVal Filename As String, ByVal Timeout As Integer) As Boolean
        Dim vParameterFunctions As New CRParameterFunctions(Filename, Timeout)
        Try
            If vParameterFunctions.LoadParameterList() = False Then Return False
            For Each vParameter As CRParameter In vParameterFunctions.Parameters
                If Parameters.IndexOf(vParameter.pName) = -1 Then Parameters.Add(vParameter)
            Next
            Return True
        Finally
            vParameterFunctions.Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Message is the job's parameter file, UDF1 its application domain. The answer holds the
    ''' job's parameters, then those of the domain's parameter file (Parameters\domain.xml in the
    ''' server's folder, as the domain parameter editor keeps them) that the job doesn't set.
    ''' </summary>
    Private Sub ProcessRequestAllParameters(ByVal obj As Object)
        Dim vSimpleMessage As CRSimpleMessage
        Dim vParametersCollection As New CRParametersCollection
        Dim vFilename As String = ""
        Dim vServerString As String
        Dim vTimeout As Integer = DesignerCommandTimeout()

        If ExpectSimpleMessage(obj, "ProcessRequestAllParameters") = False Then Exit Sub

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            vFilename = vSimpleMessage.Message
            If vFilename.Trim <> "" AndAlso AddParametersFromFile(vParametersCollection, vFilename, vTimeout) = False Then
                CRServer_SendError("Error reading Parameters File", 0, "ProcessRequestAllParameters", "b. Attempting to Load Job Parameters File", vFilename)
                Exit Sub
            End If

            If vSimpleMessage.UDF1 IsNot Nothing AndAlso vSimpleMessage.UDF1.Trim <> "" Then
                vServerString = System.AppDomain.CurrentDomain.BaseDirectory
                If (vServerString.Chars(vServerString.Length - 1) <> "\") Then vServerString += "\"
                vFilename = vServerString & "Parameters\" & vSimpleMessage.UDF1.Trim & ".xml"
                If AddParametersFromFile(vParametersCollection, vFilename, vTimeout) = False Then
                    CRServer_SendError("Error reading Parameters File", 0, "ProcessRequestAllParameters", "c. Attempting to Load Application Domain Parameters File", vFilename)
                    Exit Sub
                End If
            End If

            SendDesignerAnswer("PROCESSALLJOBPARAMETERS", vParametersCollection)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessRequestAllParameters", "d. Attempting to Load Parameters Files", vFilename)
        End Try
    End Sub

    ''' <summary>
    ''' Message is the file. The answer's Message is its text, or "ERROR: " and the reason.
    ''' </summary>
    Private Sub ProcessReadTextFile(ByVal obj As Object)
        Dim vAnswer As New CRSimpleMessage("")

        If ExpectSimpleMessage(obj, "ProcessReadTextFile") = False Then Exit Sub

        Try
            vAnswer.Message = File.ReadAllText(CType(obj, CRSimpleMessage).Message)
        Catch obException As System.Exception
            vAnswer.Message = "ERROR: " & obException.Message
        End Try
        SendDesignerAnswer("PROCESSREADTEXTFILE", vAnswer)
    End Sub

    ''' <summary>
    ''' Message is the file, UDF1 its new text. The answer's Message is "True", or "False" with the
    ''' reason in UDF1.
    ''' </summary>
    Private Sub ProcessWriteTextFile(ByVal obj As Object)
        Dim vSimpleMessage As CRSimpleMessage
        Dim vAnswer As New CRSimpleMessage("True")

        If ExpectSimpleMessage(obj, "ProcessWriteTextFile") = False Then Exit Sub

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            File.WriteAllText(vSimpleMessage.Message, vSimpleMessage.UDF1)
        Catch obException As System.Exception
            vAnswer.Message = "False"
            vAnswer.UDF1 = obException.Message
        End Try
        SendDesignerAnswer("PROCESSWRITETEXTFILE", vAnswer)
    End Sub

    ''' <summary>
    ''' The time a file was last written, or "" when there is no such file.
    ''' </summary>
    Private Shared Function FileDateStamp(ByVal Filename As String) As String
        If File.Exists(Filename) = False Then Return ""
        Return File.GetLastWriteTime(Filename).ToString()
    End Function

    ''' <summary>
    ''' Message is the job's design file, UDF1 its application domain. The answer's Message is the
    ''' design's last save, UDF1 the last compile (the newer of the job's exe and dll), UDF2 the
    ''' job's status from the domain's status file ("NotCompiled" when it lists no such job).
    ''' </summary>
    Private Sub ProcessGetJobDateStamps(ByVal obj As Object)
        Dim vSimpleMessage As CRSimpleMessage
        Dim vAnswer As CRSimpleMessage
        Dim vDomains As Server_ApplicationDomainFunctions
        Dim vAppDomainPath As String = ""
        Dim vJobWorld As CRJobWorld
        Dim vJobStatusFunctions As CRJobStatusFunctions = Nothing

        If ExpectSimpleMessage(obj, "ProcessGetJobDateStamps") = False Then Exit Sub

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            vDomains = New Server_ApplicationDomainFunctions
            vDomains.ReadAppDomainFile()
            For Each vDomain As CRApplicationDomain In vDomains.AppDomains
                If vDomain.m_ApplicationDomainName = vSimpleMessage.UDF1 Then
                    vAppDomainPath = vDomain.m_FilePath
                    Exit For
                End If
            Next
            vJobWorld = New CRJobWorld(vSimpleMessage.Message, vSimpleMessage.UDF1, vAppDomainPath)

            vAnswer = New CRSimpleMessage(FileDateStamp(vSimpleMessage.Message))
            If File.Exists(vJobWorld.JobPathAsDll) AndAlso (File.Exists(vJobWorld.JobPath) = False OrElse File.GetLastWriteTime(vJobWorld.JobPathAsDll) > File.GetLastWriteTime(vJobWorld.JobPath)) Then
                vAnswer.UDF1 = FileDateStamp(vJobWorld.JobPathAsDll)
            Else
                vAnswer.UDF1 = FileDateStamp(vJobWorld.JobPath)
            End If

            vAnswer.UDF2 = "NotCompiled"
            vJobStatusFunctions = New CRJobStatusFunctions(vJobWorld.JobStatusFileName, DesignerCommandTimeout())
            If File.Exists(vJobWorld.JobStatusFileName) AndAlso vJobStatusFunctions.LoadJobStatusList() Then
                For Each vJobStatus As CRJobStatus In vJobStatusFunctions.JobStatusCollection
                    If vJobStatus.JobName = vJobWorld.JobName Then
                        vAnswer.UDF2 = vJobStatus.JobStatus.ToString()
                        Exit For
                    End If
                Next
            End If

            SendDesignerAnswer("PROCESSGETJOBDATESTAMPS", vAnswer)
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, "ProcessGetJobDateStamps", "b. Attempting to read the job's date stamps", "")
        Finally
            If (vJobStatusFunctions IsNot Nothing) Then vJobStatusFunctions.Cleanup()
        End Try
    End Sub

    ''' <summary>
    ''' An open connection for the data source types the designer names: the ODBC family (ODBC,
    ''' PROV, ODPNET, as the designer's statement runner groups them) and OLE DB (OLEDB, EXCEL,
    ''' ACCESS). Other types are not served here.
    ''' </summary>
    Private Shared Function OpenDesignerConnection(ByVal TypeName As String, ByVal ConnectString As String) As IDbConnection
        Dim vConnection As IDbConnection
        Select Case TypeName
            Case "ODBC", "PROV", "ODPNET"
                vConnection = New OdbcConnection(ConnectString)
            Case "OLEDB", "EXCEL", "ACCESS"
                ' Mono has no OLE DB: a connection made there ends the process when it is finalized.
                If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New NotSupportedException("No OLE DB provider for " & TypeName & " on this system")
                vConnection = New OleDbConnection(ConnectString)
            Case Else
                Throw New NotSupportedException("The server runs SQL through ODBC or OLE DB only, not " & TypeName)
        End Select
        vConnection.Open()
        Return vConnection
    End Function

    ''' <summary>
    ''' Message is the connect string, UDF1 the driver family, UDF2 the statement, run as given.
    ''' The answer's Message is "OK" with the rows affected in UDF1, or "ERROR" with the reason in
    ''' UDF1.
    ''' </summary>
    Private Sub ProcessRunNonQuerySQLStatement(ByVal obj As Object)
        Dim vSimpleMessage As CRSimpleMessage
        Dim vAnswer As New CRSimpleMessage("OK")
        Dim vConnection As IDbConnection = Nothing

        If ExpectSimpleMessage(obj, "ProcessRunNonQuerySQLStatement") = False Then Exit Sub

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            vConnection = OpenDesignerConnection(vSimpleMessage.UDF1, vSimpleMessage.Message)
            Using vCommand As IDbCommand = vConnection.CreateCommand()
                vCommand.CommandText = vSimpleMessage.UDF2
                vAnswer.UDF1 = vCommand.ExecuteNonQuery().ToString()
            End Using
        Catch obException As System.Exception
            vAnswer.Message = "ERROR"
            vAnswer.UDF1 = obException.Message
        Finally
            If (vConnection IsNot Nothing) Then vConnection.Dispose()
        End Try
        SendDesignerAnswer("PROCESSRUNNONQUERYSQLSTATEMENT", vAnswer)
    End Sub

    ''' <summary>
    ''' Obj is a GenericDataObject naming the source type, connect string and select, run as given
    ''' (for a text source, its file and column layout). The answer's Message is "OK" with the rows as a DataTable in Obj, or the reason.
    ''' </summary>
    Private Sub ProcessGetDataTable(ByVal obj As Object)
        Dim vDataObject As GenericDataObject
        Dim vAnswer As New CRSimpleMessage("OK")
        Dim vConnection As IDbConnection = Nothing
        Dim vTable As New DataTable

        If (TypeOf obj Is CRSimpleMessage) = False OrElse (TypeOf CType(obj, CRSimpleMessage).Obj Is GenericDataObject) = False Then
            CRServer_SendError("Expecting CRSimpleMessage holding a GenericDataObject", 0, "ProcessGetDataTable", "a. Checking for valid CRSimpleMessage in ProcessGetDataTable", "")
            Exit Sub
        End If

        Try
            vDataObject = CType(CType(obj, CRSimpleMessage).Obj, GenericDataObject)
            If vDataObject.TypeName = "Text" Then
                vAnswer.Obj = New XDoc.AldaZo.TextHelperFunctions().GetDataTable(CType(vDataObject.Fs, CRFs.CRStructure.CRFileStructure), vDataObject.TextEncoding, vDataObject.FilePath, vDataObject.FileTimeout, False, vDataObject)
                SendDesignerAnswer("PROCESSDBDATATABLE", vAnswer)
                Exit Sub
            End If
            vConnection = OpenDesignerConnection(vDataObject.TypeName, vDataObject.ConnectString)
            Using vCommand As IDbCommand = vConnection.CreateCommand()
                vCommand.CommandText = vDataObject.SQL
                Using vReader As IDataReader = vCommand.ExecuteReader()
                    vTable.Load(vReader)
                End Using
            End Using
            vAnswer.Obj = vTable
        Catch obException As System.Exception
            vAnswer.Message = obException.Message
        Finally
            If (vConnection IsNot Nothing) Then vConnection.Dispose()
        End Try
        SendDesignerAnswer("PROCESSDBDATATABLE", vAnswer)
    End Sub

End Class
