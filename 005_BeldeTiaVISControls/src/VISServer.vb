Public Class VISServer
    Private m_DranoZos As DralaVio.LanraTor.CRUsersAndRoleData ' Roles and Users
    Private m_CRCurrentRoles As ArrayList ' Roles for current user.
    Private m_AppDomains() As LanraTor.LanraTor.CRApplicationDomain

    Private m_Server As VISServerInterface

    Private m_Username As String
    Private m_Password As String

    Private m_ServerName As String
    Private m_Port As String
    Private m_IsConnected As Boolean = False
    Private m_ServerTimeout As Integer

    Public Sub New()
        m_Username = ""
        m_Password = ""
        m_ServerName = ""
        m_Port = "7570"
        m_ServerTimeout = 600
    End Sub

    Public Sub New(ByVal Server As String, ByVal Port As String, ByVal UserName As String, ByVal Password As String)
        m_Username = UserName
        m_Password = Password
        m_ServerName = Server
        m_Port = Port
        m_ServerTimeout = 600
    End Sub

    Public Sub New(ByVal Server As String, ByVal UserName As String, ByVal Password As String)
        m_Username = UserName
        m_Password = Password
        m_ServerName = Server
        m_Port = "7570"
        m_ServerTimeout = 600
    End Sub

#Region " Properties of this object..."

    ''' <summary>
    ''' Set or retrieve the Username property.
    ''' </summary>
    Public Property [UserName]() As String
        Get
            Return m_Username
        End Get
        Set(ByVal Value As String)
            m_Username = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or retrieve the Password property.
    ''' </summary>
    Public Property [Password]() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or retrieve the ServerName property.
    ''' </summary>
    Public Property [ServerName]() As String
        Get
            Return m_ServerName
        End Get
        Set(ByVal Value As String)
            m_ServerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or retrieve the Port property.
    ''' </summary>
    Public Property [Port]() As String
        Get
            Return m_Port
        End Get
        Set(ByVal Value As String)
            m_Port = Value
        End Set
    End Property

    ''' <summary>
    ''' Retrieve the IsConnected property.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return m_IsConnected
        End Get
    End Property

    ''' <summary>
    ''' Set or return the Timeout property.
    ''' </summary>
    ''' <remarks>
    '''   The timeout value is in seconds
    ''' </remarks>
    Public Property [ServerTimeout]() As Integer
        Get
            Return m_ServerTimeout
        End Get
        Set(ByVal Value As Integer)
            m_ServerTimeout = Value
        End Set
    End Property

#End Region

