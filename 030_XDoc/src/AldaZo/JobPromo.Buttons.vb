' Runs the job promotion form's connection events, button handlers, status timer and drag-and-drop
' handlers for its two job trees, one per server. For the right server, a SENDCLIENTINFO message
' stores the application domains, sends this client's DNS name and IP address back, and checks the
' user's credentials against the returned roles. Those steps set r_AppDomains, r_ClientInfoSent
' and r_SignOnState, which rsTimer1 polls to decide whether to call rsInitSetup, clear the right
' side or give up. Moves in either direction, by button or by drag, call MoveJobs with a
' direction, the source nodes and a single destination folder.
#Region " Namespaces "

Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports ActiproSoftware.Shared.UI
Imports ActiproSoftware.SyntaxEditor
Imports LanraTor.LanraTor
Imports BradaVex.CR
Imports PelreTo.PririRia
Imports DralaVio.LanraTor

#End Region

Namespace AldaZo
Partial Public Class JobPromo
    Inherits System.Windows.Forms.Form

#Region "Right Server"

#End Region

#Region "Server Events"

    ''' <summary>
    ''' Routes messages from the right server connection by their command string. Data that is not a
    ''' CRProcessCommand is ignored, and so is any command other than the two handled here.
    ''' </summary>
    Private Sub rsServerConnection_DataReceived(ByVal data As Object)

        Dim cmd As CRProcessCommand

        If TypeOf (data) Is CRProcessCommand Then

            cmd = CType(data, CRProcessCommand)

            Select Case cmd.Command

                Case "SENDCLIENTINFO"
                    rsSendClientInfoToServer(cmd.ObjectToProcess)

                Case "PROCESSSERVERERROR"
                    ' Restores the normal cursor before the error message is built, so a wait
                    ' cursor does not stay on while the server reports the error.
                    Me.Cursor = Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' This event is called from the server connection object
    ''' when the server has returned the application domains
    ''' to be used for this connection
    ''' </summary>
    ''' <param name="obj">The application domains</param>
    ''' <remarks></remarks>
    Public Sub rsSendClientInfoToServer(ByVal obj As Object)

        Dim xDBClientInfo As New SoltaRixInfo
        ' The outgoing command is always PROCESSCLIENTINFO with the xEqualTo state, and it carries
        ' only the client's DNS name and IP address.
        Dim Cmd As New CRProcessCommand("PROCESSCLIENTINFO", CRProcessCommand.CRCommandState.xEqualTo)

        ' If the payload is not a CRConnObject, r_AppDomains keeps whatever value it already had,
        ' and rsTimer1 treats a Nothing value differently from a loaded one.
        If TypeOf obj Is CRConnObject Then
            r_AppDomains = CType(obj, CRConnObject).AppDomains
        End If

        xDBClientInfo.DNSName = r_ClientDNSName
        xDBClientInfo.IPAddress = r_ClientIPAddress
        Cmd.ObjectToProcess = xDBClientInfo

        Dim gf As New CRGlobalFunctions

        ' The command is sent, and r_ClientInfoSent is set, only when the connection validates.
        ' Otherwise the flag keeps its earlier value, and the timer goes on waiting or counting
        ' ticks.
        If gf.ValidateConnection(r_ServerConnection, True) Then
            r_ServerConnection.Send(Cmd)
            r_ClientInfoSent = True
        End If

        gf = Nothing

        ' User roles are checked with the same payload whether or not the send happened, so a
        ' failed send can still end in a sign-on result.
        rsProcessUserRoles(obj)

    End Sub

    ''' <summary>
    ''' Right connection timed out
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub rsServerConnection_TimedOut()

        ' Shows a message box, then resets the send-and-wait helper (if one exists) with the
        ' current connection and ServerWaitTime so the wait can start again.
        MsgBox("Timed out waiting for Server")

        If Not r_SendAndWait Is Nothing Then
            r_SendAndWait.Reset(r_ServerConnection, ServerWaitTime)
        End If

    End Sub

    ''' <summary>
    ''' The server has closed the connection, i.e. Admin has stopped
    ''' while this client was connected
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub rsServerConnection_ConnectionClosed()

        ' If the CR Edi has shut down, nothing to do as the session is over
        If r_ServerConnection Is Nothing Then
            Exit Sub
        End If

        Dim gf As New CRGlobalFunctions

        ' While the connection still validates, it is disconnected quietly and its handlers are
        ' detached. When it no longer validates, the user is told and the whole form closes.
        If gf.ValidateConnection(r_ServerConnection, False) Then
            Try
                r_ServerConnection.Disconnect()
                ' Any error during teardown is swallowed. The Finally block clears the field, so a
                ' later call leaves at once through the Nothing check above.
                RemoveHandler r_ServerConnection.DataReceived, AddressOf rsServerConnection_DataReceived
                RemoveHandler r_ServerConnection.ConnectionClosed, AddressOf rsServerConnection_ConnectionClosed
            Catch ex As Exception
            Finally
                r_ServerConnection = Nothing
            End Try
        Else
            MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
            Me.Close()
        End If

        gf = Nothing

    End Sub

    ''' <summary>
    ''' Checks the stored user name and password against the user list in the server's CRConnObject
    ''' payload and records the result in r_SignOnState, which rsTimer1 reads on its next tick.
    ''' </summary>
    Private Sub rsProcessUserRoles(ByVal obj As Object)

        Dim valid As Boolean
        Dim UserRolesData As CRUsersAndRoleData
        Dim gf As New CRGlobalFunctions

        Try
            If TypeOf obj Is CRConnObject Then
                UserRolesData = CType(obj, CRConnObject).UserRoles
                ' OK is set before validation, so only the failure branch or an exception can turn
                ' the state into Invalid.
                r_SignOnState = SignonStates.OK
                valid = UserRolesData.Users.ValidateUser(r_User, r_Pwd, DralaVio.LanraTor.DranoZoFunctions.eValidateMe)
                If Not valid Then
                    r_SignOnState = SignonStates.Invalid
                    MsgBox("Invalid username / password", MsgBoxStyle.Exclamation, "Error")
                    ' On a failed sign-on, a connection that still validates is disconnected and
                    ' cleared. A later ConnectionClosed event then finds Nothing and does nothing.
                    If gf.ValidateConnection(r_ServerConnection, False) Then
                        r_ServerConnection.Disconnect()
                        r_ServerConnection = Nothing
                    End If
                    Exit Sub
                End If
            Else
                ' A payload of any other type leaves r_SignOnState as it was.
                UserRolesData = Nothing
            End If
        Catch ex As Exception
            ' Any exception while reading the roles or validating the user counts as a failed
            ' sign-on and clears the right side on the next tick.
            r_SignOnState = SignonStates.Invalid
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

