' Provides a modal editor for stored procedure source on three database kinds, chosen by the
' runtime type of the icon passed in: TDSPCRObjectIcon, DB2SPCRObjectIcon or NZSPCRObjectIcon.
' Every server exchange follows one pattern. It builds a CRProcessCommand holding a
' CRSimpleMessage whose UDF fields carry schema, name and code, and hands it to a
' CRSendAndWaitForm along with the expected reply command. It shows that form modally and accepts
' the reply only if it did not time out and carries the expected payload type, then resets,
' unhooks and disposes the form. On load the job's parameters are fetched and substituted into the
' schema box and the connect string before any later request uses them. Callers may adapt the
' editor with SetupForSQLOnlyEditing, InitializeIntellisense and ConfigureSyntaxEditorForSQL, and
' read SQLCode, Database, ProcedureName and Status after the dialog closes.
Imports WizardBase
Imports CRCommand
Imports CRPackager
Imports LanraTor.LanraTor
Imports PelreTo.PririRia
Imports ActiproSoftware.SyntaxEditor
Imports System.IO
Imports System.Collections.Generic
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports ActiproSoftware.SyntaxEditor.Addons.Common.Dom
Namespace AldaZo
Public Class SQLEditorDialog
    ''' <summary>
    ''' True only after OK is pressed; Load and Cancel set it to False, so closing the window any
    ''' other way leaves it False for the caller.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' Reused to build every CRSendAndWaitForm in this class and passed to Reset before each of
    ''' those forms is disposed.
    ''' </summary>
    Private m_ServerConnection As SmartConnection
    ''' <summary>
    ''' Wait time passed with the connection to every wait form and to the parameter function object
    ''' in Load.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    ''' <summary>
    ''' Sent as the message body of every procedure request; Load may rewrite it with job parameter
    ''' values, so requests made after Load use the substituted text.
    ''' </summary>
    Private m_ConnectString As String
    ''' <summary>
    ''' Filled by ValidateSP; recreated when Nothing and cleared on each validation, so it holds
    ''' only the latest run's warnings.
    ''' </summary>
    Private m_ValidationErrors As ArrayList
    ''' <summary>
    ''' Job context; when Nothing, Load skips the parameter lookup and the connect string and schema
    ''' are used as given.
    ''' </summary>
    Private m_JobWorld As CRJobWorld
    ''' <summary>
    ''' Its runtime type selects the database-specific request and reply commands, and its
    ''' ParameterValues receives the edits made in the parameter form.
    ''' </summary>
    Private m_Object As CRObjectIcon

    ''dotNetProjectResolver is used for intellisense. A DotNet resolver can be passed directly to the language.
    ''See SyntaxEditor's help for more information.
    Private dotNetProjectResolver As DotNetProjectResolver


    ''' <summary>
    ''' Only stores the arguments; the server round trip for parameters happens later in Load. The
    ''' resolver is created here, so ConfigureSyntaxEditorForSQL has one to attach even if
    ''' InitializeIntellisense is never called.
    ''' </summary>
    Public Sub New(ByVal Obj As CRObjectIcon, ByVal ConnectString As String, ByVal JobWorld As CRJobWorld, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_ServerConnection = conn
        m_ServerWaitTime = WaitTime
        m_ConnectString = ConnectString
        m_ValidationErrors = New ArrayList
        m_JobWorld = JobWorld
        m_Object = Obj

        dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver()
    End Sub

    Private Sub SQLEditorDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Params As CRParametersCollection
        Dim pf As CRParameterFunctions
        Dim ScreenWidth As Integer
        Dim ScreenHeight As Integer

        ' Reset on every load so a reused dialog instance starts out as not confirmed.
        m_Status = False

        txtSQL.Select()
        '* Get the screen resolution to set the size of the Config window
        ScreenWidth = Screen.PrimaryScreen.Bounds.Width
        ScreenHeight = Screen.PrimaryScreen.Bounds.Height

        '* Set the size of this form based on the screen size. (For High Resolution screens)
        Me.Width = ScreenWidth * 0.8
        ' The form is sized to 80 percent of the primary screen, centred horizontally and placed a
        ' quarter of the spare height from the top. For 1920x1080 this gives 1536x864 at Left 192
        ' and Top 54.
        Me.Height = ScreenHeight * 0.8
        Me.Left = (ScreenWidth - Me.Width) / 2
        Me.Top = (ScreenHeight - Me.Height) / 4

        '* Apply parameters to the database and connect string
        If m_JobWorld IsNot Nothing Then
            ' GetJobParameters shows its own modal wait form and rethrows failures. Nothing here
            ' means a timeout or an unexpected reply, and then the schema and connect string stay
            ' as given.
            Params = GetJobParameters(m_JobWorld)
            If Params IsNot Nothing Then
                pf = New CRParameterFunctions(m_JobWorld.ParameterFileName, m_ServerWaitTime)
                pf.Parameters = Params
                ' The schema box is only substituted when a caller filled it before the dialog was
                ' shown; an empty value is left alone.
                If txtSchema.Text <> "" Then
                    txtSchema.Text = pf.Replace(txtSchema.Text)
                End If
                ' Rewritten in place, so every later compile, list or code request in this dialog
                ' sends the substituted connect string.
                m_ConnectString = pf.Replace(m_ConnectString)
            End If
        End If
    End Sub

    Public Property Status() As Boolean
        '* Returns true if the sql definition was successful.
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    Public Property SQLCode() As String
        '* The SQL code with which the user provided
        Get
            Return txtSQL.Text
        End Get
        Set(ByVal value As String)
            txtSQL.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the schema box, so the value read after the dialog closes includes any parameter
    ''' substitution done in Load.
    ''' </summary>
    Public Property Database() As String
        '* The database (or owner) where the stored procedure will be created
        Get
            Return txtSchema.Text
        End Get
        Set(ByVal value As String)
            txtSchema.Text = value
        End Set
    End Property

    Public Property ProcedureName() As String
        '* The name of the stored procedure being created
        Get
            Return txtProcedureName.Text
        End Get
        Set(ByVal value As String)
            txtProcedureName.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Only gives the resolver its cache location; call it before ConfigureSyntaxEditorForSQL so
    ''' the resolver attached there already has its CachePath set.
    ''' </summary>
    Public Sub InitializeIntellisense()
        ConfigureDotNetProjectResolver()
    End Sub

    ''' <summary>
    ''' Hides the schema and name fields and the compile, definition and parameter buttons, so none
    ''' of the stored-procedure server requests can be started. OK, Cancel, file and clipboard
    ''' buttons stay available.
    ''' </summary>
    Public Sub SetupForSQLOnlyEditing()
        lblDatabase.Visible = False
        txtSchema.Visible = False
        lblProcedureName.Visible = False
        txtProcedureName.Visible = False
        btnCompile.Visible = False
        btnGetSPDefinition.Visible = False
        btnParameterInfo.Visible = False

        ' Shrinks the top panel to 35 pixels to take back the space of the hidden controls.
        pnlTopPanel.Height = 35
    End Sub

    Public Sub ConfigureSyntaxEditorForSQL()
        Dim CurrentDirectory As String
        Try
            'Sets the current document's language.
            CurrentDirectory = System.AppDomain.CurrentDomain.BaseDirectory
            ' BaseDirectory may or may not end with a backslash; adding one only when it is
            ' missing lets file names be appended directly, e.g. "C:\App" becomes "C:\App\".
            If CurrentDirectory(CurrentDirectory.Length - 1) <> "\" Then
                CurrentDirectory = CurrentDirectory & "\"
            End If
            ' Points the editor document at a file in the application directory.
            txtSQL.Document.Filename = CurrentDirectory + "SQLDMLParserCache.txt"
            ' Loads the language definition from an XML file next to the executable; if loading
            ' throws, the remaining steps are skipped and the message is shown.
            txtSQL.Document.LoadLanguageFromXml(CurrentDirectory + "tSQLLanguagePrePostDML.xml", 0)
            ' The resolver is attached after the language is loaded, so the Reparse that follows
            ' runs with both in place.
            txtSQL.Document.LanguageData = dotNetProjectResolver
            txtSQL.Document.Reparse()
        Catch ex As Exception
            ' Errors are reported rather than rethrown, so the dialog can still be used for plain
            ' text editing.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Configures the DotNet language support with a project resolver for intellisense support
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConfigureDotNetProjectResolver()
        Dim CurrentDirectory As String
        Dim CacheDirectory As String

        Try
            CurrentDirectory = System.AppDomain.CurrentDomain.BaseDirectory
            If CurrentDirectory(CurrentDirectory.Length - 1) <> "\" Then
                CurrentDirectory = CurrentDirectory & "\"
            End If

            'Creates the cache directory if required.
            CacheDirectory = CurrentDirectory & "Cache\"
            ' The cache folder lives under the application directory; a failure to create it is
            ' swallowed, and CachePath is still set to that path below.
            If Not Directory.Exists(CacheDirectory) Then
                Try
                    Directory.CreateDirectory(CacheDirectory)
                Catch 'We may not have permission to create the directory
                End Try
            End If

            'Creates the DotNetProjectResolver if required.
            If dotNetProjectResolver Is Nothing Then
                ' The constructor normally creates the resolver already; this guard only acts if
                ' the field has been set to Nothing.
                dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver()
            End If


            'Set the location of the cache
            dotNetProjectResolver.CachePath = CacheDirectory
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Success is recorded before closing; callers read Status after ShowDialog returns.
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    Private Sub btnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCut.Click
        ' The clipboard actions work on the editor's currently selected view.
        txtSQL.SelectedView.CutToClipboard()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        txtSQL.SelectedView.CopyToClipboard()
    End Sub

    Private Sub btnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPaste.Click
        txtSQL.SelectedView.PasteFromClipboard()
    End Sub

    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        Dim SendAndWait As CRSendAndWaitForm = Nothing
        Dim Cmd As CRProcessCommand
        Dim sMsg As CRSimpleMessage
        Dim ReturnData As DataTable = Nothing
        Dim ValidationMessages As String
        Dim validationError As String
        Dim MessageSeparator As String = vbCrLf
        Dim RowCount As Integer = 0
        Dim Compiled As Boolean = False

        '* Validate fields before running the SP
        If Not ValidateSP() Then
            '* Only display validation errors from when a reason why we would not attempt a compile
            '* as opposed to the scenario where we do not anticipate errors during the compile of
            '* a stored procedure
            If m_ValidationErrors Is Nothing Then
                m_ValidationErrors = New ArrayList
            End If
            ' The list is recreated if missing and only shown when it holds entries, in which case
            ' the handler returns before any server call.
            If m_ValidationErrors.Count > 0 Then
                For Each validationError In m_ValidationErrors
                    ' ValidationMessages starts as Nothing, and VB string concatenation treats
                    ' Nothing as empty, so the first warning starts the text.
                    ValidationMessages = ValidationMessages & validationError & MessageSeparator
                Next
                MsgBox(ValidationMessages, MsgBoxStyle.Exclamation, "Validation")
                Exit Sub 'If errors exist, just display them. Don't head back to the server.
            End If
        End If

        Try
            ' The wait form is created before the type checks so the Finally below can dispose it
            ' on every path.
            SendAndWait = New CRSendAndWaitForm(m_ServerConnection, m_ServerWaitTime)
            ' Teradata sends schema, name and code in UDF1 to UDF3, NODROP in UDF4 and the
            ' canonical name in UDF5. For example, schema "SALES" and name "P1" send "SALES.P1".
            If TypeOf m_Object Is TDSPCRObjectIcon Then
                '* Teradata stored Procedure
                Cmd = New CRProcessCommand("ADMIN_REQUESTCREATETERADATAPROCEDURE", CRProcessCommand.CRCommandState.Send)
                sMsg = New CRSimpleMessage(m_ConnectString)
                sMsg.UDF1 = txtSchema.Text
                sMsg.UDF2 = txtProcedureName.Text
                sMsg.UDF3 = txtSQL.Text
                sMsg.UDF4 = "NODROP" 'When compiling in GUI, don't drop procedure
                sMsg.UDF5 = BuildCanonicalProcedureName()
            End If
            If TypeOf m_Object Is DB2SPCRObjectIcon Then
                '* DB2 stored Procedure
                Cmd = New CRProcessCommand("ADMIN_REQUESTCREATEDB2PROCEDURE", CRProcessCommand.CRCommandState.Send)
                sMsg = New CRSimpleMessage(m_ConnectString)
                sMsg.UDF1 = txtSchema.Text
                sMsg.UDF2 = txtProcedureName.Text
                sMsg.UDF3 = txtSQL.Text
                ' DB2 differs from the Teradata request only in the command name and in sending
                ' DROP in UDF4.
                sMsg.UDF4 = "DROP" 'When compiling in GUI, just drop any previous SP this a procedure with the same name on the same schema
                sMsg.UDF5 = BuildCanonicalProcedureName()
            End If
            If TypeOf m_Object Is NZSPCRObjectIcon Then
                '* Netezza stored Procedure
                Cmd = New CRProcessCommand("ADMIN_REQUESTCREATEOLEDBPROCEDURE", CRProcessCommand.CRCommandState.Send)
                sMsg = New CRSimpleMessage(m_ConnectString)
                ' Netezza takes the schema from a dotted procedure name instead of the schema box.
                ' "SALES.P1" gives UDF1 "SALES" and UDF2 "P1", while "P1" alone gives UDF1 "*".
                ' Any segment after a second dot is not sent.
                If InStr(txtProcedureName.Text, ".") > 0 Then
                    Dim splitProcedureName() As String = txtProcedureName.Text.Split(".")
                    sMsg.UDF1 = splitProcedureName(0) 'Schema name
                    sMsg.UDF2 = splitProcedureName(1) 'Procedure Name
                Else
                    sMsg.UDF1 = "*" 'Schema name
                    sMsg.UDF2 = txtProcedureName.Text 'Procedure Name
                End If
                sMsg.UDF3 = txtSQL.Text
                sMsg.UDF4 = "NODROP" 'When compiling in GUI, don't drop procedure
                ' UDF5 carries the name exactly as typed, not the trimmed canonical form used by
                ' the other two types.
                sMsg.UDF5 = txtProcedureName.Text
            End If
            ' If m_Object is none of the three types, Cmd is still Nothing here and this line
            ' throws; the Catch then reports the exception in a message box.
            Cmd.ObjectToProcess = sMsg
            SendAndWait.SendObject = Cmd
            SendAndWait.SendOnShowDialog = True
            ' Each expected reply name pairs with the request chosen above for the same icon type.
            If TypeOf m_Object Is TDSPCRObjectIcon Then
                SendAndWait.ExpectedReturnCommand = "PROCESSCREATETERADATAPROCEDURE"
            End If
            If TypeOf m_Object Is DB2SPCRObjectIcon Then
                SendAndWait.ExpectedReturnCommand = "PROCESSCREATEDB2PROCEDURE"
            End If
            If TypeOf m_Object Is NZSPCRObjectIcon Then
                SendAndWait.ExpectedReturnCommand = "PROCESSCREATEOLEDBPROCEDURE"
            End If
            ' With SendOnShowDialog set, showing the form sends the command, and this call blocks
            ' until the wait form closes.
            SendAndWait.ShowDialog()

            'Do not print a message if nothing is returned by the server.
            If Not SendAndWait.TimedOutFlag AndAlso _
               SendAndWait.ReturnObject IsNot Nothing AndAlso _
               TypeOf (SendAndWait.ReturnObject) Is CRProcessCommand AndAlso _
             TypeOf (CType(SendAndWait.ReturnObject, CRProcessCommand)).ObjectToProcess Is DataTable Then
                ' Reached only for a reply that did not time out and is a CRProcessCommand
                ' carrying a DataTable; anything else leaves RowCount at 0 and shows no message.
                ReturnData = CType(CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess, DataTable)
                If ReturnData IsNot Nothing AndAlso _
                   ReturnData.Rows IsNot Nothing Then
                    RowCount = ReturnData.Rows.Count
                End If
                ' An empty table is reported as success; when rows come back no message is shown
                ' here, and RowCount drives the parameter step below.
                If RowCount = 0 Then
                    MsgBox("The stored procedure compiled successfully.", MsgBoxStyle.Information, "Compiler results")
                End If
            End If

        Catch ex As Exception
            ' Compiled becomes True only when the send throws, so it marks a failed attempt and
            ' blocks the parameter step.
            Compiled = True
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally
            '* Dispose of the form via the reset process
            If SendAndWait IsNot Nothing Then
                ' Each wait form in this class ends with the same sequence: Reset with the
                ' connection and wait time, then UnHookEvents, then Dispose.
                SendAndWait.Reset(m_ServerConnection, m_ServerWaitTime)
                SendAndWait.UnHookEvents()
                SendAndWait.Dispose()
                SendAndWait = Nothing
            End If
        End Try

        '* Auto fill the parameters if any exist in the compiled Stored Procedure
        '* Only do this if there were no compilation errors as there will be no parameters
        '* in the database for the stored procedure to parse out.
        Try
            ' Opens the parameter handler only when no exception occurred and the reply table had
            ' rows, reusing this click's sender and arguments. For example, 3 rows and no
            ' exception open the parameter form, while 0 rows only show the success message.
            If Not Compiled And RowCount > 0 Then
                '* Proceed with auto filling fields assuming no compilation error
                btnParameterInfo_Click(sender, e)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        End Try

    End Sub

    '* Verification that the fields are filled in
    Private Function ValidateSP() As Boolean
        Dim procName As String = ""
        Dim tableName As String = ""
        Dim schemaName As String = ""
        Dim dbName As String = ""

        If m_ValidationErrors Is Nothing Then
            m_ValidationErrors = New ArrayList
        End If
        ' Cleared on each call so warnings do not pile up across repeated compiles.
        m_ValidationErrors.Clear()

        'Validate that procedure name is filled in 
        If txtProcedureName.Text.Trim() = "" Then
            ' Whitespace-only names count as empty and produce this warning.
            m_ValidationErrors.Add("Warning: The procedure name field is empty. It should be filled in and match the name of the procedure in code")
        End If

        ' Returns True whatever was recorded; the warning stays in m_ValidationErrors without the
        ' function itself reporting failure.
        Return True
    End Function

    Private Function GetJobParameters(ByVal jw As CRJobWorld) As CRParametersCollection
        Dim scmd As CRProcessCommand
        Dim CRSendAndWait As CRSendAndWaitForm = Nothing
        Dim Params As CRParametersCollection = Nothing
        Dim sMsg As CRSimpleMessage
        Try
            CRSendAndWait = New CRSendAndWaitForm(m_ServerConnection, m_ServerWaitTime)
            ' Asks for all of the job's parameters; the message body is the job's parameter file
            ' name and UDF1 is its app domain name.
            scmd = New CRProcessCommand("ADMIN_REQUESTALLPARAMETERS", CRProcessCommand.CRCommandState.Send)
            sMsg = New CRSimpleMessage(jw.ParameterFileName)
            sMsg.UDF1 = jw.AppDomainName

            scmd.ObjectToProcess = sMsg
            CRSendAndWait.SendObject = scmd
            CRSendAndWait.SendOnShowDialog = True
            CRSendAndWait.ExpectedReturnCommand = "PROCESSALLJOBPARAMETERS"
            CRSendAndWait.ShowDialog()
            ' The collection is taken only from a reply that did not time out and is a
            ' CRProcessCommand carrying a CRParametersCollection; otherwise Params stays Nothing.
            If Not CRSendAndWait.TimedOutFlag AndAlso _
               CRSendAndWait.ReturnObject IsNot Nothing AndAlso _
                TypeOf (CRSendAndWait.ReturnObject) Is CRProcessCommand AndAlso _
                TypeOf (CType(CRSendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess) Is CRParametersCollection Then
                Params = CType(CType(CRSendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess, CRParametersCollection)
            End If
        Catch ex As Exception
            ' Failures reach the caller only after Finally has disposed the wait form.
            Throw ex
        Finally
            '* Dispose of the form via the reset process
            If CRSendAndWait IsNot Nothing Then
                CRSendAndWait.Reset(m_ServerConnection, m_ServerWaitTime)
                CRSendAndWait.UnHookEvents()
                CRSendAndWait.Dispose()
                CRSendAndWait = Nothing
            End If
        End Try
        Return Params
    End Function

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        'Opens a file selection window and returns a file name if selected
        Dim openSQLFileDialog As OpenFileDialog = New OpenFileDialog
        Dim tempSQL As String = ""
        Dim s As IO.FileStream
        Dim sr As IO.StreamReader
        ' Declared so that the bare "Catch ex" below assigns into this local instead of declaring
        ' a new variable.
        Dim ex As Exception
        Try

            openSQLFileDialog.Filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All files (*.*)|*.*"
            ' FilterIndex is 1-based, so the .sql filter is preselected.
            openSQLFileDialog.FilterIndex = 1
            openSQLFileDialog.RestoreDirectory = True
            ' The dialog rejects names of missing files before this code tries to open them.
            openSQLFileDialog.CheckFileExists = True

            If openSQLFileDialog.ShowDialog() = DialogResult.OK Then
                ' StreamReader without an explicit encoding reads UTF-8 and switches only if the
                ' file starts with a byte order mark.
                s = New System.IO.FileStream(openSQLFileDialog.FileName, System.IO.FileMode.Open)
                sr = New System.IO.StreamReader(s)
                tempSQL = sr.ReadToEnd()
                ' ReadToEnd returns an empty string rather than Nothing for an empty file, so an
                ' empty file still goes through the overwrite logic and can clear the editor.
                If tempSQL IsNot Nothing Then
                    '* If the textbox in this dialog already has text in it, do a prompt to 
                    '* see if the user wants to overwrite the code.
                    If txtSQL.Text.Length > 0 Then
                        ' Existing text is replaced only after Yes; on No the file has been read
                        ' but the editor is unchanged.
                        If MsgBox("Overwrite existing code?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Overwrite?") = MsgBoxResult.Yes Then
                            txtSQL.Text = tempSQL
                        End If
                    Else
                        txtSQL.Text = tempSQL
                    End If
                End If
            End If
        Catch ex
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' The reader is closed before its stream; both stay Nothing when the dialog was
            ' cancelled, so these checks skip them.
            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
                sr = Nothing
            End If
            If s IsNot Nothing Then
                s.Close()
                s.Dispose()
                s = Nothing
            End If
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'Opens a file selection window and writes the code to the selected file
        Dim saveSQLFileDialog As SaveFileDialog = New SaveFileDialog
        Dim tempSQL As String = ""
        Dim s As IO.FileStream
        Dim sw As IO.StreamWriter
        Dim ex As Exception
        Try

            saveSQLFileDialog.Filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All files (*.*)|*.*"
            saveSQLFileDialog.FilterIndex = 1
            saveSQLFileDialog.RestoreDirectory = True

            If saveSQLFileDialog.ShowDialog() = DialogResult.OK Then
                ' Asks before replacing an existing file; No leaves through Exit Sub, which still
                ' runs Finally with nothing to close.
                If File.Exists(saveSQLFileDialog.FileName) Then
                    If MsgBox("Overwrite existing file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Overwrite?") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                ' FileMode.Create truncates an existing file, so the editor text replaces its
                ' whole content.
                s = New System.IO.FileStream(saveSQLFileDialog.FileName, System.IO.FileMode.Create)
                sw = New System.IO.StreamWriter(s)
                ' StreamWriter without an explicit encoding writes UTF-8 without a byte order
                ' mark; buffered text reaches the file when the writer is closed in Finally.
                sw.Write(txtSQL.Text)
            End If

        Catch ex
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' The writer is closed first so its buffer is flushed into the stream before the
            ' stream itself closes.
            If sw IsNot Nothing Then
                sw.Close()
                sw.Dispose()
                sw = Nothing
            End If
            If s IsNot Nothing Then
                s.Close()
                s.Dispose()
                s = Nothing
            End If
        End Try
    End Sub

    Private Sub btnGetSPDefinition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSPDefinition.Click
        Dim Cmd As CRProcessCommand
        Dim SendAndWait As CRSendAndWaitForm = Nothing
        Dim sMsg As CRSimpleMessage
        Dim ReturnData As DataTable = Nothing
        Dim dtRow As DataRow
        Dim MessageSeparator As String = vbCrLf
        Dim RowCount As Integer = 0
        Dim SPCode As String = ""
        Dim owner As String
        Dim procedure As String = ""
        Dim procedureList As ArrayList
        Dim tempOwner As String
        Dim tempProcedure As String
        Dim sl As SelectionListBox

        Try
            SendAndWait = New CRSendAndWaitForm(m_ServerConnection, m_ServerWaitTime)

            '* First step is to get a list of the procedures for Teradata and DB2 databases
            '* This returns the names of the procedures or the owners of the procedures can be set
            '* For DB2 this is automatic since the Schema = owner
            '* For Teradata, the databases configured in the connection object are sent to the server to get the owner of the procedure in the next step
            If TypeOf m_Object Is TDSPCRObjectIcon Then
                ' The list request carries only the connect string; its command and reply names
                ' depend on the icon type in the same way as the compile request.
                Cmd = New CRProcessCommand("ADMIN_REQUESTTERADATAPROCEDURES", CRProcessCommand.CRCommandState.Send)
            End If
            If TypeOf m_Object Is DB2SPCRObjectIcon Then
                Cmd = New CRProcessCommand("ADMIN_REQUESTDB2PROCEDURES", CRProcessCommand.CRCommandState.Send)
            End If
            If TypeOf m_Object Is NZSPCRObjectIcon Then
                '* Netezza stored Procedure
                Cmd = New CRProcessCommand("ADMIN_REQUESTOLEDBPROCEDURES", CRProcessCommand.CRCommandState.Send)
            End If
            ' If m_Object matches none of the three types, Cmd is Nothing and the next line throws
            ' into the Catch.
            sMsg = New CRSimpleMessage(m_ConnectString)
            Cmd.ObjectToProcess = sMsg
            SendAndWait.SendObject = Cmd
            SendAndWait.SendOnShowDialog = True
            If TypeOf m_Object Is TDSPCRObjectIcon Then
                SendAndWait.ExpectedReturnCommand = "PROCESSREQUESTTERADATAPROCEDURES"
            End If
            If TypeOf m_Object Is DB2SPCRObjectIcon Then
                SendAndWait.ExpectedReturnCommand = "PROCESSREQUESTDB2PROCEDURES"
            End If
            If TypeOf m_Object Is NZSPCRObjectIcon Then
                SendAndWait.ExpectedReturnCommand = "PROCESSREQUESTOLEDBPROCEDURES"
            End If
            SendAndWait.ShowDialog()

            ' The list reply is accepted only as a DataTable, and each row must have
            ' PROCEDURE_SCHEMA and PROCEDURE_NAME columns, or the indexing below throws into the
            ' Catch.
            If Not SendAndWait.TimedOutFlag AndAlso _
            SendAndWait.ReturnObject IsNot Nothing AndAlso _
            TypeOf (SendAndWait.ReturnObject) Is CRProcessCommand AndAlso _
            TypeOf (CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess) Is DataTable Then
                ReturnData = CType(CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess, DataTable)
                If ReturnData IsNot Nothing AndAlso _
                    ReturnData.Rows IsNot Nothing Then
                    procedureList = New ArrayList
                    For Each dtRow In ReturnData.Rows
                        owner = ""
                        tempOwner = Nothing
                        tempProcedure = Nothing
                        ' DBNull values become empty strings so the trims below always have a
                        ' string to work on.
                        If Not IsDBNull(dtRow("PROCEDURE_SCHEMA")) Then
                            tempOwner = dtRow("PROCEDURE_SCHEMA")
                        End If
                        If Not IsDBNull(dtRow("PROCEDURE_NAME")) Then
                            tempProcedure = dtRow("PROCEDURE_NAME")
                        End If
                        If tempOwner Is Nothing Then
                            tempOwner = ""
                        End If
                        If tempProcedure Is Nothing Then
                            tempProcedure = ""
                        End If
                        ' Builds "owner.procedure" when an owner is present and the bare name
                        ' otherwise, and drops rows with empty names. " SALES " with "P1 " gives
                        ' "SALES.P1", an empty owner with "P2" gives "P2", and "SALES" with an
                        ' empty name is skipped.
                        If tempOwner.Trim() <> "" Then
                            If tempProcedure.Trim() <> "" Then procedureList.Add(tempOwner.Trim() + "." + tempProcedure.Trim())
                        Else
                            If tempProcedure.Trim() <> "" Then procedureList.Add(tempProcedure.Trim())
                        End If

                    Next

                    sl = New SelectionListBox
                    sl.ListItems = procedureList
                    sl.FormTitle = "Procedures"
                    sl.HeaderTitle = "Select a stored procedure"
                    ' If the user cancels the list, Status is False and nothing further happens;
                    ' the first wait form is still disposed in Finally.
                    sl.ShowDialog()
                    If sl.Status Then

                        '* If panel was not disposed of already, do it here
                        If SendAndWait IsNot Nothing Then
                            ' The first wait form is disposed here because the variable is about
                            ' to hold the second request's form, and Finally only sees the last
                            ' one.
                            SendAndWait.Reset(m_ServerConnection, m_ServerWaitTime)
                            SendAndWait.UnHookEvents()
                            SendAndWait.Dispose()
                            SendAndWait = Nothing
                        End If

                        SendAndWait = New CRSendAndWaitForm(m_ServerConnection, m_ServerWaitTime)

                        If TypeOf m_Object Is TDSPCRObjectIcon Then
                            Cmd = New CRProcessCommand("ADMIN_REQUESTTERADATAPROCEDURECODE", CRProcessCommand.CRCommandState.Send)
                        End If
                        If TypeOf m_Object Is DB2SPCRObjectIcon Then
                            Cmd = New CRProcessCommand("ADMIN_REQUESTDB2PROCEDURECODE", CRProcessCommand.CRCommandState.Send)
                        End If
                        If TypeOf m_Object Is NZSPCRObjectIcon Then
                            Cmd = New CRProcessCommand("ADMIN_REQUESTNETEZZAPROCEDURECODE", CRProcessCommand.CRCommandState.Send)
                        End If
                        ' The selected item is written into the name box before the code request,
                        ' so it stays there even if that request fails or the user declines the
                        ' overwrite.
                        sMsg = New CRSimpleMessage(m_ConnectString)
                        'Assign the stored procedure name in text box
                        txtProcedureName.Text = sl.SelectedItem
                        'If there is a dot in stored procedure name then split the name and schema.
                        If (InStr(sl.SelectedItem, ".") > 0) Then

                            ' A dotted item is split into schema and name for UDF1 and UDF2, and
                            ' an unqualified name sends "*" as the schema. This holds for all
                            ' three database types in this request.
                            Dim procArrayList() As String = sl.SelectedItem.Split(".")
                            sMsg.UDF1 = procArrayList(0)
                            sMsg.UDF2 = procArrayList(1)
                        Else
                            sMsg.UDF1 = "*"
                            sMsg.UDF2 = sl.SelectedItem
                        End If


                        Cmd.ObjectToProcess = sMsg
                        SendAndWait.SendObject = Cmd
                        SendAndWait.SendOnShowDialog = True
                        If TypeOf m_Object Is TDSPCRObjectIcon Then
                            SendAndWait.ExpectedReturnCommand = "PROCESSGETTERADATAPROCEDURECODE"
                        End If
                        If TypeOf m_Object Is DB2SPCRObjectIcon Then
                            SendAndWait.ExpectedReturnCommand = "PROCESSGETDB2PROCEDURECODE"
                        End If
                        If TypeOf m_Object Is NZSPCRObjectIcon Then
                            SendAndWait.ExpectedReturnCommand = "PROCESSGETNETEZZAPROCEDURECODE"
                        End If
                        SendAndWait.ShowDialog()

                        '* Fill the SQL text box with the definition of the stored procedure
                        If Not SendAndWait.TimedOutFlag AndAlso _
                         SendAndWait.ReturnObject IsNot Nothing AndAlso _
                         TypeOf (SendAndWait.ReturnObject) Is CRProcessCommand AndAlso _
                         TypeOf (CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess) Is String Then

                            ' The definition is accepted only as a String payload; a timeout or
                            ' any other reply leaves the editor untouched.
                            SPCode = CType(CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess, String)

                            '* If the text box is already filled, check for overwrite
                            If txtSQL.Text.Trim().Length > 0 Then
                                ' Whitespace-only editor text counts as empty, so no prompt
                                ' appears for it.
                                If MsgBox("Overwrite existing code?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Overwrite?") = MsgBoxResult.Yes Then
                                    txtSQL.Text = ""
                                    txtSQL.Refresh()
                                    txtSQL.Text = SPCode
                                End If
                            Else
                                txtSQL.Text = ""
                                txtSQL.Refresh()
                                txtSQL.Text = SPCode
                            End If
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally
            '* Dispose of the form via the reset process
            If SendAndWait IsNot Nothing Then
                SendAndWait.Reset(m_ServerConnection, m_ServerWaitTime)
                SendAndWait.UnHookEvents()
                SendAndWait.Dispose()
                SendAndWait = Nothing
            End If
        End Try

    End Sub

    Private Sub btnParameterInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParameterInfo.Click
        '* The user wants to see the parameter information associated with the stored procedure
        Dim spForm As SPParametersForm
        Dim owner As String = ""
        Dim procedure As String = ""
        Dim procArray() As String

        Try
            ' Teradata and DB2 pass the schema box and the name box as owner and procedure. Both
            ' are checked in that order, and the first empty one stops the handler with a message.
            If TypeOf m_Object Is TDSPCRObjectIcon Then
                If txtProcedureName.Text.Trim() = "" Then
                    MsgBox("Please enter the name of the procedure", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If
                If txtSchema.Text.Trim() = "" Then
                    MsgBox("Please enter the database name", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If
                spForm = New SPParametersForm(m_Object, CType(m_Object, TDSPCRObjectIcon).ParameterValues, m_JobWorld, m_ServerConnection, m_ServerWaitTime, m_ConnectString, txtSchema.Text, txtProcedureName.Text)
                spForm.ShowDialog()
                ' The icon's ParameterValues are replaced only when the parameter form reports
                ' Status True; cancelling keeps the old values.
                If spForm.Status Then CType(m_Object, TDSPCRObjectIcon).ParameterValues = spForm.Parameters
            End If
            If TypeOf m_Object Is DB2SPCRObjectIcon Then
                If txtProcedureName.Text.Trim() = "" Then
                    MsgBox("Please enter the name of the procedure", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If
                If txtSchema.Text.Trim() = "" Then
                    MsgBox("Please enter the database name", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If

                spForm = New SPParametersForm(m_Object, CType(m_Object, DB2SPCRObjectIcon).ParameterValues, m_JobWorld, m_ServerConnection, m_ServerWaitTime, m_ConnectString, txtSchema.Text, txtProcedureName.Text)
                spForm.ShowDialog()
                If spForm.Status Then CType(m_Object, DB2SPCRObjectIcon).ParameterValues = spForm.Parameters
            End If
            If TypeOf m_Object Is NZSPCRObjectIcon Then
                If txtProcedureName.Text.Trim() = "" Then
                    MsgBox("Please enter the name of the procedure", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If
                If txtSchema.Text.Trim() = "" Then
                    ' The schema box must be filled for Netezza too, although the owner sent to
                    ' the parameter form comes from the procedure name.
                    MsgBox("Please enter the database name", MsgBoxStyle.Exclamation, "Error")
                    Exit Sub
                End If

                '* Need to determine if there is a schema
                If (InStr(txtProcedureName.Text, ".") > 0) Then
                    ' "SALES.P1" gives owner "SALES" and procedure "P1", while "P1" gives owner
                    ' "", unlike the "*" placed in server messages.
                    procArray = txtProcedureName.Text.Split(".")
                    owner = procArray(0)
                    procedure = procArray(1)
                Else
                    owner = ""
                    procedure = txtProcedureName.Text
                End If

                spForm = New SPParametersForm(m_Object, CType(m_Object, NZSPCRObjectIcon).ParameterValues, m_JobWorld, m_ServerConnection, m_ServerWaitTime, m_ConnectString, owner, procedure)
                spForm.ShowDialog()
                If spForm.Status Then CType(m_Object, NZSPCRObjectIcon).ParameterValues = spForm.Parameters
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        End Try
    End Sub
    Public Function BuildCanonicalProcedureName() As String
        Dim canonicalName As String = ""

        'Assuming that a dot in the procedure name indicates that it already
        'has the schema in the name, as opposed to a variable
        If InStr(txtProcedureName.Text, ".") > 0 Then
            ' A dotted name is returned as typed without trimming, so " SALES.P1 " keeps its
            ' spaces.
            canonicalName = txtProcedureName.Text
        Else
            '* If there is a schema, add owner name to store procedure name
            'Otherwise, just use the procedure name
            If txtSchema.Text.Trim() <> "" Then
                ' Schema "SALES " with name " P1" gives "SALES.P1"; an empty schema gives just the
                ' trimmed name "P1".
                canonicalName = txtSchema.Text.Trim() + "." + txtProcedureName.Text.Trim()
            Else
                canonicalName = txtProcedureName.Text.Trim()
            End If
        End If
        Return canonicalName
    End Function

End Class
End Namespace
