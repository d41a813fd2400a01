' Replaces one icon in the document with a new icon of a type the user picks, carrying over those
' settings that the target type also has. ConvertObjectTo tests the icon's runtime type against
' nine source types. On a match it asks the icon for its permitted target keys, shows them in the
' ConvertObjectTo dialog and, if the dialog's Status is True, runs the Case for the chosen key.
' Each Case creates the new icon at the old icon's screen point, copies and translates properties,
' calls DuplicateConnections, deletes the old icon through CRObjectDeletedEvent, then restores the
' saved Alias and Name and shows a message.
Namespace AldaZo
Partial Public Class XDocument
    ''' <summary>
    ''' Entry point for one conversion. The nine type tests below are separate If blocks, not
    ''' ElseIf, so control passes through all of them and every block that matches sets ObjectFound
    ''' and opens its own dialog. The locals declared here are shared by all blocks and Cases. That
    ''' is why each Case reassigns its own cast, image lists and view-size flag instead of relying
    ''' on values left by an earlier block.
    ''' </summary>
    Public Sub ConvertObjectTo(ByVal ObjectToConvert As CRObjectIcon)
        Dim Capableconversions As ArrayList
        Dim ConvertDialog As ConvertObjectTo
        Dim ODBCobj As ODBCCRObjectIcon
        Dim BulkODBCObj As MSSQLBULKCRObjectIcon
        Dim TDDNObj As TDDNCRObjectIcon
        ' Only the Case that builds a PROV icon from an ODBC icon assigns this string and passes
        ' it to MsgBox; every other Case passes its message text directly.
        Dim MsgString As String = ""
        Dim TDFLObj As TDFLCRObjectIcon
        Dim TDMLObj As TDMLCRObjectIcon
        Dim TDSPObj As TDSPCRObjectIcon
        Dim PROVObj As PROVCRObjectIcon
        Dim MsSQLObj As MSSQLCRObjectIcon
        Dim OraObj As ORCLCRObjectIcon
        Dim ODPNetObj As ODPNETCRObjectIcon
        Dim MySQLObj As MySQLCRObjectIcon
        Dim DBSwitcherObj As DBSwitcherCRObjectIcon
        Dim DB2NetObj As DB2CRObjectIcon
        Dim DB2Obj As DB2SPCRObjectIcon
        Dim BulkDB2Obj As DB2BulkCRObjectIcon
        ' Receives the CRObjectIcon returned by AddCRObjectIcon. Each Case then assigns it to a
        ' variable of the concrete target type. That assignment is an implicit narrowing
        ' conversion, so it works only when the key string given to AddCRObjectIcon produced an
        ' object of that exact type; a mismatched key would end the assignment with an
        ' InvalidCastException at run time.
        Dim newCRObjIcon As CRObjectIcon
        ' Alias and Name of the source icon are parked in these two locals across the
        ' CRObjectDeletedEvent call. They are read from the old icon before it is deleted and
        ' written onto the new icon only after the delete has returned.
        Dim newCRObjIconName As String
        Dim newCRObjIconAlias As String
        ' Passed to AddCRObjectIcon. It is False when the source shows LargeIcons and True for any
        ' other ViewIconSize value, so the new icon starts in the same view size as the one it
        ' replaces.
        Dim SmallViewiconedit As Boolean
        ' Set True by whichever type test matches, even when the user then cancels the dialog or
        ' picks a key with no Case. It stays False, and the closing message appears, only when the
        ' icon is none of the nine source types tested below.
        Dim ObjectFound As Boolean = False
        Dim newLargeIcon As ImageList
        Dim newSmallIcon As ImageList

        ' ODBC source. Nine target Cases are handled: ORCL, ODPNET, MSSQL, SQLBULK, DBSWITCHER,
        ' DEALERAS400, TDFL, TDML and TDDN. Most of these Cases do not copy a Server value. They
        ' pick one from the SignOn text instead, while ORCL and DBSWITCHER set no Server and
        ' DEALERAS400 sets it explicitly.
        If TypeOf ObjectToConvert Is ODBCCRObjectIcon Then
            ObjectFound = True
            ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
            ' GetCapableConversions supplies the list that the dialog offers. The Select Case
            ' below acts only on keys written into it, so a key returned here without a matching
            ' Case produces no new icon, no deletion and no message.
            Capableconversions = ODBCobj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ' ShowDialog is modal, so Status and SelectedType are read only after the user has
            ' closed the dialog.
            ConvertDialog.ShowDialog()
            ' When Status is False, for example after a cancel, the whole conversion is skipped
            ' and the document is left exactly as it was.
            If ConvertDialog.Status Then
                ' The prompt applies only when the ODBC icon's Action is ClearThenInsert or
                ' InsertOnly and the user chose TDML. For example, InsertOnly with TDML shows the
                ' question, while UpdateOnly with TDML goes straight to the TDML Case without
                ' asking.
                If ODBCobj.Action = ODBCCRObjectIcon.ODBCActions.ClearThenInsert Or ODBCobj.Action = ODBCCRObjectIcon.ODBCActions.InsertOnly Then
                    If ConvertDialog.SelectedType = "TDML" Then
                        If MsgBox("This ODBC object is set to " & ODBCobj.Action.ToString & ", you will get much faster performance with the Fastload object.  Would you like to use Fastload instead?", MsgBoxStyle.YesNo, "Performance Tip") = MsgBoxResult.Yes Then
                            ' Answering Yes writes TDFL back into the dialog's SelectedType before
                            ' the Select Case reads it, so the TDFL Case runs instead of TDML.
                            ' Answering No leaves the TDML choice in place.
                            ConvertDialog.SelectedType = "TDFL"
                        End If
                    End If
                End If
                ' There is no Case Else here. An unlisted key falls through without creating or
                ' deleting anything, and because ObjectFound is already True no message is shown
                ' either.
                Select Case ConvertDialog.SelectedType
                    Case "ORCL"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        ' Creates the target icon with key ORCL at the source's screen position.
                        ' Until CRObjectDeletedEvent runs further down, both the old and the new
                        ' icon are present in the document.
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "ORCL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)
                        ' ORCL receives a reduced set of fields: column layout, table name,
                        ' comments, a fixed DateMask, connections and filter code. SignOn,
                        ' Password, Action, Server and the DML settings are not carried across,
                        ' which is why this Case's closing message points the user at Command and
                        ' CommandLineArgs instead.
                        OraObj = newCRObjIcon
                        ' The new icon takes the result of ColumnLayout.Clone rather than the
                        ' reference held by the icon that is deleted a few lines later.
                        OraObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        OraObj.Tablename = ODBCobj.TableName
                        OraObj.Comments = ODBCobj.Comments
                        ' DateMask is the fixed string DD-MON-YYYY whatever date format the ODBC
                        ' icon used, because no date field is read from the source in this Case.
                        OraObj.DateMask = "DD-MON-YYYY"
                        ' Read now, while the source still exists. They go onto the new icon only
                        ' after CRObjectDeletedEvent returns, so at no point do both icons hold
                        ' these values through assignments made in this method.
                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        ' DuplicateConnections receives both icons while the source is still part
                        ' of the document, so it has to run before CRObjectDeletedEvent. Swapping
                        ' the two calls would hand it an icon that has already gone through
                        ' deletion.
                        DuplicateConnections(ODBCobj, OraObj)
                        OraObj.FilterCode = ODBCobj.FilterCode
                        ' Deletes the source icon once every value needed from it has been read;
                        ' nothing after this line reads ODBCobj in this Case.
                        CRObjectDeletedEvent(ODBCobj)
                        OraObj.Alias = newCRObjIconAlias
                        OraObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the Command, and CommandLineArgs", MsgBoxStyle.Information, "Information")
                    Case "ODPNET"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        ' Key ODPNET. The returned icon is assigned to ODPNETObj and set up for
                        ' stored procedures before any field is copied from the ODBC icon.
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "ODPNET", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        ODPNETObj = newCRObjIcon
                        ' Stored procedures are switched on whatever the ODBC icon did. The
                        ' procedure name comes from the new icon's own GenerateStoredProcedureName
                        ' at this moment, that is, before TableName and ColumnLayout have been
                        ' copied onto it.
                        ODPNETObj.UseStoredProcedures = True
                        ODPNETObj.StoredProcedureName = ODPNETObj.GenerateStoredProcedureName()
                        ODPNETObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        ODPNETObj.TableName = ODBCobj.TableName
                        ODPNETObj.CreateTable = ODBCobj.CreateTable
                        ' Failure handling is translated value by value, AbortJob to AbortJob and
                        ' ContinueOn to ContinueOn. A source value outside these two matches no
                        ' Case and leaves the new icon with whatever AddCRObjectIcon gave it.
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        ' Pre and post DML text, output file, transaction size, comments and
                        ' credentials exist on both types and are copied unchanged.
                        ODPNETObj.PostDML = ODBCobj.PostDML
                        ODPNETObj.PreDML = ODBCobj.PreDML
                        ODPNETObj.SQLOutputFile = ODBCobj.SQLOutputFile
                        ODPNETObj.RowsPerTransaction = ODBCobj.RowsPerTransaction
                        ODPNETObj.Comments = ODBCobj.Comments
                        ODPNETObj.SignOn = ODBCobj.SignOn
                        ODPNETObj.Password = ODBCobj.Password
                        ODPNETObj.DateTimeFormat = ODBCobj.DateTimeFormat
                        ' A blank format is replaced with dd-MMM-yyyy. Because of Trim, a value
                        ' made only of spaces also counts as blank, while any non-blank format,
                        ' such as yyyy-MM-dd, is kept exactly as the ODBC icon had it.
                        If ODPNETObj.DateTimeFormat.Trim = "" Then
                            ODPNETObj.DateTimeFormat = "dd-MMM-yyyy"
                        End If

                        ODPNETObj.CommandTimeout = ODBCobj.CommandTimeout
                        ' Only the exact value 1800 is raised to 7200. For example a timeout of
                        ' 900 stays 900 and 3600 stays 3600; the rule does not scale other values.
                        If ODPNETObj.CommandTimeout = 1800 Then
                            ODPNETObj.CommandTimeout = 7200
                        End If
                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, ODPNETObj)
                        ODPNETObj.FilterCode = ODBCobj.FilterCode
                        ' All six ODBC Action values map to the ODPNET value of the same name, so
                        ' the kind of write the icon performs is unchanged by this conversion.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.None
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                        End Select
                        ' With GenerateSQL Yes, only WhereClause and HavingClause are carried
                        ' over; with No, only SQLSelect is. The field that belongs to the other
                        ' mode stays at the new icon's initial value.
                        Select Case ODBCobj.GenerateSQL
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.Yes
                                ODPNETObj.WhereClause = ODBCobj.WhereClause
                                ODPNETObj.HavingClause = ODBCobj.HavingClause
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.No
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.No
                                ODPNETObj.SQLSelect = ODBCobj.SQLSelect
                        End Select
                        ' The cache settings are also taken through Clone rather than by sharing
                        ' the source's instance.
                        ODPNETObj.CacheObj = ODBCobj.CacheObj.Clone

                        CRObjectDeletedEvent(ODBCobj)
                        ODPNETObj.Alias = newCRObjIconAlias
                        ODPNETObj.Name = newCRObjIconName
                        ' Server is not copied; it is chosen from SignOn. InStr gives the 1-based
                        ' position of Stage, or 0 when absent. A SignOn of app_Stage_rw gives 5
                        ' and selects the StageServer string; app_rw gives 0 and selects
                        ' ProdServer. The test reads the SignOn already copied onto the new icon.
                        If InStr(ODPNETObj.SignOn, "Stage") > 0 Then
                            ODPNETObj.Server = "<CRP>StageServer</CRP>"
                        Else
                            ODPNETObj.Server = "<CRP>ProdServer</CRP>"
                        End If
                        ' The message asks the user to review ServerName and Signon, the two
                        ' values that were derived rather than copied.
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' ODBC to MSSQL is a near one-to-one copy. Server is chosen from SignOn as in
                    ' the ODPNET Case, but there is no default date format and no timeout
                    ' adjustment.
                    Case "MSSQL"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MSSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MsSQLObj = newCRObjIcon
                        MsSQLObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        MsSQLObj.TableName = ODBCobj.TableName
                        ' CreateTable is copied as is, so a new MSSQL icon creates its table
                        ' exactly when the ODBC icon did.
                        MsSQLObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        MsSQLObj.PostDML = ODBCobj.PostDML
                        MsSQLObj.PreDML = ODBCobj.PreDML
                        MsSQLObj.SQLOutputFile = ODBCobj.SQLOutputFile
                        MsSQLObj.RowsPerTransaction = ODBCobj.RowsPerTransaction
                        MsSQLObj.Comments = ODBCobj.Comments
                        MsSQLObj.SignOn = ODBCobj.SignOn
                        MsSQLObj.Password = ODBCobj.Password
                        MsSQLObj.DateTimeFormat = ODBCobj.DateTimeFormat
                        ' CommandTimeout is copied unchanged here; unlike the ODPNET-target Cases,
                        ' a value of 1800 stays 1800.
                        MsSQLObj.CommandTimeout = ODBCobj.CommandTimeout

                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, MsSQLObj)
                        MsSQLObj.FilterCode = ODBCobj.FilterCode
                        ' Every ODBC Action value has an MSSQL value of the same name, so this
                        ' mapping loses nothing.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.None
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                        End Select
                        ' Only the SQL fields of the active mode are copied, as in the ODPNET Case
                        ' above.
                        Select Case ODBCobj.GenerateSQL
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.Yes
                                MsSQLObj.WhereClause = ODBCobj.WhereClause
                                MsSQLObj.HavingClause = ODBCobj.HavingClause
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.No
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                MsSQLObj.SQLSelect = ODBCobj.SQLSelect
                        End Select
                        MsSQLObj.CacheObj = ODBCobj.CacheObj.Clone

                        CRObjectDeletedEvent(ODBCobj)
                        MsSQLObj.Alias = newCRObjIconAlias
                        MsSQLObj.Name = newCRObjIconName
                        ' Same SignOn test as the ODPNET Case, deciding between the StageServer
                        ' and ProdServer strings.
                        If InStr(MsSQLObj.SignOn, "Stage") > 0 Then
                            MsSQLObj.Server = "<CRP>StageServer</CRP>"
                        Else
                            MsSQLObj.Server = "<CRP>ProdServer</CRP>"
                        End If
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' ODBC to SQLBULK. The bulk icon receives no SQLOutputFile,
                    ' RowsPerTransaction, DateTimeFormat, generated-SQL fields or cache settings,
                    ' and its BATCHSIZE keeps whatever AddCRObjectIcon gave it.
                    Case "SQLBULK"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "SQLBULK", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        ' Although named BulkODBCObj, this variable holds an
                        ' MSSQLBULKCRObjectIcon, as its declaration shows.
                        BulkODBCObj = newCRObjIcon
                        BulkODBCObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        BulkODBCObj.TableName = ODBCobj.TableName
                        BulkODBCObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        BulkODBCObj.PostDML = ODBCobj.PostDML
                        BulkODBCObj.PreDML = ODBCobj.PreDML
                        BulkODBCObj.Comments = ODBCobj.Comments
                        BulkODBCObj.SignOn = ODBCobj.SignOn
                        BulkODBCObj.Password = ODBCobj.Password
                        BulkODBCObj.CommandTimeout = ODBCobj.CommandTimeout
                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, BulkODBCObj)
                        BulkODBCObj.FilterCode = ODBCobj.FilterCode
                        ' Only ClearThenInsert survives as itself. DeleteOnKeyMatch, InsertOnly,
                        ' None, UpdateOnly and UpdateOrInsertNew all become InsertOnly, because
                        ' just two values of the bulk enum are used here. An UpdateOnly ODBC icon
                        ' therefore turns into one whose Action is InsertOnly.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                        End Select

                        CRObjectDeletedEvent(ODBCobj)
                        BulkODBCObj.Alias = newCRObjIconAlias
                        BulkODBCObj.Name = newCRObjIconName
                        ' Server is chosen from SignOn in the same way as in the other ODBC Cases.
                        If InStr(BulkODBCObj.SignOn, "Stage") > 0 Then
                            BulkODBCObj.Server = "<CRP>StageServer</CRP>"
                        Else
                            BulkODBCObj.Server = "<CRP>ProdServer</CRP>"
                        End If
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' ODBC to DBSWITCHER. The new icon is given DatabaseType ODBC together with
                    ' the ODBC icon's ConnectString. Unlike the ODPNET, MSSQL and SQLBULK Cases,
                    ' no Server value is assigned at all.
                    Case "DBSWITCHER"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DBSWITCHER", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        DBSwitcherObj = newCRObjIcon
                        DBSwitcherObj.DatabaseType = "ODBC"
                        DBSwitcherObj.ConnectString = ODBCobj.ConnectString
                        DBSwitcherObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        DBSwitcherObj.TableName = ODBCobj.TableName
                        ' Stored procedures are switched off for this target, whereas every
                        ' ODPNET-target Case switches them on.
                        DBSwitcherObj.UseStoredProcedures = False
                        DBSwitcherObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        DBSwitcherObj.PostDML = ODBCobj.PostDML
                        DBSwitcherObj.PreDML = ODBCobj.PreDML
                        DBSwitcherObj.SQLOutputFile = ODBCobj.SQLOutputFile
                        DBSwitcherObj.RowsPerTransaction = ODBCobj.RowsPerTransaction
                        DBSwitcherObj.Comments = ODBCobj.Comments
                        DBSwitcherObj.SignOn = ODBCobj.SignOn
                        DBSwitcherObj.Password = ODBCobj.Password
                        DBSwitcherObj.DateTimeFormat = ODBCobj.DateTimeFormat
                        DBSwitcherObj.CommandTimeout = ODBCobj.CommandTimeout

                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, DBSwitcherObj)
                        DBSwitcherObj.FilterCode = ODBCobj.FilterCode
                        ' All six Action values map by name to DBSwitcherActions, as in the MSSQL
                        ' Case.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.DeleteOnKeyMatch
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.None
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOrInsertNew
                        End Select
                        Select Case ODBCobj.GenerateSQL
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.Yes
                                DBSwitcherObj.WhereClause = ODBCobj.WhereClause
                                DBSwitcherObj.HavingClause = ODBCobj.HavingClause
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.No
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.No
                                DBSwitcherObj.SQLSelect = ODBCobj.SQLSelect
                        End Select
                        ' Cache settings are cloned, as in the ODPNET and MSSQL Cases.
                        DBSwitcherObj.CacheObj = ODBCobj.CacheObj.Clone

                        CRObjectDeletedEvent(ODBCobj)
                        DBSwitcherObj.Alias = newCRObjIconAlias
                        DBSwitcherObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' The DEALERAS400 key produces an icon of key PROV rather than an icon named
                    ' after the key, and it is handled through PROVObj.
                    Case "DEALERAS400"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "PROV", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        ' PROVObj receives the full ODBC field set, including the Action and
                        ' GenerateSQL mappings, but no cache settings and no Server derived from
                        ' SignOn.
                        PROVObj = newCRObjIcon
                        PROVObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        PROVObj.TableName = ODBCobj.TableName
                        PROVObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                PROVObj.OnPostDMLFailure = PROVCRObjectIcon.PROVPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                PROVObj.OnPostDMLFailure = PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                PROVObj.OnPreDMLFailure = PROVCRObjectIcon.PROVPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                PROVObj.OnPreDMLFailure = PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                        End Select
                        PROVObj.PostDML = ODBCobj.PostDML
                        PROVObj.PreDML = ODBCobj.PreDML
                        PROVObj.SQLOutputFile = ODBCobj.SQLOutputFile
                        PROVObj.RowsPerTransaction = ODBCobj.RowsPerTransaction
                        PROVObj.Comments = ODBCobj.Comments
                        PROVObj.SignOn = ODBCobj.SignOn
                        PROVObj.Password = ODBCobj.Password
                        PROVObj.DateTimeFormat = ODBCobj.DateTimeFormat
                        PROVObj.CommandTimeout = ODBCobj.CommandTimeout

                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, PROVObj)
                        PROVObj.FilterCode = ODBCobj.FilterCode
                        ' All six Action values map by name to PROVActions.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                PROVObj.Action = PROVCRObjectIcon.PROVActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                PROVObj.Action = PROVCRObjectIcon.PROVActions.DeleteOnKeyMatch
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                PROVObj.Action = PROVCRObjectIcon.PROVActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                PROVObj.Action = PROVCRObjectIcon.PROVActions.None
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                PROVObj.Action = PROVCRObjectIcon.PROVActions.UpdateOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                PROVObj.Action = PROVCRObjectIcon.PROVActions.UpdateOrInsertNew
                        End Select
                        Select Case ODBCobj.GenerateSQL
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.Yes
                                PROVObj.WhereClause = ODBCobj.WhereClause
                                PROVObj.HavingClause = ODBCobj.HavingClause
                                PROVObj.GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.Yes
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.No
                                PROVObj.GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.No
                                PROVObj.SQLSelect = ODBCobj.SQLSelect
                        End Select

                        ' Unlike the other Cases, connection settings are written after the delete
                        ' and rename, and they come from literals rather than from the ODBC icon.
                        CRObjectDeletedEvent(ODBCobj)
                        PROVObj.Alias = newCRObjIconAlias
                        PROVObj.Name = newCRObjIconName
                        ' ConnectStringOtherParams is one semicolon-separated list of key=value
                        ' pairs. The host and Database entries carry <CRP> tokens, and the
                        ' remaining pairs are fixed text.
                        PROVObj.ConnectStringOtherParams = "host=<CRP>AS400IP</CRP>;Database=<CRP>AS400SERVER</CRP>;Cursors With Hold=false;Defer Prepare=true;Enlist=false;Cache Column Info=true;Pooling=false"
                        PROVObj.DataProviderPrefix = "DB2"
                        ' Server is set to an empty string because this Case writes its connection
                        ' details into ConnectStringOtherParams instead.
                        PROVObj.Server = ""
                        ' An exception from AddJalnoLiaAS400Parameters is caught and dropped. The
                        ' new icon stays in place with the settings above.
                        Try
                            AddJalnoLiaAS400Parameters()
                        Catch ex As Exception
                        End Try
                        MsgString = ""
                        MsgBox(MsgString, MsgBoxStyle.Information, "Information")
                    ' The TDFL Case is reached either by choosing TDFL directly or by answering
                    ' Yes to the prompt after choosing TDML.
                    Case "TDFL"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "TDFL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        TDFLObj = newCRObjIcon
                        TDFLObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        TDFLObj.TableName = ODBCobj.TableName
                        TDFLObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                TDFLObj.OnPostDMLFailure = TDFLCRObjectIcon.TDFLPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                TDFLObj.OnPostDMLFailure = TDFLCRObjectIcon.TDFLPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                TDFLObj.OnPreDMLFailure = TDFLCRObjectIcon.TDFLPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                TDFLObj.OnPreDMLFailure = TDFLCRObjectIcon.TDFLPrePostActions.ContinueOn
                        End Select
                        TDFLObj.PostDML = ODBCobj.PostDML
                        TDFLObj.PreDML = ODBCobj.PreDML
                        TDFLObj.Comments = ODBCobj.Comments
                        TDFLObj.SignOn = ODBCobj.SignOn
                        TDFLObj.Password = ODBCobj.Password
                        ' VBNetDateFormat is fixed at yyyy-MM-dd rather than copied. No
                        ' SQLOutputFile, RowsPerTransaction, generated-SQL fields or cache
                        ' settings are carried across to TDFL.
                        TDFLObj.VBNetDateFormat = "yyyy-MM-dd"
                        TDFLObj.CommandTimeout = ODBCobj.CommandTimeout

                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, TDFLObj)
                        TDFLObj.FilterCode = ODBCobj.FilterCode
                        ' InsertOnly stays InsertOnly, and every other ODBC Action becomes
                        ' ClearThenInsert. For example, both UpdateOnly and DeleteOnKeyMatch
                        ' arrive on the TDFL icon as ClearThenInsert.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                TDFLObj.Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                TDFLObj.Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                TDFLObj.Action = TDFLCRObjectIcon.TDFLActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                TDFLObj.Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                TDFLObj.Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                TDFLObj.Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert
                        End Select

                        CRObjectDeletedEvent(ODBCobj)
                        TDFLObj.Alias = newCRObjIconAlias
                        TDFLObj.Name = newCRObjIconName
                        ' A Nothing SignOn is normalised before the InStr test. The assignment
                        ' stays on the icon, so after conversion its SignOn is no longer Nothing.
                        If TDFLObj.SignOn Is Nothing Then TDFLObj.SignOn = ""
                        If InStr(TDFLObj.SignOn, "Stage") > 0 Then
                            TDFLObj.Server = "<CRP>StageServer</CRP>"
                        Else
                            TDFLObj.Server = "<CRP>ProdServer</CRP>"
                        End If
                        ' The load settings are fixed values, not read from the ODBC icon:
                        ' Checkpoint 50000, pipe delimiter, ErrorLimit 50, a record range of 0 to
                        ' 0, Sessions as the string 4, Sleep 6, Tenacity 3, and restarting and
                        ' encryption both OFF.
                        TDFLObj.Checkpoint = 50000
                        TDFLObj.DelimiterChar = "|"
                        TDFLObj.ErrorLimit = 50
                        ' Error table names are built from the TableName copied earlier, so these
                        ' lines must stay after that copy. A TableName of SALES gives SALES_ET1
                        ' and SALES_ET2.
                        TDFLObj.ErrorTable1 = TDFLObj.TableName & "_ET1"
                        TDFLObj.ErrorTable2 = TDFLObj.TableName & "_ET2"
                        TDFLObj.RecordEndAt = 0
                        TDFLObj.RecordStartAt = 0
                        TDFLObj.Sessions = "4"
                        TDFLObj.Sleep = 6
                        TDFLObj.SupportRestarting = TDFLCRObjectIcon.TDFLSupportRestarting.OFF
                        TDFLObj.Tenacity = 3
                        TDFLObj.DataEncryption = TDFLCRObjectIcon.TDFLDataEncryption.OFF

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' The TDML Case runs only when the prompt was not shown or was answered No.
                    Case "TDML"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "TDML", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        TDMLObj = newCRObjIcon
                        TDMLObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        TDMLObj.TableName = ODBCobj.TableName
                        TDMLObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                TDMLObj.OnPostDMLFailure = TDMLCRObjectIcon.TDMLPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                TDMLObj.OnPostDMLFailure = TDMLCRObjectIcon.TDMLPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                TDMLObj.OnPreDMLFailure = TDMLCRObjectIcon.TDMLPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                TDMLObj.OnPreDMLFailure = TDMLCRObjectIcon.TDMLPrePostActions.ContinueOn
                        End Select
                        TDMLObj.PostDML = ODBCobj.PostDML
                        TDMLObj.PreDML = ODBCobj.PreDML
                        TDMLObj.Comments = ODBCobj.Comments
                        TDMLObj.SignOn = ODBCobj.SignOn
                        TDMLObj.Password = ODBCobj.Password
                        TDMLObj.CommandTimeout = ODBCobj.CommandTimeout

                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, TDMLObj)
                        TDMLObj.FilterCode = ODBCobj.FilterCode
                        ' TDML keeps five of the six Action values by name. None is the exception
                        ' and becomes InsertOnly.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                TDMLObj.Action = TDMLCRObjectIcon.TDMLActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                TDMLObj.Action = TDMLCRObjectIcon.TDMLActions.DeleteOnKeyMatch
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                TDMLObj.Action = TDMLCRObjectIcon.TDMLActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                TDMLObj.Action = TDMLCRObjectIcon.TDMLActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                TDMLObj.Action = TDMLCRObjectIcon.TDMLActions.UpdateOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                TDMLObj.Action = TDMLCRObjectIcon.TDMLActions.UpdateOrInsertNew
                        End Select

                        CRObjectDeletedEvent(ODBCobj)
                        TDMLObj.Alias = newCRObjIconAlias
                        TDMLObj.Name = newCRObjIconName
                        ' The same Nothing guard as in the TDFL Case, with the same lasting effect
                        ' on SignOn.
                        If TDMLObj.SignOn Is Nothing Then TDMLObj.SignOn = ""
                        If InStr(TDMLObj.SignOn, "Stage") > 0 Then
                            TDMLObj.Server = "<CRP>StageServer</CRP>"
                        Else
                            TDMLObj.Server = "<CRP>ProdServer</CRP>"
                        End If
                        ' The shared load settings match the TDFL Case value for value; no value
                        ' here comes from the ODBC icon.
                        TDMLObj.Checkpoint = 50000
                        TDMLObj.DelimiterChar = "|"
                        TDMLObj.ErrorLimit = 50
                        ' These names are derived from TableName as in the TDFL Case, with two
                        ' more added. A TableName of ORDERS gives ORDERS_ET1, ORDERS_ET2,
                        ' ORDERS_WT and ORDERS_LG.
                        TDMLObj.ErrorTable1 = TDMLObj.TableName & "_ET1"
                        TDMLObj.ErrorTable2 = TDMLObj.TableName & "_ET2"
                        TDMLObj.WorkTable = TDMLObj.TableName & "_WT"
                        TDMLObj.LogTable = TDMLObj.TableName & "_LG"
                        TDMLObj.RecordEndAt = 0
                        TDMLObj.RecordStartAt = 0
                        TDMLObj.Sessions = "4"
                        TDMLObj.Sleep = 6
                        TDMLObj.Tenacity = 3
                        TDMLObj.DataEncryption = TDMLCRObjectIcon.TDMLDataEncryption.OFF
                        ' Further TDML-only settings take fixed values: AbortOnErrorRows True,
                        ' AMPCheck APPLY, custom script disabled with an empty script, DateForm
                        ' DEFAULT and TableWaitHours 3.
                        TDMLObj.AbortOnErrorRows = True
                        TDMLObj.AMPCheck = TDMLCRObjectIcon.AMPCheckTypes.APPLY
                        TDMLObj.CustomScript = ""
                        TDMLObj.CustomScriptEnabled = False
                        TDMLObj.DateForm = TDMLCRObjectIcon.DateFormTypes.DEFAULT
                        TDMLObj.TableWaitHours = 3

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' ODBC to TDDN copies the full field set, including cloned cache settings, and
                    ' chooses Server from SignOn. Unlike TDFL and TDML, no Nothing check comes
                    ' before the InStr test.
                    Case "TDDN"
                        ODBCobj = DirectCast(ObjectToConvert, ODBCCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "TDDN", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        TDDNObj = newCRObjIcon
                        TDDNObj.ColumnLayout = ODBCobj.ColumnLayout.Clone
                        TDDNObj.TableName = ODBCobj.TableName
                        TDDNObj.CreateTable = ODBCobj.CreateTable
                        Select Case ODBCobj.OnPostDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                TDDNObj.OnPostDMLFailure = TDDNCRObjectIcon.TDDNPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                TDDNObj.OnPostDMLFailure = TDDNCRObjectIcon.TDDNPrePostActions.ContinueOn
                        End Select
                        Select Case ODBCobj.OnPreDMLFailure
                            Case ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
                                TDDNObj.OnPreDMLFailure = TDDNCRObjectIcon.TDDNPrePostActions.AbortJob
                            Case ODBCCRObjectIcon.OdbcPrePostActions.ContinueOn
                                TDDNObj.OnPreDMLFailure = TDDNCRObjectIcon.TDDNPrePostActions.ContinueOn
                        End Select
                        TDDNObj.PostDML = ODBCobj.PostDML
                        TDDNObj.PreDML = ODBCobj.PreDML
                        TDDNObj.SQLOutputFile = ODBCobj.SQLOutputFile
                        TDDNObj.RowsPerTransaction = ODBCobj.RowsPerTransaction
                        TDDNObj.Comments = ODBCobj.Comments
                        TDDNObj.SignOn = ODBCobj.SignOn
                        TDDNObj.Password = ODBCobj.Password
                        TDDNObj.DateTimeFormat = ODBCobj.DateTimeFormat
                        TDDNObj.CommandTimeout = ODBCobj.CommandTimeout

                        newCRObjIconAlias = ODBCobj.Alias
                        newCRObjIconName = ODBCobj.Name
                        DuplicateConnections(ODBCobj, TDDNObj)
                        TDDNObj.FilterCode = ODBCobj.FilterCode
                        ' All six Action values map by name to TDDNActions.
                        Select Case ODBCobj.Action
                            Case ODBCCRObjectIcon.ODBCActions.ClearThenInsert
                                TDDNObj.Action = TDDNCRObjectIcon.TDDNActions.ClearThenInsert
                            Case ODBCCRObjectIcon.ODBCActions.DeleteOnKeyMatch
                                TDDNObj.Action = TDDNCRObjectIcon.TDDNActions.DeleteOnKeyMatch
                            Case ODBCCRObjectIcon.ODBCActions.InsertOnly
                                TDDNObj.Action = TDDNCRObjectIcon.TDDNActions.InsertOnly
                            Case ODBCCRObjectIcon.ODBCActions.None
                                TDDNObj.Action = TDDNCRObjectIcon.TDDNActions.None
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOnly
                                TDDNObj.Action = TDDNCRObjectIcon.TDDNActions.UpdateOnly
                            Case ODBCCRObjectIcon.ODBCActions.UpdateOrInsertNew
                                TDDNObj.Action = TDDNCRObjectIcon.TDDNActions.UpdateOrInsertNew
                        End Select
                        Select Case ODBCobj.GenerateSQL
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.Yes
                                TDDNObj.WhereClause = ODBCobj.WhereClause
                                TDDNObj.HavingClause = ODBCobj.HavingClause
                                TDDNObj.GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.Yes
                            Case ODBCCRObjectIcon.ODBCSQLGenerate.No
                                TDDNObj.GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.No
                                TDDNObj.SQLSelect = ODBCobj.SQLSelect
                        End Select
                        TDDNObj.CacheObj = ODBCobj.CacheObj.Clone

                        CRObjectDeletedEvent(ODBCobj)
                        TDDNObj.Alias = newCRObjIconAlias
                        TDDNObj.Name = newCRObjIconName

                        ' If SignOn is Nothing here, InStr returns 0, so the icon gets the
                        ' ProdServer string and its SignOn stays Nothing.
                        If InStr(TDDNObj.SignOn, "Stage") > 0 Then
                            TDDNObj.Server = "<CRP>StageServer</CRP>"
                        Else
                            TDDNObj.Server = "<CRP>ProdServer</CRP>"
                        End If
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                End Select
            End If
        End If

        ' MSSQL source. Four target Cases are handled: SQLBULK, ODPNET, DBSWITCHER and MYSQL. In
        ' each of them Server is copied straight from the source instead of being derived from
        ' SignOn.
        If TypeOf ObjectToConvert Is MSSQLCRObjectIcon Then
            ObjectFound = True
            MsSQLObj = DirectCast(ObjectToConvert, MSSQLCRObjectIcon)
            Capableconversions = MsSQLObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "SQLBULK"
                        MsSQLObj = DirectCast(ObjectToConvert, MSSQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "SQLBULK", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        BulkODBCObj = newCRObjIcon
                        BulkODBCObj.ColumnLayout = MsSQLObj.ColumnLayout.Clone
                        BulkODBCObj.TableName = MsSQLObj.TableName
                        BulkODBCObj.CreateTable = MsSQLObj.CreateTable
                        ' Server is carried over directly, yet the closing message still asks for
                        ' it to be reviewed.
                        BulkODBCObj.Server = MsSQLObj.Server
                        Select Case MsSQLObj.OnPostDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        Select Case MsSQLObj.OnPreDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        BulkODBCObj.PostDML = MsSQLObj.PostDML
                        BulkODBCObj.PreDML = MsSQLObj.PreDML
                        BulkODBCObj.Comments = MsSQLObj.Comments
                        BulkODBCObj.SignOn = MsSQLObj.SignOn
                        BulkODBCObj.Password = MsSQLObj.Password
                        ' BATCHSIZE is taken from RowsPerTransaction through ToString, so a value
                        ' of 5000 arrives as the text 5000. The bulk icon's RowsPerTransaction
                        ' itself is not set.
                        BulkODBCObj.BATCHSIZE = MsSQLObj.RowsPerTransaction.ToString
                        BulkODBCObj.CommandTimeout = MsSQLObj.CommandTimeout

                        newCRObjIconAlias = MsSQLObj.Alias
                        newCRObjIconName = MsSQLObj.Name
                        DuplicateConnections(MsSQLObj, BulkODBCObj)
                        BulkODBCObj.FilterCode = MsSQLObj.FilterCode
                        ' As in the ODBC-to-SQLBULK Case, every Action except ClearThenInsert
                        ' collapses to InsertOnly.
                        Select Case MsSQLObj.Action
                            Case MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
                            Case MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.None
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                        End Select

                        CRObjectDeletedEvent(MsSQLObj)
                        BulkODBCObj.Alias = newCRObjIconAlias
                        BulkODBCObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' MSSQL to ODPNET follows the ODBC-to-ODPNET steps except that Server is
                    ' copied rather than chosen from SignOn.
                    Case "ODPNET"
                        MsSQLObj = DirectCast(ObjectToConvert, MSSQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "ODPNET", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        ODPNETObj = newCRObjIcon
                        ' Stored procedures are switched on and the name is generated before any
                        ' source field is copied onto the new icon.
                        ODPNETObj.UseStoredProcedures = True
                        ODPNETObj.StoredProcedureName = ODPNETObj.GenerateStoredProcedureName()
                        ODPNETObj.ColumnLayout = MsSQLObj.ColumnLayout.Clone
                        ODPNETObj.TableName = MsSQLObj.TableName
                        ODPNETObj.CreateTable = MsSQLObj.CreateTable
                        ODPNETObj.Server = MsSQLObj.Server
                        Select Case MsSQLObj.OnPostDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        Select Case MsSQLObj.OnPreDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        ODPNETObj.PostDML = MsSQLObj.PostDML
                        ODPNETObj.PreDML = MsSQLObj.PreDML
                        ODPNETObj.SQLOutputFile = MsSQLObj.SQLOutputFile
                        ODPNETObj.RowsPerTransaction = MsSQLObj.RowsPerTransaction
                        ODPNETObj.Comments = MsSQLObj.Comments
                        ODPNETObj.SignOn = MsSQLObj.SignOn
                        ODPNETObj.Password = MsSQLObj.Password
                        ODPNETObj.DateTimeFormat = MsSQLObj.DateTimeFormat
                        ' A blank MSSQL date format becomes dd-MMM-yyyy; a non-blank one is kept.
                        If ODPNETObj.DateTimeFormat.Trim = "" Then
                            ODPNETObj.DateTimeFormat = "dd-MMM-yyyy"
                        End If

                        ODPNETObj.CommandTimeout = MsSQLObj.CommandTimeout
                        ' The 1800 value is raised to 7200 here too; every other timeout is copied
                        ' unchanged.
                        If ODPNETObj.CommandTimeout = 1800 Then
                            ODPNETObj.CommandTimeout = 7200
                        End If
                        newCRObjIconAlias = MsSQLObj.Alias
                        newCRObjIconName = MsSQLObj.Name
                        DuplicateConnections(MsSQLObj, ODPNETObj)
                        ODPNETObj.FilterCode = MsSQLObj.FilterCode
                        ' All six MSSQL Action values have ODPNET counterparts of the same name.
                        Select Case MsSQLObj.Action
                            Case MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                            Case MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                            Case MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.None
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.None
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                        End Select
                        Select Case MsSQLObj.GenerateSQL
                            Case MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                                ODPNETObj.WhereClause = MsSQLObj.WhereClause
                                ODPNETObj.HavingClause = MsSQLObj.HavingClause
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
                            Case MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.No
                                ODPNETObj.SQLSelect = MsSQLObj.SQLSelect
                        End Select
                        ' Cache settings are cloned from the MSSQL icon.
                        ODPNETObj.CacheObj = MsSQLObj.CacheObj.Clone

                        CRObjectDeletedEvent(MsSQLObj)
                        ODPNETObj.Alias = newCRObjIconAlias
                        ODPNETObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' MSSQL to DBSWITCHER. The new icon records DatabaseType MSSQL, keeps the
                    ' MSSQL ConnectString and Server, and has stored procedures switched off.
                    Case "DBSWITCHER"
                        MsSQLObj = DirectCast(ObjectToConvert, MSSQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DBSWITCHER", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        DBSwitcherObj = newCRObjIcon
                        DBSwitcherObj.DatabaseType = "MSSQL"
                        DBSwitcherObj.UseStoredProcedures = False
                        DBSwitcherObj.ColumnLayout = MsSQLObj.ColumnLayout.Clone
                        DBSwitcherObj.ConnectString = MsSQLObj.ConnectString
                        DBSwitcherObj.TableName = MsSQLObj.TableName
                        DBSwitcherObj.CreateTable = MsSQLObj.CreateTable
                        DBSwitcherObj.Server = MsSQLObj.Server
                        Select Case MsSQLObj.OnPostDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        Select Case MsSQLObj.OnPreDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        DBSwitcherObj.PostDML = MsSQLObj.PostDML
                        DBSwitcherObj.PreDML = MsSQLObj.PreDML
                        DBSwitcherObj.SQLOutputFile = MsSQLObj.SQLOutputFile
                        DBSwitcherObj.RowsPerTransaction = MsSQLObj.RowsPerTransaction
                        DBSwitcherObj.Comments = MsSQLObj.Comments
                        DBSwitcherObj.SignOn = MsSQLObj.SignOn
                        DBSwitcherObj.Password = MsSQLObj.Password
                        DBSwitcherObj.DateTimeFormat = MsSQLObj.DateTimeFormat
                        DBSwitcherObj.CommandTimeout = MsSQLObj.CommandTimeout

                        newCRObjIconAlias = MsSQLObj.Alias
                        newCRObjIconName = MsSQLObj.Name
                        DuplicateConnections(MsSQLObj, DBSwitcherObj)
                        DBSwitcherObj.FilterCode = MsSQLObj.FilterCode
                        ' All six Action values map by name to DBSwitcherActions.
                        Select Case MsSQLObj.Action
                            Case MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.ClearThenInsert
                            Case MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.DeleteOnKeyMatch
                            Case MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.None
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.None
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOrInsertNew
                        End Select
                        Select Case MsSQLObj.GenerateSQL
                            Case MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                                DBSwitcherObj.WhereClause = MsSQLObj.WhereClause
                                DBSwitcherObj.HavingClause = MsSQLObj.HavingClause
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes
                            Case MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.No
                                DBSwitcherObj.SQLSelect = MsSQLObj.SQLSelect
                        End Select
                        DBSwitcherObj.CacheObj = MsSQLObj.CacheObj.Clone

                        CRObjectDeletedEvent(MsSQLObj)
                        DBSwitcherObj.Alias = newCRObjIconAlias
                        DBSwitcherObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' MSSQL to MYSQL copies the full field set, including Server and cloned cache
                    ' settings, with its own date-format default.
                    Case "MYSQL"
                        MsSQLObj = DirectCast(ObjectToConvert, MSSQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MYSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MySQLObj = newCRObjIcon
                        MySQLObj.ColumnLayout = MsSQLObj.ColumnLayout.Clone
                        MySQLObj.TableName = MsSQLObj.TableName
                        MySQLObj.CreateTable = MsSQLObj.CreateTable
                        MySQLObj.Server = MsSQLObj.Server
                        Select Case MsSQLObj.OnPostDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                MySQLObj.OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                MySQLObj.OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                        End Select
                        Select Case MsSQLObj.OnPreDMLFailure
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                                MySQLObj.OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                            Case MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                                MySQLObj.OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                        End Select
                        MySQLObj.PostDML = MsSQLObj.PostDML
                        MySQLObj.PreDML = MsSQLObj.PreDML
                        MySQLObj.SQLOutputFile = MsSQLObj.SQLOutputFile
                        MySQLObj.RowsPerTransaction = MsSQLObj.RowsPerTransaction
                        MySQLObj.Comments = MsSQLObj.Comments
                        MySQLObj.SignOn = MsSQLObj.SignOn
                        MySQLObj.Password = MsSQLObj.Password
                        MySQLObj.DateTimeFormat = MsSQLObj.DateTimeFormat
                        ' A blank date format defaults to yyyy-MM-dd for a MYSQL target, whereas
                        ' the ODPNET targets default to dd-MMM-yyyy.
                        If MySQLObj.DateTimeFormat.Trim = "" Then
                            MySQLObj.DateTimeFormat = "yyyy-MM-dd"
                        End If

                        MySQLObj.CommandTimeout = MsSQLObj.CommandTimeout
                        ' The same 1800-to-7200 rule as in the ODPNET Cases.
                        If MySQLObj.CommandTimeout = 1800 Then
                            MySQLObj.CommandTimeout = 7200
                        End If
                        newCRObjIconAlias = MsSQLObj.Alias
                        newCRObjIconName = MsSQLObj.Name
                        DuplicateConnections(MsSQLObj, MySQLObj)
                        MySQLObj.FilterCode = MsSQLObj.FilterCode
                        ' All six Action values map by name to MySQLActions.
                        Select Case MsSQLObj.Action
                            Case MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.ClearThenInsert
                            Case MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.DeleteOnKeyMatch
                            Case MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.InsertOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.None
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.None
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.UpdateOnly
                            Case MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.UpdateOrInsertNew
                        End Select
                        Select Case MsSQLObj.GenerateSQL
                            Case MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                                MySQLObj.WhereClause = MsSQLObj.WhereClause
                                MySQLObj.HavingClause = MsSQLObj.HavingClause
                                MySQLObj.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.Yes
                            Case MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                MySQLObj.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.No
                                MySQLObj.SQLSelect = MsSQLObj.SQLSelect
                        End Select
                        MySQLObj.CacheObj = MsSQLObj.CacheObj.Clone

                        CRObjectDeletedEvent(MsSQLObj)
                        MySQLObj.Alias = newCRObjIconAlias
                        MySQLObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                End Select
            End If
        End If

        ' SQLBULK source. MYSQL is the only target this block handles.
        If TypeOf ObjectToConvert Is MSSQLBULKCRObjectIcon Then
            ObjectFound = True
            BulkODBCObj = DirectCast(ObjectToConvert, MSSQLBULKCRObjectIcon)
            Capableconversions = BulkODBCObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "MYSQL"
                        BulkODBCObj = DirectCast(ObjectToConvert, MSSQLBULKCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MYSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MySQLObj = newCRObjIcon
                        MySQLObj.ColumnLayout = BulkODBCObj.ColumnLayout.Clone
                        MySQLObj.TableName = BulkODBCObj.TableName
                        MySQLObj.CreateTable = BulkODBCObj.CreateTable
                        ' Server is copied from the bulk icon.
                        MySQLObj.Server = BulkODBCObj.Server
                        Select Case BulkODBCObj.OnPostDMLFailure
                            Case MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                                MySQLObj.OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                            Case MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                                MySQLObj.OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                        End Select
                        Select Case BulkODBCObj.OnPreDMLFailure
                            Case MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                                MySQLObj.OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                            Case MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                                MySQLObj.OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                        End Select
                        MySQLObj.PostDML = BulkODBCObj.PostDML
                        MySQLObj.PreDML = BulkODBCObj.PreDML
                        ' These two values are set from literals rather than read from the bulk
                        ' icon: SQLOutputFile gets an empty string and DateTimeFormat gets
                        ' yyyy-MM-dd.
                        MySQLObj.SQLOutputFile = ""
                        ' RowsPerTransaction is read from the bulk icon here, whereas the
                        ' conversions into SQLBULK write BATCHSIZE and leave RowsPerTransaction
                        ' alone.
                        MySQLObj.RowsPerTransaction = BulkODBCObj.RowsPerTransaction
                        MySQLObj.Comments = BulkODBCObj.Comments
                        MySQLObj.SignOn = BulkODBCObj.SignOn
                        MySQLObj.Password = BulkODBCObj.Password
                        MySQLObj.DateTimeFormat = "yyyy-MM-dd"

                        MySQLObj.CommandTimeout = BulkODBCObj.CommandTimeout
                        ' The 1800-to-7200 rule, written as a single-line If.
                        If MySQLObj.CommandTimeout = 1800 Then MySQLObj.CommandTimeout = 7200
                        newCRObjIconAlias = BulkODBCObj.Alias
                        newCRObjIconName = BulkODBCObj.Name
                        DuplicateConnections(BulkODBCObj, MySQLObj)
                        MySQLObj.FilterCode = BulkODBCObj.FilterCode
                        ' Only ClearThenInsert and InsertOnly are mapped. A bulk icon holding any
                        ' other Action value leaves MySQLObj.Action as AddCRObjectIcon created it.
                        Select Case BulkODBCObj.Action
                            Case MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.ClearThenInsert
                            Case MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.InsertOnly
                        End Select
                        ' Generated SQL is switched on with both clauses set from empty literals
                        ' and a new CacheObject, none of which come from the bulk icon.
                        MySQLObj.WhereClause = ""
                        MySQLObj.HavingClause = ""
                        MySQLObj.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.Yes
                        MySQLObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(BulkODBCObj)
                        MySQLObj.Alias = newCRObjIconAlias
                        MySQLObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                End Select
            End If
        End If

        'ODPNET
        If TypeOf ObjectToConvert Is ODPNETCRObjectIcon Then
            ' ODPNET source. Four target Cases are handled: MSSQL, SQLBULK, ORCL and DBSWITCHER.
            ObjectFound = True
            ODPNETObj = DirectCast(ObjectToConvert, ODPNETCRObjectIcon)
            Capableconversions = ODPNETObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "MSSQL"
                        ODPNETObj = DirectCast(ObjectToConvert, ODPNETCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MSSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MsSQLObj = newCRObjIcon
                        MsSQLObj.ColumnLayout = ODPNETObj.ColumnLayout.Clone
                        MsSQLObj.TableName = ODPNETObj.TableName
                        MsSQLObj.CreateTable = ODPNETObj.CreateTable
                        ' Server is copied from the ODPNET icon.
                        MsSQLObj.Server = ODPNETObj.Server
                        Select Case ODPNETObj.OnPostDMLFailure
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        Select Case ODPNETObj.OnPreDMLFailure
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        MsSQLObj.PostDML = ODPNETObj.PostDML
                        MsSQLObj.PreDML = ODPNETObj.PreDML
                        MsSQLObj.SQLOutputFile = ODPNETObj.SQLOutputFile
                        MsSQLObj.RowsPerTransaction = ODPNETObj.RowsPerTransaction
                        MsSQLObj.Comments = ODPNETObj.Comments
                        MsSQLObj.SignOn = ODPNETObj.SignOn
                        MsSQLObj.Password = ODPNETObj.Password
                        ' Date format and timeout are copied as they are. In this direction there
                        ' is no default date format and no 1800 adjustment.
                        MsSQLObj.DateTimeFormat = ODPNETObj.DateTimeFormat
                        MsSQLObj.CommandTimeout = ODPNETObj.CommandTimeout

                        newCRObjIconAlias = ODPNETObj.Alias
                        newCRObjIconName = ODPNETObj.Name
                        DuplicateConnections(ODPNETObj, MsSQLObj)
                        MsSQLObj.FilterCode = ODPNETObj.FilterCode
                        ' All six ODPNET Action values map by name to MSSQLActions.
                        Select Case ODPNETObj.Action
                            Case ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                            Case ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                            Case ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.None
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.None
                            Case ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                        End Select
                        Select Case ODPNETObj.GenerateSQL
                            Case ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
                                MsSQLObj.WhereClause = ODPNETObj.WhereClause
                                MsSQLObj.HavingClause = ODPNETObj.HavingClause
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                            Case ODPNETCRObjectIcon.ODPNETSQLGenerate.No
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                MsSQLObj.SQLSelect = ODPNETObj.SQLSelect
                        End Select
                        ' Cache settings are cloned from the ODPNET icon.
                        MsSQLObj.CacheObj = ODPNETObj.CacheObj.Clone

                        CRObjectDeletedEvent(ODPNETObj)
                        MsSQLObj.Alias = newCRObjIconAlias
                        MsSQLObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' ODPNET to SQLBULK follows the MSSQL-to-SQLBULK steps, including BATCHSIZE
                    ' and the Action collapse.
                    Case "SQLBULK"
                        ODPNETObj = DirectCast(ObjectToConvert, ODPNETCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "SQLBULK", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        BulkODBCObj = newCRObjIcon
                        BulkODBCObj.ColumnLayout = ODPNETObj.ColumnLayout.Clone
                        BulkODBCObj.TableName = ODPNETObj.TableName
                        BulkODBCObj.CreateTable = ODPNETObj.CreateTable
                        BulkODBCObj.Server = ODPNETObj.Server
                        Select Case ODPNETObj.OnPostDMLFailure
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        Select Case ODPNETObj.OnPreDMLFailure
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        BulkODBCObj.PostDML = ODPNETObj.PostDML
                        BulkODBCObj.PreDML = ODPNETObj.PreDML
                        BulkODBCObj.Comments = ODPNETObj.Comments
                        BulkODBCObj.SignOn = ODPNETObj.SignOn
                        BulkODBCObj.Password = ODPNETObj.Password
                        ' BATCHSIZE takes the ODPNET RowsPerTransaction as text, for example 1000
                        ' becomes 1000.
                        BulkODBCObj.BATCHSIZE = ODPNETObj.RowsPerTransaction.ToString
                        BulkODBCObj.CommandTimeout = ODPNETObj.CommandTimeout

                        newCRObjIconAlias = ODPNETObj.Alias
                        newCRObjIconName = ODPNETObj.Name
                        DuplicateConnections(ODPNETObj, BulkODBCObj)
                        BulkODBCObj.FilterCode = ODPNETObj.FilterCode
                        ' ClearThenInsert is kept; the five other Action values all become
                        ' InsertOnly.
                        Select Case ODPNETObj.Action
                            Case ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
                            Case ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.None
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                        End Select

                        CRObjectDeletedEvent(ODPNETObj)
                        BulkODBCObj.Alias = newCRObjIconAlias
                        BulkODBCObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' ODPNET to ORCL copies the same reduced field set as the ODBC-to-ORCL Case
                    ' and adds a BulkLoadType chosen from Action.
                    Case "ORCL"
                        ODPNETObj = DirectCast(ObjectToConvert, ODPNETCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "ORCL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        OraObj = newCRObjIcon
                        OraObj.ColumnLayout = ODPNETObj.ColumnLayout.Clone
                        OraObj.Tablename = ODPNETObj.TableName
                        OraObj.Comments = ODPNETObj.Comments
                        OraObj.DateMask = "DD-MON-YYYY"
                        ' BulkLoadType depends on Action alone. ClearThenInsert gives TRUNCATE,
                        ' and any other Action, such as UpdateOrInsertNew or None, gives INSERT.
                        If ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert Then
                            OraObj.BulkLoadType = ORCLCRObjectIcon.ORCLLoadTypes.TRUNCATE
                        Else
                            OraObj.BulkLoadType = ORCLCRObjectIcon.ORCLLoadTypes.INSERT
                        End If

                        newCRObjIconAlias = ODPNETObj.Alias
                        newCRObjIconName = ODPNETObj.Name
                        DuplicateConnections(ODPNETObj, OraObj)
                        OraObj.FilterCode = ODPNETObj.FilterCode
                        CRObjectDeletedEvent(ODPNETObj)
                        OraObj.Alias = newCRObjIconAlias
                        OraObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the Command, and CommandLineArgs", MsgBoxStyle.Information, "Information")

                    ' ODPNET to DBSWITCHER records DatabaseType ODPNET and keeps the source's
                    ' ConnectString, Server and cloned cache settings.
                    Case "DBSWITCHER"
                        ODPNETObj = DirectCast(ObjectToConvert, ODPNETCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DBSWITCHER", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        DBSwitcherObj = newCRObjIcon
                        DBSwitcherObj.DatabaseType = "ODPNET"
                        ' The stored-procedure flag is copied from the source rather than forced
                        ' on. A procedure name is still generated either way, before the layout
                        ' and table name are copied.
                        DBSwitcherObj.UseStoredProcedures = ODPNETObj.UseStoredProcedures
                        DBSwitcherObj.StoredProcedureName = DBSwitcherObj.GenerateStoredProcedureName()
                        DBSwitcherObj.ColumnLayout = ODPNETObj.ColumnLayout.Clone
                        DBSwitcherObj.ConnectString = ODPNETObj.ConnectString
                        DBSwitcherObj.TableName = ODPNETObj.TableName
                        DBSwitcherObj.Server = ODPNETObj.Server
                        DBSwitcherObj.CreateTable = ODPNETObj.CreateTable
                        Select Case ODPNETObj.OnPostDMLFailure
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        Select Case ODPNETObj.OnPreDMLFailure
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        DBSwitcherObj.PostDML = ODPNETObj.PostDML
                        DBSwitcherObj.PreDML = ODPNETObj.PreDML
                        DBSwitcherObj.SQLOutputFile = ODPNETObj.SQLOutputFile
                        DBSwitcherObj.RowsPerTransaction = ODPNETObj.RowsPerTransaction
                        DBSwitcherObj.Comments = ODPNETObj.Comments
                        DBSwitcherObj.SignOn = ODPNETObj.SignOn
                        DBSwitcherObj.Password = ODPNETObj.Password
                        DBSwitcherObj.DateTimeFormat = ODPNETObj.DateTimeFormat
                        DBSwitcherObj.CommandTimeout = ODPNETObj.CommandTimeout

                        newCRObjIconAlias = ODPNETObj.Alias
                        newCRObjIconName = ODPNETObj.Name
                        DuplicateConnections(ODPNETObj, DBSwitcherObj)
                        DBSwitcherObj.FilterCode = ODPNETObj.FilterCode
                        ' All six Action values map by name to DBSwitcherActions.
                        Select Case ODPNETObj.Action
                            Case ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.ClearThenInsert
                            Case ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.DeleteOnKeyMatch
                            Case ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.InsertOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.None
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.None
                            Case ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOnly
                            Case ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOrInsertNew
                        End Select
                        Select Case ODPNETObj.GenerateSQL
                            Case ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
                                DBSwitcherObj.WhereClause = ODPNETObj.WhereClause
                                DBSwitcherObj.HavingClause = ODPNETObj.HavingClause
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes
                            Case ODPNETCRObjectIcon.ODPNETSQLGenerate.No
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.No
                                DBSwitcherObj.SQLSelect = ODPNETObj.SQLSelect
                        End Select
                        DBSwitcherObj.CacheObj = ODPNETObj.CacheObj.Clone

                        CRObjectDeletedEvent(ODPNETObj)
                        DBSwitcherObj.Alias = newCRObjIconAlias
                        DBSwitcherObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                End Select
            End If
        End If

        ' MySQL source. Three target Cases are handled: MSSQL, SQLBULK and ODPNET. The MSSQL and
        ' ODPNET targets get a new CacheObject instead of a clone of the MySQL icon's cache, and
        ' SQLBULK gets none.
        If TypeOf ObjectToConvert Is MySQLCRObjectIcon Then
            ObjectFound = True
            MySQLObj = DirectCast(ObjectToConvert, MySQLCRObjectIcon)
            Capableconversions = MySQLObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "MSSQL"
                        MySQLObj = DirectCast(ObjectToConvert, MySQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MSSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MsSQLObj = newCRObjIcon
                        MsSQLObj.ColumnLayout = MySQLObj.ColumnLayout.Clone
                        MsSQLObj.TableName = MySQLObj.TableName
                        MsSQLObj.CreateTable = MySQLObj.CreateTable
                        ' Server is copied from the MySQL icon.
                        MsSQLObj.Server = MySQLObj.Server
                        Select Case MySQLObj.OnPostDMLFailure
                            Case MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        Select Case MySQLObj.OnPreDMLFailure
                            Case MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        MsSQLObj.PostDML = MySQLObj.PostDML
                        MsSQLObj.PreDML = MySQLObj.PreDML
                        MsSQLObj.SQLOutputFile = MySQLObj.SQLOutputFile
                        MsSQLObj.RowsPerTransaction = MySQLObj.RowsPerTransaction
                        MsSQLObj.Comments = MySQLObj.Comments
                        MsSQLObj.SignOn = MySQLObj.SignOn
                        MsSQLObj.Password = MySQLObj.Password
                        ' DateTimeFormat is set from an empty literal rather than copied from the
                        ' MySQL icon.
                        MsSQLObj.DateTimeFormat = ""
                        MsSQLObj.CommandTimeout = MySQLObj.CommandTimeout

                        newCRObjIconAlias = MySQLObj.Alias
                        newCRObjIconName = MySQLObj.Name
                        DuplicateConnections(MySQLObj, MsSQLObj)
                        MsSQLObj.FilterCode = MySQLObj.FilterCode
                        ' All six Action values map by name to MSSQLActions.
                        Select Case MySQLObj.Action
                            Case MySQLCRObjectIcon.MySQLActions.ClearThenInsert
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                            Case MySQLCRObjectIcon.MySQLActions.DeleteOnKeyMatch
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                            Case MySQLCRObjectIcon.MySQLActions.InsertOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                            Case MySQLCRObjectIcon.MySQLActions.None
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.None
                            Case MySQLCRObjectIcon.MySQLActions.UpdateOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                            Case MySQLCRObjectIcon.MySQLActions.UpdateOrInsertNew
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                        End Select
                        Select Case MySQLObj.GenerateSQL
                            Case MySQLCRObjectIcon.MySQLSQLGenerate.Yes
                                MsSQLObj.WhereClause = MySQLObj.WhereClause
                                MsSQLObj.HavingClause = MySQLObj.HavingClause
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                            Case MySQLCRObjectIcon.MySQLSQLGenerate.No
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                MsSQLObj.SQLSelect = MySQLObj.SQLSelect
                        End Select
                        ' A new CacheObject replaces the source cache settings.
                        MsSQLObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(MySQLObj)
                        MsSQLObj.Alias = newCRObjIconAlias
                        MsSQLObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    ' MySQL to SQLBULK, with BATCHSIZE taken from RowsPerTransaction and every
                    ' Action except ClearThenInsert becoming InsertOnly.
                    Case "SQLBULK"
                        MySQLObj = DirectCast(ObjectToConvert, MySQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "SQLBULK", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        BulkODBCObj = newCRObjIcon
                        BulkODBCObj.ColumnLayout = MySQLObj.ColumnLayout.Clone
                        BulkODBCObj.TableName = MySQLObj.TableName
                        BulkODBCObj.CreateTable = MySQLObj.CreateTable
                        BulkODBCObj.Server = MySQLObj.Server
                        Select Case MySQLObj.OnPostDMLFailure
                            Case MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        Select Case MySQLObj.OnPreDMLFailure
                            Case MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        BulkODBCObj.PostDML = MySQLObj.PostDML
                        BulkODBCObj.PreDML = MySQLObj.PreDML
                        BulkODBCObj.Comments = MySQLObj.Comments
                        BulkODBCObj.SignOn = MySQLObj.SignOn
                        BulkODBCObj.Password = MySQLObj.Password
                        ' RowsPerTransaction becomes the BATCHSIZE text, for example 250 becomes
                        ' 250.
                        BulkODBCObj.BATCHSIZE = MySQLObj.RowsPerTransaction.ToString

                        BulkODBCObj.CommandTimeout = MySQLObj.CommandTimeout

                        newCRObjIconAlias = MySQLObj.Alias
                        newCRObjIconName = MySQLObj.Name
                        DuplicateConnections(MySQLObj, BulkODBCObj)
                        BulkODBCObj.FilterCode = MySQLObj.FilterCode
                        ' ClearThenInsert is kept; DeleteOnKeyMatch, InsertOnly, None, UpdateOnly
                        ' and UpdateOrInsertNew all become InsertOnly.
                        Select Case MySQLObj.Action
                            Case MySQLCRObjectIcon.MySQLActions.ClearThenInsert
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
                            Case MySQLCRObjectIcon.MySQLActions.DeleteOnKeyMatch
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MySQLCRObjectIcon.MySQLActions.InsertOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MySQLCRObjectIcon.MySQLActions.None
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MySQLCRObjectIcon.MySQLActions.UpdateOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case MySQLCRObjectIcon.MySQLActions.UpdateOrInsertNew
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                        End Select

                        CRObjectDeletedEvent(MySQLObj)
                        BulkODBCObj.Alias = newCRObjIconAlias
                        BulkODBCObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    Case "ODPNET"
                        MySQLObj = DirectCast(ObjectToConvert, MySQLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "ODPNET", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        ODPNETObj = newCRObjIcon
                        ' Stored procedures are switched on and the name is generated first, as in
                        ' the other ODPNET-target Cases.
                        ODPNETObj.UseStoredProcedures = True
                        ODPNETObj.StoredProcedureName = ODPNETObj.GenerateStoredProcedureName()
                        ODPNETObj.ColumnLayout = MySQLObj.ColumnLayout.Clone
                        ODPNETObj.TableName = MySQLObj.TableName
                        ODPNETObj.CreateTable = MySQLObj.CreateTable
                        ODPNETObj.Server = MySQLObj.Server
                        Select Case MySQLObj.OnPostDMLFailure
                            Case MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        Select Case MySQLObj.OnPreDMLFailure
                            Case MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        ODPNETObj.PostDML = MySQLObj.PostDML
                        ODPNETObj.PreDML = MySQLObj.PreDML
                        ODPNETObj.SQLOutputFile = MySQLObj.SQLOutputFile
                        ODPNETObj.RowsPerTransaction = MySQLObj.RowsPerTransaction
                        ODPNETObj.Comments = MySQLObj.Comments
                        ODPNETObj.SignOn = MySQLObj.SignOn
                        ODPNETObj.Password = MySQLObj.Password
                        ODPNETObj.DateTimeFormat = MySQLObj.DateTimeFormat
                        ' A blank MySQL date format becomes dd-MMM-yyyy; a non-blank one such as
                        ' yyyy-MM-dd is kept.
                        If ODPNETObj.DateTimeFormat.Trim = "" Then
                            ODPNETObj.DateTimeFormat = "dd-MMM-yyyy"
                        End If

                        ODPNETObj.CommandTimeout = MySQLObj.CommandTimeout
                        ' 1800 becomes 7200; any other timeout passes through unchanged.
                        If ODPNETObj.CommandTimeout = 1800 Then
                            ODPNETObj.CommandTimeout = 7200
                        End If
                        newCRObjIconAlias = MySQLObj.Alias
                        newCRObjIconName = MySQLObj.Name
                        DuplicateConnections(MySQLObj, ODPNETObj)
                        ODPNETObj.FilterCode = MySQLObj.FilterCode
                        Select Case MySQLObj.Action
                            Case MySQLCRObjectIcon.MySQLActions.ClearThenInsert
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                            Case MySQLCRObjectIcon.MySQLActions.DeleteOnKeyMatch
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                            Case MySQLCRObjectIcon.MySQLActions.InsertOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                            Case MySQLCRObjectIcon.MySQLActions.None
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.None
                            Case MySQLCRObjectIcon.MySQLActions.UpdateOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                            Case MySQLCRObjectIcon.MySQLActions.UpdateOrInsertNew
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                        End Select
                        Select Case MySQLObj.GenerateSQL
                            Case MySQLCRObjectIcon.MySQLSQLGenerate.Yes
                                ODPNETObj.WhereClause = MySQLObj.WhereClause
                                ODPNETObj.HavingClause = MySQLObj.HavingClause
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
                            Case MySQLCRObjectIcon.MySQLSQLGenerate.No
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.No
                                ODPNETObj.SQLSelect = MySQLObj.SQLSelect
                        End Select
                        ' A new CacheObject, not a clone of the MySQL icon's cache.
                        ODPNETObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(MySQLObj)
                        ODPNETObj.Alias = newCRObjIconAlias
                        ODPNETObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                End Select
            End If
        End If


        ' TDDN source. DB2DOTNET is the only target this block handles. Besides the usual fields,
        ' Server and Database are copied, and once the message is closed the properties are opened
        ' on the new icon.
        If TypeOf ObjectToConvert Is TDDNCRObjectIcon Then
            ObjectFound = True
            TDDNObj = DirectCast(ObjectToConvert, TDDNCRObjectIcon)
            Capableconversions = TDDNObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "DB2DOTNET"
                        TDDNObj = DirectCast(ObjectToConvert, TDDNCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DB2DOTNET", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)
                        DB2NetObj = newCRObjIcon
                        DB2NetObj.ColumnLayout = TDDNObj.ColumnLayout.Clone
                        DB2NetObj.TableName = TDDNObj.TableName
                        DB2NetObj.CreateTable = TDDNObj.CreateTable
                        DB2NetObj.Server = TDDNObj.Server
                        ' Database is carried over together with Server, so the new icon points at
                        ' the same named database.
                        DB2NetObj.Database = TDDNObj.Database
                        Select Case TDDNObj.OnPostDMLFailure
                            Case TDDNCRObjectIcon.TDDNPrePostActions.AbortJob
                                DB2NetObj.OnPostDMLFailure = DB2CRObjectIcon.DB2PrePostActions.AbortJob
                            Case TDDNCRObjectIcon.TDDNPrePostActions.ContinueOn
                                DB2NetObj.OnPostDMLFailure = DB2CRObjectIcon.DB2PrePostActions.ContinueOn
                        End Select
                        Select Case TDDNObj.OnPreDMLFailure
                            Case TDDNCRObjectIcon.TDDNPrePostActions.AbortJob
                                DB2NetObj.OnPreDMLFailure = DB2CRObjectIcon.DB2PrePostActions.AbortJob
                            Case TDDNCRObjectIcon.TDDNPrePostActions.ContinueOn
                                DB2NetObj.OnPreDMLFailure = DB2CRObjectIcon.DB2PrePostActions.ContinueOn
                        End Select
                        DB2NetObj.PostDML = TDDNObj.PostDML
                        DB2NetObj.PreDML = TDDNObj.PreDML
                        DB2NetObj.SQLOutputFile = TDDNObj.SQLOutputFile
                        DB2NetObj.RowsPerTransaction = TDDNObj.RowsPerTransaction
                        DB2NetObj.Comments = TDDNObj.Comments
                        DB2NetObj.SignOn = TDDNObj.SignOn
                        DB2NetObj.Password = TDDNObj.Password
                        DB2NetObj.DateTimeFormat = TDDNObj.DateTimeFormat
                        DB2NetObj.CommandTimeout = TDDNObj.CommandTimeout

                        newCRObjIconAlias = TDDNObj.Alias
                        newCRObjIconName = TDDNObj.Name
                        DuplicateConnections(TDDNObj, DB2NetObj)
                        DB2NetObj.FilterCode = TDDNObj.FilterCode
                        ' All six Action values map by name to DB2Actions.
                        Select Case TDDNObj.Action
                            Case TDDNCRObjectIcon.TDDNActions.ClearThenInsert
                                DB2NetObj.Action = DB2CRObjectIcon.DB2Actions.ClearThenInsert
                            Case TDDNCRObjectIcon.TDDNActions.DeleteOnKeyMatch
                                DB2NetObj.Action = DB2CRObjectIcon.DB2Actions.DeleteOnKeyMatch
                            Case TDDNCRObjectIcon.TDDNActions.InsertOnly
                                DB2NetObj.Action = DB2CRObjectIcon.DB2Actions.InsertOnly
                            Case TDDNCRObjectIcon.TDDNActions.None
                                DB2NetObj.Action = DB2CRObjectIcon.DB2Actions.None
                            Case TDDNCRObjectIcon.TDDNActions.UpdateOnly
                                DB2NetObj.Action = DB2CRObjectIcon.DB2Actions.UpdateOnly
                            Case TDDNCRObjectIcon.TDDNActions.UpdateOrInsertNew
                                DB2NetObj.Action = DB2CRObjectIcon.DB2Actions.UpdateOrInsertNew
                        End Select
                        Select Case TDDNObj.GenerateSQL
                            Case TDDNCRObjectIcon.TDDNSQLGenerate.Yes
                                DB2NetObj.WhereClause = TDDNObj.WhereClause
                                DB2NetObj.HavingClause = TDDNObj.HavingClause
                                DB2NetObj.GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.Yes
                            Case TDDNCRObjectIcon.TDDNSQLGenerate.No
                                DB2NetObj.GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.No
                                DB2NetObj.SQLSelect = TDDNObj.SQLSelect
                        End Select
                        ' A new CacheObject rather than a clone of the TDDN icon's cache.
                        DB2NetObj.CacheObj = New CacheObject
                        CRObjectDeletedEvent(TDDNObj)

                        DB2NetObj.Alias = newCRObjIconAlias
                        DB2NetObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")
                        ' Opens the properties for the new icon using its Name and its Left and
                        ' Top position. The call runs after the message box is dismissed, so the
                        ' user sees the notice first.
                        ShowProperties(False, DB2NetObj, DB2NetObj.Name, DB2NetObj.Left, DB2NetObj.Top)
                End Select

            End If
        End If

        ' TDSP source, converted to DB2PROC. This is the only conversion that copies procedure
        ' settings and parameter values instead of a column layout and table, and it copies no
        ' FilterCode.
        If TypeOf ObjectToConvert Is TDSPCRObjectIcon Then
            ObjectFound = True
            TDSPObj = DirectCast(ObjectToConvert, TDSPCRObjectIcon)
            Capableconversions = TDSPObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "DB2PROC"
                        TDSPObj = DirectCast(ObjectToConvert, TDSPCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DB2PROC", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)
                        DB2Obj = newCRObjIcon
                        ' Server and Database, comments, credentials and timeout are copied as
                        ' they are.
                        DB2Obj.Server = TDSPObj.Server
                        DB2Obj.Database = TDSPObj.Database
                        DB2Obj.Comments = TDSPObj.Comments
                        DB2Obj.SignOn = TDSPObj.SignOn
                        DB2Obj.Password = TDSPObj.Password
                        DB2Obj.CommandTimeout = TDSPObj.CommandTimeout
                        newCRObjIconAlias = TDSPObj.Alias
                        newCRObjIconName = TDSPObj.Name
                        DuplicateConnections(TDSPObj, DB2Obj)
                        ' Execute maps its three values by name. Any other value leaves the
                        ' DB2SPCRObjectIcon setting as AddCRObjectIcon created it.
                        Select Case TDSPObj.Execute
                            Case TDSPCRObjectIcon.TDSPExecute.AfterJob
                                DB2Obj.Execute = DB2SPCRObjectIcon.DB2SPExecute.AfterJob
                            Case TDSPCRObjectIcon.TDSPExecute.BeforeJob
                                DB2Obj.Execute = DB2SPCRObjectIcon.DB2SPExecute.BeforeJob
                            Case TDSPCRObjectIcon.TDSPExecute.WithinSequence
                                DB2Obj.Execute = DB2SPCRObjectIcon.DB2SPExecute.WithinSequence
                        End Select
                        ' Execution order, procedure builder, procedure name and wait time are
                        ' copied directly.
                        DB2Obj.ExecutionOrder = TDSPObj.ExecutionOrder
                        DB2Obj.ProcedureBuilder = TDSPObj.ProcedureBuilder
                        DB2Obj.ProcedureName = TDSPObj.ProcedureName
                        DB2Obj.WaitTime = TDSPObj.WaitTime
                        Dim p As SPParameter
                        ' Each SPParameter is cloned and appended to the new icon's
                        ' ParameterValues in the source order. An empty source list adds nothing,
                        ' and any entries the new icon already holds stay ahead of the copies.
                        For Each p In TDSPObj.ParameterValues
                            DB2Obj.ParameterValues.Add(p.Clone)
                        Next

                        CRObjectDeletedEvent(TDSPObj)

                        DB2Obj.Alias = newCRObjIconAlias
                        DB2Obj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")
                        ' Opens the properties for the new DB2PROC icon, in the same way as the
                        ' TDDN Case.
                        ShowProperties(False, DB2Obj, DB2Obj.Name, DB2Obj.Left, DB2Obj.Top)
                End Select
            End If
        End If

        ' TDFL source, converted to DB2BULK. The new icon receives file, format and load settings
        ' as well as the usual connection fields.
        If TypeOf ObjectToConvert Is TDFLCRObjectIcon Then
            ObjectFound = True
            TDFLObj = DirectCast(ObjectToConvert, TDFLCRObjectIcon)
            Capableconversions = TDFLObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "DB2BULK"
                        TDFLObj = DirectCast(ObjectToConvert, TDFLCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DB2BULK", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)
                        BulkDB2Obj = newCRObjIcon
                        BulkDB2Obj.ColumnLayout = TDFLObj.ColumnLayout.Clone
                        BulkDB2Obj.TableName = TDFLObj.TableName
                        BulkDB2Obj.CreateTable = TDFLObj.CreateTable
                        BulkDB2Obj.Server = TDFLObj.Server
                        BulkDB2Obj.Database = TDFLObj.Database
                        BulkDB2Obj.SignOn = TDFLObj.SignOn
                        BulkDB2Obj.Password = TDFLObj.Password
                        BulkDB2Obj.CommandTimeout = TDFLObj.CommandTimeout
                        ' ConnectStringOtherParams is copied as is, together with Server,
                        ' Database, credentials and timeout.
                        BulkDB2Obj.ConnectStringOtherParams = TDFLObj.ConnectStringOtherParams

                        ' Control file, load file and output log file paths move across unchanged.
                        BulkDB2Obj.ControlFile = TDFLObj.ControlFile
                        ' WarningCount takes the TDFL ErrorLimit, so a source limit of 50 becomes
                        ' a warning count of 50.
                        BulkDB2Obj.WarningCount = TDFLObj.ErrorLimit
                        BulkDB2Obj.LoadFile = TDFLObj.LoadFile
                        BulkDB2Obj.OutputLogFile = TDFLObj.OutputLogFile

                        ' DateTimeFormat, VBNetDateFormat and WorkingDirectory are copied
                        ' unchanged, and DB2DateFormat is filled from the TDFL icon's own
                        ' date-format property.
                        BulkDB2Obj.DateTimeFormat = TDFLObj.DateTimeFormat
                        BulkDB2Obj.DB2DateFormat = TDFLObj.TeradataDateFormat
                        BulkDB2Obj.VBNetDateFormat = TDFLObj.VBNetDateFormat
                        BulkDB2Obj.WorkingDirectory = TDFLObj.WorkingDirectory
                        BulkDB2Obj.PostDML = TDFLObj.PostDML
                        BulkDB2Obj.PreDML = TDFLObj.PreDML
                        BulkDB2Obj.Comments = TDFLObj.Comments
                        ' DecimalCharacter, RowCount and StringColumnWrapper are fixed at Period,
                        ' 0 and DoubleQuote.
                        BulkDB2Obj.DecimalCharacter = DB2BulkCRObjectIcon.DB2BulkDecimalCharacters.Period
                        BulkDB2Obj.RowCount = 0
                        BulkDB2Obj.StringColumnWrapper = DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters.DoubleQuote
                        ' The restart flag is inverted into AutoTerminateOnError.
                        ' SupportRestarting OFF turns auto-terminate On, and any other
                        ' SupportRestarting value turns it Off.
                        If TDFLObj.SupportRestarting = TDFLCRObjectIcon.TDFLSupportRestarting.OFF Then
                            BulkDB2Obj.AutoTerminateOnError = DB2BulkCRObjectIcon.DB2BulkAutoTerminateOnError.On
                        Else
                            BulkDB2Obj.AutoTerminateOnError = DB2BulkCRObjectIcon.DB2BulkAutoTerminateOnError.Off
                        End If


                        ' The delimiter string is matched against four values: comma, asterisk,
                        ' pipe and tab. Anything else, for example a semicolon, falls back to
                        ' Comma, so the new icon never ends up without a delimiter choice.
                        Select Case TDFLObj.DelimiterChar
                            Case ","
                                BulkDB2Obj.ColumnDelimter = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Comma
                            Case "*"
                                BulkDB2Obj.ColumnDelimter = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Star
                            Case "|"
                                BulkDB2Obj.ColumnDelimter = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Pipe
                            Case vbTab.ToString()
                                BulkDB2Obj.ColumnDelimter = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Tab
                            Case Else
                                BulkDB2Obj.ColumnDelimter = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Comma
                        End Select
                        ' Pre and post failure handling map by name; other values leave the
                        ' DB2BULK setting as it was created.
                        Select Case TDFLObj.OnPostDMLFailure
                            Case TDFLCRObjectIcon.TDFLPrePostActions.AbortJob
                                BulkDB2Obj.OnPostDMLFailure = DB2BulkCRObjectIcon.DB2BulkPrePostActions.AbortJob
                            Case TDFLCRObjectIcon.TDFLPrePostActions.ContinueOn
                                BulkDB2Obj.OnPostDMLFailure = DB2BulkCRObjectIcon.DB2BulkPrePostActions.ContinueOn
                        End Select
                        Select Case TDFLObj.OnPreDMLFailure
                            Case TDFLCRObjectIcon.TDFLPrePostActions.AbortJob
                                BulkDB2Obj.OnPreDMLFailure = DB2BulkCRObjectIcon.DB2BulkPrePostActions.AbortJob
                            Case TDFLCRObjectIcon.TDFLPrePostActions.ContinueOn
                                BulkDB2Obj.OnPreDMLFailure = DB2BulkCRObjectIcon.DB2BulkPrePostActions.ContinueOn
                        End Select

                        newCRObjIconAlias = TDFLObj.Alias
                        newCRObjIconName = TDFLObj.Name
                        DuplicateConnections(TDFLObj, BulkDB2Obj)
                        BulkDB2Obj.FilterCode = TDFLObj.FilterCode
                        ' Only ClearThenInsert and InsertOnly are mapped; another value would
                        ' leave the new icon's initial Action.
                        Select Case TDFLObj.Action
                            Case TDFLCRObjectIcon.TDFLActions.ClearThenInsert
                                BulkDB2Obj.Action = DB2BulkCRObjectIcon.DB2BulkActions.ClearThenInsert
                            Case TDFLCRObjectIcon.TDFLActions.InsertOnly
                                BulkDB2Obj.Action = DB2BulkCRObjectIcon.DB2BulkActions.InsertOnly
                        End Select

                        CRObjectDeletedEvent(TDFLObj)

                        BulkDB2Obj.Alias = newCRObjIconAlias
                        BulkDB2Obj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")
                        ' Opens the properties for the new DB2BULK icon after the message is
                        ' closed.
                        ShowProperties(False, BulkDB2Obj, BulkDB2Obj.Name, BulkDB2Obj.Left, BulkDB2Obj.Top)
                End Select
            End If
        End If

        ' PROV source. Five target Cases are handled: MYSQL, MSSQL, SQLBULK, ODPNET and
        ' DBSWITCHER, and each copies Server from the PROV icon. The four Cases other than SQLBULK
        ' give the new icon a new CacheObject.
        If TypeOf ObjectToConvert Is PROVCRObjectIcon Then
            ObjectFound = True
            PROVObj = DirectCast(ObjectToConvert, PROVCRObjectIcon)
            Capableconversions = PROVObj.GetCapableConversions
            ConvertDialog = New ConvertObjectTo(Capableconversions)
            ConvertDialog.ShowDialog()
            If ConvertDialog.Status Then
                Select Case ConvertDialog.SelectedType
                    Case "MYSQL"
                        PROVObj = DirectCast(ObjectToConvert, PROVCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MYSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MySQLObj = newCRObjIcon
                        MySQLObj.ColumnLayout = PROVObj.ColumnLayout.Clone
                        MySQLObj.TableName = PROVObj.TableName
                        MySQLObj.CreateTable = PROVObj.CreateTable
                        MySQLObj.Server = PROVObj.Server
                        Select Case PROVObj.OnPostDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                MySQLObj.OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                MySQLObj.OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                        End Select
                        Select Case PROVObj.OnPreDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                MySQLObj.OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                MySQLObj.OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.ContinueOn
                        End Select
                        MySQLObj.PostDML = PROVObj.PostDML
                        MySQLObj.PreDML = PROVObj.PreDML
                        MySQLObj.SQLOutputFile = PROVObj.SQLOutputFile
                        MySQLObj.RowsPerTransaction = PROVObj.RowsPerTransaction
                        MySQLObj.Comments = PROVObj.Comments
                        MySQLObj.SignOn = PROVObj.SignOn
                        MySQLObj.Password = PROVObj.Password
                        ' DateTimeFormat is fixed at yyyy-MM-dd whatever the PROV value was, and
                        ' CommandTimeout is copied without the 1800 adjustment.
                        MySQLObj.DateTimeFormat = "yyyy-MM-dd"

                        MySQLObj.CommandTimeout = PROVObj.CommandTimeout

                        newCRObjIconAlias = PROVObj.Alias
                        newCRObjIconName = PROVObj.Name
                        DuplicateConnections(PROVObj, MySQLObj)
                        MySQLObj.FilterCode = PROVObj.FilterCode
                        ' All six Action values map by name to MySQLActions.
                        Select Case PROVObj.Action
                            Case PROVCRObjectIcon.PROVActions.ClearThenInsert
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.ClearThenInsert
                            Case PROVCRObjectIcon.PROVActions.DeleteOnKeyMatch
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.DeleteOnKeyMatch
                            Case PROVCRObjectIcon.PROVActions.InsertOnly
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.None
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.None
                            Case PROVCRObjectIcon.PROVActions.UpdateOnly
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.UpdateOnly
                            Case PROVCRObjectIcon.PROVActions.UpdateOrInsertNew
                                MySQLObj.Action = MySQLCRObjectIcon.MySQLActions.UpdateOrInsertNew
                        End Select
                        Select Case PROVObj.GenerateSQL
                            Case PROVCRObjectIcon.PROVSQLGenerate.Yes
                                MySQLObj.WhereClause = PROVObj.WhereClause
                                MySQLObj.HavingClause = PROVObj.HavingClause
                                MySQLObj.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.Yes
                            Case PROVCRObjectIcon.PROVSQLGenerate.No
                                MySQLObj.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.No
                                MySQLObj.SQLSelect = PROVObj.SQLSelect
                        End Select
                        MySQLObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(PROVObj)
                        MySQLObj.Alias = newCRObjIconAlias
                        MySQLObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    Case "MSSQL"
                        PROVObj = DirectCast(ObjectToConvert, PROVCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "MSSQL", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        MsSQLObj = newCRObjIcon
                        MsSQLObj.ColumnLayout = PROVObj.ColumnLayout.Clone
                        MsSQLObj.TableName = PROVObj.TableName
                        MsSQLObj.CreateTable = PROVObj.CreateTable
                        MsSQLObj.Server = PROVObj.Server
                        Select Case PROVObj.OnPostDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                MsSQLObj.OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        Select Case PROVObj.OnPreDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                MsSQLObj.OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.ContinueOn
                        End Select
                        MsSQLObj.PostDML = PROVObj.PostDML
                        MsSQLObj.PreDML = PROVObj.PreDML
                        MsSQLObj.SQLOutputFile = PROVObj.SQLOutputFile
                        MsSQLObj.RowsPerTransaction = PROVObj.RowsPerTransaction
                        MsSQLObj.Comments = PROVObj.Comments
                        MsSQLObj.SignOn = PROVObj.SignOn
                        MsSQLObj.Password = PROVObj.Password
                        ' Date format and timeout are copied unchanged for the MSSQL target.
                        MsSQLObj.DateTimeFormat = PROVObj.DateTimeFormat
                        MsSQLObj.CommandTimeout = PROVObj.CommandTimeout

                        newCRObjIconAlias = PROVObj.Alias
                        newCRObjIconName = PROVObj.Name
                        DuplicateConnections(PROVObj, MsSQLObj)
                        MsSQLObj.FilterCode = PROVObj.FilterCode
                        ' All six Action values map by name to MSSQLActions.
                        Select Case PROVObj.Action
                            Case PROVCRObjectIcon.PROVActions.ClearThenInsert
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.ClearThenInsert
                            Case PROVCRObjectIcon.PROVActions.DeleteOnKeyMatch
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.DeleteOnKeyMatch
                            Case PROVCRObjectIcon.PROVActions.InsertOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.None
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.None
                            Case PROVCRObjectIcon.PROVActions.UpdateOnly
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOnly
                            Case PROVCRObjectIcon.PROVActions.UpdateOrInsertNew
                                MsSQLObj.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
                        End Select
                        Select Case PROVObj.GenerateSQL
                            Case PROVCRObjectIcon.PROVSQLGenerate.Yes
                                MsSQLObj.WhereClause = PROVObj.WhereClause
                                MsSQLObj.HavingClause = PROVObj.HavingClause
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
                            Case PROVCRObjectIcon.PROVSQLGenerate.No
                                MsSQLObj.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                                MsSQLObj.SQLSelect = PROVObj.SQLSelect
                        End Select
                        ' A new CacheObject rather than a clone of the PROV icon's cache.
                        MsSQLObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(PROVObj)
                        MsSQLObj.Alias = newCRObjIconAlias
                        MsSQLObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    Case "SQLBULK"
                        PROVObj = DirectCast(ObjectToConvert, PROVCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "SQLBULK", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        BulkODBCObj = newCRObjIcon
                        BulkODBCObj.ColumnLayout = PROVObj.ColumnLayout.Clone
                        BulkODBCObj.TableName = PROVObj.TableName
                        BulkODBCObj.CreateTable = PROVObj.CreateTable
                        BulkODBCObj.Server = PROVObj.Server
                        Select Case PROVObj.OnPostDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                BulkODBCObj.OnPostDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        Select Case PROVObj.OnPreDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                BulkODBCObj.OnPreDMLFailure = MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.ContinueOn
                        End Select
                        BulkODBCObj.PostDML = PROVObj.PostDML
                        BulkODBCObj.PreDML = PROVObj.PreDML
                        BulkODBCObj.Comments = PROVObj.Comments
                        BulkODBCObj.SignOn = PROVObj.SignOn
                        BulkODBCObj.Password = PROVObj.Password
                        ' BATCHSIZE takes the PROV RowsPerTransaction as text.
                        BulkODBCObj.BATCHSIZE = PROVObj.RowsPerTransaction.ToString
                        BulkODBCObj.CommandTimeout = PROVObj.CommandTimeout

                        newCRObjIconAlias = PROVObj.Alias
                        newCRObjIconName = PROVObj.Name
                        DuplicateConnections(PROVObj, BulkODBCObj)
                        BulkODBCObj.FilterCode = PROVObj.FilterCode
                        ' As in the other SQLBULK Cases, only ClearThenInsert keeps its meaning
                        ' and every other Action becomes InsertOnly.
                        Select Case PROVObj.Action
                            Case PROVCRObjectIcon.PROVActions.ClearThenInsert
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
                            Case PROVCRObjectIcon.PROVActions.DeleteOnKeyMatch
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.InsertOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.None
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.UpdateOnly
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.UpdateOrInsertNew
                                BulkODBCObj.Action = MSSQLBULKCRObjectIcon.MSSQLBULKActions.InsertOnly
                        End Select

                        CRObjectDeletedEvent(PROVObj)
                        BulkODBCObj.Alias = newCRObjIconAlias
                        BulkODBCObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    Case "ODPNET"
                        PROVObj = DirectCast(ObjectToConvert, PROVCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "ODPNET", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        ODPNETObj = newCRObjIcon
                        ' Stored procedures are switched on and the name is generated before the
                        ' PROV fields are copied.
                        ODPNETObj.UseStoredProcedures = True
                        ODPNETObj.StoredProcedureName = ODPNETObj.GenerateStoredProcedureName()
                        ODPNETObj.ColumnLayout = PROVObj.ColumnLayout.Clone
                        ODPNETObj.TableName = PROVObj.TableName
                        ODPNETObj.CreateTable = PROVObj.CreateTable
                        ODPNETObj.Server = PROVObj.Server
                        Select Case PROVObj.OnPostDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                ODPNETObj.OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        Select Case PROVObj.OnPreDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                ODPNETObj.OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.ContinueOn
                        End Select
                        ODPNETObj.PostDML = PROVObj.PostDML
                        ODPNETObj.PreDML = PROVObj.PreDML
                        ODPNETObj.SQLOutputFile = PROVObj.SQLOutputFile
                        ODPNETObj.RowsPerTransaction = PROVObj.RowsPerTransaction
                        ODPNETObj.Comments = PROVObj.Comments
                        ODPNETObj.SignOn = PROVObj.SignOn
                        ODPNETObj.Password = PROVObj.Password
                        ODPNETObj.DateTimeFormat = PROVObj.DateTimeFormat
                        ' A blank PROV date format becomes dd-MMM-yyyy.
                        If ODPNETObj.DateTimeFormat.Trim = "" Then
                            ODPNETObj.DateTimeFormat = "dd-MMM-yyyy"
                        End If

                        ODPNETObj.CommandTimeout = PROVObj.CommandTimeout
                        ' 1800 is raised to 7200, matching the other ODPNET-target Cases.
                        If ODPNETObj.CommandTimeout = 1800 Then
                            ODPNETObj.CommandTimeout = 7200
                        End If
                        newCRObjIconAlias = PROVObj.Alias
                        newCRObjIconName = PROVObj.Name
                        DuplicateConnections(PROVObj, ODPNETObj)
                        ODPNETObj.FilterCode = PROVObj.FilterCode
                        Select Case PROVObj.Action
                            Case PROVCRObjectIcon.PROVActions.ClearThenInsert
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.ClearThenInsert
                            Case PROVCRObjectIcon.PROVActions.DeleteOnKeyMatch
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch
                            Case PROVCRObjectIcon.PROVActions.InsertOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.None
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.None
                            Case PROVCRObjectIcon.PROVActions.UpdateOnly
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOnly
                            Case PROVCRObjectIcon.PROVActions.UpdateOrInsertNew
                                ODPNETObj.Action = ODPNETCRObjectIcon.ODPNETActions.UpdateOrInsertNew
                        End Select
                        Select Case PROVObj.GenerateSQL
                            Case PROVCRObjectIcon.PROVSQLGenerate.Yes
                                ODPNETObj.WhereClause = PROVObj.WhereClause
                                ODPNETObj.HavingClause = PROVObj.HavingClause
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
                            Case PROVCRObjectIcon.PROVSQLGenerate.No
                                ODPNETObj.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.No
                                ODPNETObj.SQLSelect = PROVObj.SQLSelect
                        End Select
                        ODPNETObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(PROVObj)
                        ODPNETObj.Alias = newCRObjIconAlias
                        ODPNETObj.Name = newCRObjIconName
                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                    Case "DBSWITCHER"
                        PROVObj = DirectCast(ObjectToConvert, PROVCRObjectIcon)
                        newLargeIcon = ObjectToConvert.LargeIconImages
                        newSmallIcon = ObjectToConvert.SmallIconImages
                        If ObjectToConvert.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons Then
                            SmallViewiconedit = False
                        Else
                            SmallViewiconedit = True
                        End If
                        newCRObjIcon = AddCRObjectIcon(newLargeIcon, newSmallIcon, SmallViewiconedit, "DBSWITCHER", ObjectToConvert.GetScreenPoint.X, ObjectToConvert.GetScreenPoint.Y)

                        DBSwitcherObj = newCRObjIcon
                        ' For a PROV source the DBSWITCHER icon records DatabaseType ODPNET and
                        ' has stored procedures switched on, with the procedure name generated
                        ' before any field is copied.
                        DBSwitcherObj.DatabaseType = "ODPNET"
                        DBSwitcherObj.UseStoredProcedures = True
                        DBSwitcherObj.StoredProcedureName = DBSwitcherObj.GenerateStoredProcedureName()
                        DBSwitcherObj.ColumnLayout = PROVObj.ColumnLayout.Clone
                        ' ConnectString, TableName, Server and CreateTable come straight from the
                        ' PROV icon.
                        DBSwitcherObj.ConnectString = PROVObj.ConnectString
                        DBSwitcherObj.TableName = PROVObj.TableName
                        DBSwitcherObj.Server = PROVObj.Server
                        DBSwitcherObj.CreateTable = PROVObj.CreateTable
                        Select Case PROVObj.OnPostDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                DBSwitcherObj.OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        Select Case PROVObj.OnPreDMLFailure
                            Case PROVCRObjectIcon.PROVPrePostActions.AbortJob
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob
                            Case PROVCRObjectIcon.PROVPrePostActions.ContinueOn
                                DBSwitcherObj.OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.ContinueOn
                        End Select
                        DBSwitcherObj.PostDML = PROVObj.PostDML
                        DBSwitcherObj.PreDML = PROVObj.PreDML
                        DBSwitcherObj.SQLOutputFile = PROVObj.SQLOutputFile
                        DBSwitcherObj.RowsPerTransaction = PROVObj.RowsPerTransaction
                        DBSwitcherObj.Comments = PROVObj.Comments
                        DBSwitcherObj.SignOn = PROVObj.SignOn
                        DBSwitcherObj.Password = PROVObj.Password
                        DBSwitcherObj.DateTimeFormat = PROVObj.DateTimeFormat
                        DBSwitcherObj.CommandTimeout = PROVObj.CommandTimeout

                        newCRObjIconAlias = PROVObj.Alias
                        newCRObjIconName = PROVObj.Name
                        DuplicateConnections(PROVObj, DBSwitcherObj)
                        DBSwitcherObj.FilterCode = PROVObj.FilterCode
                        ' All six Action values map by name to DBSwitcherActions.
                        Select Case PROVObj.Action
                            Case PROVCRObjectIcon.PROVActions.ClearThenInsert
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.ClearThenInsert
                            Case PROVCRObjectIcon.PROVActions.DeleteOnKeyMatch
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.DeleteOnKeyMatch
                            Case PROVCRObjectIcon.PROVActions.InsertOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.InsertOnly
                            Case PROVCRObjectIcon.PROVActions.None
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.None
                            Case PROVCRObjectIcon.PROVActions.UpdateOnly
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOnly
                            Case PROVCRObjectIcon.PROVActions.UpdateOrInsertNew
                                DBSwitcherObj.Action = DBSwitcherCRObjectIcon.DBSwitcherActions.UpdateOrInsertNew
                        End Select
                        Select Case PROVObj.GenerateSQL
                            Case PROVCRObjectIcon.PROVSQLGenerate.Yes
                                DBSwitcherObj.WhereClause = PROVObj.WhereClause
                                DBSwitcherObj.HavingClause = PROVObj.HavingClause
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes
                            Case PROVCRObjectIcon.PROVSQLGenerate.No
                                DBSwitcherObj.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.No
                                DBSwitcherObj.SQLSelect = PROVObj.SQLSelect
                        End Select
                        ' A new CacheObject, as in the other PROV Cases apart from SQLBULK.
                        DBSwitcherObj.CacheObj = New CacheObject

                        CRObjectDeletedEvent(PROVObj)
                        DBSwitcherObj.Alias = newCRObjIconAlias
                        DBSwitcherObj.Name = newCRObjIconName

                        MsgBox("Conversion complete.  Please review the properties carefully, especially properties such as the ServerName, and Signon properties", MsgBoxStyle.Information, "Information")

                End Select
            End If
        End If
        ' Shown only when none of the nine type tests matched. An icon that matched but whose
        ' dialog was cancelled, or whose chosen key had no Case, never reaches this message.
        If ObjectFound = False Then
            MsgBox("No conversions are currently available for this object", MsgBoxStyle.Information, "Information")
        End If
    End Sub
End Class
End Namespace
