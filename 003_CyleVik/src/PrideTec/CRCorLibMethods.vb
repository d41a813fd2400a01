' Builds and serves an in-memory catalogue of .NET types and members for code completion, filled
' either by reflecting over assemblies or by reading XML files serialized from the Methods list.
' There are two load paths. The Boolean constructor reflects a fixed set of assemblies at once.
' The path constructor followed by InitControl first writes a missing XML file for each standard
' assembly, then loads the assemblies named in DefaultLibs.txt from those files, reflecting any
' that have none. Both paths then add VB type aliases, fill the Preloads and Namespaces tables and
' set DoneLoading, possibly on a worker thread while raising LoadMessage. At run time the Get
' lookup functions query MethodList through chains of fallbacks, parsed user declarations become
' extra entries that copy the members of their declared type, and those lookups and parses share
' m_ParseLock.
Imports System.Threading
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace PrideTec

    Public Class CRCorLibMethods
        ''' <summary>
        ''' Raised with a short progress text during loading and metadata generation. It fires on
        ''' whichever thread runs the load, so a handler that touches UI must marshal to its own
        ''' thread. Under the Boolean constructor it can fire before New returns, which is before a
        ''' WithEvents handler can be attached.
        ''' </summary>
        Public Event LoadMessage(ByVal sender As Object, ByVal msg As String)

#Region " Variables and Enumerations "
        ''' <summary>
        ''' Chooses syntax-specific behaviour: only VisualBasic adds the Short/Integer/Long/Date
        ''' aliases, the CType entry and the Microsoft.VisualBasic fallback lookup. As the first
        ''' member it is also the value m_language holds until InitControl sets it, so the Boolean
        ''' constructor's load always takes the VisualBasic branch.
        ''' </summary>
        Enum SyntaxLanguages
            VisualBasic
            CSharp
        End Enum

        ''' <summary>
        ''' The single catalogue that every load adds to and every lookup reads. It can be Nothing:
        ''' the path constructor never creates it, and CreateStandardAssemblyFiles and
        ''' ReflectAndCreateFile set it to Nothing after writing. Initialize, ReadFile and
        ''' CreateProperty re-create it on demand, while lookups on a Nothing list fail into their
        ''' Catch and return an empty list.
        ''' </summary>
        Private MethodList As Methods
        ''' <summary>
        ''' Polled by callers to learn that loading has finished; it is a plain field written by the
        ''' loading thread without a lock.
        ''' </summary>
        Private m_DoneLoading As Boolean
        ''' <summary>
        ''' True only while LoadStandardAssemblyFiles walks its list, so the ReadFile calls made
        ''' there leave m_DoneLoading for it to set at the end.
        ''' </summary>
        Private m_LoadingFiles As Boolean
        ''' <summary>
        ''' Folder holding DefaultLibs.txt and the per-assembly XML files; a trailing backslash is
        ''' added where it is used. Nothing or empty concatenates as an empty string, so the file
        ''' names resolve against the current directory.
        ''' </summary>
        Private m_Path As String
        Private m_LoadOnNewThread As Boolean
        Private m_language As SyntaxLanguages

        ''' <summary>
        ''' Caches the trigger lists for System, System.IO and System.Data, keyed by that exact
        ''' text. GetTriggerList checks it before querying MethodList, and a missing key reads back
        ''' as Nothing.
        ''' </summary>
        Private Preloads As Hashtable = New Hashtable()
        ''' <summary>
        ''' Public table whose keys are the namespace names from MethodList.GetNamespaces, each with
        ''' an empty string as its value; LoadPreloads fills it.
        ''' </summary>
        Public Namespaces As Hashtable = New Hashtable()
#End Region

#Region " Initialization Code "
        ''' <summary>
        ''' Reflects the built-in assembly set directly, without XML files, either on a new thread
        ''' or before returning. MethodList exists before the thread starts, so lookups made
        ''' meanwhile see a partly filled list.
        ''' </summary>
        Public Sub New(ByVal LoadOnNewThread As Boolean)
            MethodList = New Methods()
            If LoadOnNewThread Then
                ' The thread is left as a foreground thread, so the process does not exit until
                ' loading ends.
                Dim MyThread As New System.Threading.Thread(AddressOf LoadStandardAssemblies)
                MyThread.Start()
            Else
                LoadStandardAssemblies()
            End If
        End Sub

        ''' <summary>
        ''' Only stores settings. Nothing loads until InitControl is called, and MethodList stays
        ''' Nothing until a load creates it.
        ''' </summary>
        Sub New(ByVal p As String, ByVal LoadOnNewThread As Boolean)
            m_Path = p
            m_LoadOnNewThread = LoadOnNewThread
        End Sub

        ''' <summary>
        ''' Hands out the live list itself, which a background load or parse may still be changing.
        ''' </summary>
        Public ReadOnly Property TheMethods() As Methods
            Get
                Return MethodList
            End Get
        End Property

        ReadOnly Property DoneLoading() As Boolean
            Get
                Return m_DoneLoading
            End Get
        End Property

        ''' <summary>
        ''' Meant to follow the path constructor. Missing standard XML files are generated
        ''' synchronously on the calling thread, which can be slow the first time, and only then
        ''' does loading start. The order matters because the load reads those files and because
        ''' generation clears MethodList after each file.
        ''' </summary>
        Public Sub InitControl(ByVal language As SyntaxLanguages)
            m_language = language
            CreateStandardAssemblyFiles()
            ' Reset here because CreateStandardAssemblyFiles sets it True before anything has been
            ' loaded.
            m_DoneLoading = False
            If m_LoadOnNewThread Then
                Dim MyThread As New System.Threading.Thread(AddressOf LoadStandardAssemblyFiles)
                MyThread.Start()
            Else
                LoadStandardAssemblyFiles()
            End If
        End Sub
#End Region

#Region " Loading Code "
        ''' <summary>
        ''' Runs after assemblies are loaded, since the trigger lists it caches and the namespace
        ''' names it gathers come from MethodList as it stands then. Hashtable.Add throws on a key
        ''' already present, so a second call on the same instance stops at the first Add and the
        ''' empty Catch leaves Namespaces as it was; a repeated namespace name likewise ends the
        ''' filling part way.
        ''' </summary>
        Private Sub LoadPreloads()
            Dim lstNamespace As ArrayList
            Dim ns As String
            Dim TempNS As ArrayList

            Try
                ' Called before the "System" key exists, so GetTriggerList falls through Preloads
                ' to the MethodList queries, and its result is then frozen in the cache.
                TempNS = GetTriggerList("System")
                Preloads.Add("System", TempNS)
                TempNS = GetTriggerList("System.IO")
                Preloads.Add("System.IO", TempNS)
                TempNS = GetTriggerList("System.Data")
                Preloads.Add("System.Data", TempNS)

                ' GetNamespaces sees the list as loaded at this point; a Nothing or empty result
                ' leaves Namespaces empty.
                lstNamespace = MethodList.GetNamespaces()

                If Not lstNamespace Is Nothing Then
                    If lstNamespace.Count > 0 Then
                        For Each ns In lstNamespace
                            Namespaces.Add(ns, "")
                        Next
                    End If
                End If

                lstNamespace = Nothing
            Catch ex As Exception

            End Try
        End Sub
#End Region

