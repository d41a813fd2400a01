' A Windows Forms dialog for editing the column layout of the object held in ptrCRObjectIcon
' through the grid m_FsGrid. The helper actions load from the repository, run the text or Teradata
' guessers, reorder or clear the grid, and all of them change only the grid's FileStructure. OK is
' the only step that writes back to the icon: it validates the grid, keeps expressions from the
' icon's existing layout, assigns the structure to the subclass that matches the icon's DataType,
' and resyncs its joins. The caller reads ReturnValue after the form closes to learn whether that
' write-back happened.
Imports XDoc.CRJoin
Imports XDoc.CRFs.CRStructure
Imports XDoc.LanraTor
Imports XDoc.CRFusion
Imports XDoc.CREvaluator
Imports System.IO
#If NoCRWizard = 0 Then
Namespace AldaZo

Partial Public Class FileStructureForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Reports m_Return. btnOK_Click sets it True only after the write-back finishes without an
    ''' exception, and btnCancel_Click sets it False, so the caller should read it only once the
    ''' form has closed.
    ''' </summary>
    Public ReadOnly Property ReturnValue() As Boolean
        Get
            Return m_Return
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Commits the grid, validates it, merges expressions, assigns the layout to the icon, and
    ''' closes. Every failure path leaves the form open with ReturnValue unchanged.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Stays Nothing when the grid or its FileStructure is Nothing. In that case the merge loop
        ' does nothing and Nothing is what gets assigned to ColumnLayout below.
        Dim myFs As CRFs.CRStructure.CRFileStructure = Nothing

        'Update changes from grid so datatable is synchonized.
        m_FsGrid.GotoLastRow()
        m_FsGrid.GotoFirstRow()

        ' A failed validation returns before anything is written to the icon, so the form stays
        ' open and m_Return keeps its earlier value.
        If m_FsGrid.Validation(True) = False Then
            Exit Sub
        End If

        'Save changes made in the fileStructureeGrid back to the current objects file structure
        Dim CurrentColumn As CRFs.CRStructure.FileStructure
        Dim FsBase As CRFs.CRStructure.CRFileStructure
        ' This outer Try swallows any error from the merge, so the type-specific assignment below
        ' still runs with whatever myFs holds by then.
        Try
            If m_FsGrid IsNot Nothing AndAlso m_FsGrid.FileStructure IsNot Nothing Then myFs = m_FsGrid.FileStructure


            ' This copies each existing column's AsExpression into the grid's structure, matched
            ' by AliasColumnName, so expressions survive the grid edit. A column that cannot be
            ' matched is skipped and the copy continues for the remaining columns, and errors are
            ' ignored, so the write-back below still runs.
            If ptrCRObjectIcon.ColumnLayout IsNot Nothing Then
                'Save the grids contents into the imported field structures column layout it's mapped to.

                FsBase = ptrCRObjectIcon.ColumnLayout
                If (FsBase IsNot Nothing) Then
                    ' For example, if the old layout has Amount with an expression and Tax, and
                    ' the grid has Amount and Qty, then the grid's Amount receives the old
                    ' expression and Qty keeps its own.
                    For Each CurrentColumn In FsBase
                        Try
                            If myFs IsNot Nothing Then myFs.ItemData(CurrentColumn.AliasColumnName).AsExpression = CurrentColumn.AsExpression
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
        End Try

        ' Each block tests DataType against a different enum value and casts the icon to the
        ' subclass whose ColumnLayout and SyncronizeJoinFileStructures are called. If DataType
        ' matches no block here, the icon is left untouched but the form still closes with
        ' ReturnValue True.
        Try

            ' Every block uses the same order, assigning the layout first and calling the join
            ' sync second. If the icon is not really the cast type, CType throws
            ' InvalidCastException, which the Catch below reports.
            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.Text Then
                CType(ptrCRObjectIcon, TextCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, TextCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.PERFBOOK Then
                CType(ptrCRObjectIcon, PerfBookCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, PerfBookCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.Hash Then
                CType(ptrCRObjectIcon, HashCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, HashCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.MEMORYTABLE Then
                CType(ptrCRObjectIcon, MemoryTableCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, MemoryTableCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.ABAP Then
                CType(ptrCRObjectIcon, SAPBAPICRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, SAPBAPICRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.SAPBW Then
                CType(ptrCRObjectIcon, SAPBWCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, SAPBWCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.SAPQUERY Then
                CType(ptrCRObjectIcon, SAPQUERYCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, SAPQUERYCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.SAPTBL Then
                CType(ptrCRObjectIcon, SAPTBLCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, SAPTBLCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.IDOC Then
                CType(ptrCRObjectIcon, ODBCCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, ODBCCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.ODBC Then
                CType(ptrCRObjectIcon, ODBCCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, ODBCCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.OLEDB Then
                CType(ptrCRObjectIcon, OLEDBCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, OLEDBCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.EXCEL Then
                CType(ptrCRObjectIcon, ExcelCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, ExcelCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.ACCESS Then
                CType(ptrCRObjectIcon, AccessCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, AccessCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.MSSQLBulk Then
                CType(ptrCRObjectIcon, MSSQLCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, MSSQLCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.MYSQL Then
                CType(ptrCRObjectIcon, MySQLCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, MySQLCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.SQLBULK Then
                CType(ptrCRObjectIcon, MSSQLBULKCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, MSSQLBULKCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.BSDB Then
                CType(ptrCRObjectIcon, BSDBCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, BSDBCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.SQLITE Then
                CType(ptrCRObjectIcon, BSDBCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, BSDBCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.POSTGRESQL Then
                CType(ptrCRObjectIcon, PGDBCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, PGDBCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.XTREME Then
                CType(ptrCRObjectIcon, PGDBCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, PGDBCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.POSTGRESQLBULK Then
                CType(ptrCRObjectIcon, PGCPCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, PGCPCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.XTREMEBULK Then
                CType(ptrCRObjectIcon, PGCPCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, PGCPCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.DB2DOTNET Then
                CType(ptrCRObjectIcon, DB2CRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, DB2CRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.DB2BULK Then
                CType(ptrCRObjectIcon, DB2BulkCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, DB2BulkCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.TDDN Then
                CType(ptrCRObjectIcon, TDDNCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, TDDNCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.TDFL Then
                CType(ptrCRObjectIcon, TDFLCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, TDFLCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.TDML Then
                CType(ptrCRObjectIcon, TDMLCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, TDMLCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.TDFLSA Then
                CType(ptrCRObjectIcon, TDFLSACRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, TDFLSACRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.TDMLSA Then
                CType(ptrCRObjectIcon, TDMLSACRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, TDMLSACRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.PROV Then
                CType(ptrCRObjectIcon, PROVCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, PROVCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.ODPNET Then
                CType(ptrCRObjectIcon, ODPNETCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, ODPNETCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.DBSWITCH Then
                CType(ptrCRObjectIcon, DBSwitchCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, DBSwitchCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.DBSWITCHER Then
                CType(ptrCRObjectIcon, DBSwitcherCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, DBSwitcherCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.OraBulk Then
                CType(ptrCRObjectIcon, ORCLCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, ORCLCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.NZBULK Then
                CType(ptrCRObjectIcon, NZBULKCRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, NZBULKCRObjectIcon).SyncronizeJoinFileStructures()
            End If

            If ptrCRObjectIcon.DataType = CRObjectIcon.DataTypes.NZBULKSA Then
                CType(ptrCRObjectIcon, NZBULKSACRObjectIcon).ColumnLayout = myFs
                CType(ptrCRObjectIcon, NZBULKSACRObjectIcon).SyncronizeJoinFileStructures()
            End If


        Catch ex As Exception
            ' After this message the handler returns, so ReturnValue is not set True and the
            ' form stays open.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        End Try

        ' Reached only when the assignment block raised nothing. Both flags are set before Close,
        ' so they already hold their values when the closing events fire.
        m_Return = True
        LeavingViaButtons = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without writing the grid back to the icon, so the caller sees ReturnValue False.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Return = False
        LeavingViaButtons = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' Chains two dialogs. FSMetaData picks a repository item, then FieldSelector picks its fields,
    ''' and those fields are appended to the grid's current structure. Alias names that contain
    ''' spaces are rewritten with underscores.
    ''' </summary>
    Private Sub LoadFromRepository()
        Dim myDialog As FSMetaData = New FSMetaData(MyConnection, ServerWaitTime, Me.m_CurrentRoles, True)
        Dim SpaceInColumnName As Boolean = False
        Dim tempFs As CRFs.CRStructure.CRFileStructure


        Try
            ' Any exception from either dialog or from the append is shown as a message. The
            ' Finally always disposes myDialog, including when the Exit Sub below leaves early.
            myDialog.ShowDialog()

            ' If nothing was picked in the first dialog, the method does nothing further and the
            ' grid stays as it was.
            If myDialog.SomethingSelected = True Then
                ' The Using block disposes FieldSelector on every exit path, including the Exit
                ' Sub for an empty selection.
                Using FieldSelector As FieldSelector = New FieldSelector(myDialog.SelectedItem, myDialog.SelectedItemPath, myDialog.SelectedItemFullPath, MyConnection, ServerWaitTime)
                FieldSelector.ShowDialog()
                If FieldSelector.Status = True Then
                    ' This is recorded before the empty-selection check, so it is updated even
                    ' when no fields are added.
                    m_RepositorySelectedItem = myDialog.SelectedItem
                    If FieldSelector.SelectedFileStructure.Count = 0 Then
                        Exit Sub
                    End If

                    ' Called with False, unlike the True used by the OK handler. Its result is
                    ' ignored, and the append goes ahead either way.
                    m_FsGrid.Validation(False)

                    'Use the cruirent file structure to update the current fs grid
                    tempFs = m_FsGrid.FileStructure

                    Dim Item As CRFs.CRStructure.FileStructure
                    For Each Item In FieldSelector.SelectedFileStructure
                        ' Only the test uses the trimmed name, while the replacement runs on the
                        ' untrimmed one. For example, "Order Date " becomes "Order_Date_", but "
                        ' Name" trims to "Name", finds no space, and keeps its leading space.
                        If InStr(Item.AliasColumnName.Trim(), " ") > 0 Then
                            Item.AliasColumnName = Item.AliasColumnName.Replace(" ", "_")
                            SpaceInColumnName = True
                        End If
                        ' Items are appended, so existing rows stay in place. No duplicate-alias
                        ' check happens in this method.
                        tempFs.Add(Item)
                    Next
                    ' The combined structure is assigned back through the property so the grid
                    ' receives it.
                    m_FsGrid.FileStructure = tempFs
                    Item = Nothing


                    ' One message is shown no matter how many aliases were renamed.
                    If SpaceInColumnName = True Then
                        MsgBox("Spaces in Alias column name have been converted to underscores", MsgBoxStyle.Information, "Information")
                    End If
                End If
                End Using
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            myDialog.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Opens SaveUDFMetadata on the grid's current structure, using the icon's Tag as the
    ''' repository path. The grid and the icon are not changed here.
    ''' </summary>
    Private Sub SaveMetaDataToRepository()
        Dim RepositoryPath As String

        Try
            ' Tag is read into a String, so a Tag that cannot convert to a string throws here and
            ' is reported by the Catch.
            RepositoryPath = ptrCRObjectIcon.Tag

            Dim SaveDialog As SaveUDFMetadata = New SaveUDFMetadata(m_FsGrid.FileStructure, "", RepositoryPath, MyConnection, ServerWaitTime)
            SaveDialog.ShowDialog()
            SaveDialog.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Runs two independent branches. A text icon gets the TextBestGuess dialog, and the four
    ''' Teradata icon types get TeradataTextFileHelper. Both branches append the chosen columns to
    ''' the grid and then run RefactorAllStrings and CleanUpAliases over the whole structure,
    ''' including rows that were already there.
    ''' </summary>
    Private Sub LoadTextBestGuess()
        'TextBestGuess
        Dim TextBestGuess As TextBestGuess
        ' TypeOf also matches subclasses of TextCRObjectIcon, so those take this branch too.
        If TypeOf (ptrCRObjectIcon) Is TextCRObjectIcon Then
            Try
                Dim tmp As TextCRObjectIcon = CType(ptrCRObjectIcon, TextCRObjectIcon)
                TextBestGuess = New TextBestGuess(tmp, MyConnection, ServerWaitTime)
                TextBestGuess.ShowDialog()

                If TextBestGuess.ReturnStatus = True Then

                    ' The Validation result is ignored, as in LoadFromRepository. The grid's
                    ' structure is read right after this call.
                    m_FsGrid.Validation(False)

                    'Use the cruirent file structure to update the current fs grid
                    tmpFs = m_FsGrid.FileStructure

                    Dim Item As CRFs.CRStructure.FileStructure
                    For Each Item In TextBestGuess.SelectedFileStructure
                        tmpFs.Add(Item)
                    Next
                    ' Unlike LoadFromRepository, this path does not turn spaces into underscores
                    ' itself. Any alias clean-up comes only from these two calls.
                    If tmpFs IsNot Nothing Then tmpFs.RefactorAllStrings()
                    If tmpFs IsNot Nothing Then tmpFs.CleanUpAliases()

                    m_FsGrid.FileStructure = tmpFs
                    Item = Nothing
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                ' The local starts as Nothing, so this check also covers the case where the
                ' constructor threw before the variable was assigned.
                If TextBestGuess IsNot Nothing Then TextBestGuess.Dispose()
                TextBestGuess = Nothing
            End Try
        End If

        'TeradataFileHelper
        Dim TeradataFileHelper As TeradataTextFileHelper

        ' Or evaluates all four TypeOf tests, and the branch runs if any of them match. A single
        ' icon can meet both this test and the text test above only if it is also a
        ' TextCRObjectIcon.
        If TypeOf (ptrCRObjectIcon) Is TDFLSACRObjectIcon Or TypeOf (ptrCRObjectIcon) Is TDFLCRObjectIcon Or _
            TypeOf (ptrCRObjectIcon) Is TDMLSACRObjectIcon Or TypeOf (ptrCRObjectIcon) Is TDMLCRObjectIcon Then
            Try
                TeradataFileHelper = New TeradataTextFileHelper(ptrCRObjectIcon, MyConnection, ServerWaitTime)
                TeradataFileHelper.ShowDialog()

                ' Only a True Status changes the grid. Otherwise the helper is simply disposed.
                If TeradataFileHelper.Status = True Then
                    m_FsGrid.Validation(False)

                    'Use the cruirent file structure to update the current fs grid
                    tmpFs = m_FsGrid.FileStructure

                    Dim Item As CRFs.CRStructure.FileStructure
                    For Each Item In TeradataFileHelper.SelectedFileStructure
                        tmpFs.Add(Item)
                    Next
                    ' The same post-processing as the text branch, applied to the whole combined
                    ' structure.
                    If tmpFs IsNot Nothing Then tmpFs.RefactorAllStrings()
                    If tmpFs IsNot Nothing Then tmpFs.CleanUpAliases()

                    m_FsGrid.FileStructure = tmpFs
                    Item = Nothing
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                ' The Finally disposes the helper whether it succeeded, was cancelled or threw.
                If TeradataFileHelper IsNot Nothing Then TeradataFileHelper.Dispose()
                TeradataFileHelper = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks first and returns on No. On Yes it empties the grid's structure in place, hands it back
    ''' to the grid, and adds one new row to the emptied grid.
    ''' </summary>
    Private Sub ClearTheGrid()
        Dim Response As MsgBoxResult = MsgBox("Clear all of the ColumnLayout rows?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Question")
        If Response = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            Dim tmp As CRFs.CRStructure.CRFileStructure = m_FsGrid.FileStructure
            tmp.Clear()
            ' The emptied object is assigned back through the property so the grid receives the
            ' change.
            m_FsGrid.FileStructure = tmp
            m_FsGrid.AddNewRow()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to LoadFromRepository, which reports its own errors.
    ''' </summary>
    Private Sub btnLoadFromRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadFromRepository()
    End Sub

    ''' <summary>
    ''' Delegates to LoadTextBestGuess. For icon types other than text and the four Teradata types,
    ''' that call changes nothing.
    ''' </summary>
    Private Sub btnTextBestGuess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadTextBestGuess()
    End Sub

    ''' <summary>
    ''' Delegates to SaveMetaDataToRepository.
    ''' </summary>
    Private Sub btnSaveToRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveMetaDataToRepository()
    End Sub

    ''' <summary>
    ''' Delegates to ClearTheGrid, which asks for confirmation before clearing.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearTheGrid()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Print preview runs on the inner DataGrid1 of the grid control rather than on the form.
        m_FsGrid.DataGrid1.PrintPreview()
    End Sub

    ''' <summary>
    ''' Shows the ColumnOrder dialog on the grid's current structure. The grid takes the returned
    ''' structure only when Status is True, so a cancelled dialog leaves the grid unchanged.
    ''' </summary>
    Private Sub ReOrder()
        Dim MyGrid As ColumnOrder = Nothing


        Try
            Dim myFs As CRFs.CRStructure.CRFileStructure = m_FsGrid.FileStructure
            ' When there is no structure, no dialog opens and nothing changes.
            If myFs IsNot Nothing Then
                MyGrid = New ColumnOrder(myFs)
                MyGrid.ShowDialog()

                If MyGrid.Status = True Then
                    m_FsGrid.FileStructure = MyGrid.ReturnFileStructure
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        Finally
            ' The Finally disposes the dialog on every path, including after an exception.
            If MyGrid IsNot Nothing Then MyGrid.Dispose()
            MyGrid = Nothing
        End Try
    End Sub

    Private Sub btnFieldOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class

End Namespace
#End If
