' Keeps a five-entry most-recently-used list of job design names and server paths, with one XML
' file per server in the application's base directory. VISMRUList builds the file name from the
' server name, then either creates the file from a blank VISMRU or reads it back with
' XmlSerializer. Push reloads the file, updates the VISMRU in memory and writes it out again. All
' file access goes through GetLockedFileHandle, which opens one exclusive stream into
' infile_stream, and Cleanup, which closes it.
Option Strict On
Option Explicit On 

Imports System.IO 'Needed for file handling
Imports System.Threading 'To tell this thread to sleep 
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

''' <summary>
''' Holds the list for one server: m_MRUObject is the in-memory copy and m_Filename the file it is
''' read from and written to. Each LoadFile call resets both.
''' </summary>
Public Class VISMRUList
    Private m_MRUObject As VISMRU

    Public Sub New(ByVal ServerName As String)
        'This constructor reads an existing file.         
        LoadFile(ServerName)

    End Sub

    Private infile_stream As FileStream = Nothing
    Private m_Filename As String
    ''' <summary>
    ''' Retry limit for GetLockedFileHandle. With 2, the file is tried up to three times, about one
    ''' second apart.
    ''' </summary>
    Private m_Filetimeout As Integer

    Public Sub LoadFile(ByVal ServerName As String)
        Dim h As String
        Dim strBaseDir As String
        ' Dots become underscores before the name goes into the file name, e.g. server "srv.main"
        ' gives MRU_srv_main.xml.
        h = ServerName.Replace("."c, "_"c)
        strBaseDir = AppDomain.CurrentDomain.BaseDirectory

        If strBaseDir.Chars(strBaseDir.Length - 1) <> "\" Then strBaseDir += "\"

        m_Filename = strBaseDir + "MRU_" + h.Trim + ".xml"
        m_Filetimeout = 2
        'Does it exist
        If Not File.Exists(m_Filename) Then
            'Create
            m_MRUObject = New VISMRU
            ' A missing file is created at once from a blank list, so later reads find a file with
            ' five "<empty>" entries.
            WriteConfigFile()

        Else
            ReadConfigfile()

        End If

    End Sub

    ''' <summary>
    ''' Can be called when no stream is open, or several times in a row: errors from Close are
    ''' ignored and the field is cleared either way, so the read and write paths call it before and
    ''' after their work.
    ''' </summary>
    Public Sub Cleanup()
        'Close and destroy our dll streams to the file
        If Not infile_stream Is Nothing Then
            Try
                infile_stream.Close()

            Catch

            Finally
                infile_stream = Nothing

            End Try

        End If

    End Sub


    Public Property MRUObject() As VISMRU
        Get
            Return m_MRUObject

        End Get
        Set(ByVal Value As VISMRU)
            m_MRUObject = Value

        End Set

    End Property

    ''' <summary>
    ''' Reloads from disk first so the push applies to the current file contents rather than a copy
    ''' read earlier, then writes back. The lock is taken separately for the read and for the write,
    ''' not across both.
    ''' </summary>
    Public Sub Push(ByVal ServerName As String, ByVal JobDesignName As String, ByVal JobDesignPath As String)
        LoadFile(ServerName)

        If Not m_MRUObject Is Nothing Then
            m_MRUObject.Push(JobDesignName, JobDesignPath)

        End If
        WriteConfigFile()

    End Sub


    ''' <summary>
    ''' m_MRUObject is never Nothing on return. If the lock cannot be taken or deserialization
    ''' throws, the Finally block substitutes a blank VISMRU and the result is False; True means the
    ''' list came from the file.
    ''' </summary>
    Public Function ReadConfigfile() As Boolean
        'Returns true if success
        Dim bSuccess As Boolean = True
        m_MRUObject = Nothing

        Cleanup()
        Try
            'Open and lock our file to us and wait if necessary for the timeout
            If GetLockedFileHandle(FileMode.OpenOrCreate, FileAccess.Read) = True Then

                'Now if we have a file handle we can actually manipulate the data
                If Not infile_stream Is Nothing Then
                    Dim serializer As XmlSerializer
                    serializer = New XmlSerializer(GetType(VISMRU))
                    ' XmlSerializer fills VISMRU through its parameterless constructor and public
                    ' fields, so fields absent from the file keep their constructor defaults.
                    m_MRUObject = CType(serializer.Deserialize(infile_stream), VISMRU)
                    bSuccess = True

                Else
                    bSuccess = False

                End If

            End If

        Catch exp As Exception
            bSuccess = False
            m_MRUObject = Nothing
            Cleanup()

        Finally
            'Release handles
            If m_MRUObject Is Nothing Then
                m_MRUObject = New VISMRU
                bSuccess = False
                Cleanup()

            Else
                bSuccess = True

            End If
            Cleanup()
        End Try
        Return bSuccess
        
    End Function

    ''' <summary>
    ''' FileMode.Create truncates an existing file, so a successful write replaces the previous
    ''' contents. Returns False without writing if the lock is not obtained within the retry limit.
    ''' </summary>
    Public Function WriteConfigFile() As Boolean
        Dim bSuccess As Boolean = False

        Try
            'Make sure you free your resource
            Cleanup()

            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) Then
                Dim serializer As XmlSerializer
                serializer = New XmlSerializer(GetType(VISMRU))
                serializer.Serialize(infile_stream, m_MRUObject)
                infile_stream.Close()
                bSuccess = True

            Else
                bSuccess = False

            End If

        Catch exp As Exception
            bSuccess = False

        Finally
            Cleanup()

        End Try

        Return bSuccess

    End Function


    ''' <summary>
    ''' Opens m_Filename with the given mode and access and no sharing, retrying while the open
    ''' fails. On success the stream is left in infile_stream for the caller, who releases it with
    ''' Cleanup. On failure infile_stream is Nothing and the result is False.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean

        Dim bRet As Boolean = True
        Dim bGotLock As Boolean = False
        Dim iTimeoutCount As Integer = 0

        Do Until bRet = False
            Try
                ' FileShare.None keeps other handles from opening the file while this stream
                ' is open.
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                bGotLock = True
                bRet = False

            Catch exp As Exception
                infile_stream = Nothing
                bRet = True

            Finally
                If bGotLock = False Then
                    'Max loops before poping out with error
                    iTimeoutCount += 1
                    ' Each failed attempt waits one second, including the last. With m_Filetimeout
                    ' = 2, failures 1 and 2 give counts 1 and 2 and retry; failure 3 gives 3 > 2
                    ' and stops, so an unopenable file costs about three seconds.
                    Thread.Sleep(1000)

                    If iTimeoutCount > m_Filetimeout Then
                        bRet = False

                    End If

                Else
                    bRet = False

                End If

            End Try

        Loop

        If infile_stream Is Nothing Then
            bGotLock = False

        End If

        Return bGotLock

    End Function


End Class

''' <summary>
''' Uses five fixed slots instead of a collection: slot 1 is the most recent, and each Name field
''' pairs with the ServerPath field of the same number.
''' </summary>
<Serializable()> _
Public Class VISMRU
    'A basic MRU Class
    Implements System.Runtime.Serialization.ISerializable

    'A linear container of MRUItems limited to 5 items
    'Use an xml object to hold the data on disk
    Public PrevJob1Name As String
    Public PrevJob2Name As String
    Public PrevJob3Name As String
    Public PrevJob4Name As String
    Public PrevJob5Name As String

    Public PrevJob1ServerPath As String
    Public PrevJob2ServerPath As String
    Public PrevJob3ServerPath As String
    Public PrevJob4ServerPath As String
    Public PrevJob5ServerPath As String

    '***Constructors required for xml serialization
    Public Sub New()
        'Needed for XMLSerialization
        'Create blank items so we will always have a default
        PrevJob1Name = "<empty>"
        PrevJob2Name = "<empty>"
        PrevJob3Name = "<empty>"
        PrevJob4Name = "<empty>"
        PrevJob5Name = "<empty>"

        PrevJob1ServerPath = ""
        PrevJob2ServerPath = ""
        PrevJob3ServerPath = ""
        PrevJob4ServerPath = ""
        PrevJob5ServerPath = ""
    End Sub

    '*** Deserialization Routine.  Does all of the work
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        'deserialization constructor
        Try
            ' Each value is read in its own Try, so a missing or unreadable entry defaults only
            ' that field. XmlSerializer, which VISMRUList uses, calls neither this constructor nor
            ' GetObjectData; they take effect only with formatter-based serialization.
            PrevJob1Name = CType(info.GetValue("PrevJob1Name", GetType(String)), String)

        Catch ex As Exception
            PrevJob1Name = "<Empty>"

        End Try

        Try
            PrevJob2Name = CType(info.GetValue("PrevJob2Name", GetType(String)), String)

        Catch ex As Exception
            PrevJob2Name = "<Empty>"

        End Try

        Try
            PrevJob3Name = CType(info.GetValue("PrevJob3Name", GetType(String)), String)

        Catch ex As Exception
            PrevJob3Name = "<Empty>"

        End Try

        Try
            PrevJob4Name = CType(info.GetValue("PrevJob4Name", GetType(String)), String)

        Catch ex As Exception
            PrevJob4Name = "<Empty>"

        End Try

        Try
            PrevJob5Name = CType(info.GetValue("PrevJob5Name", GetType(String)), String)

        Catch ex As Exception
            PrevJob5Name = "<Empty>"

        End Try

        Try
            PrevJob1ServerPath = CType(info.GetValue("PrevJob1ServerPath", GetType(String)), String)

        Catch ex As Exception
            PrevJob1ServerPath = ""

        End Try

        Try
            PrevJob2ServerPath = CType(info.GetValue("PrevJob2ServerPath", GetType(String)), String)

        Catch ex As Exception
            PrevJob2ServerPath = ""

        End Try

        Try
            PrevJob3ServerPath = CType(info.GetValue("PrevJob3ServerPath", GetType(String)), String)

        Catch ex As Exception
            PrevJob3ServerPath = ""

        End Try

        Try
            PrevJob4ServerPath = CType(info.GetValue("PrevJob4ServerPath", GetType(String)), String)

        Catch ex As Exception
            PrevJob4ServerPath = ""

        End Try

        Try
            PrevJob5ServerPath = CType(info.GetValue("PrevJob5ServerPath", GetType(String)), String)

        Catch ex As Exception
            PrevJob5ServerPath = ""

        End Try


    End Sub

    '***Serialization routine used implicitly when we serialize
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        'serialization function
        info.AddValue("PrevJob1Name", PrevJob1Name)
        info.AddValue("PrevJob2Name", PrevJob2Name)
        info.AddValue("PrevJob3Name", PrevJob3Name)
        info.AddValue("PrevJob4Name", PrevJob4Name)
        info.AddValue("PrevJob5Name", PrevJob5Name)

        info.AddValue("PrevJob1ServerPath", PrevJob1ServerPath)
        info.AddValue("PrevJob2ServerPath", PrevJob2ServerPath)
        info.AddValue("PrevJob3ServerPath", PrevJob3ServerPath)
        info.AddValue("PrevJob4ServerPath", PrevJob4ServerPath)
        info.AddValue("PrevJob5ServerPath", PrevJob5ServerPath)


    End Sub

    ''' <summary>
    ''' Adds a name only if it is not already in any slot. A name already present is neither moved
    ''' to the front nor has its path updated.
    ''' </summary>
    Public Sub Push(ByVal JobDesignName As String, ByVal JobDesignPath As String)
        'Will modify are list accordingly
        If Not (JobDesignName = PrevJob1Name) And Not (JobDesignName = PrevJob2Name) And Not (JobDesignName = PrevJob3Name) And Not (JobDesignName = PrevJob4Name) And Not (JobDesignName = PrevJob5Name) Then
            ' Shifts every entry down one slot and drops slot 5. Example: names A,B,C,D,E with F
            ' pushed become F,A,B,C,D, and E's path is lost.
            PrevJob5Name = PrevJob4Name
            PrevJob4Name = PrevJob3Name
            PrevJob3Name = PrevJob2Name
            PrevJob2Name = PrevJob1Name

            PrevJob5ServerPath = PrevJob4ServerPath
            PrevJob4ServerPath = PrevJob3ServerPath
            PrevJob3ServerPath = PrevJob2ServerPath
            PrevJob2ServerPath = PrevJob1ServerPath

            PrevJob1Name = JobDesignName
            PrevJob1ServerPath = JobDesignPath

        End If

    End Sub

End Class
