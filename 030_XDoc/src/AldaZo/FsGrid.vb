' Shows a CR file structure as editable rows in an Infragistics UltraGrid that is bound to a
' DataTable, and turns the edited rows back into a file structure object. A constructor passes the
' incoming structure to GridHelper.MakeDataSet and binds the grid to the "dtFileStructure" table.
' The grid's InitializeLayout handler then calls InitInternals to fill the drop-down value lists
' and column indexes, and styles every column. Typing, CSV drag-and-drop, AppendFileStructure and
' the AddNewRow overloads all add to m_DataTable. Validation and the FileStructure getter read
' those rows back with per-column defaults. The m_ShowAction flag decides throughout whether the
' AGGREGATE and SHOULDWRITE columns are read, written and laid out, and m_Editable gates row
' creation and cell editing.
#Region " Imports "
Imports System.Collections.ArrayList
Imports CRFs.CRStructure.CRFileStructure
Imports CRFs.CRStructure.FileStructure
Imports System.Data.OleDb
Imports System.IO
Imports Infragistics.Win.UltraWinGrid
#End Region

Namespace AldaZo
''' <summary>
''' A user control for manipulation a CR File Structure.  It is a data
''' grid with the ability to drag and drop .CSV fields from the DB Explorer
''' to form a file structure
''' </summary>
''' <remarks></remarks>
Public Class FsGrid
    Inherits System.Windows.Forms.UserControl

