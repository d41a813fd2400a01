Imports System
Imports System.IO
Imports System.Xml
Imports System.Collections
Imports System.Reflection
Imports System.Data.SqlTypes
Imports PelreTo.PririRia
Imports CRFilePackager.Compression
Imports XDoc.AldaZo
Imports XDoc.CRLogic
Imports CRKernel.CRServerObjects.CRServer
Imports CRServerInit.CRConfig

Partial Public Class CRServer
    Inherits PelreTo.PririRia.SmartConnection

#Region "Generic Message Handling Functions"

#Region "Server Data Received and Queue Processing"
    ''' <summary>
    ''' Raised by the connection base class for each object a client sends. Only CRProcessCommand
    ''' objects are acted on, and any other type is dropped without a reply. The command string
    ''' picks one handler, and the command's payload is passed on unchanged, so each handler must
    ''' check or cast that payload itself.
    ''' </summary>
    Private Sub CRServer_DataReceived(ByVal data As Object) Handles MyBase.DataReceived
        ' A new command came in from the client.
        Try
            ' Is this a control command.
            If TypeOf (data) Is CRProcessCommand Then
                ' The TypeOf test just above guarantees this cast succeeds, so no further check is
                ' needed before reading Command.
                Dim rpC As CRProcessCommand = CType(data, CRProcessCommand)

                ' Each name must match a case label exactly. A name that matches no label falls
                ' through to the Case Else error reply rather than being ignored.
                Select Case rpC.Command

                    ' Was this a process message?
                    Case "RECEIVED", "MESSAGE"
                        ' Both names send the payload to ProcessMessage, which casts it to
                        ' CRSimpleMessage. Any other payload type throws there, and the catch at
                        ' the bottom of this method reports it.
                        ProcessMessage(rpC.ObjectToProcess)

                    ' Was this send a request with the clientinfo object associated?
                    Case "PROCESSCLIENTINFO"
                        ' ProcessClientInfo replaces the stored client information each time it
                        ' runs. The value kept is whichever PROCESSCLIENTINFO command arrived
                        ' last.
                        ProcessClientInfo(rpC.ObjectToProcess)

                    Case "SENDDIRECTORYINFO"
                        ' Its reply goes back as a PROCESSDIRECTORYINFO command, so a client sends
                        ' SENDDIRECTORYINFO and then waits for that reply.
                        ProcessSendDirectoryInfo(rpC.ObjectToProcess)

                    Case "SENDSAMPLETEXTFILE"
                        ProcessSendSampleTextFile(rpC.ObjectToProcess)

                        ' Did we send an application domain related request to the server?
                    Case "ADMIN_REQUESTAPPDOMAINLIST"
                        ' The ADMIN_ prefix groups administrative requests, but this dispatcher
                        ' does not check who sent them. Any gate has to live in the handler or in
                        ' the connection layer.
                        ProcessRequestAppDomainList(rpC.ObjectToProcess)

                    Case "ADMIN_ADDAPPDOMAIN"
                        ProcessAddAppDomain(rpC.ObjectToProcess)

                    Case "ADMIN_DELETEAPPDOMAIN"
                        ProcessDeleteAppDomain(rpC.ObjectToProcess)

                    Case "ADMIN_EDITAPPDOMAIN"
                        ProcessEditAppDomain(rpC.ObjectToProcess)
                    Case "SERVER_DOESFILEEXIST"
                        ProcessDoesFileExist(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTDSNLIST"
                        ProcessRequestDSNList(rpC.ObjectToProcess)

                    Case "ADMIN_REQUESTODBCTABLES"
                        ProcessRequestODBCTables(rpC.ObjectToProcess)

                    ' The ODBC and OLEDB import commands both go to the same handler with only the
                    ' payload. That handler cannot tell which command arrived unless the payload
                    ' says so.
                    Case "ADMIN_IMPORTODBCTABLES"
                        ProcessImportProviderTables(rpC.ObjectToProcess)

                    Case "ADMIN_IMPORTOLEDBTABLES"
                        ProcessImportProviderTables(rpC.ObjectToProcess)

                    Case "ADMIN_IMPORTDBTABLE"
                        ProcessImportDBTable(rpC.ObjectToProcess)

                    Case "ADMIN_GETFSMETADATA"
                        ProcessGetFsMetadata(rpC.ObjectToProcess)

                    Case "ADMIN_SAVEFSMETADATA"
                        ProcessSaveFsMetaData(rpC.ObjectToProcess)

                    Case "ADMIN_DUPLICATEFSMETADATA"
                        ProcessDuplicateFSMetaData(rpC.ObjectToProcess)

                    Case "ADMIN_REQUESTOLEDBLIST"
                        ProcessRequestOLEDBList(rpC.ObjectToProcess)

                    Case "ADMIN_REQUESTOLEDBTABLES"
                        ProcessRequestOLEDBTables(rpC.ObjectToProcess)

                        ' Did we send a user and role related request to the server?
                    Case "ADMIN_REQUESTUSERSANDROLES"
                        ' User and role commands pass the payload straight through. Validating
                        ' names, passwords and role membership is left entirely to each Process
                        ' method.
                        ProcessRequestUsersAndRoles(rpC.ObjectToProcess)
                    Case "ADMIN_ADDUSERS"
                        ProcessAddUser(rpC.ObjectToProcess)
                    Case "ADMIN_ADDUSERSLIKE"
                        ProcessAddUserLike(rpC.ObjectToProcess)
                    Case "ADMIN_CHANGEPASSWORD"
                        ProcessChangePassword(rpC.ObjectToProcess)
                    Case "ADMIN_SETUSERADMINBIT"
                        ProcessSetUserAdminBit(rpC.ObjectToProcess)
                    Case "ADMIN_DELETEUSER"
                        ProcessDeleteUser(rpC.ObjectToProcess)
                    Case "ADMIN_ADDUSERTOROLE"
                        ProcessAddUserToRole(rpC.ObjectToProcess)
                    Case "ADMIN_REMOVEUSERFROMROLE"
                        ProcessRemoveUserFromRole(rpC.ObjectToProcess)

                        ' Did we send a job/schedule related request to the server?
                    Case "ADMIN_REQUESTJOBSTATUSFILE"
                        ' Job and schedule commands follow the same pattern. Each handler receives
                        ' only the payload and sends its own reply, or its own error, back to the
                        ' client.
                        ProcessJobStatusFile(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTJOBSTATISTICSFILE"
                        ProcessJobStatisticsFile(rpC.ObjectToProcess)
                    Case "ADMIN_STARTPROCESS"
                        ProcessStartProcess(rpC.ObjectToProcess)
                    Case "ADMIN_STOPPROCESS"
                        ProcessStopProcess(rpC.ObjectToProcess)
                    Case "ADMIN_RESETPROCESS"
                        ProcessResetProcess(rpC.ObjectToProcess)
                    Case "ADMIN_FORCERESETPROCESS"
                        ProcessForceResetProcess(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTJOBLOG"
                        ProcessRequestLog(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTSCHEDULE"
                        ProcessRequestSchedule(rpC.ObjectToProcess)
                    Case "ADMIN_CLEARJOBLOG"
                        ProcessClearLog(rpC.ObjectToProcess)
                    Case "ADMIN_SAVESCHEDULE"
                        ProcessSaveSchedule(rpC.ObjectToProcess)
                    Case "ADMIN_CLEARSCHEDULE"
                        ProcessClearSchedule(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTCODESTORELIST"
                        ProcessRequestCodeStoreList(rpC.ObjectToProcess)
                    Case "ADMIN_ADDCODESTOREITEM"
                        ProcessAddCodeStoreItem(rpC.ObjectToProcess)
                    Case "ADMIN_EDITCODESTOREITEM"
                        ProcessEditCodeStoreItem(rpC.ObjectToProcess)
                    Case "ADMIN_DELETECODESTOREITEM"
                        ProcessDeleteCodeStoreItem(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTJOBPARAMETERS"
                        ProcessRequestJobParameters(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTALLPARAMETERS"
                        ProcessRequestAllParameters(rpC.ObjectToProcess)
                    Case "ADMIN_SAVEJOBPARAMETERS"
                        ProcessSaveJobParameters(rpC.ObjectToProcess)
                    Case "ADMIN_SETJOBPARAMETER"
                        ProcessSetJobParameter(rpC.ObjectToProcess)
                    Case "ADMIN_CLEARPARAMETERS"
                        ProcessClearParameters(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTJOBVALIDATIONINFO"
                        ProcessRequestJobValidationInfo(rpC.ObjectToProcess)
                    Case "ADMIN_DELETEJOB"
                        ProcessDeleteJob(rpC.ObjectToProcess)
                    Case "ADMIN_MOVEJOB"
                        ProcessMoveJob(rpC.ObjectToProcess)

                        ' Did we send an assembly/metadata request to the server?
                    Case "ADMIN_REFLECTASSEMBLY"
                        ' Assembly, import, component and evaluation-code requests are dispatched
                        ' the same way. Compiling and evaluating code happens inside the named
                        ' handlers, not here.
                        ProcessReflectAssembly(rpC.ObjectToProcess)
                    Case "ADMIN_REFLECTMULTIASSEMBLIES"
                        ProcessReflectMultiAssemblies(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTASSEMBLIES"
                        ProcessRequestAssemblies(rpC.ObjectToProcess)
                    Case "ADMIN_SAVEASSEMBLIES"
                        ProcessSaveAssemblies(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTIMPORTS"
                        ProcessRequestImports(rpC.ObjectToProcess)
                    Case "ADMIN_SAVEIMPORTS"
                        ProcessSaveImports(rpC.ObjectToProcess)
                    Case "ADMIN_GETCOMPONENTS"
                        ProcessGetComponents(rpC.ObjectToProcess)
                    Case "ADMIN_GETUNIQUEID"
                        ProcessGetUniqueID(rpC.ObjectToProcess)
                    Case "ADMIN_COMPILEEVALCODE"
                        ProcessCompileEvalCode(rpC.ObjectToProcess)
                    Case "ADMIN_EVALUATEEVALCODE"
                        ProcessEvaluateEvalCode(rpC.ObjectToProcess)
                    Case "ADMIN_GETSERVERINFO"
                        ProcessGetServerInfo(rpC.ObjectToProcess)

                        ' Did we send an xml related command to the server?
                    Case "ADMIN_REQUESTREFLECTIONXML"
                        ProcessRequestReflectionXml(rpC.ObjectToProcess)

                        ' Did we send a cache related command to the server?
                    Case "ADMIN_PROCESSCACHEJOB"
                        ' Cache job processing is a single command whose payload is forwarded
                        ' untouched.
                        ProcessCacheJob(rpC.ObjectToProcess)

                        ' Did we send an EDI related command to the server?
                    Case "ADMIN_REQUESTEDISCHEMAS"
                        ' Five EDI schema commands go to five separate handlers.
                        ' ADMIN_EDISCHEMACREATELOCALCOPY calls ProcessSaveLocalEDISchema, while
                        ' ADMIN_SAVELOCALEDISCHEMA calls ProcessSaveClientEDISchema, so the
                        ' handler names do not follow the command names.
                        ProcessRequestEDISchemas(rpC.ObjectToProcess)
                    Case "ADMIN_EDISCHEMACREATELOCALCOPY"
                        ProcessSaveLocalEDISchema(rpC.ObjectToProcess)
                    Case "ADMIN_SENDEDISCHEMA"
                        ProcessSendEDISchema(rpC.ObjectToProcess)
                    Case "ADMIN_SAVELOCALEDISCHEMA"
                        ProcessSaveClientEDISchema(rpC.ObjectToProcess)
                    Case "ADMIN_SAVEREPOSITORYEDISCHEMA"
                        ProcessSaveRepositoryEDISchema(rpC.ObjectToProcess)

                        ' Did we need to run a stored procedure/create table statement?
                    Case "ADMIN_RUNCREATETABLESTMT"
                        ' SQL-running commands hand the payload to handlers that execute against a
                        ' database. Any statement text arrives inside that payload.
                        ProcessRunCreateTable(rpC.ObjectToProcess)
                    Case "ADMIN_RUNNONQUERYSQLSTATEMENT"
                        ProcessRunNonQuerySQLStatement(rpC.ObjectToProcess)
                    Case "DB_GETDATATABLE"
                        ProcessGetDataTable(rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTDB2PROCEDURES"
                        ' The procedure handlers are shared across database kinds and receive the
                        ' kind as a fixed string key. Listing and parameter requests exist for
                        ' DB2, OLEDB and TERADATA. Procedure code requests exist for DB2, TERADATA
                        ' and NETEZZA, and creation requests for DB2, OLEDB and TERADATA.
                        ProcessRequestProcedures("DB2", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTOLEDBPROCEDURES"
                        ProcessRequestProcedures("OLEDB", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTTERADATAPROCEDURES"
                        ProcessRequestProcedures("TERADATA", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTDB2PROCEDUREPARAMS"
                        ProcessRequestProcedureParams("DB2", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTOLEDBPROCEDUREPARAMS"
                        ProcessRequestProcedureParams("OLEDB", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTTERADATAPROCEDUREPARAMS"
                        ProcessRequestProcedureParams("TERADATA", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTDB2PROCEDURECODE"
                        ProcessRequestProcedureCode("DB2", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTTERADATAPROCEDURECODE"
                        ProcessRequestProcedureCode("TERADATA", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTNETEZZAPROCEDURECODE"
                        ProcessRequestProcedureCode("NETEZZA", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTCREATEDB2PROCEDURE"
                        ProcessCreateProcedure("DB2", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTCREATEOLEDBPROCEDURE"
                        ProcessCreateProcedure("OLEDB", rpC.ObjectToProcess)
                    Case "ADMIN_REQUESTCREATETERADATAPROCEDURE"
                        ProcessCreateProcedure("TERADATA", rpC.ObjectToProcess)

                        ' Did we send a file system request to the server?
                    Case "FILEIO_GETJOBSTREENODES"
                        ' File system commands cover directories, files, designs, compiled jobs,
                        ' packages and text files. Each is forwarded with its payload and nothing
                        ' else.
                        ProcessGetJobsTreeNodes(rpC.ObjectToProcess)
                    Case "FILEIO_CREATEDIRECTORY"
                        ProcessDirectory(rpC.ObjectToProcess)
                    Case "FILEIO_REMOVEDIRECTORY"
                        ProcessRemoveDirectory(rpC.ObjectToProcess)
                    Case "FILEIO_DELETECACHEDIRECTORY"
                        ProcessDeleteCacheDirectory(rpC.ObjectToProcess)
                    Case "FILEIO_REMOVEFILE"
                        ProcessRemoveFile(rpC.ObjectToProcess)
                    Case "FILEIO_PROCESSSAVEDESIGN"
                        ProcessSaveDesign(rpC.ObjectToProcess)
                    Case "FILEIO_PROCESSOPENDESIGN"
                        ProcessOpenDesign(rpC.ObjectToProcess)
                    Case "FILEIO_UPLOADCOMPILEDJOB"
                        ProcessUploadCompiledJob(rpC.ObjectToProcess)
                    Case "FILEIO_COMPILEJOBS"
                        ProcessCompileJobs(rpC.ObjectToProcess)
                    Case "FILEIO_UPLOADCOMPILEDCACHEJOB"
                        ProcessUploadCompiledCacheJob(rpC.ObjectToProcess)
                    Case "FILEIO_DOWNLOADCOMPONENT"
                        ProcessDownloadComponent(rpC.ObjectToProcess)
                    Case "FILEIO_UPLOADASSEMBLY"
                        ProcessUploadAssembly(rpC.ObjectToProcess)
                    Case "FILEIO_PACKAGEJOB"
                        ProcessPackageJob(rpC.ObjectToProcess)
                    Case "FILEIO_UNPACKAGEJOB"
                        ProcessUnPackageJob(rpC.ObjectToProcess)
                    Case "FILEIO_READTEXTFILE"
                        ProcessReadTextFile(rpC.ObjectToProcess)
                    Case "FILEIO_WRITETEXTFILE"
                        ProcessWriteTextFile(rpC.ObjectToProcess)
                    Case "FILEIO_GETJOBDATESTAMPS"
                        ProcessGetJobDateStamps(rpC.ObjectToProcess)

                        ' Is this an 'unknown' command?
                    Case Else
                        ' The reply carries the unrecognised command name twice: once in the
                        ' message text and once as the final detail argument. Zero is passed as
                        ' the numeric argument, the same value every error call in this file uses.
                        CRServer_SendError("Invalid Command - " & rpC.Command, 0, "ProcessServerRequests", "Processing command sent from clients - no such command", rpC.Command)

                End Select
            End If

            ' Catch any error.
        Catch ex As Exception
            ' Any exception from the cast or from a handler that does not catch its own errors
            ' ends up here. That includes a wrong payload type in ProcessClientInfo or
            ' ProcessMessage.
            Try
                ' Sending the error can itself fail, for example when the connection is gone, and
                ' that second exception is discarded. This keeps an exception from escaping the
                ' event handler back into the base class that raised DataReceived.
                CRServer_SendError(FormatEx(ex), 0, "DataReceived", "d. Attempting to Receive Server Data", "")
            Catch IgnoreEx As Exception
            End Try
        End Try
    End Sub
#End Region

#Region "General Setup and Lifetime Functions"
    ''' <summary>
    ''' Loads the assembly list from CRAssemblies.xml in the application base directory and removes
    ''' any entry whose name equals Microsoft.Data.Odbc. The file is rewritten only when such an
    ''' entry was found.
    ''' </summary>
    Private Sub CleanupOldODBCReferences()
        ' This function may be deprecated in future releases.
        ' This function has to do with the migration from 3.2 to 3.5
        ' versioning.  In 3.2 versions, the Microsoft ODBC Data Provider
        ' was incorrectly registered for use in the ODBC Assemblies.  
        ' This function ensures that when upgraded, the old references to
        ' the incorrect reference to the .NET ODBC Assemblies are completely removed.

        Dim MyAssemblyFunctions As LanraTor.LanraTor.CRAssemblyFunctions = Nothing
        ' Every exception in the body is swallowed by the empty Catch. That includes a missing or
        ' unreadable CRAssemblies.xml and the Substring call on an empty base directory, so this
        ' routine never reports a failure to its caller.
        Try
            ' Get the current path.
            Dim CurrentAppPath As String = System.AppDomain.CurrentDomain.BaseDirectory

            ' Minor path reformatting.
            If CurrentAppPath.Substring(CurrentAppPath.Length - 1, 1) <> "\" Then CurrentAppPath &= "\"

            ' The path is built from the normalised directory. A base directory of C:\App becomes
            ' C:\App\, giving C:\App\CRAssemblies.xml. The trailing backslash added above is what
            ' stops this from becoming C:\AppCRAssemblies.xml.
            MyAssemblyFunctions = New LanraTor.LanraTor.CRAssemblyFunctions(CurrentAppPath & "CRAssemblies.xml", 10)

            ' Load the assemblies.
            MyAssemblyFunctions.LoadAssemblies()

            ' Default the flag to not needing a write.
            Dim bNeedToRemove As Boolean = False

            ' Search for the offending assembly.
            If Not MyAssemblyFunctions Is Nothing AndAlso Not MyAssemblyFunctions.AssemblyCollection Is Nothing Then
                Dim CurrentAssembly As LanraTor.LanraTor.CRAssembly
                ' The loop only sets a flag and stops at the first matching name. The removal
                ' happens after the loop, because changing the collection while For Each is
                ' walking it would break the enumeration.
                For Each CurrentAssembly In MyAssemblyFunctions.AssemblyCollection
                    ' The comparison is an exact string equality on AssemblyName. A name that
                    ' differs in case or carries version text is not matched.
                    If CurrentAssembly.AssemblyName = "Microsoft.Data.Odbc" Then
                        bNeedToRemove = True
                        Exit For
                    End If
                Next

                ' Remove if necessary.
                If bNeedToRemove = True Then
                    ' Remove the reference.
                    MyAssemblyFunctions.AssemblyCollection.Remove("Microsoft.Data.Odbc")

                    ' Write out the reference file.
                    MyAssemblyFunctions.WriteAssemblyFile()
                End If
            End If

            ' Catch and ignore any errors.
        Catch ex As Exception
        Finally
            ' Cleanup runs whether loading, removing or writing succeeded or threw, so the
            ' assembly helper is always released.
            If Not MyAssemblyFunctions Is Nothing Then
                MyAssemblyFunctions.Cleanup()
                MyAssemblyFunctions = Nothing
            End If
        End Try
    End Sub

#End Region

#End Region

#Region "Client Information Handling Function"
    ''' <summary>
    ''' Overwrites the class-level m_ClientInfo with the payload. A payload that is not a
    ''' SoltaRixInfo makes CType throw, and the DataReceived catch reports that failure instead of
    ''' this method.
    ''' </summary>
    Private Sub ProcessClientInfo(ByVal obj As Object)
        ' Store the client information.
        m_ClientInfo = CType(obj, SoltaRixInfo)
    End Sub
#End Region

#Region "Process Server Based Functions"
    ''' <summary>
    ''' Replies with a PROCESSDIRECTORYINFO command whose payload is a CRServerDirectoryInfo built
    ''' from the path in a CRSimpleMessage. Failures are reported to the client as an error rather
    ''' than rethrown.
    ''' </summary>
    Private Sub ProcessSendDirectoryInfo(ByVal obj As Object)
        ' Declared outside the Try so the Catch can include the requested path in the error
        ' details. If no path was received, the string is Nothing, and the VB & operator treats it
        ' as empty text, so the detail reads "VarPathSent: ".
        Dim VarPathSent As String = Nothing
        Try

            ' When the payload is not a CRSimpleMessage, msg stays Nothing and the path stays
            ' Nothing. A directory info object is still built and sent, with Nothing as its path.
            Dim msg As CRSimpleMessage = Nothing
            ' Check whether we got a simple message.
            If TypeOf (obj) Is CRSimpleMessage Then msg = CType(obj, CRSimpleMessage)

            ' If we got it, lets grab the message - which is the path.
            If Not msg Is Nothing Then VarPathSent = msg.Message

            ' Build the directory information for the path.
            Dim pC As New PelreTo.PririRia.CRProcessCommand("PROCESSDIRECTORYINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.InvokeMethod)
            ' The directory details are gathered by the CRServerDirectoryInfo constructor from the
            ' path. Any exception it throws lands in this method's Catch.
            Dim sdi As New PelreTo.PririRia.CRServerDirectoryInfo(VarPathSent)

            ' add the server directory information object to the list, then send it to the client for processing. 
            pC.ObjectToProcess = sdi
            ' The reply is sent over this same connection with the InvokeMethod state. The client
            ' dispatches it by the PROCESSDIRECTORYINFO name.
            Send(pC)
        Catch ex As Exception
            Dim strError As String = FormatEx(ex)
            CRServer_SendError(strError, 0, "ProcessSendDirectoryInfo", "Creation and return of Directory Info Structure", "VarPathSent: " & VarPathSent)

        End Try
    End Sub

    ''' <summary>
    ''' Reads a limited number of records from a text file using the requested encoding and returns
    ''' them to the client as a string array inside a PROCESSSAMPLETEXTFILE command.
    ''' </summary>
    Private Sub ProcessSendSampleTextFile(ByVal obj As Object)
        ' The type is checked before any cast. A wrong payload produces an explicit error reply
        ' here instead of an InvalidCastException reaching the DataReceived catch.
        If Not TypeOf (obj) Is CRSampleTextFile Then
            CRServer_SendError("Expecting CRSampleTextFile Struct", 0, "ProcessSendSampleTextFile", "Converting Serialized Packet to CRSampleTextFile", "")
        Else
            Dim ObjCRSampleTextFile As CRSampleTextFile = CType(obj, CRSampleTextFile)
            Dim LoadString() As String
            ' Created outside the Try, so an exception from this constructor is not caught here
            ' and is reported by DataReceived instead.
            Dim thTextHelperFunctions As New TextHelperFunctions


            Try
                ' The file name, encoding and record count all come from the client's
                ' CRSampleTextFile unchanged. What happens when the count exceeds the lines in the
                ' file is decided inside GetSampleData.
                LoadString = thTextHelperFunctions.GetSampleData(ObjCRSampleTextFile.sFileName, ObjCRSampleTextFile.eEncoding, ObjCRSampleTextFile.lNumRecords)

                Dim pC As New PelreTo.PririRia.CRProcessCommand("PROCESSSAMPLETEXTFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.InvokeMethod)

                ' add the sample data to the command, then send it to the client for processing. 
                pC.ObjectToProcess = (LoadString)
                ' The string array itself is the payload. The client receives one element per
                ' sample record returned by GetSampleData.
                Send(pC)
            Catch ex As Exception
                ' The file name is added to the error details so the client can see which file
                ' failed to read or decode.
                CRServer_SendError(FormatEx(ex), 0, "ProcessSendSampleTextFile", "Return of Sample data from Text File", "VarPathFileSent: " & ObjCRSampleTextFile.sFileName)
            Finally
                ' Only the local reference is released. No disposal call is made on the helper.
                thTextHelperFunctions = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Casts the payload of RECEIVED and MESSAGE commands to CRSimpleMessage. A payload of any
    ''' other type throws, and DataReceived reports the exception to the client.
    ''' </summary>
    Private Sub ProcessMessage(ByVal obj As Object)
        Dim ObjMessage As CRSimpleMessage = CType(obj, CRSimpleMessage)
    End Sub
#End Region

End Class
