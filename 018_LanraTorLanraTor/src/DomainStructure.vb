' Keeps a register of application domains in an AppDomains.xml file beside the executing assembly,
' and sets up each domain's folders, its CRJobStatus.xml and CRScheduler.xml files, and the
' administrator's roles for it. Server_ApplicationDomainFunctions reads the register into an
' array, changes that array and writes the file back. Its writes are guarded by a lock flag that
' is a field of the instance, so separate instances never see each other's lock.
' CRFileStructureMetaData is the XML root for a file-structure description; its structures reach
' the XML only through its public Fs array, so they are copied to that array before saving and
' back to the collection after loading. Server_FileStructureMetaDataFunctions looks up one domain
' in the register when it is constructed, then reads and writes these descriptions as Name.xml
' files in a given folder.
Imports CRFs.CRStructure
Imports System.Xml.Serialization
Imports System.IO
Imports System.Reflection
Imports CRScheduler.CRServerObjects
Imports BradaVex.CR
Imports DralaVio.LanraTor

''' <summary>
''' Each change first re-reads the whole register from disk, so the file, not this instance's cached
''' array, decides what exists. A changing call sets IsLocked, and a second change made on the same
''' instance meanwhile returns False with ErrorCodes.IsLocked.
''' </summary>
Public Class Server_ApplicationDomainFunctions

#Region "Members"
    ''' <summary>
    ''' Set by the private CreateNew to the domain being added.
    ''' </summary>
    Dim m_WorkingAppDomain As CRApplicationDomain
    ''' <summary>
    ''' Snapshot from the last read. It is replaced by each read, and after a deletion is erased to
    ''' Nothing until the next read.
    ''' </summary>
    Dim m_CurrentAppDomains As CRApplicationDomain()
    ''' <summary>
    ''' After the constructor this always ends in "\", so file names can be appended to it directly.
    ''' </summary>
    Dim m_ServerDirectory As String
    Dim m_ServerAppDomainFile As String
    Dim m_CurrentVersion As Version
    ''' <summary>
    ''' Set True after each complete read of the register.
    ''' </summary>
    Dim m_ReadSuccessful As Boolean = False
    Dim m_WriteSuccessful As Boolean = False
    ''' <summary>
    ''' These three fields hold the last failure. Methods that return False or catch an exception
    ''' set them; reads reset only m_ErrorState, to NoError.
    ''' </summary>
    Dim m_ErrorState As ErrorState
    Dim m_CurrentErrorCode As ErrorCodes
    Dim m_CurrentErrorMsg As String
    Dim m_IsLocked As Boolean

