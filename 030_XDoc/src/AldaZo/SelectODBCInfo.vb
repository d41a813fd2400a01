' A dialog for choosing a data source, building a connection string and picking tables to import,
' with the source and table lists supplied by a remote server. On load it asks the server for a
' DSN list (ODBC) or a provider list (OLEDB, MSSQL) through a send-and-wait helper. Replies come
' back through ServerResponse, which routes each reply command to a method that fills the combo
' box or the table list. Refresh builds a connection string from the text boxes and requests
' tables, which are filtered by a wildcard pattern before they are shown. OK copies the chosen
' names into SelectedItems and sets UserAction, which the caller reads after the form closes,
' along with ConnectString and UseFullyDefinedNaming.
Imports PelreTo.PririRia


Namespace AldaZo
Public Class SelectODBCInfo

    ''' <summary>
    ''' Created in Load for ODBC, OLEDB and MSSQL, and released in the Closed handler, which also
    ''' unhooks its events.
    ''' </summary>
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait
    ''' <summary>
    ''' Backing list bound to lstTables; ProcessODBCTables clears and refills it on every table
    ''' reply.
    ''' </summary>
    Dim al As New ArrayList
    ''' <summary>
    ''' True only after OK is pressed with at least one table selected; exposed as UserAction.
    ''' </summary>
    Dim ret As Boolean
    Dim retList As New ArrayList
    ''' <summary>
    ''' Set by ReloadTablesList, so ConnectString returns Nothing until Refresh has been used at
    ''' least once.
    ''' </summary>
    Dim ConnString As String
    Dim HelpPath As String
    ''' <summary>
    ''' Chooses the branch in Load, ReloadTablesList and BuildConnectString; only "ODBC", "OLEDB"
    ''' and "MSSQL" are acted on, and any other value sends no request.
    ''' </summary>
    Public ImportType As String

    Private m_Connection As SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_HelpOwner As Form

    ''' <summary>
    ''' Use this constructor when the dialog must talk to the server; the connection and wait time
    ''' are handed to the send-and-wait helper created in Load.
    ''' </summary>
    Public Sub New(ByVal sConn As SmartConnection, ByVal WaitTime As Integer, ByVal sImportType As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ImportType = sImportType
        m_Connection = sConn
        m_ServerWaitTime = WaitTime
    End Sub

    ''' <summary>
    ''' Defaults to ODBC but leaves the connection and wait time unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ImportType = "ODBC"
    End Sub

    Public ReadOnly Property UserAction() As Boolean
        Get
            Return ret
        End Get
    End Property

    Public ReadOnly Property ConnectString() As String
        Get
            Return ConnString
        End Get
    End Property

    Public ReadOnly Property SelectedItems() As ArrayList
        Get
            Return retList
        End Get
    End Property

    ''' <summary>
    ''' Read straight from the check box rather than from a stored field.
    ''' </summary>
    Public ReadOnly Property UseFullyDefinedNaming() As Boolean
        Get
            Return chkUseFullyDefinedNaming.Checked
        End Get

    End Property

    ''' <summary>
    ''' Resets the result state on every load. For ODBC it hides the catalog and server fields
    ''' before requesting the DSN list; for OLEDB and MSSQL it requests the provider list. The wait
    ''' cursor set here is cleared by whichever reply, timeout or close handler runs next.
    ''' </summary>
    Private Sub SelectODBCInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing backslash so the help file name joins to the base directory; the last
        ' character is indexed, so the path must not be empty.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then HelpPath = HelpPath & "\"
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"


        retList.Clear()
        ret = False

        txtFilter.Text = "*"
        Me.Text = ImportType
        Me.Show()

        If ImportType = "ODBC" Then

            lblCatalog.Visible = False
            txtCatalog.Visible = False
            lblServer.Visible = False
            txtServer.Visible = False
            ' Responses and timeouts are sent to this form's methods; ServerClosed is attached
            ' separately and removed again in the Closed handler.
            m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(m_Connection, m_ServerWaitTime, AddressOf Me.ServerResponse, AddressOf Me.ServerTimeout)
            AddHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed
            Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTDSNLIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = Nothing
            m_SendAndWait.Send(cmd)
            Cursor = System.Windows.Forms.Cursors.WaitCursor

        End If

        If ImportType = "OLEDB" Or ImportType = "MSSQL" Then
            m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(m_Connection, m_ServerWaitTime, AddressOf Me.ServerResponse, AddressOf Me.ServerTimeout)
            AddHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed
            Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTOLEDBLIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = Nothing
            m_SendAndWait.Send(cmd)
            Cursor = System.Windows.Forms.Cursors.WaitCursor

        End If

    End Sub

    Public Sub ServerConnectionClosed()
        Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Server Connection Closed!")
    End Sub

    ''' <summary>
    ''' Replies that are not CRProcessCommand are ignored. ODBC and OLE DB table replies both go to
    ''' ProcessODBCTables, which reads catalog, schema and name from the first three columns. Any
    ''' command not listed is reported as a server error.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf obj Is PelreTo.PririRia.CRProcessCommand Then
            Dim cmd As PelreTo.PririRia.CRProcessCommand = CType(obj, PelreTo.PririRia.CRProcessCommand)
            Select Case cmd.Command
                Case "PROCESSSERVERERROR"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)
                Case "PROCESSDSNLIST"
                    ProcessDSNList(cmd.ObjectToProcess)
                Case "PROCESSOLEDBLIST"
                    ProcessOLEDBList(cmd.ObjectToProcess)
                Case "PROCESSODBCTABLES"
                    ProcessODBCTables(cmd.ObjectToProcess)
                Case "PROCESSOLEDBTABLES"
                    ProcessODBCTables(cmd.ObjectToProcess)
                Case Else
                    Cursor = System.Windows.Forms.Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Resets the helper with the same connection and wait time so that a later Refresh can send
    ''' again.
    ''' </summary>
    Public Sub ServerTimeout()
        Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
    End Sub

    ''' <summary>
    ''' Adds the first column of each row to the combo box. Items are appended, not replaced, and a
    ''' payload that is not a DataTable adds nothing.
    ''' </summary>
    Public Sub ProcessDSNList(ByVal obj As Object)
        Try
            If TypeOf obj Is DataTable Then
                Dim dt As DataTable = CType(obj, DataTable)
                For Each row As DataRow In dt.Rows
                    cboDSNList.Items.Add(row.Item(0))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' For MSSQL, the last row whose second column equals "SQLOLEDB.1" is preselected, and the
    ''' combo box and its label are hidden. For example, four rows with the match at index 2 select
    ''' item 2. If no row matches, the user is asked to pick a provider.
    ''' </summary>
    Public Sub ProcessOLEDBList(ByVal obj As Object)
        Dim DefSelect As Integer = 0
        Dim DriverExists As Boolean = False
        Try
            If TypeOf obj Is DataTable Then
                Dim dt As DataTable = CType(obj, DataTable)
                Dim index As Integer = 0
                DefSelect = 0
                DriverExists = False
                For Each row As DataRow In dt.Rows
                    cboDSNList.Items.Add(row.Item(0))
                    If ImportType = "MSSQL" Then
                        If row.Item(1) = "SQLOLEDB.1" Then
                            DefSelect = index
                            DriverExists = True
                        End If
                    End If
                    index = index + 1
                Next
            End If

            If ImportType = "MSSQL" Then
                If DriverExists = True Then
                    cboDSNList.SelectedIndex = DefSelect
                    cboDSNList.Visible() = False
                    lblSelectDataSource.Visible() = False
                Else
                    MsgBox("Unable to locate MS SQL Driver, please select it from the list", MsgBoxStyle.Information, "Error")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds each display name as catalog.schema.name, leaving out empty parts, and keeps only
    ''' names that match the filter under VB Like rules (* and ? wildcards). For example, an empty
    ''' catalog, schema "dbo" and name "Order Lines" give "dbo.[Order Lines]".
    ''' </summary>
    Public Sub ProcessODBCTables(ByVal obj As Object)
        al.Clear()
        ' Unbinding first means that rebinding the same ArrayList later makes the list box pick up
        ' the new contents.
        lstTables.DataSource = Nothing

        ' A blank filter becomes *, which matches every name, including an empty one.
        If Trim(txtFilter.Text) = "" Then txtFilter.Text = "*"

        Dim tName As String

        Try
            If TypeOf obj Is DataTable Then
                Dim dt As DataTable = CType(obj, DataTable)
                Dim i As Integer = 0
                For Each row As DataRow In dt.Rows
                    Dim _catalog As String = ""
                    Dim _schema As String = ""
                    Dim _name As String = ""


                    Try
                        ' Null columns become empty strings, and a read error leaves the parts
                        ' empty. The Finally block clears tName so that no text carries over from
                        ' the previous row.
                        _catalog = IIf(row.IsNull(0), "", row(0))
                        _schema = IIf(row.IsNull(1), "", row(1))
                        _name = IIf(row.IsNull(2), "", row(2))
                    Catch ex As Exception
                    Finally
                        tName = ""

                    End Try

                    If Trim(_catalog) <> "" Then
                        tName = _catalog & "."
                    End If

                    If Trim(_schema) <> "" Then
                        tName = tName & _schema & "."
                    End If

                    If Trim(_name) <> "" Then
                        ' Names that contain a space, or end in $, are wrapped in brackets unless
                        ' they already start with [. For example, "Sheet1$" becomes "[Sheet1$]".
                        ' Only the bracketed form is trimmed.
                        If InStr(Trim(_name), " ") <> 0 Then
                            If Trim(_name).Length > 0 Then
                                If _name.Chars(0) <> "[" Then
                                    _name = "[" & Trim(_name) & "]"
                                End If
                            End If
                        Else
                            If Trim(_name).Length > 0 Then
                                If _name.Chars(_name.Length - 1) = "$" Then
                                    If _name.Chars(0) <> "[" Then
                                        _name = "[" & Trim(_name) & "]"
                                    End If
                                End If
                            End If
                        End If

                        tName = tName & _name
                    End If

                    ' A row whose parts are all empty gives an empty tName, which the default *
                    ' pattern still matches, so it is added.
                    If tName Like txtFilter.Text Then
                        al.Add(tName)
                        i += 1
                    End If

                Next
                lstTables.DataSource = al
                ' Str puts a leading space before a non-negative count.
                lblLoading.Text = "Table count: " & Str(i)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub cboDSNList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDSNList.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Stores the built string in ConnString, which the caller reads back through ConnectString,
    ''' then asks the server for the table list matching the import type.
    ''' </summary>
    Private Sub ReloadTablesList()
        ConnString = BuildConnectString()

        If ImportType = "ODBC" Then

            Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTODBCTABLES", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = ConnString
            m_SendAndWait.Send(cmd)
            Cursor = System.Windows.Forms.Cursors.WaitCursor

        End If

        If ImportType = "OLEDB" Or ImportType = "MSSQL" Then
            ' For MSSQL an empty Provider entry is filled with SQLOLEDB.1 before sending; for
            ' OLEDB it is sent unchanged.
            If InStr(ConnString, "Provider=;") > 0 Then
                If ImportType = "MSSQL" Then
                    ConnString = Replace(ConnString, "Provider=;", "Provider=SQLOLEDB.1;")
                End If
            End If
            Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTOLEDBTABLES", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = ConnString
            m_SendAndWait.Send(cmd)
            Cursor = System.Windows.Forms.Cursors.WaitCursor
        End If

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ReloadTablesList()
    End Sub

    ''' <summary>
    ''' ret is set first and reset when nothing is selected, so UserAction stays False and the form
    ''' stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ret = True
        If lstTables.SelectedItems.Count = 0 Then
            MsgBox("No tables have been selected", MsgBoxStyle.Information, "Information")
            ret = False
            Exit Sub
        End If

        Dim i As Integer = 0

        ' Appends to retList, which Load and Cancel clear.
        For i = 0 To lstTables.SelectedItems.Count - 1
            retList.Add(lstTables.SelectedItems.Item(i))
        Next

        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears any earlier selection so the caller sees no tables and UserAction False.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        retList.Clear()
        ret = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns Nothing for an import type other than the three handled, because no branch assigns
    ''' the result.
    ''' </summary>
    Private Function BuildConnectString() As String

        If ImportType = "ODBC" Then
            BuildConnectString = BuildODBCConnectString()
        End If

        If ImportType = "OLEDB" Or ImportType = "MSSQL" Then
            BuildConnectString = BuildOLEDBConnectString()
        End If

    End Function

    ''' <summary>
    ''' Fields that are blank after trimming are skipped, but non-blank values are appended
    ''' untrimmed. For example, DSN "Sales", user "u1", no password and extras "Timeout=5" give
    ''' "DSN=Sales;uid=u1;Timeout=5".
    ''' </summary>
    Private Function BuildODBCConnectString() As String
        BuildODBCConnectString = "DSN=" + cboDSNList.SelectedItem


        If Not (txtUserName.Text Is Nothing) Then
            If txtUserName.Text.Trim <> "" Then
                BuildODBCConnectString = BuildODBCConnectString & ";uid=" & txtUserName.Text
            End If
        End If

        If Not (txtPassword.Text Is Nothing) Then
            If txtPassword.Text.Trim <> "" Then
                BuildODBCConnectString = BuildODBCConnectString & ";pwd=" & txtPassword.Text
            End If
        End If


        If Not (txtOtherConnectStringParams.Text Is Nothing) Then
            If txtOtherConnectStringParams.Text.Trim <> "" Then
                Dim otherParams As String = txtOtherConnectStringParams.Text
                BuildODBCConnectString = BuildODBCConnectString & ";" & otherParams
            End If
        End If


    End Function

    Private Function BuildOLEDBConnectString() As String
        Dim declareProvider As String
        Try
            ' If the selected item fails to convert, declareProvider stays Nothing, and the next
            ' line turns it into an empty string.
            declareProvider = cboDSNList.SelectedItem
        Catch ex As Exception

        End Try
        If declareProvider Is Nothing Then declareProvider = ""
        If declareProvider = "" And ImportType = "MSSQL" Then
            declareProvider = "SQLOLEDB.1"
        End If
        ' Data Source is always written, even when the server box is empty. User ID, Password,
        ' Initial Catalog and the extra parameters follow in that order, each only if it is
        ' non-blank.
        BuildOLEDBConnectString = "Provider=" & declareProvider
        BuildOLEDBConnectString = BuildOLEDBConnectString & ";Data Source=" & txtServer.Text

        If Not (txtUserName.Text Is Nothing) Then
            If txtUserName.Text.Trim <> "" Then
                BuildOLEDBConnectString = BuildOLEDBConnectString & ";User ID=" & txtUserName.Text
            End If
        End If

        If Not (txtPassword.Text Is Nothing) Then
            If txtPassword.Text.Trim <> "" Then
                BuildOLEDBConnectString = BuildOLEDBConnectString & ";Password=" & txtPassword.Text
            End If
        End If

        If Not (txtCatalog.Text Is Nothing) Then
            If txtCatalog.Text.Trim <> "" Then
                BuildOLEDBConnectString = BuildOLEDBConnectString & ";Initial Catalog=" & txtCatalog.Text
            End If
        End If


        If Not (txtOtherConnectStringParams.Text Is Nothing) Then
            If txtOtherConnectStringParams.Text.Trim <> "" Then
                Dim otherParams As String = txtOtherConnectStringParams.Text
                BuildOLEDBConnectString = BuildOLEDBConnectString & ";" & otherParams
            End If
        End If


    End Function

    ''' <summary>
    ''' Shows the string that Refresh would build, without the MSSQL empty-provider substitution
    ''' that ReloadTablesList applies before sending.
    ''' </summary>
    Private Sub btnShowConnectString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowConnectString.Click
        Dim s As String = BuildConnectString()

        MsgBox(s, MsgBoxStyle.Information, "Connection String")
    End Sub

    ''' <summary>
    ''' Disposes the help owner form and detaches the helper's events so that later replies do not
    ''' reach a closed form.
    ''' </summary>
    Private Sub SelectODBCInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Cursor = System.Windows.Forms.Cursors.Default
        If Not m_HelpOwner Is Nothing Then
            m_HelpOwner.Dispose()
            m_HelpOwner = Nothing
        End If
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed
        m_SendAndWait = Nothing
    End Sub

    Private Sub txtFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
    End Sub

    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        ' The doubled quotes put literal quotes around the Excel 8.0;HDR=NO value, so its inner
        ' semicolon stays inside one connection-string value.
        txtOtherConnectStringParams.Text = "Extended Properties=""Excel 8.0;HDR=NO"""
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The owner form is created once and reused on every click; any error while showing
            ' help is swallowed.
            If m_HelpOwner Is Nothing Then m_HelpOwner = New Form
            m_HelpOwner.CreateControl()
            m_HelpOwner.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            System.Windows.Forms.Help.ShowHelp(m_HelpOwner, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Metadata_Manager.htm")
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
