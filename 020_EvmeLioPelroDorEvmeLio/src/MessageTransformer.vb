' Converts a delimited EDI file into a delimited text file whose columns come from a schema, and
' can read that file back or describe its columns. The schema deserializes into a Message tree of
' Segments and Elements. LoadSchema must run first, then BuildTextOutputStructures turns mapped
' element names into columns, then the parser and writer open and each parsed line is mapped into
' one shared output row. The Message, column structure, parser, writer and reader live in fields
' that every entry point fills in order and releases through CleanUpAll. Segments, at the end, is
' a typed, reorderable list of Segment objects.
Imports System.IO
Imports CRText
Imports CRText.CRTextFiles
Imports System.Data

''' <summary>
''' Holds the paths, delimiter settings and working objects for a conversion. RunConversion,
''' GetOutputDataTable and GetFileStructure report failure by returning False or Nothing, with the
''' reason left in LastError and IsError, while LoadSchema lets exceptions propagate.
''' </summary>
Public Class MessageTransformer


    Private m_message As Message
    ''' <summary>
    ''' Output column list built from the schema. CleanUpAll sets it to Nothing, so it lives only
    ''' for one entry-point call.
    ''' </summary>
    Private m_Fs As CRTextFiles.CRTextFileStructure
    Private m_EdiFile As String
    Private m_TextFile As String
    Private m_SchemaFile As String
    Private m_EDIDelimiter As EDITextParser.DelimiterTypes
    ''' <summary>
    ''' Integer companion to the EDI delimiter setting, passed unchanged to
    ''' EDITextParser.TextDelimiterOther; the EOL and text-side Other fields are passed through the
    ''' same way.
    ''' </summary>
    Private m_EDIDelimiterOther As Integer

    Private m_EDIEOLMarker As EDITextParser.EOLMarkers
    Private m_EDIEOLMarkerOther As Integer

    Private m_TextDelimiter As CRTextFiles.CRTextClass.DelimiterTypes
    Private m_TextDelimiterOther As Integer
    Private m_TextEOLMarker As CRTextFiles.CRTextClass.EOFMarkers
        
    Private m_EdiTextParser As EDITextParser
    Private m_TextWriter As CRTextFiles.CRTextClass
    Private m_TextReader As CRTextFiles.CRTextClass
    Private m_ErrorFlag As Boolean
    Private m_LastError As String
    ''' <summary>
    ''' Clear-field rules gathered by LoadClearFieldsArray. The list is only ever appended to, so
    ''' repeated LoadSchema calls on one instance add the same rules again, which only clears the
    ''' same column more than once.
    ''' </summary>
    Private m_ClearFieldsArray As ArrayList
    ''' <summary>
    ''' Rows written during the current _RunConversion, reset at its start and passed to
    ''' OnWriteLine.
    ''' </summary>
    Private m_WriteCounter As Long

    ''' <summary>
    ''' Raised after each row is written and flushed, carrying the running count starting at 1.
    ''' </summary>
    Public Event OnWriteLine(ByVal LineCount As Long)

    ''' <summary>
    ''' One rule: when a line whose segment code equals SegmentTrigger is processed, column
    ''' FieldName is reset to the empty value for dataType before the line is mapped.
    ''' </summary>
    Private Structure ClearFieldsStruct
        Dim FieldName As String
        Dim dataType As String
        Dim SegmentTrigger As String
    End Structure

    ''' <summary>
    ''' Neither constructor sets the delimiter or EOL fields, so they keep their enum defaults until
    ''' the properties are assigned before RunConversion.
    ''' </summary>
    Public Sub New(ByVal SchemaFile As String, ByVal EdiFile As String, ByVal TextFile As String)
        m_EdiFile = EdiFile
        m_TextFile = TextFile
        m_SchemaFile = SchemaFile
        m_ClearFieldsArray = New ArrayList()
        m_WriteCounter = 0
        m_LastError = ""
        m_ErrorFlag = False
    End Sub

    ''' <summary>
    ''' Schema-only form, enough for GetFileStructure; set EDIFile and TextFile before calling
    ''' RunConversion or GetOutputDataTable.
    ''' </summary>
    Public Sub New(ByVal SchemaFile As String)
        m_EdiFile = ""
        m_TextFile = ""
        m_SchemaFile = SchemaFile
        m_ClearFieldsArray = New ArrayList()
        m_WriteCounter = 0
        m_LastError = ""
        m_ErrorFlag = False
    End Sub



    Public Property TextFile() As String
        Get
            Return m_TextFile
        End Get
        Set(ByVal Value As String)
            m_TextFile = Value
        End Set
    End Property

    Public Property EDIFile() As String
        Get
            Return m_EdiFile
        End Get
        Set(ByVal Value As String)
            m_EdiFile = Value
        End Set
    End Property

    Public Property SchemaFile() As String
        Get
            Return m_SchemaFile
        End Get
        Set(ByVal Value As String)
            m_SchemaFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by LoadSchema but set back to Nothing by CleanUpAll, so it is Nothing after any entry
    ''' point returns; call LoadSchema directly to inspect the tree.
    ''' </summary>
    Public ReadOnly Property EdiMessage() As Message
        Get
            Return m_message
        End Get
    End Property



    Public Property TextDelimiter() As CRTextFiles.CRTextClass.DelimiterTypes
        Get
            Return m_TextDelimiter
        End Get
        Set(ByVal Value As CRTextFiles.CRTextClass.DelimiterTypes)
            m_TextDelimiter = Value
        End Set
    End Property

    Public Property TextDelimiterOther() As Integer
        Get
            Return m_TextDelimiterOther
        End Get
        Set(ByVal Value As Integer)
            m_TextDelimiterOther = Value
        End Set
    End Property

    Public Property TextEOLMarker() As CRTextFiles.CRTextClass.EOFMarkers
        Get
            Return m_TextEOLMarker
        End Get
        Set(ByVal Value As CRTextFiles.CRTextClass.EOFMarkers)
            m_TextEOLMarker = Value
        End Set
    End Property

    Public Property EDIDelimiter() As EDITextParser.DelimiterTypes
        Get
            Return m_EDIDelimiter
        End Get
        Set(ByVal Value As EDITextParser.DelimiterTypes)
            m_EDIDelimiter = Value
        End Set
    End Property

    Public Property EDIDelimiterOther() As Integer
        Get
            Return m_EDIDelimiterOther
        End Get
        Set(ByVal Value As Integer)
            m_EDIDelimiterOther = Value
        End Set
    End Property

    Public Property EDIEOLMarker() As EDITextParser.EOLMarkers
        Get
            Return m_EDIEOLMarker
        End Get
        Set(ByVal Value As EDITextParser.EOLMarkers)
            m_EDIEOLMarker = Value
        End Set
    End Property

    Public Property EDIEOLMarkerOther() As Integer
        Get
            Return m_EDIEOLMarkerOther
        End Get
        Set(ByVal Value As Integer)
            m_EDIEOLMarkerOther = Value
        End Set
    End Property

    Public ReadOnly Property LastError() As String
        Get
            Return m_LastError
        End Get
    End Property

    Public ReadOnly Property IsError() As Boolean
        Get
            Return m_ErrorFlag
        End Get
    End Property

    ''' <summary>
    ''' Calls Cleanup on the parser, writer and reader before dropping them, and drops the message
    ''' and columns. IsError False leaves IsError and LastError as they were; True with a Nothing
    ''' ErrorString sets the flag but keeps the previous message.
    ''' </summary>
    Public Sub CleanUpAll(ByVal IsError As Boolean, ByVal ErrorString As String)
        If IsError Then
            m_ErrorFlag = True
            If ErrorString IsNot Nothing Then
                m_LastError = ErrorString
            End If
        End If
        If m_message IsNot Nothing Then
            m_message = Nothing
        End If
        If m_EdiTextParser IsNot Nothing Then
            m_EdiTextParser.Cleanup()
            m_EdiTextParser = Nothing
        End If
        If m_Fs IsNot Nothing Then
            m_Fs = Nothing
        End If
        If m_TextWriter IsNot Nothing Then
            m_TextWriter.Cleanup()
            m_TextWriter = Nothing
        End If
        If m_TextReader IsNot Nothing Then
            m_TextReader.Cleanup()
            m_TextReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same release as the overload above, but the error state is never touched.
    ''' </summary>
    Public Sub CleanUpAll()
        If m_message IsNot Nothing Then
            m_message = Nothing
        End If
        If m_EdiTextParser IsNot Nothing Then
            m_EdiTextParser.Cleanup()
            m_EdiTextParser = Nothing
        End If
        If m_Fs IsNot Nothing Then
            m_Fs = Nothing
        End If
        If m_TextWriter IsNot Nothing Then
            m_TextWriter.Cleanup()
            m_TextWriter = Nothing
        End If
        If m_TextReader IsNot Nothing Then
            m_TextReader.Cleanup()
            m_TextReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears LastError but not the error flag, so IsError can still show True from an earlier call
    ''' when this passes. Both the schema path and the EDI path must exist.
    ''' </summary>
    Private Function BasicValidation() As Boolean
        m_LastError = ""
        If Not File.Exists(m_SchemaFile) Then
            m_ErrorFlag = True
            m_LastError = "Specified schema file does not exist"
            Return False
        End If

        If Not File.Exists(m_EdiFile) Then
            m_ErrorFlag = True
            m_LastError = "Specified EDI file does not exist"
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Builds LastError text as the exception message, then a CRLF and the inner message in
    ''' brackets, a CRLF and the caller tag from udf, then a blank line and the stack trace. For an
    ''' exception with no inner one and tag RunConversion-&gt;LoadSchema, the result is its message,
    ''' the tag on the next line, then the trace. A Nothing exception returns Nothing.
    ''' </summary>
    Private Function ParseException(ByVal Ex As System.Exception, ByVal udf As String) As String
        Dim nlchar As String = vbCrLf
        Dim msg As String
        If Not Ex Is Nothing Then
            msg = Ex.Message
            If Not Ex.InnerException Is Nothing Then
                msg = msg & nlchar & " [" & Ex.InnerException.Message & "]"
            End If
            If Not udf Is Nothing Then
                msg = msg & nlchar & udf
            End If
            If Not Ex.StackTrace Is Nothing Then
                msg = msg & nlchar & nlchar & Ex.StackTrace
            End If
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Each stage reads what the previous one stored: schema into m_message, columns into m_Fs,
    ''' then parser and writer, then parent tags and the row loop. A failed stage releases
    ''' everything, records the reason and returns False. When BasicValidation fails, the function
    ''' falls through to its default False with that message already set.
    ''' </summary>
    Public Function RunConversion() As Boolean

        ' Reset here so IsError and LastError describe only this run.
        m_ErrorFlag = False
        m_LastError = ""

        If BasicValidation() = True Then

            'load message structure from schema and see if successful
            Try
                LoadSchema()
                If m_message Is Nothing Then
                    CleanUpAll(True, "Error: Schema message is Nothing in RunConversion->LoadSchema")
                    Return False
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "RunConversion->LoadSchema"))
                Return False
            End Try

            'build output file structure and see if successful
            Try
                BuildTextOutputStructures()
                If m_Fs Is Nothing Then
                    CleanUpAll(True, "Text Output File Structure Is Nothing in RunConversion->BuildTextOutputStructure")
                    Return False
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "RunConversion->BuildTextOutputStructures"))
                Return False
            End Try

            'initialize the EDI Parser class and see if successful
            Try
                If InitializeEDITextParser() = False Then
                    CleanUpAll(True, "Error initializing EDITextParser in RunConversion->InitializeEDITextParser")
                    Return False
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "RunConversion->InitializeEDITextParser"))
                Return False
            End Try

            'initialize the output text writer and see if successful
            Try
                If InitializeTextWriter() = False Then
                    CleanUpAll(True, "Error: Initializing Text Writer in RunConversion->InitializeTextWriter")
                    Return False
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "RunConversion->InitializeTextWriter"))
                Return False
            End Try

            'we've got a message, a filestructure, and readers and writers, good to go
            Try
                ' Parent tags are set on the loaded tree before any line is mapped.
                InitializeParentSegments()
                _RunConversion()
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "RunConversion->_RunConversion"))
                Return False
            End Try
            ' Success also goes through CleanUpAll, so the writer's Cleanup runs and m_message is
            ' dropped.
            CleanUpAll(False, "")
            Return True

        End If
        'basic validation error
    End Function

    ''' <summary>
    ''' Maps parsed EDI lines one at a time into a single CRTextRow reused for the whole file. A
    ''' column keeps its last value across written rows until a later line overwrites it or a
    ''' clear-field rule resets it. A row is written only when an element with writeflag is reached,
    ''' and elements after it in read order fill the next row.
    ''' </summary>
    Private Sub _RunConversion()
        Dim tr As CRTextFiles.CRTextRow = m_TextWriter.GetNewRow()
        Dim tseg As Segment
        Dim lastinput() As String
        Dim telt As Element
        Dim sortedElements As Elements
        Dim sSegmentCode As String
        'reset write count
        m_WriteCounter = 0
        'get an entry from the EDIParser
        lastinput = New String(1) {}
        ' The two-slot placeholder only lets the loop start; the loop ends when GetNext returns
        ' Nothing, and a line with an empty segment code is skipped without ending it.
        Do Until lastinput Is Nothing

            'get an entry from the tokenizer
            lastinput = m_EdiTextParser.GetNext()

            'return value is the segment identifier of the most recently fetched line
            sSegmentCode = m_EdiTextParser.CurrentSegment

            'if it's not nothing then hydrate a message from the text file and write out
            If (Not lastinput Is Nothing) AndAlso (sSegmentCode <> "") Then

                'if we can map the segment returned by the parser to one in our message, then
                'get it out of the array and process it
                m_message.GetSegmentByStartTag(sSegmentCode, tseg)

                ' Segment codes with no matching segment are skipped. Clear-field rules for the
                ' code run first, so columns reset for this segment are blank or zero before new
                ' values are set.
                If Not tseg Is Nothing Then

                    'clear any values out that need to be on this particular segment trigger
                    ClearFieldsOnSegmentTrigger(sSegmentCode, tr)

                    'this routine sorts elements in segment based on readorder
                    sortedElements = GetElementsByReadOrder(tseg.Elements)

                    For Each telt In sortedElements

                        ' position is a zero-based token index. For a line of four tokens (upper
                        ' bound 3), an element at position 5 is ignored entirely, including its
                        ' writeflag, so no row is written for it.
                        If telt.position <= lastinput.GetUpperBound(0) Then
                            ' With OutputIfFlag set, the value is mapped only when the token at
                            ' IfPosition equals IfEquals; a line too short for IfPosition maps
                            ' nothing. The writeflag below is not affected.
                            If Not telt.mappedColumnName Is Nothing _
                            AndAlso (telt.mappedColumnName.Trim <> "") _
                            AndAlso (Not telt.OutputIfFlag _
                                OrElse (telt.IfPosition >= 0 AndAlso telt.IfPosition <= lastinput.GetUpperBound(0) _
                                    AndAlso lastinput(telt.IfPosition) = telt.IfEquals)) Then
                                ' ValidateValue replaces malformed numbers and dates with 0 or an
                                ' empty string before the value reaches the row.
                                tr.SetValue(telt.mappedColumnName, ValidateValue(telt.dataType, lastinput(telt.position)))
                            End If
                            ' The write comes after this element's own value is set, and each
                            ' write is flushed at once before the event is raised.
                            If telt.writeflag Then
                                m_TextWriter.Write(tr)
                                m_TextWriter.ManualFlush()
                                m_WriteCounter += 1
                                RaiseEvent OnWriteLine(m_WriteCounter)
                            End If
                        End If

                    Next

                End If

            End If

        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds the schema and columns so the text file written by RunConversion can be read back
    ''' as a DataTable using the same delimiter and EOL fields. It does not clear IsError first.
    ''' BasicValidation still requires the EDI file to exist, though only the text file is read.
    ''' Returns Nothing on any failure.
    ''' </summary>
    Public Function GetOutputDataTable() As DataTable
        If BasicValidation() = True Then

            'load message structure from schema and see if successful
            Try
                LoadSchema()
                If m_message Is Nothing Then
                    CleanUpAll(True, "Error: Schema message is Nothing in GetOutputDataTable->LoadSchema")
                    Return Nothing
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "GetOutputDataTable->LoadSchema"))
                Return Nothing
            End Try

            'build output file structure and see if successful
            Try
                BuildTextOutputStructures()
                If m_Fs Is Nothing Then
                    CleanUpAll(True, "Text Output File Structure Is Nothing in GetOutputDataTable->BuildTextOutputStructure")
                    Return Nothing
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "GetOutputDataTable->BuildTextOutputStructures"))
                Return Nothing
            End Try


            'initialize the output text reader and see if successful
            Try
                If InitializeTextReader() = False Then
                    CleanUpAll(True, "Error: Initializing Text Reader in GetOutputDataTable->InitializeTextReader")
                    Return Nothing
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "GetOutputDataTable->InitializeTextReader"))
                Return Nothing
            End Try

            'return output datatable
            Dim rt As DataTable = m_TextReader.GetDataTable()
            ' The table is taken before CleanUpAll releases the reader.
            CleanUpAll(False, "")
            Return rt

        End If
        'basic validation error
    End Function

    ''' <summary>
    ''' Replaces m_message with the Message returned by Deserialize for the schema path, then
    ''' gathers clear-field rules from it. Exceptions reach the caller.
    ''' </summary>
    Public Sub LoadSchema()
        Try
            If Not File.Exists(m_SchemaFile) Then
                Throw New System.Exception("Schema file does not exist - [" & m_SchemaFile & "]")
            End If
            m_message = New Message()
            m_message = m_message.Deserialize(m_SchemaFile)
            If Not m_message Is Nothing Then
                LoadClearFieldsArray()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Walks every top-level segment; GetClearFields recurses into children, so rules from any
    ''' depth are collected.
    ''' </summary>
    Public Sub LoadClearFieldsArray()
        If m_message Is Nothing Then
            Exit Sub
        End If
        If m_ClearFieldsArray Is Nothing Then
            m_ClearFieldsArray = New ArrayList()
        End If
        Dim seg As Segment
        For Each seg In m_message.Segments
            GetClearFields(seg)
        Next
    End Sub

    ''' <summary>
    ''' An element becomes a rule only when it has a non-blank mapped column, clearvalue set and a
    ''' non-blank clearonsegment. The trigger is stored untrimmed, so it must equal the parser's
    ''' segment code exactly.
    ''' </summary>
    Private Sub GetClearFields(ByVal currentSegment As Segment)
        Dim elt As Element
        Dim cf As ClearFieldsStruct
        For Each elt In currentSegment.Elements
            If Not elt.mappedColumnName Is Nothing _
            AndAlso elt.mappedColumnName.Trim() <> "" _
            AndAlso elt.clearvalue _
            AndAlso Not elt.clearonsegment Is Nothing _
            AndAlso elt.clearonsegment.Trim() <> "" Then
                Dim sc As New ClearFieldsStruct()
                cf = sc
                cf.FieldName = elt.mappedColumnName
                cf.SegmentTrigger = elt.clearonsegment
                cf.dataType = elt.dataType
                m_ClearFieldsArray.Add(cf)
            End If
        Next
        Dim tseg As Segment
        For Each tseg In currentSegment.Segments
            GetClearFields(tseg)
        Next
    End Sub

    ''' <summary>
    ''' Columns accumulate into an existing m_Fs if one is present. CleanUpAll sets it to Nothing at
    ''' the end of each entry point, so a call normally starts from an empty structure.
    ''' </summary>
    Private Sub BuildTextOutputStructures()
        Dim tseg As Segment

        If m_message Is Nothing Then
            Throw New System.Exception("Message object has not been loaded, call LoadSchema first")
        End If

        'build the CRText file structure, written columns are defined by the schema
        If Me.m_Fs Is Nothing Then
            m_Fs = New CRTextFiles.CRTextFileStructure()
        End If
        For Each tseg In m_message.Segments
            CreateFileStructureItem(tseg)
        Next


    End Sub

    ''' <summary>
    ''' Adds one column per distinct trimmed mapped name across this segment and its descendants,
    ''' depth first. The first element seen with a name fixes the column's type and size; later
    ''' elements with that name share the column. A lookup that throws counts as not found.
    ''' </summary>
    Private Sub CreateFileStructureItem(ByVal currentSegment As Segment)
        Dim telt As Element
        Dim tfs As CRTextFiles.TextFileStructure
        'the write columns are all the mapped columnnames for
        'all the elements in this segment and any children

        For Each telt In currentSegment.Elements
            If Not telt.mappedColumnName Is Nothing _
            AndAlso (telt.mappedColumnName.Trim <> "") Then
                Try
                    tfs = m_Fs.ItemData(telt.mappedColumnName.Trim)
                Catch ex As System.Exception
                    tfs = Nothing
                End Try
                If tfs Is Nothing Then
                    'add it to the file structure
                    tfs = New CRTextFiles.TextFileStructure()
                    tfs.ActualColumnName = telt.mappedColumnName.Trim
                    tfs.AliasColumnName = telt.mappedColumnName.Trim
                    tfs.Datatype = telt.dataType
                    tfs.IsKey = False
                    tfs.ColumnSize = telt.size
                    tfs.ColumnDecs = 0 'default
                    m_Fs.Add(tfs)
                End If
            End If
        Next

        Dim tseg As Segment
        For Each tseg In currentSegment.Segments
            CreateFileStructureItem(tseg)
        Next

    End Sub


    ''' <summary>
    ''' Delimiter and EOL settings are copied onto the parser before Initialize. The function
    ''' returns True whenever it returns, so failures reach RunConversion only as exceptions.
    ''' </summary>
    Private Function InitializeEDITextParser() As Boolean
        Dim rtn As Boolean = True
        'open up the file we are to convert
        Try
            m_EdiTextParser = New EDITextParser(m_EdiFile)
            m_EdiTextParser.EOLMarker = m_EDIEOLMarker
            m_EdiTextParser.EOLMarkerOther = m_EDIEOLMarkerOther
            m_EdiTextParser.TextDelimiter = m_EDIDelimiter
            m_EdiTextParser.TextDelimiterOther = m_EDIDelimiterOther
            m_EdiTextParser.Initialize()
        Catch ex As Exception
            Throw ex
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Opens the output file for writing with the columns in m_Fs. An Initialize failure becomes an
    ''' exception carrying the writer's LastError, which RunConversion formats through
    ''' ParseException.
    ''' </summary>
    Private Function InitializeTextWriter() As Boolean
        m_TextWriter = New CRTextClass(m_TextFile, m_Fs)
        m_TextWriter.EOFMarker = m_TextEOLMarker
        m_TextWriter.TextDelimiter = m_TextDelimiter
        m_TextWriter.TextDelimiterOther = m_TextDelimiterOther
        If m_TextWriter.Initialize(CRTextClass.InitTypes.ForWrite) = False Then
            Throw New System.Exception(m_TextWriter.LastError)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads with the same delimiter and EOL fields the writer uses, so changing those properties
    ''' between the two calls changes how the file is parsed.
    ''' </summary>
    Private Function InitializeTextReader() As Boolean
        m_TextReader = New CRTextClass(m_TextFile, m_Fs)
        m_TextReader.EOFMarker = m_TextEOLMarker
        m_TextReader.TextDelimiter = m_TextDelimiter
        m_TextReader.TextDelimiterOther = m_TextDelimiterOther
        If Not m_TextReader.Initialize(CRTextClass.InitTypes.ForRead) Then
            Throw New System.Exception(m_TextReader.LastError)
        End If
        Return True
    End Function


    ''' <summary>
    ''' Tags each node with its owner's startTag: top-level segments get MESSAGE, elements get their
    ''' own segment's tag, and nested segments get the parent's tag. For a top segment ISA holding
    ''' GS, ISA is under MESSAGE, ISA's elements and GS are under ISA, and GS's elements are under
    ''' GS.
    ''' </summary>
    Private Sub InitializeParentSegments()
        If m_message Is Nothing Then
            Throw New System.Exception("Message object has not been loaded, call LoadSchema first")
        End If

        Dim tseg As Segment
        For Each tseg In m_message.Segments
            tseg.ParentSegment = "MESSAGE"
            SetParentSegment(tseg, tseg.startTag)
        Next
    End Sub

    Private Sub SetParentSegment(ByVal currentSegment As Segment, ByVal startTag As String)
        Dim telt As Element
        Dim tseg As Segment
        For Each telt In currentSegment.Elements
            telt.ParentSegment = startTag
        Next
        For Each tseg In currentSegment.Segments
            tseg.ParentSegment = startTag
            SetParentSegment(tseg, tseg.startTag)
        Next
    End Sub

    ''' <summary>
    ''' Describes the output columns from the schema alone, needing neither the EDI file nor the
    ''' text file. Each column is copied into a new structure because CleanUpAll drops m_Fs before
    ''' returning. Returns Nothing when the schema is missing or fails to load.
    ''' </summary>
    Public Function GetFileStructure() As CRTextFiles.CRTextFileStructure
        Dim nfs As CRTextFiles.CRTextFileStructure
        Dim oldFs As CRTextFiles.TextFileStructure
        Dim ons As CRTextFiles.TextFileStructure

        'determine if we are also hydrating a message object
        Dim IsHyd As Boolean

        If Not File.Exists(m_SchemaFile) Then
            Return Nothing
        Else
            IsHyd = True
        End If

        'if we are hydrating a message, we need to build some fields
        If IsHyd = True Then

            'loadschema
            Try
                LoadSchema()
                If m_message Is Nothing Then
                    CleanUpAll(True, "Error: Schema message is Nothing in GetFileStructure->LoadSchema")
                    Return Nothing
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "GetFileStructure->LoadSchema"))
                Return Nothing
            End Try

            'build output file structure and see if successful
            Try
                BuildTextOutputStructures()
                If m_Fs Is Nothing Then
                    CleanUpAll(True, "Text Output File Structure Is Nothing in GetFileStructure->BuildTextOutputStructure")
                    Return Nothing
                End If
            Catch ex As Exception
                CleanUpAll(True, ParseException(ex, "GetFileStructure->BuildTextOutputStructures"))
                Return Nothing
            End Try

        End If

        nfs = New CRTextFiles.CRTextFileStructure()

        For Each oldFs In m_Fs
            ons = New CRTextFiles.TextFileStructure()
            ons.ActualColumnName = oldFs.ActualColumnName
            ons.AliasColumnName = oldFs.AliasColumnName
            ons.ColumnDecs = oldFs.ColumnDecs
            ons.ColumnSize = oldFs.ColumnSize
            ons.Datatype = oldFs.Datatype
            ons.IsKey = oldFs.IsKey
            nfs.Add(ons)
        Next

        CleanUpAll(False, "")

        Return nfs

    End Function

    Private Function GetElementsByReadOrder(ByVal ElementsCollection As Elements) As Elements
        Dim AllZeros As Boolean = True
        Dim elt As Element
        'see if we are using a readorder or not...if we're not, just return this set
        For Each elt In ElementsCollection
            If Not elt.lineNumber = 0 Then
                AllZeros = False
            End If
        Next
        Dim sortedElements As Elements
        Dim i As Integer
        If AllZeros = True Then
            sortedElements = New Elements()
            'don't care what the order is
            For Each elt In ElementsCollection
                sortedElements.Add(elt)
            Next
            Return sortedElements
        End If

        'if we get here, we need to sort the elements so that we return them
        'in line order.
        sortedElements = New Elements()
        Dim tsl As New SortedList()
        'add elements to sorted list so we can re-read in correct order
        For Each elt In ElementsCollection
            tsl.Add(elt.position, elt)
        Next
        'there can be gaps in the stuff they have a line 2 then a line 5 but no line 3 or 4
        Dim nHighestLine As Integer = 0
        For Each elt In tsl.Values()
            If elt.lineNumber > nHighestLine Then
                nHighestLine = elt.lineNumber
            End If
        Next
        For i = 0 To nHighestLine
            For Each elt In tsl.Values()
                If elt.lineNumber = i Then
                    sortedElements.Add(elt)
                End If
            Next
        Next
        Return sortedElements
    End Function


    ''' <summary>
    ''' Returns the value unchanged when it passes the type check. For Long, Decimal, Double and
    ''' Integer, blank or non-numeric text gives 0; for DateTime, text that IsDate rejects gives an
    ''' empty string. For example, Long with 12a gives 0. IsNumeric does not check the type's range.
    ''' Any other type name falls through to Nothing, the default for a String function.
    ''' </summary>
    Public Function ValidateValue(ByVal DataType As String, ByVal Value As String) As String
        Select Case DataType
            Case "Long"
                If Value.Trim = "" Then Return "0"
                If (Not IsNumeric(Value)) Then Return "0"
                Return Value
            Case "String"
                Return Value
            Case "DateTime"
                If Not IsDate(Value) Then Return ""
                Return Value
            Case "Decimal"
                If Value.Trim = "" Then Return "0"
                If (Not IsNumeric(Value)) Then Return "0"
                Return Value
            Case "Double"
                If Value.Trim = "" Then Return "0"
                If (Not IsNumeric(Value)) Then Return "0"
                Return Value
            Case "Integer"
                If Value.Trim = "" Then Return "0"
                If (Not IsNumeric(Value)) Then Return "0"
                Return Value
        End Select
    End Function

    ''' <summary>
    ''' Returns copies of the rules whose trigger equals segmentId. The list is empty when none
    ''' match, and Nothing only when no rule list exists.
    ''' </summary>
    Private Function GetClearFieldsForThisSegment(ByVal segmentId As String) As ArrayList
        Dim rtr As ArrayList
        If Not m_ClearFieldsArray Is Nothing Then
            rtr = New ArrayList()
            Dim sce
            For Each sce In m_ClearFieldsArray
                Dim sc As ClearFieldsStruct = CType(sce, ClearFieldsStruct)
                If sc.SegmentTrigger = segmentId Then
                    Dim ncf As New ClearFieldsStruct()
                    ncf.FieldName = sc.FieldName
                    ncf.dataType = sc.dataType
                    ncf.SegmentTrigger = sc.SegmentTrigger
                    rtr.Add(ncf)
                End If
            Next
        End If
        Return rtr
    End Function

    ''' <summary>
    ''' Resets each triggered column to ValidateValue of an empty string, which is 0 for numeric
    ''' types and empty for String and DateTime. tr is passed ByRef but only read, never replaced.
    ''' </summary>
    Private Sub ClearFieldsOnSegmentTrigger(ByVal segmentId As String, ByRef tr As CRTextFiles.CRTextRow)
        Dim tar As ArrayList = GetClearFieldsForThisSegment(segmentId)
        If Not tar Is Nothing Then
            Dim arc
            For Each arc In tar
                Dim ncf As ClearFieldsStruct = CType(arc, ClearFieldsStruct)
                If Not tr Is Nothing Then
                    tr.SetValue(ncf.FieldName, ValidateValue(ncf.dataType, ""))
                End If
            Next
        End If
    End Sub

