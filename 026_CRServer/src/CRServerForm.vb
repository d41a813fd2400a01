' A Windows Forms tray program that hosts a server and lets the user start it, stop it and edit
' its configuration. On load it checks for another copy of the same program, restoring that copy's
' window and exiting if one is found. Otherwise it copies the saved settings into the text boxes,
' makes the Temp and cache folders, empties Temp, and arms a timer when auto-start is on. Start
' and stop go through StartServer and StopServer, which create or close the listener through
' StartService and StopService; a listener left as Nothing marks a failed start. Closing the
' window only hides it unless ExitApp is set or a shutdown query was seen.
Imports System
Imports sysPath = System.IO.Path
Imports sysFile = System.IO.File
Imports sysDir = System.IO.Directory
Imports sysFileInfo = System.IO.FileInfo
Imports sysFileSystemWatcher = System.IO.FileSystemWatcher
Imports sysIO = System.IO
Imports System.Runtime.InteropServices
Imports CRKernel
Imports CRKernel.CRKernelInterfaces
Imports CRKernel.CRServerObjects
Public Class CRServerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created fresh on every start and handed to the listener; StopService drops the reference.
    ''' </summary>
    Private WithEvents MyCRServer As CRKernel.CRServerObjects.CRServer
    ''' <summary>
    ''' Reset to zero on load and exposed through ActiveConnections.
    ''' </summary>
    Private m_ActiveConnections As Integer
    ''' <summary>
    ''' Nothing means the server is not listening; StartServer checks it after StartService to tell
    ''' whether the start worked.
    ''' </summary>
    Public MyListener As PelreTo.PririRia.SmartListener
    Public m_OutputFlag As Boolean

    ''' <summary>
    ''' Win32 call used only to bring back the window of an earlier running copy.
    ''' </summary>
    Public Declare Function ShowWindow Lib "user32.dll" ( _
                 ByVal hwnd As IntPtr, _
                 ByVal nCmdShow As System.Int32) As System.Int32
    ''' <summary>
    ''' Indexes into the labels' image list; the current ImageIndex of lblRun and lblStop also
    ''' serves as the running or stopped state.
    ''' </summary>
    Private Const STARTUP As Integer = 0
    Private Const STARTDN As Integer = 1
    Private Const STOPUP As Integer = 2
    Private Const STOPDN As Integer = 3
    Private Const RUNNING As Integer = 4
    Private Const STOPPED As Integer = 5
    ''' <summary>
    ''' True only when the program should really end: after the Close button or on finding another
    ''' copy. Otherwise Closing hides the form.
    ''' </summary>
    Private ExitApp As Boolean
    Private HelpPath As String
    ''' <summary>
    ''' Windows sends this message id before a logoff or shutdown; it is Shared so the Closing
    ''' handler can read the flag WndProc sets.
    ''' </summary>
    Private Shared WM_QUERYENDSESSION As Integer = 17
    Private Shared systemShutdown As Boolean = False

    <STAThread()> _
    Shared Sub Main()
        Application.Run(New CRServerForm)
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property ActiveConnections() As Integer
        Get
            Return m_ActiveConnections
        End Get
        Set(ByVal Value As Integer)
            m_ActiveConnections = Value
        End Set
    End Property

    ''' <summary>
    ''' The steps run in order: single-copy check, settings, folders, Temp cleanup, then help and
    ''' auto-start. Any exception outside the inner Try blocks skips the later steps and shows a
    ''' message box.
    ''' </summary>
    Private Sub CRPeerServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ServerInit As CRServerInit.CR.CRServerInitFile
        Dim AutoStartConfig As Boolean
        Dim CR_Path As String
        Dim ServerPath As String
        Dim serverdirectorys As PelreTo.PririRia.CRServerDirectoryInfo
        Try
            ExitApp = False
            Try
                Dim MyPrevInstance As Process
                MyPrevInstance = Nothing
                MyPrevInstance = PrevInstance()
                If Not MyPrevInstance Is Nothing Then
                    ' 1 shows the other instance's window normally, because that window may be
                    ' hidden in the tray.
                    ' This copy exits even when the other window cannot be shown or activated.
                    Try
                        ShowWindow(MyPrevInstance.MainWindowHandle, 1)
                        AppActivate(MyPrevInstance.Id)
                    Catch
                    End Try
                    ExitApp = True
                    Application.Exit()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            ServerInit = New CRServerInit.CR.CRServerInitFile
            ServerInit.ReadConfigfile()
            txtCachePath.Text = ServerInit.ConfigSettings.CacheDirectory
            txtPort.Text = ServerInit.ConfigSettings.DefaultPort
            txtServerTimeout.Text = ServerInit.ConfigSettings.ServerTimeout
            ' AutoStartConfig ends up True only when the saved setting is True.
            If ServerInit.ConfigSettings.AutoStart Then
                AutoStartConfig = ServerInit.ConfigSettings.AutoStart
            Else
                AutoStartConfig = False
            End If
            chkAutoStart.Checked = AutoStartConfig

            ServerPath = System.AppDomain.CurrentDomain.BaseDirectory
            ' Adds a trailing backslash so appending "Temp\" makes a subfolder, for example
            ' "C:\App" becomes "C:\App\Temp\".
            If Not ServerPath.Chars(ServerPath.Length - 1) = "\" Then ServerPath = ServerPath & "\"
            CR_Path = ServerPath & "Temp\"

            ' An empty cache path falls back to a Cache folder beside the program, and that choice
            ' is written straight back to the configuration.
            If txtCachePath.Text.Trim = "" Then
                txtCachePath.Text = ServerPath & "Cache\"
                ServerInit.ConfigSettings.CacheDirectory = txtCachePath.Text
                ServerInit.WriteConfigFile()
            End If

            Dim CNCache As String
            CNCache = txtCachePath.Text
            ' Failures to create either folder are ignored here, so later use of the folder is
            ' where an error would appear.
            If Not IO.Directory.Exists(CR_Path) Then
                Try
                    IO.Directory.CreateDirectory(CR_Path)
                Catch
                End Try
            End If
            If Not IO.Directory.Exists(CNCache) Then
                Try
                    IO.Directory.CreateDirectory(CNCache)
                Catch
                End Try
            End If

            '=============================
            'Clear out files in the Temp folder
            '=============================
            serverdirectorys = New PelreTo.PririRia.CRServerDirectoryInfo(CR_Path)
            If Not serverdirectorys Is Nothing Then
                If Not serverdirectorys.ServerFiles Is Nothing Then
                    ' Each file is deleted on its own, so a file that is locked or already gone is
                    ' skipped without stopping the loop.
                    For Each objFileInfo As IO.FileInfo In serverdirectorys.ServerFiles
                        Try
                            If Not objFileInfo Is Nothing Then
                                IO.File.Delete(objFileInfo.FullName)
                            End If
                        Catch
                        End Try
                    Next
                End If
            End If

            m_OutputFlag = True
            m_ActiveConnections = 0
            HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
            If Not HelpPath.Chars(HelpPath.Length - 1) = "\" Then HelpPath = HelpPath & "\"
            HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
            ' The server is not started inside Load; the timer's Tick starts it later and then
            ' turns itself off.
            If AutoStartConfig = True Then
                tmrAutoStart.Enabled = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' Cleanup runs whether loading succeeded or failed.
            If Not ServerInit Is Nothing Then
                ServerInit.Cleanup()
                ServerInit = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The flag is set before the base class handles the message, so a Closing event raised during
    ''' shutdown already sees it.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = CRServerForm.WM_QUERYENDSESSION Then
            systemShutdown = True
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Another instance matches only by the full path of its program (see ProgramPath), so a copy run
    ''' from another folder does not count. A process whose MainModule cannot be read throws and is skipped.
    ''' Returns Nothing when there is no match.
    ''' </summary>
    Public Function PrevInstance() As Process
        ' Remember this process to compare it with the others
        Dim currentProcess As Process = Process.GetCurrentProcess()
        ' Create variable to hold pointer to existing app instance.
        Dim previousInstance As Process = Nothing

        ' Any failure in listing processes ends the search with Nothing, so this copy keeps
        ' running.
        Try
            Dim processes As Process() = Process.GetProcesses()
            Dim i As Integer
            For i = 0 To processes.Length - 1
                Dim process As Process = processes(i)

                Try
                    ' The current process is skipped so it is never taken for an earlier copy.
                    If (process.Id <> currentProcess.Id) Then
                        If (process.MainModule Is Nothing = False) Then
                            If Not process.MainModule.FileName Is Nothing Then
                                ' Both sides go through ProgramPath, so under Mono two programs
                                ' that share the runtime executable are still told apart by their
                                ' .exe argument.
                                If (ProgramPath(process) = ProgramPath(currentProcess)) Then
                                    Return process
                                End If
                            End If
                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If

                Catch ex As Exception
                    Continue For
                End Try

            Next
        Catch ex As Exception
            Return previousInstance
        End Try
        Return previousInstance
    End Function

    ' The program a process runs. Under Mono the main module of every program is the runtime
    ' itself, so the program is the runtime with the first .exe on the process's command line;
    ' the runtime keeps a wrapper (xvfb-run, a shell) whose command line names the .exe from
    ' matching.
    Private Function ProgramPath(ByVal proc As Process) As String
        ' This file exists only where a /proc file system does; its arguments are separated by NUL
        ' characters. For a command line "mono\0/opt/app/CRServer.exe\0" the result is the runtime
        ' path, a space, then "/opt/app/CRServer.exe". Without the file, the main module path
        ' alone is returned.
        Dim cmdline As String = "/proc/" & proc.Id & "/cmdline"
        If System.IO.File.Exists(cmdline) Then
            For Each arg As String In System.IO.File.ReadAllText(cmdline).Split(Chr(0))
                If arg.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then Return proc.MainModule.FileName & " " & arg
            Next
        End If
        Return proc.MainModule.FileName
    End Function

    Private Sub StartService()
        Try
            ' The port must be 1025 to 65535. Non-numeric text makes CInt throw, and the Catch
            ' shows that error instead.
            If Trim(txtPort.Text) = "" Then
                MsgBox("You must enter a Port Number to listen on...")
                Exit Sub
            Else
                If CInt(Trim(txtPort.Text)) <= 1024 Or CInt(Trim(txtPort.Text)) > 65535 Then
                    MsgBox("Port Number must be between 1025 and 65535")
                    Exit Sub
                End If
            End If
            ' A second start while a listener exists does nothing.
            If MyListener Is Nothing Then
                MyCRServer = New CRKernel.CRServerObjects.CRServer
                Dim NewListener As New PelreTo.PririRia.SmartListener(MyCRServer, "PERSONAL")
                NewListener.ListenOn(CInt(txtPort.Text))
                ' MyListener is assigned only after ListenOn returns, so if listening throws it
                ' stays Nothing and StartServer restores the start image.
                MyListener = NewListener
            End If
        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Exclamation, "Error")
        Finally
        End Try
    End Sub

    Private Sub StopService()
        Try
            ' Close is called before the reference is dropped, so the port is released when
            ' stopping.
            If Not MyListener Is Nothing Then
                MyListener.Close()
                MyListener = Nothing
            End If
            If Not MyCRServer Is Nothing Then
                MyCRServer = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Exclamation, "Error")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every character counts as a number to Char.IsNumber; an empty string
    ''' gives True, as does any exception.
    ''' </summary>
    Private Function IsNumericValue(ByVal p As String) As Boolean
        Dim c As Char
        Try
            IsNumericValue = True
            For Each c In p
                If Not Char.IsNumber(c) Then
                    IsNumericValue = False
                    Exit For
                End If
            Next
        Catch
            IsNumericValue = True
        End Try
    End Function

    ''' <summary>
    ''' Shows the pressed image while the button is held, except when the server is already stopped.
    ''' </summary>
    Private Sub lblStop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblStop.MouseDown
        If Not lblStop.ImageIndex = STOPPED Then lblStop.ImageIndex = STOPDN
    End Sub

    Private Sub lblStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStop.Click
        StopServer()
    End Sub

    ''' <summary>
    ''' The stopped image acts as a guard, so clicking Stop again does nothing.
    ''' </summary>
    Private Sub StopServer()
        If Not lblStop.ImageIndex = STOPPED Then
            StopService()
            lblStop.ImageIndex = STOPPED
            lblRun.ImageIndex = STARTUP
            mnuStartStop.Text = "Start Personal Server"
        End If
    End Sub

    Private Sub lblRun_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblRun.MouseDown
        If Not lblRun.ImageIndex = RUNNING Then lblRun.ImageIndex = STARTDN
    End Sub

    Private Sub lblRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRun.Click
        StartServer()
    End Sub

    ''' <summary>
    ''' When StartService fails, only the run image is reset; the stop image and menu text keep
    ''' their stopped state.
    ''' </summary>
    Private Sub StartServer()
        If Not lblRun.ImageIndex = RUNNING Then
            StartService()
            If MyListener Is Nothing Then
                lblRun.ImageIndex = STARTUP
                Exit Sub
            End If
            lblRun.ImageIndex = RUNNING
            lblStop.ImageIndex = STOPUP
            mnuStartStop.Text = "Stop Personal Server"
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order: port, timeout, cache path. The first failure shows a message and
    ''' saves nothing.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim ServerInit As CRServerInit.CR.CRServerInitFile
        Dim intPort As Integer
        Try
            ' CInt runs before IsNumericValue, so text such as "abc" throws and reaches the outer
            ' Catch; IsNumericValue still rejects values CInt accepts, such as "80.0".
            intPort = CInt(txtPort.Text)
            If intPort <= 1024 Or intPort > 65535 Or IsNumericValue(txtPort.Text) = False Then
                MsgBox("Invalid Port Number: Port must be between 1025 and 65535. Data not saved.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Error")
                Exit Sub
            End If

            intPort = CInt(txtServerTimeout.Text)
            If intPort < 30 Or IsNumericValue(txtServerTimeout.Text) = False Then
                MsgBox("Server timeout cannot be less than 30 seconds. Data not saved.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Error")
                ' A timeout below 30 is reset to 30 in the box, but the user must press Save again
                ' to store it.
                txtServerTimeout.Text = "30"
                Exit Sub
            End If

            ' An empty cache path throws here and ends in the outer Catch with no save.
            If Not txtCachePath.Text.Chars(txtCachePath.Text.Length - 1) = "\" Then txtCachePath.Text = txtCachePath.Text & "\"

            If System.IO.Directory.Exists(txtCachePath.Text.Trim) = False Then
                ' Answering No still saves the path even though the folder does not exist.
                If MsgBox("The specified Cache Path does not exist. Create it?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Create Path?") = MsgBoxResult.Yes Then
                    Try
                        System.IO.Directory.CreateDirectory(txtCachePath.Text.Trim)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Error")
                        Exit Sub
                    End Try
                End If
            End If
            ' The settings are filled from the form fields only, not read from the file first,
            ' before being written.
            ServerInit = New CRServerInit.CR.CRServerInitFile
            ServerInit.ConfigSettings.CacheDirectory = txtCachePath.Text.Trim
            ServerInit.ConfigSettings.DefaultPort = txtPort.Text.Trim
            ServerInit.ConfigSettings.ServerTimeout = CInt(txtServerTimeout.Text.Trim)
            ServerInit.ConfigSettings.AutoStart = chkAutoStart.Checked
            ServerInit.WriteConfigFile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Error")
        Finally
            If Not ServerInit Is Nothing Then
                ServerInit.Cleanup()
                ServerInit = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Unless ExitApp is set or shutdown was flagged, the close is cancelled and the form goes to
    ''' the tray. When ExitApp is set, the listener is stopped first.
    ''' </summary>
    Private Sub CRServerForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If ExitApp = False Then
            ' The Server should not exit when the user selects close, instead just minimize and hide.
            If Not CRServerForm.systemShutdown Then
                Me.WindowState = FormWindowState.Minimized
                Me.Hide()
                ' Lets the hide take effect before the close is cancelled.
                System.Windows.Forms.Application.DoEvents()
                e.Cancel = True
            End If
        Else
            Try
                StopService()
            Catch

            Finally
                If Not MyListener Is Nothing Then
                    MyListener = Nothing
                End If
            End Try
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Setting ExitApp before Close makes the Closing handler allow the close.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ExitApp = True
        Me.Close()
    End Sub

    Private Sub mnuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProperties.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The menu text is the state test here: "Start Personal Server" means the server is stopped.
    ''' After a failed start the text stays unchanged.
    ''' </summary>
    Private Sub mnuStartStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStartStop.Click
        If mnuStartStop.Text = "Start Personal Server" Then
            StartServer()
            If Not MyListener Is Nothing Then mnuStartStop.Text = "Stop Personal Server"
        Else
            StopServer()
            mnuStartStop.Text = "Start Personal Server"
        End If
    End Sub

    ''' <summary>
    ''' Minimizing hides the form so only the tray icon stays; the tray double-click and the
    ''' Properties menu bring it back.
    ''' </summary>
    Private Sub CRServerForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Fires once: the Finally turns the timer off even if StartServer throws.
    ''' </summary>
    Private Sub tmrAutoStart_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAutoStart.Tick
        Try
            StartServer()
        Catch ex As Exception

        Finally
            tmrAutoStart.Enabled = False
        End Try
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub btnDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDir.Click
        'Opens Directory Browse dialog
        Try
            ' After a directory is chosen, a trailing backslash is added so the path matches the
            ' form that Save expects.
            Dim ft As New LanraTor.LanraTor.CRDirBrowser
            ft.Description = "Select a directory..."
            If ft.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txtCachePath.Text = ft.ReturnPath
                If Me.txtCachePath.Text.Chars(Me.txtCachePath.Text.Length - 1) <> "\" Then
                    Me.txtCachePath.Text = Me.txtCachePath.Text & "\"
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

End Class
