' Manages the server's application domains from a form: listing them, adding one, changing a
' domain's server directory, and deleting one. Every request goes to the server through one
' CRSendAndWait object, which is created in the Load handler before the first send. Replies arrive
' in ServerResponse, which routes them by command name. The m_Modes field records which operation
' is pending. ProcessAppDomainList and the list-selection handler use it to decide what to do when
' a fresh domain list comes back, and they reset it.
Imports PelreTo.PririRia
Imports SoltaRix.Globals
Imports System.IO

Public Class CreateAppDom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends each list, add, edit and delete request and passes replies to ServerResponse or
    ''' ServerTimeout; the Closing handler unhooks it and releases it.
    ''' </summary>
    Private m_SendAndWait As CRSendAndWait
    ''' <summary>
    ''' Pending operation: cmdAdd_Click sets Add, a confirmed path change sets Edit, and
    ''' cmdDelete_Click sets Delete; cmdApply_Click only sends in Add or Edit mode.
    ''' </summary>
    Private m_Modes As Modes

    ''' <summary>
    ''' Application base directory, always ending in a backslash, so the help file name can be
    ''' appended directly.
    ''' </summary>
    Private HelpPath As String
    ''' <summary>
    ''' Hidden form created on the first help request to own the help window; the Closing handler
    ''' disposes it.
    ''' </summary>
    Private FakeForm As System.Windows.Forms.Form

    Enum Modes
        Add
        Edit
        Delete
        None
    End Enum

    Private Sub CreateAppDom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CurRequest As CRProcessCommand

        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Append a trailing backslash so that appending "VISHelp.chm" forms a valid path inside
        ' the directory.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath += "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        'Configure this form
        m_Modes = Modes.None

        ' The reply and timeout callbacks are wired before the first Send, so the answer to the
        ' initial list request reaches ServerResponse.
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(MyConnection, ServerWaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)

        'Send the command
        CurRequest = New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.INITIATE)
        CurRequest.ObjectToProcess = Nothing

        'Send the processcommand object to the server
        m_SendAndWait.Send(CurRequest)
        ' The wait cursor stays until a reply, a timeout or a closed connection sets it back to
        ' the default.
        Cursor = Cursors.WaitCursor

        ' Detached again in the Closing handler.
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed

    End Sub

    ''' <summary>
    ''' Restores the cursor, tells the user, and clears the ValidConnection flag.
    ''' </summary>
    Public Sub ServerConnectionClosed()
        Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")
        ValidConnection = False
    End Sub

    ''' <summary>
    ''' Sends the same list request as the Load handler, so the list and AppDomains reflect the
    ''' server after an add, edit or delete.
    ''' </summary>
    Private Sub Rebuild()
        Dim Request As CRProcessCommand

        Request = New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.INITIATE)
        Request.ObjectToProcess = Nothing

        'request the application domain list again
        m_SendAndWait.Send(Request)
        Cursor = Cursors.WaitCursor
    End Sub

    Private Sub cmdGetPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetPath.Click

        Dim ServerFile As XDoc.AldaZo.ServerFileDialog
        Dim Msg As String
        Dim CR As String

        ' In Add mode the path is picked without warning; otherwise the user must confirm, and
        ' confirming switches to Edit so that Apply sends an edit request.
        If m_Modes <> Modes.Add Then
            CR = Chr(13) & Chr(10)
            Msg = Msg & "Warning! Changing the Application Domain's " & _
                "directory location DOES NOT physically move " & _
                "the associated server files.  This feature " & _
                "should only be used when it is necessary to " & _
                "move an Application Domain's server-side directory " & _
                "structure to another location. " & _
                "If this is the case, you should first move " & _
                "the directory structure and all associated files manually, " & _
                "then change the directory to the new location. " & _
                "It is best to stop the server process while the " & _
                "movement is taking place..." & CR & CR & _
                "Do you want to continue?"

            If MsgBox(Msg, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Warning!") = MsgBoxResult.No Then
                Exit Sub
            Else
                m_Modes = Modes.Edit
            End If
        End If 'Else if Mode = Add, just fall out...

        ServerFile = New XDoc.AldaZo.ServerFileDialog(CType(MyConnection, SmartConnection))
        ServerFile.ShowFiles = False
        ServerFile.ShowDialog()
        ' "CANCEL" means the dialog was dismissed, and the text box keeps its old path.
        If ServerFile.SelectedPath <> "CANCEL" Then
            ' Force a trailing backslash so stored paths end the same way as HelpPath.
            If ServerFile.SelectedPath.Chars(ServerFile.SelectedPath.Length - 1) <> "\" Then ServerFile.SelectedPath = ServerFile.SelectedPath & "\"
            txtServerPath.Text = ServerFile.SelectedPath
        End If
        ServerFile = Nothing
    End Sub

    ''' <summary>
    ''' Objects that are not CRProcessCommand are ignored; the Command string selects the handling.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        Dim msg As CRProcessCommand

        If TypeOf obj Is CRProcessCommand Then
            msg = obj

            Select Case msg.Command
                Case "ADMIN_PROCESSAPPDOMAINLIST"
                    ProcessAppDomainList(msg.ObjectToProcess)

                Case "PROCESSSERVERERROR"
                    Cursor = Cursors.Default
                    BuildServerErrorMessage(msg.ObjectToProcess)

                ' Does not update the list itself; it requests a new list, and
                ' ProcessAppDomainList finishes the pending mode when that list arrives.
                Case "PROCESSDIRECTORYINFO"
                    Cursor = Cursors.Default
                    'only update if added or removed successfully
                    Rebuild()

                Case Else
                    MsgBox("Unexpected return: " & msg.Command)
            End Select

        End If
        'Else let control fall back to caller
    End Sub

    ''' <summary>
    ''' Resets the send-and-wait object with the current connection and wait time so later requests
    ''' can still be sent.
    ''' </summary>
    Public Sub ServerTimeout()
        Cursor = Cursors.Default
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
    End Sub

    ''' <summary>
    ''' Accepts only a CRApplicationDomain array and stores it in AppDomains, which
    ''' LoadDataFromListSelection later searches by name.
    ''' </summary>
    Private Sub ProcessAppDomainList(ByVal obj As Object)
        Dim Domain As LanraTor.LanraTor.CRApplicationDomain
        Dim msg As String

        If TypeOf obj Is LanraTor.LanraTor.CRApplicationDomain() Then
            Cursor = Cursors.Default

            ' An edit is complete once the refreshed list arrives.
            If m_Modes = Modes.Edit Then m_Modes = Modes.None

            If CType(obj, LanraTor.LanraTor.CRApplicationDomain()) Is Nothing Then
                MsgBox("Unable to read AppDomains (Nothing), try re-connecting to the server", MsgBoxStyle.Exclamation, "Error")
            Else
                AppDomains = CType(obj, LanraTor.LanraTor.CRApplicationDomain())

                lstAppDomains.Items.Clear()
                For Each Domain In AppDomains
                    lstAppDomains.Items.Add(Domain.m_ApplicationDomainName)
                Next

                ' The mode is reset before SelectedIndex changes, so the SelectedIndexChanged
                ' handler this raises does not ask to apply changes; after an add, the new name is
                ' found by exact text match and the name box is locked again.
                If m_Modes = Modes.Add Then
                    m_Modes = Modes.None
                    lstAppDomains.SelectedIndex = lstAppDomains.FindStringExact(txtApplicationDomainName.Text)
                    txtApplicationDomainName.ReadOnly = True
                Else
                    lstAppDomains.SelectedIndex = 0
                End If

                LoadDataFromListSelection()
                Cursor = Cursors.Default

                ' Delete stays set until this point so the notice appears only after the list
                ' shows the domain gone.
                If m_Modes = Modes.Delete Then
                    m_Modes = Modes.None
                    msg = msg & "For safety reasons, the physical files were not removed " & _
                    "from the hard drive. You may remove them now. "
                    MsgBox(msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Information")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The server path box is not cleared here, so the new domain keeps the last shown path unless
    ''' cmdGetPath changes it. The "&lt;New&gt;" placeholder marks the unsaved entry in the list.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        'we are adding a new AppDomain; make everything read/write
        txtApplicationDomainName.ReadOnly = False
        txtApplicationDomainName.Text = "<New>"
        txtApplicationDomainName.SelectAll()
        txtVersion.Text = ""
        txtCreatedBy.Text = ""
        txtCreatedOn.Text = ""
        lstAppDomains.Items.Add("<New>")
        m_Modes = Modes.Add
        txtApplicationDomainName.Focus()
    End Sub

    ''' <summary>
    ''' Both branches build a CRApplicationDomain from the text boxes, stamp it with Now and
    ''' CurrentUsername, and send it; in None or Delete mode nothing is sent.
    ''' </summary>
    Private Sub cmdApply_Click(sender As System.Object, e As System.EventArgs) Handles cmdApply.Click

        Dim CurRequest As CRProcessCommand
        Dim TempAppDomain As LanraTor.LanraTor.CRApplicationDomain

        If m_Modes = Modes.Edit Then
            TempAppDomain = New LanraTor.LanraTor.CRApplicationDomain
            CurRequest = New CRProcessCommand("ADMIN_EDITAPPDOMAIN", CRProcessCommand.CRCommandState.INITIATE)

            TempAppDomain.m_ApplicationDomainName = Trim(txtApplicationDomainName.Text)
            TempAppDomain.m_FilePath = txtServerPath.Text
            TempAppDomain.m_CreatedOn = Now
            TempAppDomain.m_UserWhoCreated = CurrentUsername

            CurRequest.ObjectToProcess = TempAppDomain

            m_SendAndWait.Send(CurRequest)
            Cursor = Cursors.WaitCursor
        End If

        If m_Modes = Modes.Add Then
            Dim AllValid As Boolean
            Dim i As Int16
            AllValid = False
            ' Any character that is not a letter or digit sets the flag and stops the add. For
            ' example, "Sales 2" is refused because of the space, while "Sales2" passes; an empty
            ' name runs no iterations and passes.
            For i = 0 To txtApplicationDomainName.Text.Length - 1
                If Not Char.IsLetterOrDigit(txtApplicationDomainName.Text.Chars(i)) Then
                    AllValid = True
                End If
            Next

            If AllValid Then
                MsgBox("Application Domain Name must consist of only letters and numbers, but no spaces or special characters", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Information")
                Exit Sub
            End If

            TempAppDomain = New LanraTor.LanraTor.CRApplicationDomain
            CurRequest = New CRProcessCommand("ADMIN_ADDAPPDOMAIN", CRProcessCommand.CRCommandState.INITIATE)

            TempAppDomain.m_ApplicationDomainName = Trim(txtApplicationDomainName.Text)
            TempAppDomain.m_FilePath = txtServerPath.Text
            TempAppDomain.m_CreatedOn = Now
            TempAppDomain.m_UserWhoCreated = CurrentUsername

            CurRequest.ObjectToProcess = TempAppDomain

            m_SendAndWait.Send(CurRequest)
            Cursor = Cursors.WaitCursor
        End If

    End Sub

    ''' <summary>
    ''' When an add or edit is pending, the user chooses between sending it and dropping it before
    ''' the new selection's data is shown.
    ''' </summary>
    Private Sub lstAppDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAppDomains.SelectedIndexChanged

        'Let's first demand a decision, if necessary
        If m_Modes = Modes.Add Or m_Modes = Modes.Edit Then

            Select Case MsgBox("Would you like to apply your changes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Error")
                Case MsgBoxResult.Yes
                    cmdApply_Click(Nothing, Nothing)

                Case MsgBoxResult.No
                    ' Finally makes sure the mode and read-only state are reset even if removing
                    ' the placeholder fails.
                    Try
                        lstAppDomains.Items.Remove("<New>")
                    Catch ex As Exception
                    Finally
                        m_Modes = Modes.None
                        txtApplicationDomainName.ReadOnly = True
                    End Try

            End Select
        End If

        LoadDataFromListSelection()

    End Sub

    ''' <summary>
    ''' Scans AppDomains for the selected name. If several match, the last one's values stay in the
    ''' boxes; if none match, as with "&lt;New&gt;", the boxes are left as they are.
    ''' </summary>
    Private Sub LoadDataFromListSelection()
        Dim Domain As LanraTor.LanraTor.CRApplicationDomain
        Dim DomainName As String

        Cursor = Cursors.WaitCursor

        ' Reads the selected list entry's text as the name to look up.
        DomainName = CStr(lstAppDomains.Items(lstAppDomains.SelectedIndex))

        For Each Domain In AppDomains
            If Domain.m_ApplicationDomainName = DomainName Then
                txtApplicationDomainName.Text = Domain.m_ApplicationDomainName
                txtServerPath.Text = Domain.m_FilePath
                txtVersion.Text = Domain.m_Version
                txtCreatedBy.Text = Domain.m_UserWhoCreated
                txtCreatedOn.Text = Domain.m_CreatedOn
            End If
        Next

        Domain = Nothing
        DomainName = Nothing
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' SharedDomain is protected by a case-insensitive comparison via ToUpper; only the domain name
    ''' string is sent to the server.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim CurRequest As CRProcessCommand
        Dim TempAppDomain As String
        Dim CR As String
        Dim Msg As String

        CR = Chr(13) & Chr(10)
        TempAppDomain = CStr(lstAppDomains.Items(lstAppDomains.SelectedIndex))

        If TempAppDomain.ToUpper = "SHAREDDOMAIN" Then
            MsgBox("Unable to delete the SharedDomain", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

        Msg = "This will remove all traces of this project within " & _
        "the system and all associated Jobs!" & CR & CR & _
        "Are you absolutely sure you want to delete " & Trim(TempAppDomain) & "?"

        If MsgBox(Msg, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Warning!") = MsgBoxResult.No Then Exit Sub

        ' Set before sending so that ProcessAppDomainList shows the file notice when the refreshed
        ' list arrives.
        m_Modes = Modes.Delete
        CurRequest = New CRProcessCommand("ADMIN_DELETEAPPDOMAIN", CRProcessCommand.CRCommandState.INITIATE)
        CurRequest.ObjectToProcess = TempAppDomain

        m_SendAndWait.Send(CurRequest)
        Cursor = Cursors.WaitCursor

    End Sub

    Private Sub txtServerPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServerPath.KeyPress

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unhooks the send-and-wait events and the ServerClosed handler so late replies do not reach a
    ''' closed form, then disposes the help owner form.
    ''' </summary>
    Private Sub CreateAppDom_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Cursor = Cursors.Default
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        m_SendAndWait = Nothing
        If FakeForm IsNot Nothing Then FakeForm.Dispose()
        FakeForm = Nothing
    End Sub

    ''' <summary>
    ''' Opens the help file at the Application_Domains.htm topic; any exception is swallowed so a
    ''' missing help file does not disturb the form.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            If FakeForm Is Nothing Then
                FakeForm = New System.Windows.Forms.Form
                FakeForm.CreateControl()
                FakeForm.FormBorderStyle = FormBorderStyle.Sizable
            End If
            Help.ShowHelp(FakeForm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Application_Domains.htm")
        Catch ex As Exception
        End Try
    End Sub

End Class
