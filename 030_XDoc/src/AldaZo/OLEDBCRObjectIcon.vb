' Models one OLE DB data-source icon on a document canvas. It holds the provider and sign-on
' settings, the select SQL and the write action, plus pre/post DML, transaction batching and cache
' options, all shown as property-grid properties. Most setters flag the owning document as changed
' through SetDocChanged, and the connection-related setters rebuild the cached connect string.
' Saved state travels in the public xmlOleDbCRObject mirror. SyncronizeSerializedMembers must fill
' it before any serialization, and InitializeSerializedMembers must copy it back afterwards; Clone
' shows that order with XmlSerializer. ValidateObject checks the settings and returns warning
' objects, or Nothing when there are none.
Imports XDoc.AldaZo
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel.Design
Imports System.Data.OleDb
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports PelreTo.PririRia
Imports XDoc.dbclass
Imports XDoc.License
Imports CRFs.CRStructure

#Region "OLEDBCRObjectIcon"

Namespace AldaZo

    ''' <summary>
    ''' Implementing ISerializable makes binary formatters use GetObjectData and the (info, context)
    ''' constructor. For XmlSerializer, this class's own properties carry XmlIgnore, so its XML form
    ''' rides in the public xmlOleDbCRObject field.
    ''' </summary>
    <Serializable()> _
    Public Class OLEDBCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable


#Region " Enums "
        ''' <summary>
        ''' Stored in OnPreDMLFailure and OnPostDMLFailure. Initialize sets both to AbortJob.
        ''' </summary>
        Public Enum OleDbPrePostActions
            AbortJob
            ContinueOn
        End Enum

        ''' <summary>
        ''' Write action for the object. Initialize picks None for PrimaryInput and Reference
        ''' objects and InsertOnly otherwise. ValidateObject rejects None on output and needs a key
        ''' column for UpdateOnly, UpdateOrInsertNew and DeleteOnKeyMatch. The Cache text reports
        ''' caching only for UpdateOrInsertNew.
        ''' </summary>
        Public Enum OleDbActions
            None
            ClearThenInsert
            InsertOnly
            UpdateOnly
            UpdateOrInsertNew
            DeleteOnKeyMatch
        End Enum

        ''' <summary>
        ''' One member per shared System.Text.Encoding instance. TextEncoding maps between this enum
        ''' and m_Encoding, and the enum form is what SyncronizeSerializedMembers stores.
        ''' </summary>
        Public Enum OleDbEncodingTypes
            [Default]
            [ASCII]
            BigEndianUnicode
            Unicode
            UTF7
            UTF8
        End Enum

        ''' <summary>
        ''' While Yes, the TableName and Action setters, the GenerateSQL setter and
        ''' FileStructureChanged overwrite m_SQL with SQLBuilder output, replacing any text typed
        ''' into SQLSelect.
        ''' </summary>
        Public Enum OleDbSQLGenerate
            Yes
            No
        End Enum

        ''' <summary>
        ''' Chooses quote handling in _BuildConnectString. ForCode doubles double-quote characters
        ''' in the extra parameters, and ForInternal keeps them as typed.
        ''' </summary>
        Public Enum ConnectStringTypes
            ForCode
            ForInternal
        End Enum
#End Region

#Region " Properties "

        ''' <summary>
        ''' Runtime connection from the first constructor or SetExternalMembers. It is not part of
        ''' the mirror, so the parameterless constructor and Clone leave it Nothing.
        ''' </summary>
        <XmlIgnore()> _
        Dim MyConnection As SmartConnection
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property

        ''' <summary>
        ''' Set by a constructor, by SetExternalMembers, by WaitTime or by
        ''' InitializeSerializedMembers. Unlike most setters, WaitTime does not flag the document as
        ''' changed.
        ''' </summary>
        Dim m_ServerWaitTime As Integer
        <Browsable(False)> _
        <XmlIgnore()> _
    Public Property WaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid. Initialize sets it to 0, and it is saved through the mirror.
        ''' </summary>
        Private m_ReadAmount As Long
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property ReadAmount() As Long
            Get
                Return m_ReadAmount
            End Get
            Set(ByVal Value As Long)

                m_ReadAmount = Value
                SetDocChanged(True)

            End Set
        End Property

        ''' <summary>
        ''' Holds a shared Encoding instance. Initialize sets it to Encoding.Default, and
        ''' TextEncoding reads it back by reference.
        ''' </summary>
        Dim m_Encoding As System.Text.Encoding
        <Browsable(True)> _
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Sets the type of Text Encoding to use")> _
        Public Property TextEncoding() As OleDbEncodingTypes

            Get

                ' Each test uses Is, so only the six shared instances match, and all six tests
                ' run. An instance matching none leaves the implicit return value at zero, which
                ' is OleDbEncodingTypes.Default.
                If m_Encoding Is System.Text.Encoding.ASCII Then TextEncoding = OleDbEncodingTypes.ASCII
                If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then TextEncoding = OleDbEncodingTypes.BigEndianUnicode
                If m_Encoding Is System.Text.Encoding.Default Then TextEncoding = OleDbEncodingTypes.Default
                If m_Encoding Is System.Text.Encoding.Unicode Then TextEncoding = OleDbEncodingTypes.Unicode
                If m_Encoding Is System.Text.Encoding.UTF7 Then TextEncoding = OleDbEncodingTypes.UTF7
                If m_Encoding Is System.Text.Encoding.UTF8 Then TextEncoding = OleDbEncodingTypes.UTF8

            End Get
            Set(ByVal Value As OleDbEncodingTypes)

                ' Any defined enum value matches exactly one branch. An undefined numeric value
                ' leaves m_Encoding unchanged, but the document is still flagged as changed.
                If Value = OleDbEncodingTypes.ASCII Then m_Encoding = System.Text.Encoding.ASCII
                If Value = OleDbEncodingTypes.BigEndianUnicode Then m_Encoding = System.Text.Encoding.BigEndianUnicode
                If Value = OleDbEncodingTypes.Default Then m_Encoding = System.Text.Encoding.Default
                If Value = OleDbEncodingTypes.Unicode Then m_Encoding = System.Text.Encoding.Unicode
                If Value = OleDbEncodingTypes.UTF7 Then m_Encoding = System.Text.Encoding.UTF7
                If Value = OleDbEncodingTypes.UTF8 Then m_Encoding = System.Text.Encoding.UTF8
                SetDocChanged(True)

            End Set

        End Property

        ''' <summary>
        ''' Raw access to the instance. What gets saved is whatever TextEncoding maps it to, so an
        ''' instance outside the six shared ones comes back after a save and load as the Default
        ''' member's instance.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Encoding() As System.Text.Encoding
            Get
                Return m_Encoding
            End Get
            Set(ByVal Value As System.Text.Encoding)
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Holds the DataProvider value. It becomes the Provider= segment of every connect string,
        ''' and ValidateObject errors when it is Nothing or blank.
        ''' </summary>
        Private m_DNSName As String
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("OLEDB Data Provider to use for this data source")> _
        <Editor(GetType(UITypeSelectDSNEditor), GetType(UITypeEditor))> _
        Public Property DataProvider() As String
            Get
                Return m_DNSName
            End Get
            Set(ByVal Value As String)
                m_DNSName = Value
                ' Refreshes m_ConnectString in the ForCode form so the cached string follows the
                ' new provider. The server, sign-on, password, catalog and other-parameter setters
                ' do the same.
                Me.BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        Dim m_UserName As String
        Dim m_Password As String
        ''' <summary>
        ''' Only ever copied to and from the mirror; nothing else in this class assigns it.
        ''' </summary>
        Dim m_HiddenPassword As String
        Dim m_TableName As String
        Dim m_Catalog As String
        Dim m_Server As String
        Private m_Action As OleDbActions
        Private m_GenerateSQL As OleDbSQLGenerate
        Private m_SQL As String
        Private m_WHERE As String
        Private m_HAVING As String
        ''' <summary>
        ''' Cache written by both _BuildConnectString and BuildViewableConnectString, so it holds
        ''' whichever form was built last. Reading ConnectString leaves the masked form here.
        ''' </summary>
        Private m_ConnectString As String
        Private m_OtherConnectStringParams As String

        ''' <summary>
        ''' A non-blank PreDML or PostDML makes UpdateDMLExists set DMLExists. The setters do not
        ''' call it, so DMLExists is refreshed only by SetExternalMembers or a direct call.
        ''' </summary>
        Private m_PreDML As String
        <Category("SQL")> _
        <XmlIgnore()> _
        <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
    <Editor(GetType(UITypePreDMLEditor), GetType(UITypeEditor))> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                m_PreDML = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_PostDML As String
        <Category("SQL")> _
         <XmlIgnore()> _
        <Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <Editor(GetType(UITypePostDMLEditor), GetType(UITypeEditor))> _
        Public Property PostDML() As String
            Get
                Return m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Saved through the mirror like the other SQL text; Initialize starts it empty.
        ''' </summary>
        Dim m_PreTransactionSQL As String
        <XmlIgnore()> _
        <Category("Transactional Properties")> _
        <Description("SQL Code to prepend to the beginning of the SQL Transaction batch when using transaction-based SQL (ex: BEGIN)")> _
        <Editor(GetType(UITypePreTransactionSQLEditor), GetType(UITypeEditor))> _
    Public Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        Dim m_PostTransactionSQL As String
        <XmlIgnore()> _
        <Category("Transactional Properties")> _
        <Description("SQL Code to append to the end of the SQL Transaction batch when using transaction-based SQL (ex: END;)")> _
        <Editor(GetType(UITypePostTransactionSQLEditor), GetType(UITypeEditor))> _
    Public Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        Dim m_RowsPerTransaction As Integer
        <XmlIgnore()> _
        <Category("Transactional Properties")> _
        <Description("Number of SQL rows to process in a single database transaction set")> _
    Public Property RowsPerTransaction() As Integer
            Get
                Return m_RowsPerTransaction
            End Get
            Set(ByVal Value As Integer)
                ' A value above 1 needs the document's batch SQL capability. Without it a message
                ' box appears and the field is forced to 1 without flagging the document. With no
                ' document attached, any value is accepted, so 1000 stays 1000. Values of 1 or
                ' less, including 0 and negatives, are stored as given.
                If Value > 1 AndAlso Not XDocument Is Nothing AndAlso Not XDocument.HasBatchSQLCapability Then
                    MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation, "License Manager")
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = Value
                    SetDocChanged(True)
                End If
            End Set
        End Property

        Dim m_AppendSQLWith As String
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Character to append to the end of all SQL Statements when using batch transactions")> _
    Public Property AppendSQLWith() As String
            Get
                Return m_AppendSQLWith
            End Get
            Set(ByVal Value As String)
                ' The length test runs on the trimmed text, but the untrimmed value is stored: " ;
                ' " trims to one character and is kept with its spaces. Two or more characters
                ' show a message and keep the old value. Blank input stores "". A Nothing value
                ' raises NullReferenceException at Trim.
                If Value.Trim.Length > 0 Then
                    If Value.Trim.Length > 1 Then
                        MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information, "Validation")
                    Else
                        m_AppendSQLWith = Value
                        SetDocChanged(True)
                    End If
                Else
                    m_AppendSQLWith = ""
                    SetDocChanged(True)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Initialize defaults it to AbortJob, as it does for OnPostDMLFailure.
        ''' </summary>
        Private m_OnPreDMLFailure As OleDbPrePostActions
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As OleDbPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As OleDbPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_OnPostDMLFailure As OleDbPrePostActions
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As OleDbPrePostActions
            Get
                Return m_OnPostDMLFailure
            End Get
            Set(ByVal Value As OleDbPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Starts empty from Initialize and is saved through the mirror.
        ''' </summary>
        Private m_DateTimeFormat As String
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeDateFormatBuilder), GetType(UITypeEditor))> _
        <Description("Default date format for incoming DateTime type columns")> _
        Public Property DateTimeFormat() As String
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Starts empty from Initialize and is saved through the mirror.
        ''' </summary>
        Private m_SQLOutputFile As String
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> _
        Public Property SQLOutputFile() As String
            Get
                Return m_SQLOutputFile
            End Get
            Set(ByVal Value As String)
                m_SQLOutputFile = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_CommandTimeout As Integer
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Description("Max seconds to wait for a command to complete")> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative input is clamped, so -5 is stored as 0. ValidateObject then warns that
                ' zero may wait indefinitely. Initialize starts it at 1800.
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Only consulted by GetDropTableStatement.
        ''' </summary>
        Private m_DropTable As Boolean
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property DropTable() As Boolean
            Get
                Return m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_CreateTableSQL As String
        <XmlIgnore()> _
        <Category("SQL")> _
        <Editor(GetType(UITypeCreateTableEditor), GetType(UITypeEditor))> _
        <Description("Create table statement: used to pre-create an output table prior to running the job")> _
        Public Property CreateTable() As String
            Get
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
        Public ReadOnly Property GetDropTableStatement() As String
            Get
                ' With the flag set, the raw table name is appended unquoted, so TableName
                ' "Orders" gives "DROP TABLE Orders". With the flag clear, the result is "".
                If Me.m_DropTable Then
                    Return "DROP TABLE " & m_TableName
                Else
                    Return ""
                End If
            End Get
        End Property

        <Category("Data Settings")> _
        <XmlIgnore()> _
       <Editor(GetType(UITypeUserPassEditor), GetType(UITypeEditor))> _
         <Description("Username and Password used to connect to the data source")> _
        Public Property SignOn() As String
            Get
                ' The sign-on user name is stored in m_UserName.
                Return m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                Me.BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                ' The real password feeds _BuildConnectString, while BuildViewableConnectString
                ' shows only stars.
                m_Password = Value
                Me.BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        <Description("Database Table name")> _
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor))> _
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                ' The name is stored before the builder runs, because SQLBuilder is handed Me and
                ' must see the new table name when GenerateSQL is Yes.
                m_TableName = Value
                SetDocChanged(True)

                If m_GenerateSQL = OleDbSQLGenerate.Yes Then
                    Dim sqlBuild As New SQLBuilder(Me)
                    m_SQL = sqlBuild.BuildSelectSQLStatement
                    sqlBuild = Nothing
                End If
            End Set
        End Property
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Description("Database Server name")> _
        Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                ' Always emitted as the Data Source= segment, even when blank; ValidateObject
                ' treats Nothing and blank the same.
                m_Server = Value
                Me.BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Other Connect String Parameters")> _
        Public Property ConnectStringOtherParams() As String
            Get
                Return m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                ' Appended after a ";" as-is. Only the ForCode form doubles the quote characters
                ' in it.
                m_OtherConnectStringParams = Value
                Me.BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Connect String used for this OLEDB Data Object")> _
        Public ReadOnly Property ConnectString() As String
            Get
                ' Read-only display built with the password masked. Each read also overwrites
                ' m_ConnectString with that masked form.
                Return BuildViewableConnectString()
            End Get
        End Property

        <Description("Database Catalog if applicable")> _
        <Category("Data Settings")> _
        <XmlIgnore()> _
        Public Property Catalog() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                ' Emitted as Initial Catalog= only when non-blank after trimming.
                m_Catalog = Value
                Me.BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Description("Update type used for output data sources only")> _
        <Category("Data Settings")> _
        Public Property Action() As OleDbActions
            Get
                Return m_Action
            End Get
            Set(ByVal Value As OleDbActions)

                ' Assigned before the builder runs so a regenerated statement reflects the new
                ' action.
                m_Action = Value
                SetDocChanged(True)

                If m_GenerateSQL = OleDbSQLGenerate.Yes Then
                    Dim sqlBuild As New SQLBuilder(Me)
                    m_SQL = sqlBuild.BuildSelectSQLStatement
                    sqlBuild = Nothing
                End If

            End Set
        End Property

        <Description("Should the system attempt to generate the SQL")> _
        <Category("SQL")> _
        <XmlIgnore()> _
        Public Property GenerateSQL() As OleDbSQLGenerate
            Get
                Return m_GenerateSQL
            End Get
            Set(ByVal Value As OleDbSQLGenerate)
                m_GenerateSQL = Value
                SetDocChanged(True)

                ' Regeneration happens only when switching to Yes. Switching to No keeps the
                ' current m_SQL as the starting point for manual editing.
                If Value = OleDbSQLGenerate.Yes Then
                    Dim sqlBuild As New SQLBuilder(Me)
                    m_SQL = sqlBuild.BuildSelectSQLStatement
                    sqlBuild = Nothing
                End If
            End Set
        End Property

        <Editor(GetType(UITypeSQLEditor), GetType(UITypeEditor))> _
        <Category("SQL")> _
        <Description("SQL Select Statement: used for input data objects")> _
        <XmlIgnore()> _
    Public Property SQLSelect() As String
            Get
                ' Typed text survives only while GenerateSQL stays No; otherwise the next
                ' regeneration trigger replaces it.
                Return m_SQL
            End Get
            Set(ByVal Value As String)
                m_SQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property WhereClause() As String
            Get
                ' Hidden; stored and saved through the mirror but not read elsewhere in this
                ' class.
                Return m_WHERE
            End Get
            Set(ByVal Value As String)
                m_WHERE = Value
                SetDocChanged(True)
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property HavingClause() As String
            Get
                Return m_HAVING
            End Get
            Set(ByVal Value As String)
                m_HAVING = Value
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property UseStoredProcedures() As Boolean
            Get
                ' Always reports False, and the setter discards the value.
                Return False
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        Private m_CacheObject As CacheObject
        <XmlIgnore()> _
        <Browsable(False)> _
    Public Property CacheObj() As CacheObject
            Get
                ' A Nothing assignment here would make the Cache getter fail, because it reads
                ' m_CacheObject.Enabled.
                Return m_CacheObject
            End Get
            Set(ByVal Value As CacheObject)
                m_CacheObject = Value
                SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings")> _
        <Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only.")> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <NotifyParentProperty(True)> _
        <Editor(GetType(UITypeEditorCacheWizard), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        Public Property Cache() As String
            Get
                ' Uses non-short-circuit And, so Enabled is read even when Action differs. The
                ' getter relies on m_CacheObject existing, which Initialize and
                ' InitializeSerializedMembers ensure. The setter discards its value.
                If m_CacheObject.Enabled And m_Action = OleDbActions.UpdateOrInsertNew Then
                    Return "Caching Enabled..."
                End If
                Return "Cache Wizard..."
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

#End Region 'Properties

#Region " New / ISerializable "

        ''' <summary>
        ''' Deep copy by XML round trip. The live fields are pushed into the mirror, serialized to
        ''' memory, read back as a new object, and then unpacked into its private fields. Skipping
        ''' the first step would copy a stale mirror; skipping the last would leave the clone with
        ''' Initialize defaults. MyConnection is not in the mirror, so the clone's is Nothing.
        ''' </summary>
        Public Function Clone() As OLEDBCRObjectIcon

            Try

                Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(OLEDBCRObjectIcon))
                Dim myMemoryStream As New MemoryStream()
                SyncronizeSerializedMembers()
                mySerializer.Serialize(myMemoryStream, Me)
                ' Rewinds to the start; otherwise Deserialize would begin reading at the end of
                ' the written data.
                myMemoryStream.Seek(0, SeekOrigin.Begin)
                Dim myCRObjectIcon As OLEDBCRObjectIcon = mySerializer.Deserialize(myMemoryStream)
                myCRObjectIcon.InitializeSerializedMembers()
                Return myCRObjectIcon

            Catch z As Exception
                Throw z
            End Try

        End Function

        ''' <summary>
        ''' Initialize runs after the base constructor, so the IOType it reads to pick the default
        ''' Action comes from the base state. The connection and wait time are stored first;
        ''' Initialize does not touch them.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, _
                ByVal pContainer As UserControl, _
                ByVal CRObjectType As String, _
                ByRef ptrConn As SmartConnection, _
                ByVal WaitTime As Integer)

            MyBase.New(pDoc, pContainer, CRObjectType)
            Me.MyConnection = ptrConn
            Me.m_ServerWaitTime = WaitTime
            Initialize()

        End Sub

        ''' <summary>
        ''' Parameterless form needed by XmlSerializer, including in Clone. It leaves the connection
        ''' Nothing and the wait time 0.
        ''' </summary>
        Public Sub New()

            MyBase.New()
            Me.MyConnection = Nothing
            Me.m_ServerWaitTime = 0
            Initialize()

        End Sub

        ''' <summary>
        ''' Binary deserialization path. It restores only the two mirrors, each to Nothing if its
        ''' entry is missing or unreadable. It does not call Initialize or
        ''' InitializeSerializedMembers, so private fields keep type defaults and no F4 or select
        ''' handlers are attached. With a Nothing mirror, a later InitializeSerializedMembers fails
        ''' on its first read.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Try
                xmlOleDbCRObject = New xmlOleDbCRObjectIcon
                xmlOleDbCRObject = DirectCast(info.GetValue("xmlOleDbCRObject", GetType(xmlOleDbCRObjectIcon)), xmlOleDbCRObjectIcon)
            Catch z As Exception
                xmlOleDbCRObject = Nothing
            End Try

            Try
                xmlCRObjectIconObject = New xmlCRObjectIcon
                xmlCRObjectIconObject = DirectCast(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
            Catch z As Exception
                xmlCRObjectIconObject = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Writes this class's mirror as it stands, then lets the base Serialize add its own
        ''' entries. Call SyncronizeSerializedMembers first or stale values are written.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("xmlOleDbCRObject", xmlOleDbCRObject)
            Serialize(info, context)
        End Sub

#End Region 'New

#Region " Methods "

        ''' <summary>
        ''' Clears both DML texts and sets Action to None. It does not flag the document, regenerate
        ''' SQL or refresh DMLExists.
        ''' </summary>
        Public Sub InitCacheProperties()
            m_PreDML = ""
            m_PostDML = ""
            m_Action = OleDbActions.None
        End Sub

        Private Sub Initialize()

            m_ReadAmount = 0
            m_Encoding = System.Text.Encoding.Default
            m_DNSName = ""
            Me.m_UserName = ""
            Me.m_Password = ""
            m_TableName = ""
            Me.m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""

            ' Input and reference objects default to no write action, while every other IO type
            ' defaults to InsertOnly.
            If Me.IOType = CRObjectIcon.IOTypes.PrimaryInput Or Me.IOType = CRObjectIcon.IOTypes.Reference Then
                m_Action = OleDbActions.None
            Else
                m_Action = OleDbActions.InsertOnly
            End If

            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = OleDbPrePostActions.AbortJob
            m_OnPostDMLFailure = OleDbPrePostActions.AbortJob

            m_GenerateSQL = OleDbSQLGenerate.Yes
            m_SQL = ""
            m_DateTimeFormat = ""
            m_SQLOutputFile = ""
            ' 1800 seconds is thirty minutes.
            Me.m_CommandTimeout = 1800
            ' Assigned to the field directly, so the license check in the RowsPerTransaction
            ' setter does not run at construction.
            m_RowsPerTransaction = 1000
            m_AppendSQLWith = ";"
            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_CreateTableSQL = ""
            m_DropTable = False

            ' Created so the Cache getter can read Enabled before any load.
            m_CacheObject = New CacheObject

            ' Created so SyncronizeSerializedMembers has a target before the first save.
            xmlOleDbCRObject = New xmlOleDbCRObjectIcon

            ' F4 and selection both open the property display, passing True and False
            ' respectively. Initialize is called only from the two non-serialization constructors,
            ' so each instance attaches the handlers once.
            AddHandler CRObjectF4, AddressOf OLEDBCRObjectIcon_F4

            AddHandler CRObjectSelected, AddressOf OLEDBCRObjectIcon_Selected


        End Sub

        ''' <summary>
        ''' Skips the flag when no document is attached, as after the parameterless constructor or
        ''' Clone.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If XDocument Is Nothing = False Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        Public Overrides Sub SyncronizeSerializedMembers()

            xmlOleDbCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlOleDbCRObject.m_ReadAmount = m_ReadAmount
            ' Stored as the enum through the TextEncoding getter, not as the Encoding instance.
            xmlOleDbCRObject.m_OleDbEncoding = TextEncoding
            xmlOleDbCRObject.m_DNSName = m_DNSName
            xmlOleDbCRObject.m_UserName = m_UserName
            xmlOleDbCRObject.m_Password = m_Password
            xmlOleDbCRObject.m_HiddenPassword = m_HiddenPassword
            xmlOleDbCRObject.m_TableName = m_TableName
            xmlOleDbCRObject.m_Server = m_Server
            xmlOleDbCRObject.m_Catalog = m_Catalog
            xmlOleDbCRObject.m_Action = m_Action
            xmlOleDbCRObject.m_GenerateSQL = m_GenerateSQL
            xmlOleDbCRObject.m_SQL = m_SQL
            xmlOleDbCRObject.m_WHERE = m_WHERE
            xmlOleDbCRObject.m_HAVING = m_HAVING
            xmlOleDbCRObject.m_ConnectString = m_ConnectString
            xmlOleDbCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlOleDbCRObject.m_PreDML = m_PreDML
            xmlOleDbCRObject.m_PostDML = m_PostDML
            xmlOleDbCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlOleDbCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlOleDbCRObject.m_DateTimeFormat = m_DateTimeFormat
            xmlOleDbCRObject.m_SQLOutputFile = m_SQLOutputFile
            xmlOleDbCRObject.m_CommandTimeout = m_CommandTimeout
            xmlOleDbCRObject.m_RowsPerTransaction = m_RowsPerTransaction
            xmlOleDbCRObject.m_AppendSQLWith = m_AppendSQLWith
            xmlOleDbCRObject.m_PreTransactionSQL = m_PreTransactionSQL
            xmlOleDbCRObject.m_PostTransactionSQL = m_PostTransactionSQL
            xmlOleDbCRObject.m_CreateTableSQL = m_CreateTableSQL
            xmlOleDbCRObject.m_DropTable = m_DropTable
            xmlOleDbCRObject.m_CacheObject = m_CacheObject

            ' Base members are synced last, after this class's own fields.
            MyBase.SyncronizeSerializedMembers()

        End Sub

        Public Overrides Sub InitializeSerializedMembers()

            m_ServerWaitTime = xmlOleDbCRObject.m_ServerWaitTime
            m_ReadAmount = xmlOleDbCRObject.m_ReadAmount
            ' Goes through the TextEncoding setter, which calls SetDocChanged(True), so loading
            ' flags an attached document as changed.
            TextEncoding = xmlOleDbCRObject.m_OleDbEncoding
            m_DNSName = xmlOleDbCRObject.m_DNSName
            m_UserName = xmlOleDbCRObject.m_UserName
            m_Password = xmlOleDbCRObject.m_Password
            m_HiddenPassword = xmlOleDbCRObject.m_HiddenPassword
            m_TableName = xmlOleDbCRObject.m_TableName
            m_Server = xmlOleDbCRObject.m_Server
            m_Catalog = xmlOleDbCRObject.m_Catalog
            m_Action = xmlOleDbCRObject.m_Action
            m_GenerateSQL = xmlOleDbCRObject.m_GenerateSQL
            m_SQL = xmlOleDbCRObject.m_SQL
            m_WHERE = xmlOleDbCRObject.m_WHERE
            m_HAVING = xmlOleDbCRObject.m_HAVING
            m_ConnectString = xmlOleDbCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlOleDbCRObject.m_OtherConnectStringParams
            m_PreDML = xmlOleDbCRObject.m_PreDML
            m_PostDML = xmlOleDbCRObject.m_PostDML
            m_OnPreDMLFailure = xmlOleDbCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlOleDbCRObject.m_OnPostDMLFailure
            m_DateTimeFormat = xmlOleDbCRObject.m_DateTimeFormat
            m_SQLOutputFile = xmlOleDbCRObject.m_SQLOutputFile
            m_CommandTimeout = xmlOleDbCRObject.m_CommandTimeout
            m_RowsPerTransaction = xmlOleDbCRObject.m_RowsPerTransaction
            m_AppendSQLWith = xmlOleDbCRObject.m_AppendSQLWith
            m_PreTransactionSQL = xmlOleDbCRObject.m_PreTransactionSQL
            m_PostTransactionSQL = xmlOleDbCRObject.m_PostTransactionSQL
            m_CreateTableSQL = xmlOleDbCRObject.m_CreateTableSQL
            m_DropTable = xmlOleDbCRObject.m_DropTable
            m_CacheObject = xmlOleDbCRObject.m_CacheObject
            ' A mirror without a cache object gets a fresh one so the Cache getter keeps working.
            If m_CacheObject Is Nothing Then m_CacheObject = New CacheObject
            MyBase.InitializeSerializedMembers()

        End Sub

        ''' <summary>
        ''' Returns ValidationWarningClass entries, each labelled "Name (Alias)" with type "OleDb",
        ''' or Nothing when there is nothing to report. Missing columns and a zero timeout are
        ''' warnings; every other entry is an error. For example, an output object with Action None,
        ''' a blank server and no columns yields two errors and one warning. It also adds an
        ''' all-write-flags-off error when the layout exists but is empty.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList

            Dim m_ErrorList As New ArrayList
            Dim FileStructureObject As CRFs.CRStructure.FileStructure
            Dim KeyExists As Boolean
            Dim NoWriteFlag As Boolean
            Dim vwc As ValidationWarningClass

            If IsOutput AndAlso m_Action = OleDbActions.None Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "Output objects require the Action property to be set to something other than None"
                m_ErrorList.Add(vwc)
            End If

            If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Warning
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "No columns are defined for this object in the ColumnLayout property"
                m_ErrorList.Add(vwc)
            End If

            ' Nothing and blank-after-trim produce the same error.
            If m_Server Is Nothing = False Then
                If m_Server.Trim = "" Then

                    vwc = New ValidationWarningClass
                    vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                    vwc.ObjectName = Name & " (" & [Alias] & ")"
                    vwc.ObjectType = "OleDb"
                    vwc.Comment = "No Server name has been defined in the Server property"
                    m_ErrorList.Add(vwc)

                End If

            Else
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "No Server name has been defined in the Server property"
                m_ErrorList.Add(vwc)
            End If

            If m_TableName Is Nothing = False Then
                If m_TableName.Trim = "" Then

                    vwc = New ValidationWarningClass
                    vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                    vwc.ObjectName = Name & " (" & [Alias] & ")"
                    vwc.ObjectType = "OleDb"
                    vwc.Comment = "No Table name has been defined"
                    m_ErrorList.Add(vwc)

                End If

            Else
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "No Table name has been defined"
                m_ErrorList.Add(vwc)
            End If

            ' Alias and Name are trimmed directly, so a Nothing value raises an exception here
            ' rather than adding an entry.
            If Me.[Alias].Trim = "" Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "Alias cannot be null"
                m_ErrorList.Add(vwc)
            End If

            If Me.Name.Trim = "" Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "Object Name property cannot be null"
                m_ErrorList.Add(vwc)
            End If

            If m_DNSName Is Nothing = False Then
                If m_DNSName.Trim = "" Then
                    vwc = New ValidationWarningClass
                    vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                    vwc.ObjectName = Name & " (" & [Alias] & ")"
                    vwc.ObjectType = "OleDb"
                    vwc.Comment = "No Data Provider name has been specified"
                    m_ErrorList.Add(vwc)
                End If

            Else
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "OleDb"
                vwc.Comment = "No Data Provider name has been specified"
                m_ErrorList.Add(vwc)
            End If

            Try
                If m_CommandTimeout = 0 Then
                    vwc = New ValidationWarningClass
                    vwc.WarningType = ValidationWarningClass.WarningTypes.Warning
                    vwc.ObjectName = Name & " (" & [Alias] & ")"
                    vwc.ObjectType = "OleDb"
                    vwc.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    m_ErrorList.Add(vwc)
                End If

            Catch z As Exception

            End Try


            Try

                ' The search stops at the first column with IsKey set. An exception while scanning
                ' is swallowed, so a failing layout silently skips this check.
                If IsOutput AndAlso (m_Action = OleDbActions.UpdateOnly Or m_Action = OleDbActions.UpdateOrInsertNew Or m_Action = OleDbActions.DeleteOnKeyMatch) Then

                    KeyExists = False

                    If Me.ColumnLayout IsNot Nothing Then
                        For Each FileStructureObject In Me.ColumnLayout

                            If FileStructureObject.IsKey Then
                                KeyExists = True
                                Exit For
                            End If

                        Next
                    End If

                    If KeyExists = False Then

                        vwc = New ValidationWarningClass
                        vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                        vwc.ObjectName = Name & " (" & [Alias] & ")"
                        vwc.ObjectType = "OleDb"
                        vwc.Comment = "No Key set in ColumnLayout.  " & Me.m_Action.ToString & " requires a key column to be defined"
                        m_ErrorList.Add(vwc)

                    End If

                End If

            Catch z As Exception

            End Try

            Try

                ' Every column needs ShouldWrite False to trigger the error. An empty layout also
                ' triggers it, because the loop never runs and NoWriteFlag stays True. A Nothing
                ' layout skips the check, as it was already warned about above.
                If IsOutput Then

                    NoWriteFlag = True

                    If Not Me.ColumnLayout Is Nothing Then

                        For Each FileStructureObject In Me.ColumnLayout

                            If FileStructureObject.ShouldWrite Then
                                NoWriteFlag = False
                            End If

                        Next

                        If NoWriteFlag Then

                            vwc = New ValidationWarningClass
                            vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                            vwc.ObjectName = Name & " (" & [Alias] & ")"
                            vwc.ObjectType = "OleDb"
                            vwc.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            m_ErrorList.Add(vwc)

                        End If

                    End If

                End If

            Catch z As Exception
            End Try

            ' Callers test for Nothing, not an empty list, to mean no problems.
            If m_ErrorList.Count = 0 Then m_ErrorList = Nothing

            Return m_ErrorList

        End Function

        Public Function GetActionAsString() As String
            ' Returns the enum member name, for example "UpdateOrInsertNew".
            Return m_Action.ToString()
        End Function

        ''' <summary>
        ''' Copies the seven connection settings out through ByRef parameters and always returns
        ''' True.
        ''' </summary>
        Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean

            sTblName = m_TableName
            sDataSource = m_DNSName
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server

            GetConnectionInfo = True

        End Function

        ''' <summary>
        ''' Writes the fields directly, bypassing the property setters. The document is not flagged
        ''' and SQL is not regenerated for the new table name; only the cached connect string is
        ''' rebuilt. Always returns True.
        ''' </summary>
        Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean

            m_TableName = sTblName
            m_DNSName = sDataSource
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer

            BuildConnectString()

            SetConnectionInfo = True

        End Function

        ''' <summary>
        ''' Builds Provider and Data Source segments always, then User ID, Password and Initial
        ''' Catalog only when non-blank after trimming, then the extra parameters. Take provider P,
        ''' server S, user U, a blank password, catalog C and extras A="x". ForCode gives
        ''' Provider=P;Data Source=S;User ID=U;Initial Catalog=C;A=""x"". The result is also cached
        ''' in m_ConnectString.
        ''' </summary>
        Private Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String

            _BuildConnectString = "Provider=" & m_DNSName

            _BuildConnectString &= ";Data Source=" & m_Server

            If Not m_UserName Is Nothing Then
                If m_UserName.Trim <> "" Then
                    _BuildConnectString &= ";User ID=" & m_UserName
                End If
            End If

            If Not m_Password Is Nothing Then
                If m_Password.Trim <> "" Then
                    _BuildConnectString &= ";Password=" & m_Password
                End If
            End If

            If Not m_Catalog Is Nothing Then
                If Trim(m_Catalog) <> "" Then
                    _BuildConnectString &= ";Initial Catalog=" & m_Catalog
                End If
            End If

            If Not m_OtherConnectStringParams Is Nothing Then
                If Trim(m_OtherConnectStringParams) <> "" Then
                    ' ForCode doubles each double quote, the escape VB string literals use;
                    ' ForInternal appends the text unchanged.
                    If ct = ConnectStringTypes.ForCode Then
                        Dim s As String
                        ' The InStr test only avoids calling Replace; text without quotes comes
                        ' out the same either way.
                        If InStr(m_OtherConnectStringParams, Chr(34)) > 0 Then
                            s = m_OtherConnectStringParams.Replace(Chr(34), Chr(34) & Chr(34))
                        Else
                            s = m_OtherConnectStringParams
                        End If
                        _BuildConnectString &= ";" & s
                    Else
                        _BuildConnectString &= ";" & m_OtherConnectStringParams
                    End If
                End If
            End If

            m_ConnectString = _BuildConnectString

        End Function

        Public Function BuildConnectString() As String

            ' The form every property setter caches, so after any connection edit m_ConnectString
            ' holds the quote-doubled variant.
            Return _BuildConnectString(ConnectStringTypes.ForCode)

        End Function
        Public Function BuildConnectStringInternal() As String
            ' Same segments with the extra parameters left as typed.
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function

        Public Function BuildViewableConnectString() As String

            BuildViewableConnectString = ""
            Dim PasswordStars As String = ""
            ' One star per character of the untrimmed password, so "abc" shows "***". A password
            ' of only spaces is dropped by the trimmed test below, so no Password segment appears.
            If m_Password Is Nothing = False AndAlso m_Password.Length > 0 Then
                For i As Integer = 0 To m_Password.Length - 1
                    PasswordStars &= "*"
                Next
            End If

            BuildViewableConnectString = "Provider=" & m_DNSName

            BuildViewableConnectString &= ";Data Source=" & m_Server

            If Not m_UserName Is Nothing Then
                If m_UserName.Trim <> "" Then
                    BuildViewableConnectString &= ";User ID=" & m_UserName
                End If
            End If

            If Not m_Password Is Nothing Then
                If m_Password.Trim <> "" Then
                    BuildViewableConnectString &= ";Password=" & PasswordStars
                End If
            End If

            If Not m_Catalog Is Nothing Then
                If Trim(m_Catalog) <> "" Then
                    BuildViewableConnectString &= ";Initial Catalog=" & m_Catalog
                End If
            End If

            If Not m_OtherConnectStringParams Is Nothing Then
                If Trim(m_OtherConnectStringParams) <> "" Then
                    ' Extra parameters appear exactly as typed here, without quote doubling.
                    BuildViewableConnectString &= ";" & m_OtherConnectStringParams
                End If
            End If

            ' Overwrites the cache with the masked form, replacing any earlier ForCode string.
            m_ConnectString = BuildViewableConnectString

        End Function

        ''' <summary>
        ''' Places the property display at one third of the container's right edge and one fifth of
        ''' its bottom edge. With Left 30, Width 600, Top 10 and Height 490, the result is x = 210
        ''' and y = 100. Unlike FileStructureChanged, this does not check Container for Nothing.
        ''' </summary>
        Private Sub OLEDBCRObjectIcon_F4()
            Dim x As Integer = ((Container.Left + Container.Width) / 3)
            Dim y As Integer = ((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(True, Me, Name, x, y)
        End Sub

        Private Sub OLEDBCRObjectIcon_Selected()
            Dim x As Integer = ((Container.Left + Container.Width) / 3)
            Dim y As Integer = ((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(False, Me, Name, x, y)
        End Sub

        Private Sub OleDbCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            ' Depending on the document setting, either opens the column layout dialog modally
            ' with the current roles and disposes it on close, or falls back to the F4 display.
            If XDocument.DblClickObjectOpensColumnLayout Then
                Dim frm As FileStructureForm
                frm = New FileStructureForm(Me, XDocument.CurrentRoles)
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                OLEDBCRObjectIcon_F4()
            End If
        End Sub

        ''' <summary>
        ''' Runs when the base signals a column layout change. It regenerates SQL and flags the
        ''' document only when GenerateSQL is Yes. The display refresh that follows is skipped
        ''' without a container, and any error there is swallowed.
        ''' </summary>
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
            Dim x As Integer
            Dim y As Integer
            If Me.GenerateSQL = OleDbSQLGenerate.Yes Then
                Dim sqlBuild As New SQLBuilder(Me)
                m_SQL = sqlBuild.BuildSelectSQLStatement
                sqlBuild = Nothing
                SetDocChanged(True)
            End If
            Try
                If Not Container Is Nothing Then

                    x = (Container.Left + Container.Width) / 3
                    y = (Container.Top + Container.Height) / 5

                    XDocument.ShowProperties(False, Me, Name, x, y)

                End If
            Catch x2 As Exception
            End Try
        End Sub

        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            ' The base overload attaches the document, container and image lists first. The
            ' connection and wait time are then set, replacing any deserialized wait time.
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            Me.MyConnection = ptrConn
            Me.m_ServerWaitTime = WaitTime
            ' DMLExists is recomputed here because the DML setters do not maintain it.
            UpdateDMLExists()
        End Sub

        ''' <summary>
        ''' Sets DMLExists True when either DML text is non-blank after trimming. PreDML "  " with a
        ''' non-empty PostDML gives True; both blank or Nothing gives False.
        ''' </summary>
        Public Sub UpdateDMLExists()

            DMLExists = False

            If Not m_PreDML Is Nothing Then
                If m_PreDML.Trim <> "" Then
                    DMLExists = True
                End If
            End If

            If Not m_PostDML Is Nothing Then
                If m_PostDML.Trim <> "" Then
                    DMLExists = True
                End If
            End If

        End Sub

#Region " xmlOleDbCRObject "

        ''' <summary>
        ''' Public so XmlSerializer includes it. The sync and initialize methods keep it and the
        ''' private fields in step.
        ''' </summary>
        Public xmlOleDbCRObject As xmlOleDbCRObjectIcon

#End Region 'xmlOleDbCRObject

#End Region 'Methods

    End Class

End Namespace

#End Region 'OLEDBCRObjectIcon
