' Shows one job's log events in a details list and lets the user ask the server to refresh or
' clear that log. The constructor only stores the connection, wait time, job name and log path.
' Load then sizes the window, wires a CRSendAndWait to ServerResponse and ServerTimeout, and
' renders whatever m_LogEvents holds. A refresh request's PROCESSREQUESTLOG reply replaces
' m_LogEvents and rebuilds the list. Every send sets the wait cursor, and the reply, error,
' timeout and closed paths set it back.
Option Strict Off
Option Explicit On
Imports PelreTo.PririRia
Imports LanraTor.LanraTor

Public Class LogViewer
    ''' <summary>
    ''' Shared by every LogViewer instance and reused as the help window's owner until it is
    ''' disposed, so repeated Help clicks do not each create a new form.
    ''' </summary>
    Private Shared helpOwnerFrm As Form

    Public Sub New(ByVal JobName As String, ByVal JobLogPath As String, ByVal conn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These values are not used here; Load passes the connection and wait time to
        ' CRSendAndWait, and the requests use the name and path.
        m_conn = conn
        m_WaitTime = WaitTime
        m_JobName = JobName
        m_JobLogPath = JobLogPath

    End Sub

#Region "General Declarations"
    ''' <summary>
    ''' The collection BuildList renders. It comes from the LogEvents property or is replaced by a
    ''' PROCESSREQUESTLOG reply, and it must be assigned before Load, because Load calls BuildList
    ''' straight away.
    ''' </summary>
    Private m_LogEvents As CRLogEventCollection

    Private m_SendAndWait As CRSendAndWait
    Private m_conn As SmartConnection
    Private m_WaitTime As Integer

    Private m_JobName As String
    Private m_JobLogPath As String
    ''' <summary>
    ''' Set once in Load and reused by btnHelp_Click to find the same help file.
    ''' </summary>
    Dim ThePath As String

    Private Sub LogViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim screenXMax As Int16
        Dim screenYMax As Int16
        'make help work
        ThePath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Guarantees a trailing backslash so the help file name can simply be appended.
        If ThePath.Chars(ThePath.Length - 1) <> "\" Then ThePath = ThePath & "\"
        Me.HelpProvider1.HelpNamespace = ThePath & "VISHelp.chm"
        screenXMax = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        screenYMax = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Window is 80% of the primary screen, centred across and placed a quarter of the spare
        ' height down; on 1920x1080 that gives 1536x864 at left 192, top 54.
        Me.Width = screenXMax * 0.8
        Me.Height = screenYMax * 0.8
        Me.Left = (screenXMax - Me.Width) / 2
        Me.Top = (screenYMax - Me.Height) / 4
        ' The callbacks receive server replies and timeouts; the helper must exist before any Send
        ' from the buttons.
        m_SendAndWait = New CRSendAndWait(m_conn, m_WaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        Me.Text = "Job Log: " & m_JobName
        BuildList()
    End Sub

    Public Sub ServerConnectionClosed()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Dispatches on the command text; a non-CRProcessCommand or any other command is ignored.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf obj Is CRProcessCommand Then
            With CType(obj, CRProcessCommand)
                Select Case .Command
                    Case "PROCESSSERVERERROR"
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        BuildServerErrorMessage(.ObjectToProcess)
                    Case "PROCESSREQUESTLOG"
                        ProcessRequestLog(.ObjectToProcess)
                End Select
            End With
        End If
    End Sub

    Public Sub ServerTimeout()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
    End Sub
    ''' <summary>
    ''' A Nothing payload leaves the current list as it is, while a payload of the wrong type clears
    ''' it by substituting an empty collection.
    ''' </summary>
    Private Sub ProcessRequestLog(ByVal obj As Object)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If obj Is Nothing Then Exit Sub

        Dim events As CRLogEventCollection

        If TypeOf obj Is CRLogEventCollection Then
            events = CType(obj, CRLogEventCollection)
        Else
            events = New CRLogEventCollection
        End If

        m_LogEvents = events

        BuildList()

    End Sub

    Public Property LogEvents() As CRLogEventCollection
        Get
            Return m_LogEvents
        End Get
        Set(ByVal Value As CRLogEventCollection)
            m_LogEvents = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds from scratch, clearing both items and columns first so repeated calls never
    ''' duplicate the four column headers.
    ''' </summary>
    Private Sub BuildList()

        LogList.Items.Clear()
        LogList.Columns.Clear()
        LogList.View = View.Details
        LogList.LabelEdit = False
        LogList.AllowColumnReorder = False
        LogList.CheckBoxes = False
        LogList.FullRowSelect = True
        LogList.GridLines = False
        LogList.Sorting = SortOrder.None

        Dim List() As ListViewItem

        Try

            Dim Msg As String
            Dim newColumn As ColumnHeader
            Dim i As Integer = 0
            Dim ColorIndex As Integer

            For Each RowData As CRLogEvent In m_LogEvents

                ' ColorIndex picks the row icon from ListImages: 0 for Information and unknown
                ' types, 1 Warning, 2 FatalError, 3 Exception.
                Select Case RowData.LogEventType
                    Case CRLogEvent.LogEventTypes.Information
                        ColorIndex = 0
                    Case CRLogEvent.LogEventTypes.Warning
                        ColorIndex = 1
                    Case CRLogEvent.LogEventTypes.FatalError
                        ColorIndex = 2
                    Case CRLogEvent.LogEventTypes.Exception
                        ColorIndex = 3
                    Case Else
                        ColorIndex = 0
                End Select

                Dim NewRow As New ListViewItem(CStr(RowData.LogEventID), ColorIndex)
                ' Without this the per-subitem colours set below would be overridden by the row's
                ' style.
                NewRow.UseItemStyleForSubItems = False

                ' Type text is black for Information and unknown types, blue for Warning, red for
                ' FatalError and Exception.
                Select Case RowData.LogEventType
                    Case CRLogEvent.LogEventTypes.Information
                        NewRow.SubItems.Add(RowData.LogEventType.ToString(), Color.Black, Color.White, LogList.Font)
                    Case CRLogEvent.LogEventTypes.Warning
                        NewRow.SubItems.Add(RowData.LogEventType.ToString(), Color.Blue, Color.White, LogList.Font)
                    Case CRLogEvent.LogEventTypes.FatalError
                        NewRow.SubItems.Add(RowData.LogEventType.ToString(), Color.Red, Color.White, LogList.Font)
                    Case CRLogEvent.LogEventTypes.Exception
                        NewRow.SubItems.Add(RowData.LogEventType.ToString(), Color.Red, Color.White, LogList.Font)
                    Case Else
                        NewRow.SubItems.Add(RowData.LogEventType.ToString(), Color.Black, Color.White, LogList.Font)
                End Select

                NewRow.SubItems.Add(RowData.LogEventDateTime)

                If Not RowData.LogEventMessage Is Nothing Then
                    ' Multi-line messages are flattened to one cell: "a" CR LF "b" becomes "a >>
                    ' b". Replacing CR LF before bare LF avoids leaving a stray CR; a message with
                    ' only CRs is kept unchanged.
                    If InStr(RowData.LogEventMessage, Chr(10)) > 0 Then ' LineFeed
                        Msg = RowData.LogEventMessage.Replace(Chr(13) & Chr(10), " >> ")
                        Msg = Msg.Replace(Chr(10), " >> ")
                    Else
                        Msg = RowData.LogEventMessage
                    End If
                Else
                    Msg = ""
                End If

                NewRow.SubItems.Add(Msg)

                ' Grows the array by one per row. With an empty collection List stays Nothing,
                ' which the check before AddRange relies on.
                ReDim Preserve List(i)
                List(i) = NewRow
                i = i + 1
            Next

            newColumn = New ColumnHeader
            With newColumn
                .Text = "ID"
                .Width = 40
                .TextAlign = HorizontalAlignment.Left
            End With
            Me.LogList.Columns.Add(newColumn)

            newColumn = New ColumnHeader
            With newColumn
                .Text = "Type"
                .Width = 80
                .TextAlign = HorizontalAlignment.Left
            End With
            Me.LogList.Columns.Add(newColumn)

            newColumn = New ColumnHeader
            With newColumn
                .Text = "Date/Time"
                .Width = 140
                .TextAlign = HorizontalAlignment.Left
            End With
            Me.LogList.Columns.Add(newColumn)

            newColumn = New ColumnHeader
            With newColumn
                .Text = "Message"
                .Width = 300
                .TextAlign = HorizontalAlignment.Left
            End With
            Me.LogList.Columns.Add(newColumn)

            If Not List Is Nothing Then
                If List.GetUpperBound(0) >= 0 Then
                    LogList.Items.AddRange(List)
                End If
            End If

            Me.LogList.LargeImageList = Nothing
            Me.LogList.SmallImageList = Nothing

            ' Attached after the items are added, so the ColorIndex values resolve to images in
            ' ListImages.
            Me.LogList.LargeImageList = ListImages
            Me.LogList.SmallImageList = ListImages

        Catch ex As Exception
            ' Any failure while building is only reported in a message box; columns and rows added
            ' before the error stay in place.
            MsgBox(ex.Message)
        Finally
            List = New ListViewItem(0) {}
            List = Nothing
        End Try
    End Sub

    Private Sub LogList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogList.SelectedIndexChanged
        If LogList.Items.Count > 0 Then
            If LogList.SelectedItems.Count > 0 Then
                If LogList.SelectedItems(0) IsNot Nothing Then
                    With LogList.SelectedItems(0)
                        If .SubItems.Count >= 3 Then
                            ' The message is the fourth subitem. Turning " >> " back into CR LF
                            ' restores the lines, and text that already contained " >> " is split
                            ' there too.
                            txtMessage.Text = .SubItems(3).Text.Replace(" >> ", ChrW(13) & ChrW(10))
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub txtMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMessage.KeyPress
        ' Marking every keypress handled keeps the detail box read-only for typing.
        e.Handled = True
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        SubmitRefreshList()
    End Sub
    Private Sub SubmitRefreshList()
        Dim cmd As CRProcessCommand
        ' The request carries the log path as the message body, the job name in UDF1 and the row
        ' limit in UDF2.
        cmd = New CRProcessCommand("ADMIN_REQUESTJOBLOG", CRProcessCommand.CRCommandState.SentFromClientAdmin)
        Dim msg As CRSimpleMessage
        msg = New CRSimpleMessage(m_JobLogPath)
        msg.UDF1 = m_JobName
        Dim ShowLast As String
        ShowLast = udShowLast.Value.ToString.Trim
        ' An empty or missing value falls back to a limit of 500 rows.
        If ShowLast Is Nothing Then ShowLast = "500"
        If ShowLast = String.Empty Then ShowLast = "500"
        msg.UDF2 = ShowLast
        cmd.ObjectToProcess = msg
        m_SendAndWait.Send(cmd)
        ' Stays a wait cursor until ServerResponse, ServerTimeout or ServerConnectionClosed sets
        ' it back.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Private Sub btnClearLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearLog.Click
        txtMessage.Text = ""
        Dim cmd As CRProcessCommand
        ' Sends the same path and job name as a refresh but no limit. The list is rebuilt only if
        ' the server answers with PROCESSREQUESTLOG.
        cmd = New CRProcessCommand("ADMIN_CLEARJOBLOG", CRProcessCommand.CRCommandState.SentFromClientAdmin)
        Dim msg As CRSimpleMessage
        msg = New CRSimpleMessage(m_JobLogPath)
        msg.UDF1 = m_JobName
        cmd.ObjectToProcess = msg
        m_SendAndWait.Send(cmd)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The shared hidden form serves as the parent for the help window. Any failure to open
            ' help is ignored.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            ' Forces the handle to exist so the form can act as the help window's owner without
            ' ever being shown.
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            System.Windows.Forms.Help.ShowHelp(helpOwnerFrm, ThePath & "VISHelp.chm", HelpNavigator.Topic, "Job_Control.htm")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtMessage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMessage.KeyDown
        If e.Control And e.KeyCode = 67 Then 'Control c
            ' Copies only the selected text, which matters because KeyPress swallows keys in this
            ' box.
            Clipboard.SetDataObject(New DataObject(DataFormats.Text, txtMessage.SelectedText))
        End If
    End Sub
#End Region

End Class
