Imports System.Security.Cryptography
Imports CREncryption.CRCryptographyServices

''' <summary>
''' One user of the server. The password is kept only in encrypted form (Crypto with the key the
''' caller passes); the users file and the connection object carry this object as it is.
''' </summary>
<Serializable()> _
Public Class CRUser

    Private m_Username As String = ""
    Private m_Password As String = ""
    Private m_IsAdmin As Boolean = False
    Private m_CompanyCode As String = ""
    Private m_Email As String = ""
    Private m_Department As String = ""

    Public Sub New(ByVal Username As String, ByVal Pwd As String, ByVal Key As String)
        m_Username = Username
        SetPassword(Pwd, Key)
    End Sub

    Public Sub New(ByVal Username As String, ByVal Pwd As String, ByVal Key As String, _
                   ByVal Company As String, ByVal Email As String, ByVal Dept As String)
        Me.New(Username, Pwd, Key)
        m_CompanyCode = Company
        m_Email = Email
        m_Department = Dept
    End Sub

    Public ReadOnly Property Username() As String
        Get
            Return m_Username
        End Get
    End Property

    Public Property IsAdmin() As Boolean
        Get
            Return m_IsAdmin
        End Get
        Set(ByVal Value As Boolean)
            m_IsAdmin = Value
        End Set
    End Property

    Public Property CompanyCode() As String
        Get
            Return m_CompanyCode
        End Get
        Set(ByVal Value As String)
            m_CompanyCode = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal Value As String)
            m_Email = Value
        End Set
    End Property

    Public Property Department() As String
        Get
            Return m_Department
        End Get
        Set(ByVal Value As String)
            m_Department = Value
        End Set
    End Property

    Public Sub SetPassword(ByVal Pwd As String, ByVal Key As String)
        m_Password = New Crypto(Key).EncryptString(Pwd)
    End Sub

    ''' <summary>
    ''' Raises a CryptographicException or FormatException when Key is not the key the password
    ''' was stored with.
    ''' </summary>
    Public Function GetDecryptedPassword(ByVal Key As String) As String
        Return New Crypto(Key).DecryptString(m_Password)
    End Function

    ''' <summary>
    ''' True when Pwd is the stored password (case-sensitive); False also for a wrong key.
    ''' </summary>
    Public Function IsPassword(ByVal Pwd As String, ByVal Key As String) As Boolean
        If Pwd Is Nothing Then Pwd = ""
        Try
            Return GetDecryptedPassword(Key) = Pwd
        Catch ex As CryptographicException
            Return False
        Catch ex As FormatException
            Return False
        End Try
    End Function

End Class

''' <summary>
''' The users, one a name (names compare without regard to case).
''' </summary>
<Serializable()> _
Public Class CRUsers
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>False when a user of that name is already there.</summary>
    Public Function Add(ByVal Value As CRUser) As Boolean
        If Value Is Nothing OrElse Not Item(Value.Username) Is Nothing Then
            Return False
        End If
        InnerList.Add(Value)
        Return True
    End Function

    Public Function Remove(ByVal Username As String) As Boolean
        Dim u As CRUser = Item(Username)
        If u Is Nothing Then
            Return False
        End If
        InnerList.Remove(u)
        Return True
    End Function

    ''' <summary>The user of that name, or Nothing.</summary>
    Public Function Item(ByVal Username As String) As CRUser
        If Username Is Nothing Then Return Nothing
        For Each u As CRUser In InnerList
            If String.Compare(u.Username, Username, True) = 0 Then
                Return u
            End If
        Next
        Return Nothing
    End Function

    Public Function UpdateUser(ByVal Username As String, ByVal Pwd As String, ByVal Key As String, _
                               ByVal Company As String, ByVal Email As String, ByVal Dept As String) As Boolean
        Dim u As CRUser = Item(Username)
        If u Is Nothing Then
            Return False
        End If
        u.SetPassword(Pwd, Key)
        u.CompanyCode = Company
        u.Email = Email
        u.Department = Dept
        Return True
    End Function

    Public Function ChangeUserPassword(ByVal Username As String, ByVal Pwd As String, ByVal Key As String) As Boolean
        Dim u As CRUser = Item(Username)
        If u Is Nothing Then
            Return False
        End If
        u.SetPassword(Pwd, Key)
        Return True
    End Function

    Public Function SetAdminBit(ByVal Username As String, ByVal IsAdmin As Boolean) As Boolean
        Dim u As CRUser = Item(Username)
        If u Is Nothing Then
            Return False
        End If
        u.IsAdmin = IsAdmin
        Return True
    End Function

    ''' <summary>
    ''' True when the user exists and Pwd is the password. Key must be the key the users were
    ''' stored with (DranoZoFunctions.eValidateMe).
    ''' </summary>
    Public Function ValidateUser(ByVal Username As String, ByVal Pwd As String, ByVal Key As String) As Boolean
        Dim u As CRUser = Item(Username)
        If u Is Nothing Then
            Return False
        End If
        Return u.IsPassword(Pwd, Key)
    End Function

    ''' <summary>The user names.</summary>
    Public Function GetUsersList() As ArrayList
        Dim lst As New ArrayList
        For Each u As CRUser In InnerList
            lst.Add(u.Username)
        Next
        Return lst
    End Function

    ''' <summary>The names of the users of one company (case does not matter).</summary>
    Public Function GetUsersListByCompany(ByVal Company As String) As ArrayList
        Dim lst As New ArrayList
        For Each u As CRUser In InnerList
            If String.Compare(u.CompanyCode, Company, True) = 0 Then
                lst.Add(u.Username)
            End If
        Next
        Return lst
    End Function

End Class

''' <summary>
''' A role of one application domain.
''' </summary>
<Serializable()> _
Public Class CRRole

    Private m_Rolename As String = ""
    Private m_AppDomainName As String = ""

    Public Sub New(ByVal Rolename As String, ByVal sAppDomain As String)
        m_Rolename = Rolename
        m_AppDomainName = sAppDomain
    End Sub

    Public ReadOnly Property Rolename() As String
        Get
            Return m_Rolename
        End Get
    End Property

    Public ReadOnly Property AppDomainName() As String
        Get
            Return m_AppDomainName
        End Get
    End Property