End Class


''' <summary>
''' Typed collection of Segment backed by CollectionBase's ArrayList. XmlInclude declares the
''' Segment type to XmlSerializer.
''' </summary>
<System.Serializable()> _
<System.Xml.Serialization.XmlInclude(GetType(Segment))> _
Public Class Segments
    Inherits CollectionBase

    Public Default Property Item(ByVal Index As Integer) As Segment
        Get
            Return CType(InnerList.Item(Index), Segment)
        End Get
        Set(ByVal Value As Segment)
            InnerList.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 when the segment is absent, which MoveUp and MoveDown test for.
    ''' </summary>
    Public Function IndexOf(ByVal le As Segment) As Integer
        Dim i As Integer
        i = MyBase.InnerList.IndexOf(le)
        Return i
    End Function

    Public Sub Add(ByVal Item As Segment)
        MyBase.InnerList.Add(Item)
    End Sub

    Public Sub Remove(ByVal Item As Segment)
        MyBase.InnerList.Remove(Item)
    End Sub

    ''' <summary>
    ''' Swaps the segment with the one before it. False, with nothing moved, when it is the first
    ''' or not in this collection.
    ''' </summary>
    Public Function MoveUp(ByVal Item As Segment) As Boolean
        Dim i As Integer = MyBase.InnerList.IndexOf(Item)
        If i < 1 Then Return False
        ' Example: for the item at index 2, the item at 1 moves to 2 and this item takes 1.
        MyBase.InnerList.Item(i) = MyBase.InnerList.Item(i - 1)
        MyBase.InnerList.Item(i - 1) = Item
        Return True
    End Function

    ''' <summary>
    ''' Swaps the segment with the one after it. False, with nothing moved, when it is the last or
    ''' not in this collection.
    ''' </summary>
    Public Function MoveDown(ByVal Item As Segment) As Boolean
        Dim i As Integer = MyBase.InnerList.IndexOf(Item)
        ' Count - 1 is the last index, so the last item and a missing one (-1) both stop here;
        ' with three items, only indexes 0 and 1 can move down.
        If i < 0 OrElse i >= MyBase.InnerList.Count - 1 Then Return False
        MyBase.InnerList.Item(i) = MyBase.InnerList.Item(i + 1)
        MyBase.InnerList.Item(i + 1) = Item
        Return True
    End Function
End Class
