Imports XDoc.AldaZo
Imports XDoc.AldaZo.JobPromo
Imports System.Xml.Serialization
Imports BradaVex.CR
Imports PelreTo.PririRia
Imports PelreTo.PririRia.SmartConnection
Imports PelreTo
Imports LanraTor.LanraTor
Imports DralaVio.LanraTor
Imports CRFs.CRFs
Imports ERPConnect

Namespace AldaZo
Partial Public Class JobPromo
    Inherits Form

    '---------- MAKE CHANGES TO FORM BELOW HERE -----------------------------------------------------------

#Region " [ Form Load ] "
    Private Sub JobPromo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim ScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim ScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height

        Me.Width = ScreenWidth * 0.8
        Me.Height = ScreenHeight * 0.8
        Me.Left = (ScreenWidth - Me.Width) / 2
        Me.Top = (ScreenHeight - Me.Height) / 4

        pnlLeftTree.Width = ((Me.Width / 2) - pnlMiddle.Width)
        Progress.Value = 0

        lsConnect()
    End Sub
#End Region
    '---------- MAKE CHANGES TO FORM ABOVE HERE -----------------------------------------------------------

#Region " [ Help Button ] "
    Private Shared helpOwnerFrm As Form
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable

            Help.ShowHelp(helpOwnerFrm, ThePath & "VISHelp.chm", HelpNavigator.Topic, "Promotion_Manager.htm")
        Catch ex As Exception
            'If an error occurs, do not display the error.  This error is not crucial.
        End Try
    End Sub
#End Region

#Region " [ Close Button ] "
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region " [ Exceptions ] "
    Private Function ProcessException(ByVal Ex As System.Exception, ByVal udf As String) As String
        Dim sEx As String = ""
        Dim sCrLf As String = vbNewLine

        If Not Ex Is Nothing Then
            sEx = Ex.Message

            If Not Ex.InnerException Is Nothing Then
                sEx = sEx & sCrLf & " [" & Ex.InnerException.Message & "]"
            End If

            If Not udf Is Nothing Then
                sEx = sEx & sCrLf & udf
            End If

            If Not Ex.StackTrace Is Nothing Then
                sEx = sEx & sCrLf & sCrLf & Ex.StackTrace
            End If

        End If

        If sEx Is Nothing Then
            sEx = "System error in Process Exception. Exception value is NULL"
        End If

        Return sEx
    End Function
#End Region