#Region " Methods of this object ... "

    ''' <summary>
    ''' Establishes a connection to the VIS Server process.
    ''' </summary>
    ''' <returns>
    '''   Boolean - 
    '''     True  - indicates success in connecting to the server.
    '''     False - indicates failure in connecting to the server.
    ''' </returns>
    Public Function Connect() As Boolean
        Return _Connect(m_ServerName, m_Port, m_Username, m_Password)
    End Function

    ''' <summary>
    ''' Private function to connect to the server
    ''' </summary>
    Private Function _Connect(ByVal Server As String, ByVal Port As String, ByVal UserName As String, ByVal Password As String) As Boolean
        Dim retval As Boolean = False
        Close()
        m_IsConnected = False

        m_Server = New VISServerInterface
        m_Server.UserName = m_Username
        m_Server.Password = m_Password
        m_Server.ServerName = m_ServerName
        m_Server.Port = m_Port

        m_Server.Timeout = m_ServerTimeout

        ' Try to connect to the server
        retval = m_Server.Connect
        If retval = False Then
            Throw New VISException("Server Object returned .ConnectionValid = False" & ControlChars.CrLf & _
                                    "The server may not be running, or an invalid server address was given.")
        End If

        Try
        If m_Server.ConnectionValid Then
            ' If we have a connection to the server, get the 
            ' names of the various appdomains.
            If ProcessGetAppDomains(m_Server.ConnectionInfo) Then
                retval = True

                ' Now we connected to a server and we know 
                ' what appdomains exists, we need to see if we 
                ' can connect to one of them and retrieve the 
                ' users+roles.
                If ProcessUserRoles(m_Server.ConnectionInfo) Then
                    retval = True
                Else
                    retval = False
                End If
            Else
                retval = False
            End If
        Else
            Throw New VISException("Server Object returned .ConnectionValid = False" & ControlChars.CrLf & _
                                    "The server may not be running, or an invalid server address was given.")
        End If
        Catch
            Close()
            Throw
        End Try

        ' Do we have a connection?
        If retval Then
            m_IsConnected = True
        Else
            Close()
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Close the connection to the server that has been opened.
    ''' </summary>
    Public Sub Close()
        If Not (m_Server Is Nothing) Then
            m_Server.CloseConnection()
            m_Server = Nothing
        End If

        m_IsConnected = False

    End Sub


    ''' <summary>
    ''' Process the Roles and Users object from the 
    ''' connection object to fill the User Roles and
    ''' Current User Roles structures.
    ''' </summary>
    Private Function ProcessUserRoles(ByVal obj As Object) As Boolean
        Dim retval As Boolean
        Dim crg As New PelreTo.PririRia.CRGlobalFunctions

        retval = False

        If Not (obj Is Nothing) Then
            If TypeOf (obj) Is LanraTor.LanraTor.CRConnObject Then

                ' Get the roles and users, and assign to a local structure.
                m_DranoZos = CType(obj, LanraTor.LanraTor.CRConnObject).UserRoles

                ' Validate the user
                retval = m_DranoZos.Users.ValidateUser(m_Username, m_Password, DralaVio.LanraTor.DranoZoFunctions.eValidateMe)
                If retval Then
                    m_CRCurrentRoles = m_DranoZos.UserRoles.GetRoles(m_Username)
                Else
                    retval = False
                    Throw New VISException("User name or password is invalid, connection denied")
                End If

            Else
                Throw New VISException("Server returned invalid reference to Connection Info Object")
            End If
        Else
            Throw New VISException("Server returned null reference to Connection Info Object")
        End If

        Return retval
    End Function


    ''' <summary>
    ''' Pull the AppDomains out of the connection object to 
    ''' allow for the selection of an application on the user
    ''' interface.
    ''' These are READ ONLY properties of the application
    ''' passed from the server.
    ''' </summary>
    Private Function ProcessGetAppDomains(ByVal obj As Object) As Boolean
        Dim retval As Boolean = True

        If Not (obj Is Nothing) Then
            If TypeOf (obj) Is LanraTor.LanraTor.CRConnObject Then

                If Not (CType(obj, LanraTor.LanraTor.CRConnObject).AppDomains Is Nothing) Then
                    ' Get the app domains
                    m_AppDomains = CType(obj, LanraTor.LanraTor.CRConnObject).AppDomains
                Else
                    Throw New VISException("Server returned null reference to AppDomains Object")
                End If

            End If
        Else
            Throw New VISException("Server returned null reference to Connection Info Object")
        End If

        Return retval

    End Function


    ''' <summary>
    ''' Run a process.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job or batch name to start.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the appdomain that this job resides in.
    ''' </param>
    ''' <returns>
    '''   Boolean - True  - Means the job started without error.
    '''             - False - Means that there was a problem starting the job.
    ''' </returns>
    ''' <remarks>
    '''   Usercode consumers should check the return value in case of
    '''   an error.
    ''' </remarks>
    Public Function RunJob(ByVal JobName As String, ByVal AppDomainName As String) As Boolean
        Dim retval As Boolean = False
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim ThePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        For Each pADS In m_AppDomains
            If pADS.m_ApplicationDomainName = AppDomainName Then
                myAD = pADS
                pExists = True
            End If
        Next
        If Not pExists Then
            Throw New VISException("Invalid Application Domain Name")
        End If
        ' Is there an active channel to objects on the server?
        If m_Server Is Nothing Then
            Throw New VISException("Not connected")
        Else
            m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
            pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
            ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
            pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
            pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
            pCmd.ObjectToProcess = pMsg

            With m_Server

                .SendObject = pCmd
                .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                .Send()

                If Not (.TimedOutFlag) Then
                    If Not (.ReturnObject Is Nothing) Then
                        If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                            End If
                        End If
                    End If
                End If
                .Reset(.ConnectionObject, m_ServerTimeout)
            End With
            If Not (pJobStatus Is Nothing) Then
                jw = New LanraTor.LanraTor.CRJobWorld(JobName, pJobStatus.JobPath, AppDomainName, myAD.m_FilePath)
                ThePath = jw.JobPath

                ' Create a command processing message to send to the remote process.
                If Not (pCmd Is Nothing) Then
                    pCmd = Nothing
                End If

                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_STARTPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(ThePath)
                pMsg.UDF1 = ""
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSSTARTPROCESS"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                                    pMsg = Nothing
                                    pMsg = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                    ' Check to see if command processed correctly.
                                    If pMsg.Message = "OK" Then
                                        retval = True
                                    Else
                                        ' Communication problem with the server got
                                        ' an ok back, but it doesn't seem to be getting anything else.
                                        Throw New VISException(pMsg.Message)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

            Else
                Throw New VISException("Server returned a null Job Status object")
            End If
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Stop a running process.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job or batch name to stop.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   The app domain containing the job to stop.
    ''' </param>
    ''' <returns>
    '''   Boolean - True  - Means the job stopped without error.
    '''             - False - Means that there was a problem stopping the job.
    ''' </returns>
    ''' <remarks>
    '''   Usercode consumers shoudl check the return value in case of 
    '''   an error.
    ''' </remarks>
    Public Function StopJob(ByVal JobName As String, ByVal AppDomainName As String) As Boolean
        Dim retval As Boolean = False
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pFilePath As String
        Dim pJobPath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        For Each pADS In m_AppDomains
            If pADS.m_ApplicationDomainName = AppDomainName Then
                myAD = pADS
                pExists = True
            End If
        Next

        If Not pExists Then
            Throw New VISException("Invalid Application Domain Name")
        End If

        ' Is there an active channel to objects on the server?
        If m_Server Is Nothing Then
            Throw New VISException("Not connected")
        Else
            m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
            pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
            ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
            pFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
            pMsg = New PelreTo.PririRia.CRSimpleMessage(pFilePath)
            pCmd.ObjectToProcess = pMsg

            With m_Server

                .SendObject = pCmd
                .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                .Send()

                If Not (.TimedOutFlag) Then
                    If Not (.ReturnObject Is Nothing) Then
                        If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                            End If
                        End If
                    End If
                End If
                .Reset(.ConnectionObject, m_ServerTimeout)
            End With
            If Not (pJobStatus Is Nothing) Then
                jw = New LanraTor.LanraTor.CRJobWorld(JobName, pJobStatus.JobPath, AppDomainName, myAD.m_FilePath)
                pJobPath = jw.JobPath
                pFilePath = jw.ControlFileName

                ' Create a command processing message to send to the remote process.
                If Not (pCmd Is Nothing) Then
                    pCmd = Nothing
                End If

                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_STOPPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(pFilePath)
                pMsg.UDF1 = ""
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSSTOPPROCESS"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                                    pMsg = Nothing
                                    pMsg = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                    ' Check to see if command processed correctly.
                                    If pMsg.Message = "OK" Then
                                        retval = True
                                    Else
                                        ' Communication problem with the server got
                                        ' an ok back, but it doesn't seem to be getting anything else.
                                        Throw New VISException(pMsg.Message)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

            Else
                Throw New VISException("Server returned a null Job Status object")
            End If
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Reset a running process.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job or batch name to reset.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   The app domain containing the job to reset
    ''' </param>
    ''' <returns>
    '''   Boolean - True  - Means the job reset without error.
    '''             - False - Means that there was a problem resetting the job.
    ''' </returns>
    ''' <remarks>
    '''   Usercode consumers shoudl check the return value in case of 
    '''   an error.
    ''' </remarks>
    Public Function ResetJob(ByVal JobName As String, ByVal AppDomainName As String) As Boolean
        Dim retval As Boolean = False
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim ThePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        For Each pADS In m_AppDomains
            If pADS.m_ApplicationDomainName = AppDomainName Then
                myAD = pADS
                pExists = True
            End If
        Next

        If Not pExists Then
            Throw New VISException("Invalid Application Domain Name")
        End If

        ' Is there an active channel to objects on the server?
        If m_Server Is Nothing Then
            Throw New VISException("Not connected")
        Else
            m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
            pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
            ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
            pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
            pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
            pCmd.ObjectToProcess = pMsg

            With m_Server

                .SendObject = pCmd
                .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                .Send()

                If Not (.TimedOutFlag) Then
                    If Not (.ReturnObject Is Nothing) Then
                        If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                            End If
                        End If
                    End If
                End If
                .Reset(.ConnectionObject, m_ServerTimeout)
            End With
            If Not (pJobStatus Is Nothing) Then
                jw = New LanraTor.LanraTor.CRJobWorld(JobName, pJobStatus.JobPath, AppDomainName, myAD.m_FilePath)
                ThePath = jw.JobPath

                ' Create a command processing message to send to the remote process.
                If Not (pCmd Is Nothing) Then
                    pCmd = Nothing
                End If

                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_RESETPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(jw.JobPath)
                pMsg.UDF1 = jw.JobName
                pMsg.UDF2 = jw.AppDomainName
                If pJobStatus.JobType = LanraTor.LanraTor.CRJobStatus.JobTypes.Batch Then
                    pMsg.UDF3 = "Batch"
                Else
                    pMsg.UDF3 = "Job"
                End If
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSRESETPPROCESS"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                                    pMsg = Nothing
                                    pMsg = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                    ' Check to see if command processed correctly.
                                    If pMsg.Message = "OK" Then
                                        retval = True
                                    Else
                                        ' Communication problem with the server got
                                        ' an ok back, but it doesn't seem to be getting anything else.
                                        Throw New VISException(pMsg.Message)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

            Else
                Throw New VISException("Server returned a null Job Status object")
            End If
        End If

        Return retval
    End Function


    ''' <summary>
    ''' Forcibly reset a running process.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job or batch name to reset.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the app domain containing the 
    '''   job or batch name to reset.
    ''' </param>
    ''' <returns>
    '''   Boolean - True  - Means the job reset without error.
    '''             - False - Means that there was a problem resetting the job.
    ''' </returns>
    ''' <remarks>
    '''   Usercode consumers shoudl check the return value in case of 
    '''   an error.
    ''' </remarks>
    Public Function ForceResetJob(ByVal JobName As String, ByVal AppDomainName As String) As Boolean
        Dim retval As Boolean = False
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim ThePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        For Each pADS In m_AppDomains
            If pADS.m_ApplicationDomainName = AppDomainName Then
                myAD = pADS
                pExists = True
            End If
        Next

        If Not pExists Then
            Throw New VISException("Invalid Application Domain Name")
        End If

        ' Is there an active channel to objects on the server?
        If m_Server Is Nothing Then
            Throw New VISException("Not connected")
        Else
            m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
            pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
            ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
            pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
            pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
            pCmd.ObjectToProcess = pMsg

            With m_Server

                .SendObject = pCmd
                .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                .Send()

                If Not (.TimedOutFlag) Then
                    If Not (.ReturnObject Is Nothing) Then
                        If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                            End If
                        End If
                    End If
                End If
                .Reset(.ConnectionObject, m_ServerTimeout)
            End With
            If Not (pJobStatus Is Nothing) Then
                jw = New LanraTor.LanraTor.CRJobWorld(JobName, pJobStatus.JobPath, AppDomainName, myAD.m_FilePath)
                ThePath = jw.JobPath

                ' Create a command processing message to send to the remote process.
                If Not (pCmd Is Nothing) Then
                    pCmd = Nothing
                End If

                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_FORCERESETPROCESS", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(jw.JobPath)
                pMsg.UDF1 = jw.JobName
                pMsg.UDF2 = jw.AppDomainName
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSFORCERESETPPROCESS"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                                    pMsg = Nothing
                                    pMsg = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                    ' Check to see if command processed correctly.
                                    If pMsg.Message = "OK" Then
                                        retval = True
                                    Else
                                        ' Communication problem with the server got
                                        ' an ok back, but it doesn't seem to be getting anything else.
                                        Throw New VISException(pMsg.Message)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

            Else
                Throw New VISException("Server returned a null Job Status object")
            End If
        End If

        Return retval
    End Function


    ''' <summary>
    ''' Given a collection of job status objects, pic
    ''' out the one with the name we are looking for.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job name.
    ''' </param>
    ''' <param name="jsc">
    '''   An object containing a job status collection.
    ''' </param>
    ''' <returns>
    '''   The Job status object requested, or nothing if the Job was
    '''   not found.
    ''' </returns>
    ''' <remarks>
    '''  Note: Assumes that the object passed into jsc is in fact
    '''  a CRJobStatusCollection
    ''' </remarks>
    Private Function _GetJobStatus(ByVal JobName As String, ByVal jsc As LanraTor.LanraTor.CRJobStatusCollection) As Object
        Dim js As LanraTor.LanraTor.CRJobStatus = Nothing
        Dim jsStat As LanraTor.LanraTor.CRJobStatus

        If jsc Is Nothing Then
            Return js
        End If

        For Each jsStat In jsc
            If jsStat.JobName = JobName Then
                ' We found it.
                js = jsStat
            End If
        Next

        Return js

    End Function

    ''' <summary>
    ''' Get job status object from server. 
    ''' </summary>
    ''' <param name="JobName">
    '''   The job name to get the status for.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   The app domain containing the job.
    ''' </param>
    ''' <returns>
    '''  Job status for job
    ''' </returns>
    Public Function GetJobStatus(ByVal JobName As String, ByVal AppDomainName As String) As JobStatus
        Dim retval As JobStatus
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobFilePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        Try
            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName = AppDomainName Then
                    myAD = pADS
                    pExists = True
                End If
            Next

            If Not pExists Then
                Throw New VISException("Invalid Application Domain Name")
            End If

            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
                pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
                pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                    pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

                retval = Nothing
                If Not (pJobStatus Is Nothing) Then
                    ' Now we need to convert from the server's object 
                    ' to our internal structure.
                    retval = New JobStatus
                    retval.JobName = pJobStatus.JobName
                    retval.ProcessID = pJobStatus.ProcessID
                    retval.RunFromDateTime = _GetDateTime(pJobStatus.RunFromDate, pJobStatus.RunFromTime)
                    retval.RunToDateTime = _GetDateTime(pJobStatus.RunToDate, pJobStatus.RunToTime)
                    retval.JobPath = pJobStatus.JobPath

                    ' Get the types right
                    Select Case pJobStatus.JobType
                        Case LanraTor.LanraTor.CRJobStatus.JobTypes.Job
                            retval.JobType = JobStatus.JobTypes.Job
                        Case LanraTor.LanraTor.CRJobStatus.JobTypes.Batch
                            retval.JobType = JobStatus.JobTypes.Batch
                    End Select
                    Select Case pJobStatus.JobStatus
                        Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Aborted
                            retval.JobStatus = JobStatus.JobStatusTypes.Aborted
                        Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Finished
                            retval.JobStatus = JobStatus.JobStatusTypes.Finished
                        Case LanraTor.LanraTor.CRJobStatus.StatusTypes.NotCompiled
                            retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                        Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Ready
                            retval.JobStatus = JobStatus.JobStatusTypes.Ready
                        Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Running
                            retval.JobStatus = JobStatus.JobStatusTypes.Running
                        Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Stopped
                            retval.JobStatus = JobStatus.JobStatusTypes.Stopped
                        Case Else
                            retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                    End Select

                    ' Make sure there are no Null values in our structure.
                    If retval.JobName Is Nothing Then
                        retval.JobName = ""
                    End If
                    If retval.JobStatus = JobStatus.JobStatusTypes.Aborted Then
                        retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                    End If
                    If retval.ProcessID Is Nothing Then
                        retval.ProcessID = "0"
                    End If
                    If retval.RunFromDateTime = CType(Nothing, System.DateTime) Then
                        retval.RunFromDateTime = CType(Nothing, System.DateTime)
                    End If
                    If retval.RunToDateTime = CType(Nothing, System.DateTime) Then
                        retval.RunToDateTime = CType(Nothing, System.DateTime)
                    End If
                    If retval.JobPath Is Nothing Then
                        retval.JobPath = ""
                    End If
                End If
            End If
        Catch e As Exception
            Throw e
        Finally
            pJobStatus = Nothing
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' Get job status object from server. 
    ''' </summary>
    ''' <param name="AppDomainName">
    '''   A string containing the app domain containing those jobs.
    ''' </param>
    ''' <returns>
    '''  Job status for job
    ''' </returns>
    Public Function GetJobStatusForAllJobs(ByVal AppDomainName As String) As JobStatusCollection
        Dim CollectionToProcess As LanraTor.LanraTor.CRJobStatusCollection
        Dim retval As JobStatus
        Dim jobs As JobStatusCollection
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobFilePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage
        Dim pJob As LanraTor.LanraTor.CRJobStatus

        Try

            ' Create collection to hold jobs.
            jobs = New JobStatusCollection

            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName = AppDomainName Then
                    myAD = pADS
                    pExists = True
                End If
            Next

            If Not pExists Then
                Throw New VISException("Invalid Application Domain Name")
            End If

            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
                pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
                pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                    CollectionToProcess = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection)
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

                retval = Nothing
                If Not (CollectionToProcess Is Nothing) Then
                    For Each pJob In CollectionToProcess
                        retval = New JobStatus
                        retval.JobName = pJob.JobName
                        retval.ProcessID = pJob.ProcessID
                        retval.RunFromDateTime = _GetDateTime(pJob.RunFromDate, pJob.RunFromTime)
                        retval.RunToDateTime = _GetDateTime(pJob.RunToDate, pJob.RunToTime)
                        retval.JobPath = pJob.JobPath

                        ' Get the types right
                        Select Case pJob.JobType
                            Case LanraTor.LanraTor.CRJobStatus.JobTypes.Job
                                retval.JobType = JobStatus.JobTypes.Job
                            Case LanraTor.LanraTor.CRJobStatus.JobTypes.Batch
                                retval.JobType = JobStatus.JobTypes.Batch
                        End Select
                        Select Case pJob.JobStatus
                            Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Aborted
                                retval.JobStatus = JobStatus.JobStatusTypes.Aborted
                            Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Finished
                                retval.JobStatus = JobStatus.JobStatusTypes.Finished
                            Case LanraTor.LanraTor.CRJobStatus.StatusTypes.NotCompiled
                                retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                            Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Ready
                                retval.JobStatus = JobStatus.JobStatusTypes.Ready
                            Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Running
                                retval.JobStatus = JobStatus.JobStatusTypes.Running
                            Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Stopped
                                retval.JobStatus = JobStatus.JobStatusTypes.Stopped
                            Case Else
                                retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                        End Select

                        ' Make sure there are no Null values in our structure.
                        If retval.JobName Is Nothing Then
                            retval.JobName = ""
                        End If
                        If retval.JobStatus = JobStatus.JobStatusTypes.Aborted Then
                            retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                        End If
                        If retval.ProcessID Is Nothing Then
                            retval.ProcessID = "0"
                        End If
                        If retval.RunFromDateTime = CType(Nothing, System.DateTime) Then
                            retval.RunFromDateTime = CType(Nothing, System.DateTime)
                        End If
                        If retval.RunToDateTime = CType(Nothing, System.DateTime) Then
                            retval.RunToDateTime = CType(Nothing, System.DateTime)
                        End If
                        If retval.JobPath Is Nothing Then
                            retval.JobPath = ""
                        End If

                        jobs.Add(retval)
                    Next
                End If
            End If

        Catch e As Exception
            Throw e
        Finally
            pJob = Nothing
        End Try

        Return jobs

    End Function

    ''' <summary>
    ''' Retrieve the job statistics from the server.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job or batch to get status for
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the Application Domain to get the job name from.
    ''' </param>
    ''' <returns>      
    '''   An object containing the collection of job status parameters.
    ''' </returns>
    Public Function GetJobStatistics(ByVal JobName As String, ByVal AppDomainName As String) As JobStatisticsCollection
        Dim CollectionToProcess As LanraTor.LanraTor.CRJobStatisticsCollection
        Dim TheStatsFileExists As String
        Dim js As LanraTor.LanraTor.CRJobStatistics
        Dim retval As JobStatistics
        Dim jobstats As JobStatisticsCollection
        Dim JobStatsFileExists As Boolean = True
        Dim StatsFileExists As String
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim jobStatusItem As LanraTor.LanraTor.CRJobStatus
        Dim TheFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        Try
            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName = AppDomainName Then
                    myAD = pADS
                    pExists = True
                End If
            Next

            If Not pExists Then
                Throw New VISException("Invalid Application Domain Name")
            End If

            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
                TheFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
                pMsg = New PelreTo.PririRia.CRSimpleMessage(TheFilePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                    jobStatusItem = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

                If Not (jobStatusItem Is Nothing) Then
                    jw = New LanraTor.LanraTor.CRJobWorld(JobName, jobStatusItem.JobPath, AppDomainName, myAD.m_FilePath)
                    ' Now determine if the job statistic file exists for this job
                    ' If so, then return the object, if not return nothing.
                    TheStatsFileExists = jw.StatsFileName

                    ' Determine if the stats file exists.
                    pCmd = New PelreTo.PririRia.CRProcessCommand("SERVER_DOESFILEEXIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                    pCmd.ObjectToProcess = TheStatsFileExists
                    With m_Server

                        .SendObject = pCmd
                        .ExpectedReturnCommand = "SERVER_DOESFILEEXIST"
                        .Send()

                        If Not (.TimedOutFlag) Then
                            If Not (.ReturnObject Is Nothing) Then
                                ' Ok we got an object back, but we don't know
                                '  what it is, so lets check its type.
                                ' Convert it to the kind we expect to see.
                                If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                    If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is String Then
                                        StatsFileExists = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, String)
                                        If StatsFileExists = "NO" Then
                                            CollectionToProcess = Nothing
                                            JobStatsFileExists = False
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        .Reset(.ConnectionObject, m_ServerTimeout)
                    End With

                    If Not (pCmd Is Nothing) Then
                        pCmd = Nothing
                    End If

                    ' Open the Job statistics and return it.
                    If JobStatsFileExists Then
                        ' Call fileio process to open the Stats from our Job Object file.
                        pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATISTICSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                        pMsg = New PelreTo.PririRia.CRSimpleMessage(TheStatsFileExists)
                        pCmd.ObjectToProcess = pMsg

                        With m_Server

                            .SendObject = pCmd
                            .ExpectedReturnCommand = "PROCESSJOBSTATISTICSFILE"
                            .Send()

                            If Not (.TimedOutFlag) Then
                                If Not (.ReturnObject Is Nothing) Then
                                    ' Ok we got an object back, but we don't know
                                    '  what it is, so lets check its type.
                                    ' Convert it to the kind we expect to see.
                                    If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                        If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatisticsCollection Then
                                            CollectionToProcess = Nothing
                                            CollectionToProcess = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatisticsCollection)
                                        End If
                                    End If
                                End If
                            End If
                        End With

                    End If
                    m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)

                    ' Can return nothing if the job has not run yet.

                    ' Now we need to convert from the server's object 
                    ' to our internal structure.
                    jobstats = Nothing ' Set to Nothing because user is using the NEW keyword.
                    jobstats = New JobStatisticsCollection
                    If Not (CollectionToProcess Is Nothing) Then
                        If CollectionToProcess.Count > 0 Then
                            For Each js In CollectionToProcess
                                retval = New JobStatistics
                                retval.JobName = js.JobName
                                retval.ObjectName = js.JobObj
                                retval.ObjectType = js.JobObjType
                                retval.RecordCount = js.JobObjRecordCount
                                retval.RecordsPerSecond = js.JobObjRecsPerSecond
                                retval.SecondsDiff = js.JobObjSecondsDiff
                                retval.StartTime = js.JobObjStartTime

                                ' Get the types right
                                Select Case js.JobObjStatus
                                    Case LanraTor.LanraTor.CRJobStatistics.StatusTypes.Aborted
                                        retval.ObjectStatus = JobStatus.JobStatusTypes.Aborted
                                    Case LanraTor.LanraTor.CRJobStatistics.StatusTypes.Finished
                                        retval.ObjectStatus = JobStatus.JobStatusTypes.Finished
                                    Case LanraTor.LanraTor.CRJobStatistics.StatusTypes.NotCompiled
                                        retval.ObjectStatus = JobStatus.JobStatusTypes.NotCompiled
                                    Case LanraTor.LanraTor.CRJobStatistics.StatusTypes.Ready
                                        retval.ObjectStatus = JobStatus.JobStatusTypes.Ready
                                    Case LanraTor.LanraTor.CRJobStatistics.StatusTypes.Running
                                        retval.ObjectStatus = JobStatus.JobStatusTypes.Running
                                    Case LanraTor.LanraTor.CRJobStatistics.StatusTypes.Stopped
                                        retval.ObjectStatus = JobStatus.JobStatusTypes.Stopped
                                End Select
                                ' Make sure there are no Null values in our structure.
                                If retval.JobName Is Nothing Then
                                    retval.JobName = ""
                                End If
                                If retval.ObjectName Is Nothing Then
                                    retval.ObjectName = ""
                                End If
                                If retval.ObjectStatus = JobStatus.JobStatusTypes.Aborted Then
                                    retval.ObjectStatus = JobStatus.JobStatusTypes.NotCompiled
                                End If
                                If retval.ObjectType Is Nothing Then
                                    retval.ObjectType = ""
                                End If
                                If retval.RecordCount = 0 Then
                                    retval.RecordCount = 0
                                End If
                                If retval.RecordsPerSecond = 0 Then
                                    retval.RecordsPerSecond = 0
                                End If
                                If retval.StartTime = CType(Nothing, System.DateTime) Then
                                    retval.StartTime = CType(Nothing, System.DateTime)
                                End If
                                If retval.SecondsDiff = 0 Then
                                    retval.SecondsDiff = 0
                                End If

                                jobstats.Add(retval)
                            Next
                        End If
                    End If
                Else
                    Throw New VISException("Server returned a null Job Status Collection object")
                End If

            End If
        Catch e As Exception
            Throw e
        Finally
            js = Nothing
            CollectionToProcess = Nothing
            jobStatusItem = Nothing
        End Try

        Return jobstats

    End Function


    ''' <summary>
    ''' Retrieve the log events for a job from the server.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job name to get logs for.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the Application Domain to get the job name from.
    ''' </param>
    ''' <returns>      
    '''   An object containing the collect of Log Events.
    ''' </returns>
    Public Function GetJobLogEvents(ByVal JobName As String, ByVal AppDomainName As String) As LogEventCollection
        Dim jsc As LanraTor.LanraTor.CRJobStatus
        Dim CollectionToProcess As LanraTor.LanraTor.CRLogEventCollection
        Dim retval As LogEvent
        Dim logevents As LogEventCollection
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim cntr As Integer
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim le As LanraTor.LanraTor.CRLogEvent
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        Try
            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName = AppDomainName Then
                    myAD = pADS
                    pExists = True
                End If
            Next

            If Not pExists Then
                Throw New VISException("Invalid Application Domain Name")
            End If

            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
                pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
                pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                    jsc = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With


                If Not (jsc Is Nothing) Then
                    jw = New LanraTor.LanraTor.CRJobWorld(JobName, jsc.JobPath, AppDomainName, myAD.m_FilePath)
                    pJobFilePath = jw.LogFileName

                    ' Create a command processing message to send to the remote process.
                    If Not (pCmd Is Nothing) Then
                        pCmd = Nothing
                    End If

                    pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBLOG", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                    pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                    pMsg.UDF1 = JobName
                    pCmd.ObjectToProcess = pMsg

                    With m_Server

                        .SendObject = pCmd
                        .ExpectedReturnCommand = "PROCESSREQUESTLOG"
                        .Send()

                        If Not (.TimedOutFlag) Then
                            If Not (.ReturnObject Is Nothing) Then
                                ' Ok we got an object back, but we don't know
                                '  what it is, so lets check its type.
                                ' Convert it to the kind we expect to see.
                                If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                    If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRLogEventCollection Then
                                        CollectionToProcess = Nothing
                                        CollectionToProcess = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRLogEventCollection)
                                    End If
                                End If
                            End If
                        End If
                        .Reset(.ConnectionObject, m_ServerTimeout)
                    End With

                Else
                    Throw New VISException("Server returned a null Job Statistics Collection object")
                End If

                ' Now we need to convert from the server's object 
                ' to our internal structure.
                logevents = Nothing ' Set to Nothing because user is using the NEW keyword.
                logevents = New LogEventCollection
                If Not (CollectionToProcess Is Nothing) Then
                    If CollectionToProcess.Count > 0 Then
                        cntr = 0
                        For Each le In CollectionToProcess
                            retval = New LogEvent
                            retval.LogEventDateTime = le.LogEventDateTime
                            retval.LogEventID = le.LogEventID
                            retval.LogEventJobName = le.LogEventJobName
                            retval.LogEventMessage = le.LogEventMessage
                            retval.LogEventPID = le.LogEventPID

                            ' Get the types right
                            Select Case le.LogEventType
                                Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Error
                                    retval.LogEventType = LogEvent.LogEventTypes.Error
                                Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Fatal
                                    retval.LogEventType = LogEvent.LogEventTypes.Fatal
                                Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Information
                                    retval.LogEventType = LogEvent.LogEventTypes.Informational
                                Case LanraTor.LanraTor.CRLogEvent.LogEventTypes.Warning
                                    retval.LogEventType = LogEvent.LogEventTypes.Warning
                                Case Else
                                    retval.LogEventType = LogEvent.LogEventTypes.Informational
                            End Select

                            ' Make sure there are no Null values in our structure.
                            If retval.LogEventDateTime = CType(Nothing, System.DateTime) Then
                                retval.LogEventDateTime = CType(Nothing, System.DateTime)
                            End If
                            If retval.LogEventID = 0 Then
                                retval.LogEventID = 0
                            End If
                            If retval.LogEventJobName = Nothing Then
                                retval.LogEventJobName = JobName
                            End If
                            If retval.LogEventMessage = Nothing Then
                                retval.LogEventMessage = ""
                            End If
                            If retval.LogEventPID = 0 Then
                                retval.LogEventPID = 0
                            End If
                            If retval.LogEventType = LogEvent.LogEventTypes.Informational Then
                                retval.LogEventType = LogEvent.LogEventTypes.Informational
                            End If

                            logevents.Add(retval)
                            cntr += 1
                        Next
                    End If
                End If

            End If
        Catch e As Exception
            Throw e
        Finally
            le = Nothing
            CollectionToProcess = Nothing
            le = Nothing
        End Try

        Return logevents
    End Function

    ''' <summary>
    ''' Retrieves all of the jobs in a specified app domain.
    ''' </summary>
    ''' <returns>      
    '''   An object containing a reference to the job (application) status collection.
    ''' </returns>
    ''' <remarks>
    '''   The job name property contains the job name. There is no facility for
    '''   a description as of now.
    ''' </remarks>
    Public Function GetJobs(ByVal AppDomainName As String) As JobStatusCollection
        Dim CollectionToProcess As LanraTor.LanraTor.CRJobStatusCollection
        Dim retval As JobStatus
        Dim cntr As Integer
        Dim jobs As JobStatusCollection
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobFilePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage
        Dim pJob As LanraTor.LanraTor.CRJobStatus

        Try

            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName = AppDomainName Then
                    myAD = pADS
                    pExists = True
                End If
            Next

            If Not pExists Then
                Throw New VISException("Invalid Application Domain Name")
            End If

            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
                pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
                pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                    CollectionToProcess = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection)
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With


                ' Now we need to convert from the server's object 
                ' to our internal structure.
                jobs = Nothing ' Set to Nothing because user is using the NEW keyword.
                jobs = New JobStatusCollection
                If Not (CollectionToProcess Is Nothing) Then
                    If CollectionToProcess.Count > 0 Then
                        cntr = 0
                        For Each pJob In CollectionToProcess
                            retval = New JobStatus
                            retval.JobName = pJob.JobName
                            retval.JobPath = pJob.JobPath
                            retval.ProcessID = pJob.ProcessID
                            retval.RunFromDateTime = _GetDateTime(pJob.RunFromDate, pJob.RunFromTime)
                            retval.RunToDateTime = _GetDateTime(pJob.RunToDate, pJob.RunToTime)

                            ' Get the types right
                            Select Case pJob.JobStatus
                                Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Aborted
                                    retval.JobStatus = JobStatus.JobStatusTypes.Aborted
                                Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Finished
                                    retval.JobStatus = JobStatus.JobStatusTypes.Finished
                                Case LanraTor.LanraTor.CRJobStatus.StatusTypes.NotCompiled
                                    retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                                Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Ready
                                    retval.JobStatus = JobStatus.JobStatusTypes.Ready
                                Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Running
                                    retval.JobStatus = JobStatus.JobStatusTypes.Running
                                Case LanraTor.LanraTor.CRJobStatus.StatusTypes.Stopped
                                    retval.JobStatus = JobStatus.JobStatusTypes.Stopped
                            End Select

                            ' Make sure there are no Null values in our structure.
                            If retval.JobName Is Nothing Then
                                retval.JobName = ""
                            End If
                            If retval.JobPath Is Nothing Then
                                retval.JobPath = ""
                            End If
                            If retval.JobStatus = JobStatus.JobStatusTypes.Aborted Then
                                retval.JobStatus = JobStatus.JobStatusTypes.NotCompiled
                            End If
                            If retval.ProcessID Is Nothing Then
                                retval.ProcessID = "0"
                            End If
                            If retval.RunFromDateTime = CType(Nothing, System.DateTime) Then
                                retval.RunFromDateTime = CType(Nothing, System.DateTime)
                            End If
                            If retval.RunToDateTime = CType(Nothing, System.DateTime) Then
                                retval.RunToDateTime = CType(Nothing, System.DateTime)
                            End If

                            jobs.Add(retval)
                            cntr += 1
                        Next
                    End If
                End If

            End If
        Catch e As Exception
            Throw e
        Finally
            CollectionToProcess = Nothing
            pJob = Nothing
        End Try

        Return jobs
    End Function


    ' Get the application domain collection.
    ''' <summary>
    ''' Returns a list of the application domains.
    ''' </summary>
    ''' <returns>
    '''   Object containing an instance of the application domain collection.
    ''' </returns>
    ''' <remarks>
    ''' Note: An application domain consists of a directory that contains
    '''       configuration information for the application. Each directory
    '''       has a .crad extension and corresponds to a "configuration name"
    '''       that appears when you first login to the Administration Console.
    ''' </remarks>
    Public Function GetAppDomains() As ApplicationDomainCollection
        Dim pList As LanraTor.LanraTor.CRApplicationDomain
        Dim retval As ApplicationDomainCollection
        Dim cntr As Integer
        Dim ThisAD As ApplicationDomain

        Try
            cntr = 0
            retval = New ApplicationDomainCollection
            For Each pList In m_AppDomains
                ThisAD = New ApplicationDomain
                ThisAD.ApplicationDomainName = pList.m_ApplicationDomainName
                ThisAD.CreatedOn = pList.m_CreatedOn
                ThisAD.FilePath = pList.m_FilePath
                ThisAD.UserWhoCreated = pList.m_UserWhoCreated
                ThisAD.Version = pList.m_Version
                retval.Add(ThisAD)
                cntr += 1
            Next
        Catch e As Exception
            Throw e
        Finally
            pList = Nothing
        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Retrieves the parameter collection for a job.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string containing the job to get properties for.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the application domain of the job.
    ''' </param>
    ''' <returns>      
    '''   An object containing the parameter collection of the job.
    ''' </returns>
    Public Function GetParameters(ByVal JobName As String, ByVal AppDomainName As String) As ParameterCollection
        Dim jsc As LanraTor.LanraTor.CRJobStatus
        Dim CollectionToProcess As LanraTor.LanraTor.CRParametersCollection
        Dim retval As Parameter
        Dim parms As ParameterCollection
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim cntr As Integer
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim pParm As LanraTor.LanraTor.CRParameter
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        Try
            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName = AppDomainName Then
                    myAD = pADS
                    pExists = True
                End If
            Next

            If Not pExists Then
                Throw New VISException("Invalid Application Domain Name")
            End If

            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
                pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
                pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                    jsc = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

                If Not (jsc Is Nothing) Then
                    jw = New LanraTor.LanraTor.CRJobWorld(JobName, jsc.JobPath, AppDomainName, myAD.m_FilePath)
                    pJobFilePath = jw.ParameterFileName

                    ' Create a command processing message to send to the remote process.
                    If Not (pCmd Is Nothing) Then
                        pCmd = Nothing
                    End If

                    pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                    pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
                    pCmd.ObjectToProcess = pMsg

                    With m_Server

                        .SendObject = pCmd
                        .ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
                        .Send()

                        If Not (.TimedOutFlag) Then
                            If Not (.ReturnObject Is Nothing) Then
                                ' Ok we got an object back, but we don't know
                                '  what it is, so lets check its type.
                                ' Convert it to the kind we expect to see.
                                If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                    If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRParametersCollection Then
                                        CollectionToProcess = Nothing
                                        CollectionToProcess = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRParametersCollection)
                                    End If
                                End If
                            End If
                        End If
                        .Reset(.ConnectionObject, m_ServerTimeout)
                    End With


                Else
                    Throw New VISException("Server returned a null Job Statistics Collection object")
                End If

                ' Now we need to convert from the server's object 
                ' to our internal structure.
                parms = Nothing ' Set to Nothing because user is using the NEW keyword.
                parms = New ParameterCollection
                If Not (CollectionToProcess Is Nothing) Then
                    If CollectionToProcess.Count > 0 Then
                        cntr = 0
                        For Each pParm In CollectionToProcess
                            retval = New Parameter
                            retval.pName = pParm.pName
                            retval.pValue = pParm.pValue

                            ' Make sure there are no Null values in our structure.
                            If retval.pName = CType(Nothing, String) Then
                                retval.pName = ""
                            End If
                            If retval.pValue = CType(Nothing, String) Then
                                retval.pValue = ""
                            End If

                            parms.Add(retval)
                            cntr += 1
                        Next
                    End If
                End If

            End If
        Catch e As Exception
            Throw e
        Finally
            pParm = Nothing
            CollectionToProcess = Nothing
        End Try

        Return parms
    End Function

    ''' <summary>
    ''' Clears the parameter collection for a job.
    ''' </summary>
    ''' <param name="JobName">
    '''   A string contining the name of the job.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the application domain to that the job exists in.
    ''' </param>
    ''' <returns>
    '''   True  - Operation succeeded 
    '''   False - Operation failed
    ''' </returns>
    ''' <remarks>
    '''   The Parameter object is similar to an array of values
    '''   that can be passed to a job when it is run. However,
    '''   CR uses the parameters for other purposes (e.g java agent
    '''   uses some parameters to set up queues, etc).
    '''   Therefore, you should be very, very careful when messing
    '''   with CR parameters.
    ''' 
    '''   Job and Batches can use the .AddParameter() and 
    '''   .GetParameters() method to either save or retrieve values
    '''   that can be used for ANY purpose.
    ''' </remarks>
    Public Function ClearParameters(ByVal JobName As String, ByVal AppDomainName As String) As Boolean
        Dim retval As Boolean = False
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim ThePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        For Each pADS In m_AppDomains
            If pADS.m_ApplicationDomainName = AppDomainName Then
                myAD = pADS
                pExists = True
            End If
        Next

        If Not pExists Then
            Throw New VISException("Invalid Application Domain Name")
        End If

        ' Is there an active channel to objects on the server?
        If m_Server Is Nothing Then
            Throw New VISException("Not connected")
        Else
            m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
            pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
            ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
            pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
            pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
            pCmd.ObjectToProcess = pMsg

            With m_Server

                .SendObject = pCmd
                .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                .Send()

                If Not (.TimedOutFlag) Then
                    If Not (.ReturnObject Is Nothing) Then
                        If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                            End If
                        End If
                    End If
                End If
                .Reset(.ConnectionObject, m_ServerTimeout)
            End With
            If Not (pJobStatus Is Nothing) Then
                jw = New LanraTor.LanraTor.CRJobWorld(JobName, pJobStatus.JobPath, AppDomainName, myAD.m_FilePath)
                ThePath = jw.ParameterFileName

                ' Create a command processing message to send to the remote process.
                If Not (pCmd Is Nothing) Then
                    pCmd = Nothing
                End If

                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_CLEARPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(ThePath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSCLEARPARAMETERS"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                                    pMsg = Nothing
                                    pMsg = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                    ' Check to see if command processed correctly.
                                    If pMsg.Message = "OK" Then
                                        retval = True
                                    Else
                                        ' Communication problem with the server got
                                        ' an ok back, but it doesn't seem to be getting anything else.
                                        Throw New VISException(pMsg.Message)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

            Else
                Throw New VISException("Server returned a null Job Status object")
            End If
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Sets the value of a parameter or adds a new parameter to the parameters collection
    ''' of a particular job. 
    ''' </summary>
    ''' <param name="JobName">
    '''   A string contining the name of the job.
    ''' </param>
    ''' <param name="AppDomainName">
    '''   A string containing the application domain to that the job exists in.
    ''' </param>
    ''' <param name="ParameterName">
    '''   String containing the parameter name 
    ''' </param>
    ''' <param name="ParameterValue">
    '''   String containing the parameter value.
    ''' </param>
    ''' <returns>
    '''   True  - Operation succeeded 
    '''   False - Operation failed
    ''' </returns>
    ''' <remarks>
    '''   Notes: 
    '''   1.   The JAVA agent will refuse to run if a parameter
    '''        named QUEUE_DELTA is not set with a value.
    '''   2.   The parameter collection is used to store QUEUE
    '''        information between when the template wizard is run
    '''        and a batch is run. 
    ''' </remarks>
    Public Function SetParameterValue(ByVal JobName As String, ByVal AppDomainName As String, ByVal ParameterName As String, ByVal ParameterValue As String) As Boolean
        Dim retval As Boolean = False
        Dim pExists As Boolean = False
        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim pJobStatus As LanraTor.LanraTor.CRJobStatus
        Dim pJobFilePath As String
        Dim jw As LanraTor.LanraTor.CRJobWorld
        Dim ThePath As String
        Dim myAD As LanraTor.LanraTor.CRApplicationDomain
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        For Each pADS In m_AppDomains
            If pADS.m_ApplicationDomainName = AppDomainName Then
                myAD = pADS
                pExists = True
            End If
        Next

        If Not pExists Then
            Throw New VISException("Invalid Application Domain Name")
        End If

        ' Is there an active channel to objects on the server?
        If m_Server Is Nothing Then
            Throw New VISException("Not connected")
        Else
            m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
            pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
            ' Path to Job Status File is myad.GetFileName & "CRJobStatus.XML"
            pJobFilePath = myAD.m_FilePath.TrimEnd("\"c) & "\" & myAD.m_ApplicationDomainName & "\CRJobStatus.xml"
            pMsg = New PelreTo.PririRia.CRSimpleMessage(pJobFilePath)
            pCmd.ObjectToProcess = pMsg

            With m_Server

                .SendObject = pCmd
                .ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                .Send()

                If Not (.TimedOutFlag) Then
                    If Not (.ReturnObject Is Nothing) Then
                        If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                                pJobStatus = Me._GetJobStatus(JobName, CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection))
                            End If
                        End If
                    End If
                End If
                .Reset(.ConnectionObject, m_ServerTimeout)
            End With
            If Not (pJobStatus Is Nothing) Then
                jw = New LanraTor.LanraTor.CRJobWorld(JobName, pJobStatus.JobPath, AppDomainName, myAD.m_FilePath)
                ThePath = jw.ParameterFileName

                ' Create a command processing message to send to the remote process.
                If Not (pCmd Is Nothing) Then
                    pCmd = Nothing
                End If

                pCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_SETJOBPARAMETER", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New Global.PelreTo.PririRia.CRSimpleMessage(ThePath)
                pMsg.UDF1 = ParameterName
                pMsg.UDF2 = ParameterValue
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSSETJOBPARAMETER"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is PelreTo.PririRia.CRSimpleMessage Then
                                    pMsg = Nothing
                                    pMsg = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                    ' Check to see if command processed correctly.
                                    If pMsg.Message = "OK" Then
                                        retval = True
                                    Else
                                        ' Communication problem with the server got
                                        ' an ok back, but it doesn't seem to be getting anything else.
                                        Throw New VISException(pMsg.Message)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

            Else
                Throw New VISException("Server returned a null Job Status object")
            End If
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Get the nodes for a specific job directory
    ''' </summary>
    Public Function GetJobDirectories(ByVal appDomain As String) As VISDirectoryInfo
        Dim retval As VISDirectoryInfo

        Dim pADS As LanraTor.LanraTor.CRApplicationDomain
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        Dim AD As String
        Dim pPath As String
        Dim pRoot As System.Windows.Forms.TreeNode
        Dim pMsg As PelreTo.PririRia.CRSimpleMessage

        Try
            For Each pADS In m_AppDomains
                If pADS.m_ApplicationDomainName.ToUpper.Trim = appDomain.ToUpper.Trim Then
                    AD = pADS.m_FilePath
                    Exit For
                End If
            Next

            If AD Is Nothing Then
                Throw New VISException("Invalid Application Domain Name")
            End If
            If Not (AD(AD.Length - 1) = "\") Then
                AD = AD & "\"
            End If
            pPath = AD & appDomain.Trim & "\Jobs\"
            ' Is there an active channel to objects on the server?
            If m_Server Is Nothing Then
                Throw New VISException("Not connected")
            Else
                m_Server.Reset(m_Server.ConnectionObject, m_ServerTimeout)
                pCmd = New PelreTo.PririRia.CRProcessCommand("FILEIO_GETJOBSTREENODES", PelreTo.PririRia.CRProcessCommand.CRCommandState.None)
                pMsg = New PelreTo.PririRia.CRSimpleMessage(pPath)
                pCmd.ObjectToProcess = pMsg

                With m_Server

                    .SendObject = pCmd
                    .ExpectedReturnCommand = "PROCESSTREENODES"
                    .Send()

                    If Not (.TimedOutFlag) Then
                        If Not (.ReturnObject Is Nothing) Then
                            ' Ok we got an object back, but we don't know
                            '  what it is, so lets check its type.
                            ' Convert it to the kind we expect to see.
                            If TypeOf (.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                                If TypeOf (CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) Is System.Windows.Forms.TreeNode Then
                                    pRoot = CType(CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, System.Windows.Forms.TreeNode)
                                End If
                            End If
                        End If
                    End If
                    .Reset(.ConnectionObject, m_ServerTimeout)
                End With

                If pRoot Is Nothing Then
                    Throw New VISException("Server returned a null Job Directory object")
                End If
                retval = New VISDirectoryInfo
                retval.Node = "Jobs"
                retval.Tag = CStr(pRoot.Tag)

                RecurseNodes(retval, pRoot)

            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return retval

    End Function

    Private Sub RecurseNodes(ByRef nodeData As VISDirectoryInfo, ByVal root As System.Windows.Forms.TreeNode)
        Dim node As System.Windows.Forms.TreeNode
        Dim childData As VISDirectoryInfo

        For Each node In root.Nodes
            childData = New VISDirectoryInfo
            childData.Node = node.Text
            childData.Tag = CStr(node.Tag)
            nodeData.Nodes.Add(childData)

            RecurseNodes(childData, node)
        Next
    End Sub

#End Region

#Region " Private methods to assist ... "

    Private Function _GetDateTime(ByVal TheDate As String, ByVal TheTime As String) As DateTime
        Dim retdate As DateTime
        Dim justdate As System.DateTime
        Dim justtime As System.DateTime
        Dim newDate As System.DateTime

        If (Not (TheDate Is Nothing)) And (Not (TheTime Is Nothing)) Then
            If Not (TheDate.Trim = "") And Not (TheTime.Trim = "") Then
                ' Convert the date string.
                justdate = CType(TheDate, System.DateTime)
                ' Convert the time string.
                justtime = CType(TheTime, System.DateTime)
                ' Put the time and the date together into a valid 
                ' date.

                ' Format may need to accomodate dates and times.
                newDate = New System.DateTime(justdate.Year, justdate.Month, justdate.Day, justtime.Hour, justtime.Minute, justtime.Second)
                retdate = newDate
            End If
            If Not (TheDate.Trim = "") And (TheTime.Trim = "") Then
                ' Convert the date string.
                justdate = CType(TheDate, System.DateTime)
                newDate = New System.DateTime(justdate.Year, justdate.Month, justdate.Day)
                retdate = newDate

            End If
            If (TheDate.Trim = "") And Not (TheTime.Trim = "") Then
                ' Convert the time string.
                justtime = CType(TheTime, System.DateTime)
                newDate = New System.DateTime(1, 1, 1, justtime.Hour, justtime.Minute, justtime.Second)
                retdate = newDate

            End If
            If (TheDate.Trim = "") And (TheTime.Trim = "") Then
                newDate = CType(Nothing, System.DateTime)
                retdate = newDate
            End If
        Else
            newDate = CType(Nothing, System.DateTime)
            retdate = newDate
        End If

        Return retdate


    End Function


    Private Function ProcessException(ByVal Ex As Exception, ByVal udf As String) As String
        Dim retstr As String
        Dim br As String

        br = ControlChars.CrLf
        If Not (Ex Is Nothing) Then
            retstr = Ex.Message
            If Not (Ex.InnerException Is Nothing) Then
                retstr = retstr & br & " [" & Ex.InnerException.Message & "]"
            End If
            If Not (udf Is Nothing) Then
                retstr = retstr & br & udf
            End If
            If Not (Ex.StackTrace Is Nothing) Then
                retstr = retstr & br & br & Ex.StackTrace
            End If
        End If

        Return retstr
    End Function

#End Region

End Class
