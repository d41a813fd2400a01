' Holds the settings of a database source or target node in the designer: connection details,
' table, SQL text, write action, DML hooks and transaction batching. Each setting is a private
' field behind a property, and most setters mark the owning XDocument changed. Saving and loading
' go through the public xmlDBSwitchCRObject: SyncronizeSerializedMembers copies every field into
' it before serialization, and InitializeSerializedMembers copies it back afterwards, each then
' calling the base class. When SQL generation is on, changing the table, action, generation flag
' or file structure rebuilds the select statement through SQLBuilder. ValidateObject collects
' design errors, and the F4, select and double-click handlers open the property panel.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports PelreTo.PririRia
Imports CRFs.CRStructure
Namespace AldaZo

''' <summary>
''' Implements ISerializable so binary serialization goes through GetObjectData and the (info,
''' context) constructor. XML serialization ignores every property marked XmlIgnore and carries the
''' state in the public xmlDBSwitchCRObject field instead.
''' </summary>
<Serializable()> Public Class DBSwitchCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

#Region "Variables"

    ''' <summary>
    ''' Never serialized and absent from both sync lists. It is supplied only by the designer
    ''' constructor or SetExternalMembers, so after any deserialization it is Nothing until
    ''' SetExternalMembers runs.
    ''' </summary>
    <XmlIgnore()> Private MyConnection As PelreTo.PririRia.SmartConnection

    Private m_ServerWaitTime As Integer
    Private m_ReadAmount As Long
    ''' <summary>
    ''' Held as an Encoding object at run time but persisted as a DBSwitchEncodingTypes value
    ''' through the TextEncoding property, because the sync methods copy TextEncoding and not this
    ''' field.
    ''' </summary>
    Private m_Encoding As System.Text.Encoding

    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Initialize does not set this field. In this class it is only moved to and from
    ''' xmlDBSwitchCRObject by the two sync methods.
    ''' </summary>
    Private m_HiddenPassword As String

    Private m_TableName As String
    Private m_Catalog As String
    Private m_Server As String

    Private m_Action As DBSwitchActions
    Private m_GenerateSQL As DBSwitchSQLGenerate

    Private m_SQL As String
    ''' <summary>
    ''' Initialize does not set m_WHERE or m_HAVING, so both stay Nothing until a setter or
    ''' InitializeSerializedMembers assigns them.
    ''' </summary>
    Private m_WHERE As String
    Private m_HAVING As String
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String

    Private m_OnPreDMLFailure As DBSwitchPrePostActions
    Private m_OnPostDMLFailure As DBSwitchPrePostActions

    Private m_DateTimeFormat As String
    Private m_DateTimeFormatOracle As String

    Private m_SQLOutputFile As String
    Private m_CommandTimeout As Integer

    Private m_RowsPerTransaction As Integer
    Private m_AppendSQLWith As String
    Private m_PreTransactionSQL As String
    Private m_PostTransactionSQL As String
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
    Private m_PreLoadKeys As Boolean
    ''' <summary>
    ''' Compared case-insensitively against ODBC, OLEDB, MSSQL and ODPNET in ValidateObject. A value
    ''' containing the "&lt;CRP&gt;" marker is also accepted.
    ''' </summary>
    Private m_DatabaseType As String

#End Region

#Region "Child-Specific Serialized Object"

    ''' <summary>
    ''' Public so XmlSerializer writes it, since the properties that expose this class's settings
    ''' are all XmlIgnore. Its contents are current only after SyncronizeSerializedMembers has run.
    ''' </summary>
    Public xmlDBSwitchCRObject As xmlDBSwitchCRObjectIcon

#End Region

#Region "DBSwitch Enumerations"

    ''' <summary>
    ''' Passed to _BuildConnectString, which returns m_ConnectString whichever value is given.
    ''' </summary>
    Public Enum ConnectStringTypes
        ForCode = 0
        ForInternal = 1
    End Enum

    ''' <summary>
    ''' Input and reference nodes start at None, and other nodes start at InsertOnly. UpdateOnly,
    ''' UpdateOrInsertNew and DeleteOnKeyMatch make ValidateObject demand at least one key column on
    ''' outputs.
    ''' </summary>
    Public Enum DBSwitchActions
        None = 0
        ClearThenInsert = 1
        InsertOnly = 2
        UpdateOnly = 3
        UpdateOrInsertNew = 4
        DeleteOnKeyMatch = 5
    End Enum

    Public Enum DBSwitchSQLGenerate
        ''' <summary>
        ''' Yes is zero, so an unset value of this enum means SQL generation is on.
        ''' </summary>
        Yes = 0
        No = 1
    End Enum

    Public Enum DBSwitchPrePostActions
        ''' <summary>
        ''' AbortJob is zero and is the default Initialize gives to both the PreDML and the PostDML
        ''' failure settings.
        ''' </summary>
        AbortJob = 0
        ContinueOn = 1
    End Enum

    Public Enum DBSwitchEncodingTypes
        ''' <summary>
        ''' Default is zero, so the TextEncoding getter reports Default for any encoding that
        ''' matches none of the six listed instances.
        ''' </summary>
        [Default] = 0
        ASCII = 1
        BigEndianUnicode = 2
        Unicode = 3
        UTF7 = 4
        UTF8 = 5
    End Enum

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Designer constructor: the base constructor runs first so that IOType is available when
    ''' Initialize chooses the default Action.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)

        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Initialize()
    End Sub

    ''' <summary>
    ''' Parameterless constructor needed by XmlSerializer in Clone. It leaves the connection unset
    ''' and the wait time at zero until SetExternalMembers supplies them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        m_ServerWaitTime = 0

        Initialize()
    End Sub

#End Region

#Region "Serialization Constructor and Get Object Data Functions"

    ''' <summary>
    ''' Binary deserialization uses this constructor. Initialize is not called here, so the private
    ''' fields keep type defaults; the F4 and selection handlers are attached directly. The settings
    ''' arrive later through InitializeSerializedMembers.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New()

        ' Each GetValue is wrapped on its own, so a stream that lacks either entry yields Nothing
        ' for that object rather than failing the whole deserialization.
        Try
            xmlDBSwitchCRObject = New xmlDBSwitchCRObjectIcon
            xmlDBSwitchCRObject = info.GetValue("xmlDBSwitchCRObject", GetType(xmlDBSwitchCRObjectIcon))
        Catch ex As Exception
            xmlDBSwitchCRObject = Nothing
        End Try

        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try

        AddHandler CRObjectF4, AddressOf Me.DBSwitchCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf Me.DBSwitchCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Stores the child object under the same key the deserialization constructor reads, then lets
    ''' the base Serialize write its own part. It does not call SyncronizeSerializedMembers, so
    ''' callers must sync first or stale settings are written.
    ''' </summary>
    Public Shadows Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlDBSwitchCRObject", xmlDBSwitchCRObject)

        Me.Serialize(info, context)
    End Sub

#End Region

#Region "Initialize Function"

    ''' <summary>
    ''' Sets the defaults shared by the designer and parameterless constructors, creates an empty
    ''' xmlDBSwitchCRObject and attaches the F4 and selection handlers.
    ''' </summary>
    Private Sub Initialize()
        m_ReadAmount = 0
        m_Encoding = System.Text.Encoding.Default
        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        m_OtherConnectStringParams = ""
        m_DateTimeFormat = ""
        ' Only the Oracle date format and the database type ("ODBC") get non-empty text defaults;
        ' the other connection and SQL strings start empty.
        m_DateTimeFormatOracle = "DD-MON-YYYY"
        m_SQLOutputFile = ""
        m_CommandTimeout = 0
        m_PreLoadKeys = False
        m_DatabaseType = "ODBC"

        ' Reads IOType from the base class. Primary inputs and references get no write action, and
        ' any other IO type defaults to InsertOnly so that an output writes rows without further
        ' setup.
        If IOType = CRObjectIcon.IOTypes.PrimaryInput Or IOType = CRObjectIcon.IOTypes.Reference Then
            m_Action = DBSwitchActions.None
        Else
            m_Action = DBSwitchActions.InsertOnly
        End If

        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = DBSwitchPrePostActions.AbortJob
        m_OnPostDMLFailure = DBSwitchPrePostActions.AbortJob

        m_GenerateSQL = DBSwitchSQLGenerate.Yes
        m_SQL = ""

        ' One row per transaction is the only value allowed without batch SQL capability; see the
        ' RowsPerTransaction setter.
        m_RowsPerTransaction = 1
        m_AppendSQLWith = ";"
        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False

        xmlDBSwitchCRObject = New xmlDBSwitchCRObjectIcon

        ' Attached once per construction; the serialization constructor attaches them itself.
        AddHandler CRObjectF4, AddressOf Me.DBSwitchCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf Me.DBSwitchCRObjectIcon_Selected
    End Sub

#End Region

#Region "Clone function: deep copy"

    ''' <summary>
    ''' Deep copy through an XML round trip. The settings are first pushed into xmlDBSwitchCRObject
    ''' because the XmlIgnore properties would otherwise be lost. After deserialization the clone
    ''' copies them back into its own fields. The clone gets no connection, document or container
    ''' until SetExternalMembers is called on it.
    ''' </summary>
    Public Function Clone() As DBSwitchCRObjectIcon
        Dim ser As XmlSerializer
        Try
            ser = New XmlSerializer(GetType(DBSwitchCRObjectIcon))
            Dim memStream As New MemoryStream
            ' Must run before Serialize; without it the clone would receive whatever
            ' xmlDBSwitchCRObject held at the last sync.
            SyncronizeSerializedMembers()
            ser.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Clone = CType(ser.Deserialize(memStream), DBSwitchCRObjectIcon)
            ' The deserialized object was built by the parameterless constructor with defaults, so
            ' this call is what overwrites those defaults with the copied settings.
            Clone.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "InitCacheProperties, DocChange, FileStructureChanged"

    ''' <summary>
    ''' Clears the DML hooks and the action directly on the fields. It bypasses the setters, so
    ''' neither the document changed flag nor DMLExists is updated.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
        m_Action = DBSwitchActions.None
    End Sub

    ''' <summary>
    ''' The document is absent on objects made by the parameterless or deserialization constructor
    ''' until SetExternalMembers runs, so the flag is set only when one exists.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Me.XDocument IsNot Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

    ''' <summary>
    ''' Runs when the base raises FileStructureChange. It regenerates the select statement when
    ''' generation is on and then refreshes the property panel without giving it focus.
    ''' </summary>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        Dim UX, UY As Integer
        If m_GenerateSQL = DBSwitchSQLGenerate.Yes Then
            Dim bsql As New SQLBuilder(Me)
            m_SQL = bsql.BuildSelectSQLStatement()
            bsql = Nothing
            Me.SetDocChanged(True)
        End If
        Try
            If Me.Container IsNot Nothing Then
                ' Panel position is a third of the container's right edge and a fifth of its
                ' bottom edge. With Option Strict Off the Double result is rounded into the
                ' Integer. For example, Left 100 and Width 900 give UX 333, and Top 50 and Height
                ' 450 give UY 100.
                UX = (Me.Container.Left + Me.Container.Width) / 3
                UY = (Me.Container.Top + Me.Container.Height) / 5
                ' Any failure here, for example a missing document, is swallowed, so a panel
                ' refresh never stops the structure change.
                Me.XDocument.ShowProperties(False, Me, Me.Name, UX, UY)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "SetExternalMembers, UpdateDMLExists, SyncronizeSerializedMembers, InitializeSerializedMembers"

    ''' <summary>
    ''' Reattaches the run-time objects that serialization does not carry. The base call comes first
    ''' so the document and container are in place. The connection and wait time are then stored,
    ''' and the DML flag is recomputed from the restored DML text.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime

        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' Sets the base DMLExists flag when PreDML or PostDML has any non-whitespace text. For
    ''' example, PreDML "  " and PostDML "DELETE X" give True, and two Nothing values give False.
    ''' </summary>
    Public Sub UpdateDMLExists()
        DMLExists = False

        If m_PreDML IsNot Nothing Then
            If m_PreDML.Trim = "" Then
            Else
                DMLExists = True
            End If
        End If

        If m_PostDML IsNot Nothing Then
            If m_PostDML.Trim = "" Then
            Else
                DMLExists = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every persisted field into xmlDBSwitchCRObject and then lets the base sync its own
    ''' members. The encoding is stored as the TextEncoding enum, not as an Encoding object. Any new
    ''' field must be added here and in InitializeSerializedMembers, or it will not survive saving
    ''' or cloning.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        xmlDBSwitchCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlDBSwitchCRObject.m_ReadAmount = m_ReadAmount
        xmlDBSwitchCRObject.m_DBSwitchEncoding = Me.TextEncoding
        xmlDBSwitchCRObject.m_DNSName = m_DNSName
        xmlDBSwitchCRObject.m_UserName = m_UserName
        xmlDBSwitchCRObject.m_Password = m_Password
        xmlDBSwitchCRObject.m_HiddenPassword = m_HiddenPassword
        xmlDBSwitchCRObject.m_TableName = m_TableName
        xmlDBSwitchCRObject.m_Server = m_Server
        xmlDBSwitchCRObject.m_Catalog = m_Catalog
        xmlDBSwitchCRObject.m_Action = m_Action
        xmlDBSwitchCRObject.m_GenerateSQL = m_GenerateSQL
        xmlDBSwitchCRObject.m_SQL = m_SQL
        xmlDBSwitchCRObject.m_WHERE = m_WHERE
        xmlDBSwitchCRObject.m_HAVING = m_HAVING
        xmlDBSwitchCRObject.m_ConnectString = m_ConnectString
        xmlDBSwitchCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlDBSwitchCRObject.m_PreDML = m_PreDML
        xmlDBSwitchCRObject.m_PostDML = m_PostDML
        xmlDBSwitchCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlDBSwitchCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlDBSwitchCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlDBSwitchCRObject.m_DateTimeFormatOracle = m_DateTimeFormatOracle
        xmlDBSwitchCRObject.m_SQLOutputFile = m_SQLOutputFile
        xmlDBSwitchCRObject.m_CommandTimeout = m_CommandTimeout

        xmlDBSwitchCRObject.m_RowsPerTransaction = m_RowsPerTransaction
        xmlDBSwitchCRObject.m_AppendSQLWith = m_AppendSQLWith
        xmlDBSwitchCRObject.m_PreTransactionSQL = m_PreTransactionSQL
        xmlDBSwitchCRObject.m_PostTransactionSQL = m_PostTransactionSQL
        xmlDBSwitchCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlDBSwitchCRObject.m_DropTable = m_DropTable
        xmlDBSwitchCRObject.m_PreLoadKeys = m_PreLoadKeys
        xmlDBSwitchCRObject.m_DatabaseType = m_DatabaseType

        MyBase.SyncronizeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers and must list the same fields. xmlDBSwitchCRObject
    ''' must be non-null, which it is not after a binary stream whose entry could not be read.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        m_ServerWaitTime = xmlDBSwitchCRObject.m_ServerWaitTime
        m_ReadAmount = xmlDBSwitchCRObject.m_ReadAmount
        ' Goes through the TextEncoding setter, which maps the stored enum back to an Encoding
        ' instance and marks the document changed if one is attached.
        Me.TextEncoding = xmlDBSwitchCRObject.m_DBSwitchEncoding
        m_DNSName = xmlDBSwitchCRObject.m_DNSName
        m_UserName = xmlDBSwitchCRObject.m_UserName
        m_Password = xmlDBSwitchCRObject.m_Password
        m_HiddenPassword = xmlDBSwitchCRObject.m_HiddenPassword
        m_TableName = xmlDBSwitchCRObject.m_TableName
        m_Server = xmlDBSwitchCRObject.m_Server
        m_Catalog = xmlDBSwitchCRObject.m_Catalog
        m_Action = xmlDBSwitchCRObject.m_Action
        m_GenerateSQL = xmlDBSwitchCRObject.m_GenerateSQL
        m_SQL = xmlDBSwitchCRObject.m_SQL
        m_WHERE = xmlDBSwitchCRObject.m_WHERE
        m_HAVING = xmlDBSwitchCRObject.m_HAVING
        m_ConnectString = xmlDBSwitchCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlDBSwitchCRObject.m_OtherConnectStringParams
        m_PreDML = xmlDBSwitchCRObject.m_PreDML
        m_PostDML = xmlDBSwitchCRObject.m_PostDML
        m_OnPreDMLFailure = xmlDBSwitchCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlDBSwitchCRObject.m_OnPostDMLFailure
        m_DateTimeFormat = xmlDBSwitchCRObject.m_DateTimeFormat
        m_DateTimeFormatOracle = xmlDBSwitchCRObject.m_DateTimeFormatOracle
        m_SQLOutputFile = xmlDBSwitchCRObject.m_SQLOutputFile
        m_CommandTimeout = xmlDBSwitchCRObject.m_CommandTimeout

        m_RowsPerTransaction = xmlDBSwitchCRObject.m_RowsPerTransaction
        m_AppendSQLWith = xmlDBSwitchCRObject.m_AppendSQLWith
        m_PreTransactionSQL = xmlDBSwitchCRObject.m_PreTransactionSQL
        m_PostTransactionSQL = xmlDBSwitchCRObject.m_PostTransactionSQL
        m_CreateTableSQL = xmlDBSwitchCRObject.m_CreateTableSQL
        m_DropTable = xmlDBSwitchCRObject.m_DropTable
        m_PreLoadKeys = xmlDBSwitchCRObject.m_PreLoadKeys
        m_DatabaseType = xmlDBSwitchCRObject.m_DatabaseType

        MyBase.InitializeSerializedMembers()
    End Sub

#End Region

#Region "ValidateObject"

    ''' <summary>
    ''' Returns a list of ValidationWarningClass entries, or Nothing when no rule fails. IsOutput
    ''' turns on the rules that only apply to output nodes: a non-None Action, key columns for
    ''' key-based actions and at least one write flag.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim objRet As New ArrayList
        Dim warn As ValidationWarningClass
        Dim compfs As CRFs.CRStructure.FileStructure
        'Check to see if the IOType is Output but the action is None
        'This could happen if a Dataset is reloaded into the designer... we default output actions to Insert original
        If IsOutput = True Then
            If m_Action = DBSwitchActions.None Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "DBSwitchProvider"
                warn.Comment = "Output objects require the Action property to be set to something other than None"
                objRet.Add(warn)
            End If
        End If

        'Check if there are any fields defined in the file structure
        If Me.ColumnLayout Is Nothing = True OrElse Me.ColumnLayout.Count = 0 Then
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Warning
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "DBSwitchProvider"
            warn.Comment = "No columns are defined for this object in the ColumnLayout property"
            objRet.Add(warn)
        End If

        'Check the DatabaseType
        If m_DatabaseType IsNot Nothing Then
            If m_DatabaseType.Trim = "" Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "DBSwitchProvider"
                warn.Comment = "Invalid DatabaseType, must be ODBC, OLEDB, MSSQL or ODPNET"
                objRet.Add(warn)
            ElseIf m_DatabaseType.ToUpper <> "ODBC" And m_DatabaseType.ToUpper <> "OLEDB" And m_DatabaseType.ToUpper <> "MSSQL" And m_DatabaseType.ToUpper <> "ODPNET" Then
                If InStr(m_DatabaseType, "<CRP>") <= 0 Then
                    warn = New ValidationWarningClass
                    warn.WarningType = ValidationWarningClass.WarningTypes.Error
                    warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    warn.ObjectType = "DBSwitchProvider"
                    warn.Comment = "Invalid DatabaseType, must be ODBC, OLEDB, MSSQL or ODPNET"
                    objRet.Add(warn)
                End If
            End If
        Else
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "DBSwitchProvider"
            warn.Comment = "Invalid DatabaseType, must be ODBC, OLEDB, MSSQL or ODPNET"
            objRet.Add(warn)
        End If


        If m_TableName IsNot Nothing Then
            If m_TableName.Trim = "" Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "DBSwitchProvider"
                warn.Comment = "No Table name has been defined"
                objRet.Add(warn)
            End If
        Else
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "DBSwitchProvider"
            warn.Comment = "No Table name has been defined"
            objRet.Add(warn)
        End If

        ' Alias and Name are trimmed directly without a Nothing check, so both must be non-null
        ' when validation runs.
        If Me.Alias.Trim = "" Then
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "DBSwitchProvider"
            warn.Comment = "Alias cannot be null"
            objRet.Add(warn)
        End If

        If Me.Name.Trim = "" Then
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "DBSwitchProvider"
            warn.Comment = "Object Name property cannot be null"
            objRet.Add(warn)
        End If

        ' Key and write-flag checks sit in Try blocks whose errors are swallowed, so a failure
        ' while walking ColumnLayout just leaves that rule unreported.
        Try
            'Applies to Output actions that require a table key
            'If any of the following actions are defined and no keys have been defined then Return Error:
            If IsOutput = True AndAlso (m_Action = DBSwitchActions.UpdateOnly Or m_Action = DBSwitchActions.UpdateOrInsertNew Or m_Action = DBSwitchActions.DeleteOnKeyMatch) Then

                Dim bKeyFound As Boolean = False

                'Check if there are any keys defined
                If Me.ColumnLayout IsNot Nothing Then
                For Each compfs In Me.ColumnLayout
                    If compfs.IsKey = True Then
                        bKeyFound = True
                        Exit For
                    End If
                Next
                End If

                'Flag the error if we did not find a key
                If bKeyFound = False Then
                    warn = New ValidationWarningClass
                    warn.WarningType = ValidationWarningClass.WarningTypes.Error
                    warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    warn.ObjectType = "DBSwitchProvider"
                    warn.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                    objRet.Add(warn)
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            'Validate the Write flag
            If IsOutput = True Then
                Dim bNoWriteNeeded As Boolean = True
                ' Unlike the key check, a missing ColumnLayout skips this rule; only a layout
                ' whose columns all have ShouldWrite False raises the error.
                If Me.ColumnLayout Is Nothing = False Then
                    For Each compfs In Me.ColumnLayout
                        If compfs.ShouldWrite = True Then
                            bNoWriteNeeded = False
                        End If
                    Next

                    If bNoWriteNeeded = True Then
                        warn = New ValidationWarningClass
                        warn.WarningType = ValidationWarningClass.WarningTypes.Error
                        warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        warn.ObjectType = "DBSwitchProvider"
                        warn.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        objRet.Add(warn)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        ' Callers get Nothing rather than an empty list, so they must test for Nothing before
        ' using Count.
        If objRet.Count = 0 Then objRet = Nothing

        Return objRet

    End Function

#End Region

#Region "BuildConnectString, GetConnectionInfo, SetConnectionInfo, BuildViewableConnectString"

    ''' <summary>
    ''' Returns the stored connect string as it stands; the ct argument does not change the result.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        '----------------------------------------------------------------------------------------
        'Name           :   _BuildConnectString
        'Purpose        :   Returns the connect string used to connect to this object
        'Parameters     :   [ct] - The type of connect string requested
        'Return Values  :   A string containing the connect string
        '----------------------------------------------------------------------------------------
        Return m_ConnectString
    End Function

    Public Function BuildConnectString() As String
        Return Me._BuildConnectString(ConnectStringTypes.ForCode)
    End Function

    Public Function BuildConnectStringInternal() As String
        Return Me._BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Copies the connection fields out through the ByRef arguments. The Try block only guards
    ''' plain assignments, so the result is True in practice.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, _
  ByRef sUser As String, ByRef sPwd As String, _
  ByRef sCatalog As String, ByRef sOtherParams As String, _
  ByRef sServer As String) As Boolean

        Dim bRet As Boolean = True

        Try
            sTblName = m_TableName
            sDataSource = m_DNSName
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server
        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Stores the connection fields directly, without marking the document changed. The
    ''' BuildConnectString call returns m_ConnectString and its result is not kept, so the connect
    ''' string itself is left as it was.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, _
  ByVal sUser As String, ByVal sPwd As String, _
  ByVal sCatalog As String, ByVal sOtherParams As String, _
  ByVal sServer As String) As Boolean

        Dim bRet As Boolean = True

        Try
            m_TableName = sTblName
            m_DNSName = sDataSource
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer

            BuildConnectString()
        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns the same stored string as BuildConnectString, with no masking of its contents.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        Return m_ConnectString
    End Function

