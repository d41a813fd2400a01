Imports System.Xml
Imports CREncryption.CRCryptographyServices

''' <summary>
''' The server connection a client logged on with: host, port, user, password and server timeout.
''' The password is given in plain text through DecryptedPassword; EncryptPassword encrypts it with
''' the project's Crypto, and SaveConnectionData writes only the encrypted form.
''' </summary>
Public Class CRCurrentConnection

    Private Const m_PassCode As String = "PelreTo.PririRia.CRCurrentConnection"

    Private m_Hostname As String = ""
    Private m_Port As String = ""
    Private m_Username As String = ""
    Private m_DecryptedPassword As String = ""
    Private m_EncryptedPassword As String = ""
    Private m_ServerWaitTime As Integer = 0

    Public Sub New()
    End Sub

    Public Property Hostname() As String
        Get
            Return m_Hostname
        End Get
        Set(ByVal Value As String)
            m_Hostname = Value
        End Set
    End Property

    Public Property Port() As String
        Get
            Return m_Port
        End Get
        Set(ByVal Value As String)
            m_Port = Value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return m_Username
        End Get
        Set(ByVal Value As String)
            m_Username = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting a new password drops the encrypted form of the old one; call EncryptPassword again
    ''' before SaveConnectionData.
    ''' </summary>
    Public Property DecryptedPassword() As String
        Get
            Return m_DecryptedPassword
        End Get
        Set(ByVal Value As String)
            m_DecryptedPassword = Value
            m_EncryptedPassword = ""
        End Set
    End Property

    Public Property ServerWaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    Public Sub EncryptPassword()
        m_EncryptedPassword = New Crypto(m_PassCode).EncryptString(m_DecryptedPassword)
    End Sub

    ''' <summary>
    ''' Writes the connection to FilePath as XML, replacing the file. The password is written only
    ''' in the form EncryptPassword made (empty when it was not called).
    ''' </summary>
    Public Sub SaveConnectionData(ByVal FilePath As String)
        Dim Settings As New XmlWriterSettings
        Settings.Indent = True
        Using Writer As XmlWriter = XmlWriter.Create(FilePath, Settings)
            Writer.WriteStartElement("CRCurrentConnection")
            Writer.WriteElementString("Hostname", m_Hostname)
            Writer.WriteElementString("Port", m_Port)
            Writer.WriteElementString("Username", m_Username)
            Writer.WriteElementString("Password", m_EncryptedPassword)
            Writer.WriteElementString("ServerWaitTime", m_ServerWaitTime.ToString())
            Writer.WriteEndElement()
        End Using
    End Sub

End Class
