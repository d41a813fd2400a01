' Implements a Windows Forms job-control window for a job server reached through a
' SmartConnection. On load it connects, and Timer1 waits for the link to become valid; after that,
' every reply comes back through a CRSendAndWait into one command dispatcher. The server's
' application domains fill a combo box. The chosen domain's job folders are loaded into a tree one
' level at a time as nodes expand, and the selected folder's jobs appear in a list refreshed from
' the server's job status file on each LoopTimer tick. Buttons and menu items build CRJobWorld
' paths for the selected row to send stop, reset, delete and log requests, open monitor and
' scheduler windows, or raise OpenDesign; shared fields such as the current domain, the relative
' folder and m_BuildingDirectory tie each asynchronous reply back to the request that caused it.
Imports System.Xml
Imports System.IO
Imports System.Diagnostics
Imports System.Drawing.Printing.PrinterSettings
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports LanraTor.LanraTor
Imports PelreTo.PririRia


Public Class JobControlForm
    ''' <summary>
    ''' Shared across all instances so repeated Help clicks reuse one hidden owner form;
    ''' btnHelp_Click recreates it only when it is Nothing or has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form

    Private CRServerConnection As SmartConnection
    ''' <summary>
    ''' Set once the client info has gone out, or when Timer1 sees a valid connection; together with
    ''' m_ValidConnection it decides which branch of Timer1_Tick runs.
    ''' </summary>
    Private m_ClientInfoSent As Boolean
    ''' <summary>
    ''' Counts Timer1 ticks while neither handshake flag is set; once it exceeds the configured
    ''' server timeout the attempt is treated as unanswered, so that timeout is measured in ticks of
    ''' Timer1.
    ''' </summary>
    Private m_NumTicks As Integer
    ''' <summary>
    ''' Keeps Timer1_Tick from reporting "no response" and closing the connection more than once.
    ''' </summary>
    Private m_NoServerResponse As Boolean
    ''' <summary>
    ''' Created in InitSetup; every request after the handshake is sent through it, and its
    ''' ServerResponse event feeds the same dispatcher as the raw DataReceived event. Code that
    ''' sends checks it for Nothing first.
    ''' </summary>
    Private m_SendAndWait As CRSendAndWait

    ''' <summary>
    ''' Domain list, taken either from the connection object passed with SENDCLIENTINFO or from the
    ''' ADMIN_PROCESSAPPDOMAINLIST reply; every lookup into it matches the combo text
    ''' case-insensitively.
    ''' </summary>
    Private m_AppDomains() As CRApplicationDomain
    Private m_CurAppDomain As CRApplicationDomain
    ''' <summary>
    ''' Folder of the selected tree node relative to the domain root, with values such as "\" for
    ''' the root or "\Daily\" below it; job status rows are shown only when their JobPath equals it
    ''' exactly.
    ''' </summary>
    Private m_CurRelativePath As String
    ''' <summary>
    ''' Held as a String but read back with CBool; True makes the next job status reply clear the
    ''' list and recreate columns and image lists. SetupVarPointers sets it on every folder change.
    ''' </summary>
    Private m_RebuildListFlag As String
    Private m_ValidConnection As Boolean

    ''' <summary>
    ''' Tree node whose directory request is outstanding; ProcessDirectoryInfo and EnumerateDirs add
    ''' the returned folders under it and then select it.
    ''' </summary>
    Private LastFullPathRequestNode As TreeNode

    Private m_LastLogRequest As String
    Private m_LastJobName As String

    ''' <summary>
    ''' Directory reply currently being processed; cleared before each new request and in
    ''' ProcessDirectoryInfo's Finally block.
    ''' </summary>
    Private DirInfo As CRServerDirectoryInfo

    ''' <summary>
    ''' Root file path of the selected application domain with a trailing backslash;
    ''' JobsTree_BeforeExpand prefixes it and the domain name to node paths.
    ''' </summary>
    Private ADPath As String

    ''' <summary>
    ''' Only when True are .xml files listed as leaf nodes in the tree; Load sets it False.
    ''' </summary>
    Private m_ShowFiles As Boolean
    ''' <summary>
    ''' True right after load or a directory reply: the next LoopTimer tick switches to the user's
    ''' refresh interval, and until then changes to ctlRefreshEvery are ignored.
    ''' </summary>
    Private m_JustIn As Boolean
    ''' <summary>
    ''' True while a directory request is outstanding; LoopTimer_Tick and RefreshJobsView skip job
    ''' status polling until ProcessDirectoryInfo clears it.
    ''' </summary>
    Private m_BuildingDirectory As Boolean
    Private m_ClientDNSName As String
    Private m_ClientIPAddress As String

    Private m_ServerIP As String
    Private m_ServerPort As String
    Private m_User As String
    Private m_Pwd As String
    ''' <summary>
    ''' Win32 SendMessage, used only by FreezePainting to send WM_SETREDRAW; the window handle is
    ''' passed as a 32-bit integer from Handle.ToInt32.
    ''' </summary>
    Private Declare Function SendMessageAPI Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Long) As Long
    ''' <summary>
    ''' WM_SETREDRAW: a wParam of 0 stops the window from redrawing, and 1 lets it redraw again.
    ''' </summary>
    Private Const WM_SETREDRAW = &HB

    ''' <summary>
    ''' Maps a control's GetHashCode value to its PaintFrozenCount, so nested FreezePainting calls
    ''' on the same control share one counter.
    ''' </summary>
    Dim mPaintFrozenHT As New Hashtable

    ''' <summary>
    ''' A reference type, so the counter can be changed in place after it is fetched from the
    ''' Hashtable.
    ''' </summary>
    Private Class PaintFrozenCount
        Public Count As Integer
    End Class

    Private m_ColumnsCreated As Boolean
    Private m_ImagesCreated As Boolean

    Private ThePath As String
    ''' <summary>
    ''' Set by ForceCollapsedNodeRefresh before its refresh request; the matching job status reply
    ''' consumes it and skips re-expanding the selected node, which would otherwise reopen the node
    ''' just collapsed.
    ''' </summary>
    Private m_IsCollapsing As Boolean
    ''' <summary>
    ''' Raised from the context menu with the full path of the selected job's design file.
    ''' </summary>
    Public Event OpenDesign(ByVal JobXMLPath As String)

    Private m_NoConnectionMessageBoxSent As Boolean

    ''' <summary>
    ''' Only stores the server address, port and credentials; Connect uses the address and port on
    ''' load, and ShowMonitor passes all four to each JobMonitorForm it opens.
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
    ''' Resets every connection and list flag before Connect, because Timer1 and the later replies
    ''' read them. The Scheduler button starts enabled and is disabled only when a SCHEDULING scheme
    ''' exists and is Off.
    ''' </summary>
    Private Sub JobControlForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'gets the current directory , and adds a slash to it 
        'if one doesn't already exist

        ThePath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Guarantees a trailing backslash so file names can be appended directly; a base of C:\App
        ' becomes C:\App\ and the help file resolves inside it.
        If ThePath.Chars(ThePath.Length - 1) <> "\" Then
            ThePath = ThePath & "\"
        End If
        HelpProvider1.HelpNamespace = ThePath & "VISHelp.chm"

        m_ValidConnection = False
        m_NumTicks = 0
        m_ClientInfoSent = False

        m_AppDomains = Nothing
        m_ShowFiles = False

        m_JustIn = True
        m_ColumnsCreated = False
        m_ImagesCreated = False

        ' The first status reply after load must build the list from scratch, so the rebuild flag
        ' starts True.
        m_RebuildListFlag = True
        m_BuildingDirectory = False
        m_IsCollapsing = False
        m_NoConnectionMessageBoxSent = False

        SetupListView()

        Me.btnScheduler.Enabled = True

        ' ClientSchemes may be Nothing or may lack a SCHEDULING entry; either case keeps the
        ' button enabled.
        If Not ClientSchemes Is Nothing Then
            Dim ThisScheme As CalnoRix.CRSmartyPants.VISScheme = Nothing
            ThisScheme = ClientSchemes.GetScheme("SCHEDULING")
            If Not (ThisScheme Is Nothing) Then
                If ThisScheme.OnOff = CalnoRix.CRSmartyPants.VISScheme.OnOffModes.Off Then
                    'The scheming is off for scheduling, disable the control
                    Me.btnScheduler.Enabled = False
                End If
            End If
        End If

        Connect()

    End Sub

    ''' <summary>
    ''' Details view with whole-row selection and ascending sort on item text, which is the job
    ''' name; the columns themselves are added by ProcessJobStatusFile.
    ''' </summary>
    Private Sub SetupListView()
        JobsList.View = View.Details
        JobsList.LabelEdit = False
        JobsList.AllowColumnReorder = False
        JobsList.CheckBoxes = False
        JobsList.FullRowSelect = True
        JobsList.GridLines = False
        JobsList.Sorting = SortOrder.Ascending

    End Sub

    ''' <summary>
    ''' Opens a fresh server connection and starts Timer1 to wait for the handshake. The outcome is
    ''' not returned but left in m_NoServerResponse and the Timer1 state; any exception is shown in
    ''' a message box.
    ''' </summary>
    Private Sub Connect()

        Dim ThisCurrentConnection As New CRCurrentConnection
        Dim GlobalFunctions As New CRGlobalFunctions
        Dim bValid As Boolean

        m_ValidConnection = False
        m_ClientInfoSent = False
        m_NumTicks = 0

        ' The host name is upper-cased, and the IP address is the first address the resolver
        ' returns for this host; both are sent to the server in SendClientInfoToServer.
        m_ClientDNSName = UCase(Net.Dns.GetHostName())
        m_ClientIPAddress = Net.Dns.GetHostByName(Net.Dns.GetHostName()).AddressList(0).ToString()

        ' A still-valid connection from an earlier call is disconnected first, so only one
        ' connection raises events into this form.
        bValid = GlobalFunctions.ValidateConnection(CRServerConnection, False)

        If bValid = True Then
            CRServerConnection.Disconnect()
            CRServerConnection = Nothing
        End If
        Try

            CRServerConnection = New PelreTo.PririRia.SmartConnection
            CRServerConnection.Synchronize(Nothing)
            ' Handlers are attached before ConnectTo so they are in place when the connection
            ' starts; InitSetup later detaches DataReceived again.
            AddHandler CRServerConnection.DataReceived, AddressOf CRServerConnection_DataReceived
            AddHandler CRServerConnection.ConnectionClosed, AddressOf CRServerConnection_ConnectionClosed

            CRServerConnection.ConnectTo(m_ServerIP, CInt(m_ServerPort))

            ' An invalid connection is dropped to Nothing here, so the second ValidateConnection
            ' call below decides whether Timer1 runs.
            If Not (CRServerConnection Is Nothing) Then
                bValid = CRServerConnection.ConnectionValid
                If bValid = False Then
                    CRServerConnection = Nothing
                End If
            Else
                ServerStatusChanged("Unable to connect to server")
            End If

            bValid = GlobalFunctions.ValidateConnection(CRServerConnection, False)

            If bValid = True Then
                m_NoServerResponse = False
                ' Timer1 then polls until the connection becomes valid or the tick count passes
                ' the timeout.
                Timer1.Enabled = True

            Else
                m_NoServerResponse = True
                Timer1.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(ProcessException(ex, "Connect"), MsgBoxStyle.Exclamation, "Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Single dispatcher for server replies, reached first from the connection's DataReceived event
    ''' and, after InitSetup, from CRSendAndWait.ServerResponse. Only CRProcessCommand objects are
    ''' handled, and unknown commands are ignored. The cursor is restored to default on every path
    ''' because requests such as expanding a folder set the wait cursor.
    ''' </summary>
    Private Sub CRServerConnection_DataReceived(ByVal data As Object)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        If TypeOf data Is CRProcessCommand Then

            Dim PC As CRProcessCommand
            PC = data

            Select Case PC.Command
                Case "SENDCLIENTINFO"
                    'a request for client info
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    SendClientInfoToServer(PC.ObjectToProcess)

                Case "PROCESSSERVERERROR"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    BuildServerErrorMessage(PC.ObjectToProcess)

                Case "ADMIN_PROCESSAPPDOMAINLIST"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessGetAppDomains(PC.ObjectToProcess)

                Case "PROCESSDIRECTORYINFO"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessDirectoryInfo(PC.ObjectToProcess)

                Case "PROCESSJOBSTATUSFILE"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessJobStatusFile(PC.ObjectToProcess)

                Case "PROCESSSTARTPROCESS"
                    'the message was sent , now just check to make sure the server
                    'got it
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessStartProcess(PC.ObjectToProcess)

                Case "PROCESSSTOPPROCESS"
                    'the message was sent , now just check to make sure the server
                    'got it
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessStopProcess(PC.ObjectToProcess)

                Case "PROCESSRESETPROCESS"
                    'the message was sent , now just check to make sure the server
                    'got it
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessResetProcess(PC.ObjectToProcess)

                Case "PROCESSFORCERESETPPROCESS"
                    'the message was sent , now just check to make sure the server
                    'got it
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessForceResetProcess(PC.ObjectToProcess)

                Case "PROCESSDELETEJOBRETURN"
                    'lets refresh the jobs tree
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessDeleteJobReturn(PC.ObjectToProcess)

                Case "PROCESSREQUESTLOG"
                    'lets show the log
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessRequestLog(PC.ObjectToProcess)

            End Select
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Answers the server's SENDCLIENTINFO request with this machine's DNS name and IP address.
    ''' When the request carries a CRConnObject, its domain list is cached, which lets Timer1_Tick
    ''' build the combo directly instead of requesting the domains again. m_ClientInfoSent is set
    ''' only when the connection validates and the send is made.
    ''' </summary>
    Public Sub SendClientInfoToServer(ByVal obj As Object)
        'ok, lets send the client info to the server

        Dim CI As New SoltaRixInfo
        Dim PC As New CRProcessCommand("PROCESSCLIENTINFO", CRProcessCommand.CRCommandState.NoState)

        If TypeOf obj Is CRConnObject Then
            m_AppDomains = CType(obj, CRConnObject).AppDomains
        End If

        CI.DNSName = m_ClientDNSName
        CI.IPAddress = m_ClientIPAddress

        PC.ObjectToProcess = CI


        Dim bRes As Boolean

        Dim GlobalFunctions As New CRGlobalFunctions

        bRes = GlobalFunctions.ValidateConnection(CRServerConnection, True)
        If bRes Then
            CRServerConnection.Send(PC)
            m_ClientInfoSent = True
        End If

        GlobalFunctions = Nothing

    End Sub

    ''' <summary>
    ''' Requests the domain list; does nothing until InitSetup has created m_SendAndWait. The reply
    ''' arrives as ADMIN_PROCESSAPPDOMAINLIST and is handled by ProcessGetAppDomains.
    ''' </summary>
    Public Sub GetAppDomains()

        Dim PC As CRProcessCommand
        Dim GlobalFunctions As New CRGlobalFunctions

        'tell server we need to obtain the app domains list
        If Not (m_SendAndWait Is Nothing) Then
            'set everything
            'send them the request to obtain the app domains
            PC = New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.NoState)
            PC.ObjectToProcess = Nothing

            Dim bRes As Boolean

            bRes = GlobalFunctions.ValidateConnection(CRServerConnection, True)
            If bRes Then
                m_SendAndWait.Send(PC)
            End If

            GlobalFunctions = Nothing
        End If

    End Sub

    ''' <summary>
    ''' When obj is not a domain array, the cached m_AppDomains is used instead; Timer1_Tick relies
    ''' on this by passing the cached array itself. The combo is refilled, its first entry selected,
    ''' and the tree reset to a single expandable Jobs root for that domain.
    ''' </summary>
    Private Sub ProcessGetAppDomains(ByVal obj As Object)
        Dim DN As CRApplicationDomain
        Dim AppDomainMatch As CRApplicationDomain = Nothing
        Dim ADSel As String = Nothing

        If TypeOf obj Is CRApplicationDomain() Then
            m_AppDomains = CType(obj, CRApplicationDomain())
        End If
        If Not (m_AppDomains Is Nothing) Then
            Me.cboAppDomains.Items.Clear()

            'refresh the cbo box, and select the only item
            Dim SecurityCheck As New DralaVio.LanraTor.CRSecurityCheck(MyCurrentRoles)
            ' A domain is listed only when the security check answers Yes for job control or the
            ' current user is an administrator.
            For Each DN In Me.m_AppDomains
                If SecurityCheck.CanUserJobControlIn(DN.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.Yes Or MyUserRoles.Users.Item(CurrentUsername).IsAdmin = True Then
                    Me.cboAppDomains.Items.Add(DN.m_ApplicationDomainName)
                End If

            Next

            SecurityCheck = Nothing

            'figure out whats selected 
            If Me.cboAppDomains.Items.Count > 0 Then
                ' Moving the index from -1 to 0 raises SelectedIndexChanged, so RefreshTree runs
                ' here before the code below rebuilds the same Jobs root.
                Me.cboAppDomains.SelectedIndex = 0
            Else
                ' With no permitted domains the form has nothing to show, so it warns and closes.
                MsgBox("Application Domain list is empty, you may not have proper security access to any Application Domains", , "Warning")
                Me.Close()
                Exit Sub
            End If

            ADSel = Me.cboAppDomains.Items(Me.cboAppDomains.SelectedIndex)

            AppDomainMatch = Nothing
            'find out which name matches the master appdomain object
            For Each DN In Me.m_AppDomains
                If DN.m_ApplicationDomainName.ToUpper = ADSel.ToUpper Then
                    AppDomainMatch = DN
                End If
            Next


            Dim oNode As TreeNode
            Dim sNode As TreeNode
            Dim NewNode As TreeNode
            Dim ex As Exception

            Me.JobsTree.Nodes.Clear()

            oNode = New TreeNode
            Try

                oNode.ImageIndex = 0
                oNode.SelectedImageIndex = 0
                ADPath = AppDomainMatch.m_FilePath
                If Not (ADPath.Chars(ADPath.Length - 1) = "\") Then
                    ADPath = ADPath & "\"
                End If

                oNode.Text = "Jobs"
                Me.JobsTree.Nodes.Add(oNode)

                sNode = Nothing
                ' The empty-text child is a placeholder that makes the root expandable;
                ' JobsTree_BeforeExpand treats a single empty child as "not yet loaded".
                NewNode = New TreeNode
                NewNode.Text = ""
                oNode.Nodes.Add(NewNode)

                ' Expanding fires BeforeExpand, which removes the placeholder and requests the
                ' root folder listing from the server.
                Me.JobsTree.Nodes.Item(0).Expand()

                m_CurAppDomain = AppDomainMatch
                m_CurRelativePath = "\"

            Catch ex
                MsgBox(ProcessException(ex, "Cannot create initial node:" & ex.ToString), MsgBoxStyle.Exclamation, "Error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles a SENDDIRECTORYINFO reply: adds the returned folders under the node that asked for
    ''' them, selects that node and points the job list at its folder. The Finally block resets
    ''' CRSendAndWait with the configured timeout and clears m_BuildingDirectory, so job status
    ''' polling resumes even after an error or the early exit.
    ''' </summary>
    Private Sub ProcessDirectoryInfo(ByVal obj As Object)
        Dim TimeOutValue As Integer
        Dim ThisConfigFile As BradaVex.CR.CRConfigFile
        Try
            'assign the object to the interface
            ThisConfigFile = New BradaVex.CR.CRConfigFile
            ' The timeout is read fresh from the configuration file on each call.
            TimeOutValue = ThisConfigFile.ConfigSettings.ServerTimeout
            ThisConfigFile.Cleanup()
            ThisConfigFile = Nothing


            DirInfo = obj
            ' Both lists being Nothing is reported as a drive that is not ready; an empty but
            ' non-null list is processed normally.
            If DirInfo.ServerDirectories Is Nothing And DirInfo.ServerFiles Is Nothing Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MsgBox("Drive is not ready")
                m_SendAndWait.Reset(CRServerConnection, TimeOutValue)
                Exit Sub
            End If
            'we've got everything need to expand this node
            EnumerateDirs(DirInfo)

            Me.LastFullPathRequestNode.Expand()

            Me.JobsTree.SelectedNode = Me.LastFullPathRequestNode

            ' Points m_CurRelativePath at the expanded folder and sets the rebuild flag, so the
            ' next status reply starts the list afresh.
            SetupVarPointers(Me.JobsTree.SelectedNode.FullPath)

            m_BuildingDirectory = False

            ' A 500 ms tick follows soon and refreshes the jobs for the new folder; because
            ' m_JustIn is True, LoopTimer_Tick then restores the user's interval.
            m_JustIn = True
            Me.LoopTimer.Interval = 500

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            DirInfo = Nothing
            m_SendAndWait.Reset(CRServerConnection, TimeOutValue)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            m_BuildingDirectory = False
        End Try
    End Sub

    ''' <summary>
    ''' Merges an ADMIN_REQUESTJOBSTATUSFILE reply into the job list without clearing it on every
    ''' poll. Rows whose text matches a job name are updated in place, new jobs in the current
    ''' folder are collected and added with one AddRange, and rows no longer reported are removed.
    ''' Painting is frozen for the whole merge and unfrozen in Finally, which also runs on the early
    ''' Exit Sub for a reply that is not a collection.
    ''' </summary>
    Private Sub ProcessJobStatusFile(ByVal obj As Object)

        Dim col As ColumnHeader
        Dim LI As ListViewItem
        Dim MyJS As CRJobStatus

        Dim i As Integer
        Dim AL() As ListViewItem
        Dim Tli As ListViewItem
        Dim StaleCount As Integer
        Dim msg As String
        Dim bValid As Boolean
        Dim ex As Exception

        Dim refreshstring As String
        Dim JobStatusInfo As CRJobStatusCollection

        Try
            Me.FreezePainting(Me.JobsList) = True

            If TypeOf obj Is CRJobStatusCollection Then
                JobStatusInfo = CType(obj, CRJobStatusCollection)
            Else
                Exit Sub
            End If

            ' A folder change sets the flag, so the list is emptied and columns and image lists
            ' are rebuilt; otherwise existing rows survive between polls.
            If CBool(m_RebuildListFlag) = True Then
                Me.JobsList.Clear()
                m_ColumnsCreated = False
                m_ImagesCreated = False
                m_RebuildListFlag = False
            End If

            If m_ColumnsCreated = False Then
                Me.JobsList.Columns.Clear()
            End If

            'Create an array large enough to add all items from the old list that need to stay
            i = 0
            For Each newjs As CRJobStatus In JobStatusInfo
                bValid = False

                ' Only jobs whose JobPath equals the selected folder exactly are shown; with
                ' "\Daily\" selected, a job reported under "\" is skipped.
                If m_CurRelativePath = newjs.JobPath Then
                    For Each Tli In JobsList.Items
                        ' Sub-items 1 to 4 line up with the Status, PID, Started and Ended
                        ' columns; the first column is the item text itself.
                        If newjs.JobName = Tli.Text Then
                            bValid = True
                            'first column is the job name
                            Tli.SubItems(1).Text = newjs.JobStatus.ToString
                            Tli.SubItems(2).Text = newjs.ProcessID
                            Tli.SubItems(3).Text = newjs.RunFromDate & " " & newjs.RunFromTime
                            Tli.SubItems(4).Text = newjs.RunToDate & " " & newjs.RunToTime

                            ' Status colours: Stalled is white on red, Running is blue text,
                            ' Failed is red text, and every other status is black on white. New
                            ' rows below use the same mapping.
                            Select Case newjs.JobStatus
                                Case CRJobStatus.StatusTypes.Complete
                                    Tli.SubItems(1).BackColor = Color.White
                                    Tli.SubItems(1).ForeColor = Color.Black
                                Case CRJobStatus.StatusTypes.Running
                                    Tli.SubItems(1).BackColor = Color.White
                                    Tli.SubItems(1).ForeColor = Color.Blue
                                Case CRJobStatus.StatusTypes.Stalled
                                    Tli.SubItems(1).BackColor = Color.Red
                                    Tli.SubItems(1).ForeColor = Color.White
                                Case CRJobStatus.StatusTypes.Failed
                                    Tli.SubItems(1).BackColor = Color.White
                                    Tli.SubItems(1).ForeColor = Color.Red
                                Case CRJobStatus.StatusTypes.Initializing
                                    Tli.SubItems(1).BackColor = Color.White
                                    Tli.SubItems(1).ForeColor = Color.Black
                                Case CRJobStatus.StatusTypes.Queued
                                    Tli.SubItems(1).BackColor = Color.White
                                    Tli.SubItems(1).ForeColor = Color.Black
                                Case Else
                                    Tli.SubItems(1).BackColor = Color.White
                                    Tli.SubItems(1).ForeColor = Color.Black
                            End Select
                            Exit For
                        End If
                    Next
                    If Not (bValid) Then
                        Dim LV As ListViewItem
                        ' Image 3 marks a sequence job and image 2 any other job; ResetJob and
                        ' ShowMonitor later read ImageIndex 3 to tell sequences apart.
                        If newjs.JobType = CRJobStatus.JobTypes.Sequence Then
                            LV = New ListViewItem(newjs.JobName, 3)
                        Else
                            LV = New ListViewItem(newjs.JobName, 2)
                        End If
                        ' Without this, the row's own style would be drawn instead of the
                        ' per-sub-item colours set below.
                        LV.UseItemStyleForSubItems = False

                        Select Case newjs.JobStatus
                            Case CRJobStatus.StatusTypes.Complete
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.Black, Color.White, Me.JobsList.Font)
                            Case CRJobStatus.StatusTypes.Running
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.Blue, Color.White, Me.JobsList.Font)
                            Case CRJobStatus.StatusTypes.Stalled
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.White, Color.Red, Me.JobsList.Font)
                            Case CRJobStatus.StatusTypes.Failed
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.Red, Color.White, Me.JobsList.Font)
                            Case CRJobStatus.StatusTypes.Initializing
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.Black, Color.White, Me.JobsList.Font)
                            Case CRJobStatus.StatusTypes.Queued
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.Black, Color.White, Me.JobsList.Font)
                            Case Else
                                LV.SubItems.Add(newjs.JobStatus.ToString, Color.Black, Color.White, Me.JobsList.Font)
                        End Select
                        LV.SubItems.Add(newjs.ProcessID)
                        LV.SubItems.Add(newjs.RunFromDate & " " & newjs.RunFromTime)
                        LV.SubItems.Add(newjs.RunToDate & " " & newjs.RunToTime)
                        ' The array grows by one per new job, so after n new jobs it holds them at
                        ' indexes 0 to n-1; it stays Nothing when no job is new.
                        ReDim Preserve AL(i)
                        AL(i) = LV
                        i = i + 1
                    End If

                End If
            Next

            ' Columns are created after the rows are built and only once per rebuild, matching the
            ' four sub-items each row carries.
            If m_ColumnsCreated = False Then

                col = New ColumnHeader
                col.Text = "Job"
                col.Width = 200
                col.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(col)

                col = New ColumnHeader
                col.Text = "Status"
                col.Width = 80
                col.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(col)

                col = New ColumnHeader
                col.Text = "PID"
                col.Width = 60
                col.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(col)

                col = New ColumnHeader
                col.Text = "Started"
                col.Width = 150
                col.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(col)

                col = New ColumnHeader
                col.Text = "Ended"
                col.Width = 150
                col.TextAlign = HorizontalAlignment.Left
                JobsList.Columns.Add(col)

                m_ColumnsCreated = True

            End If

            'Add all items to the list view
            If Not (AL Is Nothing) Then
                If AL.GetUpperBound(0) >= 0 Then
                    JobsList.Items.AddRange(AL)
                End If
            End If

            'Now remove items that are no longer present
            Try
                ' The second pass reuses the array to collect stale rows, which are removed
                ' afterwards rather than while JobsList.Items is being enumerated.
                ReDim AL(0)
                StaleCount = 0
                For Each LI In JobsList.Items
                    ' A row is stale when the collection's IndexOf returns -1 for its text; any
                    ' failure in this pass is swallowed so the rest of the merge still completes.
                    If JobStatusInfo.IndexOf(LI.Text) = -1 Then
                        ReDim Preserve AL(StaleCount)
                        AL(StaleCount) = LI
                        StaleCount = StaleCount + 1
                    End If
                Next
                If Not (AL Is Nothing) Then
                    If AL.GetUpperBound(0) >= 0 Then
                        For Each LI In AL
                            JobsList.Items.Remove(LI)
                        Next
                    End If
                End If

            Catch ex

            End Try

            'put images up if they need to be put up

            If m_ImagesCreated = False Then
                'bug in .net, work around is to set them to nothing, and then set them to what we want
                JobsList.LargeImageList = Nothing
                JobsList.SmallImageList = Nothing

                ' The large and small image lists both use TreeListImages and are assigned once
                ' per rebuild.
                JobsList.LargeImageList = TreeListImages
                JobsList.SmallImageList = TreeListImages

                m_ImagesCreated = True

            End If

            ' After a normal poll the selected tree node is kept expanded; a refresh started by a
            ' collapse only clears the flag, so the node stays collapsed.
            If m_IsCollapsing = False Then

                If Not (Me.JobsTree.SelectedNode Is Nothing) Then
                    If Me.JobsTree.SelectedNode.IsExpanded() = False Then
                        Me.JobsTree.SelectedNode.Expand()
                    End If
                End If
            Else
                m_IsCollapsing = False
            End If
        Catch ex
            ' Each status poll comes back here, so the error goes to the status line, not a box.
            ServerStatusChanged(ProcessException(ex, "ProcessJobStatusFile"))
        Finally
            Me.FreezePainting(Me.JobsList) = False

            ReDim AL(0)
            AL = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' An OK reply to a start request refreshes the job list at once instead of waiting for the
    ''' next LoopTimer tick.
    ''' </summary>
    Private Sub ProcessStartProcess(ByVal obj As Object)

        Dim SimpleMessage As CRSimpleMessage

        If TypeOf obj Is CRSimpleMessage Then
            SimpleMessage = obj
        End If

        If SimpleMessage.Message = "OK" Then
            'start message was sent to server and received, so lets refresh the view of the job status files
            RefreshJobsView()
        End If

    End Sub

    ''' <summary>
    ''' A confirmed delete triggers an immediate job list refresh.
    ''' </summary>
    Private Sub ProcessDeleteJobReturn(ByVal obj As Object)
        Dim SimpleMessage As CRSimpleMessage
        If TypeOf obj Is CRSimpleMessage Then
            SimpleMessage = obj
        End If

        If SimpleMessage.Message = "OK" Then
            'delete message was sent to server and received, so lets refresh the view of the job status files
            RefreshJobsView()
        End If

    End Sub

    ''' <summary>
    ''' Only an OK reply is reported; any other message text produces no box.
    ''' </summary>
    Private Sub ProcessStopProcess(ByVal obj As Object)

        Dim SimpleMessage As CRSimpleMessage

        If TypeOf obj Is CRSimpleMessage Then
            SimpleMessage = obj
        End If

        If SimpleMessage.Message = "OK" Then
            MsgBox("Job stop message sent to server successfully", MsgBoxStyle.OkOnly, "Information")
        End If

    End Sub

    ''' <summary>
    ''' Null replies and non-message objects are ignored; only an OK message produces the
    ''' confirmation box.
    ''' </summary>
    Private Sub ProcessResetProcess(ByVal obj As Object)

        Dim SimpleMessage As CRSimpleMessage
        If obj Is Nothing = False Then


            If TypeOf obj Is CRSimpleMessage Then
                SimpleMessage = obj
            End If

            If Not (SimpleMessage Is Nothing) Then
                If SimpleMessage.Message = "OK" Then
                    MsgBox("Job reset message sent to server successfully", MsgBoxStyle.OkOnly, "Information")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles the reply to a forced reset (Ctrl held in ResetJob) the same way as a normal reset,
    ''' with the same confirmation text.
    ''' </summary>
    Private Sub ProcessForceResetProcess(ByVal obj As Object)

        Dim SimpleMessage As CRSimpleMessage
        If obj Is Nothing = False Then


            If TypeOf obj Is CRSimpleMessage Then
                SimpleMessage = obj
            End If

            If Not (SimpleMessage Is Nothing) Then
                If SimpleMessage.Message = "OK" Then
                    MsgBox("Job reset message sent to server successfully", MsgBoxStyle.OkOnly, "Information")
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Shows the log for the last RequestLog call in a modal viewer, using the job name and log
    ''' path saved then. Holding Ctrl when the reply is processed selects LogViewer; otherwise
    ''' GroupedLogViewer is shown. Each viewer receives the live connection and the configured
    ''' timeout, and is disposed after it closes.
    ''' </summary>
    Private Sub ProcessRequestLog(ByVal obj As Object)

        Dim ThisConfigFile As New BradaVex.CR.CRConfigFile
        Dim TimeOutValue As Integer
        TimeOutValue = ThisConfigFile.ConfigSettings.ServerTimeout
        ThisConfigFile.Cleanup()
        ThisConfigFile = Nothing

        Dim GroupedViewer As GroupedLogViewer
        Dim LE As LanraTor.LanraTor.CRLogEventCollection
        If TypeOf obj Is LanraTor.LanraTor.CRLogEventCollection Then
            LE = CType(obj, LanraTor.LanraTor.CRLogEventCollection)
        Else
            LE = Nothing
        End If

        If Not (LE Is Nothing) Then
            If Control.ModifierKeys = Keys.Control Then
                Dim GLV As LogViewer
                GLV = New LogViewer(m_LastJobName, m_LastLogRequest, CRServerConnection, TimeOutValue)
                GLV.LogEvents = LE
                GLV.ShowDialog()
                GLV.Dispose()
                GLV = Nothing
            Else
                GroupedViewer = New GroupedLogViewer(m_LastJobName, m_LastLogRequest, CRServerConnection, TimeOutValue)
                GroupedViewer.LogEvents = LE
                GroupedViewer.ShowDialog()
                GroupedViewer.Dispose()
                GroupedViewer = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Raised by CRSendAndWait when a reply is overdue; after telling the user, it resets the
    ''' waiter with the configured timeout.
    ''' </summary>
    Private Sub CRServerConnection_TimedOut()
        Dim ThisConfigFile As New BradaVex.CR.CRConfigFile
        Dim TimeOutValue As Integer
        TimeOutValue = ThisConfigFile.ConfigSettings.ServerTimeout
        ThisConfigFile.Cleanup()
        ThisConfigFile = Nothing

        MsgBox("Timed out waiting for Server")
        If Not m_SendAndWait Is Nothing Then
            m_SendAndWait.Reset(CRServerConnection, TimeOutValue)
        End If
    End Sub

    ''' <summary>
    ''' Also called directly from the Closing handler and from Timer1_Tick. It returns at once when
    ''' there is no connection. A still-valid connection is disconnected, with any error ignored,
    ''' and the field is set to Nothing; otherwise only the status bar text changes.
    ''' </summary>
    Private Sub CRServerConnection_ConnectionClosed()

        If (CRServerConnection Is Nothing) Then
            Exit Sub
        End If
        Dim bValid As Boolean
        Dim GlobalFunctions As New CRGlobalFunctions

        bValid = GlobalFunctions.ValidateConnection(CRServerConnection, False)
        If bValid = True Then
            Try
                CRServerConnection.Disconnect()
            Catch ex As Exception

            Finally
                CRServerConnection = Nothing
                ServerStatusChanged("Server has disconnected")
            End Try
        Else
            ServerStatusChanged("Server has disconnected")
        End If

        GlobalFunctions = Nothing
    End Sub

    ''' <summary>
    ''' Drives the connection handshake. A valid connection stops the timer and runs InitSetup,
    ''' skipping the domain request when the client info exchange already supplied the domains.
    ''' Otherwise, if client info was sent, setup proceeds as long as a connection object exists. If
    ''' neither has happened, ticks are counted, and past the configured timeout the connection is
    ''' closed and a "no response" status is shown once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        'just wait till we get the server handle
        'if we dont , close the connection -- invalid server
        Dim ThisConfigFile As New BradaVex.CR.CRConfigFile
        Dim TimeOutValue As Integer
        TimeOutValue = ThisConfigFile.ConfigSettings.ServerTimeout
        ThisConfigFile.Cleanup()
        ThisConfigFile = Nothing

        If (CRServerConnection Is Nothing = False) AndAlso CRServerConnection.ConnectionValid Then
            'we have a valid server connection
            If Not (m_AppDomains Is Nothing) Then
                Timer1.Enabled = False
                m_ValidConnection = True
                m_ClientInfoSent = True
                InitSetup(False)   'we already have app domains
                ProcessGetAppDomains(m_AppDomains)
            Else
                Timer1.Enabled = False
                m_ValidConnection = True
                m_ClientInfoSent = True
                InitSetup(True)
            End If

        Else

            ' Client info has gone out but the connection no longer reports valid: setup still
            ' runs when the object exists; otherwise the flags are cleared and the failure is
            ' shown.
            If Not m_ValidConnection And m_ClientInfoSent Then
                'we have not yet connected
                'server has connected, so shut down timer, and we
                Timer1.Enabled = False
                m_ValidConnection = True
                If (CRServerConnection Is Nothing = False) Then
                    InitSetup(True)
                Else
                    Timer1.Enabled = False
                    m_ValidConnection = False
                    m_ClientInfoSent = False
                    ServerStatusChanged("!! No response from the server !!")
                End If

            ElseIf (Not m_ValidConnection) And (Not m_ClientInfoSent) Then
                'user has not connected yet
                'have we timed out yet?
                m_NumTicks = m_NumTicks + 1
                ' With a configured timeout of 30, the attempt is abandoned on the 31st tick,
                ' because the count is incremented first and compared with strictly greater than.
                If m_NumTicks > TimeOutValue Then
                    Timer1.Enabled = False
                    'we have some other connection
                    If (CRServerConnection Is Nothing = False) Then
                        If CRServerConnection.ConnectionValid Then
                            'user has not connected yet
                            'server has connected, so shut down timer, and we
                            m_ValidConnection = True
                            m_ClientInfoSent = True
                            InitSetup(True)
                        End If
                    End If
                    If Not m_ValidConnection Then
                        ' m_NoServerResponse ensures the message and the close happen only once.
                        If m_NoServerResponse = False Then
                            ServerStatusChanged("!! No response from the server !!")
                            Try

                                CRServerConnection_ConnectionClosed()
                            Catch ex As Exception

                            End Try
                        End If
                        m_NoServerResponse = True
                    End If
                    'alert the user that the server has not connected
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Switches from raw connection events to request and response through CRSendAndWait:
    ''' DataReceived is detached, and ServerResponse and ServerTimeout are routed to this form's
    ''' handlers, so the dispatcher is fed by the waiter only. It then optionally requests the
    ''' domain list and starts LoopTimer at one second for job status polling.
    ''' </summary>
    Private Sub InitSetup(ByVal GetAppDomainsFlag As Boolean)
        'clear the out event
        RemoveHandler CRServerConnection.DataReceived, AddressOf CRServerConnection_DataReceived

        'init send and wait
        ServerStatusChanged("Connected to: " & Globals.ServerIPAddress)
        m_SendAndWait = New CRSendAndWait(CRServerConnection, Globals.ServerWaitTime)

        AddHandler m_SendAndWait.ServerResponse, AddressOf CRServerConnection_DataReceived
        AddHandler m_SendAndWait.ServerTimeout, AddressOf CRServerConnection_TimedOut

        'get the app domains
        If GetAppDomainsFlag Then
            GetAppDomains()
        End If

        LoopTimer.Interval = 1000
        LoopTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Swallows any error, so a status update from a handler never throws.
    ''' </summary>
    Private Sub ServerStatusChanged(ByVal Msg As String)
        Try
            sbStatus.Text = Msg
        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills the panel with a vertical gradient from white to a fixed RGB colour inside a raised 3D
    ''' border; the refresh label is made transparent so the gradient shows behind it.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        Dim g As Graphics = e.Graphics
        Dim rect As New Rectangle(0, 0, Panel1.Width, Panel1.Height)
        Dim tFont As New Font(Panel1.Font, FontStyle.Bold)
        Dim myBrush As Brush = New SolidBrush(Color.Black)

        Dim aBrush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.White, Color.FromArgb(165, 163, 189), System.Drawing.Drawing2D.LinearGradientMode.Vertical)

        g.FillRectangle(aBrush, rect)

        ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedOuter)

        lblRefreshEvery.BackColor = Color.FromKnownColor(KnownColor.Transparent)

        aBrush.Dispose()
        myBrush.Dispose()
        tFont.Dispose()

    End Sub

    ''' <summary>
    ''' Polling stops first so no status request goes out while the waiter is being detached. The
    ''' connection is then closed through the same routine used when the server disconnects.
    ''' </summary>
    Private Sub JobControlForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.LoopTimer.Enabled = False
        If (Not (m_SendAndWait Is Nothing)) Then
            m_SendAndWait.UnHookEvents()
            RemoveHandler m_SendAndWait.ServerResponse, AddressOf CRServerConnection_DataReceived
            RemoveHandler m_SendAndWait.ServerTimeout, AddressOf CRServerConnection_TimedOut
            m_SendAndWait = Nothing
        End If

        CRServerConnection_ConnectionClosed()

    End Sub

    ''' <summary>
    ''' Updates the clock, then polls job status unless a directory listing is outstanding, in which
    ''' case only the clock changes. With ctlRefreshEvery at 10, the first tick after load or a
    ''' folder expansion sets the interval to 10000 ms.
    ''' </summary>
    Private Sub LoopTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoopTimer.Tick

        sbServerDateTime.Text = Format(Now, "Long Date") & " " & Format(Now, "Long Time")

        If m_BuildingDirectory Then
            Exit Sub
        End If

        RefreshJobsView()

        If m_JustIn = True Then
            'next tick, use timer as user specified (timer is to be set here so the user's timer is not lower than what the default 
            '(get directory info is)
            Me.LoopTimer.Interval = ctlRefreshEvery.Value * 1000
            m_JustIn = False
        End If

    End Sub

    ''' <summary>
    ''' Loads a node's folders on demand. When the node's only child is the empty placeholder, that
    ''' child is removed, the node is remembered as LastFullPathRequestNode, and its server path is
    ''' requested. Nodes already loaded expand locally, and .xml file nodes (image 2) never trigger
    ''' a request.
    ''' </summary>
    Private Sub JobsTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles JobsTree.BeforeExpand
        'get the directories and files for this node
        'if this is the server, then get the drives

        'take the current node and make request for more info on it
        'save the current node for when we return back with info
        'check for filled in directories . if they dont exist -- fill them in

        'first chance exception doesnt matter in this section
        Dim sw As StreamWriter
        Dim msg As String

        If e.Node.ImageIndex = 2 Then
            Exit Sub
        End If

        Try

            If (e.Node.GetNodeCount(False) = 1) And (e.Node.Nodes.Item(0).Text = "") Then
                'need to request
                e.Node.Nodes.Item(0).Remove()
                LastFullPathRequestNode = e.Node
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                DirInfo = Nothing
                Dim FP As String
                ' ADPath C:\Root\, domain Sales and node path Jobs\Daily give
                ' C:\Root\Sales\Jobs\Daily, and RequestDirectoryInfo appends the final backslash.
                FP = ADPath & Me.cboAppDomains.Text
                If Not (FP.Chars(FP.Length - 1) = "\") Then
                    FP = FP & "\"
                End If
                RequestDirectoryInfo(FP & e.Node.FullPath)

            End If
        Catch ex As Exception
            If Not (e Is Nothing) Then
                If Not (e.Node Is Nothing) Then
                    If Not (e.Node.FullPath Is Nothing) Then
                        MsgBox(ProcessException(ex, "Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString), MsgBoxStyle.Exclamation, "Error")
                    Else
                        MsgBox(ProcessException(ex, "BeforeExpand"), MsgBoxStyle.Exclamation, "Error")
                    End If
                Else
                    MsgBox(ProcessException(ex, "BeforeExpand"), MsgBoxStyle.Exclamation, "Error")
                End If
            Else
                MsgBox(ProcessException(ex, "BeforeExpand"), MsgBoxStyle.Exclamation, "Error")
            End If
        End Try

        ' Only nodes that still have children here switch to image 1; a node just requested has
        ' none until its reply arrives. BeforeCollapse sets image 0 back.
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If

    End Sub

    ''' <summary>
    ''' Adds a folder node for every returned directory except those whose name begins with crj_
    ''' (the comparison is case-sensitive); each new node gets its own placeholder child so it can
    ''' be expanded later. Names shorter than four characters cannot carry the prefix and are always
    ''' added.
    ''' </summary>
    Private Sub EnumerateDirs(ByVal dirs As CRServerDirectoryInfo)

        Dim dir As IO.DirectoryInfo
        Dim file As IO.FileInfo
        Dim di As New IO.DirectoryInfo(LastFullPathRequestNode.FullPath & "\")
        Dim aNewNode As TreeNode
        Dim aNewDirNode As TreeNode
        Dim aName() As String
        Dim aFileNode As TreeNode
        Dim ex As Exception

        Try
            For Each dir In dirs.ServerDirectories
                If dir.Name.Length >= 4 Then
                    If dir.Name.Substring(0, 4) <> "crj_" Then
                        aNewDirNode = New TreeNode
                        aNewDirNode.Text = dir.Name
                        aNewDirNode.ImageIndex = 0
                        aNewDirNode.SelectedImageIndex = 0
                        LastFullPathRequestNode.Nodes.Add(aNewDirNode)

                        'add new node
                        aNewNode = New TreeNode
                        aNewNode.Text = ""
                        aNewDirNode.Nodes.Add(aNewNode)
                    End If
                Else
                    aNewDirNode = New TreeNode
                    aNewDirNode.Text = dir.Name
                    aNewDirNode.ImageIndex = 0
                    aNewDirNode.SelectedImageIndex = 0
                    LastFullPathRequestNode.Nodes.Add(aNewDirNode)

                    'add new node
                    aNewNode = New TreeNode
                    aNewNode.Text = ""
                    aNewDirNode.Nodes.Add(aNewNode)
                End If
            Next
        Catch ex
            MsgBox(ProcessException(ex, "EnumerateDirs"), MsgBoxStyle.Exclamation, "Error")
        End Try

        If m_ShowFiles Then
            Try
                For Each file In dirs.ServerFiles
                    aFileNode = New TreeNode
                    If InStr(file.Name, ".") > 0 Then

                        ' Only the text after the first dot is compared, so Load.xml becomes a
                        ' node named Load, while a.b.xml is skipped because its second part is b.
                        aName = file.Name.Split(".")
                        If aName(1) = "xml" Or aName(1) = "XML" Then
                            aFileNode.Text = aName(0)
                            aFileNode.ImageIndex = 2
                            aFileNode.SelectedImageIndex = 2
                            LastFullPathRequestNode.Nodes.Add(aFileNode)
                        End If

                    End If
                Next
            Catch ex
                MsgBox(ProcessException(ex, "EnumerateDirs"), MsgBoxStyle.Exclamation, "Error")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Resets the folder icon, selects the node under the mouse pointer and refreshes the jobs for
    ''' it, marking the refresh as a collapse; any error is ignored.
    ''' </summary>
    Private Sub JobsTree_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles JobsTree.BeforeCollapse
        Dim Msg As String

        Try
            e.Node.ImageIndex = 0
            e.Node.SelectedImageIndex = 0

            Me.JobsTree.SelectedNode = Me.JobsTree.GetNodeAt(Me.JobsTree.PointToClient(Cursor.Position))
            ForceCollapsedNodeRefresh()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Resets the waiter with the configured timeout and raises m_BuildingDirectory before sending,
    ''' so LoopTimer and RefreshJobsView stop polling until ProcessDirectoryInfo handles the reply.
    ''' A backslash is appended to the path sent.
    ''' </summary>
    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim TimeOutValue As Integer
        Dim PC As CRProcessCommand
        Dim SM As CRSimpleMessage
        Dim ThisConfigFile As New BradaVex.CR.CRConfigFile
        TimeOutValue = ThisConfigFile.ConfigSettings.ServerTimeout
        ThisConfigFile.Cleanup()
        ThisConfigFile = Nothing

        'request some directory information from the server
        PC = New CRProcessCommand("SENDDIRECTORYINFO", CRProcessCommand.CRCommandState.NoState)
        SM = New CRSimpleMessage(sFullPath & "\")

        PC.ObjectToProcess = SM

        m_SendAndWait.Reset(CRServerConnection, TimeOutValue)
        m_BuildingDirectory = True
        m_SendAndWait.Send(PC)
    End Sub

    ''' <summary>
    ''' Any change of domain rebuilds the tree from a fresh Jobs root.
    ''' </summary>
    Private Sub cboAppDomains_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppDomains.SelectedIndexChanged
        RefreshTree()
    End Sub

    ''' <summary>
    ''' Looks up the selected domain by case-insensitive name, stores its root path with a trailing
    ''' backslash in ADPath, and resets the relative path to the root. If no domain matches, ADPath
    ''' stays empty and m_CurAppDomain becomes Nothing, which makes RefreshJobsView and the job
    ''' commands return early. Expanding the new root triggers the first directory request.
    ''' </summary>
    Public Sub RefreshTree()
        Dim DN As CRApplicationDomain
        Dim AppDomainMatch As CRApplicationDomain
        Dim Node As New TreeNode
        Dim ADSel As String
        Dim ex As Exception

        Try
            JobsTree.Nodes.Clear()

            Node.ImageIndex = 0
            Node.SelectedImageIndex = 0

            ADSel = cboAppDomains.Items(cboAppDomains.SelectedIndex)
            ADPath = ""
            AppDomainMatch = Nothing
            For Each DN In m_AppDomains
                If DN.m_ApplicationDomainName.ToUpper = ADSel.ToUpper Then
                    ADPath = DN.m_FilePath
                    AppDomainMatch = DN
                End If
            Next

            If ADPath <> "" Then
                If Not (ADPath.Chars(ADPath.Length - 1) = "\") Then
                    ADPath = ADPath & "\"
                End If
            End If

            m_CurAppDomain = AppDomainMatch
            m_CurRelativePath = "\"

            Node.Text = "Jobs"
            JobsTree.Nodes.Add(Node)

            Node.Nodes.Add("")
            JobsTree.Nodes.Item(0).Expand()

        Catch ex
            MsgBox(ProcessException(ex, "RefreshTree"), MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Selects the node under the mouse pointer explicitly and compares its full path with the
    ''' previous selection; only a different path re-points the folder and refreshes the job list.
    ''' </summary>
    Private Sub JobsTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles JobsTree.Click
        Dim oldrelpath As String
        Dim newrelpath As String

        Try
            If Not (JobsTree Is Nothing) Then
                If Not (JobsTree.SelectedNode Is Nothing) Then
                    oldrelpath = JobsTree.SelectedNode.FullPath
                End If
            End If

            Me.JobsTree.SelectedNode = Me.JobsTree.GetNodeAt(Me.JobsTree.PointToClient(Cursor.Position))

            If Not (JobsTree Is Nothing) Then
                If Not (JobsTree.SelectedNode Is Nothing) Then

                    newrelpath = JobsTree.SelectedNode.FullPath

                    If Not (newrelpath = oldrelpath) Then
                        SetupVarPointers(newrelpath)
                        RefreshJobsView()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Used after a collapse: it always re-points and refreshes for the selected node, even when
    ''' the path is unchanged, and sets m_IsCollapsing so the reply does not expand the node again.
    ''' </summary>
    Private Sub ForceCollapsedNodeRefresh()

        Dim newrelpath As String
        Try

            If Not (JobsTree Is Nothing) Then
                If Not (JobsTree.SelectedNode Is Nothing) Then

                    newrelpath = JobsTree.SelectedNode.FullPath
                    SetupVarPointers(newrelpath)
                    m_IsCollapsing = True
                    RefreshJobsView()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Resolves the selected domain again and turns a tree path into a relative folder: Jobs maps
    ''' to "\", and Jobs\Daily\Extract maps to "\Daily\Extract\" by dropping the first four
    ''' characters and adding a trailing backslash. It also sets the rebuild flag, so the next
    ''' status reply starts the list from empty.
    ''' </summary>
    Private Sub SetupVarPointers(ByVal CurrentPath As String)

        Dim DN As CRApplicationDomain
        Dim Reply As String

        Dim AppDomainSelected As String
        AppDomainSelected = cboAppDomains.Items(cboAppDomains.SelectedIndex)
        m_CurAppDomain = Nothing
        For Each DN In m_AppDomains
            If DN.m_ApplicationDomainName.ToUpper = AppDomainSelected.ToUpper Then
                m_CurAppDomain = DN
            End If
        Next
        If Not (m_CurAppDomain Is Nothing) Then

            ' The tree root is always named Jobs, so every full path in the tree starts with those
            ' four characters.
            If CurrentPath.Substring(0, 4).ToUpper = "JOBS" Then
                If CurrentPath.ToUpper = "JOBS" Then
                    Reply = "\"
                Else
                    Reply = CurrentPath.Substring(4)
                    If Not (Reply.Chars(Reply.Length - 1) = "\") Then
                        Reply = Reply & "\"
                    End If
                End If
            End If


            m_RebuildListFlag = True
            m_CurRelativePath = Reply

        End If

    End Sub

    ''' <summary>
    ''' Requests the status file for the whole domain; filtering by folder happens later in
    ''' ProcessJobStatusFile. Nothing is sent without a current domain, while a directory listing is
    ''' outstanding, or before InitSetup. For domain path C:\Apps and domain Sales, the request
    ''' names C:\Apps\Sales\CRJobStatus.xml.
    ''' </summary>
    Private Sub RefreshJobsView()

        Dim PC As CRProcessCommand

        Dim msg As String
        Dim path As String
        Dim SM As CRSimpleMessage
        Dim GlobalFunctions As New CRGlobalFunctions

        Dim LineFeed As String = ControlChars.CrLf

        If m_CurAppDomain Is Nothing Then
            'Error
            Exit Sub
        End If

        If m_BuildingDirectory Then
            Exit Sub
        End If

        If (Not (m_SendAndWait Is Nothing)) Then

            PC = New CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", CRProcessCommand.CRCommandState.NoState)

            path = m_CurAppDomain.m_FilePath
            If Not (path.Chars(path.Length - 1) = "\") Then
                path = path & "\"
            End If
            path = path & m_CurAppDomain.m_ApplicationDomainName & "\" & "CRJobStatus.xml"

            SM = New CRSimpleMessage(path)
            PC.ObjectToProcess = SM

            Dim bRes As Boolean
            bRes = GlobalFunctions.ValidateConnection(CRServerConnection, False)
            If bRes Then
                'send the obj
                m_SendAndWait.Send(PC)
            Else
                ' A lost connection stops polling, explains the likely causes and closes the form,
                ' so the user has to log on again.
                ServerStatusChanged("Not connected to server")
                Me.LoopTimer.Enabled = False
                msg = "Not connected to ValtaTec Integration Studio Server" & LineFeed & LineFeed
                msg = msg & "This can be caused by losing network connectivity," & LineFeed
                msg = msg & "or a connection to the server was never established" & LineFeed
                msg = msg & "Please verify connectivity, then log on again"
                MsgBox(msg, MsgBoxStyle.Information, "ValtaTec Integration Studio")
                Me.Close()
            End If

            GlobalFunctions = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reference-counted redraw suspension, exposed as the form's default property. Setting True on
    ''' a created, visible control sends WM_SETREDRAW 0 on the first call and only counts further
    ''' calls. Setting False counts down; at zero it re-enables redraw, invalidates the control with
    ''' its children and drops the entry. False with a zero count is ignored.
    ''' </summary>
    Default Public Property FreezePainting(ByVal vControl As Control) As Boolean
        Get
            ' Reports False for controls that were never frozen or have been fully thawed.
            If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                Return False
            End If

            Dim pfc As PaintFrozenCount = CType(mPaintFrozenHT(vControl.GetHashCode), PaintFrozenCount)
            Return (pfc.Count > 0)
        End Get
        Set(ByVal Value As Boolean)
            If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                mPaintFrozenHT(vControl.GetHashCode) = New PaintFrozenCount
            End If

            Dim vPfc As PaintFrozenCount
            vPfc = CType(mPaintFrozenHT(vControl.GetHashCode), PaintFrozenCount)

            ' Calls on a hidden control or one without a handle are not counted, so the matching
            ' False call finds a zero count and returns without touching redraw.
            If Value = True And vControl.IsHandleCreated = True And vControl.Visible = True Then
                If vPfc.Count = 0 Then
                    Call SendMessageAPI(vControl.Handle.ToInt32(), WM_SETREDRAW, 0, 0&)
                End If
                vPfc.Count += 1
            End If

            If Value = False Then
                If vPfc.Count = 0 Then
                    Exit Property
                Else
                    vPfc.Count -= 1
                    If vPfc.Count = 0 Then
                        Call SendMessageAPI(vControl.Handle.ToInt32(), WM_SETREDRAW, 1, 0&)
                        vControl.Invalidate(True)
                        mPaintFrozenHT.Remove(vControl.GetHashCode)
                    End If
                End If
            End If
        End Set
    End Property

    Private Sub btnPlay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        RunJob()
    End Sub

    ''' <summary>
    ''' Double-clicking a row requests its log, just as the Logs button does.
    ''' </summary>
    Private Sub JobsList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles JobsList.DoubleClick
        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    RequestLog()
                End If
            End If
        End If
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click

        Try
            StopJob()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "btnStopJob"), MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then sends ADMIN_STOPPROCESS with the job's control file path from
    ''' CRJobWorld, built from the job name, the current relative folder, and the domain's name and
    ''' path. The reply arrives as PROCESSSTOPPROCESS. Afterwards, the row captured before the
    ''' dialog is focused, selected and scrolled into view again.
    ''' </summary>
    Private Sub StopJob()

        Dim PC As CRProcessCommand
        Dim JW As CRJobWorld

        Dim msg As String
        Dim path As String
        Dim SM As CRSimpleMessage
        Dim GlobalFunctions As New CRGlobalFunctions
        Dim LI As ListViewItem
        Dim ir As Integer
        Dim sJobName As String
        Dim sRelPath As String

        If m_CurAppDomain Is Nothing Then
            'Error
            MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
            Exit Sub
        End If

        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    LI = Me.JobsList.SelectedItems(0)
                    ir = Me.JobsList.SelectedItems(0).Index
                    sJobName = LI.Text
                    sRelPath = m_CurRelativePath

                    If MsgBox("Stop Job: " & sJobName & "?", MsgBoxStyle.YesNo, "Stop Job") = MsgBoxResult.Yes Then
                        If Not (m_SendAndWait Is Nothing) Then

                            PC = New CRProcessCommand("ADMIN_STOPPROCESS", CRProcessCommand.CRCommandState.NoState)

                            JW = New CRJobWorld(sJobName, sRelPath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)

                            SM = New CRSimpleMessage(JW.ControlFileName)
                            SM.UDF1 = ""

                            PC.ObjectToProcess = SM

                            Dim bRes As Boolean
                            bRes = GlobalFunctions.ValidateConnection(CRServerConnection, True)
                            If bRes Then
                                'send the obj
                                m_SendAndWait.Send(PC)
                            End If

                            GlobalFunctions = Nothing
                            JW = Nothing

                        End If

                        Me.JobsList.Focus()
                        Me.JobsList.Items(ir).Selected = True
                        Me.JobsList.Items(ir).Focused = True
                        Me.JobsList.Items(ir).EnsureVisible()

                    End If
                End If
            End If
        End If

    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            ResetJob()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "btnReset"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Holding Ctrl while clicking sends ADMIN_FORCERESETPROCESS instead of ADMIN_RESETPROCESS. The
    ''' message carries the job path, with the job name in UDF1, the domain name in UDF2, and Batch
    ''' or Job in UDF3; Batch is chosen when the row has image index 3, the sequence icon set in
    ''' ProcessJobStatusFile.
    ''' </summary>
    Private Sub ResetJob()

        Dim PC As CRProcessCommand
        Dim JW As CRJobWorld
        Dim GlobalFunctions As New CRGlobalFunctions

        Dim msg As String
        Dim path As String
        Dim SM As CRSimpleMessage
        Dim LI As ListViewItem
        Dim ir As Integer
        Dim sJobName As String
        Dim sRelPath As String
        Dim sConnCmd As String
        'if the ctrl key is down, force the reset

        sConnCmd = "ADMIN_RESETPROCESS"
        If Control.ModifierKeys = Keys.Control Then
            sConnCmd = "ADMIN_FORCERESETPROCESS"
        Else
            sConnCmd = "ADMIN_RESETPROCESS"
        End If

        If m_CurAppDomain Is Nothing Then
            'Error
            MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
            Exit Sub
        End If

        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    LI = Me.JobsList.SelectedItems(0)
                    ir = Me.JobsList.SelectedItems(0).Index

                    sJobName = LI.Text
                    sRelPath = m_CurRelativePath

                    If MsgBox("Reset Job: " & sJobName & "?", MsgBoxStyle.YesNo, "Reset Job") = MsgBoxResult.Yes Then
                        If Not (m_SendAndWait Is Nothing) Then

                            PC = New CRProcessCommand(sConnCmd, CRProcessCommand.CRCommandState.NoState)

                            JW = New CRJobWorld(sJobName, sRelPath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)

                            SM = New CRSimpleMessage(JW.JobPath)
                            SM.UDF1 = JW.JobName
                            SM.UDF2 = JW.AppDomainName

                            If LI.ImageIndex = 3 Then
                                SM.UDF3 = "Batch"
                            Else
                                SM.UDF3 = "Job"
                            End If

                            PC.ObjectToProcess = SM

                            Dim bRes As Boolean
                            bRes = GlobalFunctions.ValidateConnection(CRServerConnection, True)
                            If bRes Then
                                'send the obj
                                m_SendAndWait.Send(PC)
                            End If

                            GlobalFunctions = Nothing
                            JW = Nothing

                        End If
                    End If

                    ' Unlike in StopJob, the row is reselected whether or not the user confirmed.
                    Me.JobsList.Focus()
                    Me.JobsList.Items(ir).Selected = True
                    Me.JobsList.Items(ir).Focused = True
                    Me.JobsList.Items(ir).EnsureVisible()

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends ADMIN_REQUESTJOBLOG for the selected job and stores its log path and job name in
    ''' fields, because ProcessRequestLog reads them to open the viewer when the reply arrives.
    ''' </summary>
    Private Sub RequestLog()
        Dim PC As CRProcessCommand
        Dim GlobalFunctions As New CRGlobalFunctions
        Dim msg As String
        Dim path As String
        Dim SM As CRSimpleMessage
        Dim LI As ListViewItem
        Dim ir As Integer
        Dim sJobName As String
        Dim sRelPath As String
        Dim JW As CRJobWorld

        If m_CurAppDomain Is Nothing Then
            'Error
            MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
            Exit Sub
        End If

        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    LI = Me.JobsList.SelectedItems(0)
                    ir = Me.JobsList.SelectedItems(0).Index

                    sJobName = LI.Text
                    sRelPath = m_CurRelativePath

                    If Not (m_SendAndWait Is Nothing) Then
                        PC = New CRProcessCommand("ADMIN_REQUESTJOBLOG", CRProcessCommand.CRCommandState.NoState)

                        JW = New CRJobWorld(sJobName, sRelPath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)
                        SM = New CRSimpleMessage(JW.LogFileName)
                        SM.UDF1 = JW.JobName

                        PC.ObjectToProcess = SM

                        m_LastLogRequest = JW.LogFileName
                        m_LastJobName = JW.JobName

                        Dim bRes As Boolean
                        bRes = GlobalFunctions.ValidateConnection(CRServerConnection, True)
                        If bRes Then
                            'send the obj
                            m_SendAndWait.Send(PC)
                        End If

                        GlobalFunctions = Nothing
                        JW = Nothing

                    End If

                    Me.JobsList.Focus()
                    Me.JobsList.Items(ir).Selected = True
                    Me.JobsList.Items(ir).Focused = True
                    Me.JobsList.Items(ir).EnsureVisible()

                End If
            End If
        End If
    End Sub

    Private Sub btnLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogs.Click
        Try
            RequestLog()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "btnLogs"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub btnMonitor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMonitor.Click
        Try
            ShowMonitor()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "btnMonitor"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a non-modal JobMonitorForm, with its own server address and credentials, for the job's
    ''' statistics file. Sequence jobs (image 3) have no statistics and are refused.
    ''' </summary>
    Private Sub ShowMonitor()
        Dim JW As CRJobWorld
        Dim JM As JobMonitorForm
        Dim LI As ListViewItem
        Dim Index As Integer
        Dim JobName As String
        Dim RelativePath As String

        If m_CurAppDomain Is Nothing Then
            'Error
            MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
            Exit Sub
        End If

        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    LI = Me.JobsList.SelectedItems(0)

                    If LI.ImageIndex = 3 Then   'sequence job
                        MsgBox("There is no monitor information for Sequence jobs, please refer to a specific job for record count information", MsgBoxStyle.Information, "Monitor")
                        Exit Sub
                    End If

                    Index = Me.JobsList.SelectedItems(0).Index

                    JobName = LI.Text
                    RelativePath = m_CurRelativePath

                    JW = New CRJobWorld(JobName, RelativePath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)

                    JM = New JobMonitorForm(m_ServerIP, m_ServerPort, m_User, m_Pwd)
                    JM.JobStatisticsFile = JW.StatsFileName
                    JM.Text = "Job Monitor for: " & JobName

                    Me.JobsList.Focus()
                    Me.JobsList.Items(Index).Selected = True
                    Me.JobsList.Items(Index).Focused = True
                    Me.JobsList.Items(Index).EnsureVisible()

                    JM.Show()

                    JW = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restarting the timer applies the new interval from now; a value of 15 gives 15000 ms. While
    ''' m_JustIn is True the change is ignored, because the next LoopTimer tick reads the value
    ''' itself.
    ''' </summary>
    Private Sub ctlRefreshEvery_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRefreshEvery.ValueChanged
        If m_JustIn Then
            'lets ignore the first time it is changed
        Else
            Me.LoopTimer.Enabled = False
            Me.LoopTimer.Interval = ctlRefreshEvery.Value * 1000
            Me.LoopTimer.Enabled = True
        End If
    End Sub

    Private Sub btnScheduler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnScheduler.Click
        Try
            ShowScheduler()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "btnScheduler"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Refuses when no domain is current or the server type is PERSONAL. Job status polling is
    ''' paused while the modal Scheduler, which shares this form's connection, is open, and it
    ''' resumes afterwards.
    ''' </summary>
    Private Sub ShowScheduler()
        Dim JW As CRJobWorld
        Dim JS As Scheduler
        Dim LI As ListViewItem
        Dim Index As Integer
        Dim JobName As String
        Dim RelativePath As String

        If m_CurAppDomain Is Nothing Then
            'Error
            MsgBox("Current Application Domain is null, please select a valid Application Domain", MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        End If

        If CurrentServerType = "PERSONAL" Then
            MsgBox("You are connected to a Personal Server which does not support scheduling", MsgBoxStyle.Information, "Information")
            Exit Sub
        End If

        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    LI = Me.JobsList.SelectedItems(0)

                    Index = Me.JobsList.SelectedItems(0).Index

                    JobName = LI.Text
                    RelativePath = m_CurRelativePath

                    JW = New CRJobWorld(JobName, RelativePath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)

                    JS = New Scheduler(JW.JobName, JW.JobPath, JW.SchedulerPath, CRServerConnection, ServerWaitTime)

                    Me.LoopTimer.Enabled = False
                    JS.ShowDialog()
                    Me.LoopTimer.Enabled = True

                    JS = Nothing
                    JW = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires design permission in the current domain or administrator rights, followed by a
    ''' confirmation, before sending ADMIN_DELETEJOB. The UDF order differs from ResetJob: here UDF1
    ''' holds the domain name and UDF2 the job name. The PROCESSDELETEJOBRETURN reply refreshes the
    ''' list.
    ''' </summary>
    Private Sub btnDeleteJob_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteJob.Click


        Dim PC As CRProcessCommand
        Dim JW As CRJobWorld
        Dim GlobalFunctions As New CRGlobalFunctions
        Dim msg As String
        Dim path As String
        Dim SM As CRSimpleMessage
        Dim LI As ListViewItem
        Dim ir As Integer
        Dim sJobName As String
        Dim sRelPath As String
        Dim SecurityCheck As DralaVio.LanraTor.CRSecurityCheck

        If m_CurAppDomain Is Nothing Then
            'Error
            MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
            Exit Sub
        End If

        SecurityCheck = New DralaVio.LanraTor.CRSecurityCheck(MyCurrentRoles)
        ' Denied only when the answer is No and the user is not an administrator; any other answer
        ' lets the delete proceed.
        If SecurityCheck.CanUserDesignIn(m_CurAppDomain.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.No And MyUserRoles.Users.Item(Globals.CurrentUsername).IsAdmin = False Then
            MsgBox("You must have design access to this Application Domain to delete jobs", MsgBoxStyle.Information, "Security")
            Exit Sub
        End If
        SecurityCheck = Nothing

        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                    LI = Me.JobsList.SelectedItems(0)
                    ir = Me.JobsList.SelectedItems(0).Index

                    sJobName = LI.Text
                    sRelPath = m_CurRelativePath

                    If MsgBox("This will delete your job from the system" & System.Environment.NewLine & "completely, including your job design..." & System.Environment.NewLine & System.Environment.NewLine & "Delete all traces of job: " & sJobName & System.Environment.NewLine & "Are you sure?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete Job?") = MsgBoxResult.Yes Then

                        JW = New CRJobWorld(sJobName, sRelPath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)


                        PC = New CRProcessCommand("ADMIN_DELETEJOB", CRProcessCommand.CRCommandState.NoState)

                        SM = New CRSimpleMessage(JW.JobPath)
                        SM.UDF1 = JW.AppDomainName
                        SM.UDF2 = JW.JobName


                        PC.ObjectToProcess = SM

                        Dim bRes As Boolean
                        bRes = GlobalFunctions.ValidateConnection(CRServerConnection, True)
                        If bRes Then
                            'send the obj
                            m_SendAndWait.Send(PC)
                        End If

                    End If

                    If Not (JW Is Nothing) Then
                        JW = Nothing
                    End If

                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Help.ShowHelp is given a shared hidden form with a created handle as its parent, and opens
    ''' the Job_Control topic of the help file beside the executable. Any error is ignored.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Help.ShowHelp(helpOwnerFrm, ThePath & "VISHelp.chm", HelpNavigator.Topic, "Job_Control.htm")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the text shown in error boxes from the message, the inner exception's message in
    ''' brackets, the caller's context string, a blank line and the stack trace, each part only when
    ''' present. Returns Nothing when Ex is Nothing.
    ''' </summary>
    Private Function ProcessException(ByVal Ex As Exception, ByVal udf As String) As String
        Dim Msg As String
        Dim LineFeed As String = ControlChars.CrLf

        If Not (Ex Is Nothing) Then
            Msg = Ex.Message
            If Not (Ex.InnerException Is Nothing) Then
                Msg = Msg & LineFeed & " [" & Ex.InnerException.Message & "]"
            End If
            If Not (udf Is Nothing) Then
                Msg = Msg & LineFeed & udf
            End If
            If Not (Ex.StackTrace Is Nothing) Then
                Msg = Msg & LineFeed & LineFeed & Ex.StackTrace

            End If
        End If

        Return Msg
    End Function

    Private Sub mnuRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRun.Click
        Try
            RunJob()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuRun"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub mnuStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStop.Click
        Try
            StopJob()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuStop"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub mnuReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReset.Click
        Try
            ResetJob()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuReset"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Try
            RequestLog()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuLogs"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub mnuSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSchedule.Click
        Try
            ShowScheduler()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuScheduler"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub mnuMonitor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMonitor.Click
        Try
            ShowMonitor()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuMonitor"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Requests job status immediately, subject to the same early exits as a timed poll.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            RefreshJobsView()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuRefresh"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same design-permission check as deleting, then raises OpenDesign with the job
    ''' design file path from CRJobWorld; opening the design is left to the event's handlers.
    ''' </summary>
    Private Sub mnuOpenDesign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenDesign.Click
        Dim JW As CRJobWorld
        Dim LI As ListViewItem
        Dim Index As Integer
        Dim JobName As String
        Dim RelativePath As String
        Dim SecurityCheck As DralaVio.LanraTor.CRSecurityCheck
        Dim GlobalFunctions As New CRGlobalFunctions

        Try
            If m_CurAppDomain Is Nothing Then
                'Error
                MsgBox("Current Application Domain is null, please select a valid Application Domain", , "Error")
                Exit Sub
            End If

            SecurityCheck = New DralaVio.LanraTor.CRSecurityCheck(MyCurrentRoles)
            If SecurityCheck.CanUserDesignIn(m_CurAppDomain.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.No And MyUserRoles.Users.Item(Globals.CurrentUsername).IsAdmin = False Then
                MsgBox("You must have design access to this Application Domain to design jobs", MsgBoxStyle.Information, "Security")
                Exit Sub
            End If
            SecurityCheck = Nothing

            If Me.JobsList.Items.Count > 0 Then
                If Me.JobsList.SelectedItems.Count > 0 Then
                    If Not (Me.JobsList.SelectedItems(0) Is Nothing) Then
                        LI = Me.JobsList.SelectedItems(0)
                        Index = Me.JobsList.SelectedItems(0).Index

                        JobName = LI.Text
                        RelativePath = m_CurRelativePath

                        JW = New CRJobWorld(JobName, RelativePath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)

                        RaiseEvent OpenDesign(JW.JobDesignFile)
                        If Not (JW Is Nothing) Then
                            JW = Nothing
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ProcessException(ex, "mnuOpenDesign"), MsgBoxStyle.Exclamation, "Error")
        End Try


    End Sub
End Class
