Imports PelreTo.PririRia
Imports PelreTo.CREvents

Partial Public Class CRServer
    Inherits PelreTo.PririRia.SmartConnection
    Implements PelreTo.PririRia.IServer
    Implements PelreTo.PririRia.IServerFactory

    Private m_ClientInfo As SoltaRixInfo

    ''' <summary>
    ''' Base directory of the running application, always ending in a backslash; every other path in
    ''' this class is built by appending to it.
    ''' </summary>
    Private StartupPath As String
    Private ConfFilesPath As String

    'Add for DBBuilder
    Private DBBuilderLocation As String
    ''' <summary>
    ''' Copied from the config settings in the constructor and passed unchanged to each client
    ''' through the connection object built in IServer_ConnectTo.
    ''' </summary>
    Private DBWatermarkLocation As String

    ''' <summary>
    ''' Prepares the folder layout, reads the init config file and loads the assembly and import
    ''' lists. Most steps sit in their own Try blocks, so one failing step does not stop the ones
    ''' after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim CRAssemblyFunctions As LanraTor.LanraTor.CRAssemblyFunctions = Nothing
        Dim CRServerInit As CRServerInit.CR.CRServerInitFile = Nothing
        Try
            StartupPath = AppDomain.CurrentDomain.BaseDirectory
            ' Adds a trailing backslash so plain concatenation works: a base of C:\App becomes
            ' C:\App\, giving C:\App\conf\ for the config folder.
            If StartupPath(StartupPath.Length - 1) <> "\" Then StartupPath &= "\"
            ConfFilesPath = StartupPath & "conf\"
            If System.IO.Directory.Exists(ConfFilesPath) = False Then
                Try
                    ' A failure to create the folder is ignored here, so later reads of Users.dat
                    ' and the other files in it may fail instead.
                    System.IO.Directory.CreateDirectory(ConfFilesPath)
                Catch
                End Try
            End If
            EDISchemasPath = StartupPath & "EDI\"
            If System.IO.Directory.Exists(EDISchemasPath) = False Then
                Try
                    System.IO.Directory.CreateDirectory(EDISchemasPath)
                Catch
                End Try
            End If
            CRServerInit = New CRServerInit.CR.CRServerInitFile
            CRServerInit.ReadConfigfile()
            CacheFilesPath = CRServerInit.ConfigSettings.CacheDirectory

            ' An empty or whitespace-only cache setting falls back to StartupPath\Cache\ and is
            ' written back, so later starts read the same folder from the config file.
            If CacheFilesPath.Trim = "" Then
                CacheFilesPath = StartupPath & "Cache\"
                CRServerInit.ConfigSettings.CacheDirectory = CacheFilesPath
                CRServerInit.WriteConfigFile()
            End If


            If System.IO.Directory.Exists(CacheFilesPath) = False Then
                Try
                    System.IO.Directory.CreateDirectory(CacheFilesPath)
                Catch
                End Try
            End If

            'Default Temp Path to CR Temp Dir
            TempFilesPath = StartupPath & "Temp\"
            If System.IO.Directory.Exists(TempFilesPath) = False Then
                Try
                    System.IO.Directory.CreateDirectory(TempFilesPath)
                Catch
                End Try
            End If

            'Add for DBBuilder
            If Not CRServerInit Is Nothing Then
                ' DBBuilder settings are only copied when the settings object exists; otherwise
                ' both locations stay Nothing and are sent that way to clients.
                If Not CRServerInit.ConfigSettings Is Nothing Then
                    DBBuilderLocation = CRServerInit.ConfigSettings.DBBuilderLocation
                    DBWatermarkLocation = CRServerInit.ConfigSettings.DBWatermarkLocation
                End If
            End If

            ' The three data files in the conf folder back the user and role data that
            ' IServer_ConnectTo sends to every client.
            UserRoleFunctions = New DralaVio.LanraTor.DranoZoFunctions(ConfFilesPath & "Users.dat", ConfFilesPath & "Roles.dat", ConfFilesPath & "UserRoles.dat")
            ' A new CRAssemblies.xml is only created when none exists, so an existing file is
            ' never replaced. The helper is cleaned up in Finally whether or not creation
            ' succeeds.
            If IO.File.Exists(StartupPath & "CRAssemblies.xml") = False Then
                Try
                    CRAssemblyFunctions = New LanraTor.LanraTor.CRAssemblyFunctions(StartupPath & "CRAssemblies.xml", 30)
                    CRAssemblyFunctions.CreateNew(StartupPath)
                Catch
                Finally
                    If Not CRAssemblyFunctions Is Nothing Then
                        CRAssemblyFunctions.Cleanup()
                        CRAssemblyFunctions = Nothing
                    End If
                End Try
            End If

            Dim Domains As LanraTor.LanraTor.Server_ApplicationDomainFunctions
            Dim funImportInit As LanraTor.LanraTor.CRImportFunctions = Nothing

            'Load CRImports.xml file
            Try
                ' Import loading errors are swallowed; Finally still calls Cleanup whenever the
                ' helper was constructed.
                funImportInit = New LanraTor.LanraTor.CRImportFunctions(StartupPath & "CRImports.xml", 3)

                funImportInit.LoadImports()
            Catch Ex As Exception
            Finally
                If Not funImportInit Is Nothing Then
                    funImportInit.Cleanup()
                End If
                funImportInit = Nothing
            End Try

            'Clear Odd Error rows - because msaccess odbc connections create extra rows in odbcreferences table - BUG 15194
            Try
                CleanupOldODBCReferences()
            Catch ex As Exception
            End Try

            'Create app domains in separate procedure
            Try
                ' The instance is set to Nothing in Finally right after construction, so only the
                ' constructor's own work has any effect.
                Domains = New LanraTor.LanraTor.Server_ApplicationDomainFunctions
            Catch Ex As Exception
            Finally
                Domains = Nothing
            End Try
        Catch ex As Exception
            ' Runs if any earlier step threw before UserRoleFunctions was assigned.
            ' IServer_ConnectTo dereferences it, so one more attempt is made here.
            If UserRoleFunctions Is Nothing Then
                Try
                    UserRoleFunctions = New DralaVio.LanraTor.DranoZoFunctions(ConfFilesPath & "Users.dat", ConfFilesPath & "Roles.dat", ConfFilesPath & "UserRoles.dat")
                Catch
                End Try
            End If
        Finally
            ' The config file helper is released on every path, including after an exception.
            If Not CRServerInit Is Nothing Then
                CRServerInit.Cleanup()
                CRServerInit = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Builds the message, then the inner exception's message in brackets, then the stack trace
    ''' after a blank line. An Ex with message Timeout, inner message Socket closed and trace T
    ''' gives Timeout CRLF [Socket closed] CRLF CRLF T. A Nothing Ex yields an empty string.
    ''' </summary>
    Public Function FormatEx(ByVal Ex As Exception) As String
        Try
            Dim CRLF As String = Chr(13) & Chr(10)
            Dim FormattedString As String = ""
            If Not Ex Is Nothing Then
                If Not Ex.Message Is Nothing Then
                    FormattedString = Ex.Message
                End If
                If Not Ex.InnerException Is Nothing Then
                    FormattedString &= CRLF & " [" & Ex.InnerException.Message & "]"
                End If
                If Not Ex.StackTrace Is Nothing Then
                    FormattedString &= CRLF & CRLF & Ex.StackTrace
                End If
            End If
            Return FormattedString
        Catch
            ' If formatting itself throws, only the bare message or a fixed text is returned.
            If Not Ex Is Nothing Then
                If Not Ex.Message Is Nothing Then
                    Return Ex.Message
                Else
                    Return "Exception.Message Is Null"
                End If
            Else
                Return "Exception Is Null"
            End If
        End Try
    End Function

    Private m_ServerType As String = ""
    ''' <summary>
    ''' The property setter and IServer_SetServerType both write m_ServerType, so either one sets
    ''' the value that IServer_ConnectTo copies into each connection object.
    ''' </summary>
    Public Property ServerType() As String Implements IServer.ServerType
        Get
            Return m_ServerType
        End Get
        Set(ByVal Value As String)
            m_ServerType = Value
        End Set
    End Property

    Private Sub IServer_SetServerType(ByVal TheServerType As String) Implements IServer.SetServerType
        m_ServerType = TheServerType
    End Sub


    ''' <summary>
    ''' Per-client handshake. The socket is bound first, then a MESSAGE command carrying Client
    ''' Connected is sent, then a SENDCLIENTINFO command carrying paths, app domains, user and role
    ''' data, server type and assemblies.
    ''' </summary>
    Private Sub IServer_ConnectTo(ByVal client As System.Net.Sockets.TcpClient) Implements IServer.ConnectTo
        Dim CRAssemblyFunctions As LanraTor.LanraTor.CRAssemblyFunctions = Nothing
        Dim AppDomainFunctions As LanraTor.LanraTor.Server_ApplicationDomainFunctions
        Dim procl As New CRProcessCommand("MESSAGE", CRProcessCommand.CRCommandState.wait)
        Dim cmd As New CRProcessCommand("SENDCLIENTINFO", CRProcessCommand.CRCommandState.wait)
        Dim ConnectionObject As LanraTor.LanraTor.CRConnObject

        Dim simpleMsg As New CRSimpleMessage("Client Connected")
        Try
            procl.ObjectToProcess = simpleMsg

            ' This must run before the first Send, because both commands go out over this client.
            ConnectTo(client)

            Send(procl)
            Dim StartupPath As String
            StartupPath = AppDomain.CurrentDomain.BaseDirectory
            If StartupPath(StartupPath.Length - 1) <> "\" Then StartupPath &= "\"

            AppDomainFunctions = New LanraTor.LanraTor.Server_ApplicationDomainFunctions
            ' The app domain file is read again for every connection, so a client gets its
            ' contents as they are at connect time.
            AppDomainFunctions.ReadAppDomainFile()
            ConnectionObject = New LanraTor.LanraTor.CRConnObject
            ConnectionObject.ServerPath = StartupPath
            ConnectionObject.ServerTempPath = TempFilesPath
            ConnectionObject.ServerCachePath = CacheFilesPath
            ConnectionObject.AppDomains = AppDomainFunctions.AppDomains
            ConnectionObject.UserRoles = UserRoleFunctions.GetAllUserAndRoleData
            ConnectionObject.ServerType = m_ServerType
            'Add for DBBuilder
            ConnectionObject.DBBuilderLocation = DBBuilderLocation
            ConnectionObject.DBWatermarkLocation = DBWatermarkLocation

            Try
                ' An assembly loading failure leaves VISAssemblies as Nothing, but the connection
                ' object is still sent.
                CRAssemblyFunctions = New LanraTor.LanraTor.CRAssemblyFunctions(StartupPath & "CRAssemblies.xml", 5)
                CRAssemblyFunctions.LoadAssemblies()
                If Not CRAssemblyFunctions.AssemblyCollection Is Nothing Then
                    ConnectionObject.VISAssemblies = CRAssemblyFunctions.AssemblyCollection
                End If
            Catch Ex As Exception
                ConnectionObject.VISAssemblies = Nothing
            Finally
                If Not CRAssemblyFunctions Is Nothing Then
                    CRAssemblyFunctions.Cleanup()
                    CRAssemblyFunctions = Nothing
                End If
            End Try
            cmd.ObjectToProcess = ConnectionObject
            Send(cmd)

        Catch ex As Exception
            ' Any failure in the handshake, including in the first Send, is reported through
            ' CRServer_SendError with the formatted exception text.
            CRServer_SendError(FormatEx(ex), PelreToErrors.CR_SendAppDomains, "ProcessRequestAppDomainList", "Return of AppDomains Array", "")
        Finally
            'Cleanup Connection Object
            AppDomainFunctions = Nothing
            ConnectionObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Disconnects first, then takes this instance out of SmartListener.
    ''' </summary>
    Public Sub Close() Implements IServer.Close
        Disconnect()
        SmartListener.Remove(Me)
    End Sub

    ''' <summary>
    ''' Each call returns a fresh instance, and each one runs the full constructor: folder checks,
    ''' config read and import loading.
    ''' </summary>
    Private Function IServerFactory_GetServer() As IServer Implements IServerFactory.GetServer
        Return New CRServer
    End Function

End Class
