' Re-imports table metadata from a database and merges it into the grid's current column
' structure, and also prints the grid, exports it to Excel and routes list bar clicks to the
' form's actions. ListBar_ItemSelected dispatches on the clicked item's key, and one of those keys
' runs ReSyncFromDatabase. ReSyncFromDatabase finds job parameters through the document's
' application domain and fills an ImportSchemaWizard with the connection details of the current
' icon type. It substitutes those parameters, shows the wizard, then sends an import command
' through CRSendAndWaitForm. When the reply is "OK", settings from the old columns are copied onto
' the matching imported columns before the grid's structure is replaced.
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports System.Data.Odbc
Imports System.Runtime.InteropServices


Imports CRFs.CRStructure

Imports EvmeLio.EvmeLio

Imports System.IO
Imports System.Web.HttpUtility


Namespace AldaZo
Partial Public Class FileStructureForm
    Inherits System.Windows.Forms.Form

#Region "Local Variables"

    ''' <summary>
    ''' A list bar item whose Appearance.AlphaLevel equals this value is treated as inactive, and
    ''' ListBar_ItemSelected returns without running its action.
    ''' </summary>
    Private Const ISDISABLED As Integer = 70

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Rebuilds the grid's column structure from the live database while keeping the user's
    ''' per-column edits. It first tries to gather job parameters, then prefills and shows the
    ''' import wizard, sends the import request to the server, and merges the returned structure
    ''' only on a fully successful reply.
    ''' </summary>
    Private Sub ReSyncFromDatabase()

        'Get the Parameters
        Dim CurrentAppDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim Index As Integer
        Dim MyJobWorld As LanraTor.LanraTor.CRJobWorld
        Dim TmpParameters As LanraTor.LanraTor.CRParametersCollection

        ' Any failure while gathering parameters is absorbed here and leaves TmpParameters as
        ' Nothing. The wizard then still opens, just without parameter substitution.
        Try
            'Initalize our return objects.
            TmpParameters = Nothing
            If Not CType(ptrCRObjectIcon, CRObjectIcon).XDocument Is Nothing Then
                CurrentAppDomain = Nothing

                If Not CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains Is Nothing Then
                    ' Linear search of the document's application domains by name; the first match
                    ' wins. An empty array has an upper bound of -1, so the loop body never runs.
                    ' If no name matches, CurrentAppDomain stays Nothing and no parameters are
                    ' loaded.
                    For Index = 0 To CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains.GetUpperBound(0)
                        If CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains(Index).m_ApplicationDomainName = CType(ptrCRObjectIcon, CRObjectIcon).XDocument.AppDomain Then
                            CurrentAppDomain = CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains(Index)
                            Exit For
                        End If
                    Next
                End If

                If Not CurrentAppDomain Is Nothing Then
                    ' The job world is built from the document's file name, its application domain
                    ' name and that domain's file path. GetJobParameters then returns the
                    ' collection used later for placeholder substitution.
                    MyJobWorld = New LanraTor.LanraTor.CRJobWorld(CType(ptrCRObjectIcon, CRObjectIcon).XDocument.Filename, CType(ptrCRObjectIcon, CRObjectIcon).XDocument.AppDomain, CurrentAppDomain.m_FilePath)
                    TmpParameters = GetJobParameters(MyJobWorld)
                End If
            End If
        Catch ex As Exception
            TmpParameters = Nothing
        End Try

        Dim t As ImportSchemaWizard
        Dim tmpConnString As String = ""
        Dim tmpUserCode As String = ""
        Dim tmpServer As String = ""

        Dim tmpFirstTable As String = ""
        Dim objCheckSchemaOrOwnerName As String = ""
        Dim TmpConfirmImportedTables As Boolean
        Dim ClearAliases As Boolean = False
        Dim UseFullyDefined As Boolean = False

        Dim SmartComm As CRSendAndWaitForm = Nothing

        Try
            ' The wizard is created before the connection lookups because its text boxes receive
            ' the results. Passing a control's Text property to a ByRef parameter makes VB copy
            ' the value back into the control after the call.
            t = New ImportSchemaWizard(CType(Me.ptrCRObjectIcon, CRObjectIcon))

            'Retrieve the connection string.
            If TypeOf (Me.ptrCRObjectIcon) Is ODBCCRObjectIcon Then 'odbc
                Dim tmpCRObjectIcon As ODBCCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, ODBCCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is OLEDBCRObjectIcon Then 'oledb
                Dim tmpCRObjectIcon As OLEDBCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, OLEDBCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is ExcelCRObjectIcon Then 'Excel
                Dim tmpCRObjectIcon As ExcelCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, ExcelCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is AccessCRObjectIcon Then 'MSAccess
                Dim tmpCRObjectIcon As AccessCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, AccessCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is MSSQLCRObjectIcon Then 'sql
                Dim tmpCRObjectIcon As MSSQLCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, MSSQLCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is MSSQLBULKCRObjectIcon Then 'sql bulk
                Dim tmpCRObjectIcon As MSSQLBULKCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, MSSQLBULKCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is MySQLCRObjectIcon Then 'sql
                Dim tmpCRObjectIcon As MySQLCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, MySQLCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is BSDBCRObjectIcon Then 'unidata
                Dim tmpCRObjectIcon As BSDBCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, BSDBCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is PGDBCRObjectIcon Then 'postgress sql
                Dim tmpCRObjectIcon As PGDBCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, PGDBCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is PGCPCRObjectIcon Then 'postgress sql
                Dim tmpCRObjectIcon As PGCPCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, PGCPCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is DB2CRObjectIcon Then 'db2
                Dim tmpCRObjectIcon As DB2CRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, DB2CRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is DB2BulkCRObjectIcon Then 'db2
                Dim tmpCRObjectIcon As DB2BulkCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, DB2BulkCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is TDDNCRObjectIcon Then 'teradata ddn
                Dim tmpCRObjectIcon As TDDNCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, TDDNCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is TDFLCRObjectIcon Then 'teradata fload
                Dim tmpCRObjectIcon As TDFLCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, TDFLCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is TDMLCRObjectIcon Then 'teradata mload
                Dim tmpCRObjectIcon As TDMLCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, TDMLCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is TDFLSACRObjectIcon Then 'teradata fload
                Dim tmpCRObjectIcon As TDFLSACRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, TDFLSACRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is TDMLSACRObjectIcon Then 'teradata mload
                Dim tmpCRObjectIcon As TDMLSACRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, TDMLSACRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is PROVCRObjectIcon Then 'Custom Provider
                Dim tmpCRObjectIcon As PROVCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, PROVCRObjectIcon)
                ' For this icon type and the next three, the second and sixth arguments go to
                ' local strings instead of the wizard's DSN list and extra-parameters box. Those
                ' two wizard fields are therefore not filled from the icon.
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, tmpUserCode, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, tmpServer, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is ODPNETCRObjectIcon Then 'Oracle ODP.NET
                Dim tmpCRObjectIcon As ODPNETCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, ODPNETCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, tmpUserCode, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, tmpServer, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is DBSwitchCRObjectIcon Then 'DBSwitch
                Dim tmpCRObjectIcon As DBSwitchCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, DBSwitchCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, tmpUserCode, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, tmpServer, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is DBSwitcherCRObjectIcon Then 'DBSwitcher
                Dim tmpCRObjectIcon As DBSwitcherCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, DBSwitcherCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, tmpUserCode, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, tmpServer, t.txtServer.Text)
            End If

            ' Both bulk icon types below use the same seven-field form as the database types
            ' above, filling the DSN list and extra-parameters box directly.
            If TypeOf (Me.ptrCRObjectIcon) Is NZBULKCRObjectIcon Then 'NetezzaBULK
                Dim tmpCRObjectIcon As NZBULKCRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, NZBULKCRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            If TypeOf (Me.ptrCRObjectIcon) Is NZBULKSACRObjectIcon Then 'NetezzaBULK
                Dim tmpCRObjectIcon As NZBULKSACRObjectIcon
                tmpCRObjectIcon = CType(Me.ptrCRObjectIcon, NZBULKSACRObjectIcon)
                tmpCRObjectIcon.GetConnectionInfo(tmpConnString, t.cboDSNList.Text, t.txtUserName.Text, t.txtPassword.Text, t.txtCatalog.Text, t.txtOtherConnectStringParams.Text, t.txtServer.Text)
            End If

            'Parameters
            Try
                ' Substitution runs only when a non-empty collection was found. It happens after
                ' every connection field is filled and before ShowDialog, so the user sees the
                ' resolved values rather than the raw placeholders.
                If Not TmpParameters Is Nothing Then
                    If TmpParameters.Count > 0 Then
                        Dim tmpParameterFunctions As New LanraTor.LanraTor.CRParameterFunctions()
                        tmpParameterFunctions.Parameters = TmpParameters
                        ' Each of the six wizard fields is passed through Replace independently.
                        ' The empty Catch below means a failure partway through leaves the earlier
                        ' fields substituted and the later ones untouched.
                        t.cboDSNList.Text = tmpParameterFunctions.Replace(t.cboDSNList.Text)
                        t.txtUserName.Text = tmpParameterFunctions.Replace(t.txtUserName.Text)
                        t.txtPassword.Text = tmpParameterFunctions.Replace(t.txtPassword.Text)
                        t.txtCatalog.Text = tmpParameterFunctions.Replace(t.txtCatalog.Text)
                        t.txtOtherConnectStringParams.Text = tmpParameterFunctions.Replace(t.txtOtherConnectStringParams.Text)
                        t.txtServer.Text = tmpParameterFunctions.Replace(t.txtServer.Text)
                    End If
                End If
            Catch exParams As Exception

            End Try

            'Show the dialog.
            t.ShowDialog()

            'Confirm the user pressed ok.
            TmpConfirmImportedTables = t.Status
            ' Leaving here still runs the Finally block; SmartComm is still Nothing, so only the
            ' wizard is released.
            If TmpConfirmImportedTables = False Then
                t.Dispose()
                t = Nothing
                Exit Sub
            End If
            If TmpConfirmImportedTables = True Then

                'Get our table list.
                Dim tmpTableList As ArrayList
                tmpTableList = t.TableList

                'Get the import type
                Dim ImportType As String
                ' The wizard's ConnectionString is what goes to the server as ConnString. The
                ' import runs against whatever connection the user confirmed in the wizard, not
                ' the icon's original values.
                ImportType = t.ConnectionString

                'Create the parameters to our return function.
                Dim CRParams As CRImportTableMetaDataList

                'Import the table metadata.
                CRParams = New PelreTo.PririRia.CRImportTableMetaDataList
                CRParams.ConnString = ImportType
                CRParams.DataType = t.DataType
                CRParams.TableList = tmpTableList
                CRParams.SaveToPath = ""
                ' Full canonical naming and the table list come straight from the user's wizard
                ' choices.
                CRParams.UseFullCanonicalNaming = t.UseFullyDefinedNaming

                CRParams.AppDomainName = ""

                'Are we cleaning up the aliases
                ClearAliases = t.CleanUpAliases

                ' The guard avoids indexing into a missing or empty table list. tmpFirstTable
                ' stays as its initial value in that case.
                If Not t.TableList Is Nothing AndAlso t.TableList.Count > 0 Then
                    tmpFirstTable = t.TableList.Item(0)
                End If

                'Now if we are here then we need to import the table meta data.
                SmartComm = New PelreTo.PririRia.CRSendAndWaitForm(Me.MyConnection, Me.ServerWaitTime)
                Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_IMPORTDBTABLE", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
                cmd.ObjectToProcess = CRParams
                SmartComm.SendObject = cmd
                SmartComm.SendOnShowDialog = True
                SmartComm.ExpectedReturnCommand = "PROCESSIMPORTDBTABLE"
                CType(SmartComm, Form).ShowDialog()

                ' The merge runs only on this exact chain: no timeout, a non-null reply holding a
                ' CRProcessCommand, a CRSimpleMessage payload, Message equal to "OK" and a
                ' non-null Obj. Any other outcome leaves the grid unchanged without a message.
                If SmartComm.TimedOutFlag = False Then
                    If Not SmartComm.ReturnObject Is Nothing Then

                        If Not CType(SmartComm.ReturnObject, CRProcessCommand) Is Nothing Then
                            If TypeOf SmartComm.ReturnObject Is CRProcessCommand Then

                                If TypeOf CType(SmartComm.ReturnObject, CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                                    'Cast the ptr.

                                    Dim ptrSimpleMessage As PelreTo.PririRia.CRSimpleMessage
                                    ptrSimpleMessage = Nothing
                                    ptrSimpleMessage = CType(CType(SmartComm.ReturnObject, CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)

                                    If ptrSimpleMessage.Message = "OK" Then
                                        If Not ptrSimpleMessage.Obj Is Nothing Then

                                            'reconnect local aliases
                                            Dim tmpImportedFs As CRFs.CRStructure.CRFileStructure
                                            ' DirectCast requires Obj to be a CRFileStructure. Any
                                            ' other type throws, and the outer Catch reports the
                                            ' error before the grid is touched.
                                            tmpImportedFs = DirectCast(ptrSimpleMessage.Obj, CRFileStructure)

                                            'Get our old information.
                                            tmpFs = m_FsGrid.FileStructure

                                            ' Aliases are cleaned before the merge loop. Columns
                                            ' that match an old column still get their old alias
                                            ' copied back, so only newly appearing columns keep
                                            ' the cleaned alias.
                                            If ClearAliases = True Then
                                                If Not tmpImportedFs Is Nothing Then tmpImportedFs.CleanUpAliases()
                                            End If

                                            Dim tmpOldFs As CRFs.CRStructure.FileStructure
                                            Dim tmpNewFs As CRFs.CRStructure.FileStructure
                                            ' Matching is by ActualColumnName. For example, an old
                                            ' column CUST_ID with alias CustomerId and Code set is
                                            ' found in the import, and its new entry receives that
                                            ' alias, code, comments and flags. Old columns missing
                                            ' from the import, where ItemData yields Nothing, are
                                            ' dropped. Imported columns with no old counterpart
                                            ' keep their imported values.
                                            For Each tmpOldFs In tmpFs
                                                tmpNewFs = tmpImportedFs.ItemData(tmpOldFs.ActualColumnName)
                                                If Not tmpNewFs Is Nothing Then
                                                    ' Only these seven user-editable settings carry
                                                    ' over. Everything else on the column comes from the
                                                    ' fresh import.
                                                    tmpNewFs.AliasColumnName = tmpOldFs.AliasColumnName
                                                    tmpNewFs.AsExpression = tmpOldFs.AsExpression
                                                    tmpNewFs.Code = tmpOldFs.Code
                                                    tmpNewFs.Comments = tmpOldFs.Comments
                                                    tmpNewFs.FixSingleQuote = tmpOldFs.FixSingleQuote
                                                    tmpNewFs.ShouldWrite = tmpOldFs.ShouldWrite
                                                    tmpNewFs.Action = tmpOldFs.Action
                                                End If
                                            Next

                                            'Set the structure.
                                            m_FsGrid.FileStructure = tmpImportedFs
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            ' Errors from the wizard, the connection lookups, the send or the merge all end up
            ' here as one modal message. The grid is replaced only at the very end of the success
            ' path, so earlier failures leave it as it was.
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Error")
        Finally
            ' Cleanup runs on every exit path, including the cancel branch and errors. Reset,
            ' UnHookEvents and Dispose run in that order, and a failure in any of them is
            ' swallowed so that the wizard below is still released.
            If Not SmartComm Is Nothing Then
                Try
                    SmartComm.Reset(Me.MyConnection, Me.ServerWaitTime)
                    SmartComm.UnHookEvents()
                    SmartComm.Dispose()
                Catch exCleanup As Exception

                Finally
                    SmartComm = Nothing
                End Try
            End If

            ' On the cancel path t has already been disposed and set to Nothing, so this check
            ' prevents a second Dispose.
            If Not t Is Nothing Then t.Dispose()
            t = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Opens the grid's print preview. Any failure is shown as a modal error instead of reaching
    ''' the caller.
    ''' </summary>
    Private Sub PrintGrid()
        Try
            m_FsGrid.DataGrid1.PrintPreview()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Routes a list bar click to the matching form action by item key. Keys not listed in the
    ''' Select Case do nothing.
    ''' </summary>
    Private Sub ListBar_ItemSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListBar.ItemEventArgs) Handles ListBar.ItemSelected
        Try

            'Get the right key and call the right function.
            If Not e Is Nothing Then
                If Not e.Item Is Nothing Then

                    If Not e.Item.Group Is Nothing Then
                        ' The item is looked up again through the bar's Groups collection using
                        ' the group and item keys, and its alpha level is compared with
                        ' ISDISABLED. Items with no group skip this check and always dispatch.
                        If Me.ListBar.Groups(e.Item.Group.Key).Items(e.Item.Key).Appearance.AlphaLevel = ISDISABLED Then Exit Sub
                    End If

                    ' The empty Catch at the end swallows any exception that escapes the called
                    ' action. Actions that need to report errors, such as PrintGrid and
                    ' ExportGridToExcel, do so themselves.
                    Select Case e.Item.Key
                        Case "DBWizard" 'Overwrite the current structure
                            Me.LoadFromDatabase()
                        Case "TextWizard" 'Overwrite the current structure
                            Me.LoadTextBestGuess()
                        Case "LoadFromRepository" 'Open from the database repository
                            Me.LoadFromRepository()
                        Case "LoadFromObject"
                            Me.LoadFromObject()
                        Case "Save" 'save to database
                            Me.SaveMetaDataToRepository()
                        Case "ReOrder"
                            Me.ReOrder()
                        Case "ClearAllTrashCan"
                            Me.ClearTheGrid()
                        Case "Print"
                            Me.PrintGrid()
                        Case "ColumnWrapper"
                            Me.ColumnWrapperUtility()
                        Case "ToUpper"
                            Me.ToUpper()
                        Case "ToLower"
                            Me.ToLower()
                        Case "RefactorAll"
                            Me.RefactorAll()
                        Case "ReSyncFromDatabase"
                            Me.ReSyncFromDatabase()
                        Case "ExportToExcel"
                            Me.ExportGridToExcel()
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Exports the grid to an .xls file chosen by the user, then offers to open it. Cancelling the
    ''' save dialog does nothing.
    ''' </summary>
    Private Sub ExportGridToExcel()
        Dim objDialog As New SaveFileDialog
        Try
            objDialog.Filter = "XLS Files (*.xls)|*.xls"
            objDialog.FilterIndex = 0
            objDialog.RestoreDirectory = True
            If objDialog.ShowDialog = DialogResult.OK Then
                ' The Excel 97-2003 workbook format matches the .xls extension offered by the
                ' filter.
                UltraGridExcelExporter1.Export(m_FsGrid.DataGrid1, objDialog.FileName, Infragistics.Documents.Excel.WorkbookFormat.Excel97To2003)

                Dim TmpResult As MsgBoxResult
                TmpResult = MsgBox("File exported.  Would you like to open the file?", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Open?")
                If TmpResult = MsgBoxResult.Yes Then
                    ' When the user answers Yes, the saved file path is handed to CRProcess with
                    ' an empty second argument and started. Any exception from the export or the
                    ' launch is shown by the Catch below.
                    Dim TmpCrProcess As New LanraTor.LanraTor.CRProcess(objDialog.FileName, "")
                    TmpCrProcess.RunNoWaitNotHidden()
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

#End Region

End Class
End Namespace
