' Presents one input's columns in a grid. Each row pairs a column name with VB.NET mapping code
' and an expression flag, the user edits that code in a modal code window, and cell text can be
' copied between grids by drag and drop. The constructor that takes a file structure builds and
' binds the table at once; the other leaves the grid empty until FileStructure is set and
' InitializeClasses is called. AliasText and HideNonKeyFields shape rows only while the table is
' being built, so they must be set before InitializeClasses to take effect. The bound table, the
' alias and the hide-code flag are shared by all the grid handlers, and each user action is
' reported to the owner through the class events.
Imports System.Data.SqlClient

Imports CRFs.CRStructure.CRFileStructure
Imports PelreTo.PririRia.SmartConnection

''' <summary>
''' Implements IComparer so that GetSelectedData can pass this control to Array.Sort, which orders
''' the dragged cells by row and then by column.
''' </summary>
Public Class CRJoin
    Implements System.Collections.IComparer

#Region "   Class Level Declarations"
    ''' <summary>
    ''' Bound table with CODE, COLUMN and EXPRESSION columns. Each InitializeDataTable call rebuilds
    ''' it from m_Fs, so grid edits that were not copied elsewhere are lost on a rebuild.
    ''' </summary>
    Private m_DataTable As DataTable
    ''' <summary>
    ''' Columns of the input this grid shows. It is read when building rows, when finding a column's
    ''' type for the code window, and when marking key rows.
    ''' </summary>
    Private m_Fs As CRFs.CRStructure.CRFileStructure
    ''' <summary>
    ''' Only stored and returned through JoinFileStructure; nothing else in this class reads it.
    ''' </summary>
    Private m_FsJoinItem As CRFs.CRStructure.CRFileStructure
    Private m_HeaderText As String
    ''' <summary>
    ''' Optional alias. When non-blank, it prefixes each row's COLUMN text as alias.column and is
    ''' appended in brackets to the header label.
    ''' </summary>
    Private m_AliasText As String
    Private m_HideCode As Boolean
    Private m_HideJoin As Boolean
    Private m_HideFilter As Boolean
    ''' <summary>
    ''' When set before the table is built, only rows whose column is a key are added.
    ''' </summary>
    Private m_HideNonKeyFields As Boolean
    ''' <summary>
    ''' Copied to the code window's ShowExpression each time the code editor opens.
    ''' </summary>
    Private m_AllowExpression As Boolean

    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Integer

    ''' <summary>
    ''' Pointer position at the last left press, used by ug_MouseMove to measure how far the pointer
    ''' has moved before a drag starts.
    ''' </summary>
    Private prevX As Integer
    Private prevY As Integer
    ''' <summary>
    ''' True while a left press on a draggable cell is held. It is set in ug_MouseDown, cleared on
    ''' any release, and required before ug_MouseMove starts a drag.
    ''' </summary>
    Private c_blnGrid1LeftMouseDown As Boolean = False

    ''' <summary>
    ''' A single code window shared by all rows. It is created once per control and reconfigured
    ''' before each edit.
    ''' </summary>
    Private cw As CodeWindow
#End Region

#Region "   Public Events"
    ''' <summary>
    ''' Raised whenever a grid cell becomes active, and again after the user accepts an edit in the
    ''' code window.
    ''' </summary>
    Public Event GridCellSelected(ByVal sender As Object)
    Public Event JoinIconClick(ByVal sender As Object)
    ''' <summary>
    ''' Raised after text has been dropped onto this grid.
    ''' </summary>
    Public Event JoinDataChanged(ByVal sender As Object)
    ''' <summary>
    ''' Relays the code window's CodeStoreClick event to the control's owner.
    ''' </summary>
    Public Event CodeStoreClick()
#End Region

#Region "   Constructors"
    '  Constructor used in new filting method
    Public Sub New(ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        InitializeComponent()

        ' No file structure is given here, so the table stays Nothing and the grid stays unbound
        ' until FileStructure is set and InitializeClasses runs.
        Me.m_DataTable = Nothing
        Me.m_Fs = Nothing
        Me.m_HeaderText = ""
        Me.m_AliasText = ""
        Me.m_HideCode = False
        Me.m_HideJoin = False
        Me.m_HideFilter = False
        Me.m_HideNonKeyFields = False
        Me.m_AllowExpression = False

        Me.m_Conn = Conn
        Me.m_ServerWaitTime = WaitTime

        ' The code window is built from the connection and wait time, so both constructors create
        ' it only after storing them. Its store click is forwarded through CodeStore_Click.
        Me.cw = New CodeWindow(Me.m_Conn, Me.m_ServerWaitTime, True)
        AddHandler cw.CodeStoreClick, AddressOf CodeStore_Click
    End Sub

    ''' <summary>
    ''' Builds and binds the grid straight away through InitializeClasses. Alias and key-only
    ''' settings made after construction therefore do not change the rows unless InitializeClasses
    ''' is called again.
    ''' </summary>
    Public Sub New(ByVal fs As CRFs.CRStructure.CRFileStructure, ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        InitializeComponent()

        Me.m_Conn = Conn
        Me.m_ServerWaitTime = WaitTime

        Me.m_DataTable = Nothing
        Me.m_Fs = fs
        Me.m_HeaderText = ""
        Me.m_AliasText = ""
        Me.m_HideCode = False
        Me.m_HideJoin = False
        Me.m_HideFilter = False
        Me.m_AllowExpression = False

        InitializeClasses()

        Me.cw = New CodeWindow(Me.m_Conn, Me.m_ServerWaitTime, True)
        AddHandler cw.CodeStoreClick, AddressOf CodeStore_Click
    End Sub
#End Region

#Region "   Public Properties"
    ''' <summary>
    ''' Requires an active cell; returns that cell's value as text.
    ''' </summary>
    Public ReadOnly Property ActiveCellValue() As String
        Get
            Return ug.ActiveCell.Value.ToString()
        End Get
    End Property

    Public ReadOnly Property GridRowHeight() As Integer
        Get
            ' With no rows, indexing row 0 throws, and the grid's full height is returned instead
            ' of a row height.
            Try
                Return ug.Rows(0).Height
            Catch ex As Exception
                Return ug.Height
            End Try
        End Get
    End Property

    Public ReadOnly Property GridRowCount() As Integer
        Get
            ' Returns 0 if the rows collection cannot be read.
            Try
                Return ug.Rows.Count
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public Property HideFilter() As Boolean
        Get
            Return Me.m_HideFilter
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HideFilter = Value
        End Set
    End Property

    Public Property AllowExpression() As Boolean
        Get
            Return Me.m_AllowExpression
        End Get
        Set(ByVal Value As Boolean)
            Me.m_AllowExpression = Value
        End Set
    End Property

    Public Property HideJoin() As Boolean
        Get
            Return Me.m_HideJoin
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HideJoin = Value

            ' The join button's visibility follows the flag immediately.
            If Me.m_HideJoin Then
                Me.btnJoin.Visible = False
            Else
                Me.btnJoin.Visible = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backed directly by the clear button's visibility, with no field of its own.
    ''' </summary>
    Public Property ClearButtonVisible() As Boolean
        Get
            Return Me.btnClear.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.btnClear.Visible = Value
        End Set
    End Property


    Public Property HideNonKeyFields() As Boolean
        Get
            Return Me.m_HideNonKeyFields
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HideNonKeyFields = Value
        End Set
    End Property

    Public Property HideCodeColumn() As Boolean
        Get
            Return Me.m_HideCode
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HideCode = Value

            ' The CODE column exists only after the table is bound, so a failure before binding is
            ' ignored. ug_InitializeLayout applies the stored flag again when the layout is built.
            If Me.m_HideCode Then
                Try
                    Me.ug.DisplayLayout.Bands(0).Columns("CODE").Hidden = True
                Catch ex As Exception

                End Try
            Else
                Try
                    Me.ug.DisplayLayout.Bands(0).Columns("CODE").Hidden = False
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return Me.m_HeaderText
        End Get
        Set(ByVal Value As String)
            Me.m_HeaderText = Value
            lblHeader.Text = Me.m_HeaderText

            ' The label shows the header alone, or the header followed by the alias in brackets
            ' when the alias is non-blank. For example, Orders and o give Orders (o).
            If Not IsNothing(Me.m_AliasText) Then
                If Me.m_AliasText.Trim <> "" Then
                    lblHeader.Text = Me.m_HeaderText & " (" & Me.m_AliasText & ")"
                End If
            End If
        End Set
    End Property

    Public Property AliasText() As String
        Get
            Return Me.m_AliasText
        End Get
        Set(ByVal Value As String)
            Me.m_AliasText = Value
            ' Rebuilds the label the same way HeaderText does. Rows already in the grid keep the
            ' alias they were built with.
            lblHeader.Text = Me.m_HeaderText

            If Not IsNothing(Me.m_AliasText) Then
                If Me.m_AliasText.Trim <> "" Then
                    lblHeader.Text = Me.m_HeaderText & " (" & Me.m_AliasText & ")"
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object; the setter casts to the file structure type, so any other type throws.
    ''' Setting it does not rebuild the grid; InitializeClasses does.
    ''' </summary>
    Public Property FileStructure() As Object
        Get
            Return Me.m_Fs
        End Get
        Set(ByVal Value As Object)
            Me.m_Fs = CType(Value, CRFs.CRStructure.CRFileStructure)
        End Set
    End Property

    Public Property JoinFileStructure() As Object
        Get
            Return Me.m_FsJoinItem
        End Get
        Set(ByVal Value As Object)
            Me.m_FsJoinItem = CType(Value, CRFs.CRStructure.CRFileStructure)
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the stored reference without rebinding the grid, which keeps showing
    ''' the table it was bound to.
    ''' </summary>
    Public Property DataTable() As DataTable
        Get
            Return Me.m_DataTable
        End Get
        Set(ByVal Value As DataTable)
            Me.m_DataTable = Value
        End Set
    End Property

    Public ReadOnly Property CodeWindow() As CodeWindow
        Get
            Return Me.cw
        End Get
    End Property
#End Region

#Region "   Public Methods"

    ''' <summary>
    ''' Forwards to the code window. Both overloads pass their arguments through unchanged.
    ''' </summary>
    Public Sub AddTrigger(ByVal DataSourceName As String, ByVal AliasName As String, ByVal al As ArrayList)
        cw.AddTrigger(DataSourceName, AliasName, al)
    End Sub

    Public Sub AddTrigger(ByVal AliasName As String, ByVal Fld As String, ByVal FldType As String)
        cw.AddTrigger(AliasName, Fld, FldType)
    End Sub

    ' Lists each column of an input under its alias in the code window.
    Public Sub AddIntellisenseTriggers(ByVal AliasName As String, ByVal Columns As ArrayList)
        Dim fs As CRFs.CRStructure.FileStructure
        ' Each element must be a file structure item. Its alias column name and mapped VB type are
        ' registered under AliasName.
        For Each fs In Columns
            cw.AddTrigger(AliasName, fs.AliasColumnName, fs.MapDataTypeToVB)
        Next
    End Sub

    ''' <summary>
    ''' Handler wired in both constructors to the code window's CodeStoreClick.
    ''' </summary>
    Public Sub CodeStore_Click()
        RaiseEvent CodeStoreClick()
    End Sub

    '  Set the UltraGrid properties
    Public Function InitializeClasses() As Boolean
        ' Returns False when no file structure is set. The table is then left as it was, but the
        ' grid styling below is still applied.
        Dim bRet As Boolean = True
        Dim s As IO.Stream

        If IsNothing(Me.m_Fs) Then
            bRet = False
        End If

        If bRet Then
            Call InitializeDataTable()
        End If

        Me.ug.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter

        Me.ug.DisplayLayout.Override.CellAppearance.BackColor = System.Drawing.Color.Silver
        Me.ug.DisplayLayout.Override.CellAppearance.BackColor2 = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

        Me.ug.DisplayLayout.Override.HeaderAppearance.ForeColor = System.Drawing.Color.Black
        Me.ug.DisplayLayout.Override.HeaderAppearance.BackColor = System.Drawing.Color.Gray
        Me.ug.DisplayLayout.Override.HeaderAppearance.BackColor2 = System.Drawing.Color.Silver
        Me.ug.DisplayLayout.Override.HeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

        Me.ug.DisplayLayout.Override.ActiveCellAppearance.BackColor = System.Drawing.Color.Blue
        Me.ug.DisplayLayout.Override.ActiveCellAppearance.BackColor2 = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.ActiveCellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ug.DisplayLayout.Override.SelectedCellAppearance.BackColor = System.Drawing.Color.Blue
        Me.ug.DisplayLayout.Override.SelectedCellAppearance.BackColor2 = System.Drawing.Color.White
        Me.ug.DisplayLayout.Override.SelectedCellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

        ug.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate

        Try
            ' Loads a custom cursor from an embedded resource. If the resource is missing or
            ' unreadable, the grid keeps its current cursor; the stream is closed either way.
            s = Me.GetType().Assembly.GetManifestResourceStream("CRJoin.harrow.cur")
            If Not IsNothing(s) Then
                Me.ug.Cursor = New Cursor(s)
            End If
        Catch ex As Exception

        Finally
            If Not IsNothing(s) Then
                s.Close()
            End If
        End Try

        Return bRet
    End Function


    ' Sets the UltraGrid datatable
    Private Sub InitializeDataTable()
        Dim col As DataColumn
        Dim row As DataRow
        Dim fs As CRFs.CRStructure.FileStructure

        '  Setup the DataTable
        Me.m_DataTable = Nothing
        ' Each call replaces the table, so CODE and EXPRESSION come back from the file structure
        ' items and any grid edits not stored there are dropped.
        Me.m_DataTable = New DataTable("CRXForm")

        '  Column CODE
        col = New DataColumn("CODE", GetType(String))
        ' CODE holds up to 1024000 characters of mapping code; COLUMN, set below to 128, must fit
        ' the alias prefix as well as the name.
        col.MaxLength = 1024000
        Me.m_DataTable.Columns.Add(col)
        '  Column COLUMN
        col = New DataColumn("COLUMN", GetType(String))
        col.MaxLength = 128
        Me.m_DataTable.Columns.Add(col)
        ' Column EXPRESSION
        col = New DataColumn("EXPRESSION", GetType(Boolean))
        ' Boolean flag recording whether the code is output as an expression. ug_InitializeLayout
        ' hides this column.
        Me.m_DataTable.Columns.Add(col)

        '  Load the datatable with the file structure
        For Each fs In Me.m_Fs
            ' Every file structure item produces one row, subject to the key-only filter below.
            row = Me.m_DataTable.NewRow

            ' The default text is the bare column name. A non-blank alias replaces it with the
            ' trimmed alias, a dot and the trimmed name; for example, alias o and column CustID
            ' give o.CustID.
            row("COLUMN") = fs.AliasColumnName
            '  If there is an AliasName then
            If Not IsNothing(Me.m_AliasText) Then
                If Me.m_AliasText.Trim <> "" Then
                    '  Prefix the column name with the AliasName
                    row("COLUMN") = Me.m_AliasText.Trim & "." & fs.AliasColumnName.Trim
                End If
            End If

            row("CODE") = fs.Code
            row("EXPRESSION") = fs.AsExpression

            ' With HideNonKeyFields set, rows for non-key columns are built but never added to the
            ' table.
            If Me.m_HideNonKeyFields Then
                If fs.IsKey Then
                    Me.m_DataTable.Rows.Add(row)
                End If
            Else
                Me.m_DataTable.Rows.Add(row)
            End If
        Next

        ' Binding raises InitializeLayout and InitializeRow, which style the columns and mark the
        ' key rows.
        Me.ug.DataSource = Me.m_DataTable
        Me.ug.DataBind()
    End Sub


    ' Update the CODE field for a given Column Name
    Public Sub UpdateCodeForMatchedColumnName(ByVal MatchColumn As String, ByVal Code As String, ByVal ShouldOverwrite As Boolean)
        Dim strColumn As String
        Dim strColumnName As String
        Dim strCode As String
        Dim row As DataRow
        Dim arrColumn() As String

        ' Needs a built table. Only rows whose COLUMN text contains a dot are examined, so when
        ' the rows were built without an alias nothing ever matches.
        If Me.m_DataTable.Rows.Count > 0 Then
            For Each row In Me.m_DataTable.Rows
                Try
                    ' Casting a DBNull field to String throws, so missing values fall back to
                    ' empty text.
                    strColumn = CType(row("COLUMN"), String)
                Catch ex As Exception
                    strColumn = ""
                End Try
                Try
                    strCode = CType(row("CODE"), String)
                Catch ex As Exception
                    strCode = ""
                End Try

                If strColumn.Trim <> "" Then
                    ' Only the segment after the first dot is compared, case-insensitively. For
                    ' example, o.CustID matches custid, and in o.a.b only a is compared.
                    arrColumn = strColumn.Split(CType(".", Char))

                    If arrColumn.GetUpperBound(0) >= 1 Then
                        strColumnName = arrColumn(1)

                        If strColumnName.ToUpper = MatchColumn.ToUpper Then
                            '  If we should overwrite the CODE field then
                            If ShouldOverwrite Then
                                ' With overwrite, any existing code is replaced; otherwise only
                                ' blank or whitespace-only code is filled in.
                                row("CODE") = Code
                            Else
                                If strCode.Trim = "" Then
                                    row("CODE") = Code
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub


    '  Force the grid to refresh
    Public Sub ForceGridRefresh()
        Try
            ' Errors raised while refreshing are ignored.
            Me.ug.Refresh()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "   Private Methods"

    '  Select the code button click
    Private Sub ug_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles ug.ClickCellButton
        ' Opens the code editor for the clicked CODE cell and writes the result back only when the
        ' dialog's Status reports OK.
        Dim fs As CRFs.CRStructure.FileStructure
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim strColumnName As String
        Dim strColumn As String
        Dim strDataType As String = ""
        Dim arrColumn() As String

        '  Get the row that contains our current cell
        row = e.Cell.Row

        '  Get the column value
        strColumn = row.Cells("COLUMN").Text

        '  If there is a code window then
        If Not IsNothing(Me.cw) Then
            '  If there is a file structure object then
            If Not Me.m_Fs Is Nothing Then
                '  Split the column
                arrColumn = strColumn.Split(CType(".", Char))

                '  Loop thru the file structure to obtain the column type
                For Each fs In Me.m_Fs
                    '  If there are two elements to our column name AND
                    '  We found the right column name THEN
                    If arrColumn.GetUpperBound(0) = 1 Then
                        ' The type is looked up only when COLUMN has exactly one dot. The name
                        ' after the dot is compared case-sensitively with each trimmed alias
                        ' column name, and the last match wins; without a match the type stays
                        ' empty.
                        strColumnName = arrColumn(1)

                        If fs.AliasColumnName.Trim = strColumnName Then
                            '  Get the column type
                            strDataType = fs.MapDataTypeToVB
                        End If
                    End If
                Next
            End If

            '  Set the code window properties
            Me.cw.HeaderHelp = "Code Window"
            Me.cw.DescriptiveHelp = "Write any VB.NET code to transform your data"
            ' The dialog is seeded with the clicked cell's code and the EXPRESSION flag of the
            ' grid's active row.
            Me.cw.CodeText = CType(e.Cell.Value, String)
            Me.cw.OutputAsExpression = CType(Me.ug.ActiveRow.Cells("EXPRESSION").Value, Boolean)
            Me.cw.WindowCaption = "Code Window [Output to: " & strColumn & "]"

            '  Set the original column name
            Me.cw.OriginalColumnName = strColumn
            '  Set the original column type
            Me.cw.OriginalColumnType = strDataType.Trim

            '  Set the code window's header text
            If Me.cw.OutputAsExpression Then
                ' Expression mode declares the function as String; otherwise it uses the mapped
                ' type. For example, o.Amount with type text T gives Public Function o.Amount() As
                ' T.
                Me.cw.HeaderText = "Public Function " & strColumn & "() As String"
            Else
                Me.cw.HeaderText = "Public Function " & strColumn & "() As " & strDataType.Trim
            End If

            '  Set the code window's footer text
            Me.cw.FooterText = "End Function"

            '  If we are allowing expressions to be checked
            If Me.m_AllowExpression Then
                Me.cw.ShowExpression = True
            Else
                Me.cw.ShowExpression = False
            End If

            '  Show the code window
            Me.cw.ShowDialog()

            '  If the status is OK (user clicked the OK button) then
            If Me.cw.Status Then
                '  Set the GRID cell coe value
                e.Cell.Value = Me.cw.CodeText

                '  Set the EXPRESSION column
                Me.ug.ActiveRow.Cells("EXPRESSION").Value = Me.cw.OutputAsExpression

                '  Raise an event notifying the user has selected a cell
                RaiseEvent GridCellSelected(Me)
            End If

            ' The cell is deactivated whether or not the edit was accepted.
            e.Cell.Activated = False
        End If
    End Sub

    '  Initialize the grid columns
    Private Sub ug_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ug.InitializeLayout
        ' Gives the columns equal widths and sets the caption, editing style and trimming of the
        ' three bound columns. A grid that shows CODE accepts drops; one that hides CODE does not.
        Dim iColWidth As Integer
        Dim iVisColCount As Integer = 0
        Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim over As Infragistics.Win.UltraWinGrid.UltraGridOverride

        '  Set the column widths
        '  1) Get the client width
        iColWidth = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
        '  2) Get the number of visible columns
        iVisColCount = 0
        For Each col In e.Layout.Bands(0).Columns
            If Not col.Hidden Then
                iVisColCount += 1
            End If
        Next

        '  Set the widths
        For Each col In e.Layout.Bands(0).Columns
            ' Visible columns are counted before this handler hides EXPRESSION and perhaps CODE,
            ' and hidden columns get a width too. On a fresh layout with three visible columns and
            ' a 300-pixel client area, each column gets 100, with the quotient rounded to an
            ' Integer.
            col.Width = CType(iColWidth / iVisColCount, Integer)
        Next

        If Me.m_HideCode Then
            e.Layout.Bands(0).Columns("CODE").Hidden = True
        Else
            e.Layout.Bands(0).Columns("CODE").Hidden = False
        End If

        ' CODE cells cannot be typed into; their edit button opens the code window through
        ' ug_ClickCellButton.
        e.Layout.Bands(0).Columns("CODE").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        e.Layout.Bands(0).Columns("CODE").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton
        e.Layout.Bands(0).Columns("CODE").Header.Caption = "Value/Code"
        e.Layout.Bands(0).Columns("CODE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter

        ' Column names are read-only.
        e.Layout.Bands(0).Columns("COLUMN").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        e.Layout.Bands(0).Columns("COLUMN").Header.Caption = "Column"
        e.Layout.Bands(0).Columns("COLUMN").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter

        e.Layout.Bands(0).Columns("EXPRESSION").Hidden = True

        over = e.Layout.Override
        ' Extended cell selection lets several cells be picked and dragged together.
        over.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Extended
        over.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
        over = Nothing

        '  If we are not hiding the code column then
        If Not Me.m_HideCode Then
            '  We will now allow dragging items from the GRID to other places
            Me.ug.AllowDrop = True
        Else
            '  We will NOT allow dragging items from the GRID to other places
            Me.ug.AllowDrop = False
        End If
    End Sub

    '  Bold the key fields
    Private Sub ug_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles ug.InitializeRow
        ' Marks a row as a key by rebuilding each item's display name with the current alias and
        ' comparing it exactly with the row's COLUMN text; the last matching item decides. Key
        ' rows are drawn bold dark blue and all others plain black.
        Dim strColumnName As String
        Dim fs As CRFs.CRStructure.FileStructure
        Dim bIsKey As Boolean = False
        Dim strColName As String

        strColumnName = CType(e.Row.Cells("COLUMN").Value, String)

        If Not IsNothing(Me.m_Fs) Then
            For Each fs In Me.m_Fs
                strColName = fs.AliasColumnName

                If Not IsNothing(Me.m_AliasText) Then
                    If Me.m_AliasText.Trim <> "" Then
                        strColName = Me.m_AliasText.Trim & "." & fs.AliasColumnName.Trim
                    End If
                End If

                If strColName = strColumnName Then
                    bIsKey = fs.IsKey
                End If
            Next
        End If

        If bIsKey Then
            e.Row.Cells("COLUMN").Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.[True]
            e.Row.Cells("COLUMN").Appearance.ForeColor = System.Drawing.Color.DarkBlue
        Else
            e.Row.Cells("COLUMN").Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.[False]
            e.Row.Cells("COLUMN").Appearance.ForeColor = System.Drawing.Color.Black
        End If
    End Sub


    ''' <summary>
    ''' Paints the header label itself: a vertical silver-to-white gradient, a raised border and the
    ''' label text in bold at (5, 5). The font and brushes are created and disposed on every paint.
    ''' </summary>
    Private Sub lblHeader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblHeader.Paint
        Dim g As Graphics = e.Graphics
        Dim rc As Rectangle = New Rectangle(0, 0, Me.lblHeader.Width, Me.lblHeader.Height)
        Dim fnt As Font = New Font(Me.lblHeader.Font, FontStyle.Bold)
        Dim br As System.Drawing.Brush = New SolidBrush(Color.Black)
        Dim gradientBrush As System.Drawing.Drawing2D.LinearGradientBrush = _
            New System.Drawing.Drawing2D.LinearGradientBrush(rc, _
            Color.Silver, Color.White, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

        g.FillRectangle(gradientBrush, rc)

        ControlPaint.DrawBorder3D(g, rc, Border3DStyle.Raised)

        g.DrawString(Me.lblHeader.Text, fnt, br, 5.0, 5.0)

        fnt.Dispose()
        br.Dispose()
        gradientBrush.Dispose()
    End Sub


    ''' <summary>
    ''' Arms a drag only for a left press over a cell that is more than 25 pixels from the grid's
    ''' right edge; any other left press disarms it.
    ''' </summary>
    Private Sub ug_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ug.MouseDown
        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim elSel As Infragistics.Win.UIElement

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                If e.X <= Me.ug.Width - 25 Then
                    Me.prevX = e.X
                    Me.prevY = e.Y

                    elSel = Me.ug.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))

                    '  Extract our cell, if any...
                    cell = CType(elSel.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridCell)), Infragistics.Win.UltraWinGrid.UltraGridCell)
                    ' While CODE is shown, presses on COLUMN cells do not arm a drag, so only CODE
                    ' cells are dragged. With CODE hidden, presses on any cell arm it.
                    If Not IsNothing(cell) Then
                        '  If we should hide the 'code' column then
                        If Not Me.m_HideCode And cell.Column.Key = "COLUMN" Then
                            Me.c_blnGrid1LeftMouseDown = False
                        Else
                            Me.c_blnGrid1LeftMouseDown = True
                        End If
                    Else
                        Me.c_blnGrid1LeftMouseDown = False
                    End If
                Else
                    Me.c_blnGrid1LeftMouseDown = False
                End If

                cell = Nothing
                elSel = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Starts a copy drag once the pointer, with the button still down, has moved more than 10
    ''' pixels on either axis from the press point. For example, a press at (40, 20) and a move to
    ''' (52, 22) starts it, because 12 exceeds 10.
    ''' </summary>
    Private Sub ug_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ug.MouseMove
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                If Me.c_blnGrid1LeftMouseDown Then
                    If System.Math.Abs(e.X - Me.prevX) > 10 Or System.Math.Abs(e.Y - Me.prevY) > 10 Then
                        If e.X <= Me.ug.Width - 25 Then
                            Me.ug.DoDragDrop(GetSelectedData(Me.ug), DragDropEffects.Copy)
                        End If
                    End If
                End If
        End Select
    End Sub

    Private Sub ug_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ug.MouseUp
        ' Releasing any mouse button disarms the drag.
        Me.c_blnGrid1LeftMouseDown = False
    End Sub

    '  Retrieve the selected items from the GRID and load them in the data object
    Private Function GetSelectedData(ByVal ugData As Infragistics.Win.UltraWinGrid.UltraGrid) As DataObject
        ' Packs the selected cells into one text block. Cells are sorted by row and then column,
        ' their values are joined by tildes with an extra tilde for each skipped column, and a
        ' newline and a NUL character are added. The result is stored as UTF-8 bytes under the CSV
        ' format.
        Dim cells As Infragistics.Win.UltraWinGrid.SelectedCellsCollection
        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim cellData() As CellData
        Dim rowIndex As Integer
        Dim colIndex As Integer
        Dim loopRowIndex As Integer
        Dim i As Long
        Dim minColIndex As Long
        Dim maxColIndex As Long
        Dim sbOut As New System.Text.StringBuilder
        Dim bOut() As Byte
        Dim out As IO.MemoryStream
        Dim data As DataObject
        Dim delta As Long
        Dim n As Long
        Dim strColType As String

        cells = Me.ug.Selected.Cells

        '  If we have selected one or more cells then
        If cells.Count > 0 Then
            ' One entry per selected cell, filled in selection order and sorted afterwards.
            ReDim cellData(cells.Count - 1)

            minColIndex = System.Int64.MaxValue
            maxColIndex = 0

            '  Loop thru each cell and store the information
            i = 0
            For Each cell In cells
                cellData(i).RowIndex = cell.Row.Index
                cellData(i).ColIndex = cell.Column.Index
                strColType = cell.Column.DataType.ToString()

                ' Only String and Decimal columns supply text. A cell of any other type leaves
                ' Text as Nothing, which adds nothing when concatenated below.
                If strColType = GetType(System.String).ToString Then
                    cellData(i).Text = CType(cell.Value, String)
                ElseIf strColType = GetType(System.Decimal).ToString Then
                    Dim intDecimal As Decimal = CType(cell.Value, Decimal)
                    cellData(i).Text = intDecimal.ToString()
                End If

                If cellData(i).ColIndex < minColIndex Then minColIndex = cellData(i).ColIndex
                If cellData(i).ColIndex > maxColIndex Then maxColIndex = cellData(i).ColIndex

                i = i + 1
            Next

            '  Sort the Cell Data
            Array.Sort(cellData, Me)

            '  Now, ready to store the data...
            rowIndex = CType(cellData(0).RowIndex, Integer)
            ' Column counting restarts at the smallest selected column index on every new row, so
            ' gaps are measured from that column.
            colIndex = CType(minColIndex, Integer)
            For loopRowIndex = cellData.GetLowerBound(0) To cellData.GetUpperBound(0)
                If cellData(loopRowIndex).RowIndex <> rowIndex Then
                    rowIndex = CType(cellData(loopRowIndex).RowIndex, Integer)
                    colIndex = CType(minColIndex, Integer)
                End If

                ' Each skipped column adds a tilde; for example, cells at columns 0 and 2 of one
                ' row give a~~c. A change of row adds no marker, so all rows end up in one flat
                ' tilde list.
                If colIndex < cellData(loopRowIndex).ColIndex Then
                    delta = cellData(loopRowIndex).ColIndex - colIndex
                    For n = 1 To delta
                        colIndex = colIndex + 1
                        sbOut.Append("~")
                    Next
                End If

                sbOut.Append(cellData(loopRowIndex).Text & "~")
                colIndex = colIndex + 1
            Next

            ' Removes the trailing tilde. For example, CODE cells x and y in consecutive rows give
            ' x~y before the newline is added.
            sbOut.Remove(sbOut.Length - 1, 1)

            sbOut.Append(System.Environment.NewLine)
        End If

        ' The NUL is appended even when nothing is selected; ug_DragDrop strips one trailing NUL
        ' before splitting.
        sbOut.Append(Chr(0))

        bOut = System.Text.Encoding.UTF8.GetBytes(sbOut.ToString)
        out = New IO.MemoryStream(bOut)

        data = New DataObject()
        ' The payload is a stream with autoConvert set to True, and ug_DragDrop reads it back as a
        ' MemoryStream.
        data.SetData(DataFormats.CommaSeparatedValue, True, out)

        Return data
    End Function

    ''' <summary>
    ''' Allows a copy only while the data carries the CSV format and the pointer, converted from
    ''' screen to grid coordinates, is over a cell.
    ''' </summary>
    Private Sub ug_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ug.DragOver
        Dim g As Infragistics.Win.UltraWinGrid.UltraGrid = DirectCast(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        Dim data As DataObject = DirectCast(e.Data, System.Windows.Forms.DataObject)
        Dim elDrop As Infragistics.Win.UIElement
        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell

        If data.GetDataPresent(DataFormats.CommaSeparatedValue, True) Then
            elDrop = g.DisplayLayout.UIElement.ElementFromPoint(g.PointToClient(New Point(e.X, e.Y)))

            '  Extract our cell, if any...
            cell = CType(elDrop.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridCell)), Infragistics.Win.UltraWinGrid.UltraGridCell)
            If Not IsNothing(cell) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Accepts CSV data on entry; ug_DragOver then refines the effect for each pointer position.
    ''' </summary>
    Private Sub ug_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ug.DragEnter
        Dim data As DataObject = DirectCast(e.Data, DataObject)

        If data.GetDataPresent(DataFormats.CommaSeparatedValue, True) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Writes the dropped values down the target column, one element per row, starting at the cell
    ''' under the pointer.
    ''' </summary>
    Private Sub ug_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ug.DragDrop
        Dim g As Infragistics.Win.UltraWinGrid.UltraGrid = DirectCast(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        Dim elDrop As Infragistics.Win.UIElement
        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim formats() As String
        Dim i As Integer
        Dim arr() As String
        Dim ms As IO.MemoryStream
        Dim sr As IO.StreamReader
        Dim strRaw As String
        Dim strOut As String
        Dim cellSet As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim rowVisit As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim data As DataObject
        Dim strColumn As String

        elDrop = g.DisplayLayout.UIElement.ElementFromPoint(g.PointToClient(New Point(e.X, e.Y)))

        '  Extract our cell, if any...
        cell = CType(elDrop.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridCell)), Infragistics.Win.UltraWinGrid.UltraGridCell)

        '  If the column is the column name then
        If cell.Column.Header.Caption = "Column" Then
            ' Drops onto the column-name column are ignored.
            Exit Sub
        End If

        If Not IsNothing(cell) Then

            data = DirectCast(e.Data, System.Windows.Forms.DataObject)
            formats = data.GetFormats(True)

            If data.GetDataPresent(DataFormats.CommaSeparatedValue, True) Then
                ms = CType(data.GetData(DataFormats.CommaSeparatedValue, True), IO.MemoryStream)

                '  Position the cell at target data
                cellSet = cell

                '  Set the data
                sr = New IO.StreamReader(ms)
                strRaw = sr.ReadToEnd()

                ' Removes the NUL appended by GetSelectedData so that it does not end up in the
                ' last value.
                If strRaw.Chars(strRaw.Length - 1) = Chr(0) Then strRaw = strRaw.Substring(0, strRaw.Length - 1)

                i = 0
                ' The body runs only once, because strRaw is cleared at its end.
                While IsNothing(strRaw) = False
                    i = 0
                    arr = strRaw.Split(CType("~", Char))

                    If arr.GetUpperBound(0) >= 0 Then
                        strOut = arr(i)
                    Else
                        '  Do nothing...
                    End If

                    ' An empty element ends the paste, so a gap written as two adjacent tildes
                    ' stops it at that point. The paste also ends when the elements run out or
                    ' there is no next row.
                    While strOut <> ""
                        '  Trap for data type
                        strColumn = cellSet.Column.DataType.ToString

                        ' String cells get a Return prefix unless the text already contains
                        ' Return; for example, x becomes Return x, while Return x is kept as it
                        ' is.
                        If strColumn = GetType(String).ToString Then
                            '  Care for the "Return" command...
                            If InStr(strOut, "Return") = 0 Then
                                cellSet.Value = "Return " & strOut
                            Else
                                cellSet.Value = strOut
                            End If
                        ElseIf strColumn = GetType(Decimal).ToString Then
                            '  Trap for "numer"
                            Try
                                ' Decimal cells take the converted value, or 0 if the text cannot
                                ' be converted.
                                cellSet.Value = CType(strOut, Decimal)
                            Catch ex As Exception
                                cellSet.Value = 0
                            End Try
                        Else
                            cellSet.Value = strOut
                        End If

                        If cellSet.Row.HasNextSibling Then
                            ' Moves to the same column in the next sibling row, then fetches the
                            ' next element, or empty text once the array is exhausted.
                            rowVisit = cellSet.Row.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.[Next])
                            cellSet = rowVisit.Cells(cell.Column.Index)

                            i += 1
                            strOut = ""
                            Try
                                If i > arr.GetUpperBound(0) Then
                                    strOut = ""
                                    Exit Try
                                End If
                                strOut = arr(i)
                            Catch ex As Exception

                            End Try
                        Else
                            Exit While
                        End If
                    End While

                    strRaw = Nothing
                End While
            End If

            '  Flag an event (column(s) have been dragged and dropped into the join control
            RaiseEvent JoinDataChanged(Me)
        End If
    End Sub

    '  Sorts the highlighted cell data...
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Orders cell entries by RowIndex and then by ColIndex; it returns 0 only when both are
        ' equal.
        Dim xCell As CellData
        Dim yCell As CellData

        xCell = CType(x, CellData)
        yCell = CType(y, CellData)

        If xCell.RowIndex < yCell.RowIndex Then
            Return -1
        ElseIf xCell.RowIndex = yCell.RowIndex Then
            If xCell.ColIndex < yCell.ColIndex Then
                Return -1
            ElseIf xCell.ColIndex = yCell.ColIndex Then
                Return 0
            Else
                Return 1
            End If
        Else
            Return 1
        End If
    End Function

    ' Cell Data container...
    Public Structure CellData
        ''' <summary>
        ''' Row index, column index and text of one selected cell, gathered by GetSelectedData and
        ''' sorted with Compare.
        ''' </summary>
        Dim RowIndex As Long
        Dim ColIndex As Long
        Dim Text As String
    End Structure


    ''' <summary>
    ''' Raised on every cell activation, in addition to the raise after an accepted code edit.
    ''' </summary>
    Private Sub ug_AfterCellActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ug.AfterCellActivate
        '  Raise an event notifying the user has selected a cell
        RaiseEvent GridCellSelected(Me)
    End Sub

    ''' <summary>
    ''' Same painting as lblHeader_Paint, applied to the footer label.
    ''' </summary>
    Private Sub lblFooter_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblFooter.Paint
        Dim g As Graphics = e.Graphics
        Dim rc As Rectangle = New Rectangle(0, 0, Me.lblFooter.Width, Me.lblFooter.Height)
        Dim fnt As Font = New Font(Me.lblFooter.Font, FontStyle.Bold)
        Dim br As System.Drawing.Brush = New SolidBrush(Color.Black)
        Dim gradientBrush As System.Drawing.Drawing2D.LinearGradientBrush = _
            New System.Drawing.Drawing2D.LinearGradientBrush(rc, _
            Color.Silver, Color.White, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

        g.FillRectangle(gradientBrush, rc)

        ControlPaint.DrawBorder3D(g, rc, Border3DStyle.Raised)

        g.DrawString(Me.lblFooter.Text, fnt, br, 5.0, 5.0)

        fnt.Dispose()
        br.Dispose()
        gradientBrush.Dispose()
    End Sub

    ' Allow user to join
    Private Sub btnJoin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJoin.Click
        ' Only relays the click; the owner carries out the join.
        RaiseEvent JoinIconClick(Me)
    End Sub

    ' Clear code
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' After a Yes answer, every row's CODE is emptied and its EXPRESSION set to False. Errors
        ' on a single row, or a table that was never built, are ignored.
        Dim row As DataRow
        Dim msgBack As MsgBoxResult

        msgBack = MsgBox("Do you want to clear all of the VB.NET mapping code for this object?", (MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1))
        If msgBack = MsgBoxResult.Yes Then
            Try
                If Me.m_DataTable.Rows.Count > 0 Then
                    For Each row In Me.m_DataTable.Rows
                        Try
                            row("CODE") = ""
                            row("EXPRESSION") = False
                        Catch ex As Exception

                        End Try
                    Next

                    '  Refresh the grid
                    Me.ug.Refresh()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

End Class
