Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceProcess
Imports System.Security.Principal

Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports DralaVio.LanraTor
Imports CRFs.CRStructure
Imports CRFilePackager.CRPackager
Imports CRScheduler.CRServerObjects
Imports EvmeLio.EvmeLioFunctions
Imports CRText.CRTextKernel
Imports CROLEDB.CROLEDB
Imports CRODBC.CRODBC
Imports CRServerInit.CR

Partial Public Class CRServer
   Inherits SmartConnection
   Implements IServer
   Implements IServerFactory

   ''' <summary>
   ''' Role store used by the add and delete handlers to create and remove the per-domain roles. It
   ''' is not assigned in these methods, so it must be set before either handler runs.
   ''' </summary>
   Private UserRoleFunctions As DranoZoFunctions

   ''' <summary>
   ''' Reloads the application domain file and sends the full domain list back. The add, delete and
   ''' edit handlers reply with the same ADMIN_PROCESSAPPDOMAINLIST command, so the client refreshes
   ''' its list in one place whichever operation ran.
   ''' </summary>
   Private Sub ProcessRequestAppDomainList(ByVal obj As Object)
      Dim AdminFunctions As Server_ApplicationDomainFunctions
      Try
         AdminFunctions = New Server_ApplicationDomainFunctions
         ' The list is only filled after this read; sending AppDomains before it would send
         ' whatever the new helper holds by default.
         AdminFunctions.ReadAppDomainFile()

         Dim ToSend As New CRProcessCommand("ADMIN_PROCESSAPPDOMAINLIST", CRProcessCommand.CRCommandState.Complete)
         ToSend.ObjectToProcess = AdminFunctions.AppDomains
         Me.Send(ToSend)

      Catch ex As Exception
         ' Failures are reported to the client as a PROCESSSERVERERROR command instead of being
         ' thrown, so the caller always gets some reply.
         CRServer_SendError(FormatEx(ex), 0, "ProcessRequestAppDomainList", "Return of AppDomains Array")
      Finally
         AdminFunctions = Nothing
      End Try

   End Sub

   ''' <summary>
   ''' Creates an application domain from the received CRApplicationDomain, sets up its three roles
   ''' and their members, sends the refreshed domain list, and then signals the scheduler service.
   ''' </summary>
   Private Sub ProcessAddAppDomain(ByVal obj As Object)
      Dim AdminFunctions As Server_ApplicationDomainFunctions
      Dim AppDomain As CRApplicationDomain
      Dim VarAppDomainName As String
      Dim VarAppDomainPath As String
      Dim VarUserWhoCreated As String

      Dim Result As Boolean = False

      ' Any other payload type is rejected with an error reply, and nothing is created.
      If TypeOf obj Is CRApplicationDomain = False Then
         CRServer_SendError("Expecting CRApplicationDomain Struct", 0, "ProcessAddAppDomain", "Converting Serialized Packet to CRApplicationDomain")
      Else
         Try
            AdminFunctions = New Server_ApplicationDomainFunctions

            AppDomain = CType(obj, CRApplicationDomain)
            VarAppDomainName = AppDomain.m_ApplicationDomainName
            VarAppDomainPath = AppDomain.m_FilePath
            VarUserWhoCreated = AppDomain.m_UserWhoCreated

            ' The domain entry is written first, so the roles below are added for a domain that
            ' already exists in the file.
            AdminFunctions.CreateNew(VarAppDomainName, VarUserWhoCreated, VarAppDomainPath)

            ' Each domain gets its own Administer, Design and JobControl roles, keyed by the
            ' domain name. The Boolean results are overwritten and do not stop the sequence.
            Result = UserRoleFunctions.AddRole("Administer", VarAppDomainName)
            Result = UserRoleFunctions.AddRole("Design", VarAppDomainName)
            Result = UserRoleFunctions.AddRole("JobControl", VarAppDomainName)

            ' The "administrator" account is put in all three roles of every new domain.
            Result = UserRoleFunctions.AddUserToRole("administrator", "Administer", VarAppDomainName)
            Result = UserRoleFunctions.AddUserToRole("administrator", "Design", VarAppDomainName)
            Result = UserRoleFunctions.AddUserToRole("administrator", "JobControl", VarAppDomainName)

            ' The creator is added only when it is not the administrator account. The comparison
            ' ignores case, so "Administrator" or "ADMINISTRATOR" is not added a second time.
            If VarUserWhoCreated.ToUpper <> "ADMINISTRATOR" Then
               Result = UserRoleFunctions.AddUserToRole(VarUserWhoCreated, "Administer", VarAppDomainName)
               Result = UserRoleFunctions.AddUserToRole(VarUserWhoCreated, "Design", VarAppDomainName)
               Result = UserRoleFunctions.AddUserToRole(VarUserWhoCreated, "JobControl", VarAppDomainName)
            End If

            ' The file is read again after CreateNew so the reply includes the new domain.
            AdminFunctions.ReadAppDomainFile()

            Dim ToSend As New CRProcessCommand("ADMIN_PROCESSAPPDOMAINLIST", CRProcessCommand.CRCommandState.Complete)
            ToSend.ObjectToProcess = AdminFunctions.AppDomains
            Me.Send(ToSend)
            ' The scheduler is notified only after the reply has gone out. Any failure in
            ' controlling the service is swallowed by the empty Catch, so the client's result
            ' stands.
            Try
               Dim ThisProcess As New System.ServiceProcess.ServiceController("ValtaTec Integration Studio - Scheduler")
               If Not ThisProcess Is Nothing Then
                  Try
                     ' The custom command is sent only when the service reports Running. Add uses
                     ' code 201, edit 202 and delete 203.
                     If ThisProcess.Status = ServiceControllerStatus.Running Then
                        ThisProcess.ExecuteCommand(201)
                     End If
                  Finally
                     ' The controller is closed in Finally, so its handle is released even if
                     ' reading Status or sending the command throws.
                     ThisProcess.Close()
                     ThisProcess = Nothing
                  End Try
               End If
            Catch

            End Try
         Catch ex As Exception
            ' The domain name and path go into OtherInfo. If the failure happened before they were
            ' read, they are empty.
            CRServer_SendError(FormatEx(ex), 0, "ProcessAddAppDomain", "Creates new App Domain and returns updated array", "VarAppDomainName: " & VarAppDomainName & " " & "VarAppDomainPath: " & VarAppDomainPath)
         Finally
            AdminFunctions = Nothing
            AppDomain = Nothing
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Deletes an application domain by name, removes its roles, resets its scheduler file if one
   ''' exists, sends the refreshed list, and signals the scheduler service.
   ''' </summary>
   Private Sub ProcessDeleteAppDomain(ByVal obj As Object)
      Dim AdminFunctions As Server_ApplicationDomainFunctions
      Dim AppDomain As CRApplicationDomain
      Dim VarAppDomain As String
      Dim VarAppDomainPath As String
      Dim VarTimeout As Integer = 600
      Dim CRSchedulerClass As CRSchedulerFunctions
      Dim ci As CRServerInitFile

      ' The scheduler timeout comes from the server init file and is raised to at least 30. For
      ' example, a configured 10 becomes 30. If reading the file fails, it falls back to 600.
      Try
         ci = New CRServerInitFile()
         VarTimeout = ci.ConfigSettings.ServerTimeout
         ci.Cleanup()
         ci = Nothing
         If VarTimeout < 30 Then VarTimeout = 30
      Catch
         VarTimeout = 600
      Finally
         ' This Cleanup only runs when the Try failed after the init file object was created; on
         ' success ci is already Nothing.
         If Not ci Is Nothing Then
            ci.Cleanup()
            ci = Nothing
         End If
      End Try

      Dim FoundPath As Boolean = False
      Dim SchedPath As String

      If TypeOf obj Is String = False Then
         CRServer_SendError("Expecting String of Application Domain Name", 0, "ProcessDeleteAppDomain", "Converting Serialized Packet to String")
      Else
         Try
            VarAppDomain = CType(obj, String)
            AdminFunctions = New Server_ApplicationDomainFunctions
            AdminFunctions.ReadAppDomainFile()
            FoundPath = False

            ' The scheduler file path has to be found before DeleteApplicationDomain, because
            ' afterwards the domain is no longer in the list. The match ignores case, and if
            ' several entries match, the last one wins.
            If Not AdminFunctions.AppDomains Is Nothing Then
               For Each AppDomain In AdminFunctions.AppDomains
                  If AppDomain.m_ApplicationDomainName.ToUpper = VarAppDomain.ToUpper Then
                     ' Path and name are joined with no separator added, so m_FilePath must end in
                     ' a backslash. For example, "D:\Domains\" with "Sales" gives
                     ' "D:\Domains\Sales\CRScheduler.xml".
                     SchedPath = (AppDomain.m_FilePath & AppDomain.m_ApplicationDomainName & "\CRScheduler.xml")
                     FoundPath = True
                  End If
               Next
            End If

            AdminFunctions.DeleteApplicationDomain(VarAppDomain)
            ' The list is reloaded after the delete so the reply no longer contains the removed
            ' domain.
            AdminFunctions.ReadAppDomainFile()

            ' All three per-domain roles created by ProcessAddAppDomain are removed, including
            ' their user memberships.
            UserRoleFunctions.DeleteAllTracesOfRole("Administer", VarAppDomain)
            UserRoleFunctions.DeleteAllTracesOfRole("Design", VarAppDomain)
            UserRoleFunctions.DeleteAllTracesOfRole("JobControl", VarAppDomain)

            ' An existing scheduler file is deleted and replaced by an empty one built with the
            ' timeout read above. If this fails, the failure is ignored and the delete still
            ' completes.
            If FoundPath Then
               If File.Exists(SchedPath) Then
                  Try
                     File.Delete(SchedPath)
                     CRSchedulerClass = New CRSchedulerFunctions(SchedPath, VarTimeout)
                     CRSchedulerClass.CreateNew()
                  Catch
                  End Try
               End If
            End If

            Dim ToSend As New CRProcessCommand("ADMIN_PROCESSAPPDOMAINLIST", CRProcessCommand.CRCommandState.Complete)
            ToSend.ObjectToProcess = AdminFunctions.AppDomains
            Me.Send(ToSend)
            Try
               Dim ThisProcess As New System.ServiceProcess.ServiceController("ValtaTec Integration Studio - Scheduler")
               If Not ThisProcess Is Nothing Then
                  Try
                     If ThisProcess.Status = ServiceControllerStatus.Running Then
                        ThisProcess.ExecuteCommand(203)
                     End If
                  Finally
                     ThisProcess.Close()
                     ThisProcess = Nothing
                  End Try
               End If
            Catch

            End Try
         Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessDeleteAppDomain", "Deletes an App Domain and returns updated array", "VarAppDomain: " & VarAppDomain)
         Finally
            AdminFunctions = Nothing
            AppDomain = Nothing
            ' The scheduler helper exists only when the file was recreated, so it is checked
            ' before Cleanup.
            If Not CRSchedulerClass Is Nothing Then
               CRSchedulerClass.Cleanup()
               CRSchedulerClass = Nothing
            End If
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Replaces a domain's stored entry by deleting it and creating it again with the name, path and
   ''' creator from the received structure. The domain's roles are not changed.
   ''' </summary>
   Private Sub ProcessEditAppDomain(ByVal obj As Object)
      Dim AdminFunctions As Server_ApplicationDomainFunctions
      Dim OldAppDomain As String
      Dim NewAppDomain As String
      Dim OldAppDomainPath As String

      If TypeOf obj Is CRApplicationDomain = False Then
         CRServer_SendError("Expecting CRApplicationDomain Struct", 0, "ProcessEditAppDomain", "Converting Serialized Packet to CRApplicationDomain")
      Else
         Try
            AdminFunctions = New Server_ApplicationDomainFunctions
            Dim AppDomain As CRApplicationDomain
            AppDomain = CType(obj, CRApplicationDomain)
            OldAppDomain = AppDomain.m_ApplicationDomainName
            OldAppDomainPath = AppDomain.m_FilePath
            Dim UserWhoCreated As String = AppDomain.m_UserWhoCreated
            ' Deleting comes first because CreateNew is then called with the same name. The order
            ' matters if CreateNew refuses a name that is still present.
            AdminFunctions.DeleteApplicationDomain(OldAppDomain)
            AdminFunctions.CreateNew(OldAppDomain, UserWhoCreated, OldAppDomainPath)
            AdminFunctions.ReadAppDomainFile()
            Dim ToSend As New CRProcessCommand("ADMIN_PROCESSAPPDOMAINLIST", CRProcessCommand.CRCommandState.Complete)
            ToSend.ObjectToProcess = AdminFunctions.AppDomains
            Me.Send(ToSend)

            Try
               Dim ThisProcess As New System.ServiceProcess.ServiceController("ValtaTec Integration Studio - Scheduler")
               If Not ThisProcess Is Nothing Then
                  Try
                     If ThisProcess.Status = ServiceControllerStatus.Running Then
                        ThisProcess.ExecuteCommand(202)
                     End If
                  Finally
                     ThisProcess.Close()
                     ThisProcess = Nothing
                  End Try
               End If
            Catch

            End Try
         Catch ex As Exception
            ' On failure between the delete and the create, the domain can be left removed, and
            ' the error reply is then the only notice.
            CRServer_SendError(FormatEx(ex), 0, "ProcessEditAppDomain", "Updates the App Domain Information and returns array", "VarAppDomainName: " & OldAppDomain & " " & "VarAppDomainPath: " & OldAppDomainPath)
         Finally
            AdminFunctions = Nothing
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Replies with the string "YES" or "NO" under SERVER_DOESFILEEXIST. A payload that is not a
   ''' string fails the CType and is reported as an error instead.
   ''' </summary>
   Private Sub ProcessDoesFileExist(ByVal obj As Object)
      Dim VarFilePath As String

      Try
         Dim OutCommand As New CRProcessCommand("SERVER_DOESFILEEXIST", CRProcessCommand.CRCommandState.Complete)

         VarFilePath = CType(obj, String)
         Dim Result As String = "NO"

         ' File.Exists returns False for empty or invalid paths instead of throwing, so those
         ' paths get "NO".
         If Not IO.File.Exists(VarFilePath) Then
            Result = "NO"
         Else
            Result = "YES"
         End If
         OutCommand.ObjectToProcess = Result
         Me.Send(OutCommand)
      Catch ex As Exception
         CRServer_SendError(FormatEx(ex), 0, "ProcessDoesFileExist", "Checks for the existence of a file", "VarFilePath: " & VarFilePath)
      End Try
   End Sub

   ''' <summary>
   ''' When the base connection reports it has closed, this server object closes too.
   ''' </summary>
   Private Sub CRServer_ConnectionClosed() Handles MyBase.ConnectionClosed
      Me.Close()
   End Sub

   ''' <summary>
   ''' Packs the message, code, handler name, attempted action and optional extra details into a
   ''' CRServerError and sends it as a PROCESSSERVERERROR command. Every handler here calls it with
   ''' code 0.
   ''' </summary>
   Private Sub CRServer_SendError(ByVal sErrMsg As String, ByVal sErrCode As Short, ByVal sFromFunction As String, ByVal sAttempting As String, Optional ByVal sOther As String = "")
      Dim Err As New CRServerError
      Dim ToSend As New CRProcessCommand("PROCESSSERVERERROR", CRProcessCommand.CRCommandState.Complete)

      Err.ErrorMessage = sErrMsg
      Err.ErrorCode = sErrCode
      Err.FromServerFunction = sFromFunction
      Err.AttemptingWhat = sAttempting
      Err.OtherInfo = sOther

      ToSend.ObjectToProcess = Err
      Me.Send(ToSend)
   End Sub

   ''' <summary>
   ''' Asks the ODBC helper to build a table of the DSNs it finds and sends it as PROCESSDSNLIST. A
   ''' False result is turned into an error reply built from the helper's own code and message.
   ''' </summary>
   Private Sub ProcessRequestDSNList(ByVal obj As Object)
      Dim ODBCHelper As CRODBCHelper
      Dim table As DataTable
      Dim ToSend As CRProcessCommand

      Try
         ODBCHelper = New CRODBCHelper
         Dim result As Boolean = ODBCHelper.BuildDSNDataTable()
         If result Then
            table = ODBCHelper.DSNDataTable
            ToSend = New CRProcessCommand("PROCESSDSNLIST", CRProcessCommand.CRCommandState.Complete)
            ToSend.ObjectToProcess = table
            Me.Send(ToSend)
         Else
            ' Str puts a leading space before non-negative numbers. Error code 5 with message "x"
            ' therefore reads "( 5)x".
            CRServer_SendError("(" & Str(ODBCHelper.ErrorCode) & ")" & ODBCHelper.ErrorMessage, 0, "ProcessRequestDSNList", "Extracts a list of available ODBC DSNs")
         End If
      Catch ex As Exception
         CRServer_SendError(FormatEx(ex), 0, "ProcessRequestDSNList", "Extracts a list of available ODBC DSNs")
      Finally
         table = Nothing
         ODBCHelper = Nothing
      End Try
   End Sub

   ''' <summary>
   ''' Lists the tables of the ODBC source named by the received connect string and sends them as
   ''' PROCESSODBCTABLES. The a, b and c prefixes in the error text tell apart the wrong-payload,
   ''' helper-failure and exception cases.
   ''' </summary>
   Private Sub ProcessRequestODBCTables(ByVal obj As Object)
      Dim ODBCHelper As CRODBCHelper
      Dim VarConnectString As String
      Dim table As DataTable
      Dim ProcessCommand As CRProcessCommand

      If TypeOf obj Is String = False Then
         CRServer_SendError("Expecting Connect String", 0, "ProcessRequestODBCTables", "a. Obtaining a list of tables from an ODBC Data Source")
      Else
         Try
            VarConnectString = CType(obj, String)
            ODBCHelper = New CRODBCHelper
            ODBCHelper.ConnectString = VarConnectString
            Dim Result As Boolean = ODBCHelper.BuildTablesDataTable()
            If Result Then
               table = ODBCHelper.TablesDataTable
               ProcessCommand = New CRProcessCommand("PROCESSODBCTABLES", CRProcessCommand.CRCommandState.Complete)
               ProcessCommand.ObjectToProcess = table
               Me.Send(ProcessCommand)
            Else
               CRServer_SendError("(" & Str(ODBCHelper.ErrorCode) & ")" & ODBCHelper.ErrorMessage, 0, "ProcessRequestODBCTables", "b. Obtaining a list of tables from an ODBC Data Source", "Connect String: " & VarConnectString)
            End If
         Catch ex As Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestODBCTables", "c. Obtaining a list of tables from an ODBC Data Source", "Connect String: " & VarConnectString)
         Finally
            table = Nothing
            ODBCHelper = Nothing
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Imports column metadata for each table in the received list through the ODBC or OLEDB helper,
   ''' whichever DataType names. Each table's metadata is saved and an UPDATEPROGRESS message is
   ''' sent before each table and once at the end.
   ''' </summary>
   Private Sub ProcessImportProviderTables(ByVal obj As Object)
      Dim i As Integer
      Dim FS As FileStructure
      Dim metaData As Server_FileStructureMetaDataFunctions
      Dim TableMetaData As CRFileStructureMetaData
      Dim TableData As CRImportTableMetaDataList
      Dim Progress As CRUpdateProgress
      Dim ProgressCommand As CRProcessCommand
      Dim PercentDone As Integer
      Dim Flag As Boolean

      'Import Variables
      Dim ODBCHelper As CRODBCHelper
      Dim OLEDBHelper As CROLEDBHelper
      Dim table As DataTable
      Dim row As DataRow
      Dim ConnString As String
      Dim datatype As String

      If TypeOf obj Is CRImportTableMetaDataList = False Then
         CRServer_SendError("Expecting CRImportTableMetaDataList Structure", 0, "ProcessImportTables", "a. Checking for valid structure in ProcessImportTables")
      Else
         Try
            Progress = New CRUpdateProgress
            ProgressCommand = New CRProcessCommand("UPDATEPROGRESS", CRProcessCommand.CRCommandState.Complete)

            TableData = CType(obj, CRImportTableMetaDataList)
            metaData = New Server_FileStructureMetaDataFunctions(TableData.AppDomainName)

            ' Only the helper matching DataType is created. For any other DataType both stay
            ' Nothing, no schema is read, and each table is saved with no columns.
            If TableData.DataType = "ODBC" Then
               ODBCHelper = New CRODBCHelper()
            End If

            If TableData.DataType = "OLEDB" Then
               OLEDBHelper = New CROLEDBHelper
            End If

            For i = 0 To TableData.TableList.Count - 1
               Progress.Message = "Importing: " + TableData.TableList.Item(i)
               Try
                  ' Percent done counts the current table as finished. For example, with 4 tables
                  ' the messages show 25, 50, 75 and 100.
                  PercentDone = CInt(((i + 1) / TableData.TableList.Count) * 100)
               Catch ex As Exception
                  PercentDone = 100
               End Try

               Progress.ProgressPercent = PercentDone

               Progress.StatusType = CRUpdateProgress.StatusTypes.Running
               ProgressCommand.ObjectToProcess = Progress
               Me.Send(ProgressCommand)

               'Do batch stuff here
               TableMetaData = New CRFileStructureMetaData
               TableMetaData.ApplicationDomain = TableData.AppDomainName
               ' The DSN stored with the metadata is the first ";"-separated part of the connect
               ' string. "DSN=Sales;UID=u" gives "Sales", and a first part without "DSN=" is
               ' stored unchanged.
               Dim VarConnString As String = TableData.ConnString
               Dim SepConnString() As String = VarConnString.Split(";")
               If SepConnString(0).Substring(0, 4) = "DSN=" Then
                  TableMetaData.DSN = SepConnString(0).Substring(4)
               Else
                  TableMetaData.DSN = SepConnString(0)
               End If
               Erase SepConnString
               TableMetaData.DataType = TableData.DataType
               ' Table names are split on dots. "Cat.dbo.Orders" gives catalog, schema and name;
               ' "dbo.Orders" gives an empty catalog; "Orders" gives empty catalog and schema.
               Dim ImportTableDetails() As String = (TableData.TableList.Item(i)).Split(".")
               Dim VarCatalog As String
               Dim VarSchema As String
               Dim VarName As String
               If ImportTableDetails.GetUpperBound(0) = 2 Then
                  VarCatalog = ImportTableDetails(0)
                  VarSchema = ImportTableDetails(1)
                  VarName = ImportTableDetails(2)
               End If
               If ImportTableDetails.GetUpperBound(0) = 1 Then
                  VarCatalog = ""
                  VarSchema = ImportTableDetails(0)
                  VarName = ImportTableDetails(1)
               End If
               If ImportTableDetails.GetUpperBound(0) = 0 Then
                  VarCatalog = ""
                  VarSchema = ""
                  VarName = ImportTableDetails(0)
               End If
               TableMetaData.Catalog = VarCatalog
               TableMetaData.Schema = VarSchema
               TableMetaData.Tablename = VarName
               ' Every imported table is stamped with the current time, the metadata store's
               ' version and "Administrator" as its creator, whoever made the request.
               TableMetaData.CreatedOn = CStr(Now)
               TableMetaData.CurrentVersion = metaData.Version
               TableMetaData.UserWhoCreated = "Administrator"
               TableMetaData.Name = CType(TableData.TableList.Item(i), String)
               ImportTableDetails = Nothing

               If TableData.DataType = "ODBC" Then
                  table = ODBCHelper.GetTableSchema(TableData.ConnString, CType(TableData.TableList.Item(i), String))
               End If

               If TableData.DataType = "OLEDB" Then
                  table = OLEDBHelper.BuildTableSchema(TableData.ConnString, CType(TableData.TableList.Item(i), String))
               End If

               If Not table Is Nothing Then

                  ' Each schema row becomes one FileStructure column. Null cells fall back to an
                  ' empty name, a zero size or scale, "Undefined" type and not-a-key.
                  For Each row In table.Rows
                     FS = New FileStructure()
                     datatype = CStr(IIf(row.IsNull("DataType"), "Undefined", row("DataType").ToString))
                     ' With full canonical naming, the actual name is prefixed with the table name
                     ' as received, e.g. "dbo.Orders.Id", while the alias stays "Id".
                     If TableData.UseFullCanonicalNaming Then
                        FS.ActualColumnName = CStr(TableData.TableList.Item(i) + "." + IIf(row.IsNull("ColumnName"), "", row("ColumnName")))
                        FS.AliasColumnName = CStr(IIf(row.IsNull("ColumnName"), "", row("ColumnName")))
                     Else
                        FS.ActualColumnName = CStr(IIf(row.IsNull("ColumnName"), "", row("ColumnName")))
                        FS.AliasColumnName = CStr(IIf(row.IsNull("ColumnName"), "", row("ColumnName")))
                     End If
                     ' Strings take their size from ColumnSize and all other types from
                     ' NumericPrecision.
                     If datatype = "System.String" Then
                        FS.ColumnSize = CType(Str(IIf(row.IsNull("ColumnSize"), 0, row("ColumnSize"))), Integer)
                     Else
                        FS.ColumnSize = CType(Str(IIf(row.IsNull("NumericPrecision"), 0, row("NumericPrecision"))), Integer)
                     End If
                     If datatype = "System.String" Or datatype = "System.DateTime" Then
                        FS.ColumnDecs = 0
                     Else
                        ' A scale larger than the size is reset to 0. For example, precision 5
                        ' with scale 8 gives 0 decimals.
                        FS.ColumnDecs = CType(Str(IIf(row.IsNull("NumericScale"), 0, row("NumericScale"))), Integer)
                        If FS.ColumnDecs > FS.ColumnSize Then
                           FS.ColumnDecs = 0
                        End If
                     End If
                     FS.IsKey = CType(IIf(row.IsNull("IsKey"), False, row("IsKey")), Boolean)
                     FS.Datatype = FS.MapDataTypeFromSystem(datatype)
                     ' Integer, SmallInt and BigInt columns are forced to 0 decimals after the
                     ' mapped type is known, whatever scale the schema reported.
                     If FS.Datatype = "Integer" Then
                        FS.ColumnDecs = 0
                     End If
                     If FS.Datatype = "SmallInt" Then
                        FS.ColumnDecs = 0
                     End If
                     If FS.Datatype = "BigInt" Then
                        FS.ColumnDecs = 0
                     End If
                     TableMetaData.AddFileStructure(FS)
                  Next
               End If

               ' A failed save sends an error naming the table and moves on to the next one. When
               ' the list entry is Nothing, the error says "Table: Nothing".
               If Not metaData.SaveFileStructureMetaData(TableMetaData, TableData.SaveToPath) Then
                  If Not TableData Is Nothing Then
                     Flag = False
                     If Not TableData.TableList Is Nothing Then
                        If Not TableData.TableList.Item(i) Is Nothing Then
                           Flag = True
                           CRServer_SendError(metaData.CurrentErrorMsg, 0, "ProcessImportTables", "b. Importing table schemas", CStr("Table: " + TableData.TableList.Item(i)))
                        End If
                     End If
                  End If
                  If Flag = False Then CRServer_SendError(metaData.CurrentErrorMsg, 0, "ProcessImportTables", "b. Importing table schemas", "Table: Nothing")
               End If
               TableMetaData = Nothing
               FS = Nothing
               table = Nothing
            Next
         Catch ex As Exception
            ' An exception stops the remaining tables, but Finally still sends the closing
            ' progress message.
            CRServer_SendError(FormatEx(ex), 0, "ProcessImportTables", "c. Importing table schemas", CStr("Table: " + TableData.TableList.Item(i)))
         Finally
            Progress.Message = "Processing Complete"

            Try
               ' Here i is the number of tables processed before the loop ended. After a full loop
               ' of 4, i is 4 and the result is 100. An exception at the third table gives 2/4, or
               ' 50. An empty list makes 0/0, which CInt cannot convert, so the Catch sets 100.
               PercentDone = CInt((i / TableData.TableList.Count) * 100)
            Catch ex As Exception
               PercentDone = 100
            End Try

            Progress.ProgressPercent = PercentDone
            ' The closing message is always marked Complete, even after an error, so the client's
            ' progress display ends either way.
            Progress.StatusType = CRUpdateProgress.StatusTypes.Complete


            ProgressCommand.ObjectToProcess = Progress
            Me.Send(ProgressCommand)

            metaData = Nothing
            OLEDBHelper = Nothing
            ODBCHelper = Nothing
            ProgressCommand = Nothing
            Progress = Nothing
         End Try
      End If

   End Sub

End Class
