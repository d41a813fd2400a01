Imports System.ServiceProcess
Imports System
Imports CRServerInit

Public Class Main

    Private Const STARTUP As Integer = 0
    Private Const STARTDN As Integer = 1
    Private Const STOPUP As Integer = 2
    Private Const STOPDN As Integer = 3
    Private Const RUNNING As Integer = 4
    Private Const STOPPED As Integer = 5
    Private Const SWIDTH As Integer = 484
    Private Const SHEIGHTUP As Integer = 160
    Private Const sHEIGHTDN As Integer = 260

    Private HelpPath As String
    Private ServiceCallFailed As Boolean

    Public Declare Function ShowWindow Lib "user32.dll" ( _
        ByVal hwnd As IntPtr, _
        ByVal nCmdShow As Integer) As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ' Load sets the form to fixed sizes, so the controls keep their designer places.
        Me.AutoScale = False

    End Sub

    <STAThread()> _
    Shared Sub Main()
        Application.Run(New Main())
    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cfg As cr.CRServerInitFile
        Try
            Dim p As Process
            p = PrevInstance()
            ' Application.Exit does not return from this handler, so the rest of Load still runs
            ' before this copy closes.
            If Not (p Is Nothing) Then
                ' 1 is SW_SHOWNORMAL, which restores a minimized window before it is activated.
                Try
                    ShowWindow(p.MainWindowHandle, 1)
                    AppActivate(p.Id)
                Finally
                    Application.Exit()
                End Try
            End If
        Catch ex As Exception
        End Try
        Me.Width = SWIDTH
        Me.Height = SHEIGHTUP
        Me.btnConfigure.Text = "Configure  >>"

        Try
            ' A failure here only leaves the button at its designer text of "Start".
            CheckServiceStatus()
        Catch ex As Exception
            'Flow continues if error on initial check of service status
        End Try

        Try
            cfg = New cr.CRServerInitFile
            cfg.ReadConfigfile()
            Me.txtCachePath.Text = cfg.ConfigSettings.CacheDirectory
            Me.txtPort.Text = cfg.ConfigSettings.DefaultPort
            Me.txtServerTimeout.Text = cfg.ConfigSettings.ServerTimeout
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' Cleanup runs even if reading the file failed.
            If Not (cfg Is Nothing) Then
                cfg.Cleanup()
                cfg = Nothing
            End If
        End Try

        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Help file is looked up beside the executable, and the trailing backslash is added only
        ' when it is missing.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then HelpPath += "\"
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

    End Sub

    ' return process of instance of this executable or nothing if no other instances
    Public Function PrevInstance() As Process
        ' Matches on the full path of the program (see ProgramPath), so a copy started from another
        ' folder is not found. Returns the first match.
        Dim me_proc As Process = Process.GetCurrentProcess
        Dim proc As Process
        Dim otherproc As Process = Nothing

        Try
            For Each proc In Process.GetProcesses
                Try
                    If proc.Id <> me_proc.Id Then
                        ' Reading MainModule throws for processes this account cannot open; the
                        ' inner catch skips them.
                        If Not (proc.MainModule Is Nothing) Then
                            If Not (proc.MainModule.FileName Is Nothing) Then
                                If ProgramPath(proc) = ProgramPath(me_proc) Then
                                    ' comparing the full names may not work right if two exe's have the same filename in different directories
                                    otherproc = proc
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' ignore processes we don't have access to
                End Try
            Next
        Catch ex As Exception
        End Try
        If otherproc Is Nothing Then
            Return Nothing
        Else
            Return otherproc
        End If
    End Function

    ' The program a process runs. Under Mono the main module of every program is the runtime
    ' itself, so the program is the runtime with the first .exe on the process's command line;
    ' the runtime keeps a wrapper (xvfb-run, a shell) whose command line names the .exe from
    ' matching.
    Private Function ProgramPath(ByVal proc As Process) As String
        Dim cmdline As String = "/proc/" & proc.Id & "/cmdline"
        If System.IO.File.Exists(cmdline) Then
            For Each arg As String In System.IO.File.ReadAllText(cmdline).Split(Chr(0))
                If arg.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then Return proc.MainModule.FileName & " " & arg
            Next
        End If
        Return proc.MainModule.FileName
    End Function

    ' In the Finally blocks below Dispose (which closes the controller) is used, because Close
    ' throws where service control is not implemented (Mono) and would end the program.
    Private Sub CheckServiceStatus()
        Dim svc As ServiceController
        Try
            svc = New ServiceController("ValtaTec Integration Studio - Server")
            If Not (svc Is Nothing) Then
                ' Any state other than Stopped, including the pending states, shows "Stop".
                If svc.Status = ServiceControllerStatus.Stopped Then
                    Me.btnStartStop.Text = "Start"
                Else
                    Me.btnStartStop.Text = "Stop"
                End If
                svc.Close()
                svc = Nothing
            End If
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If Not (svc Is Nothing) Then
                svc.Dispose()
                svc = Nothing
            End If
        End Try
    End Sub

    Private Sub StartService()
        'Starts the Core Windows Service
        Dim svc As ServiceController
        Try
            svc = New ServiceController("ValtaTec Integration Studio - Server")
            If Not (svc Is Nothing) Then
                ' Start is skipped when the service is already running or starting, because
                ' ServiceController.Start throws on a running service. It does not wait for the
                ' service to reach Running.
                If svc.Status <> ServiceControllerStatus.Running And svc.Status <> ServiceControllerStatus.StartPending Then
                    svc.Start()
                End If
                svc.Close()
                svc = Nothing
            End If
            ' The scheduler is started only after the server step; if the server step throws, the
            ' scheduler is left alone.
            StartSchedulerService()             'Start the Scheduler Windows Service
            Exit Sub
        Catch ex As Exception
            ServiceCallFailed = True
            MsgBox(ProcessException(ex, "StartServices"), MsgBoxStyle.Exclamation, "Error")
        Finally
            If Not (svc Is Nothing) Then
                svc.Dispose()
                svc = Nothing
            End If
        End Try
    End Sub

    Private Sub StopService()
        'Stop the Core Windows Service
        Dim svc As ServiceController
        Try
            svc = New ServiceController("ValtaTec Integration Studio - Server")
            If Not (svc Is Nothing) Then
                If svc.Status <> ServiceControllerStatus.Stopped And svc.Status <> ServiceControllerStatus.StopPending Then
                    svc.Stop()
                End If
                svc.Close()
                svc = Nothing
            End If
            ' The server is stopped first and then the scheduler, the reverse of the start order.
            StopSchedulerService()          'Stop the Scheduler Windows Service
            Exit Sub
        Catch ex As Exception
            ServiceCallFailed = True
            MsgBox(ProcessException(ex, "StopServices"), MsgBoxStyle.Exclamation, "Error")
        Finally
            If Not (svc Is Nothing) Then
                svc.Dispose()
                svc = Nothing
            End If
        End Try
    End Sub

    Private Sub StartSchedulerService()
        'Starts the Scheduler Windows Service
        Dim svc As ServiceController
        Dim sMessage As String
        Try
            svc = New ServiceController("ValtaTec Integration Studio - Scheduler")
            If Not (svc Is Nothing) Then
                If svc.Status <> ServiceControllerStatus.Running And svc.Status <> ServiceControllerStatus.StartPending Then
                    svc.Start()
                End If
                svc.Close()
                svc = Nothing
            End If
            Exit Sub
        Catch ex As Exception
            sMessage = ProcessException(ex, "StartSchedulerService")
            MsgBox(sMessage)
        Finally
            If Not (svc Is Nothing) Then
                svc.Dispose()
                svc = Nothing
            End If
        End Try
    End Sub

    Private Sub StopSchedulerService()
        'Stops the Scheduler Windows Service
        Dim svc As ServiceController
        Dim sMessage As String
        Try
            svc = New ServiceController("ValtaTec Integration Studio - Scheduler")
            If Not (svc Is Nothing) Then
                If svc.Status <> ServiceControllerStatus.Stopped And svc.Status <> ServiceControllerStatus.StopPending Then
                    svc.Stop()
                End If
                svc.Close()
                svc = Nothing
            End If
            Exit Sub
        Catch ex As Exception
            sMessage = ProcessException(ex, "StopSchedulerService")
            MsgBox(sMessage)
        Finally
            If Not (svc Is Nothing) Then
                svc.Dispose()
                svc = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for an empty string. Char.IsNumber also accepts digits from other scripts, so
    ''' True does not guarantee that CType will parse the text.
    ''' </summary>
    Private Function IsNumericValue(ByVal p As String) As Boolean
        Try
            Dim c As Char
            Dim ct As CharEnumerator
            IsNumericValue = True
            ct = p.GetEnumerator
            Do While ct.MoveNext
                c = ct.Current
                If Not Char.IsNumber(c) Then
                    IsNumericValue = False
                    Exit Function
                End If
            Loop
        Catch ex As Exception
            IsNumericValue = True
        End Try
    End Function

    ''' <summary>
    ''' Builds one message from the exception, its inner message, the caller tag and the stack
    ''' trace, each on a new line. Returns Nothing when Ex is Nothing.
    ''' </summary>
    Private Function ProcessException(ByVal Ex As Exception, ByVal udf As String) As String
        Dim sMessage As String
        Dim sNEC As String = Chr(13) & Chr(10)

        If Not (Ex Is Nothing) Then

            ' basic message from last exception
            sMessage = Ex.Message

            ' add inner exception data
            If Not (Ex.InnerException Is Nothing) Then
                sMessage = sMessage & sNEC & " [" & Ex.InnerException.Message & "]"
            End If

            ' add user-defined message
            If Not (udf Is Nothing) Then
                sMessage = sMessage & sNEC & udf
            End If

            ' add stacktrace
            If Not (Ex.StackTrace Is Nothing) Then
                sMessage = sMessage & sNEC & sNEC & Ex.StackTrace
            End If

        End If

        Return sMessage
    End Function

    Private Sub btnConfigure_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigure.Click
        ' Mode is read from the exact form height, so the two height constants must stay distinct
        ' and match what Load sets.
        If Me.Height = SHEIGHTUP Then
            'Switch to Configure mode
            Me.Width = SWIDTH
            Me.Height = sHEIGHTDN
            Me.btnConfigure.Text = "Configure  <<"
        ElseIf Me.Height = sHEIGHTDN Then
            'Launch Main mode
            Me.Width = SWIDTH
            Me.Height = SHEIGHTUP
            Me.btnConfigure.Text = "Configure  >>"
        End If
    End Sub

    Private Sub btnSave_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'Writes Configuration Data and Applies changes
        Dim iCheck As Integer
        Dim cfg As cr.CRServerInitFile
        Try
            'Check for Port Number between 1025 and 65535
            iCheck = CType(Me.txtPort.Text, Integer)
            ' CType runs first, so text it cannot convert throws and lands in the catch at the
            ' end. IsNumericValue then rejects text CType accepts, such as "+2000" or " 2000". Or
            ' does not short-circuit, so every check runs.
            If iCheck <= 1024 Or iCheck > 65535 Or Not IsNumericValue(Me.txtPort.Text) Then
                'Not a valid IP Port Number
                MsgBox("Invalid Port Number: Port must be between 1025 and 65535. Data not saved.", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End If

            iCheck = CType(Me.txtServerTimeout.Text, Integer)
            If iCheck < 30 Or Not IsNumericValue(Me.txtServerTimeout.Text) Then
                MsgBox("Server timeout cannot be less than 30 seconds. Data not saved.", MsgBoxStyle.Exclamation, "Error")
                ' The field is reset to the minimum, but the user must press Save again to write
                ' it.
                Me.txtServerTimeout.Text = "30"
                Exit Sub
            End If

            ' Empty text makes Chars(-1) throw, which ends in the catch below, so nothing is
            ' written.
            If Me.txtCachePath.Text.Chars(Me.txtCachePath.Text.Length - 1) <> "\" Then
                Me.txtCachePath.Text = Me.txtCachePath.Text & "\"
            End If

            'Check for Cache Directory
            If System.IO.Directory.Exists(Me.txtCachePath.Text.Trim) = False Then
                ' Answering No does not stop the save; the path is still written as entered.
                If MsgBox("The specified Cache Path does not exist. Create it?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Create Path?") = MsgBoxResult.Yes Then
                    Try
                        System.IO.Directory.CreateDirectory(Me.txtCachePath.Text.Trim)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
                        Exit Sub
                    End Try
                End If
            End If

            ' now we will write the changes
            cfg = New cr.CRServerInitFile
            cfg.ConfigSettings.CacheDirectory = Me.txtCachePath.Text.Trim
            cfg.ConfigSettings.DefaultPort = Me.txtPort.Text.Trim
            ' Timeout is stored as an integer, while the port is stored as trimmed text.
            cfg.ConfigSettings.ServerTimeout = CType(Me.txtServerTimeout.Text.Trim, Integer)
            cfg.WriteConfigFile()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "Save"), MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        Finally
            If Not (cfg Is Nothing) Then
                cfg.Cleanup()
                cfg = Nothing
            End If
        End Try
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        'Toggle Services On and Off 
        If Me.btnStartStop.Text = "Start" Then
            ' The text flips only if the call did not fail; StartService reports its own errors
            ' and sets ServiceCallFailed.
            ServiceCallFailed = False
            StartService()
            If Not ServiceCallFailed Then Me.btnStartStop.Text = "Stop"
        ElseIf Me.btnStartStop.Text = "Stop" Then
            ServiceCallFailed = False
            StopService()
            If Not ServiceCallFailed Then Me.btnStartStop.Text = "Start"
        End If
    End Sub

    Private Sub btnDir_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDir.Click
        'Opens Directory Browse dialog
        Try
            Dim ft As New LanraTor.LanraTor.CRDirBrowser
            ft.Description = "Select a directory..."
            If ft.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txtCachePath.Text = ft.ReturnPath
                ' Keeps the trailing backslash that Save also enforces.
                If Me.txtCachePath.Text.Chars(Me.txtCachePath.Text.Length - 1) <> "\" Then
                    Me.txtCachePath.Text = Me.txtCachePath.Text & "\"
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

End Class
