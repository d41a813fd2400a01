' Lets the user edit an ordered list of SQL statements in a grid, each with a category, a
' description and an error action, and run them one at a time or all in order against a server.
' LoadDialog copies the statement collection into a DataTable that is bound to the grid.
' SaveDialog rebuilds the collection from that table when OK is pressed or a file is opened or
' saved. Each row carries a hidden UID from a running counter, so an insert can find the row's
' place in the table. Before any run, GetParameters asks the server for parameter values.
' ExecuteSQL then substitutes them and sends a non-query command through a shared send-and-wait
' form, which is torn down when the dialog closes.
Imports PelreTo.PririRia
Imports LanraTor.LanraTor

Public Class RunSQLsDialog
    ''' <summary>
    ''' Connection given to every send-and-wait form and to the SQL editor; Load tells the user and
    ''' asks the dialog to close when it is Nothing.
    ''' </summary>
    Private m_Conn As SmartConnection
    Private ServerWaitTime As Integer
    ''' <summary>
    ''' Statement list the dialog edits: LoadDialog reads it into the table, SaveDialog clears and
    ''' refills it from the table, and the SQL property hands it to the caller after the dialog
    ''' closes.
    ''' </summary>
    Private m_SQL As SQLStatementCollection
    ''' <summary>
    ''' True only after OK has saved the grid; Load and Cancel set it False.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' DataTable bound to the grid; its column order UID, CATEGORY, SQL, ACTION, DESCRIPTION is
    ''' what SQL_CELL relies on.
    ''' </summary>
    Private m_SQLDT As DataTable
    ''' <summary>
    ''' SQL editor reused for every cell-button click, created once in Load.
    ''' </summary>
    Private m_SQLWin As DMLSql
    ''' <summary>
    ''' Send-and-wait form shared by all ExecuteSQL calls: created on the first run, reset after
    ''' each send and disposed only in FormClosing.
    ''' </summary>
    Private SendAndWaitForm As CRSendAndWaitForm = Nothing
    Private m_JobWorld As CRJobWorld
    ''' <summary>
    ''' Parameter values chosen by GetParameters for the current run and substituted by ExecuteSQL;
    ''' Nothing means an empty parameter collection is used.
    ''' </summary>
    Private m_Parameters As CRParametersCollection
    ''' <summary>
    ''' Last UID handed out. It is never reset, so UIDs stay unique across reloads, e.g. three
    ''' loaded rows get 1, 2 and 3 and the next added row gets 4.
    ''' </summary>
    Private m_Sequence As Integer
    ''' <summary>
    ''' Database type code that ExecuteSQL maps onto the provider family sent to the server.
    ''' </summary>
    Private m_DBType As String
    ''' <summary>
    ''' Connect string sent with every statement after parameter substitution.
    ''' </summary>
    Private m_ConnectString As String

    ''' <summary>
    ''' Index of the SQL cell in a grid row: UID is 0, CATEGORY 1 and SQL 2, following the column
    ''' order LoadDialog creates. Reordering those columns makes the execute and copy buttons read
    ''' the wrong cell.
    ''' </summary>
    Private Const SQL_CELL = 2

    Private HelpPath As String

#Region "Setup and Initialization"
    ''' <summary>
    ''' Stores the connection settings and sizes the form; the SQL editor and the grid are set up
    ''' later in Load. A Nothing collection becomes an empty one so later code can enumerate it.
    ''' </summary>
    Public Sub New(ByVal conn As SmartConnection, ByVal WaitTime As Integer, ByVal SQL As SQLStatementCollection, ByVal DbType As String, ByVal ConnectString As String, ByVal jw As CRJobWorld)
        MyBase.New()

        InitializeComponent()

        If SQL Is Nothing Then
            m_SQL = New SQLStatementCollection
        Else
            m_SQL = SQL
        End If

        m_DBType = DbType
        m_ConnectString = ConnectString

        m_Conn = conn
        ServerWaitTime = WaitTime
        m_JobWorld = jw

        m_Sequence = 0

        Dim ScreenWidth As Integer
        Dim ScreenHeight As Integer

        ScreenWidth = Screen.PrimaryScreen.Bounds.Width
        ScreenHeight = Screen.PrimaryScreen.Bounds.Height

        ' The form takes 80% of the primary screen. On a 1920 x 1080 screen it becomes 1536 x 864,
        ' with Left (1920 - 1536) / 2 = 192 and Top (1080 - 864) / 4 = 54. It is centred across
        ' but sits in the upper part of the screen. The Double results are converted to Integer on
        ' assignment.
        Me.Width = ScreenWidth * 0.8
        Me.Height = ScreenHeight * 0.8

        Me.Left = (ScreenWidth - Me.Width) / 2
        Me.Top = (ScreenHeight - Me.Height) / 4
    End Sub

    ''' <summary>
    ''' Order matters here: InitializeGrid creates the "Actions" value list before LoadDialog binds
    ''' the table. Binding raises ug_InitializeLayout, which attaches that list to the ACTION
    ''' column.
    ''' </summary>
    Private Sub RunSQLsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False

        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory

        ' Adds a trailing backslash when the base folder lacks one, so the help file name is
        ' appended as a separate path part.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If

        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        If m_Conn Is Nothing Then
            MsgBox("Not connected to server, local or remote", MsgBoxStyle.Information, "Error")
            Me.Close()
        End If

        ' Created with empty SQL; each cell-button click sets its text before showing it.
        m_SQLWin = New DMLSql("", m_JobWorld, m_Conn, ServerWaitTime)

        m_SQLWin.InitializeIntellisense()
        m_SQLWin.ConfigureSyntaxEditorForSQL()

        InitializeGrid()

        LoadDialog()
    End Sub

    ''' <summary>
    ''' Releases the shared send-and-wait form left by ExecuteSQL. Errors while tearing it down are
    ''' ignored so closing always completes, and Finally clears the field either way.
    ''' </summary>
    Private Sub RunSQLsDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If SendAndWaitForm IsNot Nothing Then
            Try
                SendAndWaitForm.Reset(m_Conn, ServerWaitTime)
                SendAndWaitForm.UnHookEvents()
                SendAndWaitForm.Dispose()
            Catch ex As Exception

            Finally
                SendAndWaitForm = Nothing
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Lets the caller tell OK apart from Cancel or the close box; only btnOK_Click sets it True.
    ''' </summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Status = m_Status
        End Get
    End Property

    ''' <summary>
    ''' Read after the dialog closes to get the saved statements. A value set while the dialog is
    ''' open is only shown after the next LoadDialog, which runs on Load and after a file is opened.
    ''' </summary>
    Public Property SQL() As SQLStatementCollection
        Get
            SQL = m_SQL
        End Get

        Set(ByVal Value As SQLStatementCollection)
            m_SQL = Value
        End Set
    End Property

#Region "Grid"
    ''' <summary>
    ''' Sets grid-wide appearance and editing behaviour. Cells enter edit mode on click, and rows
    ''' can be grouped by dragging headers to the group-by box. Multi-line cells 60 pixels high show
    ''' several lines of SQL, and columns keep fixed widths with scrollbars instead of auto-fitting.
    ''' </summary>
    Private Sub InitializeGrid()
        '--- adjust the grid view ---
        Me.ug.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.ug.DisplayLayout.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditing
        Me.ug.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit
        Me.ug.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.True
        Me.ug.DisplayLayout.GroupByBox.Hidden = False
        Me.ug.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.ug.DisplayLayout.Override.CellAppearance.BackColor = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.CellAppearance.BackColor2 = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ug.DisplayLayout.Override.HeaderAppearance.ForeColor = System.Drawing.Color.Black
        Me.ug.DisplayLayout.Override.HeaderAppearance.BackColor = System.Drawing.Color.Gray
        Me.ug.DisplayLayout.Override.HeaderAppearance.BackColor2 = System.Drawing.Color.Silver
        Me.ug.DisplayLayout.Override.HeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ug.DisplayLayout.Override.ActiveCellAppearance.BackColor = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.ActiveCellAppearance.BackColor2 = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.ActiveCellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ug.DisplayLayout.Override.SelectedCellAppearance.BackColor = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.SelectedCellAppearance.BackColor2 = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.SelectedCellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ug.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
        Me.ug.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Free
        Me.ug.DisplayLayout.Override.RowSelectorStyle = Infragistics.Win.HeaderStyle.WindowsVista
        Me.ug.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista
        Me.ug.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Me.ug.DisplayLayout.Override.DefaultRowHeight = 60
        Me.ug.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.EntireRow
        Me.ug.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Me.ug.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.True

        Me.ug.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None
        Me.ug.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.None
        Me.ug.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free
        Me.ug.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ug.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both
        Me.ug.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill

        ' Value list the ACTION column uses in ug_InitializeLayout. Its entries match the enum
        ' names LoadDialog writes with ErrorAction.ToString and the upper-cased names SaveDialog
        ' compares against.
        Me.ug.DisplayLayout.ValueLists.Add("Actions")
        With Me.ug.DisplayLayout.ValueLists("Actions").ValueListItems
            .Clear()
            .Add("AbortJob")
            .Add("AbortThisProcess")
            .Add("ContinueOn")
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the bound DataTable from m_SQL, one row per non-null statement in collection order,
    ''' and rebinds it. It runs on Load and again after a file is opened. Each call creates a new
    ''' table, so the grid's previous rows, and any edits not saved through SaveDialog, are dropped.
    ''' </summary>
    Private Sub LoadDialog()
        Dim col As DataColumn

        m_SQLDT = New DataTable

        col = New DataColumn("UID", GetType(Integer))
        m_SQLDT.Columns.Add(col)

        col = New DataColumn("CATEGORY", GetType(String))
        m_SQLDT.Columns.Add(col)

        col = New DataColumn("SQL", GetType(String))
        m_SQLDT.Columns.Add(col)

        col = New DataColumn("ACTION", GetType(String))
        m_SQLDT.Columns.Add(col)

        col = New DataColumn("DESCRIPTION", GetType(String))
        m_SQLDT.Columns.Add(col)

        ' The SQL property may have been set to Nothing since construction.
        If m_SQL Is Nothing Then
            m_SQL = New SQLStatementCollection
        End If

        Dim row As DataRow
        Dim sql As SQLStatement
        For Each sql In m_SQL
            If sql IsNot Nothing Then
                row = m_SQLDT.NewRow

                ' Each row gets the next UID, so a reload numbers rows after the old ones, e.g.
                ' loading two statements after UIDs 1 to 3 gives 4 and 5.
                m_Sequence = m_Sequence + 1
                row("UID") = m_Sequence
                row("CATEGORY") = sql.Category
                row("SQL") = sql.SQL
                ' Stored as the enum name, which matches an entry of the "Actions" value list and
                ' maps back to the enum in SaveDialog.
                row("ACTION") = sql.ErrorAction.ToString
                row("DESCRIPTION") = sql.Description

                m_SQLDT.Rows.Add(row)
            End If
        Next

        ' An empty collection still shows one blank row, with action AbortJob, so the user has a
        ' row to type in.
        If m_SQLDT.Rows.Count = 0 Then
            AddSQLRow()
        End If

        ' Every column is made editable, including the hidden UID.
        For Each col In m_SQLDT.Columns
            col.ReadOnly = False
        Next

        ' Binding raises the grid's InitializeLayout event, which hides UID and sets captions,
        ' widths and editors.
        Me.ug.DataSource = m_SQLDT
    End Sub

    ''' <summary>
    ''' Copies the grid's rows back into m_SQL in table order, replacing its previous contents. Rows
    ''' whose SQL is blank or only whitespace are not saved. Errors are shown in a message box, and
    ''' m_SQL keeps whatever was added before the failure.
    ''' </summary>
    Private Sub SaveDialog()
        Dim SQL As String
        Dim Action As String
        Dim Description As String
        Dim Category As String

        Dim row As DataRow = Nothing

        SQL = ""

        Description = ""
        Action = ""
        Category = ""

        Try
            ' Moving to the last row and then the first leaves edit mode on the active cell. This
            ' commits a pending cell edit to the DataTable before the rows are read.
            GotoLastRow()
            GotoFirstRow()

            If m_SQLDT.Rows.Count > 0 Then

                ' The last row is usually the blank row added by AddSQLRow or by typing in the
                ' last row. If its SQL is blank it is removed from the table too, so it leaves the
                ' grid and not only m_SQL. Only this one row is checked; other blank rows stay in
                ' the grid.
                row = m_SQLDT.Rows(m_SQLDT.Rows.Count - 1)

                ' A DBNull cell cannot be converted to String, so each read falls back to an empty
                ' string.
                Try
                    SQL = row("SQL")
                Catch ex As Exception

                    SQL = ""

                End Try

                Try
                    Description = row("DESCRIPTION")
                Catch ex As Exception
                    Description = ""
                End Try

                Try
                    Category = row("CATEGORY")
                Catch ex As Exception
                    Category = ""
                End Try

                If SQL Is Nothing Then
                    SQL = ""
                End If

                If SQL.Trim = "" Then
                    m_SQLDT.Rows.RemoveAt(m_SQLDT.Rows.Count - 1)

                    Me.ug.Refresh()
                End If

            End If

            m_SQL.Clear()

            For Each row In m_SQLDT.Rows
                ' Any column may hold DBNull for rows the grid added, so each is checked before
                ' converting.
                If Not IsDBNull(row("SQL")) Then
                    SQL = row("SQL")
                Else
                    SQL = ""
                End If

                If Not IsDBNull(row("ACTION")) Then
                    Action = row("ACTION")
                Else
                    Action = ""
                End If

                If Not IsDBNull(row("DESCRIPTION")) Then
                    Description = row("DESCRIPTION")
                Else
                    Description = ""
                End If

                If Not IsDBNull(row("CATEGORY")) Then
                    Category = row("CATEGORY")
                Else
                    Category = ""
                End If

                Dim SQLStatement As New SQLStatement
                SQLStatement.SQL = SQL
                SQLStatement.Description = Description
                SQLStatement.Category = Category
                If Action Is Nothing Then
                    Action = ""
                End If

                ' Matching ignores case, e.g. "continueon" gives ContinueOn; an empty or unknown
                ' action falls back to AbortJob.
                Select Case Action.ToUpper
                    Case "ABORTJOB"
                        SQLStatement.ErrorAction = SQLStatement.SQLErrorActions.AbortJob
                    Case "ABORTTHISPROCESS"
                        SQLStatement.ErrorAction = SQLStatement.SQLErrorActions.AbortThisProcess
                    Case "CONTINUEON"
                        SQLStatement.ErrorAction = SQLStatement.SQLErrorActions.ContinueOn
                    Case Else
                        SQLStatement.ErrorAction = SQLStatement.SQLErrorActions.AbortJob
                End Select

                ' Blank statements are dropped here, whichever row they are in.
                If SQLStatement.SQL.Trim <> "" Then
                    m_SQL.Add(SQLStatement)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the edit button in an SQL cell is clicked; the column gets the EditButton style in
    ''' ug_InitializeLayout. Opens the SQL editor on the cell's text and writes the edited text back
    ''' only when the editor reports success, so cancelling leaves the cell unchanged. Any exception
    ''' is swallowed.
    ''' </summary>
    Private Sub ug_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles ug.ClickCellButton
        Try
            Dim gr As Infragistics.Win.UltraWinGrid.UltraGridRow

            gr = e.Cell.Row

            Dim SQL As String
            SQL = gr.Cells("SQL").Text

            ' The editor is normally created in Load; this rebuilds it when it is missing.
            If m_SQLWin Is Nothing Then

                m_SQLWin = New DMLSql(SQL, m_JobWorld, m_Conn, ServerWaitTime)

                m_SQLWin.InitializeIntellisense()
                m_SQLWin.ConfigureSyntaxEditorForSQL()

            End If

            m_SQLWin.SQL = SQL
            m_SQLWin.lblHeader.Text = "Enter the SQL statement(s) you would like to execute."
            m_SQLWin.ShowDialog()

            If m_SQLWin.Status Then
                e.Cell.Value = m_SQLWin.SQL
            End If

        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs when LoadDialog binds a table and sets per-column captions, widths and editors. Column
    ''' keys must match the DataTable column names exactly, and the ACTION column needs the
    ''' "Actions" value list that InitializeGrid creates first.
    ''' </summary>
    Private Sub ug_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ug.InitializeLayout
        Dim totalWidth = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
        Dim Enter As String = ControlChars.NewLine

        With e.Layout.Bands(0)
            ' Three header lines leave room for the two-line captions built with Enter.
            .ColHeaderLines = 3
            ' UID is used only to locate rows, by InsertSQLRow and by the KeyUp check, so it is
            ' kept out of view.
            .Columns("UID").Hidden = True

            .Columns("CATEGORY").Header.Caption = "Category" & Enter & "(optional)"
            .Columns("CATEGORY").CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
            .Columns("CATEGORY").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            .Columns("CATEGORY").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            .Columns("CATEGORY").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Default
            .Columns("CATEGORY").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns("CATEGORY").Header.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            .Columns("CATEGORY").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            .Columns("CATEGORY").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
            .Columns("CATEGORY").Width = 75

            .Columns("SQL").CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
            ' The EditButton style adds the button that raises ug_ClickCellButton.
            .Columns("SQL").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton
            .Columns("SQL").Header.Caption = "SQL"
            .Columns("SQL").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            .Columns("SQL").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            .Columns("SQL").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Default
            .Columns("SQL").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns("SQL").Header.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            .Columns("SQL").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            .Columns("SQL").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
            .Columns("SQL").CellAppearance.FontData.Name = "Courier New"
            .Columns("SQL").CellAppearance.FontData.SizeInPoints = 8.25
            .Columns("SQL").Width = 400

            ' DropDownValidate limits the cell to the entries of the value list attached below.
            .Columns("ACTION").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            .Columns("ACTION").Header.Caption = "Error" & Enter & "Action"
            .Columns("ACTION").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            .Columns("ACTION").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            .Columns("ACTION").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Default
            .Columns("ACTION").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns("ACTION").Header.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            .Columns("ACTION").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            .Columns("ACTION").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
            .Columns("ACTION").ValueList = ug.DisplayLayout.ValueLists("Actions")
            .Columns("ACTION").Width = 115


            .Columns("DESCRIPTION").Header.Caption = "Process" & Enter & "Description"
            .Columns("DESCRIPTION").CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
            .Columns("DESCRIPTION").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            .Columns("DESCRIPTION").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            .Columns("DESCRIPTION").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Default
            .Columns("DESCRIPTION").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns("DESCRIPTION").Header.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            .Columns("DESCRIPTION").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            .Columns("DESCRIPTION").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
            .Columns("DESCRIPTION").Width = 400

        End With
    End Sub

    ''' <summary>
    ''' Keeps a blank row at the end while typing. Releasing any key with code 32 or above in the
    ''' last row adds a new row, provided the row's first cell, the hidden UID, has text. Down (40)
    ''' also passes the test, so pressing Down on the last row appends a row. Enter (13), Tab (9)
    ''' and Backspace (8) do not.
    ''' </summary>
    Private Sub ug_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyUp
        Try
            If e.KeyValue >= 32 Then
                If Me.ug.ActiveCell IsNot Nothing And Not Me.ug.ActiveRow.Cells(0).Text = "" Then
                    If Not Me.ug.ActiveCell.Row.HasNextSibling Then
                        AddSQLRow()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves between cells with the arrow, Home and End keys while keeping the grid in edit mode.
    ''' Each move leaves edit mode, performs the grid action and re-enters edit mode on the new
    ''' cell; Handled stops the grid's own handling of the key. Errors, such as a key with no active
    ''' cell, are ignored.
    ''' </summary>
    Private Sub ug_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyDown
        Try
            Select Case e.KeyValue
                Case &H24 'HOME
                    If Me.ug.ActiveCell.SelLength = Me.ug.ActiveCell.Text.Length Then
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInGrid, False, False)
                        e.Handled = True
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If

                Case &H23 'END
                    ' Home, End, Left and Right move only when the whole cell text is selected; Up
                    ' and Down always move.
                    If Me.ug.ActiveCell.SelLength = Me.ug.ActiveCell.Text.Length Then
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastCellInGrid, False, False)
                        e.Handled = True
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If

                Case &H26 'UP
                    Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

                Case &H28 'DOWN
                    Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

                Case &H27 'RIGHT
                    ' With "abc" fully selected (SelLength 3), Right goes to the next cell; with
                    ' the caret inside and nothing selected (SelLength 0), the key moves the
                    ' caret. An empty cell (length 0) always moves.
                    If Me.ug.ActiveCell.SelLength = Me.ug.ActiveCell.Text.Length Then
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If

                Case &H25 'LEFT
                    If Me.ug.ActiveCell.SelLength = Me.ug.ActiveCell.Text.Length Then
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                        Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Leaves edit mode, activates the first row of the band and re-enters editing, ignoring
    ''' errors. SaveDialog calls it after GotoLastRow to commit a pending edit.
    ''' </summary>
    Public Sub GotoFirstRow()
        Try
            Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInBand, False, False)
            Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as GotoFirstRow, but for the last row of the band.
    ''' </summary>
    Public Sub GotoLastRow()
        Try
            Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInBand, False, False)
            Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks whether the new row goes at the end or before the active row; any other result from the
    ''' option dialog adds nothing.
    ''' </summary>
    Private Sub btnAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRow.Click
        Try
            Dim iaod As New InsertOrAppendRowDialog

            iaod.ShowDialog()

            Select Case iaod.SelectedOption
                Case InsertOrAppendRowDialog.InsertOrAppendOptions.Append
                    AddSQLRow()
                Case InsertOrAppendRowDialog.InsertOrAppendOptions.Insert
                    InsertSQLRow()
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a blank row before the active row. The table index is found by looking up the active
    ''' row's UID, because the grid's display order can differ from the table's when rows are
    ''' grouped. If the UID is not found, the row is appended instead.
    ''' </summary>
    Public Sub InsertSQLRow()
        Dim row As DataRow = Nothing
        Dim igr As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim RowToAddAfter As DataRow = Nothing
        Dim RowToAddBefore As Integer = -1

        Dim Counter As Integer
        Dim UID As Integer
        Dim UIDToAdd As Integer

        Counter = 0

        Try
            igr = Me.ug.ActiveRow

            If igr IsNot Nothing Then

                'get the uid of the row in question
                UIDToAdd = CType(igr.GetCellValue("UID"), Integer)

                ' With table UIDs 1, 2 and 3 and the row with UID 2 active, Counter stops at 1,
                ' and the new row, UID 4, is inserted at index 1.
                For Each row In m_SQLDT.Rows
                    ' Rows without a UID are counted but never match.
                    If Not IsDBNull(row("UID")) Then
                        UID = row("UID")
                        If UIDToAdd = UID Then
                            'got the row
                            RowToAddBefore = Counter
                            Exit For
                        End If
                    End If
                    Counter = Counter + 1
                Next

                If RowToAddBefore >= 0 Then

                    RowToAddAfter = m_SQLDT.NewRow

                    m_Sequence = m_Sequence + 1
                    RowToAddAfter("UID") = m_Sequence
                    RowToAddAfter("CATEGORY") = ""
                    RowToAddAfter("SQL") = ""
                    RowToAddAfter("ACTION") = "AbortJob"
                    RowToAddAfter("DESCRIPTION") = ""

                    m_SQLDT.Rows.InsertAt(RowToAddAfter, RowToAddBefore)
                Else
                    AddSQLRow()
                End If
            Else
                MsgBox("Please select a row where you want to insert the new row", MsgBoxStyle.Information, "Validation")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' Refresh runs even after an error, so the grid shows the table as it now stands.
            Me.ug.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Appends a blank row with the next UID and the default action AbortJob. The empty strings
    ''' avoid DBNull cells, and AbortJob matches the default SaveDialog uses for an unknown action.
    ''' </summary>
    Public Sub AddSQLRow()
        Try
            Dim row As DataRow = m_SQLDT.NewRow

            m_Sequence = m_Sequence + 1
            row("UID") = m_Sequence
            row("CATEGORY") = ""
            row("SQL") = ""
            row("ACTION") = "AbortJob"
            row("DESCRIPTION") = ""

            m_SQLDT.Rows.Add(row)

            Me.ug.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the active row through the grid, which removes it from the bound table; the True
    ''' argument asks the grid to show its delete prompt first.
    ''' </summary>
    Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click
        Try
            Dim igr As Infragistics.Win.UltraWinGrid.UltraGridRow

            igr = Me.ug.ActiveRow

            If Not igr Is Nothing Then
                igr.Delete(True)
            Else
                MsgBox("Please select a row to delete", MsgBoxStyle.Information, "Validation")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the statements from an XML file to the current ones. SaveDialog first pulls the
    ''' grid's edits into m_SQL, and the loaded statements are added after them. LoadDialog then
    ''' rebuilds the grid, so existing rows keep their order and receive new UIDs. The helper is
    ''' cleaned up in Finally whether or not loading succeeds.
    ''' </summary>
    Private Sub btnOpenFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFromFile.Click
        Dim file As String = ""
        Dim Functions As SQLStatementFunctions = Nothing

        Dim SQLStatement As SQLStatement

        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog

        Try
            OpenFileDialog1.Filter = "XML Files (*.xml)|*.xml"
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.CheckFileExists = True
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                file = OpenFileDialog1.FileName

                Functions = New SQLStatementFunctions(file, 20)
                Functions.Load()

                SaveDialog()
                For Each SQLStatement In Functions.SQL
                    m_SQL.Add(SQLStatement)
                Next

                LoadDialog()

                Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If Not Functions Is Nothing Then Functions.Cleanup()
            Functions = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves the statements either as XML through the statement helper or as a plain text file, as
    ''' chosen in the save-as dialog. Either way SaveDialog runs first, so the file holds the grid
    ''' as it stands without blank rows, and m_SQL is updated as a side effect.
    ''' </summary>
    Private Sub btnSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToFile.Click
        Dim temp As String
        Dim file As String
        Dim Functions As SQLStatementFunctions = Nothing
        Dim FileStream As System.IO.FileStream = Nothing
        Dim SQLStatement As SQLStatement

        Dim StreamWriter As System.IO.StreamWriter = Nothing

        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog

        Dim r = Chr(13).ToString
        Dim n = Chr(10).ToString
        Dim Enter As String = r & n

        file = ""
        temp = ""

        Try
            Dim SaveAsDialog As New RunSQLSaveAsDialog

            SaveAsDialog.ShowDialog()

            If SaveAsDialog.Status Then

                If SaveAsDialog.Selection = RunSQLSaveAsDialog.SaveAsTypes.XML Then
                    SaveFileDialog1.Filter = "XML Files (*.xml)|*.xml"
                    SaveFileDialog1.RestoreDirectory = True
                    SaveFileDialog1.OverwritePrompt = True
                    If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                        file = SaveFileDialog1.FileName
                        SaveDialog()

                        Functions = New SQLStatementFunctions(file, 20)
                        Functions.SQL = m_SQL
                        Functions.Write()

                    End If
                End If

                If SaveAsDialog.Selection = RunSQLSaveAsDialog.SaveAsTypes.Text Then
                    SaveFileDialog1.Filter = "TXT Files (*.txt)|*.txt"
                    SaveFileDialog1.RestoreDirectory = True
                    SaveFileDialog1.OverwritePrompt = True
                    If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                        file = SaveFileDialog1.FileName
                        SaveDialog()
                        FileStream = New System.IO.FileStream(file, System.IO.FileMode.Create)
                        StreamWriter = New System.IO.StreamWriter(FileStream)

                        For Each SQLStatement In m_SQL
                            temp = SQLStatement.SQL
                            ' Normalises line endings to CR LF. CR LF pairs become LF first, so
                            ' the second Replace does not double them. For example, "a" CRLF "b"
                            ' LF "c" becomes "a" LF "b" LF "c" and then "a" CRLF "b" CRLF "c".
                            temp = temp.Replace(Enter, n)
                            temp = temp.Replace(n, Enter)
                            ' The two extra CR LFs plus the line end WriteLine adds leave two
                            ' blank lines after each statement.
                            StreamWriter.WriteLine(temp & Enter & Enter)
                        Next

                        ' The writer and stream are closed before the file is offered for viewing;
                        ' Finally only repeats the clean-up when an error skipped this.
                        If StreamWriter IsNot Nothing Then
                            StreamWriter.Close()
                            StreamWriter.Dispose()
                            StreamWriter = Nothing
                        End If

                        If FileStream IsNot Nothing Then
                            FileStream.Close()
                            FileStream.Dispose()
                            FileStream = Nothing
                        End If

                        If MsgBox("SQL exported.  Would you like to view the file?", MsgBoxStyle.YesNo, "Export Complete") = MsgBoxResult.Yes Then
                            Dim proc As New Process
                            proc.StartInfo.FileName = file

                            proc.Start()
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If Not Functions Is Nothing Then Functions.Cleanup()
            Functions = Nothing
            If Not StreamWriter Is Nothing Then
                StreamWriter.Close()
                StreamWriter.Dispose()
                StreamWriter = Nothing
            End If

            If Not FileStream Is Nothing Then
                FileStream.Close()
                FileStream.Dispose()
                FileStream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the grid into m_SQL before closing, so the caller reads the edited list through SQL
    ''' with Status True.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveDialog()
        m_Status = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without saving the grid. m_SQL may still have been rewritten earlier by opening or
    ''' saving a file, since both run SaveDialog.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub
