' Lets a user define or edit one server-side evaluator function: its name, return type, category,
' parameter list, VB code body and sample test rows. The constructor stores the evaluator
' interface and connection, and Load builds the parameter table, fills the fields and sizes the
' form. Selecting tab index 1 calls SyncParams, which copies the parameter grid into the interface
' and wraps the editor text in a generated header of imports and Dim lines for intellisense.
' Selecting tab index 2 rebuilds the test table from those parameters. Compile, Evaluate and OK
' all go through CreateEvalInputObject, which syncs again and packages the interface and test
' rows. The package is then sent to the server through a wait dialog that blocks until the
' matching reply arrives or the wait times out.
Option Strict Off
Option Explicit On

Imports XDoc.AldaZo
Imports CRFs.CRStructure
Imports CREvaluator.CREvaluationCode
Imports PelreTo.PririRia

Namespace AldaZo
Public Class CodeStoreItem
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance of this form and recreated only when missing or disposed; it serves
    ''' purely as the owner window passed to the help viewer.
    ''' </summary>
    Private Shared helpOwnerFrm As System.Windows.Forms.Form

    ''' <summary>
    ''' Passed, together with m_ServerWaitTime, to every CRSendAndWaitForm this form creates for
    ''' compile and evaluate requests.
    ''' </summary>
    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Integer
    ''' <summary>
    ''' Reset to False on load; only the OK button sets it True, so callers can read Status after
    ''' the form closes to tell an accepted edit from a cancel.
    ''' </summary>
    Dim m_Status As Boolean

    ''' <summary>
    ''' Backing table for ugParams with string columns PARAM and TYPE; rebuilt from the interface on
    ''' load and read back into it by SyncParams.
    ''' </summary>
    Dim dtParams As DataTable
    ''' <summary>
    ''' Backing table for ugTest; rebuilt from scratch every time tab index 2 is selected, so typed
    ''' test values do not survive leaving and returning to that tab.
    ''' </summary>
    Dim dtTesting As DataTable
    ''' <summary>
    ''' Kept non-Nothing by the constructor and the EvaluatorInterface setter, which lets SyncParams
    ''' and CreateEvalInputObject use it without further checks.
    ''' </summary>
    Dim m_Interface As CREvaluatorInterface
    Dim m_Mode As CodeStoreItemModes
    Dim ThePath As String
    Dim ev As CREvaluatorFunctions

    Dim HelpPath As String

    Enum CodeStoreItemModes
        Add
        Edit
    End Enum

    Dim m_CurrentGroup As String
    Dim m_AllGroups As ArrayList

    ''' <summary>
    ''' Text placed before and after the user's code in the editor document, so intellisense sees
    ''' the body inside a complete class; rebuilt by InitializeIntellisenseForVB.
    ''' </summary>
    Private tHeaderCode As String
    Private tFooterCode As String
    Private dotNetProjectResolver As ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
    Private language As ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage
    ''' <summary>
    ''' Imports lines collected while configuring the project resolver; InitializeIntellisenseForVB
    ''' puts them in front of the header template. It is only appended to, never cleared.
    ''' </summary>
    Private m_ImportsString As String

    ''' <summary>
    ''' Holds the editor body between SyncParams reading editor.Text and ConfigureSyntaxEditorForVB
    ''' writing it back into the reconfigured document.
    ''' </summary>
    Dim m_Code As String

    ''' <summary>
    ''' Stores the arguments and creates the resolver and language objects; the editor itself is
    ''' configured later by SyncParams. A Nothing interface is replaced with a new empty one.
    ''' </summary>
    Public Sub New(ByVal EvalInterface As CREvaluatorInterface, ByVal CurrentGroup As String, ByVal AllGroups As ArrayList, ByVal Mode As CodeStoreItemModes, ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_Conn = Conn
        m_ServerWaitTime = WaitTime

        'Add any initialization after the InitializeComponent() call
        m_Interface = EvalInterface
        If m_Interface Is Nothing Then
            m_Interface = New CREvaluatorInterface
        End If

        m_Mode = Mode

        m_CurrentGroup = CurrentGroup
        m_AllGroups = AllGroups

        dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver()
        language = New ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage
        m_ImportsString = ""
        m_Code = ""

    End Sub

#Region "Windows Form Designer generated code "

    ''' <summary>
    ''' Sizing, paths, parameter table, function name, return type, code and category are set here
    ''' in that order; all later tab and button handlers assume this has run.
    ''' </summary>
    Private Sub CodeStoreItem_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim Group As String
        Dim uHeight As Short
        Dim uWidth As Short
        Dim sr As System.Drawing.Rectangle
        sr = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        uWidth = sr.Width
        sr = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        uHeight = sr.Height
        ' The form takes 80% of the primary screen in each direction, centred horizontally and a
        ' quarter of the free space from the top: on 1920x1080 it becomes 1536x864 at left 192,
        ' top 54.
        Me.Width = uWidth * 0.8
        Me.Height = uHeight * 0.8
        Me.Left = (uWidth - Me.Width) / 2
        Me.Top = (uHeight - Me.Height) / 4

        ThePath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing backslash only when missing, so a base directory ending in "App" or
        ' "App\" both yield "App\Temp\".
        If Not (ThePath.Chars(ThePath.Length - 1) = "\"c) Then
            ThePath = ThePath & "\"
        End If
        ThePath = ThePath & "Temp\"

        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        If Not (HelpPath.Chars(HelpPath.Length - 1) = "\"c) Then
            HelpPath = HelpPath & "\"
        End If
        ' The help file is expected beside the executable; btnHelp_Click reuses HelpPath, so it
        ' must be set before that button can work.
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        m_Status = False

        ' Binding dtParams to ugParams raises the grid's InitializeLayout, whose handler runs
        ' InitInternals and fills cboReturnType; the return-type lookup below depends on that list
        ' being filled.
        InitParameters()

        If m_Interface IsNot Nothing Then
            txtFunctionName.Text = m_Interface.FunctionName
        End If

        ' A blank name from the interface becomes "newFunction", the same default SyncParams
        ' applies.
        If txtFunctionName.Text = "" Then
            txtFunctionName.Text = "newFunction"
        End If

        'See if the current interface return value is in the list of returntypes
        'if it is displayed I dont want to display an empty string if it is something else?
        Dim ii As Integer = 0
        ' ii ends as the index of the matching item: with items Boolean, Char, String and
        ' ReturnType "String", the loop stops with ii = 2; without a match, isInList stays False.
        Dim isInList As Boolean = False
        For Each itm As String In Me.cboReturnType.Items
            If itm = m_Interface.ReturnType Then
                isInList = True
                Exit For
            Else
                ii = ii + 1
            End If
        Next

        ' An unknown return type falls back to the first list entry instead of leaving the box
        ' empty; any exception from the interface calls here is ignored and leaves the fields as
        ' they were.
        Try
            If isInList Then
                Me.cboReturnType.SelectedIndex = ii
            Else
                If cboReturnType.Items.Count > 0 Then
                    Me.cboReturnType.SelectedIndex = 0
                End If
            End If

            lblFunctionHeader.Text = m_Interface.GetFunctionHeader()
            editor.Text = m_Interface.Code()
            Me.m_Code = m_Interface.Code()
        Catch ex As Exception

        End Try

        ' Without a group list, "Default" is the only choice offered. In both branches a Nothing
        ' or blank current group becomes "Default", and the Nothing test must come first because
        ' Trim on Nothing would throw.
        If Not m_AllGroups Is Nothing Then
            For Each Group In m_AllGroups
                cboCategory.Items.Add(Group)
            Next

            If m_CurrentGroup Is Nothing Then
                m_CurrentGroup = "Default"
            End If

            If m_CurrentGroup.Trim = "" Then
                m_CurrentGroup = "Default"
            End If

            cboCategory.Text = m_CurrentGroup
        Else
            cboCategory.Items.Add("Default")

            If m_CurrentGroup Is Nothing Then
                m_CurrentGroup = "Default"
            End If

            If m_CurrentGroup.Trim = "" Then
                m_CurrentGroup = "Default"
            End If

            cboCategory.Text = m_CurrentGroup
        End If

        ' The format button is hidden on every load, so btnFormatCode_Click is reachable only if
        ' other code makes it visible.
        Me.btnFormatCode.Visible = False
    End Sub

#End Region

#Region "Members"

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' Reads the combo text, so a category typed by the user that is not in the list is returned as
    ''' typed.
    ''' </summary>
    Public ReadOnly Property GroupName() As String
        Get
            Return (cboCategory.Text)
        End Get
    End Property

    Public Property Mode() As CodeStoreItemModes
        Get
            Return m_Mode
        End Get
        Set(ByVal Value As CodeStoreItemModes)
            m_Mode = Value
        End Set
    End Property

    Public Property EvaluatorInterface() As CREvaluatorInterface
        Get
            Return m_Interface
        End Get
        Set(ByVal value As CREvaluatorInterface)
            m_Interface = value
            If m_Interface Is Nothing Then
                m_Interface = New CREvaluatorInterface
            End If
        End Set
    End Property


    ''' <summary>
    ''' Declares a parameter as a local variable in the editor header so intellisense knows its
    ''' type: var "amount" with type "Decimal" appends a CRLF, "Dim amount As Decimal" and another
    ''' CRLF. Each call appends, so the header must be rebuilt before a new set of calls; errors are
    ''' ignored.
    ''' </summary>
    Public Sub CreateCodeVar(ByVal var As String, ByVal UserCodedType As String)
        Try
            Me.tHeaderCode &= vbCrLf & "Dim " & var & " As " & UserCodedType & vbCrLf
            Me.editor.Document.HeaderText = Me.tHeaderCode

        Catch ex As Exception

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds tHeaderCode from scratch as m_ImportsString, the header template with its
    ''' class-name placeholder set to "Code", and a CRLF; tFooterCode is read from its own template.
    ''' ReadTextFile throws if either template file is absent beside the executable. Passing True
    ''' configures the resolver first, which also appends to m_ImportsString before the header uses
    ''' it.
    ''' </summary>
    Public Sub InitializeIntellisenseForVB(ByVal InitProjectResolver As Boolean)
        Dim tPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        If Not (tPath.Chars(tPath.Length - 1) = "\"c) Then
            tPath = tPath & "\"
        End If

        If InitProjectResolver Then
            ConfigureDotNetProjectResolver()
        End If

        Dim tClassName As String
        tClassName = "Code"

        Me.tHeaderCode = ReadTextFile(tPath & "tHeaderCode.txt")
        Me.tHeaderCode = Me.tHeaderCode.Replace("<CRP>CLASSNAME</CRP>", tClassName)
        Me.tHeaderCode = Me.m_ImportsString & Me.tHeaderCode & vbCrLf
        Me.tFooterCode = ReadTextFile(tPath & "tFooterCode.txt")

    End Sub

    ''' <summary>
    ''' Attaches the VB language to the editor document and lays out header, body and footer so the
    ''' user sees only m_Code while parsing covers the whole class. Call it after
    ''' InitializeIntellisenseForVB so the header and footer are current.
    ''' </summary>
    Public Sub ConfigureSyntaxEditorForVB()

        Dim tPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        If Not (tPath.Chars(tPath.Length - 1) = "\"c) Then
            tPath = tPath & "\"
        End If

        'Set up the language
        Me.language.ErrorDisplayEnabled = False

        Me.editor.Document.Language = Me.language

        Me.editor.Document.Filename = tPath & "tEvalCode.txt"
        Me.editor.Document.Text = Me.m_Code
        ' The extra CRLFs keep the user's first and last lines apart from the generated header and
        ' footer text.
        Me.editor.Document.HeaderText = Me.tHeaderCode & (vbCrLf)
        Me.editor.Document.FooterText = vbCrLf & Me.tFooterCode

        'NECESSARY FOR INTELLISENSE TO LOAD IMPORTS, OTHER PROJECTS
        Me.editor.Document.LanguageData = Me.dotNetProjectResolver
        'will reload the options/imports/references
        Me.editor.Document.Reparse()

    End Sub

    ''' <summary>
    ''' Points the resolver at a Cache folder under the base directory and adds mscorlib, then adds
    ''' assemblies named one per line in tIntellisenseLoads.txt. If that file exists the method
    ''' returns after reading it, even when reading fails, so the six default assemblies at the end
    ''' are added only when the file is absent.
    ''' </summary>
    Private Sub ConfigureDotNetProjectResolver()

        Dim tPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        If Not (tPath.Chars(tPath.Length - 1) = "\"c) Then
            tPath = tPath & "\"
        End If

        'The path to the Reference Cache directory.
        Dim cachePath As String = tPath & "Cache\"
        ' A failure to create the cache folder is ignored; the resolver is given the path either
        ' way.
        If Not System.IO.Directory.Exists(cachePath) Then
            Try
                System.IO.Directory.CreateDirectory(cachePath)
            Catch
            End Try
        End If

        Dim fs As System.IO.FileStream
        Dim sr As System.IO.StreamReader

        ' The constructor already creates the resolver; this guards against it having been
        ' replaced with Nothing.
        If Me.dotNetProjectResolver Is Nothing Then
            Me.dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver()
        End If

        Me.dotNetProjectResolver.CachePath = cachePath

        'don't bother to connect, just include references from MsCorLib
        Me.dotNetProjectResolver.AddExternalReferenceForMSCorLib()

        'next, include system assemblies
        If System.IO.File.Exists(tPath & "tIntellisenseLoads.txt") Then
            Try
                fs = New System.IO.FileStream(tPath & "tIntellisenseLoads.txt", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                sr = New System.IO.StreamReader(fs)

                Dim line As String

                'Read each line in the text file.
                Do While sr.Peek > 0
                    ' Blank lines are skipped. A name the resolver rejects is skipped without
                    ' adding its Imports line, so m_ImportsString lists only assemblies that
                    ' loaded.
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If line.Trim <> "" Then

                            Try
                                Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly(line)
                                Me.m_ImportsString &= "Imports " & line & vbCrLf
                            Catch ex As Exception
                                'just skip it if it does not add
                            End Try


                        End If
                    End If
                Loop
                Exit Sub
            Catch ex As Exception
                Exit Sub
            Finally
                If Not sr Is Nothing Then
                    sr.Close()
                    sr = Nothing
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try
        End If

        ' Defaults used only when tIntellisenseLoads.txt does not exist; each assembly gets a
        ' matching Imports line for the editor header.
        Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System")
        Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.IO")
        Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Data")
        Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Text")
        Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Collections")
        Me.dotNetProjectResolver.AddExternalReferenceForSystemAssembly("Microsoft.VisualBasic")

        Me.m_ImportsString &= "Imports System" & vbCrLf
        Me.m_ImportsString &= "Imports System.IO" & vbCrLf
        Me.m_ImportsString &= "Imports System.Data" & vbCrLf
        Me.m_ImportsString &= "Imports System.Text" & vbCrLf
        Me.m_ImportsString &= "Imports System.Collections" & vbCrLf
        Me.m_ImportsString &= "Imports Microsoft.VisualBasic" & vbCrLf

    End Sub

    ''' <summary>
    ''' Returns the whole file as one string, opened with FileShare.ReadWrite so another process can
    ''' keep it open. A missing file raises an exception naming the path, and read errors are
    ''' rethrown to the caller.
    ''' </summary>
    Public Function ReadTextFile(ByVal sFile As String) As String

        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim text As String = ""
        ReadTextFile = ""

        If System.IO.File.Exists(sFile) = False Then
            Throw New Exception("File not found [" & sFile & "]")
        End If

        Try
            fs = New System.IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            sr = New System.IO.StreamReader(fs)
            text = sr.ReadToEnd()

        Catch ex As Exception
            Throw ex
        Finally
            If sr IsNot Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        Return (text)

    End Function

    ''' <summary>
    ''' Returns the lines of tReferences.txt from the base directory, trimmed, with blank lines kept
    ''' as empty strings. A missing file gives an empty list; a read error returns whatever lines
    ''' were collected before it.
    ''' </summary>
    Public Function ReadLocalReferencesFile() As ArrayList
        Dim fs As System.IO.FileStream = Nothing
        Dim refs As New ArrayList
        Dim sr As System.IO.StreamReader = Nothing

        Try

            Dim tPath As String = System.AppDomain.CurrentDomain.BaseDirectory
            If Not (tPath.Chars(tPath.Length - 1) = "\"c) Then
                tPath = tPath & "\"
            End If
            Dim theFile As String = tPath & "tReferences.txt"
            If System.IO.File.Exists(theFile) Then
                Dim line As String
                Try
                    fs = New System.IO.FileStream(theFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    sr = New System.IO.StreamReader(fs)

                    'Read each line in the text file.
                    Do While sr.Peek > -1
                        line = sr.ReadLine
                        line = line.Trim
                        refs.Add(line)
                    Loop
                Catch ex As Exception
                    If refs Is Nothing Then
                        refs = New ArrayList
                    End If
                    Exit Try
                Finally
                    If sr IsNot Nothing Then
                        sr.Close()
                        sr = Nothing
                    End If
                    If fs IsNot Nothing Then
                        fs.Close()
                        fs = Nothing
                    End If
                End Try
            End If

        Catch ex As Exception

        End Try

        Return refs

    End Function

    ''' <summary>
    ''' Marks every key press as handled so the generated function header cannot be edited by
    ''' typing.
    ''' </summary>
    Private Sub lblFunctionHeader_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lblFunctionHeader.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Fills both the grid's "Types" value list and cboReturnType from the same VB data-type list,
    ''' so parameter types and return types offer identical choices. Errors are shown in a message
    ''' box instead of being raised; the finally block releases the list.
    ''' </summary>
    Private Sub InitInternals()
        Dim tolist As ArrayList = Nothing
        Dim i As Integer
        Dim [Structure] As FileStructure = New FileStructure

        Try


            Me.ugParams.DisplayLayout.ValueLists.Add("Types")
            tolist = [Structure].GetVBDataTypesList

            With Me.ugParams.DisplayLayout.ValueLists("Types").ValueListItems
                .Clear()

                Me.cboReturnType.Items.Clear()

                For i = 0 To tolist.Count - 1
                    .Add(tolist.Item(i))
                    Me.cboReturnType.Items.Add(tolist.Item(i))
                Next
            End With


            tolist.Clear()
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            tolist = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads one PARAM/TYPE row per interface parameter. When the interface has none, a single
    ''' blank row with type "String" is added so the grid always has a row to type into.
    ''' </summary>
    Private Sub InitParameters()
        If Not dtParams Is Nothing Then
            dtParams = Nothing
        End If
        dtParams = New DataTable("dtParams")
        Dim dr As DataRow

        Dim dcParam As DataColumn = New DataColumn("PARAM", GetType(String))
        Dim dcType As DataColumn = New DataColumn("TYPE", GetType(String))
        dtParams.Columns.Add(dcParam)
        dtParams.Columns.Add(dcType)

        Dim param As CREvalParam

        If Not m_Interface Is Nothing Then
            If Not m_Interface.Params Is Nothing Then

                For Each param In m_Interface.Params
                    dr = dtParams.NewRow()
                    dr("PARAM") = param.ParameterName
                    dr("TYPE") = param.ParameterType
                    dtParams.Rows.Add(dr)
                Next

            End If
        End If


        If dtParams.Rows.Count = 0 Then
            AddParameterRow()
        End If

        Me.ugParams.DataSource = dtParams

    End Sub

    ''' <summary>
    ''' Maps the VB type names offered in the lists to CLR types for the test-table columns:
    ''' "Integer" gives Int32, "Long" gives Int64, and any name not listed here, such as "Single",
    ''' gives Nothing.
    ''' </summary>
    Private Function StringToType(ByVal str As String) As System.Type
        Select Case str
            Case "Boolean"
                Return GetType(System.Boolean)
            Case "Char"
                Return GetType(System.Char)
            Case "String"
                Return GetType(System.String)
            Case "Short"
                Return GetType(System.Int16)
            Case "Integer"
                Return GetType(System.Int32)
            Case "Long"
                Return GetType(System.Int64)
            Case "Double"
                Return GetType(System.Double)
            Case "Decimal"
                Return GetType(System.Decimal)
            Case "DateTime"
                Return GetType(System.DateTime)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Builds a fresh table with one column per distinct parameter name, typed by StringToType,
    ''' plus a string ReturnValue column. Parameters are read from m_Interface, so SyncParams should
    ''' have run for grid edits to show here.
    ''' </summary>
    Private Sub InitTesting()
        'Do the columns and then test data

        If Not Me.dtTesting Is Nothing Then
            Me.dtTesting = Nothing
            Me.ugTest.DataSource = Nothing
        End If

        Me.dtTesting = New DataTable("dtTesting")
        Dim dc As DataColumn

        Dim param As CREvalParam
        Dim cIndex As Integer

        For Each param In m_Interface.Params
            If Not Me.dtTesting.Columns Is Nothing Then

                cIndex = -1
                ' IndexOf returns -1 for a name not yet present, so a duplicated parameter name
                ' produces only one column.
                cIndex = Me.dtTesting.Columns.IndexOf(param.ParameterName)

                'only add a column if it is not there
                If cIndex < 0 Then
                    dc = New DataColumn(param.ParameterName, StringToType(param.ParameterType))
                    Me.dtTesting.Columns.Add(dc)
                End If

            End If
        Next

        dc = New DataColumn("ReturnValue", GetType(String))
        Me.dtTesting.Columns.Add(dc)

        ' The table was just created, so this condition always holds and the test grid always
        ' starts with one blank row.
        If Me.dtTesting.Rows.Count = 0 Then
            AddTestingRow()
        End If

        Me.ugTest.DataSource = Me.dtTesting
        Me.ugTest.Refresh()

    End Sub

    ''' <summary>
    ''' New rows default to type "String" with an empty name; SyncParams drops the last row if it
    ''' stays blank.
    ''' </summary>
    Public Sub AddParameterRow()
        Dim dr As DataRow

        dr = dtParams.NewRow()
        dr("PARAM") = ""
        dr("TYPE") = "String"
        dtParams.Rows.Add(dr)
        Me.ugParams.Refresh()

    End Sub

    ''' <summary>
    ''' Only ReturnValue is set, leaving every parameter column DBNull; CreateEvalInputObject relies
    ''' on that to recognise and drop an untouched last row.
    ''' </summary>
    Public Sub AddTestingRow()
        Dim dr As DataRow

        dr = dtTesting.NewRow()

        dr("ReturnValue") = ""
        dtTesting.Rows.Add(dr)
        Me.ugTest.Refresh()

    End Sub

    ''' <summary>
    ''' Pushes return type, name and parameters from the form into m_Interface and regenerates the
    ''' editor header so each parameter is declared for intellisense. Parameters are cleared and
    ''' re-added, so the grid is the sole source after every sync.
    ''' </summary>
    Private Sub SyncParams()
        Dim dr As DataRow
        Dim val1 As String
        Dim val2 As String

        If Not Me.m_Interface Is Nothing Then
            m_Interface.ReturnType = cboReturnType.Text
        End If

        If txtFunctionName.Text = "" Then
            txtFunctionName.Text = "newFunction"
        End If
        If Not Me.m_Interface Is Nothing Then
            m_Interface.FunctionName = txtFunctionName.Text
            m_Interface.Params.Clear()
        End If

        Try
            'make sure we don't have a blank row
            If dtParams.Rows.Count > 0 Then
                dr = dtParams.Rows(dtParams.Rows.Count - 1)
                Try
                    val1 = CStr(dr("PARAM"))
                Catch ex As Exception
                    val1 = ""
                End Try
                Try
                    val2 = CStr(dr("TYPE"))
                Catch ex As Exception
                    val2 = ""
                End Try
                If val1 = "" Or val2 = "" Then
                    'ths is a blank row, remove it
                    dtParams.Rows.RemoveAt(dtParams.Rows.Count - 1)
                    ugParams.Refresh()
                End If
            End If
        Catch ex As Exception

        End Try

        ' Rebuilding the header from the template first means the Dim lines added below replace
        ' those from any earlier sync instead of piling up.
        InitializeIntellisenseForVB(False)
        ' Captured before ConfigureSyntaxEditorForVB rewrites the document, so the user's body
        ' text is restored unchanged.
        m_Code = editor.Text

        For Each dr In dtParams.Rows
            If dr("PARAM") IsNot Nothing Then
                If dr("TYPE") IsNot Nothing Then
                    If dr("PARAM") <> "" Then
                        If dr("TYPE") <> "" Then
                            Me.m_Interface.AddParameter(dr("PARAM"), dr("TYPE"))
                            CreateCodeVar(dr("PARAM"), dr("TYPE"))
                        End If
                    End If
                End If
            End If
        Next

        ' Applies the freshly built header, the footer and the saved body to the editor and
        ' reparses.
        ConfigureSyntaxEditorForVB()

        If Not m_Interface Is Nothing Then
            lblFunctionHeader.Text = m_Interface.GetFunctionHeader()
        End If

    End Sub

    ''' <summary>
    ''' Each of these four helpers leaves edit mode, moves to the first or last row, and re-enters
    ''' edit mode so the user can type at once; grid errors are ignored.
    ''' </summary>
    Public Sub ParamsGotoFirstRow()

        Try
            ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
            ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub ParamsGotoLastRow()

        Try

            ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
            ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub TestingGotoFirstRow()

        Try

            ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
            ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub TestingGotoLastRow()

        Try

            ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
            ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Splits the grid's client width equally among visible columns, for example 600 pixels over
    ''' PARAM and TYPE gives 300 each, and makes TYPE a drop-down restricted to the "Types" list. It
    ''' also runs InitInternals, which fills that list and cboReturnType.
    ''' </summary>
    Private Sub ugParams_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugParams.InitializeLayout

        Dim nWidth As Integer
        Dim nCols As Integer
        Dim Column As Infragistics.Win.UltraWinGrid.UltraGridColumn

        nWidth = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
        Call InitInternals()

        'Determine the number of visible columns
        nCols = 0
        For Each Column In e.Layout.Bands(0).Columns
            If Column.Hidden = False Then
                nCols = nCols + 1
            End If
        Next

        'Divide up the space equally between the visible columns
        For Each Column In e.Layout.Bands(0).Columns
            ' The width is assigned to every column, hidden ones included, but nCols counts only
            ' visible ones.
            Column.Width = nWidth / nCols
        Next

        e.Layout.Bands(0).Columns("PARAM").Header.Caption = "Parameter Name"

        e.Layout.Bands(0).Columns("PARAM").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("PARAM").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(214, 214, 214)

        e.Layout.Bands(0).Columns("PARAM").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("PARAM").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("TYPE").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        e.Layout.Bands(0).Columns("TYPE").Header.Caption = "Type"

        e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(214, 214, 214)

        e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        e.Layout.Bands(0).Columns("TYPE").ValueList = Me.ugParams.DisplayLayout.ValueLists("Types")

    End Sub

    ''' <summary>
    ''' Compiles without messages or the error dialog. On success, or if the user accepts the
    ''' errors, Status becomes True and the form closes; answering No keeps the form open for
    ''' editing.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If Me.CompileTheCode(False, False) Then
            m_Status = True
            Me.Close()
        Else

            If MsgBox("Compiler errors occured, continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Compiler Results") = MsgBoxResult.Yes Then
                m_Status = True
                Me.Close()
            End If

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Key values below 32 are control keys such as Backspace, Tab or Enter and are ignored. Any
    ''' other key in the last row, once its first cell (the parameter name) has text, appends a
    ''' blank row, so the grid grows as the user types.
    ''' </summary>
    Private Sub ugParams_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugParams.KeyUp

        If e.KeyValue < 32 Then
            Exit Sub
        End If

        If Not Me.ugParams.ActiveCell Is Nothing AndAlso ugParams.ActiveRow.Cells(0).Text <> "" Then
            If Not Me.ugParams.ActiveCell.Row.HasNextSibling Then
                'this is the last row
                Me.AddParameterRow()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Home, End, Left and Right jump to another cell only when the cell's whole text is selected,
    ''' or the cell is empty since 0 equals 0; otherwise the caret moves within the text as usual.
    ''' Up and Down always change rows.
    ''' </summary>
    Private Sub ugParams_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugParams.KeyDown

        Select Case (e.KeyValue)

            Case System.Windows.Forms.Keys.Home
                If ugParams.ActiveCell.SelLength = ugParams.ActiveCell.Text.Length Then
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow, False, False)
                    e.Handled = True
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case System.Windows.Forms.Keys.End
                If ugParams.ActiveCell.SelLength = ugParams.ActiveCell.Text.Length Then
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastCellInRow, False, False)
                    e.Handled = True
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case System.Windows.Forms.Keys.Up
                ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                e.Handled = True
                ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            Case System.Windows.Forms.Keys.Down
                ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                e.Handled = True
                ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            Case System.Windows.Forms.Keys.Right
                If ugParams.ActiveCell.SelLength = ugParams.ActiveCell.Text.Length Then
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell, False, False)
                    e.Handled = True
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case System.Windows.Forms.Keys.Left
                If ugParams.ActiveCell.SelLength = ugParams.ActiveCell.Text.Length Then
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
                    e.Handled = True
                    ugParams.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Called when tab index 0 is selected; guarantees the parameter grid shows at least one row.
    ''' </summary>
    Private Sub InitTabOne()
        If Not Me.dtParams Is Nothing Then
            If Not Me.dtParams.Rows Is Nothing Then
                If Me.dtParams.Rows.Count = 0 Then
                    Me.AddParameterRow()
                End If
            Else
                Me.AddParameterRow()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index 1 syncs parameters into the interface and editor; index 2 rebuilds the test table from
    ''' the interface, so it reflects the last sync.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        Select Case (Me.TabControl1.SelectedIndex)
            Case 0
                InitTabOne()
            Case 1
                SyncParams()
            Case 2
                InitTesting()
        End Select

    End Sub

    ''' <summary>
    ''' Same growth rule as the parameter grid; cell 0 is the first parameter column, or ReturnValue
    ''' when the function has no parameters.
    ''' </summary>
    Private Sub ugTest_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugTest.KeyUp
        If e.KeyValue < 32 Then
            Exit Sub
        End If

        If Not Me.ugTest.ActiveCell Is Nothing AndAlso ugTest.ActiveRow.Cells(0).Text <> "" Then
            If Not Me.ugTest.ActiveCell.Row.HasNextSibling Then
                'this is the last row
                Me.AddTestingRow()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same navigation rules as ugParams_KeyDown, applied to the test grid.
    ''' </summary>
    Private Sub ugTest_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugTest.KeyDown
        Select Case (e.KeyValue)

            Case System.Windows.Forms.Keys.Home
                If ugTest.ActiveCell.SelLength = ugTest.ActiveCell.Text.Length Then
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow, False, False)
                    e.Handled = True
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case System.Windows.Forms.Keys.End
                If ugTest.ActiveCell.SelLength = ugTest.ActiveCell.Text.Length Then
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastCellInRow, False, False)
                    e.Handled = True
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case System.Windows.Forms.Keys.Up
                ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                e.Handled = True
                ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            Case System.Windows.Forms.Keys.Down
                ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                e.Handled = True
                ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            Case System.Windows.Forms.Keys.Right
                If ugTest.ActiveCell.SelLength = ugTest.ActiveCell.Text.Length Then
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell, False, False)
                    e.Handled = True
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case System.Windows.Forms.Keys.Left
                If ugTest.ActiveCell.SelLength = ugTest.ActiveCell.Text.Length Then
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
                    e.Handled = True
                    ugTest.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Every test column gets a fixed width of 300 and the same gradient header style as the
    ''' parameter grid.
    ''' </summary>
    Private Sub ugTest_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugTest.InitializeLayout

        Dim Column As Infragistics.Win.UltraWinGrid.UltraGridColumn

        For Each Column In e.Layout.Bands(0).Columns
            Column.Width = 300

            e.Layout.Bands(0).Columns(Column.Index).Header.Appearance.BackColor = System.Drawing.Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns(Column.Index).Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns(Column.Index).Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump

        Next

    End Sub

    ''' <summary>
    ''' Sends the function and test rows to the server and waits for the reply. A reply carrying
    ''' eval inputs fills the test grid with results; one carrying a compile result marks the
    ''' interface invalid and shows the error dialog when there are errors or warnings. Timeouts and
    ''' other reply shapes show nothing.
    ''' </summary>
    Private Sub btnEvaluate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEvaluate.Click
        Dim cerrs As CompilerErrors
        Dim cpCommand As CRProcessCommand
        Dim cret As CompilationReturnObject

        Dim inputs As CREvalInputs = CreateEvalInputObject()


        Dim sm As CRSimpleMessage
        Dim dlgWaitForEval As New CRSendAndWaitForm(m_Conn, m_ServerWaitTime)

        cpCommand = New CRProcessCommand("ADMIN_EVALUATEEVALCODE", CRProcessCommand.CRCommandState.Request)
        cpCommand.ObjectToProcess = inputs

        dlgWaitForEval.SendObject = cpCommand
        dlgWaitForEval.SendOnShowDialog = True
        dlgWaitForEval.ExpectedReturnCommand = "PROCESSEVALUATEEVALCODE"
        ' ShowDialog sends the request on show and returns when the expected reply command arrives
        ' or the wait time runs out.
        dlgWaitForEval.ShowDialog()

        If dlgWaitForEval.TimedOutFlag <> True Then
            If Not dlgWaitForEval.ReturnObject Is Nothing Then

                If TypeOf (dlgWaitForEval.ReturnObject) Is CRProcessCommand Then

                    If TypeOf (CType(dlgWaitForEval.ReturnObject, CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then

                        sm = CType(CType(dlgWaitForEval.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)

                        If TypeOf (sm.Obj) Is CREvaluator.CREvaluationCode.CREvalInputs Then
                            LoadTestResults(CType(sm.Obj, CREvalInputs).TestCollection)
                        ElseIf TypeOf (sm.Obj) Is PelreTo.PririRia.CompilationReturnObject Then



                            cret = CType(sm.Obj, PelreTo.PririRia.CompilationReturnObject)

                            If Not cret.CompileErrors Is Nothing Then

                                ' Warnings count the same as errors here, so code that compiles
                                ' with warnings is still marked invalid.
                                If cret.CompileErrors.HasErrors Or cret.CompileErrors.HasWarnings Then
                                    Me.m_Interface.IsValid = False

                                    cerrs = New CompilerErrors
                                    cerrs.ErrorsDataSource = cret.CompileErrors
                                    cerrs.Output = cret.Output
                                    cerrs.Code = cret.TheCode
                                    cerrs.ShowDialog()
                                    cerrs.Dispose()
                                Else
                                    Me.m_Interface.IsValid = True
                                End If
                            Else

                                If cret.Status = "ERROR" Then

                                    ' A "Member not found." error from the server is reported as a
                                    ' missing test value, asking the user to fill in every
                                    ' parameter.
                                    If InStr(cret.AdditionalMessages, "Member not found.") > 0 Then
                                        MsgBox("Parameter not found, please enter data into all parameters for testing", MsgBoxStyle.Information, "Error")
                                    Else
                                        MsgBox(cret.AdditionalMessages, MsgBoxStyle.Information, "Error")
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' The wait dialog is reset, unhooked and disposed after every request, whatever the
        ' outcome.
        dlgWaitForEval.Reset(m_Conn, m_ServerWaitTime)
        dlgWaitForEval.UnHookEvents()
        dlgWaitForEval.Dispose()

        dlgWaitForEval = Nothing
        cerrs = Nothing
        cret = Nothing
        sm = Nothing
        cpCommand = Nothing

    End Sub

    ''' <summary>
    ''' Returns True only when the server replies with a compile result whose error collection has
    ''' neither errors nor warnings; timeouts and unexpected replies leave IsCompiled at its default
    ''' False. ShowMessages controls the success box and ShowCompilerErrors the error dialog; the OK
    ''' button passes False for both.
    ''' </summary>
    Private Function CompileTheCode(ByVal ShowMessages As Boolean, ByVal ShowCompilerErrors As Boolean) As Boolean
        Dim cerrs As CompilerErrors
        Dim cpCommand As CRProcessCommand
        Dim cret As CompilationReturnObject

        Dim inputs As CREvalInputs = CreateEvalInputObject()

        Dim IsCompiled As Boolean

        Dim sm As CRSimpleMessage
        Dim dlgWaitForSave As New CRSendAndWaitForm(m_Conn, m_ServerWaitTime)

        cpCommand = New CRProcessCommand("ADMIN_COMPILEEVALCODE", CRProcessCommand.CRCommandState.Request)
        cpCommand.ObjectToProcess = inputs

        dlgWaitForSave.SendObject = cpCommand
        dlgWaitForSave.SendOnShowDialog = True
        dlgWaitForSave.ExpectedReturnCommand = "PROCESSCOMPILEEVALCODE"
        dlgWaitForSave.ShowDialog()

        If dlgWaitForSave.TimedOutFlag <> True Then
            If Not dlgWaitForSave.ReturnObject Is Nothing Then

                If TypeOf (dlgWaitForSave.ReturnObject) Is CRProcessCommand Then

                    If TypeOf (CType(dlgWaitForSave.ReturnObject, CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                        sm = CType(CType(dlgWaitForSave.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)

                        If TypeOf (sm.Obj) Is PelreTo.PririRia.CompilationReturnObject Then


                            cret = CType(sm.Obj, PelreTo.PririRia.CompilationReturnObject)

                            If Not cret.CompileErrors Is Nothing Then

                                If cret.CompileErrors.HasErrors Or cret.CompileErrors.HasWarnings Then
                                    IsCompiled = False
                                    Me.m_Interface.IsValid = False

                                    If ShowCompilerErrors Then
                                        cerrs = New CompilerErrors
                                        cerrs.ErrorsDataSource = cret.CompileErrors
                                        cerrs.Output = cret.Output
                                        cerrs.Code = cret.TheCode
                                        cerrs.ShowDialog()
                                        cerrs.Dispose()
                                    End If

                                Else
                                    IsCompiled = True
                                    Me.m_Interface.IsValid = True
                                    If (ShowMessages) Then
                                        MsgBox("Function successfully compiled and replicated to the server", MsgBoxStyle.Information, "Compiler Results")
                                    End If
                                End If
                            Else
                                IsCompiled = False
                                If Not cret Is Nothing Then
                                    If cret.Status = "ERROR" Then
                                        MsgBox(cret.AdditionalMessages, MsgBoxStyle.Information, "Error")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        dlgWaitForSave.Reset(m_Conn, m_ServerWaitTime)
        dlgWaitForSave.UnHookEvents()
        dlgWaitForSave.Dispose()

        dlgWaitForSave = Nothing
        cerrs = Nothing
        cret = Nothing
        sm = Nothing
        cpCommand = Nothing

        Return (IsCompiled)

    End Function

    ''' <summary>
    ''' Copies the form fields into m_Interface and runs SyncParams, so the interface matches the
    ''' grids and editor before sending. It then turns each test row into a collection of name/value
    ''' pairs, leaving out ReturnValue.
    ''' </summary>
    Private Function CreateEvalInputObject() As CREvalInputs

        Me.m_Interface.Code = editor.Text
        Me.m_Interface.GroupName = Me.cboCategory.Text
        Me.m_Interface.FunctionName = Me.txtFunctionName.Text
        Me.m_Interface.ReturnType = Me.cboReturnType.Text

        SyncParams()

        Dim inputs As New CREvalInputs
        inputs.EvalInterface = Me.m_Interface


        'check to see if last row is blank, remove it if so

        Dim dr As DataRow
        Dim dc As DataColumn

        If Not dtTesting Is Nothing Then
            If Not dtTesting.Rows Is Nothing Then
                If dtTesting.Rows.Count > 0 Then
                    dr = dtTesting.Rows(dtTesting.Rows.Count - 1)
                    Dim delete As Boolean = False
                    For Each dc In dtTesting.Columns
                        ' Caption is compared because it defaults to the column name when not set,
                        ' which is the case for every column InitTesting creates.
                        If dc.Caption <> "ReturnValue" Then
                            ' A DBNull in any parameter column of the last row marks it as
                            ' untouched, as AddTestingRow leaves it, and the row is dropped. With
                            ' two parameters and values only in the first, that row is still
                            ' dropped.
                            If IsDBNull(dr(dc.Caption)) Then
                                delete = True
                                Exit For
                            End If
                        End If
                    Next
                    If delete Then
                        dtTesting.Rows.RemoveAt(dtTesting.Rows.Count - 1)
                        ugTest.Refresh()
                    End If
                End If
            End If
        End If

        Dim ep As CREvalParam
        Dim epc As CREvalParamCollection

        ' If the test tab was never opened, dtTesting is Nothing and an empty test collection is
        ' sent.
        Dim tc As New CREvalTestDataCollection
        If Not dtTesting Is Nothing Then
            If Not dtTesting.Rows Is Nothing Then
                If dtTesting.Rows.Count > 0 Then
                    For Each dr In dtTesting.Rows
                        epc = New CREvalParamCollection
                        For Each dc In dtTesting.Columns
                            If dc.Caption <> "ReturnValue" Then
                                ep = New CREvalParam
                                ep.ParameterName = dc.Caption
                                ep.TestValue = dr(dc.Caption)
                                epc.Add(ep)
                            End If

                        Next
                        tc.Add(epc)
                    Next
                End If
            End If
        End If

        inputs.TestCollection = tc

        Return (inputs)

    End Function

    ''' <summary>
    ''' Replaces all test rows with the server's results. Each result parameter name must match an
    ''' existing column; on failure the rows added so far remain and the error is shown as a
    ''' message.
    ''' </summary>
    Private Sub LoadTestResults(ByVal ResultCollection As CREvalTestDataCollection)

        Dim dr As DataRow
        Dim tItem As CREvalParam
        Dim tCol As CREvalParamCollection

        Me.dtTesting.Rows.Clear()

        Try
            For Each tCol In ResultCollection
                dr = dtTesting.NewRow

                For Each tItem In tCol
                    dr(tItem.ParameterName) = tItem.TestValue
                Next

                dr("ReturnValue") = tCol.ReturnValue
                dtTesting.Rows.Add(dr)
            Next

        Catch ex As Exception
            MsgBox(ParseException(ex))
        Finally
            dr = Nothing
            tCol = Nothing
            tItem = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Joins the exception message and the message of its direct inner exception only: "Outer" with
    ''' inner "Inner" gives "Outer", CRLF, " [Inner]". Nothing gives an empty string.
    ''' </summary>
    Public Shared Function ParseException(ByVal Ex As Exception) As String

        'Parses Ex Messages and Ex.InnerException Messages

        Dim ret As String = ""
        Dim nl As String = (ChrW(13) & ChrW(10))
        ParseException = ""

        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                ret = Ex.Message
            End If

            If Not Ex.InnerException Is Nothing Then
                ret &= nl & " [" & Ex.InnerException.Message & "]"
            End If
        End If

        ParseException = ret

    End Function


    ''' <summary>
    ''' Unlike OK, this reports success and shows the error dialog, and the form stays open either
    ''' way.
    ''' </summary>
    Private Sub btnCompile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        Call CompileTheCode(True, True)
    End Sub

    ''' <summary>
    ''' Opens the "CodeStore.htm" topic of the help file with the shared owner form as parent; any
    ''' failure, such as a missing file, is ignored.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New System.Windows.Forms.Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable

            System.Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", System.Windows.Forms.HelpNavigator.Topic, "CodeStore.htm")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Passes the editor text through PrettyCode and writes TextOut back; blank text is left alone,
    ''' and on any exception the text saved in ret is restored.
    ''' </summary>
    Private Sub btnFormatCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormatCode.Click
        Dim ppc As ValteTia.CylaVo

        Dim ret As String = editor.Text

        Try

            If editor.Text.Trim <> "" Then
                ppc = New ValteTia.CylaVo
                ppc.TextIn = editor.Text
                ppc.PrettyCode()
                editor.Text = ppc.TextOut.ToString

                ppc = Nothing
            End If


        Catch ex As Exception
            editor.Text = ret
        End Try


    End Sub
End Class
End Namespace