#End Region

#Region "Form Routines"

    ''' <summary>
    ''' Polls the right connection's state and settles it once. Each branch that reaches a decision
    ''' disables the timer, so rsInitSetup runs at most once per timer start. The branches are
    ''' checked in order: failed sign-on, live connection, client info already sent, and still
    ''' waiting.
    ''' </summary>
    Private Sub rsTimer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles rsTimer1.Tick

        ' After a failed sign-on, the right domain list and tree are emptied and r_ValidConnection
        ' is cleared.
        If r_SignOnState = SignonStates.Invalid Then
            rsTimer1.Enabled = False
            r_ValidConnection = False
            cboAppDomainsRight.Items.Clear()
            RightTree.Nodes.Clear()
            Application.DoEvents()
        ElseIf (Not r_ServerConnection Is Nothing) AndAlso (r_ServerConnection.ConnectionValid) Then
            ' When the connection is valid, rsInitSetup receives False if application domains
            ' arrived and True if none did.
            If Not r_AppDomains Is Nothing Then
                rsTimer1.Enabled = False
                r_ValidConnection = True
                r_ClientInfoSent = True
                rsInitSetup(False)
            Else
                rsTimer1.Enabled = False
                r_ValidConnection = True
                r_ClientInfoSent = True
                rsInitSetup(True)
            End If
        ElseIf (Not r_ValidConnection) And (r_ClientInfoSent) Then
            rsTimer1.Enabled = False
            r_ValidConnection = True

            If Not r_ServerConnection Is Nothing Then
                rsInitSetup(True)
            Else
                rsTimer1.Enabled = False
                r_ValidConnection = False
                r_ClientInfoSent = False
                MsgBox("No response from the Server", MsgBoxStyle.Exclamation, "Error")
                Me.Close()
            End If
        ElseIf (Not r_ValidConnection) And (Not r_ClientInfoSent) Then
            ' Counts ticks while nothing has happened. For example, with ServerWaitTime at 30, the
            ' 31st tick makes one last check of the connection before giving up.
            r_NumTicks += 1
            If r_NumTicks > ServerWaitTime Then
                rsTimer1.Enabled = False
                If (Not r_ServerConnection Is Nothing) AndAlso (r_ServerConnection.ConnectionValid) Then
                    r_ValidConnection = True
                    r_ClientInfoSent = True
                    rsInitSetup(True)
                End If

                If Not r_ValidConnection Then
                    ' r_NoServerResponse makes sure the disconnect message and the close are
                    ' attempted only once, even if the timer fires again.
                    If Not r_NoServerResponse Then
                        MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
                        Try
                            rsServerConnection_ConnectionClosed()
                        Catch ex As Exception
                        Finally
                            ' The form closes even if the disconnect handler throws.
                            Me.Close()
                        End Try
                    End If
                    r_NoServerResponse = True
                End If
            End If
        End If

    End Sub