#Region " Load Code - Write Files Code "
        ''' <summary>
        ''' Serializes the whole current MethodList as XML to p, replacing any existing file.
        ''' Failures are shown in message boxes rather than thrown, so callers such as
        ''' CreateStandardAssemblyFiles carry on as if the write had worked.
        ''' </summary>
        Public Sub WriteFile(ByVal p As String)
            Dim stream As FileStream
            Try
                If File.Exists(p) Then ' Delete the file before writing to it
                    Try
                        File.Delete(p)
                    Catch ex As Exception

                    End Try
                End If
                ' An XmlSerializer error usually carries its detail in InnerException, which is
                ' why a second message box shows that exception as well.
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(Methods))
                stream = New FileStream(p, FileMode.Create)
                serializer.Serialize(stream, Me.MethodList)
            Catch ex As Exception
                MsgBox(ex.Message & vbCr & vbLf & ex.StackTrace)
                If Not ex.InnerException Is Nothing Then
                    MsgBox(ex.InnerException.Message & vbCr & vbLf & ex.InnerException.StackTrace)
                End If
            Finally
                ' The stream is closed in Finally even after a failure, so a partly written file
                ' can remain on disk.
                If Not stream Is Nothing Then
                    stream.Close()
                    stream = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes a Methods list from one XML file and merges it into MethodList with
        ''' AddRange, creating the list first if needed, so repeated calls add entries from several
        ''' files to the same catalogue. Errors are shown in message boxes and not rethrown.
        ''' </summary>
        Public Sub ReadFile(ByVal fname As String)

            Dim p As String = fname
            Dim toclear As Methods
            Dim stream As FileStream

            Try

                If MethodList Is Nothing Then
                    MethodList = New Methods()
                End If

                Dim serializer As XmlSerializer = New XmlSerializer(GetType(Methods))
                stream = New FileStream(p, FileMode.Open)

                ' DTD processing is prohibited and no resolver is set, so the file cannot pull in
                ' external content; a file containing a DTD makes Deserialize throw and is
                ' reported like any other error.
                Dim settings As New XmlReaderSettings()
                settings.DtdProcessing = DtdProcessing.Prohibit
                settings.XmlResolver = Nothing

                toclear = CType(serializer.Deserialize(XmlReader.Create(stream, settings)), Methods)
                MethodList.AddRange(toclear)

            Catch ex As Exception
                MsgBox(ex.Message & vbCr & vbLf & ex.StackTrace)
                If Not ex.InnerException Is Nothing Then
                    MsgBox(ex.InnerException.Message & vbCr & vbLf & ex.InnerException.StackTrace)
                End If
            Finally
                ' This is set in Finally, so DoneLoading is True after any attempt, including a
                ' failed one. During LoadStandardAssemblyFiles it is left for that method to set
                ' once the whole list is loaded.
                If Not m_LoadingFiles Then m_DoneLoading = True 'Threading this is ok

                ' toclear only holds the deserialized list until the merge, so it is emptied and
                ' released here.
                If Not toclear Is Nothing Then
                    toclear.Clear()
                    toclear = Nothing
                End If

                If Not stream Is Nothing Then
                    stream.Close()
                    stream = Nothing
                End If

            End Try

        End Sub
#End Region

#Region "Load Old Way - with the DLL collection"
        ''' <summary>
        ''' Reflects eight fixed assemblies into MethodList. Each Initialize has its own Try, so one
        ''' failure does not stop the rest, and the message is raised after a load succeeds, so a
        ''' failing assembly produces no message. The aliases come after mscorlib because they copy
        ''' the members of Int16, Int32, Int64 and DateTime from the list.
        ''' </summary>
        Public Sub LoadStandardAssemblies()

            Try
                Initialize("mscorlib")
                RaiseEvent LoadMessage(Me, "Loading mscorlib")
            Catch ex As Exception

            End Try

            Try
                Initialize("System")
                RaiseEvent LoadMessage(Me, "Loading System")
            Catch ex As Exception

            End Try

            Try
                Initialize("System.Windows.Forms")
                RaiseEvent LoadMessage(Me, "Loading System.Windows.Forms")
            Catch ex As Exception

            End Try

            Try
                Initialize("System.Drawing")
                RaiseEvent LoadMessage(Me, "Loading System.Drawing")
            Catch ex As Exception

            End Try

            Try
                Initialize("System.Data")
                RaiseEvent LoadMessage(Me, "Loading System.Data")
            Catch ex As Exception

            End Try

            Try
                Initialize("System.Xml")
                RaiseEvent LoadMessage(Me, "Loading System.Xml")
            Catch ex As Exception

            End Try

            Try
                Initialize("System.Web")
                RaiseEvent LoadMessage(Me, "Loading System.Web")
            Catch ex As Exception

            End Try

            Try
                Initialize("Microsoft.VisualBasic")
                RaiseEvent LoadMessage(Me, "Loading Microsoft.VisualBasic")
            Catch ex As Exception

            End Try

            Try
                ' Unlike the file-based load, this branch does not add the CType entry.
                If m_language = SyntaxLanguages.VisualBasic Then
                    CreateInternalCodeVar("Short", "Int16")
                    CreateInternalCodeVar("Integer", "Int32")
                    CreateInternalCodeVar("Long", "Int64")
                    CreateInternalCodeVar("Date", "DateTime")
                End If
            Catch ex As Exception

            End Try

            Try
                LoadPreloads()
            Catch ex As Exception

            End Try

            ' Set after LoadPreloads, so a caller polling DoneLoading finds Preloads and
            ' Namespaces already filled.
            m_DoneLoading = True
            RaiseEvent LoadMessage(Me, "Done")

        End Sub

        ''' <summary>
        ''' Touches only MethodList; the Preloads cache and the Namespaces table are left as they
        ''' are.
        ''' </summary>
        Public Sub RemoveNamespace(ByVal ns As String)
            MethodList.RemoveByNamespace(ns)
        End Sub
#End Region

