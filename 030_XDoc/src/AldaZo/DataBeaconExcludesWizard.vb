' Lets the user edit a list of data beacon excludes in a grid bound to a one-table DataSet built
' from a DataBeaconExcludeCollection. On load the collection is copied into string rows, with one
' blank row if it is empty, the grid is bound, and the edit mode is applied. Editing a name or
' type cell regenerates the command-line column for every row. OK runs Validation, which drops a
' trailing blank-name row and rejects blank or duplicate names, then builds a new collection for
' ExcludeObject and sets Status true; Cancel only closes with Status false. Results go into a new
' collection rather than back into the one passed in.
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Namespace AldaZo
Public Class DataBeaconExcludesWizard

    ''' <summary>
    ''' Source collection; it is only read, when Load builds the table from it.
    ''' </summary>
    Private m_Excludes As DataBeaconExcludeCollection
    Private m_OrigExcludes As DataBeaconExcludeCollection

    ''' <summary>
    ''' Starts True in the constructor; when False, SetEditable locks every column and AddNewRow
    ''' refuses to add rows.
    ''' </summary>
    Private m_Editable As Boolean
    ''' <summary>
    ''' Working copy edited through the grid, with string columns EXCLUDENAME, EXCLUDETYPE and
    ''' DATABEACONCOMMAND in that order; it stays Nothing until MakeDataSet runs on Load, so
    ''' Validation and BuildReturnObject need the form loaded.
    ''' </summary>
    Private dtExcludes As DataTable
    Private dsExcludes As DataSet

    ''' <summary>
    ''' Only stores the collection reference; the table and grid are filled later, in the Load
    ''' handler.
    ''' </summary>
    Public Sub New(ByVal ExcludesCollection As DataBeaconExcludeCollection)
        MyBase.New()
        InitializeComponent()
        m_Editable = True
        m_Excludes = ExcludesCollection
        m_OrigExcludes = ExcludesCollection

    End Sub

    Private Sub DataBeaconExcludesWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reset so that closing the form any way other than a successful OK reports False.
        m_Status = False
        ' A value set through Editable before the form loads is applied once the grid is bound.
        SetUpExcludesDataGrid()
        If Not m_Editable Then SetEditable()
    End Sub

    Private m_Status As Boolean
    ' true is OK was pressed
    Public Property [Status]() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until BuildReturnObject runs after a successful OK, so callers should check
    ''' Status before reading ExcludeObject.
    ''' </summary>
    Private m_ReturnedExcludeObject As DataBeaconExcludeCollection
    Public ReadOnly Property ExcludeObject() As DataBeaconExcludeCollection
        Get
            Return m_ReturnedExcludeObject
        End Get
    End Property

    ''' <summary>
    ''' On failed validation the messages are shown and the dialog stays open; a trailing blank row
    ''' may already have been removed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Validation(True) Then
            BuildReturnObject()
            m_Status = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Works in two passes. First, if the last row's name is blank or whitespace, that one row is
    ''' removed, even when ShowErrors is False. Then each remaining row's name is checked for blank,
    ''' stopping at the first one, and the names gathered so far are checked for duplicates.
    ''' Example: names "A", "B", "" passes after the last row is dropped; "A", "A", " ", "X" fails
    ''' both checks and, with ShowErrors, shows both messages. If only a single blank row existed,
    ''' the table ends empty and the result is True.
    ''' </summary>
    Public Function Validation(ByVal ShowErrors As Boolean) As Boolean
        Dim Result As Boolean = True
        Dim aName As ArrayList = New ArrayList
        Dim htName As Hashtable = New Hashtable
        Dim ename As String
        Dim dRow As DataRow
        If Me.dtExcludes.Rows.Count > 0 Then
            dRow = Me.dtExcludes.Rows(Me.dtExcludes.Rows.Count - 1)

            Dim DataBeaconExcludeType As DataBeaconExclude.DataBeaconExcludeTypes
            Dim strDataBeaconExcludeType As String

            Try
                ' With no Case Else, an unrecognised string leaves the enum at its default value;
                ' a DBNull cell fails the string conversion and falls to Category.
                strDataBeaconExcludeType = dRow("EXCLUDETYPE")
                Select Case strDataBeaconExcludeType
                    Case "Category"
                        DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category
                    Case "Measure"
                        DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Measure
                End Select
            Catch e1 As Exception
                DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category
            End Try

            Dim DataBeaconExcludeName As String
            Try
                ' A DBNull name cannot convert to String, so the Catch treats it as blank.
                DataBeaconExcludeName = dRow("EXCLUDENAME")
            Catch e1 As Exception
                DataBeaconExcludeName = ""
            End Try

            Dim DataBeaconCommand As String
            Try
                DataBeaconCommand = dRow("DATABEACONCOMMAND")
            Catch e1 As Exception
                DataBeaconCommand = ""
            End Try

            ' Only the name decides whether the trailing row is dropped; type and command are not
            ' consulted.
            If DataBeaconExcludeName.Trim = "" Then
                dtExcludes.Rows.RemoveAt(Me.dtExcludes.Rows.Count - 1)
                Me.ExcludesGrid.Refresh()
            End If


        End If


        ' make sure that the exclude name is not blank
        For Each dRow In Me.dtExcludes.Rows
            Dim DataBeaconExcludeType As DataBeaconExclude.DataBeaconExcludeTypes
            Dim strDataBeaconExcludeType As String

            Try
                strDataBeaconExcludeType = dRow("EXCLUDETYPE")
                Select Case strDataBeaconExcludeType
                    Case "Category"
                        DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category
                    Case "Measure"
                        DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Measure
                End Select
            Catch e1 As Exception
                DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category
            End Try

            Dim DataBeaconExcludeName As String
            Try
                DataBeaconExcludeName = dRow("EXCLUDENAME")
            Catch e1 As Exception
                DataBeaconExcludeName = ""
            End Try

            Dim DataBeaconCommand As String
            Try
                DataBeaconCommand = dRow("DATABEACONCOMMAND")
            Catch e1 As Exception
                DataBeaconCommand = ""
            End Try


            ' The name is added before its blank check, so a blank name also takes part in the
            ' uniqueness pass.
            aName.Add(DataBeaconExcludeName)
            If DataBeaconExcludeName.Trim() = "" Then
                If ShowErrors = True Then
                    MsgBox("Exclude Name column cannot be blank", MsgBoxStyle.Information, "Warning!")
                End If
                Result = False
                Exit For
            End If
        Next

        ' uniqueness of exclude name
        Dim bNotUniqueError As Boolean = False
        If Not aName Is Nothing Then
            For Each ename In aName
                Try
                    ' Hashtable.Add throws on a key already present; names are compared exactly
                    ' and untrimmed, so "Sales" and "sales" or "A" and "A " count as different.
                    htName.Add(ename, ename)
                Catch Exception As Exception
                    bNotUniqueError = True
                    Exit For
                End Try
            Next
        End If

        aName = Nothing
        htName = Nothing

        If bNotUniqueError = True Then
            If ShowErrors = True Then
                MsgBox("Excludes Name name must be unique", MsgBoxStyle.Information, "Warning!")
            End If
            Result = False
            Return Result
        End If

        Return Result

    End Function
    ''' <summary>
    ''' Always starts from a fresh collection, so running it again replaces the previous result
    ''' instead of appending to it; rows are added in table order.
    ''' </summary>
    Private Sub BuildReturnObject()
        If m_ReturnedExcludeObject Is Nothing Then
            m_ReturnedExcludeObject = New DataBeaconExcludeCollection
        Else
            m_ReturnedExcludeObject = Nothing
            m_ReturnedExcludeObject = New DataBeaconExcludeCollection
        End If

        Dim dRow As DataRow
        For Each dRow In Me.dtExcludes.Rows
            Dim DataBeaconExcludeType As DataBeaconExclude.DataBeaconExcludeTypes
            Dim strDataBeaconExcludeType As String

            Try
                ' Same type mapping as Validation: unknown strings keep the enum default and a
                ' DBNull cell becomes Category.
                strDataBeaconExcludeType = dRow("EXCLUDETYPE")
                Select Case strDataBeaconExcludeType
                    Case "Category"
                        DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category
                    Case "Measure"
                        DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Measure
                End Select
            Catch e1 As Exception
                DataBeaconExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category
            End Try

            Dim DataBeaconExcludeName As String
            Try
                DataBeaconExcludeName = dRow("EXCLUDENAME")
            Catch e1 As Exception
                DataBeaconExcludeName = ""
            End Try

            Dim DataBeaconCommand As String
            Try
                ' The command text is copied as it stands in the row, not regenerated here.
                DataBeaconCommand = dRow("DATABEACONCOMMAND")
            Catch e1 As Exception
                DataBeaconCommand = ""
            End Try

            Dim oDataBeaconExclude As New DataBeaconExclude
            oDataBeaconExclude.ExcludeName = DataBeaconExcludeName
            oDataBeaconExclude.ExcludeType = DataBeaconExcludeType
            oDataBeaconExclude.DataBeaconCommand = DataBeaconCommand
            If m_ReturnedExcludeObject IsNot Nothing Then
                m_ReturnedExcludeObject.Add(oDataBeaconExclude)
            End If
        Next
    End Sub

    ''' <summary>
    ''' ExcludeObject is not touched, so it keeps whatever it held before.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Can be set before or after Load; AddNewRow also checks the stored flag, so a locked grid
    ''' gets no automatic blank rows.
    ''' </summary>
    Public WriteOnly Property Editable() As Boolean
        Set(ByVal Value As Boolean)
            m_Editable = Value
            SetEditable()
        End Set
    End Property
    ''' <summary>
    ''' When editable, every column allows editing except the command column, which stays Disabled
    ''' because it is generated from name and type; when locked, all cells become ActivateOnly and
    ''' row add and delete are turned off. Any exception is swallowed, so calling this before the
    ''' columns exist changes nothing.
    ''' </summary>
    Private Sub SetEditable()
        ' toggle Edit mode
        Dim col As UltraWinGrid.UltraGridColumn
        Try

            For Each col In ExcludesGrid.DisplayLayout.Bands(0).Columns

                If m_Editable Then
                    If col.Key = "DATABEACONCOMMAND" Then
                        col.CellActivation = UltraWinGrid.Activation.Disabled
                    Else
                        col.CellActivation = UltraWinGrid.Activation.AllowEdit
                    End If
                Else
                    col.CellActivation = UltraWinGrid.Activation.ActivateOnly
                End If

            Next
            If Not m_Editable Then
                ExcludesGrid.DisplayLayout.Bands(0).Override.AllowDelete = DefaultableBoolean.False
                ExcludesGrid.DisplayLayout.Bands(0).Override.AllowAddNew = UltraWinGrid.AllowAddNew.No
            Else
                ExcludesGrid.DisplayLayout.Bands(0).Override.AllowDelete = DefaultableBoolean.True
                ExcludesGrid.DisplayLayout.Bands(0).Override.AllowAddNew = UltraWinGrid.AllowAddNew.Yes

            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub InitInternals()
        ' The item texts must match the strings Validation and BuildReturnObject map to enum
        ' values, and the enum names LoadDataTableFromExcludesObject writes.
        ExcludesGrid.DisplayLayout.ValueLists.Add("EXCLUDETYPES")
        With ExcludesGrid.DisplayLayout.ValueLists("EXCLUDETYPES").ValueListItems
            .Clear()
            .Add("Category")
            .Add("Measure")

        End With

    End Sub

    ''' <summary>
    ''' Replaces both the DataSet and the table on every call; it does not rebind the grid, which
    ''' SetUpExcludesDataGrid does after calling it.
    ''' </summary>
    Public Sub MakeDataSet(ByVal Excl As DataBeaconExcludeCollection)
        dsExcludes = Nothing
        dsExcludes = New DataSet("dsExcludes")
        If Not dtExcludes Is Nothing Then
            dtExcludes = Nothing
        End If
        dtExcludes = New DataTable("dtExcludes")

        Dim colExcludeName As DataColumn
        Dim colExcludeType As DataColumn
        Dim colDataBeaconCommand As DataColumn

        ' These keys are the ones InitializeLayout configures and the row code indexes; the order
        ' makes name column 0 and type column 1, which AfterCellUpdate and KeyUp rely on.
        colExcludeName = New DataColumn("EXCLUDENAME", GetType(System.String))
        colExcludeType = New DataColumn("EXCLUDETYPE", GetType(System.String))
        colDataBeaconCommand = New DataColumn("DATABEACONCOMMAND", GetType(System.String))

        dtExcludes.Columns.Add(colExcludeName)
        dtExcludes.Columns.Add(colExcludeType)
        dtExcludes.Columns.Add(colDataBeaconCommand)

        If Excl IsNot Nothing Then
            LoadDataTableFromExcludesObject(Excl)
        End If

        ' The table name added here is the data member SetDataBinding uses.
        dsExcludes.Tables.Add(dtExcludes)

    End Sub

    Private Sub SetUpExcludesDataGrid()

        MakeDataSet(m_Excludes)

        ' Gives the user a row to type into at once; when Editable was set False before Load,
        ' AddNewRow returns and the grid stays empty.
        If Me.dtExcludes.Rows.Count = 0 Then AddNewRow()

        ExcludesGrid.SetDataBinding(dsExcludes, "dtExcludes")
    End Sub

    ''' <summary>
    ''' New rows default to a blank name, type Category and an empty command.
    ''' </summary>
    Public Sub AddNewRow()
        If m_Editable = False Then
            Return
        End If
        Dim dRow As DataRow
        dRow = dtExcludes.NewRow()
        dRow("EXCLUDENAME") = ""
        dRow("EXCLUDETYPE") = "Category"
        dRow("DATABEACONCOMMAND") = ""
        dtExcludes.Rows.Add(dRow)

        Me.ExcludesGrid.Refresh()
    End Sub

    ''' <summary>
    ''' Clears first so the collection replaces existing rows rather than adding to them. The type
    ''' is written with enum ToString, so Category and Measure round-trip through the string
    ''' mapping. It needs dtExcludes to exist and a non-Nothing collection, which MakeDataSet
    ''' provides.
    ''' </summary>
    Public Sub LoadDataTableFromExcludesObject(ByRef ExcludesCollection As DataBeaconExcludeCollection)
        dtExcludes.Clear()

        Dim oDataBeaconExclude As DataBeaconExclude

        Dim dRow As DataRow
        For Each oDataBeaconExclude In ExcludesCollection
            dRow = dtExcludes.NewRow()
            dRow("EXCLUDENAME") = oDataBeaconExclude.ExcludeName
            dRow("EXCLUDETYPE") = oDataBeaconExclude.ExcludeType.ToString()
            dRow("DATABEACONCOMMAND") = oDataBeaconExclude.DataBeaconCommand
            dtExcludes.Rows.Add(dRow)
        Next

    End Sub

    ''' <summary>
    ''' Leaves edit mode, moves, then re-enters edit mode so the caret ends up editing the target
    ''' cell; errors such as an empty grid are ignored.
    ''' </summary>
    Public Sub GotoFirstRow()
        Try
            ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
            ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub GotoLastRow()
        Try
            ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
            ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Home, End, Left and Right leave the cell only when its whole text is selected, so inside
    ''' partly selected text they keep their normal editor behaviour. Example: with "abc" fully
    ''' selected, Right moves to the next cell in tab order; an empty cell counts as fully selected
    ''' (0 = 0). Up and Down always move rows. Each move exits edit mode first and re-enters it
    ''' afterwards, and e.Handled stops the grid applying the key a second time.
    ''' </summary>
    Private Sub ExcludesGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ExcludesGrid.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.Home
                    If ExcludesGrid.ActiveCell.SelLength = ExcludesGrid.ActiveCell.Text.Length Then
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.PrevCell, False, False)

                        e.Handled = True
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Windows.Forms.Keys.End
                    If ExcludesGrid.ActiveCell.SelLength = ExcludesGrid.ActiveCell.Text.Length Then
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.NextCell, False, False)
                        e.Handled = True
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Windows.Forms.Keys.Up
                    ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                Case Windows.Forms.Keys.Down
                    ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                Case Windows.Forms.Keys.Right
                    If ExcludesGrid.ActiveCell.SelLength = ExcludesGrid.ActiveCell.Text.Length Then
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Windows.Forms.Keys.Left
                    If ExcludesGrid.ActiveCell.SelLength = ExcludesGrid.ActiveCell.Text.Length Then
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                        ExcludesGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
            End Select

        Catch Exception As Exception
            ' if error just pass
        End Try
    End Sub

    ''' <summary>
    ''' Registers the type value list before a column refers to it, then configures columns by the
    ''' keys MakeDataSet created.
    ''' </summary>
    Private Sub ExcludesGrid_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ExcludesGrid.InitializeLayout
        InitInternals()
        e.Layout.Bands(0).Columns("EXCLUDENAME").Header.Caption = "Category/Measure Name"
        e.Layout.Bands(0).Columns("EXCLUDENAME").CellAppearance.TextTrimming = Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("EXCLUDENAME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("EXCLUDENAME").Width = 125

        e.Layout.Bands(0).Columns("EXCLUDETYPE").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        e.Layout.Bands(0).Columns("EXCLUDETYPE").Header.Caption = "Exclude Type"
        e.Layout.Bands(0).Columns("EXCLUDETYPE").CellAppearance.TextTrimming = Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("EXCLUDETYPE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle


        e.Layout.Bands(0).Columns("EXCLUDETYPE").ValueList = ExcludesGrid.DisplayLayout.ValueLists("EXCLUDETYPES")
        e.Layout.Bands(0).Columns("EXCLUDETYPE").Width = 100

        ' Disabled here at layout time; SetEditable later sets the same value again in editable
        ' mode, or ActivateOnly when locked.
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").CellActivation = UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").Header.Caption = "Command line"
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").Header.Appearance.TextHAlign = Win.HAlign.Left
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").CellAppearance.TextTrimming = Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").Width = 500


    End Sub

    ' Add new row when arrowing past end
    Private Sub ExcludesGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ExcludesGrid.KeyUp
        ' Skips key codes below 32, such as Backspace, Tab, Enter and Escape; arrows, letters and
        ' Space pass through.
        If e.KeyValue < 32 Then Exit Sub
        Try
            If Not ExcludesGrid.ActiveCell Is Nothing Then
                ' Cells(0) is the name column. A row is appended only when the active row is the
                ' last one and has a name, so at most one blank row trails, and Validation drops
                ' it on OK.
                If Not ExcludesGrid.ActiveRow.Cells(0).Text.Trim = "" Then
                    If Not ExcludesGrid.ActiveCell.Row.HasNextSibling Then
                        AddNewRow()
                    End If
                End If
            End If
        Catch Exception As Exception
        End Try
    End Sub

    Private Sub ExcludesGrid_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles ExcludesGrid.AfterCellUpdate
        Try
            If Not ExcludesGrid.ActiveRow Is Nothing Then
                ' Indexes 0 and 1 are the name and type columns; edits to either one regenerate
                ' the commands for all rows, not just the edited row.
                If e.Cell.Column.Index = 0 Or e.Cell.Column.Index = 1 Then
                    BuildDataBeaconCommand()
                End If

            End If
        Catch Exception As Exception
        End Try
    End Sub

    ' when excludes type or name changed
    ' build command line
    Private Sub BuildDataBeaconCommand()
        ' Rows whose name or type is blank keep the command text they already had; other rows are
        ' overwritten.
        If Me.dtExcludes Is Nothing Then Exit Sub
        Dim dRow As DataRow
        If Me.dtExcludes.Rows.Count > 0 Then
            For Each dRow In dtExcludes.Rows
                Dim ExcludeType As String
                Dim ExcludeName As String
                Try
                    ExcludeType = dRow("EXCLUDETYPE")
                Catch e1 As Exception
                    ' A DBNull type is treated as Category when building the command.
                    ExcludeType = DataBeaconExclude.DataBeaconExcludeTypes.Category.ToString()
                End Try

                Try
                    ExcludeName = dRow("EXCLUDENAME")
                Catch e1 As Exception
                    ExcludeName = ""
                End Try

                If Not ExcludeType.Trim = "" AndAlso Not ExcludeName.Trim = "" Then
                    dRow("DATABEACONCOMMAND") = BuildDataBeaconCommand(ExcludeName, ExcludeType)

                End If

            Next

            Me.ExcludesGrid.Refresh()
        End If


    End Sub

    ''' <summary>
    ''' Example: name " Sales " with type "Measure" gives "-Dexcludemeasure=Sales"; the type is
    ''' lowercased, the name trimmed and not quoted.
    ''' </summary>
    Private Function BuildDataBeaconCommand(ByVal ExcludeName As String, ByVal ExcludesType As String) As String
        If ExcludeName Is Nothing Then Return ""
        If ExcludesType Is Nothing Then Return ""
        Return "-Dexclude" & ExcludesType.ToLower & "=" & ExcludeName.Trim()
    End Function

End Class
End Namespace