#End Region

    Private Sub btnLeftConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftConnect.Click

        Dim xlog As Logon

        ' A Nothing or blank left port falls back to 7570 before the logon dialog opens.
        If l_ServerPort Is Nothing Then
            l_ServerPort = ""
        End If
        If l_ServerPort.Trim = "" Then
            l_ServerPort = 7570
        End If

        xlog = New Logon(l_ServerIP, l_User, l_ServerPort, ServerWaitTime)
        xlog.Location = pnlLeftTree.PointToScreen(New Point(LeftTree.Left, LeftTree.Top + 50))
        ' The dialog is modal. Settings are copied back, and lsConnect is called, only when its
        ' Status is True. Cancelling leaves the earlier values in place.
        xlog.ShowDialog()

        If xlog.Status Then
            l_ServerIP = xlog.ServerAddress
            l_User = xlog.Username
            l_Pwd = xlog.Password
            l_ServerPort = xlog.Port
            ServerWaitTime = xlog.ServerTimeout

            lsConnect()
        End If

    End Sub

    Private Sub btnRightConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightConnect.Click

        Dim sysobjConfigFile As CRConfigFile
        Dim xlog As Logon

        ' The last promotion server, user and port are read from the config file. Any failure is
        ' ignored, the fields keep their earlier values, and Cleanup runs in every case.
        Try
            sysobjConfigFile = New CRConfigFile()

            r_ServerIP = sysobjConfigFile.ConfigSettings.LastPromoServer
            r_User = sysobjConfigFile.ConfigSettings.LastPromoUser
            r_ServerPort = sysobjConfigFile.ConfigSettings.LastPromoPort

        Catch ex As Exception
        Finally
            If sysobjConfigFile IsNot Nothing Then
                sysobjConfigFile.Cleanup()
            End If
            sysobjConfigFile = Nothing
        End Try

        If r_ServerPort Is Nothing Then
            r_ServerPort = ""
        End If

        ' The port falls back in order: the config value, then the left port, then "7570". For
        ' example, a blank config port with a left port of "8000" gives "8000".
        If r_ServerPort.Trim = "" Then
            r_ServerPort = l_ServerPort
            If r_ServerPort Is Nothing Then
                r_ServerPort = "7570"
            End If
            If r_ServerPort.Trim = "" Then
                r_ServerPort = "7570"
            End If
        End If

        xlog = New Logon(r_ServerIP, r_User, r_ServerPort, ServerWaitTime)
        ' Places the dialog in screen coordinates, 50 pixels below the top of the right tree.
        xlog.Location = pnlRightTree.PointToScreen(New Point(RightTree.Left, RightTree.Top + 50))
        xlog.ShowDialog()
        If xlog.Status Then
            r_ServerIP = xlog.ServerAddress
            r_User = xlog.Username
            r_Pwd = xlog.Password
            r_ServerPort = xlog.Port
            ServerWaitTime = xlog.ServerTimeout

            ' The new right-side settings, including ServerWaitTime, apply only when the dialog
            ' returns Status True. That new wait time also affects the left side.
            rsConnect()
        End If

    End Sub

    Private Sub btnRefreshLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshLeft.Click

        ' Refreshes the left job tree only when the left connection validates. The True argument
        ' lets ValidateConnection handle the failure itself.
        If Not ValidateConnection(l_ServerConnection, True, "Left") Then
            Exit Sub
        End If

        lsRefreshJobsDirectory()
        Application.DoEvents()

    End Sub

    Private Sub cboAppDomainsLeft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAppDomainsLeft.SelectedIndexChanged

        If Not ValidateConnection(l_ServerConnection, True, "Left") Then
            Exit Sub
        End If

        ' Changing the left domain reloads the left tree under the same connection check as the
        ' refresh button.
        lsRefreshJobsDirectory()
        Application.DoEvents()

    End Sub

    Private Sub btnRefreshRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshRight.Click

        ' Refreshes the right job tree only when the right connection validates.
        If Not ValidateConnection(r_ServerConnection, True, "Right") Then
            Exit Sub
        End If

        rsRefreshJobsDirectory()
        Application.DoEvents()

    End Sub

    Private Sub cboAppDomainsRight_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAppDomainsRight.SelectedIndexChanged

        If Not ValidateConnection(r_ServerConnection, True, "Right") Then
            Exit Sub
        End If

        ' Changing the right domain reloads the right tree under the same connection check.
        rsRefreshJobsDirectory()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Copies the selected left-tree nodes to one folder in the right tree. Needs a valid right
    ''' connection, at least one selected left node, and exactly one selected right node that is not
    ''' a job.
    ''' </summary>
    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click

        Dim JobNodes As ArrayList
        Dim DestinationNode As TreeNode = Nothing

        If Not ValidateConnection(r_ServerConnection, True, "Right") Then
            Exit Sub
        End If

        'make sure at least one object is being copied
        If LeftTree.SelectedNodes Is Nothing Then
            ' With no source selection, the handler returns without a message, while a problem
            ' with the destination gives a validation message.
            Exit Sub
        End If
        If LeftTree.SelectedNodes.Count = 0 Then
            Exit Sub
        End If
        If RightTree.SelectedNodes Is Nothing Then
            MsgBox("Select a destination folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        If RightTree.SelectedNodes(0) Is Nothing Then
            MsgBox("Select a destination folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        If RightTree.SelectedNodes.Count > 1 Then
            MsgBox("Select a single destination folder, there are currently multiple folders selected.", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If

        Try

            Me.Cursor = Cursors.WaitCursor

            JobNodes = LeftTree.SelectedNodes
            DestinationNode = CType(RightTree.SelectedNodes(0), TreeNode)

            ' Nodes whose selected image index is 2 or 3 are treated as jobs, and a job cannot be
            ' a destination.
            If (DestinationNode.SelectedImageIndex = 2) Or (DestinationNode.SelectedImageIndex = 3) Then
                MsgBox("Select a destination folder, you currently have a job selected as the destination", MsgBoxStyle.Information, "Validation")
                ' Leaving from inside the Try still runs the Finally block, so the wait cursor is
                ' always restored.
                Exit Sub
            End If

            ' Any exception from MoveJobs is shown to the user instead of being passed up.
            MoveJobs(MoveDirections.LeftToRight, JobNodes, DestinationNode)

        Catch ex As Exception

            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors the move-right handler with the trees swapped: the right-tree selection goes to one
    ''' folder in the left tree, and the left connection must be valid.
    ''' </summary>
    Private Sub btnMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveLeft.Click

        Dim JobNodes As ArrayList
        Dim DestinationNode As TreeNode = Nothing

        If Not ValidateConnection(l_ServerConnection, True, "Left") Then
            Exit Sub
        End If

        'make sure at least one object is being copied
        If RightTree.SelectedNodes Is Nothing Then
            Exit Sub
        End If
        If RightTree.SelectedNodes.Count = 0 Then
            Exit Sub
        End If
        If LeftTree.SelectedNodes Is Nothing Then
            MsgBox("Select a destination folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        If LeftTree.SelectedNodes(0) Is Nothing Then
            MsgBox("Select a destination folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        If LeftTree.SelectedNodes.Count > 1 Then
            MsgBox("Select a single destination folder, there are currently multiple folders selected.", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If

        Try

            Me.Cursor = Cursors.WaitCursor

            JobNodes = RightTree.SelectedNodes
            DestinationNode = CType(LeftTree.SelectedNodes(0), TreeNode)

            ' The same image-index test (2 or 3 means a job) rejects a job as the left-side
            ' destination.
            If (DestinationNode.SelectedImageIndex = 2) Or (DestinationNode.SelectedImageIndex = 3) Then
                MsgBox("Select a destination folder, you currently have a job selected as the destination", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If

            MoveJobs(MoveDirections.RightToLeft, JobNodes, DestinationNode)

        Catch ex As Exception

            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Opens a comparison window for one job on each server. Each job's XML path comes from its
    ''' domain folder and tree path, and its save, compile and status details are fetched from its
    ''' own server.
    ''' </summary>
    Private Sub btnViewDifferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewDifferences.Click

        Dim ix As Integer
        Dim filepath As String = ""
        Dim appdomainName As String = ""

        Dim LeftAppDomain As CRApplicationDomain
        Dim LeftJobsFolder As String
        Dim LeftJobPath As String
        Dim LeftJobName As String
        Dim LeftJobLastSaveDate As String = ""
        Dim LeftJobLastCompileDate As String = ""
        Dim LeftJobStatus As String = ""

        Dim RightAppDomain As CRApplicationDomain
        Dim RightJobsFolder As String
        Dim RightJobPath As String
        Dim RightJobName As String
        Dim RightJobLastSaveDate As String = ""
        Dim RightJobLastCompileDate As String = ""
        Dim RightJobStatus As String = ""

        Dim xLeftNode As TreeNode
        Dim xRightNode As TreeNode

        Dim LeftJob As CRJobWorld
        Dim RightJob As CRJobWorld

        Dim frmDiff As JobViewDifferences

        Try

            ' Both connections must validate before anything else is read. Each check handles its
            ' own failure message.
            If Not ValidateConnection(l_ServerConnection, True, "Left") Then
                Exit Sub
            End If

            If Not ValidateConnection(r_ServerConnection, True, "Right") Then
                Exit Sub
            End If

            If LeftTree.SelectedNodes Is Nothing Then
                Exit Sub
            End If
            If LeftTree.SelectedNodes.Count = 0 Then
                Exit Sub
            End If

            xLeftNode = CType(LeftTree.SelectedNodes(0), TreeNode)

            ' The first selected node on each side must be a job (image index 2 or 3). Only index
            ' 0 of each selection is used.
            If (xLeftNode.SelectedImageIndex <> 2) And (xLeftNode.SelectedImageIndex <> 3) Then
                MsgBox("Select an individual job on both servers, then click this button again", MsgBoxStyle.Information, "No job selected")
                Exit Sub
            End If

            LeftJobName = xLeftNode.Text

            If RightTree.SelectedNodes Is Nothing Then
                Exit Sub
            End If

            If RightTree.SelectedNodes.Count = 0 Then
                Exit Sub
            End If

            xRightNode = CType(RightTree.SelectedNodes(0), TreeNode)

            If (xRightNode.SelectedImageIndex <> 2) And (xRightNode.SelectedImageIndex <> 3) Then
                MsgBox("Select an individual job on both servers, then click this button again", MsgBoxStyle.Information, "No job selected")
                Exit Sub
            End If

            RightJobName = xRightNode.Text

            filepath = ""
            appdomainName = ""

            ' Finds the domain whose name matches the combo box selection, ignoring case. If
            ' several match, the last one wins. If no domain is selected, ToUpper throws, and the
            ' Catch below shows the message.
            For ix = 0 To l_AppDomains.GetUpperBound(0)
                If cboAppDomainsLeft.SelectedItem.ToUpper = l_AppDomains(ix).m_ApplicationDomainName.ToUpper Then
                    LeftAppDomain = l_AppDomains(ix)

                    filepath = l_AppDomains(ix).m_FilePath
                    appdomainName = l_AppDomains(ix).m_ApplicationDomainName
                    ' Adds a trailing backslash when needed. For example, a file path of "C:\Data"
                    ' and a domain of "Prod " give "C:\Data\Prod\Jobs\".
                    If filepath.Chars(filepath.Length - 1) <> "\" Then
                        filepath &= "\"
                    End If
                    LeftJobsFolder = filepath & appdomainName.Trim() & "\Jobs\"
                End If
            Next ix

            filepath = ""
            appdomainName = ""
            For ix = 0 To r_AppDomains.GetUpperBound(0)
                If cboAppDomainsRight.SelectedItem.ToUpper = r_AppDomains(ix).m_ApplicationDomainName.ToUpper Then
                    RightAppDomain = r_AppDomains(ix)

                    filepath = r_AppDomains(ix).m_FilePath
                    appdomainName = r_AppDomains(ix).m_ApplicationDomainName
                    If filepath.Chars(filepath.Length - 1) <> "\" Then
                        filepath &= "\"
                    End If
                    RightJobsFolder = filepath & appdomainName.Trim() & "\Jobs\"
                End If
            Next ix

            LeftJobPath = xLeftNode.FullPath
            ' Drops the first five characters of the tree path, then adds the jobs folder in front
            ' and ".XML" at the end. For example, "ABCDE\Sub\Job1" becomes "<jobs
            ' folder>Sub\Job1.XML".
            If LeftJobPath.Length >= 5 Then LeftJobPath = LeftJobPath.Remove(0, 5)
            LeftJobPath = LeftJobsFolder & LeftJobPath & ".XML"

            'Setup Right Path...
            RightJobPath = xRightNode.FullPath
            If RightJobPath.Length >= 5 Then RightJobPath = RightJobPath.Remove(0, 5)
            RightJobPath = RightJobsFolder & RightJobPath & ".XML"

            ' Each job is built from its computed XML path, its domain name and its domain's file
            ' path exactly as stored, without the added backslash.
            LeftJob = New CRJobWorld(LeftJobPath, LeftAppDomain.m_ApplicationDomainName, LeftAppDomain.m_FilePath)

            RightJob = New CRJobWorld(RightJobPath, RightAppDomain.m_ApplicationDomainName, RightAppDomain.m_FilePath)

            ' Determine some of the info on the left server
            GetJobDateStamps(l_ServerConnection, ServerWaitTime, LeftJob, LeftJobLastSaveDate, LeftJobLastCompileDate, LeftJobStatus)

            ' Determine some of the info on the right server
            GetJobDateStamps(r_ServerConnection, ServerWaitTime, RightJob, RightJobLastSaveDate, RightJobLastCompileDate, RightJobStatus)

            ' The date and status strings start empty and are passed to GetJobDateStamps above.
            ' The form then gets them together with host, domain and job labels.
            frmDiff = New JobViewDifferences

            ' Set our form stuff
            frmDiff.LeftServer = "Server: " & l_ServerConnection.HostName
            frmDiff.LeftAppDomain = "Domain: " & LeftAppDomain.m_ApplicationDomainName
            frmDiff.LeftJob = "Job: " & LeftJob.JobName
            frmDiff.LeftLastSave = LeftJobLastSaveDate
            frmDiff.LeftLastCompile = LeftJobLastCompileDate
            frmDiff.LeftStatus = LeftJobStatus

            frmDiff.RightServer = "Server: " & r_ServerConnection.HostName
            frmDiff.RightAppDomain = "Domain: " & RightAppDomain.m_ApplicationDomainName
            frmDiff.RightJob = "Job: " & RightJob.JobName
            frmDiff.RightLastSave = RightJobLastSaveDate
            frmDiff.RightLastCompile = RightJobLastCompileDate
            frmDiff.RightStatus = RightJobStatus

            ' The window is shown without blocking, so several comparison windows can be open at
            ' once.
            frmDiff.Show()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

