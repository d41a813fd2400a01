' Shows a dialog for editing one SQL statement in a syntax-highlighting editor. It runs in one of
' two modes: a DML statement run with a data object, or, when ForCreateTable is set before the
' form loads, a CREATE TABLE statement generated from a file structure and a chosen database type.
' The caller constructs the form with the initial SQL, optionally passing a job world, connection
' and wait time, then sets properties and shows it. After it closes, the caller reads Status, SQL
' and DropTable. Toolbar buttons and context menu items all funnel into ExecuteAppAction, which
' maps an AppAction value to editor view or document operations. The parameter features need a
' connection and a saved job; they fetch parameters from the server through a send-and-wait
' dialog, or insert a chosen parameter name wrapped in CRP tags.
Imports CRFs
Imports ActiproSoftware.SyntaxEditor
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports System.Math
Public Class DMLSql
    ''' <summary>
    ''' Shared, so every instance of this dialog reuses one hidden form as the owner window for
    ''' help. It is rebuilt only when it is Nothing or has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As System.Windows.Forms.Form

    ''' <summary>
    ''' Each toolbar button's Tag must hold the exact name of one of these members, because
    ''' toolbar_ButtonClick turns the Tag text back into a value with Enum.Parse. Renaming a member
    ''' therefore detaches its button.
    ''' </summary>
    Private Enum AppAction
        FileNew
        FileOpen
        FileSave
        FileSaveAsHtml
        FileSaveAsRtf
        FilePrint
        FilePageSetup
        FilePrintPreview
        EditCut
        EditCutAndAppend
        EditCopy
        EditCopyAndAppend
        EditPaste
        EditDelete
        EditUndo
        EditRedo
        EditIndent
        EditOutdent
        EditConvertTabsToSpaces
        EditConvertSpacesToTabs
        EditTabifySelectedLines
        EditUntabifySelectedLines
        EditCommentSelection
        EditUncommentSelection
        EditMakeLowercase
        EditMakeUppercase
        EditToggleCase
        EditCapitalize
        EditDeleteHorizontalWhitespace
        EditTrimTrailingWhitespace
        EditDeleteLine
        EditDuplicateLine
        EditDeleteBlankLines
        EditTransposeLines
        EditTransposeWords
        EditTransposeCharacters
        EditToggleBookmark
        EditEnableBookmark
        EditNextBookmark
        EditPreviousBookmark
        EditClearBookmarks
        EditInsertFile
        EditListMembers
        EditParameterInfo
        EditQuickInfo
        EditCompleteWord
        OutliningHideSelection
        OutliningToggleOutliningExpansion
        OutliningToggleAllOutlining
        OutliningStopOutlining
        OutliningStopHidingCurrent
        OutliningStartAutomaticOutlining
        SearchFindReplace
        ToolsHighlightingStyleEditor
        ToolsMacrosCancel
        ToolsMacrosPause
        ToolsMacrosRecord
        ToolsMacrosRun
        ToolsTextStatistics
        ToolsSpellCheck
        WindowNoSplits
        WindowSplitFourWay
        WindowSplitHorizontally
        WindowSplitVertically
    End Enum
    ''' <summary>
    ''' Used when a server connection is available. A Nothing inSQL becomes an empty string, so
    ''' later code can call string methods on m_SQL without null checks. Create-table mode starts
    ''' off; callers switch it on through ForCreateTable before showing the form.
    ''' </summary>
    Public Sub New(ByVal inSQL As String, ByVal jobWorld As LanraTor.LanraTor.CRJobWorld, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal waittime As Integer)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If Not inSQL Is Nothing Then
            m_SQL = inSQL
        Else
            m_SQL = ""
        End If
        m_Conn = conn
        ServerWaitTime = waittime
        m_JobWorld = jobWorld
        m_ForCreateTable = False

        ' Created here so that ConfigureSyntaxEditorForSQL always has a resolver to attach as
        ' language data, even if InitializeIntellisense is never called.
        dotNetProjectResolver = New DotNetProjectResolver()

    End Sub
    ''' <summary>
    ''' Used where there is no server connection. m_Conn stays Nothing, which hides the Insert
    ''' Parameter menu item and makes its handler return at once. The server wait time falls back to
    ''' 600.
    ''' </summary>
    Public Sub New(ByVal inSQL As String)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If Not inSQL Is Nothing Then
            m_SQL = inSQL
        Else
            m_SQL = ""
        End If
        m_Conn = Nothing
        m_JobWorld = Nothing
        ServerWaitTime = 600
        m_ForCreateTable = False

        dotNetProjectResolver = New DotNetProjectResolver()

    End Sub

    ''' <summary>
    ''' Connection used for every server parameter request; Nothing means parameter insertion is
    ''' unavailable.
    ''' </summary>
    Private m_Conn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Passed unchanged to the send-and-wait form and to SelectParameterForm as their server wait
    ''' time.
    ''' </summary>
    Private ServerWaitTime As Integer
    ''' <summary>
    ''' Supplies ParameterFileName and AppDomainName for parameter requests. Both parameter features
    ''' refuse to run unless it exists and its ParameterFileName is non-blank.
    ''' </summary>
    Private m_JobWorld As LanraTor.LanraTor.CRJobWorld
    ''' <summary>
    ''' Created on the first Find/Replace command and reused afterwards. It shares
    ''' findReplaceOptions, so search settings carry over between showings.
    ''' </summary>
    Private findReplaceForm As CRJoin.FindReplaceForm
    Private findReplaceOptions As New ActiproSoftware.SyntaxEditor.FindReplaceOptions
    ''' <summary>
    ''' Holds the statement passed in. The Load handler may convert its line breaks, and after OK it
    ''' holds the editor text. Cancel never copies the editor text back into it.
    ''' </summary>
    Private m_SQL As String
    ''' <summary>
    ''' Set to True only by the OK button; Load resets it to False.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' Read once in Load, so it must be set before the form is shown. It picks the header text and
    ''' the visibility of the create-table controls.
    ''' </summary>
    Private m_ForCreateTable As Boolean
    ''' <summary>
    ''' Used verbatim after CREATE TABLE, or with Excel sheet brackets stripped when the selected
    ''' database name contains Excel.
    ''' </summary>
    Private m_TableName As String
    ''' <summary>
    ''' Shown in chkDropTable when the form loads, and read back from it on OK, in create-table mode
    ''' only.
    ''' </summary>
    Private m_DropTable As Boolean
    ''' <summary>
    ''' Enumerated field by field to build the CREATE TABLE column list; when Nothing, the statement
    ''' gets an empty column list.
    ''' </summary>
    Private m_Fs As CRFs.CRStructure.CRFileStructure
    ''' <summary>
    ''' Created only in create-table mode during Load. It supplies the database names for the combo
    ''' and the type mapping for each database.
    ''' </summary>
    Private m_DbTypes As CRFs.CRStructure.DBTypeMappingFunctions
    ''' <summary>
    ''' Application base directory ending in a backslash, set in Load and used to locate the help
    ''' file.
    ''' </summary>
    Private HelpPath As String
    Private dotNetProjectResolver As DotNetProjectResolver
    ''' <summary>
    ''' Sizes the form to 80% of the primary screen and centres it horizontally. Its top sits a
    ''' quarter of the spare height down, so it sits above centre. For example, a 1920x1080 screen
    ''' gives 1536x864 at Left 192, Top 54.
    ''' </summary>
    Private Sub DMLSql_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'SET THE SIZE AND POSITION OF THE FORM
        Dim curWidth As Short = Screen.PrimaryScreen.Bounds.Width
        Dim curHeight As Short = Screen.PrimaryScreen.Bounds.Height
        Me.Width = curWidth * 0.8
        Me.Height = curHeight * 0.8
        Me.Left = CInt((curWidth - Me.Width) / 2)
        Me.Top = CInt((curHeight - Me.Height) / 4)

        ' Clamps the position so the form never starts off the top or left edge.
        If Me.Left < 0 Then
            Me.Left = 0
        End If
        If Me.Top < 0 Then
            Me.Top = 0
        End If

        ' A backslash is appended when the base directory lacks one, so simple concatenation gives
        ' a valid file path.
        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath &= "\"
        End If
        '<-- Set Help file -->
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' Reset here, so a dialog closed any way other than OK, such as by the window close box,
        ' reports False.
        m_Status = False

        ' Text that uses only LF line breaks has them all turned into CRLF, so "a" LF "b" becomes
        ' "a" CRLF "b". If the text already contains at least one CRLF, it is left as is.
        If InStr(m_SQL, vbCrLf) <= 0 Then
            If InStr(m_SQL, vbLf) > 0 Then
                m_SQL = m_SQL.Replace(vbLf, vbCrLf)
            End If
        End If
        txtSQL.Text = m_SQL

        'Set the language format
        If Not txtSQL Is Nothing _
           AndAlso Not txtSQL.Document Is Nothing _
           AndAlso Not txtSQL.Document.Language Is Nothing _
           AndAlso txtSQL.Document.Language.FormattingSupported Then
            ' Reformats the whole document in place when the loaded language supports formatting.
            ' The editor text can then differ in layout from m_SQL until OK copies it back.
            txtSQL.Document.Language.FormatDocument(txtSQL.Document)
        End If

        Dim o As String
        ' Create-table mode shows the generate button, the drop-table checkbox and the
        ' database-type combo.
        If m_ForCreateTable = True Then
            lblHeader.Text = "Create table statement: used to pre-create an output table prior to running the job"
            btnGenerateCreateTable.Visible = True
            chkDropTable.Visible = True
            cboDbTypesList.Visible = True
            chkDropTable.Checked = m_DropTable
            m_DbTypes = New CRFs.CRStructure.DBTypeMappingFunctions
            ' Fills the combo with every database name from the mapping's list. The selected text
            ' later serves as the key for the type lookup and is tested for Excel and Teradata.
            For Each o In m_DbTypes.DBTypes.GetDatabaseList.Values
                cboDbTypesList.Items.Add(o)
            Next
            'MS SQL Server
            DefaultSelectedIndexToSqlServer()
        Else
            ' DML mode hides the create-table controls, so the generate button, which needs
            ' m_DbTypes, cannot be clicked.
            lblHeader.Text = "DML SQL Statement to be run with this data object.  (insert, update, delete...)"
            btnGenerateCreateTable.Visible = False
            chkDropTable.Visible = False
            cboDbTypesList.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Meaningful once the dialog has closed: True means OK was pressed and SQL holds the edited
    ''' text.
    ''' </summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property
    Public Property ForCreateTable() As Boolean
        Get
            Return m_ForCreateTable
        End Get
        Set(ByVal Value As Boolean)
            m_ForCreateTable = Value
        End Set
    End Property
    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value
        End Set
    End Property
    Public Property FileStructure() As CRFs.CRStructure.CRFileStructure
        Get
            Return m_Fs
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            m_Fs = Value
        End Set
    End Property
    Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting also pushes the text into the editor straight away. Getting returns m_SQL, which
    ''' reflects edits only after OK.
    ''' </summary>
    Public Property SQL() As String
        Get
            SQL = m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
            txtSQL.Text = m_SQL
        End Set
    End Property
    ''' <summary>
    ''' Only prepares the resolver's cache directory, through ConfigureDotNetProjectResolver. It
    ''' works on the same resolver instance that ConfigureSyntaxEditorForSQL attaches to the
    ''' document.
    ''' </summary>
    Public Sub InitializeIntellisense()
        ConfigureDotNetProjectResolver()
    End Sub
    ''' <summary>
    ''' Loads the SQL language definition from the XML file in the application directory and
    ''' attaches the resolver as language data. It then reparses, so highlighting and outlining
    ''' follow the current text. Any failure, such as a missing XML file, is shown in a message box,
    ''' and the editor keeps whatever language it had.
    ''' </summary>
    Public Sub ConfigureSyntaxEditorForSQL()

        Try
            Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory
            If appPath.Chars(appPath.Length - 1) <> "\" Then
                appPath &= "\"
            End If

            ' The document is given a fixed file name in the application folder before the
            ' language is loaded.
            txtSQL.Document.Filename = appPath & "SQLDMLParserCache.txt"

            txtSQL.Document.LoadLanguageFromXml(appPath & "tSQLLanguagePrePostDML.xml", 0)
            txtSQL.Document.LanguageData = Me.dotNetProjectResolver
            txtSQL.Document.Reparse()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub
    ''' <summary>
    ''' Makes sure the Cache subfolder exists and points the resolver at it. A failure to create the
    ''' folder is swallowed, so the path is assigned even when the folder is missing.
    ''' </summary>
    Private Sub ConfigureDotNetProjectResolver()

        Try
            Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory

            If appPath.Chars(appPath.Length - 1) <> "\" Then
                appPath &= "\"
            End If

            Dim cachePath As String = appPath & "Cache\"

            If Not System.IO.Directory.Exists(cachePath) Then
                Try
                    System.IO.Directory.CreateDirectory(cachePath)
                Catch ex As Exception
                End Try
            End If

            ' Both constructors create the resolver, but it is rebuilt here if it has been
            ' cleared.
            If Me.dotNetProjectResolver Is Nothing Then
                Me.dotNetProjectResolver = New DotNetProjectResolver()
            End If

            Me.dotNetProjectResolver.CachePath = cachePath


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first combo entry whose trimmed text equals "MS SQL Server". For example,
    ''' entries "Oracle" and "MS SQL Server " give index 1. When no entry matches, the selection is
    ''' left unchanged. Any exception falls back to index 0.
    ''' </summary>
    Private Sub DefaultSelectedIndexToSqlServer()

        Try
            Dim item As String
            Dim counter As Integer = 0
            ' For Each yields no position, so counter tracks the index of the current item; each
            ' item is converted to String.
            For Each item In Me.cboDbTypesList.Items
                If item.Trim = "MS SQL Server" Then
                    Me.cboDbTypesList.SelectedIndex = counter
                    Exit For
                End If
                counter += 1
            Next

        Catch ex As Exception
            Me.cboDbTypesList.SelectedIndex = 0
        End Try
    End Sub
    ''' <summary>
    ''' In create-table mode this captures the checkbox state. It then copies the editor text into
    ''' m_SQL and sets Status to True before closing, so callers see the edited statement.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If m_ForCreateTable = True Then
            m_DropTable = chkDropTable.Checked
        End If
        m_SQL = txtSQL.Text
        Me.WindowState = FormWindowState.Normal
        Application.DoEvents()
        m_Status = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Leaves m_SQL and m_DropTable as they were before the dialog and reports False through
    ''' Status.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.WindowState = FormWindowState.Normal
        Application.DoEvents()
        m_Status = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows the help topic with one shared hidden form as parent. Any error is ignored.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New System.Windows.Forms.Form
            ' Forces the hidden form to have a window handle, so it can act as the parent of the
            ' help window without being shown.
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

            ' Opens one fixed topic page inside the help file. HelpPath is filled in Load, so this
            ' relies on the form having loaded.
            Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "HOWTOPrePostDML.htm")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds "CREATE TABLE name(" followed by one definition per field, joined with comma and line
    ''' break, then a space, a line break and ")". Two fields give "CREATE TABLE T(" CRLF def1 ","
    ''' CRLF def2 " " CRLF ")". For Teradata, cancelling the table-type dialog abandons the result.
    ''' Non-blank editor text is replaced only after the user confirms.
    ''' </summary>
    Private Sub btnGenerateCreateTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateCreateTable.Click
        Dim FirstTime As Boolean = True
        Dim sql As String
        Dim newLine As String = vbCrLf
        Dim fs As CRFs.CRStructure.FileStructure

        ' InStr returns a position, and any non-zero position counts as True. So any database name
        ' containing "Excel" gets the sheet brackets stripped from the table name.
        If InStr(Me.cboDbTypesList.Text, "Excel") Then
            sql = "CREATE TABLE " + StripExcelFormatting(m_TableName) + "(" + newLine
        Else
            sql = "CREATE TABLE " + m_TableName + "(" + newLine
        End If

        If Not m_Fs Is Nothing Then
            Dim Separator As String
            ' The separator is written before every field except the first, so the list never has
            ' a leading or trailing comma.
            For Each fs In m_Fs
                If FirstTime Then
                    FirstTime = False
                    Separator = ""
                Else
                    Separator = "," + newLine
                    sql &= Separator
                End If

                ' Column types come from the mapping for the selected database name; m_DbTypes
                ' exists only because Load created it in create-table mode.
                sql &= fs.GetCreateTableDefinition(m_DbTypes.DBTypes.GetTypes(cboDbTypesList.Text))
            Next
        End If
        sql = sql + " " + newLine + ")"


        Dim frm As TeradataCreateTableType
        ' Needs an exact match on the name "Teradata". MULTISET changes the leading keyword; any
        ' other table type keeps plain CREATE TABLE.
        If cboDbTypesList.Text = "Teradata" Then
            frm = New TeradataCreateTableType
            frm.ShowDialog()
            If Not frm.Status Then
                frm.Dispose()
                Return
            End If
            If frm.TeradataTableType = TeradataCreateTableType.TeradataTableTypes.MULTISET Then
                sql = sql.Replace("CREATE TABLE", "CREATE MULTISET TABLE")
            End If
            frm.Dispose()
        End If
        frm = Nothing

        ' Whitespace-only text counts as empty and is overwritten without asking. Answering No
        ' discards the generated statement.
        If Me.txtSQL.Text.Trim <> "" Then
            If MsgBox("This operation will overwrite the existing statement, continue?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                txtSQL.Text = sql
            End If
        Else
            txtSQL.Text = sql
        End If

    End Sub
    ''' <summary>
    ''' Changes only names longer than two characters that start with "[" and end with "$]". Every
    ''' [, ] and $ is then replaced by a space and the ends are trimmed. "[Sheet1$]" becomes
    ''' "Sheet1" and "[My$Sheet$]" becomes "My Sheet"; other names come back unchanged. A Nothing
    ''' name throws on Length, is caught and is returned as is.
    ''' </summary>
    Public Function StripExcelFormatting(ByVal tblName As String) As String

        Try
            StripExcelFormatting = tblName
            If tblName.Length > 2 Then
                If tblName.Substring(0, 1) = "[" And tblName.Substring(tblName.Length - 2) = "$]" Then
                    StripExcelFormatting = StripExcelFormatting.Replace("[", " ")
                    StripExcelFormatting = StripExcelFormatting.Replace("]", " ")
                    StripExcelFormatting = StripExcelFormatting.Replace("$", " ")
                    StripExcelFormatting = StripExcelFormatting.Trim(" ")
                End If
            End If

        Catch ex As Exception
            StripExcelFormatting = tblName
        End Try

    End Function
    ''' <summary>
    ''' The clicked button's Tag text is parsed into an AppAction by exact member name before
    ''' dispatch.
    ''' </summary>
    Private Sub toolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar.ButtonClick
        ' Get specific action and execute
        Dim action As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString()), AppAction)
        ExecuteAppAction(action)
    End Sub
    ''' <summary>
    ''' Central dispatcher shared by toolbar buttons and context menu items. Most cases act on
    ''' SelectedView, the editor pane in use. Undo, redo, bookmarks and outlining act on Document,
    ''' which holds the text every view shows.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal action As AppAction)
        ' Execute action
        Select Case action
            Case AppAction.EditCapitalize
                ' CharacterCasing.Normal is what produces the Capitalize action.
                txtSQL.SelectedView.ChangeCharacterCasing(CharacterCasing.Normal)

            Case AppAction.EditClearBookmarks
                txtSQL.Document.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)

            Case AppAction.EditCommentSelection
                txtSQL.SelectedView.CommentLines()

            Case AppAction.EditCompleteWord
                ' Each IntelliPrompt action first checks the support flag of the language at the
                ' caret, so it does nothing where that language does not offer the feature.
                If txtSQL.SelectedView.GetCurrentLanguageForContext.IntelliPromptMemberListSupported Then txtSQL.SelectedView.GetCurrentLanguageForContext.IntelliPromptCompleteWord(txtSQL)

            Case AppAction.EditConvertSpacesToTabs
                txtSQL.SelectedView.ConvertSpacesToTabs()

            Case AppAction.EditConvertTabsToSpaces
                txtSQL.SelectedView.ConvertTabsToSpaces()

            Case AppAction.EditCopy
                txtSQL.SelectedView.CopyToClipboard()

            Case AppAction.EditCopyAndAppend
                txtSQL.SelectedView.CopyAndAppendToClipboard()

            Case AppAction.EditCut
                txtSQL.SelectedView.CutToClipboard()

            Case AppAction.EditCutAndAppend
                txtSQL.SelectedView.CutAndAppendToClipboard()

            Case AppAction.EditDelete
                txtSQL.SelectedView.Delete()

            Case AppAction.EditDeleteBlankLines
                txtSQL.SelectedView.DeleteBlankLines()

            Case AppAction.EditDeleteHorizontalWhitespace
                txtSQL.SelectedView.DeleteHorizontalWhitespace()

            Case AppAction.EditDeleteLine
                txtSQL.SelectedView.DeleteLine()

            Case AppAction.EditDuplicateLine
                txtSQL.SelectedView.DuplicateLine()

            Case AppAction.EditEnableBookmark
                ' Flips only whether the current line's bookmark can be navigated to, keeping the
                ' bookmark itself. Invalidate repaints so the change shows; a line without a
                ' bookmark is left alone.
                Dim index As Integer = txtSQL.SelectedView.CurrentDocumentLine.LineIndicators.IndexOf(BookmarkLineIndicator.DefaultName)
                If (index <> -1) Then
                    CType(txtSQL.SelectedView.CurrentDocumentLine.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo = Not CType(txtSQL.SelectedView.CurrentDocumentLine.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo
                    txtSQL.Invalidate()
                End If

            Case AppAction.EditIndent
                txtSQL.SelectedView.Indent()

            Case AppAction.EditInsertFile
                ' Prompt for file name
                OpenFileDialog1.Filter = "Text Documents (*.txt)|*.txt|All Documents (*.*)|*.*"
                ' Any dialog result other than Cancel is taken as accepting the chosen file.
                If OpenFileDialog1.ShowDialog <> DialogResult.Cancel Then
                    txtSQL.SelectedView.InsertFile(OpenFileDialog1.FileName)
                End If

            Case AppAction.EditListMembers
                If txtSQL.SelectedView.GetCurrentLanguageForContext.IntelliPromptMemberListSupported Then txtSQL.SelectedView.GetCurrentLanguageForContext.ShowIntelliPromptMemberList(txtSQL)

            Case AppAction.EditMakeLowercase
                txtSQL.SelectedView.ChangeCharacterCasing(CharacterCasing.Lower)

            Case AppAction.EditMakeUppercase
                txtSQL.SelectedView.ChangeCharacterCasing(CharacterCasing.Upper)

            Case AppAction.EditNextBookmark
                txtSQL.SelectedView.GotoNextLineIndicator(BookmarkLineIndicator.DefaultName)

            Case AppAction.EditOutdent
                txtSQL.SelectedView.Outdent()

            Case AppAction.EditParameterInfo
                If txtSQL.SelectedView.GetCurrentLanguageForContext.IntelliPromptParameterInfoSupported Then txtSQL.SelectedView.GetCurrentLanguageForContext.ShowIntelliPromptParameterInfo(txtSQL)

            Case AppAction.EditPaste
                txtSQL.SelectedView.PasteFromClipboard()

            Case AppAction.EditPreviousBookmark
                txtSQL.SelectedView.GotoPreviousLineIndicator(BookmarkLineIndicator.DefaultName)

            Case AppAction.EditQuickInfo
                If txtSQL.SelectedView.GetCurrentLanguageForContext.IntelliPromptQuickInfoSupported Then txtSQL.SelectedView.GetCurrentLanguageForContext.ShowIntelliPromptQuickInfo(txtSQL)

            Case AppAction.EditRedo
                txtSQL.Document.UndoRedo.Redo()

            Case AppAction.EditTabifySelectedLines
                txtSQL.SelectedView.TabifySelectedLines()

            Case AppAction.EditToggleBookmark
                ' Removes the bookmark from the current line if it has one, and otherwise adds a
                ' new one on the caret's line.
                If txtSQL.SelectedView.CurrentDocumentLine.LineIndicators.Contains(BookmarkLineIndicator.DefaultName) Then
                    txtSQL.SelectedView.CurrentDocumentLine.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)
                Else
                    txtSQL.Document.LineIndicators.Add(New BookmarkLineIndicator, txtSQL.Caret.DocumentPosition.Line)
                End If

            Case AppAction.EditToggleCase
                txtSQL.SelectedView.ToggleCharacterCasing()

            Case AppAction.EditTransposeCharacters
                txtSQL.SelectedView.TransposeCharacters()

            Case AppAction.EditTransposeLines
                txtSQL.SelectedView.TransposeLines()

            Case AppAction.EditTransposeWords
                txtSQL.SelectedView.TransposeWords()

            Case AppAction.EditTrimTrailingWhitespace
                txtSQL.SelectedView.TrimTrailingWhitespace()

            Case AppAction.EditUncommentSelection
                txtSQL.SelectedView.UncommentLines()

            Case AppAction.EditUndo
                txtSQL.Document.UndoRedo.Undo()

            Case AppAction.EditUntabifySelectedLines
                txtSQL.SelectedView.UntabifySelectedLines()

            Case AppAction.FileNew

            Case AppAction.FileOpen
                ' Prompt for file name
                OpenFileDialog1.FileName = ""
                OpenFileDialog1.Filter = "SQL Documents (*.sql)|*.sql|All Documents (*.*)|*.*"
                If OpenFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                    ' Open file
                    SaveFileDialog1.FileName = OpenFileDialog1.FileName

                    Dim dt As DateTime = DateTime.Now
                    txtSQL.Document.LoadFile(OpenFileDialog1.FileName)
                End If

            Case AppAction.FilePageSetup
                ' Prompt for page setup
                txtSQL.ShowPageSetupForm(Me)

            Case AppAction.FilePrint
                ' Print
                txtSQL.Print(True)

            Case AppAction.FilePrintPreview
                ' Print preview
                txtSQL.PrintPreview()

            Case AppAction.FileSave
                ' Prompt for file name
                SaveFileDialog1.Filter = "SQL Documents (*.sql)|*.sql|All Documents (*.*)|*.*"
                ' Save always prompts for a name, and the document is marked unmodified only after
                ' a save is confirmed.
                If SaveFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                    ' Save the file
                    txtSQL.Document.SaveFile(SaveFileDialog1.FileName, LineTerminator.CarriageReturnNewline)
                    txtSQL.Document.Modified = False
                End If

            Case AppAction.FileSaveAsHtml
                ' Save the document as HTML
                Dim fileName As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\export.html"
                txtSQL.Document.SaveFileAsHtml(fileName, HtmlExportType.InlineCss, LineTerminator.CarriageReturnNewline)
                System.Diagnostics.Process.Start(fileName)

            Case AppAction.FileSaveAsRtf
                ' Save the document as RTF
                Dim fileName As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\export.rtf"
                txtSQL.Document.SaveFileAsRtf(fileName, txtSQL.Font, LineTerminator.CarriageReturnNewline)
                System.Diagnostics.Process.Start(fileName)

            Case AppAction.OutliningHideSelection
                ' Create the outlining node
                Dim node As OutliningNode = txtSQL.SelectedView.CreateOutliningNodeFromSelection(Nothing)
                If (node IsNot Nothing) Then
                    txtSQL.SelectedView.Selection.StartOffset = node.EndOffset
                    node.Expanded = False
                End If

            Case AppAction.OutliningStartAutomaticOutlining
                ' Enable outlining that can be automatically driven by the language
                txtSQL.Document.Outlining.Mode = OutliningMode.Automatic

            Case AppAction.OutliningStopOutlining
                ' Clears every node and switches to manual mode, so the language no longer
                ' recreates regions automatically; RefreshOutlining then redraws.
                txtSQL.Document.Outlining.Clear()
                txtSQL.Document.Outlining.Mode = OutliningMode.Manual
                txtSQL.RefreshOutlining()

            Case AppAction.OutliningStopHidingCurrent
                ' Remove the innermost outlining region containing the caret
                Dim nodeToRemove As OutliningNode = txtSQL.Document.Outlining.RootNode.FindNodeRecursive(txtSQL.Caret.Offset)
                Dim refreshRange As TextRange
                If (nodeToRemove IsNot Nothing) Then
                    ' The node's range is captured before Remove, because the refresh afterwards
                    ' needs the offsets of the region that was removed.
                    refreshRange = New TextRange(nodeToRemove.StartOffset, nodeToRemove.EndOffset)
                    txtSQL.Document.Outlining.Remove(nodeToRemove, False)
                    txtSQL.RefreshOutlining(refreshRange)
                End If

            Case AppAction.OutliningToggleAllOutlining
                ' Get current expansion state
                Dim expanded As Boolean = True
                ' The first top-level node's state is the default. It is overridden by the
                ' innermost node at the caret, or by the node at the previous character when the
                ' caret sits just past a region. If the chosen node is expanded, everything
                ' collapses; otherwise everything expands.
                If (txtSQL.Document.Outlining.RootNode.Count > 0) Then
                    expanded = txtSQL.Document.Outlining.RootNode(0).Expanded
                End If

                ' Set current expansion state based on innermost outlining node containing the caret (or its previous character)
                Dim nodeAtCaret As OutliningNode = txtSQL.Document.Outlining.RootNode.FindNodeRecursive(txtSQL.Caret.Offset)
                If (nodeAtCaret IsNot Nothing) Then
                    expanded = nodeAtCaret.Expanded
                ElseIf (txtSQL.Caret.Offset > 0) Then
                    nodeAtCaret = txtSQL.Document.Outlining.RootNode.FindNodeRecursive(txtSQL.Caret.Offset - 1)
                    If (nodeAtCaret IsNot Nothing) Then
                        expanded = nodeAtCaret.Expanded
                    End If
                End If

                ' Toggle expanded status
                If (expanded) Then
                    txtSQL.Document.Outlining.RootNode.CollapseDescendants()
                Else
                    txtSQL.Document.Outlining.RootNode.ExpandDescendants()
                End If

            Case AppAction.OutliningToggleOutliningExpansion
                ' Find the innermost outlining node containing the caret
                Dim nodeAtCaret As OutliningNode = txtSQL.Document.Outlining.RootNode.FindNodeRecursive(txtSQL.Caret.Offset)
                ' Uses the same caret-then-previous-character lookup, so a caret placed right
                ' after a region's end still toggles that region.
                If (nodeAtCaret IsNot Nothing) Then
                    ' Toggle expansion
                    nodeAtCaret.ToggleExpansion()
                ElseIf (txtSQL.Caret.Offset > 0) Then
                    ' Try to toggle expansion using the innermost outlining node containing the caret's previous character
                    nodeAtCaret = txtSQL.Document.Outlining.RootNode.FindNodeRecursive(txtSQL.Caret.Offset - 1)
                    If (nodeAtCaret IsNot Nothing) Then
                        nodeAtCaret.ToggleExpansion()
                    End If
                End If

            Case AppAction.SearchFindReplace
                ' Display Find and Replace
                If findReplaceForm Is Nothing Then
                    findReplaceForm = New CRJoin.FindReplaceForm(txtSQL, findReplaceOptions)
                    AddHandler findReplaceForm.StatusChanged, AddressOf findReplaceForm_StatusChanged
                End If

                findReplaceForm.Owner = Me

                ' Now show the form
                If findReplaceForm.Visible Then
                    findReplaceForm.Activate()
                Else
                    findReplaceForm.Show()
                End If

            Case AppAction.ToolsHighlightingStyleEditor

            Case AppAction.ToolsMacrosCancel
                ' The macro actions raise the editor's own macro commands on the selected view
                ' rather than managing recording here.
                txtSQL.SelectedView.RaiseEditCommand(New ActiproSoftware.SyntaxEditor.Commands.CancelMacroRecordingCommand())

            Case AppAction.ToolsMacrosPause
                txtSQL.SelectedView.RaiseEditCommand(New ActiproSoftware.SyntaxEditor.Commands.PauseResumeMacroRecordingCommand())

            Case AppAction.ToolsMacrosRecord
                txtSQL.SelectedView.RaiseEditCommand(New ActiproSoftware.SyntaxEditor.Commands.ToggleMacroRecordingCommand())

            Case AppAction.ToolsMacrosRun
                txtSQL.SelectedView.RaiseEditCommand(New ActiproSoftware.SyntaxEditor.Commands.RunMacroCommand())

            Case AppAction.ToolsTextStatistics

                ' Display selection text statistics if text is selected
                If txtSQL.SelectedView.Selection.Length > 0 Then
                    txtSQL.SelectedView.GetTextStatisticsForSelectedText.Show(Me, "Selected Text Statistics")
                Else ' Otherwise display document text stats
                    txtSQL.Document.GetTextStatistics.Show(Me, "Document Statistics")
                End If

            Case AppAction.ToolsSpellCheck

            Case AppAction.WindowNoSplits, AppAction.WindowSplitFourWay, AppAction.WindowSplitHorizontally, AppAction.WindowSplitVertically
                ' Set view splitter display
                txtSQL.SplitType = SyntaxEditorSplitType.FourWay
                Select Case action
                    Case AppAction.WindowNoSplits
                        txtSQL.HasHorizontalSplit = False
                        txtSQL.HasVerticalSplit = False

                    Case AppAction.WindowSplitFourWay
                        txtSQL.HasHorizontalSplit = True
                        txtSQL.HasVerticalSplit = True

                    Case AppAction.WindowSplitHorizontally
                        txtSQL.HasHorizontalSplit = True
                        txtSQL.HasVerticalSplit = False

                    Case AppAction.WindowSplitVertically
                        txtSQL.HasHorizontalSplit = False
                        txtSQL.HasVerticalSplit = True
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Turns each find/replace status change into a status string, quoting the find and replace
    ''' text taken from the event options.
    ''' </summary>
    Private Sub findReplaceForm_StatusChanged(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.FindReplaceStatusChangeEventArgs)
        ' Display status based on action
        Select Case e.ChangeType
            Case FindReplaceStatusChangeType.Find
                SetStatusMessage("Find: """ & e.Options.FindText & """")
            Case FindReplaceStatusChangeType.PastEndOfContent
                SetStatusMessage("Past the end of the document")
            Case FindReplaceStatusChangeType.Ready
                SetStatusMessage("Ready")
            Case FindReplaceStatusChangeType.Replace
                SetStatusMessage("Replace: """ & e.Options.FindText & """, with: """ & e.Options.ReplaceText & """")
        End Select
    End Sub

    Private Sub SetStatusMessage(ByVal msg As String)

    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Hides the Insert Parameter item and its separator each time the menu opens while there
        ' is no server connection.
        If m_Conn Is Nothing Then
            InsertParameterToolStripMenuItem.Visible = False
            InsertParameterSeparator.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Context menu items go through ExecuteAppAction, so they behave exactly like the matching
    ''' toolbar actions.
    ''' </summary>
    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditCut)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditCopy)
    End Sub
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditPaste)
    End Sub
    ''' <summary>
    ''' Needs a job world with a non-blank ParameterFileName; otherwise it warns and copies nothing.
    ''' It fetches every parameter from the server, applies the collection's Replace to the editor
    ''' text and puts the result on the clipboard. Any exception falls back to copying the
    ''' unreplaced text, and a clipboard failure there is ignored.
    ''' </summary>
    Private Sub CopyAllWithParameterReplacementsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyAllWithParameterReplacementsToolStripMenuItem.Click

        Dim bShowInformation As Boolean = False

        Try
            If m_JobWorld Is Nothing Then
                bShowInformation = True
            End If
            If Not m_JobWorld Is Nothing Then
                If m_JobWorld.ParameterFileName Is Nothing Then
                    bShowInformation = True
                ElseIf m_JobWorld.ParameterFileName.Trim = "" Then
                    bShowInformation = True
                End If
            End If

            If bShowInformation Then
                Dim msgString As String = "Please save your job first before selecting parameters"
                MsgBox(msgString, MsgBoxStyle.Information, "Warning")
                Return
            End If

            Dim sql As String = txtSQL.Text
            ' The result is Nothing after a timeout or an unexpected reply. Calling Replace on it
            ' then throws, which lands in the Catch that copies the raw text instead.
            Dim params As LanraTor.LanraTor.CRParametersCollection = GetAllParametersFromServer(m_JobWorld)
            sql = params.Replace(sql)
            System.Windows.Forms.Clipboard.SetText(sql, TextDataFormat.Text)

        Catch ex As Exception
            Try
                Dim sql As String = txtSQL.Text
                System.Windows.Forms.Clipboard.SetText(sql, TextDataFormat.Text)
            Catch exo As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Sends an ADMIN_REQUESTALLPARAMETERS command carrying the parameter file name, with
    ''' AppDomainName in UDF1. It shows the modal send-and-wait form, which sends as it opens and
    ''' waits for PROCESSALLJOBPARAMETERS. A collection is returned only when the wait did not time
    ''' out and the reply's payload is a parameters collection; otherwise the result is Nothing.
    ''' Exceptions propagate to the caller.
    ''' </summary>
    Private Function GetAllParametersFromServer(ByVal jw As LanraTor.LanraTor.CRJobWorld) As LanraTor.LanraTor.CRParametersCollection

        Dim sendAndWaitForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing
        GetAllParametersFromServer = Nothing
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Try
            ' The wait cursor is restored on every path, and the wait form is reset, unhooked and
            ' disposed in Finally, so each call gets a fresh form.
            Cursor = Cursors.WaitCursor
            sendAndWaitForm = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, ServerWaitTime)

            cmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTALLPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Send)
            Dim msg As New PelreTo.PririRia.CRSimpleMessage(jw.ParameterFileName)
            msg.UDF1 = jw.AppDomainName
            cmd.ObjectToProcess = msg

            sendAndWaitForm.SendObject = cmd
            sendAndWaitForm.SendOnShowDialog = True
            sendAndWaitForm.ExpectedReturnCommand = "PROCESSALLJOBPARAMETERS"

            sendAndWaitForm.ShowDialog()

            If Not sendAndWaitForm.TimedOutFlag Then
                If Not sendAndWaitForm.ReturnObject Is Nothing Then
                    If TypeOf (sendAndWaitForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf (CType(sendAndWaitForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRParametersCollection Then
                            GetAllParametersFromServer = CType(CType(sendAndWaitForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRParametersCollection)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            Throw ex
        Finally
            Cursor = Cursors.Default
            If Not sendAndWaitForm Is Nothing Then
                sendAndWaitForm.Reset(m_Conn, ServerWaitTime)
                sendAndWaitForm.UnHookEvents()
                sendAndWaitForm.Dispose()
                sendAndWaitForm = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Returns silently when there is no connection and warns when the job has no saved parameter
    ''' file. It shows SelectParameterForm listing all parameters. On confirmation it inserts the
    ''' chosen name wrapped in CRP tags at the caret. Any error is swallowed, and the selection form
    ''' is disposed in Finally.
    ''' </summary>
    Private Sub InsertParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertParameterToolStripMenuItem.Click
        Dim bShowInformation As Boolean
        Dim frm As SelectParameterForm
        Dim ParameterToInsert As String = ""
        bShowInformation = False

        Try
            If m_Conn Is Nothing Then
                ' There is no connection to the server for this data object
                ' if m_Conn is nothing, then we call this same form from 
                ' the crimson designer which does not have a connection.
                Return
            End If

            If m_JobWorld Is Nothing Then
                bShowInformation = True
            End If
            If Not m_JobWorld Is Nothing Then
                If m_JobWorld.ParameterFileName Is Nothing Then
                    bShowInformation = True
                ElseIf m_JobWorld.ParameterFileName.Trim = "" Then
                    bShowInformation = True
                End If
            End If

            If bShowInformation Then
                Dim msgString As String = "Please save your job first before selecting parameters"
                MsgBox(msgString, MsgBoxStyle.Information, "Warning")
                Return
            End If

            frm = New SelectParameterForm(SelectParameterForm.ParameterListTypes.AllParameters, m_JobWorld, m_Conn, Me.ServerWaitTime)

            frm.ShowDialog()

            If frm.Status Then
                ParameterToInsert = frm.SelectedParameter
                ' The current selection is deleted before the tagged name is inserted at the caret
                ' offset; with no selection, nothing is removed.
                txtSQL.Document.DeleteText(DocumentModificationType.ClipboardCutText, txtSQL.SelectedView.Selection.TextRange)
                Application.DoEvents()
                txtSQL.Document.InsertText(DocumentModificationType.ClipboardPasteText, txtSQL.Caret.Offset, "<CRP>" & ParameterToInsert & "</CRP>")
                Application.DoEvents()
            End If
        Catch ex As Exception
        Finally
            If Not frm Is Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try
    End Sub
    Private Sub CommentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommentToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditCommentSelection)
    End Sub
    Private Sub UncommentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UncommentToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditUncommentSelection)
    End Sub
    Private Sub IndentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndentToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditIndent)
    End Sub
    Private Sub OutdentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutdentToolStripMenuItem.Click
        ExecuteAppAction(AppAction.EditOutdent)
    End Sub


End Class
