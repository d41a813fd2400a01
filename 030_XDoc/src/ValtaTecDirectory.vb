' Builds in-memory trees of ValtaTecDirectoryNode objects from a folder on disk, either folders
' only or folders plus files matched by the instance's search pattern. Such a tree is then handed
' to XML text, a DevExpress TreeList, a WinForms ListView, a DataTable or a file copy. Each node
' carries its full path, a RelativePath made by removing the start folder's path text, a Directory
' or File type, display names and a last-write time. The search pattern is the only state, and it
' is read when file listings are taken, so set it before a tree is built. Path-string helpers,
' folder create, remove and rename wrappers and SharpZipLib archive builders stand beside this and
' share nothing with it.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports ICSharpCode.SharpZipLib.Zip 'Implicit project
Imports System.Xml
Imports System.Xml.Serialization


''' <summary>
''' Apart from the search pattern, every method works only from its arguments and the file system.
''' </summary>
Public Class ValtaTecDirectory

#Region "Class Constants and Enums"

    ''' <summary>
    ''' Shell flags for SHGetFileInfo: SHGFI_ICON asks for an icon handle in hIcon, and adding
    ''' SHGFI_SMALLICON picks the small size. SHGFI_LARGEICON is zero, so passing SHGFI_ICON alone
    ''' already yields the large icon.
    ''' </summary>
    Const SHGFI_ICON As Integer = &H100
    Const SHGFI_SMALLICON As Integer = &H1
    Const SHGFI_LARGEICON As Integer = &H0

#End Region

#Region "Private/Protected members"
    Private nIndex As Integer = 0

    ''' <summary>
    ''' File mask handed to DirectoryInfo.GetFiles when file nodes are built; "*.*" takes every
    ''' file. Folders are never filtered by it, so a pattern such as "*.xml" still keeps every
    ''' subfolder in the tree, empty ones included.
    ''' </summary>
    Private m_FileSearchPattern As String = "*.*"

#End Region

#Region "Public Structures and Enums"
    ''' <summary>
    ''' Managed mirror of the shell's file-info record that SHGetFileInfo fills in. The fields must
    ''' keep this order and these sizes because the structure is marshaled field by field; only
    ''' hIcon is read afterwards.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        ''' <summary>
        ''' ByValTStr marshals a fixed in-place buffer of 260 characters, the shell's path length
        ''' limit; the 80 below is the size of the type-name buffer.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure


#End Region

#Region "Win32 Imports, Constants and Classes"

    ''' <summary>
    ''' Declare Auto lets the runtime choose the ANSI or Unicode entry point to match the
    ''' structure's string marshaling. psfi is ByRef, so the shell writes its results straight into
    ''' the caller's variable.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
            ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
            ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