#End Region

#Region "DBSwitchCRObjectIcon Events: Do Not Modify Anything in This Region Without Thinking First"

    ''' <summary>
    ''' F4 opens the property panel with focus (first argument True). Unlike FileStructureChanged it
    ''' assumes Container and XDocument are set, so it must not fire before SetExternalMembers.
    ''' </summary>
    Private Sub DBSwitchCRObjectIcon_F4()
        Dim UX As Integer = (Me.Container.Left + Me.Container.Width) / 3
        Dim UY As Integer = (Me.Container.Top + Me.Container.Height) / 5

        Me.XDocument.ShowProperties(True, Me, Me.Name, UX, UY)

    End Sub

    ''' <summary>
    ''' Selection shows the property panel without focus, at the same container-based position as
    ''' F4.
    ''' </summary>
    Private Sub DBSwitchCRObjectIcon_Selected()

        Dim UX As Integer = (Me.Container.Left + Me.Container.Width) / 3
        Dim UY As Integer = (Me.Container.Top + Me.Container.Height) / 5

        Me.XDocument.ShowProperties(False, Me, Me.Name, UX, UY)

    End Sub

    ''' <summary>
    ''' Double-click behaves exactly like F4.
    ''' </summary>
    Private Sub DBSwitchCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick

        Call DBSwitchCRObjectIcon_F4()
    End Sub

#End Region

#Region "Properties"

#Region "Connection"

    ''' <summary>
    ''' Exposes the connection given by the constructor or SetExternalMembers; it is Nothing on
    ''' deserialized objects until then.
    ''' </summary>
    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

#End Region

#Region "WaitTime"

    ''' <summary>
    ''' Does not mark the document changed, unlike most setters here, since the wait time is a
    ''' run-time value passed in from outside.
    ''' </summary>
    <Browsable(False), XmlIgnore()> _
    Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

#End Region

#Region "ReadAmount"

    <Category("Data Settings"), XmlIgnore(), Browsable(False)> _
    Public Property ReadAmount() As Long
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal Value As Long)
            m_ReadAmount = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "TextEncoding"

    ''' <summary>
    ''' Maps m_Encoding to the enum by instance identity. Later checks override earlier ones, and an
    ''' encoding matching none of the six listed instances returns Default because retEnc starts at
    ''' zero.
    ''' </summary>
    <XmlIgnore(), Browsable(False)> _
    Public Property TextEncoding() As DBSwitchEncodingTypes
        Get
            Dim retEnc As DBSwitchEncodingTypes
            If m_Encoding Is System.Text.Encoding.ASCII Then retEnc = DBSwitchEncodingTypes.ASCII
            If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then retEnc = DBSwitchEncodingTypes.BigEndianUnicode
            If m_Encoding Is System.Text.Encoding.Default Then retEnc = DBSwitchEncodingTypes.Default
            If m_Encoding Is System.Text.Encoding.Unicode Then retEnc = DBSwitchEncodingTypes.Unicode
            If m_Encoding Is System.Text.Encoding.UTF7 Then retEnc = DBSwitchEncodingTypes.UTF7
            If m_Encoding Is System.Text.Encoding.UTF8 Then retEnc = DBSwitchEncodingTypes.UTF8
            Return retEnc
        End Get
        Set(ByVal Value As DBSwitchEncodingTypes)
            ' Values outside the enum leave m_Encoding unchanged, but the document is still marked
            ' changed.
            If Value = DBSwitchEncodingTypes.ASCII Then m_Encoding = System.Text.Encoding.ASCII
            If Value = DBSwitchEncodingTypes.BigEndianUnicode Then m_Encoding = System.Text.Encoding.BigEndianUnicode
            If Value = DBSwitchEncodingTypes.Default Then m_Encoding = System.Text.Encoding.Default
            If Value = DBSwitchEncodingTypes.Unicode Then m_Encoding = System.Text.Encoding.Unicode
            If Value = DBSwitchEncodingTypes.UTF7 Then m_Encoding = System.Text.Encoding.UTF7
            If Value = DBSwitchEncodingTypes.UTF8 Then m_Encoding = System.Text.Encoding.UTF8
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "Encoding"

    ''' <summary>
    ''' Accepts any Encoding instance. One that is not among the six mapped by TextEncoding is saved
    ''' as Default on the next sync.
    ''' </summary>
    <XmlIgnore(), Browsable(False)> _
    Public Property Encoding() As System.Text.Encoding
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As System.Text.Encoding)
            m_Encoding = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "DataProvider (DNS)"

    <Browsable(False), XmlIgnore()> _
    Public Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            m_DNSName = Value
            ' The BuildConnectString call returns the stored connect string and discards it, so
            ' changing the provider does not rewrite ConnectString. The same holds in the other
            ' connection setters below.
            BuildConnectString()
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "ConnectStringOtherParams"

    <Browsable(False), XmlIgnore()> _
    Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "DateTimeFormat"

    ''' <summary>
    ''' Description and Editor attributes drive the designer property grid, while XmlIgnore keeps
    ''' XmlSerializer off the property so the value travels only through xmlDBSwitchCRObject.
    ''' </summary>
    <Category("Data Settings"), XmlIgnore()> _
    <Description("Default date format for incoming DateTime type columns")> _
    <Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "DateTimeFormatOracle"

    <Category("Data Settings"), XmlIgnore()> _
    <Description("Default date format for incoming DateTime type columns specifically for Oracle NLS date formatting")> _
    Public Property DateTimeFormatOracle() As String
        Get
            Return m_DateTimeFormatOracle
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormatOracle = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "PreLoadKeysIntoMemory"

    <Category("Data Settings"), XmlIgnore()> _
    <Description("For UpdateOrInsertNew only; this option will preload the output tables keys into memory for faster lookups (ODP.NET only)")> _
    Public Property PreLoadKeysIntoMemory() As Boolean
        Get
            Return m_PreLoadKeys
        End Get
        Set(ByVal Value As Boolean)
            m_PreLoadKeys = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "SQLOutputFile"

    <Category("SQL")> _
    <XmlIgnore()> _
    <Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> _
    Public Property SQLOutputFile() As String
        Get
            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "PreDML"

    <Category("SQL")> _
    <Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <XmlIgnore()> _
    <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
    Public Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "PostDML"

    <Category("SQL")> _
    <XmlIgnore()> _
    <Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
    <Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "PreTransactionSQL"

    <Category("Transactional Properties")> _
    <XmlIgnore()> _
    <Description("SQL Code to prepend when using transaction-based SQL (ex: BEGIN)")> _
    <Editor(GetType(UITypePreTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PreTransactionSQL = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "PostTransactionSQL"

    <Category("Transactional Properties")> _
    <XmlIgnore()> _
    <Description("SQL Code to append to the end of the SQL transaction batch when using transaction-based SQL (ex: END;)")> _
    <Editor(GetType(UITypePostTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PostTransactionSQL = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "RowsPerTransaction"

    <Category("Transactional Properties")> _
    <XmlIgnore()> _
    <Description("Number of SQL rows to process in a single database transaction set")> _
    Public Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            'If the number of rows is > 1 then the license must support batch SQL
            If Value > 1 Then
                If Me.XDocument IsNot Nothing Then
                    If Me.XDocument.HasBatchSQLCapability = False Then
                        MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation, "License Manager")
                        m_RowsPerTransaction = 1
                        Exit Property
                    End If
                End If
            End If
            m_RowsPerTransaction = Value

            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "AppendSQLWith"

    <Browsable(False), XmlIgnore()> _
    Public Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            If Value.Trim.Length > 0 Then
                If Value.Trim.Length > 1 Then
                    MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information, "Validation")
                Else
                    m_AppendSQLWith = Value
                    Me.SetDocChanged(True)
                End If
            Else
                m_AppendSQLWith = ""
                Me.SetDocChanged(True)
            End If
        End Set
    End Property

#End Region

#Region "OnPreDMLFailure"

    <Category("SQL")> _
    <XmlIgnore()> _
    <Description("Action to take if PreDML Statement fails")> _
    Public Property OnPreDMLFailure() As DBSwitchPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As DBSwitchPrePostActions)
            m_OnPreDMLFailure = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "OnPostDMLFailure"

    <Category("SQL")> _
    <XmlIgnore()> _
    <Description("Action to take if PostDML Statement fails")> _
    Public Property OnPostDMLFailure() As DBSwitchPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As DBSwitchPrePostActions)
            m_OnPostDMLFailure = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "CreateTable"

    <Category("SQL")> _
    <XmlIgnore()> _
    <Description("Create table statement: used to pre-create an output table prior to running the job")> _
    <Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property CreateTable() As String
        Get
            Return m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            m_CreateTableSQL = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "DropTable"

    <XmlIgnore(), Browsable(False)> _
    Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "GetDropTableStatement"

    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property GetDropTableStatement() As String
        Get
            If m_DropTable Then
                Return "DROP TABLE " & m_TableName
            Else
                Return ""
            End If

        End Get
    End Property

