' Shows live per-job statistics from a server in a list view, using a connection opened when the
' form loads. Load reads the timeout and calls Connect, which opens the connection and starts
' Timer1. Timer1 waits for the handshake and then calls InitSetup, which routes replies through a
' send-and-wait wrapper and starts LoopTimer. Each LoopTimer tick sends a statistics request, and
' the reply reaches ProcessJobStatisticsFile through the shared DataReceived dispatcher. That
' method updates existing rows by job name, adds new ones, and suspends list redraw through the
' counted FreezePainting property.
Option Strict Off
Option Explicit On
Imports System
Imports LanraTor.LanraTor
Partial Public Class JobMonitorForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance of this form as the owner window for the help viewer; it is rebuilt
    ''' when it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form
    ''' <summary>
    ''' WM_SETREDRAW: a wParam of 0 stops the control from redrawing, and 1 lets it redraw again.
    ''' </summary>
    Const WM_SETREDRAW As Integer = &HB 'Constant for Redraw
    ''' <summary>
    ''' ANSI SendMessage, used here only to send WM_SETREDRAW to a control's handle.
    ''' </summary>
    Private Declare Function SendMessageAPI Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' A class, not a structure, so the reference taken from the hashtable is the stored entry, and
    ''' changing Count changes the entry in place.
    ''' </summary>
    Private Class PaintFrozenCount
        Public Count As Integer
    End Class
    ''' <summary>
    ''' Set to Nothing whenever the connection fails validation or is closed, so each user checks
    ''' for Nothing or validates before use.
    ''' </summary>
    Private CRServerConnection As PelreTo.PririRia.SmartConnection
    'mPaintFrozenHT tracks if the control is frozen and how many times we've frozen the control
    Private mPaintFrozenHT As New Hashtable

    Private m_ClientInfoSent As Boolean
    ''' <summary>
    ''' Counts Timer1 ticks while no valid connection has been seen and no client info has been
    ''' sent; it is compared against m_ServerWaitTime.
    ''' </summary>
    Private m_NumTicks As Integer
    ''' <summary>
    ''' True when Connect could not validate the connection; it stops Timer1 from showing the
    ''' disconnect message.
    ''' </summary>
    Private m_NoServerResponse As Boolean
    ''' <summary>
    ''' Created by InitSetup; until then RefreshStatsView sends nothing and the timeout handler does
    ''' nothing.
    ''' </summary>
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private m_ValidConnection As Boolean
    ''' <summary>
    ''' True until the first LoopTimer tick, which then switches to the user's refresh interval;
    ''' until then ctlRefreshEvery changes are ignored.
    ''' </summary>
    Private m_JustIn As Boolean
    ''' <summary>
    ''' True only from Load until the first statistics reply, which clears the list once and
    ''' rebuilds its columns and images.
    ''' </summary>
    Private m_RebuildListFlag As Boolean
    ''' <summary>
    ''' Filled from the server's CRConnObject during the client-info exchange; Timer1 only checks
    ''' whether it is Nothing.
    ''' </summary>
    Private m_AppDomains() As LanraTor.LanraTor.CRApplicationDomain

    ''' <summary>
    ''' Name sent with every statistics request, so the caller must set it before the connection
    ''' handshake finishes.
    ''' </summary>
    Private m_JobStatisticsFile As String
    Private m_ClientDNSName As String
    Private m_ClientIPAddress As String
    Private m_ServerIP As String
    Private m_ServerPort As String
    Private m_User As String
    Private m_Pwd As String
    ''' <summary>
    ''' Server timeout from the config file, counted in Timer1 ticks by the handshake wait.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_ColumnsCreated As Boolean
    Private m_ImagesCreated As Boolean
    ''' <summary>
    ''' Application base directory, always ending in a backslash so the help file name can be
    ''' appended directly.
    ''' </summary>
    Private ThePath As String

    ''' <summary>
    ''' Only stores the endpoint and credentials; no connection is made until the form loads.
    ''' </summary>
    Public Sub New(ByVal ServerIP As String, ByVal Port As String, ByVal User As String, ByVal Pwd As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_ServerIP = ServerIP
        m_ServerPort = Port
        m_User = User
        m_Pwd = Pwd
    End Sub

    ''' <summary>
    ''' The timeout is read before Connect because Timer1, which Connect enables, compares its tick
    ''' count against m_ServerWaitTime.
    ''' </summary>
    Private Sub JobMonitorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CRConfig As New BradaVex.CR.CRConfigFile        'CRConfigFile Object
        Dim tw As Integer = CRConfig.ConfigSettings.ServerTimeout

        ' The config object is released right after its one value is copied into tw.
        CRConfig.Cleanup()
        CRConfig = Nothing

        m_ServerWaitTime = tw
        m_ValidConnection = False
        m_NumTicks = 0
        m_ClientInfoSent = False
        m_JustIn = True
        ' Makes the first statistics reply clear whatever the designer left in the list.
        m_RebuildListFlag = True
        m_ColumnsCreated = False
        m_ImagesCreated = False

        ' The list is configured before Connect so that replies land in a list that is already set
        ' up.
        SetupListView()

        ' Copies the form caption, so a caller must set Text before the form loads for the label
        ' to show the job name.
        lblJobName.Text = Me.Text

        Connect()

        ThePath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Appends the separator only when it is missing, so the path never ends up with a doubled
        ' backslash.
        If ThePath(ThePath.Length - 1) <> "\" Then ThePath = ThePath & "\"
        ' Gives the HelpProvider-bound controls the same CHM file that btnHelp opens.
        HelpProvider1.HelpNamespace = ThePath & "VISHelp.chm"
    End Sub

    Public Property JobStatisticsFile() As String
        Get
            Return m_JobStatisticsFile
        End Get
        Set(ByVal Value As String)
            m_JobStatisticsFile = Value
        End Set
    End Property

    Private Sub SetupListView()
        JobsList.View = System.Windows.Forms.View.Details
        JobsList.LabelEdit = False
        JobsList.AllowColumnReorder = False
        JobsList.CheckBoxes = False
        JobsList.FullRowSelect = True
        JobsList.GridLines = False
        ' Items stay sorted by job name, so row positions shift as jobs are added; updates
        ' therefore find rows by Text, not by index.
        JobsList.Sorting = Windows.Forms.SortOrder.Ascending
    End Sub

    ''' <summary>
    ''' Resets the handshake flags, records this machine's upper-case host name and first resolved
    ''' address, replaces any live connection, and enables Timer1 only when the new connection
    ''' validates.
    ''' </summary>
    Private Sub Connect()
        Dim tPririRia As New PelreTo.PririRia.CRCurrentConnection()

        Dim CRGUIFuncs As PelreTo.PririRia.CRGlobalFunctions = New PelreTo.PririRia.CRGlobalFunctions

        m_ValidConnection = False
        m_ClientInfoSent = False
        m_NumTicks = 0
        m_ClientDNSName = UCase(System.Net.Dns.GetHostName())
        ' Takes the first address in the host's resolved address list.
        m_ClientIPAddress = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName()).AddressList(0).ToString()

        ' An existing valid connection is disconnected before the field is reassigned, so the old
        ' socket is not left open behind the new one.
        If CRGUIFuncs.ValidateConnection(CRServerConnection, False) Then
            CRServerConnection.Disconnect()
            CRServerConnection = Nothing
        End If

        Try
            CRServerConnection = New PelreTo.PririRia.SmartConnection
            CRServerConnection.Synchronize(Nothing)
            ' Handlers are attached before ConnectTo, so they are already in place for any message
            ' sent as soon as the connection opens.
            AddHandler CRServerConnection.DataReceived, AddressOf CRServerConnection_DataReceived
            AddHandler CRServerConnection.ConnectionClosed, AddressOf CRServerConnection_ConnectionClosed
            CRServerConnection.ConnectTo(m_ServerIP, m_ServerPort)

            ' A connection that exists but is not valid is replaced with Nothing, so the
            ' validation below and every later check treat it as absent.
            If Not (CRServerConnection Is Nothing) Then
                If Not CRServerConnection.ConnectionValid Then
                    CRServerConnection = Nothing
                End If
            Else
                MsgBox("Unable to connect to server", MsgBoxStyle.OKOnly, "Error")
                Me.Close()
            End If

            ' This outcome decides whether the Timer1 handshake runs at all; on failure,
            ' m_NoServerResponse stops Timer1 from reporting a disconnect.
            If CRGUIFuncs.ValidateConnection(CRServerConnection, False) Then
                m_NoServerResponse = False
                Timer1.Enabled = True
            Else
                m_NoServerResponse = True
                Timer1.Enabled = False
            End If

        Catch ex As Exception
            ' Connection errors are only shown; the form stays open with Timer1 in whatever state
            ' was set before the exception.
            MsgBox(ex.Message)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Serves both the raw connection event before InitSetup and the wrapper's ServerResponse after
    ''' it. Objects that are not CRProcessCommand, and commands it does not know, are ignored.
    ''' </summary>
    Private Sub CRServerConnection_DataReceived(ByVal data As Object)
        If TypeOf data Is PelreTo.PririRia.CRProcessCommand Then
            Dim cpc As PelreTo.PririRia.CRProcessCommand = CType(data, PelreTo.PririRia.CRProcessCommand)
            Select Case cpc.Command
                Case "SENDCLIENTINFO"
                    SendClientInfoToServer(cpc.ObjectToProcess)
                Case "PROCESSSERVERERROR"
                    ' Restores the normal cursor before the error message is built.
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                    Globals.BuildServerErrorMessage(cpc.ObjectToProcess)

                Case "PROCESSJOBSTATISTICSFILE"
                    ProcessJobStatisticsFile(cpc.ObjectToProcess)
            End Select
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Replies to SENDCLIENTINFO with this machine's DNS name and address. m_ClientInfoSent is set
    ''' only when the reply is actually sent over a validated connection, and Timer1 relies on that
    ''' flag.
    ''' </summary>
    Public Sub SendClientInfoToServer(ByVal obj As Object)
        Dim cah As New PelreTo.PririRia.SoltaRixInfo
        Dim cpc As New PelreTo.PririRia.CRProcessCommand("PROCESSCLIENTINFO")

        ' Keeps the app-domain list only when the payload is a CRConnObject; any other payload
        ' leaves m_AppDomains unchanged.
        If TypeOf obj Is LanraTor.LanraTor.CRConnObject Then
            m_AppDomains = CType(obj, LanraTor.LanraTor.CRConnObject).AppDomains
        End If

        cah.DNSName = m_ClientDNSName
        cah.IPAddress = m_ClientIPAddress
        cpc.ObjectToProcess = cah

        Dim CRGUIFuncs As PelreTo.PririRia.CRGlobalFunctions = New PelreTo.PririRia.CRGlobalFunctions

        If CRGUIFuncs.ValidateConnection(CRServerConnection, True) Then
            CRServerConnection.Send(cpc)
            m_ClientInfoSent = True
        End If

        CRGUIFuncs = Nothing
    End Sub

    ''' <summary>
    ''' Redraw is frozen first and unfrozen in Finally, so every exit, including the early Exit Sub
    ''' for a wrong payload, keeps the freeze count balanced.
    ''' </summary>
    Private Sub ProcessJobStatisticsFile(ByVal obj As Object)
        Try
            Me.FreezePainting(JobsList) = True


            Dim tJobStatsCol As LanraTor.LanraTor.CRJobStatisticsCollection
            If TypeOf obj Is LanraTor.LanraTor.CRJobStatisticsCollection Then
                tJobStatsCol = obj
            Else
                ' A payload that is not a statistics collection changes nothing; Finally still
                ' unfreezes the list.
                Exit Sub
            End If

            If m_RebuildListFlag Then
                ' ListView.Clear removes both items and columns, so both flags are reset to have
                ' the columns and image lists built again below.
                JobsList.Clear()
                m_ColumnsCreated = False
                m_ImagesCreated = False

                m_RebuildListFlag = False
            End If

            If Not m_ColumnsCreated Then
                JobsList.Columns.Clear()
            End If

            ' New rows are collected in al, which grows by one slot per new job, and are added in
            ' a single AddRange call after the loop.
            Dim ctr As Integer = 0
            Dim al() As ListViewItem
            For Each js As LanraTor.LanraTor.CRJobStatistics In tJobStatsCol
                'Just after the items are created, this bubble will set the boolean over to true
                Dim JobFound As Boolean = False

                'First loop through and see if we're just updating an already existing item
                Dim lstJobItem As ListViewItem
                ' Linear search by exact job name; the first row whose Text matches is updated,
                ' and the loop then stops.
                For Each lstJobItem In JobsList.Items
                    If js.JobObj = lstJobItem.Text Then
                        JobFound = True
                        ' Subitem indexes 1 to 6 follow the column order built below (Status,
                        ' Record Count, Started, Runtime, Recs Per Minute, Recs Per Second), and
                        ' new rows add subitems in the same order.
                        lstJobItem.SubItems(1).Text = js.JobObjStatus.ToString()
                        lstJobItem.SubItems(2).Text = js.JobObjRecordCount.ToString()
                        lstJobItem.SubItems(3).Text = js.JobObjStartTime.ToShortTimeString()
                        ' Runtime is built from whole seconds. For example, 3725 gives 1 h 2 m 5
                        ' s, shown as 01:02:05, and 125 gives 02:05. Days are not shown, so 90000
                        ' seconds (1 day 1 hour) shows as 01:00:00.
                        Dim TimeSpan As TimeSpan = New TimeSpan(0, 0, js.JobObjSecondsDiff)
                        With TimeSpan
                            Dim h As String = Format(.Hours, "#00")
                            Dim m As String = Format(.Minutes, "#00")
                            Dim s As String = Format(.Seconds, "00")
                            If .Hours = 0 Then
                                lstJobItem.SubItems(4).Text = m & ":" & s
                            Else
                                lstJobItem.SubItems(4).Text = h & ":" & m & ":" & s
                            End If

                            Dim RecsPerMinuteText As String

                            Dim RecsPerMinute As Long
                            ' A zero or negative rate shows 0. Otherwise the per-second rate is
                            ' multiplied by 60, so 12 records per second shows as 720.
                            If js.JobObjRecsPerSecond > 0 Then
                                RecsPerMinute = js.JobObjRecsPerSecond * 60
                                RecsPerMinuteText = RecsPerMinute
                            Else
                                ' With Option Strict Off, the integer 0 becomes the string "0" on
                                ' assignment.
                                RecsPerMinuteText = 0
                            End If

                            lstJobItem.SubItems(5).Text = RecsPerMinuteText.ToString
                            lstJobItem.SubItems(6).Text = js.JobObjRecsPerSecond.ToString
                        End With

                        ' Both colours are set on every update, so a row that changes from errored
                        ' to running loses its red background.
                        Select Case js.JobObjStatus
                            Case CRJobStatistics.StatusTypes.notstarted
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.White
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.Black
                            Case CRJobStatistics.StatusTypes.running
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.White
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.Blue
                            Case CRJobStatistics.StatusTypes.errored
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.Red
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.White
                            Case CRJobStatistics.StatusTypes.aborted
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.White
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.Red
                            Case CRJobStatistics.StatusTypes.completed
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.White
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.Black
                            Case CRJobStatistics.StatusTypes.[partial]
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.White
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.Black
                            Case Else
                                lstJobItem.SubItems(1).BackColor = System.Drawing.Color.White
                                lstJobItem.SubItems(1).ForeColor = System.Drawing.Color.Black
                        End Select

                        Exit For 'Leave the loop when we've updated the item.
                    End If

                Next

                ' New rows turn off UseItemStyleForSubItems; otherwise the item's own style would
                ' override the status subitem's colours.
                If Not JobFound Then
                    Dim Xa As ListViewItem
                    ' Image index 0 refers to StatsImages, which is attached to the list below on
                    ' the first reply.
                    Xa = New ListViewItem(js.JobObj, 0)
                    Xa.UseItemStyleForSubItems = False

                    Select Case js.JobObjStatus
                        Case CRJobStatistics.StatusTypes.notstarted
                            ' This overload takes the text colour before the background colour, so
                            ' errored shows white text on red, aborted shows red text, and running
                            ' shows blue text.
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.Black, System.Drawing.Color.White, JobsList.Font)
                        Case CRJobStatistics.StatusTypes.running
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.Blue, System.Drawing.Color.White, JobsList.Font)
                        Case CRJobStatistics.StatusTypes.errored
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.White, System.Drawing.Color.Red, JobsList.Font)
                        Case CRJobStatistics.StatusTypes.aborted
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.Red, System.Drawing.Color.White, JobsList.Font)
                        Case CRJobStatistics.StatusTypes.completed
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.Black, System.Drawing.Color.White, JobsList.Font)
                        Case CRJobStatistics.StatusTypes.[partial]
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.Black, System.Drawing.Color.White, JobsList.Font)
                        Case Else
                            Xa.SubItems.Add(js.JobObjStatus.ToString(), System.Drawing.Color.Black, System.Drawing.Color.White, JobsList.Font)
                    End Select

                    Xa.SubItems.Add(js.JobObjRecordCount.ToString())
                    Xa.SubItems.Add(js.JobObjStartTime.ToShortTimeString())
                    Dim TimeSpan As TimeSpan = New TimeSpan(0, 0, js.JobObjSecondsDiff)
                    With TimeSpan
                        Dim h As String = Format(.Hours, "#00")
                        ' For minutes 0 to 59, "##00" gives the same text as "#00"; for example, 5
                        ' becomes 05.
                        Dim m As String = Format(.Minutes, "##00")
                        Dim s As String = Format(.Seconds, "00")
                        If .Hours = 0 Then
                            Xa.SubItems.Add(m & ":" & s)
                        Else
                            Xa.SubItems.Add(h & ":" & m & ":" & s)
                        End If
                    End With

                    Dim RecsPerMinuteText As String


                    Dim RecsPerMinute As Long
                    If js.JobObjRecsPerSecond > 0 Then
                        RecsPerMinute = js.JobObjRecsPerSecond * 60
                        RecsPerMinuteText = RecsPerMinute
                    Else
                        RecsPerMinuteText = 0
                    End If

                    Xa.SubItems.Add(RecsPerMinuteText.ToString)

                    Xa.SubItems.Add(js.JobObjRecsPerSecond.ToString)

                    ' Grows the array while keeping the rows already collected; ctr is the index
                    ' of the next free slot.
                    ReDim Preserve al(ctr)
                    al(ctr) = Xa
                    ctr += 1

                End If
            Next

            ' Columns are added after the rows are built but before AddRange, so new rows go into
            ' a list that already has its seven columns.
            If Not m_ColumnsCreated Then
                Dim t As ColumnHeader

                t = New ColumnHeader
                t.Text = "Job Object"
                t.Width = 200
                t.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(t)

                t = New ColumnHeader
                t.Text = "Status"
                t.Width = 70
                t.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(t)

                t = New ColumnHeader
                t.Text = "Record Count"
                t.Width = 90
                t.TextAlign = HorizontalAlignment.Right
                JobsList.Columns.Add(t)

                t = New ColumnHeader
                t.Text = "Started"
                t.Width = 65
                t.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(t)

                t = New ColumnHeader
                t.Text = "Runtime"
                t.Width = 65
                t.TextAlign = HorizontalAlignment.Right
                JobsList.Columns.Add(t)

                t = New ColumnHeader
                t.Text = "Recs Per Minute"
                t.Width = 100
                t.TextAlign = HorizontalAlignment.Right
                JobsList.Columns.Add(t)

                t = New ColumnHeader
                t.Text = "Recs Per Second"
                t.Width = 100
                t.TextAlign = HorizontalAlignment.Right
                JobsList.Columns.Add(t)


                m_ColumnsCreated = True
            End If

            ' al is still Nothing when every job matched an existing row, and then nothing is
            ' added.
            If Not al Is Nothing Then
                If al.GetUpperBound(0) >= 0 Then
                    JobsList.Items.AddRange(al)
                End If
            End If

            Try
                ' Rows with a blank job name are collected first and removed afterwards, because
                ' removing items while looping over Items would break the loop; errors in this
                ' cleanup are swallowed so the update still finishes.
                ReDim al(0)
                Dim tCtr As Integer = 0
                Dim item As ListViewItem
                For Each item In JobsList.Items
                    If item.Text.Trim() = "" Then
                        ReDim Preserve al(tCtr)
                        al(tCtr) = item
                        tCtr += 1
                    End If
                Next

                If Not al Is Nothing Then
                    If al.GetUpperBound(0) >= 0 Then
                        For Each item In al
                            JobsList.Items.Remove(item)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try

            ' The image lists are cleared and then reassigned once per rebuild, so a rebuilt list
            ' picks up StatsImages again.
            If Not m_ImagesCreated Then
                JobsList.LargeImageList = Nothing
                JobsList.SmallImageList = Nothing

                JobsList.LargeImageList = StatsImages
                JobsList.SmallImageList = StatsImages

                m_ImagesCreated = True
            End If

            ' Leaving here still runs Finally, which unfreezes the list.
            Exit Sub

        Catch ex As Exception
            ' Any failure during the update is shown to the user; Finally still restores painting.
            MsgBox(ex.Message)
            Exit Sub
        Finally
            Me.FreezePainting(JobsList) = False
            Dim al(0) As ListViewItem
            al = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the send-and-wait wrapper when a request gets no reply. After telling the user, it
    ''' passes the current connection and the configured wait time back to the wrapper's Reset.
    ''' </summary>
    Private Sub CRServerConnection_TimedOut()
        MsgBox("Timed out waiting for Server")
        If Not m_SendAndWait Is Nothing Then
            m_SendAndWait.Reset(CRServerConnection, m_ServerWaitTime)
        End If
    End Sub

    ''' <summary>
    ''' Runs as the connection's close event and is also called from Closing and Timer1. A
    ''' connection that still validates is disconnected quietly, with errors ignored. An invalid one
    ''' means the server dropped the link, so the user is told and the form closes.
    ''' </summary>
    Private Sub CRServerConnection_ConnectionClosed()
        If CRServerConnection Is Nothing Then Exit Sub
        Dim CRGUIFuncs As PelreTo.PririRia.CRGlobalFunctions = New PelreTo.PririRia.CRGlobalFunctions

        If CRGUIFuncs.ValidateConnection(CRServerConnection, False) Then
            Try
                CRServerConnection.Disconnect()
            Catch ex As Exception
            Finally
                ' The field is cleared even when Disconnect throws, so later checks see no
                ' connection.
                CRServerConnection = Nothing
            End Try
        Else
            CRServerConnection = Nothing
            MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
            Me.Close()

        End If

        CRGUIFuncs = Nothing

    End Sub

    ''' <summary>
    ''' Moves reply handling from the raw DataReceived event to the wrapper's ServerResponse event,
    ''' so each reply is handled through the wrapper only. Every caller disables Timer1 first, so
    ''' this runs once per connection, and the first request goes out right away.
    ''' </summary>
    Private Sub InitSetup(ByVal GetAppDomainsFlag As Boolean)
        RemoveHandler CRServerConnection.DataReceived, AddressOf CRServerConnection_DataReceived
        ' The wrapper's wait time comes from Globals.ServerWaitTime, not from the config value
        ' held in m_ServerWaitTime.
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(CRServerConnection, Globals.ServerWaitTime)
        AddHandler m_SendAndWait.ServerResponse, AddressOf CRServerConnection_DataReceived
        AddHandler m_SendAndWait.ServerTimeout, AddressOf CRServerConnection_TimedOut

        ' The first tick uses a fixed one second; that tick then switches to the interval chosen
        ' in ctlRefreshEvery.
        LoopTimer.Interval = 1000
        LoopTimer.Enabled = True
        RefreshStatsView()

    End Sub

    ''' <summary>
    ''' Sends nothing until InitSetup has created the wrapper. The request names
    ''' m_JobStatisticsFile, and PROCESSJOBSTATISTICSFILE replies are sent by the dispatcher to
    ''' ProcessJobStatisticsFile.
    ''' </summary>
    Private Sub RefreshStatsView()
        Dim CRGUIFuncs As PelreTo.PririRia.CRGlobalFunctions = New PelreTo.PririRia.CRGlobalFunctions

        If Not (m_SendAndWait Is Nothing) Then
            Dim SendObj As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATISTICSFILE")
            Dim objSM As PelreTo.PririRia.CRSimpleMessage = New PelreTo.PririRia.CRSimpleMessage(m_JobStatisticsFile)

            SendObj.ObjectToProcess = objSM

            If CRGUIFuncs.ValidateConnection(CRServerConnection, True) Then
                m_SendAndWait.Send(SendObj)
            End If

            CRGUIFuncs = Nothing
        End If
    End Sub

    '--- FreezePainting
    Public Property FreezePainting(ByVal vControl As Control) As Boolean
        Get
            'Return whether or not painting to the control is frozen
            If mPaintFrozenHT.ContainsKey(vControl.GetHashCode) = False Then
                ' A control with no entry has never been frozen, or has been fully unfrozen.
                Return False
            Else
                ' Entries are keyed by the control's hash code, and any count above zero means
                ' frozen.
                Dim mPaintFrozen As PaintFrozenCount = mPaintFrozenHT.Item(vControl.GetHashCode)
                Return mPaintFrozen.Count > 0
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Works as a nesting counter. Redraw is switched off when the count goes from 0 to 1
            ' and back on when it returns to 0. For example, after two freezes and one unfreeze
            ' the count is 1 and the control stays frozen.
            If mPaintFrozenHT.ContainsKey(vControl.GetHashCode) = False Then
                mPaintFrozenHT.Item(vControl.GetHashCode) = New PaintFrozenCount
            End If
            'If we're freezing paint for the first time, changing the ReDraw property to be false
            Dim mPaintFrozen As PaintFrozenCount = mPaintFrozenHT.Item(vControl.GetHashCode)
            ' A freeze on a control with no handle or one that is hidden is not counted, so its
            ' matching unfreeze finds a count of 0 and exits, keeping the two balanced.
            If value And vControl.IsHandleCreated And vControl.Visible Then
                If mPaintFrozen.Count = 0 Then
                    SendMessageAPI(vControl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
                End If
                mPaintFrozen.Count += 1
            End If
            If value = False Then
                'We're unfreezing the control
                If mPaintFrozen.Count = 0 Then
                    'Not frozen, exit the procedure
                    Exit Property
                End If
                'Decrement the count of how many times we had frozen
                mPaintFrozen.Count -= 1
                ' Only the last unfreeze re-enables redraw and removes the entry; earlier ones
                ' just lower the count.
                If mPaintFrozen.Count = 0 Then
                    'Count down to zero, so the control hasn't been frozen more than we've unfrozen
                    'set the control so it can be redrawn
                    SendMessageAPI(vControl.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
                    ' Invalidating with children forces a full repaint, because changes made while
                    ' redraw was off were never painted.
                    vControl.Invalidate(True)
                    'Remove it from the PaintFrozen collection
                    mPaintFrozenHT.Remove(vControl.GetHashCode)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handshake wait. If the connection is valid, it starts polling at once. If client info was
    ''' sent but the connection is not valid, it starts only if a connection object exists, and
    ''' otherwise reports and closes. If neither is true, it counts ticks until m_ServerWaitTime is
    ''' passed, then checks one last time.
    ''' </summary>
    Private Sub Timer1_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Not (CRServerConnection Is Nothing) AndAlso CRServerConnection.ConnectionValid Then

            If Not (m_AppDomains Is Nothing) Then
                Timer1.Enabled = False

                m_ValidConnection = True
                m_ClientInfoSent = True
                InitSetup(False)
            Else
                Timer1.Enabled = False

                m_ValidConnection = True
                m_ClientInfoSent = True
                InitSetup(True)

            End If
        Else
            ' Evaluates as (Not m_ValidConnection) And m_ClientInfoSent.
            If Not (m_ValidConnection) And (m_ClientInfoSent) Then
                Timer1.Enabled = False

                m_ValidConnection = True
                If Not (CRServerConnection Is Nothing) Then
                    InitSetup(True)
                Else
                    Timer1.Enabled = False
                    m_ValidConnection = False
                    m_ClientInfoSent = False
                    MsgBox("No response from the Server", MsgBoxStyle.Exclamation, "Error")
                    Me.Close()
                End If
            Else
                If Not (m_ValidConnection) And Not (m_ClientInfoSent) Then
                    m_NumTicks += 1
                    ' Uses greater than, so with a wait time of 30 the final check runs on the
                    ' 31st tick.
                    If m_NumTicks > m_ServerWaitTime Then
                        Timer1.Enabled = False

                        If Not (CRServerConnection Is Nothing) Then
                            'They're connected, send them on through
                            If CRServerConnection.ConnectionValid Then
                                m_ValidConnection = True
                                m_ClientInfoSent = True
                                InitSetup(True)
                            End If
                        End If

                        If Not (m_ValidConnection) Then
                            If Not (m_NoServerResponse) Then
                                MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
                                Try
                                    ' This call may close the form itself; Finally closes it
                                    ' either way, and any exception is ignored.
                                    CRServerConnection_ConnectionClosed()
                                Catch ex As Exception

                                Finally
                                    Me.Close()
                                End Try
                            End If
                            ' Marks the server as unresponsive so the disconnect message is not
                            ' shown again.
                            m_NoServerResponse = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Polling stops first so no request goes out during teardown. The wrapper's events are then
    ''' unhooked so late replies or timeouts do not reach this form, and finally the connection is
    ''' closed. Errors are swallowed so teardown never throws from Closing.
    ''' </summary>
    Private Sub JobMonitorForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        LoopTimer.Enabled = False

        Try
            If Not (m_SendAndWait Is Nothing) Then
                m_SendAndWait.UnHookEvents()
                RemoveHandler m_SendAndWait.ServerResponse, AddressOf CRServerConnection_DataReceived
                RemoveHandler m_SendAndWait.ServerTimeout, AddressOf CRServerConnection_TimedOut
                m_SendAndWait = Nothing
            End If

            m_AppDomains = Nothing
            CRServerConnection_ConnectionClosed()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoopTimer_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoopTimer.Tick
        ' Every tick sends a request; the reply is handled asynchronously through the dispatcher.
        RefreshStatsView()
        If m_JustIn Then
            ' The spinner value is in seconds, so 5 becomes a 5000 ms interval.
            LoopTimer.Interval = CInt(ctlRefreshEvery.Value * 1000)
            m_JustIn = False
        End If
    End Sub

    Private Sub ctlRefreshEvery_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlRefreshEvery.ValueChanged
        ' Changes before the first tick are ignored because that tick reads the spinner anyway.
        ' Disabling and re-enabling the timer restarts the countdown with the new interval.
        If Not (m_JustIn) Then
            LoopTimer.Enabled = False
            LoopTimer.Interval = CInt(ctlRefreshEvery.Value * 1000)
            LoopTimer.Enabled = True
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' A shared hidden form serves as the owner window for the help viewer. Help errors are
            ' ignored.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            ' Makes the hidden owner form create its handle before it is passed to ShowHelp.
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            ' Opens the Job_Control.htm topic in the same CHM file used by the HelpProvider.
            Help.ShowHelp(helpOwnerFrm, ThePath & "VISHelp.chm", HelpNavigator.Topic, "Job_Control.htm")
        Catch ex As Exception

        End Try
    End Sub
End Class
