''' <summary>
''' Dialog that edits the schedule of one job held on a server. On load it asks the server for the
''' job's current schedule and fills its controls from the reply. On OK it packs the controls into a
''' scheduler object and sends it to be saved, while Unschedule asks the server to clear the
''' schedule. All traffic goes through one send-and-wait object created in Load; its callbacks
''' ServerResponse and ServerTimeout route replies by command name to the Process methods and reset
''' the wait cursor that each send sets. Four mode options are kept mutually exclusive by their
''' change handlers, ShowHideFields enables only the inputs the chosen mode uses, and the checked
''' weekdays and days of the month travel as one comma-separated string that BuildSchedulerObject
''' writes and LoadLists reads back.
''' </summary>
Public Class Scheduler

    ''' <summary>
    ''' Set True only by ProcessSaveSchedule on an OK reply and by ProcessClearSchedule. Load and
    ''' Cancel set it False, so it stays False when the form closes any other way.
    ''' </summary>
    Public Status As Boolean
    ''' <summary>
    ''' Created in Scheduler_Load, not in the constructor, and released in Scheduler_Closing, so
    ''' every Send below relies on Load having already run.
    ''' </summary>
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private m_Conn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Used only when the send-and-wait object is reset on close; its creation in Load and its
    ''' reset on timeout take Globals.ServerWaitTime instead.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_JobName As String
    Private m_JobPath As String
    Private m_SchedulerPath As String
    Private HelpPath As String
    ''' <summary>
    ''' Parent window for the help viewer. It is created on the first Help click and disposed when
    ''' the form closes.
    ''' </summary>
    Private m_HelpForm As System.Windows.Forms.Form

    ''' <summary>
    ''' Checking rdoEvery fires rdoEvery_CheckedChanged, so the form opens in the Every mode with
    ''' the other modes cleared until the server's schedule arrives. The arguments are only stored
    ''' here and are first used in Scheduler_Load.
    ''' </summary>
    Public Sub New(ByVal JobName As String, ByVal JobPath As String, ByVal SchedulerPath As String, ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Set related controls
        rdoEvery.Checked = True
        'Enable/disable fields
        ShowHideFields()

        m_Conn = Conn
        m_ServerWaitTime = WaitTime
        m_JobName = JobName
        m_JobPath = JobPath
        m_SchedulerPath = SchedulerPath
        Me.Text = "Scheduler:  " & JobName

    End Sub

    Private Sub Scheduler_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the helppath here
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' The base directory may or may not end in a backslash, so one is appended only when
        ' missing; the help file path then gets exactly one separator. btnHelp_Click reuses
        ' HelpPath.
        If CStr(HelpPath.Chars(HelpPath.Length - 1)) <> "\" Then HelpPath = HelpPath & "\"
        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        'Create and hook the SendAndWait Process
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(m_Conn, _
                                    Globals.ServerWaitTime, _
                                    AddressOf ServerResponse, _
                                    AddressOf ServerTimeout)

        'Add additional Event handlers here
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed

        'Send a message to the server to get the schedule of the job
        Dim tmpPCmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTSCHEDULE", CType(0, PelreTo.PririRia.CRProcessCommand.CRCommandState))
        'Prime the SimpleMessage object with the scheduler path and the job name
        Dim tmpSMsg As New PelreTo.PririRia.CRSimpleMessage(m_SchedulerPath)
        ' For this request the scheduler path is the message body and the job name goes in UDF1.
        ' btnUnschedule_Click puts them the other way round, so the two requests do not share a
        ' layout.
        tmpSMsg.UDF1 = m_JobName
        'Prime the ProcessCommand
        tmpPCmd.ObjectToProcess = tmpSMsg

        'Send the PCmd to the m_SendAndWait object
        m_SendAndWait.Send(tmpPCmd)
        ' The wait cursor stays until a handled reply in ServerResponse, ServerTimeout or
        ' ServerConnectionClosed restores it.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Status starts False here, so the dialog reports nothing done until the server confirms a
        ' save or a clear.
        Me.Status = False
    End Sub

    ''' <summary>
    ''' Hooked to the ServerClosed event in Load. It only restores the cursor and tells the user,
    ''' leaving the form open and the send-and-wait object untouched.
    ''' </summary>
    Public Sub ServerConnectionClosed()
        'The connection to the server has been closed
        Me.Cursor = System.Windows.Forms.Cursors.Default

        MsgBox("Server Connection Closed!")

    End Sub

    ''' <summary>
    ''' Callback given to the send-and-wait object for each reply. Anything that is not a process
    ''' command, or any command other than the four below, is ignored and leaves the wait cursor
    ''' showing. Each handled command restores the cursor before passing on its payload.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        'this function receives a command from the server
        If TypeOf obj Is PelreTo.PririRia.CRProcessCommand Then
            Dim oCmd As PelreTo.PririRia.CRProcessCommand = CType(obj, PelreTo.PririRia.CRProcessCommand)
            Select Case oCmd.Command
                Case "PROCESSSERVERERROR"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ' Server errors are reported through Globals, and the form stays open so the
                    ' user can try again.
                    Globals.BuildServerErrorMessage(oCmd.ObjectToProcess)
                Case "PROCESSSCHEDULE"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessSchedule(oCmd.ObjectToProcess)
                Case "PROCESSCLEARSCHEDULE"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessClearSchedule(oCmd.ObjectToProcess)
                Case "PROCESSSAVESCHEDULE"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ProcessSaveSchedule(oCmd.ObjectToProcess)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' The send-and-wait object is reset with the same connection and the global wait time, so the
    ''' user can send again after the timeout message.
    ''' </summary>
    Public Sub ServerTimeout()
        'Change the cursor
        Me.Cursor = System.Windows.Forms.Cursors.Default

        'Inform the user
        MsgBox("Timed out waiting for Server")

        'Reset the send and wait object
        m_SendAndWait.Reset(m_Conn, Globals.ServerWaitTime)

    End Sub

    ''' <summary>
    ''' Handles the reply to ADMIN_REQUESTSCHEDULE. A null payload, or a payload of another type, is
    ''' dropped and leaves the controls as they were.
    ''' </summary>
    Private Sub ProcessSchedule(ByVal obj As Object)
        'Here we get the scheduler object to process
        'Change the cursor
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Not obj Is Nothing Then
            If TypeOf obj Is CRScheduler.CRServerObjects.CRScheduler Then
                ' LoadSchedule must run before BuildStringSchedule, because the summary is rebuilt
                ' from the controls and not from s.
                Dim s As CRScheduler.CRServerObjects.CRScheduler = CType(obj, CRScheduler.CRServerObjects.CRScheduler)
                'Call to load the form
                LoadSchedule(s)

                'Display the corressponding text change at the bottom
                BuildStringSchedule()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reply to ADMIN_CLEARSCHEDULE. The payload is not examined, so any reply carrying this
    ''' command counts as success.
    ''' </summary>
    Private Sub ProcessClearSchedule(ByVal obj As Object)
        ClearSchedulerInterface()
        MsgBox("Job has been unscheduled", MsgBoxStyle.OKOnly, "Scheduler")
        'Set status to true
        Me.Status = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Reply to ADMIN_SAVESCHEDULE. A null or non-message payload does nothing beyond restoring the
    ''' cursor.
    ''' </summary>
    Private Sub ProcessSaveSchedule(ByVal obj As Object)
        'Here we get the return message from the server of whether the 
        'save was successful or not
        'Change the cursor
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Not obj Is Nothing Then
            If TypeOf obj Is PelreTo.PririRia.CRSimpleMessage Then
                Dim sMessage As PelreTo.PririRia.CRSimpleMessage = CType(obj, PelreTo.PririRia.CRSimpleMessage)
                ' Only the exact text OK counts as success and closes the form with Status True.
                ' Any other text is shown as the error, and the form stays open for another try.
                If sMessage.Message = "OK" Then
                    MsgBox("Job has been submitted to the scheduler", MsgBoxStyle.OKOnly, "Scheduler")
                    sMessage = Nothing
                    'Set status to true
                    Me.Status = True
                    Me.Close()

                Else
                    MsgBox(sMessage.Message, MsgBoxStyle.OKOnly, "Scheduler")
                    sMessage = Nothing

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies each stored field straight onto its control. Setting a mode option to True fires its
    ''' change handler, which unchecks the other modes. So if the stored object had several modes
    ''' set, the one assigned last wins, in the order rdoOn, rdoLastDayOfEachMonth, rdoEvery,
    ''' rdoFrequency.
    ''' </summary>
    Private Sub LoadSchedule(ByVal s As CRScheduler.CRServerObjects.CRScheduler)
        'Exception Handler
        Try
            'Load the Scheduler form
            rdoOn.Checked = s.rdoOn
            cboOnDate.Value = s.cboOnDate
            rdoLastDayOfEachMonth.Checked = s.rdoLastDayOfEachMonth
            rdoEvery.Checked = s.rdoEvery
            rdoFrequency.Checked = s.rdoFrequency
            txtMinutes.Text = s.txtMinutes
            rdoBetween.Checked = s.rdoBetween
            txtBetweenFrom.DateTime = s.txtBetweenFrom
            txtBetweenTo.DateTime = s.txtBetweenTo
            txtRunAt.DateTime = s.txtRunAt
            rdoExpireOn.Checked = s.rdoExpireOn
            cboExpireOnDate.Value = s.rdoExpireOnDate
            txtExpireOnTime.DateTime = s.rdoExpireOnTime
            rdoHoldFlag.Checked = s.rdoHoldFlag
            ' The weekday and day-of-month checks come from the packed string that
            ' BuildSchedulerObject writes; LoadLists parses it.
            LoadLists(s.lstDays)

            'Set related controls
            ShowHideFields()

        Catch ex As Exception
            ' A failure partway through leaves the controls already assigned in place, so the form
            ' can show a mix of old and new values.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        End Try

    End Sub

    ''' <summary>
    ''' Resets the controls after the server clears the schedule. No mode is selected, the between
    ''' window runs from 12 months ago to 12 months ahead, and expiry is 12 months ahead. LoadLists
    ''' with an empty string leaves every list item unchecked.
    ''' </summary>
    Private Sub ClearSchedulerInterface()
        'Clears the scheduler interface
        Try
            'Load the Scheduler form
            rdoOn.Checked = False
            cboOnDate.Value = Now
            rdoLastDayOfEachMonth.Checked = False
            rdoEvery.Checked = False
            rdoFrequency.Checked = False
            txtMinutes.Text = ""
            rdoBetween.Checked = False
            txtBetweenFrom.DateTime = Now.AddMonths(-12)
            txtBetweenTo.DateTime = Now.AddMonths(12)
            txtRunAt.DateTime = Now
            rdoExpireOn.Checked = False
            cboExpireOnDate.Value = Now.AddMonths(12)
            txtExpireOnTime.DateTime = Now
            rdoHoldFlag.Checked = False

            'Clear the status bar
            lblStatus.Text = ""

            'Unload the checked lists
            LoadLists("")

            'Set related controls
            ShowHideFields()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        End Try

    End Sub

    ''' <summary>
    ''' Reads the controls into a new scheduler object, used both for saving and for the summary
    ''' text. If any read throws, it shows the message and returns Nothing; BuildStringSchedule
    ''' tests for Nothing before using the result.
    ''' </summary>
    Private Function BuildSchedulerObject() As CRScheduler.CRServerObjects.CRScheduler
        'Exception Handler
        Try
            Dim s As New CRScheduler.CRServerObjects.CRScheduler
            'Save the Scheduler form
            'First get the common info
            s.JobName = m_JobName
            s.JobPath = m_JobPath

            'Now build the scheduler object
            '******Begin the ON group******
            s.rdoOn = rdoOn.Checked
            s.cboOnDate = cboOnDate.Value
            '******End the On Group********
            '*****Begin the find out what day of the month it is group***
            s.rdoLastDayOfEachMonth = rdoLastDayOfEachMonth.Checked
            '*****End the find out what day it is****

            '*******Begin the Every group*****
            s.rdoEvery = rdoEvery.Checked
            'If rdoEvery is on then include the checked weekdays and days of the month
            If rdoEvery.Checked Then
                ' firstTime is shared by both loops, so the separator logic spans them: the first
                ' item of either list gets no comma and every later one does. For example, Mon and
                ' Fri checked give Mon,Fri, and days 1 and 15 checked give {1},{15}.
                Dim firstTime As Boolean = True
                Dim sep, Pre As String
                Dim Str As String
                'Save the checked weekdays first, then the checked
                'days of the month in braces, all separated by commas
                For Each Str In lstWeekDays.CheckedItems
                    If firstTime = True Then
                        sep = ""
                        firstTime = False
                    Else
                        sep = ","
                    End If
                    ' Pre begins unassigned, and VB concatenation treats that as an empty string,
                    ' so the first pass yields just the item. If nothing is checked in either
                    ' list, Pre is never assigned and lstDays receives Nothing.
                    Pre = Pre & sep & Str
                Next

                For Each Str In lstDays.CheckedItems
                    If firstTime = True Then
                        sep = ""
                        firstTime = False
                    Else
                        sep = ","
                    End If
                    ' The braces let LoadLists find day 1 by searching for {1} without also
                    ' matching {11}, {21} or {31}.
                    Pre = Pre & sep & "{" & Str & "}"
                Next

                ' lstDays is assigned only when rdoEvery is checked. In the other modes the new
                ' object keeps whatever default its class gives that field.
                s.lstDays = Pre

            End If

            '*******End the Every group****
            '*******Begin the Flat Frequency Group
            'This is a simple index to the particular job
            s.rdoFrequency = rdoFrequency.Checked
            ' A blank minutes box is written back to the control as 0 as well as being stored.
            ' Because Apply and the summary refresh also call this method, they can change the
            ' visible form too.
            If txtMinutes.Text = "" Then txtMinutes.Text = "0"
            s.txtMinutes = txtMinutes.Text
            '******End the Frequency Group

            s.rdoBetween = rdoBetween.Checked
            s.txtBetweenFrom = txtBetweenFrom.DateTime
            s.txtBetweenTo = txtBetweenTo.DateTime
            s.txtRunAt = txtRunAt.DateTime
            s.rdoExpireOn = rdoExpireOn.Checked
            s.rdoExpireOnDate = cboExpireOnDate.Value
            s.rdoExpireOnTime = txtExpireOnTime.DateTime
            s.rdoHoldFlag = rdoHoldFlag.Checked

            Return s

        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing

        End Try

    End Function

    Private Function ValidateScheduler(ByVal s As CRScheduler.CRServerObjects.CRScheduler) As Boolean
        'This is where we will validate the form
        Return True
    End Function

    ''' <summary>
    ''' Wraps the scheduler object with the job name and scheduler path before sending it. The
    ''' server's answer comes back through ServerResponse as PROCESSSAVESCHEDULE.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'We need to build the schedulerObject and send it to the server.
        'Let's create the scheduler object here
        Dim sSchedulerObject As New CRScheduler.CRServerObjects.CRSchedulerObject
        'Save the Scheduler form
        'First get the common info
        sSchedulerObject.JobName = m_JobName
        sSchedulerObject.SchedulerPath = m_SchedulerPath
        'Next get the scheduler object
        sSchedulerObject.SchedulerObj = BuildSchedulerObject()
        'Now we will validate the scheduler object
        If ValidateScheduler(sSchedulerObject.SchedulerObj) Then
            'Here we will send the new scheduler object
            'to the server to be saved.
            Dim tmpPCmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_SAVESCHEDULE", CType(0, PelreTo.PririRia.CRProcessCommand.CRCommandState))
            tmpPCmd.ObjectToProcess = sSchedulerObject
            m_SendAndWait.Send(tmpPCmd)
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        End If

    End Sub

    ''' <summary>
    ''' Closes without contacting the server, so Status stays False.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Everything is enabled first, and then each checked mode disables the inputs it does not use,
    ''' so the result depends only on the current checks and repeated calls are harmless. For
    ''' example, with rdoEvery checked the weekday and day lists stay enabled, while the on date,
    ''' minutes, between option and between times are disabled. The expiry date and time are enabled
    ''' only while rdoExpireOn is checked.
    ''' </summary>
    Private Sub ShowHideFields()
        'This procedure is used to set the enabling of various field groups
        'based on the status of other fields
        lstWeekDays.Enabled = True
        lstDays.Enabled = True
        txtMinutes.Enabled = True
        rdoBetween.Enabled = True
        txtBetweenFrom.Enabled = True
        txtBetweenTo.Enabled = True
        cboOnDate.Enabled = True
        cboExpireOnDate.Enabled = True
        txtExpireOnTime.Enabled = True
        If rdoOn.Checked Then
            lstWeekDays.Enabled = False
            lstDays.Enabled = False
            txtMinutes.Enabled = False
            rdoBetween.Enabled = False
            txtBetweenFrom.Enabled = False
            txtBetweenTo.Enabled = False
        End If
        If rdoLastDayOfEachMonth.Checked Then
            cboOnDate.Enabled = False
            lstWeekDays.Enabled = False
            lstDays.Enabled = False
            txtMinutes.Enabled = False
            rdoBetween.Enabled = False
            txtBetweenFrom.Enabled = False
            txtBetweenTo.Enabled = False
        End If
        If rdoEvery.Checked Then
            cboOnDate.Enabled = False
            txtMinutes.Enabled = False
            rdoBetween.Enabled = False
            txtBetweenFrom.Enabled = False
            txtBetweenTo.Enabled = False
        End If
        If rdoFrequency.Checked Then
            cboOnDate.Enabled = False
            lstWeekDays.Enabled = False
            lstDays.Enabled = False
        End If
        If rdoExpireOn.Checked = False Then
            cboExpireOnDate.Enabled = False
            txtExpireOnTime.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The four mode options are kept exclusive by hand: checking one unchecks the other three.
    ''' Each uncheck fires that option's own handler, which sees Checked as False and only re-runs
    ''' ShowHideFields.
    ''' </summary>
    Private Sub rdoOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoOn.CheckedChanged
        'Set related controls
        If rdoOn.Checked Then
            rdoLastDayOfEachMonth.Checked = False
            rdoEvery.Checked = False
            rdoFrequency.Checked = False
        End If
        'Enable/disable fields
        ShowHideFields()
    End Sub

    ''' <summary>
    ''' Same exclusivity rule as rdoOn_CheckedChanged, applied when the Every mode is chosen.
    ''' </summary>
    Private Sub rdoEvery_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoEvery.CheckedChanged
        'Set related controls
        If rdoEvery.Checked Then
            rdoOn.Checked = False
            rdoLastDayOfEachMonth.Checked = False
            rdoFrequency.Checked = False
        End If
        'Enable/disable fields
        ShowHideFields()
    End Sub

    ''' <summary>
    ''' Same exclusivity rule, applied when the flat frequency mode is chosen; minutes and the
    ''' between window stay enabled.
    ''' </summary>
    Private Sub rdoFrequency_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoFrequency.CheckedChanged
        'Set related controls
        If rdoFrequency.Checked Then
            rdoOn.Checked = False
            rdoEvery.Checked = False
            rdoLastDayOfEachMonth.Checked = False
        End If
        'Enable/disable fields
        ShowHideFields()
    End Sub

    ''' <summary>
    ''' Same exclusivity rule, applied when the last-day-of-month mode is chosen.
    ''' </summary>
    Private Sub rdoLastDayOfEachMonth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLastDayOfEachMonth.CheckedChanged
        'Set related controls
        If rdoLastDayOfEachMonth.Checked Then
            rdoOn.Checked = False
            rdoEvery.Checked = False
            rdoFrequency.Checked = False
        End If
        'Enable/disable fields
        ShowHideFields()
    End Sub

    ''' <summary>
    ''' Expiry is independent of the four modes, so this only refreshes which expiry inputs are
    ''' enabled.
    ''' </summary>
    Private Sub rdoExpireOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoExpireOn.CheckedChanged
        'Enable/disable fields
        ShowHideFields()
    End Sub

    ''' <summary>
    ''' Refreshes the summary label from the current controls without sending anything to the
    ''' server.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        BuildStringSchedule()

    End Sub

    ''' <summary>
    ''' Puts readable schedule text into lblStatus using BuildScheduleString from the scheduler
    ''' library. An exception there is swallowed and the label keeps its previous text, and a
    ''' Nothing from BuildSchedulerObject also leaves the label unchanged.
    ''' </summary>
    Private Sub BuildStringSchedule()
        'Display the corressponding text change at the bottom
        Dim s As CRScheduler.CRServerObjects.CRScheduler
        Dim f As CRScheduler.CRServerObjects.CRSchedulerFunctions

        Try
            Dim strSchedule As String
            s = BuildSchedulerObject()
            If Not s Is Nothing Then
                f = New CRScheduler.CRServerObjects.CRSchedulerFunctions
                strSchedule = f.BuildScheduleString(s)
                lblStatus.Text = strSchedule

            End If

        Catch ex As Exception
        Finally
            f = Nothing
            s = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both checklists from scratch, seven weekdays and then days 1 to 31, checking an
    ''' item when its token occurs anywhere in Days. The item texts added here are the ones
    ''' BuildSchedulerObject later writes out, so the packed string round-trips. Given {1},{15},
    ''' only days 1 and 15 are checked; given an empty string, none are.
    ''' </summary>
    Private Sub LoadLists(ByVal Days As String)
        'Don't want to care what onscreen is
        'It's defaulted differently each time
        'Load the listbox for weekly setups here
        lstWeekDays.Items.Clear()
        Dim Str As String
        Str = "Mon"
        ' Weekdays match as plain substrings of the packed string, so the exact spellings Mon,
        ' Tues, Weds, Thurs, Fri, Sat and Sun must stay in step with what was saved.
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        Str = "Tues"
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        Str = "Weds"
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        Str = "Thurs"
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        Str = "Fri"
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        Str = "Sat"
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        Str = "Sun"
        If InStr(Days, Str) > 0 Then
            lstWeekDays.Items.Add(Str, True)
        Else
            lstWeekDays.Items.Add(Str, False)
        End If
        ' The day list is cleared only after the weekdays are filled. Each day is looked up in its
        ' braced form and then added without braces, so {7} becomes item 7 in both branches.
        lstDays.Items.Clear()
        Str = "{1}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{2}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{3}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{4}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{5}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{6}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{7}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{8}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{9}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{10}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{11}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{12}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{13}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{14}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{15}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{16}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{17}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{18}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{19}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{20}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{21}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{22}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{23}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{24}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{25}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{26}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{27}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{28}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{29}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{30}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If
        Str = "{31}"
        If InStr(Days, Str) > 0 Then
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, True)
        Else
            Str = StripSquigglies(Str)
            lstDays.Items.Add(Str, False)
        End If

    End Sub

    ''' <summary>
    ''' Replaces each brace with a space and then trims, so {12} becomes a space-padded 12 and then
    ''' just 12. InStr's result is used as a Boolean, so any non-zero position counts as found.
    ''' </summary>
    Private Function StripSquigglies(ByVal str As String) As String
        If InStr(str, "{") Then str = str.Replace("{", " ")
        If InStr(str, "}") Then str = str.Replace("}", " ")
        str = str.Trim()
        Return str
    End Function

    ''' <summary>
    ''' Resets and unhooks the send-and-wait object before dropping the reference. The Nothing check
    ''' skips this when Load never created the object.
    ''' </summary>
    Private Sub Scheduler_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not m_SendAndWait Is Nothing Then
            m_SendAndWait.Reset(m_Conn, m_ServerWaitTime)
            m_SendAndWait.UnHookEvents()
            m_SendAndWait = Nothing

        End If
        ' The help parent form exists only if Help was clicked, so it is disposed only in that
        ' case.
        If Not m_HelpForm Is Nothing Then
            m_HelpForm.Dispose()
            m_HelpForm = Nothing
        End If
    End Sub

    'This code makes sure that when the weekly values are checked
    'that the monthly values are automatically cleared
    Private Sub lstWeekDays_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstWeekDays.ItemCheck
        ' Checking any weekday unchecks every day of the month, and lstDays_ItemCheck does the
        ' reverse, so an Every schedule saved from the form holds one kind or the other. The
        ' SetItemCheckState calls raise the other list's ItemCheck with Unchecked, which changes
        ' nothing there.
        If e.NewValue = CheckState.Checked Then
            Dim i As Integer
            For i = 0 To lstDays.Items.Count - 1
                lstDays.SetItemCheckState(i, CheckState.Unchecked)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the weekday handler: checking a day of the month clears all weekdays.
    ''' </summary>
    Private Sub lstDays_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstDays.ItemCheck
        If e.NewValue = CheckState.Checked Then
            Dim i As Integer
            For i = 0 To lstWeekDays.Items.Count - 1
                lstWeekDays.SetItemCheckState(i, CheckState.Unchecked)
            Next
        End If
    End Sub

    Private Sub btnUnschedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnschedule.Click
        'Exception Handler
        Try
            'Send a message to the server to clear the schedule of the job
            Dim tmpPCmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_CLEARSCHEDULE", CType(0, PelreTo.PririRia.CRProcessCommand.CRCommandState))
            ' Here the job name is the message body and the scheduler path goes in UDF1, the
            ' reverse of the request in Scheduler_Load. The reply arrives as PROCESSCLEARSCHEDULE.
            Dim tmpSMsg As New PelreTo.PririRia.CRSimpleMessage(m_JobName)
            tmpSMsg.UDF1 = m_SchedulerPath
            tmpPCmd.ObjectToProcess = tmpSMsg
            m_SendAndWait.Send(tmpPCmd)
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Catch ex As Exception
            ' Only a failure while building or sending the command lands here, and the cursor is
            ' restored because the wait cursor would otherwise stay on.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        End Try

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'Exception Handler
        Try
            ' A form created on the first click and reused afterwards serves as the help window's
            ' parent. Any exception here is swallowed, so a failure shows nothing.
            If m_HelpForm Is Nothing Then
                m_HelpForm = New System.Windows.Forms.Form
                m_HelpForm.CreateControl()
                m_HelpForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            End If
            ' Opens the Scheduling_Jobs.htm topic of the help file next to the executable, using
            ' the HelpPath built in Load.
            System.Windows.Forms.Help.ShowHelp(m_HelpForm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Scheduling_Jobs.htm")

        Catch ex As Exception

        End Try
    End Sub

End Class