End Class

''' <summary>
''' The roles, one a name and application domain (compared without regard to case).
''' </summary>
<Serializable()> _
Public Class CRRoles
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>False when the role is already there for that domain.</summary>
    Public Function Add(ByVal Value As CRRole) As Boolean
        If Value Is Nothing OrElse Not Find(Value.Rolename, Value.AppDomainName) Is Nothing Then
            Return False
        End If
        InnerList.Add(Value)
        Return True
    End Function

    Public Function Remove(ByVal Rolename As String, ByVal sAppDomain As String) As Boolean
        Dim r As CRRole = Find(Rolename, sAppDomain)
        If r Is Nothing Then
            Return False
        End If
        InnerList.Remove(r)
        Return True
    End Function

    ''' <summary>The CRRole objects.</summary>
    Public Function GetRolesList() As ArrayList
        Return New ArrayList(InnerList)
    End Function

    Private Function Find(ByVal Rolename As String, ByVal sAppDomain As String) As CRRole
        For Each r As CRRole In InnerList
            If String.Compare(r.Rolename, Rolename, True) = 0 AndAlso String.Compare(r.AppDomainName, sAppDomain, True) = 0 Then
                Return r
            End If
        Next
        Return Nothing
    End Function

End Class

''' <summary>
''' One user-role link: the user holds the role in the application domain.
''' </summary>
<Serializable()> _
Public Class DranoZo

    Private m_Username As String = ""
    Private m_Rolename As String = ""
    Private m_AppDomainName As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Username As String, ByVal Rolename As String, ByVal sAppDomain As String)
        m_Username = Username
        m_Rolename = Rolename
        m_AppDomainName = sAppDomain
    End Sub

    Public Property Username() As String
        Get
            Return m_Username
        End Get
        Set(ByVal Value As String)
            m_Username = Value
        End Set
    End Property

    Public Property Rolename() As String
        Get
            Return m_Rolename
        End Get
        Set(ByVal Value As String)
            m_Rolename = Value
        End Set
    End Property

    Public Property AppDomainName() As String
        Get
            Return m_AppDomainName
        End Get
        Set(ByVal Value As String)
            m_AppDomainName = Value
        End Set
    End Property

End Class