#End Region

#Region "SignOn"

    <Browsable(False), XmlIgnore()> _
    Public Property SignOn() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "Password"

    <Browsable(False), XmlIgnore()> _
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "CommandTimeout"

    <Category("Data Settings"), XmlIgnore()> _
    <Description("Max seconds to wait for a command to complete")> _
    Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "TableName"

    <Category("Data Settings")> _
    <Description("Database Table name")> _
    <XmlIgnore()> _
    <Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value

            Me.SetDocChanged(True)
            If m_GenerateSQL = DBSwitchSQLGenerate.Yes Then
                Dim bsql As New SQLBuilder(Me)
                m_SQL = bsql.BuildSelectSQLStatement()
                bsql = Nothing
            End If
        End Set
    End Property

#End Region

#Region "Server"

    <XmlIgnore(), Browsable(False)> _
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "Catalog"

    <XmlIgnore(), Browsable(False)> _
    Public Property Catalog() As String
        Get
            Return m_Catalog
        End Get
        Set(ByVal Value As String)
            m_Catalog = Value
            BuildConnectString()
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "Action"

    <Category("Data Settings"), XmlIgnore()> _
    <Description("Update type used for output data sources only")> _
    Public Property Action() As DBSwitchActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As DBSwitchActions)
            m_Action = Value
            Me.SetDocChanged(True)
            If m_GenerateSQL = DBSwitchSQLGenerate.Yes Then
                Dim bsql As New SQLBuilder(Me)
                m_SQL = bsql.BuildSelectSQLStatement()
                bsql = Nothing
            End If
        End Set
    End Property

