' Picks the wizard's database type, copies source columns into the column grid, clears that grid
' and builds a CREATE TABLE statement from it. BestGuessTheDatabaseType scans a data source string
' and then the type of m_SelectedObject, and the DefaultSelectedIndexTo helpers give fallback
' selections by item text. btnMoveAll_Click fills m_FsGrid from nodes in TreeColumns.
' btnGenerateStatement_Click reads the grid rows and the cboDBType text, which chooses the type
' mapping for each column and whether the Teradata table-type dialog is shown. The finished
' statement is written to txtSQL.
Imports XDoc.CRDrivers
Imports XDoc.ModalForms
Imports XDoc.CRFs.CRStructure
Imports XDoc.CRMetadata
Imports XDoc.IO.UnstructuredData

Namespace AldaZo
    Partial Public Class CreateTableWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Every test runs, so a later match overwrites an earlier one. For "Microsoft Jet ...
        ''' Excel", the Jet test gives "MS Access" and then the Excel test replaces it with "MS
        ''' Excel". The checks on the type of m_SelectedObject come after all the string checks, so
        ''' a matching object type always wins over the data source text.
        ''' </summary>
        Private Sub BestGuessTheDatabaseType(ByVal sDataSource As String)
            ' Starts at 0, so if no check matches, the first combo item is selected. A matched
            ' name that is not in the list makes IndexOf return -1.
            Dim Indx As Integer

            Try
                If InStr(sDataSource, "SQL Server") > 0 Then
                    Indx = cboDBType.Items.IndexOf("SQL Server")
                End If
                If InStr(sDataSource, "Oracle") > 0 Then
                    Indx = cboDBType.Items.IndexOf("Oracle")
                End If
                If InStr(sDataSource, "AS400") > 0 Then
                    Indx = cboDBType.Items.IndexOf("IBM DB2")
                End If
                If InStr(sDataSource, "DB2") > 0 Then
                    Indx = cboDBType.Items.IndexOf("IBM DB2")
                End If
                If InStr(sDataSource, "Jet") > 0 Then
                    Indx = cboDBType.Items.IndexOf("MS Access")
                End If
                If InStr(sDataSource, "Anywhere") > 0 Then
                    Indx = cboDBType.Items.IndexOf("SQL Anywhere")
                End If
                If InStr(sDataSource, "Informix") > 0 Then
                    Indx = cboDBType.Items.IndexOf("Informix")
                End If
                If InStr(sDataSource, "MySQL") > 0 Then
                    Indx = cboDBType.Items.IndexOf("MySQL")
                End If
                If InStr(sDataSource, "Sybase") > 0 Then
                    Indx = cboDBType.Items.IndexOf("Sybase")
                End If
                If InStr(sDataSource, "Access") > 0 Then
                    Indx = cboDBType.Items.IndexOf("MS Access")
                End If
                If InStr(sDataSource, "Excel") > 0 Then
                    Indx = cboDBType.Items.IndexOf("MS Excel")
                End If
                If InStr(sDataSource, "Progress") > 0 Then
                    Indx = cboDBType.Items.IndexOf("Progress")
                End If
                If InStr(sDataSource, "Interbase") > 0 Then
                    Indx = cboDBType.Items.IndexOf("Interbase")
                End If
                If InStr(sDataSource, "Teradata") > 0 Then
                    Indx = cboDBType.Items.IndexOf("Teradata")
                End If
                If TypeOf m_SelectedObject Is MSSQLCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("SQL Server")
                End If
                If TypeOf m_SelectedObject Is MySQLCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("MySQL")
                End If
                If TypeOf m_SelectedObject Is DB2CRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("IBM DB2")
                End If
                If TypeOf m_SelectedObject Is DB2BulkCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("IBM DB2")
                End If
                If TypeOf m_SelectedObject Is NZBULKCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("Netezza")
                End If
                If TypeOf m_SelectedObject Is BSDBCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("ValtaTec Database")
                End If
                If TypeOf m_SelectedObject Is PGDBCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("PostgreSQL")
                End If
                If TypeOf m_SelectedObject Is PGCPCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("PostgreSQL")
                End If
                If TypeOf m_SelectedObject Is TDDNCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("Teradata")
                End If
                If TypeOf m_SelectedObject Is TDFLCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("Teradata")
                End If
                If TypeOf m_SelectedObject Is TDMLCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("Teradata")
                End If
                If TypeOf m_SelectedObject Is TDFLSACRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("Teradata")
                End If
                If TypeOf m_SelectedObject Is TDMLSACRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("Teradata")
                End If
                If TypeOf m_SelectedObject Is AccessCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("MS Access")
                End If
                If TypeOf m_SelectedObject Is ExcelCRObjectIcon Then
                    Indx = cboDBType.Items.IndexOf("MS Excel")
                End If
                ' The SQL Server fallback runs only when a matched name was missing from the combo
                ' list (-1). It does not run when nothing matched.
                If Indx >= 0 Then
                    cboDBType.SelectedIndex = Indx
                Else
                    DefaultSelectedIndexToSqlServer()
                End If
            Catch ex As System.Exception


            End Try

        End Sub
        ''' <summary>
        ''' Finds the first item whose trimmed text is exactly "MS SQL Server" and selects it. If no
        ''' item matches, the selection is left unchanged. If an item cannot be read as a String,
        ''' the exception is caught and item 0 is selected. The other DefaultSelectedIndexTo helpers
        ''' follow the same pattern for their own names.
        ''' </summary>
        Private Sub DefaultSelectedIndexToSqlServer()
            Dim Indx As Integer
            Dim I As String
            Try
                ' A manual counter is kept because For Each gives items, not positions. It must
                ' stay in step with the loop, counting every item that is skipped.
                Indx = 0
                For Each I In cboDBType.Items
                    If I.Trim = "MS SQL Server" Then
                        cboDBType.SelectedIndex = Indx
                        Exit Sub
                    End If
                    Indx = Indx + 1
                Next I
            Catch ex As Exception
                cboDBType.SelectedIndex = 0
            End Try

        End Sub
        ''' <summary>
        ''' Same search and fallback as the SQL Server default, matching the trimmed text "MySQL".
        ''' </summary>
        Private Sub DefaultSelectedIndexToMySQL()
            Dim Indx As Integer
            Dim I As String
            Try
                Indx = 0
                For Each I In cboDBType.Items
                    If I.Trim = "MySQL" Then
                        cboDBType.SelectedIndex = Indx
                        Exit Sub
                    End If
                    Indx = Indx + 1
                Next I
            Catch ex As Exception
                cboDBType.SelectedIndex = 0
            End Try

        End Sub
        ''' <summary>
        ''' Same search and fallback, matching the trimmed text "PostgreSQL".
        ''' </summary>
        Private Sub DefaultSelectedIndexToPostgreSQL()
            Dim Indx As Integer
            Dim I As String
            Try
                Indx = 0
                For Each I In cboDBType.Items
                    If I.Trim = "PostgreSQL" Then
                        cboDBType.SelectedIndex = Indx
                        Exit Sub
                    End If
                    Indx = Indx + 1
                Next I
            Catch ex As Exception
                cboDBType.SelectedIndex = 0
            End Try

        End Sub
        ''' <summary>
        ''' Same search and fallback, matching the trimmed text "IBM DB2".
        ''' </summary>
        Private Sub DefaultSelectedIndexToDB2()
            Dim Indx As Integer
            Dim I As String
            Try
                Indx = 0
                For Each I In cboDBType.Items
                    If I.Trim = "IBM DB2" Then
                        cboDBType.SelectedIndex = Indx
                        Exit Sub
                    End If
                    Indx = Indx + 1
                Next I
            Catch ex As Exception
                cboDBType.SelectedIndex = 0
            End Try

        End Sub
        ''' <summary>
        ''' Same search and fallback, matching the trimmed text "Teradata".
        ''' </summary>
        Private Sub DefaultSelectedIndexToTeradata()
            Dim Indx As Integer
            Dim I As String
            Try
                Indx = 0
                For Each I In cboDBType.Items
                    If I.Trim = "Teradata" Then
                        cboDBType.SelectedIndex = Indx
                        Exit Sub
                    End If
                    Indx = Indx + 1
                Next I
            Catch ex As Exception
                cboDBType.SelectedIndex = 0
            End Try

        End Sub
        ''' <summary>
        ''' The same search as the SQL Server default, for "ValtaTec Database".
        ''' </summary>
        Private Sub DefaultSelectedIndexToValtaTecDatabase()
            Dim Indx As Integer
            Dim I As String
            Try
                Indx = 0
                For Each I In cboDBType.Items
                    If I.Trim = "ValtaTec Database" Then
                        cboDBType.SelectedIndex = Indx
                        Exit Sub
                    End If
                    Indx = Indx + 1
                Next I
            Catch ex As Exception
                cboDBType.SelectedIndex = 0
            End Try

        End Sub
        ''' <summary>
        ''' Appends a grid row for every child of one table node. Each child's Tag must hold a
        ''' FileStructure, or the CType cast throws; nothing here catches that exception.
        ''' </summary>
        Private Sub btnMoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveAll.Click
            Dim Column As FileStructure
            Dim strAliasColumnName As String
            Dim Node As TreeNode
            Dim oTreeNode As TreeNode

            Dim parts As String()
            ' With a single input table there is no choice to make, so the first root node is used
            ' and the current selection is ignored.
            If m_InputTableCount = 1 Then
                oTreeNode = TreeColumns.Nodes(0)
            Else
                If TreeColumns.SelectedNode Is Nothing Then
                    MsgBox("Please select which table columns you would like to move by highlighting the table name node in the tree on the left", MsgBoxStyle.Information, "Information")
                    Exit Sub
                End If
                ' TreeView's FullPath joins node texts with its path separator, which is "\" by
                ' default. A root node gives one part (upper bound 0). A column node under a table
                ' gives two or more parts and is rejected.
                parts = TreeColumns.SelectedNode.FullPath.Split("\"c)
                If parts.GetUpperBound(0) > 0 Then
                    MsgBox("Please select which table columns you would like to move by highlighting the table name node in the tree on the left", MsgBoxStyle.Information, "Information")
                    Exit Sub
                End If

                oTreeNode = TreeColumns.SelectedNode
            End If


            ' Called with False before adding rows. The generate button calls it with True and
            ' stops when it returns False.
            m_FsGrid.Validation(False)
            For Each Node In oTreeNode.Nodes
                Column = CType(Node.Tag, FileStructure)
                ' Builds a qualified name from the column's Tag and its alias, for example Tag
                ' "Orders " and alias "Id" give "Orders.Id". It is passed as the second-to-last
                ' argument to AddNewRow.
                strAliasColumnName = Column.Tag.Trim & "." & Column.AliasColumnName

                ' The alias fills both of the first two arguments, so the new row's name starts
                ' out the same as the source alias. Existing grid rows are kept; rows are
                ' appended, so pressing the button twice adds the columns twice.
                m_FsGrid.AddNewRow(Column.AliasColumnName, Column.AliasColumnName, Column.Action, Column.IsKey.ToString, Column.Datatype, _
                                Column.ColumnSize.ToString, Column.ColumnDecs.ToString, _
                                  Column.ShouldRead.ToString, Column.ShouldWrite.ToString, Column.Comments, strAliasColumnName, Column.FixSingleQuote.ToString)
            Next Node

        End Sub
        Private Sub btnClearGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearGrid.Click
            ClearTheGrid()
        End Sub
        Private Sub ClearTheGrid()
            ' Answering No leaves the grid untouched.
            If MsgBox("Clear all of the ColumnLayout rows?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Question") = MsgBoxResult.No Then
                Exit Sub
            End If
            ' Empties the grid's structure and assigns it back through the FileStructure property.
            ' AddNewRow then leaves one blank row in the grid.
            Dim FsGridStruct As CRFileStructure = m_FsGrid.FileStructure
            FsGridStruct.Clear()
            m_FsGrid.FileStructure = FsGridStruct
            m_FsGrid.AddNewRow()
        End Sub
        Private Sub btnGenerateStatement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateStatement.Click
            Dim strSql As String
            Dim first As Boolean = True
            Dim Col As FileStructure
            Dim gridLayout As CRFileStructure
            Dim CrLf As String = vbCrLf
            Dim delimeter As String

            Dim TdTbType As TeradataCreateTableType
            Dim ex As Exception
            Try
                ' A failed validation stops here, before any statement is built, and txtSQL keeps
                ' its current text.
                If Not m_FsGrid.Validation(True) Then
                    Exit Sub
                End If

                ' Any type name containing "Excel" gets the table name through
                ' StripExcelFormatting. Every other type uses the textbox text unchanged.
                If InStr(cboDBType.Text, "Excel") > 0 Then
                    strSql = "CREATE TABLE " & StripExcelFormatting(txtTableName.Text) & "(" & CrLf
                Else
                    strSql = "CREATE TABLE " & txtTableName.Text & "(" & CrLf
                End If
                gridLayout = m_FsGrid.FileStructure

                ' A null layout still yields a statement, with an empty column list: "CREATE TABLE
                ' T(" + CrLf + " " + CrLf + ")".
                If Not gridLayout Is Nothing Then
                    For Each Col In gridLayout
                        ' The separator goes before every column except the first, so no trailing
                        ' comma is left. With columns A and B the body is defA + "," + CrLf +
                        ' defB.
                        If first Then
                            first = False
                            delimeter = ""
                        Else
                            delimeter = "," & CrLf
                            strSql = strSql & delimeter
                        End If
                        ' The combo text picks the type mapping each column uses to render its own
                        ' definition. For that reason the combo must hold the intended database
                        ' before the button is pressed.
                        strSql = strSql & Col.GetCreateTableDefinition(m_DbTypes.DBTypes.GetTypes(cboDBType.Text))
                    Next Col
                End If
                strSql = strSql & " " & CrLf & ")"

                ' Only the exact text "Teradata" opens the modal table-type dialog.
                If cboDBType.Text = "Teradata" Then
                    TdTbType = New TeradataCreateTableType
                    TdTbType.ShowDialog()

                    ' A false Status aborts the whole generation and leaves txtSQL as it was.
                    ' Choosing MULTISET rewrites the statement prefix to "CREATE MULTISET TABLE".
                    ' The dialog is disposed on both paths.
                    If TdTbType.Status = True Then
                        If TdTbType.TeradataTableType = TeradataCreateTableType.TeradataTableTypes.MULTISET Then
                            strSql = strSql.Replace("CREATE TABLE", "CREATE MULTISET TABLE")
                        End If
                        TdTbType.Dispose()
                    Else
                        TdTbType.Dispose()
                        Exit Sub
                    End If
                End If
                TdTbType = Nothing

                ' Existing non-blank text is replaced only after a Yes answer. On No the generated
                ' statement is discarded.
                If txtSQL.Text.Trim <> "" Then
                    If MsgBox("This operation will overwrite the existing statement, continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        txtSQL.Text = strSql
                    End If

                Else
                    txtSQL.Text = strSql

                End If
            Catch ex
                ' Any exception raised while building the statement, including one from a column
                ' definition or the dialog, is shown as a message. txtSQL keeps its previous text.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

            End Try
        End Sub

    End Class

End Namespace
