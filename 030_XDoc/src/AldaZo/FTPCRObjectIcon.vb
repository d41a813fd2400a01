' Models one FTP step on a document's design surface. It holds server, login, paths, file list and
' run timing, and turns them into an FTP command script plus a batch script that runs the
' command-line ftp client on it. Property setters write private cache fields, rebuild both scripts
' through BuildScripts and flag the document as changed. Persistence goes through the
' xmlFTPCRObject holder: SyncronizeSerializedMembers copies the caches into it before serializing,
' and InitializeSerializedMembers copies them back afterwards. Clone, ValidateObject and the
' Execute/ExecutionOrder setters build on that state.
Imports XDoc.AldaZo
Imports PelreTo.PririRia
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace AldaZo
''' <summary>
''' Implementing ISerializable means binary formatting stores only what GetObjectData adds and
''' rebuilds the object through the (info, context) constructor.
''' </summary>
<Serializable()> Public Class FTPCRObjectIcon : Inherits CRObjectIcon : Implements ISerializable
    ''' <summary>
    ''' pDoc and ptrConn are ByRef, but only their values are stored. Initialize runs last, so the
    ''' FTP settings start at their defaults rather than anything passed in.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)

        MyConnection = ptrConn
        ServerWaitTime = WaitTime

        Dim EO As New ExecutionOrder
        ' m_Runtime is still 0 here, which is FTPRuntimes.BeforeJob, so the order number is drawn
        ' from the BeforeJob sequence to match it.
        m_ExecutionOrder = EO.GetNextExecutionOrder(pDoc, FTPRuntimes.BeforeJob.ToString())
        EO = Nothing

        Initialize()

    End Sub

    ''' <summary>
    ''' XmlSerializer needs this constructor when Clone deserializes a copy. MyConnection and
    ''' ServerWaitTime stay at Nothing and 0 until SetExternalMembers supplies them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        MyConnection = Nothing
        m_ServerWaitTime = 0
        m_ExecutionOrder = 0

        Initialize()

    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New()

        ' If the stored holder cannot be read, xmlFTPCRObject is left as Nothing.
        ' InitializeSerializedMembers reads from this holder, so it will fail if called in that
        ' state.
        Try
            xmlFTPCRObject = CType(info.GetValue("xmlFTPCRObject", GetType(xmlFTPCRObjectIcon)), xmlFTPCRObjectIcon)
        Catch ex As System.Exception
            xmlFTPCRObject = Nothing
        End Try

        ' Initialize is not called on this path, so the m_ caches keep their type defaults and the
        ' F4/Selected handlers are not attached here.
        Deserialize(info, context)

    End Sub

    ''' <summary>
    ''' Stores the holder exactly as it is, so SyncronizeSerializedMembers must run first for the
    ''' current property values to be written.
    ''' </summary>
    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("xmlFTPCRObject", xmlFTPCRObject)
        Serialize(info, context)

    End Sub

    ''' <summary>
    ''' Re-attaches the parts kept out of serialized state, which are the connection and wait time
    ''' plus the base class's document, container and image lists. Call it after loading or cloning.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime

    End Sub

    ''' <summary>
    ''' Copies 15 cache fields into the holder. ServerWaitTime and MyConnection are not among them,
    ''' so they never round-trip. Any new cache field must be added here, in
    ''' InitializeSerializedMembers and in xmlFTPCRObjectIcon.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()

        'IMPORTANT NOTE: You must set any XML serializable members, here.
        xmlFTPCRObject.m_Direction = m_Direction
        xmlFTPCRObject.m_Files = m_Files
        xmlFTPCRObject.m_FTPScript = m_FTPScript
        xmlFTPCRObject.m_Generate = m_Generate
        xmlFTPCRObject.m_LocalPath = m_LocalPath
        xmlFTPCRObject.m_PostFTPOpSysCommands = m_PostFTPOpSysCommands
        xmlFTPCRObject.m_PreFTPOpSysCommands = m_PreFTPOpSysCommands
        xmlFTPCRObject.m_Pwd = m_Pwd
        xmlFTPCRObject.m_Server = m_Server
        xmlFTPCRObject.m_ServerPath = m_ServerPath
        xmlFTPCRObject.m_TransferType = m_TransferType
        xmlFTPCRObject.m_UserName = m_UserName
        xmlFTPCRObject.m_BatchFileScript = m_BatchFileScript
        xmlFTPCRObject.m_Runtime = m_Runtime
        xmlFTPCRObject.m_ExecutionOrder = m_ExecutionOrder
        MyBase.SyncronizeSerializedMembers()

    End Sub

    ''' <summary>
    ''' This is the reverse of SyncronizeSerializedMembers and writes the fields directly, so no
    ''' setter runs and neither the scripts nor the document-changed flag are touched.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()

        'IMPORTANT NOTE: You must initialize any XML serialized members, here.
        m_Direction = xmlFTPCRObject.m_Direction
        m_Files = xmlFTPCRObject.m_Files
        m_FTPScript = xmlFTPCRObject.m_FTPScript
        m_Generate = xmlFTPCRObject.m_Generate
        m_LocalPath = xmlFTPCRObject.m_LocalPath
        m_PostFTPOpSysCommands = xmlFTPCRObject.m_PostFTPOpSysCommands
        m_PreFTPOpSysCommands = xmlFTPCRObject.m_PreFTPOpSysCommands
        m_Pwd = xmlFTPCRObject.m_Pwd
        m_Server = xmlFTPCRObject.m_Server
        m_ServerPath = xmlFTPCRObject.m_ServerPath
        m_TransferType = xmlFTPCRObject.m_TransferType
        m_UserName = xmlFTPCRObject.m_UserName
        m_BatchFileScript = xmlFTPCRObject.m_BatchFileScript
        m_Runtime = xmlFTPCRObject.m_Runtime
        m_ExecutionOrder = xmlFTPCRObject.m_ExecutionOrder
        MyBase.InitializeSerializedMembers()

    End Sub

    ''' <summary>
    ''' Sets defaults of download, binary, generate on and empty strings. The empty strings let
    ''' BuildScripts call Trim without a Nothing check. m_Runtime and m_ExecutionOrder are left to
    ''' the constructors.
    ''' </summary>
    Private Sub Initialize()

        m_Direction = FTPDirections.get
        m_Files = ""
        m_FTPScript = ""
        m_Generate = FTPGenerate.Yes
        m_LocalPath = ""
        m_PostFTPOpSysCommands = ""
        m_PreFTPOpSysCommands = ""
        m_Pwd = ""
        m_Server = ""
        m_ServerPath = ""
        m_TransferType = FTPTypes.binary
        m_UserName = ""
        m_BatchFileScript = ""

        ' A new holder is created each time, so an instance built through any constructor that
        ' runs Initialize has somewhere to sync into.
        xmlFTPCRObject = New xmlFTPCRObjectIcon

        ' Both ordinary constructors call Initialize, so each such instance subscribes once to the
        ' base F4 and Selected events.
        AddHandler CRObjectF4, AddressOf FTPCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf FTPCRObjectIcon_Selected

    End Sub

    ''' <summary>
    ''' Every property is XmlIgnore, so the XML carries the public holder field and not the
    ''' properties. Syncing first and unpacking on the copy afterwards is what carries the settings
    ''' across. The copy's MyConnection and ServerWaitTime are Nothing and 0.
    ''' </summary>
    Public Function Clone() As FTPCRObjectIcon

        Try
            Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(FTPCRObjectIcon))
            Dim ms As New System.IO.MemoryStream

            SyncronizeSerializedMembers()
            ser.Serialize(ms, Me)

            ' The stream must be rewound after writing, or Deserialize would start reading at the
            ' end.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Clone = CType(ser.Deserialize(ms), FTPCRObjectIcon)
            Clone.InitializeSerializedMembers()

        Catch ex As System.Exception
            Throw ex
        End Try

    End Function

    Public Sub InitCacheProperties()

    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty list when nothing is wrong, so callers must test for
    ''' Nothing. Every entry is an Error-type warning.
    ''' </summary>
    Public Shadows Function ValidateObject(ByVal IsOutput As Boolean) As Collections.ArrayList

        'VALIDATE THE FOLLOWING:
        Dim AllWarnings As Collections.ArrayList = New Collections.ArrayList
        Dim NewWarning As ValidationWarningClass

        ' Server, local path and files are only required when the script is generated. With
        ' Generate = No, just the Alias and Name checks apply.
        If m_Generate = FTPCRObjectIcon.FTPGenerate.Yes Then
            If m_Server.Trim() = "" Then

                NewWarning = New ValidationWarningClass
                NewWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                ' For example, Name "FTP1" and Alias "Daily" give "FTP1 (Daily)".
                NewWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                NewWarning.ObjectType = "FTP"
                NewWarning.Comment = "Server Property: You must specify a server IP or DNS Name"
                AllWarnings.Add(NewWarning)

            End If

            If m_LocalPath.Trim() = "" Then

                NewWarning = New ValidationWarningClass
                NewWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                NewWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                NewWarning.ObjectType = "FTP"
                NewWarning.Comment = "LocalPath Property: You must specify a local path to the files upload/download location"
                AllWarnings.Add(NewWarning)

            End If

            If m_Files.Trim() = "" Then

                NewWarning = New ValidationWarningClass
                NewWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                NewWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                NewWarning.ObjectType = "FTP"
                ' Only the wording depends on the direction: get reads as a download and put as an
                ' upload.
                If m_Direction = FTPDirections.get Then
                    NewWarning.Comment = "Please specify the Files that will be downloaded from the remote server"
                Else
                    NewWarning.Comment = "Please specify the Files that will be uploaded to the remote server"
                End If
                AllWarnings.Add(NewWarning)

            End If
        End If

        If Me.Alias.Trim() = "" Then

            NewWarning = New ValidationWarningClass
            NewWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            NewWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            NewWarning.ObjectType = "FTP"
            NewWarning.Comment = "Alias cannot be null"
            AllWarnings.Add(NewWarning)

        End If

        If Me.Name.Trim() = "" Then

            NewWarning = New ValidationWarningClass
            NewWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            NewWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            NewWarning.ObjectType = "FTP"
            NewWarning.Comment = "Object Name property cannot be null"
            AllWarnings.Add(NewWarning)

        End If

        If AllWarnings.Count = 0 Then AllWarnings = Nothing
        Return AllWarnings

    End Function

    Public Function BuildConnectString() As String
        Return ""
    End Function

    ''' <summary>
    ''' The name is built from the trimmed Alias, so " Daily " gives "DailyFTPFile.ftp". This
    ''' matches the file name written into the batch command by BuildScripts.
    ''' </summary>
    Public Function GetFTPFileName() As String
        Return Me.Alias.Trim() & "FTPFile.ftp"
    End Function

    Public Function GetBatchFileName() As String
        Return Me.Alias.Trim() & "BatchFile.bat"
    End Function

    Public Function GetOutputFileName() As String
        Return Me.Alias.Trim() & "Output.txt"
    End Function

    ''' <summary>
    ''' Always rebuilds the batch script, but only rebuilds the FTP script when Generate is Yes.
    ''' This is how a hand-edited FTPScript survives later edits. Only the pre and post command
    ''' fields are checked for Nothing; the other string fields must already be non-Nothing.
    ''' </summary>
    Public Sub BuildScripts()

        Dim FileParts() As String
        Dim R As Integer
        ' Despite its name, CrLf holds vbLf, so every generated line ends in a single line feed.
        Dim CrLf As String = vbLf

        m_BatchFileScript = ""
        If Not m_PreFTPOpSysCommands Is Nothing AndAlso m_PreFTPOpSysCommands.Trim <> "" Then
            m_BatchFileScript = m_PreFTPOpSysCommands & CrLf & CrLf
        End If

        ' -n stops automatic login, which is why the FTP script sends a "user" command. -i turns
        ' off per-file prompts so mget/mput run unattended, and -s: names the script file. The
        ' client's output is redirected to the Alias-based Output.txt file.
        m_BatchFileScript &= "ftp -n -i -s:" & Me.Alias.Trim & "FTPFile.ftp >" & Me.Alias.Trim & "Output.txt" & CrLf & CrLf

        If Not m_PostFTPOpSysCommands Is Nothing AndAlso m_PostFTPOpSysCommands.Trim <> "" Then
            m_BatchFileScript &= m_PostFTPOpSysCommands & CrLf & CrLf
        End If

        If m_Generate = FTPGenerate.Yes Then
            ' The script is rebuilt from scratch. For server "host", user "u", password "p",
            ' LocalPath "C:\in", no ServerPath, binary and Files "*" with get, it reads: open
            ' host, user u, p, a blank line, lcd C:\in, type binary, mget *, a blank line, quit.
            m_FTPScript = ""
            m_FTPScript &= "open " & m_Server & CrLf
            m_FTPScript &= "user " & m_UserName & CrLf
            ' The password sits on its own line after the "user" command and is followed by an
            ' extra blank line.
            m_FTPScript &= m_Pwd & CrLf & CrLf
            If m_LocalPath.Trim <> "" Then
                m_FTPScript &= "lcd " & m_LocalPath & CrLf
            End If
            If m_ServerPath.Trim <> "" Then
                m_FTPScript &= "cd " & m_ServerPath & CrLf
            End If
            ' The enum names are lowercase, so ToString writes valid commands such as "type
            ' binary".
            m_FTPScript &= "type " & m_TransferType.ToString() & CrLf
            ' The comparison trims, so "  *" still produces mget/mput even though the Files setter
            ' only collapses values whose first character is "*".
            If m_Files.Trim() = "*" Then
                If m_Direction = FTPDirections.get Then
                    m_FTPScript &= "mget *" & CrLf
                Else
                    m_FTPScript &= "mput *" & CrLf
                End If
            ElseIf m_Files.Trim() <> "" Then
                ' One transfer line is written per non-blank line. Files "a.txt", "", "b.txt" with
                ' put gives "put a.txt" and "put b.txt". The parts are written untrimmed.
                FileParts = m_Files.Split(CChar(vbLf))
                For R = 0 To FileParts.GetUpperBound(0)
                    If FileParts(R).Trim <> "" Then
                        m_FTPScript &= m_Direction.ToString() & " " & FileParts(R) & CrLf
                    End If
                Next
            End If
            m_FTPScript &= CrLf
            m_FTPScript &= "quit" & CrLf
        End If

    End Sub

    Private Sub FTPCRObjectIcon_F4()

        ' F4 passes True and selection passes False as the first argument. Both place the
        ' properties view at ((Left+Width)/3, (Top+Height)/5) of the container, rounded by CInt,
        ' so Left 100 and Width 500 give x 200.
        XDocument.ShowProperties(True, Me, Me.Name, CInt((Me.Container.Left + Me.Container.Width) / 3), CInt((Me.Container.Top + Me.Container.Height) / 5))

    End Sub

    Private Sub FTPCRObjectIcon_Selected()

        XDocument.ShowProperties(False, Me, Me.Name, CInt((Me.Container.Left + Me.Container.Width) / 3), CInt((Me.Container.Top + Me.Container.Height) / 5))

    End Sub

    ''' <summary>
    ''' A double-click takes the same path as F4.
    ''' </summary>
    Private Sub FTPCRObjectIcon_DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick

        FTPCRObjectIcon_F4()

    End Sub