#Region " Component Fields "
    ''' <summary>
    ''' Table that GridHelper builds and the grid edits through data binding. Validation,
    ''' BuildFileStructureFromDataTable and both AddNewRow overloads read it and write to it
    ''' directly, so it holds the current rows.
    ''' </summary>
    Private m_DataTable As DataTable
    ''' <summary>
    ''' DataSet holding m_DataTable. The grid binds to it by the table name "dtFileStructure".
    ''' </summary>
    Private m_DataSet As DataSet
    Private m_ParentForm As Form
    ''' <summary>
    ''' Structure handed out by the FileStructure property. Each read of that property replaces it
    ''' with a fresh object built from the table rows.
    ''' </summary>
    Private m_FileStructure As CRFs.CRStructure.CRFileStructure
    ''' <summary>
    ''' Structure passed to the constructor. It is kept so that SyncWithOriginalFileStructure can
    ''' copy each entry's Code onto the rebuilt entries that have a matching alias.
    ''' </summary>
    Private m_OrigFileStructure As CRFs.CRStructure.CRFileStructure
    ''' <summary>
    ''' Builds the DataSet and DataTable from a file structure. It is given the ShowAction flag at
    ''' construction, so the table's column set follows the mode chosen then.
    ''' </summary>
    Private GridHelper As CRFileStructureDataSets
    ''' <summary>
    ''' Grid column positions set by InitInternals, and they differ by mode. The AfterCellUpdate
    ''' handler reads the alias and actual positions to copy an alias into a blank actual cell.
    ''' </summary>
    Private m_TypeColumn As Short
    Private m_KeyColumn As Short
    Private m_AliasColumn As Short
    Private m_ActualColumn As Short
    Private m_ActionColumn As Short
    ''' <summary>
    ''' When False, AddNewRow returns without adding a row, and SetEditable locks the cells and
    ''' disables row add and delete.
    ''' </summary>
    Private m_Editable As Boolean
    ''' <summary>
    ''' True selects AGGREGATE mode, in which the AGGREGATE and SHOULDWRITE columns are read and
    ''' written. False selects STANDARD mode, in which Action is "None" and ShouldWrite is True for
    ''' every row.
    ''' </summary>
    Private m_ShowAction As Boolean
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Constructs the File Structure user control with a parent form
    ''' and file structure object
    ''' </summary>
    ''' <param name="pParent">File Structure parent form</param>
    ''' <param name="ptrFs">File Structure object</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef pParent As Form, ByVal ptrFs As CRFs.CRStructure.CRFileStructure)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The flag is set before GridHelper is created because the helper takes the flag when it
        ' is constructed. It must also be set before SetUpFileStructureDataGrid, whose binding
        ' runs the layout code that reads it.
        m_ShowAction = False
        m_Editable = True
        GridHelper = New CRFileStructureDataSets(m_ShowAction)
        m_ParentForm = pParent
        m_FileStructure = ptrFs
        ' Both fields start as the same reference. Only m_FileStructure is later replaced, so
        ' m_OrigFileStructure keeps the constructor's object for Code syncing.
        m_OrigFileStructure = ptrFs
        ' Add any initialization after the InitializeComponent() call.
        SetUpFileStructureDataGrid()
    End Sub

    ''' <summary>
    ''' Same as the typed overload but takes the structure as Object. CType converts it, so an
    ''' argument of another type raises InvalidCastException before the grid is set up.
    ''' </summary>
    Public Sub New(ByRef pParent As Form, ByVal ptrFs As Object)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_ShowAction = False
        m_Editable = True
        GridHelper = New CRFileStructureDataSets(m_ShowAction)
        m_ParentForm = pParent
        m_FileStructure = CType(ptrFs, CRFs.CRStructure.CRFileStructure)
        m_OrigFileStructure = CType(ptrFs, CRFs.CRStructure.CRFileStructure)
        ' Add any initialization after the InitializeComponent() call.
        SetUpFileStructureDataGrid()
    End Sub

    ''' <summary>
    ''' Constructs the File Structure user control with a parent form, 
    ''' file structure object and a flag for action column visibility.
    ''' If this column is visible, the file structure is returned in AGGREGATE mode
    ''' </summary>
    ''' <param name="pParent">File Structure parent form</param>
    ''' <param name="ptrFs">File Structure object</param>
    ''' <param name="ShowAction">Boolean value Action column visibility flag</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef pParent As Form, ByVal ptrFs As CRFs.CRStructure.CRFileStructure, ByVal ShowAction As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The caller's mode is stored before GridHelper and the grid are built, so the table
        ' columns and the layout both follow it.
        m_ShowAction = ShowAction
        m_Editable = True
        GridHelper = New CRFileStructureDataSets(m_ShowAction)
        m_ParentForm = pParent
        m_FileStructure = ptrFs
        m_OrigFileStructure = ptrFs
        ' Add any initialization after the InitializeComponent() call.
        SetUpFileStructureDataGrid()
    End Sub

#End Region

    ''' <summary>
    ''' Summary of FileStructure.
    ''' Read file structure from the grid into a file structure object.  If action
    ''' column visibility is set to true, then AGGREGATE mode is invoked.  Otherwise
    ''' action column is set to None, which is the STANDARD mode
    ''' </summary>
    ''' <value>FileStructure object</value>
    ''' <returns>FileStructure object</returns>
    ''' <remarks></remarks>
    Public Property FileStructure() As CRFs.CRStructure.CRFileStructure
        Get
            ' Every read rebuilds m_FileStructure from the current table rows. The sync must run
            ' after the rebuild because it writes Code onto the newly created entries, which the
            ' rebuild would otherwise discard.
            BuildFileStructureFromDataTable()
            SyncWithOriginalFileStructure()
            Return m_FileStructure
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            ' Replaces the current structure and reloads the helper's table from it.
            ' m_OrigFileStructure is left as it was, so later Code syncing still matches against
            ' the constructor's structure.
            m_FileStructure = Nothing
            m_FileStructure = Value
            GridHelper.LoadDataTableFromFileStructure(m_FileStructure)
        End Set
    End Property

    ''' <summary>
    ''' Summary of ShowAction.
    ''' Set/Get the current state of the Show Action Column.  From a GUI level,
    ''' make the Aggregate column visible/non-visible/default to STANDARD OR AGGREGATE
    ''' mode reads/writes.
    ''' </summary>
    ''' <value>Boolean Value for ShowAction Column</value>
    ''' <returns>Boolean value returning the state of the show action column</returns>
    ''' <remarks></remarks>
    Public Property ShowAction() As Boolean
        Get
            ' Returns the stored mode flag. The grid layout and GridHelper columns were fixed from
            ' the value held at construction.
            Return m_ShowAction
        End Get
        Set(ByVal Value As Boolean)
            ' Storing the flag changes how later calls to Validation,
            ' BuildFileStructureFromDataTable and AddNewRow read and write the AGGREGATE and
            ' SHOULDWRITE values. It does not re-run the grid layout.
            m_ShowAction = Value
        End Set
    End Property

    ''' <summary>
    ''' Summary of Editable.
    ''' Property to set the grids editable property
    ''' </summary>
    ''' <value>Boolean value of editable property of the fs grid</value>
    ''' <remarks></remarks>
    Public WriteOnly Property Editable() As Boolean
        Set(ByVal Value As Boolean)
            ' The flag is stored first because SetEditable reads the field rather than taking a
            ' parameter.
            m_Editable = Value
            SetEditable()
        End Set
    End Property

    ''' <summary>
    ''' Copies each entry of AppendFs field by field into a new FileStructure, adds it to
    ''' m_FileStructure and then reloads the grid table. Any exception is caught and dropped, so
    ''' entries added before a failure stay in m_FileStructure even though the table is not
    ''' reloaded.
    ''' </summary>
    Public Sub AppendFileStructure(ByVal AppendFs As CRFs.CRStructure.CRFileStructure)
        Try
            Dim sourcerow As CRFs.CRStructure.FileStructure
            Dim row As CRFs.CRStructure.FileStructure
            For Each sourcerow In AppendFs
                ' A fresh object per entry means the appended rows do not share instances with
                ' AppendFs.
                row = New CRFs.CRStructure.FileStructure()
                row.Action = sourcerow.Action
                row.ActualColumnName = sourcerow.ActualColumnName
                row.AliasColumnName = sourcerow.AliasColumnName
                row.AsExpression = sourcerow.AsExpression
                row.Code = sourcerow.Code
                row.ColumnDecs = sourcerow.ColumnDecs
                row.ColumnSize = sourcerow.ColumnSize
                row.Comments = sourcerow.Comments
                row.Datatype = sourcerow.Datatype
                row.FixSingleQuote = sourcerow.FixSingleQuote
                row.IsKey = sourcerow.IsKey
                row.ShouldRead = sourcerow.ShouldRead
                row.ShouldWrite = sourcerow.ShouldWrite
                row.Tag = sourcerow.Tag
                m_FileStructure.Add(row)
            Next
            ' Reload after the loop so the grid shows the original rows followed by the appended
            ' ones.
            GridHelper.LoadDataTableFromFileStructure(m_FileStructure)
        Catch ex As System.Exception
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Applies m_Editable to band 0 of the grid. It walks the columns with an enumerator and then
    ''' sets the band's delete and add-new permissions.
    ''' </summary>
    Private Sub SetEditable()
        Try
            Dim col As UltraGridColumn
            Dim Enumerator As ColumnEnumerator
            Enumerator = DataGrid1.DisplayLayout.Bands(0).Columns.GetEnumerator()
            While (Enumerator.MoveNext)
                col = Enumerator.Current
                If (m_Editable) Then
                    ' AllowEdit lets the user type into the cell. ActivateOnly lets the cell be
                    ' activated and selected, but its value cannot be changed.
                    col.CellActivation = Activation.AllowEdit
                Else
                    col.CellActivation = Activation.ActivateOnly
                End If
            End While
            ' When not editable, users also cannot delete rows or add new ones through the grid.
            If (Not m_Editable) Then
                DataGrid1.DisplayLayout.Bands(0).Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
                DataGrid1.DisplayLayout.Bands(0).Override.AllowAddNew = AllowAddNew.No
            Else
                DataGrid1.DisplayLayout.Bands(0).Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True
                DataGrid1.DisplayLayout.Bands(0).Override.AllowAddNew = AllowAddNew.Yes
            End If

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Summary of Validation.
    ''' Determines whether the file structure is in a valid state.
    ''' </summary>
    ''' <param name="ShowErrors">Boolean - displays error messages whether the fs is valid or not.</param>
    ''' <returns>Boolean - True if the file structure is valid</returns>
    ''' <remarks>None</remarks>
    Public Function Validation(ByVal ShowErrors As Boolean) As Boolean
        ' Checks the rows in order and stops at the first row that breaks an alias, type or size
        ' rule, returning False; when ShowErrors is True it also shows a message. Actual names
        ' that appear in the keyword table are only gathered into a warning list and do not change
        ' the result.
        Dim ReservedWordList As String
        Dim Action As String
        Dim Actual As String
        Dim myRow As DataRow
        Dim key As Boolean
        Dim sAlias As String
        Dim sType As String
        Dim aColumnType As String
        Dim aSize As String
        Dim aDec As String
        Dim aShouldRead As Boolean = False
        Dim aShouldWrite As Boolean
        Dim aFixSingleQuote As Boolean
        Dim aKey As String
        Dim aComment As String
        Dim blnValid As Boolean
        Dim ErrList As New ArrayList()
        ReservedWordList = ""
        Dim cWord As String = ""
        Dim cCRLF As String = vbCrLf

        blnValid = True 'default

        Dim fsVBKeyWords As Hashtable

        ' A new keyword table is built on every call. Lookups use upper-cased text, matching the
        ' upper-case keys.
        fsVBKeyWords = BuildVBKeywordArray()

        ' Drops a trailing placeholder row first. That row is the blank one left by AddNewRow or
        ' by typing in the last row. With 3 rows and the third blank in alias, actual and type,
        ' the third row is removed and 2 rows are validated.
        If m_DataTable.Rows.Count > 0 Then
            myRow = m_DataTable.Rows(m_DataTable.Rows.Count - 1)
            Try
                ' CStr on a DBNull cell throws, so a null cell is read as "".
                sAlias = CStr(myRow.Item("ALIAS"))
            Catch ex As Exception
                sAlias = ""
            End Try
            Try
                Actual = CStr(myRow.Item("ACTUAL"))
            Catch ex As Exception
                Actual = ""
            End Try
            Try
                sType = CStr(myRow.Item("TYPE"))
            Catch ex As Exception
                sType = ""
            End Try
            ' A row is removed only when all three cells are empty. A last row with a type set but
            ' no alias stays and then fails the blank-alias check.
            If sAlias = "" And Actual = "" And sType = "" Then
                m_DataTable.Rows.RemoveAt(m_DataTable.Rows.Count - 1)
                DataGrid1.Refresh()
            End If
        End If

        ' Each read below uses its own Try so that a null or missing cell falls back to a default
        ' instead of stopping validation.
        For Each myRow In m_DataTable.Rows

            Try
                sAlias = CStr(myRow.Item("ALIAS"))
            Catch ex As Exception
                sAlias = ""
            End Try

            If m_ShowAction = True Then
                Try
                    Action = CStr(myRow.Item("AGGREGATE"))
                Catch ex As Exception
                    Action = "None"
                End Try
            Else
                Action = "None"
            End If

            Try
                Actual = CStr(myRow.Item("ACTUAL"))
            Catch ex As Exception
                Actual = ""
            End Try
            Try
                aKey = CStr(myRow.Item("KEY"))
                ' Only the exact text "Yes", which is one of the two entries in the Key value
                ' list, counts as a key.
                If aKey = "Yes" Then
                    key = True
                Else
                    key = False
                End If
            Catch ex As Exception
                key = False
            End Try
            Try
                sType = CStr(myRow.Item("TYPE"))
            Catch ex As Exception
                ' A null type cell falls back to "String", so the blank-type check below only
                ' catches a cell holding an empty string.
                sType = "String"
            End Try

            Try
                aSize = CStr(myRow.Item("SIZE"))
            Catch ex As Exception
                ' A null size falls back to "0", which the size check below rejects.
                aSize = "0"
            End Try
            Try
                aDec = CStr(myRow.Item("DEC"))
            Catch ex As Exception
                aDec = "0"
            End Try
            If m_ShowAction Then
                Try
                    aShouldWrite = CBool(myRow.Item("SHOULDWRITE"))
                Catch ex As Exception
                    aShouldWrite = True
                End Try
            Else
                aShouldWrite = True
            End If

            Try
                aFixSingleQuote = CBool(myRow.Item("FIXSINGLEQUOTE"))
            Catch ex As Exception
                aFixSingleQuote = False
            End Try

            Try
                aComment = CStr(myRow.Item("Comment"))
            Catch ex As Exception
                aComment = "None"
            End Try

            aColumnType = sType

            ' The alias checks run in this order: blank, then keyword, then the allowed character
            ' set, then a leading digit, then a trailing space. The first one that fails reports
            ' and ends the loop.
            If sAlias = "" Then
                If ShowErrors = True Then
                    MsgBox("Alias Column Name cannot be blank", MsgBoxStyle.Information, "Warning!")
                End If
                blnValid = False
                Exit For
            End If

            ' Hashtable.Item returns Nothing for a key it does not hold. For example, the alias
            ' "Order" becomes "ORDER", which is in the table, so the row fails.
            If Not fsVBKeyWords Is Nothing Then
                If Not fsVBKeyWords.Item(sAlias.ToUpper) Is Nothing Then
                    If ShowErrors = True Then
                        MsgBox("Alias Column Name, " & sAlias & ", cannot be a defined .NET or SQL keyword", MsgBoxStyle.Information, "Warning!")
                    End If
                    blnValid = False
                    Exit For
                End If
            End If

            ' For example, "Cust Name" fails here because of the space, and so does "Cust-Id"
            ' because of the dash.
            If IsValidVBWord(sAlias) = False Then
                If ShowErrors = True Then
                    MsgBox("Alias Column Name, " & sAlias & ", cannot contain type characters or spaces", MsgBoxStyle.Information, "Warning!")
                End If
                blnValid = False
                Exit For
            End If

            ' For example, "2ndAddress" fails here because its first character is a digit.
            If IsFirstCharNumeric(sAlias) = True Then
                If ShowErrors = True Then
                    MsgBox("Alias Column Name, " & sAlias & ", cannot begin with a numeric character", MsgBoxStyle.Information, "Warning!")
                End If
                blnValid = False
                Exit For
            End If

            If IsLastCharSpace(sAlias) = True Then
                If ShowErrors = True Then
                    MsgBox("Alias Column Name, " & sAlias & ", cannot end with trailing space characters", MsgBoxStyle.Information, "Warning!")
                End If
                blnValid = False
                Exit For
            End If

            ' The type must be chosen from the Types drop-down. An empty string here means no type
            ' was picked.
            If sType = "" Then
                If ShowErrors = True Then
                    MsgBox("Please select a column type for " & sAlias, MsgBoxStyle.Information, "Warning!")
                End If
                blnValid = False
                Exit For
            End If

            ' Size must be a positive whole number. For example, "10" passes, while "0" and "" are
            ' rejected with a message.
            If (aSize = "" Or aSize = "0" Or CInt(aSize) < 0) Then
                If ShowErrors = True Then
                    MsgBox("The column size attribute must be a valid number and > 0 for " & sAlias, MsgBoxStyle.Information, "Warning!")
                End If
                blnValid = False
                Exit For
            End If


            ' Actual names are the ones written into SQL, so keyword matches are collected and
            ' reported after the loop without making the structure invalid.
            If Not fsVBKeyWords Is Nothing Then
                If Not fsVBKeyWords(Actual.ToUpper) Is Nothing Then
                    ErrList.Add(Actual)
                End If
            End If


        Next

        ' Builds one message that lists every collected actual name, trimmed and with blank
        ' entries skipped. It is shown only when ShowErrors is True.
        Try
            If (Not (ErrList Is Nothing)) Then
                If (ErrList.Count > 0) Then
                    If (ShowErrors) Then
                        ReservedWordList = ""
                        ReservedWordList = ReservedWordList & "The following Actual column name(s) are potentially" & cCRLF
                        ReservedWordList = ReservedWordList & "a .NET or SQL keyword.  Please consider escaping" & cCRLF
                        ReservedWordList = ReservedWordList & "these column names with your database specific" & cCRLF
                        ReservedWordList = ReservedWordList & "escape characters, such as [ ], or change the column name" & cCRLF & cCRLF
                        For Each cWord In ErrList
                            If (Not (cWord Is Nothing)) Then
                                If (Not cWord.Trim() = "") Then
                                    ReservedWordList = ReservedWordList & cWord.Trim & cCRLF
                                End If
                            End If
                        Next
                        MsgBox(ReservedWordList, MsgBoxStyle.Information, "Warning")
                    End If
                End If
            End If
        Catch ex As Exception
        End Try


        ErrList = Nothing
        fsVBKeyWords = Nothing

        ' True only when the loop ran through every row without hitting a rule.
        Return blnValid
    End Function

    ''' <summary>
    ''' The Like pattern matches any text containing a character outside letters, digits and
    ''' underscore, and the result negates that match. For example, "Cust_ID2" returns True and
    ''' "Cust#ID" returns False. An empty string contains no such character and so returns True.
    ''' </summary>
    Public Function IsValidVBWord(ByVal stext As String) As Boolean
        Return Not stext Like "*[!a-zA-Z0-9_]*"
    End Function

    ''' <summary>
    ''' Tests only the first character with IsNumeric. For example, "9Lives" returns True and
    ''' "Lives9" returns False. Nothing or an empty string returns False.
    ''' </summary>
    Public Function IsFirstCharNumeric(ByVal stext As String) As Boolean
        If Not stext Is Nothing AndAlso stext.Length > 0 Then
            Return IsNumeric(stext.Chars(0))
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares the final character with a single ASCII space. Other whitespace such as a tab does
    ''' not count. Nothing or an empty string returns False.
    ''' </summary>
    Public Function IsLastCharSpace(ByVal stext As String) As Boolean
        If Not stext Is Nothing AndAlso stext.Length > 0 Then
            If CStr(stext.Chars(stext.Length - 1)) = " " Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Replaces m_FileStructure with a new CRFileStructure and adds one entry per table row. It
    ''' uses the same null defaults as Validation and also reads Tag. ShouldRead is not read from
    ''' the table; the Boolean local keeps its default False for every entry.
    ''' </summary>
    Private Sub BuildFileStructureFromDataTable()
        Dim Action As String
        Dim Actual As String
        Dim myRow As DataRow
        Dim key As Boolean
        Dim sAlias As String
        Dim sType As String
        Dim aColumnType As String
        Dim aSize As String
        Dim aDec As String
        Dim aShouldRead As Boolean
        Dim aShouldWrite As Boolean
        Dim aFixSingleQuote As Boolean
        Dim aKey As String
        Dim aComment As String
        Dim aTag As String

        ' Both branches end with a new empty structure, so no entry from an earlier read or from
        ' the setter survives the rebuild.
        If m_FileStructure Is Nothing Then
            m_FileStructure = New CRFs.CRStructure.CRFileStructure()
        Else
            m_FileStructure = Nothing
            m_FileStructure = New CRFs.CRStructure.CRFileStructure()
        End If

        For Each myRow In m_DataTable.Rows
            Try
                sAlias = CStr(myRow.Item("ALIAS"))
            Catch ex As Exception
                sAlias = ""
            End Try
            ' In STANDARD mode the aggregate cell is not read and every entry gets Action "None".
            If m_ShowAction = True Then
                Try
                    Action = CStr(myRow.Item("AGGREGATE"))
                Catch ex As Exception
                    Action = "None"
                End Try
            Else
                Action = "None"
            End If

            Try
                Actual = CStr(myRow.Item("ACTUAL"))
            Catch ex As Exception
                Actual = ""
            End Try
            ' Converts the drop-down text back to a Boolean: "Yes" becomes True, and anything
            ' else, including a null cell, becomes False.
            Try
                aKey = CStr(myRow.Item("KEY"))
                If aKey = "Yes" Then
                    key = True
                Else
                    key = False
                End If
            Catch ex As Exception
                key = False
            End Try

            Try
                aColumnType = CStr(myRow.Item("TYPE"))
            Catch ex As Exception
                aColumnType = "String"
            End Try
            Try
                aSize = CStr(myRow.Item("SIZE"))
            Catch ex As Exception
                aSize = "0"
            End Try
            Try
                aDec = CStr(myRow.Item("DEC"))
            Catch ex As Exception
                aDec = "0"
            End Try
            ' In STANDARD mode every entry is marked writable, whatever the table holds.
            If m_ShowAction Then
                Try
                    aShouldWrite = CBool(myRow.Item("SHOULDWRITE"))
                Catch ex As Exception
                    aShouldWrite = True
                End Try
            Else
                aShouldWrite = True
            End If
            Try
                aFixSingleQuote = CBool(myRow.Item("FIXSINGLEQUOTE"))
            Catch ex As Exception
                aFixSingleQuote = False
            End Try

            Try
                aComment = CStr(myRow.Item("Comment"))
            Catch ex As Exception
                aComment = "None"
            End Try

            ' Tag carries the "table.column" text set by a drag-and-drop. It defaults to "" when
            ' null.
            Try
                aTag = CStr(myRow.Item("Tag"))
            Catch ex As Exception
                aTag = ""
            End Try

            sType = aColumnType
            If (Not (m_FileStructure Is Nothing)) Then
                ' Size and decimals are stored as text in the row variables and converted with
                ' CInt here. A null cell has already become "0", so it is added as 0.
                m_FileStructure.Add(sAlias, Actual, key, sType, CInt(aSize), CInt(aDec), aComment, Action, aShouldRead, aShouldWrite, aTag, aFixSingleQuote)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Summary of SyncWithOriginalFileStructure.
    ''' When the file structure does not change, it's dispose is never called.
    ''' When we set the opject to nothing when reading from the gui, the dispose
    ''' of the original file object is called making the recordset closed.
    ''' This method preserves the original file structure object so we can still
    ''' access properties on the recordset
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SyncWithOriginalFileStructure()
        ' Copies Code from the original structure onto rebuilt entries whose aliases match without
        ' regard to case. For example, an original "CustId" with Code X gives X to a rebuilt
        ' "CUSTID". When several originals share an alias, the last one in the loop wins.
        If (m_OrigFileStructure Is Nothing) Then
            Return
        End If
        If (m_FileStructure Is Nothing) Then
            Return
        End If
        Dim fOrig As CRFs.CRStructure.FileStructure
        Dim Fnew As CRFs.CRStructure.FileStructure
        ' Every pair of original and rebuilt entries is compared. An exception ends the copying
        ' silently, and the copies already made are kept.
        Try
            For Each fOrig In m_OrigFileStructure
                For Each Fnew In m_FileStructure
                    If ((fOrig.AliasColumnName.ToUpper) = (Fnew.AliasColumnName.ToUpper)) Then
                        Fnew.Code = fOrig.Code
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs from the grid's InitializeLayout handler. It fixes the column indexes for the current
    ''' mode and creates the Actions, Key and Types value lists that the layout code attaches to
    ''' columns.
    ''' </summary>
    Private Sub InitInternals()

        Dim Key As CRFs.CRStructure.FileStructure
        Dim ValuesList As ArrayList
        Dim X As Integer

        Key = New CRFs.CRStructure.FileStructure()
        'set global column index integers with column indexes

        If m_ShowAction = True Then
            ' In AGGREGATE mode the aggregate column sits second, so actual, key and type shift
            ' one place to the right.
            m_AliasColumn = 0
            m_ActionColumn = 1
            m_ActualColumn = 2
            m_KeyColumn = 3
            m_TypeColumn = 4
        Else
            m_AliasColumn = 0
            ' In STANDARD mode there is no aggregate column, and the action index is simply set to
            ' 0.
            m_ActionColumn = 0
            m_ActualColumn = 1
            m_KeyColumn = 2
            m_TypeColumn = 3
        End If

        'add valuelists
        DataGrid1.DisplayLayout.ValueLists.Add("Actions")
        DataGrid1.DisplayLayout.ValueLists.Add("Key")
        DataGrid1.DisplayLayout.ValueLists.Add("Types")

        'initialize some behavior properties of the grid
        DataGrid1.DisplayLayout.ScrollStyle = ScrollStyle.Immediate

        ' A throwaway FileStructure supplies the type and action choices. Both lists are cleared
        ' before filling so that only the supplied entries appear.
        ValuesList = Key.GetDataTypesList()
        With DataGrid1.DisplayLayout.ValueLists("Types").ValueListItems
            .Clear()
            For X = 0 To (ValuesList.Count - 1)
                .Add(ValuesList(X))
            Next
        End With
        ValuesList.Clear()
        ValuesList = Nothing

        ValuesList = Key.GetActionsList()
        With DataGrid1.DisplayLayout.ValueLists("Actions").ValueListItems
            .Clear()
            For X = 0 To (ValuesList.Count - 1)
                .Add(ValuesList(X))
            Next
        End With

        Key = Nothing
        ValuesList = Nothing

        'fill some defaults in the KEY list
        With DataGrid1.DisplayLayout.ValueLists("Key").ValueListItems
            ' "Yes" is the exact text that Validation and BuildFileStructureFromDataTable treat as
            ' a key, and "No" is what a new row starts with.
            .Clear()
            .Add("No")
            .Add("Yes")
        End With
    End Sub

    ''' <summary>
    ''' Must run after GridHelper exists. It builds the DataSet from m_FileStructure, keeps
    ''' references to the DataSet and its table, and binds the grid. Binding is what raises
    ''' InitializeLayout, where the column setup runs.
    ''' </summary>
    Private Sub SetUpFileStructureDataGrid()
        GridHelper.MakeDataSet(m_FileStructure)
        m_DataSet = GridHelper.DataSet
        m_DataTable = GridHelper.DataTable

        ' An empty structure still gets one blank row so the user has a row to type into.
        If (m_DataTable.Rows.Count = 0) Then
            AddNewRow()
        End If

        DataGrid1.SetDataBinding(m_DataSet, "dtFileStructure")
    End Sub

    ''' <summary>
    ''' Adds the blank placeholder row used for typing new entries. It does nothing when the grid is
    ''' not editable.
    ''' </summary>
    Public Sub AddNewRow()
        Dim myRow As DataRow

        If Not m_Editable Then Return

        myRow = m_DataTable.NewRow()
        myRow.Item("ALIAS") = ""
        ' AGGREGATE and SHOULDWRITE are set only in AGGREGATE mode, matching the layout code,
        ' which touches those columns only then.
        If m_ShowAction Then
            'Action
            myRow.Item("AGGREGATE") = ""
        End If
        'Actual
        myRow.Item("ACTUAL") = Nothing
        'key
        myRow.Item("KEY") = "No"
        'Type
        myRow.Item("TYPE") = Nothing
        'Size
        myRow.Item("SIZE") = 0
        'Dec 
        myRow.Item("DEC") = 0
        If m_ShowAction Then
            'Should Write = True
            myRow.Item("SHOULDWRITE") = True
        End If
        'Comment
        myRow.Item("COMMENT") = Nothing
        'Tag
        myRow.Item("TAG") = ""
        'Fix Single Quote
        myRow.Item("FIXSINGLEQUOTE") = False


        m_DataTable.Rows.Add(myRow)

        DataGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Adds a row from text values, as supplied by drag-and-drop. sKey goes through CBool, so
    ''' "True" gives "Yes". Size and decimals go through CInt. ShouldWrite and FixSingleQuote are
    ''' True only for the exact text "True". sShouldRead is not stored. sComment must not be
    ''' Nothing, because its Trim is called.
    ''' </summary>
    Public Sub AddNewRow(ByVal sAlias As String, ByVal sActual As String, ByVal sAction As String, ByVal sKey As String, _
    ByVal sType As String, ByVal sSize As String, ByVal sDec As String, ByVal sShouldRead As String, ByVal sShouldWrite As String, _
    ByVal sComment As String, ByVal sTag As String, ByVal sFixSingleQuote As String)
        Dim myRow As DataRow

        If Not m_Editable Then Return

        myRow = m_DataTable.NewRow()
        'sAlias
        myRow.Item("ALIAS") = sAlias
        If m_ShowAction Then
            'sAction
            myRow.Item("AGGREGATE") = sAction
        End If

        'sActual
        myRow.Item("ACTUAL") = sActual
        'sKey
        If CBool(sKey) = True Then
            myRow.Item("KEY") = "Yes"
        Else
            myRow.Item("KEY") = "No"
        End If
        'sType
        myRow.Item("TYPE") = sType
        'sSize
        myRow.Item("SIZE") = CInt(sSize)
        'sDec
        myRow.Item("DEC") = CInt(sDec)

        If m_ShowAction Then
            'sShouldWrite
            If sShouldWrite = "True" Then
                myRow.Item("SHOULDWRITE") = True
            Else
                myRow.Item("SHOULDWRITE") = False
            End If
        End If
        If sFixSingleQuote = "True" Then
            myRow.Item("FIXSINGLEQUOTE") = True
        Else
            myRow.Item("FIXSINGLEQUOTE") = False
        End If

        'sComment
        If sComment.Trim = "" Then
            myRow.Item("COMMENT") = Nothing
        Else
            myRow.Item("COMMENT") = sComment
        End If
        'sTag
        If Not sTag Is Nothing Then
            myRow.Item("TAG") = sTag
        Else
            myRow.Item("TAG") = ""
        End If

        m_DataTable.Rows.Add(myRow)

        DataGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Leaves edit mode, activates the first row and enters edit mode again, so the user can type
    ''' straight away. Grid errors, for example on an empty grid, are swallowed.
    ''' </summary>
    Public Sub GotoFirstRow()
        Try
            'End edit mode of the current row
            DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)

            'Make the first row active
            DataGrid1.PerformAction(UltraGridAction.ActivateFirstRow, False, False)

            'Start Edit mode.
            DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as GotoFirstRow, but it ends on the last row, which is usually the blank
    ''' placeholder.
    ''' </summary>
    Public Sub GotoLastRow()
        Try
            'End edit mode of the current row
            DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)

            'Make the last row active
            DataGrid1.PerformAction(UltraGridAction.ActivateLastRow, False, False)

            'Start Edit mode.
            DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' InitInternals must run first, because the columns below are attached to value lists that it
    ''' creates.
    ''' </summary>
    Private Sub DataGrid1_InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs) Handles DataGrid1.InitializeLayout
        'initialize all global variables
        InitInternals()

        ' Three header lines leave room for the two-line FIXSINGLEQUOTE caption built with vbCrLf.
        e.Layout.Bands(0).ColHeaderLines = 3

        'Col ALIAS
        e.Layout.Bands(0).Columns("ALIAS").Header.Caption = "Alias Column"

        ' Each header gets the same light-to-darker gray horizontal-bump gradient. Cell text is
        ' trimmed with an ellipsis and centered vertically.
        e.Layout.Bands(0).Columns("ALIAS").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("ALIAS").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("ALIAS").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("ALIAS").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("ALIAS").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("ALIAS").Width = 160

        'Col ACTION
        If m_ShowAction = True Then
            ' AGGREGATE is styled only in AGGREGATE mode. DropDownList limits the cell to entries
            ' of the Actions value list.
            e.Layout.Bands(0).Columns("AGGREGATE").Style = ColumnStyle.DropDownList
            e.Layout.Bands(0).Columns("AGGREGATE").Header.Caption = "Aggregate"

            e.Layout.Bands(0).Columns("AGGREGATE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("AGGREGATE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("AGGREGATE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
            e.Layout.Bands(0).Columns("AGGREGATE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("AGGREGATE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

            e.Layout.Bands(0).Columns("AGGREGATE").ValueList = DataGrid1.DisplayLayout.ValueLists("Actions")

            e.Layout.Bands(0).Columns("AGGREGATE").Width = 70
        End If

        'Col ACTUAL
        e.Layout.Bands(0).Columns("ACTUAL").Header.Caption = "Actual Column"

        e.Layout.Bands(0).Columns("ACTUAL").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("ACTUAL").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("ACTUAL").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("ACTUAL").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("ACTUAL").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("ACTUAL").Width = 160

        'Col KEY
        e.Layout.Bands(0).Columns("KEY").Style = ColumnStyle.DropDownList
        ' DropDownList with the Key list restricts this cell to "No" or "Yes", the two texts the
        ' read-back code understands.
        e.Layout.Bands(0).Columns("KEY").Header.Caption = "Key"

        e.Layout.Bands(0).Columns("KEY").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("KEY").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("KEY").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("KEY").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("KEY").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("KEY").ValueList = DataGrid1.DisplayLayout.ValueLists("Key")
        e.Layout.Bands(0).Columns("KEY").Width = 50

        'Col TYPE
        e.Layout.Bands(0).Columns("TYPE").Style = ColumnStyle.DropDownList
        ' The Types value list comes from GetDataTypesList, so a type can only be one of those
        ' entries.
        e.Layout.Bands(0).Columns("TYPE").Header.Caption = "Type"

        e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("TYPE").ValueList = DataGrid1.DisplayLayout.ValueLists("Types")
        e.Layout.Bands(0).Columns("TYPE").Width = 75

        'Col SIZE
        e.Layout.Bands(0).Columns("SIZE").Header.Caption = "Size"

        e.Layout.Bands(0).Columns("SIZE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("SIZE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("SIZE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("SIZE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("SIZE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("SIZE").Width = 40

        'Col DEC
        e.Layout.Bands(0).Columns("DEC").Header.Caption = "Dec"

        e.Layout.Bands(0).Columns("DEC").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("DEC").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("DEC").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("DEC").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("DEC").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("DEC").Width = 40

        'Col SHOULDWRITE
        If m_ShowAction Then
            ' Write is shown as a check box and appears only in AGGREGATE mode, the same condition
            ' under which the read-back code uses SHOULDWRITE.
            e.Layout.Bands(0).Columns("SHOULDWRITE").Style = ColumnStyle.CheckBox
            e.Layout.Bands(0).Columns("SHOULDWRITE").Header.Caption = "Write"

            e.Layout.Bands(0).Columns("SHOULDWRITE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("SHOULDWRITE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("SHOULDWRITE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
            e.Layout.Bands(0).Columns("SHOULDWRITE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

            e.Layout.Bands(0).Columns("SHOULDWRITE").Width = 50
        End If

        'Col FIXSINGLEQUOTE
        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").Style = ColumnStyle.CheckBox
        ' The caption is split over two lines with vbCrLf, which the three header lines set above
        ' make room for.
        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").Header.Caption = "Refactor " & vbCrLf & "Single Quote(s)"

        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("FIXSINGLEQUOTE").Width = 90

        'Col COMMENT
        e.Layout.Bands(0).Columns("COMMENT").Header.Caption = "Comments"

        e.Layout.Bands(0).Columns("COMMENT").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("COMMENT").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("COMMENT").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("COMMENT").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("COMMENT").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        ' Comments get the widest column, 300, because they are free text used for documentation.
        e.Layout.Bands(0).Columns("COMMENT").Width = 300

        'Col TAG
        'the tag column is hidden
        e.Layout.Bands(0).Columns("TAG").Hidden = True
        ' The TAG column is styled like the others, but the user does not see it. It still holds
        ' the "table.column" text from drag-and-drop.
        e.Layout.Bands(0).Columns("TAG").Header.Caption = "Tag"

        e.Layout.Bands(0).Columns("TAG").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("TAG").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("TAG").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        e.Layout.Bands(0).Columns("TAG").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("TAG").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("TAG").Width = 150

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' Key codes below 32 are control keys such as Backspace, Tab and Enter, which do not start
        ' a new row. Arrow keys have codes above 32, so they reach the check below.
        If e.KeyValue < 32 Then Return

        'Try to detect appension to last row manually and add a new row
        Try
            ' When the user types in the last row and its first cell, which is the alias in both
            ' modes, is not blank, a new blank row is added below. For example, typing "C" into
            ' the alias of the last row appends a placeholder, and Validation removes it later if
            ' it stays empty.
            If Not DataGrid1.ActiveCell Is Nothing Then
                If DataGrid1.ActiveRow.Cells(0).Text <> "" Then
                    If DataGrid1.ActiveCell.Row.HasNextSibling() = False Then
                        AddNewRow()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves between cells with the keyboard. Up and Down always move. Home, End, Left and Right
    ''' move only when the whole cell text is selected, for example when SelLength 4 equals Length 4
    ''' for "Name", or in an empty cell where both are 0. Otherwise they move the caret inside the
    ''' text.
    ''' </summary>
    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Home
                    If DataGrid1.ActiveCell.SelLength = DataGrid1.ActiveCell.Text.Length Then
                        'Exit edit mode if in it on the row/column
                        DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        'move to the previous cell
                        DataGrid1.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        ' Handled stops the grid's own processing of the key, so the move is not
                        ' done twice. Edit mode is then re-entered on the new cell.
                        e.Handled = True
                        DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Keys.End
                    If DataGrid1.ActiveCell.SelLength = DataGrid1.ActiveCell.Text.Length Then
                        'Exit edit mode if in it on the row/column
                        DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        'move to the next cell
                        DataGrid1.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
                ' Up and Down leave the current edit and move one row in the same column, whatever
                ' text is selected.
                Case Keys.Up
                    'Exit edit mode if in it on the row/column
                    DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    'move to the cell above
                    DataGrid1.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
                Case Keys.Down
                    'Exit edit mode if in it on the row/column
                    DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    'move to the cell below
                    DataGrid1.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
                ' Left and Right commit the row as they move, so the edited values reach the bound
                ' DataTable.
                Case Keys.Right
                    If DataGrid1.ActiveCell.SelLength = DataGrid1.ActiveCell.Text.Length Then
                        'Exit edit mode if in it on the row/column
                        DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        'commit the row and move to the cell on the right
                        DataGrid1.PerformAction(UltraGridAction.CommitRowAndActivateCellRight, False, False)
                        e.Handled = True
                        DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Keys.Left
                    If DataGrid1.ActiveCell.SelLength = DataGrid1.ActiveCell.Text.Length Then
                        'Exit edit mode if in it on the row/column
                        DataGrid1.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        'commit the row and move to the cell on the left
                        DataGrid1.PerformAction(UltraGridAction.CommitRowAndActivateCellLeft, False, False)
                        e.Handled = True
                        DataGrid1.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataGrid1_AfterCellUpdate(ByVal sender As Object, ByVal e As CellEventArgs) Handles DataGrid1.AfterCellUpdate
        'if we don't do this, when enter is pressed in a column other than the ACTUAL column,
        'after the row is committed, the change spills over into the ACTUAL even if the ACTUAL
        'cell was left blank.  This is why I do a check for the row cell prior to updating the
        'column

        Try
            ' The active row is needed to read the actual cell. Without one, nothing is copied.
            If DataGrid1.ActiveRow Is Nothing Then
                Return
            End If
            ' Only an alias edit copies the alias into a blank actual cell, using the
            ' mode-dependent indexes from InitInternals. For example, typing alias "CustName" with
            ' actual empty sets actual to "CustName", while an actual of "cust_nm" is left alone.
            If e.Cell.Column.Index = m_AliasColumn Then
                If DataGrid1.ActiveRow.Cells(m_ActualColumn).Text = "" Or IsDBNull(DataGrid1.ActiveRow.Cells(m_ActualColumn).Text) Then
                    DataGrid1.ActiveRow.Cells(m_ActualColumn).Value = DataGrid1.ActiveRow.Cells(m_AliasColumn).Value
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows a tooltip describing the column whose header is under the mouse. GetContext returns
    ''' Nothing over cells and other non-header parts, and then nothing is shown.
    ''' </summary>
    Private Sub DataGrid1_MouseEnterElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles DataGrid1.MouseEnterElement
        Dim col As Infragistics.Win.UltraWinGrid.ColumnHeader
        Try
            'Set the Col Header's ToolTips
            col = CType(e.Element.GetContext(GetType(Infragistics.Win.UltraWinGrid.ColumnHeader)), Infragistics.Win.UltraWinGrid.ColumnHeader)
            If col Is Nothing Then Return

            ' The tooltip text is picked by the column key, which matches the DataTable column
            ' names used elsewhere.
            Select Case col.Column.Key
                Case "ALIAS"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Alias Column Name")
                Case "AGGREGATE"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Aggregate SQL Functions")
                Case "ACTUAL"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Actual Column name that will be used in the SQL Statement")
                Case "KEY"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Key column used for WHERE statement in SQL Statements")
                Case "TYPE"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Column type")
                Case "SIZE"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Column size")
                Case "DEC"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Number of decimal places")
                Case "SHOULDREAD"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Should Read in SQL Statements")
                Case "SHOULDWRITE"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Column will be written to in output INSERT/UPDATE SQL statements")
                Case "FIXSINGLEQUOTE"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Output data could have single quotes embedded - automatically refactor SQL to account for this")
                Case "COMMENT"
                    cToolTip.Active = True
                    cToolTip.SetToolTip(CType(sender, Control), "Column comments for documentation only")

            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataGrid1_MouseLeaveElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles DataGrid1.MouseLeaveElement
        Try
            ' Turning the tooltip off on leave keeps a header's text from showing over the cells.
            cToolTip.Active = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the reserved words as upper-case Hashtable keys. The value 1 is never read; only key
    ''' presence matters. Hashtable.Add throws on a duplicate key, so a word added twice would make
    ''' Validation throw.
    ''' </summary>
    Private Function BuildVBKeywordArray() As Hashtable
        Dim hashTable As Hashtable = New Hashtable()

        'Statements
        hashTable.Add("NEW", 1) 'keyword
        hashTable.Add("DIM", 1) 'keyword
        hashTable.Add("AS", 1) 'keyword
        hashTable.Add("REDIM", 1) 'keyword
        hashTable.Add("PRESERVE", 1) 'keyword
        hashTable.Add("IF", 1) 'keyword
        hashTable.Add("THEN", 1) 'keyword
        hashTable.Add("ELSE", 1) 'keyword
        hashTable.Add("ELSEIF", 1) 'keyword
        hashTable.Add("END", 1) 'keyword
        hashTable.Add("ENDIF", 1) 'keyword
        hashTable.Add("DO", 1) 'keyword
        hashTable.Add("WHILE", 1) 'keyword
        hashTable.Add("UNTIL", 1) 'keyword
        hashTable.Add("LOOP", 1) 'keyword
        hashTable.Add("FOR", 1) 'keyword
        hashTable.Add("NEXT", 1) 'keyword
        hashTable.Add("EACH", 1) 'keyword
        hashTable.Add("TO", 1) 'keyword
        hashTable.Add("ERASE", 1) 'keyword
        hashTable.Add("GOTO", 1) 'keyword
        hashTable.Add("EXIT", 1) 'keyword
        hashTable.Add("STOP", 1) 'keyword
        hashTable.Add("WITH", 1) 'keyword
        hashTable.Add("SELECT", 1) 'keyword
        hashTable.Add("CASE", 1) 'keyword
        hashTable.Add("CALL", 1) 'keyword
        hashTable.Add("ON", 1) 'keyword
        hashTable.Add("ERROR", 1) 'keyword
        hashTable.Add("RESUME", 1) 'keyword
        hashTable.Add("TRY", 1) 'keyword
        hashTable.Add("CATCH", 1) 'keyword
        hashTable.Add("FINALLY", 1) 'keyword
        hashTable.Add("NOTHING", 1) 'keyword

        'Atomic types
        hashTable.Add("BOOLEAN", 1) 'keyword
        ' Type names are reserved too, so an alias such as "Date" or "String" is rejected.
        hashTable.Add("BYTE", 1) 'keyword
        hashTable.Add("CHAR", 1) 'keyword
        hashTable.Add("DATE", 1) 'keyword
        hashTable.Add("DECIMAL", 1) 'keyword
        hashTable.Add("DOUBLE", 1) 'keyword
        hashTable.Add("INTEGER", 1) 'keyword
        hashTable.Add("LONG", 1) 'keyword
        hashTable.Add("OBJECT", 1) 'keyword
        hashTable.Add("SHORT", 1) 'keyword
        hashTable.Add("SINGLE", 1) 'keyword
        hashTable.Add("STRING", 1) 'keyword

        'Operators
        hashTable.Add("NOT", 1) 'keyword
        ' Operator words are included because a keyword alias such as "And" or "Mod" is rejected
        ' by Validation.
        hashTable.Add("AND", 1) 'keyword
        hashTable.Add("OR", 1) 'keyword
        hashTable.Add("XOR", 1) 'keyword
        hashTable.Add("ANDALSO", 1) 'keyword
        hashTable.Add("ORELSE", 1) 'keyword
        hashTable.Add("MOD", 1) 'keyword
        hashTable.Add("LIKE", 1) 'keyword
        hashTable.Add("IS", 1) 'keyword

        'Constants
        hashTable.Add("RETURN", 1) 'keyword
        ' True, False and Me are listed alongside Return, and any alias matching one of them is
        ' rejected.
        hashTable.Add("TRUE", 1) 'keyword
        hashTable.Add("FALSE", 1) 'keyword
        hashTable.Add("ME", 1) 'keyword

        'Declarations
        hashTable.Add("SUB", 1) 'keyword
        ' Declaration and access words are listed, so an alias of "Property" or "Event" is
        ' rejected.
        hashTable.Add("FUNCTION", 1) 'keyword
        hashTable.Add("DECLARE", 1) 'keyword
        hashTable.Add("GET", 1) 'keyword
        hashTable.Add("SET", 1) 'keyword
        hashTable.Add("PROPERTY", 1) 'keyword
        hashTable.Add("PRIVATE", 1) 'keyword
        hashTable.Add("PROTECTED", 1) 'keyword
        hashTable.Add("PUBLIC", 1) 'keyword
        hashTable.Add("SHARED", 1) 'keyword
        hashTable.Add("SHADOWS", 1) 'keyword
        hashTable.Add("STATIC", 1) 'keyword
        hashTable.Add("CLASS", 1) 'keyword
        hashTable.Add("DELEGATE", 1) 'keyword
        hashTable.Add("ENUM", 1) 'keyword
        hashTable.Add("MODULE", 1) 'keyword
        hashTable.Add("NAMESPACE", 1) 'keyword
        hashTable.Add("STRUCTURE", 1) 'keyword
        hashTable.Add("ADDHANDLER", 1) 'keyword
        hashTable.Add("REMOVEHANDLER", 1) 'keyword
        hashTable.Add("EVENT", 1) 'keyword
        hashTable.Add("RAISEEVENT", 1) 'keyword

        'Inheritance
        hashTable.Add("INHERITS", 1) 'keyword
        ' The inheritance group also holds the Option statement words Option, Explicit, Strict and
        ' Compare.
        hashTable.Add("MUSTINHERIT", 1) 'keyword
        hashTable.Add("MUSTOVERRIDE", 1) 'keyword
        hashTable.Add("MYBASE", 1) 'keyword
        hashTable.Add("MYCLASS", 1) 'keyword
        hashTable.Add("NOTINHERITABLE", 1) 'keyword
        hashTable.Add("NOTOVERRIDABLE", 1) 'keyword
        hashTable.Add("OVERLOADS", 1) 'keyword
        hashTable.Add("OVERRIDABLE", 1) 'keyword
        hashTable.Add("OVERRIDES", 1) 'keyword
        hashTable.Add("OPTION", 1) 'keyword
        hashTable.Add("EXPLICIT", 1) 'keyword
        hashTable.Add("STRICT", 1) 'keyword
        hashTable.Add("COMPARE", 1) 'keyword

        'Conversions
        hashTable.Add("CBOOL", 1) 'keyword
        ' Conversion function names are listed, so an alias such as "CStr" or "CInt" is rejected.
        hashTable.Add("CBYTE", 1) 'keyword
        hashTable.Add("CCHAR", 1) 'keyword
        hashTable.Add("CDATE", 1) 'keyword
        hashTable.Add("CDBL", 1) 'keyword
        hashTable.Add("CDEC", 1) 'keyword
        hashTable.Add("CINT", 1) 'keyword
        hashTable.Add("CLNG", 1) 'keyword
        hashTable.Add("COBJ", 1) 'keyword
        hashTable.Add("CSHORT", 1) 'keyword
        hashTable.Add("CSNG", 1) 'keyword
        hashTable.Add("CSTR", 1) 'keyword
        hashTable.Add("CTYPE", 1) 'keyword
        hashTable.Add("IMPLEMENTS", 1) 'keyword
        ' The root namespace names System and Microsoft are reserved as aliases too.
        hashTable.Add("SYSTEM", 1) 'keyword
        hashTable.Add("MICROSOFT", 1) 'keyword

        'SQL Keywords
        hashTable.Add("DELETE", 1) 'keyword
        ' SQL statement words, functions and type names follow. Common column names such as
        ' "User", "Month" or "Year" are therefore rejected as aliases and flagged when used as
        ' actual names.
        hashTable.Add("UPDATE", 1) 'keyword
        hashTable.Add("INSERT", 1) 'keyword
        hashTable.Add("FROM", 1) 'keyword
        hashTable.Add("INTO", 1) 'keyword
        hashTable.Add("NULL", 1) 'keyword
        hashTable.Add("VALUES", 1) 'keyword
        hashTable.Add("ALL", 1) 'keyword
        hashTable.Add("DISTINCT", 1) 'keyword
        hashTable.Add("WHERE", 1) 'keyword
        hashTable.Add("HAVING", 1) 'keyword
        hashTable.Add("IN", 1) 'keyword
        hashTable.Add("BETWEEN", 1) 'keyword
        hashTable.Add("COUNT", 1) 'keyword
        hashTable.Add("MIN", 1) 'keyword
        hashTable.Add("MAX", 1) 'keyword
        hashTable.Add("AVG", 1) 'keyword
        hashTable.Add("GROUP", 1) 'keyword
        hashTable.Add("ORDER", 1) 'keyword
        hashTable.Add("BY", 1) 'keyword
        hashTable.Add("USER", 1) 'keyword
        hashTable.Add("ASC", 1) 'keyword
        hashTable.Add("DESC", 1) 'keyword
        hashTable.Add("INNER", 1) 'keyword
        hashTable.Add("OUTER", 1) 'keyword
        hashTable.Add("JOIN", 1) 'keyword
        hashTable.Add("LEFT", 1) 'keyword
        hashTable.Add("RIGHT", 1) 'keyword
        hashTable.Add("TIMESTAMP", 1) 'keyword
        hashTable.Add("VARCHAR", 1) 'keyword
        hashTable.Add("VARCHAR2", 1) 'keyword
        hashTable.Add("DATETIME", 1) 'keyword
        hashTable.Add("CHAR_LENGTH", 1) 'keyword
        hashTable.Add("CONCAT", 1) 'keyword
        hashTable.Add("DIFFERENCE", 1) 'keyword
        hashTable.Add("LCASE", 1) 'keyword
        hashTable.Add("LEN", 1) 'keyword
        hashTable.Add("LENGTH", 1) 'keyword
        hashTable.Add("LOCATE", 1) 'keyword
        hashTable.Add("LTRIM", 1) 'keyword
        hashTable.Add("RTRIM", 1) 'keyword
        hashTable.Add("TRIM", 1) 'keyword
        hashTable.Add("REPLACE", 1) 'keyword
        hashTable.Add("SUBSTRING", 1) 'keyword
        hashTable.Add("ABS", 1) 'keyword
        hashTable.Add("ACOS", 1) 'keyword
        hashTable.Add("ASIN", 1) 'keyword
        hashTable.Add("ATAN", 1) 'keyword
        hashTable.Add("CEILING", 1) 'keyword
        hashTable.Add("COS", 1) 'keyword
        hashTable.Add("FLOOR", 1) 'keyword
        hashTable.Add("ROUND", 1) 'keyword
        hashTable.Add("SIGN", 1) 'keyword
        hashTable.Add("SQRT", 1) 'keyword
        hashTable.Add("TRUNCATE", 1) 'keyword
        hashTable.Add("CURRENT_DATE", 1) 'keyword
        hashTable.Add("CURRENT_TIME", 1) 'keyword
        hashTable.Add("CURDATE", 1) 'keyword
        hashTable.Add("CURTIME", 1) 'keyword
        hashTable.Add("HOUR", 1) 'keyword
        hashTable.Add("MINUTE", 1) 'keyword
        hashTable.Add("MONTH", 1) 'keyword
        hashTable.Add("DAY", 1) 'keyword
        hashTable.Add("YEAR", 1) 'keyword
        hashTable.Add("QUARTER", 1) 'keyword
        hashTable.Add("DAYOFYEAR", 1) 'keyword

        'Column Definition Identifiers
        hashTable.Add("CATALOG", 1) 'keyword
        ' The last group includes Size and Key, so an alias of "Size" or "Key" is rejected as
        ' well.
        hashTable.Add("GRANT", 1) 'keyword
        hashTable.Add("SIZE", 1) 'keyword
        hashTable.Add("TABLE", 1) 'keyword
        hashTable.Add("VIEW", 1) 'keyword
        hashTable.Add("KEY", 1) 'keyword
        hashTable.Add("INDEX", 1) 'keyword
        hashTable.Add("PRIMARY", 1) 'keyword
        hashTable.Add("UNION", 1) 'keyword
        hashTable.Add("MERGE", 1) 'keyword

        Return hashTable
    End Function

    ''' <summary>
    ''' Accepts a drag only when it carries comma-separated-value data, with conversion allowed. For
    ''' other data the effect stays None and the drop is refused.
    ''' </summary>
    Private Sub FsGrid_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGrid1.DragEnter
        Dim dragData As DataObject = CType(e.Data, DataObject)

        If dragData.GetDataPresent(DataFormats.CommaSeparatedValue, True) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Turns one dropped CSV record into a grid row through the string overload of AddNewRow. Any
    ''' exception, for example empty data, is caught and no row is added.
    ''' </summary>
    Private Sub FsGrid_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGrid1.DragDrop
        Dim dragData As DataObject, iTmp As Integer = 0, s2Array() As String
        Dim sAlias As String, sActual As String, sAction As String, sDataType As String, sSize As String, sDec As String, sTag As String
        Dim sReadable As String, sWritable As String, sComments As String, sKey As String, sFixSingleQuote As String
        Try
            dragData = CType(e.Data, DataObject)
            If dragData.GetDataPresent(DataFormats.CommaSeparatedValue, True) Then

                'Retrieve the memory stream of data from the drop object
                'The data is comma sep and can end in an extraneous null char
                'the split function can't handle this, so strip it off if necessary
                Dim memStream As MemoryStream, sr As StreamReader
                Dim sData As String
                memStream = CType(dragData.GetData(DataFormats.CommaSeparatedValue _
                , True), MemoryStream)
                sr = New StreamReader(memStream)
                sData = sr.ReadToEnd()
                ' Only one trailing null character is removed. Empty data makes this index -1 and
                ' throws, which the Try catches.
                If sData.Chars(sData.Length - 1) = ControlChars.NullChar Then
                    sData = sData.Substring(0, sData.Length - 1)
                End If
                ' Split the comma delimited string into an array 
                s2Array = sData.Split(CChar(","))

                If s2Array.GetUpperBound(0) >= 0 Then

                    ' Only a 12-field record fills the variables. Field 0 is used for both alias
                    ' and actual, field 1 is skipped, and fields 2 to 11 give key, type, size,
                    ' decimals, read, write, action, comments, table name and the single-quote
                    ' flag. With any other field count they all stay Nothing and fall to the
                    ' defaults below.
                    If s2Array.GetUpperBound(0) = 11 Then
                        sAlias = CStr(s2Array(0))
                        sActual = sAlias
                        sKey = CStr(s2Array(2))
                        sDataType = CStr(s2Array(3))
                        sSize = CStr(s2Array(4))
                        sDec = CStr(s2Array(5))
                        sReadable = CStr(s2Array(6))
                        sWritable = CStr(s2Array(7))
                        sAction = CStr(s2Array(8))
                        sComments = CStr(s2Array(9))
                        ' Commas inside a comment arrive as the marker text, because a real comma
                        ' would split the field. For example, "Cust<CRP>COMMA</CRP> id" becomes
                        ' "Cust, id".
                        sComments = sComments.Replace("<CRP>COMMA</CRP>", ",")
                        sTag = CStr(s2Array(10))
                        ' "tablename.columnname"
                        sTag = sTag.Trim & "." & sAlias
                        sFixSingleQuote = CStr(s2Array(11))
                    End If


                    ' Nothing values are replaced with text that the AddNewRow overload can
                    ' convert. Key, read, write and the quote flag become "False", size and
                    ' decimals become "0", and the remaining fields become "".
                    If sAlias Is Nothing Then
                        sAlias = ""
                    End If
                    If sActual Is Nothing Then
                        sActual = ""
                    End If
                    If sKey Is Nothing Then
                        sKey = "False"
                    End If
                    If sDataType Is Nothing Then
                        sDataType = ""
                    End If
                    If sTag Is Nothing Then
                        sTag = ""
                    End If

                    ' A blank size or decimal count becomes "0", so CInt in AddNewRow gets a
                    ' number. A size of 0 is later rejected by Validation.
                    If sSize Is Nothing Then
                        sSize = "0"
                    ElseIf sSize.Trim = "" Then
                        sSize = "0"
                    End If

                    If sDec Is Nothing Then
                        sDec = "0"
                    ElseIf sDec.Trim = "" Then
                        sDec = "0"
                    End If

                    If sWritable Is Nothing Then
                        sWritable = "False"
                    End If
                    If sReadable Is Nothing Then
                        sReadable = "False"
                    End If
                    If sAction Is Nothing Then
                        sAction = ""
                    End If
                    If sComments Is Nothing Then
                        sComments = ""
                    End If
                    If sFixSingleQuote Is Nothing Then
                        sFixSingleQuote = "False"
                    End If
                    ' A blank quote flag becomes "", which AddNewRow treats as anything other than
                    ' "True", so the flag is stored as False.
                    If sFixSingleQuote.Trim = "" Then
                        sFixSingleQuote = ""
                    End If

                    AddNewRow(sAlias, sActual, sAction, sKey, sDataType, sSize, sDec, sReadable, sWritable, sComments, sTag, sFixSingleQuote)

                End If

            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deleting every row would leave nothing to type into, so one blank row is put back. AddNewRow
    ''' skips this when the grid is not editable.
    ''' </summary>
    Private Sub DataGrid1_AfterRowsDeleted(ByVal sender As Object, ByVal e As EventArgs) Handles DataGrid1.AfterRowsDeleted
        Try
            If m_DataTable.Rows.Count = 0 Then
                AddNewRow()
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
