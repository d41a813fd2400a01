' Runs the main MDI form's startup and its connection to the server. On load it does several
' things in order: it builds the shared no-connection message, reads the server timeout from the
' config file, resets the sign-on flags, and prepares the Temp and MetaData folders beside the
' executable. It then clears old files and starts the metadata and startup logon timers. ReConnect
' handles logon and connection: it loads the last-used settings, queries a VISCtrl object, and may
' run a once-a-day date check against SysDate.txt. It then shows the logon dialog, saves the
' accepted values, and replaces MyConnection with a new SmartConnection whose incoming commands
' are dispatched by MyConnection_DataReceived. Designer windows are tracked through the shared
' fDesigner field, whose three event handlers SetCurrentDesigner and the KillDesigner overloads
' attach and detach as a set. Most steps swallow their exceptions, so a failure leaves earlier
' defaults in place.
#Region " Imports "

Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win.UltraWinToolbars
Imports XForm_Method
Imports Microsoft.Win32
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Drawing
Imports System.Windows.Forms
Imports PelreTo.PririRia
Imports BradaVex
Imports CRFs.CRFormsEngine

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Windows Base Code "

    ''' <summary>
    ''' Order matters here: ClientTempDirectory must be assigned before CleanUpTheTempDirectory
    ''' runs, because that method reads the field. Any exception reaching the outer handler skips
    ''' every later step, including enabling the two timers.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Const crlf As String = ControlChars.CrLf

        Try
            NO_CONNECTION_MESSAGE = "Not connected to ValtaTec Integration Studio Server" & crlf & crlf
            NO_CONNECTION_MESSAGE &= "This can be caused by losing network connectivity," & crlf
            NO_CONNECTION_MESSAGE &= "or a connection to the server was never established" & crlf
            NO_CONNECTION_MESSAGE &= "Please verify connectivity, then log on again"

            'Checking for the current language settings.
            CheckLanguageSettings()

            ' This config object is opened only to read ServerTimeout and is released straight
            ' away with Cleanup. ReConnect opens its own instance later.
            Dim crc As New BradaVex.CR.CRConfigFile

            Dim fWaitTime As Integer = crc.ConfigSettings.ServerTimeout
            crc.Cleanup()
            crc = Nothing

            ServerWaitTime = fWaitTime

            ' Clears the sign-on flags so the first logon starts with no reconnect pending, no
            ' forced reconnect and a try count of zero.
            m_Reconnecting = False
            Me.m_ForceReconnect = False
            Me.m_NumSignonTries = 0
            m_CurrentItem = ""
            AppDomains = Nothing
            ClientShowStartup = True
            WasPropertiesUp = False

            Dim fAppDir As String = AppDomain.CurrentDomain.BaseDirectory
            ' Adds a trailing backslash when the base directory lacks one, so appending "Temp\"
            ' and the file names below yields paths inside the folder.
            If fAppDir.Chars(fAppDir.Length - 1) <> "\" Then
                fAppDir &= "\"
            End If

            Dim sTempScriptsDir As String = fAppDir & "Temp\"

            ' A failure to create the Temp folder is ignored here. CleanUpTheTempDirectory tries
            ' again and returns early if it still cannot.
            If Not Directory.Exists(sTempScriptsDir) Then
                Try
                    Directory.CreateDirectory(sTempScriptsDir)
                Catch ex As Exception

                End Try
            End If

            ' propdock.xml is deleted on every start. WasPropertiesUp ends False whether or not
            ' the delete succeeds, because the Finally block sets it in both cases.
            If File.Exists(fAppDir & "propdock.xml") Then
                Try
                    Call File.Delete(fAppDir & "propdock.xml")
                Catch exf As Exception
                    WasPropertiesUp = False
                Finally
                    WasPropertiesUp = False
                End Try
            End If

            MetaDataPath = AppDomain.CurrentDomain.BaseDirectory
            If MetaDataPath.Chars(MetaDataPath.Length - 1) <> "\" Then
                MetaDataPath &= "\"
            End If
            MetaDataPath &= "MetaData\"

            ' If the MetaData subfolder cannot be created, MetaDataPath falls back to the bare
            ' application folder with its trailing backslash, so later code still receives a
            ' folder path.
            If Not Directory.Exists(MetaDataPath) Then
                Try
                    Directory.CreateDirectory(MetaDataPath)
                Catch ex As Exception
                    MetaDataPath = AppDomain.CurrentDomain.BaseDirectory
                    If MetaDataPath.Chars(MetaDataPath.Length - 1) <> "\" Then
                        MetaDataPath &= "\"
                    End If
                End Try
            End If

            HelpProvider1.HelpNamespace = fAppDir & "VISHelp.chm"

            ClientTempDirectory = sTempScriptsDir

            CleanUpTheTempDirectory()


            LastUsed_LocalEDIFilePath = ""
            LastUsed_LocalEDITextFilePath = ""

            ' Both timers are enabled last, after every field above has been set.
            metadataTimer.Enabled = True
            StartupLogonTimer.Enabled = True

        Catch ex As Exception
            ' ProcessException only builds the text. This message box is what shows it.
            MsgBox(ProcessException(ex, "In Main Load"))
        End Try


    End Sub


    ''' <summary>
    ''' Runs only when the current culture's two-letter language is not EN. In that case a
    ''' JobEncoding of DEFAULT in any case, or a blank one, becomes ISO-8859-1. The config file is
    ''' then rewritten even if nothing changed. English systems leave the file untouched, and every
    ''' error is dropped silently.
    ''' </summary>
    Private Sub CheckLanguageSettings()
        Try
            Dim PreviousCulture As String = System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToUpper

            If PreviousCulture <> "EN" Then
                Dim crc As New BradaVex.CR.CRConfigFile
                If crc.ConfigSettings.JobEncoding.ToUpper = "DEFAULT" Then
                    crc.ConfigSettings.JobEncoding = "ISO-8859-1"
                End If
                ' This test runs after the DEFAULT test, so both cases end with the same value. A
                ' setting made only of spaces counts as blank.
                If crc.ConfigSettings.JobEncoding.Trim = "" Then
                    crc.ConfigSettings.JobEncoding = "ISO-8859-1"
                End If
                crc.WriteConfigFile()
                crc.Cleanup() : crc = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Makes sure the temp folder exists, then deletes its .vb, .cache and .xml files. Each pattern
    ''' has its own Try, so a file that cannot be deleted stops only the rest of its own group.
    ''' Other file types and subfolders are left alone.
    ''' </summary>
    Private Sub CleanUpTheTempDirectory()
        Try
            If Not Directory.Exists(ClientTempDirectory) Then
                Directory.CreateDirectory(ClientTempDirectory)
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Dim dirinfo As New DirectoryInfo(ClientTempDirectory)
        Dim fileInf As FileInfo

        Try
            For Each fileInf In dirinfo.GetFiles("*.vb")
                fileInf.Delete()
            Next fileInf
        Catch ex As Exception
        End Try

        Try
            For Each fileInf In dirinfo.GetFiles("*.cache")
                fileInf.Delete()
            Next fileInf
        Catch ex As Exception
        End Try

        Try
            For Each fileInf In dirinfo.GetFiles("*.xml")
                fileInf.Delete()
            Next fileInf
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a multi-line diagnostic from four parts: the message, the inner exception's message
    ''' in brackets, the caller's context tag, and then a blank line and the stack trace. For
    ''' message A, inner message B and udf "In Connect", the result is A, then [B], then In Connect,
    ''' then the trace. Returns Nothing when Ex is Nothing, and callers that ignore the return value
    ''' show nothing.
    ''' </summary>
    Private Function ProcessException(ByVal Ex As Exception, ByVal udf As String) As String
        Dim sMsg As String
        Const crlf As String = ControlChars.CrLf

        If Ex Is Nothing Then Exit Function

        sMsg = Ex.Message

        If Ex.InnerException IsNot Nothing Then
            sMsg &= crlf & " [" & Ex.InnerException.Message & "]"
        End If

        If udf IsNot Nothing Then sMsg &= crlf & udf
        If Ex.StackTrace IsNot Nothing Then
            sMsg &= crlf & crlf & Ex.StackTrace
        End If

        Return sMsg

    End Function



    ''' <summary>
    ''' With ShowSplash True the splash screen is shown. With False, every open MDI child is closed
    ''' instead, so no child window stays open across the new connection.
    ''' </summary>
    Private Sub ReConnect(ByVal ShowSplash As Boolean)
        Dim fCurrConnection As New PelreTo.PririRia.CRCurrentConnection

        Dim crc As BradaVex.CR.CRConfigFile
        Dim fMainForm As System.Windows.Forms.Form
        Dim fVisCtrl As VISSysComp.VISSys.VISCtrl
        Dim sAppPath As String

        Dim fGlobal As New PelreTo.PririRia.CRGlobalFunctions

        Try
            Cursor = Cursors.WaitCursor
            sAppPath = AppDomain.CurrentDomain.BaseDirectory
            If sAppPath.Chars(sAppPath.Length - 1) <> "\" Then sAppPath &= "\"

            m_SignOnState = SignonStates.Checking
            Try
                ' If the config cannot be read, hard-coded defaults are used and crc stays
                ' Nothing. That makes the save-back and Cleanup steps further down skip
                ' themselves.
                crc = New BradaVex.CR.CRConfigFile
                ServerIPAddress = crc.ConfigSettings.LastServer
                ServerPort = crc.ConfigSettings.DefaultPort
                CurrentUsername = crc.ConfigSettings.LastUser
                ClientShowStartup = crc.ConfigSettings.ShowStartup
            Catch ex As Exception
                ServerIPAddress = "localhost"
                ServerPort = "7570"
                ServerWaitTime = 7200
                CurrentUsername = ""
            End Try

            ' ClientCapability starts at 40 and keeps that value if VISCtrl throws before
            ' assigning it. The value 40 is also what switches on the daily date check below.
            ClientCapability = 40

            fVisCtrl = New VISSysComp.VISSys.VISCtrl
            Try
                ' If ValidateSystem leaves KillApp True, End stops the process at once, and none
                ' of the code after it runs.
                fVisCtrl.ValidateSystem(False)
                If fVisCtrl IsNot Nothing Then
                    If fVisCtrl.KillApp = True Then End
                End If


                ClientCapability = fVisCtrl.ClientCapability
                ClientTrialDaysLeft = fVisCtrl.DaysLeft
                ClientSerialNumber = fVisCtrl.KeyString
                ClientSchemes = fVisCtrl.Schemes
                If fVisCtrl.Activated = True Then
                    ClientActivated = "Yes"
                Else
                    ClientActivated = "No"
                End If

            Catch ex As Exception
            End Try

            ' Schemes are applied to the list bar only when VISCtrl supplied them.
            If Not ClientSchemes Is Nothing Then
                SystemConfiguration()
            End If

            Try
                ' When SysDate.txt does not hold today's date, a dialog asks the user a question.
                ' On yes, IsWebConnection starts on a new thread that is not waited for.
                ' SpewTimeStamp then rewrites the file with today's date on every pass through
                ' this branch, so the dialog appears at most once a day as long as the write
                ' succeeds.
                If ClientCapability = 40 Then
                    If IsSysDateFileToday() = False Then
                        Dim fWebCheck As New CheckForInternet()
                        fWebCheck.ShowDialog()
                        If fWebCheck.Answer = CheckForInternet.StatusTypes.IDYES Then
                            Dim staThreadCaller As New Thread(AddressOf IsWebConnection)
                            staThreadCaller.Start()
                        End If
                        fWebCheck = Nothing
                    End If

                    Try
                        SpewTimeStamp()
                    Catch ex As Exception
                    End Try

                End If
            Catch ex As Exception
            End Try


            ' The logon dialog is pre-filled with the values just loaded. Cancelling it, shown by
            ' ReturnValue False, ends the process with End.
            Dim fLoginForm As New XDoc.Logon(ServerIPAddress, CurrentUsername, ServerPort, ServerWaitTime)

            fLoginForm.ShowDialog()
            If fLoginForm.ReturnValue = False Then
                fLoginForm = Nothing
                End
            Else
                ' A "localhost" entry in any letter case is replaced by this machine's DNS host
                ' name before the value is stored and used to connect.
                If fLoginForm.ServerAddress.ToUpper = "LOCALHOST" Then
                    ServerIPAddress = Dns.GetHostName()
                Else
                    ServerIPAddress = fLoginForm.ServerAddress
                End If

                ServerPort = fLoginForm.Port
                CurrentUsername = fLoginForm.Username
                CurrentPassword = fLoginForm.Password
                ServerWaitTime = fLoginForm.ServerTimeout

                fCurrConnection.Hostname = ServerIPAddress
                fCurrConnection.Port = ServerPort
                fCurrConnection.Username = CurrentUsername
                fCurrConnection.DecryptedPassword = CurrentPassword
                fCurrConnection.ServerWaitTime = ServerWaitTime

                ' EncryptPassword is called before SaveConnectionData, so the file
                ' CRCurrentConnection.xml in the application folder is written from the
                ' post-encryption state.
                fCurrConnection.EncryptPassword()
                fCurrConnection.SaveConnectionData(sAppPath & "CRCurrentConnection.xml")

                ' The accepted values become the new config defaults, which the top of the next
                ' ReConnect reads back.
                If Not crc Is Nothing Then
                    crc.ConfigSettings.LastUser = CurrentUsername
                    crc.ConfigSettings.LastServer = ServerIPAddress
                    crc.ConfigSettings.DefaultPort = ServerPort
                    crc.ConfigSettings.ServerTimeout = ServerWaitTime
                    crc.ConfigSettings.ShowStartup = ClientShowStartup
                    crc.WriteConfigFile()
                End If
            End If

            ' Clears any forced-reconnect request and enables validateSignonTimer before the
            ' connection attempt below.
            Me.m_ForceReconnect = False
            validateSignonTimer.Enabled = True

            fLoginForm = Nothing

            If Not crc Is Nothing Then
                crc.Cleanup()
                crc = Nothing
            End If

            If ShowSplash = True Then
                Dim SplashStart As New Splash(True)
                SplashStart.Show()
                ' DoEvents lets the splash screen paint before the blocking DNS and network calls
                ' that follow.
                System.Windows.Forms.Application.DoEvents()
            Else
                For Each fMainForm In MdiChildren
                    fMainForm.Close()
                Next fMainForm
            End If

            ' Resets the per-connection flags and the tick count so nothing from a previous
            ' session carries over.
            ValidConnection = False
            ClientInfoSent = False
            NumTicks = 0

            ClientDNSName = UCase(Dns.GetHostName)
            ' ClientIPAddress takes the first address DNS lists for the host name. On a machine
            ' with several addresses, that is whichever one comes first.
            ClientIPAddress = Dns.GetHostByName(Dns.GetHostName).AddressList(0).ToString

            ' An existing valid connection is disconnected and dropped before a new one is built.
            If fGlobal.ValidateConnection(MyConnection, False) Then
                MyConnection.Disconnect()
                MyConnection = Nothing
            End If

            'Attempt
            Try
                MyConnection = New SmartConnection
                MyConnection.Synchronize(Nothing)
                AddHandler MyConnection.DataReceived, AddressOf MyConnection_DataReceived
                AddHandler MyConnection.ConnectionClosed, AddressOf MyConnection_ConnectionClosed

                MyConnection.ConnectTo(ServerIPAddress, CType(ServerPort, Integer))

                ' An invalid connection is reported in the status bar and set to Nothing. The
                ' ValidateConnection check below then fails, so Timer1 stays off and
                ' NoServerResponse is True.
                If Not MyConnection Is Nothing Then
                    If Not MyConnection.ConnectionValid Then
                        ServerStatusChanged("Unable to connect to Server")
                        MyConnection = Nothing
                    End If
                Else
                    ServerStatusChanged("Unable to connect to Server")
                End If
                ' Each reconnect builds a new SmartConnection, so one object never gets the same
                ' handler twice; they are attached before the server's first message can come.
                If fGlobal.ValidateConnection(MyConnection, False) Then
                    NoServerResponse = False
                    Timer1.Enabled = True
                Else
                    NoServerResponse = True
                    Timer1.Enabled = False
                End If

            Catch ex As Exception
                ' Connection errors are shown directly to the user. Errors caught by the outer
                ' handler go through ProcessException, whose result is not displayed here.
                MsgBox(ex.Message)
            Finally
            End Try

        Catch ex As Exception
            ProcessException(ex, "In Connect")
        Finally
            ' The cursor is restored on every path that reaches this point. A path that hits End
            ' above never gets here.
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' For each client scheme with OnOff 0, the item named by the scheme's KeyName in list bar
    ''' groups 2 and 1 gets AlphaLevel 70. Schemes with any other OnOff value change nothing. A
    ''' missing item or group throws inside its own Try, and only that group is skipped.
    ''' </summary>
    Private Sub SystemConfiguration()
        Dim fitem As Item
        Dim scheme As CalnoRix.CRSmartyPants.VISScheme

        Try
            For Each scheme In ClientSchemes
                If scheme.OnOff = 0 Then
                    Try
                        fitem = Nothing
                        fitem = UltraListBar1.Groups(2).Items(scheme.KeyName)
                        If Not fitem Is Nothing Then
                            UltraListBar1.Groups(2).Items(scheme.KeyName).Appearance.AlphaLevel = 70
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        fitem = Nothing
                        fitem = UltraListBar1.Groups(1).Items(scheme.KeyName)
                        If Not fitem Is Nothing Then
                            UltraListBar1.Groups(1).Items(scheme.KeyName).Appearance.AlphaLevel = 70
                        End If
                    Catch ex As Exception
                    End Try
                Else
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces SysDate.txt in the application folder with today's date in the MM/dd/yyyy format.
    ''' IsSysDateFileToday builds its comparison string with the same Format call.
    ''' </summary>
    Private Function SpewTimeStamp()
        Dim fs As FileStream
        Dim sw As StreamWriter

        Try
            Dim fName As String
            Dim SysDate As String

            fName = AppDomain.CurrentDomain.BaseDirectory
            If fName.Chars(fName.Length - 1) <> "\" Then fName &= "\"
            fName &= "SysDate.txt"
            ' In a .NET custom format, "/" becomes the current culture's date separator. Both
            ' methods format the date the same way, so they agree on one machine.
            SysDate = Format(Now, "MM/dd/yyyy").ToUpper

            If File.Exists(fName) = True Then
                Try
                    Call File.Delete(fName)
                Catch ex As Exception
                End Try
            End If

            fs = New FileStream(fName, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            sw = New StreamWriter(fs)
            Call sw.Write(SysDate)
            sw.Flush()
        Catch ex As Exception
        Finally
            ' The writer is closed before the underlying stream. Either one may be Nothing if
            ' creating it failed.
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when SysDate.txt exists and its first line, trimmed and upper-cased,
    ''' equals today's date formatted as in SpewTimeStamp. A missing file gives False. An empty file
    ''' also gives False: ReadLine returns Nothing, the Trim call throws, and the catch leaves
    ''' IsToday False.
    ''' </summary>
    Private Function IsSysDateFileToday() As Boolean
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim IsToday As Boolean

        Try
            IsToday = False
            Dim fName As String
            Dim SysDate As String
            Dim FileDate As String

            fName = AppDomain.CurrentDomain.BaseDirectory
            If fName.Chars(fName.Length - 1) <> "\" Then fName &= "\"
            fName &= "SysDate.txt"
            If File.Exists(fName) = False Then
                Return IsToday
            End If
            SysDate = Format(Now, "MM/dd/yyyy").ToUpper

            fs = New FileStream(fName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
            sr = New StreamReader(fs)
            FileDate = sr.ReadLine

            If FileDate.Trim.ToUpper = SysDate.Trim.ToUpper Then
                IsToday = True
            End If
        Catch ex As Exception
        Finally
            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try
        Return IsToday
    End Function

    ''' <summary>
    ''' Returns True as soon as any of the five strings is Nothing, empty or only spaces. It returns
    ''' False only when all five have visible content. For example, ("a","b"," ","d","e") returns
    ''' True at the third Trim check.
    ''' </summary>
    Private Function IsSohoEmpty(ByVal K1 As String, ByVal K2 As String, ByVal K3 As String, ByVal K4 As String, ByVal K5 As String) As Boolean
        If K1 Is Nothing Then Return True
        If K2 Is Nothing Then Return True
        If K3 Is Nothing Then Return True
        If K4 Is Nothing Then Return True
        If K5 Is Nothing Then Return True
        Try
            If K1.Trim = "" Then Return True
            If K2.Trim = "" Then Return True
            If K3.Trim = "" Then Return True
            If K4.Trim = "" Then Return True
            If K5.Trim = "" Then Return True
        Catch ex As Exception
            ProcessException(ex, "InSohoEmpty")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Shows Splash(False) as a modal dialog, with its Timer1 disabled before it is shown.
    ''' </summary>
    Private Sub HelpAbout()
        Dim FA As New Splash(False)
        Try
            FA.Timer1.Enabled = False
            FA.ShowDialog()
        Catch ex As Exception
            ProcessException(ex, "Help About")
        End Try
    End Sub


    ''' <summary>
    ''' Handles a designer's OnClosingDoc event by passing the closing form on to
    ''' KillDesigner(sender).
    ''' </summary>
    Private Sub OnDesignerClosing(ByVal sender As Object)
        Try
            KillDesigner(sender)
        Catch ex As Exception
            ProcessException(ex, "OnDesignerClosing")
        End Try
    End Sub

    ''' <summary>
    ''' Makes frm the current designer. The handlers are removed before they are added, so selecting
    ''' the same form again never attaches a handler twice. RemoveHandler on a handler that is not
    ''' attached does nothing.
    ''' </summary>
    Private Sub SetCurrentDesigner(ByVal frm As XFormDoc)
        fDesigner = frm

        Try
            RemoveHandler fDesigner.OnClosingSave, AddressOf OnDesignerSaveOnClosing
            RemoveHandler fDesigner.OnClosingDoc, AddressOf OnDesignerClosing
            RemoveHandler fDesigner.DesignerActivated, AddressOf fDesigner_Activated

        Catch ex As Exception
        Finally
        End Try

        Try
            AddHandler fDesigner.OnClosingSave, AddressOf OnDesignerSaveOnClosing
            AddHandler fDesigner.OnClosingDoc, AddressOf OnDesignerClosing
            AddHandler fDesigner.DesignerActivated, AddressOf fDesigner_Activated

        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Tears down the current designer. DocumentChanged is cleared and the handlers are removed
    ''' before Close, so events raised during Close no longer reach this form. Finally sets
    ''' fDesigner to Nothing even after an error.
    ''' </summary>
    Private Sub KillDesigner()
        Try
            If fDesigner IsNot Nothing Then
                fDesigner.XDoc.DocumentChanged = False
                fDesigner.XDoc.KillProperties()
                fDesigner.Cleanup()

                RemoveHandler fDesigner.OnClosingSave, AddressOf OnDesignerSaveOnClosing
                RemoveHandler fDesigner.OnClosingDoc, AddressOf OnDesignerClosing
                RemoveHandler fDesigner.DesignerActivated, AddressOf fDesigner_Activated
                fDesigner.Close()
                fDesigner = Nothing
            End If
        Catch ex As Exception
        Finally
            fDesigner = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes the designer that raised the event. A sender of Nothing means the current designer. A
    ''' sender that is not an XFormDoc exits without closing anything. fResunme comes from
    ''' KillProperties on the designer that was current before any switch to sender. Afterwards the
    ''' first XFormDoc found in MdiChildren becomes current, and its properties are shown only if
    ''' fResunme was True.
    ''' </summary>
    Private Sub KillDesigner(ByVal sender As Object)
        Try
            Dim fResunme As Boolean
            Dim fnewActive As Object

            Try
                fResunme = fDesigner.XDoc.KillProperties()
                If sender Is Nothing Then
                Else
                    If TypeOf sender Is XFormDoc Then
                        SetCurrentDesigner(sender)
                    Else
                        Exit Sub
                    End If
                End If

                If fDesigner IsNot Nothing Then
                    fDesigner.XDoc.DocumentChanged = False
                    fDesigner.XDoc.KillProperties()
                    fDesigner.Cleanup()

                    RemoveHandler fDesigner.OnClosingSave, AddressOf OnDesignerSaveOnClosing
                    RemoveHandler fDesigner.OnClosingDoc, AddressOf OnDesignerClosing
                    RemoveHandler fDesigner.DesignerActivated, AddressOf fDesigner_Activated
                    fDesigner.Close()
                    ' DoEvents lets the closed window handle its pending messages before
                    ' MdiChildren is scanned for a replacement.
                    System.Windows.Forms.Application.DoEvents()
                    fDesigner = Nothing

                    If Not MdiChildren Is Nothing Then
                        For Each fnewActive In MdiChildren
                            If (TypeOf fnewActive Is XFormDoc) Then
                                SetCurrentDesigner(fnewActive)
                                If fResunme = False Then Exit For
                                fDesigner.ShowProperties()
                                Exit For
                            End If
                        Next fnewActive
                    Else
                        fDesigner = Nothing
                    End If
                End If

            Catch ex As Exception
            End Try
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Handles fDesigner's ServerStatusChange and is also called directly by ReConnect. An error
    ''' while setting the status text is ignored.
    ''' </summary>
    Private Sub ServerStatusChanged(ByVal Msg As String) Handles fDesigner.ServerStatusChange
        Try
            sbServerStatus.Text = Msg
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches server messages on the exact upper-case Command string. Data that is not a
    ''' CRProcessCommand, and unknown commands, are ignored. Every case except SENDCLIENTINFO
    ''' restores the default cursor before passing ObjectToProcess to its handler.
    ''' </summary>
    Private Sub MyConnection_DataReceived(ByVal data As Object)
        Dim CommandToProcess As CRProcessCommand

        Try

            If TypeOf data Is CRProcessCommand Then
                CommandToProcess = data
                Select Case CommandToProcess.Command
                    Case "SENDCLIENTINFO"
                        SendClientInfoToServer(CommandToProcess.ObjectToProcess)
                    Case "PROCESSSERVERERROR"
                        Cursor = Cursors.Default
                        BuildServerErrorMessage(CommandToProcess.ObjectToProcess)
                    Case "PROCESSSAVEDESIGN"
                        Cursor = Cursors.Default
                        ProcessSaveDesign(CommandToProcess.ObjectToProcess)
                    Case "PROCESSOPENDESIGN"
                        Cursor = Cursors.Default
                        ProcessOpenDesign(CommandToProcess.ObjectToProcess)
                    Case "PROCESSUPLOADCOMPILEDJOB"
                        Cursor = Cursors.Default
                        ProcessUploadCompiledJob(CommandToProcess.ObjectToProcess)
                    Case "ADMIN_PROCESSAPPDOMAINLIST"
                        Cursor = Cursors.Default
                        ProcessGetAppDomains(CommandToProcess.ObjectToProcess)
                End Select
            End If

        Catch ex As Exception
            ProcessException(ex, "DataReceived")
        End Try
    End Sub

#End Region

End Class
