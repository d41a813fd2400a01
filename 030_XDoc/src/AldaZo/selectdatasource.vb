' Asks a server for the available data sources and lets the user pick one from a combo box. On
' load, the import type decides which request goes out: ODBC-style types ask for a DSN list and
' OLE DB-style types ask for an OLE DB list. CRSendAndWait passes the reply to ServerResponse,
' which routes it to ProcessDSNList or ProcessOLEDBList to fill the list, while timeouts and
' closed connections are reported by message box. After the form closes, the caller reads
' ReturnValue and DataSourceName, and the closing handler detaches the send/wait helper.
Imports PelreTo.PririRia
Imports XDoc.xDocGlobals

Namespace AldaZo
Public Class SelectDataSource
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the connection and wait time from the context's XDocument; the context must be a
    ''' CRObjectIcon or the CType casts throw.
    ''' </summary>
    Public Sub New(ByVal ImpType As String, ByVal CurAppDomain As String, ByVal Context As Object)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ImportType = ImpType
        MyConnection = CType(Context, CRObjectIcon).XDocument.ConnectionPointer
        ServerWaitTime = CType(Context, CRObjectIcon).XDocument.ServerWaitTime
        WorkingAppDomain = CurAppDomain

    End Sub

    ''' <summary>
    ''' Same setup as the other constructor, but the connection and wait time are passed in
    ''' directly.
    ''' </summary>
    Public Sub New(ByVal ImpType As String, ByVal CurAppDomain As String, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal timeout As Integer)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        ImportType = ImpType
        MyConnection = conn
        ServerWaitTime = timeout
        WorkingAppDomain = CurAppDomain
    End Sub

    ''' <summary>
    ''' Created in Load only for the import types listed there; for any other type it stays Nothing
    ''' and no request is sent.
    ''' </summary>
    Private m_SendAndWait As CRSendAndWait
    Private MyConnection As SmartConnection
    Private ServerWaitTime As Integer

    Private al As New ArrayList
    Private ret As Boolean
    Private retList As New ArrayList
    Private ConnString As String
    Private ImportType As String
    Private WorkingAppDomain As String
    Private SelectedDataSource As String
    Private HelpPath As String

    ''' <summary>
    ''' Holds the last table the server returned, so FillOleDbList can rebuild the combo box from it
    ''' whenever the checkbox changes.
    ''' </summary>
    Private DSNList As DataTable

    Private Sub SelectDataSource_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        retList.Clear()

        ret = False
        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing backslash so the help file name joins as a path, e.g. "C:\App" becomes
        ' "C:\App\VISHelp.chm".
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath &= "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
        Me.Text = ImportType
        chkShowDescName.Visible = False

        ' The form is put on screen before the request is sent, so it is visible with the wait
        ' cursor while the reply is pending.
        Me.Show()

        ' DSN rows are shown by their first column only, so the column-choosing checkbox stays
        ' hidden for these types.
        If ImportType = "ODBC" Or ImportType = "PROV" Or ImportType = "ODPNET" Or ImportType = "DBSWITCH" Or ImportType = "DBSWITCHER" Then
            m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
            AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
            chkShowDescName.Visible = False

            Dim sndCmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTDSNLIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.Unknown)
            sndCmd.ObjectToProcess = Nothing
            m_SendAndWait.Send(sndCmd)
            Me.Cursor = Cursors.WaitCursor
        End If

        ' For these types the checkbox is shown, because FillOleDbList uses it to choose which
        ' column of each row to display.
        If (ImportType = "OLEDB") Or (ImportType = "TDDN") Or (ImportType = "EXCEL") Or (ImportType = "ACCESS") _
            Or (ImportType = "NZBULK") Or (ImportType = "NZBULKSA") Then
            m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
            AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
            chkShowDescName.Visible = True

            Dim sndCmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTOLEDBLIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.Unknown)
            sndCmd.ObjectToProcess = Nothing
            m_SendAndWait.Send(sndCmd)
            Me.Cursor = Cursors.WaitCursor
        End If
    End Sub


    Public ReadOnly Property DataSourceName() As String
        Get
            Return SelectedDataSource
        End Get
    End Property

    ''' <summary>
    ''' True only after OK with non-blank text; Cancel or closing the form any other way leaves it
    ''' False.
    ''' </summary>
    Public ReadOnly Property ReturnValue() As Boolean
        Get
            Return ret
        End Get
    End Property

#Region "Server Communications"
    Public Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")
    End Sub

    ''' <summary>
    ''' Reply callback from CRSendAndWait; non-command objects and other command names are ignored,
    ''' which leaves the wait cursor in place.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf (obj) Is PelreTo.PririRia.CRProcessCommand Then
            Dim cmd As PelreTo.PririRia.CRProcessCommand = CType(obj, PelreTo.PririRia.CRProcessCommand)
            Select Case cmd.Command
                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)
                Case "PROCESSDSNLIST"
                    ProcessDSNList(cmd.ObjectToProcess)
                Case "PROCESSOLEDBLIST"
                    ProcessOLEDBList(cmd.ObjectToProcess)
            End Select
        End If
    End Sub

    Public Sub ServerTimeout()
        Me.Cursor = Cursors.Default
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
    End Sub
#End Region

#Region "DSN and OleDb Ini section"
    Public Sub ProcessDSNList(ByVal obj As Object)
        Try
            If TypeOf (obj) Is DataTable Then
                DSNList = CType(obj, DataTable)
                ' Only the first column of each row is added, and the combo box is not cleared
                ' first.
                For Each row As DataRow In DSNList.Rows
                    cboDSNList.Items.Add(row(0))
                Next
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Error!")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub ProcessOLEDBList(ByVal obj As Object)
        Try
            If TypeOf (obj) Is DataTable Then
                DSNList = CType(obj, DataTable)
                FillOleDbList()
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Error!")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub FillOleDbList()
        Try
            ' DSNList is Nothing until an OLE DB reply arrives, so toggling the checkbox before
            ' then changes nothing.
            If Not DSNList Is Nothing Then
                cboDSNList.Items.Clear()

                For Each row As DataRow In DSNList.Rows
                    ' Checked lists the first column of each row; unchecked lists the second.
                    If chkShowDescName.Checked Then
                        cboDSNList.Items.Add(row(0))
                    Else
                        cboDSNList.Items.Add(row(1))
                    End If
                Next
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Error!")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Any exception is swallowed, including the one raised when m_SendAndWait was never created
    ''' for an unlisted import type.
    ''' </summary>
    Private Sub SelectDataSource_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            m_SendAndWait.UnHookEvents()
            RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
            m_SendAndWait = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Text that is blank or only whitespace keeps the form open; otherwise the combo box text,
    ''' untrimmed, becomes DataSourceName.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Check whether the datasource name is blank
        If cboDSNList.Text.Trim() = "" Then
            MsgBox("Please select a Data Source from the list", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
        SelectedDataSource = cboDSNList.Text
        ret = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ret = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the stored table, so the displayed column follows the new checkbox
    ''' state.
    ''' </summary>
    Private Sub chkShowDescName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDescName.CheckedChanged
        FillOleDbList()
    End Sub
End Class
End Namespace