#End Region

    Public Sub New()

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Read at listing time by GetDirectoryTreeNodesAndFiles and its recursive walk, so a new value
    ''' affects only trees built after it is set. CopyFiles builds its tree on a fresh instance and
    ''' so always uses "*.*".
    ''' </summary>
    Public Property SearchPattern() As String
        Set(ByVal Value As String)
            m_FileSearchPattern = Value
        End Set
        Get
            Return m_FileSearchPattern
        End Get
    End Property

#End Region

#Region "Serialization of a Tree Node down to an XML string"
    ''' <summary>
    ''' Runs SerializeToMemoryStream and then MemoryStreamToText, which rewinds the stream before
    ''' reading, so the result is the whole XML document decoded as UTF-8 text. Serializer errors
    ''' are rethrown by the first call and reach the caller.
    ''' </summary>
    Public Function SerializeToXMLText(ByVal BSDirNode As ValtaTecDirectoryNode) As String
        Dim result As String = ""
        Dim retstring As String = ""
        Dim m As MemoryStream

        m = SerializeToMemoryStream(BSDirNode)
        If Not m Is Nothing Then
            retstring = MemoryStreamToText(m)
        Else
            retstring = ""
        End If
        result = retstring
        Return result
    End Function

    ''' <summary>
    ''' Reverse of SerializeToXMLText: the text becomes a fresh stream at position zero and is
    ''' handed to DeserializeFromMemoryStream. A Nothing text makes Encoding.GetBytes throw. XML
    ''' that is malformed, or is not a ValtaTecDirectoryNode, throws from the serializer.
    ''' </summary>
    Public Function DeserializeFromXMLText(ByVal TextString As String) As ValtaTecDirectoryNode
        Dim result As String = ""
        Dim retstring As String = ""
        Dim mstream As MemoryStream
        Dim bsdirNode As ValtaTecDirectoryNode

        result = TextString
        mstream = MemoryStreamFromText(result)
        If Not mstream Is Nothing Then
            bsdirNode = DeserializeFromMemoryStream(mstream)
        Else
            bsdirNode = Nothing
        End If


        Return bsdirNode
    End Function

    ''' <summary>
    ''' The returned stream is left positioned after the last written byte. MemoryStreamToText
    ''' rewinds on its own, but a caller that passes this stream straight to
    ''' DeserializeFromMemoryStream must set Position to 0 first, or the reader sees no data.
    ''' </summary>
    Public Function SerializeToMemoryStream(ByVal BSDirNode As ValtaTecDirectoryNode) As System.IO.MemoryStream
        Dim ms As MemoryStream
        Dim ser As System.Xml.Serialization.XmlSerializer
        Try
            ms = New System.IO.MemoryStream
            ser = New System.Xml.Serialization.XmlSerializer(GetType(ValtaTecDirectoryNode))
            ser.Serialize(ms, BSDirNode)
        Catch exErr As Exception
            ms = Nothing
            Throw exErr
        Finally
            ser = Nothing
        End Try

        Return ms
    End Function

    ''' <summary>
    ''' Reads from the stream's current position, not from its start; streams made by
    ''' MemoryStreamFromText already sit at zero. Errors are rethrown to the caller after the local
    ''' result is cleared.
    ''' </summary>
    Public Function DeserializeFromMemoryStream(ByVal ms As MemoryStream) As ValtaTecDirectoryNode
        Dim ser As System.Xml.Serialization.XmlSerializer
        Dim bsDirNode As ValtaTecDirectoryNode
        Try
            ser = New System.Xml.Serialization.XmlSerializer(GetType(ValtaTecDirectoryNode))
            ' Deserialize returns Object, so this assignment relies on an implicit narrowing
            ' conversion to ValtaTecDirectoryNode.
            bsDirNode = ser.Deserialize(ms)
        Catch exErr As Exception
            bsDirNode = Nothing
            Throw exErr
        Finally
            ser = Nothing
        End Try

        Return bsDirNode
    End Function

    ''' <summary>
    ''' Ignores where the caller left the stream: it rewinds to 0 and reads Length bytes, so the
    ''' text is the same whether or not the stream was read before.
    ''' </summary>
    Public Function MemoryStreamToText(ByVal ms As MemoryStream) As String
        Dim byt() As Byte
        Dim result As String = ""
        If ms Is Nothing Then
            Return ""
        End If
        ' Upper bound is Length - 1, so a 5-byte stream gives indexes 0 to 4. An empty stream
        ' gives ReDim byt(-1), a zero-length array, and the result "".
        ReDim byt(ms.Length - 1)
        ms.Position = 0
        ms.Read(byt, 0, ms.Length)
        result = System.Text.Encoding.UTF8.GetString(byt)
        Return result
    End Function

    ''' <summary>
    ''' Wraps the UTF-8 bytes in a MemoryStream over that array at position 0, so the stream is
    ''' ready to read without rewinding and cannot grow.
    ''' </summary>
    Public Function MemoryStreamFromText(ByVal TextString As String) As MemoryStream
        Dim byt() As Byte
        Dim ms As MemoryStream

        byt = System.Text.Encoding.UTF8.GetBytes(TextString)
        ms = New MemoryStream(byt)

        Return ms
    End Function

    ''' <summary>
    ''' Builds Directory nodes only: the root describes the start folder, and RecurseSubDirsOnly
    ''' attaches every readable subfolder below it depth first. No error reaches the caller; a
    ''' failure leaves whatever part of the tree was already built.
    ''' </summary>
    Public Function GetDirectoryTreeNodes(ByVal StartingDirectory As String) As ValtaTecDirectoryNode
        'Returns a Treenode hiearchy styled after directories on disk (only)
        ' The folder is read by the path as given: a trimmed drive root "C:" would name the
        ' drive's current folder.
        Dim ListDirectory As String = StartingDirectory
        ' Only StartingDirectory loses its trailing backslash. It becomes the root FullPath and
        ' the text removed from each descendant path to form RelativePath, while ListDirectory
        ' keeps the path as given for disk reads. With "C:\Data\", the root FullPath is "C:\Data"
        ' and subfolder "C:\Data\A" gets RelativePath "\A".
        If Not StartingDirectory Is Nothing Then
            If StartingDirectory.EndsWith("\") Then
                If StartingDirectory.Length > 0 Then
                    StartingDirectory = StartingDirectory.Substring(0, StartingDirectory.Length - 1)
                End If
            End If
        End If
        Dim diBase As System.IO.DirectoryInfo
        ' Inside this method, Directory names this local node and hides System.IO.Directory.
        Dim Directory As New ValtaTecDirectoryNode

        Try
            ' DirectoryInfo does not check that the folder exists. A Nothing or malformed path
            ' throws here, the catch below swallows it, and the caller receives a bare new node
            ' with none of the fields below set.
            diBase = New System.IO.DirectoryInfo(ListDirectory)
            Directory.FullPath = StartingDirectory
            Directory.RelativePath = "\"
            Directory.Type = ValtaTecDirectoryNode.NodeTypes.Directory
            ' Name comes from the untrimmed path: "C:\Data\" gives "Data", and a drive root "C:\"
            ' gives "Root [C:]".
            Directory.Name = ExtractDirectoryName(ListDirectory)
            Directory.DateStamp = diBase.LastWriteTime

            ' Start building subdirectory nodes (recursively)
            RecurseSubDirsOnly(Directory, ListDirectory, StartingDirectory)
        Catch ex As Exception
            'do nothing
        End Try

        Return Directory
    End Function

    ''' <summary>
    ''' Same root and subfolder walk as GetDirectoryTreeNodes, but RecurseSubDirs also attaches
    ''' files. This method then appends the start folder's own files to the root, so only the root
    ''' lists its subfolders before its files.
    ''' </summary>
    Public Function GetDirectoryTreeNodesAndFiles(ByVal StartingDirectory As String) As ValtaTecDirectoryNode
        'Returns a Treenode hiearchy styled after directories and files on disk
        Dim strTempGetDir As String = ""
        ' The folder is read by the path as given: a trimmed drive root "C:" would name the
        ' drive's current folder.
        Dim ListDirectory As String = StartingDirectory
        If Not StartingDirectory Is Nothing Then
            If StartingDirectory.EndsWith("\") Then
                If StartingDirectory.Length > 0 Then
                    StartingDirectory = StartingDirectory.Substring(0, StartingDirectory.Length - 1)
                End If
            End If
        End If
        Dim diBase As System.IO.DirectoryInfo
        Dim Directory As New ValtaTecDirectoryNode

        Try
            diBase = New System.IO.DirectoryInfo(ListDirectory)
            Directory.FullPath = StartingDirectory
            Directory.RelativePath = "\"
            Directory.Type = ValtaTecDirectoryNode.NodeTypes.Directory
            Directory.Name = ExtractDirectoryName(ListDirectory)
            Directory.DateStamp = diBase.LastWriteTime

            ' Start building subdirectory nodes (recursively)
            RecurseSubDirs(Directory, ListDirectory, StartingDirectory)

            ' Now add in the files in the starting directory as nodes
            Dim di As System.IO.DirectoryInfo
            Dim fi() As System.IO.FileInfo
            di = New System.IO.DirectoryInfo(ListDirectory)
            ' Uses the instance's search pattern. If listing the start folder fails, the exception
            ' leaves for the outer catch, so the root keeps its subfolders and gets no files.
            fi = di.GetFiles(m_FileSearchPattern)
            Dim I As Integer
            If Not fi Is Nothing Then
                For I = 0 To fi.Length - 1
                    Dim FileNode As New ValtaTecDirectoryNode
                    FileNode.Type = ValtaTecDirectoryNode.NodeTypes.File
                    FileNode.FullPath = fi(I).FullName
                    'NOTE full path includes file spec but we only want the directory...
                    'so extract last \ before filespec, then store in Node.Relative path
                    strTempGetDir = fi(I).Directory.FullName
                    ' Forces a trailing backslash so that a root-level file's RelativePath is "\"
                    ' once the start path is removed: "C:\Data" plus "\" gives "C:\Data\", which
                    ' becomes "\". For a drive root, "C:\" already ends in a backslash, and
                    ' removing the trimmed "C:" also leaves "\".
                    If strTempGetDir.Chars(strTempGetDir.Length - 1) <> "\" Then
                        strTempGetDir = strTempGetDir & "\"
                    End If
                    FileNode.RelativePath = strTempGetDir.Replace(StartingDirectory, "")
                    FileNode.FileName = System.IO.Path.GetFileName(fi(I).FullName)
                    FileNode.Extension = System.IO.Path.GetExtension(fi(I).FullName)
                    FileNode.Name = System.IO.Path.GetFileNameWithoutExtension(fi(I).FullName)
                    FileNode.DateStamp = fi(I).LastWriteTime
                    Directory.Nodes.Add(FileNode)
                Next
            End If
        Catch ex As Exception
            'do nothing
        End Try

        Return Directory
    End Function

    ''' <summary>
    ''' Depth first: each subfolder node is attached to curNode before its own children are built,
    ''' so Nodes keeps GetDirectories order at every level. Each call catches its own errors, so a
    ''' folder whose subfolders cannot be listed keeps its node with no children, and the parent's
    ''' loop goes on with the next sibling.
    ''' </summary>
    Private Sub RecurseSubDirsOnly(ByRef curNode As ValtaTecDirectoryNode, ByVal StartingDirectory As String, ByVal OriginalStartingDirectory As String)
        Dim diBase As System.IO.DirectoryInfo
        Dim diSub() As System.IO.DirectoryInfo
        Dim SubBSDirNode As ValtaTecDirectoryNode
        Try
            Dim I As Integer

            diBase = New System.IO.DirectoryInfo(StartingDirectory)
            diSub = diBase.GetDirectories()

            For I = 0 To diSub.Length - 1
                SubBSDirNode = New ValtaTecDirectoryNode
                SubBSDirNode.FullPath = diSub(I).FullName
                ' OriginalStartingDirectory has no trailing backslash, so the relative path keeps
                ' its leading one: "C:\Data\A\B" with start "C:\Data" gives "\A\B".
                SubBSDirNode.RelativePath = diSub(I).FullName.Replace(OriginalStartingDirectory, "")
                SubBSDirNode.Type = ValtaTecDirectoryNode.NodeTypes.Directory
                SubBSDirNode.Name = ExtractDirectoryName(diSub(I).FullName)
                SubBSDirNode.DateStamp = diSub(I).LastWriteTime

                curNode.Nodes.Add(SubBSDirNode)
                RecurseSubDirsOnly(SubBSDirNode, diSub(I).FullName, OriginalStartingDirectory)
            Next

        Catch ex As Exception
            SubBSDirNode = Nothing
        Finally
            diBase = Nothing
            diSub = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Walks one level and recurses depth first. Each subfolder node gets its own files first
    ''' and then its subfolders, so below the root every folder lists files before subfolders.
    ''' A subfolder whose files cannot be listed stays in the tree without them.
    ''' </summary>
    Private Sub RecurseSubDirs(ByRef curNode As ValtaTecDirectoryNode, ByVal StartingDirectory As String, ByVal OriginalStartingDirectory As String)
        Dim strTempGetDir As String = ""
        Dim diBase As System.IO.DirectoryInfo
        Dim diSub() As System.IO.DirectoryInfo
        Dim SubBSDirNode As ValtaTecDirectoryNode
        Try


            Dim I As Integer
            Dim J As Integer
            Dim fi() As System.IO.FileInfo

            diBase = New System.IO.DirectoryInfo(StartingDirectory)
            ' An unreadable folder throws here, and the outer catch leaves curNode without
            ' subfolder nodes. The files of a subfolder are attached by its parent's loop before
            ' this call, so they stay.
            diSub = diBase.GetDirectories()


            For I = 0 To diSub.Length - 1
                SubBSDirNode = New ValtaTecDirectoryNode
                SubBSDirNode.FullPath = diSub(I).FullName
                SubBSDirNode.RelativePath = diSub(I).FullName.Replace(OriginalStartingDirectory, "")
                SubBSDirNode.Type = ValtaTecDirectoryNode.NodeTypes.Directory
                SubBSDirNode.Name = ExtractDirectoryName(diSub(I).FullName)
                SubBSDirNode.DateStamp = diSub(I).LastWriteTime

                curNode.Nodes.Add(SubBSDirNode)

                ' Now add the files to the subdirectory nodes (a subfolder whose files cannot be
                ' listed keeps no files, and the walk goes on with its siblings)
                Try
                    fi = diSub(I).GetFiles(m_FileSearchPattern)
                Catch ex As Exception
                    fi = Nothing
                End Try
                ' fi is set on every pass by either the Try or the Catch, so a failed listing
                ' never reuses the previous sibling's files.
                If Not fi Is Nothing Then
                    For J = 0 To fi.Length - 1
                        Dim FileNode As New ValtaTecDirectoryNode
                        FileNode.Type = ValtaTecDirectoryNode.NodeTypes.File
                        FileNode.FullPath = fi(J).FullName

                        'NOTE full path includes file spec but we only want the directory...
                        'so extract last \ before filespec, then store in Node.Relative path
                        strTempGetDir = fi(J).Directory.FullName
                        If strTempGetDir.Chars(strTempGetDir.Length - 1) <> "\" Then
                            strTempGetDir = strTempGetDir & "\"
                        End If
                        ' File nodes keep a trailing backslash that folder nodes lack: a file in
                        ' "C:\Data\A" gets RelativePath "\A\", while the folder node itself has
                        ' "\A".
                        FileNode.RelativePath = strTempGetDir.Replace(OriginalStartingDirectory, "")
                        FileNode.FileName = System.IO.Path.GetFileName(fi(J).FullName)
                        FileNode.Extension = System.IO.Path.GetExtension(fi(J).FullName)
                        FileNode.Name = System.IO.Path.GetFileNameWithoutExtension(fi(J).FullName)
                        FileNode.DateStamp = fi(J).LastWriteTime
                        SubBSDirNode.Nodes.Add(FileNode)
                    Next
                End If

                'Start the recursion
                RecurseSubDirs(SubBSDirNode, diSub(I).FullName, OriginalStartingDirectory)
            Next

        Catch ex As Exception
            SubBSDirNode = Nothing
        Finally
            diBase = Nothing
            diSub = Nothing
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Copies every file under FromDir to the path made by swapping the SrcParentPath text for
    ''' DestParentPath in the source path, overwriting existing files. With SrcParentPath "C:\Src"
    ''' and DestParentPath "D:\Dst", "C:\Src\x\f.txt" goes to "D:\Dst\x\f.txt". Destination folders
    ''' are made only when a file lands in them, so folders holding no files are not recreated. Copy
    ''' and folder-creation errors reach the caller.
    ''' </summary>
    Public Sub CopyFiles(ByVal FromDir As String, ByVal ToDir As String, ByVal SrcParentPath As String, ByVal DestParentPath As String)
        Dim strTemp As String = ""
        Dim strTempDir As String = ""
        Dim strTempPath As String = ""

        ' Both parent paths gain a trailing backslash so the swap keeps folder boundaries. An
        ' empty parent path makes Chars(-1) throw before anything is copied.
        If SrcParentPath.Chars(SrcParentPath.Length - 1) <> "\" Then
            SrcParentPath = SrcParentPath & "\"
        End If
        If DestParentPath.Chars(DestParentPath.Length - 1) <> "\" Then
            DestParentPath = DestParentPath & "\"
        End If

        ' A source folder that cannot be read throws here, as the tree below would be empty
        System.IO.Directory.GetFileSystemEntries(FromDir)

        'Get full list of files and paths to copy
        Dim bsDirObj As New ValtaTecDirectory()
        Dim bsDirNode As ValtaTecDirectoryNode
        ' A fresh instance is used, so the tree lists every file with the default "*.*" pattern,
        ' whatever this instance's SearchPattern holds.
        bsDirNode = bsDirObj.GetDirectoryTreeNodesAndFiles(FromDir)

        'For each Directory, create the destination directory (from toDir on over)
        'For each File, copy it to corresponding location with destination path
        Dim BsSubNode As ValtaTecDirectoryNode
        Dim fi As System.IO.FileInfo
        ' Only the top level of the built tree is walked. Subfolders are handled by calling
        ' CopyFiles again, which rebuilds the tree for that folder.
        For Each BsSubNode In bsDirNode.Nodes
            If BsSubNode.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
                strTemp = BsSubNode.FullPath.Replace(SrcParentPath, DestParentPath)
                If strTemp.Chars(strTemp.Length - 1) <> "\" Then
                    strTemp = strTemp & "\"
                End If
                ' The recursive call rebuilds and walks the tree of that subfolder, so nested
                ' files are reached one level per call; the deeper nodes already in bsDirNode are
                ' not used.
                CopyFiles(BsSubNode.FullPath, strTemp, SrcParentPath, DestParentPath)
            End If

            If BsSubNode.Type = ValtaTecDirectoryNode.NodeTypes.File Then
                strTemp = BsSubNode.FullPath.Replace(SrcParentPath, DestParentPath)
                fi = New System.IO.FileInfo(strTemp)
                strTempDir = fi.Directory.FullName
                ' Directory.CreateDirectory also builds any missing parent folders, so one call
                ' makes the whole destination chain.
                If Not System.IO.Directory.Exists(strTempDir) Then
                    System.IO.Directory.CreateDirectory(strTempDir)
                End If
                'NOTE CANNOT COPY -> DESTINATION FILE ALREADY EXISTS-> assume it exists and overwrite
                System.IO.File.Copy(BsSubNode.FullPath, strTemp, True)
            End If
        Next
    End Sub


#Region "Path Parsing Functions"

    ''' <summary>
    ''' Returns the last path segment. "C:\Data\Sub\" is trimmed to "C:\Data\Sub" and gives "Sub".
    ''' "C:\" becomes "C:", a one-element split, and gives "Root [C:]", while "\" becomes "" and
    ''' gives "Root []". A string without any backslash, such as "Data", gives "".
    ''' </summary>
    Public Function ExtractDirectoryName(ByVal FullPath As String) As String
        Dim sTemp As String = ""
        If FullPath Is Nothing Then
            Return ""
        End If
        If FullPath.Length = 0 Then
            Return ""
        End If
        If InStr(FullPath, "\") = 0 Then
            Return ""   'Not a full directory path
        End If
        sTemp = FullPath.Trim
        If sTemp.Chars(sTemp.Length - 1) = "\" Then
            sTemp = sTemp.Substring(0, sTemp.Length - 1)
        End If
        ' Split always returns at least one element, so the two branches below cover every case.
        Dim array() As String = sTemp.Split("\"c)
        If array.GetUpperBound(0) > 0 Then
            sTemp = array(array.GetUpperBound(0))
        ElseIf array.GetUpperBound(0) = 0 Then
            'RETURN A ROOT STRING
            sTemp = "Root [" & array(0) & "]"
        End If
        Return sTemp
    End Function

    ''' <summary>
    ''' Returns everything up to and including the last backslash, found by scanning from the end:
    ''' "C:\A\f.txt" has its last backslash at index 4 and gives "C:\A\". Nothing gives "\".
    ''' </summary>
    Public Function ExtractPath(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then
            Return "\"  'Return a root directory
        End If
        Dim sTemp As String = FullPathAndName
        Dim I As Integer
        Dim iSlashLoc As Integer
        For I = sTemp.Length - 1 To 0 Step -1
            If sTemp.Chars(I) = "\" Then
                iSlashLoc = I
                Exit For
            End If
        Next
        sTemp = sTemp.Substring(0, iSlashLoc + 1)
        Return sTemp
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, found by scanning from the end: "C:\A\f.txt"
    ''' gives "f.txt", and "C:\A\" gives "". Exceptions are turned into "".
    ''' </summary>
    Public Function ExtractFileName(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then
            Return ""
        End If
        If FullPathAndName Is "" Then
            Return ""
        End If
        Try
            Dim sTemp As String
            Dim I As Integer
            Dim J As Integer = InStr(FullPathAndName, ".")
            Dim iSlashLoc As Integer
            sTemp = FullPathAndName
            For I = sTemp.Length - 1 To 0 Step -1
                If sTemp.Chars(I) = "\" Then
                    iSlashLoc = I
                    Exit For
                End If
            Next
            sTemp = FullPathAndName.Substring(iSlashLoc + 1)
            Return sTemp
        Catch ex As Exception
            Return ""   'unknown
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Ends the name at the last "." in the whole string, so "C:\A\f.tar.gz"
    ''' gives "f.tar". The example "C:\A\f.txt" has the slash at index 4 and J = 7, which is
    ''' 1-based, so Substring(5, 1) gives "f". A dot earlier in the path makes the length
    ''' negative, and the catch then returns "".
    ''' </summary>
    Public Function ExtractFileNameNoExt(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then
            Return ""
        End If
        If FullPathAndName Is "" Then
            Return ""
        End If
        Try
            Dim sTemp As String
            Dim I As Integer
            Dim J As Integer = InStrRev(FullPathAndName, ".")
            Dim iSlashLoc As Integer
            sTemp = FullPathAndName
            For I = sTemp.Length - 1 To 0 Step -1
                If sTemp.Chars(I) = "\" Then
                    iSlashLoc = I
                    Exit For
                End If
            Next
            sTemp = FullPathAndName.Substring(iSlashLoc + 1, J - 1 - (iSlashLoc + 1))
            Return sTemp
        Catch ex As Exception
            Return ""   'unknown
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Returns the text from the first dot to the end, found with the 1-based InStr: "f.txt" has J
    ''' = 2 and Substring(1) gives ".txt", and "f.tar.gz" gives ".tar.gz". With no dot, J = 0,
    ''' Substring(-1) throws, and the catch returns "".
    ''' </summary>
    Public Function ExtractFileExt(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then
            Return ""
        End If
        If FullPathAndName Is "" Then
            Return ""
        End If
        Try
            Dim sTemp As String
            Dim J As Integer = InStr(FullPathAndName, ".")
            sTemp = FullPathAndName.Substring(J - 1)
            Return sTemp
        Catch ex As Exception
            Return ""   'unknown
        Finally

        End Try


    End Function

#End Region
#Region "File and Folder Manipulation"
    ''' <summary>
    ''' Returns True on success and otherwise throws, so False never reaches a caller. BasePath must
    ''' already exist. FolderName may hold several levels such as "A\B", since CreateDirectory makes
    ''' every missing level and does nothing if the folder is already there.
    ''' </summary>
    Public Function CreateFolder(ByVal BasePath As String, ByVal FolderName As String) As Boolean
        CreateFolder = True
        Try
            If Directory.Exists(BasePath) Then
                If BasePath.Chars(BasePath.Length - 1) <> "\" Then
                    BasePath = BasePath & "\"
                End If
                Directory.CreateDirectory(BasePath & FolderName)
            Else
                CreateFolder = False
                Throw New Exception("Base directory does not exist [" & BasePath & "]")
            End If
        Catch ex As Exception
            CreateFolder = False
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Deletes the folder only when it has neither subfolders nor files. GetUpperBound(0) of an
    ''' empty array is -1, so any entry makes this throw. A path that does not exist is left alone
    ''' and True is returned; errors reach the caller.
    ''' </summary>
    Public Function RemoveFolder(ByVal FolderPathToRemove As String) As Boolean
        Dim tDirInfo As System.IO.DirectoryInfo
        Dim tDirs() As System.IO.DirectoryInfo
        Dim tFiles() As System.IO.FileInfo
        RemoveFolder = True
        Try
            If Directory.Exists(FolderPathToRemove) Then
                tDirInfo = New System.IO.DirectoryInfo(FolderPathToRemove)
                tDirs = tDirInfo.GetDirectories()
                tFiles = tDirInfo.GetFiles()
                If tDirs.GetUpperBound(0) >= 0 Or tFiles.GetUpperBound(0) >= 0 Then
                    RemoveFolder = False
                    Throw New Exception("Directory must be empty")
                Else
                    Directory.Delete(FolderPathToRemove)
                End If
            End If

        Catch ex As Exception
            RemoveFolder = False
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Both names are relative to BasePath: with "C:\A", "Old" and "New", "C:\A\Old" is moved to
    ''' "C:\A\New". Directory.Move throws if the target exists. That, a missing source and an empty
    ''' BasePath (Chars(-1)) all reach the caller as exceptions.
    ''' </summary>
    Public Function RenameFolder(ByVal BasePath As String, ByVal FolderToRename As String, ByVal NewName As String) As Boolean
        RenameFolder = True
        Try
            If BasePath.Chars(BasePath.Length - 1) <> "\" Then
                BasePath = BasePath & "\"
            End If
            If Directory.Exists(BasePath & FolderToRename) Then
                Directory.Move(BasePath & FolderToRename, BasePath & NewName)
            Else
                RenameFolder = False
                Throw New Exception("Folder does not exist [" & BasePath & FolderToRename & "]")
            End If
        Catch ex As Exception
            RenameFolder = False
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Replaces the control's contents with one root row captioned WorldOrQueries and tagged with
    ''' DirTree itself, then adds the tree below it. The root is expanded and the top-level rows are
    ''' collapsed. With FoldersOnly, file nodes are skipped at every depth.
    ''' </summary>
    Public Sub LoadTreeFromBSN(ByRef wTree As TreeList, ByVal DirTree As ValtaTecDirectoryNode, ByVal FoldersOnly As Boolean, ByVal WorldOrQueries As String)
        'Setup the tree control
        wTree.Nodes.Clear()
        'Recursively add the base nodes and subnodes to the tree
        Dim nodeAdded As TreeListNode
        Dim newNode As TreeListNode
        Dim BSN As ValtaTecDirectoryNode
        ' A Nothing parent makes a top-level row; the object array holds the first column's value.
        newNode = wTree.AppendNode(New Object() {WorldOrQueries}, Nothing)
        newNode.Tag = DirTree
        newNode.StateImageIndex = 0
        newNode.Expanded = True
        For Each BSN In DirTree.Nodes
            If FoldersOnly Then
                If BSN.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
                    nodeAdded = AddTreeNodeFromBSN(wTree, BSN, newNode, WorldOrQueries)
                    nodeAdded.Expanded = False
                    LoadTreeFromBSNRecursively(wTree, nodeAdded, BSN, FoldersOnly, WorldOrQueries)
                End If
            Else
                nodeAdded = AddTreeNodeFromBSN(wTree, BSN, newNode, WorldOrQueries)
                nodeAdded.Expanded = False
                LoadTreeFromBSNRecursively(wTree, nodeAdded, BSN, FoldersOnly, WorldOrQueries)
            End If

        Next

    End Sub


    ''' <summary>
    ''' Adds WorldNode's children under StartingNode and descends only into nodes that have
    ''' children. Expanded is not set on rows below the top level.
    ''' </summary>
    Private Sub LoadTreeFromBSNRecursively(ByRef wTree As TreeList, ByVal StartingNode As TreeListNode, ByVal WorldNode As ValtaTecDirectoryNode, ByVal FoldersOnly As Boolean, ByVal WorldOrQueries As String)
        Dim BSN As ValtaTecDirectoryNode
        Dim newNodeAdded As TreeListNode
        For Each BSN In WorldNode.Nodes
            If FoldersOnly Then
                If BSN.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
                    newNodeAdded = AddTreeNodeFromBSN(wTree, BSN, StartingNode, WorldOrQueries)
                    If BSN.Nodes.Count > 0 Then
                        LoadTreeFromBSNRecursively(wTree, newNodeAdded, BSN, FoldersOnly, WorldOrQueries)
                    End If
                End If
            Else
                newNodeAdded = AddTreeNodeFromBSN(wTree, BSN, StartingNode, WorldOrQueries)
                If BSN.Nodes.Count > 0 Then
                    LoadTreeFromBSNRecursively(wTree, newNodeAdded, BSN, FoldersOnly, WorldOrQueries)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Folder rows show Name with state image 0. File rows show FileName, extension included, with
    ''' state image 3 when WorldOrQueries is "QUERIES" or "QUERY" in any letter case, and 2
    ''' otherwise. Every row's Tag holds its node. A Nothing WorldOrQueries throws on ToUpper, but
    ''' only for file rows.
    ''' </summary>
    Private Function AddTreeNodeFromBSN(ByRef wTree As TreeList, ByVal DirNode As ValtaTecDirectoryNode, ByVal ParentNode As TreeListNode, ByVal WorldOrQueries As String) As TreeListNode
        Dim newNode As TreeListNode

        If DirNode.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
            'new world going to create only has 1 node
            newNode = wTree.AppendNode(New Object() {DirNode.Name}, ParentNode)
            newNode.Tag = DirNode
            newNode.StateImageIndex = 0
        Else
            newNode = wTree.AppendNode(New Object() {DirNode.FileName}, ParentNode)
            newNode.Tag = DirNode
            If WorldOrQueries.ToUpper = "WORLD" Then
                newNode.StateImageIndex = 2
            Else
                If WorldOrQueries.ToUpper = "QUERIES" Then
                    newNode.StateImageIndex = 3
                Else
                    If WorldOrQueries.ToUpper = "QUERY" Then
                        newNode.StateImageIndex = 3
                    Else
                        If WorldOrQueries.ToUpper = "FORECAST" Then
                            newNode.StateImageIndex = 2
                        Else
                            newNode.StateImageIndex = 2
                        End If
                    End If
                End If
            End If
        End If


        Return newNode

    End Function

    ''' <summary>
    ''' Fills the list with folders first and then files, folders sorted by Name and files by
    ''' FileName (so "a.doc" and "a.txt", which share the Name "a", both show) through a
    ''' SortedList. Returns the number of file nodes only; folders are not counted.
    ''' </summary>
    Public Function LoadListViewFromBSN(ByRef listViewControl As ListView, _
                                  ByVal DirectoryNode As ValtaTecDirectoryNode, _
                                  ByVal Type As String) As Integer
        Dim nodeMax As Integer = 0
        Dim newNode As ListViewItem = Nothing
        Dim newNodes() As ListViewItem = Nothing
        Dim newColumnHeader As ColumnHeader
        If Not listViewControl Is Nothing Then
            Try
                ' EndUpdate sits in the Finally, so this BeginUpdate is balanced even when filling
                ' fails.
                listViewControl.BeginUpdate()
                listViewControl.Items.Clear()
                listViewControl.Columns.Clear()
                newColumnHeader = New ColumnHeader
                newColumnHeader.Text = "Name"
                newColumnHeader.Width = 200
                newColumnHeader.TextAlign = HorizontalAlignment.Left
                listViewControl.Columns.Add(newColumnHeader)
                newColumnHeader = New ColumnHeader
                newColumnHeader.Text = "Type"
                newColumnHeader.Width = 70
                newColumnHeader.TextAlign = HorizontalAlignment.Left
                listViewControl.Columns.Add(newColumnHeader)
                newColumnHeader = New ColumnHeader
                newColumnHeader.Text = "Last Updated"
                newColumnHeader.Width = 150
                newColumnHeader.TextAlign = HorizontalAlignment.Left
                listViewControl.Columns.Add(newColumnHeader)


                Dim nodeCounter As Integer = 0
                ' SortedList orders keys with the default culture-aware comparer and throws on a
                ' duplicate key. Such a throw lands in the empty catch, and because items are only
                ' added at the end, the list then stays empty apart from its columns.
                Dim hList As New SortedList()
                Dim BSN As ValtaTecDirectoryNode

                'NOW DO ALL THE FOLDERS IN ---- ALPHABETICAL ORDER
                For Each BSN In DirectoryNode.Nodes
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
                        hList.Add(BSN.Name, BSN)
                    End If
                Next

                For Each BSN In hList.Values
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
                        newNode = New ListViewItem(BSN.Name, 0)
                        '(imagelist index)                            
                        newNode.SubItems.Add("Folder")
                        newNode.SubItems.Add(BSN.DateStamp.ToShortDateString & " " & BSN.DateStamp.ToShortTimeString)
                        newNode.UseItemStyleForSubItems = False
                        newNode.Tag = BSN
                        ' Items are gathered in this array and handed to the control once, through
                        ' AddRange, after both loops finish.
                        ReDim Preserve newNodes(nodeCounter)
                        newNodes(nodeCounter) = newNode
                        nodeCounter += 1
                    End If
                Next

                'NOW DO ALl THE FILES IN --- ALPHABETICAL ORDER
                hList = New SortedList
                For Each BSN In DirectoryNode.Nodes
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.File Then
                        hList.Add(BSN.FileName, BSN)
                        ' The return value counts files here, before any item is built. With at
                        ' least one file, a Nothing Type throws on ToUpper in the next loop: the
                        ' list shows nothing, yet the method still returns this count.
                        nodeMax += 1
                    End If

                Next

                For Each BSN In hList.Values
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.File Then
                        ' The second argument of ListViewItem is the image index. "WORLD" and
                        ' "QUERIES" show FileName with its extension, and every other type shows
                        ' Name without it. "FILES" takes a per-extension icon index from
                        ' SetupAssociatedFileIcons.
                        Select Case Type.ToUpper
                            Case "WORLD"
                                newNode = New ListViewItem(BSN.FileName, 2)
                                '(imagelist index)                                    
                                newNode.SubItems.Add("World")

                            Case "QUERIES"
                                newNode = New ListViewItem(BSN.FileName, 3)
                                '(imagelist index)
                                newNode.SubItems.Add("Query")

                            Case "PERFORMANCEBOOKS"
                                newNode = New ListViewItem(BSN.Name, 4)
                                newNode.SubItems.Add("Performance Book")

                            Case "PERFORMANCEBOOKREPORTS"
                                newNode = New ListViewItem(BSN.Name, 5)
                                newNode.SubItems.Add("Performance Book Report")
                            Case "REPORTS"
                                newNode = New ListViewItem(BSN.Name, 5)
                                newNode.SubItems.Add("Report")

                            Case "OLAPREPORTS"
                                newNode = New ListViewItem(BSN.Name, 6)
                                newNode.SubItems.Add("Worksheet")

                            Case "FILES"
                                newNode = New ListViewItem(BSN.Name, SetupAssociatedFileIcons(BSN.FullPath, listViewControl))
                                newNode.SubItems.Add("File")

                            Case "FORECAST"
                                newNode = New ListViewItem(BSN.Name, 2)
                                newNode.SubItems.Add("Forecast")

                            Case "BUDGET"
                                newNode = New ListViewItem(BSN.Name, 2)
                                newNode.SubItems.Add("Forecast")

                            Case Else
                                newNode = New ListViewItem(BSN.Name, 7)
                                newNode.SubItems.Add("Unknown")

                        End Select
                        ' ToShortDateString and ToShortTimeString follow the current culture, so
                        ' the "Last Updated" text differs between machines.
                        newNode.SubItems.Add(BSN.DateStamp.ToShortDateString & " " & BSN.DateStamp.ToShortTimeString)
                        newNode.UseItemStyleForSubItems = False
                        newNode.Tag = BSN
                        ReDim Preserve newNodes(nodeCounter)
                        newNodes(nodeCounter) = newNode
                        nodeCounter += 1
                    End If

                Next

                ' newNodes stays Nothing when the node has no children, so AddRange is skipped.
                If Not newNodes Is Nothing Then
                    If newNodes.GetUpperBound(0) >= 0 Then
                        listViewControl.Items.AddRange(newNodes)
                    End If
                End If

            Catch ex As Exception
                'do nothing
            Finally
                listViewControl.EndUpdate()
            End Try
        End If
        Return nodeMax
    End Function

    ''' <returns>iSmallIconImagePosition (iLargeImagePositon)</returns>
    Private Function SetupAssociatedFileIcons(ByVal sFile As String, ByRef listViewControl As ListView) As Integer
        ' -1 marks "no icon yet"; below, it becomes index 6 when the shell call or the image-list
        ' update fails.
        Dim iSmallIconImagePosition As Integer = -1
        Dim cbFileInfo As IntPtr
        Dim shFileInfoNormal As IntPtr
        Dim bmpSmallIcon As Bitmap = Nothing
        Dim bmpLargeIcon As Bitmap = Nothing
        Dim timg As Image = Nothing
        Dim limg As Image = Nothing

        Try
            'DOING IMAGE SETUP FOR THE LIST VIEW (RIGHT SIDE)
            Dim sfiDir As New SHFILEINFO
            sfiDir.szDisplayName = New String(Chr(0), 260)
            sfiDir.szTypeName = New String(Chr(0), 80)

            Dim sfiOpen As New SHFILEINFO
            sfiOpen.szDisplayName = New String(Chr(0), 260)
            sfiOpen.szTypeName = New String(Chr(0), 80)

            ' The first call fills sfiDir with the small icon and the second fills sfiOpen with
            ' the large one, since SHGFI_SMALLICON is only in the first flag set.
            shFileInfoNormal = SHGetFileInfo(sFile, 0, sfiDir, Marshal.SizeOf(sfiDir), _
                SHGFI_ICON Or SHGFI_SMALLICON)

            cbFileInfo = SHGetFileInfo(sFile, 0, sfiOpen, Marshal.SizeOf(sfiOpen), _
                SHGFI_ICON)


            Dim oFile As FileInfo = New FileInfo(sFile)

            bmpSmallIcon = IconExtraction.ConvertToBitmap(sfiDir.hIcon)

            bmpLargeIcon = IconExtraction.ConvertToBitmap(sfiOpen.hIcon)

            ' Icons are cached per extension key: the first ".pdf" file adds one bitmap to each
            ' image list, and later ".pdf" files reuse its index. Adding to both lists together
            ' keeps them in step, provided they started with the same images. This matters because
            ' a ListView item has one ImageIndex for both views. Missing image lists throw into
            ' the catch and give the fallback.
            If listViewControl.SmallImageList.Images.Item(oFile.Extension) Is Nothing Then
                listViewControl.SmallImageList.Images.Add(oFile.Extension, bmpSmallIcon)
                listViewControl.LargeImageList.Images.Add(oFile.Extension, bmpLargeIcon)
                iSmallIconImagePosition = listViewControl.SmallImageList.Images.IndexOfKey(oFile.Extension)
            Else
                iSmallIconImagePosition = listViewControl.SmallImageList.Images.IndexOfKey(oFile.Extension)
            End If

        Catch ex As Exception
            iSmallIconImagePosition = -1  'default 

        End Try

        'If we couldn't find an image, then send that back.
        If iSmallIconImagePosition = -1 Then
            ' 6 is the fallback image position, the same one given to "OLAPREPORTS" items in
            ' LoadListViewFromBSN.
            iSmallIconImagePosition = 6
        End If

        Return iSmallIconImagePosition
    End Function

    ''' <summary>
    ''' Builds the same folders-then-files listing as a DataTable, with the node itself in the
    ''' BSDirNode column. A DirectoryNode of Nothing returns a table with no columns. A Nothing
    ''' Type stops filling in the empty catch, and the rows added up to that point are kept.
    ''' </summary>
    Public Function LoadDataTableFromBSN(ByVal DirectoryNode As ValtaTecDirectoryNode, _
                                  ByVal Type As String) As DataTable
        Dim nodeMax As Integer = 0
        Dim newNode As DataRow = Nothing
        Dim newColumn As DataColumn = Nothing
        Dim TempDataTable As New DataTable("BSN")
        If Not DirectoryNode Is Nothing Then
            Try
                newColumn = New DataColumn("ImgIndex", GetType(Integer))
                TempDataTable.Columns.Add(newColumn)

                newColumn = New DataColumn("Name", GetType(String))
                TempDataTable.Columns.Add(newColumn)

                newColumn = New DataColumn("Type", GetType(String))
                TempDataTable.Columns.Add(newColumn)

                newColumn = New DataColumn("LastUpdated", GetType(DateTime))
                TempDataTable.Columns.Add(newColumn)

                ' The node object itself is stored in the row, so each row leads back to its node
                ' and its paths.
                newColumn = New DataColumn("BSDirNode", GetType(ValtaTecDirectoryNode))
                TempDataTable.Columns.Add(newColumn)


                Dim iCtr As Integer = 0
                Dim hList As New SortedList()
                Dim BSN As ValtaTecDirectoryNode

                'NOW DO ALL THE FOLDERS IN
                For Each BSN In DirectoryNode.Nodes
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then
                        ' A repeated folder Name throws on Add into the empty catch. The table
                        ' then comes back with its columns and no rows, because folder rows are
                        ' only added in the loop after this one.
                        hList.Add(BSN.Name, BSN)
                    End If
                Next

                For Each BSN In hList.Values
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.Directory Then

                        newNode = TempDataTable.NewRow
                        newNode.Item("ImgIndex") = 0
                        newNode.Item("Name") = BSN.Name
                        newNode.Item("Type") = "Folder"
                        newNode.Item("LastUpdated") = BSN.DateStamp
                        newNode.Item("BSDirNode") = BSN
                        TempDataTable.Rows.Add(newNode)

                        iCtr += 1
                    End If
                Next

                'NOW DO ALl THE FILES IN --- ALPHABETICAL ORDER
                hList = New SortedList
                For Each BSN In DirectoryNode.Nodes
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.File Then
                        hList.Add(BSN.FileName, BSN)
                        nodeMax += 1
                    End If

                Next


                For Each BSN In hList.Values
                    If BSN.Type = ValtaTecDirectoryNode.NodeTypes.File Then
                        ' Image indexes follow LoadListViewFromBSN, with two differences. "FILES"
                        ' uses the fixed index 7 rather than a per-extension icon.
                        ' "MSOFFICEQUERIES" gets 8 here, whereas the list view falls through to
                        ' "Unknown". Every row's Name is the node's Name, without extension.
                        Select Case Type.ToUpper
                            Case "WORLD"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 2
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "World"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)


                            Case "QUERIES"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 3
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Query"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case "PERFORMANCEBOOKS"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 4
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Performance Book"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case "PERFORMANCEBOOKREPORTS"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 5
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Performance Book Report"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case "REPORTS"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 5
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Report"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)


                            Case "OLAPREPORTS"


                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 6
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Worksheet"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case "MSOFFICEQUERIES"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 8
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Query"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case "FILES"

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 7
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "File"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case "FORECAST"


                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 2
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Forecast"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)


                            Case "BUDGET"
                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 2
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Forecast"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                            Case Else

                                newNode = TempDataTable.NewRow
                                newNode.Item("ImgIndex") = 7
                                newNode.Item("Name") = BSN.Name
                                newNode.Item("Type") = "Unknown"
                                newNode.Item("LastUpdated") = BSN.DateStamp
                                newNode.Item("BSDirNode") = BSN
                                TempDataTable.Rows.Add(newNode)

                        End Select
                        iCtr += 1

                    End If

                Next


            Catch ex As Exception
                'do nothing
            Finally

            End Try
        End If

        Return TempDataTable

    End Function

    ''' <summary>
    ''' The archive path is plain concatenation, so zipFileStoragePath needs its own trailing
    ''' backslash: "C:\Out\" and "a.zip" give "C:\Out\a.zip". BeginUpdate, Add and CommitUpdate must
    ''' run in that order, and the single file becomes one entry.
    ''' </summary>
    Public Sub CreateZipFile(ByVal zipFileStoragePath As String, ByVal zipFileName As String, ByVal fileToCompress As String)
        Dim zipFile__1 As ICSharpCode.SharpZipLib.Zip.ZipFile
        zipFile__1 = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(zipFileStoragePath & zipFileName)
        zipFile__1.BeginUpdate()
        zipFile__1.Add(fileToCompress)
        zipFile__1.CommitUpdate()
        zipFile__1.Close()
        'if you don't put close then your zip file stays open and locked
    End Sub

    ''' <summary>
    ''' Zips one folder and everything below it, removing ExcludeBaseFolder from entry names: with
    ''' "C:\Data", a file "C:\Data\Sub\f.txt" is stored as "Sub\f.txt".
    ''' </summary>
    Public Function CreateZipFileWholeFolder(ByVal zipFileStoragePath As String, ByVal zipFileName As String, ByVal directoryToZip As System.IO.DirectoryInfo, ByVal ExcludeBaseFolder As String) As Boolean
        Return CreateZipFile(zipFileStoragePath, zipFileName, New System.IO.FileSystemInfo() {directoryToZip}, ExcludeBaseFolder)
    End Function

    ''' <summary>
    ''' Wraps one file or folder with no base folder to remove, so entry names are built from the
    ''' full source paths.
    ''' </summary>
    Public Function CreateZipFile(ByVal zipFileStoragePath As String, ByVal zipFileName As String, ByVal fileSystemInfoToZip As System.IO.FileSystemInfo) As Boolean
        Return CreateZipFile(zipFileStoragePath, zipFileName, New System.IO.FileSystemInfo() {fileSystemInfoToZip}, "")
    End Function

    ''' <summary>
    ''' Returns True once the update is committed and the archive closed; any failure is rethrown,
    ''' so False never reaches a caller. All entries are gathered by GetFilesToZip between
    ''' BeginUpdate and CommitUpdate and written in a single commit.
    ''' </summary>
    Public Function CreateZipFile(ByVal zipFileStoragePath As String, ByVal zipFileName As String, ByVal fileSystemInfosToZip() As System.IO.FileSystemInfo, ByVal ExcludeBaseFolder As String) As Boolean
        CreateZipFile = False
        Try
            Dim zipFile__1 As ICSharpCode.SharpZipLib.Zip.ZipFile
            zipFile__1 = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(zipFileStoragePath & zipFileName)
            zipFile__1.BeginUpdate()

            GetFilesToZip(fileSystemInfosToZip, zipFile__1, ExcludeBaseFolder)

            zipFile__1.CommitUpdate()
            zipFile__1.Close()
            'if you don't put close then your zip file stays open and locked
            CreateZipFile = True
        Catch ex As Exception
            CreateZipFile = False
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Walks the given entries depth first. Each folder adds a directory entry under its relative
    ''' name and then recurses into all of its files and subfolders. Each file is read whole into
    ''' memory and added under its relative name. Nothing for either the list or the archive returns
    ''' without adding anything.
    ''' </summary>
    Public Sub GetFilesToZip(ByVal fileSystemInfosToZip() As System.IO.FileSystemInfo, ByVal z As ICSharpCode.SharpZipLib.Zip.ZipFile, ByVal ExcludeBaseFolder As String)
        Dim sRelativePath As String = ""
        If fileSystemInfosToZip Is Nothing Then
            Exit Sub
        End If
        If z Is Nothing Then
            Exit Sub
        End If
        For Each fsInfo As System.IO.FileSystemInfo In fileSystemInfosToZip
            If TypeOf fsInfo Is System.IO.DirectoryInfo Then
                ' treated as a directory
                Dim dirInfo As System.IO.DirectoryInfo = DirectCast(fsInfo, System.IO.DirectoryInfo)
                sRelativePath = dirInfo.FullName
                If ExcludeBaseFolder Is Nothing Then
                    ExcludeBaseFolder = ""
                End If
                ' The base folder gains a trailing backslash before removal, so "C:\Data" removes
                ' "C:\Data\" and "C:\Data\Sub" becomes "Sub" rather than "\Sub". The normalized
                ' value is what the recursive call receives, so deeper calls already see the
                ' backslash.
                If ExcludeBaseFolder.Trim <> "" Then
                    If ExcludeBaseFolder.Chars(ExcludeBaseFolder.Length - 1) <> "\" Then
                        ExcludeBaseFolder = ExcludeBaseFolder & "\"
                    End If
                    sRelativePath = sRelativePath.Replace(ExcludeBaseFolder, "")
                End If
                If sRelativePath Is Nothing Then
                    sRelativePath = ""
                End If
                If sRelativePath.Trim <> "" Then
                    'add the folder here if needed
                    z.AddDirectory(sRelativePath)
                End If

                ' recursion here
                GetFilesToZip(dirInfo.GetFileSystemInfos(), z, ExcludeBaseFolder)
            Else
                ' this is not a DirectoryInfo so it must be a FileInfo OR FileSystemInfo (base class of both!)
                ' treated as a fileInfo
                ' extract from a file stream or whatever
                ' let's use a file source which can handle to below
                Dim fStream As System.IO.FileStream = System.IO.File.OpenRead(fsInfo.FullName)
                ' The buffer is sized to the whole file; a zero-byte file gives data(-1), an empty
                ' array.
                Dim data(fStream.Length - 1) As Byte
                fStream.Read(data, 0, data.Length)
                Dim dataSource As New MemoryDataSource(data)
                'fileContents is in memory here now!
                ' make sure all the file locks are removed!
                fStream.Close()
                fStream.Dispose()
                fStream = Nothing

                ' and add to the zip file

                sRelativePath = fsInfo.FullName
                If ExcludeBaseFolder Is Nothing Then
                    ExcludeBaseFolder = ""
                End If
                If ExcludeBaseFolder.Trim <> "" Then
                    If ExcludeBaseFolder.Chars(ExcludeBaseFolder.Length - 1) <> "\" Then
                        ExcludeBaseFolder = ExcludeBaseFolder & "\"
                    End If
                    sRelativePath = sRelativePath.Replace(ExcludeBaseFolder, "")
                End If


                ' The entry is named sRelativePath, and its bytes come from the in-memory copy;
                ' the file on disk is already closed at this point.
                z.Add(dataSource, sRelativePath)
            End If
        Next
    End Sub

End Class
