' Edits a list of DataBeacon QBE parameter entries in a form. The incoming DataBeaconQBECollection
' is copied into a five-column string DataTable, and an UltraGrid is bound to that table. The user
' edits the name, expression and value columns. After any edit to those three, BuildQBE recomputes
' the ASQBE and DATABEACONCOMMAND columns for every row from each row's expression type and value.
' OK runs Validation, builds a new collection from the rows into QBEObject and sets Status to True
' before closing. The Editable flag, read by SetEditable and AddNewRow, switches the grid between
' edit and read-only modes.
Imports Infragistics.Win.UltraWinGrid
Imports XDoc.CRUtility.DataBeacon


Namespace AldaZo
''' <summary>
''' The grid's key, activate and update handlers keep a spare blank row at the end and keep the
''' computed columns current; callers read Status and QBEObject once the form has closed.
''' </summary>
Public Class DataBeaconQBEWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collection handed to the constructor; SetUpQBEDataGrid copies it into dtQBE at load, and no
    ''' shown method writes back into it.
    ''' </summary>
    Private m_QBE As DataBeaconQBECollection
    Private m_OrigQBE As DataBeaconQBECollection
    ''' <summary>
    ''' True by default; when False, AddNewRow does nothing and SetEditable makes every column
    ''' activate-only with row adds and deletes turned off.
    ''' </summary>
    Private m_Editable As Boolean
    ''' <summary>
    ''' Row source of the grid, one row per QBE entry with all five columns typed String;
    ''' MakeDataSet replaces it and every other method reads it, so it is Nothing until the form
    ''' loads or MakeDataSet is called.
    ''' </summary>
    Private dtQBE As DataTable
    Private dsQBE As DataSet
    ''' <summary>
    ''' Set to False at Load and by Cancel, and set to True only after OK passes Validation, so
    ''' closing the window any other way reports False.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' Nothing until OK succeeds; each successful OK replaces it with a fresh collection built from
    ''' the table rows.
    ''' </summary>
    Private m_ReturnedQBEObject As DataBeaconQBECollection


    Public Sub New(ByVal qbeCollection As DataBeaconQBECollection)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        m_QBE = qbeCollection
        m_OrigQBE = qbeCollection
        m_Editable = True

    End Sub
    ''' <summary>
    ''' Load applies the current m_Editable value, so a value given to Editable before the form
    ''' loads lasts.
    ''' </summary>
    Private Sub DataBeaconQBEWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False
        ' The grid is bound before SetEditable runs, because SetEditable walks the columns of band
        ' 0, and the grid creates those columns when the data source is bound.
        SetUpQBEDataGrid()
        SetEditable()
    End Sub


    ''' <summary>
    ''' Read by the caller after the form closes to learn whether OK was accepted; the public setter
    ''' lets a caller override it.
    ''' </summary>
    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the collection made by BuildReturnObject, or Nothing if OK never passed validation.
    ''' </summary>
    Public ReadOnly Property QBEObject() As DataBeaconQBECollection
        Get
            Return m_ReturnedQBEObject
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Validation may first drop the trailing blank row, and it shows its messages because
        ' ShowErrors is True here.
        Dim bOK As Boolean = Validation(True)
        If bOK Then
            ' The return object is built only once every row has passed the checks, so it never
            ' contains blank or duplicate names.
            BuildReturnObject()
            m_Status = True
            Me.Close()
        End If


    End Sub
    ''' <summary>
    ''' Returns True when every row has a non-blank name and value and no name occurs twice. A last
    ''' row whose name and value are both blank is first removed from dtQBE, so the spare row kept
    ''' by QBEGrid_KeyUp does not fail the check; that removal stays even when the result is False.
    ''' ShowErrors controls the two blank-column messages.
    ''' </summary>
    Public Function Validation(ByVal ShowErrors As Boolean) As Boolean
        Dim bReturn As Boolean = True
        Dim arrNames As New ArrayList
        Dim dtr As DataRow
        Dim strBeaconName As String
        Dim strExp As String
        Dim strLiteral As String
        Dim strAsQbe As String
        Dim strDataBeaconCmd As String
        Dim bDupFound As Boolean
        Dim hshTable As Hashtable

        hshTable = New Hashtable

        ' Only the last row is a candidate for removal; a blank row in the middle is left in place
        ' to fail the checks below.
        If dtQBE.Rows.Count > 0 Then
            dtr = dtQBE.Rows(dtQBE.Rows.Count - 1)
            Try
                ' Converting a DBNull cell to String throws, so each Try maps a missing value to
                ' an empty string.
                strBeaconName = dtr("PARAMETERNAME")
            Catch ex As Exception
                strBeaconName = ""
            End Try
            Try
                strExp = dtr("EXPRESSIONSTRING")
            Catch ex As Exception
                strExp = ""
            End Try
            Try
                strLiteral = dtr("VALUE")
            Catch ex As Exception
                strLiteral = ""
            End Try
            Try
                strAsQbe = dtr("ASQBE")
            Catch ex As Exception
                strAsQbe = ""
            End Try
            Try
                strDataBeaconCmd = dtr("DATABEACONCOMMAND")
            Catch ex As Exception
                strDataBeaconCmd = ""
            End Try
            ' Example: a trailing row with name "", expression "=" and value "" is removed,
            ' because only the name and value are tested.
            If strBeaconName.Trim = "" And strLiteral.Trim = "" Then
                dtQBE.Rows.RemoveAt(dtQBE.Rows.Count - 1)
                QBEGrid.Refresh()
            End If
        End If

        ' Stops at the first row with a blank name or value; the names gathered up to and
        ' including that row still go through the duplicate check.
        For Each dtr In dtQBE.Rows
            Try
                strBeaconName = dtr("PARAMETERNAME")
            Catch ex As Exception
                strBeaconName = ""
            End Try
            Try
                strExp = dtr("EXPRESSIONSTRING")
            Catch ex As Exception
                strExp = ""
            End Try
            Try
                strLiteral = dtr("VALUE")
            Catch ex As Exception
                strLiteral = ""
            End Try
            Try
                strAsQbe = dtr("ASQBE")
            Catch ex As Exception
                strAsQbe = ""
            End Try
            Try
                strDataBeaconCmd = dtr("DATABEACONCOMMAND")
            Catch ex As Exception
                strDataBeaconCmd = ""
            End Try

            ' The name is stored untrimmed, so the duplicate check compares the text exactly as
            ' entered.
            arrNames.Add(strBeaconName)

            If strBeaconName.Trim = "" Then
                If ShowErrors Then
                    MsgBox("Parameter Name column cannot be blank", MsgBoxStyle.Information, "Warning!")
                End If
                bReturn = False
                Exit For
            End If
            If strLiteral.Trim = "" Then
                If ShowErrors Then
                    MsgBox("Value column cannot be blank", MsgBoxStyle.Information, "Warning!")
                End If
                bReturn = False
                Exit For
            End If
        Next
        bDupFound = False
        If Not arrNames Is Nothing Then
            Dim strTemp As String
            ' Hashtable.Add throws when the key is already present, and that marks a duplicate;
            ' string keys compare exactly, so "State" and "state", or "State " and "State", count
            ' as different names.
            For Each strTemp In arrNames
                Try
                    hshTable.Add(strTemp, strTemp)
                Catch ex As Exception
                    bDupFound = True
                    Exit For
                End Try
            Next
        End If

        arrNames = Nothing
        hshTable = Nothing


        ' A duplicate turns an earlier True result into False.
        If bDupFound Then
            MsgBox("Parameter name must be unique", MsgBoxStyle.Information, "Warning!")
            bReturn = False
            Return bReturn
        End If
        Return bReturn

    End Function


    ''' <summary>
    ''' Called only from btnOK_Click after Validation succeeds. Each call drops any earlier result
    ''' and adds one DataBeaconQBE per table row, in row order, copying all five columns. ASQBE and
    ''' DATABEACONCOMMAND are copied as they stand in the table, so they reflect the most recent
    ''' BuildQBE run.
    ''' </summary>
    Private Sub BuildReturnObject()
        If m_ReturnedQBEObject Is Nothing Then
            m_ReturnedQBEObject = New DataBeaconQBECollection()
        Else
            m_ReturnedQBEObject = Nothing
            m_ReturnedQBEObject = New DataBeaconQBECollection()
        End If

        Dim strBeaconName As String
        Dim strExp As String
        Dim strLiteral As String
        Dim strAsQbe As String
        Dim strDataBeaconCmd As String

        Dim dr As DataRow
        Dim qbe As DataBeaconQBE

        For Each dr In dtQBE.Rows
            Try
                strBeaconName = dr("PARAMETERNAME")
            Catch ex As Exception
                strBeaconName = ""
            End Try
            Try
                strExp = dr("EXPRESSIONSTRING")
            Catch ex As Exception
                strExp = ""
            End Try
            Try
                strLiteral = dr("VALUE")
            Catch ex As Exception
                strLiteral = ""
            End Try
            Try
                strAsQbe = dr("ASQBE")
            Catch ex As Exception
                strAsQbe = ""
            End Try
            Try
                strDataBeaconCmd = dr("DATABEACONCOMMAND")
            Catch ex As Exception
                strDataBeaconCmd = ""
            End Try
            ' A new object is made per row, so the returned entries are separate objects from
            ' those in m_QBE.
            qbe = New DataBeaconQBE
            qbe.ParameterName = strBeaconName
            qbe.ExpressionString = strExp
            qbe.Value = strLiteral
            qbe.AsQBE = strAsQbe
            qbe.DataBeaconCommand = strDataBeaconCmd
            If Not m_ReturnedQBEObject Is Nothing Then
                m_ReturnedQBEObject.Add(qbe)
            End If

        Next

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only Status changes here; QBEObject is left as it was.
        m_Status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the mode and also applies it at once, so the form can be switched between modes after
    ''' it has loaded.
    ''' </summary>
    Public WriteOnly Property Editable() As Boolean
        Set(ByVal Value As Boolean)
            m_Editable = Value
            SetEditable()
        End Set
    End Property

    ''' <summary>
    ''' In edit mode the two computed columns stay disabled and the others are editable. In
    ''' read-only mode every column, including the computed ones, becomes activate-only: cells can
    ''' be selected but not changed, and adding and deleting rows is turned off. Any exception ends
    ''' the update silently, possibly partway through the columns.
    ''' </summary>
    Private Sub SetEditable()
        Try
            Dim col As UltraGridColumn
            For Each col In QBEGrid.DisplayLayout.Bands(0).Columns
                If (m_Editable) Then
                    If col.Key = "ASQBE" Or col.Key = "DATABEACONCOMMAND" Then
                        col.CellActivation = Activation.Disabled
                    Else
                        col.CellActivation = Activation.AllowEdit
                    End If
                Else
                    col.CellActivation = Activation.ActivateOnly
                End If
            Next
            If Not m_Editable Then
                QBEGrid.DisplayLayout.Bands(0).Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
                QBEGrid.DisplayLayout.Bands(0).Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
            Else
                QBEGrid.DisplayLayout.Bands(0).Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True
                QBEGrid.DisplayLayout.Bands(0).Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the "EXPRESSIONS" drop-down used by the Expression column. These strings must match
    ''' the Case labels in BuildQBE and GetHelpText exactly, because both select on the stored text.
    ''' An item added here without a matching case makes BuildQBE return an empty string.
    ''' </summary>
    Private Sub InitInternals()
        Dim columnValueList As Infragistics.Win.ValueListItemsCollection
        QBEGrid.DisplayLayout.ValueLists.Add("EXPRESSIONS")
        columnValueList = QBEGrid.DisplayLayout.ValueLists("EXPRESSIONS").ValueListItems
        columnValueList.Clear()
        columnValueList.Add("=")
        columnValueList.Add(">")
        columnValueList.Add("<")
        columnValueList.Add(">=")
        columnValueList.Add("<=")
        columnValueList.Add("NOT LIKE")
        columnValueList.Add("NOT EQUAL TO")
        columnValueList.Add("LIKE LIST AND")
        columnValueList.Add("LIKE LIST OR")
        columnValueList.Add("BETWEEN")
        columnValueList.Add("LIST OF VALUES")
        columnValueList.Add("CUSTOM")

        columnValueList = Nothing
    End Sub

    ''' <summary>
    ''' Replaces dsQBE and dtQBE with new objects and fills the table from qbe, or leaves it empty
    ''' when qbe is Nothing. The column names here are the keys every other method uses, and the
    ''' table name "dtQBE" is the data member SetUpQBEDataGrid binds to.
    ''' </summary>
    Public Sub MakeDataSet(ByVal qbe As DataBeaconQBECollection)
        Dim dc1 As DataColumn
        Dim dc2 As DataColumn
        Dim dc3 As DataColumn
        Dim dc4 As DataColumn
        Dim dc5 As DataColumn

        Dim strTable As String

        dsQBE = Nothing
        dsQBE = New DataSet("dsQBE")
        If Not dtQBE Is Nothing Then
            dtQBE = Nothing
        End If

        dtQBE = New DataTable("dtQBE")

        dc1 = New DataColumn("PARAMETERNAME", GetType(String))
        dc2 = New DataColumn("EXPRESSIONSTRING", GetType(String))
        dc3 = New DataColumn("VALUE", GetType(String))
        dc4 = New DataColumn("ASQBE", GetType(String))
        dc5 = New DataColumn("DATABEACONCOMMAND", GetType(String))

        dtQBE.Columns.Add(dc1)
        dtQBE.Columns.Add(dc2)
        dtQBE.Columns.Add(dc3)
        dtQBE.Columns.Add(dc4)
        dtQBE.Columns.Add(dc5)

        ' LoadDataTableFromQBEObject writes into the five columns by name, so it must run after
        ' they are added.
        If Not qbe Is Nothing Then
            LoadDataTableFromQBEObject(qbe)
        End If

        dsQBE.Tables.Add(dtQBE)
    End Sub

    Private Sub SetUpQBEDataGrid()

        ' In edit mode an empty table gets one row so the user has somewhere to type; in read-only
        ' mode AddNewRow does nothing and the grid can stay empty.
        MakeDataSet(m_QBE)
        If dtQBE.Rows.Count = 0 Then
            AddNewRow()
        End If
        ' Binding after the row is added means the grid shows it from the start; binding also
        ' raises InitializeLayout, which sets up the columns and the drop-down.
        QBEGrid.SetDataBinding(dsQBE, "dtQBE")

    End Sub

    ''' <summary>
    ''' Appends a row with a blank name and value and "=" as the expression, so BuildQBE passes its
    ''' value through unchanged. Used for the first row at load and by QBEGrid_KeyUp to keep a spare
    ''' row at the end.
    ''' </summary>
    Public Sub AddNewRow()
        If Not m_Editable Then
            Exit Sub
        End If
        Dim dr As DataRow
        dr = dtQBE.NewRow()

        dr("PARAMETERNAME") = ""
        dr("EXPRESSIONSTRING") = "="
        dr("VALUE") = ""
        dr("ASQBE") = ""
        dr("DATABEACONCOMMAND") = ""
        dtQBE.Rows.Add(dr)
        QBEGrid.Refresh()

    End Sub
    ''' <summary>
    ''' Clears dtQBE's rows and adds one row per item, in enumeration order. BuildQBE is not run
    ''' here, so ASQBE and DATABEACONCOMMAND hold whatever the items carried.
    ''' </summary>
    Public Sub LoadDataTableFromQBEObject(ByRef qbeCollection As DataBeaconQBECollection)
        dtQBE.Clear()
        Dim qbe As DataBeaconQBE
        Dim dr As DataRow
        For Each qbe In qbeCollection
            dr = dtQBE.NewRow()
            dr("PARAMETERNAME") = qbe.ParameterName
            dr("EXPRESSIONSTRING") = qbe.ExpressionString
            dr("VALUE") = qbe.Value
            dr("ASQBE") = qbe.AsQBE
            dr("DATABEACONCOMMAND") = qbe.DataBeaconCommand
            dtQBE.Rows.Add(dr)
        Next

    End Sub


    ''' <summary>
    ''' Leaves edit mode, moves to the first row and puts the new cell into edit mode; any exception
    ''' is ignored.
    ''' </summary>
    Public Sub GotoFirstRow()

        Try

            QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
            QBEGrid.PerformAction(UltraGridAction.FirstRowInGrid, False, False)
            QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same sequence as GotoFirstRow, but moves to the last row, which in edit mode is usually the
    ''' spare blank row.
    ''' </summary>
    Public Sub GotoLastRow()

        Try

            QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
            QBEGrid.PerformAction(UltraGridAction.LastRowInGrid, False, False)
            QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Home, End, Left and Right move between cells only when the whole cell text is selected,
    ''' which also holds for an empty cell (0 = 0); otherwise the key reaches the editor and moves
    ''' the caret. Up and Down always move. Each move leaves edit mode first and re-enters it
    ''' afterwards, and e.Handled keeps the grid from acting on the key again. With no active cell,
    ''' the property access throws and the exception is swallowed.
    ''' </summary>
    Private Sub QBEGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles QBEGrid.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Home
                    If QBEGrid.ActiveCell.SelLength = QBEGrid.ActiveCell.Text.Length Then
                        QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        QBEGrid.PerformAction(UltraGridAction.FirstCellInRow, False, False)
                        e.Handled = True
                        QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

                    End If
                Case Keys.End
                    If QBEGrid.ActiveCell.SelLength = QBEGrid.ActiveCell.Text.Length Then

                        QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        QBEGrid.PerformAction(UltraGridAction.LastCellInRow, False, False)
                        e.Handled = True
                        QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

                    End If
                Case Keys.Up
                    QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    QBEGrid.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

                Case Keys.Down
                    QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    QBEGrid.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                Case Keys.Right
                    If QBEGrid.ActiveCell.SelLength = QBEGrid.ActiveCell.Text.Length Then

                        QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        QBEGrid.PerformAction(UltraGridAction.NextCell, False, False)
                        e.Handled = True
                        QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

                    End If
                Case Keys.Left
                    If QBEGrid.ActiveCell.SelLength = QBEGrid.ActiveCell.Text.Length Then

                        QBEGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        QBEGrid.PerformAction(UltraGridAction.PrevCell, False, False)
                        e.Handled = True
                        QBEGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
            End Select
        Catch ex As Exception

        End Try

    End Sub

    Private Sub QBEGrid_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles QBEGrid.InitializeLayout
        ' Must run first, because the Expression column below is given the "EXPRESSIONS" list that
        ' InitInternals creates.
        InitInternals()

        e.Layout.Bands(0).Columns("PARAMETERNAME").Header.Caption = "DataBeacon Parameter"
        e.Layout.Bands(0).Columns("PARAMETERNAME").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("PARAMETERNAME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("PARAMETERNAME").Width = 125

        ' DropDownValidate limits the cell to the list's items, so BuildQBE normally receives one
        ' of its Case labels.
        e.Layout.Bands(0).Columns("EXPRESSIONSTRING").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
        e.Layout.Bands(0).Columns("EXPRESSIONSTRING").Header.Caption = "Expression"
        e.Layout.Bands(0).Columns("EXPRESSIONSTRING").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("EXPRESSIONSTRING").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("EXPRESSIONSTRING").ValueList = QBEGrid.DisplayLayout.ValueLists("EXPRESSIONS")
        e.Layout.Bands(0).Columns("EXPRESSIONSTRING").Width = 100

        e.Layout.Bands(0).Columns("VALUE").Header.Caption = "Value"
        e.Layout.Bands(0).Columns("VALUE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("VALUE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("VALUE").Width = 100
        ' ASQBE and DATABEACONCOMMAND are filled by BuildQBE, so they start disabled here;
        ' SetEditable later resets their activation for the chosen mode.
        e.Layout.Bands(0).Columns("ASQBE").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled

        e.Layout.Bands(0).Columns("ASQBE").Header.Caption = "As QBE"
        e.Layout.Bands(0).Columns("ASQBE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("ASQBE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("ASQBE").Width = 150
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled

        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").Header.Caption = "Command line"
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("DATABEACONCOMMAND").Width = 500

    End Sub

    ''' <summary>
    ''' Keeps one spare row at the end: after a key in the last row, when that row's first cell (the
    ''' parameter name) is not blank, AddNewRow appends another row. Key codes below 32, such as
    ''' Backspace (8), Tab (9), Enter (13) and Escape (27), never add a row; the arrow keys (37 to
    ''' 40) do pass this filter.
    ''' </summary>
    Private Sub QBEGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles QBEGrid.KeyUp
        If e.KeyValue < 32 Then
            Exit Sub
        End If
        Try
            If Not QBEGrid.ActiveCell Is Nothing Then
                If Not QBEGrid.ActiveRow.Cells(0).Text.Trim = "" Then
                    If Not QBEGrid.ActiveCell.Row.HasNextSibling Then
                        AddNewRow()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub QBEGrid_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles QBEGrid.AfterCellUpdate
        Try
            ' Name (index 0), Expression (index 1) and Value (index 2) edits rebuild the strings.
            If Not QBEGrid.ActiveRow Is Nothing AndAlso (e.Cell.Column.Index = 0 Or e.Cell.Column.Index = 1 Or e.Cell.Column.Index = 2) Then
                BuildQBE()
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Recomputes ASQBE and DATABEACONCOMMAND for every row, not only the edited one. A row whose
    ''' value holds both &lt;CRP&gt; and &lt;/CRP&gt; (case-sensitive) is switched to CUSTOM before
    ''' its QBE is built. The notice is shown once after the loop, however many rows were switched.
    ''' </summary>
    Private Sub BuildQBE()
        Dim strExp As String
        Dim dr As DataRow
        Dim strQBE As String
        Dim strBeaconName As String
        Dim strValue As String
        Dim bReset As Boolean = False

        If dtQBE Is Nothing Then
            Exit Sub
        End If

        If dtQBE.Rows.Count > 0 Then

            For Each dr In dtQBE.Rows

                Try
                    strBeaconName = dr("PARAMETERNAME")
                Catch ex As Exception
                    strBeaconName = ""
                End Try
                Try
                    strExp = dr("EXPRESSIONSTRING")
                Catch ex As Exception
                    strExp = ""
                End Try
                Try
                    strValue = dr("VALUE")
                Catch ex As Exception
                    strValue = ""
                End Try

                ' If the value has <CRP> tags, then give a warning message, set to custom
                If InStr(strValue, "<CRP>", CompareMethod.Binary) > 0 And InStr(strValue, "</CRP>", CompareMethod.Binary) > 0 Then
                    If strExp <> "CUSTOM" Then
                        bReset = True
                        dr("EXPRESSIONSTRING") = "CUSTOM"
                        strExp = "CUSTOM"
                    End If
                End If

                ' Example: name "State", expression "LIKE LIST OR" and value "CA, CT" give ASQBE
                ' "CA|CT" and command "-DState.value=CA|CT".
                strQBE = BuildQBE(strExp, strValue)
                dr("ASQBE") = strQBE
                dr("DATABEACONCOMMAND") = BuildDataBeaconCommand(strBeaconName, strQBE)
            Next
            QBEGrid.Refresh()
            ' Pending messages are processed so the refreshed grid is painted before the modal
            ' message box below.
            Application.DoEvents()
            If bReset Then
                MsgBox("Parameterized DataBeacon clauses require expression type to be custom.  This means you must pass in a properly formatted Query By Expression value", MsgBoxStyle.Information, "Information")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns an expression type and a raw value into QBE text. Examples: "=" returns the value as
    ''' is; "&gt;" with "10" gives "&gt;10"; "NOT LIKE" with "CA" gives "!CA"; "NOT EQUAL TO" with
    ''' "CA" gives "!'CA'". Any type not listed, including an empty one, yields an empty string.
    ''' </summary>
    Private Function BuildQBE(ByVal ExpType As String, ByVal Value As String) As String
        Dim strOp As String
        Dim i As Integer
        Dim arrValues() As String
        Dim strTemp As String
        Dim strEsc As String

        Select Case ExpType
            Case "="
                Return Value
            Case ">", "<", ">=", "<="
                Return ExpType.Trim & Value
            Case "NOT LIKE"
                Return "!" & Value
            Case "NOT EQUAL TO"
                Return "!'" & Value & "'"
            ' The value is split on commas, and each piece is trimmed and joined with strOp; for
            ' LIST OF VALUES each piece is also quoted with strEsc. Example: "CA, CT,NV" gives
            ' "CA&CT&NV" for LIKE LIST AND and "'CA'|'CT'|'NV'" for LIST OF VALUES, and BETWEEN
            ' with "10,20" gives "10-20". A value with no comma gives an empty string for these
            ' four types.
            Case "LIKE LIST AND", "LIKE LIST OR", "BETWEEN", "LIST OF VALUES"
                arrValues = Nothing
                strTemp = ""
                strEsc = ""
                If ExpType = "LIKE LIST AND" Then
                    strOp = "&"
                End If
                If ExpType = "LIKE LIST OR" Then
                    strOp = "|"
                End If
                If ExpType = "BETWEEN" Then
                    strOp = "-"
                End If
                If ExpType = "LIST OF VALUES" Then
                    strOp = "|"
                    strEsc = "'"
                End If

                If InStr(Value, ",") > 0 Then
                    arrValues = Value.Split(","c)
                    If arrValues.GetUpperBound(0) > 0 Then
                        For i = 0 To arrValues.GetUpperBound(0)
                            ' A trailing comma leaves an empty last piece, so "CA," under LIKE
                            ' LIST AND gives "CA&".
                            strTemp = strTemp & strEsc & arrValues(i).Trim() & strEsc
                            If i < arrValues.GetUpperBound(0) Then
                                strTemp = strTemp & strOp
                            End If
                        Next
                    End If
                End If
                Return strTemp
            Case "CUSTOM"
                Return Value


        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Example: name " State " and QBE "CA&amp;CT" give "-DState.value=CA&amp;CT". Only the name is
    ''' trimmed; the QBE text is appended unchanged. Nothing for either argument gives an empty
    ''' string.
    ''' </summary>
    Private Function BuildDataBeaconCommand(ByVal ParameterName As String, ByVal AsQBE As String) As String

        If ParameterName Is Nothing Then
            Return ""
        End If
        If AsQBE Is Nothing Then
            Return ""
        End If

        Return "-D" & ParameterName.Trim & ".value=" & AsQBE

    End Function

    ''' <summary>
    ''' Shows help only while a Value cell (index 2) is active, choosing the text from the same
    ''' row's Expression cell (index 1); any other cell clears the label. If the handler throws, for
    ''' example because there is no active cell, the label keeps its previous text.
    ''' </summary>
    Private Sub QBEGrid_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles QBEGrid.AfterCellActivate
        Dim strExp As String
        Try
            If Not QBEGrid.ActiveRow Is Nothing Then
                If QBEGrid.ActiveCell.Column.Index = 2 Then
                    strExp = QBEGrid.ActiveRow.Cells(1).Text
                    lblHelp.Text = GetHelpText(strExp)
                Else
                    lblHelp.Text = ""
                End If
            Else
                lblHelp.Text = ""
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Matches the expression text against the drop-down items by exact Select Case comparison; an
    ''' expression that matches none of them, including an empty one, gets an empty help text.
    ''' </summary>
    Private Function GetHelpText(ByVal ExpType As String) As String

        Select Case ExpType
            Case "=", ">", "<", ">=", "<=", "NOT LIKE", "NOT EQUAL TO"
                Return "Enter literal value or ValtaTec Integration Studio Parameter (<CRP>parameter name</CRP>).  Do not use single or double quotes for strings."
            Case "LIKE LIST AND", "LIKE LIST OR", "LIST OF VALUES"
                Return "Enter literal values separated by a comma (ex: CA,CT,OH,FL) or use ValtaTec Integration Studio Parameters (<CRP>parameter1</CRP>,<CRP>parameter2</CRP>).  Do not use single or double quotes for strings."

            Case "BETWEEN"
                Return "Enter two literal values separated by a comma (ex: 10,20 or 1/1/2005,5/1/2005) or use ValtaTec Integration Studio Parameters (<CRP>parameter1</CRP>,<CRP>parameter2</CRP>).  Do not use single or double quotes for strings."
            Case "CUSTOM"
                Return "Enter a valid QBE expression as described in the DataBeacon Builder Guide (examples separated by a semi-colon: 10-20;  !CA;   CA&CT;    1|6-8; 'CA'|'CT'|'NV'; etc...)"
        End Select
        Return ""


    End Function

End Class
End Namespace
