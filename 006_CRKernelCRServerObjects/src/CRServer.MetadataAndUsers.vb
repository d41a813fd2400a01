Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Remoting

Imports CRKernel.CRKernelErrors

Imports PelreTo.PririRia
Imports CRODBC.CRODBC
Imports CROLEDB.CROLEDB
Imports EvmeLio.EvmeLio
Imports CRFs.CRStructure
Imports CRFilePackager.CRFileCryptor
Imports CRFusion.CRFusion
Imports CREvaluator.CREvaluator
Imports LanraTor.LanraTor
Imports DralaVio.LanraTor
Imports CRKernel.CRLogger
Imports CRServerInit.CRServerInit
Imports BradaVex.BradaVex

Partial Public Class CRServer
    Inherits SmartConnection
    Implements IServer, IServerFactory

#Region "   Control Section"

    Private Sub ProcessImportDBTable(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim DTable As DataTable
        Dim DRow As DataRow
        Dim ColumnDataTypeString As String
        Dim Struct As FileStructure
        Dim TableNdx As Integer
        Dim TMData As PelreTo.PririRia.CRImportTableMetaDataList
        Dim ODBCHelper As CRODBC.CRODBC.CRODBCHelper
        Dim OLEDBHelper As CROLEDB.CROLEDB.CROLEDBHelper
        Dim tmpFStruct As CRFs.CRStructure.CRFileStructure
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage

        Dim TableName As String

        If Not TypeOf obj Is PelreTo.PririRia.CRImportTableMetaDataList Then
            CRServer_SendError("Expecting CRImportTableMetaDataList Structure", 0, "ProcessImportDBTable", "a. Checking for valid structure in ProcessImportDBTable", "")
            Exit Sub
        End If

        Try

            TMData = obj

            If TMData.DataType = "ODBC" Then
                ODBCHelper = New CRODBC.CRODBC.CRODBCHelper
            End If
            If TMData.DataType = "OLEDB" Then
                OLEDBHelper = New CROLEDB.CROLEDB.CROLEDBHelper
            End If

            If Not TMData.TableList Is Nothing Then
                If TMData.TableList.Count > 0 Then
                    TableName = CStr(TMData.TableList(0))
                End If
            Else
                CRServer_SendError("Expecting a table name in the table name list, Table list is Nothing", 0, "ProcessImportDBTable", "b. Checking for table name parameter in ProcessImportDBTable", "")
                Exit Sub
            End If

            If TMData.DataType = "ODBC" Then
                DTable = ODBCHelper.GetTableSchema(TMData.ConnString, CStr(TMData.TableList(TableNdx)))
            End If
            If TMData.DataType = "OLEDB" Then
                DTable = OLEDBHelper.BuildTableSchema(TMData.ConnString, CStr(TMData.TableList(TableNdx)))
            End If
            If Not DTable Is Nothing Then

                'add new table to file structure class:
                tmpFStruct = New CRFs.CRStructure.CRFileStructure

                For Each DRow In DTable.Rows

                    Struct = Nothing
                    Struct = New FileStructure

                    ColumnDataTypeString = IIf(DRow.IsNull("DataType") = True, "Undefined", DRow("DataType").ToString)

                    If TMData.UseFullCanonicalNaming Then
                        Struct.ActualColumnName = TMData.TableList(TableNdx) + "." + IIf(DRow.IsNull("ColumnName") = True, "", DRow("ColumnName"))
                        Struct.AliasColumnName = IIf(DRow.IsNull("ColumnName") = True, "", DRow("ColumnName"))
                    Else
                        Struct.ActualColumnName = IIf(DRow.IsNull("ColumnName") = True, "", DRow("ColumnName"))
                        Struct.AliasColumnName = IIf(DRow.IsNull("ColumnName") = True, "", DRow("ColumnName"))
                    End If

                    If ColumnDataTypeString = "System.String" Then
                        Struct.ColumnSize = Str(IIf(DRow.IsNull("ColumnSize") = True, 0, DRow("ColumnSize")))
                    Else
                        Struct.ColumnSize = Str(IIf(DRow.IsNull("NumericPrecision") = True, 0, DRow("NumericPrecision")))
                    End If

                    If ColumnDataTypeString = "System.String" Or ColumnDataTypeString = "System.DateTime" Then
                        Struct.ColumnDecs = 0
                    Else
                        Struct.ColumnDecs = Str(IIf(DRow.IsNull("NumericScale") = True, 0, DRow("NumericScale")))
                        If Struct.ColumnDecs > Struct.ColumnSize Then
                            Struct.ColumnDecs = 0
                        End If
                    End If

                    Struct.IsKey = IIf(DRow.IsNull("IsKey") = True, False, DRow("IsKey"))
                    Struct.Datatype = Struct.MapDataTypeFromSystem(ColumnDataTypeString)
                    If Struct.Datatype = "Integer" Then
                        Struct.ColumnDecs = 0
                    End If
                    If Struct.Datatype = "SmallInt" Then
                        Struct.ColumnDecs = 0
                    End If
                    If Struct.Datatype = "BigInt" Then
                        Struct.ColumnDecs = 0
                    End If

                    tmpFStruct.Add(Struct)

                Next

            End If

            'now send it back:
            If Not tmpFStruct Is Nothing Then
                Cmd = New CRProcessCommand("PROCESSIMPORTDBTABLE", CRProcessCommand.CRCommandState.ProcessSuccess)
                RetSimpleMessage = New CRSimpleMessage("OK")
                RetSimpleMessage.UDF1 = "Process completed successfully"
                RetSimpleMessage.Obj = tmpFStruct
                Cmd.ObjectToProcess = RetSimpleMessage
                Send(Cmd)
            Else
                CRServer_SendError("Process finished, but the return object is Nothing - unknown error", 0, "ProcessImportDBTable", "c. Checking for valid FileStructure return object", "")
                Exit Sub
            End If

            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessImportDBTable", "d. Importing table schemas", "Table: " & TableName)

            Exit Sub

        Finally

            OLEDBHelper = Nothing
            ODBCHelper = Nothing
            Cmd = Nothing
            tmpFStruct = Nothing
            DRow = Nothing

        End Try

    End Sub

    Private Function DoesTableHaveSpaces(ByVal Str As String) As Boolean

        Dim twrk As String
        Dim I As Integer

        DoesTableHaveSpaces = False

        Try

            twrk = Trim(Str)

            I = 0
            If twrk.Length > 0 Then
                For I = 0 To twrk.Length - 1
                    If twrk.Chars(I) = " " Then
                        DoesTableHaveSpaces = True
                        Exit Function
                    End If
                Next
            Else
                Return False
            End If

        Catch e As Exception

        End Try

    End Function

    Private Sub ProcessGetFsMetadata(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim FSMetaData As LanraTor.LanraTor.Server_FileStructureMetaDataFunctions
        Dim UserName As String
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim FSFilePath As String
        Dim FSFileName As String

        Dim FullPath As String

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with selected items", 0, "ProcessGetFsMetaData", "a. Checking for valid structure in ProcessGetFsMetadata", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            FSFileName = (RetSimpleMessage.Message)
            FSFilePath = (RetSimpleMessage.UDF1)
            FullPath = (RetSimpleMessage.UDF2)
            UserName = (RetSimpleMessage.UDF3)

            If File.Exists(FullPath) = False Then
                CRServer_SendError("File does not exist", 0, "ProcessGetFsMetaData", "b. Checking for existence of MetaData File", "FullPath = " & FullPath)
                RetSimpleMessage = Nothing
                Exit Sub
            End If

            FSMetaData = New LanraTor.LanraTor.Server_FileStructureMetaDataFunctions(UserName)
            If FSMetaData.GetFileStructureMetaData(FSFileName, FSFilePath) Then

                Cmd = New CRProcessCommand("PROCESSMETADATARETURN", CRProcessCommand.CRCommandState.ProcessSuccess)
                FSMetaData.FileStructureMetaData.BuildFsCollection()
                Cmd.ObjectToProcess = FSMetaData.FileStructureMetaData
                Send(Cmd)

            Else

                CRServer_SendError(FSMetaData.CurrentErrorMsg, 0, "ProcessGetFsMetadata", "b. Reading Metadata information", "FullPath: " & FullPath)
                Exit Sub

            End If

            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessGetFsMetaData", "c. Loading MetaData", "FullPath: " & FullPath)

            Exit Sub

        Finally

            FSMetaData = Nothing
            Cmd = Nothing
            RetSimpleMessage = Nothing

        End Try

    End Sub

    Private Sub ProcessSaveFsMetaData(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim FSMetaData As LanraTor.LanraTor.CRFileStructureMetaData
        Dim UserName As String
        Dim BackupPath As String = Nothing
        Dim Saved As Boolean = False
        Dim FSMetaDataStructMeta As LanraTor.LanraTor.Server_FileStructureMetaDataFunctions
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage

        Dim FullPath As String

        If Not TypeOf obj Is LanraTor.LanraTor.CRFileStructureMetaData Then
            CRServer_SendError("Expecting CRFileStructureMetadata Structure", 0, "ProcessSaveFsMetaData", "a. Checking for valid structure in ProcessSaveFsMetadata", "")
            Exit Sub
        End If

        Try

            FSMetaData = obj

            FullPath = FSMetaData.FilePath
            UserName = FSMetaData.ApplicationDomain

            If File.Exists(FullPath) Then
                Try
                    'keep a copy, then delete it if it exists:
                    Dim TmpPath As String = System.IO.Path.GetTempFileName()
                    File.Copy(FullPath, TmpPath, True)
                    BackupPath = TmpPath
                    File.Delete(FullPath)
                Catch e As Exception

                End Try
            End If

            FSMetaDataStructMeta = New LanraTor.LanraTor.Server_FileStructureMetaDataFunctions(UserName)
            If FSMetaDataStructMeta.SaveFileStructureMetaData(FSMetaData, FullPath) Then
                Saved = True
                Cmd = New CRProcessCommand("PROCESSSAVEMETADATASTATUS", CRProcessCommand.CRCommandState.ProcessSuccess)
                RetSimpleMessage = New CRSimpleMessage("TRUE")
                Cmd.ObjectToProcess = RetSimpleMessage
                Send(Cmd)
            Else
                CRServer_SendError(FSMetaDataStructMeta.CurrentErrorMsg, 0, "ProcessSaveFsMetadata", "b. Saving Metadata information", "FullPath: " & FullPath)
                Exit Sub
            End If

            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveFsMetaData", "c. Saving MetaData", "FullPath: " & FullPath)

            Exit Sub

        Finally

            If Not BackupPath Is Nothing Then
                Try
                    If Not Saved Then
                        File.Copy(BackupPath, FullPath, True)
                    End If
                    File.Delete(BackupPath)
                Catch e As Exception

                End Try
            End If

            FSMetaDataStructMeta = Nothing
            Cmd = Nothing
            RetSimpleMessage = Nothing

        End Try

    End Sub

    Private Sub ProcessDuplicateFSMetaData(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim UserName As String
        Dim FSMetaDataStructMeta As LanraTor.LanraTor.Server_FileStructureMetaDataFunctions
        Dim FSFilePath As String
        Dim FSFileName As String
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim NewFSFileName As String

        Dim FullPath As String
        Dim NewPath As String

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with selected MetaData item", 0, "ProcessDuplicateMetaData", "a. Checking for valid structure in ProcessDuplicateMetadata", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            FSFileName = (RetSimpleMessage.Message)
            FSFilePath = (RetSimpleMessage.UDF1)
            FullPath = (RetSimpleMessage.UDF2)
            UserName = (RetSimpleMessage.UDF3)
            NewFSFileName = (RetSimpleMessage.UDF4)

            If File.Exists(FullPath) = False Then
                CRServer_SendError("File does not exist", 0, "ProcessDuplicateFsMetaData", "b. Checking for existence of MetaData File", "FullPath = " & FullPath)
                RetSimpleMessage = Nothing
                Exit Sub
            End If

            NewPath = System.IO.Path.Combine(FSFilePath, NewFSFileName & ".xml")

            If File.Exists(NewPath) Then
                CRServer_SendError("New metadata object file already exists...", 0, "ProcessDuplicateFsMetadata", "b. Duplicating Metadata information", "FullPath: " & NewPath)
                Exit Sub
            End If


            FSMetaDataStructMeta = New LanraTor.LanraTor.Server_FileStructureMetaDataFunctions(UserName)

            If FSMetaDataStructMeta.GetFileStructureMetaData(FSFileName, FSFilePath) Then

                Dim snewFSMetaData As LanraTor.LanraTor.CRFileStructureMetaData

                FSMetaDataStructMeta.FileStructureMetaData.BuildFsCollection()

                snewFSMetaData = New LanraTor.LanraTor.CRFileStructureMetaData
                snewFSMetaData.ApplicationDomain = FSMetaDataStructMeta.FileStructureMetaData.ApplicationDomain
                snewFSMetaData.Catalog = FSMetaDataStructMeta.FileStructureMetaData.Catalog
                snewFSMetaData.CreatedOn = Now()
                snewFSMetaData.CurrentVersion = FSMetaDataStructMeta.FileStructureMetaData.CurrentVersion
                snewFSMetaData.DataType = FSMetaDataStructMeta.FileStructureMetaData.DataType
                snewFSMetaData.DSN = FSMetaDataStructMeta.FileStructureMetaData.DSN
                If FSFilePath.Chars(FSFilePath.Length - 1) <> "\" Then
                    FSFilePath = FSFilePath & "\"
                End If
                snewFSMetaData.FilePath = FSFilePath
                snewFSMetaData.SetFileStructureCollection(FSMetaDataStructMeta.FileStructureMetaData.GetFileStructureCollection())
                snewFSMetaData.Name = NewFSFileName
                snewFSMetaData.Schema = FSMetaDataStructMeta.FileStructureMetaData.Schema
                snewFSMetaData.Tablename = FSMetaDataStructMeta.FileStructureMetaData.Tablename
                snewFSMetaData.UserWhoCreated = FSMetaDataStructMeta.FileStructureMetaData.UserWhoCreated

                If FSMetaDataStructMeta.SaveFileStructureMetaData(snewFSMetaData) Then

                    Cmd = New CRProcessCommand("PROCESSDUPLICATEFSMETADATA", CRProcessCommand.CRCommandState.ProcessSuccess)
                    RetSimpleMessage = Nothing
                    RetSimpleMessage = New CRSimpleMessage("OK")
                    Cmd.ObjectToProcess = RetSimpleMessage
                    Send(Cmd)

                Else
                    CRServer_SendError(FSMetaDataStructMeta.CurrentErrorMsg, 0, "ProcessSaveFsMetadata", "b. Saving New Metadata information", "FullPath: " & FullPath)
                    Exit Sub
                End If

            Else

                CRServer_SendError(FSMetaDataStructMeta.CurrentErrorMsg, 0, "ProcessDuplicateFsMetadata", "b. Reading Original Metadata Information", "FullPath: " & FullPath)
                Exit Sub

            End If


            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessDuplicateFsMetaData", "c. Attempting to duplicate Metadata", "FullPath: " & FullPath & " to New Path: " & NewPath)

            Exit Sub

        Finally

            FSMetaDataStructMeta = Nothing
            Cmd = Nothing
            RetSimpleMessage = Nothing

        End Try

    End Sub

    Private Sub ProcessRequestOLEDBList(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim RetStatus As Boolean
        Dim DTable As DataTable
        Dim OLEDBHelper As CROLEDB.CROLEDB.CROLEDBHelper

        Try

            OLEDBHelper = New CROLEDB.CROLEDB.CROLEDBHelper

            RetStatus = OLEDBHelper.BuildDSNDataTable()

            If RetStatus Then

                DTable = OLEDBHelper.ProviderTable

                Cmd = New CRProcessCommand("PROCESSOLEDBLIST", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = DTable
                Send(Cmd)

            Else
                CRServer_SendError("(" & Str(OLEDBHelper.ErrorCode) & ")" & OLEDBHelper.ErrorMessage, 0, "ProcessRequestOLEDBList", "Extracts a list of available OLEDB Providers", "")
                Exit Sub
            End If

            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestOLEDBList", "Extracts a list of available OLEDB Providers", "")

            Exit Sub

        Finally

            DTable = Nothing
            OLEDBHelper = Nothing

        End Try

    End Sub

    Private Sub ProcessRequestOLEDBTables(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim ConnectString As String
        Dim DTable As DataTable
        Dim OLEDBHelper As CROLEDB.CROLEDB.CROLEDBHelper

        Dim RetStatus As Boolean

        If Not TypeOf obj Is String Then
            CRServer_SendError("Expecting Connect String", 0, "ProcessRequestOLEDBTables", "a. Obtaining a list of tables from an OLEDB Data Source", "")
            Exit Sub
        End If

        Try

            ConnectString = obj

            OLEDBHelper = New CROLEDB.CROLEDB.CROLEDBHelper
            OLEDBHelper.ConnectString = ConnectString

            RetStatus = OLEDBHelper.BuildTablesDataTable()

            If RetStatus Then

                DTable = OLEDBHelper.TablesDataTable

                Cmd = New CRProcessCommand("PROCESSOLEDBTABLES", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = DTable
                Send(Cmd)

            Else

                CRServer_SendError("(" & Str(OLEDBHelper.ErrorCode) & ")" & OLEDBHelper.ErrorMessage, 0, "ProcessRequestOLEDBTables", "b. Obtaining a list of tables from an OLEDB Data Source", "Connect String: " & ConnectString)
                Exit Sub

            End If

            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestOLEDBTables", "c. Obtaining a list of tables from an OLEDB Data Source", "Connect String: " & ConnectString)

            Exit Sub

        Finally

            DTable = Nothing
            OLEDBHelper = Nothing

        End Try

    End Sub

#End Region

#Region "  User and Roles Control"

    Private Sub ProcessRequestUsersAndRoles(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand

        Dim UARData As DralaVio.LanraTor.CRUsersAndRoleData

        Try

            UARData = UserRoleFunctions.GetAllUserAndRoleData()
            Cmd = New CRProcessCommand("PROCESSUSERSANDROLES", CRProcessCommand.CRCommandState.ProcessSuccess)
            Cmd.ObjectToProcess = UARData
            Send(Cmd)

            Exit Sub

        Catch ex As Exception

            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestUsersAndRoles", "c. Attempting GetAllUserAndRoleData()", "")

            Exit Sub

        Finally

        End Try

    End Sub

    Private Sub ProcessAddUser(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim OKToCreateAdminUser As Boolean
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim RetStatus As Boolean = False

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username and password", 0, "ProcessAddUser", "a. Checking for valid structure in ProcessAddUser", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            If RetSimpleMessage.UDF2 = "True" Then
                OKToCreateAdminUser = True
            Else
                OKToCreateAdminUser = False
            End If

            RetStatus = UserRoleFunctions.AddUser(RetSimpleMessage.Message, RetSimpleMessage.UDF1, OKToCreateAdminUser)

            If RetStatus Then

                RetSimpleMessage = New PelreTo.PririRia.CRSimpleMessage("OK")

                Cmd = New CRProcessCommand("PROCESSADDUSERS", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = RetSimpleMessage
                Send(Cmd)

            Else

                CRServer_SendError("Error attempting to create user", 0, "ProcessAddUser", "b. Attempting to create user", UserRoleFunctions.LastErrorString)
                Exit Sub

            End If

        Catch e As Exception

            CRServer_SendError(FormatEx(e), 0, "ProcessAddUser", "c. Attempting to create user", "")

        Finally

        End Try

    End Sub

    Private Sub ProcessAddUserLike(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim RetStatus As Boolean = False

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username and password", 0, "ProcessAddUserLike", "a. Checking for valid structure in ProcessAddUserLike", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            RetStatus = UserRoleFunctions.CreateUserLike(RetSimpleMessage.Message, RetSimpleMessage.UDF1, RetSimpleMessage.UDF2, "", "", "")

            If RetStatus Then

                RetSimpleMessage = New PelreTo.PririRia.CRSimpleMessage("OK")

                Cmd = New CRProcessCommand("PROCESSADDUSERS", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = RetSimpleMessage
                Send(Cmd)

            Else

                CRServer_SendError("Error attempting to create user", 0, "ProcessAddUserLike", "b. Attempting to create user like another user", UserRoleFunctions.LastErrorString)
                Exit Sub

            End If

        Catch e As Exception

            CRServer_SendError(FormatEx(e), 0, "ProcessAddUserLike", "c. Attempting to create user like another user", "")

        Finally

        End Try

    End Sub

    Private Sub ProcessChangePassword(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim RetStatus As Boolean = False

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username and password", 0, "ProcessChangePassword", "a. Checking for valid structure in ProcessChangePassword", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            RetStatus = UserRoleFunctions.ChangeUserPassword(RetSimpleMessage.Message, RetSimpleMessage.UDF1)

            If RetStatus Then

                Dim OkMessage As PelreTo.PririRia.CRSimpleMessage = New PelreTo.PririRia.CRSimpleMessage("OK")

                Cmd = New CRProcessCommand("PROCESSCHANGEPASSWORD", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = OkMessage
                Send(Cmd)

            Else

                CRServer_SendError("Error attempting to change user password", 0, "ProcessChangePassword", "b. Attempting to change password", UserRoleFunctions.LastErrorString)
                Exit Sub

            End If

        Catch e As Exception

            CRServer_SendError(FormatEx(e), 0, "ProcessChangePassword", "c. Attempting to Change password", RetSimpleMessage.Message)

        Finally

        End Try

    End Sub

    Private Sub ProcessSetUserAdminBit(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim RetStatus As Boolean = False
        Dim BoolBitToSet As Boolean

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username and Admin Bit", 0, "ProcessSetUserAdminBit", "a. Checking for valid structure in ProcessSetUserAdminBit", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            If RetSimpleMessage.UDF1 = "True" Then
                BoolBitToSet = True
            Else
                BoolBitToSet = False
            End If

            RetStatus = UserRoleFunctions.SetAdminBit(RetSimpleMessage.Message, BoolBitToSet)

            If RetStatus Then

                Dim OkMessage As PelreTo.PririRia.CRSimpleMessage = New PelreTo.PririRia.CRSimpleMessage("OK")

                Cmd = New CRProcessCommand("PROCESSUSERADMINBIT", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = OkMessage
                Send(Cmd)

            Else

                CRServer_SendError("Error attempting to change user admin bit", 0, "ProcessSetUserAdminBit", "b. Attempting to change admin bit", RetSimpleMessage.Message)
                Exit Sub

            End If

        Catch e As Exception

            CRServer_SendError(FormatEx(e), 0, "ProcessSetUserAdminBit", "c. Attempting to set user admin bit", RetSimpleMessage.Message)

        Finally

        End Try

    End Sub

    Private Sub ProcessDeleteUser(ByVal obj As Object)

        Dim Cmd As PelreTo.PririRia.CRProcessCommand
        Dim RetSimpleMessage As PelreTo.PririRia.CRSimpleMessage
        Dim RetStatus As Boolean = False

        If Not TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
            CRServer_SendError("Expecting CRSimpleMessage Structure with username", 0, "ProcessDeleteUser", "a. Checking for valid structure in ProcessDeleteUser", "")
            Exit Sub
        End If

        Try

            RetSimpleMessage = obj

            RetStatus = UserRoleFunctions.DeleteAllTracesOfUser(RetSimpleMessage.Message)

            If RetStatus Then

                Dim OkMessage As PelreTo.PririRia.CRSimpleMessage = New PelreTo.PririRia.CRSimpleMessage("OK")

                Cmd = New CRProcessCommand("PROCESSDELETEUSER", CRProcessCommand.CRCommandState.ProcessSuccess)
                Cmd.ObjectToProcess = OkMessage
                Send(Cmd)

            Else

                CRServer_SendError("Error attempting to remove user account", 0, "ProcessDeleteUser", "b. Attempting to delete a user account", UserRoleFunctions.LastErrorString)
                Exit Sub

            End If

        Catch e As Exception

            CRServer_SendError(FormatEx(e), 0, "ProcessDeleteUser", "c. Attempting to delete a user account", RetSimpleMessage.Message)

        Finally

        End Try

    End Sub

#End Region

End Class
