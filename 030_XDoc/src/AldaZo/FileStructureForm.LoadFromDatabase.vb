' Imports a database table's column layout into the form's file-structure grid through a chain of
' dialogs. LoadFromDatabase first tries to resolve the job's application domain. It then opens
' ImportSchemaWizard, with connection fields supplied by whichever icon type ptrCRObjectIcon is,
' and sends the chosen tables to the server as an ADMIN_IMPORTDBTABLE request through
' CRSendAndWaitForm. A CRFileStructure that comes back in an OK CRSimpleMessage is shown in
' FieldSelectorFromFs, and the chosen columns are normalised and appended to the grid through the
' form-level tmpFs field. The user is then offered to copy the wizard's connection settings back
' onto the icon. Cancelling, a timeout, an unexpected reply or an empty selection each end the
' method without touching the grid, and the Finally block releases whichever dialog is still held.
Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Imports System.Runtime.InteropServices
Imports PelreTo.PririRia
Imports CRFs.CRStructure.FileStructure
Imports ActiproSoftware.SyntaxEditor

Namespace AldaZo
Partial Public Class FileStructureForm

#Region " Form Control "


#Region "Dialog Button"
    '************************************
    'Name:  LoadFromDatabase()
    'Desc:  Loads the file structure into the grid from the database
    '************************************
    Private Sub LoadFromDatabase()
        ' Stays Nothing when the job's application domain cannot be found or the lookup throws,
        ' and is handed to the import wizard in that state.
        Dim jobworld As CRJobWorld = Nothing
        ' Request wrapper that carries the import list to the server; it is only built after the
        ' wizard is accepted.
        Dim objCRCommand As CRProcessCommand
        ' Tells the server what to import: connection string, data type, chosen tables and naming
        ' options, all copied from the accepted wizard.
        Dim ImportFSList As CRImportTableMetaDataList
        ' Loop variable for the selected columns; it is cleared once they have all been added.
        Dim FS As FileStructure
        ' Structure returned by the server. It is cast from the reply message's Obj, so a reply
        ' object of another type throws and is reported by the outer Catch.
        Dim CRFS As CRFileStructure
        Dim strConnString As String = "" 'The connection string for the database you want to import from
        Dim strConnServer As String = "" 'The string to hold the server if used (ODBC, OLEDB, Paradox, etc...)
        Dim strConnDSN As String = "" 'The string to hold the name of the DSN for the connection if used (ODBC, OLEDB...)
        ' Table names picked in the wizard; the same list is forwarded to the server unchanged.
        Dim aryTableList As ArrayList
        ' Kept Nothing until the request is about to be sent, because the Finally block uses a
        ' Nothing check to decide whether there is a send form to reset and dispose.
        Dim SendForm As CRSendAndWaitForm = Nothing
        Dim strMessage As String = ""
        ' Set when at least one selected column had spaces replaced in its alias, so the user is
        ' told once after the loop rather than once per column.
        Dim blnAliasSpaces As Boolean = False

            ' Reply payload; its Message must be exactly "OK" and its Obj non-null before anything
            ' is imported.
            Dim objCRMessge As CRSimpleMessage
            ' Shown modally first. Its controls are read again after the import, when connection
            ' settings are copied back, so it is only disposed on cancel or in Finally.
            Dim oImportWizard As ImportSchemaWizard
        ' Taken from the wizard's Status after it closes; False means the user backed out.
        Dim blnOptionAccepted As Boolean

            ' Copied from the wizard's clean-up option so the choice is still known after the
            ' server round trip.
            Dim blnAliasCleanUp As Boolean = False
            ' Name of the first selected table, or empty when none was selected; it becomes the
            ' first argument of every SetConnectionInfo call below.
            Dim TNames As String = ""
            ' Starts Nothing and is set back to Nothing if the lookup fails.
            Dim params As CRParametersCollection

        ' Any failure while resolving the application domain or reading job parameters is
        ' swallowed here, so the import wizard still opens.
        Try
            params = Nothing

            'Get the parameters from the job
            If Not Me.ptrCRObjectIcon.XDocument Is Nothing Then
                'Get the application domain
                Dim appDomain As CRApplicationDomain = Nothing
                Dim j As Integer
                ' A Nothing array leaves appDomain unset, which skips building the job world.
                If Not Me.ptrCRObjectIcon.XDocument.CurrentAppDomains Is Nothing Then
                    ' Linear search over the document's loaded application domains for the one
                    ' whose name equals the document's AppDomain. The first match wins, and an
                    ' empty array (upper bound -1) runs no iterations.
                    For j = 0 To Me.ptrCRObjectIcon.XDocument.CurrentAppDomains.GetUpperBound(0)
                        If Me.ptrCRObjectIcon.XDocument.CurrentAppDomains(j).m_ApplicationDomainName = Me.ptrCRObjectIcon.XDocument.AppDomain Then
                            appDomain = Me.ptrCRObjectIcon.XDocument.CurrentAppDomains(j)
                            Exit For
                        End If
                    Next
                End If
                ' Without a matching domain no job world is built, so jobworld stays Nothing.
                If Not appDomain Is Nothing Then
                    ' Built from the document's file name, its domain name and the matched
                    ' domain's file path.
                    jobworld = New CRJobWorld(Me.ptrCRObjectIcon.XDocument.Filename, Me.ptrCRObjectIcon.XDocument.AppDomain, appDomain.m_FilePath)
                    ' If GetJobParameters throws, jobworld is already assigned and stays set; only
                    ' params is reset in the Catch.
                    params = GetJobParameters(jobworld)
                End If
            End If

        Catch ex As Exception
            params = Nothing
        End Try

        ' Everything from here to the end runs under one handler. Any exception, including a bad
        ' cast of the server reply, is shown in a message box, and Finally still releases the
        ' dialogs.
        Try
            ' The wizard is created before the type checks below so each icon type can be given
            ' its connection fields.
            oImportWizard = New ImportSchemaWizard(CType(Me.ptrCRObjectIcon, CRObjectIcon), jobworld)

            ' Each icon type is tested in its own If rather than an ElseIf chain, so every check
            ' runs in order. Icons in this run receive the wizard's DSN list and other-parameters
            ' text directly, unlike PROVCRObjectIcon, ODPNETCRObjectIcon, DBSwitchCRObjectIcon and
            ' DBSwitcherCRObjectIcon further down.
            If TypeOf Me.ptrCRObjectIcon Is ODBCCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, ODBCCRObjectIcon)

                    ' The wizard's controls are handed over before ShowDialog, so anything the
                    ' icon supplies through them is in place when the wizard opens.
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is OLEDBCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, OLEDBCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is ExcelCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, ExcelCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is AccessCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, AccessCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            ' BSDB and PGDB icons use the same seven-argument layout as the ODBC icon.
            If TypeOf Me.ptrCRObjectIcon Is BSDBCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, BSDBCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is PGDBCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, PGDBCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If


            If TypeOf Me.ptrCRObjectIcon Is PGCPCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, PGCPCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is MySQLCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, MySQLCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is MSSQLCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, MSSQLCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is DB2CRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, DB2CRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is DB2BulkCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, DB2BulkCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is TDDNCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, TDDNCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is TDFLCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, TDFLCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is TDMLCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, TDMLCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            'TDDN Fast Load and Multiload Implementation
            If TypeOf Me.ptrCRObjectIcon Is TDFLSACRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, TDFLSACRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is TDMLSACRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, TDMLSACRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is MSSQLBULKCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, MSSQLBULKCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If

            ' These icons get the local strConnDSN and strConnServer instead of the wizard's DSN
            ' list and other-parameters text. The same locals are passed to SetConnectionInfo
            ' after the import, so those two values travel through the locals rather than through
            ' the wizard.
            If TypeOf Me.ptrCRObjectIcon Is PROVCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, PROVCRObjectIcon)
                    .GetConnectionInfo(strConnString, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                End With
            End If

            If TypeOf Me.ptrCRObjectIcon Is ODPNETCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, ODPNETCRObjectIcon)
                    .GetConnectionInfo(strConnString, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                End With
            End If


            If TypeOf Me.ptrCRObjectIcon Is DBSwitchCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, DBSwitchCRObjectIcon)
                    .GetConnectionInfo(strConnString, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                End With
            End If


            If TypeOf Me.ptrCRObjectIcon Is DBSwitcherCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, DBSwitcherCRObjectIcon)
                    .GetConnectionInfo(strConnString, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                End With
            End If

            ' NZBULK and NZBULKSA icons go back to the wizard-field layout.
            If TypeOf Me.ptrCRObjectIcon Is NZBULKCRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, NZBULKCRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If


            If TypeOf Me.ptrCRObjectIcon Is NZBULKSACRObjectIcon Then
                With CType(Me.ptrCRObjectIcon, NZBULKSACRObjectIcon)
                    .GetConnectionInfo(strConnString, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                End With
            End If


            ' Modal: nothing below runs until the wizard closes.
            oImportWizard.ShowDialog()
            blnOptionAccepted = oImportWizard.Status
            If blnOptionAccepted = False Then
                oImportWizard.Dispose()
                oImportWizard = Nothing
                ' Exiting here still runs Finally. SendForm is still Nothing at this point, so
                ' only the wizard is disposed and its reference cleared.
                Exit Sub
            End If

            ' Always True here, since the False case has already returned.
            If blnOptionAccepted = True Then
                ' TableList may be Nothing or empty; it is forwarded as it is and only guarded
                ' where the first name is read.
                aryTableList = oImportWizard.TableList 'Get the table
                ' Overwrites any value the icon put into strConnString during prefill, so the
                ' server receives the string the wizard built.
                strConnString = oImportWizard.ConnectionString 'Get the connstring
                'Create the object to process
                ImportFSList = New CRImportTableMetaDataList
                ImportFSList.ConnString = strConnString
                ImportFSList.DataType = oImportWizard.DataType
                ImportFSList.TableList = aryTableList
                ImportFSList.SaveToPath = "" 'we do not want to save the dbparams
                ImportFSList.UseFullCanonicalNaming = oImportWizard.UseFullyDefinedNaming
                ImportFSList.AppDomainName = ""
                blnAliasCleanUp = oImportWizard.CleanUpAliases

                ' AndAlso keeps Count from being read on a Nothing list; with no tables, TNames
                ' stays empty.
                If Not oImportWizard.TableList Is Nothing AndAlso oImportWizard.TableList.Count > 0 Then
                    TNames = CStr(oImportWizard.TableList.Item(0))
                End If

                'Create the objects to send and wait for the return object from the database
                SendForm = New CRSendAndWaitForm(MyConnection, ServerWaitTime)
                objCRCommand = New CRProcessCommand("ADMIN_IMPORTDBTABLE", CRProcessCommand.CRCommandState.REQUEST)
                objCRCommand.ObjectToProcess = ImportFSList
                SendForm.SendObject = objCRCommand
                ' With SendOnShowDialog set, showing the form sends the command, and
                ' ExpectedReturnCommand names the reply it waits for.
                SendForm.SendOnShowDialog = True
                SendForm.ExpectedReturnCommand = "PROCESSIMPORTDBTABLE"
                ' Modal: it returns once the form closes, and the outcome is then read from
                ' TimedOutFlag and ReturnObject.
                SendForm.ShowDialog()

                ' On a timeout nothing is imported and no message is shown here; control falls
                ' through to Finally.
                If SendForm.TimedOutFlag = False Then
                    If Not SendForm.ReturnObject Is Nothing AndAlso Not SendForm.ReturnObject Is Nothing Then
                        ' The reply must be a CRProcessCommand whose payload is a CRSimpleMessage;
                        ' any other shape is ignored without telling the user.
                        If TypeOf SendForm.ReturnObject Is CRProcessCommand AndAlso _
                            TypeOf CType(SendForm.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSimpleMessage Then
                            objCRMessge = Nothing
                            'This is the return object
                            objCRMessge = CType(CType(SendForm.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                            'See if the return message is OK and the obj is not nothing, if so add the file to the library
                            If objCRMessge.Message = "OK" AndAlso Not objCRMessge.Obj Is Nothing Then
                                ' CType throws InvalidCastException if Obj is not a
                                ' CRFileStructure, and the outer Catch reports it.
                                CRFS = CType(objCRMessge.Obj, CRFileStructure)
                                If Not CRFS Is Nothing Then
                                    ' Runs on every imported structure before the optional alias
                                    ' clean-up, so the clean-up works on the refactored strings.
                                    CRFS.RefactorAllStrings()
                                End If
                                If blnAliasCleanUp = True AndAlso Not CRFS Is Nothing Then
                                    ' Only runs when the user turned on the clean-up option in the
                                    ' wizard.
                                    CRFS.CleanUpAliases()
                                End If


                                'Try to set the grid
                                If Not CRFS Is Nothing Then
                                    ' Lets the user choose which imported columns to keep; nothing
                                    ' reaches the grid unless this dialog returns Status True.
                                    Dim frmFields As New FieldSelectorFromFs(CRFS)
                                    frmFields.ShowDialog()
                                    If frmFields.Status = True Then
                                        ' An empty selection returns at once, leaving the grid
                                        ' untouched and skipping the connection-settings prompt;
                                        ' Finally still disposes the send form and the wizard.
                                        If frmFields.SelectedFileStructure.Count = 0 Then Exit Sub
                                        ' Validation(False) is called on the grid before its
                                        ' structure is read and replaced.
                                        m_FsGrid.Validation(False)
                                        ' tmpFs is a form-level field, not a local; it takes the
                                        ' grid's current structure so new columns are appended
                                        ' after the existing ones.
                                        tmpFs = m_FsGrid.FileStructure

                                        For Each FS In frmFields.SelectedFileStructure
                                            ' The space test runs on the trimmed alias but the
                                            ' replace runs on the untrimmed one. " Order Id"
                                            ' becomes "_Order_Id", while "Name " has no inner
                                            ' space once trimmed and keeps its trailing space.
                                            If InStr(FS.AliasColumnName.Trim(), " ", CompareMethod.Binary) > 0 Then
                                                FS.AliasColumnName = FS.AliasColumnName.Replace(" ", "_")
                                                blnAliasSpaces = True
                                            End If
                                            ' Only a size of exactly zero is patched. DATETIME, in
                                            ' any casing, becomes "DateTime" with size 23 and an
                                            ' empty comment; any other type, for example a
                                            ' zero-length VARCHAR, gets size 100 plus a note
                                            ' saying so.
                                            If FS.ColumnSize = 0 Then
                                                If FS.Datatype.ToUpper() = "DATETIME" Then
                                                    FS.Datatype = "DateTime"
                                                    FS.ColumnSize = 23
                                                    FS.Comments = ""
                                                Else
                                                    FS.ColumnSize = 100
                                                    FS.Comments = "Zero length column imported. Defaulted to 100."
                                                End If
                                            End If

                                            ' Names containing a space are bracketed unless they
                                            ' already contain a dot or a bracket. "Order Id"
                                            ' becomes "[Order Id]", while "dbo.Order Id" and
                                            ' "[Order Id]" are left alone; the plain And only
                                            ' means both bracket tests are always evaluated.
                                            If FS.ActualColumnName.Contains(" ") AndAlso Not FS.ActualColumnName.Contains(".") AndAlso Not FS.ActualColumnName.Contains("[") And Not FS.ActualColumnName.Contains("]") Then
                                                FS.ActualColumnName = "[" + FS.ActualColumnName + "]"
                                            End If

                                            ' This loop makes no duplicate check of its own before
                                            ' adding a selected column.
                                            tmpFs.Add(FS)
                                        Next
                                        ' Assigning the list back hands the grid the combined
                                        ' structure through its setter, whether or not the getter
                                        ' returned the grid's own list.
                                        m_FsGrid.FileStructure = tmpFs
                                        ' Clears the loop variable so it no longer refers to the
                                        ' last added column.
                                        FS = Nothing

                                        ' Shown at most once, after every selected column has been
                                        ' processed.
                                        If blnAliasSpaces = True Then
                                            MsgBox("Spaces in Alias column name have been converted to underscores", MsgBoxStyle.Information, "Information")
                                        End If

                                        'Ask them if they want to update the connection info
                                        strMessage = "Would you like to update the connection properties using the connection parameters (server/file, user, pwd, etc...) that you used in the import wizard?"
                                        ' Each icon type is offered the wizard's settings only
                                        ' when the wizard's SelectedType matches it, so a user who
                                        ' imported from a different kind of source is not asked.
                                        ' The first selected table name goes in as the first
                                        ' argument.
                                        If TypeOf ptrCRObjectIcon Is ODBCCRObjectIcon AndAlso oImportWizard.SelectedType = "ODBC" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, ODBCCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is OLEDBCRObjectIcon AndAlso oImportWizard.SelectedType = "OLEDB" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, OLEDBCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is ExcelCRObjectIcon AndAlso oImportWizard.SelectedType = "EXCEL" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, ExcelCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is AccessCRObjectIcon AndAlso oImportWizard.SelectedType = "ACCESS" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, AccessCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is MSSQLCRObjectIcon AndAlso oImportWizard.SelectedType = "MSSQLBulk" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, MSSQLCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is MySQLCRObjectIcon AndAlso oImportWizard.SelectedType = "MYSQL" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, MySQLCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is MSSQLBULKCRObjectIcon AndAlso oImportWizard.SelectedType = "MSSQLBulk" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, MSSQLBULKCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        ' BSDB icons accept either BSDB or SQLITE as the wizard
                                        ' type.
                                        If TypeOf ptrCRObjectIcon Is BSDBCRObjectIcon AndAlso (oImportWizard.SelectedType = "BSDB" Or oImportWizard.SelectedType = "SQLITE") Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, BSDBCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        ' PGDB and PGCP icons both accept POSTGRESQL or XTREME.
                                        If TypeOf ptrCRObjectIcon Is PGDBCRObjectIcon AndAlso (oImportWizard.SelectedType = "POSTGRESQL" Or oImportWizard.SelectedType = "XTREME") Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, PGDBCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If


                                        If TypeOf ptrCRObjectIcon Is PGCPCRObjectIcon AndAlso (oImportWizard.SelectedType = "POSTGRESQL" Or oImportWizard.SelectedType = "XTREME") Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, PGCPCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If


                                        ' DB2CRObjectIcon needs DB2DOTNET, while
                                        ' DB2BulkCRObjectIcon needs DB2BULK.
                                        If TypeOf ptrCRObjectIcon Is DB2CRObjectIcon AndAlso oImportWizard.SelectedType = "DB2DOTNET" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, DB2CRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is DB2BulkCRObjectIcon AndAlso oImportWizard.SelectedType = "DB2BULK" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, DB2BulkCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        ' All five TD icon types accept the single wizard type
                                        ' TDDN.
                                        If TypeOf ptrCRObjectIcon Is TDDNCRObjectIcon AndAlso oImportWizard.SelectedType = "TDDN" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, TDDNCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is TDFLCRObjectIcon AndAlso oImportWizard.SelectedType = "TDDN" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, TDFLCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is TDMLCRObjectIcon AndAlso oImportWizard.SelectedType = "TDDN" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, TDMLCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If
                                        If TypeOf ptrCRObjectIcon Is TDFLSACRObjectIcon AndAlso oImportWizard.SelectedType = "TDDN" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, TDFLSACRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                        If TypeOf ptrCRObjectIcon Is TDMLSACRObjectIcon AndAlso oImportWizard.SelectedType = "TDDN" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, TDMLSACRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If


                                        ' PROV, ODPNET and both switch icons are asked whatever
                                        ' the wizard type was, and receive the local DSN and
                                        ' server strings instead of the wizard's DSN list and
                                        ' other-parameters text.
                                        If TypeOf ptrCRObjectIcon Is PROVCRObjectIcon Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, PROVCRObjectIcon).SetConnectionInfo(TNames, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                        If TypeOf ptrCRObjectIcon Is ODPNETCRObjectIcon Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, ODPNETCRObjectIcon).SetConnectionInfo(TNames, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                        If TypeOf ptrCRObjectIcon Is DBSwitchCRObjectIcon Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, DBSwitchCRObjectIcon).SetConnectionInfo(TNames, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                        If TypeOf ptrCRObjectIcon Is DBSwitcherCRObjectIcon Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, DBSwitcherCRObjectIcon).SetConnectionInfo(TNames, strConnDSN, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, strConnServer, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                        ' NZBULK and NZBULKSA each require their own exact type
                                        ' string.
                                        If TypeOf ptrCRObjectIcon Is NZBULKCRObjectIcon AndAlso oImportWizard.SelectedType = "NZBULK" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, NZBULKCRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                        'NZBULKSA connection
                                        If TypeOf ptrCRObjectIcon Is NZBULKSACRObjectIcon AndAlso oImportWizard.SelectedType = "NZBULKSA" Then
                                            If MsgBox(strMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                                                CType(ptrCRObjectIcon, NZBULKSACRObjectIcon).SetConnectionInfo(TNames, oImportWizard.cboDSNList.Text, oImportWizard.txtUserName.Text, oImportWizard.txtPassword.Text, oImportWizard.txtCatalog.Text, oImportWizard.txtOtherConnectStringParams.Text, oImportWizard.txtServer.Text)
                                            End If
                                        End If

                                    End If
                                    frmFields = Nothing
                                End If

                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Shows the exception text; the Finally block still runs afterwards and releases the
            ' dialogs.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' Only set once the request was built, so a cancel or an earlier failure skips this
            ' block.
            If Not SendForm Is Nothing Then
                ' Reset, UnHookEvents and Dispose run in that order inside one Try. If one throws,
                ' the rest are skipped and the error is swallowed, so cleanup never replaces the
                ' message already shown.
                Try
                    SendForm.Reset(MyConnection, ServerWaitTime)
                    SendForm.UnHookEvents()
                    SendForm.Dispose()
                Catch ex As Exception
                Finally
                    ' Cleared whether or not the cleanup calls succeeded.
                    SendForm = Nothing
                End Try
            End If
            ' Covers every path after the wizard was accepted, including the early return on an
            ' empty field selection.
            If Not oImportWizard Is Nothing Then
                oImportWizard.Dispose()
            End If
            oImportWizard = Nothing
        End Try
    End Sub
#End Region

#End Region

End Class
End Namespace
