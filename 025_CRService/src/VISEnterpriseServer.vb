' Runs a Windows service that prepares working folders, reads server settings and starts a network
' listener. Main hands the service to the service control manager, which then calls OnStart and
' OnStop. OnStart creates the Temp and Cache folders under the program folder and loads the port,
' cache path and timeout from the init file, or falls back to defaults. It then deletes leftover
' Temp files, records the host name and address, checks the port and starts SmartListener on it.
' OnStop closes that listener, and both paths format failures through ProcessException before
' writing them to the Application event log.
Imports System
Imports System.Threading
Imports System.Diagnostics
Imports System.IO
Imports System.ServiceProcess
Imports System.Net
Imports System.Configuration.Install
Imports System.Xml
Public Class VISEnterpriseServer
    Inherits System.ServiceProcess.ServiceBase
    ''' <summary>
    ''' Declared WithEvents so this class can handle its events; it is assigned in OnStart just
    ''' before the listener is created.
    ''' </summary>
    Private WithEvents MyCRServer As CRKernel.CRServerObjects.CRServer
#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'UserService overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' Only one service is hosted in this process, so the array holds a single instance.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New VISEnterpriseServer}

        ' Run blocks while the service runs, and the service control manager drives OnStart and
        ' OnStop on that instance.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.EventLog1 = New System.Diagnostics.EventLog
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'EventLog1
        '
        Me.EventLog1.Log = "Application"
        Me.EventLog1.Source = "VISEnterpriseServer"
        '
        'VISEnterpriseServer
        '
        Me.ServiceName = "VISEnterpriseServer"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region
    ''' <summary>
    ''' Created in OnStart once the port passes its checks, and closed and released in OnStop.
    ''' </summary>
    Private MyListener As PelreTo.PririRia.SmartListener
    Private m_ActiveConnections As Integer
    Private m_HostDNS As String
    Private m_HostIP As String
    ''' <summary>
    ''' Kept as text as read from the init file; it is trimmed and converted with CInt only when it
    ''' is checked and used.
    ''' </summary>
    Private m_Port As String
    ''' <summary>
    ''' Set from the init file or to 600 by default; here it is only written into the startup log
    ''' entry.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    ''' <summary>
    ''' Every startup failure, including a missing or bad port, ends in the outer Catch, is logged
    ''' and is thrown again, so the service reports a failed start when nothing is listening.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Try
            Try
                ' Each event log write has its own Try, so a failure to write the log cannot abort
                ' startup.
                EventLog1.WriteEntry("Starting VISEnterpriseServer Service on " & Now.ToString)
            Catch Ex As Exception
                Dim strEx As String = ""
            Finally
                Dim strEx As String = ""
            End Try

            Dim strAppPath As String
            strAppPath = AppDomain.CurrentDomain.BaseDirectory
            ' Adds a trailing backslash so folder names can be appended: a base of C:\Svc becomes
            ' C:\Svc\, which gives C:\Svc\Temp\ and C:\Svc\Cache\.
            If Not (strAppPath.Chars(strAppPath.Length - 1) = "\") Then
                strAppPath = strAppPath & "\"
            End If

            Dim str1 As String
            Dim strTempPath As String
            strTempPath = strAppPath & "Temp\"
            str1 = strAppPath & "Cache\"

            If Not Directory.Exists(strTempPath) Then
                System.IO.Directory.CreateDirectory(strTempPath)
            End If
            If Not System.IO.Directory.Exists(str1) Then
                System.IO.Directory.CreateDirectory(str1)
            End If
            Dim pServerInit As New CRServerInit.CR.CRServerInitFile()

            Dim pCRInit As CRServerInit.CR.CRInit
            ' When the init file is read, its cache directory, port and timeout are used and
            ' echoed to the log; otherwise port 7570 and a 600 second timeout apply.
            If pServerInit.ReadConfigfile Then
                pCRInit = pServerInit.ConfigSettings

                ' From here str1 holds the configured cache path instead of the Cache folder built
                ' above; later it is reused for error text.
                str1 = pCRInit.CacheDirectory
                m_Port = pCRInit.DefaultPort
                m_ServerWaitTime = pCRInit.ServerTimeout
                Dim str As String
                str = "VISEnterpriseServer found CRServerInit.xml file: " & vbCr & vbLf
                str &= "Port: " & m_Port & vbCr & vbLf
                str &= "CachePath: " & str1 & vbCr & vbLf
                str &= "Server Timeout: " & CStr(m_ServerWaitTime)
                Try
                    EventLog1.WriteEntry(str)
                Catch Ex As Exception
                    Dim strEx As String = ""
                Finally
                    Dim strEx As String = ""
                End Try
            Else
                str1 = pServerInit.ConfigSettings.GetDefaultCacheDirectory
                m_Port = "7570"
                m_ServerWaitTime = 10 * 60 'Wait 10 Minutes For A Command To Finish
                Try
                    EventLog1.WriteEntry("Unable to access CRServerInit.xml file, using defaults (port 7570)")
                Catch Ex As Exception
                    Dim strEx As String = ""
                Finally
                    Dim strEx As String = ""
                End Try
            End If
            ' The init reader is released as soon as its values are copied, before any network
            ' work starts.
            If Not pServerInit Is Nothing Then
                pServerInit.Cleanup()
                pServerInit = Nothing
            End If

            Dim pDirInfo As PelreTo.PririRia.CRServerDirectoryInfo
            pDirInfo = New PelreTo.PririRia.CRServerDirectoryInfo(strTempPath)
            ' Files that ServerFiles lists in Temp are removed; each delete has its own empty
            ' Catch, so a locked or missing file is skipped and startup continues.
            If (Not pDirInfo Is Nothing) AndAlso (Not pDirInfo.ServerFiles Is Nothing) Then
                For Each pFile As FileInfo In pDirInfo.ServerFiles
                    Try
                        If Not pFile Is Nothing Then
                            File.Delete(pFile.FullName)
                        End If
                    Catch
                    End Try
                Next
            End If
            ' The host name is upper-cased, so myhost becomes MYHOST; both host values are
            ' gathered before the port is checked.
            m_HostDNS = UCase(Dns.GetHostName)
            m_HostIP = Dns.GetHostByName(Dns.GetHostName).AddressList(0).ToString() 'Finds the IP of the first NIC

            m_ActiveConnections = 0
            ' Clearing the listener here means the check before listening always finds Nothing and
            ' builds a new one.
            MyListener = Nothing

            ' The blank check comes first, so an empty port gives a clear message instead of a
            ' conversion error from CInt below.
            If Trim(m_Port) = "" Then
                str1 = "Port is null or empty. VISEnterpriseServer requires a port to run on."
                Try
                    EventLog1.WriteEntry(str1)
                Catch Ex As Exception
                    Dim strEx As String = ""
                Finally
                    Dim strEx As String = ""
                End Try
                Throw New Exception(str1)
            End If

            ' Ports of 1024 and below are rejected; for example 7570 passes and 1024 fails.
            If (CInt(Trim(m_Port))) <= 1024 Or (CInt(Trim(m_Port))) > 65335 Then
                str1 = "VISEnterpriseServer: Port Number must be between 1025 and 65335"
                Try
                    EventLog1.WriteEntry(str1)
                Catch Ex As Exception
                    Dim strEx As String = ""
                Finally
                    Dim strEx As String = ""
                End Try
                Throw New Exception(str1)
            End If

            If MyListener Is Nothing Then
                MyCRServer = New CRKernel.CRServerObjects.CRServer
                ' The listener is given a new CRServer and the label ENTERPRISE; ListenOn binds it
                ' to the checked port, and the success entry is logged only after that call
                ' returns.
                MyListener = New PelreTo.PririRia.SmartListener(New CRKernel.CRServerObjects.CRServer(), "ENTERPRISE")
                MyListener.ListenOn(CInt(m_Port))
                Try
                    EventLog1.WriteEntry("VISEnterpriseServer now listening on Port: " & m_Port & " - " & Now.ToString)
                Catch Ex As Exception
                    Dim strEx As String = ""
                Finally
                    Dim strEx As String = ""
                End Try
            End If
        Catch Ex As Exception
            Dim strMessage As String
            strMessage = "VISEnterpriseServer Exception" & vbCrLf
            strMessage &= ProcessException(Ex, "VISEnterpriseServer On Startup")
            Try
                EventLog1.WriteEntry(strMessage)
            Catch ex2 As Exception
                Dim strEx As String = ""
            Finally
                Dim strEx As String = ""
            End Try
            ' Throw with no argument rethrows the original exception with its stack trace.
            Throw
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        Try
            If MyListener IsNot Nothing Then
                ' Close is called only when a listener exists, since a failed start can leave it
                ' unset.
                MyListener.Close()
                MyListener = Nothing
            End If
        Catch Ex As Exception
            Dim strMessage As String
            strMessage = "VISEnterpriseServer Exception" & vbCrLf
            strMessage &= ProcessException(Ex, "VISEnterpriseServer On Stop")
            Try
                EventLog1.WriteEntry(strMessage)
            Catch ex2 As Exception
                Dim strEx As String = ""
            Finally
                Dim strEx As String = ""
            End Try
        Finally
            ' Clearing the reference here as well drops the listener even when Close threw.
            MyListener = Nothing
        End Try
    End Sub

    Private Function ProcessException(ByVal Ex As Exception, ByVal udf As String) As String
        'assumes called in a catch block
        Dim Result As String
        Dim strCRLF As String
        strCRLF = vbCrLf
        If Ex Is Nothing Then Return Result
        ' Parts are joined with CRLF: the message, the inner message in brackets, the caller's
        ' label, then a blank line and the stack trace. For example, message Bad port with label
        ' VISEnterpriseServer On Startup gives those two lines, then the trace.
        Result = Ex.Message
        If Not (Ex.InnerException Is Nothing) Then Result = Result & strCRLF & " [" & Ex.InnerException.Message & "]"
        If Not (udf Is Nothing) Then Result = Result & strCRLF & udf
        If Not (Ex.StackTrace Is Nothing) Then Result = Result & strCRLF & strCRLF & Ex.StackTrace
        Return Result
    End Function

End Class