#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the cached array itself, not a copy, so changing an element changes this instance's
    ''' snapshot. It is Nothing before any read and after a deletion.
    ''' </summary>
    Public ReadOnly Property AppDomains() As CRApplicationDomain()
        Get
            Return m_CurrentAppDomains
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return m_CurrentVersion.ToString
        End Get
    End Property

    Private Property IsLocked() As Boolean
        Get
            Return m_IsLocked
        End Get
        Set(ByVal Value As Boolean)
            m_IsLocked = Value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' For an assembly at "C:\Srv\bin\LanraTor.dll" the register becomes
    ''' "C:\Srv\bin\AppDomains.xml". A failure to create the register is recorded in the error
    ''' fields rather than thrown, so construction still succeeds.
    ''' </summary>
    Sub New()

        Dim sServerPath As String = Assembly.GetExecutingAssembly.Location
        Dim dirInfo As DirectoryInfo

        dirInfo = Directory.GetParent(sServerPath)
        m_ServerDirectory = dirInfo.FullName
        If m_ServerDirectory.Substring(m_ServerDirectory.Length - 1, 1) <> "\" Then
            m_ServerDirectory = m_ServerDirectory & "\"
        End If
        m_ServerAppDomainFile = m_ServerDirectory & "AppDomains.xml"
        ' Must run before CreateNewDomainsFile, which writes m_CurrentVersion into the default
        ' domain's record.
        GetVersion()

        ' An existing register is left untouched. Only a missing one gets the default SharedDomain
        ' entry.
        If Not DoesFileExist(m_ServerAppDomainFile) Then
            IsLocked = True
            Try
                CreateNewDomainsFile()
            Catch ex As Exception
                m_ErrorState = ErrorState.OtherError
                m_CurrentErrorCode = ErrorCodes.ErrorCreatingDomainFile
                m_CurrentErrorMsg = ex.Message
            Finally
                IsLocked = False
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Writes a one-entry register holding "SharedDomain", stored under the server directory. Only
    ''' then does it build that domain's folders, files and roles, so a failed write leaves no
    ''' domain folders behind.
    ''' </summary>
    Private Sub CreateNewDomainsFile()
        Dim xDoc As XmlSerializer
        Dim aDomArray(0) As CRApplicationDomain
        Dim fs As FileStream

        aDomArray(0) = New CRApplicationDomain(m_ServerDirectory, "SharedDomain", m_CurrentVersion.ToString, Now, "Administrator")
        Try
            xDoc = New XmlSerializer(GetType(CRApplicationDomain()))
            ' CreateNew throws if the file already exists. Any failure in this block is passed to
            ' the caller, and the default domain is then not configured below.
            fs = New FileStream(m_ServerAppDomainFile, FileMode.CreateNew)
            xDoc.Serialize(fs, aDomArray)
        Catch ex As Exception
            Throw
        Finally
            ' fs stays Nothing when the FileStream constructor throws, for example when the file
            ' already exists, so the stream is closed only if it was opened.
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try
        ' Create some default stuff
        ConfigureAppDomain(aDomArray(0))

    End Sub

    ''' <summary>
    ''' Every step checks for what already exists before creating it, so running this again for the
    ''' same domain adds no duplicate folders or files. The folders come first because the
    ''' job-status and scheduler files are placed inside the domain's folder.
    ''' </summary>
    Public Sub ConfigureAppDomain(ByVal TheAppDomain As CRApplicationDomain)
        Dim sPath As String
        ' This may append "\" to TheAppDomain.m_FilePath. The caller's object is changed too, so
        ' the register written afterwards by CreateNew holds the normalized path.
        CreateAppDomainDirectories(TheAppDomain)
        CreateNewCRJobStatusFile(TheAppDomain)
        CreateNewCRSchedulerFile(TheAppDomain)
        ' Create default file
        sPath = m_ServerDirectory & "conf\"
        If Not Directory.Exists(sPath) Then
            Directory.CreateDirectory(sPath)
        End If
        ' Opens the three data files in conf. The account is added only when missing.
        Dim crUR As New DranoZoFunctions(sPath & "Users.dat", sPath & "Roles.dat", sPath & "UserRoles.dat")
        If Not crUR.DoesUserExist("administrator") Then
            crUR.AddUser("administrator", "manager", True)
        End If
        ' The admin bit and the three role grants are applied on every call, and each grant is
        ' scoped to this domain's name.
        crUR.SetAdminBit("administrator", True)
        crUR.AddUserToRole("administrator", "Administer", TheAppDomain.m_ApplicationDomainName)
        crUR.AddUserToRole("administrator", "Design", TheAppDomain.m_ApplicationDomainName)
        crUR.AddUserToRole("administrator", "JobControl", TheAppDomain.m_ApplicationDomainName)
        crUR = Nothing

    End Sub

    ''' <summary>
    ''' Builds the new record, stamped with the current assembly version and the current time, and
    ''' hands it to the private overload. The lock is checked here and again there. A False return
    ''' leaves the reason in the error fields.
    ''' </summary>
    Public Function CreateNew(ByVal AppDomain As String, _
                              ByVal UserWhoCreated As String, _
                              ByVal sFilePath As String) As Boolean
        If IsLocked Then
            m_CurrentErrorCode = ErrorCodes.IsLocked
            m_CurrentErrorMsg = "Project File is currently locked, please wait a moment and try your request again"
            m_ErrorState = ErrorState.WriteError
            Return False
        Else
            Dim aDom As New CRApplicationDomain
            aDom.m_ApplicationDomainName = AppDomain
            aDom.m_CreatedOn = Now
            aDom.m_FilePath = sFilePath
            aDom.m_Version = m_CurrentVersion.ToString
            aDom.m_UserWhoCreated = UserWhoCreated
            Return CreateNew(aDom)
        End If

    End Function
    ''' <summary>
    ''' Order: lock, re-read the register, reject a name already present, append the new record,
    ''' create its folders, files and roles, then write the register. Any exception before the write
    ''' clears the lock and reaches the caller with the file unchanged.
    ''' </summary>
    Private Function CreateNew(ByVal AppDomain As CRApplicationDomain) As Boolean
        Dim ad As CRApplicationDomain
        Dim intNextIndex As Integer
        m_WorkingAppDomain = AppDomain

        IsLocked = True

        Try
        m_CurrentAppDomains = Nothing
        ReadAppDomainFile()

        With m_CurrentAppDomains
            ' This means either domain exists already, or a file already exists, but with a different domain name
            For Each ad In m_CurrentAppDomains
                ' A name match rejects the request before anything is created, and the lock is
                ' cleared on this return path.
                If ad.m_ApplicationDomainName = AppDomain.m_ApplicationDomainName Then
                    m_CurrentErrorCode = ErrorCodes.ProjectExists
                    m_CurrentErrorMsg = "Application Domain Already Exists"
                    m_ErrorState = ErrorState.WriteError
                    IsLocked = False
                    Return False
                End If
            Next
            ' Appends at the end. With three entries the upper bound is 2, so the new record goes
            ' in slot 3 and the array grows to four.
            intNextIndex = m_CurrentAppDomains.GetUpperBound(0) + 1
            ReDim Preserve m_CurrentAppDomains(intNextIndex)
            m_CurrentAppDomains(intNextIndex) = AppDomain
        End With

        ' Create a directory
        ConfigureAppDomain(AppDomain)
        Catch ex As Exception
            IsLocked = False
            Throw
        End Try

        Dim xDoc As XmlSerializer
        Dim fs As FileStream

        Try
            xDoc = New XmlSerializer(GetType(CRApplicationDomain()))
            ' Opens the existing register. If the file has been removed since the read, this
            ' throws and is reported below as a write error.
            fs = New FileStream(m_ServerAppDomainFile, FileMode.Open)
            xDoc.Serialize(fs, m_CurrentAppDomains)
        Catch ex As Exception
            m_ErrorState = ErrorState.WriteError
            m_CurrentErrorCode = ErrorCodes.ErrorCreatingDomainFile
            m_CurrentErrorMsg = ex.Message
            IsLocked = False
            Return False
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        IsLocked = False

        Return True
    End Function
    ''' <summary>
    ''' The timeout is read from the server configuration first, so the configuration is opened even
    ''' when the file already exists. For path "D:\Data" and domain "Sales", the file is
    ''' "D:\Data\Sales\CRJobStatus.xml", created only if absent.
    ''' </summary>
    Private Sub CreateNewCRJobStatusFile(ByVal ad As CRApplicationDomain)
        Dim SettingsFile As New CRConfigFile
        Dim jobStatus As CRJobStatusFunctions
        Dim iTimeout As Integer = SettingsFile.ConfigSettings.ServerTimeout
        Dim sAD As String
        SettingsFile.Cleanup()
        SettingsFile = Nothing
        'now we have the timeout, lets verify the job folder and file exist
        sAD = ad.m_FilePath
        If sAD.Chars(sAD.Length - 1) <> "\" Then
            sAD += "\"
        End If
        If Not File.Exists(sAD & ad.m_ApplicationDomainName & "\" & "CRJobStatus.xml") Then
            jobStatus = New CRJobStatusFunctions(sAD & ad.m_ApplicationDomainName & "\" & "CRJobStatus.xml", iTimeout)
            jobStatus.CreateNew()
            jobStatus.Cleanup()
            jobStatus = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same steps as CreateNewCRJobStatusFile, producing CRScheduler.xml in the domain's folder,
    ''' for example "D:\Data\Sales\CRScheduler.xml".
    ''' </summary>
    Private Sub CreateNewCRSchedulerFile(ByVal ad As CRApplicationDomain)
        Dim SettingsFile As New CRConfigFile
        Dim Scheduler As CRSchedulerFunctions
        Dim iTimeout As Integer = SettingsFile.ConfigSettings.ServerTimeout
        Dim sAD As String
        SettingsFile.Cleanup()
        SettingsFile = Nothing
        'now we have the timeout, lets verify the job folder and file exist
        sAD = ad.m_FilePath
        If sAD.Chars(sAD.Length - 1) <> "\" Then
            sAD += "\"
        End If
        If Not File.Exists(sAD & ad.m_ApplicationDomainName & "\" & "CRScheduler.xml") Then
            Scheduler = New CRSchedulerFunctions(sAD & ad.m_ApplicationDomainName & "\" & "CRScheduler.xml", iTimeout)
            Scheduler.CreateNew()
            Scheduler.Cleanup()
            Scheduler = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Replaces m_CurrentAppDomains with the register's contents. FileShare.Read lets other readers
    ''' open the file at the same time, but an open for writing fails while this stream is open.
    ''' </summary>
    Public Sub ReadAppDomainFile()


        Dim xDoc As XmlSerializer
        Dim fs As FileStream

        xDoc = New XmlSerializer(GetType(CRApplicationDomain()))
        fs = New FileStream(m_ServerAppDomainFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        ' Cleared so that a failed deserialization leaves Nothing rather than the previous
        ' snapshot.
        m_CurrentAppDomains = Nothing

        ' A missing or malformed file throws to the caller, and the success flags are
        ' set only after a full read. The file is closed in either case.
        Try
            m_CurrentAppDomains = CType(xDoc.Deserialize(fs), CRApplicationDomain())
        Finally
            fs.Close()
        End Try
        m_ReadSuccessful = True
        m_ErrorState = ErrorState.NoError
    End Sub

    ''' <summary>
    ''' Reads the register while this instance holds its lock; a failed read releases the lock
    ''' before the error goes on to the caller.
    ''' </summary>
    Private Sub ReadAppDomainFileWhileLocked()
        Try
            ReadAppDomainFile()
        Catch ex As Exception
            IsLocked = False
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads into a local array, so neither the cached snapshot nor the lock is touched. It returns
    ''' Nothing when no entry has that name.
    ''' </summary>
    Public Function GetAppDomain(ByVal AppDomain As String) As CRApplicationDomain
        Dim AppDom As CRApplicationDomain
        Dim ads As CRApplicationDomain()
        Dim fs As FileStream
        Dim AppDomReturn As CRApplicationDomain

        Dim xDoc As XmlSerializer = New XmlSerializer(GetType(CRApplicationDomain()))
        fs = New FileStream(m_ServerAppDomainFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        Try
            ads = CType(xDoc.Deserialize(fs), CRApplicationDomain())
        Finally
            fs.Close()
        End Try
        ' The loop does not stop at a match, so if names repeated, the last entry with that name
        ' would be returned.
        For Each AppDom In ads
            If AppDom.m_ApplicationDomainName = AppDomain Then
                AppDomReturn = AppDom
            End If
        Next
        ' Set even when no match was found. Nothing returned is not counted as a failure.
        m_ReadSuccessful = True
        m_ErrorState = ErrorState.NoError
        Return AppDomReturn
    End Function
    ''' <summary>
    ''' Declared without an As clause, so it returns Object holding True or False. Order: lock,
    ''' re-read, confirm the name exists, copy the remaining entries, check the file's attributes,
    ''' delete the file, then write the shorter list as a new file.
    ''' </summary>
    Public Function DeleteApplicationDomain(ByVal AppDomain As String)
        If IsLocked Then
            m_CurrentErrorCode = ErrorCodes.IsLocked
            m_CurrentErrorMsg = "Project File is currently locked, please wait a moment and try your request again"
            m_ErrorState = ErrorState.WriteError
            Return False
        Else
            IsLocked = True

            Dim ad As CRApplicationDomain
            Dim bFound As Boolean = False

            m_CurrentAppDomains = Nothing
            ReadAppDomainFileWhileLocked()


            ' This pass only confirms existence; the copying happens in the second pass below.
            For Each ad In m_CurrentAppDomains
                If ad.m_ApplicationDomainName = AppDomain Then
                    bFound = True
                End If
            Next

            If Not bFound Then
                m_CurrentErrorCode = ErrorCodes.ProjectNotExists
                m_CurrentErrorMsg = "Application Domain does not exist"
                m_ErrorState = ErrorState.ReadError
                IsLocked = False
                Return False
            End If

            ' Sized one entry smaller than the register. Three entries, upper bound 2, give upper
            ' bound 1, or two slots. A single entry gives upper bound -1, an empty array, so the
            ' register is rewritten with no domains.
            Dim CRNewDoms(m_CurrentAppDomains.GetUpperBound(0) - 1) As CRApplicationDomain
            Dim IntI As Integer = 0

            For Each ad In m_CurrentAppDomains
                If ad.m_ApplicationDomainName <> AppDomain Then
                    CRNewDoms(IntI) = ad
                    IntI += 1
                End If
            Next

            ' From here the cached snapshot is Nothing, so AppDomains returns Nothing until
            ' another read.
            Erase m_CurrentAppDomains

            'Check file attributes for hidden files or read only
            Dim fa As System.IO.FileAttributes

            ' Attributes are checked before the delete, so an offline or read-only register is
            ' never removed. When both attributes are set, the read-only code and message win,
            ' because that test runs second.
            fa = System.IO.File.GetAttributes(m_ServerAppDomainFile)
            ' Compare file attributes with FileAttributes.ReadOnly set. 
            If (((fa And FileAttributes.Offline) = FileAttributes.Offline) Or ((fa And FileAttributes.ReadOnly) = FileAttributes.ReadOnly)) Then
                If (fa And FileAttributes.Offline) = FileAttributes.Offline Then
                    m_ErrorState = ErrorState.OtherError
                    m_CurrentErrorCode = ErrorCodes.FileIsOffline
                    m_CurrentErrorMsg = "The Application Domain File is currently unavailable and may be locked by another user"
                End If
                If (fa And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    m_ErrorState = ErrorState.OtherError
                    m_CurrentErrorCode = ErrorCodes.FileIsReadOnly
                    m_CurrentErrorMsg = "The Application Domain File is currently set to read-only"
                End If
                IsLocked = False
                Return False
            End If

            Try
                ' On failure the old register is still on disk and the lock is cleared, so the
                ' caller can retry.
                System.IO.File.Delete(m_ServerAppDomainFile)
            Catch ex As Exception
                m_ErrorState = ErrorState.SystemException
                m_CurrentErrorCode = ErrorCodes.ErrorCreatingDomainFile
                m_CurrentErrorMsg = ex.Message
                IsLocked = False
                Return False
            End Try
            Dim xDoc As XmlSerializer
            Dim fs As FileStream
            xDoc = New XmlSerializer(GetType(CRApplicationDomain()))
            ' Create makes a new file in place of the deleted one, holding only the remaining
            ' domains.
            fs = New FileStream(m_ServerAppDomainFile, FileMode.Create)
            xDoc.Serialize(fs, CRNewDoms)
            fs.Close()
            IsLocked = False
            Return True
        End If


    End Function

    ''' <summary>
    ''' Returns Object holding True or False. Only the register entry changes: no folders are moved
    ''' or created, and NewPath is stored as given, with no "\" appended.
    ''' </summary>
    Public Function EditApplicationDomainPath(ByVal AppDomain As String, ByVal NewPath As String)
        If IsLocked Then
            m_CurrentErrorCode = ErrorCodes.IsLocked
            m_CurrentErrorMsg = "Project File is currently locked, please wait a moment and try your request again"
            m_ErrorState = ErrorState.WriteError
            Return False
        Else
            IsLocked = True


            Dim ad As CRApplicationDomain
            Dim bFound As Boolean = False

            m_CurrentAppDomains = Nothing
            ReadAppDomainFileWhileLocked()


            ' Every entry with that name gets the new path, and the changed array is written back
            ' below.
            For Each ad In m_CurrentAppDomains
                If ad.m_ApplicationDomainName = AppDomain Then
                    ad.m_FilePath = NewPath
                    bFound = True
                End If
            Next

            If Not bFound Then
                m_CurrentErrorCode = ErrorCodes.ProjectNotExists
                m_CurrentErrorMsg = "Application Domain does not exist"
                m_ErrorState = ErrorState.ReadError
                IsLocked = False
                Return False
            End If


            'Check file attributes for hidden files or read only
            Dim fa As System.IO.FileAttributes

            ' Same checks as in DeleteApplicationDomain; the path change made in memory is
            ' discarded when the file cannot be rewritten.
            fa = System.IO.File.GetAttributes(m_ServerAppDomainFile)
            ' Compare file attributes with FileAttributes.ReadOnly set. 
            If (((fa And FileAttributes.Offline) = FileAttributes.Offline) Or ((fa And FileAttributes.ReadOnly) = FileAttributes.ReadOnly)) Then
                If (fa And FileAttributes.Offline) = FileAttributes.Offline Then
                    m_ErrorState = ErrorState.OtherError
                    m_CurrentErrorCode = ErrorCodes.FileIsOffline
                    m_CurrentErrorMsg = "The Application Domain File is currently unavailable and may be locked by another user"
                End If
                If (fa And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    m_ErrorState = ErrorState.OtherError
                    m_CurrentErrorCode = ErrorCodes.FileIsReadOnly
                    m_CurrentErrorMsg = "The Application Domain File is currently set to read-only"
                End If
                IsLocked = False
                Return False
            End If

            Try
                System.IO.File.Delete(m_ServerAppDomainFile)
            Catch ex As Exception
                m_ErrorState = ErrorState.SystemException
                m_CurrentErrorCode = ErrorCodes.ErrorCreatingDomainFile
                m_CurrentErrorMsg = ex.Message
                IsLocked = False
                Return False
            End Try
            Dim xDoc As XmlSerializer
            Dim fs As FileStream
            xDoc = New XmlSerializer(GetType(CRApplicationDomain()))
            fs = New FileStream(m_ServerAppDomainFile, FileMode.Create)
            ' Writes the whole array, including the entry changed above.
            xDoc.Serialize(fs, m_CurrentAppDomains)
            fs.Close()
            IsLocked = False
            Return True
        End If

    End Function

    Private Sub GetVersion()
        Dim nowAssm As Assembly = Assembly.GetExecutingAssembly
        m_CurrentVersion = nowAssm.GetName.Version
    End Sub
    ''' <summary>
    ''' Returns exactly the result of File.Exists.
    ''' </summary>
    Public Function DoesFileExist(ByVal sFilename As String) As Boolean
        'True if file is found
        'False if File doesnt exist
        Dim bFound As Boolean = True

        If Not File.Exists(sFilename) Then
            'first, file must exist
            bFound = False
        End If

        Return bFound

    End Function

    ''' <summary>
    ''' Creates the domain folder and seven subfolders, XML, ODBC, OLEDB, Text, Hash, Custom and
    ''' Jobs, skipping any that already exist. The "\" appended here changes the caller's object,
    ''' because a reference type passed ByVal still points to the same instance.
    ''' </summary>
    Private Sub CreateAppDomainDirectories(ByVal crDom As CRApplicationDomain)

        ' A "\" is added to the domain's path when it lacks one, so the register and every reader
        ' that joins path and name see "C:\Data\": "C:\Data" or "C:\Data\" and "Sales" give
        ' "C:\Data\Sales". The default domain's m_ServerDirectory always ends in "\".
        If crDom.m_FilePath.Chars(crDom.m_FilePath.Length - 1) <> "\" Then
            crDom.m_FilePath += "\"
        End If
        ' sPath has no trailing "\", so each subfolder is joined with an explicit one, for example
        ' "D:\Data\Sales\Jobs".
        Dim sPath As String = crDom.m_FilePath & crDom.m_ApplicationDomainName
        If Not Directory.Exists(sPath) Then
            Directory.CreateDirectory(sPath)
        End If
        If Not Directory.Exists(sPath & "\" & "XML") Then
            Directory.CreateDirectory(sPath & "\" & "XML")
        End If
        If Not Directory.Exists(sPath & "\" & "ODBC") Then
            Directory.CreateDirectory(sPath & "\" & "ODBC")
        End If
        If Not Directory.Exists(sPath & "\" & "OLEDB") Then
            Directory.CreateDirectory(sPath & "\" & "OLEDB")
        End If
        If Not Directory.Exists(sPath & "\" & "Text") Then
            Directory.CreateDirectory(sPath & "\" & "Text")
        End If
        If Not Directory.Exists(sPath & "\" & "Hash") Then
            Directory.CreateDirectory(sPath & "\" & "Hash")
        End If
        If Not Directory.Exists(sPath & "\" & "Custom") Then
            Directory.CreateDirectory(sPath & "\" & "Custom")
        End If
        If Not Directory.Exists(sPath & "\" & "Jobs") Then
            Directory.CreateDirectory(sPath & "\" & "Jobs")
        End If

    End Sub
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Stored in m_CurrentErrorCode. The values count from 0 in the order listed.
    ''' </summary>
    Enum ErrorCodes
        IsLocked
        ProjectExists
        ProjectNotExists
        ErrorCreatingDomainFile
        FileIsReadOnly
        FileIsOffline
    End Enum
    ''' <summary>
    ''' The broad kind of the last failure; reads and successful checks set NoError.
    ''' </summary>
    Enum ErrorState
        NoError
        ReadError
        WriteError
        OtherError
        SystemException
    End Enum

#End Region

End Class

#Region "Server File Structure XML Helper class"
''' <summary>
''' XmlSerializer writes only public fields, so the private collection never reaches the file.
''' BuildFsArray must run before saving and BuildFsCollection after loading, which the functions
''' class below does.
''' </summary>
<Serializable()> _
Public Class CRFileStructureMetaData
    ' root file object.
    ' It holds all the information to be serialized into an XML file.

    Public Fs As FileStructure()
    Public DataType As String
    Public Name As String
    Public Catalog As String
    Public Schema As String
    Public Tablename As String
    Public ApplicationDomain As String
    Public CreatedOn As String
    Public CurrentVersion As String
    Public UserWhoCreated As String
    Public DSN As String
    ''' <summary>
    ''' Folder used by the one-argument SaveFileStructureMetaData.
    ''' </summary>
    Public FilePath As String

    ''' <summary>
    ''' The initializer runs in the constructor, which XmlSerializer also calls, so a loaded object
    ''' starts with an empty collection that BuildFsCollection then fills.
    ''' </summary>
    Private m_FileStruct As New CRFileStructure
    ''' <summary>
    ''' Untyped, and set only by BuildFsCollection, to the same collection object as m_FileStruct.
    ''' </summary>
    Private FsObject


    ''' <summary>
    ''' An empty collection leaves Fs as Nothing. The Int16 index limits this to 32,767 entries
    ''' before it overflows.
    ''' </summary>
    Public Sub BuildFsArray()
        ' Convert the collection to a normal array
        If m_FileStruct Is Nothing Then
            ' m_FileStruct is Nothing only after SetFileStructureCollection was given Nothing. Fs
            ' then keeps its earlier contents.
            Exit Sub
        End If

        Dim fsFileStructure As FileStructure
        Dim intI As Int16 = 0

        ' Reset first so no earlier entries remain. ReDim Preserve grows the array by one per
        ' item: three items give sizes 1, 2 and 3.
        Fs = Nothing
        For Each fsFileStructure In m_FileStruct
            ReDim Preserve Fs(intI)
            Fs(intI) = fsFileStructure
            intI += 1
        Next
    End Sub

    ''' <summary>
    ''' Copies Fs into the collection, replacing its contents. When Fs is Nothing, the collection
    ''' and FsObject are left as they are.
    ''' </summary>
    Public Sub BuildFsCollection()
        ' Convert a normal array to the collection
        If Fs Is Nothing Then Exit Sub
        m_FileStruct.Clear()
        Dim FileStructure As FileStructure
        For Each FileStructure In Fs
            m_FileStruct.Add(FileStructure)
        Next
        FsObject = m_FileStruct
    End Sub

    ''' <summary>
    ''' Returns the collection itself, so changes made through it show in the next BuildFsArray.
    ''' </summary>
    Public Function GetFileStructureCollection() As CRFileStructure

        Return m_FileStruct

    End Function
    ''' <summary>
    ''' Nothing until BuildFsCollection has run.
    ''' </summary>
    Public Function GetFsObject()

        Return FsObject

    End Function
    ''' <summary>
    ''' Returns no value. Neither overload updates FsObject, which keeps the earlier collection
    ''' until BuildFsCollection runs.
    ''' </summary>
    Public Function SetFileStructureCollection(ByVal vCRFs As CRFileStructure)

        m_FileStruct = vCRFs

    End Function
    ''' <summary>
    ''' Takes an untyped argument, which is converted to CRFileStructure on assignment and fails at
    ''' run time when it cannot be. A typed argument selects the overload above.
    ''' </summary>
    Public Function SetFileStructureCollection(ByVal vCRFs)

        m_FileStruct = vCRFs

    End Function

    ''' <summary>
    ''' Fs does not include the new item until BuildFsArray runs.
    ''' </summary>
    Public Sub AddFileStructure(ByVal pFs As FileStructure)

        m_FileStruct.Add(pFs)

    End Sub

End Class

#End Region

''' <summary>
''' Reads and writes file-structure descriptions for one domain. Each object tracks its own lock and
''' last error, and its enums are nested, so they are separate from the register class's enums of
''' the same names.
''' </summary>
Public Class Server_FileStructureMetaDataFunctions

#Region "Members"
    Dim m_CurrentVersion As Version
    Dim m_IsLocked As Boolean
    Dim m_ErrorState As ErrorState
    Dim m_CurrentErrorCode As ErrorCodes
    Dim m_CurrentErrorMsg As String
    Dim m_AppDomain As String
    ''' <summary>
    ''' Nothing when the domain name given to the constructor is not in the register.
    ''' </summary>
    Dim m_AppDomainStruct As CRApplicationDomain
    ''' <summary>
    ''' Set only by a successful GetFileStructureMetaData; a failed read keeps the earlier value.
    ''' </summary>
    Dim m_FsMD As CRFileStructureMetaData

#End Region

#Region "Properties"
    Public Enum ErrorCodes
        IsLocked
        FileExists
        FileNotExists
        ErrorCreatingFile
        FileIsReadOnly
        FileIsOffline
        SystemException
    End Enum
    Public Enum ErrorState
        NoError
        ReadError
        WriteError
        OtherError
        SystemException
    End Enum
    Private Property IsLocked() As Boolean
        Get
            Return m_IsLocked
        End Get
        Set(ByVal Value As Boolean)
            m_IsLocked = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The register object's constructor creates AppDomains.xml if it is missing, and GetAppDomain
    ''' then reads it. An unreadable register throws out of this constructor.
    ''' </summary>
    Public Sub New(ByVal AppDomain As String)
        Dim adFs As New Server_ApplicationDomainFunctions
        m_AppDomainStruct = adFs.GetAppDomain(AppDomain)
        m_AppDomain = AppDomain
        adFs = Nothing
        GetVersion()
        IsLocked = False

    End Sub

    ''' <summary>
    ''' Nothing until a description has been read successfully.
    ''' </summary>
    Public ReadOnly Property FileStructureMetaData() As CRFileStructureMetaData
        Get
            Return m_FsMD
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return m_CurrentVersion.ToString
        End Get
    End Property

    ''' <summary>
    ''' These two properties are the only way to see why a method returned False.
    ''' </summary>
    Public ReadOnly Property CurrentErrorMsg() As String
        Get
            Return m_CurrentErrorMsg
        End Get
    End Property

    Public ReadOnly Property CurrentErrorCode() As ErrorCodes
        Get
            Return m_CurrentErrorCode
        End Get
    End Property

    Private Sub GetVersion()
        Dim nowAssm As Assembly = Assembly.GetExecutingAssembly
        m_CurrentVersion = nowAssm.GetName.Version
    End Sub

    Public Function DoesFileExist(ByVal sFilename As String) As Boolean
        'True if file is found
        'False if File doesnt exist
        Dim bFound As Boolean = True

        If Not File.Exists(sFilename) Then
            'first, file must exist
            bFound = False
        End If

        Return bFound

    End Function

    ''' <summary>
    ''' Reads a description into m_FsMD and returns False on failure, with the reason in the error
    ''' fields. "D:\Data\Sales\XML" and "Orders" give "D:\Data\Sales\XML\Orders.xml". The lock is
    ''' not checked.
    ''' </summary>
    Public Function GetFileStructureMetaData(ByVal sName As String, ByVal sFilePath As String) As Boolean
        Dim fs As FileStream
        Dim xDoc As XmlSerializer
        Dim sFileName As String
        Dim bSuccessful As Boolean = True
        ' An empty sFilePath throws here, outside the Try, so the exception reaches the caller
        ' instead of a False return.
        If sFilePath.Chars(sFilePath.Length - 1) <> "\" Then
            sFilePath = sFilePath & "\"
        End If
        sFileName = sFilePath & sName & ".xml"
        Try
            xDoc = New XmlSerializer(GetType(CRFileStructureMetaData))
            fs = New FileStream(sFileName, FileMode.Open)
            m_FsMD = CType(xDoc.Deserialize(fs), CRFileStructureMetaData)
        Catch ex As Exception
            m_CurrentErrorCode = ErrorCodes.SystemException
            m_CurrentErrorMsg = ex.Message
            m_ErrorState = ErrorState.ReadError
            bSuccessful = False
        Finally
            If Not fs Is Nothing Then
                fs.Close()
            End If
        End Try
        ' The collection is rebuilt from Fs only after a full read, so callers can use
        ' GetFileStructureCollection at once.
        If bSuccessful Then
            m_FsMD.BuildFsCollection()
            m_ErrorState = ErrorState.NoError
        End If
        Return bSuccessful

    End Function

    ''' <summary>
    ''' Saves to FsMD.FilePath. bRet is a String, so the returned Boolean is held as text and CType
    ''' turns it back. Any exception from the call, such as an empty path, becomes a False return.
    ''' </summary>
    Public Function SaveFileStructureMetaData(ByVal FsMD As CRFileStructureMetaData) As Boolean
        'Override for main app to save right to default area
        Dim bRet As String = True
        Try
            bRet = SaveFileStructureMetaData(FsMD, FsMD.FilePath)
        Catch ex As Exception
            m_CurrentErrorCode = ErrorCodes.SystemException
            m_CurrentErrorMsg = ex.Message
            m_ErrorState = ErrorState.SystemException
            bRet = False
        End Try

        Return CType(bRet, Boolean)
    End Function
    ''' <summary>
    ''' Copies the collection into Fs before serializing, so recent additions reach the file. "D:\X"
    ''' and Name "Orders" give "D:\X\Orders.xml", and FileMode.Create replaces any file already
    ''' there.
    ''' </summary>
    Public Function SaveFileStructureMetaData(ByVal FsMD As CRFileStructureMetaData, ByVal sSaveToPath As String) As Boolean
        Dim fs As FileStream
        Dim xDoc As XmlSerializer
        Dim sFileName As String
        Dim bSuccessful As Boolean = True
        If IsLocked Then
            m_CurrentErrorCode = ErrorCodes.IsLocked
            m_CurrentErrorMsg = "Project File is currently locked, please wait a moment and try your request again"
            m_ErrorState = ErrorState.WriteError
            Return False
        Else
            IsLocked = True

            FsMD.BuildFsArray()
            If sSaveToPath.Chars(sSaveToPath.Length - 1) <> "\" Then
                sSaveToPath = sSaveToPath & "\"
            End If
            sFileName = sSaveToPath & FsMD.Name & ".xml"
            Try
                xDoc = New XmlSerializer(GetType(CRFileStructureMetaData))
                fs = New FileStream(sFileName, FileMode.Create)
                xDoc.Serialize(fs, FsMD)
            Catch ex As Exception
                m_CurrentErrorCode = ErrorCodes.SystemException
                m_CurrentErrorMsg = ex.Message
                m_ErrorState = ErrorState.WriteError
                bSuccessful = False
            Finally
                If Not fs Is Nothing Then
                    fs.Close()
                End If
                ' Runs whether or not the write succeeded, so a failed save does not block later
                ' saves on this instance.
                IsLocked = False
            End Try
        End If
        Return bSuccessful

    End Function


End Class