#Region " [ Initial Setup for Left Side ] "
    Private Sub lsInitSetup(ByVal GetAppDomainsFlag As Boolean)
        If l_SignOnState = SignonStates.Invalid Then
            cboAppDomainsLeft.Items.Clear()
            LeftTree.Nodes.Clear()
            Application.DoEvents()
            Exit Sub
        End If

        'Hook events
        RemoveHandler l_ServerConnection.DataReceived, AddressOf lsServerConnection_DataReceived
        l_SendAndWait = New PelreTo.PririRia.CRSendAndWait(l_ServerConnection, ServerWaitTime)
        AddHandler l_SendAndWait.ServerResponse, AddressOf lsServerConnection_DataReceived
        AddHandler l_SendAndWait.ServerTimeout, AddressOf lsServerConnection_TimedOut

        lblStatus.Text = l_ServerIP & " connected... (left side)"

        '### Load Application Domains List ###
        cboAppDomainsLeft.Items.Clear()
        cboAppDomainsLeft.Items.Add("SharedDomain")
        cboAppDomainsLeft.SelectedIndex = 0

        If Not l_AppDomains Is Nothing Then
            If l_AppDomains.GetUpperBound(0) >= 0 Then
                For X As Integer = 0 To l_AppDomains.GetUpperBound(0)
                    Dim appdomain As LanraTor.LanraTor.CRApplicationDomain = l_AppDomains(X)
                    If Not appdomain Is Nothing Then
                        If appdomain.m_ApplicationDomainName <> "SharedDomain" Then
                            cboAppDomainsLeft.Items.Add(appdomain.m_ApplicationDomainName)
                        End If
                    End If
                Next
            End If
        End If

        lblServerLeft.Text = l_ServerIP
        lsRefreshJobsDirectory()
        Application.DoEvents()
    End Sub

    Public Sub lsRefreshJobsDirectory()
        Dim JobsDirectory As String
        Dim AppDomainName As String
        Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain = Nothing

        Dim sCmd As PelreTo.PririRia.CRProcessCommand
        Dim sMsg As PelreTo.PririRia.CRSimpleMessage
        Dim sendWaitForm As PririRia.CRSendAndWaitForm
        Dim treeHelper As New LanraTor.LanraTor.TreeHelpers

        Dim ErrorMsg As String = ""
        Dim CrLf As String = vbNewLine

        Dim LineNo As Integer = 0
        Try
            LeftTree.BeginUpdate()

            LineNo = 1
            If Not l_AppDomains Is Nothing Then
                For X As Integer = 0 To l_AppDomains.GetUpperBound(0)
                    If l_AppDomains(X).m_ApplicationDomainName.ToUpper = CStr(cboAppDomainsLeft.Items(cboAppDomainsLeft.SelectedIndex)).ToUpper Then
                        AppDomain = l_AppDomains(X)
                        Exit For
                    End If
                Next

                JobsDirectory = AppDomain.m_FilePath
                AppDomainName = AppDomain.m_ApplicationDomainName

                If JobsDirectory.Chars(JobsDirectory.Length - 1) <> "\" Then
                    JobsDirectory = JobsDirectory & "\"
                End If
                JobsDirectory = JobsDirectory & AppDomainName.Trim() & "\" & "Jobs" & "\"

                LineNo = 2
                If Not l_ServerConnection Is Nothing Then
                    sendWaitForm = New PelreTo.PririRia.CRSendAndWaitForm(l_ServerConnection, ServerWaitTime)

                    sCmd = New PelreTo.PririRia.CRProcessCommand("FILEIO_GETJOBSTREENODES", PelreTo.PririRia.CRProcessCommand.CRCommandState.PostNoResponseExpected)

                    LineNo = 3
                    sMsg = New PelreTo.PririRia.CRSimpleMessage(JobsDirectory)
                    sMsg.UDF1 = "True"
                    sMsg.UDF2 = AppDomainName
                    sCmd.ObjectToProcess = sMsg

                    LineNo = 4
                    sendWaitForm.SendObject = sCmd
                    sendWaitForm.SendOnShowDialog = True
                    sendWaitForm.ExpectedReturnCommand = "PROCESSTREENODES"
                    sendWaitForm.ShowDialog()

                    LineNo = 5
                    If sendWaitForm.TimedOutFlag = False Then
                        LineNo = 6
                        If Not sendWaitForm.ReturnObject Is Nothing Then
                            LineNo = 7
                            If TypeOf sendWaitForm.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                                LineNo = 8
                                Dim tn As TreeNode = DirectCast(DirectCast(sendWaitForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, TreeNode)

                                treeHelper.BuildTreeNodeImageIndexes(tn)

                                LeftTree.Nodes.Clear()

                                LineNo = 9
                                If Not tn Is Nothing Then
                                    LineNo = 10
                                    LeftTree.Nodes.Add(tn) 'Populate the tree
                                    tn.Expand()
                                    LeftTree.SelectedNode = tn 'Make this the selected node
                                End If
                            End If
                        End If
                    End If
                Else
                    MsgBox("Server connection is null", MsgBoxStyle.Information, "Error")
                End If

            Else
                MsgBox("App Domain is null, unable to get job information.", MsgBoxStyle.Information, "Error")
            End If


        Catch ex As System.Exception
            ErrorMsg = ProcessException(ex, "lsRefreshJobsDirectory")
            MsgBox(ErrorMsg & CrLf & CrLf & "Line: " & LineNo.ToString(), MsgBoxStyle.Information, "Error")
        Finally
            LineNo = 11
            LeftTree.EndUpdate()

            If Not sendWaitForm Is Nothing Then
                sendWaitForm.Reset(l_ServerConnection, ServerWaitTime)
                sendWaitForm.UnHookEvents()
                sendWaitForm.Dispose()
                sendWaitForm = Nothing
            End If

        End Try

    End Sub

    Private Sub lsConnect()
        Dim CurrConnection As New PelreTo.PririRia.CRCurrentConnection
        Dim ConnIdx As Integer
        Dim ActiveIP As Net.IPAddress
        Dim ActiveIPIdx As Integer

        Dim ErrorMsg As String = ""
        Dim CrLf As String = vbNewLine

        Dim GlobalFxns As New PelreTo.PririRia.CRGlobalFunctions
        Dim oStr() As String

        lblServerLeft.Text = ""
        cboAppDomainsLeft.Items.Clear()

        l_ValidConnection = False
        l_ClientInfoSent = False
        l_NumTicks = 0

        l_ClientDNSName = UCase(System.Net.Dns.GetHostName)
        ConnIdx = 0

        ActiveIPIdx = 0
        For ConnIdx = 0 To System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList.GetUpperBound(0)
            ActiveIP = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(ConnIdx)
            If Not ActiveIP Is Nothing Then
                oStr = ActiveIP.ToString.Split(Chr(46))
                If Not oStr Is Nothing Then
                    If oStr.GetUpperBound(0) = 3 Then
                        ActiveIPIdx = ConnIdx
                        Exit For
                    End If
                End If
            End If
        Next
        Try
            l_ClientIPAddress = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(ActiveIPIdx).ToString
        Catch ex As Exception
            'pick the first occurring IP address
            If System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList.GetUpperBound(0) >= 0 Then
                l_ClientIPAddress = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(0).ToString
            End If
        End Try


        If GlobalFxns.ValidateConnection(l_ServerConnection, False) Then
            RemoveHandler l_ServerConnection.DataReceived, AddressOf lsServerConnection_DataReceived
            RemoveHandler l_ServerConnection.ConnectionClosed, AddressOf lsServerConnection_ConnectionClosed
            l_ServerConnection.Disconnect()
            l_ServerConnection = Nothing
        End If
        Try

            l_ServerConnection = New PelreTo.PririRia.SmartConnection()
            l_ServerConnection.Synchronize(Nothing)
            AddHandler l_ServerConnection.DataReceived, AddressOf lsServerConnection_DataReceived
            AddHandler l_ServerConnection.ConnectionClosed, AddressOf lsServerConnection_ConnectionClosed
            l_ServerConnection.ConnectTo(l_ServerIP, l_ServerPort)

            If Not l_ServerConnection Is Nothing Then
                If l_ServerConnection.ConnectionValid = False Then
                    l_ServerConnection = Nothing
                    MsgBox("Unable to connect to server", MsgBoxStyle.OkOnly, "Error")
                End If
            Else
                MsgBox("Unable to connect to server", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            If GlobalFxns.ValidateConnection(l_ServerConnection, False) Then
                l_NoServerResponse = False
                lsTimer1.Enabled = True
            Else
                l_NoServerResponse = True
                lsTimer1.Enabled = False
            End If

        Catch ex As System.Exception
            ErrorMsg = ProcessException(ex, "lsConnect")
            MsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
        End Try
    End Sub
#End Region

#Region " [ Event Handlers for Left Side ] "
    Private Sub lsServerConnection_DataReceived(ByVal data As Object)

        If TypeOf data Is PelreTo.PririRia.CRProcessCommand Then
            Dim cmd As PelreTo.PririRia.CRProcessCommand = DirectCast(data, PelreTo.PririRia.CRProcessCommand)
            Dim sCmd As String = cmd.Command

            Select Case sCmd
                Case "SENDCLIENTINFO"
                    lsSendClientInfoToServer(cmd.ObjectToProcess) 'Tell the server what IP we are using
                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)
            End Select

        End If

    End Sub

    Public Sub lsSendClientInfoToServer(ByVal obj As Object)
        Dim ClientInfo As New PelreTo.PririRia.SoltaRixInfo
        Dim sCmd As New PelreTo.PririRia.CRProcessCommand("PROCESSCLIENTINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.PostNoResponseExpected)

        If TypeOf obj Is LanraTor.LanraTor.CRConnObject Then l_AppDomains = DirectCast(obj, LanraTor.LanraTor.CRConnObject).AppDomains

        ClientInfo.DNSName = l_ClientDNSName
        ClientInfo.IPAddress = l_ClientIPAddress

        sCmd.ObjectToProcess = ClientInfo

        Dim GlobalFxns As New PelreTo.PririRia.CRGlobalFunctions

        If GlobalFxns.ValidateConnection(l_ServerConnection, True) Then
            l_ServerConnection.Send(sCmd)
            l_ClientInfoSent = True
        End If
        GlobalFxns = Nothing

        lsProcessUserRoles(obj)
    End Sub

    Private Sub lsServerConnection_TimedOut()
        MsgBox("Timed out waiting for Server", MsgBoxStyle.OkOnly, Nothing)
        If l_SendAndWait Is Nothing = False Then
            l_SendAndWait.Reset(l_ServerConnection, ServerWaitTime)
        End If
    End Sub

    Private Sub lsServerConnection_ConnectionClosed()
        If l_ServerConnection Is Nothing Then
            MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
            Exit Sub
        End If

        Dim GlobalFxns As New PelreTo.PririRia.CRGlobalFunctions
        If GlobalFxns.ValidateConnection(l_ServerConnection, False) Then
            Try
                l_ServerConnection.Disconnect()
                RemoveHandler l_ServerConnection.DataReceived, AddressOf lsServerConnection_DataReceived
                RemoveHandler l_ServerConnection.ConnectionClosed, AddressOf lsServerConnection_ConnectionClosed
            Catch ex As Exception
            Finally
                l_ServerConnection = Nothing
            End Try
        Else
            MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
            Me.Close()
        End If
        GlobalFxns = Nothing
    End Sub

    Private Sub lsProcessUserRoles(ByVal obj As Object)
        Dim GlobalFxns As New PelreTo.PririRia.CRGlobalFunctions

        Dim ErrorMsg As String = ""
        Dim CrLf As String = vbNewLine

        Dim UserRoles As DralaVio.LanraTor.CRUsersAndRoleData
        Dim bResult As Boolean

        Try
            If TypeOf obj Is LanraTor.LanraTor.CRConnObject Then
                'pick up the roles & user reference
                UserRoles = DirectCast(obj, LanraTor.LanraTor.CRConnObject).UserRoles

                l_SignOnState = SignonStates.OK ' start with good state

                bResult = UserRoles.Users.ValidateUser(l_User, l_Pwd, DralaVio.LanraTor.DranoZoFunctions.eValidateMe)

                If bResult = False Then
                    l_SignOnState = SignonStates.Invalid
                    'Unable to signon to Domain 
                    MsgBox("Invalid username / password", MsgBoxStyle.Exclamation, "Error")

                    If GlobalFxns.ValidateConnection(l_ServerConnection, False) Then
                        l_ServerConnection.Disconnect()
                        l_ServerConnection = Nothing
                    End If
                    Exit Sub
                End If

            Else
                UserRoles = Nothing
            End If
        Catch ex As Exception
            l_SignOnState = SignonStates.Invalid
            ErrorMsg = ProcessException(ex, "lsProcessUserRoles")
            MsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub lsTimer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsTimer1.Tick
        If l_SignOnState = SignonStates.Invalid Then
            lsTimer1.Enabled = False
            l_ValidConnection = False
            cboAppDomainsLeft.Items.Clear()
            LeftTree.Nodes.Clear()
            Application.DoEvents()
            Exit Sub
        End If


        If Not l_ServerConnection Is Nothing AndAlso l_ServerConnection.ConnectionValid Then
            If l_AppDomains Is Nothing = False Then
                lsTimer1.Enabled = False
                l_ValidConnection = True
                l_ClientInfoSent = True
                lsInitSetup(False)
            Else
                lsTimer1.Enabled = False
                l_ValidConnection = True
                l_ClientInfoSent = True
                lsInitSetup(True)
            End If
        ElseIf l_ValidConnection = False And l_ClientInfoSent = True Then
            lsTimer1.Enabled = False
            l_ValidConnection = True
            If l_ServerConnection Is Nothing = False Then
                lsInitSetup(True)
            Else
                lsTimer1.Enabled = False
                l_ValidConnection = False
                l_ClientInfoSent = False
                MsgBox("No response from the Server", MsgBoxStyle.Exclamation, "Error")
                Me.Close()
            End If
        ElseIf l_ValidConnection = False And l_ClientInfoSent = False Then
            'If we haven't sent the client info after x sec then exit
            l_NumTicks += 1
            If l_NumTicks > ServerWaitTime Then
                lsTimer1.Enabled = False
                If Not l_ServerConnection Is Nothing AndAlso l_ServerConnection.ConnectionValid Then
                    l_ValidConnection = True
                    l_ClientInfoSent = True
                    lsInitSetup(True)
                End If

                If l_ValidConnection = False Then
                    If l_NoServerResponse = False Then
                        MsgBox("Server has disconnected", MsgBoxStyle.Exclamation, "Information")
                        Try
                            lsServerConnection_ConnectionClosed()
                        Catch ex As System.Exception
                            'do nothing
                        Finally
                            Me.Close()
                        End Try
                    End If
                    l_NoServerResponse = True
                End If
            End If
        End If

    End Sub
#End Region

#Region " [ Initial Setup for Right Side ] "
    Private Sub rsInitSetup(ByVal GetAppDomainsFlag As Boolean)
        If r_SignOnState = SignonStates.Invalid Then
            cboAppDomainsRight.Items.Clear()
            RightTree.Nodes.Clear()
            Application.DoEvents()
            Exit Sub
        End If

        'Hook events
        RemoveHandler r_ServerConnection.DataReceived, AddressOf rsServerConnection_DataReceived
        r_SendAndWait = New PelreTo.PririRia.CRSendAndWait(r_ServerConnection, ServerWaitTime)
        AddHandler r_SendAndWait.ServerResponse, AddressOf rsServerConnection_DataReceived
        AddHandler r_SendAndWait.ServerTimeout, AddressOf rsServerConnection_TimedOut

        lblStatus.Text = r_ServerIP & " connected... (right side)"

        '### Load Application Domains List ###
        cboAppDomainsRight.Items.Clear()
        cboAppDomainsRight.Items.Add("SharedDomain")
        cboAppDomainsRight.SelectedIndex = 0

        If Not r_AppDomains Is Nothing Then
            If r_AppDomains.GetUpperBound(0) >= 0 Then
                For X As Integer = 0 To r_AppDomains.GetUpperBound(0)
                    Dim appdomain As LanraTor.LanraTor.CRApplicationDomain = r_AppDomains(X)
                    If Not appdomain Is Nothing Then
                        If appdomain.m_ApplicationDomainName <> "SharedDomain" Then
                            cboAppDomainsRight.Items.Add(appdomain.m_ApplicationDomainName)
                        End If
                    End If
                Next
            End If
        End If

        lblServerRight.Text = r_ServerIP
        rsRefreshJobsDirectory()
        Application.DoEvents()
    End Sub

    Public Sub rsRefreshJobsDirectory()
        Dim JobsDirectory As String
        Dim AppDomainName As String
        Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain = Nothing

        Dim sCmd As PelreTo.PririRia.CRProcessCommand
        Dim sMsg As PelreTo.PririRia.CRSimpleMessage
        Dim sendWaitForm As PririRia.CRSendAndWaitForm
        Dim treeHelper As New LanraTor.LanraTor.TreeHelpers

        Dim ErrorMsg As String = ""

        Try
            RightTree.BeginUpdate()

            If r_AppDomains Is Nothing Then Exit Try

            For X As Integer = 0 To r_AppDomains.GetUpperBound(0)
                If r_AppDomains(X).m_ApplicationDomainName.ToUpper = CStr(cboAppDomainsRight.Items(cboAppDomainsRight.SelectedIndex)).ToUpper Then
                    AppDomain = r_AppDomains(X)
                    Exit For
                End If
            Next

            JobsDirectory = AppDomain.m_FilePath
            AppDomainName = AppDomain.m_ApplicationDomainName

            If JobsDirectory.Chars(JobsDirectory.Length - 1) <> "\" Then
                JobsDirectory = JobsDirectory & "\"
            End If

            JobsDirectory = JobsDirectory & AppDomainName.Trim() & "\" & "Jobs" & "\"

            sendWaitForm = New PelreTo.PririRia.CRSendAndWaitForm(r_ServerConnection, ServerWaitTime)

            sCmd = New PelreTo.PririRia.CRProcessCommand("FILEIO_GETJOBSTREENODES", PelreTo.PririRia.CRProcessCommand.CRCommandState.PostNoResponseExpected)

            sMsg = New PelreTo.PririRia.CRSimpleMessage(JobsDirectory)
            sMsg.UDF1 = "True"
            sMsg.UDF2 = AppDomainName
            sCmd.ObjectToProcess = sMsg

            sendWaitForm.SendObject = sCmd
            sendWaitForm.SendOnShowDialog = True
            sendWaitForm.ExpectedReturnCommand = "PROCESSTREENODES"
            sendWaitForm.ShowDialog()

            If sendWaitForm.TimedOutFlag = False Then
                If Not sendWaitForm.ReturnObject Is Nothing Then
                    If TypeOf sendWaitForm.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        Dim tn As TreeNode = DirectCast(DirectCast(sendWaitForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, TreeNode)

                        treeHelper.BuildTreeNodeImageIndexes(tn)

                        RightTree.Nodes.Clear()

                        If Not tn Is Nothing Then
                            RightTree.Nodes.Add(tn)
                            tn.Expand()
                            RightTree.SelectedNode = tn
                        End If
                    End If
                End If
            End If

        Catch ex As System.Exception
            ErrorMsg = ProcessException(ex, "rsRefreshJobsDirectory")
            MsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
            RightTree.EndUpdate()

            If Not sendWaitForm Is Nothing Then
                sendWaitForm.Reset(r_ServerConnection, ServerWaitTime)
                sendWaitForm.UnHookEvents()
                sendWaitForm.Dispose()
                sendWaitForm = Nothing
            End If
        End Try

    End Sub

    Private Sub rsConnect()
        Dim CurrConnection As New PelreTo.PririRia.CRCurrentConnection
        Dim ConnIdx As Integer
        Dim ActiveIP As Net.IPAddress
        Dim ActiveIPIdx As Integer

        Dim ErrorMsg As String = ""
        Dim CrLf As String = vbNewLine

        Dim GlobalFxns As New PelreTo.PririRia.CRGlobalFunctions
        Dim oStr() As String

        lblServerRight.Text = ""
        cboAppDomainsRight.Items.Clear()

        r_ValidConnection = False
        r_ClientInfoSent = False
        r_NumTicks = 0

        r_ClientDNSName = UCase(System.Net.Dns.GetHostName)
        ConnIdx = 0

        ActiveIPIdx = 0
        For ConnIdx = 0 To System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList.GetUpperBound(0)
            ActiveIP = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(ConnIdx)
            If Not ActiveIP Is Nothing Then
                oStr = ActiveIP.ToString.Split(Chr(46))
                If Not oStr Is Nothing Then
                    If oStr.GetUpperBound(0) = 3 Then
                        ActiveIPIdx = ConnIdx
                        Exit For
                    End If
                End If
            End If
        Next
        Try
            r_ClientIPAddress = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(ActiveIPIdx).ToString
        Catch ex As Exception
            'pick the first occurring IP address
            If System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList.GetUpperBound(0) >= 0 Then
                r_ClientIPAddress = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(0).ToString
            End If
        End Try

        If GlobalFxns.ValidateConnection(r_ServerConnection, False) Then
            RemoveHandler r_ServerConnection.DataReceived, AddressOf rsServerConnection_DataReceived
            RemoveHandler r_ServerConnection.ConnectionClosed, AddressOf rsServerConnection_ConnectionClosed
            r_ServerConnection.Disconnect()
            r_ServerConnection = Nothing
        End If
        Try

            Dim oCR As BradaVex.CR.CRConfigFile

            Try
                oCR = New CRConfigFile
                oCR.ConfigSettings.LastPromoServer = r_ServerIP
                oCR.ConfigSettings.LastPromoUser = r_User
                oCR.ConfigSettings.LastPromoPort = r_ServerPort
                oCR.WriteConfigFile()
            Catch ex As Exception
                'do nothing
            Finally
                If Not oCR Is Nothing Then oCR.Cleanup()
                oCR = Nothing
            End Try

            r_ServerConnection = New PelreTo.PririRia.SmartConnection()
            r_ServerConnection.Synchronize(Nothing)
            AddHandler r_ServerConnection.DataReceived, AddressOf rsServerConnection_DataReceived
            AddHandler r_ServerConnection.ConnectionClosed, AddressOf rsServerConnection_ConnectionClosed
            r_ServerConnection.ConnectTo(r_ServerIP, r_ServerPort)

            If Not r_ServerConnection Is Nothing Then
                If r_ServerConnection.ConnectionValid = False Then
                    r_ServerConnection = Nothing
                    MsgBox("Unable to connect to server", MsgBoxStyle.OkOnly, "Error")
                End If
            Else
                MsgBox("Unable to connect to server", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            If GlobalFxns.ValidateConnection(r_ServerConnection, False) Then
                r_NoServerResponse = False
                rsTimer1.Enabled = True
            Else
                r_NoServerResponse = True
                rsTimer1.Enabled = False
            End If

        Catch ex As System.Exception
            ErrorMsg = ProcessException(ex, "rsConnect")
            MsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
        End Try
    End Sub


#End Region

End Class
End Namespace
