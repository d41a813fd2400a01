' Loads and saves application settings as CRConfig.xml in the application's base folder, using
' XmlSerializer over the public fields of CRConfig. CRConfigFile holds one FileStream, which
' GetLockedFileHandle opens with FileShare.None. ReadConfigfile and WriteConfigFile each release
' any earlier stream through Cleanup before reopening it. A failed read always leaves a default
' CRConfig in place, so ConfigSettings is not Nothing after a read. CRConfig supplies the default
' values, a field-by-field ISerializable path with per-field fallbacks, and BuildKey, which joins
' the five key fields.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Threading

Public Class CRConfigFile

  Dim m_ConfigSettings As CRConfig
  ''' <summary>
  ''' The one open handle on the settings file. GetLockedFileHandle sets it, the read and write
  ''' methods use it, and Cleanup closes it.
  ''' </summary>
  Dim infile_stream As FileStream
  Dim m_Filename As String
  ''' <summary>
  ''' Extra retry count for GetLockedFileHandle. Nothing in this class assigns it, so it holds 0.
  ''' </summary>
  Dim m_Filetimeout As Integer

  Public Sub New()
    'set the output file path
    Dim CurrentFolder As String = System.AppDomain.CurrentDomain.BaseDirectory
    ' Adds a trailing backslash so that joining the folder and the file name gives a path inside
    ' that folder.
    If CurrentFolder.Chars(CurrentFolder.Length - 1) <> "\" Then
      CurrentFolder = CurrentFolder & "\"
    End If
    m_Filename = CurrentFolder & "CRConfig.xml"
    ' When there is no file, the defaults are used and no file is created here.
    If System.IO.File.Exists(m_Filename) = False Then
      m_ConfigSettings = New CRConfig
    Else
      ReadConfigfile()
    End If
  End Sub

  ''' <summary>
  ''' Closing the stream releases the exclusive lock. Errors on close are ignored, and the field is
  ''' always reset so the next open starts from Nothing.
  ''' </summary>
  Public Sub Cleanup()
    Try
      If Not infile_stream Is Nothing Then
        infile_stream.Close()
      End If
    Catch ex As Exception
      'do nothing
    Finally
      infile_stream = Nothing
    End Try
  End Sub

  Public Property ConfigSettings() As CRConfig
    Get
      Return m_ConfigSettings
    End Get
    Set(ByVal Value As CRConfig)
      m_ConfigSettings = Value
    End Set
  End Property

  Public Function ReadConfigfile() As Boolean
    Dim retCode As Boolean = True
    m_ConfigSettings = Nothing

    ' The class's own earlier handle must be released first, because its FileShare.None lock would
    ' otherwise make this open fail.
    Cleanup()

    Try
      If GetLockedFileHandle(FileMode.Open, FileAccess.Read) = True Then
        If Not infile_stream Is Nothing Then
          Dim serializer As New XmlSerializer(GetType(CRConfig))
          Dim reader As New XmlTextReader(infile_stream)
          ' With no resolver, external DTDs and entities are not fetched while parsing.
          reader.XmlResolver = Nothing
          ' After a successful read the stream stays open and the file stays locked until Cleanup
          ' or the next read or write runs.
          m_ConfigSettings = CType(serializer.Deserialize(reader), CRConfig)
          retCode = True
        Else
          retCode = False
        End If
      End If
    Catch ex As Exception
      retCode = False
      m_ConfigSettings = Nothing
      Cleanup()
    Finally
      ' This block decides the result. Every path that leaves the settings as Nothing ends with
      ' defaults and False. Those paths are: no lock, any exception, or a null deserialization.
      If m_ConfigSettings Is Nothing Then
        m_ConfigSettings = New CRConfig
        retCode = False
        Cleanup()
      Else
        retCode = True
      End If
    End Try

    Return retCode

  End Function

  Public Function WriteConfigFile() As Boolean
    Dim retCode As Boolean = False

    Try
      Cleanup()

      ' FileMode.Create replaces an existing file's contents, or makes a new file.
      If GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then
        Dim serializer As New XmlSerializer(GetType(CRConfig))
        serializer.Serialize(infile_stream, m_ConfigSettings)
        retCode = True
      Else
        retCode = False
      End If
    Catch ex As Exception
      retCode = False
    Finally
      ' The write always closes its handle, so unlike a read it never keeps the file locked.
      Cleanup()
    End Try

    Return retCode

  End Function

  ''' <summary>
  ''' Keeps retrying the exclusive open, with a one-second wait after each failure, until it
  ''' succeeds or the retry count is used up.
  ''' </summary>
  Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
    Dim try_open As Boolean = True
    Dim obtained_lock As Boolean = False
    Dim num_tries As Integer = 0

    While try_open
      Try
        infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
        obtained_lock = True
        try_open = False
      Catch ex As Exception
        infile_stream = Nothing
        try_open = True
      Finally
        If obtained_lock = False Then
          num_tries += 1
          Thread.Sleep(1000)
          ' With m_Filetimeout at 0, the first failure sets num_tries to 1. That is greater than
          ' 0, so the method gives up after one attempt and one second. A value of N allows N+1
          ' attempts.
          If num_tries > m_Filetimeout Then
            try_open = False
          End If
        Else
          try_open = False
        End If
      End Try
    End While

    If infile_stream Is Nothing Then
      obtained_lock = False
    End If

    Return obtained_lock

  End Function

End Class

''' <summary>
''' XmlSerializer ignores ISerializable and works through the public fields and the parameterless
''' constructor. GetObjectData and the info constructor serve formatters that do use ISerializable.
''' </summary>
<Serializable()> _
Public Class CRConfig
  Implements ISerializable

  Public LastUser As String
  Public LastServer As String
  Public DefaultPort As String
  Public ServerTimeout As Integer
  Public Key1 As String
  Public Key2 As String
  Public Key3 As String
  Public Key4 As String
  Public Key5 As String
  Public ShowStartup As Boolean
  Public JobEncoding As String
  Public ObjectDblClickOpensColumnLayout As Boolean
  Public LastPromoServer As String
  Public LastPromoUser As String
  Public LastPromoPort As String
  Public FavoriteAppDomain As String

  Public Sub New()
    LastUser = ""
    LastServer = ""
    ' Both ports are kept as strings, so CStr turns the number into the text "7570".
    DefaultPort = CStr(7570)
    ServerTimeout = 600
    Key1 = ""
    Key2 = ""
    Key3 = ""
    Key4 = ""
    Key5 = ""
    ShowStartup = True
    JobEncoding = ""
    ObjectDblClickOpensColumnLayout = False
    LastPromoServer = ""
    LastPromoUser = ""
    LastPromoPort = CStr(7570)
    FavoriteAppDomain = ""
  End Sub

  ''' <summary>
  ''' Each entry is read in its own Try, so a missing or wrongly typed entry falls back alone
  ''' without failing the whole object. LastUser, LastServer and DefaultPort fall back to Nothing
  ''' rather than to their parameterless-constructor defaults.
  ''' </summary>
  Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

    Try
      LastUser = CType(info.GetValue("LastUser", GetType(String)), String)
    Catch ex As Exception
      LastUser = Nothing
    End Try

    Try
      LastServer = CType(info.GetValue("LastServer", GetType(String)), String)
    Catch ex As Exception
      LastServer = Nothing
    End Try

    Try
      DefaultPort = CType(info.GetValue("DefaultPort", GetType(String)), String)
    Catch ex As Exception
      DefaultPort = Nothing
    End Try

    Try
      ServerTimeout = CType(info.GetValue("ServerTimeout", GetType(Integer)), Integer)
    Catch ex As Exception
      ServerTimeout = 600
    End Try

    Try
      Key1 = CType(info.GetValue("Key1", GetType(String)), String)
    Catch ex As Exception
      Key1 = ""
    End Try

    Try
      Key2 = CType(info.GetValue("Key2", GetType(String)), String)
    Catch ex As Exception
      Key2 = ""
    End Try

    Try
      Key3 = CType(info.GetValue("Key3", GetType(String)), String)
    Catch ex As Exception
      Key3 = ""
    End Try

    Try
      Key4 = CType(info.GetValue("Key4", GetType(String)), String)
    Catch ex As Exception
      Key4 = ""
    End Try

    Try
      Key5 = CType(info.GetValue("Key5", GetType(String)), String)
    Catch ex As Exception
      Key5 = ""
    End Try

    Try
      ShowStartup = CType(info.GetValue("ShowStartup", GetType(Boolean)), Boolean)
    Catch ex As Exception
      ShowStartup = True
    End Try

    Try
      JobEncoding = CType(info.GetValue("JobEncoding", GetType(String)), String)
    Catch ex As Exception
      JobEncoding = ""
    End Try

    Try
      ObjectDblClickOpensColumnLayout = CType(info.GetValue("ObjectDblClickOpensColumnLayout", GetType(Boolean)), Boolean)
    Catch ex As Exception
      ObjectDblClickOpensColumnLayout = False
    End Try

    Try
      LastPromoServer = CType(info.GetValue("LastPromoServer", GetType(String)), String)
    Catch ex As Exception
      LastPromoServer = ""
    End Try

    Try
      LastPromoUser = CType(info.GetValue("LastPromoUser", GetType(String)), String)
    Catch ex As Exception
      LastPromoUser = ""
    End Try

    Try
      LastPromoPort = CType(info.GetValue("LastPromoPort", GetType(String)), String)
    Catch ex As Exception
      LastPromoPort = CStr(7570)
    End Try

    Try
      FavoriteAppDomain = CType(info.GetValue("FavoriteAppDomain", GetType(String)), String)
    Catch ex As Exception
      FavoriteAppDomain = ""
    End Try

  End Sub

  ''' <summary>
  ''' These entry names must match the names read by the info constructor, or those fields will take
  ''' their fallback values.
  ''' </summary>
  Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

    info.AddValue("LastUser", LastUser)
    info.AddValue("LastServer", LastServer)
    info.AddValue("DefaultPort", DefaultPort)
    info.AddValue("ServerTimeout", ServerTimeout)
    info.AddValue("Key1", Key1)
    info.AddValue("Key2", Key2)
    info.AddValue("Key3", Key3)
    info.AddValue("Key4", Key4)
    info.AddValue("Key5", Key5)
    info.AddValue("ShowStartup", ShowStartup)
    info.AddValue("JobEncoding", JobEncoding)
    info.AddValue("ObjectDblClickOpensColumnLayout", ObjectDblClickOpensColumnLayout)
    info.AddValue("LastPromoServer", LastPromoServer)
    info.AddValue("LastPromoUser", LastPromoUser)
    info.AddValue("LastPromoPort", LastPromoPort)
    info.AddValue("FavoriteAppDomain", FavoriteAppDomain)

  End Sub

  ''' <summary>
  ''' Returns an empty string if any of the five parts is Nothing, so the Trim calls below never run
  ''' on Nothing.
  ''' </summary>
  Public Function BuildKey() As String

    'check for null values
    If Key1 Is Nothing Then
      Return ""
    End If
    If Key2 Is Nothing Then
      Return ""
    End If
    If Key3 Is Nothing Then
      Return ""
    End If
    If Key4 Is Nothing Then
      Return ""
    End If
    If Key5 Is Nothing Then
      Return ""
    End If

    ' For example, the parts " A", "B ", "C", "D" and "E" give "A-B-C-D-E". Empty parts still keep
    ' their dashes, so five empty fields give "----".
    Return Key1.Trim() & "-" & Key2.Trim() & "-" & Key3.Trim() & "-" & Key4.Trim() _
    & "-" & Key5.Trim()

  End Function

End Class
