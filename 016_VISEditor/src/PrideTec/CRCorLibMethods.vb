' Builds an in-memory catalogue of the public members of .NET assemblies, such as constructors,
' enums, methods, properties and fields, and answers code-completion lookups against it. Entries
' come from reflecting over an assembly (Initialize) or from XML cache files written and read with
' XmlSerializer (WriteFile/ReadFile), and a plain text file lists which assemblies to load.
' InitControl sets the language, writes any missing cache files for a fixed set of assemblies,
' then loads the listed assemblies on the calling thread or a new one, raising LoadMessage as it
' goes and setting DoneLoading at the end. The lookup functions try a chain of MethodList queries
' in turn, falling back to splitting the user's text at its last dot. Parsing VB declarations such
' as "Dim x As T" adds code-variable entries copied from the declared type's members, and loads,
' lookups and parses coordinate their use of MethodList through m_ParseLock.
#Region " Imports "

Imports System.Threading
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization

#End Region

#Region " CRCorLibMethods "

Namespace PrideTec

    ''' <summary>
    ''' Each instance owns one MethodList. The first constructor reflects the standard assemblies at
    ''' once; the second only stores a folder and waits for InitControl, which uses the cache files
    ''' in that folder.
    ''' </summary>
    Public Class CRCorLibMethods

#Region " Methods "

        ''' <summary>
        ''' Raised with progress text such as "Loading System" and finally "Done"; handlers run on
        ''' whichever thread is doing the loading.
        ''' </summary>
        Public Event LoadMessage(ByVal sender As Object, ByVal msg As String)

        ''' <summary>
        ''' VB is an alias with the same value 0 as VisualBasic, so every test against VisualBasic
        ''' also matches VB; only VisualBasic changes behaviour (type aliases, the CType entry and
        ''' the Microsoft.VisualBasic fallback lookup).
        ''' </summary>
        Enum SyntaxLanguages
            VisualBasic = 0
            CSharp = 1
            VB = VisualBasic
        End Enum

        ''' <summary>
        ''' The catalogue itself. It can become Nothing: CreateStandardAssemblyFiles and
        ''' ReflectAndCreateFile release it after writing, and Initialize and ReadFile create a new
        ''' one when they find it missing.
        ''' </summary>
        Private MethodList As Methods

        Private m_DoneLoading As Boolean
        ''' <summary>
        ''' While True, ReadFile leaves m_DoneLoading alone, so loading many cache files in a row
        ''' does not report completion after the first one.
        ''' </summary>
        Private m_LoadingFiles As Boolean
        ''' <summary>
        ''' Folder holding DefaultLibs.txt and the per-assembly .xml cache files; a trailing
        ''' backslash is added when missing, and Nothing makes the names relative to the current
        ''' directory.
        ''' </summary>
        Private m_Path As String
        ''' <summary>
        ''' Read only by InitControl; the first constructor takes its own flag and does not store
        ''' it.
        ''' </summary>
        Private m_LoadOnNewThread As Boolean
        ''' <summary>
        ''' Defaults to 0, which is VisualBasic, so the first constructor, which never sets it,
        ''' loads the VB type aliases.
        ''' </summary>
        Private m_language As SyntaxLanguages

        ''' <summary>
        ''' MethodList is created before loading starts. With LoadOnNewThread True the constructor
        ''' returns at once and callers have to wait for DoneLoading; m_Path stays Nothing on this
        ''' path.
        ''' </summary>
        Public Sub New(ByVal LoadOnNewThread As Boolean)

            MethodList = New Methods

            If LoadOnNewThread Then

                ' A new Thread is a foreground thread by default, so the process stays alive until
                ' the load finishes.
                Dim thread1 As New Threading.Thread(New ThreadStart(AddressOf LoadStandardAssemblies))
                thread1.Start()

            Else

                Call LoadStandardAssemblies()

            End If

        End Sub

        ''' <summary>
        ''' Does not create MethodList or start any load; InitControl must be called before the
        ''' lookups have anything to return.
        ''' </summary>
        Public Sub New(ByVal p As String, ByVal LoadOnNewThread As Boolean)

            m_Path = p
            m_LoadOnNewThread = LoadOnNewThread

        End Sub

        ''' <summary>
        ''' Returns the live list object that loads and parses keep changing, not a copy, and it may
        ''' be Nothing while cache files are being written.
        ''' </summary>
        ReadOnly Property TheMethods() As Methods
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
        ''' The language is stored first because both load paths read it. Cache files are always
        ''' written on the calling thread; only reading them moves to a new thread. Example: with
        ''' LoadOnNewThread True, InitControl returns once every missing .xml file exists, possibly
        ''' before any has been read back.
        ''' </summary>
        Public Sub InitControl(ByVal language As SyntaxLanguages)

            m_language = language
            Call CreateStandardAssemblyFiles()
            ' Cleared after CreateStandardAssemblyFiles, which sets it True, so the flag only
            ' turns True again once LoadStandardAssemblyFiles ends.
            m_DoneLoading = False
            If m_LoadOnNewThread Then

                Dim thread1 As New Threading.Thread(New ThreadStart(AddressOf LoadStandardAssemblyFiles))
                thread1.Start()

            Else

                Call LoadStandardAssemblyFiles()

            End If
        End Sub

        ''' <summary>
        ''' Maps "System", "System.IO" and "System.Data" to lists computed once by GetTriggerList.
        ''' GetTriggerList looks here first, so those three lookups return the stored ArrayList
        ''' object itself.
        ''' </summary>
        Private Preloads As New Hashtable
        ''' <summary>
        ''' Used as a set: keys are the namespace names from MethodList.GetNamespaces and every
        ''' value is an empty string.
        ''' </summary>
        Public Namespaces As New Hashtable

        ''' <summary>
        ''' Runs at the end of both load paths, after MethodList is filled. Hashtable.Add rejects a
        ''' key that is already present, so a second call on the same instance stops at the first
        ''' Add and the empty catch leaves both tables as they were.
        ''' </summary>
        Private Sub LoadPreloads()

            Try

                Dim l As ArrayList

                ' Preloads has no "System" key yet at this point, so GetTriggerList computes the
                ' list from MethodList rather than from the table.
                l = GetTriggerList("System")
                Preloads.Add("System", l)
                l = GetTriggerList("System.IO")
                Preloads.Add("System.IO", l)
                l = GetTriggerList("System.Data")
                Preloads.Add("System.Data", l)


                Dim v As String
                Dim al As ArrayList
                ' GetTriggerList locks on its own, so only this read of the namespace list is
                ' wrapped here.
                SyncLock m_ParseLock
                    al = MethodList.GetNamespaces
                End SyncLock
                If Not al Is Nothing Then
                    If al.Count > 0 Then
                        ' If the list holds a name twice, Add throws on the repeat and the loop
                        ' ends, keeping the names added so far.
                        For Each v In al
                            Namespaces.Add(v, "")
                        Next
                    End If
                End If
                al = Nothing

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Serializes the whole MethodList as one XML document at p. Errors are shown with MsgBox
        ''' and not thrown, so callers carry on whether or not the file was written.
        ''' </summary>
        Public Sub WriteFile(ByVal p As String)

            Dim fs As FileStream

            Try

                ' FileMode.CreateNew below throws when the file already exists, so the old file is
                ' deleted first; if the delete fails, that throw lands in the outer catch and is
                ' shown.
                If File.Exists(p) Then
                    Try
                        File.Delete(p)
                    Catch exf As Exception
                    End Try
                End If

                Dim ser As XmlSerializer
                ser = New XmlSerializer(GetType(Methods))
                fs = New FileStream(p, FileMode.CreateNew)
                ser.Serialize(fs, MethodList)

            Catch ex As Exception

                ' Chr(13) & Chr(10) is a carriage return plus line feed, putting the stack trace
                ' on its own line in the message box.
                MsgBox(ex.Message & Chr(13) & Chr(10) & ex.StackTrace)
                If Not ex.InnerException Is Nothing Then
                    MsgBox(ex.InnerException.Message & Chr(13) & Chr(10) & ex.InnerException.StackTrace)
                End If

            Finally

                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' MethodList is only created when Nothing, so reading several cache files in a row feeds
        ''' them all into the same list. Outside LoadStandardAssemblyFiles, DoneLoading is set True
        ''' after every call, even when the read failed.
        ''' </summary>
        Public Sub ReadFile(ByVal fname As String)

            ' Receives the deserialized file as a separate list; its entries are merged into
            ' MethodList and m is then cleared and released.
            Dim m As Methods
            Dim path As String = fname

            Dim fs As FileStream

            Try

                If MethodList Is Nothing Then

                    MethodList = New Methods

                End If

                Dim ser As New XmlSerializer(GetType(Methods))
                fs = New FileStream(path, FileMode.Open)
                ' A file that is not a serialized Methods document throws here and is reported
                ' through the message boxes; nothing is added to MethodList in that case.
                m = ser.Deserialize(fs)
                SyncLock m_ParseLock
                    MethodList.AddRange(m)
                End SyncLock

            Catch ex As Exception

                MsgBox(ex.Message & Chr(13) & Chr(10) & ex.StackTrace)
                If Not ex.InnerException Is Nothing Then
                    MsgBox(ex.InnerException.Message & Chr(13) & Chr(10) & ex.InnerException.StackTrace)
                End If

            Finally

                If Not m_LoadingFiles Then m_DoneLoading = True

                If Not m Is Nothing Then
                    m.Clear()
                    m = Nothing
                End If

                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Reflects eight fixed assemblies directly, without cache files, each in its own Try so
        ''' one failure skips only that assembly. Then, for VisualBasic, it adds the VB type aliases
        ''' and finally fills Preloads and Namespaces. Unlike LoadStandardAssemblyFiles it adds no
        ''' CType entry.
        ''' </summary>
        Public Sub LoadStandardAssemblies()
            Try

                ' Initialize returns quietly when the assembly cannot be loaded, so the message is
                ' raised whether or not entries were added.
                Call Initialize("mscorlib")
                RaiseEvent LoadMessage(Me, "Loading mscorlib")

            Catch ex As Exception

            End Try

            Try

                Call Initialize("System")
                RaiseEvent LoadMessage(Me, "Loading System")

            Catch ex As Exception


            End Try

            Try

                Call Initialize("System.Windows.Forms")
                RaiseEvent LoadMessage(Me, "Loading System.Windows.Forms")

            Catch ex As Exception

            End Try

            Try

                Call Initialize("System.Drawing")
                RaiseEvent LoadMessage(Me, "Loading System.Drawing")

            Catch ex As Exception

            End Try

            Try

                Call Initialize("System.Data")
                RaiseEvent LoadMessage(Me, "Loading System.Data")

            Catch ex As Exception

            End Try

            Try

                Call Initialize("System.Xml")
                RaiseEvent LoadMessage(Me, "Loading System.Xml")

            Catch ex As Exception

            End Try

            Try

                Call Initialize("System.Web")
                RaiseEvent LoadMessage(Me, "Loading System.Web")

            Catch ex As Exception

            End Try

            Try

                Call Initialize("Microsoft.VisualBasic")
                RaiseEvent LoadMessage(Me, "Loading Microsoft.VisualBasic")

            Catch ex As Exception

            End Try

            Try

                ' With the first constructor m_language still holds its default 0, so this branch
                ' runs.
                If m_language = SyntaxLanguages.VisualBasic Then

                    ' Example: GetTypesListFull("Int32") supplies the Int32 entries, and every one
                    ' that is not a constructor is copied with CanonicalName "Integer", so
                    ' completion on "Integer" offers the Int32 members.
                    Call CreateInternalCodeVar("Short", "Int16")
                    Call CreateInternalCodeVar("Integer", "Int32")
                    Call CreateInternalCodeVar("Long", "Int64")
                    Call CreateInternalCodeVar("Date", "DateTime")

                End If

            Catch ex As Exception

            End Try

            Try

                ' Runs last because the preloaded lists and the namespace set are computed from
                ' what MethodList holds now.
                Call LoadPreloads()

            Catch ex As Exception

            End Try

            m_DoneLoading = True
            RaiseEvent LoadMessage(Me, "Done")

        End Sub

        ''' <summary>
        ''' Passes the name straight to MethodList without taking m_ParseLock.
        ''' </summary>
        Public Sub RemoveNamespace(ByVal ns As String)

            MethodList.RemoveByNamespace(ns)

        End Sub

        ''' <summary>
        ''' Reads the assembly names from DefaultLibs.txt in m_Path (writing a default file when
        ''' needed) and, for each name, reads its cache file when one exists or else reflects the
        ''' assembly. It then adds the VB aliases and CType entry and fills Preloads and Namespaces,
        ''' raising LoadMessage at each stage.
        ''' </summary>
        Public Sub LoadStandardAssemblyFiles()

            Dim sAssembly As String
            Dim sRoot As String
            Dim sFileName As String = "DefaultLibs.txt"

            ' Set before any ReadFile call so none of them sets DoneLoading while later files are
            ' still pending.
            m_LoadingFiles = True

            sRoot = m_Path

            ' Example: m_Path "C:\Meta" becomes "C:\Meta\", while "C:\Meta\" is left alone;
            ' Nothing or an empty path skips the check and keeps every name relative.
            If Not sRoot Is Nothing Then
                If sRoot.Length > 0 Then
                    If sRoot.Substring(sRoot.Length - 1) <> "\" Then
                        sRoot += "\"
                    End If
                End If
            End If


            ' ReadDefaultLibsFile always returns a list; a blank line in the file becomes an empty
            ' name here, which finds no cache file and gives Initialize nothing it can load.
            Dim al As ArrayList = ReadDefaultLibsFile(sRoot & sFileName)

            For Each sAssembly In al

                Try

                    RaiseEvent LoadMessage(Me, "Loading " & sAssembly)
                    ' Example: root "C:\Meta\" and name "System.Data" look for
                    ' "C:\Meta\System.Data.xml"; without that file the assembly is reflected by
                    ' name instead.
                    If File.Exists(sRoot + sAssembly + ".xml") Then
                        Call ReadFile(sRoot + sAssembly + ".xml")
                    Else
                        Call Initialize(sAssembly)
                    End If

                Catch ex As Exception
                End Try

            Next

            Try

                If m_language = SyntaxLanguages.VisualBasic Then

                    RaiseEvent LoadMessage(Me, "Loading VB.NET Types")
                    Call CreateInternalCodeVar("Short", "Int16")
                    Call CreateInternalCodeVar("Integer", "Int32")
                    Call CreateInternalCodeVar("Long", "Int64")
                    Call CreateInternalCodeVar("Date", "DateTime")
                    ' The Microsoft.VisualBasic CType entry is added only on this load path.
                    Call AddVBFunctions()

                End If

            Catch ex As Exception

            End Try

            Try

                RaiseEvent LoadMessage(Me, "Loading Namespaces")

                Call LoadPreloads()

            Catch ex As Exception

            End Try

            RaiseEvent LoadMessage(Me, "Done")
            ' Cleared only after everything has loaded, so a ReadFile call made later on its own
            ' sets DoneLoading again.
            m_LoadingFiles = False
            m_DoneLoading = True

        End Sub

        ''' <summary>
        ''' Returns one trimmed entry per line, keeping blank lines as empty strings. A missing or
        ''' unreadable file yields six default assembly names, and the file is then rewritten with
        ''' those names. The result is never Nothing.
        ''' </summary>
        Public Function ReadDefaultLibsFile(ByVal path As String) As ArrayList
            Dim l As New ArrayList
            Dim fStream As FileStream
            Dim sr As StreamReader
            Dim s As String
            Dim fpath As String
            Dim bWriteFile As Boolean
            fpath = path
            bWriteFile = False
            If File.Exists(fpath) Then
                Try

                    'Open the file as read only
                    fStream = New FileStream(fpath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    sr = New StreamReader(fStream)
                    ' Peek returns -1 at the end of the stream, so every line is read, including a
                    ' last one without a line break.
                    While sr.Peek > -1
                        s = sr.ReadLine
                        s = s.Trim
                        l.Add(s)
                    End While

                Catch ex As Exception

                    If l Is Nothing Then
                        l = New ArrayList
                    End If
                    ' Clear drops any lines read before the failure, so the result is exactly the
                    ' default list.
                    l.Clear()
                    l.Add("mscorlib")
                    l.Add("System")
                    l.Add("System.Data")
                    l.Add("System.Xml")
                    l.Add("System.Web")
                    l.Add("Microsoft.VisualBasic")
                    bWriteFile = True
                Finally
                    If Not sr Is Nothing Then
                        sr.Close()
                        sr = Nothing
                    End If
                    If Not fStream Is Nothing Then
                        fStream.Close()
                        fStream = Nothing
                    End If
                End Try
            Else
                If l Is Nothing Then
                    l = New ArrayList
                End If
                l.Add("mscorlib")
                l.Add("System")
                l.Add("System.Data")
                l.Add("System.Xml")
                l.Add("System.Web")
                l.Add("Microsoft.VisualBasic")
                bWriteFile = True
            End If

            Try

                ' The default file lists six assemblies; System.Windows.Forms and System.Drawing,
                ' which CreateStandardAssemblyFiles also caches, are not among them. Write errors
                ' are ignored and the list is returned anyway.
                If bWriteFile Then
                    CreateDefaultLibsFile(fpath)
                End If

            Catch ex As Exception

            End Try

            Return l

        End Function

        ''' <summary>
        ''' FileMode.Create replaces any existing file, so the result always holds exactly the six
        ''' default names in this order; errors are swallowed.
        ''' </summary>
        Public Sub CreateDefaultLibsFile(ByVal path As String)

            Dim l As New ArrayList
            Dim fStream As FileStream
            Dim sw As StreamWriter
            Try
                fStream = New FileStream(path, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fStream)
                sw.WriteLine("mscorlib")
                sw.WriteLine("System")
                sw.WriteLine("System.Data")
                sw.WriteLine("System.Xml")
                sw.WriteLine("System.Web")
                sw.WriteLine("Microsoft.VisualBasic")
            Catch ex As Exception
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fStream Is Nothing Then
                    fStream.Close()
                    fStream = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Rewrites the file with its current non-blank entries followed by value. There is no
        ''' duplicate check, so adding "System" to a file that already lists it gives two "System"
        ''' lines.
        ''' </summary>
        Public Sub AddToDefaultLibsFile(ByVal path As String, ByVal value As String)

            Dim l As New ArrayList
            Dim fStream As FileStream
            Dim sw As StreamWriter

            Try
                ' The list must be read before the FileStream opens, because FileMode.Create
                ' truncates the file; a missing file is first created with the defaults by this
                ' read.
                l = ReadDefaultLibsFile(path)
                fStream = New FileStream(path, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fStream)

                Dim s As String = ""
                For Each s In l
                    If s <> "" Then
                        sw.WriteLine(s)
                    End If
                Next
                sw.WriteLine(value)

            Catch ex As Exception
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fStream Is Nothing Then
                    fStream.Close()
                    fStream = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Rewrites the file without every entry equal to value, ignoring case, and without blank
        ''' lines. Example: value "system.xml" removes a "System.Xml" line.
        ''' </summary>
        Public Sub RemoveFromDefaultLibsFile(ByVal path As String, ByVal value As String)

            Dim l As New ArrayList
            Dim fStream As FileStream
            Dim sw As StreamWriter

            Try
                l = ReadDefaultLibsFile(path)
                fStream = New FileStream(path, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fStream)

                Dim s As String = ""
                For Each s In l
                    If s <> "" Then
                        If s.ToUpper <> value.ToUpper Then
                            sw.WriteLine(s)
                        End If
                    End If
                Next

            Catch ex As Exception
            Finally
                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If
                If Not fStream Is Nothing Then
                    fStream.Close()
                    fStream = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Makes the file list match newList, comparing without regard to case, while always
        ''' keeping mscorlib and VISBaseClasses. Example: file [mscorlib, System, System.Web] and
        ''' newList [System, System.Drawing] give [mscorlib, System, System.Drawing,
        ''' VISBaseClasses]. An empty or Nothing newList leaves the file unwritten.
        ''' </summary>
        Public Sub SyncronizeDefaultLibsFile(ByVal path As String, ByVal newList As ArrayList)

            Dim fStream As FileStream
            Dim sw As StreamWriter
            Dim l As ArrayList
            Dim sFileValue As String
            Dim bFound As Boolean
            Dim sNewList As String
            Dim alRemoveList As ArrayList

            Try

                l = ReadDefaultLibsFile(path)
                If l Is Nothing Then
                    Call CreateDefaultLibsFile(path)
                    l = ReadDefaultLibsFile(path)
                End If
                ' An existing but empty file reads back as Count 0, so the defaults are written
                ' and read again before merging.
                If l.Count = 0 Then
                    Call CreateDefaultLibsFile(path)
                    l = ReadDefaultLibsFile(path)
                End If
                If l Is Nothing Then
                    Exit Sub
                End If
                If l.Count = 0 Then
                    Exit Sub
                End If
                If newList Is Nothing Then
                    Exit Sub
                End If
                If newList.Count = 0 Then
                    Exit Sub
                End If

                'Add new assemblies in newlist which do not exist in current file
                alRemoveList = New ArrayList
                ' Names from newList that are missing from the file are appended in newList's own
                ' spelling, so afterwards l holds every entry of newList.
                For Each sNewList In newList
                    bFound = False
                    For Each sFileValue In l
                        If sFileValue.ToUpper = sNewList.ToUpper Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        l.Add(sNewList)
                    End If
                Next

                'Find assemblies in Defalt libs which don't exist in new list
                For Each sFileValue In l
                    bFound = False
                    For Each sNewList In newList
                        If sNewList.ToUpper = sFileValue.ToUpper Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        alRemoveList.Add(sFileValue)
                    End If
                Next

                'Remove assems
                sFileValue = ""
                For Each sFileValue In alRemoveList
                    ' This exemption compares case-sensitively, so a "MSCORLIB" line is removed,
                    ' and the case-insensitive check below then adds it back as "mscorlib".
                    If Not sFileValue = "mscorlib" Then
                        l.Remove(sFileValue)
                    End If
                Next

                'Ensure mscorlib is in file
                bFound = False
                For Each sFileValue In l
                    If sFileValue.ToUpper = "MSCORLIB" Then bFound = True
                Next
                If Not bFound Then
                    l.Add("mscorlib")
                End If

                'Ensure VISBaseClasses is in file
                bFound = False
                For Each sFileValue In l
                    If sFileValue.ToUpper = "VISBASECLASSES" Then bFound = True
                Next
                If Not bFound Then
                    l.Add("VISBaseClasses")
                End If

                'Rewrite
                fStream = New FileStream(path, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                sw = New StreamWriter(fStream)

                sFileValue = ""
                For Each sFileValue In l
                    If Not sFileValue = "" Then
                        sw.WriteLine(sFileValue)
                    End If
                Next

            Catch ex As Exception

            Finally

                If Not sw Is Nothing Then
                    sw.Flush()
                    sw.Close()
                    sw = Nothing
                End If

                If Not fStream Is Nothing Then
                    fStream.Close()
                    fStream = Nothing
                End If

                If Not alRemoveList Is Nothing Then
                    alRemoveList.Clear()
                    alRemoveList = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' For each of eight fixed assemblies whose cache file is missing, reflects the assembly
        ''' into MethodList, writes it out, then clears and releases MethodList so the next file
        ''' holds only its own assembly. With the second constructor MethodList starts as Nothing,
        ''' so the first file also holds a single assembly. An existing file is never rebuilt, so
        ''' deleting it is how to regenerate it.
        ''' </summary>
        Public Sub CreateStandardAssemblyFiles()

            Dim sRoot As String

            sRoot = m_Path
            If Not sRoot Is Nothing Then
                If sRoot.Length > 0 Then
                    If sRoot.Substring(sRoot.Length - 1) <> "\" Then
                        sRoot += "\"
                    End If
                End If
            End If

            Try
                ' Example: root "C:\Meta\" checks for "C:\Meta\mscorlib.xml".
                If Not File.Exists(sRoot & "mscorlib" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: mscorlib")
                    Call Initialize("mscorlib")
                    Call WriteFile(sRoot & "mscorlib" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "System" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System")
                    Call Initialize("System")
                    Call WriteFile(sRoot & "System" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "System.Windows.Forms" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Windows.Forms")
                    Call Initialize("System.Windows.Forms")
                    Call WriteFile(sRoot & "System.Windows.Forms" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "System.Drawing" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Drawing")
                    Call Initialize("System.Drawing")
                    Call WriteFile(sRoot & "System.Drawing" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "System.Data" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Data")
                    Call Initialize("System.Data")
                    Call WriteFile(sRoot & "System.Data" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "System.Xml" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Xml")
                    Call Initialize("System.Xml")
                    Call WriteFile(sRoot & "System.Xml" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "System.Web" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: System.Web")
                    Call Initialize("System.Web")
                    Call WriteFile(sRoot & "System.Web" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                If Not File.Exists(sRoot & "Microsoft.VisualBasic" & ".xml") Then
                    RaiseEvent LoadMessage(Me, "Creating Metadata: Microsoft.VisualBasic")
                    Call Initialize("Microsoft.VisualBasic")
                    Call WriteFile(sRoot & "Microsoft.VisualBasic" & ".xml")
                    MethodList.Clear()
                    MethodList = Nothing
                End If
            Catch ex As Exception
            End Try

            ' DoneLoading is already True when this returns, before LoadStandardAssemblyFiles has
            ' run. InitControl clears it again, so the flag waits for the cached entries.
            m_DoneLoading = True

        End Sub

        ''' <summary>
        ''' Discards the current catalogue, reflects one assembly, writes it to MetaDataPath plus
        ''' the assembly name plus ".xml", and returns that full path. MetaDataPath is concatenated
        ''' directly, so it needs its trailing separator. MethodList is left Nothing afterwards.
        ''' WriteFile shows its own errors instead of throwing, so the path is returned even when
        ''' the write failed; "" comes back only for errors thrown here.
        ''' </summary>
        Public Function ReflectAndCreateFile(ByVal MetaDataPath As String, ByVal sAssemblyPath As String) As String

            Dim MetaDataFileName As String
            Dim MetaDataFullPath As String

            Try

                If Not MethodList Is Nothing Then
                    MethodList.Clear()
                    MethodList = Nothing
                End If

                ' Checking whether file is dll(c# type)
                If InStr(sAssemblyPath.ToUpper, ".DLL") > 0 And InStr(sAssemblyPath, "\") > 0 Then
                    MetaDataFileName = ExtractAssemblyName(sAssemblyPath)
                Else
                    MetaDataFileName = sAssemblyPath
                End If
                MetaDataFullPath = MetaDataPath & MetaDataFileName.Trim & ".xml"
                ' Initialize loads from the file when the path exists and otherwise by name, so
                ' both kinds of argument work here.
                Call Initialize(sAssemblyPath)
                If Not MethodList Is Nothing Then
                    Call WriteFile(MetaDataFullPath)
                End If
                If Not MethodList Is Nothing Then
                    MethodList = Nothing
                End If

            Catch ex As Exception
                MetaDataFullPath = ""
            End Try

            Return MetaDataFullPath

        End Function

        ''' <summary>
        ''' The file is decoded by StreamReader and re-encoded in the encoding the reader detected,
        ''' so the bytes match the encoding the XML declares.
        ''' Returns Nothing for a missing file or on error.
        ''' </summary>
        Public Function ReadFileIntoMemoryStream(ByVal MetaDataFilePath As String) As MemoryStream

            If Not File.Exists(MetaDataFilePath) Then
                Return Nothing
            End If

            Dim fs As FileStream
            Dim m As MemoryStream

            Try

                fs = New FileStream(MetaDataFilePath, FileMode.Open, FileAccess.Read)
                Dim sr As New StreamReader(fs)
                Dim data As String = ""
                data = sr.ReadToEnd()
                fs.Close()
                sr.Close()
                ' StreamReader has already removed any byte-order mark from data, and GetBytes
                ' adds none, so the stream holds the text bytes only, starting at position 0.
                m = New MemoryStream(sr.CurrentEncoding.GetBytes(data))

            Catch ex As Exception

                m = Nothing

            End Try

            Return m

        End Function
        ''' <summary>
        ''' WriteTo writes the stream's whole buffer whatever its Position is. A Nothing stream does
        ''' nothing, and errors from opening the file are not caught here.
        ''' </summary>
        Public Sub DumpMemoryStreamToFile(ByVal sFullPath As String, ByVal ms As MemoryStream)

            If Not ms Is Nothing Then

                If File.Exists(sFullPath) Then
                    Try
                        File.Delete(sFullPath)
                    Catch ex As Exception
                    End Try
                End If

                Dim fs As New FileStream(sFullPath, FileMode.Create)
                ms.WriteTo(fs)
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If

            End If

        End Sub

        ''' <summary>
        ''' Returns the text between the last backslash and the last dot. Example:
        ''' "C:\libs\My.Tools.dll" gives "My.Tools". With no backslash the text starts at index 0;
        ''' with no dot, or with the last dot before the last backslash, the length goes negative,
        ''' Substring throws and "" is returned.
        ''' </summary>
        Public Function ExtractAssemblyName(ByVal FullJobPathAndName As String) As String

            Dim iLast As Integer
            Dim iSl As Integer = -1
            Dim i As Integer

            If FullJobPathAndName Is Nothing Then
                Return ""
            End If

            If FullJobPathAndName = "" Then
                Return ""
            End If

            Try

                With FullJobPathAndName
                    For i = .Length - 1 To 0 Step -1
                        If .Substring(i, 1) = "." Then
                            iLast = i
                            Exit For
                        End If
                    Next
                    For i = .Length - 1 To 0 Step -1
                        If .Substring(i, 1) = "\" Then
                            iSl = i
                            Exit For
                        End If
                    Next

                    ExtractAssemblyName = FullJobPathAndName.Substring(iSl + 1, iLast - (iSl + 1))
                End With

            Catch ex As Exception

                ExtractAssemblyName = ""

            Finally

            End Try

        End Function

        ''' <summary>
        ''' Loads the assembly from a file path when one exists, otherwise by partial name, and adds
        ''' one entry per public constructor, enum, method, property and field of every type.
        ''' Failing to load simply adds nothing. The whole pass holds m_ParseLock; if GetTypes
        ''' throws, nothing from the assembly is added and the exception reaches the caller.
        ''' </summary>
        Public Sub Initialize(ByVal sAssembly As String)

            Dim a As Assembly
            Dim t() As Type
            Dim c As System.Reflection.ConstructorInfo
            Dim cs() As System.Reflection.ConstructorInfo

            If File.Exists(sAssembly) Then
                Try
                    a = System.Reflection.Assembly.LoadFrom(sAssembly)
                Catch ex As Exception
                    a = Nothing
                End Try
            Else
                Try
                    a = System.Reflection.Assembly.LoadWithPartialName(sAssembly)
                Catch ex As Exception
                    a = Nothing
                End Try
            End If

            If a Is Nothing Then Exit Sub

            SyncLock m_ParseLock
            If MethodList Is Nothing Then
                MethodList = New Methods
            End If

            t = a.GetTypes()

            Dim p As System.Reflection.ParameterInfo
            Dim m As System.Reflection.FieldInfo
            Dim iMethodCount As Integer
            Dim p1 As System.Reflection.PropertyInfo
            Dim parms As ArrayList
            Dim CRp As LanriVia
            Dim M2 As Method
            Dim M3 As System.Reflection.MethodInfo

            ' Each type is handled by every block below that applies, so a class gets constructor
            ' entries and also method, property and field entries.
            For Each T1 As Type In t
                iMethodCount = 0
                If T1.IsClass Then
                    ' GetConstructors returns only public instance constructors; a class with none
                    ' still gets one constructor entry with no parameters from the Else branch.
                    cs = T1.GetConstructors
                    If Not cs Is Nothing Then
                        If cs.Length > 0 Then
                            For Each c In T1.GetConstructors
                                If c.IsPublic Then
                                    Try
                                        parms = New ArrayList
                                        For Each p In c.GetParameters
                                            CRp = New LanriVia
                                            CRp.Name = p.Name
                                            ' Nested types print as "Outer+Inner"; "+" becomes "."
                                            ' to match source syntax, so
                                            ' "System.Environment+SpecialFolder" becomes
                                            ' "System.Environment.SpecialFolder".
                                            CRp.ParameterType = p.ParameterType.ToString.Replace("+", ".")
                                            parms.Add(CRp)
                                        Next
                                        ' Constructor entries use icon 9 and an empty Name and
                                        ' ShortName, and take the type's own name as ReturnType. A
                                        ' type outside any namespace gives a CanonicalName
                                        ' starting with ".", as in ".MyType".
                                        M2 = BuildMethod(T1.Namespace, T1.Name, "", True, T1.Name.Replace("+", "."), 0, _
                                            9, T1.Namespace & "." & T1.Name, "", parms)
                                        MethodList.Add(M2)
                                        iMethodCount += 1
                                    Catch ex As Exception
                                    Finally
                                    End Try
                                End If
                            Next
                        Else
                            Try
                                M2 = BuildMethod(T1.Namespace, T1.Name, "", True, T1.Name.Replace("+", "."), 0, _
                                        9, T1.Namespace & "." & T1.Name, "", Nothing)
                                MethodList.Add(M2)
                                iMethodCount += 1
                            Catch ex As Exception
                            Finally
                            End Try
                        End If
                    End If
                End If

                ' Enums are not classes, so they get only this single icon-10 entry for the type,
                ' alongside the field entries for their values below.
                If T1.IsEnum Then
                    Try

                        M2 = BuildMethod(T1.Namespace, T1.Name, "", True, T1.Name.Replace("+", "."), 0, _
                                10, T1.Namespace & "." & T1.Name, "", Nothing)
                        MethodList.Add(M2)
                        iMethodCount += 1

                    Catch ex As Exception

                    Finally

                    End Try

                End If

                ' GetMethods includes inherited and static public methods. IsSpecialName drops
                ' property accessors, event add/remove methods and operators, which would
                ' otherwise show up as get_/set_/op_ names. Example: System.IO.File.Open gives
                ' CanonicalName "System.IO.File.Open" and ShortName "File.Open", with one entry
                ' per overload.
                For Each M3 In T1.GetMethods
                    If M3.IsPublic And Not M3.IsSpecialName Then
                        parms = New ArrayList
                        For Each p In M3.GetParameters
                            CRp = New LanriVia
                            CRp.Name = p.Name
                            CRp.ParameterType = p.ParameterType.ToString.Replace("+", ".")
                            parms.Add(CRp)
                        Next
                        M2 = BuildMethod(T1.Namespace, T1.Name, M3.Name, False, M3.ReturnType.ToString.Replace("+", "."), 0, _
                                GetTriggerIcon(M3, T1), T1.Namespace & "." & T1.Name & "." & M3.Name, T1.Name & "." & M3.Name, parms)
                        MethodList.Add(M2)
                        iMethodCount += 1
                    End If
                Next

                ' Properties use icon 6 and store no parameters, indexers included.
                For Each p1 In T1.GetProperties
                    If Not p1.IsSpecialName Then
                        M2 = BuildMethod(T1.Namespace, T1.Name, p1.Name, False, p1.PropertyType.ToString.Replace("+", "."), 0, _
                                    6, T1.Namespace & "." & T1.Name & "." & p1.Name, T1.Name & "." & p1.Name, Nothing)
                        MethodList.Add(M2)
                    End If
                Next

                ' Enum values are public static fields and so get icon-7 entries here; the hidden
                ' value__ field is marked special-name and is skipped.
                For Each m In T1.GetFields
                    If m.IsPublic And Not m.IsSpecialName Then
                        M2 = BuildMethod(T1.Namespace, T1.Name, m.Name, False, m.FieldType.ToString.Replace("+", "."), 0, _
                                7, T1.Namespace & "." & T1.Name & "." & m.Name, T1.Name & "." & m.Name, Nothing)
                        MethodList.Add(M2)
                    End If
                Next

            Next
            End SyncLock

        End Sub

        ''' <summary>
        ''' Copies the arguments into a new Method. Parameters are appended to m.pParams, so this
        ''' depends on a new Method already having a pParams list. Every call in this class passes
        ''' VISType 0.
        ''' </summary>
        Private Function BuildMethod(ByVal ns As String, _
                                    ByVal asmClass As String, _
                                    ByVal Name As String, _
                                    ByVal IsConstructor As Boolean, _
                                    ByVal ReturnType As String, _
                                    ByVal VISType As Short, _
                                    ByVal TriggerIcon As Short, _
                                    ByVal CanonicalName As String, _
                                    ByVal ShortName As String, _
                                    ByVal Params As ArrayList) As Method

            Dim m As New Method
            m.Namespace = ns
            m.asmClass = asmClass
            m.Name = Name
            m.CanonicalName = CanonicalName
            m.ShortName = ShortName
            m.IsConstructor = IsConstructor
            m.ReturnType = ReturnType
            m.VISType = VISType
            m.TriggerIcon = TriggerIcon
            Dim p As LanriVia

            If Not Params Is Nothing Then
                If Params.Count > 0 Then
                    For Each p In Params
                        m.pParams.Add(p)
                    Next

                End If
            End If


            Return m


        End Function

        ''' <summary>
        ''' Adds a single entry for CType under the Microsoft.VisualBasic namespace, with empty
        ''' class, canonical and short names and two parameters whose Name is "Object" and whose
        ''' ParameterType holds "Expression" and "System.Type". GetMethodCompletion reaches it
        ''' through its last, VisualBasic-only fallback.
        ''' </summary>
        Private Sub AddVBFunctions()

            Dim parms As ArrayList
            Dim CRp As LanriVia
            Dim M2 As Method
            parms = New ArrayList
            CRp = New LanriVia
            CRp.Name = "Object"
            CRp.ParameterType = "Expression"
            parms.Add(CRp)
            CRp = New LanriVia
            CRp.Name = "Object"
            CRp.ParameterType = "System.Type"
            parms.Add(CRp)
            M2 = BuildMethod("Microsoft.VisualBasic", "", "CType", False, "System.Type", 0, _
                        5, "", "", parms)
            SyncLock m_ParseLock
                MethodList.Add(M2)
            End SyncLock

        End Sub

        ''' <summary>
        ''' For a MethodInfo, MemberType is always Method, so in practice this returns 8 for methods
        ''' of primitive types such as Int32 and 5 for all others. The other numbers match the icons
        ''' BuildMethod callers pass directly: 6 property, 7 field, 9 constructor, 10 enum.
        ''' </summary>
        Private Function GetTriggerIcon(ByVal m As System.Reflection.MethodInfo, ByVal t As Type) As Integer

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

        ''' <summary>
        ''' Tries the lookups in order and stops at the first that returns anything: the full
        ''' canonical name (constructors only when IsNew), the short name, then a split at the last
        ''' dot into owner and member, then, for New, constructors by class, and finally, for
        ''' VisualBasic, the Microsoft.VisualBasic members. Example: "File.Open" with no short-name
        ''' match tries owner "File" and member "Open". A Nothing MethodList throws inside the Try,
        ''' and an empty list comes back.
        ''' </summary>
        Public Function GetMethodCompletion(ByVal UserCode As String, ByVal IsNew As Boolean) As ArrayList

            ' Empty input returns a new empty list rather than Nothing, as every other path does.
            If UserCode Is Nothing Then Return New ArrayList
            If UserCode.Trim = "" Then Return New ArrayList
            Dim l As ArrayList
            Dim [Namespace] As String
            Dim ClassMethod As String
            Dim sPieces() As String
            SyncLock m_ParseLock
            Try

                If IsNew Then
                    l = MethodList.CanonicalNameConstructorsOnly(UserCode)
                Else
                    l = MethodList.CanonicalName(UserCode)
                End If
                ' If a query returns Nothing, the next Count throws, the catch ends the chain, and
                ' Finally turns l into an empty list.
                If l.Count = 0 Then l = MethodList.ShortName(UserCode)
                If l.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        'Trim non required terms
                        sPieces = UserCode.Split(New [Char]() {"."c})
                        If Not sPieces Is Nothing Then
                            ' Two or more pieces are needed so that both an owner and a member
                            ' name exist; "a.b" gives owner "a" and member "b".
                            If sPieces.GetUpperBound(0) > 0 Then
                                ClassMethod = CType(sPieces.GetValue(sPieces.GetUpperBound(0)), String)
                                ' The namespace is the text before the last dot.
                                ' "System.IO.File.Open" gives "System.IO.File".
                                [Namespace] = UserCode.Substring(0, UserCode.LastIndexOf("."c))
                                l = MethodList.ByClassMethod([Namespace], ClassMethod)
                            End If
                        End If
                    End If
                End If
                If l.Count = 0 Then
                    If IsNew Then
                        l = MethodList.ClassArrayConstructorsOnly(UserCode)
                    End If
                End If
                If l.Count = 0 Then
                    If m_language = SyntaxLanguages.VisualBasic Then
                        l = MethodList.ByNamespaceMethod("Microsoft.VisualBasic", UserCode)
                    End If
                End If

            Catch ex As Exception
            Finally
                If l Is Nothing Then
                    l = New ArrayList
                End If
            End Try
            End SyncLock

            Return l

        End Function

        ''' <summary>
        ''' Lists the entries for a type name: the class entries first, then a short-name match,
        ''' then a split at the last dot into namespace and class, then the namespace's entries.
        ''' CreateCodeVar and CreateInternalCodeVar copy whatever this returns. Errors give an empty
        ''' list.
        ''' </summary>
        Public Function GetTypesListFull(ByVal UserCode As String) As ArrayList

            If UserCode Is Nothing Then Return New ArrayList
            If UserCode.Trim = "" Then Return New ArrayList
            Dim l As ArrayList
            Dim ClassMethod As String
            Dim [Namespace] As String
            Dim sPieces() As String
            SyncLock m_ParseLock
            Try

                l = MethodList.ClassArray(UserCode)
                If l.Count = 0 Then l = MethodList.ShortName(UserCode)
                If l.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        'Trim non required terms
                        sPieces = UserCode.Split(New [Char]() {"."c})
                        If Not sPieces Is Nothing Then
                            If sPieces.GetUpperBound(0) > 0 Then
                                ClassMethod = CType(sPieces.GetValue(sPieces.GetUpperBound(0)), String)
                                [Namespace] = UserCode.Substring(0, UserCode.LastIndexOf("."c))
                                l = MethodList.ByNamespaceClass([Namespace], ClassMethod)
                            End If
                        End If
                    End If
                End If

                If l.Count = 0 Then
                    l = MethodList.NamespaceArray(UserCode)
                End If

            Catch ex As Exception
            Finally

                If l Is Nothing Then
                    l = New ArrayList
                End If

            End Try
            End SyncLock

            Return l
        End Function

        ''' <summary>
        ''' Returns the list to offer after the user types a name and a dot. It tries the preloaded
        ''' lists, class entries, short names, a split into namespace and class, and finally the
        ''' members of the return type MethodList reports for the last piece. Example: for
        ''' "x.ToString" with no earlier match, the members of whatever type ToString is recorded as
        ''' returning are listed.
        ''' </summary>
        Public Function GetTriggerList(ByVal UserCode As String) As ArrayList

            If UserCode Is Nothing Then Return New ArrayList
            If UserCode.Trim = "" Then Return New ArrayList
            Dim l As ArrayList
            Dim ClassMethod As String
            Dim [Namespace] As String
            Dim sPieces() As String
            Dim ReturnType As String
            SyncLock m_ParseLock
            Try

                ' Hashtable.Item returns Nothing for a missing key, and keys match
                ' case-sensitively, so "system" does not hit the "System" preload.
                l = Preloads.Item(UserCode)
                If l Is Nothing Then
                    l = New ArrayList
                End If
                If l.Count = 0 Then
                    l = MethodList.ClassArrayTriggerList(UserCode)
                End If
                If l.Count = 0 Then
                    l = MethodList.ShortNameTriggerList(UserCode)
                End If
                If l.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        'Trim non required terms
                        sPieces = UserCode.Split(New [Char]() {"."c})
                        If Not sPieces Is Nothing Then
                            If sPieces.GetUpperBound(0) > 0 Then
                                ClassMethod = CType(sPieces.GetValue(sPieces.GetUpperBound(0)), String)
                                [Namespace] = UserCode.Substring(0, UserCode.LastIndexOf("."c))
                                l = MethodList.ByNamespaceClassTriggerList([Namespace], ClassMethod)
                            End If
                        End If
                    End If
                End If
                ' This last fallback reuses the split but looks only at the last piece, so the
                ' text before the dot does not affect which return type is used.
                If l.Count = 0 Then
                    If InStr(UserCode, ".") > 0 Then
                        'Trim non required terms
                        sPieces = UserCode.Split(New [Char]() {"."c})
                        If Not sPieces Is Nothing Then
                            If sPieces.GetUpperBound(0) > 0 Then
                                ClassMethod = CType(sPieces.GetValue(sPieces.GetUpperBound(0)), String)
                                ReturnType = MethodList.GetReturnTypeByMethod(ClassMethod)
                                l = MethodList.ClassArrayTriggerList(ReturnType)
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
            Finally
                If l Is Nothing Then
                    l = New ArrayList
                End If
            End Try
            End SyncLock

            Return l

        End Function

        ''' <summary>
        ''' Adds one icon-6 entry named cls.Prop, with VISType FIELD when Dynamic and CODEVAR
        ''' otherwise, then copies RetType's members under the name "cls.Prop" so completion after
        ''' "cls.Prop." finds them. Namespace and asmClass both hold cls.
        ''' </summary>
        Public Sub CreateProperty(ByVal cls As String, ByVal Prop As String, ByVal RetType As String, ByVal Dynamic As Boolean)

            If MethodList Is Nothing Then
                MethodList = New Methods
            End If

            Dim M As New Method
            M.Namespace = cls
            M.asmClass = cls
            M.CanonicalName = cls & "." & Prop
            M.IsConstructor = False
            M.ReturnType = RetType.Replace("+", ".")
            M.ShortName = cls & "." & Prop
            M.Name = Prop
            If Dynamic Then
                M.VISType = Method.VISTYPE_FIELD
            Else
                M.VISType = Method.VISTYPE_CODEVAR
            End If

            M.TriggerIcon = 6
            If Not MethodList Is Nothing Then
                MethodList.Add(M)
            End If

            If Dynamic Then
                Call CreateCodeVar(cls & "." & Prop, RetType, Method.VISTYPE_FIELD)
            Else
                Call CreateCodeVar(cls & "." & Prop, RetType, Method.VISTYPE_CODEVAR)
            End If
        End Sub

        ''' <summary>
        ''' Copies the entries GetTypesListFull returns for UserCodedType under the new name var,
        ''' with the given VISType. Every non-constructor is copied with its parameters, but only
        ''' the first constructor is copied and without parameters. All copies go into MethodList in
        ''' one AddRange. Example: "Dim sb As StringBuilder" makes the StringBuilder members
        ''' available under the name "sb". Errors are rethrown to the caller.
        ''' </summary>
        Public Sub CreateCodeVar(ByVal var As String, ByVal UserCodedType As String, ByVal sVISType As Short)

            Dim l As ArrayList
            Dim m3 As New Methods
            Dim M As Method
            Dim M2 As Method
            Dim p As LanriVia
            Dim p1 As LanriVia
            Dim bConstructorUsed As Boolean = False

            Try

                ' GetTypesListFull takes m_ParseLock itself; SyncLock lets the same thread enter
                ' again, so calling this from a parse that already holds the lock does not block.
                l = GetTypesListFull(UserCodedType)
                bConstructorUsed = False
                If Not l Is Nothing Then
                    For Each M In l
                        If M.IsConstructor = False Then
                            M2 = New Method
                            M2.VISType = sVISType
                            M2.CanonicalName = var
                            M2.asmClass = var
                            M2.ShortName = var
                            M2.IsConstructor = M.IsConstructor
                            M2.Name = M.Name
                            M2.Namespace = M.Namespace
                            ' ReturnType and parameter types are cleaned of "+" again because the
                            ' source entries may come from cache files or other code paths.
                            M2.ReturnType = M.ReturnType.Replace("+", ".")
                            M2.TriggerIcon = M.TriggerIcon
                            If Not M.pParams Is Nothing Then
                                For Each p In M.pParams
                                    p1 = New LanriVia
                                    p1.Name = p.Name
                                    p1.ParameterType = p.ParameterType.Replace("+", ".")
                                    M2.pParams.Add(p1)
                                Next
                            End If
                            m3.Add(M2)
                        End If
                        ' bConstructorUsed limits the copy to one constructor entry however many
                        ' overloads the type has.
                        If M.IsConstructor And bConstructorUsed = False Then
                            bConstructorUsed = True
                            M2 = New Method
                            M2.VISType = sVISType
                            M2.CanonicalName = var
                            M2.asmClass = var
                            M2.ShortName = var
                            M2.IsConstructor = M.IsConstructor
                            M2.Name = M.Name
                            M2.Namespace = M.Namespace
                            M2.ReturnType = M.ReturnType.Replace("+", ".")
                            M2.TriggerIcon = M.TriggerIcon
                            m3.Add(M2)
                        End If
                    Next

                    SyncLock m_ParseLock
                        MethodList.AddRange(m3)
                    End SyncLock
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Works like CreateCodeVar but always uses VISType 0 and copies no constructor entries. It
        ''' is used only for the VB aliases Short, Integer, Long and Date, and its callers swallow
        ''' what it rethrows.
        ''' </summary>
        Private Sub CreateInternalCodeVar(ByVal var As String, ByVal UserCodedType As String)

            Dim l As ArrayList
            Dim m3 As New Methods
            Dim M2 As Method
            Dim p As LanriVia
            Dim p1 As LanriVia
            Dim M As Method
            Try
                l = GetTypesListFull(UserCodedType)
                If Not l Is Nothing Then
                    For Each M In l
                        If M.IsConstructor = False Then
                            M2 = New Method
                            M2.VISType = 0
                            M2.CanonicalName = var
                            M2.asmClass = var
                            M2.ShortName = var
                            M2.IsConstructor = M.IsConstructor
                            M2.Name = M.Name
                            M2.Namespace = M.Namespace
                            M2.ReturnType = M.ReturnType.Replace("+", ".")
                            M2.TriggerIcon = M.TriggerIcon
                            If Not M.pParams Is Nothing Then
                                For Each p In M.pParams
                                    p1 = New LanriVia
                                    p1.Name = p.Name
                                    p1.ParameterType = p.ParameterType.Replace("+", ".")
                                    M2.pParams.Add(p1)
                                Next
                            End If
                            m3.Add(M2)
                        End If
                    Next

                    SyncLock m_ParseLock
                        MethodList.AddRange(m3)
                    End SyncLock
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Runs the parse on the caller's thread and returns only once the new variables have been
        ''' added.
        ''' </summary>
        Public Sub ParseVBCodeBlockNonThreaded(ByVal Code As String, ByVal LineDelimiter As Char, ByVal sVISCodeType As Short)

            Call RunParse(Code, LineDelimiter, sVISCodeType)

        End Sub

        ''' <summary>
        ''' Each call starts its own thread, which then waits for m_ParseLock; the order in which
        ''' two such parses take the lock is not fixed.
        ''' </summary>
        Public Sub ParseVBCodeBlock(ByVal Code As String, ByVal LineDelimiter As Char, ByVal sVISCodeType As Short)

            Dim thread2 As New Threading.Thread(New ThreadStart(Sub() RunParse(Code, LineDelimiter, sVISCodeType)))
            thread2.Start()

        End Sub

        Public Sub ParseVBCodeBlock(ByVal Code As String, ByVal LineDelimiter As Char)

            ' Uses VISTYPE_CODEVAR, so each parse replaces the code variables found by the
            ' previous one.
            Dim thread2 As New Threading.Thread(New ThreadStart(Sub() RunParse(Code, LineDelimiter, Method.VISTYPE_CODEVAR)))
            thread2.Start()

        End Sub

        ' Parses, lookups and loads run on threads of their own; each holds this lock while it
        ' reads or changes MethodList.
        Private ReadOnly m_ParseLock As New Object()

        ''' <summary>
        ''' The lock spans both the setting of the shared fields and the whole parse, so a second
        ''' parse cannot change the input halfway through; the nested locks taken during the parse
        ''' are re-entered by the same thread.
        ''' </summary>
        Private Sub RunParse(ByVal Code As String, ByVal LineDelimiter As Char, ByVal sVISCodeType As Short)
            SyncLock m_ParseLock
                m_ThreadCode = Code
                m_ThreadDelimiter = LineDelimiter
                m_ThreadVISType = sVISCodeType
                _ParseVBCodeBlock()
            End SyncLock
        End Sub

        ''' <summary>
        ''' The parse entry points pass their input through these shared fields. They are set and
        ''' read under m_ParseLock, so each parse sees its own values.
        ''' </summary>
        Private m_ThreadCode As String
        Private m_ThreadDelimiter As Char
        Private m_ThreadVISType As Short

        ''' <summary>
        ''' Reads its input from the shared fields, so a direct call uses whatever the last RunParse
        ''' left there. It recognises lines such as "Dim x As T", "Dim x As New T(...)",
        ''' "Public/Private x As T" and "Public/Private Shared x As T", records each as "name,type",
        ''' and then creates one code variable per record.
        ''' </summary>
        Public Sub _ParseVBCodeBlock()

            Dim s As String = m_ThreadCode
            Dim LineDelimiter As Char = m_ThreadDelimiter
            Dim l As ArrayList

            Try

                l = New ArrayList
                Dim Lines() As String
                Dim sline As String
                If Not s Is Nothing Then
                    ' Blank code removes the VISType 10 variables from the previous parse and then
                    ' leaves. Code that is Nothing reaches the removal below.
                    If s.Trim = "" Then
                        If m_ThreadVISType = Method.VISTYPE_CODEVAR Then
                            Call MethodList.RemoveCodeVars(False)
                        End If
                        Exit Sub
                    End If
                    ' Each delimiter character starts a new line, so with a line-feed delimiter
                    ' any carriage return stays at the end of a line's last word.
                    Lines = s.Split(LineDelimiter)
                    If Not Lines Is Nothing Then
                        For Each sline In Lines
                            ' Leading spaces and tabs are trimmed together, in any order.
                            sline = sline.TrimStart(" "c, Chr(9))
                            sline = sline.TrimStart(Chr(9))
                            ' Words must be separated by exactly one space: "Dim  x As Integer"
                            ' splits into ["Dim", "", "x", "As", "Integer"], which puts "x" where
                            ' "As" is expected, so no match.
                            Dim CurrentLine() As String = sline.Split(" "c)

                            If Not CurrentLine Is Nothing Then

                                ' Upper bound 3 means at least four words, the shortest form being
                                ' "Dim x As T".
                                If CurrentLine.GetUpperBound(0) >= 3 Then

                                    Dim sVar As String
                                    Dim sType As String
                                    Dim sDatum As String

                                    sVar = ""
                                    sType = ""

                                    ' Exactly five words with Shared are shifted down one place to
                                    ' look like the three-keyword form. Example: "Private Shared
                                    ' count As Integer" becomes ["Private", "count", "As",
                                    ' "Integer", ""]. Six words, as in "Public Shared x As New T",
                                    ' are not shifted and do not match below.
                                    If CurrentLine.GetUpperBound(0) = 4 Then
                                        If (CurrentLine(0).Trim.ToUpper = "PUBLIC" And
                                                CurrentLine(1).Trim.ToUpper = "SHARED" And
                                                CurrentLine(3).Trim.ToUpper = "AS") Or
                                           (CurrentLine(0).Trim.ToUpper = "PRIVATE" And
                                               CurrentLine(1).Trim.ToUpper = "SHARED" And
                                               CurrentLine(3).Trim.ToUpper = "AS") Then
                                            Try
                                                CurrentLine(1) = CurrentLine(2)
                                                CurrentLine(2) = CurrentLine(3)
                                                CurrentLine(3) = CurrentLine(4)
                                                CurrentLine(4) = ""
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If

                                    ' Keywords are compared without regard to case, so "dim x as
                                    ' integer" also matches.
                                    If (CurrentLine(0).Trim.ToUpper = "DIM" And
                                       CurrentLine(2).Trim.ToUpper = "AS") Or
                                     (CurrentLine(0).Trim.ToUpper = "PUBLIC" And
                                      CurrentLine(2).Trim.ToUpper = "AS") Or
                                     (CurrentLine(0).Trim.ToUpper = "PRIVATE" And
                                      CurrentLine(2).Trim.ToUpper = "AS") Then
                                        'Get the var
                                        If InStr(CurrentLine(1).Trim, "(") > 0 Then
                                            ' Array declarations lose their bounds: "arr(10)"
                                            ' gives "arr". InStr is 1-based, so subtracting 1
                                            ' gives the length of the text before "(".
                                            sVar = CurrentLine(1).Trim.Substring(0, InStr(CurrentLine(1).Trim, "(") - 1).Trim
                                        Else
                                            sVar = CurrentLine(1).Trim
                                        End If
                                        If CurrentLine(3).Trim.ToUpper = "NEW" Then
                                            'Since VB.NET allows "dim var as double = 5.0", we must look at what is in the next array
                                            If Not CurrentLine.GetUpperBound(0) < 4 Then
                                                ' Example: "Dim sb As New StringBuilder(16)" gives
                                                ' the type "StringBuilder". With only four words, as
                                                ' in "Dim x As New", sType stays "" and the line
                                                ' adds nothing.
                                                sDatum = CurrentLine(4).Trim
                                                If InStr(sDatum, "(") > 0 Then
                                                    sDatum = sDatum.Substring(0, InStr(sDatum, "(") - 1)
                                                    sType = sDatum
                                                Else
                                                    sType = sDatum
                                                End If
                                            End If
                                        Else
                                            ' Anything after the fourth word is ignored, so "Dim x
                                            ' As Double = 5.0" gives "Double".
                                            sType = CurrentLine(3).Trim
                                        End If

                                        If sVar <> "" And sType <> "" Then
                                            sDatum = sVar & "," & sType
                                            l.Add(sDatum)
                                        End If

                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                ' Earlier code variables are removed only after the whole text has been scanned
                ' and before the new ones are added, so each parse replaces the last one's set.
                ' FIELD-type parses leave them in place.
                If m_ThreadVISType = Method.VISTYPE_CODEVAR Then
                    Call MethodList.RemoveCodeVars(False)
                End If
                Dim v As String
                Dim a() As String
                If Not l Is Nothing Then
                    For Each v In l
                        a = v.Split(","c)
                        ' A record splits into exactly two parts only when neither name nor type
                        ' contains a comma; any other record is skipped.
                        If a.GetUpperBound(0) = 1 Then
                            ' CreateCodeVar rethrows its errors, so a failure here ends the loop
                            ' and leaves the variables already created in place.
                            Call CreateCodeVar(a(0), a(1), m_ThreadVISType)
                        End If
                    Next
                End If

            Catch ex As Exception
            Finally
                l = Nothing
            End Try

        End Sub

#End Region

    End Class

#End Region

End Namespace