#Region "Button Images"

#Region "Left Web Left"

    ''' <summary>
    ''' Each button switches to a pressed image on mouse down and back on mouse up. Invalidate
    ''' forces a repaint so the new image shows at once. Move-left uses images 0 and 1.
    ''' </summary>
    Private Sub btnMoveLeft_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveLeft.MouseDown

        btnMoveLeft.ImageIndex = 1
        btnMoveLeft.Invalidate()

    End Sub

    Private Sub btnMoveLeft_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveLeft.MouseUp

        btnMoveLeft.ImageIndex = 0
        btnMoveLeft.Invalidate()

    End Sub

#End Region

#Region "Right Web Right"

    ''' <summary>
    ''' Move-right uses images 2 (released) and 3 (pressed).
    ''' </summary>
    Private Sub btnMoveRight_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveRight.MouseDown

        btnMoveRight.ImageIndex = 3
        btnMoveRight.Invalidate()

    End Sub

    Private Sub btnMoveRight_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveRight.MouseUp

        btnMoveRight.ImageIndex = 2
        btnMoveRight.Invalidate()

    End Sub

#End Region

#Region "Connect Buttons"

    ''' <summary>
    ''' Both connect buttons share images 4 (released) and 5 (pressed).
    ''' </summary>
    Private Sub btnLeftConnect_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnLeftConnect.MouseDown

        btnLeftConnect.ImageIndex = 5
        btnLeftConnect.Invalidate()

    End Sub

    Private Sub btnLeftConnect_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnLeftConnect.MouseUp

        btnLeftConnect.ImageIndex = 4
        btnLeftConnect.Invalidate()

    End Sub

    Private Sub btnRightConnect_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRightConnect.MouseDown

        btnRightConnect.ImageIndex = 5
        btnRightConnect.Invalidate()

    End Sub

    Private Sub btnRightConnect_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRightConnect.MouseUp

        btnRightConnect.ImageIndex = 4
        btnRightConnect.Invalidate()

    End Sub