#Region "Load New Way - one XML file per assembly, reading files"

        ''' <summary>
        ''' Loads each assembly named in DefaultLibs.txt from "&lt;name&gt;.xml" in the same folder,
        ''' falling back to reflection when that file is missing; no XML is written here. For
        ''' example, with m_Path "C:\meta" and a line "System.Data", it reads
        ''' "C:\meta\System.Data.xml" if present and otherwise calls Initialize("System.Data").
        ''' </summary>
        Public Sub LoadStandardAssemblyFiles()
            Const LIBSFileName As String = "DefaultLibs.txt"
            Dim ArrayOfFiles As ArrayList
            Dim FileName As String
            Dim sPath As String = m_Path

            If Not sPath Is Nothing Then
                If sPath.Length > 0 Then
                    ' Ensures exactly one trailing backslash so names can be appended: "C:\meta"
                    ' becomes "C:\meta\", while "C:\meta\" is left alone.
                    If Not sPath.Substring(sPath.Length - 1) = "\" Then
                        sPath = sPath & "\"
                    End If
                End If
            End If

            Dim sFullName As String = sPath & LIBSFileName

            ' Set before the loop so ReadFile leaves m_DoneLoading alone until the whole list is
            ' in.
            m_LoadingFiles = True
            ' ReadDefaultLibsFile never returns Nothing: a missing or unreadable list yields six
            ' defaults, and the file is rewritten with them.
            ArrayOfFiles = ReadDefaultLibsFile(sFullName)

            ' Each name is handled in its own Try, so a failure on one entry does not stop the
            ' rest.
            For Each FileName In ArrayOfFiles
                Try
                    RaiseEvent LoadMessage(Me, "Loading " & FileName)

                    If Not File.Exists(sPath & FileName & ".xml") Then
                        Initialize(FileName)
                    Else
                        ReadFile(sPath & FileName & ".xml")
                    End If
                Catch ex As Exception

                End Try
            Next

            Try
                ' Runs after the list so that Int16, Int32, Int64 and DateTime, which come from
                ' mscorlib, are already in MethodList to be copied under the VB names.
                If m_language = SyntaxLanguages.VisualBasic Then
                    RaiseEvent LoadMessage(Me, "Loading VB.NET Types")
                    CreateInternalCodeVar("Short", "Int16")
                    CreateInternalCodeVar("Integer", "Int32")
                    CreateInternalCodeVar("Long", "Int64")
                    CreateInternalCodeVar("Date", "DateTime")
                    AddVBFunctions()
                End If
            Catch ex As Exception

            End Try

            Try
                RaiseEvent LoadMessage(Me, "Loading Namespaces")
                LoadPreloads()
            Catch ex As Exception

            End Try

            RaiseEvent LoadMessage(Me, "Done")
            ' Cleared before m_DoneLoading is set, so a later standalone ReadFile sets DoneLoading
            ' itself again.
            m_LoadingFiles = False
            m_DoneLoading = True

        End Sub

        ''' <summary>
        ''' Reads one trimmed assembly name per line and keeps blank lines as empty strings. If the
        ''' file is missing, or reading it throws, the result is the six built-in defaults and the
        ''' file is recreated with them; on a read error this replaces what the file held. An
        ''' existing empty file returns an empty list and is left as it is.
        ''' </summary>
        Public Function ReadDefaultLibsFile(ByVal path As String) As ArrayList
            Dim lst As ArrayList = New ArrayList()
            Dim fs As FileStream
            Dim sr As StreamReader
            Dim s As String
            Dim bFailed As Boolean = False

            Dim sFileName As String = path

            If Not File.Exists(sFileName) Then
                ' Arraylist of default assemblies
                If lst Is Nothing Then
                    lst = New ArrayList()
                End If
                ' The default list names six assemblies. System.Windows.Forms and System.Drawing,
                ' for which CreateStandardAssemblyFiles also writes XML, are loaded only if they
                ' are added to the file.
                lst.Add("mscorlib")
                lst.Add("System")
                lst.Add("System.Data")
                lst.Add("System.Xml")
                lst.Add("System.Web")
                lst.Add("Microsoft.VisualBasic")

                bFailed = True
            Else
                Try
                    ' FileShare.ReadWrite lets the file be read while another handle has it open
                    ' for writing.
                    fs = New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    sr = New StreamReader(fs)

                    ' Peek returns -1 at end of stream, so reading continues through the last
                    ' line, including a final line without a newline.
                    While sr.Peek > -1
                        s = sr.ReadLine()
                        s = s.Trim() ' Yank leading and trailing spaces
                        lst.Add(s)
                    End While

                Catch ex As Exception
                    ' Arraylist of default assemblies
                    If lst Is Nothing Then
                        lst = New ArrayList()
                    End If
                    ' Clear discards any lines read before the failure, so the defaults are not
                    ' mixed with a partial list.
                    lst.Clear()
                    lst.Add("mscorlib")
                    lst.Add("System")
                    lst.Add("System.Data")
                    lst.Add("System.Xml")
                    lst.Add("System.Web")
                    lst.Add("Microsoft.VisualBasic")
                    bFailed = True
                Finally
                    If Not sr Is Nothing Then
                        sr.Close()
                        sr = Nothing
                    End If
                    If Not fs Is Nothing Then
                        fs.Close()
                        fs = Nothing
                    End If
                End Try
            End If

            ' Recreation has its own Try, so a failure to write still returns the defaults.
            Try
                If bFailed Then
                    CreateDefaultLibsFile(sFileName)
                End If
            Catch ex As Exception

            End Try

            Return lst
        End Function

        ''' <summary>
        ''' Writes the six default names, truncating any existing file through FileMode.Create.
        ''' Errors leave the method quietly; Exit Sub inside Catch still runs Finally, which flushes
        ''' and closes whatever was opened.
        ''' </summary>
        Public Sub CreateDefaultLibsFile(ByVal path As String)
            Dim lst As ArrayList = New ArrayList()
            Dim fs As FileStream
            Dim sw As StreamWriter
            Dim s As String

            Try
                Dim sFullPath As String = path
                fs = New FileStream(sFullPath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fs)

                sw.WriteLine("mscorlib")
                sw.WriteLine("System")
                sw.WriteLine("System.Data")
                sw.WriteLine("System.Xml")
                sw.WriteLine("System.Web")
                sw.WriteLine("Microsoft.VisualBasic")
            Catch ex As Exception
                Exit Sub
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try

        End Sub


        ''' <summary>
        ''' Rewrites the list file with its non-blank entries and value appended at the end. Nothing
        ''' checks whether value is already listed, so adding an existing name writes it twice. The
        ''' read goes through ReadDefaultLibsFile, so a missing file is first recreated with the
        ''' defaults and then extended.
        ''' </summary>
        Public Sub AddToDefaultLibsFile(ByVal path As String, ByVal value As String)
            Dim lst As ArrayList = New ArrayList()
            Dim fs As FileStream
            Dim sw As StreamWriter
            Dim s As String

            Try
                lst = ReadDefaultLibsFile(path)

                Dim sFullPath As String = path

                ' The file is read fully into lst before this truncating open, so reading and
                ' rewriting do not overlap; a failure after this point leaves the file cut short.
                fs = New FileStream(sFullPath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fs)

                s = ""
                For Each s In lst
                    If s = "" Then
                    Else
                        sw.WriteLine(s)
                    End If
                Next
                sw.WriteLine(value)

            Catch ex As Exception
                Exit Sub
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Rewrites the list without any entry that equals value ignoring case, and drops blank
        ''' lines as well. For example, with the lines "System", "system.web" and "" and the value
        ''' "SYSTEM.WEB", only "System" is written back. A value that is not found leaves the
        ''' contents unchanged apart from the blank lines.
        ''' </summary>
        Public Sub RemoveFromDefaultLibsFile(ByVal path As String, ByVal value As String)
            Dim lst As ArrayList = New ArrayList()
            Dim fs As FileStream
            Dim sw As StreamWriter
            Dim s As String

            Try
                lst = ReadDefaultLibsFile(path)

                Dim sFullPath As String = path

                fs = New FileStream(sFullPath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fs)

                s = ""
                For Each s In lst
                    If s = "" Then
                    Else
                        If s.ToUpper = value.ToUpper Then
                        Else
                            sw.WriteLine(s)
                        End If
                    End If
                Next

            Catch ex As Exception
                Exit Sub
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Makes the list file match newList, ignoring case, while keeping mscorlib and
        ''' VISBaseClasses present. With file lines mscorlib, System, System.Data and newList
        ''' System, Foo: Foo is appended, mscorlib and System.Data are marked, only System.Data is
        ''' removed, and VISBaseClasses is appended, giving mscorlib, System, Foo, VISBaseClasses. A
        ''' Nothing or empty newList leaves the file unchanged.
        ''' </summary>
        Public Sub SyncronizeDefaultLibsFile(ByVal path As String, ByVal newList As ArrayList)
            ' Logic:
            '   Make sure the 2 required assemblies still exist (mscorlib | VISBaseClasses)

            Dim lst As ArrayList
            Dim remlst As ArrayList
            Dim item As String
            Dim found As Boolean
            Dim s As String
            Dim fs As FileStream
            Dim sw As StreamWriter
            Dim sFullPath As String = path

            Try
                ' Refresh the master file - the User could have manually added something to it
                lst = ReadDefaultLibsFile(path)
                ' If they have deleted the file, then read it again now that it is recreated
                If lst Is Nothing Then
                    CreateDefaultLibsFile(path)
                    lst = ReadDefaultLibsFile(path)
                End If
                ' If they have erased the contents of the file, then restore the default contents
                If lst.Count = 0 Then
                    ' An existing file with no lines returns an empty list without being
                    ' recreated, so the defaults are written here and read back.
                    CreateDefaultLibsFile(path)
                    lst = ReadDefaultLibsFile(path)
                End If
                ' If Defaults are deleted or empty, do not continue
                If lst Is Nothing Then
                    Return
                End If
                ' If Defaults are erased, do not continue
                If lst.Count = 0 Then
                    Return
                End If
                ' If passed in list is invalid, do not continue
                If newList Is Nothing Then
                    Return
                End If
                ' If passed in list is invalid, do not continue
                If newList.Count = 0 Then
                    Return
                End If

                ' At this point, we have read the DefaultLibs file, and we have a good new list.
                ' Lets determine if the new List will cause any changes to the Master File
                ' 1. Add items to the Master File that were added in our new List
                ' 2. Remove from the Master file all assemblies that are no longer in our current list

                ' Build the list of files to append to the LIBS file
                remlst = New ArrayList()
                ' Appends names that are in newList but not in the file. lst.Add runs only after
                ' the inner enumeration over lst has exited, so it does not disturb that
                ' enumeration.
                For Each item In newList
                    found = False
                    For Each s In lst
                        If s.ToUpper = item.ToUpper Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        lst.Add(item)
                    End If
                Next

                ' Build the list of file to delete from the LIBS file
                For Each item In lst
                    found = False
                    For Each s In newList
                        If s.ToUpper = item.ToUpper Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        ' Entries appended by the previous loop came from newList, so they always
                        ' match there and are never marked; only names the file held that newList
                        ' lacks end up here.
                        remlst.Add(item)
                    End If
                Next

                item = ""
                ' Now, delete the files that are found in remlst except for mscorlib from the lst file
                For Each item In remlst
                    ' must not ever delete mscorlib
                    If item = "mscorlib" Then
                    Else
                        ' The exemption compares exact case, so a line written as "MSCORLIB" is
                        ' removed and then restored as "mscorlib" by the check below.
                        ' ArrayList.Remove drops only the first equal entry, so a name listed
                        ' twice keeps one copy.
                        lst.Remove(item)
                    End If
                Next
                ' Make sure the 2 required assemblies still exist (mscorlib  and VISBaseClasses)
                found = False
                ' This presence check ignores case, unlike the exemption above.
                For Each item In lst
                    If item.ToUpper = "MSCORLIB" Then
                        found = True
                    End If
                Next
                If Not found Then
                    lst.Add("mscorlib")
                End If
                found = False
                For Each item In lst
                    If item.ToUpper = "VISBASECLASSES" Then
                        found = True
                    End If
                Next
                If Not found Then
                    ' Added after the removals and whether or not newList names it, so the written
                    ' file contains it whenever the method gets this far.
                    lst.Add("VISBaseClasses")
                End If

                ' Now dump the item-deleted and item-added lst out to the LIBS file
                fs = New FileStream(sFullPath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                ' The list file is truncated only here, after every check, so each early Return
                ' leaves it unchanged.
                sw = New StreamWriter(fs)

                item = ""
                ' Now write the new file contents to the libs file
                For Each item In lst
                    If item = "" Then
                    Else
                        sw.WriteLine(item)
                    End If
                Next

            Catch ex As Exception
                Return
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
                If Not remlst Is Nothing Then
                    remlst.Clear()
                    remlst = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Generates XML metadata for each of eight standard assemblies whose "&lt;name&gt;.xml" is
        ''' missing from m_Path, one file per assembly. After each write the list is cleared and set
        ''' to Nothing, so the next Initialize builds a list holding only its own assembly. This
        ''' relies on MethodList being Nothing or empty on entry, as after the path constructor;
        ''' otherwise the first generated file would also hold those entries. Existing files are
        ''' never regenerated, so deleting one makes it be rebuilt.
        ''' </summary>
        Public Sub CreateStandardAssemblyFiles()
            Dim sPath As String = m_Path

            If Not sPath Is Nothing Then
                If sPath.Length > 0 Then
                    If Not sPath.Substring(sPath.Length - 1) = "\" Then
                        sPath = sPath & "\"
                    End If
                End If
            End If

            Try
                If Not File.Exists(sPath & "mscorlib.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: mscorlib")
                    Initialize("mscorlib")
                    WriteFile(sPath & "mscorlib.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "System.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System")
                    Initialize("System")
                    WriteFile(sPath & "System.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "System.Windows.Forms.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Windows.Forms")
                    Initialize("System.Windows.Forms")
                    WriteFile(sPath & "System.Windows.Forms.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "System.Drawing.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Drawing")
                    Initialize("System.Drawing")
                    WriteFile(sPath & "System.Drawing.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "System.Data.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Data")
                    Initialize("System.Data")
                    WriteFile(sPath & "System.Data.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "System.Xml.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Xml")
                    Initialize("System.Xml")
                    WriteFile(sPath & "System.Xml.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "System.Web.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Web")
                    Initialize("System.Web")
                    WriteFile(sPath & "System.Web.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not File.Exists(sPath & "Microsoft.VisualBasic.xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: Microsoft.VisualBasic")
                    Initialize("Microsoft.VisualBasic")
                    WriteFile(sPath & "Microsoft.VisualBasic.xml")
                    Me.MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception

            End Try

            ' This is set before any file is read back. InitControl clears it again before
            ' loading, so there DoneLoading turns True only when the load has finished.
            m_DoneLoading = True
        End Sub

#End Region

#Region " Call from the Hub Control when building new MetaData File "
        ''' <summary>
        ''' Reflects one assembly, given as a file path or a name, into a fresh list and writes it
        ''' to MetaDataPath plus the extracted name plus ".xml". MetaDataPath is used as given, so
        ''' it needs its own trailing backslash. The path is returned, or an empty string if
        ''' something throws; WriteFile reports its own errors without throwing, so a returned path
        ''' does not prove the file exists. Afterwards MethodList is Nothing until something loads
        ''' again.
        ''' </summary>
        Public Function ReflectAndCreateFile(ByVal MetaDataPath As String, ByVal sAssemblyPath As String) As String
            Dim sAssembly As String
            Dim sFullPathName As String
            Try
                If Not MethodList Is Nothing Then
                    MethodList.Clear()
                    MethodList = Nothing
                End If

                If InStr(sAssemblyPath.ToUpper, ".DLL") > 0 And InStr(sAssemblyPath, "\") > 0 Then
                    sAssembly = ExtractAssemblyName(sAssemblyPath)
                Else
                    sAssembly = sAssemblyPath
                End If

                ' The file name comes from this call: "C:\bin\Foo.Bar.dll" gives "Foo.Bar", and
                ' with MetaDataPath "C:\meta\" the result is "C:\meta\Foo.Bar.xml".
                sAssembly = ExtractAssemblyName(sAssemblyPath)
                sFullPathName = MetaDataPath & sAssembly.Trim() & ".xml"

                ' Initialize gets the original argument, so a path loads that file and a bare name
                ' is resolved by partial name.
                Initialize(sAssemblyPath)

                If Not MethodList Is Nothing Then
                    WriteFile(sFullPathName)
                End If
                If Not MethodList Is Nothing Then
                    MethodList = Nothing
                End If

            Catch ex As Exception
                sFullPathName = ""
            End Try

            ReflectAndCreateFile = sFullPathName

        End Function
#End Region

#Region " Called from the Deploy Control to put into XML doc "

        ''' <summary>
        ''' Returns the file's text as a MemoryStream positioned at its start, or Nothing when the
        ''' file is missing or reading fails.
        ''' </summary>
        Public Function ReadFileIntoMemoryStream(ByVal MetaDataFilePath As String) As MemoryStream
            If File.Exists(MetaDataFilePath) = False Then
                Return Nothing
            Else
                Try
                    ' StreamReader decodes the text and it is re-encoded in the encoding the
                    ' reader detected. The stream therefore holds the text, not necessarily
                    ' the file's original bytes.
                    Dim fs As New FileStream(MetaDataFilePath, FileMode.Open, FileAccess.Read)
                    Dim sr As New StreamReader(fs)
                    Dim s As String = ""
                    s = sr.ReadToEnd()
                    fs.Close()
                    sr.Close()

                    ReadFileIntoMemoryStream = New MemoryStream(sr.CurrentEncoding.GetBytes(s))

                Catch ex As Exception
                    ReadFileIntoMemoryStream = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Writes the stream's entire buffer to sFullPath, replacing any file there;
        ''' MemoryStream.WriteTo ignores the current Position. A Nothing stream does nothing, and
        ''' errors opening or writing the file are not caught here and reach the caller.
        ''' </summary>
        Public Sub DumpMemoryStreamToFile(ByVal sFullPath As String, ByVal ms As MemoryStream)
            If Not ms Is Nothing Then
                If File.Exists(sFullPath) Then
                    Try
                        File.Delete(sFullPath)
                    Catch ex As Exception

                    End Try
                End If
                Dim fs As FileStream = New FileStream(sFullPath, FileMode.Create)
                ms.WriteTo(fs)

                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If

            End If
        End Sub

        ''' <summary>
        ''' Returns the text between the last backslash and the last dot, which strips both folder
        ''' and extension: "C:\bin\Foo.dll" gives "Foo", and "System.Data.dll" gives "System.Data".
        ''' With no dot, i1 stays 0 and the result is empty, so a bare "mscorlib" gives "". A dot
        ''' before the last backslash makes the length negative, Substring throws, and the Catch
        ''' returns "".
        ''' </summary>
        Public Function ExtractAssemblyName(ByVal FullJobPathAndName As String) As String
            Dim i1 As Integer
            Dim i2 As Integer = -1
            Dim i As Integer
            Dim uc As String

            If FullJobPathAndName Is Nothing Then
                Return ""
            End If

            If FullJobPathAndName = "" Then
                Return ""
            End If

            Try
                ' Get just the assembly name, without the path and the extension
                For i = FullJobPathAndName.Length - 1 To 0 Step -1
                    uc = FullJobPathAndName.Chars(i)
                    If uc = "." Then
                        i1 = i
                        Exit For
                    End If
                Next

                For i = FullJobPathAndName.Length - 1 To 0 Step -1
                    uc = FullJobPathAndName.Chars(i)
                    If uc = "\" Then
                        i2 = i
                        Exit For
                    End If
                Next

                ExtractAssemblyName = FullJobPathAndName.Substring(i2 + 1, i1 - (i2 + 1))
            Catch ex As Exception
                ExtractAssemblyName = ""
            Finally

            End Try

        End Function
#End Region

#Region "Initialize Code "
        ''' <summary>
        ''' Reflects one assembly into MethodList, adding entries for the public constructors,
        ''' enums, public methods, properties and public fields of each type. An existing file path
        ''' is loaded with Assembly.LoadFrom and anything else as a partial name; if loading fails,
        ''' nothing is added and MethodList is not created. Entries are appended to what the list
        ''' already holds. GetTypes throws if some type cannot be loaded, and nothing here catches
        ''' that, so the caller's Try absorbs it.
        ''' </summary>
        Public Sub Initialize(ByVal sAssembly As String)
            Dim c1 As ConstructorInfo
            Dim cc As ConstructorInfo()
            Dim pc As LanriVia
            Dim m1 As MethodInfo
            Dim sm As Method
            Dim cnt As Integer
            Dim cntc As Integer
            Dim p1 As ParameterInfo
            Dim p As PropertyInfo
            Dim t As Type
            Dim fld As FieldInfo
            Dim Namespace1 As String
            Dim al As ArrayList
            Dim a As Assembly
            Dim b As LanriVia
            Dim MyMethod As Method

            If File.Exists(sAssembly) Then
                Try
                    a = Assembly.LoadFrom(sAssembly)
                Catch ex As Exception
                    a = Nothing
                End Try
            Else
                Try
                    a = Assembly.LoadWithPartialName(sAssembly)
                Catch ex As Exception
                    a = Nothing
                End Try
            End If

            If a Is Nothing Then
            Else

                If MethodList Is Nothing Then               'Hopefully a little faster than before
                    MethodList = New Methods()
                End If

                For Each t In a.GetTypes

                    cntc = 0
                    If t.IsClass Then ' Put in all of the constructors as well
                        ' Type.GetConstructors without arguments returns public instance
                        ' constructors only, so a class with none, such as one with only shared
                        ' members, takes the Else branch and still gets one parameterless
                        ' constructor entry.
                        cc = t.GetConstructors
                        If Not cc Is Nothing Then
                            If cc.Length > 0 Then
                                For Each c1 In t.GetConstructors
                                    If c1.IsPublic Then
                                        Try
                                            al = New ArrayList
                                            For Each p1 In c1.GetParameters
                                                pc = New LanriVia
                                                pc.Name = p1.Name
                                                ' Type.ToString writes nested types as Outer+Inner;
                                                ' replacing the plus with a dot gives the dotted
                                                ' form, so System.Environment+SpecialFolder becomes
                                                ' System.Environment.SpecialFolder.
                                                pc.ParameterType = p1.ParameterType.ToString.Replace("+", ".")
                                                al.Add(pc)
                                            Next

                                            ' A constructor entry has an empty Name, its class
                                            ' name as return type and icon 9, and is keyed by
                                            ' Namespace.Class, so overloads share one canonical
                                            ' name and differ only in their parameter lists.
                                            MyMethod = BuildMethod( _
                                                    t.Namespace, _
                                                    DirectCast(t, MemberInfo).Name, _
                                                    "", _
                                                    True, _
                                                    DirectCast(t, MemberInfo).Name.Replace("+", "."), _
                                                    0, _
                                                    9, _
                                                    t.Namespace & "." & DirectCast(t, MemberInfo).Name, _
                                                    "", _
                                                    al)

                                            MethodList.Add(MyMethod)
                                            cntc += 1

                                        Catch ex As Exception

                                        Finally

                                        End Try
                                    End If
                                Next
                            Else ' no constructors
                                Try
                                    MyMethod = BuildMethod( _
                                            t.Namespace, _
                                            DirectCast(t, MemberInfo).Name, _
                                            "", _
                                            True, _
                                            DirectCast(t, MemberInfo).Name.Replace("+", "."), _
                                            0, _
                                            9, _
                                            t.Namespace & "." & DirectCast(t, MemberInfo).Name, _
                                            "", _
                                            Nothing)

                                    MethodList.Add(MyMethod)
                                    cntc += 1

                                Catch ex As Exception

                                Finally

                                End Try
                            End If
                        End If
                    End If

                    ' An enum is not a class, so instead of constructor entries it gets one entry
                    ' here with icon 10; its named values arrive later as fields.
                    If t.IsEnum Then
                        Try
                            MyMethod = BuildMethod( _
                                    t.Namespace, _
                                    DirectCast(t, MemberInfo).Name, _
                                    "", _
                                    True, _
                                    DirectCast(t, MemberInfo).Name.Replace("+", "."), _
                                    0, _
                                    10, _
                                    t.Namespace & "." & DirectCast(t, MemberInfo).Name, _
                                    "", _
                                    Nothing)

                            MethodList.Add(MyMethod)
                            cntc += 1

                        Catch ex As Exception

                        Finally

                        End Try
                    End If

                    For Each m1 In t.GetMethods
                        ' IsSpecialName excludes compiler-generated methods such as property
                        ' getters and setters, event add and remove methods and operator methods.
                        ' GetMethods returns only public methods, including inherited instance
                        ' ones, so every type repeats members such as ToString from Object.
                        If m1.IsPublic And Not m1.IsSpecialName Then

                            al = New ArrayList
                            For Each p1 In m1.GetParameters
                                b = New LanriVia
                                b.Name = p1.Name
                                b.ParameterType = p1.ParameterType.ToString.Replace("+", ".")
                                al.Add(b)
                            Next

                            ' Method entries carry Class.Method as short name and
                            ' Namespace.Class.Method as canonical name; each overload adds its own
                            ' entry under the same names.
                            MyMethod = BuildMethod( _
                                    t.Namespace, _
                                    DirectCast(t, MemberInfo).Name, _
                                    DirectCast(m1, MemberInfo).Name, _
                                    False, _
                                    m1.ReturnType.ToString.Replace("+", "."), _
                                    0, _
                                    CType(GetTriggerIcon(m1, t), Short), _
                                    t.Namespace & "." & DirectCast(t, MemberInfo).Name & "." & DirectCast(m1, MemberInfo).Name, _
                                    DirectCast(t, MemberInfo).Name & "." & DirectCast(m1, MemberInfo).Name, _
                                    al)

                            MethodList.Add(MyMethod)

                            cntc += 1
                        End If
                    Next

                    For Each p In t.GetProperties
                        If Not p.IsSpecialName Then

                            MyMethod = BuildMethod( _
                                    t.Namespace, _
                                    DirectCast(t, MemberInfo).Name, _
                                    DirectCast(p, MemberInfo).Name, _
                                    False, _
                                    p.PropertyType.ToString.Replace("+", "."), _
                                    0, _
                                    6, _
                                    t.Namespace & "." & DirectCast(t, MemberInfo).Name & "." & DirectCast(p, MemberInfo).Name, _
                                    DirectCast(t, MemberInfo).Name & "." & DirectCast(p, MemberInfo).Name, _
                                    Nothing)

                            MethodList.Add(MyMethod)

                        End If
                    Next

                    For Each fld In t.GetFields
                        ' An enum's named values are public static fields and pass this test,
                        ' while its underlying value__ field is marked special and is dropped.
                        If fld.IsPublic And Not fld.IsSpecialName Then

                            MyMethod = BuildMethod( _
                                    t.Namespace, _
                                    DirectCast(t, MemberInfo).Name, _
                                    DirectCast(fld, MemberInfo).Name, _
                                    False, _
                                    fld.FieldType.ToString.Replace("+", "."), _
                                    0, _
                                    7, _
                                    t.Namespace & "." & DirectCast(t, MemberInfo).Name & "." & DirectCast(fld, MemberInfo).Name, _
                                    DirectCast(t, MemberInfo).Name & "." & DirectCast(fld, MemberInfo).Name, _
                                    Nothing)

                            MethodList.Add(MyMethod)

                        End If
                    Next
                Next t
            End If


        End Sub

        ''' <summary>
        ''' Copies its arguments into a new Method and appends each parameter object from Params to
        ''' pParams in order; Nothing or an empty list adds no parameters.
        ''' </summary>
        Private Function BuildMethod( _
            ByVal ns As String, _
            ByVal asmClass As String, _
            ByVal Name As String, _
            ByVal IsConstructor As Boolean, _
            ByVal ReturnType As String, _
            ByVal VISType As Short, _
            ByVal TriggerIcon As Short, _
            ByVal CanonicalName As String, _
            ByVal ShortName As String, _
            ByVal Params As ArrayList) As Method
            '----------------------------------------------------------------------------------

            Dim MyMethod As New Method()
            Dim m As LanriVia

            MyMethod.Namespace = ns
            MyMethod.asmClass = asmClass
            MyMethod.Name = Name
            MyMethod.CanonicalName = CanonicalName
            MyMethod.ShortName = ShortName
            MyMethod.IsConstructor = IsConstructor
            MyMethod.ReturnType = ReturnType
            MyMethod.VISType = VISType
            MyMethod.TriggerIcon = TriggerIcon

            If Not Params Is Nothing Then
                If Params.Count > 0 Then
                    For Each m In Params
                        MyMethod.pParams.Add(m)
                    Next
                End If
            End If

            BuildMethod = MyMethod

        End Function

        ''' <summary>
        ''' Adds one hand-made entry for CType, which has no reflected counterpart, with an object
        ''' and a type parameter and icon 5. Its class, canonical and short names are empty; the
        ''' lookup GetMethodCompletion tries last for VisualBasic searches by the
        ''' Microsoft.VisualBasic namespace and the typed text.
        ''' </summary>
        Private Sub AddVBFunctions()
            Dim MyMethod As Method
            Dim m As LanriVia

            Dim al As ArrayList = New ArrayList()

            m = New LanriVia
            m.Name = "Object"
            m.ParameterType = "Expression"
            al.Add(m)

            m = New LanriVia
            m.Name = "Object"
            m.ParameterType = "System.Type"
            al.Add(m)

            MyMethod = BuildMethod("Microsoft.VisualBasic", _
                       "", _
                       "CType", _
                       False, _
                       "System.Type", _
                       0, _
                       5, _
                       "", _
                       "", _
                       al)
            MethodList.Add(MyMethod)

        End Sub

        ''' <summary>
        ''' Each MethodInfo from GetMethods has MemberType Method, so for Initialize the result is 8
        ''' when the declaring type is primitive, such as Int32 or Boolean, and 5 otherwise; String
        ''' is not primitive and gets 5.
        ''' </summary>
        Private Function GetTriggerIcon(ByVal m As MethodInfo, ByVal t As Type) As Integer

            Select Case m.MemberType
                Case MemberTypes.All
                    Return 1
                Case MemberTypes.Constructor
                    Return 9
                Case MemberTypes.Custom
                    Return 9
                Case MemberTypes.Event
                    Return 9
                Case MemberTypes.Field
                    Return 7
                Case MemberTypes.Method
                    If t.IsPrimitive Then
                        Return 8
                    Else
                        Return 5
                    End If
                Case MemberTypes.NestedType
                    Return 9
                Case MemberTypes.Property
                    Return 6
                Case MemberTypes.TypeInfo
                    Return 8
                Case Else
                    Return 1
            End Select

        End Function

#End Region

#Region "Runtime Methods "

#Region " Called by Letting the Controls create CodeVars & User Defined Data Classes "
        ''' <summary>
        ''' Registers Prop as a member of cls, then makes cls.Prop a code var carrying the members
        ''' of RetType. Both get VISType 20 when Dynamic and 10 otherwise, and the property entry
        ''' gets icon 6 like reflected properties; the class name also serves as its namespace. A
        ''' RetType with no matching entries adds only the property entry, since the member copy
        ''' finds nothing.
        ''' </summary>
        Public Sub CreateProperty(ByVal cls As String, ByVal Prop As String, ByVal RetType As String, ByVal Dynamic As Boolean)
            If MethodList Is Nothing Then
                MethodList = New Methods
            End If
            Dim NewMethod As New Method
            NewMethod.Namespace = cls
            NewMethod.asmClass = cls
            NewMethod.CanonicalName = cls & "." & Prop
            NewMethod.IsConstructor = False
            NewMethod.ReturnType = RetType.Replace("+", ".")
            NewMethod.ShortName = cls & "." & Prop
            NewMethod.Name = Prop

            If Dynamic Then
                NewMethod.VISType = 20
            Else
                NewMethod.VISType = 10
            End If

            NewMethod.TriggerIcon = 6

            If Not MethodList Is Nothing Then MethodList.Add(NewMethod)
            If Dynamic Then
                CreateCodeVar(cls & "." & Prop, RetType, 20)
            Else
                CreateCodeVar(cls & "." & Prop, RetType, 10)
            End If
        End Sub

        ''' <summary>
        ''' Makes var behave like an instance of UserCodedType for completion. Each non-constructor
        ''' entry found for the type is copied with its canonical, class and short names replaced by
        ''' var and with the given VISType. For example, var "x" with type "String" copies the
        ''' members found for String, so lookups for "x" return them. Copies are gathered first and
        ''' added with one AddRange; an exception is rethrown to the caller.
        ''' </summary>
        Public Sub CreateCodeVar(ByVal var As String, ByVal UserCodedType As String, ByVal sVISType As Short)
            Dim CodeVarList As ArrayList    'A list of the CodeVars
            Dim pCodeVar As Method  'An individual CodeVar
            Dim pCurr As Method 'Individual element in the CodeVarList
            Dim pParams As LanriVia  'Individual element in the pCurr.pParams
            Dim pToAdd As LanriVia   'Individual element in the pCodeVar.pParams
            Dim t As Methods = New Methods()

            Try
                CodeVarList = GetTypesListFull(UserCodedType)
                If Not CodeVarList Is Nothing Then
                    With CodeVarList

                        ' Time to copy from oList to t, with some settings modifications
                        For Each pCurr In CodeVarList
                            ' Constructor entries are left out, so completing on the variable
                            ' offers only members.
                            If Not pCurr.IsConstructor Then
                                pCodeVar = New Method
                                pCodeVar.VISType = sVISType
                                pCodeVar.CanonicalName = var
                                pCodeVar.asmClass = var
                                pCodeVar.ShortName = var
                                pCodeVar.IsConstructor = pCurr.IsConstructor
                                pCodeVar.Name = pCurr.Name
                                pCodeVar.Namespace = pCurr.Namespace
                                pCodeVar.ReturnType = pCurr.ReturnType.Replace("+", ".")
                                pCodeVar.TriggerIcon = pCurr.TriggerIcon

                                If Not pCurr.pParams Is Nothing Then
                                    For Each pParams In pCurr.pParams
                                        pToAdd = New LanriVia
                                        pToAdd.Name = pParams.Name
                                        pToAdd.ParameterType = pParams.ParameterType.Replace("+", ".")
                                        pCodeVar.pParams.Add(pToAdd)
                                    Next
                                End If

                                t.Add(pCodeVar)
                            End If
                        Next
                    End With

                    ' Merge the var's methods into the Master MethodList
                    MethodList.AddRange(t)
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' The same copy as CreateCodeVar but with VISType 0, the value reflected entries carry,
        ''' used to map VB keyword types onto framework types: "Integer" receives the members found
        ''' for Int32.
        ''' </summary>
        Private Sub CreateInternalCodeVar(ByVal var As String, ByVal UserCodedType As String)
            Dim CodeVarList As ArrayList    'A list of the CodeVars
            Dim pCodeVar As Method  'An individual CodeVar
            Dim pCurr As Method 'Individual element in the CodeVarList
            Dim pParams As LanriVia  'Individual element in the pCurr.pParams
            Dim pToAdd As LanriVia   'Individual element in the pCodeVar.pParams
            Dim t As Methods = New Methods()

            Try
                CodeVarList = GetTypesListFull(UserCodedType)
                If Not CodeVarList Is Nothing Then
                    With CodeVarList

                        ' Time to copy from oList to t, with some settings modifications
                        For Each pCurr In CodeVarList
                            If Not pCurr.IsConstructor Then
                                pCodeVar = New Method
                                pCodeVar.VISType = 0
                                pCodeVar.CanonicalName = var
                                pCodeVar.asmClass = var
                                pCodeVar.ShortName = var
                                pCodeVar.IsConstructor = pCurr.IsConstructor
                                pCodeVar.Name = pCurr.Name
                                pCodeVar.Namespace = pCurr.Namespace
                                pCodeVar.ReturnType = pCurr.ReturnType.Replace("+", ".")
                                pCodeVar.TriggerIcon = pCurr.TriggerIcon

                                If Not pCurr.pParams Is Nothing Then
                                    For Each pParams In pCurr.pParams
                                        pToAdd = New LanriVia
                                        pToAdd.Name = pParams.Name
                                        pToAdd.ParameterType = pParams.ParameterType.Replace("+", ".")
                                        pCodeVar.pParams.Add(pToAdd)
                                    Next
                                End If

                                t.Add(pCodeVar)
                            End If
                        Next
                    End With

                    MethodList.AddRange(t)
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

#End Region

#Region " VB.NET Syntax Helper "
        ''' <summary>
        ''' Finds completion entries for the typed text by trying lookups in order until one returns
        ''' something: canonical name (constructors only when IsNew), short name, a split into
        ''' qualifier and last segment, class constructors when IsNew, then the
        ''' Microsoft.VisualBasic namespace for VisualBasic. Nothing or blank input returns an empty
        ''' list. So does a Nothing MethodList, whose exception ends in the Catch with Finally
        ''' supplying the empty list.
        ''' </summary>
        Public Function GetMethodCompletion(ByVal UserCode As String, ByVal IsNew As Boolean) As ArrayList

            If UserCode Is Nothing Then
                Return New ArrayList()
            End If

            If UserCode.Trim = "" Then
                Return New ArrayList()
            End If

            Dim lst As ArrayList    'Final return list
            Dim ns As String        'Namespace
            Dim c As String         'Class
            Dim m As String         'Method
            Dim Parts() As String   'Temporary variable used to capture the method's canonical name

            SyncLock m_ParseLock
            Try
                If IsNew Then
                    lst = MethodList.CanonicalNameConstructorsOnly(UserCode)
                Else

                    lst = MethodList.CanonicalName(UserCode)
                End If

                If lst.Count = 0 Then
                    lst = MethodList.ShortName(UserCode)
                End If

                If lst.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        ' Class.Method
                        Parts = UserCode.Split(CChar("."))
                        If Not Parts Is Nothing Then
                            If Parts.GetUpperBound(0) > 0 Then
                                m = Parts(Parts.GetUpperBound(0))
                                ' InStrRev is 1-based and finds the last occurrence, so
                                ' subtracting 2 also drops the dot before m. For
                                ' "System.IO.File": m is "File", InStrRev gives 11, and the
                                ' length is 9, giving "System.IO".
                                c = UserCode.Substring(0, InStrRev(UserCode, m) - 2)
                                lst = MethodList.ByClassMethod(c, m)
                            End If
                        End If
                    End If
                End If

                If lst.Count = 0 Then

                    If IsNew Then
                        lst = MethodList.ClassArrayConstructorsOnly(UserCode)
                    End If

                End If

                If lst.Count = 0 Then
                    If m_language = SyntaxLanguages.VisualBasic Then
                        ' This last fallback searches the Microsoft.VisualBasic namespace, which
                        ' holds the CType entry added by AddVBFunctions.
                        lst = MethodList.ByNamespaceMethod("Microsoft.VisualBasic", UserCode)
                    End If
                End If

            Catch ex As Exception

            Finally
                If lst Is Nothing Then
                    lst = New ArrayList()
                End If
            End Try
            End SyncLock

            Return lst
        End Function

        ''' <summary>
        ''' Finds the entries for a type name by trying class name, short name, a Namespace.Class
        ''' split and then namespace name, and returns the first non-empty result. CreateCodeVar and
        ''' CreateInternalCodeVar use it to find the members to copy. Blank input and failures give
        ''' an empty list.
        ''' </summary>
        Public Function GetTypesListFull(ByVal UserCode As String) As ArrayList

            If UserCode Is Nothing Then
                Return New ArrayList()
            End If

            If UserCode.Trim = "" Then
                Return New ArrayList()
            End If

            Dim lst As ArrayList    ' Final return list
            Dim ns As String        ' Namespace
            Dim c As String         ' Class
            Dim m As String         ' Method
            Dim Parts() As String   ' Temporary for exploring the Canonical Name

            ' Monitor locks are re-entrant, so when a parse already holds this lock and
            ' CreateCodeVar calls this function on the same thread, it enters without deadlock.
            SyncLock m_ParseLock
            Try
                lst = MethodList.ClassArray(UserCode)
                If lst.Count = 0 Then
                    lst = MethodList.ShortName(UserCode)
                End If
                If lst.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        ' Namespace.Class
                        Parts = UserCode.Split(CChar("."))
                        If Not Parts Is Nothing Then
                            If Parts.GetUpperBound(0) > 0 Then
                                c = Parts(Parts.GetUpperBound(0))
                                ns = UserCode.Substring(0, InStrRev(UserCode, c) - 2)
                                lst = MethodList.ByNamespaceClass(ns, c)
                            End If
                        End If
                    End If
                End If
                If lst.Count = 0 Then
                    lst = MethodList.NamespaceArray(UserCode)
                End If
            Catch ex As Exception

            Finally
                If lst Is Nothing Then
                    lst = New ArrayList()
                End If
            End Try
            End SyncLock

            Return lst

        End Function

        ''' <summary>
        ''' Returns the entries to offer after the typed text, trying in order: the Preloads cache,
        ''' class name, short name, a Namespace.Class split, entries starting with the text, and
        ''' finally the members of the return type of the last dotted segment. The first non-empty
        ''' step wins, so cached System, System.IO and System.Data results do not reflect anything
        ''' loaded later.
        ''' </summary>
        Public Function GetTriggerList(ByVal UserCode As String) As ArrayList

            If UserCode Is Nothing Then
                Return New ArrayList()
            End If

            If UserCode.Trim = "" Then
                Return New ArrayList()
            End If

            Dim lst As ArrayList    'Final Return List
            Dim ns As String
            Dim c As String
            Dim m As String
            Dim Parts() As String   'Temporary for exploring the Canonical Name

            SyncLock m_ParseLock
            Try
                ' Hashtable's indexer returns Nothing for a missing key, which is the normal case
                ' for anything but the three cached names.
                lst = CType(Preloads.Item(UserCode), ArrayList)
                If lst Is Nothing Then
                    lst = New ArrayList()
                End If
                If lst.Count = 0 Then
                    lst = MethodList.ClassArrayTriggerList(UserCode)
                End If
                If lst.Count = 0 Then
                    lst = MethodList.ShortNameTriggerList(UserCode)
                End If
                If lst.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        ' Namespace.Class
                        Parts = UserCode.Split(CChar("."))
                        If Not Parts Is Nothing Then
                            If Parts.GetUpperBound(0) > 0 Then
                                m = Parts(Parts.GetUpperBound(0))
                                ' The same 1-based InStrRev arithmetic: "System.IO.File" gives ns
                                ' "System.IO" and m "File".
                                ns = UserCode.Substring(0, InStrRev(UserCode, m) - 2)
                                lst = MethodList.ByNamespaceClassTriggerList(ns, m)
                            End If
                        End If
                    End If
                End If
                If lst.Count = 0 Then
                    lst = MethodList.StartsWithTriggerList(UserCode)
                End If
                If lst.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        ' Class.Method.Method.Method...
                        Parts = UserCode.Split(CChar("."))
                        If Not Parts Is Nothing Then
                            If Parts.GetUpperBound(0) > 0 Then
                                'grab the last element - the Method name
                                m = Parts(Parts.GetUpperBound(0))
                                'Find the method by the name, and get the return type
                                Dim ReturnType As String = MethodList.GetReturnTypeByMethod(m)
                                ' Only the last segment's name is used to find a return type, so
                                ' in "a.b.Trim" neither a nor b affects which Trim supplies it.
                                lst = MethodList.ClassArrayTriggerList(ReturnType)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception

            Finally
                If lst Is Nothing Then
                    lst = New ArrayList()
                End If
            End Try
            End SyncLock

            Return lst
        End Function

#End Region

#Region " Parse User VB.NET Code to Create Defined Data Classes "
        ''' <summary>
        ''' Blocks until any parse or lookup holding m_ParseLock finishes, then parses on the
        ''' calling thread.
        ''' </summary>
        Public Sub ParseVBCodeBlockNonThreaded(ByVal Code As String, ByVal LineDelimiter As Char, ByVal sVISCodeType As Short)
            ' These three fields are the only way values reach _ParseVBCodeBlock. They are set
            ' and read under m_ParseLock, so each parse sees its own values.
            SyncLock m_ParseLock
                m_ThreadCode = Code
                m_ThreadDelimiter = LineDelimiter
                m_ThreadVISType = sVISCodeType

                _ParseVBCodeBlock()
            End SyncLock

        End Sub

        ''' <summary>
        ''' Starts the parse on a new thread and returns at once. The lambda captures the arguments,
        ''' so they reach the shared fields only once the lock is taken. Several calls wait on the
        ''' lock, and the order in which they run is not guaranteed.
        ''' </summary>
        Public Sub ParseVBCodeBlock(ByVal Code As String, ByVal LineDelimiter As Char, ByVal sVISCodeType As Short)
            Dim TmpThread As New System.Threading.Thread(New ThreadStart(Sub() ParseVBCodeBlockNonThreaded(Code, LineDelimiter, sVISCodeType)))
            TmpThread.Start()
        End Sub

        ''' <summary>
        ''' Same as the overload above with VISType 10, the type for which the parse calls
        ''' RemoveCodeVars(False) before adding.
        ''' </summary>
        Public Sub ParseVBCodeBlock(ByVal Code As String, ByVal LineDelimiter As Char)
            Dim TmpThread As New System.Threading.Thread(New ThreadStart(Sub() ParseVBCodeBlockNonThreaded(Code, LineDelimiter, 10)))
            TmpThread.Start()
        End Sub

        ''' <summary>
        ''' Guards the m_Thread fields and keeps parses from running at the same time as the Get
        ''' lookup functions.
        ''' </summary>
        Private ReadOnly m_ParseLock As New Object()

        Private m_ThreadCode As String

        Private m_ThreadDelimiter As Char

        Private m_ThreadVISType As Short

        ''' <summary>
        ''' Scans code lines for declarations of the forms Dim/Public/Private x As T, x As New
        ''' T(...) and Public/Private Shared x As T, and makes each x a code var of type T. Lines
        ''' are split on single spaces and need at least four tokens, so two spaces in a row create
        ''' an empty token and the line no longer matches. It is Public but reads its input only
        ''' from the m_Thread fields, so it is reached through ParseVBCodeBlockNonThreaded, which
        ''' sets them under the lock.
        ''' </summary>
        Public Sub _ParseVBCodeBlock()
            Dim Code As String = m_ThreadCode
            Dim thisLine As String
            Dim LineDelimiter As Char = m_ThreadDelimiter
            Dim vblines() As String
            Dim Segments() As String
            Dim SearchLine As String
            Dim VarName As String
            Dim VarType As String
            Dim FinalResult As String
            Dim Results As ArrayList

            Try
                Results = New ArrayList()
                If Not Code Is Nothing Then
                    ' Blank code exits before RemoveCodeVars and leaves existing code vars in
                    ' place, whereas Nothing skips the scan and still reaches it.
                    If Code.Trim = "" Then
                        Exit Sub
                    End If
                    vblines = Code.Split(LineDelimiter)

                    If Not vblines Is Nothing Then
                        For Each thisLine In vblines
                            ' Spaces are trimmed before tabs, so spaces followed by a tab are both
                            ' removed, but spaces after a tab remain and become empty leading
                            ' tokens.
                            thisLine = thisLine.TrimStart(CChar(" "))
                            thisLine = thisLine.TrimStart(CChar(vbTab))
                            Segments = thisLine.Split(CChar(" "))

                            If Not Segments Is Nothing Then
                                If Segments.GetUpperBound(0) >= 3 Then

                                    VarName = ""
                                    VarType = ""

                                    'Public Shared <X> As <????>
                                    If Segments.GetUpperBound(0) = 4 Then
                                        ' VB's And binds tighter than Or, so this reads as (Public
                                        ' Shared _ As) or (Private Shared _ As). Only lines of
                                        ' exactly five tokens are shifted left by one, turning
                                        ' "Public Shared Count As Integer" into "Public Count As
                                        ' Integer" so the test below matches; longer forms such as
                                        ' "Public Shared x As New T" are not shifted and are
                                        ' skipped.
                                        If Segments(0).Trim.ToUpper = "PUBLIC" And _
                                           Segments(1).Trim.ToUpper = "SHARED" And _
                                           Segments(3).Trim.ToUpper = "AS" Or _
                                           Segments(0).Trim.ToUpper = "PRIVATE" And _
                                           Segments(1).Trim.ToUpper = "SHARED" And _
                                           Segments(3).Trim.ToUpper = "AS" Then
                                            Try
                                                Segments(1) = Segments(2)
                                                Segments(2) = Segments(3)
                                                Segments(3) = Segments(4)
                                                Segments(4) = ""
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    End If

                                    ' Matches when the first token is Dim, Public or Private and
                                    ' the third is As, ignoring case; Friend, Protected and Const
                                    ' declarations do not match. For "Dim total As Integer = 4",
                                    ' VarName is total and VarType is Integer.
                                    If Segments(0).Trim.ToUpper = "DIM" And Segments(2).Trim.ToUpper = "AS" Or _
                                       Segments(0).Trim.ToUpper = "PUBLIC" And Segments(2).Trim.ToUpper = "AS" Or _
                                       Segments(0).Trim.ToUpper = "PRIVATE" And Segments(2).Trim.ToUpper = "AS" Then

                                        'Public x As New <VarType>
                                        'Public x As <VarType>
                                        'Dim x As String = "4"

                                        ' Get the Variable Name
                                        If InStr(Segments(1).Trim, "(") > 0 Then
                                            ' Drops an array bound: "arr(10)" gives "arr", using
                                            ' the 1-based InStr position minus one as the length.
                                            VarName = Segments(1).Trim.Substring(0, InStr(Segments(1).Trim, "(") - 1).Trim()
                                        Else
                                            VarName = Segments(1).Trim
                                        End If

                                        ' Get the Variable Type
                                        If Not Segments(3).Trim.ToUpper = "NEW" Then
                                            VarType = Segments(3).Trim
                                        Else
                                            If Segments.GetUpperBound(0) >= 4 Then
                                                SearchLine = Segments(4).Trim
                                                If InStr(SearchLine, "(") > 0 Then
                                                    ' The type is cut at its first parenthesis, so "As
                                                    ' New List(Of String)" yields VarType "List".
                                                    SearchLine = SearchLine.Substring(0, InStr(SearchLine, "(") - 1)
                                                    VarType = SearchLine
                                                Else
                                                    VarType = SearchLine
                                                End If
                                            End If
                                        End If

                                        ' Create the CodeVar
                                        If Not VarName = "" And Not VarType = "" Then
                                            ' Name and type are joined with a comma and split
                                            ' again below; a name or type containing a comma
                                            ' splits into more than two parts and is dropped
                                            ' there.
                                            FinalResult = VarName & "," & VarType
                                            Results.Add(FinalResult)
                                        End If

                                    End If


                                End If
                            End If

                        Next
                    End If

                End If

                ' For type 10, existing code vars are removed through RemoveCodeVars(False) before
                ' the new ones are added; other types add to what is already there. This runs even
                ' when no declaration was found.
                If m_ThreadVISType = 10 Then
                    MethodList.RemoveCodeVars(False)
                End If

                If Not Results Is Nothing Then
                    Dim sVarResult As String
                    Dim aNewElement() As String
                    For Each sVarResult In Results
                        aNewElement = sVarResult.Split(CChar(","))
                        If aNewElement.GetUpperBound(0) = 1 Then
                            ' CreateCodeVar rethrows, so an error on one declaration ends the loop
                            ' in the outer Catch, and the later declarations are not added.
                            CreateCodeVar(aNewElement(0), aNewElement(1), m_ThreadVISType)
                        End If

                    Next
                End If


            Catch ex As Exception

            Finally
                If Not Results Is Nothing Then
                    Results = Nothing
                End If
            End Try

        End Sub
#End Region

#End Region

    End Class

End Namespace