#End Region

#Region "GenerateSQL"

    <Category("SQL")> _
    <XmlIgnore()> _
    <Description("Should the system attempt to generate the SQL")> _
    Public Property GenerateSQL() As DBSwitchSQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As DBSwitchSQLGenerate)
            m_GenerateSQL = Value
            Me.SetDocChanged(True)
            If Value = DBSwitchSQLGenerate.Yes Then
                Dim bsql As New SQLBuilder(Me)
                m_SQL = bsql.BuildSelectSQLStatement()
                bsql = Nothing
            End If
        End Set
    End Property

#End Region

#Region "SQLSelect"

    <XmlIgnore()> _
    <Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("SQL")> _
    <Description("SQL Select Statement: used for input data objects")> _
    Public Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "WhereClause"

    <XmlIgnore(), Browsable(False)> _
    Public Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            m_WHERE = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "HavingClause"

    <XmlIgnore(), Browsable(False)> _
    Public Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "ConnectString"

    <XmlIgnore()> _
    <Category("Data Settings")> _
    <Description("Connect String used for this Data Object")> _
    <Editor(GetType(UITypeEditorBuildConnectString), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ConnectString() As String
        Get
            Return m_ConnectString
        End Get
        Set(ByVal Value As String)
            m_ConnectString = Value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#Region "DatabaseType (Type of Connection: ODBC, OLEDB, MSSQL, ODPNET...)"

    <XmlIgnore()> _
    <Category("Data Settings")> _
    <Description("Type of database connection.  Must be ODBC, OLEDB, MSSQL or ODPNET")> _
    <Editor(GetType(UITypeSelectDatabaseType), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DatabaseType() As String
        Get
            Return m_DatabaseType
        End Get
        Set(ByVal value As String)
            m_DatabaseType = value
            Me.SetDocChanged(True)
        End Set
    End Property

#End Region

#End Region

End Class

End Namespace
