' Holds the settings for one bulk-load data object on a document canvas: connection details,
' target table, pre- and post-load SQL, load-file and FTP paths, and COPY options. It builds
' connect strings, a viewable masked connect string and the COPY command from those fields. All
' state lives in private fields and is copied into the xmlPGCPCRObject mirror before XML or binary
' serialization, then copied back afterwards, because every public property is XmlIgnore. Property
' setters mark the owning XDocument as changed and, for connection fields, rebuild the stored
' connect string. Events raised by the base icon open the property panel or the column layout
' form.
Imports System.IO
Imports System.ComponentModel
Imports CRFs.CRStructure
Imports XDoc.AldaZo

Namespace AldaZo

<Serializable()> Public Class PGCPCRObjectIcon
    Inherits CRObjectIcon
    Implements Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Selects the target database flavour; Initialize defaults it to PostgreSQL, and it is kept
    ''' through the serialized mirror.
    ''' </summary>
    Public Enum PGCPRunningAs
        PostgreSQL
        XtremeData
    End Enum

    ''' <summary>
    ''' Stored through BulkAction and the mirror; BuildCOPYCommand and GetActionAsString do not read
    ''' it.
    ''' </summary>
    Public Enum PGCPBulkActions
        InsertOnly
        TruncateThenInsert
    End Enum

    ''' <summary>
    ''' What the job does when the PreDML or PostDML statement fails; both default to AbortJob.
    ''' </summary>
    Public Enum PGCPPrePostActions
        AbortJob
        ContinueOn
    End Enum

    ''' <summary>
    ''' ForCode doubles every double quote in the extra connect parameters so the string can be
    ''' embedded in a quoted literal; ForInternal appends them unchanged.
    ''' </summary>
    Public Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

    ''' <summary>
    ''' Runtime-only connection handle, excluded from XML. It is set by the full constructor or
    ''' SetExternalMembers, and is Nothing after the default constructor.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public MyConnection As PelreTo.PririRia.SmartConnection
    ''-- class variables --
    Private m_ServerWaitTime As Integer
    ''' <summary>
    ''' Exposed as DataProvider and returned as the data source by GetConnectionInfo, but not used
    ''' in any connect string built here.
    ''' </summary>
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Copied to and from the mirror only; none of the builders here assign or read it.
    ''' </summary>
    Private m_HiddenPassword As String
    Private m_TableName As String
    Private m_Catalog As String
    Private m_Server As String
    ''' <summary>
    ''' Last string built by _BuildConnectString or BuildViewableConnectString, so it may hold
    ''' either the real or the masked form.
    ''' </summary>
    Private m_ConnectString As String
    ''' <summary>
    ''' Free-form "key=value;..." text appended after the standard connect parameters, preceded by
    ''' one semicolon.
    ''' </summary>
    Private m_OtherConnectStringParams As String
    ''' <summary>
    ''' SELECT text regenerated by SQLBuilder when the table name or file structure changes, and
    ''' overwritable through SQLSelect.
    ''' </summary>
    Private m_SQL As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_OnPreDMLFailure As PGCPPrePostActions
    Private m_OnPostDMLFailure As PGCPPrePostActions
    Private m_DateTimeFormat As String
    ''' <summary>
    ''' Seconds; Initialize sets 1800, which is 30 minutes. The setter clamps negatives to 0, and 0
    ''' draws a validation warning.
    ''' </summary>
    Private m_CommandTimeout As Integer
    Private m_RunningAs As PGCPRunningAs
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
    Private m_BulkAction As PGCPBulkActions
    ''' <summary>
    ''' Text placed in the NULL AS clause of the COPY command after trimming; the empty default
    ''' makes empty fields load as NULL.
    ''' </summary>
    Private m_NULLAs As String
    ''' <summary>
    ''' Local path of the file to load. With FTP enabled, only its file-name part is used in the
    ''' COPY command.
    ''' </summary>
    Private m_LoadFile As String
    ''' <summary>
    ''' Defaults to True, so BuildCOPYCommand uses the remote FTPFileToPath location unless this is
    ''' switched off.
    ''' </summary>
    Private m_FTPEnabled As Boolean
    Private m_FTPConn As FTPConnection
    Private m_FTPFileToPath As String


    ''' <summary>
    ''' Serializable mirror of the private fields. The XmlSerializer and GetObjectData carry state
    ''' only through this object and the base members.
    ''' </summary>
    Public xmlPGCPCRObject As xmlPGCPCRObjectIcon

    ''' <summary>
    ''' Editor-side constructor: the base registers the icon with its document and container, then
    ''' Initialize sets defaults and hooks the F4 and selection events.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Initialize()
    End Sub

    ''' <summary>
    ''' Parameterless constructor required by XmlSerializer in Clone; it leaves the connection
    ''' Nothing and the wait time 0 until SetExternalMembers supplies them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        Initialize()
    End Sub

    ''' <summary>
    ''' Binary deserialization constructor. It does not call Initialize, so the event handlers are
    ''' not attached and the private fields keep their type defaults until
    ''' InitializeSerializedMembers copies them from the restored mirror.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Each mirror is read in its own Try, so a missing or unreadable entry leaves that mirror
        ' Nothing without stopping the other from loading.
        Try
            xmlPGCPCRObject = New xmlPGCPCRObjectIcon
            xmlPGCPCRObject = CType(info.GetValue("xmlPGCPCRObject", GetType(xmlPGCPCRObjectIcon)), xmlPGCPCRObjectIcon)
        Catch ex As Exception
            xmlPGCPCRObject = Nothing
        End Try
        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes xmlPGCPCRObject as it currently stands, so SyncronizeSerializedMembers must run first
    ''' for the stored values to be current. The base then adds its own members.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlPGCPCRObject", xmlPGCPCRObject)
        MyBase.Serialize(info, context)
    End Sub

    ''' <summary>
    ''' Deep copy by an XML round trip. Fields are pushed into the mirror before serializing, and
    ''' the copy's fields are restored from its mirror afterwards; runtime members such as
    ''' MyConnection are not carried and must be reattached with SetExternalMembers.
    ''' </summary>
    Public Shadows Function Clone() As PGCPCRObjectIcon
        Try
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(PGCPCRObjectIcon))
            Dim ms As New MemoryStream
            ' Needed because every public property is XmlIgnore; without this the copy would
            ' receive stale mirror values.
            SyncronizeSerializedMembers()
            serializer.Serialize(ms, Me)
            ' Rewinds to the start so Deserialize reads the XML that was just written.
            ms.Seek(0, SeekOrigin.Begin)
            Clone = serializer.Deserialize(ms)
            Clone.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Clears the pre- and post-load SQL only; DMLExists and the document's changed flag are left
    ''' as they were until UpdateDMLExists or a setter runs.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
    End Sub

    ''' <summary>
    ''' Shared default state for both ordinary constructors. It also creates a fresh mirror and FTP
    ''' connection, so no instance shares them with another.
    ''' </summary>
    Private Sub Initialize()
        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        m_OtherConnectStringParams = ""
        m_SQL = ""
        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = PGCPPrePostActions.AbortJob
        m_OnPostDMLFailure = PGCPPrePostActions.AbortJob
        m_DateTimeFormat = "yyyy-MM-dd"
        m_CommandTimeout = 1800
        m_CreateTableSQL = ""
        m_DropTable = False
        m_RunningAs = PGCPRunningAs.PostgreSQL
        m_BulkAction = PGCPBulkActions.InsertOnly
        m_NULLAs = ""
        m_LoadFile = ""
        m_FTPEnabled = True
        m_FTPConn = New FTPConnection
        m_FTPFileToPath = ""

        xmlPGCPCRObject = New xmlPGCPCRObjectIcon
        ' These handlers open the property panel: F4 passes True to ShowProperties and selection
        ' passes False.
        AddHandler CRObjectF4, AddressOf PGCPCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf PGCPCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Guarded because the icon can exist without a document, for example after the parameterless
    ''' constructor.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Me.XDocument Is Nothing = False Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

    ''' <summary>
    ''' Runs when the column layout changes. It regenerates the SELECT text, flags the document as
    ''' changed, then refreshes the property panel near the container. Panel errors are swallowed so
    ''' a layout change is never blocked by the UI.
    ''' </summary>
    Public Sub FileStructureChanged() Handles Me.FileStructureChange
        Dim SQLAssemblyClass As New SQLBuilder(Me)
        m_SQL = SQLAssemblyClass.BuildSelectSQLStatement()
        SQLAssemblyClass = Nothing
        Me.SetDocChanged(True)

        Try
            If Container Is Nothing = False Then
                ' Places the panel at one third of the container's right edge and one fifth of its
                ' bottom edge; for example, Left 30 and Width 270 give x = 100.
                Dim xCoord As Integer = CInt((Container.Left + Container.Width) / 3)
                Dim yCoord As Integer = CInt((Container.Top + Container.Height) / 5)
                Me.XDocument.ShowProperties(False, Me, Name, xCoord, yCoord)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reattaches members that serialization does not carry, typically after Clone or loading.
    ''' DMLExists is recomputed because PreDML and PostDML may have just been restored.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        Me.MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' DMLExists becomes True if either statement has non-blank text; Nothing, "" and
    ''' whitespace-only text all count as absent.
    ''' </summary>
    Public Sub UpdateDMLExists()
        Me.DMLExists = False
        If m_PreDML Is Nothing = False Then
            If m_PreDML.Trim = "" = False Then
                Me.DMLExists = True
            End If
        End If
        If m_PostDML Is Nothing = False Then
            If m_PostDML.Trim = "" = False Then
                Me.DMLExists = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every private field into the mirror, then lets the base sync its own members; call it
    ''' before any serialization of this object.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        xmlPGCPCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlPGCPCRObject.m_DNSName = m_DNSName
        xmlPGCPCRObject.m_UserName = m_UserName
        xmlPGCPCRObject.m_Password = m_Password
        xmlPGCPCRObject.m_HiddenPassword = m_HiddenPassword
        xmlPGCPCRObject.m_TableName = m_TableName
        xmlPGCPCRObject.m_Server = m_Server
        xmlPGCPCRObject.m_Catalog = m_Catalog
        xmlPGCPCRObject.m_ConnectString = m_ConnectString
        xmlPGCPCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlPGCPCRObject.m_SQL = m_SQL
        xmlPGCPCRObject.m_PreDML = m_PreDML
        xmlPGCPCRObject.m_PostDML = m_PostDML
        xmlPGCPCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlPGCPCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlPGCPCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlPGCPCRObject.m_CommandTimeout = m_CommandTimeout
        xmlPGCPCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlPGCPCRObject.m_DropTable = m_DropTable
        xmlPGCPCRObject.m_RunningAs = m_RunningAs
        xmlPGCPCRObject.m_LoadFile = m_LoadFile
        xmlPGCPCRObject.m_FTPEnabled = m_FTPEnabled
        ' Copies the reference, so the mirror and the object share one FTPConnection instance.
        xmlPGCPCRObject.m_FTPConn = m_FTPConn
        xmlPGCPCRObject.m_FTPFileToPath = m_FTPFileToPath
        xmlPGCPCRObject.m_BulkAction = m_BulkAction
        xmlPGCPCRObject.m_NULLAs = m_NULLAs
        MyBase.SyncronizeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers and must list the same fields; a field added to only
    ''' one of the two would not survive a save or Clone round trip.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        m_ServerWaitTime = xmlPGCPCRObject.m_ServerWaitTime
        m_DNSName = xmlPGCPCRObject.m_DNSName
        m_UserName = xmlPGCPCRObject.m_UserName
        m_Password = xmlPGCPCRObject.m_Password
        m_HiddenPassword = xmlPGCPCRObject.m_HiddenPassword
        m_TableName = xmlPGCPCRObject.m_TableName
        m_Server = xmlPGCPCRObject.m_Server
        m_Catalog = xmlPGCPCRObject.m_Catalog
        m_ConnectString = xmlPGCPCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlPGCPCRObject.m_OtherConnectStringParams
        m_SQL = xmlPGCPCRObject.m_SQL
        m_PreDML = xmlPGCPCRObject.m_PreDML
        m_PostDML = xmlPGCPCRObject.m_PostDML
        m_OnPreDMLFailure = xmlPGCPCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlPGCPCRObject.m_OnPostDMLFailure
        m_DateTimeFormat = xmlPGCPCRObject.m_DateTimeFormat
        m_CommandTimeout = xmlPGCPCRObject.m_CommandTimeout
        m_CreateTableSQL = xmlPGCPCRObject.m_CreateTableSQL
        m_DropTable = xmlPGCPCRObject.m_DropTable
        m_RunningAs = xmlPGCPCRObject.m_RunningAs
        m_LoadFile = xmlPGCPCRObject.m_LoadFile
        m_FTPEnabled = xmlPGCPCRObject.m_FTPEnabled
        m_FTPConn = xmlPGCPCRObject.m_FTPConn
        m_FTPFileToPath = xmlPGCPCRObject.m_FTPFileToPath
        m_BulkAction = xmlPGCPCRObject.m_BulkAction
        m_NULLAs = xmlPGCPCRObject.m_NULLAs
        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Collects problems as ValidationWarningClass entries and returns Nothing, not an empty list,
    ''' when there are none, so callers must test for Nothing. Errors and warnings are mixed in one
    ''' list and told apart by WarningType.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim ValidateList As New ArrayList
        Dim FileStruct As FileStructure
        Dim allNotTurnedOn As Boolean
        Dim ex As ValidationWarningClass

        ' A missing or empty column layout is only a warning, since the table itself may still be
        ' valid.
        If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
            ex = New ValidationWarningClass
            ex.WarningType = ValidationWarningClass.WarningTypes.Warning
            ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
            ex.ObjectType = "PGCP"
            ex.Comment = "No columns are defined for this object in the ColumnLayout property"

            ValidateList.Add(ex)
        End If

        ' Nothing and blank text get the same error, one in each branch.
        If m_Server Is Nothing = False Then
            If m_Server.Trim = "" Then
                ex = New ValidationWarningClass
                ex.WarningType = ValidationWarningClass.WarningTypes.Error
                ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ex.ObjectType = "PGCP"
                ex.Comment = "No Server is defined for this object"

                ValidateList.Add(ex)
            End If
        Else
            ex = New ValidationWarningClass
            ex.WarningType = ValidationWarningClass.WarningTypes.Error
            ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
            ex.ObjectType = "PGCP"
            ex.Comment = "No Server is defined for this object"

            ValidateList.Add(ex)
        End If

        If m_TableName Is Nothing = False Then
            If m_TableName.Trim = "" = True Then
                ex = New ValidationWarningClass
                ex.WarningType = ValidationWarningClass.WarningTypes.Error
                ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ex.ObjectType = "PGCP"
                ex.Comment = "No Table name has been defined"

                ValidateList.Add(ex)
            End If
        Else
            ex = New ValidationWarningClass
            ex.WarningType = ValidationWarningClass.WarningTypes.Error
            ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
            ex.ObjectType = "PGCP"
            ex.Comment = "No Table name has been defined"

            ValidateList.Add(ex)
        End If

        ' Alias and Name are trimmed without a Nothing check.
        If Me.Alias.Trim = "" = True Then
            ex = New ValidationWarningClass
            ex.WarningType = ValidationWarningClass.WarningTypes.Error
            ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
            ex.ObjectType = "PGCP"
            ex.Comment = "Alias cannot be null"

            ValidateList.Add(ex)
        End If

        If Me.Name.Trim = "" = True Then
            ex = New ValidationWarningClass
            ex.WarningType = ValidationWarningClass.WarningTypes.Error
            ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
            ex.ObjectType = "PGCP"
            ex.Comment = "Object Name property cannot be null"

            ValidateList.Add(ex)
        End If

        ' 0 is the value the CommandTimeout setter produces for any negative input, so this also
        ' catches negative values that were entered.
        Try
            If m_CommandTimeout = 0 Then
                ex = New ValidationWarningClass
                ex.WarningType = ValidationWarningClass.WarningTypes.Warning
                ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ex.ObjectType = "PGCP"
                ex.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"

                ValidateList.Add(ex)
            End If
        Catch exc As Exception
        End Try

        Try
            ' Checked only for output objects. An existing but empty layout leaves allNotTurnedOn
            ' True, so it draws this error as well as the earlier warning.
            If IsOutput = True Then
                allNotTurnedOn = True
                If Me.ColumnLayout Is Nothing = False Then
                    For Each FileStruct In Me.ColumnLayout
                        If FileStruct.ShouldWrite = True Then
                            allNotTurnedOn = False
                        End If
                    Next
                    If allNotTurnedOn = True Then
                        ex = New ValidationWarningClass
                        ex.WarningType = ValidationWarningClass.WarningTypes.Error
                        ex.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        ex.ObjectType = "PGCP"
                        ex.Comment = "All write flags in ColumnLayout are turned off, no data will be output."

                        ValidateList.Add(ex)
                    End If
                End If
            End If
        Catch exc As Exception
        End Try

        If ValidateList.Count = 0 Then ValidateList = Nothing

        Return ValidateList
    End Function

    ''' <summary>
    ''' Fixed text regardless of BulkAction.
    ''' </summary>
    Public Function GetActionAsString() As String
        Return "InsertOnly"
    End Function

    ''' <summary>
    ''' Returns a new empty list on every call: this object offers no conversions.
    ''' </summary>
    Public Function GetCapableConversions() As ArrayList
        Dim listConversions As New ArrayList
        Return listConversions
    End Function

    ''' <summary>
    ''' Returns the raw fields through ByRef parameters, including the unmasked password, and always
    ''' returns True.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        sTblName = m_TableName
        sDataSource = m_DNSName
        sUser = m_UserName
        sPwd = m_Password
        sCatalog = m_Catalog
        sOtherParams = m_OtherConnectStringParams
        sServer = m_Server
        Return True
    End Function

    ''' <summary>
    ''' Stores all seven values, then rebuilds m_ConnectString so it reflects them; the document's
    ''' changed flag is not set here.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
        m_TableName = sTblName
        m_DNSName = sDataSource
        m_UserName = sUser
        m_Password = sPwd
        m_Catalog = sCatalog
        m_OtherConnectStringParams = sOtherParams
        m_Server = sServer
        BuildConnectString()
        Return True
    End Function

    ''' <summary>
    ''' Builds "Server=..." and then appends User ID, Password and Database only when each one is
    ''' non-blank, followed by the extra parameters. For example, server db1, user u, blank
    ''' password, database sales and extra sslmode=require give "Server=db1;User
    ''' ID=u;Database=sales;sslmode=require". The result is also stored in m_ConnectString.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        Dim TmpConnect As String = ""
        ' Server is always written, even when it is blank or Nothing, so the string can start with
        ' "Server=;".
        TmpConnect = TmpConnect & "Server=" & m_Server
        If m_UserName Is Nothing = False Then
            If m_UserName.Trim = "" = False Then
                TmpConnect = TmpConnect & ";User ID=" & m_UserName
            End If
        End If
        If m_Password Is Nothing = False Then
            If m_Password.Trim = "" = False Then
                TmpConnect = TmpConnect & ";Password=" & m_Password
            End If
        End If
        If m_Catalog Is Nothing = False Then
            If Trim(m_Catalog) = "" = False Then
                TmpConnect = TmpConnect & ";Database=" & m_Catalog
            End If
        End If
        If m_OtherConnectStringParams Is Nothing = False Then
            If m_OtherConnectStringParams.Trim = "" = False Then
                ' With ForCode, Application Name="x" becomes Application Name=""x"", which is VB's
                ' escaping for a quote inside a string literal.
                If ct = ConnectStringTypes.ForCode Then
                    Dim CleanString As String
                    If InStr(m_OtherConnectStringParams, """") > 0 Then
                        CleanString = m_OtherConnectStringParams.Replace("""", """""")
                    Else
                        CleanString = m_OtherConnectStringParams
                    End If
                    TmpConnect = TmpConnect & ";" & CleanString
                Else
                    TmpConnect = TmpConnect & ";" & m_OtherConnectStringParams
                End If
            End If
        End If
        m_ConnectString = TmpConnect
        Return m_ConnectString
    End Function

    ''' <summary>
    ''' Called by setters for its side effect of refreshing m_ConnectString in the ForCode form.
    ''' </summary>
    Public Function BuildConnectString() As String
        _BuildConnectString(ConnectStringTypes.ForCode)
        Return m_LoadFile
    End Function

    ''' <summary>
    ''' Returns the ForInternal form, where extra parameters are appended exactly as typed.
    ''' </summary>
    Public Function BuildConnectStringInternal() As String
        Return _BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Same layout as _BuildConnectString without ForCode quoting, but the password is replaced by
    ''' one asterisk per character, so "abc" shows as "***". It also overwrites m_ConnectString with
    ''' this masked text.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        Dim TmpConnect As String = ""
        Dim HiddenPassword As String
        Dim x As Integer
        HiddenPassword = ""

        If m_Password Is Nothing = False Then
            If (m_Password.Length > 0) Then
                ' The mask counts every character, including spaces, but the Password segment is
                ' added only when the trimmed password is non-blank.
                For x = 0 To m_Password.Length - 1
                    HiddenPassword = HiddenPassword & "*"
                Next
            End If
        End If
        TmpConnect = TmpConnect & "Server=" & m_Server
        If m_UserName Is Nothing = False Then
            If m_UserName.Trim = "" = False Then
                TmpConnect = TmpConnect & ";User ID=" & m_UserName
            End If
        End If
        If m_Password Is Nothing = False Then
            If m_Password.Trim = "" = False Then
                TmpConnect = TmpConnect & ";Password=" & HiddenPassword
            End If
        End If
        If m_Catalog Is Nothing = False Then
            If Trim(m_Catalog) = "" = False Then
                TmpConnect = TmpConnect & ";Database=" & m_Catalog
            End If
        End If
        If m_OtherConnectStringParams Is Nothing = False Then
            If m_OtherConnectStringParams.Trim = "" = False Then
                TmpConnect = TmpConnect & ";" & m_OtherConnectStringParams
            End If
        End If
        m_ConnectString = TmpConnect
        Return m_ConnectString
    End Function

    ''' <summary>
    ''' Produces "COPY table (col1,col2) FROM 'file' NULL AS 'text'". Columns follow ColumnLayout
    ''' order using ActualColumnName, and single quotes in the file name and NULL text are doubled
    ''' for SQL literals.
    ''' </summary>
    Public Function BuildCOPYCommand() As String
        Dim cmd As String = ""
        Dim FileStruct As FileStructure
        Dim FileName As String
        Dim StartOfArrayOfColumnNames As Boolean = True
        Dim TmpDelim As String = ""

        ' With FTP enabled, the file is read on the server side. For example, FTPFileToPath
        ' "/usr/data" and LoadFile "C:\out\load.txt" give "/usr/data/load.txt". The separator
        ' already in the path, backslash first, decides which one is appended, and an empty path
        ' yields just "load.txt".
        If m_FTPEnabled = True Then
            FileName = m_FTPFileToPath
            If InStr(m_FTPFileToPath, "\") > 0 Then
                If FileName.Chars(FileName.Length - 1) <> "\" Then
                    FileName = FileName & "\"
                End If
            ElseIf InStr(m_FTPFileToPath, "/") > 0 Then
                If FileName.Chars(FileName.Length - 1) <> "/" Then
                    FileName = FileName & "/"
                End If
            End If
            FileName = FileName & Path.GetFileName(m_LoadFile)
        Else
            FileName = m_LoadFile
        End If

        cmd = "COPY " & m_TableName & " ("

        ' The first column gets no leading comma and every later one gets a comma, so there is no
        ' trailing separator.
        For Each FileStruct In Me.ColumnLayout 'members of file structure
            If StartOfArrayOfColumnNames = True Then
                TmpDelim = ""
                StartOfArrayOfColumnNames = False
            Else
                TmpDelim = ","
            End If
            cmd = cmd & TmpDelim & FileStruct.ActualColumnName
        Next
        cmd = cmd & ") "
        If FileName Is Nothing = True Then FileName = ""
        cmd = cmd & "FROM '" & FileName.Replace("'", "''") & "' "
        ' A Nothing value is written back into the field as "", so NULLAs is "" after this call.
        If m_NULLAs Is Nothing = True Then m_NULLAs = ""
        ' Trimming means a NULL string that is only spaces becomes '', the empty-field default;
        ' for example, \N gives NULL AS '\N'.
        cmd = cmd & "NULL AS '" & m_NULLAs.Trim.Replace("'", "''") & "'"

        Return cmd
    End Function

    ''' <summary>
    ''' Container and XDocument are used without the Nothing check that FileStructureChanged has.
    ''' </summary>
    Private Sub PGCPCRObjectIcon_F4()
        Dim xCoord As Integer = CInt((Container.Left + Container.Width) / 3)
        Dim yCoord As Integer = CInt((Container.Top + Container.Height) / 5)
        Me.XDocument.ShowProperties(True, Me, Name, xCoord, yCoord)
    End Sub

    Private Sub PGCPCRObjectIcon_Selected()
        Dim xCoord As Integer = CInt((Container.Left + Container.Width) / 3)
        Dim yCoord As Integer = CInt((Container.Top + Container.Height) / 5)
        Me.XDocument.ShowProperties(False, Me, Name, xCoord, yCoord)
    End Sub

    ''' <summary>
    ''' Depending on the document setting, a double-click either opens the column layout editor
    ''' modally with the current user roles, or behaves like F4. The form is disposed as soon as it
    ''' closes.
    ''' </summary>
    Private Sub PGCPCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
        If Me.XDocument.DblClickObjectOpensColumnLayout Then
            Dim currentRoles As ArrayList = Me.XDocument.CurrentRoles
            Dim ColForm As New FileStructureForm(Me, currentRoles)
            ColForm.ShowDialog()
            ColForm.Dispose()
            ColForm = Nothing
        Else
            PGCPCRObjectIcon_F4()
        End If
    End Sub

#Region "Properties"
#Region "Data Settings Category Properties"
#Region "Browsable(False) Properties"
#Region "Hide Properties (Browsable(False))"
    ''' <summary>
    ''' Fixed at "InsertOnly"; assigned values are discarded.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Property Action() As String
        Get
            Return "InsertOnly"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of MyConnection for code that should not replace it.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        Get
            Return Me.MyConnection
        End Get
    End Property

    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property RunningAs() As PGCPRunningAs
        Get
            Return m_RunningAs
        End Get
        Set(ByVal Value As PGCPRunningAs)
            m_RunningAs = Value
        End Set
    End Property

    ''' <summary>
    ''' Server wait time supplied by the constructor or SetExternalMembers; hidden from the grid but
    ''' kept in the mirror.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property WaitTime() As Int32
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Int32)
            m_ServerWaitTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the DNS name field; the connect string rebuild that follows does not include it.
    ''' </summary>
    <Category("Data Settings"), Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            m_DNSName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

#End Region
#End Region
#Region "Nobrowsable Properties"
    ''' <summary>
    ''' Changing it marks the document changed, but the COPY text built here does not depend on it.
    ''' </summary>
    <Description("Bulk COPY Action to take"), Category("Data Settings"), System.Xml.Serialization.XmlIgnore()> Public Property BulkAction() As PGCPBulkActions
        Get
            Return m_BulkAction
        End Get
        Set(ByVal Value As PGCPBulkActions)
            m_BulkAction = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt immediately so the ConnectString property shows the new parameters.
    ''' </summary>
    <Category("Data Settings"), Description("Other Connect String Parameters, see help file for additional Teradata-specific options"), System.Xml.Serialization.XmlIgnore()> Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Stored untrimmed; BuildCOPYCommand trims it when writing the clause.
    ''' </summary>
    <Category("Data Settings"), Description("String value for NULL values. Default is empty string which will interpret empty field values as NULLs.  Common values are \N or the word NULL"), System.Xml.Serialization.XmlIgnore()> Public Property NULLAs() As String
        Get
            Return m_NULLAs
        End Get
        Set(ByVal Value As String)
            m_NULLAs = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Example: -5 is stored as 0, and ValidateObject then warns that the job may wait
    ''' indefinitely.
    ''' </summary>
    <Category("Data Settings"), Description("Max seconds to wait for a command to complete"), System.Xml.Serialization.XmlIgnore()> Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            'validate the int32 here
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property

#End Region

#End Region
#Region "SQL Category Properties"
    ''' <summary>
    ''' Setting this does not call UpdateDMLExists, so DMLExists is refreshed only by
    ''' SetExternalMembers or a direct call.
    ''' </summary>
    <Category("SQL"), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("Action to take if PreDML Statement fails"), System.Xml.Serialization.XmlIgnore()> Public Property OnPreDMLFailure() As PGCPPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As PGCPPrePostActions)
            m_OnPreDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("Action to take if PostDML Statement fails"), System.Xml.Serialization.XmlIgnore()> Public Property OnPostDMLFailure() As PGCPPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As PGCPPrePostActions)
            m_OnPostDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The getter turns Nothing into "" and stores it, so callers never receive Nothing.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property CreateTable() As String
        Get
            If m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
            Return m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            m_CreateTableSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Returns "DROP TABLE " plus the table name when DropTable is set, and "" otherwise; the name
    ''' is inserted as stored, without quoting.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
        Get
            If m_DropTable = True Then
                Return "DROP TABLE " & m_TableName
            Else
                Return ""
            End If
        End Get
    End Property
#End Region

#Region "Properties With Custom Editors"
    ''' <summary>
    ''' This field holds only the user name; the password reaches m_Password through the Password
    ''' property.
    ''' </summary>
    <Category("Data Settings"), Description("Username and Password used to connect to the data source"), Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Property SignOn() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid, and the grid's ConnectString shows it masked.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

#End Region


#Region "Properties With Custom Type Converters"
    ''' <summary>
    ''' The field is assigned before SQLBuilder is given this object, so the regenerated SELECT is
    ''' built from the object that already holds the new name.
    ''' </summary>
    <Category("Data Settings"), Description("Database Table name"), Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)

            m_TableName = Value
            SetDocChanged(True)
            Dim SQLAssemblyClass As New SQLBuilder(Me)
            m_SQL = SQLAssemblyClass.BuildSelectSQLStatement()
            SQLAssemblyClass = Nothing

        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; a value set here is replaced the next time the table name or file
    ''' structure changes.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <Description("Database Server name"), System.Xml.Serialization.XmlIgnore(), Category("Data Settings")> Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), Description("Database if applicable"), System.Xml.Serialization.XmlIgnore()> Public Property Database() As String
        Get
            Return m_Catalog
        End Get
        Set(ByVal Value As String)
            m_Catalog = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Each read rebuilds and returns the masked string, and as a side effect replaces
    ''' m_ConnectString with the masked form.
    ''' </summary>
    <Category("Data Settings"), Description("Connect String used for this Data Object"), System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property ConnectString() As String
        Get
            Return BuildViewableConnectString()
        End Get
    End Property
#End Region

    <Category("Data Settings"), Description("Default date format for incoming DateTime type columns"), Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Always False; assigned values are discarded.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property UseStoredProcedures() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property



    ''' <summary>
    ''' Unlike most setters, LoadFile and the FTP properties below do not mark the document as
    ''' changed.
    ''' </summary>
    <Category("Data Settings"), Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor)), NotifyParentProperty(True), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), System.Xml.Serialization.XmlIgnore(), Description("The full path and file name of the text file that will be built and loaded")> Public Property LoadFile() As String
        Get
            Return Me.m_LoadFile
        End Get
        Set(ByVal Value As String)
            Me.m_LoadFile = Value
        End Set
    End Property


#Region "FTP Settings Category Properties"
    <Category("FTP Settings"), Description("FTP the LoadFile to the database server before running the COPY command"), System.Xml.Serialization.XmlIgnore()> Public Property FTPEnabled() As Boolean
        Get
            Return Me.m_FTPEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FTPEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' The editor works on this shared instance, which the mirror also references after a sync.
    ''' </summary>
    <Category("FTP Settings"), NotifyParentProperty(True), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), Editor(GetType(UITypeFTPConnection), GetType(System.Drawing.Design.UITypeEditor)), Description("FTP connection information"), System.Xml.Serialization.XmlIgnore()> Public Property FTPConn() As FTPConnection
        Get
            Return m_FTPConn
        End Get
        Set(ByVal Value As FTPConnection)
            m_FTPConn = Value
        End Set
    End Property

    ''' <summary>
    ''' Joined with the load file's name in BuildCOPYCommand, with a trailing slash or backslash
    ''' added when one is missing.
    ''' </summary>
    <Category("FTP Settings"), Description("The directory path where the LoadFile should be moved via FTP (ex: /usr/data/ )"), System.Xml.Serialization.XmlIgnore()> Public Property FTPFileToPath() As String
        Get
            Return m_FTPFileToPath
        End Get
        Set(ByVal Value As String)
            m_FTPFileToPath = Value
        End Set
    End Property
#End Region

#End Region

End Class

End Namespace
