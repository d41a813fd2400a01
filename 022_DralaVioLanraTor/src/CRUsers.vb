Option Explicit On
Option Strict On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

Public Class DranoZoFunctions

    ''' <summary>
    ''' Every call in this class that creates, updates, checks or decrypts a user password passes
    ''' this same constant as its key argument, so all those calls must share one value.
    ''' </summary>
    Public Const eValidateMe As String = "ENCRYPTION_KEY_PLACEHOLDER"

    Public Enum ErrorTypes as Integer
        InvalidEncryptionKey
        InvalidFilename
    End Enum

    ''' <summary>
    ''' Paths of the three binary files. They stay empty until a constructor or property sets them,
    ''' and every operation reads or creates the file at the path current at the time of the call.
    ''' </summary>
    Private m_UserFilename		As String = ""
    Private m_RoleFilename		As String = ""
    Private m_UserRoleFilename	As String = ""
    Private m_LastError         As ErrorTypes
    Private m_LastErrorString	As String
    ''' <summary>
    ''' Number of extra one-second retries GetLockedFileHandle makes when a file cannot be opened.
    ''' It is loaded from CRConfigFile at the end of each constructor and is 0 until then.
    ''' </summary>
    Private m_FileTimeout       As Integer	

    ' -----------------------------------------------------------------------
    ' --- Constructor Overloading: I'm sure there is a better way, but it's working for this library too
    ' ----------------------------------------------------------------------- 

    Public Sub New()
        ' --- Get the file timeout from the registy
        Dim cfg As BradaVex.CR.CRConfigFile = New BradaVex.CR.CRConfigFile
        ' The parameterless form sets no filenames, so the three filename properties must be
        ' assigned before any user or role operation is called.
        Dim li As Integer = cfg.ConfigSettings.ServerTimeout
        cfg.Cleanup
        cfg = Nothing
        m_FileTimeout = li
    End Sub
    Public Sub New(ByVal UserFilename As String)
        m_UserFileName = UserFilename
        m_RoleFileName = ""
        m_UserRoleFilename = ""
        ' The user file is checked, and created if missing, before the timeout is loaded below.
        ' m_FileTimeout is still 0 at this point, so that first write gets a single open attempt.
        ValidateUserFile
        ' --- Get the file timeout from the registry
        Dim cfg As BradaVex.CR.CRConfigFile = New BradaVex.CR.CRConfigFile
        Dim li As Integer = cfg.ConfigSettings.ServerTimeout
        cfg.Cleanup
        cfg = Nothing
        m_FileTimeout = li
    End Sub
    Public Sub New(ByVal UserFilename As String,ByVal RoleFilename As String,ByVal UserRoleFilename As String)
        m_UserFileName = UserFilename
        m_RoleFileName = RoleFilename
        m_UserRoleFilename = UserRoleFilename
        ' Each of the three files is created with its default administrator entry if it does not
        ' exist. As in the single-file form, this runs while m_FileTimeout is still 0.
        ValidateUserFile
        ValidateRoleFile
        ValidateUserRoleFile
        ' --- Get the file timeout from the registry
        Dim cfg As BradaVex.CR.CRConfigFile = New BradaVex.CR.CRConfigFile
        Dim li As Integer = cfg.ConfigSettings.ServerTimeout
        cfg.Cleanup
        cfg = Nothing
        m_FileTimeout = li
    End Sub

    ReadOnly Property LastError() As ErrorTypes
        Get
            Return m_LastError
        End Get
    End Property

    ReadOnly Property LastErrorString() As String
        Get
            Return m_LastErrorString
        End Get
    End Property

    ''' <summary>
    ''' Changing a path does not touch the disk; the file at the new path is checked, or created, on
    ''' the next operation that uses it.
    ''' </summary>
    Property UserFilename() As String
        Get
            Return m_UserFilename
        End Get
        Set(ByVal Value As String)
            m_UserFilename = Value
        End Set
    End Property

    Property RoleFilename() As String
        Get
            Return m_RoleFilename
        End Get
        Set(ByVal Value As String)
            m_RoleFilename = Value
        End Set
    End Property

    Property UserRoleFilename() As String
        Get
            Return m_UserRoleFilename
        End Get
        Set(ByVal Value As String)
            m_UserRoleFilename = Value
        End Set
    End Property

    ' -----------------------------------------------------------------------
    ' --- General User functions - Add/Delete/Change/Validate etc
    ' -----------------------------------------------------------------------

    Public Function AddUser( ByVal Username As String, _
                             ByVal Pwd As String, _
                             ByVal IsAdmin As Boolean) As Boolean

        ' Flow shared by every user mutation: make sure the file exists, deserialize the whole
        ' collection, change it in memory, then rewrite the whole file. A failed write turns a
        ' successful change into False.
        Dim rc As Boolean = False

        ValidateUserFile()
        Dim u As CRUser
        ' A Nothing result means the file could not be locked or deserialized; the user is then
        ' not added and False is returned.
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            u = New CRUser(Username, Pwd, eValidateMe)
            u.IsAdmin = IsAdmin
            ' rc reflects CRUsers.Add, and the file is rewritten even when Add reports False.
            rc = cU.Add(u)
            If Not WriteUserFile(cU) Then rc = False
        End If
        Return rc

    End Function

    Public Function AddUser( ByVal Username As String, _
                             ByVal Pwd As String, _
                             ByVal Company As String, _
                             ByVal Email As String, _
                             ByVal Dept As String) As Boolean

        Dim rc As Boolean = False

        ValidateUserFile()
        Dim u As CRUser
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            u = New CRUser(Username, Pwd, eValidateMe, Company, Email, Dept)
            ' This profile form always creates a non-admin user; admin status needs the other
            ' overload or SetAdminBit.
            u.IsAdmin = False
            rc = cU.Add(u)
            If Not WriteUserFile(cU) Then rc = False
        End If
        Return rc

    End Function


    Public Function CreateUserLike(ByVal fromUser As string, _
                                   ByVal toUser As string, _
                                   ByVal Pwd As String, _
                                   ByVal Company As String, _
                                   ByVal Email As String, _
                                   ByVal Dept As String) As Boolean 

        ' Creates toUser with the given profile, then copies each role and app domain link of
        ' fromUser onto toUser. No links are copied if the new user cannot be added.
        Dim UserRoleAL As ArrayList
        Dim rc As Boolean = False
        rc = AddUser(toUser, Pwd, Company, Email, Dept)
        If rc
            ' copy the roles from the source user to the target user
            ValidateUserRoleFile
            Dim UserRoles As DranoZos = ReadUserRoleFile
            If Not UserRoles Is Nothing 
                UserRoleAL = UserRoles.GetRoles(fromUser)
                For Each ur As DranoZo In UserRoleAL
                    Dim rlName As String = ur.Rolename
                    Dim appDom As String = ur.AppDomainName
                    ' rc ends as the result of the last copied Add; if fromUser has no links it
                    ' stays True from AddUser. Example: with links A and B, where only B's Add
                    ' fails, the result is False even though A was copied.
                    rc = UserRoles.Add(toUser, rlName, appDom)
                Next
                ' The link file is written once, after all copies, and the write result does not
                ' change rc.
                WriteUserRoleFile(UserRoles)
            End If
        End If
        UserRoleAL = Nothing
        Return rc
    End Function


    ''' <summary>
    ''' Private. A user record is removed through DeleteAllTracesOfUser, which clears the user's
    ''' role links before calling this.
    ''' </summary>
    Private Function DeleteUser( ByVal Username As String) As Boolean

        Dim rc As Boolean = False

        ' The comparison ignores case, so "Administrator" and "administrator" are both refused and
        ' the seeded account cannot be removed this way.
        If Username.ToUpper = "ADMINISTRATOR" Then
            Return False
        End If

        ValidateUserFile()
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            rc = cU.Remove(Username)
            If Not WriteUserFile(cU) Then rc = False
        End If
        Return rc

    End Function

    Public Function UpdateUserInfo( ByVal Username As String, _
                                    ByVal Pwd As String, _
                                    ByVal Company As String, _
                                    ByVal Email As String, _
                                    ByVal Dept As String) As Boolean

        Dim rc As Boolean = False

        ValidateUserFile()
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            ' A blank or whitespace-only password means keep the current one: it is decrypted and
            ' passed back so that UpdateUser stores the same value. If the user is not found, Pwd
            ' stays blank for the UpdateUser call.
            If Pwd.Trim = ""
                Dim user As CrUser = cU.Item(Username)
                If Not user Is Nothing Then Pwd = user.GetDecryptedPassword(eValidateMe)
            End If
            rc = cU.UpdateUser(Username, Pwd, eValidateMe, Company, Email, Dept)
            If Not WriteUserFile(cU) Then rc = False
        End If
        Return rc

    End Function

    Public Function ChangeUserPassword( ByVal Username As String, _
                                        ByVal Pwd As String) As Boolean

        Dim rc As Boolean
        ValidateUserFile()
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            ' rc is False by default, so an unreadable file gives False.
            rc = cU.ChangeUserPassword(Username, Pwd, eValidateMe)
            If Not WriteUserFile(cU) Then rc = False
        End If
        Return rc

    End Function

    Public Function SetAdminBit(ByVal Username As String, ByVal IsAdmin As Boolean) As Boolean

        Dim rc As Boolean

        ValidateUserFile()
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            ' rc stays False when the file cannot be read, and a failed write also forces False.
            rc = cU.SetAdminBit(Username, IsAdmin)
            If Not WriteUserFile(cU) Then rc = False
        End If
        Return rc

    End Function

    Public Function ValidateUser( ByVal Username As String, _
                                  ByVal Pwd As String) As Boolean

        Dim rc As Boolean = False

        ValidateUserFile()
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            ' The collection is written back after the check whatever the result, and the outcome
            ' of that write does not affect the returned value.
            rc = cU.ValidateUser(Username, Pwd, eValidateMe)
            WriteUserFile(cU)
        End If
        Return rc

    End Function

    Public Function GetUser( ByVal Username As String) As CRUser

        Dim rc As Boolean = False

        ValidateUserFile()
        Dim cU As CRUsers = ReadUserFile()
        Dim retUser As CRUser = Nothing
        If Not cU Is Nothing
            ' The returned CRUser comes from a collection deserialized for this call alone.
            ' Changing it does not update the file unless another method writes the file.
            retUser = CU.Item(Username)
        End If
        Return retUser

    End Function


    Public Function GetUsersDepartment( ByVal Username As String) As String

        Dim rc As Boolean = False
        Dim sRC As String = ""
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            Dim cUser As CRUser = cU.Item(Username)
            ' An unknown user yields an empty string, the same result as a user whose Department
            ' is empty.
            If Not IsNothing(cUser)
                sRC  = cUser.Department
            End If
        End If
        Return sRC
    End Function


    Public Function GetUsersCompany( ByVal Username As String) As String

        Dim rc As Boolean = False
        Dim sRC As String = ""
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            Dim cUser As CRUser = cU.Item(Username)
            If Not IsNothing(cUser)
                sRC  = cUser.CompanyCode
            End If
        End If
        Return sRC
    End Function

    Public Function GetUsersEMail( ByVal Username As String) As String

        Dim rc As Boolean = False
        Dim sRC As String = ""
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            Dim cUser As CRUser = cU.Item(Username)
            If Not IsNothing(cUser)
                sRC  = cUser.Email
            End If
        End If
        Return sRC
    End Function

    Public Function GetUserDecryptedPassword( ByVal Username As String) As String
        Dim rc As Boolean = False
        Dim sRC As String = ""
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            Dim cUser As CRUser = cU.Item(Username)
            If Not IsNothing(cUser)
                sRC  = cUser.GetDecryptedPassword(eValidateMe)
                ' The length test keeps Chars(0) off an empty string. Only one leading double
                ' quote is removed: a decrypted value of a quote followed by abc comes back as
                ' abc, while a second leading quote and any trailing quote are kept.
                If sRC.Length > 0 AndAlso sRC.Chars(0) = """"c
                    sRC = sRC.Substring (1)
                End If
            End If
        End If
        Return sRC
    End Function

    ' -----------------------------------------------------------------------
    ' --- User File access
    ' -----------------------------------------------------------------------

    Private Sub ValidateUserFile()
        ' The file is created only when absent. An existing file that cannot be read is left
        ' alone, and later reads return Nothing.
        If Not File.Exists(m_UserFilename) Then
            CreateNewUserFile()
        End If
    End Sub

    Private Sub CreateNewUserFile()
        Dim u As CRUser
        Dim cU As CRUsers = new CRUsers()
        ' A new user file is seeded with a single user named administrator, keyed with
        ' eValidateMe. DeleteUser and DeleteAllTracesOfUser refuse to remove that name.
        u = new CRUser("administrator", "manager", eValidateMe)
        cU.Add(u)
        WriteUserFile(cU)
    End Sub

    ''' <summary>
    ''' Serializes the whole collection over the file. FileMode.Create truncates the previous
    ''' contents, so the collection passed in must be the complete set. Returns False if the lock
    ''' cannot be taken, in which case no message is set, or if serialization throws, in which case
    ''' the text goes to LastErrorString.
    ''' </summary>
    Private Function WriteUserFile(ByVal Users As CRUsers) As Boolean
        Dim rc As Boolean = True
        Dim fs As FileStream
        Dim bf As BinaryFormatter

        Try
            fs = GetLockedFileHandle(m_UserFilename, m_FileTimeout, FileMode.create, FileAccess.Write)
            if Not fs is Nothing
                bf = New BinaryFormatter()
                bf.Serialize(fs, Users)
            Else
                rc = false
            End If
        Catch ex As Exception
            rc = False
            m_LastErrorString = ParseException(ex)
        Finally
            CleanUpFileStream(fs)
            If Not bf Is Nothing Then bf = Nothing
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' Returns Nothing rather than throwing when the file cannot be locked within the timeout or
    ''' cannot be deserialized; every caller checks for Nothing before use.
    ''' </summary>
    Private Function ReadUserFile() As CRUsers

        Dim fs As FileStream
        Dim bf As BinaryFormatter

        Try
            fs = GetLockedFileHandle(m_UserFilename, m_FileTimeout, FileMode.open, FileAccess.Read)
            if Not fs Is Nothing
                bf = New BinaryFormatter()
                ' The Finally block runs after Deserialize has produced the return value, so the
                ' stream is closed only once the collection has been fully read.
                Return CType(bf.Deserialize(fs), CRUsers)
            Else
                return nothing
            End If
        Catch ex As Exception
            m_LastErrorString = ParseException(ex)
            return nothing
        Finally
            CleanUpFileStream(fs)
            If Not bf Is Nothing Then bf = Nothing
        End Try

    End Function

    Public Function GetUsersList() As ArrayList
        ' Assigning the function name sets the default result, so Nothing is returned when the
        ' file cannot be read.
        GetUsersList = Nothing
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            Return cU.GetUsersList()
        End If
    End Function

    Public Function DoesUserExist(ByVal Username As String) As Boolean
        Dim rc As Boolean = False
        Dim ArL As ArrayList = Nothing
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            Dim iUser As CRUser
            ' A linear scan that ignores case, enumerating the collection directly as CRUser
            ' items; the first match ends the loop.
            For Each iUser In cU
                If iUser.Username.ToUpper = Username.ToUpper Then
                    rc = True
                    exit For
                End If
            Next
        End If
        Return rc
    End Function

    Public Function GetUsersListByCompany(ByVal sCompany As String) As ArrayList
        GetUsersListByCompany = Nothing
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        If Not cU Is Nothing
            ' The company filter is applied by CRUsers.GetUsersListByCompany on a fresh read of
            ' the file.
            Return cU.GetUsersListByCompany(sCompany)
        End If
    End Function

    ' -----------------------------------------------------------------------
    ' --- Role File access / file access
    ' -----------------------------------------------------------------------

    Private Sub ValidateRoleFile()
        ' The same lazy creation rule as the user file, keyed on m_RoleFilename.
        If Not File.Exists(m_RoleFilename)
            CreateNewRoleFile()
        End if
    End Sub

    Private Sub CreateNewRoleFile()
        Dim r As CRRole
        Dim cR As CRRoles = new CRRoles()
        ' A new role file holds one role, administrator, in SharedDomain. DeleteAllTracesOfRole
        ' refuses every role in that domain.
        r = new CRRole("administrator", "SharedDomain")
        cR.Add(r)
        WriteRoleFile(cR)
    End Sub

    ''' <summary>
    ''' The same whole-file overwrite and failure rules as WriteUserFile, applied to the role
    ''' collection.
    ''' </summary>
    Private Function WriteRoleFile(ByVal Roles As CRRoles) As Boolean
        Dim rc As Boolean = True
        Dim fs As FileStream
        Dim bf As BinaryFormatter

        Try
            fs = GetLockedFileHandle(m_RoleFilename, m_FileTimeout, FileMode.create, FileAccess.Write)
            if Not fs is Nothing
                bf = New BinaryFormatter()
                bf.Serialize(fs, Roles)
            Else
                rc = false
            End If
        Catch ex As Exception
            rc = False
            m_LastErrorString = ParseException(ex)
        Finally
            CleanUpFileStream(fs)
            If Not bf Is Nothing Then bf = Nothing
        End Try
        Return rc
    End Function

    Private Function ReadRoleFile() As CRRoles

        Dim fs As FileStream
        Dim bf As BinaryFormatter

        Try
            fs = GetLockedFileHandle(m_RoleFilename, m_FileTimeout, FileMode.open, FileAccess.Read)
            if Not fs Is Nothing
                bf = New BinaryFormatter()
                Return CType(bf.Deserialize(fs), CRRoles)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            m_LastErrorString = ParseException(ex)
            return nothing
        Finally
            CleanUpFileStream(fs)
            If Not bf Is Nothing Then bf = Nothing
        End Try
    End Function


    ' -----------------------------------------------------------------------
    ' --- General Role functions - Add/Delete
    ' -----------------------------------------------------------------------

    Public Function AddRole( ByVal Rolename As String, _
                             ByVal sAppDomain As String) As Boolean

        Dim rc As Boolean = False

        ValidateRoleFile()
        Dim u As CRRole
        Dim cU As CRRoles = ReadRoleFile()
        if not cU is nothing
            u = New CRRole(Rolename, sAppDomain)
            rc = cU.Add(u)
            ' Unlike the user functions, the role and link mutations ignore the write result, so
            ' rc reports only the in-memory change.
            WriteRoleFile(cU)
        end if
        Return rc

    End Function


    ''' <summary>
    ''' Private. DeleteAllTracesOfRole removes the role's user links before calling this.
    ''' </summary>
    Private Function DeleteRole( ByVal Rolename As String, _
                                 ByVal sAppDomain As String) As Boolean

        Dim rc As Boolean = False

        ValidateRoleFile()
        Dim cU As CRRoles = ReadRoleFile()
        if not cU is nothing
            rc = cU.Remove (Rolename, sAppDomain)
            WriteRoleFile(cU)
        end if
        Return rc

    End Function

    Public Function GetRolesList() As ArrayList
        GetRolesList = Nothing
        ValidateRoleFile
        Dim cU As CRRoles = ReadRoleFile()
        if not cU is nothing
            Return cU.GetRolesList()
        end if
    End Function

    ' -----------------------------------------------------------------------
    ' --- User / Role File access
    ' -----------------------------------------------------------------------

    Private Sub ValidateUserRoleFile()
        ' --- If missing create it
        If Not File.Exists(m_UserRoleFilename) Then
            CreateNewUserRoleFile()
        End If
    End Sub

    Private Sub CreateNewUserRoleFile()

        Dim ur As DranoZo
        Dim cUR As DranoZos = new DranoZos()
        ' The seeded link gives administrator the Administer role in SharedDomain, not a role
        ' named administrator. CRSecurityCheck.IsUserAnAdministrator looks for the latter, while
        ' the Administer-based checks accept this link.
        ur = new DranoZo("administrator", "Administer", "SharedDomain")
        cUR.Add(ur)
        WriteUserRoleFile(cUR)

    End Sub

    ''' <summary>
    ''' The same overwrite and failure rules as WriteUserFile. Every caller in this class ignores
    ''' its result.
    ''' </summary>
    Private Function WriteUserRoleFile(ByVal UserRoles As DranoZos) As Boolean
        Dim rc As Boolean = True
        Dim fs As FileStream
        Dim bf As BinaryFormatter

        Try
            fs = GetLockedFileHandle(m_UserRoleFilename, m_FileTimeout, FileMode.create, FileAccess.Write)
            if Not fs is Nothing
                bf = New BinaryFormatter()
                bf.Serialize(fs, UserRoles)
            Else
                rc = false
            End If
        Catch ex As Exception
            rc = False
            m_LastErrorString = ParseException(ex)
        Finally
            CleanUpFileStream(fs)
            If Not bf Is Nothing Then bf = Nothing
        End Try
        Return rc
    End Function

    Private Function ReadUserRoleFile() As DranoZos

        Dim fs As FileStream
        Dim bf As BinaryFormatter

        Try
            fs = GetLockedFileHandle(m_UserRoleFilename, m_FileTimeout, FileMode.open, FileAccess.Read)
            if Not fs Is Nothing
                bf = New BinaryFormatter()
                return CType(bf.Deserialize(fs), DranoZos)
            else
                return nothing
            End If
        Catch ex As Exception
            m_LastErrorString = ParseException(ex)
            return nothing
        Finally
            CleanUpFileStream(fs)
            If Not bf Is Nothing Then bf = Nothing
        End Try

    End Function
    ' -----------------------------------------------------------------------
    ' --- General User/Role functions - Add/Delete/IsUserInRole 
    ' -----------------------------------------------------------------------

    Public Function AddUserToRole( ByVal User As String, _
                                   ByVal Role As String, _
                                   ByVal sAppDomain As String) As Boolean

        Dim rc As Boolean = False

        ValidateUserRoleFile()
        Dim u As DranoZo
        Dim cUR As DranoZos = ReadUserRoleFile()
        If not cUR is nothing
            ' A link is a user, role and app domain triple, so the same role name in two domains
            ' needs two links.
            u = New DranoZo(User, Role, sAppDomain)
            rc = cUR.Add(u)
            WriteUserRoleFile(cUR)
        End If
        Return rc

    End Function

    Public Function RemoveUserFromRole( ByVal User As String, _
                                        ByVal Role As String, _
                                        ByVal sAppDomain As String) As Boolean

        Dim rc As Boolean = False

        ValidateUserRoleFile()
        Dim cUR As DranoZos = ReadUserRoleFile()
        If Not cUR is nothing
            ' User, role and app domain are passed to the collection, and rc is its result alone.
            rc = cUR.RemoveUserFromRole(User, Role, sAppDomain)
            WriteUserRoleFile(cUR)
        End If
        Return rc

    End Function

    ' -----------------------------------------------------------------------
    ' --- Who does a user belong to
    ' -----------------------------------------------------------------------

    Public Function GetRolesForUser(byVal User As String) As ArrayList
        GetRolesForUser = Nothing
        ValidateUserRoleFile
        Dim cUR As DranoZos = ReadUserRoleFile()
        if not cUR is nothing
            ' Returns Nothing when the link file cannot be read; otherwise it returns what
            ' DranoZos.GetRoles gives for User.
            Return cUR.GetRoles(User)
        end if
    End Function

    ' -----------------------------------------------------------------------
    ' --- Who is in a role
    ' -----------------------------------------------------------------------

    Public Function GetUsersForRole(ByVal Role As String, ByVal sAppDomain As String) As ArrayList
        GetUsersForRole = Nothing
        ValidateUserRoleFile()
        Dim cUR As DranoZos = ReadUserRoleFile()
        if not cUR is nothing
           Return cUR.GetUsers(Role, sAppDomain)
        end if
    End Function

    ' -----------------------------------------------------------------------
    ' --- Determine if a user is in the specified role
    ' -----------------------------------------------------------------------

    Public Function IsUserInRole(ByVal User As String, _
                                 ByVal Role As String, _
                                 ByVal sAppDomain As String) As Boolean
        ' Assigning Nothing to a Boolean result sets it to False, so an unreadable file answers
        ' "not in role".
        IsUserInRole = Nothing
        ValidateUserRoleFile()
        Dim cUR As DranoZos = ReadUserRoleFile()
        if not cUR is nothing
            Return cUR.IsUserInRole(User, Role, sAppDomain)
        end if
    End Function

    ' --- Get the total user roles
    Public Function GetAllUserRoles() As DranoZos
        GetAllUserRoles = Nothing
        ValidateUserRoleFile()
        ' Returns the whole deserialized link collection, or Nothing if the file cannot be read.
        GetAllUserRoles = ReadUserRoleFile()
    End Function

    ' --- Removes all references to a user in the data to this user
    Public Function DeleteAllTracesOfUser(ByVal Username As String) As Boolean

        ' --- you cannot delete admin
        If Username.ToUpper = "ADMINISTRATOR" Then
            Return False
        End If

        ' Role links are removed and written first, then the user record is deleted. The return
        ' value reflects only the user deletion, so True can come back even if the link write
        ' returned False.
        Dim rc As Boolean = False

        ValidateUserRoleFile()
        Dim cUR As DranoZos = ReadUserRoleFile()
        if not cUR is nothing
            cUR.RemoveAllTracesOfUser(Username)
            WriteUserRoleFile(cUR)
        End If

        ' --- remove the user from the users file
        rc = DeleteUser(Username)

        Return rc

    End Function

    ' --- Removes all references to a role in the data to this role
    Public Function DeleteAllTracesOfRole(ByVal Rolename As String, _
                                          ByVal sAppDomain As String) As Boolean

        Dim MaxWait As Integer = 1000
        ' Any role in SharedDomain, in any letter case, is refused before any file is touched.
        If sAppDomain.ToUpper = "SHAREDDOMAIN"
            Return False
        End If
        Dim rc As Boolean = false

        ValidateUserRoleFile()
        Dim cUR As DranoZos = ReadUserRoleFile()
        if not cUR is nothing
            rc = cUR.RemoveAllTracesOfRole(Rolename, sAppDomain)
            WriteUserRoleFile (cUR)
        End If
        ' rc is replaced by the result of DeleteRole, so the returned value reports whether the
        ' role definition was removed, not whether its links were.
        rc = DeleteRole (Rolename, sAppDomain)

        Return rc

    End Function

    ' --- This function returns three sets of data: users, roles and userroles
    Public Function GetAllUserAndRoleData() As CRUsersAndRoleData

        ' Each file is checked and read in turn under its own lock, so the three sets are not read
        ' as one snapshot. Any member of the result is Nothing if its read failed.
        ValidateUserFile
        Dim cU As CRUsers = ReadUserFile()
        ValidateRoleFile
        Dim cR As CRRoles = ReadRoleFile()
        ValidateUserRoleFile
        Dim cUR As DranoZos = ReadUserRoleFile()
        ' The constructor takes its arguments in the order links, users, roles.
        Return New CRUsersAndRoleData(cUR, cU, cR)

    End Function

    ' *******************************************************************
    ' ****************** File helper functions **************************
    ' *******************************************************************

    Private Function GetLockedFileHandle(ByVal FileName As String, _
                                         ByVal FileTimeout As Integer, _
                                         ByVal fm As FileMode, _
                                         ByVal fa As FileAccess) As FileStream

        ' Opens with FileShare.None, so no other handle can read or write the file while this
        ' stream is open. On failure it sleeps one second and retries until the attempt count
        ' exceeds FileTimeout.
        Dim fs As FileStream
        Dim RetryAttempts As Integer = 0
        Dim FileOpened As Boolean = False
        Dim Retry As Boolean = True

        While Retry = True
            Try
                fs = new FileStream(FileName, fm, fa, FileShare.none)
                FileOpened = True
                Retry = False
            Catch ex As Exception
                fs = nothing
                Retry = True
            Finally
                If FileOpened = False Then
                    RetryAttempts = RetryAttempts + 1
                    ' --- wait a second before the next try
                    Threading.Thread.Sleep(1000)
                    ' Example: a FileTimeout of 3 allows four attempts, each failure followed by a
                    ' one-second sleep, about four seconds before giving up; 0 or less allows one
                    ' attempt. Any exception counts as a failure, including a missing file under
                    ' FileMode.Open.
                    If RetryAttempts > FileTimeout Then
                        ' --- Do not rety on the last time through
                        Retry = False
                    End If
                Else
                    ' --- The file is open, do not retry
                    Retry = False
                End If
            End Try
        End While

        If fs Is Nothing Then
            FileOpened = False
        End If

        ' Nothing means the file could not be opened. No error text is recorded here, so
        ' LastErrorString may still hold an older message.
        Return fs

    End Function

    ''' <summary>
    ''' Closing releases the exclusive lock. Assigning Nothing changes only this ByVal copy, not the
    ''' caller's variable.
    ''' </summary>
    Private Sub CleanUpFileStream(ByVal fs As FileStream)
        If Not fs Is Nothing
            fs.Close()
            fs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the message, then the inner exception's message in brackets on the next line, then a
    ''' blank line and the stack trace. Only one level of inner exception is included, and a Nothing
    ''' exception gives an empty string.
    ''' </summary>
    Private Function ParseException(ByVal Ex As Exception) As String

        Dim rc As String = ""

        Dim NewLine As String = vbNewLine
        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                rc = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                rc = rc & NewLine & " [" & Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                rc = rc & NewLine & NewLine & Ex.StackTrace
            End If
        End If

        Return rc

    End Function


End Class

''' <summary>
''' Marked Serializable so that a BinaryFormatter can write it together with its three collections.
''' Any field may be Nothing when GetAllUserAndRoleData could not read the matching file.
''' </summary>
<Serializable()> _
Public Class CRUsersAndRoleData
    Public Users AS CRUsers
    Public Roles As CRRoles
    Public UserRoles AS DranoZos
    Public Sub New(ByVal vUserRoles As DranoZos, _
                   ByVal vUsers As CRUsers, _
                   ByVal vRoles As CRRoles)

        Users = vUsers
        Roles = vRoles
        UserRoles = vUserRoles

    End Sub
End Class

' -----------------------------------------------------------------------
' --- This objects helps by taking the roles of a user and
' --- implimenting different security checks.
' --- currently, isadmin and does the user have these capabilities
' --- Administer, Design, JobControl
' -----------------------------------------------------------------------
Public Class CRSecurityCheck

    ''' <summary>
    ''' Yes is 0 and No is 1, and every other member is an alias of one of them. aOK, CanDesignIn
    ''' and HasAccess compare equal to Yes; NO_ACCESS and AccessDenied compare equal to No.
    ''' </summary>
    Enum SecurityAnswers As Integer
        Yes
        No
        NO_ACCESS = No
        aOK = Yes
        CanDesignIn = Yes
        HasAccess = Yes
        AccessDenied = No
    End Enum

    ''' <summary>
    ''' Every check enumerates these items as DranoZo, reading Rolename and AppDomainName, and each
    ''' check rescans the whole list.
    ''' </summary>
    Public urData As ArrayList

    ' -----------------------------------------------------------------------
    ' --- Constructor, resets the information object for this instance
    ' -----------------------------------------------------------------------
    Public Sub New(ByVal CurRoles As ArrayList)
        urData = CurRoles
    End Sub

    ' -----------------------------------------------------------------------
    ' --- Security check functions
    ' -----------------------------------------------------------------------
    Public Function IsUserAnAdministrator() As SecurityAnswers

        Dim Answer As SecurityAnswers
        ' An unassigned SecurityAnswers holds Yes because Yes is 0, so each check sets No before
        ' scanning.
        Answer = SecurityAnswers.No

        For Each iUserRole AS DranoZo In urData
            ' Only this role name is compared without regard to case. The domain is ignored, so an
            ' administrator link in any domain counts.
            If iUserRole.Rolename.ToUpper = "ADMINISTRATOR"
                Answer = SecurityAnswers.Yes
                Exit For
            End if
        Next

        Return Answer

    End Function

    Public Function DoesUserHaveAnyDesignCapability() As SecurityAnswers

        Dim Answer As SecurityAnswers
        ' Administrators get Yes from every capability check before the list is scanned.
        If IsUserAnAdministrator = SecurityAnswers.Yes
            Answer = SecurityAnswers.Yes
            Return Answer
        End If

        Answer = SecurityAnswers.No

        For Each iUserRole AS DranoZo In urData
            ' Role names here must match exactly, case included; Design or Administer in any
            ' domain qualifies.
            If iUserRole.Rolename = "Administer" Or iUserRole.Rolename = "Design"
                Answer = SecurityAnswers.Yes
                Exit For
            End if
        Next

        Return Answer

    End Function

    Public Function DoesUserHaveAnyJobControlCapability() As SecurityAnswers

        Dim Answer As SecurityAnswers 
        If IsUserAnAdministrator = SecurityAnswers.Yes
            Answer = SecurityAnswers.Yes
            Return Answer
        End If

        Answer = SecurityAnswers.No
        For Each iUserRole AS DranoZo In urData
            ' JobControl or Administer in any domain qualifies; a Design link alone does not.
            If iUserRole.Rolename = "Administer" Or iUserRole.Rolename = "JobControl"
                Answer = SecurityAnswers.Yes 
                Exit For
            End if
        Next

        Return Answer

    End Function

    Public Function CanUserDesignIn(ByVal appDom As String) As SecurityAnswers

        Dim Answer As SecurityAnswers
        If IsUserAnAdministrator = SecurityAnswers.Yes
            Answer = SecurityAnswers.Yes
            Return Answer
        End If
        Answer = SecurityAnswers.No

        For Each iUserRole AS DranoZo In urData
            ' The domain match ignores case: a Design link in Sales answers Yes here for appDom
            ' SALES, but No from CanUserJobControlIn for the same domain.
            If iUserRole.AppDomainName.ToUpper = appDom.ToUpper
                If iUserRole.Rolename = "Administer" Or iUserRole.Rolename = "Design"
                    Answer = SecurityAnswers.Yes
                    Exit For
                End If
            End If
        Next

        Return Answer

    End Function

    Public Function CanUserJobControlIn(ByVal appDom As String) As SecurityAnswers

        Dim Answer As SecurityAnswers
        If IsUserAnAdministrator = SecurityAnswers.Yes
            Answer = SecurityAnswers.Yes
            Return Answer
        End If
        Answer = SecurityAnswers.No

        For Each iUserRole AS DranoZo In urData
            If iUserRole.AppDomainName.ToUpper = appDom.ToUpper
                If iUserRole.Rolename = "Administer" Or iUserRole.Rolename = "JobControl"
                    Answer = SecurityAnswers.Yes
                    Exit For
                End If
            End If
        Next

        Return Answer

    End Function

    Public Function CanUserAdministerIn(ByVal appDom As String) As SecurityAnswers

        Dim Answer As SecurityAnswers
        If IsUserAnAdministrator = SecurityAnswers.Yes
            Answer = SecurityAnswers.Yes
            Return Answer
        End If
        Answer = SecurityAnswers.No

        For Each iUserRole AS DranoZo In urData
            If iUserRole.AppDomainName.ToUpper = appDom.ToUpper
                ' Only Administer qualifies here; Design or JobControl links in the same domain do
                ' not.
                If iUserRole.Rolename = "Administer"
                    Answer = SecurityAnswers.Yes
                    Exit For
                End If
            End If
        Next

        Return Answer

    End Function

End Class