#End Region

#Region "Refresh Buttons"

    ''' <summary>
    ''' Both refresh buttons share images 6 (released) and 7 (pressed).
    ''' </summary>
    Private Sub btnRefreshLeft_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefreshLeft.MouseDown

        btnRefreshLeft.ImageIndex = 7
        btnRefreshLeft.Invalidate()

    End Sub

    Private Sub btnRefreshLeft_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefreshLeft.MouseUp

        btnRefreshLeft.ImageIndex = 6
        btnRefreshLeft.Invalidate()

    End Sub

    Private Sub btnRefreshRight_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefreshRight.MouseDown

        btnRefreshRight.ImageIndex = 7
        btnRefreshRight.Invalidate()

    End Sub

    Private Sub btnRefreshRight_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefreshRight.MouseUp

        btnRefreshRight.ImageIndex = 6
        btnRefreshRight.Invalidate()

    End Sub

#End Region

#Region "Other Buttons"

    ''' <summary>
    ''' The view-differences button uses images 8 (released) and 9 (pressed).
    ''' </summary>
    Private Sub btnViewDifferences_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnViewDifferences.MouseDown

        btnViewDifferences.ImageIndex = 9
        btnViewDifferences.Invalidate()

    End Sub

    Private Sub btnViewDifferences_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnViewDifferences.MouseUp

        btnViewDifferences.ImageIndex = 8
        btnViewDifferences.Invalidate()

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Shuts down both server connections when the form closes. Each one is handled only if it
    ''' still validates, and errors during teardown are ignored.
    ''' </summary>
    Private Sub JobPromo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim gf As New CRGlobalFunctions

        If gf.ValidateConnection(r_ServerConnection, False) Then
            Try
                ' The handlers are removed before Disconnect, so events raised during the shutdown
                ' no longer reach this form. The field is cleared whatever happens.
                RemoveHandler r_ServerConnection.DataReceived, AddressOf rsServerConnection_DataReceived
                RemoveHandler r_ServerConnection.ConnectionClosed, AddressOf rsServerConnection_ConnectionClosed
                r_ServerConnection.Disconnect()
            Catch ex As Exception
            Finally
                r_ServerConnection = Nothing
            End Try
        End If

        If gf.ValidateConnection(l_ServerConnection, False) Then
            Try
                RemoveHandler l_ServerConnection.DataReceived, AddressOf lsServerConnection_DataReceived
                RemoveHandler l_ServerConnection.ConnectionClosed, AddressOf lsServerConnection_ConnectionClosed
                l_ServerConnection.Disconnect()
            Catch ex As Exception
            Finally
                l_ServerConnection = Nothing
            End Try
        End If

    End Sub

