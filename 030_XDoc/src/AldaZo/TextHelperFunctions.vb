Imports System.IO

Namespace AldaZo
    ''' <summary>
    ''' Guesses text-file structures and loads text files into DataTables. Most of its errors are
    ''' reported through ErrorString or a message box rather than thrown.
    ''' </summary>
    Public Class TextHelperFunctions
        ' returns a datatable based on the data recieved in the memory stream and
        ' structure passed in
        Public Function GetDataTable(ByVal fs As CRFs.CRStructure.CRFileStructure, _
                                     ByVal en As System.Text.Encoding, _
                                     ByVal Filename As String, _
                                     ByVal Timeout As Long) As DataTable

            ' The short form never unwraps strings.
            Return GetDataTable(fs, en, Filename, Timeout, False)

        End Function

        ' returns a datatable based on the data recieved in the memory stream and
        ' structure passed in
        Public Function GetDataTable(ByVal fs As CRFs.CRStructure.CRFileStructure, _
                                     ByVal en As System.Text.Encoding, _
                                     ByVal Filename As String, _
                                     ByVal Timeout As Long, _
                                     ByVal WrapStrings As Boolean, _
                                     Optional ByVal Source As PelreTo.PririRia.GenericDataObject = Nothing) As DataTable
            Dim tmpTF As CRText.CRTextFiles.CRTextClass = Nothing
            Try
                Dim tfs As CRText.CRTextFiles.TextFileStructure
                Dim ctfs As CRText.CRTextFiles.CRTextFileStructure
                Dim dt As DataTable
                Dim fc As CRFs.CRStructure.FileStructure

                dt = Nothing
                tmpTF = New CRText.CRTextFiles.CRTextClass
                ' The reader is set up for comma-delimited text without headings or wrapped strings,
                ' unless the data source's own reading options are given.
                tmpTF.EOFMarker = CRText.CRTextFiles.CRTextClass.EOFMarkers.None
                tmpTF.FilePath = Filename
                ' Timeout must fit in an Integer, because CInt raises an overflow otherwise.
                tmpTF.FileTimeout = CInt(Timeout)
                tmpTF.FirstRecordIsHeadings = False
                tmpTF.StringsWrappedIn = False
                tmpTF.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Comma
                tmpTF.TextEncoding = en
                tmpTF.TextLayout = CRText.CRTextFiles.CRTextClass.LayoutTypes.Delimited
                If Source IsNot Nothing Then
                    tmpTF.EOFMarker = Source.EOFMarker
                    tmpTF.FirstRecordIsHeadings = Source.FirstRecordIsHeadings
                    tmpTF.StringsWrappedIn = Source.StringsWrappedIn
                    tmpTF.StringsWrappedInChar = Source.StringsWrappedInChar
                    tmpTF.TextDelimiter = Source.TextDelimiter
                    tmpTF.TextDelimiterOther = Source.TextDelimiterOther
                    tmpTF.TextLayout = Source.TextLayout
                End If

                ' we use crtext file structure, so 
                ' convert from crfs file structure
                ' to crtext file structure
                ctfs = New CRText.CRTextFiles.CRTextFileStructure()

                ' Only these six properties are copied to the reader's structure. Comments, for
                ' example, does not carry over.
                For Each fc In fs
                    tfs = New CRText.CRTextFiles.TextFileStructure()

                    tfs.ActualColumnName = fc.ActualColumnName
                    tfs.AliasColumnName = fc.AliasColumnName
                    tfs.ColumnDecs = fc.ColumnDecs
                    tfs.ColumnSize = fc.ColumnSize
                    tfs.Datatype = fc.Datatype
                    tfs.IsKey = fc.IsKey

                    ctfs.Add(tfs)
                Next

                tmpTF.FileStructure = ctfs
                tmpTF.Initialize(CRText.CRTextFiles.CRTextClass.InitTypes.ForRead)


                dt = tmpTF.GetDataTable(WrapStrings)

                Return dt
            Catch ex As Exception
                ' Callers receive a plain Exception with only the message. The original exception
                ' type and stack trace do not reach them.
                Throw New Exception(ex.Message)
            Finally
                ' Cleanup runs whether or not reading succeeded.
                tmpTF.Cleanup()
                tmpTF = Nothing
            End Try

        End Function

        ' writes the memstream (with the data) out to disk
        Public Sub WriteMemStreamToFile(ByVal filename As String, _
                                        ByVal en As System.Text.Encoding, _
                                        ByVal MemStream As MemoryStream)

            Dim BA As Byte()
            Dim c, err As String
            Dim nl As String = Chr(13) + Chr(10)
            Dim fs As FileStream
            Dim ts As StreamWriter

            Try

                If MemStream IsNot Nothing Then
                    If MemStream.Length = 0 Then
                        c = ""
                        c = c + "No data returned." + nl
                        c = c + "Please ensure the property values for this" + nl
                        c = c + "object are correct and that data exists." + nl + nl
                        c = c + "Also, you may click on the Log button above" + nl
                        c = c + "to see any errors that may have occurred."

                        ' Thrown before the FileStream is opened, so an empty stream leaves any
                        ' existing file untouched.
                        Throw New Exception(c)
                    End If
                End If

                ' FileMode.Create replaces an existing file of the same name.
                fs = New FileStream(filename, FileMode.Create)
                ts = New StreamWriter(fs, en)

                ReDim BA(CInt(MemStream.Length))
                BA = MemStream.ToArray

                err = en.GetString(BA, 0, BA.Length)

                ' The bytes are decoded with en and encoded again by the writer with the same
                ' encoding. For an encoding with a preamble, such as Encoding.UTF8, the writer
                ' adds a byte-order mark at the start of the file.
                ts.Write(err)

                If ts IsNot Nothing Then
                    ts.Flush()
                End If

                If fs IsNot Nothing Then
                    fs.Flush()
                End If

            Catch ex As Exception
                ' Throw ex restarts the stack trace at this line.
                Throw ex
            Finally
                ' Closing the writer also closes fs, and closing a FileStream again has no effect.
                If ts IsNot Nothing Then
                    ts.Close()
                    ts = Nothing
                End If

                If fs IsNot Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try

        End Sub

        ' Determine whether or not the file exists.
        Public Function DoesFileExist(ByVal sFilename As String) As Boolean
            Return IO.File.Exists(sFilename)
        End Function

        ' retrieve sample data
        Public Function GetSampleData(ByVal sFile As String, ByVal en As System.Text.Encoding, ByVal nl As Long) As String()
            Dim lineCount As Long
            Dim recBuffer As String
            Dim lines() As String

            If DoesFileExist(sFile) = False Then
                ' The array has two slots, and the second stays Nothing.
                ReDim lines(1)
                lines(0) = "ERROR: File does not exist..."
                Return lines
            End If

            Dim ts As New StreamReader(sFile, en)

            ' display data for first nl lines
            lineCount = 0
            ' The loop reads up to nl+1 lines; nl = 5 gives six. The array is always one slot
            ' longer than the lines read, and its last slot is Nothing. An empty file returns
            ' Nothing.
            While ts.Peek > -1 And lineCount <= nl
                lineCount = lineCount + 1
                ReDim Preserve lines(CInt(lineCount))
                recBuffer = ts.ReadLine()
                lines(CInt(lineCount - 1)) = recBuffer
            End While

            ts.Close()

            Return lines
        End Function

        Public Function BuildBestGuessStructure(ByRef Ts As TextCRObjectIcon, ByVal useFilename As String) As CRFs.CRStructure.CRFileStructure
            Dim buff As System.IO.StreamReader = _
                New System.IO.StreamReader(useFilename, Ts.Encoding)
            Dim colCount, avgColCounte, beginColCount, i As Integer
            Dim delimiter As Char
            Dim Fs As CRFs.CRStructure.FileStructure
            Dim lineCount As Long
            Dim recBuffer As String

            ' Cleared first, so an empty value after the call means every line checked had the
            ' first line's column count.
            ErrorString = ""

            ' Any other delimiter type leaves delimiter at Chr(0). The Other case takes a
            ' character code, which Chr must accept.
            Select Case Ts.DelimiterType
                Case TextCRObjectIcon.DelimiterTypes.Comma
                    delimiter = ","
                Case TextCRObjectIcon.DelimiterTypes.Space
                    delimiter = " "
                Case TextCRObjectIcon.DelimiterTypes.Tab
                    delimiter = Chr(9)
                Case TextCRObjectIcon.DelimiterTypes.Other
                    delimiter = Chr(Ts.DelimiterTypeOther)
            End Select

            Dim columnNamesInfo() As String
            Dim columnName, aryAllDataBuff() As String
            Dim tmpBuffer As String

            ' skip as many lines as user specified
            colCount = 0
            ' Stops reading early if the file has fewer lines than SkipHeaderRows.
            For i = 1 To Ts.SkipHeaderRows
                If buff.Peek > -1 Then
                    tmpBuffer = buff.ReadLine()
                End If
            Next

            ' build best guess structure based on file contents
            colCount = 0
            recBuffer = ""

            If Ts.LayoutType = TextCRObjectIcon.LayoutTypes.Delimited Then
                lineCount = 0
                ' Reads at most 11001 lines after the skipped header rows. lineCount also counts
                ' blank lines.
                While buff.Peek > -1 And lineCount <= 11000
                    ' Skip the blank rows for fixed width layout 
                    Dim blnSkipLine As Boolean = False
                    recBuffer = buff.ReadLine
                    If Ts.SkipBlankRows Then
                        If recBuffer Is Nothing Then recBuffer = ""
                        If recBuffer.Trim = "" Then blnSkipLine = True
                    End If

                    ' does the file contain a "text delimiter" (ie: strings that
                    ' are enclosed in "
                    If Ts.StringsWrappedIn And blnSkipLine = False Then
                        ' yes, need to handle the column headings for text fields
                        recBuffer = SetDelimiterPlaceholders(delimiter, Chr(Ts.StringsWrappedInChar), recBuffer)
                        aryAllDataBuff = recBuffer.Split(delimiter)

                        ' replace all of our delimiter placeholders
                        For colCount = 0 To aryAllDataBuff.GetUpperBound(0)
                            aryAllDataBuff(colCount) = GetDelimiterPlaceHolders(delimiter, aryAllDataBuff(colCount))
                            If aryAllDataBuff(colCount) <> "" Then
                                If aryAllDataBuff(colCount).Chars(0) = Chr(Ts.StringsWrappedInChar) Then
                                    ' A field of exactly two quote characters is an empty string.
                                    If aryAllDataBuff(colCount) = Chr(34) & Chr(34) Then
                                        aryAllDataBuff(colCount) = ""
                                    Else
                                        Try
                                            ' Drops the first and last character, on the
                                            ' assumption that the closing wrap character ends the
                                            ' field. For example, "abc" with its quotes gives abc.
                                            ' A field that is only one wrap character makes
                                            ' Substring throw, and the field is kept as it is.
                                            aryAllDataBuff(colCount) = aryAllDataBuff(colCount).Substring(1, Len(aryAllDataBuff(colCount)) - 2)
                                        Catch
                                            ' do nothing
                                        End Try
                                    End If
                                End If
                            End If
                        Next colCount
                    Else
                        ' no, just split the fields
                        aryAllDataBuff = recBuffer.Split(delimiter)
                    End If
                    lineCount = lineCount + 1

                    ' get the first line and create the structure
                    If BuildBestGuessStructure Is Nothing And blnSkipLine = False Then
                        ' record column count
                        beginColCount = aryAllDataBuff.GetUpperBound(0) + 1
                        If Ts.FirstRowColumnHeaders = True Then
                            ' get column names, we use a flag to note that the
                            ' first row contains column headers
                            columnNamesInfo = aryAllDataBuff
                        Else
                            columnNamesInfo = Nothing
                        End If


                        ' create structure
                        BuildBestGuessStructure = New CRFs.CRStructure.CRFileStructure()
                        colCount = 0
                        For Each columnName In aryAllDataBuff
                            Fs = New CRFs.CRStructure.FileStructure()
                            ' Without headings the names become Column0, Column1 and so on. Str(3)
                            ' returns " 3", and Trim removes the leading space.
                            Fs.ActualColumnName = IIf(columnNamesInfo Is Nothing, _
                                                      "Column" & Trim(Str(colCount)), _
                                                      columnName)
                            Fs.AliasColumnName = IIf(columnNamesInfo Is Nothing, _
                                                      "Column" & Trim(Str(colCount)), _
                                                      columnName)
                            Fs.Datatype = "Unknown"
                            BuildBestGuessStructure.Add(Fs)
                            colCount = colCount + 1
                        Next


                        ' The first line only sets names and the column count. Its values never feed
                        ' the type and size guess, even when it is data.
                    ElseIf blnSkipLine = False Then
                        ' each row should have same number of columns as first, this
                        ' just gives the user a clue as to what is expected
                        avgColCounte = aryAllDataBuff.GetUpperBound(0) + 1
                        ' The scan stops at the first line whose field count differs from the
                        ' first line's count. The structure built so far is returned, and
                        ' ErrorString explains the mismatch. The count reported as the average is
                        ' the first line's count.
                        If avgColCounte <> beginColCount Then
                            ErrorString = "Inconsistent column count at line " & lineCount & vbCrLf
                            ErrorString += "Average column count = " & beginColCount & vbCrLf
                            ErrorString = ErrorString & "Line " & lineCount & " has " & avgColCounte & " columns"
                            Exit While
                        End If
                        colCount = 0

                        ' we don't have any info about the column data type, so 
                        ' let's have a look at the current row and loop while
                        ' we satisfy our condition
                        For Each columnName In aryAllDataBuff
                            If IsNumeric(columnName) Then
                                ' if the column returns as a number, we remember it as a 
                                ' number but set the flag to number in case it's actually
                                ' a text field with number(s) in it, which we know isn't
                                If BuildBestGuessStructure.Item(colCount).Datatype <> "String" Then
                                    If InStr(columnName, ".") <> 0 Then
                                        ' doesn't account for zip +4 xxxxx-xxxx, though, even though it's a string field....
                                        BuildBestGuessStructure.Item(colCount).Datatype = "Number"
                                        BuildBestGuessStructure.Item(colCount).ColumnDecs = 4
                                    Else
                                        ' A whole number outside the Long range still passes
                                        ' IsNumeric, but CLng then throws. That exception leaves
                                        ' this function without being caught.
                                        If CLng(columnName) < 32768 Then
                                            ' an integer will hold the value with no loss of precision
                                            ' but also doesn't account for zip +4 xxxxx-xxxx, though, even though it's a string field....
                                            BuildBestGuessStructure.Item(colCount).Datatype = "Integer"
                                        Else
                                            ' need 4-byte integer to handle the value with no loss of precision
                                            ' but also doesn't account for zip +4 xxxxx-xxxx, though, even though it's a string field....
                                            BuildBestGuessStructure.Item(colCount).Datatype = "Integer"
                                        End If
                                    End If
                                    ' texting if field 10+ in length since we know that is a string along with zip+4 with the -
                                    If columnName.Length >= 10 Then
                                        ' Ten or more characters, such as 1234567890, forces
                                        ' String even when the value is numeric.
                                        BuildBestGuessStructure.Item(colCount).Datatype = "String"
                                    End If
                                End If
                                ' make sure we're thinking big enough
                                If columnName.Length + 1 > BuildBestGuessStructure.Item(colCount).ColumnSize Then
                                    BuildBestGuessStructure.Item(colCount).ColumnSize = columnName.Length + 1
                                End If
                            Else
                                ' if it's a string our test string assumptions probably aren't correct
                                BuildBestGuessStructure.Item(colCount).Datatype = "String"

                                ' make sure we're thinking big enough
                                If columnName.Length > BuildBestGuessStructure.Item(colCount).ColumnSize Then
                                    BuildBestGuessStructure.Item(colCount).ColumnSize = columnName.Length
                                End If
                            End If

                            colCount = colCount + 1
                        Next
                    End If
                End While

                ' reset back to beginning
                buff.Close()
            End If


            ' A fixed-width layout is never measured. It gets a single Column0 that holds the
            ' whole line and falls to the 100 default below.
            If Ts.LayoutType = TextCRObjectIcon.LayoutTypes.FixedWidth Then
                BuildBestGuessStructure = Nothing
                BuildBestGuessStructure = New CRFs.CRStructure.CRFileStructure

                Fs = New CRFs.CRStructure.FileStructure()
                Fs.ActualColumnName = "Column0"
                Fs.AliasColumnName = "Column0"
                Fs.Datatype = "Unknown"
                BuildBestGuessStructure.Add(Fs)
                buff.Close()
            End If

            ' datatype size
            If BuildBestGuessStructure IsNot Nothing Then
                For Each Fs In BuildBestGuessStructure
                    If Fs.ColumnSize = 0 Then
                        Fs.ColumnSize = 100
                        Fs.Comments = "Defaulted to 100, no data found to measure"
                    End If
                Next
            End If
        End Function

        Public Function BuildBestGuessStructure(ByVal DelimiterTypeChar As String, ByVal FirstRowColumnHeaders As Boolean, ByVal useFilename As String) As CRFs.CRStructure.CRFileStructure
            Dim delim() As Char
            Dim buff As System.IO.StreamReader = _
                New System.IO.StreamReader(useFilename, System.Text.Encoding.UTF8)
            Dim colCount, avgColCounte, beginColCount As Integer
            Dim Fs As CRFs.CRStructure.FileStructure
            Dim lineCount As Long
            Dim recBuffer As String = ""

            ErrorString = ""

            If DelimiterTypeChar.ToUpper = "TAB" Then
                ReDim delim(0)
                delim(0) = Chr(9)
            Else
                ReDim delim(0)
                ' Only the first character of a longer string is used as the delimiter.
                delim(0) = DelimiterTypeChar
            End If

            Dim columnNamesInfo() As String
            Dim columnName, aryAllDataBuff() As String

            ' build best guess structure based on file contents
            colCount = 0
            ' Reads at most 11001 lines. Unlike the other overload, there is no header skipping,
            ' no blank-row skipping and no wrapped-string handling, and the encoding is always
            ' UTF8.
            While buff.Peek > -1 And lineCount <= 11000
                ' Skip the blank rows for fixed width layout 
                Dim blnSkipLine As Boolean = False
                recBuffer = buff.ReadLine
                aryAllDataBuff = recBuffer.Split(delim)
                lineCount = lineCount + 1

                ' get the first line and create the structure
                If lineCount = 1 And blnSkipLine = False Then
                    ' record column count
                    beginColCount = aryAllDataBuff.GetUpperBound(0) + 1
                    If FirstRowColumnHeaders = True Then
                        ' get column names, we use a flag to note that the
                        ' first row contains column headers
                        columnNamesInfo = aryAllDataBuff
                    Else
                        columnNamesInfo = Nothing
                    End If


                    ' create structure
                    BuildBestGuessStructure = New CRFs.CRStructure.CRFileStructure()
                    colCount = 0
                    For Each columnName In aryAllDataBuff
                        Fs = New CRFs.CRStructure.FileStructure()
                        Fs.ActualColumnName = IIf(columnNamesInfo Is Nothing, _
                                                  "Column" & Trim(Str(colCount)), _
                                                  columnName)
                        Fs.AliasColumnName = IIf(columnNamesInfo Is Nothing, _
                                                  "Column" & Trim(Str(colCount)), _
                                                  columnName)
                        Fs.Datatype = "Unknown"
                        BuildBestGuessStructure.Add(Fs)
                        colCount = colCount + 1
                    Next
                End If


                If lineCount > 1 And blnSkipLine = False Then
                    ' each row should have same number of columns as first, this
                    ' just gives the user a clue as to what is expected
                    avgColCounte = aryAllDataBuff.GetUpperBound(0) + 1
                    ' The scan stops at the first line whose field count differs from the first
                    ' line's count. The structure built so far is returned, and ErrorString
                    ' explains the mismatch.
                    If avgColCounte <> beginColCount Then
                        ErrorString = "Inconsistent column count at line " & lineCount & vbCrLf
                        ErrorString += "Average column count = " & beginColCount & vbCrLf
                        ErrorString = ErrorString & "Line " & lineCount & " has " & avgColCounte & " columns"
                        Exit While
                    End If
                    colCount = 0

                    ' we don't have any info about the column data type, so 
                    ' let's have a look at the current row and loop while
                    ' we satisfy our condition
                    For Each columnName In aryAllDataBuff
                        If IsNumeric(columnName) Then
                            ' if the column returns as a number, we remember it as a 
                            ' number but set the flag to number in case it's actually
                            ' a text field with number(s) in it, which we know isn't
                            If BuildBestGuessStructure.Item(colCount).Datatype <> "String" Then
                                If InStr(columnName, ".") <> 0 Then
                                    ' doesn't account for zip +4 xxxxx-xxxx, though, even though it's a string field....
                                    BuildBestGuessStructure.Item(colCount).Datatype = "Number"
                                    BuildBestGuessStructure.Item(colCount).ColumnDecs = 4
                                Else
                                    ' A whole number outside the Long range still passes
                                    ' IsNumeric, but CLng then throws. That exception leaves this
                                    ' function without being caught.
                                    If CLng(columnName) < 32768 Then
                                        ' an integer will hold the value with no loss of precision
                                        ' but also doesn't account for zip +4 xxxxx-xxxx, though, even though it's a string field....
                                        BuildBestGuessStructure.Item(colCount).Datatype = "Integer"
                                    Else
                                        ' need 4-byte integer to handle the value with no loss of precision
                                        ' but also doesn't account for zip +4 xxxxx-xxxx, though, even though it's a string field....
                                        BuildBestGuessStructure.Item(colCount).Datatype = "Integer"
                                    End If
                                End If
                                ' text if field 10+ in length since we know that is a string along with zip+4 with the -
                                If columnName.Length >= 10 Then
                                    BuildBestGuessStructure.Item(colCount).Datatype = "String"
                                End If
                            End If
                            ' make sure we're thinking big enough
                            If columnName.Length + 1 > BuildBestGuessStructure.Item(colCount).ColumnSize Then
                                BuildBestGuessStructure.Item(colCount).ColumnSize = columnName.Length + 1
                            End If
                        Else
                            ' if it's a string our test string assumptions probably aren't correct
                            BuildBestGuessStructure.Item(colCount).Datatype = "String"

                            ' make sure we're thinking big enough
                            If columnName.Length > BuildBestGuessStructure.Item(colCount).ColumnSize Then
                                BuildBestGuessStructure.Item(colCount).ColumnSize = columnName.Length
                            End If
                        End If

                        colCount = colCount + 1
                    Next
                End If
            End While

            ' reset back to beginning
            buff.Close()

            ' datatype size
            If BuildBestGuessStructure IsNot Nothing Then
                For Each Fs In BuildBestGuessStructure
                    If Fs.ColumnSize = 0 Then
                        Fs.ColumnSize = 100
                        Fs.Comments = "Defaulted to 100, no data found to measure"
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Each BuildBestGuessStructure call resets this field. It is non-empty only after a
        ''' column-count mismatch.
        ''' </summary>
        Public ErrorString As String

        ''' <summary>
        ''' Marks each delimiter that falls inside a wrapped string so the following Split leaves it
        ''' alone. An odd count of wrap characters so far means the scan is inside a string. A
        ''' doubled wrap character inside a field adds two and keeps the parity. For example, "Last,
        ''' First",21 becomes "Last{&lt;xVISEnclChar&gt;} First",21 and splits into two fields.
        ''' </summary>
        Private Function SetDelimiterPlaceholders(ByVal Del As Char, _
                                          ByVal EnclosedByChar As Char, _
                                          ByVal TheRecord As String) As String
            Dim i, j As Long

            Try
                ' no record,. get outta here!
                SetDelimiterPlaceholders = TheRecord
                If TheRecord Is Nothing OrElse TheRecord.Length <= 0 Then
                    Exit Function
                End If

                j = 0
                SetDelimiterPlaceholders = ""
                For i = 0 To TheRecord.Length - 1
                    ' identify if we are INSIDE or OUTSIDE a text field (ie: does it start
                    ' and stop with a " (quote)
                    If TheRecord(i) = EnclosedByChar Then j = j + 1
                    If TheRecord(i) = Del Then
                        ' if the delimiter is inside a string field 
                        ' (ie: "Name, John", we need to make sure
                        ' we don't treat it as something else)
                        If j Mod 2 Then
                            ' The token must never occur in real data, because
                            ' GetDelimiterPlaceHolders turns every copy of it back into the
                            ' delimiter.
                            SetDelimiterPlaceholders += "{<xVISEnclChar>}"
                        Else
                            ' outside a ascii pair
                            SetDelimiterPlaceholders += TheRecord(i)
                        End If
                    Else
                        ' not a delimiter, so just add
                        SetDelimiterPlaceholders += TheRecord(i)
                    End If
                Next i
            Catch
                ' On any failure the record is returned unchanged, so its quoted delimiters will
                ' split like ordinary ones.
                SetDelimiterPlaceholders = TheRecord
            End Try
        End Function


        Private Function GetDelimiterPlaceHolders(ByVal Del As String, _
                                        ByVal TheField As String) As String
            Try
                ' no record,. get outta here!
                GetDelimiterPlaceHolders = TheField
                If TheField Is Nothing OrElse TheField.Length <= 0 Then
                    Exit Function
                End If

                ' Undoes SetDelimiterPlaceholders for a single field after the split. It must use
                ' the same delimiter that was used there.
                GetDelimiterPlaceHolders = TheField.Replace("{<xVISEnclChar>}", Del)
            Catch
                GetDelimiterPlaceHolders = TheField
            End Try
        End Function

        Public Function BuildDataTable(ByRef Ts As TextCRObjectIcon, _
                                       ByVal useFilename As String, _
                                       ByVal tmpFS As CRFs.CRStructure.CRFileStructure, _
                                       ByVal UseTmp As Boolean) As DataTable
            Dim dt As DataTable
            Dim line As Long = 0
            Dim buff As StreamReader
            Dim ColumnData As String
            Dim aryColumnData() As String
            Dim intCol As Integer
            Dim skipHeader, j As Integer
            Dim drw As DataRow
            Dim Fs As CRFs.CRStructure.CRFileStructure
            Dim Err As Exception
            Dim blnSkipLine As Boolean

            Try
                ' we may have already read this stuff and cached it's structure
                ' in temp, which is fine, as long as we use the variable as passed in. 
                ' otherwise, get what's in the source location (ie: our xml document)
                If UseTmp = True Then
                    dt = InitializeDataTable(tmpFS)
                    Fs = tmpFS
                Else
                    dt = InitializeDataTable(Ts.ColumnLayout)
                    Fs = Ts.ColumnLayout
                End If

                buff = New StreamReader(useFilename, Ts.Encoding)

                line = 0
                ' skip as many lines as user specified
                skipHeader = Ts.SkipHeaderRows
                For j = 1 To skipHeader
                    If buff.Peek > -1 Then
                        ColumnData = buff.ReadLine()
                    End If
                Next

                ColumnData = ""
                While buff.Peek > -1
                    ColumnData = buff.ReadLine()

                    ' Skip the blank rows for fixed width layout 
                    blnSkipLine = False
                    If Ts.SkipBlankRows Then
                        If ColumnData Is Nothing Then ColumnData = ""
                        If ColumnData.Trim = "" Then blnSkipLine = True
                    End If

                    line = line + 1
                    If blnSkipLine = False Then
                        aryColumnData = ParseLine(Ts, Fs, ColumnData)
                        drw = dt.NewRow

                        If Ts.LayoutType = TextCRObjectIcon.LayoutTypes.Delimited Then
                            If aryColumnData.GetUpperBound(0) <> drw.ItemArray.GetUpperBound(0) Then
                                MsgBox("Number of columns defined in structure does not match number of columns in data file. Line: " & line, MsgBoxStyle.Exclamation)
                                ' Setting buff to Nothing stops the Finally block from closing it
                                ' a second time. Rows added before the mismatched line stay in the
                                ' returned table.
                                buff.Close()
                                buff = Nothing
                                Return dt
                            End If
                        End If

                        intCol = 0
                        For Each ColumnData In aryColumnData
                            drw.Item(intCol) = ColumnData
                            intCol = intCol + 1
                        Next

                        ' we don't add the column names to the XML datagrid
                        ' schema, so just make sure we skip it....
                        If line = 1 And Ts.FirstRowColumnHeaders = True Then
                            ' skip first line, it's column names
                        Else
                            dt.Rows.Add(drw)
                        End If
                    End If
                End While
            Catch Err
                ' Errors are reported to the user here and not thrown. The partly filled table is
                ' returned, or Nothing if the failure came before the table existed.
                MsgBox("Unable to parse file [Line: " & line & "] [" & Err.Message & "]", MsgBoxStyle.Exclamation, "Error")
            Finally
                If buff IsNot Nothing Then
                    buff.Close()
                End If
            End Try

            Return dt
        End Function

        Public Function BuildDataTable(ByVal DelimiterChar As String, _
                                       ByVal FirstRowColumnHeaders As Boolean, _
                                       ByVal useFilename As String, _
                                       ByVal tmpFS As CRFs.CRStructure.CRFileStructure) As DataTable
            Dim dt As DataTable, line As Long = 0, buff As StreamReader
            Dim buffY2k As String, aryBuffY2k() As String, i As Integer
            Dim colData As String
            Dim col As Integer, drw As DataRow
            Dim Fs As CRFs.CRStructure.CRFileStructure
            Dim Err As Exception
            Dim blnSkipLine As Boolean

            Try
                dt = InitializeDataTable(tmpFS)
                Fs = tmpFS

                buff = New StreamReader(useFilename, System.Text.Encoding.UTF8)

                line = 0
                i = 0
                buffY2k = ""
                While buff.Peek > -1
                    buffY2k = buff.ReadLine()

                    blnSkipLine = False
                    line = line + 1
                    If blnSkipLine = False Then
                        aryBuffY2k = ParseLine(DelimiterChar, Fs, buffY2k)
                        drw = dt.NewRow

                        If aryBuffY2k.GetUpperBound(0) <> drw.ItemArray.GetUpperBound(0) Then
                            MsgBox("Number of columns defined in structure does not match number of columns in data file. Line: " & line, MsgBoxStyle.Exclamation)
                            ' Setting buff to Nothing stops the Finally block from closing it a
                            ' second time. Rows added before the mismatched line stay in the
                            ' returned table.
                            buff.Close()
                            buff = Nothing
                            Return dt
                        End If

                        col = 0
                        For Each colData In aryBuffY2k
                            drw.Item(col) = colData
                            col = col + 1
                        Next

                        ' we don't add the column names to the XML datagrid
                        ' schema, so just make sure we skip it....
                        If line = 1 And FirstRowColumnHeaders = True Then
                            ' skip first line, it's column names
                        Else
                            dt.Rows.Add(drw)
                        End If
                    End If
                End While
            Catch Err
                MsgBox("Unable to parse file [Line: " & line & "] [" & Err.Message & "]", MsgBoxStyle.Exclamation, "Error")
            Finally
                If buff IsNot Nothing Then
                    buff.Close()
                End If
            End Try

            Return dt
        End Function

        Private Function InitializeDataTable(ByRef pFs As CRFs.CRStructure.CRFileStructure) As DataTable
            Dim Fs As CRFs.CRStructure.FileStructure
            Dim dt As DataTable

            ' initialize the data table, it's blank but will
            ' have all of our column names appropriately noted....
            dt = New DataTable("SAMPLE")
            For Each Fs In pFs
                ' A DataColumn created with only a name is typed String, so every cell holds text
                ' whatever Datatype the structure records. Duplicate alias names make Columns.Add
                ' throw.
                dt.Columns.Add(New DataColumn(Fs.AliasColumnName))
            Next

            Return dt
        End Function

        ' Parse each line and determine if it is delimited, fixed width
        ' or some other thing. We then target for that
        Private Function ParseLine(ByVal DelimiterChar As String, _
                                      ByVal Fs As CRFs.CRStructure.CRFileStructure, _
                                      ByVal recBuffer As String) As String()
            Dim delChar As Char

            If DelimiterChar.ToUpper.Trim = "TAB" Then
                delChar = Chr(9)
            Else
                ' Only the first character of a longer string is used. TAB is matched after
                ' trimming and regardless of case.
                delChar = DelimiterChar
            End If

            Return recBuffer.Split(New Char() {delChar})
        End Function

        ' Parse each line and determine if it is delimited, fixed width
        ' or some other thing. We then target for that
        Private Function ParseLine(ByRef Ts As TextCRObjectIcon, _
                                      ByVal Fs As CRFs.CRStructure.CRFileStructure, _
                                      ByVal recBuffer As String) As String()

            Dim start As Integer = 0, i As Integer, ar() As String, useBuffer As String
            Dim Del As Char

            Select Case Ts.DelimiterType
                Case TextCRObjectIcon.DelimiterTypes.Comma
                    Del = ","
                Case TextCRObjectIcon.DelimiterTypes.Space
                    Del = " "
                Case TextCRObjectIcon.DelimiterTypes.Tab
                    Del = Chr(9)
                Case TextCRObjectIcon.DelimiterTypes.Other
                    Del = Chr(Ts.DelimiterTypeOther)
            End Select

            If Ts.LayoutType = TextCRObjectIcon.LayoutTypes.Delimited Then
                ' if the field is delimited, we need 
                ' to parse out the substrings
                useBuffer = recBuffer

                ' are we comma delimited with text delimiter? ie: "String, John",6
                If Ts.StringsWrappedIn Then
                    ' need to used this for our text fields that contain the delimiter in the field
                    ' (ie: "Last, First", Age, "Another Name, whatever", 21
                    useBuffer = SetDelimiterPlaceholders(Del, Chr(Ts.StringsWrappedInChar), useBuffer)
                    ar = useBuffer.Split(New Char() {Del})

                    ' need to restore our placeholders to text
                    For i = 0 To ar.GetUpperBound(0)
                        ar(i) = GetDelimiterPlaceHolders(Del, ar(i))
                        If ar(i) <> "" Then
                            If ar(i).Chars(0) = Chr(Ts.StringsWrappedInChar) Then
                                If ar(i) = Chr(34) & Chr(34) Then
                                    ar(i) = ""
                                Else
                                    Try
                                        ' Drops the first and last character, on the assumption
                                        ' that the closing wrap character ends the field. A field
                                        ' that is only one wrap character makes Substring throw,
                                        ' and the field is kept as it is.
                                        ar(i) = ar(i).Substring(1, Len(ar(i)) - 2)
                                    Catch e As Exception
                                        ' do nothing
                                    End Try
                                End If
                            End If
                        End If
                    Next
                Else
                    ar = useBuffer.Split(New Char() {Del})
                End If
            End If

            If Ts.LayoutType = TextCRObjectIcon.LayoutTypes.FixedWidth Then
                ' if fixed width, then we just need
                ' to grap the next N number of chars
                ' (based on the collength of the column)
                Try
                    ReDim ar(Fs.StructureItemCount - 1)
                Catch ex As Exception
                    ReDim ar(1)
                End Try

                ' With one column defined, the whole line becomes that column. This matches the
                ' single Column0 structure that the best-guess routine builds for a fixed-width
                ' layout.
                If Fs.StructureItemCount <= 1 Then
                    ar(0) = recBuffer
                Else
                    Dim Fld As CRFs.CRStructure.FileStructure
                    i = 0
                    start = 0

                    ' for each column, grab the data from
                    ' the original line buffer. 
                    For Each Fld In Fs
                        ' Columns are cut in structure order, from consecutive ColumnSize widths.
                        ' For example, sizes 5 and 3 on ABCDE123 give ABCDE and 123. Characters
                        ' past the last column are ignored. A line shorter than the widths makes
                        ' Substring throw, and that error reaches the caller's Catch.
                        ar(i) = recBuffer.Substring(start, Fld.ColumnSize)
                        start = start + Fld.ColumnSize
                        i = i + 1
                    Next
                End If
            End If

            Return ar
        End Function

    End Class
End Namespace
