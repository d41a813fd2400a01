' Applies the choices made in a create-table wizard to the output object picked on its first page,
' and runs when the Options page is left with Next. The handler takes the column layout from the
' field-structure grid, optionally rewrites each field's Tag as a Return expression, and then
' copies that layout and the connection fields typed into the form onto whichever output icon type
' m_SelectedObject holds. The per-type copy is a chain of independent TypeOf checks rather than
' ElseIf, and each branch writes the property set that icon type exposes. Database-switch icons
' can also receive a freshly built connect string after a Yes/No prompt. The outcome is left in
' m_Status and m_CancelClose for the rest of the wizard to act on.
Imports System.IO
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports XDoc.AldaZo
Imports XDoc.AldaZo.PrintText.PrintTextSupport
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports VIS.Gui.Wizard
Imports GarviTec.DBFavoritesBookshelf.DBFavoritesBookshelf
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics


Namespace AldaZo

    Partial Public Class CreateTableWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Handles the Options page closing through Next; sender and e are not read. The work
        ''' splits three ways: no object selected cancels and keeps the wizard open, overwrite
        ''' unchecked finishes without touching the object, and overwrite checked pushes the grid
        ''' layout and form fields onto the selected object. The early Exit Sub in the first case
        ''' skips the final m_CancelClose reset, which is how the cancel request survives.
        ''' </summary>
        Private Sub Options_CloseFromNext(ByVal sender As Object, ByVal e As PageEventArgs) Handles Options.CloseFromNext

            ' Assigned only in the two database-switch branches, from one of the
            ' Build...ConnectString helpers, and then written straight to the icon's
            ' ConnectString.
            Dim strConnect As String
            ' Holds the switch icon's DatabaseType, normalised so "MSSQL" becomes the MSSQLBulk
            ' enum name; it picks which connect-string builder runs.
            Dim ServerType As String
            ' Layout that every branch below assigns to ColumnLayout; it comes from the grid, or
            ' is a new empty structure when the grid has none.
            Dim fldLayout As CRFs.CRStructure.CRFileStructure
            ' Loop variable for the automap pass, declared here and reused for each field in
            ' fldLayout.
            Dim fld As CRFs.CRStructure.FileStructure

            ' Every update needs a selected output object; when none is set the Else at the bottom
            ' reports it and cancels.
            If Not m_SelectedObject Is Nothing Then

                ' The grid's FileStructure is what the user saw and edited on earlier pages, so it
                ' becomes the new layout for the object.
                fldLayout = m_FsGrid.FileStructure
                ' The fallback means ColumnLayout is never assigned Nothing below, and the automap
                ' loop simply does nothing on an empty layout.
                If fldLayout Is Nothing Then fldLayout = New CRFs.CRStructure.CRFileStructure

                ' Only with overwrite checked is anything written to the selected object;
                ' unchecked, the object keeps its layout and connection settings and the status
                ' records that no update happened.
                If chkOverwrite.Checked Then
                    ' The status is set before the copying starts, so it reads FinishedUpdate
                    ' whichever icon type branch runs, including a type that matches none of the
                    ' checks below.
                    m_Status = StatusTypes.FinishedUpdate

                    ' Set Code to Tag if Automap selected
                    If Me.chkAutomap.Checked Then
                        ' Walks every field in the layout and derives its Code from its Tag;
                        ' fields with no usable Tag keep whatever Code they already had.
                        For Each fld In fldLayout
                            ' A Nothing Tag is skipped first so the Trim call on the next line
                            ' cannot run on a null reference.
                            If Not fld.Tag Is Nothing Then
                                ' Tags that are empty or only spaces are treated as no mapping;
                                ' for example a Tag of "   " trims to "" and leaves Code
                                ' unchanged.
                                If fld.Tag.Trim <> "" Then
                                    ' InStr finds "Return " anywhere in the tag, not just at its
                                    ' start, so a tag that already contains a full expression such
                                    ' as "If x Then Return a" is used as it stands.
                                    If InStr(fld.Tag, "Return ") > 0 Then
                                        ' The tag already holds a Return statement, so it is
                                        ' copied to Code without change.
                                        fld.Code = fld.Tag
                                    Else
                                        ' A bare tag is turned into a return expression; a Tag of
                                        ' "CustName" gives the Code "Return CustName".
                                        fld.Code = "Return " & fld.Tag
                                    End If
                                End If
                            End If
                        Next
                    Else

                        ' if automapping is not selected - don't change the code on the object.
                        ' A user should be able to enter code and want to keep it on an object
                        ' and apply it to multiple objects. 
                        SyncCodeWithOriginalFileStructure(fldLayout)
                    End If

                    ' Each TypeOf test stands alone rather than forming an ElseIf chain, so an
                    ' object matching more than one type would be updated by every matching block.
                    ' This block and the three after it only replace the column layout and
                    ' resynchronise join files; no connection fields are copied for these types.
                    If TypeOf m_SelectedObject Is TextCRObjectIcon Then
                        ' The layout must be assigned before SyncronizeJoinFileStructures on the
                        ' next line, since that call brings join files in line with the new
                        ' layout.
                        CType(m_SelectedObject, TextCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, TextCRObjectIcon).SyncronizeJoinFileStructures()
                    End If
                    ' Same two steps as the block above: new layout first, then join-file
                    ' synchronisation, with no connection fields.
                    If TypeOf m_SelectedObject Is PerfBookCRObjectIcon Then
                        CType(m_SelectedObject, PerfBookCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, PerfBookCRObjectIcon).SyncronizeJoinFileStructures()
                    End If
                    ' Layout then join synchronisation only; this type takes nothing from the
                    ' connection text boxes or the create-table options.
                    If TypeOf m_SelectedObject Is HashCRObjectIcon Then
                        CType(m_SelectedObject, HashCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, HashCRObjectIcon).SyncronizeJoinFileStructures()
                    End If
                    ' Layout then join synchronisation only, like the three blocks before it; no
                    ' connection or create-table values are written.
                    If TypeOf m_SelectedObject Is ORCLCRObjectIcon Then
                        CType(m_SelectedObject, ORCLCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, ORCLCRObjectIcon).SyncronizeJoinFileStructures()
                    End If
                    ' This type takes connection details but no create-table settings, so its
                    ' CreateTable and DropTable are left as they were regardless of
                    ' chkRunEveryJobRun.
                    If TypeOf m_SelectedObject Is NZBULKCRObjectIcon Then
                        CType(m_SelectedObject, NZBULKCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, NZBULKCRObjectIcon).SyncronizeJoinFileStructures()
                        ' The DSN combo box is reused per type: here its text becomes the driver
                        ' name, while ODBC treats it as a data source name and OLEDB, Excel and
                        ' Access as a provider.
                        CType(m_SelectedObject, NZBULKCRObjectIcon).OleDbDriverName = Me.cboDSNList.Text
                        CType(m_SelectedObject, NZBULKCRObjectIcon).Tablename = Me.txtTableName.Text
                        ' For this type the catalog text box feeds the Database property rather
                        ' than a Catalog property.
                        CType(m_SelectedObject, NZBULKCRObjectIcon).Database = txtCatalog.Text
                        CType(m_SelectedObject, NZBULKCRObjectIcon).Server = txtServer.Text
                        CType(m_SelectedObject, NZBULKCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, NZBULKCRObjectIcon).Password = Me.txtPassword.Text
                        ' Extra connect-string parameters are passed through verbatim from the
                        ' form; nothing here parses or checks them.
                        CType(m_SelectedObject, NZBULKCRObjectIcon).OtherConnectStringParams = Me.txtOtherConnectStringParams.Text
                    End If
                    ' ODBC output has no server or catalog property here; the connection is named
                    ' by the DSN plus table, sign-on, password and extra parameters.
                    If TypeOf m_SelectedObject Is ODBCCRObjectIcon Then
                        CType(m_SelectedObject, ODBCCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, ODBCCRObjectIcon).SyncronizeJoinFileStructures()
                        ' The DSN list text is copied as typed or chosen, including an empty
                        ' string when nothing is selected.
                        CType(m_SelectedObject, ODBCCRObjectIcon).DataSourceName = Me.cboDSNList.Text
                        CType(m_SelectedObject, ODBCCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, ODBCCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, ODBCCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, ODBCCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' With chkRunEveryJobRun checked the object stores the SQL from the text
                        ' box and the drop-table choice; unchecked, both are cleared so no create
                        ' statement stays on the object from an earlier run of the wizard.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, ODBCCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, ODBCCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            ' An empty CreateTable together with DropTable False is the cleared
                            ' state used by every branch that handles these two properties.
                            CType(m_SelectedObject, ODBCCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, ODBCCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' OLEDB output takes the combo box as the data provider and gets both Catalog
                    ' and Server from the form, unlike ODBC.
                    If TypeOf m_SelectedObject Is OLEDBCRObjectIcon Then
                        CType(m_SelectedObject, OLEDBCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, OLEDBCRObjectIcon).SyncronizeJoinFileStructures()
                        ' Provider text is copied as it appears in the combo box; no lookup or
                        ' validation is done at this point.
                        CType(m_SelectedObject, OLEDBCRObjectIcon).DataProvider = Me.cboDSNList.Text
                        CType(m_SelectedObject, OLEDBCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, OLEDBCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, OLEDBCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, OLEDBCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, OLEDBCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, OLEDBCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Same create-table rule as the other database branches: the SQL and drop
                        ' flag are stored only when they should run on every job run, otherwise
                        ' cleared.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, OLEDBCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, OLEDBCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, OLEDBCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, OLEDBCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Excel output reuses the generic fields with different meanings: the server
                    ' text box holds the workbook file name, and no extra connect-string
                    ' parameters are copied.
                    If TypeOf m_SelectedObject Is ExcelCRObjectIcon Then
                        ' Evaluate Excel Table Name
                        Me.ValidateExcelTableName()
                        ' ValidateExcelTableName has already run by this point, so the table name
                        ' copied below is read after that check.
                        CType(m_SelectedObject, ExcelCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, ExcelCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, ExcelCRObjectIcon).DataProvider = Me.cboDSNList.Text
                        CType(m_SelectedObject, ExcelCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, ExcelCRObjectIcon).Catalog = Me.txtCatalog.Text
                        ' The server text box is reinterpreted as the Excel file path for this
                        ' type.
                        CType(m_SelectedObject, ExcelCRObjectIcon).ExcelFileName = Me.txtServer.Text
                        CType(m_SelectedObject, ExcelCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, ExcelCRObjectIcon).Password = Me.txtPassword.Text
                        ' Create-table handling matches the database branches, so a workbook sheet
                        ' can also be created from the SQL text on every run.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, ExcelCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, ExcelCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, ExcelCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, ExcelCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Access output mirrors the OLEDB branch, except that the server text box
                    ' becomes the database file name.
                    If TypeOf m_SelectedObject Is AccessCRObjectIcon Then
                        CType(m_SelectedObject, AccessCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, AccessCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, AccessCRObjectIcon).DataProvider = Me.cboDSNList.Text
                        CType(m_SelectedObject, AccessCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, AccessCRObjectIcon).Catalog = Me.txtCatalog.Text
                        ' For this type the server field carries the database file path, not a
                        ' host name.
                        CType(m_SelectedObject, AccessCRObjectIcon).DatabaseFileName = Me.txtServer.Text
                        CType(m_SelectedObject, AccessCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, AccessCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, AccessCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' When the option is unchecked the stored SQL and drop flag are reset so
                        ' an old create statement does not linger on the object.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, AccessCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, AccessCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, AccessCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, AccessCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' SQL Server output has no provider or DSN property here; it takes the server,
                    ' catalog, table and credentials straight from the text boxes.
                    If TypeOf m_SelectedObject Is MSSQLCRObjectIcon Then
                        CType(m_SelectedObject, MSSQLCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, MSSQLCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, MSSQLCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, MSSQLCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, MSSQLCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, MSSQLCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, MSSQLCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, MSSQLCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' The create-table SQL and drop flag follow the shared rule: kept only
                        ' when chkRunEveryJobRun is checked, otherwise emptied and set False.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, MSSQLCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, MSSQLCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, MSSQLCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, MSSQLCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Same field mapping as the SQL Server branch above: table, catalog, server,
                    ' credentials and extra parameters, then the create-table rule.
                    If TypeOf m_SelectedObject Is MySQLCRObjectIcon Then
                        CType(m_SelectedObject, MySQLCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, MySQLCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, MySQLCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, MySQLCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, MySQLCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, MySQLCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, MySQLCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, MySQLCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Stores or clears the create-table SQL and drop flag in the same way as
                        ' the other database branches.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, MySQLCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, MySQLCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, MySQLCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, MySQLCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' The bulk SQL Server type gets layout and connection fields only; like the
                    ' NZBULK branch it has no CreateTable or DropTable handling here, so those
                    ' values are left unchanged.
                    If TypeOf m_SelectedObject Is MSSQLBULKCRObjectIcon Then
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, MSSQLBULKCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                    End If
                    ' From this type on, several branches expose a Database property instead of
                    ' Catalog, and the catalog text box feeds it.
                    If TypeOf m_SelectedObject Is BSDBCRObjectIcon Then
                        CType(m_SelectedObject, BSDBCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, BSDBCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, BSDBCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, BSDBCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, BSDBCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, BSDBCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, BSDBCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, BSDBCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Same create-table rule: SQL text and drop flag kept when the job-run
                        ' option is checked, otherwise cleared.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, BSDBCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, BSDBCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, BSDBCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, BSDBCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Database-property variant: the catalog text box supplies Database, then the
                    ' usual server, credentials and extra parameters follow.
                    If TypeOf m_SelectedObject Is PGDBCRObjectIcon Then
                        CType(m_SelectedObject, PGDBCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, PGDBCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, PGDBCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, PGDBCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, PGDBCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, PGDBCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, PGDBCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, PGDBCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Keeps or clears the create-table SQL and drop flag according to
                        ' chkRunEveryJobRun.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, PGDBCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, PGDBCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, PGDBCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, PGDBCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Same mapping as the branch above: layout first, join synchronisation, then
                    ' Database from the catalog box and the remaining connection fields.
                    If TypeOf m_SelectedObject Is PGCPCRObjectIcon Then
                        CType(m_SelectedObject, PGCPCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, PGCPCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, PGCPCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, PGCPCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, PGCPCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, PGCPCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, PGCPCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, PGCPCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Create-table settings follow the shared keep-or-clear rule.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, PGCPCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, PGCPCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, PGCPCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, PGCPCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Database-property variant with the same copy order: layout, join
                    ' synchronisation, connection fields, then create-table settings.
                    If TypeOf m_SelectedObject Is DB2CRObjectIcon Then
                        CType(m_SelectedObject, DB2CRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, DB2CRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, DB2CRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, DB2CRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, DB2CRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, DB2CRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, DB2CRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, DB2CRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' The SQL text is stored only when it should run on every job run;
                        ' otherwise the object is left with an empty statement and DropTable
                        ' False.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, DB2CRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, DB2CRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, DB2CRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, DB2CRObjectIcon).DropTable = False
                        End If
                    End If
                    ' The bulk variant here, unlike the SQL Server and NZBULK bulk types, does
                    ' carry the create-table settings.
                    If TypeOf m_SelectedObject Is DB2BulkCRObjectIcon Then
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, DB2BulkCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Keeps or clears the SQL and drop flag as in the other branches.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, DB2BulkCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, DB2BulkCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, DB2BulkCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, DB2BulkCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Database-property variant; the catalog text box becomes Database and the
                    ' remaining fields are copied unchanged.
                    If TypeOf m_SelectedObject Is TDDNCRObjectIcon Then
                        CType(m_SelectedObject, TDDNCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, TDDNCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, TDDNCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, TDDNCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, TDDNCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, TDDNCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, TDDNCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, TDDNCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Shared create-table rule applies here too.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, TDDNCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, TDDNCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, TDDNCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, TDDNCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Same mapping as the previous branch: layout, join synchronisation, Database
                    ' from the catalog box, server, credentials and extra parameters.
                    If TypeOf m_SelectedObject Is TDFLCRObjectIcon Then
                        CType(m_SelectedObject, TDFLCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, TDFLCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, TDFLCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, TDFLCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, TDFLCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, TDFLCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, TDFLCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, TDFLCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Stores the SQL and drop flag only when the every-run option is checked.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, TDFLCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, TDFLCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, TDFLCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, TDFLCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Same Database-property mapping as the previous branch, followed by the
                    ' shared create-table rule.
                    If TypeOf m_SelectedObject Is TDFLSACRObjectIcon Then
                        CType(m_SelectedObject, TDFLSACRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, TDFLSACRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, TDFLSACRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, TDFLSACRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, TDFLSACRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, TDFLSACRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, TDFLSACRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, TDFLSACRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Clears the create statement and drop flag when the every-run option is
                        ' off.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, TDFLSACRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, TDFLSACRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, TDFLSACRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, TDFLSACRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Database-property variant again, with the identical copy order used by the
                    ' neighbouring branches.
                    If TypeOf m_SelectedObject Is TDMLCRObjectIcon Then
                        CType(m_SelectedObject, TDMLCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, TDMLCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, TDMLCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, TDMLCRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, TDMLCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, TDMLCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, TDMLCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, TDMLCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Same keep-or-clear handling of the create-table SQL and drop flag.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, TDMLCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, TDMLCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, TDMLCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, TDMLCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Same Database-property mapping and create-table handling as the branch
                    ' above.
                    If TypeOf m_SelectedObject Is TDMLSACRObjectIcon Then
                        CType(m_SelectedObject, TDMLSACRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, TDMLSACRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, TDMLSACRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, TDMLSACRObjectIcon).Database = Me.txtCatalog.Text
                        CType(m_SelectedObject, TDMLSACRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, TDMLSACRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, TDMLSACRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, TDMLSACRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Keeps or clears the SQL and drop flag according to chkRunEveryJobRun.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, TDMLSACRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, TDMLSACRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, TDMLSACRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, TDMLSACRObjectIcon).DropTable = False
                        End If
                    End If
                    ' This branch returns to a Catalog property fed from the catalog text box,
                    ' with the usual server, credentials and extra parameters.
                    If TypeOf m_SelectedObject Is PROVCRObjectIcon Then
                        CType(m_SelectedObject, PROVCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, PROVCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, PROVCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, PROVCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, PROVCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, PROVCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, PROVCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, PROVCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Shared create-table rule: stored when checked, emptied and set False
                        ' when not.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, PROVCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, PROVCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, PROVCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, PROVCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Catalog-property mapping like the branch above, then the same create-table
                    ' handling.
                    If TypeOf m_SelectedObject Is ODPNETCRObjectIcon Then
                        CType(m_SelectedObject, ODPNETCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, ODPNETCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, ODPNETCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, ODPNETCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, ODPNETCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, ODPNETCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, ODPNETCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, ODPNETCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Keeps or clears the create-table SQL and drop flag.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, ODPNETCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, ODPNETCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, ODPNETCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, ODPNETCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' The database-switch icon takes the generic connection fields and can also
                    ' have its ConnectString rebuilt, with the builder chosen from its own
                    ' DatabaseType rather than from the form.
                    If TypeOf m_SelectedObject Is DBSwitchCRObjectIcon Then
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, DBSwitchCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Switched this to not use properties to decide, because properties now set with what user selected in lists.
                        ServerType = CType(m_SelectedObject, DBSwitchCRObjectIcon).DatabaseType
                        ' The stored type "MSSQL" has no matching Case below, so it is renamed to
                        ' the MSSQLBulk enum name; for example DatabaseType "MSSQL" ends up in the
                        ' BuildMSSQLConnectString case.
                        If ServerType = "MSSQL" Then
                            ServerType = CRObjectIcon.DataTypes.MSSQLBulk.ToString
                        End If
                        ' The connect string is only replaced when the user answers Yes; on No the
                        ' icon keeps its current ConnectString while every other field above has
                        ' already been updated.
                        If MsgBox("Update Database Switch ConnectString property?", MsgBoxStyle.Question + _
                        MsgBoxStyle.YesNo, "ValtaTec Integration Studio") = MsgBoxResult.Yes Then
                            ' The cases compare against enum member names produced by ToString, so
                            ' ServerType must hold that exact text; any other value matches no
                            ' case and the ConnectString stays as it was.
                            Select Case ServerType
                                ' ODBC uses the builder that takes no argument; its result
                                ' replaces the whole ConnectString.
                                Case CRObjectIcon.DataTypes.ODBC.ToString
                                    strConnect = Me.BuildODBCConnectString
                                    CType(m_SelectedObject, DBSwitchCRObjectIcon).ConnectString = strConnect
                                ' The OLEDB builder is the only one given ServerType, which at
                                ' this point always equals the OLEDB enum name.
                                Case CRObjectIcon.DataTypes.OLEDB.ToString
                                    strConnect = Me.BuildOLEDBConnectString(ServerType)
                                    CType(m_SelectedObject, DBSwitchCRObjectIcon).ConnectString = strConnect
                                ' Reached both for a stored MSSQLBulk type and for "MSSQL" after
                                ' the rename above.
                                Case CRObjectIcon.DataTypes.MSSQLBulk.ToString
                                    strConnect = Me.BuildMSSQLConnectString()
                                    CType(m_SelectedObject, DBSwitchCRObjectIcon).ConnectString = strConnect
                                ' The ODPNET case uses its own builder; the result is written
                                ' directly to ConnectString.
                                Case CRObjectIcon.DataTypes.ODPNET.ToString
                                    strConnect = Me.BuildODPNETConnectString()
                                    CType(m_SelectedObject, DBSwitchCRObjectIcon).ConnectString = strConnect
                            End Select
                        End If
                        ' Create-table settings are applied after the prompt, so they are written
                        ' whether the user answered Yes or No.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, DBSwitchCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, DBSwitchCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, DBSwitchCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, DBSwitchCRObjectIcon).DropTable = False
                        End If
                    End If
                    ' Second switch icon type, handled step for step like the one above: generic
                    ' fields, optional rebuilt connect string, then create-table settings.
                    If TypeOf m_SelectedObject Is DBSwitcherCRObjectIcon Then
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).ColumnLayout = fldLayout
                        ' Changes the structure of the join file if changes were made to the splitfile.
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).SyncronizeJoinFileStructures()
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).TableName = Me.txtTableName.Text
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).Catalog = Me.txtCatalog.Text
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).Server = Me.txtServer.Text
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).SignOn = Me.txtUserName.Text
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).Password = Me.txtPassword.Text
                        CType(m_SelectedObject, DBSwitcherCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                        ' Switched this to not use properties to decide, because properties now set with what user selected in lists.
                        ServerType = CType(m_SelectedObject, DBSwitcherCRObjectIcon).DatabaseType
                        ' Same rename as in the previous branch, so a stored "MSSQL" type reaches
                        ' the MSSQLBulk case.
                        If ServerType = "MSSQL" Then
                            ServerType = CRObjectIcon.DataTypes.MSSQLBulk.ToString
                        End If
                        ' A No answer leaves the existing ConnectString in place; the other fields
                        ' have already been overwritten.
                        If MsgBox("Update Database Switch ConnectString property?", MsgBoxStyle.Question + _
                        MsgBoxStyle.YesNo, "ValtaTec Integration Studio") = MsgBoxResult.Yes Then
                            ' An unmatched ServerType falls through every case and leaves the
                            ' ConnectString unchanged.
                            Select Case ServerType
                                Case CRObjectIcon.DataTypes.ODBC.ToString
                                    strConnect = Me.BuildODBCConnectString
                                    CType(m_SelectedObject, DBSwitcherCRObjectIcon).ConnectString = strConnect
                                Case CRObjectIcon.DataTypes.OLEDB.ToString
                                    strConnect = Me.BuildOLEDBConnectString(ServerType)
                                    CType(m_SelectedObject, DBSwitcherCRObjectIcon).ConnectString = strConnect
                                Case CRObjectIcon.DataTypes.MSSQLBulk.ToString
                                    strConnect = Me.BuildMSSQLConnectString()
                                    CType(m_SelectedObject, DBSwitcherCRObjectIcon).ConnectString = strConnect
                                Case CRObjectIcon.DataTypes.ODPNET.ToString
                                    strConnect = Me.BuildODPNETConnectString()
                                    CType(m_SelectedObject, DBSwitcherCRObjectIcon).ConnectString = strConnect
                            End Select
                        End If
                        ' Applied regardless of the prompt answer, following the same
                        ' keep-or-clear rule as the other branches.
                        If chkRunEveryJobRun.Checked Then
                            CType(m_SelectedObject, DBSwitcherCRObjectIcon).CreateTable = Me.txtSQL.Text
                            CType(m_SelectedObject, DBSwitcherCRObjectIcon).DropTable = Me.chkDropTable.Checked
                        Else
                            CType(m_SelectedObject, DBSwitcherCRObjectIcon).CreateTable = ""
                            CType(m_SelectedObject, DBSwitcherCRObjectIcon).DropTable = False
                        End If
                    End If
                Else
                    ' Overwrite unchecked: nothing on the selected object is changed, and the
                    ' status records a finish without update.
                    m_Status = StatusTypes.FinishedNoUpdate
                End If
            Else
                ' Reached only when no output object was chosen; the user is told to go back to
                ' the first page.
                MsgBox("Please select an output object on the first page", MsgBoxStyle.Information, "Error")
                ' Cancelled marks that no update was made, distinguishing this case from
                ' FinishedNoUpdate.
                m_Status = StatusTypes.Cancelled
                ' Setting m_CancelClose before exiting keeps the wizard open, since the reset
                ' below is skipped.
                m_CancelClose = True
                ' Leaving here is what preserves m_CancelClose = True; falling through would clear
                ' it.
                Exit Sub
            End If

            ' Both finished paths reach this line, so any earlier True value is cleared and the
            ' page is allowed to close.
            m_CancelClose = False ' Goto page needed to cancel close if PROVMAN was not installed or there were no primary keys.

        End Sub

    End Class

End Namespace
