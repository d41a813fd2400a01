Imports System.IO

Namespace AldaZo
''' <summary>
''' Every constructor sets m_Recursive, so the True default is never used. Constructors without a
''' recursive flag list only the top folder, and leaving out wildcards lists every file.
''' </summary>
Public Class visFileExplorer

    Public FileList As New ArrayList
    Private m_Wildcards As ArrayList = Nothing
    Private m_Path As String = ""
    Private m_Recursive As Boolean = True

    Public Sub New(ByVal path As String)

        m_Path = path
        m_Recursive = False

    End Sub

    Public Sub New(ByVal path As String, ByVal wildcards As ArrayList)

        m_Path = path
        m_Wildcards = wildcards
        m_Recursive = False

    End Sub

    Public Sub New(ByVal path As String, ByVal recursive As Boolean)

        m_Path = path
        m_Recursive = recursive

    End Sub
    Public Sub New(ByVal path As String, ByVal wildcards As ArrayList, ByVal recursive As Boolean)

        m_Path = path
        m_Wildcards = wildcards
        m_Recursive = recursive

    End Sub

    Public Sub GetFileList()
        ' FileList is replaced by a new list on each call. If the folder is missing, the exception
        ' from getFiles propagates and FileList is left as Nothing.
        FileList = Nothing
        FileList = CType(getFiles(), ArrayList)
    End Sub

    Public Sub MoveFile(ByVal FileToMove As String, ByVal BaseDir As String, ByVal MoveToBaseDir As String, ByVal KeepDirectoryStructure As Boolean, ByVal Overwrite As Boolean)
        'MoveFile is a function which will move a file from one location to another.
        'KeepDirectoryStructure basically says that we will copy the file(s) over
        '   maintaining the same relative path to the BaseDir.
        '
        'Example...
        ' and keep the dirctory structure is set to true, a file in...
        '
        ' C:\temp\moveFromHere\folderA\fileName.txt
        '
        ' and we're moving it to...
        '
        ' h:\myNetworkFolder\moveToHere
        '
        ' with KeepDirectoryStructure = True, the file will be moved to...
        '
        ' h:\myNetworkFolder\movetoHere\folderA\fileName.text
        '
        'KeepDirectoryStructure = True means that we will copy the file(s) over
        '   maintaining the same relative path to the BaseDir.
        '
        'Example...
        ' and keep the dirctory structure is set to true, a file in...
        '
        ' C:\temp\moveFromHere\folderA\fileName.txt
        '
        ' and we're moving it to...
        '
        ' h:\myNetworkFolder\moveToHere
        '
        ' with KeepDirectoryStructure = True, the file will be moved to...
        '
        ' h:\myNetworkFolder\movetoHere\folderA\fileName.text
        '
        'If keep the dirctory structure = false then the file will all just be copied
        '   directly to the destination folder (MoveToBaseDir).

        Dim DateTime = Now()
        ' The suffix looks like "_yyyy_MM_dd_H_mm_ss". The "#0" hour is not zero-padded, so
        ' 9:05:07 gives "_9_05_07" while 14:05:07 gives "_14_05_07".
        Dim strMinute As String = "_" & Format(DateTime.Year, "####") & "_" & Format(DateTime.Month, "0#") & "_" & Format(DateTime.Day, "0#") & "_" & Format(DateTime.Hour, "#0") & "_" & Format(DateTime.Minute, "0#") & "_" & Format(DateTime.Second, "0#")

        ' If the source file is missing, the method returns without creating any folder.
        If Not System.IO.File.Exists(FileToMove) Then Exit Sub

        Dim strLongDir As String
        Dim FileItem As System.IO.FileInfo = New System.IO.FileInfo(FileToMove)
        strLongDir = FileItem.Directory.FullName
        ' The trailing backslash keeps the BaseDir replacement and the later concatenations
        ' aligned on folder boundaries.
        If strLongDir.Chars(strLongDir.Length - 1) <> "\" Then strLongDir = strLongDir & "\"

        Dim strFileWithExt As String = FileItem.Name
        Dim strFileNoExt As String = System.IO.Path.GetFileNameWithoutExtension(FileItem.Name)
        Dim strExt As String = FileItem.Extension

        If System.IO.File.Exists(FileToMove) Then
            'Set strMoveToDir to be the MoveToBaseDir is keep directory structure is set to false.
            Dim strMoveToDir As String
            If KeepDirectoryStructure Then
                ' The replacement ignores letter case. If BaseDir does not appear in the folder path,
                ' the destination stays the source folder.
                strMoveToDir = Microsoft.VisualBasic.Strings.Replace(strLongDir, BaseDir, MoveToBaseDir, 1, -1, Microsoft.VisualBasic.CompareMethod.Text)
            Else
                strMoveToDir = MoveToBaseDir
            End If
            If strMoveToDir.Chars(strMoveToDir.Length - 1) <> "\" Then strMoveToDir = strMoveToDir & "\"

            ' CreateDirectory also creates any missing intermediate folders.
            If Not System.IO.Directory.Exists(strMoveToDir) Then System.IO.Directory.CreateDirectory(strMoveToDir)
            If System.IO.File.Exists(strMoveToDir & strFileWithExt) Then
                If Overwrite Then
                    ' A failed delete is ignored here. File.Move then throws because the
                    ' destination still exists.
                    Try
                        System.IO.File.Delete(strMoveToDir & strFileWithExt)
                    Catch ex As Exception
                    End Try
                    System.IO.File.Move(FileToMove, strMoveToDir & strFileWithExt)
                Else
                    ' Here the existing file is kept and the moved file gets the timestamp before
                    ' its extension. Two moves of the same name in the same second collide, and
                    ' Move throws.
                    System.IO.File.Move(FileToMove, strMoveToDir & strFileNoExt & strMinute & strExt)
                End If
            Else
                System.IO.File.Move(FileToMove, strMoveToDir & strFileWithExt)
            End If
        End If

    End Sub

    Private Function getFiles() As ArrayList

        ' This function will get all files from a particular directory, depending on if the
        ' Wildcards property is set, the function will limit the amount of files stored in
        ' the FileList property based on the wildcards.. 
        '
        ' If Recursive is set to True the function will recure through the target
        ' directory sub-directories for any matching files.

        Dim diSource As DirectoryInfo = New DirectoryInfo(m_Path)
        Dim diArray() As DirectoryInfo
        Dim diChild As DirectoryInfo
        Dim fiArray() As FileInfo
        Dim fiChild As FileInfo
        Dim fAL As New ArrayList

        If Not (diSource.Exists) Then
            Throw New Exception("Source directory doesn't exist: " & m_Path)
        End If

        fiArray = diSource.GetFiles()

        For Each fiChild In fiArray

            If m_Wildcards Is Nothing Then

                fAL.Add(New visFileData(fiChild.FullName, fiChild.Name, fiChild.Extension, fiChild.Length, fiChild.Directory.FullName))

            Else

                ' Each pattern is tried on both the full path and the bare name, so "*.txt" and a
                ' full-path pattern like "C:\logs\*.log" both work.
                If DoesWildcardMatch(fiChild.FullName) Or DoesWildcardMatch(fiChild.Name) Then

                    fAL.Add(New visFileData(fiChild.FullName, fiChild.Name, fiChild.Extension, fiChild.Length, fiChild.Directory.FullName))

                End If

            End If

        Next

        fiArray = Nothing

        If Not m_Recursive Then
            Return fAL
        End If

        diArray = diSource.GetDirectories()

        Dim strRootPath As String = m_Path
        For Each diChild In diArray
            ' The recursive call takes its folder from m_Path, so m_Path is pointed at each
            ' subfolder first and set back to this folder afterwards.
            m_Path = diChild.FullName
            Dim tfAL As New ArrayList
            Try
                tfAL = CType(getFiles(), ArrayList)
            Finally
                m_Path = strRootPath
            End Try
            Dim i As Integer
            For i = 0 To tfAL.Count - 1
                Dim vFileData = CType(tfAL(i), visFileData)
                ' PathOnly keeps the folder the file was found in, so nested files report their
                ' own subfolder rather than the root.
                fAL.Add(New visFileData(vFileData.FullName, vFileData.Name, vFileData.Extension, vFileData.Length, vFileData.PathOnly))
            Next
        Next

        diArray = Nothing
        diSource = Nothing

        Return fAL

    End Function

    Private Function WildcardToRegex(ByVal wildcard As String) As String
        ' Regex.Escape turns * and ? into \* and \?, and only those escaped forms are replaced.
        ' The anchors force a whole-string match, so "*.txt" becomes "^.*\.txt$" and "a.txt.bak"
        ' does not match.
        Return "^" & System.Text.RegularExpressions.Regex.Escape(wildcard). _
            Replace("\*", ".*").Replace("\?", ".") & "$"

    End Function

    Private Function DoesWildcardMatch(ByVal filename As String) As Boolean

        Dim cWildcardFound As Boolean = False

        ' No patterns means no match. getFiles checks for Nothing first, so in that case every
        ' file is listed.
        If m_Wildcards Is Nothing Then
            DoesWildcardMatch = False
            Exit Function
        Else
            For Each Wildcard As String In m_Wildcards
                ' Nothing entries in the pattern list are skipped, not treated as match-all.
                If Not Wildcard Is Nothing Then
                    If _DoesWildcardMatch(filename, Wildcard) Then
                        cWildcardFound = True
                        Exit For
                    End If
                End If
            Next
        End If

        Return cWildcardFound

    End Function

    Private Function _DoesWildcardMatch(ByVal filename As String, _
  ByVal wildcard As String) As Boolean

        ' convert the specified wildcard to a regular expression
        Dim pattern As String = WildcardToRegex(wildcard)

        ' perform a case insensitive regular expression match, return the result
        Return System.Text.RegularExpressions.Regex.IsMatch(filename, pattern, _
          System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

End Class

''' <summary>
''' A read-only snapshot of one file; Length is the size in bytes when the list was built.
''' </summary>
Public Class visFileData

    Private m_FullName As String
    Private m_Name As String
    Private m_PathOnly As String
    Private m_Extension As String
    Private m_Length As Long

    Public Sub New()
        m_FullName = ""
        m_Name = ""
        m_Extension = ""
        m_Length = 0
        m_PathOnly = ""
    End Sub

    Public Sub New(ByVal strFullName As String, ByVal strName As String, ByVal strExtension As String, ByVal intLength As Long, ByVal fPath As String)

        m_FullName = strFullName
        m_Name = strName
        m_Extension = strExtension
        m_Length = intLength
        m_PathOnly = fPath

    End Sub

    Public ReadOnly Property FullName() As String
        Get
            Return m_FullName
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Extension() As String
        Get
            Return m_Extension
        End Get
    End Property

    Public ReadOnly Property Length() As Long
        Get
            Return m_Length
        End Get
    End Property

    Public ReadOnly Property PathOnly() As String
        Get
            Return m_PathOnly
        End Get
    End Property

    ''' <summary>
    ''' Returns the full path, so a bound list displays full paths.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return m_FullName

    End Function

End Class
End Namespace