#Region " Execution/Runtime Enums "

    ''' <summary>
    ''' The explicit values matter because m_Runtime starts at 0, which makes a new object
    ''' BeforeJob. The names are also passed as strings to ExecutionOrder.
    ''' </summary>
    Public Enum FTPRuntimes
        BeforeJob = 0
        AfterJob = 1
        WithinSequence = 2
    End Enum

#End Region

#Region " FTP Enums "
    ''' <summary>
    ''' The member names are written verbatim into the FTP script as commands, so renaming them
    ''' changes the generated script.
    ''' </summary>
    Public Enum FTPDirections
        [get]
        [put]
    End Enum

    Public Enum FTPTypes
        [ascii]
        [binary]
    End Enum

    Public Enum FTPGenerate
        [Yes]
        [No]
    End Enum

#End Region

#Region " Object Variables and Properties"

    ''' <summary>
    ''' Kept out of XML along with ServerWaitTime. SetExternalMembers must restore both after a load
    ''' or Clone.
    ''' </summary>
    <XmlIgnore()> Public MyConnection As SmartConnection

    <Browsable(False), XmlIgnore()> Public Property ServerWaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    'Cache variables
    Private m_Direction As FTPDirections
    Private m_Server As String
    Private m_UserName As String
    Private m_Pwd As String
    Private m_ServerPath As String
    Private m_LocalPath As String
    Private m_Files As String
    Private m_FTPScript As String
    Private m_Generate As FTPGenerate
    Private m_PreFTPOpSysCommands As String
    Private m_PostFTPOpSysCommands As String
    Private m_TransferType As FTPTypes
    Private m_BatchFileScript As String
    Private m_Runtime As FTPRuntimes
    Private m_ExecutionOrder As Integer
    Private m_ServerWaitTime As Integer

    'XML Serialized object
    Public xmlFTPCRObject As xmlFTPCRObjectIcon

    <Browsable(False), XmlIgnore()> _
    Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
            ' Unlike SetDocChanged, this writes to XDocument without a Nothing check, so a
            ' document must be attached before setting.
            Me.XDocument.DocumentChanged = True
        End Set
    End Property

    <Editor(GetType(UITypeSelectPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Description("The full path to the text file")> <Category("Data Settings")> <XmlIgnore()> _
    Public Property LocalPath() As String
        Get
            Return m_LocalPath
        End Get
        Set(ByVal Value As String)
            m_LocalPath = Value
            ' The document is flagged before the trailing backslash is trimmed. A value of Nothing
            ' would make the Trim below throw.
            SetDocChanged(True)

            If m_LocalPath.Trim <> "" Then
                ' Only one trailing backslash is removed, so "C:\data\" becomes "C:\data" and
                ' "C:\data\\" becomes "C:\data\". BuildScripts runs afterwards, so the lcd line
                ' uses the trimmed path.
                If m_LocalPath.Chars(m_LocalPath.Length - 1) = "\" Then
                    m_LocalPath = m_LocalPath.Substring(0, m_LocalPath.Length - 1)
                End If
            End If

            BuildScripts()
        End Set
    End Property

    <Description("Get = Download, Put = Upload")> <Category("Data Settings")> <XmlIgnore()> _
    Public Property Direction() As FTPDirections
        Get
            Return m_Direction
        End Get
        Set(ByVal Value As FTPDirections)
            m_Direction = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Description("Automatically generate FTPScript, to override script set to No")> <Category("Data Settings")> <XmlIgnore()> _
    Public Property Generate() As FTPGenerate
        Get
            Return m_Generate
        End Get
        Set(ByVal Value As FTPGenerate)
            ' Switching back to Yes regenerates FTPScript at once and discards any hand-edited
            ' script.
            m_Generate = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Description("FTP Transfer type (Ascii or Binary)")> <Category("Data Settings")> <XmlIgnore()> _
    Public Property TransferType() As FTPTypes
        Get
            Return m_TransferType
        End Get
        Set(ByVal Value As FTPTypes)
            m_TransferType = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Description("Server IP address or DNS name")> <Category("Data Settings")> <XmlIgnore()> _
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Description("Username and Password used to connect to the server")> <XmlIgnore()> _
    <Category("Data Settings")> _
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), XmlIgnore()> _
    Public Property Password() As String
        Get
            Return m_Pwd
        End Get
        Set(ByVal Value As String)
            ' Hidden from the property grid. Setting it rebuilds the scripts but does not mark the
            ' document changed.
            m_Pwd = Value
            BuildScripts()
        End Set
    End Property

    <Description("Working path on the remote server")> <Category("Data Settings")> <XmlIgnore()> _
    Public Property ServerPath() As String
        Get
            Return m_ServerPath
        End Get
        Set(ByVal Value As String)
            m_ServerPath = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Description("Files to upload or download. Insert one file per line. To download all files in the specified direction put a * character")> <Category("Data Settings")> <XmlIgnore()> _
    <Editor(GetType(UITypeFTPFilesEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Files() As String
        Get
            Return m_Files
        End Get
        Set(ByVal Value As String)
            m_Files = Value
            If Not m_Files Is Nothing AndAlso m_Files.Trim <> "" Then
                ' Any value starting with "*" collapses to "*", so "*.txt" becomes "*" and the
                ' script gets a plain mget/mput *.
                If m_Files.Length >= 1 AndAlso m_Files.Chars(0) = "*" Then
                    m_Files = "*"
                End If
            End If
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Editor(GetType(UITypeFTPScriptEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("Data Settings")> <Description("Actual FTP script to be run")> <XmlIgnore()> _
    Public Property FTPScript() As String
        Get
            Return m_FTPScript
        End Get
        Set(ByVal Value As String)
            ' BuildScripts is not called, so this text stays until a setter rebuilds the scripts
            ' while Generate is Yes.
            m_FTPScript = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), XmlIgnore()> _
    Public Property BatchFileScript() As String
        Get
            Return m_BatchFileScript
        End Get
        Set(ByVal Value As String)
            ' Every setter that calls BuildScripts rebuilds this value, so a direct edit lasts
            ' only until the next such change.
            m_BatchFileScript = Value
            XDocument.DocumentChanged = True
        End Set
    End Property

    <Editor(GetType(UITypeFTPPreOpSysCommandsEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("Data Settings")> <Description("Operating system commands to run prior to executing the FTP Script")> <XmlIgnore()> _
    Public Property PreFTPOpSysCommands() As String
        Get
            Return m_PreFTPOpSysCommands
        End Get
        Set(ByVal Value As String)
            ' These setters call BuildScripts, so the batch script picks up this text at once.
            m_PreFTPOpSysCommands = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Editor(GetType(UITypeFTPPostOpSysCommandsEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("Data Settings")> <Description("Operating system commands to run after executing the FTP Script")> <XmlIgnore()> _
    Public Property PostFTPOpSysCommands() As String
        Get
            Return m_PostFTPOpSysCommands
        End Get
        Set(ByVal Value As String)
            m_PostFTPOpSysCommands = Value
            BuildScripts()
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(True), Category("Data Settings"), Description("When multiple Execute, DataBeacon and/or FTP objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence."), XmlIgnore()> _
    Public Property ExecutionOrder() As Integer
        Get
            Return m_ExecutionOrder
        End Get
        Set(ByVal Value As Integer)

            Dim EO As New ExecutionOrder
            ' Uniqueness is checked against the current runtime's name, such as "AfterJob". On a
            ' clash the old value is kept and only a message is shown.
            If EO.DoesExecutionOrderExist(XDocument, m_Runtime.ToString(), Value) = True Then
                MsgBox("Execution Order must be a unique integer value across all execution based objects (Execute, DataBeacon, and/or FTP)", MsgBoxStyle.OkOnly, "Warning")
            Else
                m_ExecutionOrder = Value
                SetDocChanged(True)
            End If
            EO = Nothing

        End Set
    End Property

    ''' <summary>
    ''' A raw setter with no job-type checks, no renumbering and no change flag. The Execute
    ''' property is the checked route.
    ''' </summary>
    <RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Browsable(False), XmlIgnore()> _
    Public Property SetRunWhen() As FTPRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As FTPRuntimes)
            m_Runtime = Value
        End Set
    End Property

    <Browsable(True), Description("When the command should execute"), Category("Data Settings"), XmlIgnore()> _
    Public Property Execute() As FTPRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As FTPRuntimes)

            Dim PreviousRunSetting As FTPRuntimes = m_Runtime

            ' In a batch process a connected object is always forced to WithinSequence, whatever
            ' value was chosen, and its execution order is left as it is.
            If Me.IsConnected() = True And Me.XDocument.JobType = AldaZo.XDocument.JobTypes.BatchProcess Then
                m_Runtime = FTPRuntimes.WithinSequence
                SetDocChanged(True)
            ElseIf Me.IsConnected() = False And Value = FTPRuntimes.WithinSequence And Me.XDocument.JobType = AldaZo.XDocument.JobTypes.BatchProcess Then
                MsgBox("This object is not currently connected to anything, so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
                m_Runtime = PreviousRunSetting
            ElseIf Me.XDocument.JobType = AldaZo.XDocument.JobTypes.ETLJob And Value = FTPRuntimes.WithinSequence Then
                MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
                m_Runtime = PreviousRunSetting
            Else

                'Go get the new ExecutionOrder
                If m_Runtime <> Value Then
                    Dim EO As New ExecutionOrder
                    ' A real change of runtime, for example BeforeJob to AfterJob, replaces the
                    ' order with the next free number in the new runtime's sequence. Re-selecting
                    ' the same runtime keeps it.
                    m_ExecutionOrder = EO.GetNextExecutionOrder(Me.XDocument, Value.ToString())
                    EO = Nothing
                End If

                m_Runtime = Value
                SetDocChanged(True)

            End If

        End Set
    End Property

    ''' <summary>
    ''' The Nothing guard lets setters run while no document is attached.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Not Me.XDocument Is Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub
#End Region

End Class
End Namespace