#End Region


#Region "Decisions and Actions"

    ''' <summary>
    ''' Collects the parameter values for the next run into m_Parameters. When the job has
    ''' parameters, the user picks values in a parameter form. Closing that form without success
    ''' sets CancelFlag so the caller skips the run. With no job world, m_Parameters stays Nothing
    ''' and ExecuteSQL uses an empty parameter collection.
    ''' </summary>
    Private Sub GetParameters(ByRef CancelFlag As Boolean)
        CancelFlag = False
        m_Parameters = Nothing

        If m_JobWorld IsNot Nothing Then
            Dim jbprms As CRParametersCollection

            jbprms = GetJobParametersFromServer(m_JobWorld)

            If jbprms IsNot Nothing Then
                ' A job with no parameters, or no usable reply, skips the form and goes straight
                ' to the full parameter list.
                If jbprms.Count > 0 Then
                    Dim ParametersForm As New AldaZo.ParametersInterface(m_JobWorld.ParameterFileName, m_JobWorld.ParameterFileName, m_Conn, ServerWaitTime)
                    ParametersForm.SetInteractionStyle(AldaZo.ParametersInterface.InteractionStyle.ForSelect)
                    ParametersForm.AllowUpdate = False
                    ParametersForm.ShowDialog()

                    If ParametersForm.Status = True Then
                        m_Parameters = ParametersForm.Parameters
                    Else
                        CancelFlag = True
                    End If

                End If
            End If

            ' When not cancelled, the collection returned for ADMIN_REQUESTALLPARAMETERS (Nothing
            ' on a timeout or an unexpected reply) adds what the values selected in the parameter
            ' form don't set, or is used alone when none were selected.
            If CancelFlag = False Then
                Dim AllParameters As CRParametersCollection = GetAllParametersFromServer(m_JobWorld)
                If m_Parameters Is Nothing Then
                    m_Parameters = AllParameters
                ElseIf AllParameters IsNot Nothing Then
                    For Each p As CRParameter In AllParameters
                        If m_Parameters.IndexOf(p.pName) = -1 Then m_Parameters.Add(p)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the server for the parameters of the job's parameter file and waits for a
    ''' PROCESSJOBPARAMETERS reply. Returns Nothing on a timeout, or when the reply is not a command
    ''' carrying a parameter collection. The local send-and-wait form hides the field of the same
    ''' name and is disposed in Finally, so the shared form used by ExecuteSQL is untouched.
    ''' </summary>
    Private Function GetJobParametersFromServer(ByVal jw As CRJobWorld) As CRParametersCollection
        Dim sendcmd As CRProcessCommand
        Dim ReturnParameterCollection As CRParametersCollection

        Dim SendAndWaitForm As CRSendAndWaitForm = Nothing

        ReturnParameterCollection = Nothing

        Try
            SendAndWaitForm = New CRSendAndWaitForm(m_Conn, ServerWaitTime)

            sendcmd = New CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", CRProcessCommand.CRCommandState.CommandRequest)

            Dim SimpleMessage As New CRSimpleMessage(jw.ParameterFileName)

            sendcmd.ObjectToProcess = SimpleMessage

            SendAndWaitForm.SendObject = sendcmd
            SendAndWaitForm.SendOnShowDialog = True
            SendAndWaitForm.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
            SendAndWaitForm.ShowDialog()

            If SendAndWaitForm.TimedOutFlag = False Then
                If SendAndWaitForm.ReturnObject IsNot Nothing Then
                    If TypeOf (SendAndWaitForm.ReturnObject) Is CRProcessCommand Then
                        If TypeOf (CType(SendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess) Is CRParametersCollection Then
                            ReturnParameterCollection = CType(SendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions go on to the caller; the execute buttons show them in a message box.
            Throw ex
        Finally
            If SendAndWaitForm IsNot Nothing Then
                SendAndWaitForm.Reset(m_Conn, ServerWaitTime)
                SendAndWaitForm.UnHookEvents()
                SendAndWaitForm.Dispose()
                SendAndWaitForm = Nothing
            End If
        End Try

        Return ReturnParameterCollection

    End Function

    ''' <summary>
    ''' Same exchange as GetJobParametersFromServer, but uses ADMIN_REQUESTALLPARAMETERS and waits
    ''' for a PROCESSALLJOBPARAMETERS reply. The application domain name travels in UDF1 beside the
    ''' parameter file name.
    ''' </summary>
    Private Function GetAllParametersFromServer(ByVal jw As CRJobWorld) As CRParametersCollection
        Dim sendcmd As CRProcessCommand
        Dim ReturnParameterCollection As CRParametersCollection

        Dim SendAndWaitForm As CRSendAndWaitForm = Nothing

        ReturnParameterCollection = Nothing

        Try
            SendAndWaitForm = New CRSendAndWaitForm(m_Conn, ServerWaitTime)

            sendcmd = New CRProcessCommand("ADMIN_REQUESTALLPARAMETERS", CRProcessCommand.CRCommandState.CommandRequest)

            Dim SimpleMessage As New CRSimpleMessage(jw.ParameterFileName)
            SimpleMessage.UDF1 = m_JobWorld.AppDomainName
            sendcmd.ObjectToProcess = SimpleMessage

            SendAndWaitForm.SendObject = sendcmd
            SendAndWaitForm.SendOnShowDialog = True
            SendAndWaitForm.ExpectedReturnCommand = "PROCESSALLJOBPARAMETERS"
            SendAndWaitForm.ShowDialog()

            If SendAndWaitForm.TimedOutFlag = False Then
                If SendAndWaitForm.ReturnObject IsNot Nothing Then
                    If TypeOf (SendAndWaitForm.ReturnObject) Is CRProcessCommand Then
                        If TypeOf (CType(SendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess) Is CRParametersCollection Then
                            ReturnParameterCollection = CType(SendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If SendAndWaitForm IsNot Nothing Then
                SendAndWaitForm.Reset(m_Conn, ServerWaitTime)
                SendAndWaitForm.UnHookEvents()
                SendAndWaitForm.Dispose()
                SendAndWaitForm = Nothing
            End If
        End Try

        Return ReturnParameterCollection
    End Function

    ''' <summary>
    ''' Runs the active row's statement after a confirmation and a fresh parameter selection. The
    ''' SQL comes from the grid cell text, not from m_SQL, so edits not yet saved are run. A count
    ''' of -99 from ExecuteSQL means failure; otherwise a read-only log shows the substituted
    ''' statement and the rows affected.
    ''' </summary>
    Private Sub btnExecuteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecuteRow.Click
        Dim SQL As String = ""
        Dim FinalSQL As String
        Dim gr As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim Rows As Integer
        Dim CRLF As String = ControlChars.CrLf
        Dim CancelFlag As Boolean = False

        Dim ErrorString As String = ""
        Dim TextEditor As TextEditorWindow

        Try
            If MsgBox("Are you sure you want to run the current SQL statement?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Parameters are fetched again for every run, so values chosen for an earlier run are
            ' not reused.
            GetParameters(CancelFlag)

            If CancelFlag = True Then
                Exit Sub
            End If

            gr = Me.ug.ActiveRow

            If gr IsNot Nothing Then
                SQL = gr.Cells(SQL_CELL).Text
                FinalSQL = ""
                Rows = ExecuteSQL(SQL, ErrorString, FinalSQL)

                ' A -99 with an empty ErrorString, as when no reply object arrives, shows no
                ' message.
                If Rows = -99 Then
                    If ErrorString.Trim <> "" Then
                        MsgBox(ErrorString, MsgBoxStyle.Exclamation, "Error")
                    End If
                Else
                    ErrorString = "SQL has been executed!" & CRLF & CRLF & "SQL:" & CRLF & "----------------------------------" & CRLF & FinalSQL & CRLF & CRLF & "Rows Affected: " & Rows.ToString
                    TextEditor = New TextEditorWindow
                    TextEditor.IsReadOnly = True
                    TextEditor.Text = "Log"
                    TextEditor.EditorText = ErrorString
                    TextEditor.SetFontToCourier(10)
                    TextEditor.ShowDialog()
                    TextEditor = Nothing
                End If
            Else
                MsgBox("Please select a row to execute", MsgBoxStyle.Information, "Validation")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Runs every top-level grid row in display order and stops at the first failure. The log
    ''' collects each substituted statement followed by its result. It is shown even after a stop,
    ''' so the failing statement appears last with no RESULT block. Rows with empty SQL are sent
    ''' like any other.
    ''' </summary>
    Private Sub btnExecuteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecuteAll.Click
        Dim SQL As String = ""
        Dim FinalSQL As String
        Dim gr As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim Rows As Integer
        Dim CRLF As String = ControlChars.CrLf
        Dim RowsBack As String = ""
        Dim CancelFlag As Boolean = False

        Dim ErrorString As String = ""
        Dim TextEditor As TextEditorWindow

        Try
            If MsgBox("Are you sure you want to run ALL of the SQL statements?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.No Then
                Exit Sub
            End If

            GetParameters(CancelFlag)

            If CancelFlag = True Then
                Exit Sub
            End If

            For Each gr In Me.ug.Rows
                If gr IsNot Nothing Then
                    SQL = gr.Cells(SQL_CELL).Text
                    FinalSQL = ""
                    Rows = ExecuteSQL(SQL, ErrorString, FinalSQL)
                    RowsBack = RowsBack & FinalSQL & CRLF & CRLF

                    If Rows = -99 Then
                        If ErrorString.Trim <> "" Then
                            MsgBox(ErrorString & CRLF & CRLF & "Execution has stopped", MsgBoxStyle.Exclamation, "Error")
                            Exit For
                        Else
                            MsgBox("Execution has stopped", MsgBoxStyle.Exclamation, "Error")
                            Exit For
                        End If
                    Else
                        RowsBack = RowsBack & "RESULT:" & CRLF & "---------------------------------------------------" & CRLF & "Rows Affected = " & Rows.ToString & CRLF & CRLF
                    End If

                End If
            Next

            TextEditor = New TextEditorWindow
            TextEditor.IsReadOnly = True
            TextEditor.Text = "Log"
            TextEditor.EditorText = RowsBack
            TextEditor.SetFontToCourier(10)
            TextEditor.ShowDialog()
            TextEditor = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Sends one statement to the server as a non-query and returns the rows affected, or -99 on
    ''' failure with ErrorString holding the reason. Values from m_Parameters are substituted into
    ''' both the connect string and the statement. FinalSQL returns the substituted statement for
    ''' the log. The shared send-and-wait form is reset after each send and kept for the next call.
    ''' </summary>
    Private Function ExecuteSQL(ByVal sql As String, ByRef ErrorString As String, ByRef FinalSQL As String) As Integer
        Dim sendcmd As CRProcessCommand
        Dim SimpleMessage As CRSimpleMessage
        Dim CRParameterFunctions As CRParameterFunctions = Nothing
        Dim DBType As String = ""
        Dim AppName As String = ""
        Dim RowsAffected As Integer = 0
        Dim Provider As String = ""

        Try
            ErrorString = ""

            ' Created on first use and kept across calls; FormClosing disposes it.
            If SendAndWaitForm Is Nothing Then
                SendAndWaitForm = New CRSendAndWaitForm(m_Conn, ServerWaitTime)
            End If

            CRParameterFunctions = New CRParameterFunctions

            ' Without selected values an empty collection is used, so Replace still runs on both
            ' strings.
            If m_Parameters IsNot Nothing Then
                If m_Parameters.Count > 0 Then
                    CRParameterFunctions.Parameters = m_Parameters
                Else
                    CRParameterFunctions.Parameters = New CRParametersCollection
                End If
            Else
                CRParameterFunctions.Parameters = New CRParametersCollection
            End If

            sendcmd = New CRProcessCommand("ADMIN_RUNNONQUERYSQLSTATEMENT", CRProcessCommand.CRCommandState.CommandRequest)

            ' The message body carries the substituted connect string, UDF2 the substituted SQL,
            ' and UDF1 the provider family chosen below.
            SimpleMessage = New CRSimpleMessage(CRParameterFunctions.Replace(m_ConnectString))
            SimpleMessage.UDF2 = CRParameterFunctions.Replace(sql)
            FinalSQL = SimpleMessage.UDF2

            ' Maps the database type code to the provider family the server uses. Several codes
            ' share a family, e.g. XTREMEBULK goes to POSTGRESQL and SQLITE to BSDB; any code not
            ' listed goes to OLEDB. Only the DB2 and MSSQL tests upper-case the code first, so
            ' "mssql" maps to MSSQL while "mysql" falls through to OLEDB.
            If m_DBType = "ODBC" Or m_DBType = "PROV" Or m_DBType = "ODPNET" Then
                SimpleMessage.UDF1 = "ODBC"
            ElseIf m_DBType = "TDDN" Or m_DBType = "TDFL" Or m_DBType = "TDML" Or m_DBType = "TDFLSA" Or m_DBType = "TDMLSA" Then
                SimpleMessage.UDF1 = "TDDN"
            ElseIf m_DBType = "BSDB" Then
                SimpleMessage.UDF1 = "BSDB"
            ElseIf m_DBType = "SQLITE" Then
                SimpleMessage.UDF1 = "BSDB"
            ElseIf m_DBType = "POSTGRESQL" Or m_DBType = "XTREME" Or m_DBType = "POSTGRESQLBULK" Or m_DBType = "XTREMEBULK" Then
                SimpleMessage.UDF1 = "POSTGRESQL"
            ElseIf m_DBType = "MYSQL" Then
                SimpleMessage.UDF1 = "MYSQL"
            ElseIf m_DBType.ToUpper = "DB2" Or m_DBType.ToUpper = "DB2DOTNET" Or m_DBType.ToUpper = "DB2BULK" Then
                SimpleMessage.UDF1 = "DB2DOTNET"
            ElseIf m_DBType.ToUpper = "MSSQLBULK" Or m_DBType.ToUpper = "MSSQL" Then
                SimpleMessage.UDF1 = "MSSQL"
            Else
                SimpleMessage.UDF1 = "OLEDB"
            End If

            sendcmd.ObjectToProcess = SimpleMessage

            SendAndWaitForm.SendObject = sendcmd
            SendAndWaitForm.SendOnShowDialog = True
            SendAndWaitForm.ExpectedReturnCommand = "PROCESSRUNNONQUERYSQLSTATEMENT"
            SendAndWaitForm.ShowDialog()

            ' An OK reply carries the row count in UDF1, and an ERROR reply carries the error text
            ' there. No reply object gives -99 with an empty message, and a timeout gives -99 with
            ' a timeout message. Any other reply type or Message value leaves the count at 0 with
            ' no error.
            If SendAndWaitForm.TimedOutFlag = False Then
                If SendAndWaitForm.ReturnObject IsNot Nothing Then
                    If SendAndWaitForm.ReturnObject IsNot Nothing Then
                        If TypeOf (SendAndWaitForm.ReturnObject) Is CRProcessCommand Then
                            If TypeOf (CType(SendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess) Is CRSimpleMessage Then
                                SimpleMessage = Nothing
                                SimpleMessage = CType(SendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess
                                If SimpleMessage.Message = "OK" Then
                                    ' A UDF1 that is not numeric makes this conversion throw; the
                                    ' Catch turns that into -99 with the exception message.
                                    RowsAffected = SimpleMessage.UDF1
                                ElseIf SimpleMessage.Message = "ERROR" Then
                                    RowsAffected = -99
                                    ErrorString = SimpleMessage.UDF1
                                End If
                            End If
                        End If
                    End If
                Else
                    RowsAffected = -99
                    ErrorString = ""
                End If

            Else
                RowsAffected = -99
                ErrorString = "Timed out waiting for the server to respond"
            End If

        Catch ex As Exception
            RowsAffected = -99
            ErrorString = ex.Message
        Finally
            ' Reset errors are ignored so they cannot replace the result already worked out.
            If SendAndWaitForm IsNot Nothing Then
                Try
                    SendAndWaitForm.Reset(m_Conn, ServerWaitTime)
                Catch ex As Exception
                End Try
            End If

            If CRParameterFunctions IsNot Nothing Then
                CRParameterFunctions.Cleanup()
            End If
            CRParameterFunctions = Nothing
        End Try

        ' Callers call Trim on ErrorString, so it is turned into an empty string here rather than
        ' returned as Nothing.
        If ErrorString Is Nothing Then
            ErrorString = ""
        End If

        ExecuteSQL = RowsAffected

    End Function

    ''' <summary>
    ''' Joins the SQL text of every top-level grid row, each followed by a blank line, and puts it
    ''' on the clipboard. The text comes from the grid, so it includes blank rows and edits not yet
    ''' saved.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim Copy As String = ""
        Dim gr As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim SQL As String = ""
        Dim CRLF As String = ControlChars.CrLf

        Try
            For Each gr In Me.ug.Rows
                If gr IsNot Nothing Then
                    SQL = gr.Cells(SQL_CELL).Text
                    If SQL IsNot Nothing Then
                        Copy = Copy & SQL & CRLF & CRLF
                    End If
                End If
            Next

            My.Computer.Clipboard.SetText(Copy)

            MsgBox("SQL has been copied to the clipboard", MsgBoxStyle.Information, "Copy")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

#End Region

End Class
