' Holds the settings of a database data object on an XDocument design surface: connection parts,
' SQL text, the write action, DML hooks, transaction batching, encoding and stored-procedure
' options. Each setting is a property whose setter usually marks the document changed through
' SetDocChanged. The private fields are the live state, and xmlDBSwitcherCRObject is a mirror of
' them: SyncronizeSerializedMembers fills it before saving or cloning, and
' InitializeSerializedMembers copies it back afterwards, so every persisted field has to pass
' through both methods. When GenerateSQL is Yes, changing the table, the action or the column
' layout rebuilds the SELECT text through SQLBuilder. ValidateObject gathers errors and warnings
' for the designer, and the event handlers open the property window at a position worked out from
' the container.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports PelreTo.PririRia
Imports CRFs.CRStructure

Namespace AldaZo
''' <summary>
''' Implements ISerializable, so binary serialization goes through GetObjectData and the
''' (SerializationInfo, StreamingContext) constructor rather than copying fields one by one.
''' </summary>
<Serializable()> _
Public Class DBSwitcherCRObjectIcon
    Inherits AldaZo.CRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' Kept only in memory: it is XmlIgnore and is not copied into the mirror, so a deserialized or
    ''' cloned object holds Nothing here until SetExternalMembers supplies a connection.
    ''' </summary>
    <XmlIgnore()> Private MyConnection As SmartConnection

    'DBSwitcherProvider Connection properties
    Private m_ServerWaitTime As Integer
    Private m_ReadAmount As Long
    ''' <summary>
    ''' Persisted only as a DBSwitcherEncodingTypes value through TextEncoding, so after a save and
    ''' load any encoding other than the six mapped ones comes back as Encoding.Default.
    ''' </summary>
    Private m_Encoding As Encoding
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Nothing in this class assigns this field except the copies to and from the serialization
    ''' mirror.
    ''' </summary>
    Private m_HiddenPassword As String
    Private m_TableName As String

    Private m_Catalog As String
    Private m_Server As String
    Private m_Action As DBSwitcherActions
    Private m_GenerateSQL As DBSwitcherSQLGenerate
    ''' <summary>
    ''' Holds the SELECT text. While GenerateSQL is Yes, each regeneration overwrites it, so hand
    ''' edits made through SQLSelect survive only when GenerateSQL is No.
    ''' </summary>
    Private m_SQL As String
    ''' <summary>
    ''' Initialize does not set the WHERE and HAVING fields, so they stay Nothing until their
    ''' properties or the mirror restore assign them.
    ''' </summary>
    Private m_WHERE As String
    Private m_HAVING As String
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_OnPreDMLFailure As DBSwitcherPrePostActions
    Private m_OnPostDMLFailure As DBSwitcherPrePostActions
    Private m_DateTimeFormat As String
    Private m_DateTimeFormatOracle As String
    Private m_SQLOutputFile As String
    Private m_CommandTimeout As Integer
    Private m_RowsPerTransaction As Integer   'only valid for txn-based SQL
    ''' <summary>
    ''' The AppendSQLWith setter keeps this at no more than one non-blank character, or an empty
    ''' string; Initialize starts it at ";".
    ''' </summary>
    Private m_AppendSQLWith As String
    Private m_PreTransactionSQL As String
    Private m_PostTransactionSQL As String
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
    Private m_PreLoadKeys As Boolean
    Private m_DatabaseType As String
    ''' <summary>
    ''' The Cache getter reads Enabled on this object, so Initialize and InitializeSerializedMembers
    ''' both make sure it is not Nothing.
    ''' </summary>
    Private m_CacheObject As CacheObject
    Private m_UseStoredProcedures As Boolean
    ''' <summary>
    ''' Initialize does not set this field, so it starts as Nothing. ValidateObject and the
    ''' UseStoredProcedures setter turn Nothing into an empty string before calling
    ''' GenerateStoredProcedureName, which calls Trim on it.
    ''' </summary>
    Private m_StoredProcedureName As String

    ''' <summary>
    ''' This class is the XML serialized version of this CRObjectIcon derived class.
    ''' </summary>
    ''' <remarks></remarks>
    Public xmlDBSwitcherCRObject As xmlDBSwitcherCRObjectIcon

    ''' <summary>
    ''' Standard constructor
    ''' </summary>
    ''' <param name="pDoc">
    ''' Reference to XDocument.
    ''' </param>
    ''' <param name="pContainer">
    ''' User control on which this object will be placed.
    ''' </param>
    ''' <param name="CRObjectType">
    ''' String value identifying the type of object.  Valid values are:
    ''' CRObject.CROBJECT_PROVIDER
    ''' CRObject.CROBJECT_EVALUATOR
    ''' CRObject.CROBJECT_WIZARD
    ''' CRObject.CROBJECT_FORMATTER
    ''' </param>
    ''' <param name="ptrConn">
    ''' Active connection to the server.
    ''' </param>
    ''' <param name="WaitTime">
    ''' The time in seconds that the communications object will wait for a reply from the server.
    ''' </param>
    ''' <remarks></remarks>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        ' Initialize reads Me.IOType to choose the default Action, so the base constructor has to
        ' run first.
        MyBase.New(pDoc, pContainer, CRObjectType)

        ' The same pair is set again by SetExternalMembers after loading, because the connection
        ' is never persisted.
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime

        'set other properties
        Initialize()
    End Sub

    ''' <summary>
    ''' This empty constructor is used exclusively for serialization
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' XmlSerializer uses this constructor in Clone. Initialize then sets defaults and attaches
        ' the event handlers, and InitializeSerializedMembers later replaces those defaults with
        ' the mirror's values.
        MyBase.New()

        'this is called only when serializing the XDocument object. When that happens, we
        'do not populate these properties since they are dynamically updated after the 
        'XDocument object is deserialized.
        MyConnection = Nothing
        m_ServerWaitTime = 0

        'set other properties
        Initialize()
    End Sub


    ''' <summary>
    ''' Serialization constructor
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Unlike the other two constructors, this one does not call Initialize. The fields keep
        ' their type defaults (Nothing, 0, False) and no F4 or selection handlers are attached, so
        ' InitializeSerializedMembers must run before the fields are used, and it needs a
        ' non-Nothing mirror.
        MyBase.New()

        ' Each value is read in its own Try, so a missing or unreadable key leaves only that
        ' mirror as Nothing while the other one still loads.
        Try
            xmlDBSwitcherCRObject = New xmlDBSwitcherCRObjectIcon
            xmlDBSwitcherCRObject = CType(info.GetValue("xmlDBSwitcherCRObject", GetType(xmlDBSwitcherCRObjectIcon)), xmlDBSwitcherCRObjectIcon)
        Catch ex As Exception
            xmlDBSwitcherCRObject = Nothing
        End Try
        Try
            ' The base-class mirror is read under its own key, separately from this class's
            ' mirror.
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Used during serialization
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        ' This method does not refresh the mirror itself; unless Me.Serialize does, the values
        ' written are those of the last SyncronizeSerializedMembers call.
        info.AddValue("xmlDBSwitcherCRObject", xmlDBSwitcherCRObject)

        ' Adds the base class's data to the same SerializationInfo, after this class's key.
        Me.Serialize(info, context)
    End Sub

    ''' <summary>
    ''' initializes properties
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialize()

        'connection properties
        m_ReadAmount = 0
        ' Encoding.Default corresponds to DBSwitcherEncodingTypes.Default, which is also the value
        ' TextEncoding reports for any encoding it does not recognise.
        m_Encoding = Encoding.Default
        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        m_OtherConnectStringParams = ""

        m_DateTimeFormat = ""
        ' The Oracle NLS date format gets a non-empty default, while the general DateTimeFormat
        ' starts empty.
        m_DateTimeFormatOracle = "DD-MON-YYYY"
        m_SQLOutputFile = ""
        m_CommandTimeout = 0
        m_PreLoadKeys = False
        ' "ODBC" is one of the four names ValidateObject accepts, so a fresh object passes the
        ' DatabaseType check.
        m_DatabaseType = "ODBC"

        ' Input and reference objects start with Action None. Any other IOType starts with
        ' InsertOnly, because ValidateObject rejects None for output objects. In the parameterless
        ' constructor, IOType is whatever the base New() leaves.
        If Me.IOType = IOTypes.PrimaryInput Or Me.IOType = IOTypes.Reference Then
            m_Action = DBSwitcherActions.None
        Else
            m_Action = DBSwitcherActions.InsertOnly
        End If
        m_PreDML = ""
        m_PostDML = ""
        ' By default, a failing pre or post DML statement aborts the job.
        m_OnPreDMLFailure = DBSwitcherPrePostActions.AbortJob
        m_OnPostDMLFailure = DBSwitcherPrePostActions.AbortJob

        m_GenerateSQL = DBSwitcherSQLGenerate.Yes
        m_SQL = ""
        ' This assignment bypasses the RowsPerTransaction setter, so the batch-license check only
        ' applies when the property is set later.
        m_RowsPerTransaction = 1000
        m_AppendSQLWith = ";"
        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False
        m_UseStoredProcedures = False

        ' A fresh CacheObject lets the Cache getter work before any cache settings exist.
        m_CacheObject = New CacheObject

        'this class used only for serialization
        xmlDBSwitcherCRObject = New xmlDBSwitcherCRObjectIcon

        'set other properties
        AddHandler CRObjectF4, AddressOf DBSwitcherCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf DBSwitcherCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Makes a deep copy by an XML round trip: sync the mirror, serialize, rewind, deserialize,
    ''' then restore the fields. Every property here is XmlIgnore, so state crosses over only
    ''' through public fields such as xmlDBSwitcherCRObject. The connection is not copied, so the
    ''' clone needs SetExternalMembers before it can talk to the server.
    ''' </summary>
    Public Function Clone() As DBSwitcherCRObjectIcon
        Try
            Dim x As New XmlSerializer(GetType(DBSwitcherCRObjectIcon))
            Dim ms As New MemoryStream
            ' Without this step the serialized mirror would hold stale values, or Initialize's
            ' empty defaults, instead of the current field values.
            SyncronizeSerializedMembers()
            x.Serialize(ms, Me)
            ' Serialize leaves the stream positioned at its end, so it must be rewound before
            ' Deserialize can read anything.
            ms.Seek(0, SeekOrigin.Begin)
            Clone = CType(x.Deserialize(ms), DBSwitcherCRObjectIcon)
            ' Deserialize runs the parameterless constructor, so without this call the clone's
            ' fields would keep Initialize's defaults even though its mirror holds the copied
            ' values.
            Clone.InitializeSerializedMembers()
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Call this function to sync properties to cache after the properties have been cleared
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitCacheProperties()
        ' Sets none of the other fields. It does not mark the document changed and does not
        ' refresh DMLExists, which keeps its old value until UpdateDMLExists runs.
        m_PreDML = ""
        m_PostDML = ""
        m_Action = DBSwitcherActions.None
    End Sub

    ''' <summary>
    ''' Changes document status.
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        ' Does nothing while the object has no XDocument, for example during deserialization, so
        ' setters can run before SetExternalMembers.
        If Me.XDocument IsNot Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

    ''' <summary>
    ''' When columns are added to the ColumnLayout, an event is fired which calls this function
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FileStructureChanged() Handles Me.FileStructureChange
        'when the ColumnLayout is changed, we want to update certain properties

        'generate the SQL statement
        If m_GenerateSQL = DBSwitcherSQLGenerate.Yes Then
            ' SQL is rebuilt, and the document flagged as changed, only in this branch. With
            ' GenerateSQL No, a layout change leaves both m_SQL and DocumentChanged untouched
            ' here.
            Dim SQLObj As New SQLBuilder(Me)
            m_SQL = SQLObj.BuildSelectSQLStatement
            SQLObj = Nothing
            'mark doc as changed
            SetDocChanged(True)
        End If

        Try
            If Not Me.Container Is Nothing Then
                ' Example: Left 30 and Width 600 give x = 630 / 3 = 210; Top 20 and Height 480
                ' give y = 500 / 5 = 100. Any exception from the placement or from ShowProperties
                ' is swallowed by the empty Catch.
                Dim x As Integer = CInt((Me.Container.Left + Me.Container.Width) / 3)
                Dim y As Integer = CInt((Me.Container.Top + Me.Container.Height) / 5)
                ' Passes False here and on selection, while F4 and double-click pass True.
                Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets non-persisted members from the parent XDocument object.
    ''' </summary>
    ''' <param name="pDoc">XDocument submitted by the form</param>
    ''' <param name="pContainer">Container for object</param>
    ''' <param name="ptrConn">Active IPC client used to communicate with the server</param>
    ''' <param name="WaitTime">Time is seconds to wait for communications</param>
    ''' <remarks>This method is used to synchronize XDocument to the server</remarks>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        'call the base class
        Me.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

        ' Runs after the base overload has set the document, container and image lists. The wait
        ' time passed in replaces the value restored from the mirror.
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime

        'since the DML properties need to sync across servers, we need to set the state...
        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' Sets DMLExists when PreDML or PostDML contains anything other than whitespace. Example:
    ''' PreDML "  " with PostDML Nothing gives False, while PostDML "DELETE FROM T" gives True.
    ''' </summary>
    Public Sub UpdateDMLExists()
        ' Reset first so that clearing both statements turns the flag off again.
        Me.DMLExists = False
        If m_PreDML IsNot Nothing Then
            If m_PreDML.Trim <> "" Then
                Me.DMLExists = True
            End If
        End If
        If m_PostDML IsNot Nothing Then
            If m_PostDML.Trim <> "" Then
                Me.DMLExists = True
            End If
        End If
    End Sub

    Public Overrides Sub SyncronizeSerializedMembers()

        ' Copies each field into the mirror. A new persisted field must be added here, in
        ' InitializeSerializedMembers and in xmlDBSwitcherCRObjectIcon, or it is lost on save and
        ' in Clone.
        xmlDBSwitcherCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlDBSwitcherCRObject.m_ReadAmount = m_ReadAmount

        ' Stored as the enum, not the Encoding object. Example: if Encoding was set to
        ' Encoding.UTF32, TextEncoding reports Default, and after a restore the object uses
        ' Encoding.Default.
        xmlDBSwitcherCRObject.m_DBSwitcherEncoding = Me.TextEncoding

        xmlDBSwitcherCRObject.m_DNSName = m_DNSName
        xmlDBSwitcherCRObject.m_UserName = m_UserName
        xmlDBSwitcherCRObject.m_Password = m_Password
        xmlDBSwitcherCRObject.m_HiddenPassword = m_HiddenPassword
        xmlDBSwitcherCRObject.m_TableName = m_TableName

        xmlDBSwitcherCRObject.m_Server = m_Server
        xmlDBSwitcherCRObject.m_Catalog = m_Catalog

        xmlDBSwitcherCRObject.m_Action = m_Action

        xmlDBSwitcherCRObject.m_GenerateSQL = m_GenerateSQL
        xmlDBSwitcherCRObject.m_SQL = m_SQL
        xmlDBSwitcherCRObject.m_WHERE = m_WHERE
        xmlDBSwitcherCRObject.m_HAVING = m_HAVING
        xmlDBSwitcherCRObject.m_ConnectString = m_ConnectString
        xmlDBSwitcherCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams

        xmlDBSwitcherCRObject.m_PreDML = m_PreDML
        xmlDBSwitcherCRObject.m_PostDML = m_PostDML
        xmlDBSwitcherCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlDBSwitcherCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure

        xmlDBSwitcherCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlDBSwitcherCRObject.m_DateTimeFormatOracle = m_DateTimeFormatOracle
        xmlDBSwitcherCRObject.m_SQLOutputFile = m_SQLOutputFile
        xmlDBSwitcherCRObject.m_CommandTimeout = m_CommandTimeout
        xmlDBSwitcherCRObject.m_RowsPerTransaction = m_RowsPerTransaction
        xmlDBSwitcherCRObject.m_AppendSQLWith = m_AppendSQLWith
        xmlDBSwitcherCRObject.m_PreTransactionSQL = m_PreTransactionSQL
        xmlDBSwitcherCRObject.m_PostTransactionSQL = m_PostTransactionSQL
        xmlDBSwitcherCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlDBSwitcherCRObject.m_DropTable = m_DropTable
        xmlDBSwitcherCRObject.m_PreLoadKeys = m_PreLoadKeys
        xmlDBSwitcherCRObject.m_DatabaseType = m_DatabaseType
        xmlDBSwitcherCRObject.m_CacheObject = m_CacheObject
        xmlDBSwitcherCRObject.m_UseStoredProcedures = m_UseStoredProcedures
        xmlDBSwitcherCRObject.m_StoredProcedureName = m_StoredProcedureName
        'sync the base class
        MyBase.SyncronizeSerializedMembers()
    End Sub

    Public Overrides Sub InitializeSerializedMembers()

        ' Requires xmlDBSwitcherCRObject to be non-Nothing; the serialization constructor leaves
        ' it Nothing when its key cannot be read.
        m_ServerWaitTime = xmlDBSwitcherCRObject.m_ServerWaitTime
        m_ReadAmount = xmlDBSwitcherCRObject.m_ReadAmount

        ' The TextEncoding setter calls SetDocChanged(True), so restoring marks the document as
        ' changed whenever an XDocument is already attached.
        Me.TextEncoding = xmlDBSwitcherCRObject.m_DBSwitcherEncoding

        m_DNSName = xmlDBSwitcherCRObject.m_DNSName
        m_UserName = xmlDBSwitcherCRObject.m_UserName
        m_Password = xmlDBSwitcherCRObject.m_Password
        m_HiddenPassword = xmlDBSwitcherCRObject.m_HiddenPassword
        m_TableName = xmlDBSwitcherCRObject.m_TableName

        m_Server = xmlDBSwitcherCRObject.m_Server
        m_Catalog = xmlDBSwitcherCRObject.m_Catalog

        m_Action = xmlDBSwitcherCRObject.m_Action

        m_GenerateSQL = xmlDBSwitcherCRObject.m_GenerateSQL
        m_SQL = xmlDBSwitcherCRObject.m_SQL
        m_WHERE = xmlDBSwitcherCRObject.m_WHERE
        m_HAVING = xmlDBSwitcherCRObject.m_HAVING
        m_ConnectString = xmlDBSwitcherCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlDBSwitcherCRObject.m_OtherConnectStringParams

        m_PreDML = xmlDBSwitcherCRObject.m_PreDML
        m_PostDML = xmlDBSwitcherCRObject.m_PostDML
        m_OnPreDMLFailure = xmlDBSwitcherCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlDBSwitcherCRObject.m_OnPostDMLFailure

        m_DateTimeFormat = xmlDBSwitcherCRObject.m_DateTimeFormat
        m_DateTimeFormatOracle = xmlDBSwitcherCRObject.m_DateTimeFormatOracle
        m_SQLOutputFile = xmlDBSwitcherCRObject.m_SQLOutputFile
        m_CommandTimeout = xmlDBSwitcherCRObject.m_CommandTimeout
        m_RowsPerTransaction = xmlDBSwitcherCRObject.m_RowsPerTransaction
        m_AppendSQLWith = xmlDBSwitcherCRObject.m_AppendSQLWith
        m_PreTransactionSQL = xmlDBSwitcherCRObject.m_PreTransactionSQL
        m_PostTransactionSQL = xmlDBSwitcherCRObject.m_PostTransactionSQL
        m_CreateTableSQL = xmlDBSwitcherCRObject.m_CreateTableSQL
        m_DropTable = xmlDBSwitcherCRObject.m_DropTable
        m_PreLoadKeys = xmlDBSwitcherCRObject.m_PreLoadKeys
        m_DatabaseType = xmlDBSwitcherCRObject.m_DatabaseType
        m_CacheObject = xmlDBSwitcherCRObject.m_CacheObject
        m_UseStoredProcedures = xmlDBSwitcherCRObject.m_UseStoredProcedures
        m_StoredProcedureName = xmlDBSwitcherCRObject.m_StoredProcedureName

        ' A mirror that carries no cache object gets a new one, so Cache and CacheObj callers
        ' always receive an object.
        If m_CacheObject Is Nothing Then
            m_CacheObject = New CacheObject
        End If

        'init the base class
        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' IsOutput turns on the output-only checks: Action not None, a key column for key-based
    ''' actions, and at least one write flag. Returns an ArrayList of ValidationWarningClass items,
    ''' or Nothing when there are none, so callers must test for Nothing rather than for Count zero.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim warningArray As New ArrayList
        Dim curFS As FileStructure
        Dim pkFound As Boolean
        Dim allWFlagsOff As Boolean
        Dim wObj As ValidationWarningClass

        If IsOutput Then
            ' An output object with Action None is an error.
            If m_Action = DBSwitcherActions.None Then
                wObj = New ValidationWarningClass
                wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                wObj.ObjectType = "DBSwitcherProvider"
                wObj.Comment = "Output objects require the Action property to be set to something other than None"
                warningArray.Add(wObj)
            End If
        End If
        ' An empty or missing layout is only a warning; the write-flag check below can add an
        ' error for the same case.
        If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Warning
            wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
            wObj.ObjectType = "DBSwitcherProvider"
            wObj.Comment = "No columns are defined for this object in the ColumnLayout property"
            warningArray.Add(wObj)
        End If
        If Not m_DatabaseType Is Nothing Then
            If m_DatabaseType.Trim = "" Then
                wObj = New ValidationWarningClass
                wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                wObj.ObjectType = "DBSwitcherProvider"
                wObj.Comment = "Invalid DatabaseType, must be ODBC, OLEDB, MSSQL or ODPNET"
                warningArray.Add(wObj)
            ElseIf m_DatabaseType.ToUpper <> "ODBC" And m_DatabaseType.ToUpper <> "OLEDB" And m_DatabaseType.ToUpper <> "MSSQL" And m_DatabaseType.ToUpper <> "ODPNET" Then
                If InStr(m_DatabaseType, "<CRP>") <= 0 Then
                    wObj = New ValidationWarningClass
                    wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                    wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    wObj.ObjectType = "DBSwitcherProvider"
                    wObj.Comment = "Invalid DatabaseType, must be ODBC, OLEDB, MSSQL or ODPNET"
                    warningArray.Add(wObj)
                End If
            End If
        Else
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
            wObj.ObjectType = "DBSwitcherProvider"
            wObj.Comment = "Invalid DatabaseType, must be ODBC, OLEDB, MSSQL or ODPNET"
            warningArray.Add(wObj)
        End If

        If Not m_TableName Is Nothing Then
            If m_TableName.Trim = "" Then
                wObj = New ValidationWarningClass
                wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                wObj.ObjectType = "DBSwitcherProvider"
                wObj.Comment = "No Table name has been defined"
                warningArray.Add(wObj)
            End If
        Else
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
            wObj.ObjectType = "DBSwitcherProvider"
            wObj.Comment = "No Table name has been defined"
            warningArray.Add(wObj)
        End If

        ' Trim makes a whitespace-only alias or name count as empty.
        If Me.Alias.Trim = "" Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
            wObj.ObjectType = "DBSwitcherProvider"
            wObj.Comment = "Alias cannot be null"
            warningArray.Add(wObj)
        End If

        If Me.Name.Trim = "" Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
            wObj.ObjectType = "DBSwitcherProvider"
            wObj.Comment = "Object Name property cannot be null"
            warningArray.Add(wObj)
        End If

        ' If ColumnLayout is Nothing no key can be set, so the key error is added too.
        Try
            ' UpdateOnly, UpdateOrInsertNew and DeleteOnKeyMatch need at least one IsKey column.
            ' The loop stops at the first key it finds, and any exception in the check is
            ' swallowed.
            If IsOutput AndAlso (m_Action = DBSwitcherActions.UpdateOnly Or m_Action = DBSwitcherActions.UpdateOrInsertNew Or m_Action = DBSwitcherActions.DeleteOnKeyMatch) Then
                pkFound = False
                If Me.ColumnLayout IsNot Nothing Then
                    For Each curFS In Me.ColumnLayout
                        If curFS.IsKey Then
                            pkFound = True
                            Exit For
                        End If
                    Next
                End If
                If Not pkFound Then
                    wObj = New ValidationWarningClass
                    wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                    wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    wObj.ObjectType = "DBSwitcherProvider"
                    wObj.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                    warningArray.Add(wObj)
                End If
            End If
        Catch ex As Exception
        End Try

        ' The name checks apply only when stored procedures are on and the action is UpdateOnly or
        ' UpdateOrInsertNew; DeleteOnKeyMatch is not checked here.
        If m_UseStoredProcedures Then
            If m_Action = DBSwitcherActions.UpdateOnly Or m_Action = DBSwitcherActions.UpdateOrInsertNew Then
                If m_StoredProcedureName Is Nothing Then m_StoredProcedureName = ""
                Dim tokenArray() As String
                Dim currentTableFromSPName As String
                ' Only the text after the last dot is tested. Example: "APP.LOADORDERS" gives
                ' "LOADORDERS", "A.B.C" gives "C", and "APP." splits into "APP" and "" so the
                ' blank segment leads to a generated name.
                If InStr(m_StoredProcedureName, ".") > 0 Then
                    tokenArray = m_StoredProcedureName.Split(CChar("."))
                    currentTableFromSPName = tokenArray(tokenArray.GetUpperBound(0))
                Else
                    currentTableFromSPName = m_StoredProcedureName
                End If
                If currentTableFromSPName Is Nothing Then currentTableFromSPName = ""
                If currentTableFromSPName.Trim = "" Then
                    ' Validation writes the generated name into m_StoredProcedureName directly,
                    ' without marking the document changed.
                    m_StoredProcedureName = GenerateStoredProcedureName()
                End If
                ' The 30-character limit counts only the segment after the last dot, so a schema
                ' prefix does not count toward it. This entry uses "ODPNET" as its ObjectType.
                If currentTableFromSPName.Length > 30 Then
                    wObj = New ValidationWarningClass
                    wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                    wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    wObj.ObjectType = "ODPNET"
                    wObj.Comment = "Stored Procedure Name cannot be greater than 30 characters in length"
                    warningArray.Add(wObj)
                End If
            End If
        End If

        Try
            If IsOutput Then
                ' Starts True and turns False at the first column with ShouldWrite. A layout with
                ' zero entries therefore leaves it True and adds this error; a Nothing layout
                ' skips the check.
                allWFlagsOff = True
                If Not Me.ColumnLayout Is Nothing Then
                    For Each curFS In Me.ColumnLayout
                        If curFS.ShouldWrite Then
                            allWFlagsOff = False
                        End If
                    Next
                    If allWFlagsOff Then
                        wObj = New ValidationWarningClass
                        wObj.WarningType = ValidationWarningClass.WarningTypes.Error
                        wObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        wObj.ObjectType = "DBSwitcherProvider"
                        wObj.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        warningArray.Add(wObj)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try


        ' An empty list becomes Nothing, which signals to callers that validation found no
        ' problems.
        If warningArray.Count = 0 Then warningArray = Nothing

        Return warningArray
    End Function

    Public Function GenerateStoredProcedureName() As String
        ' Needs a non-Nothing XDocument and, because of the Trim further down, a non-Nothing
        ' m_StoredProcedureName.
        Dim currentDesignName As String = Me.XDocument.DesignName
        ' Keeps the generated name within the 30-character limit checked in ValidateObject.
        ' Example: a 20-character design name and a 12-character alias give 32, so 4 characters
        ' are cut; "sp" plus 16 plus 12 is 30. An alias longer than 28 characters drops the
        ' whole design name.
        If currentDesignName.Length + Me.Alias.Length > 28 Then
            Dim truncateCount As Integer = currentDesignName.Length + Me.Alias.Length - 28
            currentDesignName = currentDesignName.Substring(0, Math.Max(0, currentDesignName.Length - truncateCount))
            currentDesignName = "sp" & currentDesignName
        End If
        Dim newSPName As String
        ' This test can only match when no truncation happened, since truncation adds the "sp"
        ' prefix. Example: "Untitled" with alias "Load" gives "SP_BIS_Load", which is not
        ' uppercased.
        If currentDesignName = "Untitled" Then
            newSPName = "SP_BIS_" & Me.Alias
        Else
            ' Example: design "Orders" with alias "Load" gives "ORDERSLOAD". A truncated name
            ' starts with "sp" and becomes "SP..." after ToUpper.
            newSPName = currentDesignName & Me.Alias
            newSPName = newSPName.ToUpper()
        End If
        ' A blank stored name, one that equals the generated name ignoring case, or one equal to
        ' "BIS_SP_" plus the alias, yields the fresh name. Any other non-blank stored name is
        ' returned unchanged.
        If Me.m_StoredProcedureName.Trim <> "" Then
            If Me.m_StoredProcedureName.ToUpper <> newSPName AndAlso Me.m_StoredProcedureName <> "BIS_SP_" & Me.Alias Then
                newSPName = Me.m_StoredProcedureName
            End If
        End If
        Return newSPName
    End Function

    ''' <summary>
    ''' Returns the enum member name, for example "UpdateOrInsertNew".
    ''' </summary>
    Public Function GetActionAsString() As String
        GetActionAsString = Me.m_Action.ToString
    End Function

    Public Enum ConnectStringTypes
        ForCode = 0
        ForInternal = 1
    End Enum

    ''' <summary>
    ''' Returns m_ConnectString unchanged for either ConnectStringTypes value, so
    ''' BuildConnectString, BuildConnectStringInternal and BuildViewableConnectString all give the
    ''' same text.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        _BuildConnectString = m_ConnectString
    End Function

    Public Function BuildConnectString() As String
        BuildConnectString = _BuildConnectString(ConnectStringTypes.ForCode)
    End Function

    Public Function BuildConnectStringInternal() As String
        BuildConnectStringInternal = _BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Returns the stored parts through ByRef arguments, including the password as stored, and
    ''' always returns True.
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
    ''' Stores the parts one by one. The BuildConnectString result is not assigned anywhere, so
    ''' ConnectString keeps its previous text; always returns True.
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

    Public Function BuildViewableConnectString() As String
        BuildViewableConnectString = m_ConnectString
    End Function

    Private Sub DBSwitcherCRObjectIcon_F4()
        Dim x As Integer
        Dim y As Integer

        ' Uses the same placement formula as FileStructureChanged, but passes True to
        ' ShowProperties.
        x = CInt((Me.Container.Left + Me.Container.Width) / 3)
        y = CInt((Me.Container.Top + Me.Container.Height) / 5)
        Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
    End Sub

    Private Sub DBSwitcherCRObjectIcon_Selected()
        Dim x As Integer
        Dim y As Integer

        x = CInt((Me.Container.Left + Me.Container.Width) / 3)
        y = CInt((Me.Container.Top + Me.Container.Height) / 5)
        Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
    End Sub

    ''' <summary>
    ''' Opens the property window when the object is double-clicked.
    ''' </summary>
    ''' <param name="sender">Event sender object.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub DBSwitcherCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
        ' Double-click goes through the F4 handler, so both open the property window the same way.
        DBSwitcherCRObjectIcon_F4()
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Every property in this region is XmlIgnore, so XmlSerializer in Clone skips them all and
    ''' persistence depends on the mirror. Properties marked Browsable(False) are hidden from the
    ''' property grid.
    ''' </summary>
    <XmlIgnore()> <System.ComponentModel.Browsable(False)> Public ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property


    <XmlIgnore()> <Browsable(False)> Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    <XmlIgnore()> <Category("Data Settings")> <Browsable(False)> Public Property ReadAmount() As Long
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal Value As Long)
            m_ReadAmount = Value

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' These numeric values are what the mirror persists. Default (0) is also the value
    ''' TextEncoding returns when it recognises no encoding.
    ''' </summary>
    Public Enum DBSwitcherEncodingTypes
        [Default] = 0
        ASCII = 1
        BigEndianUnicode = 2
        Unicode = 3
        UTF7 = 4
        UTF8 = 5
    End Enum
    <XmlIgnore()> <Browsable(False)> Public Property TextEncoding() As DBSwitcherEncodingTypes
        Get
            ' EncodingType starts at 0, which is Default. Is compares references, so a separately
            ' created but equivalent encoding, such as New UTF8Encoding, maps to Default.
            Dim EncodingType As DBSwitcherEncodingTypes

            If m_Encoding Is Encoding.ASCII Then EncodingType = DBSwitcherEncodingTypes.ASCII
            If m_Encoding Is Encoding.BigEndianUnicode Then EncodingType = DBSwitcherEncodingTypes.BigEndianUnicode
            If m_Encoding Is Encoding.Default Then EncodingType = DBSwitcherEncodingTypes.Default
            If m_Encoding Is Encoding.Unicode Then EncodingType = DBSwitcherEncodingTypes.Unicode
            If m_Encoding Is Encoding.UTF7 Then EncodingType = DBSwitcherEncodingTypes.UTF7
            If m_Encoding Is Encoding.UTF8 Then EncodingType = DBSwitcherEncodingTypes.UTF8

            Return EncodingType
        End Get
        Set(ByVal Value As DBSwitcherEncodingTypes)
            ' A value outside the enum leaves m_Encoding unchanged but still marks the document as
            ' changed.
            If Value = DBSwitcherEncodingTypes.ASCII Then
                m_Encoding = Encoding.ASCII
            End If
            If Value = DBSwitcherEncodingTypes.BigEndianUnicode Then
                m_Encoding = Encoding.BigEndianUnicode
            End If
            If Value = DBSwitcherEncodingTypes.Default Then
                m_Encoding = Encoding.Default
            End If
            If Value = DBSwitcherEncodingTypes.Unicode Then
                m_Encoding = Encoding.Unicode
            End If
            If Value = DBSwitcherEncodingTypes.UTF7 Then
                m_Encoding = Encoding.UTF7
            End If
            If Value = DBSwitcherEncodingTypes.UTF8 Then
                m_Encoding = Encoding.UTF8
            End If

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Encoding instance, including Nothing. For Nothing or any unmapped instance,
    ''' TextEncoding reports Default.
    ''' </summary>
    <XmlIgnore()> <Browsable(False)> Public Property Encoding() As Encoding
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As Encoding)
            m_Encoding = Value

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_DNSName. The other connection-part setters follow the same pattern: they
    ''' call BuildConnectString without keeping its result, then mark the document changed.
    ''' </summary>
    <XmlIgnore()> <Browsable(False)> Public Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            m_DNSName = Value
            BuildConnectString()

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore()> <Browsable(False)> Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore()> <Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor)), Category("Data Settings"), Description("Default date format for incoming DateTime type columns")> Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), Description("Default date format for incoming DateTime type columns specifically for Oracle NLS date formatting")> _
    Public Property DateTimeFormatOracle() As String
        Get
            Return m_DateTimeFormatOracle
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormatOracle = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property
    <XmlIgnore()> <Browsable(False)> Public Property PreLoadKeysIntoMemory() As Boolean
        Get
            Return m_PreLoadKeys
        End Get
        Set(ByVal Value As Boolean)
            m_PreLoadKeys = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Path and filename to SQL output file (output only). Set to log SQL statements.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("SQL"), Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> _
    Public Property SQLOutputFile() As String
        Get
            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("SQL"), Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
    Public Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("SQL"), Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
    Public Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' SQL Code to run before a transaction-based output object is processed (ex: BEGIN)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Transactional Properties"), Editor(GetType(UITypePreTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("SQL Code to prepend when using transaction-based SQL (ex: BEGIN)")> _
    Public Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PreTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' SQL Code to run after a transaction based output object is processed (ex: END;)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Transactional Properties"), Editor(GetType(UITypePostTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("SQL Code to append to the end of the SQL transaction batch when using transaction-based SQL (ex: END;)")> _
    Public Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PostTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Transactional Properties"), Description("Number of SQL rows to process in a single database transaction set")> _
    Public Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            ' Values of 1 or less are accepted as given. A larger value is replaced with 1 when
            ' the attached document lacks batch SQL capability, and that path returns without
            ' marking the document changed. With no XDocument attached, any value is accepted.
            If Value > 1 Then
                If Me.XDocument IsNot Nothing Then
                    If Me.XDocument.HasBatchSQLCapability = False Then
                        MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation, "License Manager")
                        'turn off batch sql
                        m_RowsPerTransaction = 1
                        Return
                    End If
                End If
            End If
            m_RowsPerTransaction = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            ' Example: ";" is stored, "; " is stored untrimmed, "GO" is rejected with a message
            ' and leaves the field unchanged, and "   " clears it to "".
            If Value.Trim.Length > 0 Then
                If Value.Trim.Length > 1 Then
                    MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information, "Validation")
                Else
                    m_AppendSQLWith = Value
                    'mark doc as changed
                    SetDocChanged(True)
                End If
            Else
                m_AppendSQLWith = ""
                'mark doc as changed
                SetDocChanged(True)
            End If
        End Set
    End Property

    Public Enum DBSwitcherPrePostActions
        AbortJob = 0
        ContinueOn = 1
    End Enum
    <XmlIgnore(), Category("SQL"), Description("Action to take if PreDML Statement fails")> _
    Public Property OnPreDMLFailure() As DBSwitcherPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As DBSwitcherPrePostActions)
            m_OnPreDMLFailure = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("SQL"), Description("Action to take if PostDML Statement fails")> _
    Public Property OnPostDMLFailure() As DBSwitcherPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As DBSwitcherPrePostActions)
            m_OnPostDMLFailure = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("SQL"), Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Create table statement: used to pre-create an output table prior to running the job")> _
    Public Property CreateTable() As String
        Get
            Return m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            m_CreateTableSQL = Value

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Example: with DropTable on and TableName "ORDERS" this returns "DROP TABLE ORDERS"; with
    ''' DropTable off it returns "".
    ''' </summary>
    <XmlIgnore(), Browsable(False)> Public ReadOnly Property GetDropTableStatement() As String
        Get
            If m_DropTable Then
                Return "DROP TABLE " & m_TableName
            Else
                Return ""
            End If
        End Get
    End Property

    <XmlIgnore(), Browsable(False)> Public Property SignOn() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()

            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), Description("Max seconds to wait for a command to complete")> _
    Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Negative timeouts are clamped to 0, which is also the default from Initialize.
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Database Table name 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Data Settings"), Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Database Table name")> _
    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            ' The document is marked changed before the SQL is rebuilt; the rebuild happens only
            ' while GenerateSQL is Yes.
            m_TableName = Value

            'mark doc as changed
            SetDocChanged(True)

            If m_GenerateSQL = DBSwitcherSQLGenerate.Yes Then
                Dim SQLObj As New SQLBuilder(Me)
                m_SQL = SQLObj.BuildSelectSQLStatement
                SQLObj = Nothing
            End If
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property Catalog() As String
        Get
            Return m_Catalog
        End Get
        Set(ByVal Value As String)
            m_Catalog = Value
            BuildConnectString()
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Update type used for output data sources only
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DBSwitcherActions
        None = 0
        ClearThenInsert = 1
        InsertOnly = 2
        UpdateOnly = 3
        UpdateOrInsertNew = 4
        DeleteOnKeyMatch = 5
    End Enum
    <XmlIgnore(), Category("Data Settings"), Description("Update type used for output data sources only")> _
    Public Property Action() As DBSwitcherActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As DBSwitcherActions)
            ' The new action is stored before the SQLBuilder is created, so the builder, which is
            ' handed Me, can see it.
            m_Action = Value
            'mark doc as changed
            SetDocChanged(True)
            If m_GenerateSQL = DBSwitcherSQLGenerate.Yes Then
                Dim SQLObj As New SQLBuilder(Me)
                m_SQL = SQLObj.BuildSelectSQLStatement
                SQLObj = Nothing
            End If
        End Set
    End Property

    Public Enum DBSwitcherSQLGenerate
        Yes = 0
        No = 1
    End Enum
    <XmlIgnore(), Category("SQL"), Description("Should the system attempt to generate the SQL")> _
    Public Property GenerateSQL() As DBSwitcherSQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As DBSwitcherSQLGenerate)
            m_GenerateSQL = Value
            'mark doc as changed
            SetDocChanged(True)
            ' Switching to Yes rebuilds the SELECT at once and discards any hand-edited text.
            ' Switching to No keeps the current text for editing through SQLSelect.
            If Value = DBSwitcherSQLGenerate.Yes Then
                Dim SQLObj As New SQLBuilder(Me)
                m_SQL = SQLObj.BuildSelectSQLStatement
                SQLObj = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' SQL Select Statement: used for input data objects
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("SQL"), Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("SQL Select Statement: used for input data objects")> _
    Public Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            ' No regeneration happens here. While GenerateSQL is Yes, the next table, action or
            ' layout change overwrites this text.
            m_SQL = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            m_WHERE = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), Editor(GetType(UITypeEditorBuildConnectString), GetType(System.Drawing.Design.UITypeEditor)), Description("Connect String used for this Data Object")> _
    Public Property ConnectString() As String
        Get
            Return m_ConnectString
        End Get
        Set(ByVal Value As String)
            ' Besides Initialize and the mirror restore, this setter is the only code in the class
            ' that changes m_ConnectString.
            m_ConnectString = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The database connection type.  A value of ODBC, OLEDB, MSSQL or ODPNET
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Data Settings"), Editor(GetType(UITypeSelectDatabaseType), GetType(System.Drawing.Design.UITypeEditor)), Description("Type of database connection.  Must be ODBC, OLEDB, MSSQL or ODPNET")> _
    Public Property DatabaseType() As String
        Get
            Return m_DatabaseType
        End Get
        Set(ByVal Value As String)
            ' Stored exactly as given; only ValidateObject checks the value.
            m_DatabaseType = Value
            'mark doc as changed
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Flag indicating whether or not we will use oracle stored procedures for batch commits
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Stored Procedures"),  _
    Description("Only valid when object is set to Oracle ODP.NET. Use Oracle Stored Procedures for batch update statements (faster)"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property UseStoredProcedures() As Boolean
        Get
            Return m_UseStoredProcedures
        End Get
        Set(ByVal value As Boolean)
            ' Turning the option on with a blank name fills in a generated name. Turning it off
            ' keeps whatever name is stored.
            m_UseStoredProcedures = value
            If Me.m_StoredProcedureName Is Nothing Then Me.m_StoredProcedureName = ""
            If value = True Then
                If Me.m_StoredProcedureName.Trim = "" Then
                    Me.m_StoredProcedureName = Me.GenerateStoredProcedureName
                End If
            End If
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The stored procedure name that will contain commit statements
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Stored Procedures"), Description("Only valid when object is set to Oracle ODP.NET. Oracle Stored Procedure that will be generated automatically for use with batch update statements"), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
    Public Property StoredProcedureName() As String
        Get
            Return m_StoredProcedureName
        End Get
        Set(ByVal value As String)
            ' Stored verbatim; ValidateObject enforces the 30-character limit on the part after
            ' the last dot.
            m_StoredProcedureName = value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Where is the key cache information stored for this object.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Browsable(False)> _
    Public Property CacheObj() As CacheObject
        Get
            Return m_CacheObject
        End Get
        Set(ByVal Value As CacheObject)
            ' Accepts Nothing, but the Cache getter reads Enabled on this object.
            m_CacheObject = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Should we cache the primary keys in memory.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore(), Category("Data Settings"), Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only."), Editor(GetType(UITypeEditorCacheWizard), GetType(System.Drawing.Design.UITypeEditor)), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
    Public Property Cache() As String
        Get
            ' Shows "Caching Enabled..." only when the cache is enabled and Action is
            ' UpdateOrInsertNew; in every other case it shows the wizard text. The string is
            ' display text for the property grid, and assigning it has no effect.
            If m_CacheObject.Enabled = True And m_Action = DBSwitcherActions.UpdateOrInsertNew Then
                Cache = "Caching Enabled..."
            Else
                Cache = "Cache Wizard..."
            End If
        End Get
        Set(ByVal Value As String)
            'readonly
        End Set
    End Property
#End Region

End Class
End Namespace
