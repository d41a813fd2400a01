Imports System.IO


''' <summary>
''' Reads an EDI file one segment per GetNext call and splits it into fields. Initialize must
''' succeed first.
''' </summary>
Public Class EDITextParser


#Region "Public Enumerations"
    ''' <summary>
    ''' Implicit values 0 to 4 in this order; Other takes its character from TextDelimiterOther
    ''' as a character code.
    ''' </summary>
    Public Enum DelimiterTypes
        Tab
        Space
        Comma
        Other
        Star
    End Enum

    Public Enum EOLMarkers
        DOS
        UNIX
        Other
    End Enum
#End Region

#Region "Private Member Variables"
    ' Private Member Variables
    Private m_FilePath As String = ""
    ''' <summary>
    ''' Number of one-second retries when opening the file.
    ''' </summary>
    Private m_FileTimeout As Integer
    Private m_LastError As String

    ' File Handles
    Private file_stream As FileStream
    Private stream_reader As StreamReader
    Private stream_writer As StreamWriter
#End Region

#Region "Public Member Variables"
    ' Public Member Variables
    Private m_encoding As System.Text.Encoding
    Private m_delimiter As EDITextParser.DelimiterTypes
    Private m_delimiterother As Integer
    Private m_EOLMarker As EOLMarkers = EOLMarkers.DOS
    ''' <summary>
    ''' Character code used when EOLMarker is Other.
    ''' </summary>
    Private m_EOLMarkerOther As Integer
    Private m_SkipNRecords As Boolean = False
    Private m_CurrentLine As String()
    Private m_CurrentSegment As String
#End Region

#Region "Constructors"
    ' Constructors
    Public Sub New()
    End Sub

    Public Sub New(ByVal FilePath As String)
        Me.m_FilePath = FilePath
    End Sub
#End Region

