' Loads and saves a SQLStatementCollection as an XML file through XmlSerializer. Load and Write
' both open the file through GetLockedFileHandle, which keeps retrying once a second to get an
' exclusive FileStream. That stream is kept in infile_stream, which these methods share and which
' Cleanup closes before and after each operation. A failure does not throw out of these methods:
' it makes them return False and stores a readable message in LastError.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Public Class SQLStatementFunctions
    Private m_Filename As String
    Private m_SQL As SQLStatementCollection
    Private m_FileTimeout As Integer

    ''' <summary>
    ''' Timeouts below 30 are raised to 30. For example, 10 becomes 30 and 45 stays 45.
    ''' </summary>
    Sub New(ByVal filename As String, ByVal FileTimeout As Integer)
        m_Filename = filename
        m_SQL = Nothing
        If FileTimeout < 30 Then
            m_FileTimeout = 30
        Else
            m_FileTimeout = FileTimeout
        End If
    End Sub

    Sub New()
        m_Filename = ""
        m_SQL = Nothing
        m_FileTimeout = 30
    End Sub

    ''' <summary>
    ''' Closes the shared stream and clears it, so the exclusive lock on the file is released.
    ''' </summary>
    Public Sub Cleanup()
        If Not infile_stream Is Nothing Then
            infile_stream.Close()
            infile_stream = Nothing
        End If
    End Sub

    Public Property SQL() As SQLStatementCollection
        Get
            SQL = m_SQL
        End Get
        Set(ByVal Value As SQLStatementCollection)
            m_SQL = Value
        End Set
    End Property


    Public Property Filename() As String
        Get
            Filename = m_Filename
        End Get
        Set(ByVal Value As String)
            m_Filename = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the constructor, this setter stores the value as given, without the minimum of 30.
    ''' </summary>
    Public Property FileTimeout() As Integer
        Get
            FileTimeout = m_FileTimeout
        End Get
        Set(ByVal Value As Integer)
            m_FileTimeout = Value
        End Set
    End Property

    Private m_LastError As String
    Public ReadOnly Property LastError() As String
        Get
            LastError = m_LastError
        End Get
    End Property

    ''' <summary>
    ''' The message is built in this order: the exception message, the inner exception message in
    ''' brackets, the caller's label, then the stack trace after a blank line. Each call replaces
    ''' the previous LastError.
    ''' </summary>
    Private Sub ProcessException(ByVal Ex As Exception, ByVal udf As String)
        Dim sMessage As String = ""
        Dim sCRLF As String = Microsoft.VisualBasic.vbCrLf
        If Not Ex Is Nothing Then
            sMessage = Ex.Message
            If Not Ex.InnerException Is Nothing Then
                sMessage &= sCRLF & " [" & Ex.InnerException.Message & "]"
            End If
            If Not udf Is Nothing Then
                sMessage &= sCRLF & udf
            End If
            If Not Ex.StackTrace Is Nothing Then
                sMessage &= sCRLF & sCRLF & Ex.StackTrace
            End If
        End If
        m_LastError = sMessage
    End Sub

    ''' <summary>
    ''' The file stream shared by GetLockedFileHandle, Load, Write and Cleanup. It is Nothing
    ''' whenever no file is open.
    ''' </summary>
    Dim infile_stream As FileStream

    ''' <summary>
    ''' Returns True exactly when a collection was deserialized. On any failure m_SQL is left as
    ''' Nothing.
    ''' </summary>
    Public Function Load() As Boolean
        Dim bRes As Boolean = True
        m_SQL = Nothing
        Cleanup()
        Try
            ' When the file does not exist, an empty collection is written to it first, so the
            ' read below always has a file to open.
            If Not File.Exists(m_Filename) Then
                m_SQL = New SQLStatementCollection()
                Me.Write()
            End If
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) Then
                If Not infile_stream Is Nothing Then
                    Dim formatter As XmlSerializer = New XmlSerializer(GetType(SQLStatementCollection))
                    m_SQL = CType(formatter.Deserialize(infile_stream), SQLStatementCollection)
                    bRes = True
                Else
                    bRes = False
                End If
            End If
        Catch ex As Exception
            ProcessException(Ex, "In LoadSQLStatementCollection")
            bRes = False
            m_SQL = Nothing
        Finally
            ' The result is decided here only by whether m_SQL holds a collection, so it overrides
            ' any value set earlier in the method.
            If m_SQL Is Nothing Then
                bRes = False
            Else
                bRes = True
            End If
            Cleanup()
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' FileMode.Create replaces any existing file, so the whole collection in m_SQL is written out
    ''' each time.
    ''' </summary>
    Public Function Write() As Boolean
        Dim bRes As Boolean = False
        Try
            Cleanup()
            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) Then
                Dim formatter As XmlSerializer = New XmlSerializer(GetType(SQLStatementCollection))
                formatter.Serialize(infile_stream, m_SQL)
                bRes = True
            Else
                bRes = False
            End If
        Catch ex As Exception
            ProcessException(ex, "In SQLStatementFunctions.Write")
            bRes = False
        Finally
            Cleanup()
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Opens the file with FileShare.None, so no other process can use it while the stream is open.
    ''' It retries until it succeeds or the retries run out.
    ''' </summary>
    Private Function GetLockedFileHandle( ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim bRetry As Boolean = True
        Dim iTry As Integer
        Dim bSuccess As Boolean = False
        iTry = 0
        While bRetry = True
            Try
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                bSuccess = True
                bRetry = False
            Catch ex As Exception
                ProcessException(ex, "In SQLStatementFunctions.GetLockedFileHandle")
                infile_stream = Nothing
                bRetry = True
            Finally
                ' Each failure sleeps one second and counts one try. With a timeout of 30 the loop
                ' stops after the 31st failure, having slept about 31 seconds. LastError then
                ' holds the error from the last attempt.
                If bSuccess = False Then
                    iTry += 1
                    Thread.Sleep(1000)
                    If iTry > m_FileTimeout Then
                        bRetry = False
                    End If
                Else
                    bRetry = False
                End If
            End Try
        End While
        If infile_stream Is Nothing Then
            bSuccess = False
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Builds a table with one row per statement that is not Nothing, and writes the error action
    ''' as its enum name, such as "ContinueOn". m_SQL must already be set, either by Load or through
    ''' the SQL property.
    ''' </summary>
    Public Function GetDataTable(ByVal LastNumEvents As Long) As DataTable
        Dim dt As DataTable = New DataTable()
        Dim dc As DataColumn
        Dim dr As DataRow
        dc = New DataColumn("SQL", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("ACTION", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("DESCRIPTION", GetType(String))
        dt.Columns.Add(dc)
        For Each sqlstmt As SQLStatement In m_SQL
            If Not sqlstmt Is Nothing Then
                dr = dt.NewRow()
                dr("SQL") = sqlstmt.SQL
                dr("ACTION") = CType(sqlstmt.ErrorAction, SQLStatement.SQLErrorActions).ToString
                dr("DESCRIPTION") = sqlstmt.Description
                dt.Rows.Add(dr)
            End If
        Next
        GetDataTable = dt
    End Function

End Class
