' Searches job XML files and parameter files under the Jobs folder of an application path, line by
' line, for a text, and returns the matching lines as a DataTable. The constructor stores the
' search settings, and Search does all the work. Search lists the files with visFileExplorer and
' works out each file's relative folder and job name. It opens each file for shared reading
' through a retrying helper and builds a Like pattern for every line. For each matching line it
' strips the XML tag to find a property name and keeps a BISSearchInfo record. GetSearchDataTable
' then turns all records into rows.
Namespace AldaZo
Public Class BISSearch
    Private m_AppDomainPath As String
    Private m_SearchText As String
    Private m_CaseSensitive As Boolean
    ''' <summary>
    ''' Only the exact value "PROP" switches Search to property mode; any other value gives a
    ''' full-text search.
    ''' </summary>
    Private m_FullOrPropertyValue As String
    'pass BIS if full text search, PROP if property search
    Public Sub New(ByVal AppDomainPath As String, _
                    ByVal SearchText As String, _
                    ByVal CaseSensitive As Boolean, _
                    ByVal FullOrProp As String)
        m_AppDomainPath = AppDomainPath
        m_SearchText = SearchText
        m_CaseSensitive = CaseSensitive
        m_FullOrPropertyValue = FullOrProp
    End Sub

    ''' <summary>
    ''' Hits are gathered in arSearchInfo and converted to a table only after every file is read, so
    ''' an exception anywhere discards all results and reaches the caller.
    ''' </summary>
    Public Function Search() As DataTable
        Dim arSearchPatterns As ArrayList
        Dim Buf As String
        Dim dt As DataTable
        Dim visFileData As visFileData
        Dim visFileExplorer As visFileExplorer
        Dim sIdentifyWhereFound As String
        Dim fs As System.IO.FileStream = Nothing
        Dim JobName As String
        Dim RelativePath As String
        Dim linebuff As String
        Dim arSearchInfo As ArrayList
        Dim sb As System.Text.StringBuilder
        Dim trailer As String
        Dim SearchMode As String
        Dim pathdelim As String
        ' Only spaces and tabs are trimmed from a matching line, so that CleanXMLString sees "<"
        ' as the first character of indented XML.
        Dim leadwhitespace() As Char
        ' Holds 1 or 0 for the current line only; it is reset on every line rather than counting
        ' hits.
        Dim hitcount As Integer
        Dim bsi As BISSearchInfo
        Dim sr As System.IO.StreamReader = Nothing
        Dim PropertyName As String

        sb = New System.Text.StringBuilder
        trailer = vbCrLf
        arSearchInfo = New ArrayList

        'allocate whitespace constants
        leadwhitespace = New Char() {" ", vbTab}

        'flag whether the current line matches
        hitcount = 0

        'allocate a wildcarded search string
        SearchMode = ""

        Try

            arSearchPatterns = New ArrayList
            'We are now keying off the Param.CRF files
            arSearchPatterns.Add("*.xml")
            ' A file whose name ends in "Param.crf" is later reported as Parameters, every other
            ' file as Job.
            arSearchPatterns.Add("*Param.crf")

            'Properly terminate the AppDomainPath
            pathdelim = m_AppDomainPath
            ' An empty AppDomainPath makes Chars throw here, and the Catch passes the exception
            ' on.
            If pathdelim.Chars(pathdelim.Length - 1) <> "\" Then
                pathdelim = pathdelim & "\"
            End If

            'Get the file List
            visFileExplorer = New visFileExplorer(pathdelim & "Jobs\", arSearchPatterns, True)
            visFileExplorer.GetFileList()

            ' A null list is replaced by an empty one, so the loop is skipped and an empty table
            ' with its five columns is still returned.
            If visFileExplorer.FileList Is Nothing Then
                visFileExplorer.FileList = New ArrayList
            End If

            'Now look through each XML file for the text we are looking for
            For Each visFileData In visFileExplorer.FileList
                RelativePath = BuildRelativePathFromJobPath(visFileData.FullName)
                JobName = ExtractJobName(visFileData.FullName)
                If visFileData.FullName.EndsWith("Param.crf") Then
                    sIdentifyWhereFound = "Parameters"
                    ' ExtractJobName cuts at the last dot, so "C:\App\Jobs\A\OrderParam.crf" gives
                    ' "OrderParam" and dropping five characters leaves "Order".
                    JobName = JobName.Substring(0, JobName.Length - 5)
                Else
                    sIdentifyWhereFound = "Job"
                End If

                ' FileShare.ReadWrite lets other processes keep the file open for writing; when
                ' the helper gives up it returns Nothing and this file produces no results.
                fs = GetLockedFileHandle(visFileData.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)

                If fs Is Nothing = False Then
                    sr = New System.IO.StreamReader(fs)

                    Do While sr.Peek() > -1
                        Buf = sr.ReadLine
                        If Buf Is Nothing = False Then

                            'Adjust to compare if user asks for Property search
                            If m_FullOrPropertyValue = "PROP" Then
                                'Use this to identify this occurrence as a property tag
                                SearchMode = ">" & m_SearchText & "<"
                            Else
                                'Do a full text search; set out initial search argument,
                                'being sure to add a leading and trailing wildcard
                                SearchMode = m_SearchText
                            End If
                            ' "[" is bracketed first, because doing it after the other
                            ' replacements would bracket again the "[" they insert.
                            SearchMode = SearchMode.Replace("[", "[[]").Replace("?", "[?]").Replace("#", "[#]")
                            ' The pattern goes to Like; "?", "#" and "[" in the search text are
                            ' bracketed so they match literally. Text without "*" is wrapped
                            ' on both sides: "abc" becomes "*abc*".
                            If InStr(SearchMode, "*") > 0 Then
                                ' When a "*" is already present only the missing ends are added:
                                ' "a*b" becomes "*a*b*". In PROP mode "Width" becomes "*>Width<*",
                                ' so only lines whose element value is exactly the text match.
                                If SearchMode.Length > 0 Then
                                    If SearchMode.Chars(0) <> "*" Then
                                        SearchMode = "*" & SearchMode
                                    End If
                                End If
                            Else
                                SearchMode = "*" & SearchMode & "*"
                            End If
                            If SearchMode.Chars(SearchMode.Length - 1) <> "*" Then
                                SearchMode = SearchMode & "*"
                            End If

                            'We have our LIKE pattern, check for a match
                            If m_CaseSensitive = False Then
                                'Case-insensitive: convert both sides to upper case
                                If Buf.ToUpper Like SearchMode.ToUpper Then
                                    hitcount = 1
                                Else
                                    hitcount = 0
                                End If
                            Else
                                ' Case-sensitive mode passes both sides to Like unchanged.
                                If Buf Like SearchMode Then
                                    hitcount = 1
                                Else
                                    hitcount = 0
                                End If
                            End If

                                If hitcount > 0 Then
                                    'Extract possible property name
                                    Buf = Buf.TrimStart(leadwhitespace)
                                    ' CleanXMLString takes Buf by reference: besides returning the
                                    ' name it removes the opening and closing tag from Buf, so
                                    ' MatchingText holds only the element value.
                                    PropertyName = CleanXMLString(Buf)

                                    If PropertyName Is Nothing = True Then
                                        PropertyName = ""
                                    End If
                                    bsi = New BISSearchInfo
                                    bsi.JobName = JobName
                                    ' A file directly inside Jobs yields a relative path of "\",
                                    ' which is reported as "Jobs\".
                                    bsi.RelativePath = IIf(RelativePath.Trim = "\", "Jobs\", RelativePath)
                                    If sIdentifyWhereFound = "Parameters" Then
                                        ' Parameter-file hits report "Parameter" as the property,
                                        ' whatever tag the line held.
                                        PropertyName = "Parameter"
                                    End If
                                    bsi.PropertyTag = PropertyName
                                    bsi.FoundIn = sIdentifyWhereFound
                                    bsi.SearchString = Buf

                                    arSearchInfo.Add(bsi)
                                End If
                        End If
                    Loop
                End If

                ' Closing here releases each file before the next is opened; the Finally below
                ' handles a file left open by an exception.
                If sr Is Nothing = False Then sr.Close() : sr = Nothing
                If fs Is Nothing = False Then fs.Close() : fs = Nothing
            Next

            dt = GetSearchDataTable(arSearchInfo)

        Catch ex As Exception
            Throw ex
        Finally
            If sr Is Nothing = False Then sr.Close() : sr = Nothing
            If fs Is Nothing = False Then fs.Close() : fs = Nothing
        End Try

        Return dt
    End Function
    ''' <summary>
    ''' Takes the first tag up to the first "&gt;": "&lt;m_Width&gt;12&lt;/m_Width&gt;" returns
    ''' "Width" and leaves buf as "12". A line not starting with "&lt;", or with no "&gt;", stays
    ''' unchanged and gives "Code".
    ''' </summary>
    Private Function CleanXMLString(ByRef buf As String) As String
        Dim xmlstartend As Integer
        Dim xmlNodeName As String
        Dim PropertyName As String
        Dim OriginalNodeName As String

        OriginalNodeName = ""
        PropertyName = ""

        If buf Is Nothing = False Then
            If buf.Length > 0 Then
                If buf.Chars(0) = "<" Then
                    xmlstartend = InStr(buf, ">")
                    If xmlstartend > 0 Then
                        xmlNodeName = buf.Substring(0, xmlstartend)
                        OriginalNodeName = xmlNodeName
                        If xmlNodeName.Length >= 2 Then
                            xmlNodeName = xmlNodeName.Substring(1, xmlNodeName.Length - 2)
                        End If
                        If xmlNodeName.Length >= 2 Then
                            ' A name of two or more characters without the "m_" prefix leaves
                            ' PropertyName empty, which becomes "Code" below; Replace removes
                            ' every "m_" in the name, not only the prefix.
                            If xmlNodeName.StartsWith("m_") = True Then
                                PropertyName = xmlNodeName.Replace("m_", "")
                            End If
                        Else
                            ' A one-character node name, as in "<a>", is used as the property name
                            ' itself.
                            PropertyName = xmlNodeName
                        End If
                        'Strip out the tag
                        buf = buf.Replace(OriginalNodeName, "")

                        'Strip out the end tag
                        OriginalNodeName = OriginalNodeName.Insert(1, "/")
                        buf = buf.Replace(OriginalNodeName, "")
                    End If
                End If
            End If
        End If
        'Avoid nulls
        If PropertyName Is Nothing = True Then
            PropertyName = ""
        End If
        If PropertyName.Trim = "" Then
            PropertyName = "Code"
        End If

        Return PropertyName
    End Function
    ''' <summary>
    ''' Columns are FoundIn, Path, JobName, Property and MatchingText in that order; a null list
    ''' gives a SearchResults table with no columns.
    ''' </summary>
    Private Function GetSearchDataTable(ByVal al As ArrayList) As DataTable
        Dim dt As DataTable
        Dim dr As DataRow
        Dim bsi As BISSearchInfo

        If al Is Nothing = False Then
            dt = New DataTable("SearchResults")
            dt.Columns.Add(New DataColumn("FoundIn"))
            dt.Columns.Add(New DataColumn("Path"))
            dt.Columns.Add(New DataColumn("JobName"))
            dt.Columns.Add(New DataColumn("Property"))
            dt.Columns.Add(New DataColumn("MatchingText"))

            For Each bsi In al
                dr = dt.NewRow
                dr.Item("FoundIn") = bsi.FoundIn
                dr.Item("Path") = bsi.RelativePath
                dr.Item("JobName") = bsi.JobName
                dr.Item("Property") = bsi.PropertyTag
                dr.Item("MatchingText") = bsi.SearchString
                dt.Rows.Add(dr)
            Next
        Else
            dt = New DataTable("SearchResults")
        End If

        Return dt
    End Function
    ''' <summary>
    ''' Sleeps one second after each failed open and stops after the fourth failure, returning
    ''' Nothing, so callers must check for Nothing.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal m_Filename As String, ByVal fm As IO.FileMode, _
                ByVal fa As IO.FileAccess, ByVal fs As IO.FileShare) As IO.FileStream
        Dim fsx As IO.FileStream = Nothing
        Dim NotLoaded As Boolean
        Dim TryCount As Integer
        Dim CatchError As Boolean

        NotLoaded = True
        CatchError = False
        TryCount = 0
        'Spin until we get it loaded
        'Good chance we will be fighting either CVM or Archive for a file lock
        Do While NotLoaded = True
            Try
                fsx = New IO.FileStream(m_Filename, fm, fa, fs)
                ' CatchError is set only when the constructor succeeds, so the Finally ends the
                ' loop at once on success.
                CatchError = True
                NotLoaded = False
            Catch ex As Exception
                fsx = Nothing
                NotLoaded = True
            Finally
                If CatchError = False Then
                    TryCount = TryCount + 1
                    System.Threading.Thread.Sleep(1000)           'Give competing system time to finish
                    If TryCount > 3 Then NotLoaded = False
                Else
                    NotLoaded = False
                End If
            End Try
        Loop

        Return fsx
    End Function

    ''' <summary>
    ''' Returns the folder part after the first "JOBS" (any case), with backslashes at both ends:
    ''' "C:\App\Jobs\Sub\Foo.xml" gives "\Sub\", a file directly in Jobs gives "\", and a path
    ''' without JOBS gives "".
    ''' </summary>
    Public Function BuildRelativePathFromJobPath(ByVal FullJobPathAndName As String) As String
        Dim i As Integer
        Dim temp, rpath As String
        Dim stopat As Integer
        rpath = ""
        If FullJobPathAndName Is Nothing Then
            Return "\"
        End If
        If FullJobPathAndName Is "" Then
            Return "\"
        End If

        If InStr(FullJobPathAndName.ToUpper, "JOBS") Then
            temp = FullJobPathAndName
            ' InStr is 1-based, so adding 3 to its result gives the 0-based index just past
            ' "JOBS".
            rpath = FullJobPathAndName.Substring(InStr(temp.ToUpper, "JOBS") + 3)
            For i = rpath.Length - 1 To 0 Step -1
                If rpath.Chars(i) = "\" Then
                    stopat = i
                    Exit For
                End If
            Next
            rpath = rpath.Substring(0, stopat + 1)
        End If
        stopat = -1
        stopat = InStr(rpath.ToUpper, "CRJ_")
        ' Everything from a "CRJ_" folder onward is dropped: "\Sub\CRJ_1\" gives "\Sub\".
        If stopat > 0 Then
            rpath = rpath.Substring(0, stopat - 1)
        End If

        Return rpath
    End Function

    ''' <summary>
    ''' Returns the text between the last backslash and the last dot: "C:\Jobs\Foo.xml" gives "Foo".
    ''' Any exception, such as the negative length that results when there is no dot, yields "".
    ''' </summary>
    Public Function ExtractJobName(ByVal FullJobPathAndName As String) As String
        Dim i As Integer
        Dim temp, jobName As String
        Dim stopat As Integer
        jobName = ""
        If FullJobPathAndName Is Nothing Then
            Return ""
        End If
        If FullJobPathAndName Is "" Then
            Return ""
        End If
        Try
            Dim ExtensionLoc As String
            ExtensionLoc = InStrRev(FullJobPathAndName, ".")
            temp = FullJobPathAndName
            For i = temp.Length - 1 To 0 Step -1
                If temp.Chars(i) = "\" Then
                    stopat = i
                    Exit For
                End If
            Next
            temp = FullJobPathAndName.Substring(stopat + 1, (ExtensionLoc - 1 - (stopat + 1)))
            jobName = temp

        Catch ex As Exception
            jobName = ""
        Finally

        End Try
        Return jobName
    End Function
End Class

''' <summary>
''' Holds one hit. The fields start as empty strings, so unset values reach the table as "" rather
''' than null.
''' </summary>
Public Class BISSearchInfo
    Public JobName As String = ""
    Public FoundIn As String = ""
    Public RelativePath As String = ""
    Public PropertyTag As String = ""
    Public SearchString As String = ""
    Public Sub New()

    End Sub
End Class

End Namespace
