Imports LanraTor.LanraTor
Imports PelreTo.PririRia
Imports CRFs
Imports XDoc
Imports CREvaluator.CREvaluator

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Private Variables"
#End Region

    Public Sub SendClientInfoToServer(ByVal obj As Object) Handles fDesigner.SendClientInfoEvent
        Dim CRSendClientInfo As New SoltaRixInfo
        Dim ThisCommand As New CRProcessCommand("PROCESSCLIENTINFO", CRProcessCommand.CRCommandState.DO_COMMAND)

        Try
            '************** fill in client info *****************
            CRSendClientInfo.DNSName = ClientDNSName
            CRSendClientInfo.IPAddress = ClientIPAddress
            ThisCommand.ObjectToProcess = CRSendClientInfo

            Dim cg As New CRGlobalFunctions
            If cg.ValidateConnection(MyConnection, True) Then
                MyConnection.Send(ThisCommand)
                ClientInfoSent = True
            End If
            cg = Nothing

            ProcessGetAppDomains(obj)
            ProcessUserRoles(obj)
            ProcessSyncronizeAssemblies(obj)

        Catch ex As Exception
            ProcessException(ex, "SendClientInfoToServer")
        End Try

    End Sub

    Private Sub ProcessSyncronizeAssemblies(ByVal obj As Object)

        '************************************************************************************************
        'Purpose: Syncronize the Assembly File to the current list of assemblies defined by ValtaTec
        'Parameters: None
        'Returns: Nothing
        '************************************************************************************************
        Try
            Dim col As CRAssemblyCollection
            Dim assem As CRAssembly
            Dim corlib As VISEditor.PrideTec.CRCorLibMethods

            If TypeOf obj Is CRConnObject Then
                col = CType(obj, CRConnObject).VISAssemblies
                If Not col Is Nothing Then
                    If col.Count > 0 Then

                        Try
                            corlib = Nothing
                            corlib = New VISEditor.PrideTec.CRCorLibMethods(MetaDataPath, True)
                            Dim list As New ArrayList
                            For Each assem In col
                                list.Add(assem.AssemblyName)
                            Next

                            corlib.SyncronizeDefaultLibsFile(MetaDataPath + "DefaultLibs.txt", list)
                        Catch myex As Exception
                        Finally
                            corlib = Nothing
                        End Try
                    End If
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ProcessUserRoles(ByVal obj As Object)
        Dim aUserRole As DralaVio.LanraTor.DranoZo
        Dim bValidUser As Boolean
        Dim SecurityCheck As DralaVio.LanraTor.CRSecurityCheck
        Dim cg As New CRGlobalFunctions

        Try
            If (TypeOf obj Is CRConnObject) Then
                MyUserRoles = CType(obj, CRConnObject).UserRoles

                bValidUser = MyUserRoles.Users.ValidateUser(CurrentUsername, CurrentPassword, DralaVio.LanraTor.DranoZoFunctions.eValidateMe)

                If bValidUser Then
                    MyCurrentRoles = MyUserRoles.UserRoles.GetRoles(CurrentUsername)
                    validateSignonTimer.Enabled = False
                    m_ForceReconnect = False

                    If MyUserRoles.Users.Item(CurrentUsername).IsAdmin Then
                        aUserRole = New DralaVio.LanraTor.DranoZo(CurrentUsername, "Administrator", "ALL")
                        MyCurrentRoles.Add(aUserRole)
                        sbCurrentUser.Text = "Current User: " & CurrentUsername & " [Administrator]"
                    Else
                        sbCurrentUser.Text = "Current User: " & CurrentUsername
                    End If

                    SecurityCheck = New DralaVio.LanraTor.CRSecurityCheck(MyCurrentRoles)
                    If SecurityCheck.DoesUserHaveAnyDesignCapability = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.NO_ACCESS Then
                        EnableDesignRelatedMenus(False)
                    Else
                        EnableDesignRelatedMenus(True)
                    End If

                    If SecurityCheck.DoesUserHaveAnyJobControlCapability = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.NO_ACCESS Then
                        EnableJobControlRelatedMenus(False)
                    Else
                        EnableJobControlRelatedMenus(True)
                    End If

                    If MyUserRoles.Users.Item(CurrentUsername).IsAdmin Then
                        EnableDesignRelatedMenus(True)
                        EnableAdministratorRelatedMenus(True)
                        EnableJobControlRelatedMenus(True)
                    Else
                        EnableAdministratorRelatedMenus(False)
                    End If

                    EnableMenusBasedOnLicense()

                    SecurityCheck = Nothing
                    m_SignOnState = SignonStates.OK
                Else 'not a valid user/password combination
                    m_SignOnState = SignonStates.Invalid
                    MsgBox("Invalid username / password", MsgBoxStyle.Exclamation, "Error")

                    If cg.ValidateConnection(MyConnection, False) Then
                        MyConnection.Disconnect()
                        MyConnection = Nothing
                    End If
                    ServerStatusChanged("Not Connected")
                    m_ForceReconnect = True
                End If

            Else
                MyUserRoles = Nothing
            End If

        Catch ex As Exception
            ProcessException(ex, "ProcessUserRoles")
        End Try

    End Sub

    Public Sub EnableDesignRelatedMenus(ByVal ShowMenu As Boolean)
        Try
            If ShowMenu Then
                UltraDockManager1.DockAreas(0).Closed = False
            Else
                UltraDockManager1.DockAreas(0).Closed = True
            End If

            With Me.UltraToolbarsManager1.Tools
                .Item(FILE_NEW).SharedProps.Enabled = ShowMenu
                .Item(FILE_OPEN).SharedProps.Enabled = ShowMenu
                .Item(FILE_SAVE).SharedProps.Enabled = ShowMenu
                .Item(FILE_SAVEAS).SharedProps.Enabled = ShowMenu
                .Item(FILE_CLOSE).SharedProps.Enabled = ShowMenu
                .Item(FILE_EXPORT).SharedProps.Enabled = ShowMenu
                .Item(FILE_IMPORT).SharedProps.Enabled = ShowMenu
                .Item(VIEW_DESIGNER).SharedProps.Enabled = ShowMenu
                .Item(VIEW_PROPERTIES).SharedProps.Enabled = ShowMenu
                .Item(BUILD_PRECOMPILE).SharedProps.Enabled = ShowMenu
                .Item(BUILD_EXECUTABLE).SharedProps.Enabled = ShowMenu
                .Item(BUILD_COMPONENT).SharedProps.Enabled = ShowMenu
                .Item(BUILD_SOURCECODE).SharedProps.Enabled = ShowMenu
                .Item(BUILD_REFERENCES).SharedProps.Enabled = ShowMenu
                .Item(BUILD_IMPORTS).SharedProps.Enabled = ShowMenu
            End With

            With Me.UltraToolbarsManager1.Tools
                .Item(TB_NEW).SharedProps.Enabled = ShowMenu
                .Item(TB_OPEN).SharedProps.Enabled = ShowMenu
                .Item(TB_SAVE).SharedProps.Enabled = ShowMenu
                .Item(TB_DESIGNER).SharedProps.Enabled = ShowMenu
                .Item(TB_LINE).SharedProps.Enabled = ShowMenu
                .Item(TB_ZOOM).SharedProps.Enabled = ShowMenu
                .Item(TB_GRIDSIZE).SharedProps.Enabled = ShowMenu
                .Item(TB_PROPERTIES).SharedProps.Enabled = ShowMenu
                .Item(TB_PRECOMPILE).SharedProps.Enabled = ShowMenu
                .Item(TB_BUILDEXECUTABLE).SharedProps.Enabled = ShowMenu
                .Item(TB_BUILDCOMPONENT).SharedProps.Enabled = ShowMenu
                .Item(TB_BUILDSOURCE).SharedProps.Enabled = ShowMenu
                .Item(TB_BUILDEXECUTIONPATH).SharedProps.Enabled = ShowMenu
                .Item(TB_REFERENCES).SharedProps.Enabled = ShowMenu
                .Item(TB_IMPORTS).SharedProps.Enabled = ShowMenu
            End With

        Catch ex As Exception
            ProcessException(ex, "EnableDesignRelatedMenus")
        End Try

    End Sub
    Public Sub EnableJobControlRelatedMenus(ByVal ShowMenu As Boolean)
        Try
            With Me.UltraToolbarsManager1.Tools
                .Item(VIEW_JOBCONTROL).SharedProps.Enabled = ShowMenu
            End With
            With Me.UltraToolbarsManager1.Tools
                .Item(TB_JOBCONTROL).SharedProps.Enabled = ShowMenu
            End With
        Catch ex As Exception
            ProcessException(ex, "EnableJobControlRelatedMenus")
        End Try
    End Sub
    Public Sub EnableAdministratorRelatedMenus(ByVal ShowMenu As Boolean)
        Try
            If ShowMenu Then
                UltraDockManager1.DockAreas(0).Closed = False
            End If

            With Me.UltraToolbarsManager1.Tools
                .Item(BUILD_REFERENCES).SharedProps.Enabled = ShowMenu
                .Item(BUILD_IMPORTS).SharedProps.Enabled = ShowMenu
                .Item(SERVER_BACKUPREPORT).SharedProps.Enabled = ShowMenu
            End With
            With Me.UltraToolbarsManager1.Tools
                .Item(TB_REFERENCES).SharedProps.Enabled = ShowMenu
                .Item(TB_IMPORTS).SharedProps.Enabled = ShowMenu
                .Item(79).SharedProps.Enabled = ShowMenu
            End With
        Catch ex As Exception
            ProcessException(ex, "EnableAdministratorRelatedMenus")
        End Try

    End Sub
    Private Sub EnableMenusBasedOnLicense()
        Try

            Dim bSetSource As Boolean = True
            Dim bSetComp As Boolean = True
            Dim scheme As CalnoRix.CRSmartyPants.VISScheme
            If Not ClientSchemes Is Nothing Then
                ' get the scheme for SOURCE 
                scheme = Nothing
                scheme = ClientSchemes.GetScheme("SOURCE")
                If Not scheme Is Nothing Then
                    If scheme.OnOff = 0 Then
                        bSetSource = False
                    End If
                End If
            End If

            If Not ClientSchemes Is Nothing Then
                ' get the scheme for DLLCOMP 
                scheme = Nothing
                scheme = ClientSchemes.GetScheme("DLLCOMP")
                If Not scheme Is Nothing Then
                    If scheme.OnOff = 0 Then
                        bSetComp = False
                    End If
                End If
            End If

            With Me.UltraToolbarsManager1.Tools
                .Item(17).SharedProps.Enabled = bSetComp
                .Item(18).SharedProps.Enabled = bSetSource
            End With
            With Me.UltraToolbarsManager1.Tools
                .Item(61).SharedProps.Enabled = bSetComp
                .Item(62).SharedProps.Enabled = bSetSource
            End With


        Catch ex As Exception
            ProcessException(ex, "EnableMenus")
        End Try
    End Sub
    Public Sub GetAppDomains()
        Dim ThisCommand As CRProcessCommand
        Dim cg As New CRGlobalFunctions

        Try
            If MyConnection Is Nothing Then
                Exit Sub
            End If

            m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime)
            AddHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
            AddHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut

            ThisCommand = New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.DO_COMMAND) 'admin cmd
            ThisCommand.ObjectToProcess = Nothing

            If cg.ValidateConnection(MyConnection, True) Then
                m_SendAndWait.Send(ThisCommand)
            End If

        Catch ex As Exception
            ProcessException(ex, "GetAppDomains")
        Finally
            cg = Nothing
        End Try
    End Sub
    Private Sub ProcessGetAppDomains(ByVal obj As Object)
        Try
            If TypeOf obj Is CRConnObject Then
                AppDomains = CType(obj, CRConnObject).AppDomains

                CurrentServerPath = CType(obj, CRConnObject).ServerPath
                CurrentServerTempPath = CType(obj, CRConnObject).ServerTempPath
                CurrentServerCachePath = CType(obj, CRConnObject).ServerCachePath
                CurrentServerType = CType(obj, CRConnObject).ServerType
                CurrentDBBuilderLocation = CType(obj, CRConnObject).DBBuilderLocation
                CurrentDBWatermarkLocation = CType(obj, CRConnObject).DBWatermarkLocation
            End If

            If CurrentServerType Is Nothing Then
                CurrentServerType = "ENTERPRISE"
            End If

            If CurrentServerType.Trim = "" Then
                CurrentServerType = "ENTERPRISE"
            End If

            If Not (m_SendAndWait Is Nothing) Then
                Try
                    RemoveHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
                    RemoveHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut
                Catch ex As Exception
                Finally
                    m_SendAndWait = Nothing
                End Try
            End If

        Catch ex As Exception
            ProcessException(ex, "ProcessGetAppDomains")
        End Try
    End Sub

    Private Sub MyConnection_TimedOut()
        Try
            MsgBox("Timed out waiting for Server")
            m_SendAndWait.Reset(MyConnection, ServerWaitTime)
        Catch ex As Exception
            ProcessException(ex, "Connection Timeout Handler")
        End Try
    End Sub

    Private Sub MyConnection_ConnectionClosed()
        Dim cg As New CRGlobalFunctions

        Try
            If m_Reconnecting Then Exit Sub

            If MyConnection Is Nothing Then Exit Sub

            If cg.ValidateConnection(MyConnection, False) Then
                Try
                    MyConnection.Disconnect()
                Catch ex As Exception
                Finally
                    MyConnection = Nothing
                    ServerStatusChanged("Server has disconnected")
                End Try
            Else
                ServerStatusChanged("Server has disconnected")
            End If

        Catch ex As Exception
            ProcessException(ex, "ConnectionClosedEvent")
        Finally
            cg = Nothing
        End Try

    End Sub

    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            'Save settings in the config file
            Dim ASWriter As Object = New AppSettingsWriter
            ASWriter("LastServerAddress") = ServerIPAddress
            ASWriter("LastPort") = ServerPort
            ASWriter("LastUserSignedOn") = CurrentUsername
            ASWriter.SaveFile()

            MyConnection_ConnectionClosed()

            CleanUpTheTempDirectory()

            'Remove temp threads (aborting if necessary)
            Try
                If Not corlib Is Nothing Then
                    If Not corlib.TheMethods Is Nothing Then
                        corlib.TheMethods.AbortRemoveThreads()
                    End If
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '----------------------------------------------------------------------------------
        'Purpose: Determines if a connection has been made
        'Parameters: None
        'Returns: Nothing
        '
        'CALLS: ProcessException
        '----------------------------------------------------------------------------------

        Try
            If Not ValidConnection And ClientInfoSent Then
                Timer1.Enabled = False
                ValidConnection = True

                If Not MyConnection Is Nothing Then
                    RemoveHandler MyConnection.DataReceived, AddressOf MyConnection_DataReceived
                    ServerStatusChanged("Connected to: " & ServerIPAddress)

                    If AppDomains Is Nothing Then
                        GetAppDomains()
                    End If

                    System.Windows.Forms.Application.DoEvents()

                    If ClientShowStartup Then
                        HelpWindowTimer.Enabled = True
                    End If
                Else
                    Timer1.Enabled = False
                    ValidConnection = False
                    ClientInfoSent = False

                    ServerStatusChanged("!! No response from the server !!")
                End If
            ElseIf Not ValidConnection And Not ClientInfoSent Then
                NumTicks += 1
                If NumTicks > ServerWaitTime Then
                    Timer1.Enabled = False 'stop the timer
                    If Not MyConnection Is Nothing Then
                        If MyConnection.ConnectionValid Then
                            ValidConnection = True
                            ClientInfoSent = True
                            RemoveHandler MyConnection.DataReceived, AddressOf MyConnection_DataReceived
                            ServerStatusChanged("Connected to: " & ServerIPAddress)

                            If AppDomains Is Nothing Then
                                GetAppDomains()
                            End If

                        End If
                    End If

                    If Not ValidConnection Then
                        If Not NoServerResponse Then
                            MsgBox("Login: No response from the server - Disconnecting...", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
                            ServerStatusChanged("!! No response from the server !!")

                            Try
                                MyConnection_ConnectionClosed()
                            Catch ex As Exception
                            End Try
                        End If
                        NoServerResponse = True
                    End If
                End If
            End If

        Catch ex As Exception
            ProcessException(ex, "Timer1Tick")
        End Try
    End Sub

#Region "Designer Code"

    Private Sub OnDesignerSaveOnClosing(ByVal sender As Object)
        Try
            SetCurrentDesigner(CType(sender, XFormDoc))
            fDesigner.Activate()
            SaveDesignAndWait(SaveType.Save)
            If CType(sender, XFormDoc).XDoc.DocumentChanged Then Exit Sub
            KillDesigner()
        Catch ex As Exception
            MsgBox(StreamHelper.ParseException(ex), MsgBoxStyle.Exclamation, "Error")
        Finally
        End Try
    End Sub

#End Region

#Region "Widows - Help"

    Private Sub ViewAdministrator()
        Dim f As Form
        Dim cg As New CRGlobalFunctions
        Try

            If MyConnection Is Nothing Then
                'warn about no server connection
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
                Exit Sub
            End If

            If cg.ValidateConnection(MyConnection, True) Then
                'make sure window is not already open
                For Each f In Me.MdiChildren
                    If f.Name = "Admin" Then
                        f.Activate()
                        Exit Sub
                    End If
                Next

                fAdmin = New Admin
                fAdmin.MdiParent = Me
                fAdmin.Show()
                fAdmin.WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception
            ProcessException(ex, "ViewAdministrator")
        Finally
            cg = Nothing
        End Try
    End Sub

    Private Sub ViewHelperWindow()
        Dim f As Form
        Try
            'make sure window is not already open
            For Each f In Me.MdiChildren
                If f.Name = "HelperWindow" Then
                    f.Activate()
                    Exit Sub
                End If
            Next

            ShowHelperWindow()

        Catch ex As Exception
            ProcessException(ex, "ViewHelperWindow")
        End Try
    End Sub

#End Region

#Region "Widows - Job Control"

    Private Sub ViewJobControl()
        Dim f As Form
        Dim cg As New CRGlobalFunctions
        Try
            If NumAppDomainsWithJobControlAccess() = 0 Then
                MsgBox("You do not have Job Control access to any Application Domains", MsgBoxStyle.Information, "Security")
                Exit Sub
            End If

            If MyConnection Is Nothing Then
                'warn about no server connection
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
                Exit Sub
            End If

            If cg.ValidateConnection(MyConnection, True) Then
                'make sure window is not already open
                For Each f In Me.MdiChildren
                    If f.Name = "JobControlForm" Then
                        f.Activate()
                        Exit Sub
                    End If
                Next

                fJobControl = New JobControlForm(ServerIPAddress, ServerPort, CurrentUsername, CurrentPassword)
                fJobControl.MdiParent = Me
                AddHandler fJobControl.OpenDesign, AddressOf OpenDesignFromEvent
                fJobControl.Show()
                fJobControl.WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception
            ProcessException(ex, "ViewJobControl")
        Finally
            cg = Nothing
        End Try
    End Sub

#End Region

End Class
