' Shows one job's log in a grid grouped into runs, fetches the log from a server and can ask the
' server to clear it. The constructor stores the connection, wait time, job name and log path.
' Load wraps them in a CRSendAndWait and calls BuildList on whatever collection LogEvents holds.
' Server replies arrive through ServerResponse, where a PROCESSREQUESTLOG reply replaces
' m_LogEvents in ProcessRequestLog and rebuilds the grid. BuildList takes group numbers from
' GetSortedLogEvents, which also fills GroupHash for the group headers, and keeps each full
' message in m_MessageHash under a per-build UID that UpdateLogMessage reads when the active row
' changes.
Imports Infragistics.Win.UltraWinGrid


''' <summary>
''' The wait cursor set after a request is restored on the server error path, in ProcessRequestLog,
''' in ServerTimeout or in ServerConnectionClosed.
''' </summary>
Public Class GroupedLogViewer
    ''' <summary>
    ''' Shared by all instances of the form, so every viewer opens help with the same hidden owner
    ''' form; btnHelp_Click creates a new one once it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As System.Windows.Forms.Form

    ''' <summary>
    ''' Only stores the arguments. m_SendAndWait does not exist until Load creates it, so no request
    ''' can be sent before the form has loaded.
    ''' </summary>
    Public Sub New(ByVal JobName As String, ByVal JobLogPath As String, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Store the Connection and Wait carriers set up by 
        ' whoever opens this form
        m_conn = conn
        m_WaitTime = WaitTime

        m_JobName = JobName
        m_JobLogPath = JobLogPath
    End Sub

    ''' <summary>
    ''' Source collection for BuildList. ProcessRequestLog or the LogEvents setter replaces it as a
    ''' whole, and GetSortedLogEvents iterates it, so it must be non-Nothing when BuildList runs.
    ''' </summary>
    Private m_LogEvents As LanraTor.LanraTor.CRLogEventCollection
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private m_conn As PelreTo.PririRia.SmartConnection
    Private m_WaitTime As Integer
    Private m_JobName As String
    Private m_JobLogPath As String

    ''' <summary>
    ''' Application base directory with a trailing backslash; it is set in Load and also used by
    ''' btnHelp_Click to locate the help file.
    ''' </summary>
    Private ThePath As String
    ''' <summary>
    ''' Recreated on every BuildList call and bound as the grid's data source.
    ''' </summary>
    Private m_LogDataTable As DataTable
    ''' <summary>
    ''' True while PageUp/PageDown step through rows, so UpdateLogMessage ignores the intermediate
    ''' row activations.
    ''' </summary>
    Private m_Paging As Boolean

    ' The following Hash Table has Log Group index as keys and
    ' the formatted date as values
    Private GroupHash As Hashtable
    ''' <summary>
    ''' Each BuildList restarts this counter at 0. Its value becomes both the LOGEVENTUID cell and
    ''' the m_MessageHash key, so UIDs run 1..n within one build.
    ''' </summary>
    Private m_LogUniqueID As Int64
    ''' <summary>
    ''' Full, untruncated message for each UID, with line breaks turned into " &gt;&gt; "; the grid
    ''' cell holds at most the first 512 characters.
    ''' </summary>
    Private m_MessageHash As Hashtable

    Private Sub GroupedLogViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TheWidth As Int16
        Dim TheHeight As Int16
        ThePath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Lets the help path be built by plain concatenation whether or not the base directory
        ' already ends in a backslash.
        If ThePath.Chars(ThePath.Length - 1) <> "\" Then ThePath = ThePath & "\"
        Me.HelpProvider1.HelpNamespace = ThePath & "VISHelp.chm"
        TheWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        TheHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Sizes the form to 80% of the primary screen, centred horizontally and placed a quarter
        ' of the spare height from the top; for 1920x1080 that gives 1536x864 at Left 192, Top 54.
        Me.Width = TheWidth * 0.8
        Me.Height = TheHeight * 0.8
        Me.Left = (TheWidth - Me.Width) / 2
        Me.Top = (TheHeight - Me.Height) / 4
        ' Instantiate a new CRSendAndWait object 
        ' used to send requests to the server and monitor the 
        ' waiting period for the server response
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(m_conn, m_WaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
        ' ServerClosed only restores the cursor; no reconnection is attempted here.
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        Me.Text = "Job Log: " + m_JobName
        Me.LogList.Text = "Job Log: " + m_JobName

        ' The grid look is set before the first BuildList so the first binding already uses it;
        ' the group-by box is hidden because grouping on LOGGROUP is fixed in code.
        Me.LogList.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.LightGray
        Me.LogList.DisplayLayout.GroupByBox.Hidden = True
        Me.LogList.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        m_Paging = False
        ' Load itself sends no request; the grid starts from whatever m_LogEvents holds, and the
        ' log is requested only from btnRefresh_Click.
        BuildList()
    End Sub
    Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Callback handed to CRSendAndWait in Load. Replies are dispatched on their Command string. An
    ''' object that is not a CRProcessCommand, or one carrying any other command, is ignored and
    ''' leaves the cursor unchanged.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)

        ' Handler for the reception of a reply from the Server 
        ' to the requesting Client

        If TypeOf (obj) Is PelreTo.PririRia.CRProcessCommand Then

            Dim PC As PelreTo.PririRia.CRProcessCommand = CType(obj, PelreTo.PririRia.CRProcessCommand)
            Select Case PC.Command

                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    Globals.BuildServerErrorMessage(PC.ObjectToProcess)

                Case "PROCESSREQUESTLOG"
                    ' ProcessRequestLog resets the cursor itself before rebuilding the grid.
                    ProcessRequestLog(PC.ObjectToProcess)

            End Select

        End If



    End Sub
    Public Sub ServerTimeout()
        ' Handler for the ServerTimeout event
        Me.Cursor = Cursors.Default
        ' After the reset below, later sends use Globals.MyConnection and Globals.ServerWaitTime
        ' rather than the connection and wait time passed to the constructor.
        MsgBox("Timed out waiting for Server")
        ' VISServer is not responding, attempt to reset the smartconnection
        ' so that a new server connection is found at next send
        m_SendAndWait.Reset(Globals.MyConnection, Globals.ServerWaitTime)
    End Sub
    ''' <summary>
    ''' Takes the payload of a PROCESSREQUESTLOG reply. Nothing leaves the current grid untouched.
    ''' Any other object that is not a CRLogEventCollection is replaced by an empty collection, so
    ''' the grid is rebuilt with no rows. Exceptions raised here are swallowed without a message.
    ''' </summary>
    Private Sub ProcessRequestLog(ByVal obj As Object)
        ' The cursor is reset before any check, so even an empty reply ends the wait state.
        Me.Cursor = Cursors.Default
        Try
            If obj Is Nothing Then Exit Sub
            ' Get the CRLogEventCollection Object and return it.
            Dim LEC As LanraTor.LanraTor.CRLogEventCollection
            If TypeOf obj Is LanraTor.LanraTor.CRLogEventCollection Then
                LEC = CType(obj, LanraTor.LanraTor.CRLogEventCollection)
            Else
                LEC = New LanraTor.LanraTor.CRLogEventCollection
            End If
            m_LogEvents = LEC
            BuildList()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Setting this only swaps the collection; the grid changes at the next BuildList, which Load
    ''' and ProcessRequestLog call.
    ''' </summary>
    Public Property LogEvents() As LanraTor.LanraTor.CRLogEventCollection
        Get
            Return m_LogEvents
        End Get
        Set(ByVal Value As LanraTor.LanraTor.CRLogEventCollection)
            m_LogEvents = Value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the whole grid. It resets the UID counter and message table, creates a fresh
    ''' eight-column DataTable and adds one row per event in GetSortedLogEvents order. It then binds
    ''' the table and groups the band by LOGGROUP. Any exception is shown in a message box, and if
    ''' it happens before the DataSource assignment the grid keeps its old binding.
    ''' </summary>
    Private Sub BuildList()
        Dim TheMessage As String
        Dim TheColumn As DataColumn
        Dim ThePicture As Integer
        Dim TheRow As DataRow
        Dim TheLogEventList As SortedList
        Dim TheLogEvent As SortedLogEvent
        Dim TheDate As DateTime
        Try

            ' The counter and the message table are reset together because UIDs restart at 1, and
            ' reusing keys in the old table would make Hashtable.Add throw.
            m_LogUniqueID = 0
            m_MessageHash = Nothing
            m_MessageHash = New Hashtable

            m_LogDataTable = Nothing
            m_LogDataTable = New DataTable("LogEvents")
            ' Called before the columns are built. It also rebuilds GroupHash, which the group-by
            ' rows read once the table is bound.
            TheLogEventList = GetSortedLogEvents()


            ' These column names must match the keys used in InitializeLayout, InitializeRow and
            ' UpdateLogMessage; LOGEVENTUID is the link to m_MessageHash.
            TheColumn = New DataColumn("LOGGROUP")
            TheColumn.DataType = System.Type.GetType("System.Int16")
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTUID")
            TheColumn.DataType = System.Type.GetType("System.Int64")
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTID")
            TheColumn.DataType = System.Type.GetType("System.Int64")
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTPICTURE")
            TheColumn.DataType = GetType(Image)
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTTYPE")
            TheColumn.DataType = Type.GetType("System.String")
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTPID")
            TheColumn.DataType = Type.GetType("System.String")
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTDATETIME")
            TheColumn.DataType = Type.GetType("System.String")
            m_LogDataTable.Columns.Add(TheColumn)

            TheColumn = New DataColumn("LOGEVENTMESSAGE")
            TheColumn.DataType = Type.GetType("System.String")
            m_LogDataTable.Columns.Add(TheColumn)

            Dim CurrentHeader As Int32 = 0

            For Each TheLogEvent In TheLogEventList.Values
                m_LogUniqueID += 1
                TheRow = m_LogDataTable.NewRow

                ' Picks the ListImages index: 0 for Fatal, 1 for Error_Renamed, 2 for Warning, 3
                ' for Informational. Any other type falls back to index 0, so ListImages must hold
                ' at least four images.
                Select Case TheLogEvent.LogEvent.LogEventType

                    Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Fatal
                        ThePicture = 0

                    Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Error_Renamed
                        ThePicture = 1

                    Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Warning
                        ThePicture = 2

                    Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Informational
                        ThePicture = 3

                    Case Else
                        ThePicture = 0

                End Select

                TheRow("LOGEVENTUID") = m_LogUniqueID
                TheRow("LOGEVENTID") = TheLogEvent.LogEvent.LogEventID
                TheRow("LOGEVENTPICTURE") = Me.ListImages.Images(ThePicture)
                TheRow("LOGEVENTTYPE") = TheLogEvent.LogEvent.LogEventType.ToString
                TheRow("LOGEVENTPID") = CStr(TheLogEvent.LogEvent.LogEventPID)

                ' Rebuilds the timestamp to whole seconds, dropping milliseconds. ToString then
                ' formats it in the current culture, so the column stores text rather than a
                ' DateTime.
                TheDate = New DateTime(TheLogEvent.LogEvent.LogEventDateTime.Year, TheLogEvent.LogEvent.LogEventDateTime.Month, TheLogEvent.LogEvent.LogEventDateTime.Day, TheLogEvent.LogEvent.LogEventDateTime.Hour, TheLogEvent.LogEvent.LogEventDateTime.Minute, TheLogEvent.LogEvent.LogEventDateTime.Second)
                TheRow("LOGEVENTDATETIME") = TheDate.ToString
                TheRow("LOGGROUP") = TheLogEvent.Group

                ' Line breaks are flattened so a message fits on one grid row: "a" & vbCrLf & "b"
                ' & vbLf & "c" becomes "a >> b >> c". Testing for vbLf catches both kinds of
                ' break, and replacing vbCrLf first leaves no stray carriage return.
                If TheLogEvent.LogEvent.LogEventMessage IsNot Nothing Then
                    If InStr(TheLogEvent.LogEvent.LogEventMessage, vbLf) > 0 Then
                        TheMessage = TheLogEvent.LogEvent.LogEventMessage.Replace(vbCrLf, " >> ")
                        TheMessage = TheMessage.Replace(vbLf, " >> ")
                    Else
                        TheMessage = TheLogEvent.LogEvent.LogEventMessage
                    End If
                Else
                    ' A missing message becomes an empty string, so the length test below and the
                    ' hash entry always get a string.
                    TheMessage = ""
                End If
                ' Only the grid cell is cut to 512 characters; the hash keeps the whole text for
                ' the message box.
                If TheMessage.Length > 512 Then
                    TheRow("LOGEVENTMESSAGE") = TheMessage.Substring(0, 512)
                Else
                    TheRow("LOGEVENTMESSAGE") = TheMessage
                End If


                ' Keyed by the boxed Int64 counter. UpdateLogMessage converts the cell with CLng
                ' so the key types match, because a boxed Int32 would not find an Int64 key.
                m_MessageHash.Add(m_LogUniqueID, TheMessage)


                m_LogDataTable.Rows.Add(TheRow)
            Next

            ' Binding the new table makes the grid raise InitializeLayout and InitializeRow for
            ' it.
            Me.LogList.DataSource = m_LogDataTable

            Me.LogList.DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy
            Me.LogList.DisplayLayout.Bands(0).SortedColumns.Clear()
            ' Sorts descending and groups by LOGGROUP, so the highest group number, the latest run
            ' in received order, comes first and is the group InitializeGroupByRow expands.
            Me.LogList.DisplayLayout.Bands(0).SortedColumns.Add("LOGGROUP", True, True)

            Me.LogList.Refresh()

            ' Lets the grid repaint before control returns to the caller.
            Application.DoEvents()

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Returns SortedLogEvent items keyed by their 1-based position, so iterating Values keeps the
    ''' collection's order. GroupNumber starts at 1 and is raised before the first event is stored,
    ''' so groups are numbered from 2. For the events (day 1, PID 10), (day 1, PID 10), (day 1, PID
    ''' 11) and (day 2, PID 11), the groups are 2, 2, 3 and 4. Only the date part is compared, so an
    ''' interleaved event from another PID on the same day starts a new group.
    ''' </summary>
    Private Function GetSortedLogEvents() As SortedList
        ' Events keep the order in which they were received; consecutive events
        ' with the same date and PID share a group number
        Dim TheList As New SortedList
        Dim TheLogEvent As LanraTor.LanraTor.CRLogEvent
        Dim TheLastLogDate As String = ""
        Dim TheLastLogPID As String = ""
        Dim GroupNumber As Int32 = 1
        Dim SimpleIndex As Int32 = 1
        Dim TheSortedLogEvent As SortedLogEvent
        ' Rebuilt here; it holds the long date of each group's first event, keyed by the Int32
        ' group number.
        GroupHash = Nothing
        GroupHash = New Hashtable
        For Each TheLogEvent In m_LogEvents
            ' The empty starting values mean the first event always opens a new group.
            If TheLogEvent.LogEventDateTime.ToShortDateString = TheLastLogDate And TheLogEvent.LogEventPID.ToString.Trim = TheLastLogPID Then
                ' No action, the group number stays the same
            Else
                GroupNumber += 1
                Try
                    GroupHash.Add(GroupNumber, TheLogEvent.LogEventDateTime.ToLongDateString)
                Catch ex As Exception

                End Try

            End If
            TheSortedLogEvent = New SortedLogEvent(0, TheLogEvent)
            TheSortedLogEvent.Group = GroupNumber
            TheList.Add(SimpleIndex, TheSortedLogEvent)
            TheLastLogDate = TheSortedLogEvent.LogEvent.LogEventDateTime.ToShortDateString
            TheLastLogPID = TheSortedLogEvent.LogEvent.LogEventPID.ToString.Trim
            SimpleIndex += 1
        Next
        Return TheList
    End Function

    ''' <summary>
    ''' Swallowing every key press makes the box read-only while its text stays selectable;
    ''' txtMessage_KeyDown handles copying instead.
    ''' </summary>
    Private Sub txtMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMessage.KeyPress

        ' Disallow all Key presses
        e.Handled = True

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        SubmitRefreshList()


    End Sub
    Private Sub SubmitRefreshList()
        ' This Sub sends a request to the Server for the Job Log
        ' The job name goes in the UDF1 property and the number of
        ' log events to return in the UDF2 property of the Simple message

        Dim PC As PelreTo.PririRia.CRProcessCommand
        Dim SM As PelreTo.PririRia.CRSimpleMessage
        Dim HowMany As String

        Try
            PC = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBLOG", PelreTo.PririRia.CRProcessCommand.CRCommandState.Pending)
            SM = New PelreTo.PririRia.CRSimpleMessage(m_JobLogPath)
            SM.UDF1 = m_JobName
            ' An empty spinner value falls back to 500 events; the count is sent as text.
            HowMany = CStr(Me.udShowLast.Value).Trim
            If HowMany Is Nothing Then HowMany = "500"
            If HowMany = "" Then HowMany = "500"
            SM.UDF2 = HowMany
            PC.ObjectToProcess = SM
            ' The wait cursor is set only after Send returns; an exception from Send skips it and
            ' is swallowed silently.
            m_SendAndWait.Send(PC)

            Me.Cursor = Cursors.WaitCursor
        Catch ex As Exception
        Finally
        End Try

    End Sub

    Private Sub btnClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLog.Click

        ' This Sub sends a request to the Server to clear the Job Log
        ' It sends it as a process command object to the Server with Objecttoprocess
        ' being the job name

        Dim PC As PelreTo.PririRia.CRProcessCommand
        Dim SM As PelreTo.PririRia.CRSimpleMessage

        Try

            ' Clears the detail box at once. The grid is not touched here; it changes only when a
            ' PROCESSREQUESTLOG reply is processed.
            txtMessage.Text = ""

            ' Unlike the refresh request, no event count is sent; UDF2 is left unset.
            PC = New PelreTo.PririRia.CRProcessCommand("ADMIN_CLEARJOBLOG", PelreTo.PririRia.CRProcessCommand.CRCommandState.Pending)

            SM = New PelreTo.PririRia.CRSimpleMessage(m_JobLogPath)

            SM.UDF1 = m_JobName
            PC.ObjectToProcess = SM

            m_SendAndWait.Send(PC)

            Me.Cursor = Cursors.WaitCursor

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Help display handler
        Try
            ' The owner form is created once and reused; CreateControl gives it a handle before
            ' ShowHelp uses it as parent.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New System.Windows.Forms.Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            ' ThePath is set in Load, so this relies on the form having loaded; any failure to
            ' open help is ignored.
            System.Windows.Forms.Help.ShowHelp(helpOwnerFrm, ThePath & "VISHelp.chm", HelpNavigator.TopicId, "Job_Control.htm")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtMessage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMessage.KeyDown

        ' Simulate using control + C to copy data in the message field
        ' to the clipboard
        Try
            ' Because KeyPress is swallowed, Ctrl+C is done here by putting only the selected text
            ' on the clipboard; passing True keeps it there after the application exits.
            If e.Control = True And e.KeyCode = Keys.C Then
                Clipboard.SetDataObject(New DataObject(DataFormats.Text, txtMessage.SelectedText), True)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs when a table is bound. Every column except the message gets a fixed width, and the
    ''' message column takes the client width left over, less 40.
    ''' </summary>
    Private Sub LogList_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles LogList.InitializeLayout
        Dim TheColumns As Int32 = e.Layout.Bands(0).Columns.Count
        Dim ColumnsWidth As Int32 = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))

        e.Layout.Override.CellAppearance.BorderAlpha = Infragistics.Win.Alpha.Transparent
        e.Layout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.Window

        e.Layout.Bands(0).Columns("LOGGROUP").Header.Caption = "Log Group "
        e.Layout.Bands(0).Columns("LOGGROUP").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGGROUP").Width = 30
        e.Layout.Bands(0).Columns("LOGEVENTUID").Header.Caption = "UID"
        e.Layout.Bands(0).Columns("LOGEVENTUID").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTUID").Width = 30
        e.Layout.Bands(0).Columns("LOGEVENTID").Header.Caption = "Seq"
        e.Layout.Bands(0).Columns("LOGEVENTID").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTID").Width = 30
        e.Layout.Bands(0).Columns("LOGEVENTPICTURE").Header.Caption = " "
        e.Layout.Bands(0).Columns("LOGEVENTPICTURE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTPICTURE").CellAppearance.BackColor = Color.White
        e.Layout.Bands(0).Columns("LOGEVENTPICTURE").Width = 16
        e.Layout.Bands(0).Columns("LOGEVENTTYPE").Header.Caption = "Type"
        e.Layout.Bands(0).Columns("LOGEVENTTYPE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTTYPE").Width = 80
        e.Layout.Bands(0).Columns("LOGEVENTPID").Header.Caption = "PID"
        e.Layout.Bands(0).Columns("LOGEVENTPID").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTPID").Width = 45
        e.Layout.Bands(0).Columns("LOGEVENTDATETIME").Header.Caption = "Date/Time"
        e.Layout.Bands(0).Columns("LOGEVENTDATETIME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTDATETIME").Width = 130
        ' LOGGROUP is not part of this sum; the six widths listed total 331.
        Dim FixedWidths As Int32 = (e.Layout.Bands(0).Columns("LOGEVENTUID").Width + _
          e.Layout.Bands(0).Columns("LOGEVENTID").Width + _
          e.Layout.Bands(0).Columns("LOGEVENTPICTURE").Width + _
          e.Layout.Bands(0).Columns("LOGEVENTTYPE").Width + _
          e.Layout.Bands(0).Columns("LOGEVENTPID").Width + _
          e.Layout.Bands(0).Columns("LOGEVENTDATETIME").Width)
        Dim RemainingWidth As String = CStr(ColumnsWidth - FixedWidths)

        ' With a client width of 900, 569 remains and the message gets 529. A remainder of zero or
        ' less is replaced by 100, giving 60.
        If CDbl(RemainingWidth) <= 0 Then RemainingWidth = 100
        RemainingWidth = CDbl(RemainingWidth) - 40
        e.Layout.Bands(0).Columns("LOGEVENTMESSAGE").Header.Caption = "Message"
        e.Layout.Bands(0).Columns("LOGEVENTMESSAGE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("LOGEVENTMESSAGE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("LOGEVENTMESSAGE").Width = CInt(RemainingWidth)

    End Sub

    ''' <summary>
    ''' Runs for each bound row and styles only the Type cell by its text; values outside the listed
    ''' cases keep the default appearance.
    ''' </summary>
    Private Sub LogList_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles LogList.InitializeRow
        ' Format the text in the Type field
        Dim TypeValue As String = CStr(e.Row.Cells("LOGEVENTTYPE").Value)

        Select Case TypeValue

            Case "Informational"
                e.Row.Cells("LOGEVENTTYPE").Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                e.Row.Cells("LOGEVENTTYPE").Appearance.ForeColor = Color.Black


            Case "Fatal"
                e.Row.Cells("LOGEVENTTYPE").Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                e.Row.Cells("LOGEVENTTYPE").Appearance.ForeColor = Color.Red
            Case "Error"
                e.Row.Cells("LOGEVENTTYPE").Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                e.Row.Cells("LOGEVENTTYPE").Appearance.ForeColor = Color.Red
            Case "Warning"
                e.Row.Cells("LOGEVENTTYPE").Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.[False]
                e.Row.Cells("LOGEVENTTYPE").Appearance.ForeColor = Color.DarkBlue
        End Select
    End Sub

    ''' <summary>
    ''' Every change of active row refreshes the detail box from m_MessageHash.
    ''' </summary>
    Private Sub LogList_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogList.AfterRowActivate
        UpdateLogMessage()
    End Sub

    ''' <summary>
    ''' Looks up the full message by the row's LOGEVENTUID and shows it with each " &gt;&gt; "
    ''' turned back into a line break, so "a &gt;&gt; b" shows on two lines; a message that itself
    ''' contained " &gt;&gt; " is split the same way. Does nothing while m_Paging is set, and errors
    ''' are swallowed.
    ''' </summary>
    Private Sub UpdateLogMessage()
        If m_Paging = True Then Exit Sub
        Dim TheKeyString As String
        Dim TheMessage As String
        Try
            Dim TheRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            Dim TheKey As Int64

            TheRow = Me.LogList.ActiveRow
            If TheRow IsNot Nothing Then
                TheKey = CLng(TheRow.Cells("LOGEVENTUID").Value)
                If (m_MessageHash IsNot Nothing) Then
                    TheMessage = CStr(m_MessageHash.Item(TheKey))
                    If TheMessage Is Nothing Then TheKeyString = ""
                    Me.txtMessage.Text = TheMessage.Replace(" >> ", vbCrLf)
                End If
            End If
            Application.DoEvents()
        Catch ex As Exception
            TheMessage = ""
        Finally
            TheMessage = ""
        End Try
    End Sub

    ''' <summary>
    ''' Public helper for moving from outside the grid. The cell is deactivated first so the
    ''' following actions move between rows rather than within a cell, and errors are ignored.
    ''' </summary>
    Public Sub GotoFirstRow()
        Try
            Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
            Me.LogList.PerformAction(UltraGridAction.FirstRowInBand, False, False)
            Me.LogList.PerformAction(UltraGridAction.ScrollTop, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as GotoFirstRow, but it lands on the last row of the band before scrolling.
    ''' </summary>
    Public Sub GotoLastRow()
        Try
            Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
            Me.LogList.PerformAction(UltraGridAction.LastRowInBand, False, False)
            Me.LogList.PerformAction(UltraGridAction.ScrollTop, False, False)
        Catch ex As Exception

        End Try

    End Sub


   
    ''' <summary>
    ''' Replaces the grid's own key handling. The Finally block sets e.Handled for every key,
    ''' including Case Else and the early Exit Sub on Right, so default grid key processing is
    ''' always suppressed. Each move deactivates the cell first so navigation works on rows.
    ''' </summary>
    Private Sub LogList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LogList.KeyDown
        Try
            Select Case e.KeyValue

                Case Keys.PageUp
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Try
                        ' Moves ten rows up with repainting suspended. m_Paging stops each of the
                        ' ten row activations from refreshing the message box, and the Finally
                        ' clears the flag and refreshes once for the row reached.
                        m_Paging = True
                        Me.LogList.BeginUpdate()
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                    Catch ex As Exception
                        e.Handled = True
                    Finally
                        e.Handled = True
                        Me.LogList.EndUpdate()
                        m_Paging = False
                        UpdateLogMessage()
                    End Try


                Case Keys.PageDown
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Try
                        ' Mirror of PageUp, moving ten rows down with the same flag handling and a
                        ' single refresh at the end.
                        m_Paging = True
                        Me.LogList.BeginUpdate()
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                        Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                    Catch ex As Exception
                        e.Handled = True
                    Finally
                        e.Handled = True
                        Me.LogList.EndUpdate()
                        m_Paging = False
                        UpdateLogMessage()
                    End Try

                Case Keys.Home
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    ' Home passes True for the control-key argument, while End passes False.
                    Me.LogList.PerformAction(UltraGridAction.FirstRowInBand, False, True)
                    e.Handled = True
                   

                Case Keys.End
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Me.LogList.PerformAction(UltraGridAction.LastRowInBand, False, False)
                    e.Handled = True
                    

                Case Keys.Up
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Me.LogList.PerformAction(UltraGridAction.AboveRow, False, False)
                    e.Handled = True


                Case Keys.Down
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                    e.Handled = True


                ' Tab moves down one row like Down, not to the next cell.
                Case Keys.Tab
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Me.LogList.PerformAction(UltraGridAction.BelowRow, False, False)
                    e.Handled = True

                Case Keys.Right
                    ' Right moves to the next cell only when the whole cell text is selected;
                    ' otherwise it exits and the key is still marked handled. With no active cell,
                    ' the exception is caught and the key is consumed the same way.
                    If Me.LogList.ActiveCell.SelLength <> Me.LogList.ActiveCell.Text.Length Then
                        Exit Sub
                    End If
                    Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                    Me.LogList.PerformAction(UltraGridAction.NextCellByTab, False, False)
                    e.Handled = True

                Case Keys.Left
                    ' Left mirrors Right, moving to the previous cell only when the whole text is
                    ' selected.
                    If Me.LogList.ActiveCell.SelLength = Me.LogList.ActiveCell.Text.Length Then
                        Me.LogList.PerformAction(UltraGridAction.DeactivateCell, False, False)
                        Me.LogList.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                    End If
                Case Else
                    ' Do nothing
            End Select
        Catch ex As Exception
            e.Handled = True
        Finally
            e.Handled = True
        End Try
    End Sub


    Private Sub LogList_InitializeGroupByRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeGroupByRowEventArgs) Handles LogList.InitializeGroupByRow
        ' This sub is used to override default group by row labels.
        ' The rows are grouped by the log group number; when a date is known for the group,
        ' the group by row label shows that date, the Job Run ID and the number of log events
        Dim GroupNumber As Int32
        Dim GroupText As String

        Try
            ' After the descending sort on LOGGROUP, index 0 is the highest group number, so only
            ' that group opens expanded.
            If e.Row.Index = 0 Then e.Row.Expanded = True
        Catch ex As Exception
        Finally
        End Try
        ' Converting to Int32 matters because GroupHash keys are boxed Int32, and a boxed Int16
        ' from the LOGGROUP column would not match them.
        GroupNumber = CInt(e.Row.Value)

        ' Each fallback gives the plain label, such as "3, 5 Items.", used when GroupHash has been
        ' cleared or holds no date for the group.
        If GroupHash Is Nothing Then
            e.Row.Description = e.Row.Value.ToString & ", " & CStr(e.Row.Rows.Count) & " Items."
            Exit Sub
        End If
        GroupText = CStr(Me.GroupHash.Item(GroupNumber))
        If GroupText Is Nothing Then
            e.Row.Description = e.Row.Value.ToString & ", " & CStr(e.Row.Rows.Count) & " Items."
            Exit Sub
        End If
        If GroupText.Trim = "" Then
            e.Row.Description = e.Row.Value.ToString & ", " & CStr(e.Row.Rows.Count) & " Items."
            Exit Sub
        End If
        ' With a date, group 3 holding 5 rows reads as its long date followed by "Job Run ID: 3 (5
        ' Log Events)".
        e.Row.Description = GroupText & "           Job Run ID: " & GroupNumber & " (" & e.Row.Rows.Count & " Log Events)"
    End Sub

    Private Sub btnExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandAll.Click
        Try
            Me.LogList.Rows.ExpandAll(False)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub btnContractAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContractAll.Click
        Try
            ' The detail box is cleared along with the collapse; expanding all leaves it as it
            ' was.
            Me.LogList.Rows.CollapseAll(False)
            txtMessage.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GroupedLogViewer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Reset the data buffers for this form
        m_MessageHash = Nothing
        GroupHash = Nothing

    End Sub
End Class