#Region " Drag Drop "

    Private Sub LeftTree_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles LeftTree.ItemDrag

        ' The drag carries every selected node of the left tree, not only the dragged item, and is
        ' tagged as coming from the left tree.
        Dim dragObject As JobPromoDragObject = _
                New JobPromoDragObject(LeftTree.SelectedNodes, JobPromoDragObject.Trees.Left)

        ' Note: The DoDragDrop method will not return until the drop has been completed.
        Me.DoDragDrop(dragObject, DragDropEffects.Move)

    End Sub

    Private Sub RightTree_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RightTree.DragEnter

        ' A move is allowed only when the data comes from the left tree. A drag inside the right
        ' tree keeps the default effect, so no drop is accepted.
        If e.Data.GetDataPresent("XDoc.AldaZo.JobPromoDragObject", False) AndAlso _
           CType(e.Data.GetData("XDoc.AldaZo.JobPromoDragObject", False), JobPromoDragObject).SourceTree = JobPromoDragObject.Trees.Left Then
            e.Effect = DragDropEffects.Move
        End If

    End Sub

    ''' <summary>
    ''' Moves the dragged left-tree nodes to the folder dropped on, reloads the right tree, then
    ''' reopens the path that was targeted.
    ''' </summary>
    Private Sub RightTree_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RightTree.DragDrop

        Try

            Me.Cursor = Cursors.WaitCursor

            If e.Data.GetDataPresent("XDoc.AldaZo.JobPromoDragObject", False) Then

                ' Get the selected nodes from the dragged object
                Dim destinationNodes As ArrayList = CType(e.Data.GetData("XDoc.AldaZo.JobPromoDragObject"), JobPromoDragObject).Nodes

                ' Get the node that was dropped on
                Dim dropPoint As Point = RightTree.PointToClient(New Point(e.X, e.Y))
                ' The drop position arrives in screen coordinates and is converted to tree
                ' coordinates before the node lookup.
                Dim destinationNode As TreeNode = RightTree.GetNodeAt(dropPoint)

                ' A drop on empty space falls back to the first root node. The destination stays
                ' Nothing only when the tree is empty.
                If (destinationNode Is Nothing) AndAlso (RightTree.Nodes.Count > 0) Then
                    destinationNode = RightTree.Nodes(0)
                End If

                Dim selectedPath As String = ""
                ' The path is captured before the refresh, so the same location can be found in
                ' the rebuilt tree.
                If destinationNode IsNot Nothing Then selectedPath = destinationNode.FullPath

                ' Unlike the move buttons, this path does not check whether the destination is a
                ' job node or whether the right connection is valid.
                MoveJobs(MoveDirections.LeftToRight, destinationNodes, destinationNode)

                rsRefreshJobsDirectory()

                'get our destination tree at the same location
                If RightTree.Nodes IsNot Nothing AndAlso RightTree.Nodes.Count > 0 Then
                    ExpandFullTreePath(RightTree.Nodes(0), selectedPath)
                End If

            End If

        Catch ex As Exception

            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub RightTree_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles RightTree.ItemDrag

        ' Drags from the right tree carry all selected right nodes, tagged as coming from the
        ' right tree.
        Dim dragObject As JobPromoDragObject = _
                New JobPromoDragObject(RightTree.SelectedNodes, JobPromoDragObject.Trees.Right)

        ' Note: The DoDragDrop method will not return until the drop has been completed.
        Me.DoDragDrop(dragObject, DragDropEffects.Move)

    End Sub

    Private Sub LeftTree_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LeftTree.DragEnter

        ' The left tree accepts a move only when the data comes from the right tree.
        If e.Data.GetDataPresent("XDoc.AldaZo.JobPromoDragObject", False) AndAlso _
           CType(e.Data.GetData("XDoc.AldaZo.JobPromoDragObject", False), JobPromoDragObject).SourceTree = JobPromoDragObject.Trees.Right Then
            e.Effect = DragDropEffects.Move
        End If

    End Sub

#End Region

End Class
End Namespace
