' Reads and writes line-oriented text files whose records are either delimited or fixed-width,
' shaped by the column layout held in fs. A caller sets the layout and format properties and calls
' Initialize to open the file for reading, overwriting or appending. It then pulls rows with
' GetNext or GetDataTable, or pushes them with Write, Insert and WriteColumnHeaders, and finally
' calls Cleanup. Incoming lines pass through ParseLine and ConvertStringToValue into CRTextRow
' objects, and outgoing rows pass through BuildLine, which pads, truncates or wraps values. The
' open reader, writer and file stream, the first-row flag and the flush counter are shared across
' these calls, and most failures are reported through LastError rather than thrown.
Imports System.IO
Imports System.Text
Imports System.Threading

<System.Serializable()> _
Public Class CRTextClass

    '*********************************************************************
    '   Package:   CRTextFiles
    '   Class:     CRTextClass
    '   Function: 	Text based file access
    '
    '   Parents:    Object
    '
    '   Subclasses: <None>
    '*********************************************************************

    '*********************************************************************
    '   Class variables
    '*********************************************************************
    Private fs As CRTextFileStructure
    Private m_FilePath As String
    ''' <summary>
    ''' Number of one-second retries GetLockedFileHandle allows before giving up; neither
    ''' constructor sets it, so it starts at 0, which still allows one attempt followed by a
    ''' one-second wait.
    ''' </summary>
    Private m_FileTimeout As Integer
    Private m_LastError As String
    ''' <summary>
    ''' The stream opened by Initialize; stream_reader wraps it in read mode and stream_writer in
    ''' either write mode.
    ''' </summary>
    Private file_stream As FileStream
    Private stream_reader As StreamReader
    Private stream_writer As StreamWriter

    ''' <summary>
    ''' Code page 1252 is the fallback whenever nothing else is set; Initialize applies that default
    ''' again if this was left as Nothing.
    ''' </summary>
    Private m_encoding As Encoding
    ''' <summary>
    ''' Neither constructor sets these format fields, so they start at the first member of each
    ''' enum: Tab delimiter, Delimited layout and DOS line endings.
    ''' </summary>
    Private m_delimiter As DelimiterTypes
    ''' <summary>
    ''' Character code that Chr turns into the delimiter when m_delimiter is Other.
    ''' </summary>
    Private m_delimiterother As Integer
    Private m_layout As LayoutTypes
    Private m_EOFMarker As EOFMarkers
    Private m_SkipFirstRecord As Boolean
    ''' <summary>
    ''' When on, ParseLine treats delimiters inside the wrap character as data and strips the
    ''' wrapping, and BuildLine wraps string columns; m_StringsWrappedInChar holds the character
    ''' code used in both places.
    ''' </summary>
    Private m_StringsWrappedIn As Boolean
    Private m_StringsWrappedInChar As Integer
    ''' <summary>
    ''' Lines written since the last flush; the Write methods flush once it has passed 100.
    ''' </summary>
    Private m_FlushCounter As Integer
    ''' <summary>
    ''' True until the first read after Initialize has handled header skipping; GetNext uses it so
    ''' header rows or the headings record are skipped once only.
    ''' </summary>
    Private m_FirstRowFlag As Boolean
    Private m_SkipBlankRows As Boolean
    ''' <summary>
    ''' Count of leading lines GetNext discards on its first call after Initialize.
    ''' </summary>
    Private m_SkipHeaderRows As Integer

    '*********************************************************************
    '   Class enumerations
    '*********************************************************************
    Public Enum DelimiterTypes
        Tab
        Space
        Comma
        Other
        ' The job log (018 CRLogEventFunctions) names its comma delimiter None.
        None = Comma
    End Enum
    Public Enum LayoutTypes
        Delimited
        FixedWidth
        Normal = Delimited
    End Enum
    Public Enum EOFMarkers
        ''' <summary>
        ''' DOS makes the writers end lines with CR LF; every other value gives LF.
        ''' </summary>
        DOS
        UNIX
        ' Lines end with LF, as with UNIX.
        None
    End Enum
    ''' <summary>
    ''' Chooses the branch taken in Initialize; ReadOnly and Append are aliases that share the
    ''' values of ForRead and ForWriteAppend.
    ''' </summary>
    Public Enum InitTypes
        ForRead
        ForWrite
        ForWriteAppend
        [ReadOnly] = ForRead
        Append = ForWriteAppend
    End Enum

    '*********************************************************************
    '   Object Constructor: 
    '
    '   Purpose:  Set sensible defaults for this class
    '
    '   Parameters: None - use default settings
    '*********************************************************************
    Public Sub New()
        ' Without a path or layout, FilePath and FileStructure must be set before Initialize; with
        ' an empty path a read fails with "File does not exist".
        fs = Nothing
        m_FilePath = ""
        m_FlushCounter = 0
        m_FirstRowFlag = True
        m_SkipBlankRows = False
        m_SkipHeaderRows = 0
        Try
            ' If code page 1252 cannot be obtained, m_encoding stays Nothing and Initialize tries
            ' again before creating a reader or writer.
            m_encoding = Encoding.GetEncoding(1252)
        Catch ex As Exception
            ' fall through
        End Try
    End Sub

    '*********************************************************************
    '   Object Constructor: 
    '
    '   Purpose:  Set sensible defaults for this class
    '
    '   Parameters: FilePath - path to data file
    '               iFs - file layout structure
    '*********************************************************************
    Public Sub New(ByVal FilePath As String, ByVal iFs As CRTextFileStructure)

        fs = iFs
        m_FlushCounter = 0
        m_FilePath = FilePath
        ' Starts False here, but Initialize sets it back to True, so header skipping still applies
        ' once a file is opened.
        m_FirstRowFlag = False
        m_SkipBlankRows = False
        m_SkipHeaderRows = 0

        Try
            m_encoding = Encoding.GetEncoding(1252)
        Catch ex As Exception
            ' fall through
        End Try
    End Sub

    '*********************************************************************
    '   Function: Initialize
    '
    '   Purpose:  Initialize the class to the desired read/write state
    '
    '   Inputs:   InitType - read or write
    '
    '   Outputs:	True or False
    '*********************************************************************
    Public Overridable Function Initialize(ByVal InitType As InitTypes) As Boolean
        ' Only the block that matches InitType runs; each failure path sets m_LastError and
        ' returns False, while success leaves a reader or writer open over file_stream.
        Initialize = True
        ' Resetting the flag makes GetNext apply SkipHeaderRows or FirstRecordIsHeadings again for
        ' the newly opened file.
        m_FirstRowFlag = True

        ' First get a file handle
        If InitType = InitTypes.ForRead Then
            ' Reading needs an existing file; checking first gives a clear LastError and avoids
            ' the retry wait that a failed open would cause in GetLockedFileHandle.
            If File.Exists(m_FilePath) Then
                ' Read mode asks only for Read access, so read-only files can be opened.
                If GetLockedFileHandle(FileMode.Open, FileAccess.Read) Then
                    Try
                        If m_encoding Is Nothing Then
                            m_encoding = Encoding.GetEncoding(1252)
                        End If
                    Catch ex As Exception
                        ' fall through
                    End Try
                    ' The reader decodes with m_encoding, although StreamReader can still switch
                    ' to UTF-8 or UTF-16 when the file begins with a byte order mark.
                    stream_reader = New StreamReader(file_stream, m_encoding)
                Else
                    CleanupFileStream(file_stream)
                    m_LastError = "Unable to get read access to file"
                    Initialize = False
                End If
            Else
                m_LastError = "File does not exist"
                Initialize = False
            End If
        End If

        ' First get a file handle
        If InitType = InitTypes.ForWrite Then
            ' FileMode.CreateNew below throws if the file exists, so an existing file is deleted
            ' first; a failed delete returns at once without any retry.
            If File.Exists(m_FilePath) Then
                Try
                    File.Delete(m_FilePath)
                Catch ex As Exception
                    m_LastError = ex.Message
                    Initialize = False
                    Return Initialize
                End Try
            End If
            ' If another process recreates the file between the delete and this open, CreateNew
            ' keeps failing and GetLockedFileHandle retries until the timeout.
            If GetLockedFileHandle(FileMode.CreateNew, FileAccess.ReadWrite) Then
                Try
                    If m_encoding Is Nothing Then
                        m_encoding = Encoding.GetEncoding(1252)
                    End If
                Catch ex As Exception
                    ' fall through
                End Try
                stream_writer = New StreamWriter(file_stream, m_encoding)
                stream_writer.BaseStream.Seek(0, SeekOrigin.Begin)
            Else
                CleanupFileStream(file_stream)
                m_LastError = "Unable to get write access to file, is it locked?"
                Initialize = False
            End If
        End If

        ' First get a file handle
        If InitType = InitTypes.ForWriteAppend Then
            ' OpenOrCreate keeps existing content, and the seek to the end makes every write
            ' append rather than overwrite from the first byte.
            If GetLockedFileHandle(FileMode.OpenOrCreate, FileAccess.ReadWrite) Then
                Try
                    If m_encoding Is Nothing Then
                        m_encoding = Encoding.GetEncoding(1252)
                    End If
                Catch ex As Exception
                    ' fall through
                End Try
                stream_writer = New StreamWriter(file_stream, m_encoding)
                stream_writer.BaseStream.Seek(0, SeekOrigin.End)
            Else
                CleanupFileStream(file_stream)
                m_LastError = "Unable to get write access to file, is it locked?"
                Initialize = False
            End If
        End If
        ' A new handle starts a new flush count for the Write methods.
        m_FlushCounter = 0
    End Function

    '*********************************************************************
    '   Function: ParseException
    '
    '   Purpose:  Makes an exception more readable
    '
    '   Inputs:   ex - exception object
    '
    '   Outputs:	Formatted exception string
    '*********************************************************************
    Public Shared Function ParseException(ByVal Ex As Exception) As String
        ' Builds the message, then the inner exception's message in brackets on its own line, then
        ' a blank line and the stack trace; an exception with no inner exception and no stack
        ' trace yields just its message.
        Dim vbc2 As String = vbCrLf
        ParseException = ""
        ' A null exception yields an empty string instead of throwing.
        If Ex Is Nothing Then
            Return ParseException
        End If
        If Ex.Message Is Nothing = False Then
            ParseException = Ex.Message
        End If
        If Ex.InnerException Is Nothing = False Then
            ParseException = ParseException & vbc2 & " [" & Ex.InnerException.Message & "]"
        End If
        If Ex.StackTrace Is Nothing = False Then
            ParseException = ParseException + vbc2 + vbc2 + Ex.StackTrace
        End If
    End Function

    ''' <summary>
    ''' Pushes buffered text to the file; returns False when no writer is open or when Flush throws.
    ''' </summary>
    Public Function ManualFlush() As Boolean
        ManualFlush = True
        If Not stream_writer Is Nothing Then
            Try
                stream_writer.Flush()
            Catch ex As Exception
                ManualFlush = False
            Finally
            End Try
        Else
            ManualFlush = False
        End If
    End Function

    ''' <summary>
    ''' Closes the reader, then flushes and closes the writer, then closes the underlying stream; it
    ''' also drops the column layout, so FileStructure must be set again before the object is
    ''' reused.
    ''' </summary>
    Public Sub Cleanup()
        fs = Nothing
        If stream_reader Is Nothing = False Then
            stream_reader.Close()
            stream_reader = Nothing
        End If
        If stream_writer Is Nothing = False Then
            ManualFlush()
            stream_writer.Close()
            stream_writer = Nothing
        End If
        If file_stream Is Nothing = False Then
            ' The writer has already been cleared above, so this call just returns False.
            ManualFlush()
            file_stream.Close()
            file_stream = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the given stream if there is one; because the parameter is ByVal, setting it to
    ''' Nothing does not clear the caller's variable.
    ''' </summary>
    Private Sub CleanupFileStream(ByVal fs As FileStream)
        If fs Is Nothing = False Then
            fs.Close()
            fs = Nothing
        End If
    End Sub


    '*********************************************************************
    '   Class properties
    '*********************************************************************
    Public Property FilePath() As String
        Get
            Return m_FilePath
        End Get
        Set(ByVal Value As String)
            m_FilePath = Value
        End Set
    End Property
    Public Property FileTimeout() As Integer
        Get
            Return m_FileTimeout
        End Get
        Set(ByVal Value As Integer)
            m_FileTimeout = Value
        End Set
    End Property
    ''' <summary>
    ''' Takes effect at the next Initialize, when the reader or writer is created with it.
    ''' </summary>
    Public Property TextEncoding() As System.Text.Encoding
        Get
            Return m_encoding
        End Get
        Set(ByVal Value As System.Text.Encoding)
            m_encoding = Value
        End Set
    End Property
    Public Property TextDelimiter() As DelimiterTypes
        Get
            Return m_delimiter
        End Get
        Set(ByVal Value As DelimiterTypes)
            m_delimiter = Value
        End Set
    End Property
    Public Property TextDelimiterOther() As Integer
        Get
            Return m_delimiterother
        End Get
        Set(ByVal Value As Integer)
            m_delimiterother = Value
        End Set
    End Property
    Public Property TextLayout() As LayoutTypes
        Get
            Return m_layout
        End Get
        Set(ByVal Value As LayoutTypes)
            m_layout = Value
        End Set
    End Property
    Public Property EOFMarker() As EOFMarkers
        Get
            Return m_EOFMarker
        End Get
        Set(ByVal Value As EOFMarkers)
            m_EOFMarker = Value
        End Set
    End Property
    ''' <summary>
    ''' Backs m_SkipFirstRecord; GetNext honours it only when SkipHeaderRows is 0, because skipping
    ''' header rows clears the first-row flag first.
    ''' </summary>
    Public Property FirstRecordIsHeadings() As Boolean
        Get
            Return m_SkipFirstRecord
        End Get
        Set(ByVal Value As Boolean)
            m_SkipFirstRecord = Value
        End Set
    End Property
    Public Property StringsWrappedIn() As Boolean
        Get
            Return m_StringsWrappedIn
        End Get
        Set(ByVal Value As Boolean)
            m_StringsWrappedIn = Value
        End Set
    End Property
    Public Property StringsWrappedInChar() As Integer
        Get
            Return m_StringsWrappedInChar
        End Get
        Set(ByVal Value As Integer)
            m_StringsWrappedInChar = Value
        End Set
    End Property
    ''' <summary>
    ''' When on, GetNext keeps reading past empty lines; a line made only of spaces is not empty and
    ''' is still parsed.
    ''' </summary>
    Public Property SkipBlankRows() As Boolean
        Get
            Return m_SkipBlankRows
        End Get
        Set(ByVal Value As Boolean)
            m_SkipBlankRows = Value
        End Set
    End Property
    ''' <summary>
    ''' Lines to discard on the first GetNext after Initialize; if the file has fewer, reading just
    ''' stops at its end.
    ''' </summary>
    Public Property SkipHeaderRows() As Integer
        Get
            Return m_SkipHeaderRows
        End Get
        Set(ByVal Value As Integer)
            m_SkipHeaderRows = Value
        End Set
    End Property
    ''' <summary>
    ''' Most operations clear it on entry and set it on failure; BuildLine can also leave a
    ''' truncation warning here while still returning a line.
    ''' </summary>
    Public Property LastError() As String
        Get
            Return m_LastError
        End Get
        Set(ByVal Value As String)
            m_LastError = Value
        End Set
    End Property
    Public Property FileStructure() As CRTextFileStructure
        Get
            Return fs
        End Get
        Set(ByVal Value As CRTextFileStructure)
            fs = Value
        End Set
    End Property

    ''' <summary>
    ''' Same as Write for a row; returns False when the row builds to an empty line or writing
    ''' fails.
    ''' </summary>
    Public Function Insert(ByVal Value As CRTextRow) As Boolean
        Return Write(Value)
    End Function

    ''' <summary>
    ''' Makes an empty row shaped by the current column layout, ready to fill and pass to Write or
    ''' Insert.
    ''' </summary>
    Public Function GetNewRow() As CRTextRow
        Return New CRTextRow(fs)
    End Function

    ''' <summary>
    ''' Returns the next parsed row, or Nothing at end of file, when no reader is open, or when a
    ''' line cannot be read or parsed; only read and parse failures leave a message in LastError,
    ''' because this method clears it first and ParseLine sets it.
    ''' </summary>
    Public Function GetNext() As CRTextRow
        Dim recBuffer As String
        m_LastError = ""
        recBuffer = ""
        Dim tr As CRTextRow = Nothing

        ' Skip the header rows before the first actual row
        If m_FirstRowFlag Then
            ' Runs once, since the flag is cleared before reading; each skipped line is read only
            ' while Peek shows more input, so a short file simply ends.
            If (m_SkipHeaderRows > 0) Then
                m_FirstRowFlag = False
                If Not (stream_reader Is Nothing) Then
                    For i As Integer = 1 To m_SkipHeaderRows
                        If stream_reader.Peek > -1 Then
                            recBuffer = stream_reader.ReadLine
                        End If
                    Next
                End If
            End If
        End If

        recBuffer = ""
        tr = Nothing
        Dim eventlogit As Boolean = False
        Dim this_exception As LogMessageEx
        Try
            If Not stream_reader Is Nothing Then
                If stream_reader.Peek > -1 Then
                    ' Loops until a non-empty line appears; if the file runs out first, Nothing is
                    ' returned just as at end of file.
                    If m_SkipBlankRows Then
                        recBuffer = ""
                        While recBuffer = ""
                            If stream_reader.Peek > -1 Then
                                recBuffer = stream_reader.ReadLine
                            Else
                                this_exception = Nothing
                                Return tr
                            End If
                            If recBuffer Is Nothing Then
                                recBuffer = ""
                            End If
                        End While
                    Else
                        recBuffer = stream_reader.ReadLine
                    End If
                    ' The flag is still set here only when no header rows were skipped; the line
                    ' just read is treated as headings and replaced by the next one, which is not
                    ' checked for blankness, and a file holding only that line returns Nothing.
                    If m_SkipFirstRecord Then
                        If m_FirstRowFlag Then
                            m_FirstRowFlag = False
                            If stream_reader.Peek > -1 Then
                                recBuffer = stream_reader.ReadLine
                            Else
                                Return tr
                            End If
                        End If
                    End If

                    ' The layout in fs decides how many columns the row gets and how each field is
                    ' converted.
                    tr = ParseLine(fs, recBuffer)
                Else
                    tr = Nothing
                End If
            End If
            Return tr
        Catch Ex As Exception
            this_exception = New LogMessageEx("Error", ParseException(Ex), "Error in CRTextClass.Read", "")
            m_LastError = this_exception.BuildMessage()
            tr = Nothing
            Return tr
        Finally
            If this_exception Is Nothing = False Then
                this_exception = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Joins the trimmed column aliases with the delimiter for delimited layout, or fits each alias
    ''' to its column width for fixed width; widths 6 and 4 with aliases Name and Description give
    ''' "Name  Desc".
    ''' </summary>
    Public Function BuildColumnHeaderLine() As String
        Dim this_exception As LogMessageEx
        Dim delChar As String
        Dim del As String
        Dim fsI As TextFileStructure
        Dim myString As String
        Try
            ' With Other, the delimiter is the character whose code is TextDelimiterOther.
            Select Case m_delimiter
                Case DelimiterTypes.Comma
                    delChar = ","
                Case DelimiterTypes.Space
                    delChar = " "
                Case DelimiterTypes.Tab
                    delChar = vbTab
                Case DelimiterTypes.Other
                    delChar = Chr(m_delimiterother)
            End Select
            Dim item As Integer

            myString = ""
            If (m_layout = LayoutTypes.Delimited) Then
                If Not fs Is Nothing Then
                    item = 0
                    For Each fsI In fs
                        If item > 0 Then
                            myString = myString & delChar
                        End If
                        myString = myString & fsI.AliasColumnName.Trim
                        item = item + 1
                    Next
                End If
            End If
            If (m_layout = LayoutTypes.FixedWidth) Then
                If Not fs Is Nothing Then
                    For Each fsI In fs
                        ' Long aliases are cut to the column width and short ones padded with
                        ' spaces, so the header has the same widths as rows built by BuildLine.
                        If fsI.AliasColumnName.Trim.Length > fsI.ColumnSize Then
                            del = fsI.AliasColumnName.Trim.Substring(0, fsI.ColumnSize)
                        Else
                            del = fsI.AliasColumnName.Trim.PadRight(fsI.ColumnSize)
                        End If
                        myString = myString & del
                    Next
                End If
            End If
        Catch Ex As Exception
            m_LastError = Ex.Message
        Finally
            fsI = Nothing
        End Try
        Return myString
    End Function

    ''' <summary>
    ''' Writes the header line and flushes at once, resetting the flush counter; an empty header
    ''' line returns False, while with no open writer nothing is written and True is still returned.
    ''' </summary>
    Public Function WriteColumnHeaders() As Boolean
        Dim this_exception As LogMessageEx
        WriteColumnHeaders = True
        m_LastError = ""
        Dim recBuffer As String = ""
        Try
            recBuffer = BuildColumnHeaderLine()
            If recBuffer <> "" Then
                If Not stream_writer Is Nothing Then
                    ' The line ending is set again on every write, so a change to EOFMarker
                    ' affects the next line written.
                    If m_EOFMarker = EOFMarkers.DOS Then
                        stream_writer.NewLine = ControlChars.CrLf
                    Else
                        stream_writer.NewLine = ControlChars.Lf
                    End If
                    stream_writer.WriteLine(recBuffer)
                    stream_writer.Flush()
                    m_FlushCounter = 0
                End If
            Else
                WriteColumnHeaders = False
                m_LastError = "BuildColumnHeaderLine returned an empty string"
            End If
        Catch Ex As Exception
            this_exception = New LogMessageEx("Error", ParseException(Ex), "Error in CRTextClass.WriteColumnHeaders", "")
            m_LastError = this_exception.BuildMessage()
            WriteColumnHeaders = False
        Finally
            If this_exception Is Nothing = False Then
                this_exception = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads the rest of the file into a table without marking string columns.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        Return GetDataTable(False)
    End Function

    ''' <summary>
    ''' Builds one column per layout entry, named by the upper-cased alias and typed by
    ''' GetDataGridType, then calls GetNext until it returns Nothing; reading continues from the
    ''' reader's current position, so rows already read are not included, and Nothing is returned
    ''' when there is no layout or on error.
    ''' </summary>
    Public Function GetDataTable(ByVal WrapData As Boolean) As DataTable
        Dim dc As System.Data.DataColumn
        Dim dr As DataRow
        Dim fsI As TextFileStructure
        Try
            If Not fs Is Nothing Then
                GetDataTable = New DataTable

                For Each fsI In fs
                    dc = New DataColumn(fsI.AliasColumnName.ToUpper)
                    dc.DataType = GetDataGridType(fsI.Datatype)

                    GetDataTable.Columns.Add(dc)
                Next
                ' A placeholder row only to enter the loop; GetNext replaces it before it is used.
                Dim my_rec As New CRTextRow(Nothing)
                ' GetNext also returns Nothing for a line it cannot parse, so such a line ends the
                ' table early, with the reason in LastError.
                While Not my_rec Is Nothing
                    my_rec = GetNext()
                    If Not (my_rec Is Nothing) Then
                        dr = GetDataTable.NewRow
                        For Each fsI In fs
                            ' WrapData surrounds only columns whose type name is String, in any
                            ' letter case, with asterisks; for example abc becomes *abc*.
                            If WrapData And fsI.Datatype.ToUpper = "STRING" Then
                                dr.Item(fsI.AliasColumnName.ToUpper) = "*" + my_rec.Column(fsI.AliasColumnName) + "*"
                            Else
                                ' ParseLine stores an empty or unconvertible field as "", which a typed column
                                ' cannot convert, so that cell is left empty (DBNull) and the row is kept.
                                Try
                                    dr.Item(fsI.AliasColumnName.ToUpper) = my_rec.Column(fsI.AliasColumnName)
                                Catch ex As InvalidCastException
                                    dr.Item(fsI.AliasColumnName.ToUpper) = DBNull.Value
                                End Try
                            End If
                        Next
                        GetDataTable.Rows.Add(dr)
                    End If
                End While
            End If
        Catch Ex As Exception
            m_LastError = Ex.Message
            GetDataTable = Nothing
            Return GetDataTable
        Finally
            dr = Nothing
            dc = Nothing
            fsI = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps a layout type name to a DataColumn type; BigInt and Long share Int64, Decimal and
    ''' Number share Decimal, dates and times stay strings, and any unrecognised name falls back to
    ''' String.
    ''' </summary>
    Private Function GetDataGridType(ByVal s As String) As System.Type
        Dim t As System.Type
        Select Case s
            Case "BigInt"
                t = GetType(System.Int64)
            Case "Long"
                t = GetType(System.Int64)
            Case "Boolean"
                t = GetType(System.Boolean)
            Case "Char"
                t = GetType(System.String)
            Case "String"
                t = GetType(System.String)
            Case "DateTime"
                t = GetType(System.String)
            Case "Date"
                t = GetType(System.String)
            Case "Decimal"
                t = GetType(System.Decimal)
            Case "Double"
                t = GetType(System.Double)
            Case "Integer"
                t = GetType(System.Int32)
            Case "Number"
                t = GetType(System.Decimal)
            Case "SmallInt"
                t = GetType(System.Int16)
            Case "Varchar"
                t = GetType(System.String)
            Case Else
                t = GetType(System.String)
        End Select
        Return t
    End Function

    ''' <summary>
    ''' Writes the text exactly as given, with no delimiting, padding or wrapping, followed by the
    ''' line ending chosen by EOFMarker.
    ''' </summary>
    Public Function Write(ByVal line As String) As Boolean
        Dim this_exception As LogMessageEx
        Write = True
        m_LastError = ""
        Dim recBuffer As String = ""
        Try
            recBuffer = line
            If Not stream_writer Is Nothing Then
                If m_EOFMarker = EOFMarkers.DOS Then
                    stream_writer.NewLine = ControlChars.CrLf
                Else
                    stream_writer.NewLine = ControlChars.Lf
                End If
                stream_writer.WriteLine(recBuffer)
                ' Flushes only periodically: starting from 0 after Initialize, the first flush
                ' comes on the 102nd write and then on every 101st, since the counter restarts at
                ' 1 after a flush; until then lines wait in the writer for ManualFlush or Cleanup.
                If m_FlushCounter > 100 Then
                    stream_writer.Flush()
                    m_FlushCounter = 0
                End If
                m_FlushCounter = m_FlushCounter + 1
            End If
        Catch Ex As Exception
            this_exception = New LogMessageEx("Error", ParseException(Ex), "Error in CRTextClass.Write", "")
            m_LastError = this_exception.BuildMessage()
            Write = False
        Finally
            If this_exception Is Nothing = False Then
                this_exception = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the line with BuildLine; an empty result, which BuildLine also returns after an
    ''' error, counts as failure and nothing is written.
    ''' </summary>
    Public Function Write(ByVal Tr As CRTextRow) As Boolean

        Dim this_exception As LogMessageEx
        Write = True
        m_LastError = ""
        Dim recBuffer As String = ""
        Try
            ' m_LastError was cleared just above, so a truncation warning left by BuildLine
            ' survives a successful return.
            recBuffer = BuildLine(Tr)
            If recBuffer <> "" Then
                If Not stream_writer Is Nothing Then
                    If m_EOFMarker = EOFMarkers.DOS Then
                        stream_writer.NewLine = ControlChars.CrLf
                    Else
                        stream_writer.NewLine = ControlChars.Lf
                    End If
                    stream_writer.WriteLine(recBuffer)
                    If m_FlushCounter > 100 Then
                        stream_writer.Flush()
                        m_FlushCounter = 0
                    End If
                    m_FlushCounter = m_FlushCounter + 1
                End If
            Else
                Write = False
            End If
        Catch Ex As Exception
            this_exception = New LogMessageEx("Error", ParseException(Ex), "Error in CRTextClass.Write", "")
            m_LastError = this_exception.BuildMessage()
            Write = False
        Finally
            If this_exception Is Nothing = False Then
                this_exception = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Tries to open m_FilePath once per second until it succeeds or the retry count passes
    ''' FileTimeout; with FileTimeout 3 it makes up to four attempts and sleeps four seconds in all,
    ''' including a sleep after the last failure, then leaves file_stream as Nothing and returns
    ''' False.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim done As Boolean = True
        Dim SecondsElapsed As Integer
        Dim ret_val As Boolean = False

        SecondsElapsed = 0
        While done
            Try
                ' FileShare.ReadWrite lets other processes keep reading and writing the file while
                ' it is open here.
                file_stream = New FileStream(m_FilePath, fm, fa, FileShare.ReadWrite)
                ret_val = True
                done = False
            Catch ex As Exception
                file_stream = Nothing
                done = True
            Finally
                If ret_val = False Then
                    SecondsElapsed = SecondsElapsed + 1
                    Thread.Sleep(1000)
                    If SecondsElapsed > m_FileTimeout Then
                        done = False
                    End If
                Else
                    done = False
                End If
            End Try
        End While
        If file_stream Is Nothing Then
            ret_val = False
        End If
        GetLockedFileHandle = ret_val
    End Function


    ''' <summary>
    ''' Turns a row into one output line: delimited layout joins the column texts with the
    ''' delimiter, and fixed-width layout fits each text to its column size; on error it returns an
    ''' empty string with the reason in LastError.
    ''' </summary>
    Public Function BuildLine(ByVal Tr As CRTextRow) As String
        Dim this_exception As LogMessageEx
        BuildLine = ""
        Dim del As Char
        Dim itemstring As String
        Try
            Select Case m_delimiter
                Case DelimiterTypes.Comma
                    del = ","c
                Case DelimiterTypes.Space
                    del = " "c
                Case DelimiterTypes.Tab
                    del = ControlChars.Tab
                Case DelimiterTypes.Other
                    del = Chr(m_delimiterother)
            End Select
            Dim item As Integer
            Dim itemvalue As Object
            Dim message As String
            If (m_layout = LayoutTypes.Delimited) Then
                BuildLine = ""
                item = 0
                For Each col As CRTextColumn In Tr
                    If item > 0 Then
                        BuildLine = BuildLine & del
                    End If

                    ' A column with no value falls back to its default text.
                    itemvalue = col.GetValue
                    If Not itemvalue Is Nothing Then
                        itemstring = Tr.ConvertValueToString(itemvalue, col.ColumnDef)
                    Else
                        itemstring = col.GetDefault
                    End If

                    '****************************************************************************************
                    ' This is a kludge for QuickBooks, use at your own risk!
                    '****************************************************************************************
                    If TypeOf (col.GetDefault) Is String Then
                        ' Wrapping depends on the runtime type of the column default, not on the
                        ' layout's type name, so only columns whose default is a String are
                        ' wrapped.
                        If m_StringsWrappedIn Then
                            itemstring = Chr(m_StringsWrappedInChar) + itemstring + Chr(m_StringsWrappedInChar)
                        End If
                    End If

                    BuildLine = BuildLine & itemstring
                    item = item + 1
                Next
            End If

            If (m_layout = LayoutTypes.FixedWidth) Then
                BuildLine = ""
                For Each col As CRTextColumn In Tr
                    If Not col.GetValue Is Nothing Then
                        itemstring = Tr.ConvertValueToString(col.GetValue, col.ColumnDef)
                    Else
                        itemstring = col.GetDefault
                    End If

                    ' Over-long text is cut to the column size and a warning is stored in
                    ' m_LastError, but the line is still built and returned.
                    If itemstring.Length > col.ColumnDef.ColumnSize Then
                        Dim wasstring As String = itemstring
                        itemstring = itemstring.Substring(0, col.ColumnDef.ColumnSize)
                        Try

                            message = ""
                            message = "WARNING: "
                            message = message & "Column " & col.ColumnDef.AliasColumnName & " trimmed to "
                            message = message & col.ColumnDef.ColumnSize & ControlChars.Cr & ControlChars.Lf
                            message = message & " - the columns size definition is too small in ColumnLayout " & ControlChars.Cr & ControlChars.Lf
                            message = message & """" & wasstring & """"
                            message = message & " trimmed to "
                            message = message & """" & itemstring & """"
                        Catch ex As Exception
                            ' A shorter message without the column name, used if building the
                            ' detailed one throws.
                            message = ""
                            message = "WARNING: "
                            message = message & "Column data trimmed"
                            message = message & " - the columns size definition is too small in ColumnLayout " & ControlChars.Cr & ControlChars.Lf
                            message = message & """" & wasstring & """"
                            message = message & " trimmed to "
                            message = message & """" & itemstring & """"
                        End Try
                        m_LastError = message
                    End If

                    ' Strings and Booleans are left-aligned and everything else right-aligned; for
                    ' example 42 in a column of size 5 becomes three spaces followed by 42.
                    If TypeOf (col.GetDefault) Is String Or TypeOf (col.GetDefault) Is Boolean Then
                        itemstring = itemstring.PadRight(col.ColumnDef.ColumnSize)
                    Else
                        itemstring = itemstring.PadLeft(col.ColumnDef.ColumnSize)
                    End If

                    BuildLine = BuildLine & itemstring
                Next
            End If

        Catch Ex As Exception
            this_exception = New LogMessageEx("Error", ParseException(Ex), "Error in CRTextClass.BuildLine", "")
            m_LastError = this_exception.BuildMessage()
            BuildLine = ""
            Return BuildLine
        Finally
            If this_exception Is Nothing = False Then
                this_exception = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Splits a line into fields by layout, converts each with ConvertStringToValue and fills a new
    ''' CRTextRow in column order; extra fields are ignored, while any exception, including a line
    ''' with fewer fields than columns, yields Nothing and sets m_LastError.
    ''' </summary>
    Private Function ParseLine(ByVal Fs As CRTextFileStructure, ByVal recBuffer As String) As CRTextRow
        Dim delChar As Char

        Dim this_exception As LogMessageEx
        Try
            Select Case m_delimiter
                Case DelimiterTypes.Comma
                    delChar = ","c
                Case DelimiterTypes.Space
                    delChar = " "c
                Case DelimiterTypes.Tab
                    delChar = ControlChars.Tab
                Case DelimiterTypes.Other
                    delChar = Chr(m_delimiterother)
            End Select

            Dim Items() As String
            Dim l As Integer
            Dim m As Integer

            If (m_layout = LayoutTypes.Delimited) Then
                Dim tmp_rec_buff As String
                tmp_rec_buff = recBuffer
                ' Delimiters inside wrap characters are hidden first so Split does not break the
                ' value; with a comma delimiter and a double quote, a,"b,c",d splits into a, b,c
                ' and d.
                If m_StringsWrappedIn = True Then
                    tmp_rec_buff = SetDelimiterPlaceholders(delChar, Chr(Me.m_StringsWrappedInChar), tmp_rec_buff)
                    Items = tmp_rec_buff.Split(delChar)
                    m = 0
                    For l = 0 To Items.GetUpperBound(0)
                        ' Puts the hidden delimiters back, then strips the outer wrap characters
                        ' from fields that start with one; a field of exactly two double quotes
                        ' becomes empty.
                        Items(l) = GetDelimiterPlaceHolders(delChar, Items(l))
                        If Items(l) <> "" Then
                            If Items(l).Chars(0) = Chr(m_StringsWrappedInChar) Then
                                If Items(l) = """""" Then
                                    Items(l) = ""
                                Else
                                    ' A field made of a single wrap character makes Substring
                                    ' throw, and the catch keeps that field unchanged.
                                    Try
                                        Items(l) = Items(l).Substring(1, Len(Items(l)) - 2)
                                    Catch Ex As Exception
                                        'Fall through
                                    End Try
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Plain split: a delimiter inside a value always starts a new field.
                    Items = tmp_rec_buff.Split(delChar)
                End If

            End If

            If (m_layout = LayoutTypes.FixedWidth) Then

                Try
                    ReDim Items(Fs.StructureItemCount - 1)
                Catch Ex As Exception
                    ReDim Items(1)
                End Try

                ' With a single column the whole line is the one field, whatever its length.
                If Fs.StructureItemCount <= 1 Then
                    Items(0) = recBuffer
                Else
                    m = 0
                    Dim i As Integer = 0
                    For Each fsI As TextFileStructure In Fs
                        ' Fields are taken back to back by ColumnSize, so sizes 3 and 5 turn
                        ' ABCDEFGH into ABC and DEFGH; a line shorter than the total width makes
                        ' Substring throw, and the row comes back as Nothing.
                        Items(m) = recBuffer.Substring(i, fsI.ColumnSize)
                        i = i + fsI.ColumnSize
                        m = m + 1
                    Next
                End If
            End If

            Dim tr As New CRTextRow(Fs)
            m = 0
            For Each col As CRTextColumn In tr
                col.Value = Me.ConvertStringToValue(Items(m), col.ColumnDef)
                m = m + 1
            Next

            Return tr

        Catch Ex As Exception
            this_exception = New LogMessageEx("Error", ParseException(Ex), "Error in CRTextClass.ParseLine", "")
            m_LastError = this_exception.BuildMessage()
            Return Nothing
        Finally
            If this_exception Is Nothing = False Then
                this_exception = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Walks the record counting wrap characters; a delimiter met while that count is odd lies
    ''' inside a wrapped value and is replaced with a placeholder token, while the others are kept,
    ''' so an unmatched wrap character hides every later delimiter on the line.
    ''' </summary>
    Private Function SetDelimiterPlaceholders(ByVal Del As Char, ByVal EnclosedByChar As Char, ByVal TheRecord As String) As String
        Dim j As Long
        Dim i As Long
        Dim tmp_rec As String
        Try
            tmp_rec = TheRecord
            If (Not TheRecord Is Nothing) AndAlso TheRecord.Length > 0 Then
                i = 0
                tmp_rec = ""
                For j = 0 To TheRecord.Length - 1
                    If TheRecord.Chars(CInt(j)) = EnclosedByChar Then i = i + 1
                    If TheRecord.Chars(CInt(j)) = Del Then
                        If i Mod 2 <> 0 Then
                            tmp_rec = tmp_rec & "{<xVISEnclChar>}"
                        Else
                            tmp_rec = tmp_rec & TheRecord.Chars(CInt(j))
                        End If
                    Else
                        tmp_rec = tmp_rec & TheRecord.Chars(CInt(j))
                    End If
                Next
            End If
        Catch
            tmp_rec = TheRecord
        End Try
        Return tmp_rec
    End Function

    ''' <summary>
    ''' Puts the delimiter back wherever SetDelimiterPlaceholders left its placeholder token; empty
    ''' or null fields come back unchanged.
    ''' </summary>
    Private Function GetDelimiterPlaceHolders(ByVal Del As String, ByVal TheField As String) As String
        Dim tmp_field As String
        Try
            tmp_field = TheField
            If (Not TheField Is Nothing) AndAlso TheField.Length > 0 Then
                tmp_field = TheField.Replace("{<xVISEnclChar>}", Del)
            End If
        Catch
            tmp_field = TheField
        End Try
        Return tmp_field
    End Function

    ''' <summary>
    ''' Converts the text according to the layout type name and returns it as text again, so numbers
    ''' come back in normalised form, with 007 for Integer becoming 7; text that fails to convert,
    ''' including empty text for numeric types, becomes an empty string, and the date and text types
    ''' pass through unchanged.
    ''' </summary>
    Public Function ConvertStringToValue(ByVal Value As String, ByVal fs As TextFileStructure) As String
        Dim ret_val As Object
        Try
            Select Case fs.Datatype
                Case "BigInt"
                    ret_val = CType(Value, Long)
                Case "Long"
                    ret_val = CType(Value, Long)
                Case "Boolean"
                    ' Boolean text is trimmed before conversion, so padded fixed-width values
                    ' still convert.
                    ret_val = CType(Value.Trim, Boolean)
                Case "Char"
                    ret_val = Value
                Case "String"
                    ret_val = Value
                Case "DateTime"
                    ret_val = Value
                Case "Date"
                    ret_val = Value
                Case "Decimal"
                    ret_val = CType(Value, Decimal)
                Case "Double"
                    ret_val = CType(Value, Double)
                Case "Integer"
                    ret_val = CType(Value, Integer)
                Case "Number"
                    ret_val = CType(Value, Decimal)
                Case "SmallInt"
                    ret_val = CType(Value, Short)
                Case "Varchar"
                    ret_val = Value
                Case Else
                    ret_val = Value
            End Select
        Catch Ex As Exception
            ret_val = ""
        End Try

        Return CType(ret_val, String)
    End Function

End Class