#Region "Basic Utility Methods"
    ''' <summary>
    ''' Fails with LastError set when the file is missing or cannot be opened within FileTimeout
    ''' retries.
    ''' </summary>
    Public Overridable Function Initialize() As Boolean

        Initialize = True

        ' Make sure file exists before attempting to open it.
        If File.Exists(m_FilePath) Then

            ' Get a read only file handle on the file          
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) Then

                ' Create a new instance of the streamreader class for this stream
                stream_reader = New StreamReader(file_stream, If(m_encoding, System.Text.Encoding.UTF8))

            Else
                Call CleanUpFileStream(file_stream)
                m_LastError = "Unable to get read access to file"
                Initialize = False

            End If

        Else
            m_LastError = "File does not exist"
            Initialize = False

        End If

    End Function

    ' Handles unwinding of an exception for the purpose of setting Error property
    Public Shared Function ParseException( _
    ByVal Ex As Exception) As String

        ' Layout: message, newline, "[inner message]", blank line, stack trace. Only the first
        ' inner exception is shown; Nothing gives "".
        Dim Msg As String = ControlChars.NewLine
        Dim MyError As String = ""
        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                MyError = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                MyError &= Msg & " [" & _
                Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                MyError &= Msg & Msg & Ex.StackTrace
            End If
        End If

        Return MyError

    End Function

    ''' <summary>
    ''' Can be called repeatedly; both handles end up Nothing.
    ''' </summary>
    Public Sub Cleanup()

        ' Get rid of any active stream objects.
        If Not (stream_reader Is Nothing) Then
            Try
                stream_reader.Close()
            Catch ex As Exception

            End Try
            stream_reader = Nothing
        End If

        Call CleanUpFileStream(file_stream)

    End Sub


    ' This routine is used to dispose of our file handles
    Public Sub CleanUpFileStream(ByRef fs As FileStream)
        If Not fs Is Nothing Then
            Try
                fs.Close()
            Catch ex As Exception
                ' Swallow exception.  No need to bother user because we are done with this stream.
            End Try
            fs = Nothing
        End If
    End Sub

#End Region

#Region "Public Properties"
    ' Public Properties
    Public Property FilePath() As String
        Get
            Return m_FilePath
        End Get

        Set(ByVal Value As String)
            Me.m_FilePath = Value
        End Set
    End Property

    Public Property FileTimeout() As Integer
        Get
            Return Me.m_FileTimeout
        End Get

        Set(ByVal Value As Integer)
            Me.m_FileTimeout = Value
        End Set
    End Property

    Public Property TextEncoding() As System.Text.Encoding
        Get
            Return Me.m_encoding
        End Get

        Set(ByVal Value As System.Text.Encoding)
            Me.m_encoding = Value
        End Set
    End Property

    Public Property TextDelimiter() As EDITextParser.DelimiterTypes
        Get
            Return Me.m_delimiter
        End Get

        Set(ByVal Value As EDITextParser.DelimiterTypes)
            Me.m_delimiter = Value
        End Set
    End Property

    Public Property TextDelimiterOther() As Integer
        Get
            Return Me.m_delimiterother
        End Get

        Set(ByVal Value As Integer)
            Me.m_delimiterother = Value
        End Set
    End Property

    Public Property EOLMarker() As EOLMarkers

        Get
            Return m_EOLMarker
        End Get

        Set(ByVal Value As EOLMarkers)
            m_EOLMarker = Value
        End Set

    End Property

    ''' <summary>
    ''' Takes the character code as digits. For example "124" stores 124, and text that is not a
    ''' number throws from CInt.
    ''' </summary>
    Public Property EOLMarkerOther() As String
        Get
            Return CStr(m_EOLMarkerOther)
        End Get

        Set(ByVal Value As String)
            Me.m_EOLMarkerOther = CInt(Value)
        End Set
    End Property

    Public Property LastError() As String
        Get
            Return Me.m_LastError
        End Get

        Set(ByVal Value As String)
            Me.m_LastError = Value
        End Set
    End Property

    Public ReadOnly Property CurrentLine() As String()
        Get
            Return m_CurrentLine
        End Get
    End Property

    Public ReadOnly Property CurrentSegment() As String
        Get
            Return m_CurrentSegment
        End Get
    End Property


#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns the fields of the next segment, or Nothing at end of file or before Initialize.
    ''' Read errors are swallowed, but a bad character code in Chr below throws to the caller
    ''' because it runs outside the Try.
    ''' </summary>
    Public Function GetNext() As String()
        Dim delim As Char
        Dim EOLMarkerChar As String
        Dim members() As String

        ' No Case Else: TextDelimiter defaults to Tab, its zero value.
        Select Case Me.m_delimiter

            Case DelimiterTypes.Comma
                delim = ","c

            Case DelimiterTypes.Other
                delim = Chr(CInt(m_delimiterother))

            Case DelimiterTypes.Space
                delim = " "c

            Case DelimiterTypes.Tab
                delim = ControlChars.Tab

            Case DelimiterTypes.Star
                delim = "*"c

        End Select

        Select Case Me.m_EOLMarker

            Case EOLMarkers.DOS
                EOLMarkerChar = ControlChars.CrLf

            Case EOLMarkers.UNIX
                EOLMarkerChar = ControlChars.Lf

            Case EOLMarkers.Other
                EOLMarkerChar = CStr(Chr(Me.m_EOLMarkerOther))

        End Select

        m_LastError = ""

        Try

            ' Attempt to read the next line from the stream.
            ' Return nothing if end of file reached.
            If Not (stream_reader Is Nothing) Then

                If stream_reader.Peek > -1 Then

                    Dim strLine As String

                    If Me.m_EOLMarker <> EOLMarkers.Other Then

                        ' ReadLine ends a line at CR, LF or CRLF whatever marker is chosen.
                        ' The chosen marker is appended again, so the last field ends with it.
                        strLine = stream_reader.ReadLine

                        'Concatenate this to hold the EOL designation
                        strLine = strLine & EOLMarkerChar

                        members = strLine.Split(delim)
                    Else

                        ' Reads one character at a time up to the marker code or end of file.
                        ' The marker is dropped and nothing is appended, and CR/LF in the file
                        ' stay inside the fields.
                        Dim WorkingChar As Integer = 0
                        strLine = ""
                        Dim strLine2 As New System.Text.StringBuilder

                        Do Until (WorkingChar = Me.m_EOLMarkerOther)
                            If stream_reader.Peek > -1 Then
                                WorkingChar = stream_reader.Read
                                If WorkingChar <> Me.m_EOLMarkerOther Then
                                    strLine2.Append(Chr(WorkingChar))
                                End If
                            Else
                                WorkingChar = Me.m_EOLMarkerOther
                            End If
                        Loop

                        strLine = strLine2.ToString

                        members = strLine.Split(delim)

                    End If

                    If Not (members Is Nothing) Then
                        If members.GetUpperBound(0) >= 0 Then
                            ' Only the first field is trimmed; later fields are returned as
                            ' read.
                            Me.m_CurrentSegment = members(0)
                            Me.m_CurrentSegment = Me.m_CurrentSegment.Trim(ControlChars.Cr)
                            Me.m_CurrentSegment = Me.m_CurrentSegment.Trim(ControlChars.Lf)
                            members(0) = Me.m_CurrentSegment
                        Else
                            Me.m_CurrentSegment = ""
                        End If
                    Else
                        Me.m_CurrentSegment = ""
                    End If

                    Me.m_CurrentLine = members
                Else
                    ' At end of file CurrentLine still holds the previous segment.
                    members = Nothing
                End If

            End If

        Catch ex As Exception


        End Try
        GetNext = members
    End Function

    ''' <summary>
    ''' First field of the last segment read; "" before any read.
    ''' </summary>
    Public Function GetSegmentName() As String
        ' Returns the starting EDI segment ie, ISA, GS, ST, ect.

        Dim line() As String
        Dim value As String = ""

        line = CurrentLine

        If Not (line Is Nothing) Then
            If line.GetUpperBound(0) >= 0 Then
                value = line(0)
            End If
        End If

        Return value

    End Function

    ''' <summary>
    ''' Tries once, then once more after each one-second pause while the failure count stays
    ''' within FileTimeout. For example FileTimeout 3 gives 4 attempts and about 4 seconds.
    ''' FileShare.Read lets others read the file but not write it while open.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean

        Dim KeepTryingToLockFile As Boolean = True
        Dim FileTimeoutCount As Integer
        Dim AbleToLockFile As Boolean = False

        FileTimeoutCount = 0

        While KeepTryingToLockFile

            Try

                ' Try to create a read filehandle on the file thereby gaining exclusive read access.
                file_stream = New FileStream(m_FilePath, fm, fa, FileShare.Read)
                AbleToLockFile = True
                KeepTryingToLockFile = False

            Catch

                file_stream = Nothing
                KeepTryingToLockFile = True

            Finally

                ' Check to see if we successfully retrieved a file handle
                If Not AbleToLockFile Then

                    ' Increment the timeout count
                    FileTimeoutCount = FileTimeoutCount + 1

                    ' Pause a second before retrying to get a file handle
                    System.Threading.Thread.Sleep(1000)

                    ' Halt processing if number of second since attempting to get a file handle is greater
                    ' than the number of seconds specified as the file timeout
                    If FileTimeoutCount > m_FileTimeout Then
                        KeepTryingToLockFile = False

                    End If

                Else ' Otherwise halt the loop

                    KeepTryingToLockFile = False

                End If

            End Try

        End While

        ' Check to see if we got a valid file handle
        If file_stream Is Nothing Then

            AbleToLockFile = False

        End If

        Return AbleToLockFile

    End Function

    Private Function DelimiterChar() As Char
        Select Case Me.m_delimiter
            Case DelimiterTypes.Comma
                Return ","c
            Case DelimiterTypes.Other
                Return Chr(m_delimiterother)
            Case DelimiterTypes.Space
                Return " "c
            Case DelimiterTypes.Star
                Return "*"c
            Case Else
                Return ControlChars.Tab
        End Select
    End Function

    ''' <summary>
    ''' Overwrites this parser's path, delimiter and marker settings with the arguments and
    ''' closes the file when done.
    ''' </summary>
    Public Function GetEntireEDIFile(ByVal FilePath As String, ByVal Delimiter As DelimiterTypes, ByVal DelimiterOther As Integer, ByVal EOLMarker As EOLMarkers, ByVal EOLMarkerOther As Integer) As String

        Dim line() As String
        Dim strElement As String
        Dim strSingleLine As String
        Dim strReturned As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim SegName As String
        'Set some variables

        'First set the file path property again just in case something changed it.
        Me.m_FilePath = FilePath
        'Now set the eol marker and delimiter just to be safe
        Me.m_EOLMarker = EOLMarker
        Me.m_EOLMarkerOther = EOLMarkerOther
        Me.m_delimiter = Delimiter
        Me.m_delimiterother = DelimiterOther
        'Now Initialize the class after all property changes have been made.
        If Not Me.Initialize() Then
            Return ""
        End If

        ' Non-Nothing so the loop runs at least once.
        ReDim line(1)

        While Not (line Is Nothing)

            'Call the getnext routine to get the line
            line = GetNext()
            SegName = Me.m_CurrentSegment

            If Not (line Is Nothing) Then

                strSingleLine = ""

                For Each strElement In line

                    ' Rejoins with the character chosen by Delimiter. With
                    ' DOS/UNIX each segment keeps its appended marker, while with Other
                    ' segments run together.
                    strSingleLine = strSingleLine & strElement & CStr(DelimiterChar())

                Next
                If (strSingleLine.Length > 0) Then
                    ' Drops the separator added after the last field.
                    strSingleLine = strSingleLine.Substring(0, strSingleLine.Length - 1)
                End If
                strReturned.Append(strSingleLine)

            End If

        End While

        'Cleanup stream readers and writers and close handles
        Call Me.Cleanup()

        Return strReturned.ToString

    End Function

#End Region

End Class
