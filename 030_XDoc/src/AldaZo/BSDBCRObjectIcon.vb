' Holds the settings of one database data-source icon in a document: connection pieces, table,
' action, SQL text, pre- and post-DML scripts, and transaction options. Most settings are exposed
' as properties whose setters mark the document changed. Setters for connection pieces rebuild the
' stored connect string, and the table, action and GenerateSQL setters regenerate the SELECT
' through SQLBuilder while GenerateSQL is Yes. The private fields are mirrored into the public
' xmlBSDBCRObject snapshot by SyncronizeSerializedMembers and copied back by
' InitializeSerializedMembers, so a save or clone needs the sync before it and the restore after
' it. References that never enter the snapshot, such as MyConnection, are attached again through
' SetExternalMembers, and ValidateObject turns the field values into a list of errors and
' warnings, or Nothing.
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports XDoc.AldaZo
Imports CRFs.CRStructure
Imports System.Runtime.Serialization
Imports System.IO.Compression
Imports PelreTo.PririRia
Imports CREncryption.CREncryption

Namespace AldaZo
''' <summary>
''' Two copy paths exist: ISerializable, through GetObjectData and the info/context constructor, and
''' XML, through Clone. In both, this class's own settings travel only inside xmlBSDBCRObject,
''' because every property here is marked XmlIgnore and the m_ fields are private.
''' </summary>
<Serializable()> _
Public Class BSDBCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

#Region " Class Members "
    ''' <summary>
    ''' Marked XmlIgnore and never copied into the snapshot, so after Clone or deserialization it
    ''' stays Nothing until SetExternalMembers supplies it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public MyConnection As SmartConnection 'Connection Object
    Private m_ServerWaitTime As Integer 'Max amount of time to execute a job
    Private m_ReadAmount As Long
    ''' <summary>
    ''' Held as an Encoding instance but saved as a BSDBEncodingTypes value through TextEncoding, so
    ''' only the six standard static instances survive a save or clone; any other instance comes
    ''' back as Encoding.Default.
    ''' </summary>
    Private m_Encoding As System.Text.Encoding
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    Private m_HiddenPassword As String
    Private m_TableName As String
    ''' <summary>
    ''' Backs the Database property and becomes the Database segment of the connect string only when
    ''' not blank.
    ''' </summary>
    Private m_Catalog As String
    ''' <summary>
    ''' Backs both Filename and Server and is always written into the connect string as the Data
    ''' Source segment, even when empty.
    ''' </summary>
    Private m_Server As String
    ''' <summary>
    ''' Initialize picks None for primary-input and reference icons and InsertOnly otherwise;
    ''' ValidateObject rejects None for output use.
    ''' </summary>
    Private m_Action As BSDBActions
    ''' <summary>
    ''' While Yes, the TableName, Action and GenerateSQL setters and FileStructureChanged overwrite
    ''' m_SQL with a generated SELECT.
    ''' </summary>
    Private m_GenerateSQL As BSDBSQLGenerate
    Private m_SQL As String
    ''' <summary>
    ''' Initialize leaves this and m_HAVING as Nothing; only WhereClause, HavingClause and the
    ''' snapshot restore give them values.
    ''' </summary>
    Private m_WHERE As String
    Private m_HAVING As String
    ''' <summary>
    ''' Holds whichever string was built last: the ForCode or ForInternal form from
    ''' _BuildConnectString, or the masked form from BuildViewableConnectString. That value is what
    ''' SyncronizeSerializedMembers saves.
    ''' </summary>
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_OnPreDMLFailure As BSDBPrePostActions
    Private m_OnPostDMLFailure As BSDBPrePostActions
    Private m_DateTimeFormat As String
    Private m_SQLOutputFile As String
    Private m_CommandTimeout As Integer
    ''' <summary>
    ''' Defaults to 100 in Initialize; the RowsPerTransaction setter stores any integer without a
    ''' range check.
    ''' </summary>
    Private m_RowsPerTransaction As Integer
    ''' <summary>
    ''' Kept to at most one non-blank character by the AppendSQLWith setter; Initialize sets a
    ''' semicolon.
    ''' </summary>
    Private m_AppendSQLWith As String
    Private m_PreTransactionSQL As String
    Private m_PostTransactionSQL As String
    Private m_RunningAs As BSDBRunningAs
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
    ''' <summary>
    ''' A class instance, so after a sync the snapshot and the live object hold the same reference.
    ''' Initialize and InitializeSerializedMembers both make sure it is not Nothing, which the Cache
    ''' getter relies on.
    ''' </summary>
    Private m_CacheObject As CacheObject
    ''' <summary>
    ''' Public and not XmlIgnore, so it is the member of this class that XmlSerializer writes in
    ''' Clone. It must be non-Nothing before either sync method runs, as both dereference it without
    ''' a check.
    ''' </summary>
    Public xmlBSDBCRObject As xmlBSDBCRObjectIcon
#End Region

#Region " Consturctors/Destructors "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="pDoc">Main Document (parent)</param>
    ''' <param name="pContainer">Icons container (parent)</param>
    ''' <param name="CRObjectType">Icon Type</param>
    ''' <remarks>Used for the main constructor by the CRObjectIcon Class</remarks>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        ' The base constructor runs first, so Initialize reads IOType as the base left it when
        ' choosing the default Action.
        MyBase.New(pDoc, pContainer, CRObjectType)
        'Set doc and containers
        Me.MyConnection = ptrConn
        Me.m_ServerWaitTime = WaitTime
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Constructor without any parent relations
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' XmlSerializer needs a public parameterless constructor, and Clone's deserialization
        ' comes through here. The connection stays Nothing and the wait time 0 until the snapshot
        ' restore and SetExternalMembers run.
        Me.MyConnection = Nothing
        Me.m_ServerWaitTime = 0
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Constructor used by the ISerializable functionality when cloning,
    ''' restoring from a file, or saving to a file
    ''' </summary>
    ''' <param name="info">Stores serialized data</param>
    ''' <param name="context">Context (not used)</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        ' This path does not run Initialize. Private fields keep their type defaults until
        ' InitializeSerializedMembers copies state out of the snapshot. The F4 and Selected
        ' handlers are attached at the end of this constructor. If the key cannot be read, xmlBSDBCRObject stays Nothing, and
        ' InitializeSerializedMembers dereferences it.
        Try
            Me.xmlBSDBCRObject = New xmlBSDBCRObjectIcon
            ' Reads the entry GetObjectData wrote under the same key; a missing key or an
            ' incompatible type lands in the Catch.
            Me.xmlBSDBCRObject = CType(info.GetValue("xmlBSDBCRObject", GetType(xmlBSDBCRObjectIcon)), xmlBSDBCRObjectIcon)
        Catch ex As System.Exception
            Me.xmlBSDBCRObject = Nothing
        End Try

        Try
            Me.xmlCRObjectIconObject = New xmlCRObjectIcon
            ' Base-class snapshot, read with the same failure handling as the block above.
            Me.xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
        Catch ex As System.Exception
            Me.xmlCRObjectIconObject = Nothing
        End Try

        ' Add Events listener for on select (show properties click)
        AddHandler Me.CRObjectF4, AddressOf Me.BSDBCRObjectIcon_F4
        AddHandler Me.CRObjectSelected, AddressOf Me.BSDBCRObjectIcon_Selected

    End Sub

#End Region

#Region " Cloning and Serialization "

    ''' <summary>
    ''' Sets up for the serialization process
    ''' </summary>
    ''' <param name="info">Stores serialized data</param>
    ''' <param name="context">Context (not used)</param>
    ''' <remarks></remarks>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal context As System.Runtime.Serialization.StreamingContext) _
                                    Implements System.Runtime.Serialization.ISerializable.GetObjectData

        ' Writes the snapshot as it currently stands. This method does not call
        ' SyncronizeSerializedMembers, so fields changed since the last sync are left out unless
        ' the caller syncs first. info is then handed to Serialize for the rest.
        info.AddValue("xmlBSDBCRObject", xmlBSDBCRObject)
        Call Me.Serialize(info, context)
    End Sub

    ''' <summary>
    ''' Clone Function
    ''' </summary>
    ''' <returns>BSDBCRObjectIcon object</returns>
    ''' <remarks></remarks>
    Public Function Clone() As BSDBCRObjectIcon
        ' Copies through XML rather than ISerializable: sync the live fields into the snapshot,
        ' write this object to a memory stream, rewind, read a new object back, then copy the new
        ' object's snapshot into its fields. The copy is built by the parameterless constructor,
        ' so it has no connection and needs SetExternalMembers before use.
        Dim mySer As System.Xml.Serialization.XmlSerializer
        Dim myobj As BSDBCRObjectIcon

        Try
            mySer = New System.Xml.Serialization.XmlSerializer(GetType(BSDBCRObjectIcon))
            Dim ms As New IO.MemoryStream

            'Sync serializeable members
            Call SyncronizeSerializedMembers()

            'Clone object
            mySer.Serialize(ms, Me)
            ' Serialize leaves the position at the end, and Deserialize reads from the current
            ' position, so the stream must be rewound first.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            myobj = CType(mySer.Deserialize(ms), BSDBCRObjectIcon)

            'Init New object
            Call myobj.InitializeSerializedMembers()

        Catch ex As Exception
            Throw ex
        End Try

        Return myobj

    End Function

#End Region

    ''' <summary>
    ''' Resets only the two DML scripts and the action. It does not mark the document changed or
    ''' refresh DMLExists, and every other setting is left as it is.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
        m_Action = BSDBCRObjectIcon.BSDBActions.None
    End Sub

    ''' <summary>
    ''' Intializes object properties
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialize()
        ' Sets the defaults shared by the two non-serialization constructors and attaches the F4
        ' and Selected handlers. m_WHERE, m_HAVING and m_HiddenPassword are not touched and stay
        ' Nothing.
        m_ReadAmount = 0
        ' Encoding.Default is one of the six instances TextEncoding recognises, so this default
        ' survives a save and restore.
        m_Encoding = System.Text.Encoding.Default

        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        ' Default extra parameters, appended to every connect string built while they remain
        ' non-blank.
        m_OtherConnectStringParams = "Cache Size=256000;Page Size=2048;Synchronous=Off"

        ' An icon that is neither primary input nor reference, such as an output, starts as
        ' InsertOnly, so it passes the Action check in ValidateObject without setup.
        If Me.IOType = IOTypes.PrimaryInput Or Me.IOType = IOTypes.Reference Then
            m_Action = BSDBActions.None
        Else
            m_Action = BSDBActions.InsertOnly
        End If
        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = BSDBPrePostActions.AbortJob
        m_OnPostDMLFailure = BSDBPrePostActions.AbortJob
        m_GenerateSQL = BSDBSQLGenerate.Yes
        m_SQL = ""
        m_DateTimeFormat = "yyyy-MM-dd HH:mm:ss"
        m_SQLOutputFile = ""
        ' 1800 seconds, which is 30 minutes, is the starting CommandTimeout.
        m_CommandTimeout = 1800
        m_RowsPerTransaction = 100
        m_AppendSQLWith = ";"
        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False
        m_RunningAs = BSDBRunningAs.ValtaTecDatabase
        m_CacheObject = New CacheObject
        ' A fresh snapshot; it does not receive the values set above until
        ' SyncronizeSerializedMembers runs.
        xmlBSDBCRObject = New xmlBSDBCRObjectIcon

        ' Add Events listener for on select (show properties click)
        AddHandler Me.CRObjectF4, AddressOf Me.BSDBCRObjectIcon_F4
        AddHandler Me.CRObjectSelected, AddressOf Me.BSDBCRObjectIcon_Selected

    End Sub

    ''' <summary>
    ''' The guard matters during cloning and restore: InitializeSerializedMembers goes through the
    ''' TextEncoding setter, which calls this before any document is attached.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        'make sure doc has been initialized
        If Me.XDocument Is Nothing Then Exit Sub
        Me.XDocument.DocumentChanged = Value
    End Sub

    ''' <summary>
    ''' Whenever the file structure changes we rebuild the SQL Select Statement that we use for incoming data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        ' Runs on the base FileStructureChange event. A generated SELECT replaces m_SQL only while
        ' GenerateSQL is Yes, and only then is the document marked changed; the properties panel
        ' is refreshed without taking focus either way.
        If Me.m_GenerateSQL = BSDBSQLGenerate.Yes Then
            Dim SQLBuilder As New SQLBuilder(Me)
            Me.m_SQL = SQLBuilder.BuildSelectSQLStatement()
            SQLBuilder = Nothing
            Call Me.SetDocChanged(True)
        End If

        ' Any failure while showing properties, such as no document attached yet, is swallowed, so
        ' the SQL regeneration above still stands.
        Try
            If Not Container Is Nothing Then
                ' x is a third of the container's right-edge coordinate and y a fifth of its
                ' bottom-edge coordinate. The / operator yields a Double, which CInt rounds to the
                ' nearest integer with ties to even. Left 10 and Width 1 give 11 / 3 = 3.67, so x
                ' is 4; Top 0 and Height 12 give 12 / 5 = 2.4, so y is 2.
                Dim x As Integer = CInt((Container.Left + Container.Width) / 3)
                Dim y As Integer = CInt((Container.Top + Container.Height) / 5)
                Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
            End If
        Catch ex As System.Exception
            'resume normal processing
        End Try
    End Sub

    ''' <summary>
    ''' Reattaches what the snapshot does not carry: the base references, the connection, and the
    ''' wait time. The wait time overwrites the value InitializeSerializedMembers restored. The
    ''' method then refreshes DMLExists from the restored scripts.
    ''' </summary>
    Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                                  ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, _
                                  ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                  ByVal SmallImageList As System.Windows.Forms.ImageList)

        Call MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        Me.MyConnection = ptrConn
        Me.m_ServerWaitTime = WaitTime
        Call Me.UpdateDMLExists()
    End Sub
    ''' <summary>
    ''' DMLExists becomes True when either script holds a non-blank character after trimming, and
    ''' Nothing counts as blank. For example, a PreDML of three spaces with a DELETE statement in
    ''' PostDML gives True, and two Nothing scripts give False. In this class only
    ''' SetExternalMembers calls this; the PreDML and PostDML setters do not.
    ''' </summary>
    Public Sub UpdateDMLExists()
        Me.DMLExists = False
        If Not Me.m_PreDML Is Nothing Then
            If Me.m_PreDML.Trim <> "" Then
                Me.DMLExists = True
            End If
        End If
        If Not Me.m_PostDML Is Nothing Then
            If Me.m_PostDML.Trim <> "" Then
                Me.DMLExists = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies each private setting into the snapshot one field at a time. A new setting must be
    ''' added here, in InitializeSerializedMembers and in xmlBSDBCRObjectIcon, or it is lost on save
    ''' and clone. The encoding goes across as an enum through TextEncoding, and the connection is
    ''' not copied.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        'copy over members to serializeable object
        Me.xmlBSDBCRObject.m_ServerWaitTime = Me.m_ServerWaitTime
        Me.xmlBSDBCRObject.m_ReadAmount = Me.m_ReadAmount
        Me.xmlBSDBCRObject.m_BSDBEncoding = Me.TextEncoding
        Me.xmlBSDBCRObject.m_DNSName = Me.m_DNSName
        Me.xmlBSDBCRObject.m_UserName = Me.m_UserName
        Me.xmlBSDBCRObject.m_Password = Me.m_Password
        Me.xmlBSDBCRObject.m_HiddenPassword = Me.m_HiddenPassword
        Me.xmlBSDBCRObject.m_TableName = Me.m_TableName
        Me.xmlBSDBCRObject.m_Server = Me.m_Server
        Me.xmlBSDBCRObject.m_Catalog = Me.m_Catalog
        Me.xmlBSDBCRObject.m_Action = Me.m_Action
        Me.xmlBSDBCRObject.m_GenerateSQL = Me.m_GenerateSQL
        Me.xmlBSDBCRObject.m_SQL = Me.m_SQL
        Me.xmlBSDBCRObject.m_WHERE = Me.m_WHERE
        Me.xmlBSDBCRObject.m_HAVING = Me.m_HAVING
        Me.xmlBSDBCRObject.m_ConnectString = Me.m_ConnectString
        Me.xmlBSDBCRObject.m_OtherConnectStringParams = Me.m_OtherConnectStringParams
        Me.xmlBSDBCRObject.m_PreDML = Me.m_PreDML
        Me.xmlBSDBCRObject.m_PostDML = Me.m_PostDML
        Me.xmlBSDBCRObject.m_OnPreDMLFailure = Me.m_OnPreDMLFailure
        Me.xmlBSDBCRObject.m_OnPostDMLFailure = Me.m_OnPostDMLFailure
        Me.xmlBSDBCRObject.m_DateTimeFormat = Me.m_DateTimeFormat
        Me.xmlBSDBCRObject.m_SQLOutputFile = Me.m_SQLOutputFile
        Me.xmlBSDBCRObject.m_CommandTimeout = Me.m_CommandTimeout
        Me.xmlBSDBCRObject.m_RowsPerTransaction = Me.m_RowsPerTransaction
        Me.xmlBSDBCRObject.m_AppendSQLWith = Me.m_AppendSQLWith
        Me.xmlBSDBCRObject.m_PreTransactionSQL = Me.m_PreTransactionSQL
        Me.xmlBSDBCRObject.m_PostTransactionSQL = Me.m_PostTransactionSQL
        Me.xmlBSDBCRObject.m_CreateTableSQL = Me.m_CreateTableSQL
        Me.xmlBSDBCRObject.m_DropTable = Me.m_DropTable
        ' Copies the reference, so changes made to that CacheObject after the sync are visible
        ' through the snapshot too.
        Me.xmlBSDBCRObject.m_CacheObject = Me.m_CacheObject
        Me.xmlBSDBCRObject.m_RunningAs = Me.m_RunningAs


        'call parent routine
        MyBase.SyncronizeSerializedMembers()

    End Sub

    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers, field for field. The encoding is restored through
    ''' the TextEncoding setter, so restoring onto an object that already has a document marks that
    ''' document changed.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        Me.m_ServerWaitTime = Me.xmlBSDBCRObject.m_ServerWaitTime
        Me.m_ReadAmount = Me.xmlBSDBCRObject.m_ReadAmount
        Me.TextEncoding = Me.xmlBSDBCRObject.m_BSDBEncoding
        Me.m_DNSName = Me.xmlBSDBCRObject.m_DNSName
        Me.m_UserName = Me.xmlBSDBCRObject.m_UserName
        Me.m_Password = Me.xmlBSDBCRObject.m_Password
        Me.m_HiddenPassword = Me.xmlBSDBCRObject.m_HiddenPassword
        Me.m_TableName = Me.xmlBSDBCRObject.m_TableName
        Me.m_Server = Me.xmlBSDBCRObject.m_Server
        Me.m_Catalog = Me.xmlBSDBCRObject.m_Catalog
        Me.m_Action = Me.xmlBSDBCRObject.m_Action
        Me.m_GenerateSQL = Me.xmlBSDBCRObject.m_GenerateSQL
        Me.m_SQL = Me.xmlBSDBCRObject.m_SQL
        Me.m_WHERE = Me.xmlBSDBCRObject.m_WHERE
        Me.m_HAVING = Me.xmlBSDBCRObject.m_HAVING
        Me.m_ConnectString = Me.xmlBSDBCRObject.m_ConnectString
        Me.m_OtherConnectStringParams = Me.xmlBSDBCRObject.m_OtherConnectStringParams
        Me.m_PreDML = Me.xmlBSDBCRObject.m_PreDML
        Me.m_PostDML = Me.xmlBSDBCRObject.m_PostDML
        Me.m_OnPreDMLFailure = Me.xmlBSDBCRObject.m_OnPreDMLFailure
        Me.m_OnPostDMLFailure = Me.xmlBSDBCRObject.m_OnPostDMLFailure
        Me.m_DateTimeFormat = Me.xmlBSDBCRObject.m_DateTimeFormat
        Me.m_SQLOutputFile = Me.xmlBSDBCRObject.m_SQLOutputFile
        Me.m_CommandTimeout = Me.xmlBSDBCRObject.m_CommandTimeout
        Me.m_RowsPerTransaction = Me.xmlBSDBCRObject.m_RowsPerTransaction
        Me.m_AppendSQLWith = Me.xmlBSDBCRObject.m_AppendSQLWith
        Me.m_PreTransactionSQL = Me.xmlBSDBCRObject.m_PreTransactionSQL
        Me.m_PostTransactionSQL = Me.xmlBSDBCRObject.m_PostTransactionSQL
        Me.m_CreateTableSQL = Me.xmlBSDBCRObject.m_CreateTableSQL
        Me.m_DropTable = Me.xmlBSDBCRObject.m_DropTable
        Me.m_CacheObject = Me.xmlBSDBCRObject.m_CacheObject
        ' A snapshot without a cache object gets a new one, keeping m_CacheObject non-Nothing for
        ' the Cache getter.
        If Me.m_CacheObject Is Nothing Then Me.m_CacheObject = New CacheObject
        Me.m_RunningAs = Me.xmlBSDBCRObject.m_RunningAs

        'call parent routine
        MyBase.InitializeSerializedMembers()

    End Sub

#Region " Validate Object "

    ''' <summary>
    ''' Each failed check appends one ValidationWarningClass entry, Error or Warning, tagged with
    ''' "Name (Alias)" and type BSDB. The Action, key-column and write-flag checks apply only when
    ''' IsOutput is True. Checks inside Try blocks add nothing if they throw. An empty list is
    ''' replaced by Nothing, so callers test for Nothing rather than Count.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim ary As New ArrayList
        Dim colFS As CRFs.CRStructure.FileStructure
        Dim bFoundKey As Boolean
        Dim bAllFalse As Boolean
        Dim warn As ValidationWarningClass

        If IsOutput Then
            If Me.m_Action = BSDBActions.None Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "BSDB"
                warn.Comment = "Output objects require the Action property to be set to something other than None"
                ary.Add(warn)
            End If
        End If

        'validate Columnlayout exists - check to make sure at least one element has been defined
        If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
            ' This is only a Warning, but on output an empty, non-Nothing layout also fails the
            ' write-flag check below, so it yields both this Warning and the all-write-flags
            ' Error.
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Warning
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "BSDB"
            warn.Comment = "No columns are defined for this object in the ColumnLayout property"
            ary.Add(warn)
        End If

        'validate server is not null/empty
        If Not Me.m_Server Is Nothing Then
            ' A Nothing server and a whitespace-only server produce the same Error through the two
            ' branches; the table name check below works the same way.
            If Me.m_Server.Trim = "" Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "BSDB"
                warn.Comment = "No Server is defined for this object"
                ary.Add(warn)
            End If
        Else
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "BSDB"
            warn.Comment = "No Server is defined for this object"
            ary.Add(warn)
        End If

        'validate table name is not null/empty
        If Not Me.m_TableName Is Nothing Then
            If Me.m_TableName.Trim = "" Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "BSDB"
                warn.Comment = "No Table name has been defined"
                ary.Add(warn)
            End If
        Else
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "BSDB"
            warn.Comment = "No Table name has been defined"
            ary.Add(warn)
        End If

        'validate alias not null
        If Me.Alias.Trim = "" Then
            ' Alias is trimmed with no Nothing check and outside any Try, so it must be set before
            ' validation; the same holds for Name below.
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "BSDB"
            warn.Comment = "Alias cannot be null"
            ary.Add(warn)
        End If

        'validate name not null
        If Me.Name.Trim = "" Then
            warn = New ValidationWarningClass
            warn.WarningType = ValidationWarningClass.WarningTypes.Error
            warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            warn.ObjectType = "BSDB"
            warn.Comment = "Object Name property cannot be null"
            ary.Add(warn)
        End If

        'validate timeout is not zero
        Try
            ' The CommandTimeout setter cannot store a negative value, so 0 is the only value
            ' flagged; a request of -5 is stored as 0 and ends up here.
            If Me.m_CommandTimeout = 0 Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Warning
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "BSDB"
                warn.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                ary.Add(warn)
            End If
        Catch ex As System.Exception
            'do nothing
        End Try

        'validate key is set if action requires a key
        Try
            ' Only the three key-matching actions need a key; ClearThenInsert and InsertOnly do
            ' not. A Nothing layout leaves bFoundKey False, so it also produces this Error.
            If IsOutput AndAlso (Me.m_Action = BSDBActions.UpdateOnly Or Me.m_Action = BSDBActions.UpdateOrInsertNew Or Me.m_Action = BSDBActions.DeleteOnKeyMatch) Then
                bFoundKey = False
                If Me.ColumnLayout IsNot Nothing Then
                    For Each colFS In Me.ColumnLayout
                        If colFS.IsKey Then
                            bFoundKey = True
                            Exit For
                        End If
                    Next
                End If
                If bFoundKey = False Then
                    warn = New ValidationWarningClass
                    warn.WarningType = ValidationWarningClass.WarningTypes.Error
                    warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    warn.ObjectType = "BSDB"
                    warn.Comment = "No Key set in ColumnLayout.  " & Me.m_Action.ToString & " requires a key column to be defined"
                    ary.Add(warn)
                End If
            End If
        Catch ex As System.Exception
            'do nothing
        End Try

        'validate that at least one column can be written
        Try
            If IsOutput Then
                ' Starts True, and any single column with ShouldWrite clears it; the loop keeps
                ' running after the first hit without changing the result. A Nothing layout skips
                ' this check entirely.
                bAllFalse = True
                If Not Me.ColumnLayout Is Nothing Then
                    For Each colFS In Me.ColumnLayout
                        If colFS.ShouldWrite Then
                            bAllFalse = False
                        End If
                    Next
                    If bAllFalse Then
                        warn = New ValidationWarningClass
                        warn.WarningType = ValidationWarningClass.WarningTypes.Error
                        warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        warn.ObjectType = "BSDB"
                        warn.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        ary.Add(warn)
                    End If
                End If
            End If
        Catch ex As System.Exception
            'do nothing
        End Try

        If ary.Count = 0 Then ary = Nothing
        Return ary
    End Function

#End Region

    ''' <summary>
    ''' Returns the enum member name, for example UpdateOrInsertNew; a value outside the enum comes
    ''' back as its number.
    ''' </summary>
    Public Function GetActionAsString() As String
        Return Me.m_Action.ToString
    End Function

    ''' <summary>
    ''' Always returns a new, empty list, never Nothing.
    ''' </summary>
    Public Function GetCapableConversions() As ArrayList
        Dim ary As New ArrayList
        Return ary
    End Function

    ''' <summary>
    ''' Hands the raw stored values back through ByRef arguments, including the unmasked password,
    ''' and always returns True. SetConnectionInfo takes the same arguments in the same order.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        sTblName = Me.m_TableName
        sDataSource = Me.m_DNSName
        sUser = Me.m_UserName
        sPwd = Me.m_Password
        sCatalog = Me.m_Catalog
        sOtherParams = Me.m_OtherConnectStringParams
        sServer = Me.m_Server
        Return True
    End Function
    ''' <summary>
    ''' Assigns all seven values and rebuilds the ForCode connect string. Unlike the property
    ''' setters, it does not mark the document changed, and it always returns True.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, _
                                      ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, _
                                      ByVal sOtherParams As String, ByVal sServer As String) As Boolean
        'set values
        Me.m_TableName = sTblName
        Me.m_DNSName = sDataSource
        Me.m_UserName = sUser
        Me.m_Password = sPwd
        Me.m_Catalog = sCatalog
        Me.m_OtherConnectStringParams = sOtherParams
        Me.m_Server = sServer

        'build connect string
        Call Me.BuildConnectString()

        Return True
    End Function

    ''' <summary>
    ''' Assembles semicolon-separated key=value pairs: Data Source always, then User ID, Password
    ''' and Database only when non-blank after trimming, then the extra parameters. With Server
    ''' srv1, an empty user, password pw, a blank catalog and the default extra parameters, the
    ''' result is Data Source=srv1;Password=pw;Cache Size=256000;Page Size=2048;Synchronous=Off.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        Dim myStr As String = ""

        'Name of the server that you wish to connect to
        myStr = myStr & "Data Source=" & Me.m_Server

        'Username
        If Not m_UserName Is Nothing Then
            ' Values are appended untrimmed; only the emptiness test trims, so a user name with
            ' surrounding spaces goes in with those spaces.
            If Me.m_UserName.Trim <> "" Then
                myStr = myStr & ";User ID=" & Me.m_UserName
            End If
        End If

        'Password
        If Not m_Password Is Nothing Then
            If Me.m_Password.Trim <> "" Then
                myStr = myStr & ";Password=" & Me.m_Password
            End If
        End If

        'database
        If Not Me.m_Catalog Is Nothing Then
            If Trim(Me.m_Catalog) <> "" Then
                myStr = myStr + ";Database=" + Me.m_Catalog
            End If
        End If

        'Other related params
        If Not Me.m_OtherConnectStringParams Is Nothing Then
            If Me.m_OtherConnectStringParams.Trim <> "" Then
                ' ForCode doubles every double quote, so Opt="a" becomes Opt=""a"". ForInternal
                ' appends the text unchanged. When there is no quote, both branches give the same
                ' text.
                If ct = ConnectStringTypes.ForCode Then
                    Dim sVal As String
                    If InStr(Me.m_OtherConnectStringParams, """") > 0 Then
                        'replacing single quote with double quote for SQL Code (not used in BSDB.Connect though)
                        sVal = Me.m_OtherConnectStringParams.Replace("""", """""")
                    Else
                        sVal = Me.m_OtherConnectStringParams
                    End If
                    myStr = myStr & ";" & sVal
                Else
                    myStr = myStr & ";" & Me.m_OtherConnectStringParams
                End If
            End If
        End If

        Me.m_ConnectString = myStr

        Return Me.m_ConnectString
    End Function

    ''' <summary>
    ''' This is the variant that the property setters and SetConnectionInfo use.
    ''' </summary>
    Public Function BuildConnectString() As String
        Return _BuildConnectString(ConnectStringTypes.ForCode)
    End Function

    ''' <summary>
    ''' Builds the variant with the extra parameters exactly as typed, with no quote doubling.
    ''' </summary>
    Public Function BuildConnectStringInternal() As String
        Return _BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' This function returns a connection string with asterisks in place of the user's password.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This is used to display a connection string to the UI without showing the user's password.</remarks>
    Public Function BuildViewableConnectString() As String
        ' Builds the same segments as _BuildConnectString without quote doubling, but puts one
        ' asterisk per password character in place of the password, so pw12 shows as ****. It also
        ' overwrites m_ConnectString, so each read of the ConnectString property leaves the masked
        ' text stored until a ForCode or ForInternal build runs again.
        Dim myStr As String = ""

        Dim i As Integer
        Dim Password2 As String = ""
        'add asterisks for password here
        If Not m_Password Is Nothing Then
            If m_Password.Length > 0 Then
                For i = 0 To m_Password.Length - 1
                    Password2 = Password2 & "*"
                Next
            End If
        End If

        'Name of the server that you wish to connect to
        myStr = myStr & "Data Source=" & Me.m_Server

        'Username
        If Not m_UserName Is Nothing Then
            If Me.m_UserName.Trim <> "" Then
                myStr = myStr & ";User ID=" & Me.m_UserName
            End If
        End If

        'Password
        If Not m_Password Is Nothing Then
            ' The inclusion test trims but the mask counts untrimmed characters, so " pw" shows as
            ' *** while a password of only spaces is left out entirely.
            If Me.m_Password.Trim <> "" Then
                myStr = myStr & ";Password=" & Password2
            End If
        End If

        'database
        If Not Me.m_Catalog Is Nothing Then
            If Trim(Me.m_Catalog) <> "" Then
                myStr = myStr + ";Database=" + Me.m_Catalog
            End If
        End If

        'Other related params
        If Not Me.m_OtherConnectStringParams Is Nothing Then
            If Me.m_OtherConnectStringParams.Trim <> "" Then
                myStr = myStr & ";" & Me.m_OtherConnectStringParams
            End If
        End If

        Me.m_ConnectString = myStr

        Return Me.m_ConnectString
    End Function

#Region " Callbacks from CRObjectIcon (F4, Selected, etc) "

    ''' <summary>
    ''' Callback from the CRObjectIcon F4 routine - displays a properties
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BSDBCRObjectIcon_F4()
        ' Shows the properties panel with focus (True), at the position FileStructureChanged
        ' computes. There is no Try here, so Container and XDocument must both be set when F4
        ' fires.
        Dim x As Integer = CInt((Container.Left + Container.Width) / 3)
        Dim y As Integer = CInt((Container.Top + Container.Height) / 5)
        Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
    End Sub

    ''' <summary>
    ''' if selected via callback from CRObjectIcon, show properties - but do not force focus to move there
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BSDBCRObjectIcon_Selected()
        ' Same position as F4, but passes False so focus stays where it is.
        Dim x As Integer = CInt((Container.Left + Container.Width) / 3)
        Dim y As Integer = CInt((Container.Top + Container.Height) / 5)
        Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
    End Sub

#End Region

#Region " Local Generated Events "
    ''' <summary>
    ''' Depending on the document's DblClickObjectOpensColumnLayout flag, this either opens the
    ''' column layout form modally with the document's current roles and disposes it on close, or
    ''' falls back to the F4 behaviour.
    ''' </summary>
    Private Sub BSDBCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        If Me.XDocument.DblClickObjectOpensColumnLayout Then
            Dim rls As ArrayList = Me.XDocument.CurrentRoles
            Dim frm As FileStructureForm
            frm = New FileStructureForm(Me, rls)
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Else
            Call Me.BSDBCRObjectIcon_F4()
        End If
    End Sub
#End Region

#Region " Class Properties "

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    ''' <summary>
    ''' Unlike most setters in this class, WaitTime and RunningAs do not mark the document changed.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property WaitTime() As Integer
        Get
            Return Me.m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            Me.m_ServerWaitTime = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property RunningAs() As BSDBRunningAs
        Get
            Return Me.m_RunningAs
        End Get
        Set(ByVal Value As BSDBRunningAs)
            Me.m_RunningAs = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore(), System.ComponentModel.Category("Data Settings")> Public Property ReadAmount() As Long
        Get
            Return Me.m_ReadAmount
        End Get
        Set(ByVal Value As Long)
            Me.m_ReadAmount = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Maps the stored instance back to an enum by reference comparison against the six static
    ''' encodings, using separate Ifs so a later match wins. An instance that matches none, such as
    ''' one made with New System.Text.UTF8Encoding(True), falls through to myRetValue's zero
    ''' default, BSDBEncodingTypes.Default.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property TextEncoding() As BSDBEncodingTypes
        Get
            Dim myRetValue As BSDBEncodingTypes
            If Me.m_Encoding Is System.Text.Encoding.ASCII Then
                myRetValue = BSDBEncodingTypes.ASCII
            End If

            If Me.m_Encoding Is System.Text.Encoding.BigEndianUnicode Then
                myRetValue = BSDBEncodingTypes.BigEndianUnicode
            End If

            If Me.m_Encoding Is System.Text.Encoding.Default Then
                myRetValue = BSDBEncodingTypes.Default
            End If

            If Me.m_Encoding Is System.Text.Encoding.Unicode Then
                myRetValue = BSDBEncodingTypes.Unicode
            End If

            If Me.m_Encoding Is System.Text.Encoding.UTF7 Then
                myRetValue = BSDBEncodingTypes.UTF7
            End If

            If Me.m_Encoding Is System.Text.Encoding.UTF8 Then
                myRetValue = BSDBEncodingTypes.UTF8
            End If

            Return myRetValue
        End Get
        Set(ByVal Value As BSDBEncodingTypes)
            ' A value outside 0 to 5 leaves m_Encoding unchanged but still marks the document
            ' changed.
            If Value = BSDBEncodingTypes.ASCII Then
                Me.m_Encoding = System.Text.Encoding.ASCII
            End If

            If Value = BSDBEncodingTypes.BigEndianUnicode Then
                Me.m_Encoding = System.Text.Encoding.BigEndianUnicode
            End If

            If Value = BSDBEncodingTypes.Default Then
                Me.m_Encoding = System.Text.Encoding.Default
            End If

            If Value = BSDBEncodingTypes.Unicode Then
                Me.m_Encoding = System.Text.Encoding.Unicode
            End If

            If Value = BSDBEncodingTypes.UTF7 Then
                Me.m_Encoding = System.Text.Encoding.UTF7
            End If

            If Value = BSDBEncodingTypes.UTF8 Then
                Me.m_Encoding = System.Text.Encoding.UTF8
            End If

            Call Me.SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Accepts any instance, but only the six standard ones round-trip through the snapshot, as the
    ''' TextEncoding getter shows.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property Encoding() As System.Text.Encoding
        Get
            Return Me.m_Encoding
        End Get
        Set(ByVal Value As System.Text.Encoding)
            Me.m_Encoding = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.Category("Data Settings"), System.Xml.Serialization.XmlIgnore()> Public Property DataProvider() As String
        Get
            Return Me.m_DNSName
        End Get
        Set(ByVal Value As String)
            Me.m_DNSName = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Other Connect String Parameters, see help file for additional Teradata-specific options"), System.Xml.Serialization.XmlIgnore()> Public Property ConnectStringOtherParams() As String
        Get
            Return Me.m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            Me.m_OtherConnectStringParams = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Max seconds to wait for a command to complete"), System.Xml.Serialization.XmlIgnore()> Public Property CommandTimeout() As Integer
        Get
            Return Me.m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            Me.m_CommandTimeout = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), System.ComponentModel.Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property PreDML() As String
        Get
            Return Me.m_PreDML
        End Get
        Set(ByVal Value As String)
            Me.m_PreDML = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), System.ComponentModel.Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property PostDML() As String
        Get
            Return Me.m_PostDML
        End Get
        Set(ByVal Value As String)
            Me.m_PostDML = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.Category("Data Settings"), System.Xml.Serialization.XmlIgnore()> Public Property PreTransactionSQL() As String
        Get
            Return Me.m_PreTransactionSQL
        End Get
        Set(ByVal Value As String)
            Me.m_PreTransactionSQL = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.Category("Data Settings"), System.Xml.Serialization.XmlIgnore()> Public Property PostTransactionSQL() As String
        Get
            Return Me.m_PostTransactionSQL
        End Get
        Set(ByVal Value As String)
            Me.m_PostTransactionSQL = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Action to take if PreDML Statement fails"), System.Xml.Serialization.XmlIgnore()> Public Property OnPreDMLFailure() As BSDBPrePostActions
        Get
            Return Me.m_OnPreDMLFailure
        End Get
        Set(ByVal Value As BSDBPrePostActions)
            Me.m_OnPreDMLFailure = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Action to take if PostDML Statement fails"), System.Xml.Serialization.XmlIgnore()> Public Property OnPostDMLFailure() As BSDBPrePostActions
        Get
            Return Me.m_OnPostDMLFailure
        End Get
        Set(ByVal Value As BSDBPrePostActions)
            Me.m_OnPostDMLFailure = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Create table statement: used to pre-create an output table prior to running the job"), System.ComponentModel.Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property CreateTable() As String
        Get
            ' Normalises Nothing to an empty string and writes it back, so the first read after a
            ' Nothing changes the field itself.
            If Me.m_CreateTableSQL Is Nothing Then Me.m_CreateTableSQL = ""
            Return Me.m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            Me.m_CreateTableSQL = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    'Option to drop the table first before proceeding
    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property DropTable() As Boolean
        Get
            Return Me.m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            Me.m_DropTable = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property
    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
        Get
            ' Returns DROP TABLE followed by the stored table name, for example DROP TABLE Orders,
            ' when DropTable is set, and an empty string otherwise. The name is concatenated as
            ' stored, with no quoting.
            If Me.m_DropTable Then
                Return "DROP TABLE " & Me.m_TableName
            Else
                Return ""
            End If
        End Get
    End Property

    <System.ComponentModel.Description("Username and Password used to connect to the data source"), System.ComponentModel.Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Category("Data Settings"), System.Xml.Serialization.XmlIgnore()> Public Property SignOn() As String
        Get
            ' Backs only m_UserName; the password is set through the Password property.
            Return Me.m_UserName
        End Get
        Set(ByVal Value As String)
            Me.m_UserName = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property Password() As String
        Get
            ' Stored as given and rebuilt into the ForCode connect string; only
            ' BuildViewableConnectString masks it.
            Return Me.m_Password
        End Get
        Set(ByVal Value As String)
            Me.m_Password = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Description("Database Table name"), System.Xml.Serialization.XmlIgnore()> Public Property TableName() As String
        Get
            Return Me.m_TableName
        End Get
        Set(ByVal Value As String)
            ' The document is marked changed before regeneration, so it stays marked even if
            ' building throws. With GenerateSQL Yes, any hand-edited SQLSelect is replaced by the
            ' regenerated SELECT.
            Me.m_TableName = Value
            Call Me.SetDocChanged(True)
            If Me.m_GenerateSQL = BSDBSQLGenerate.Yes Then
                Dim SQLBuilder As New SQLBuilder(Me)
                Me.m_SQL = SQLBuilder.BuildSelectSQLStatement()
                SQLBuilder = Nothing
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Full path and filename to the ValtaTec Database file")> Public Property Filename() As String
        Get
            ' Filename and Server read and write the same m_Server field; Filename is the one
            ' shown in the grid, because Server is Browsable(False).
            Return Me.m_Server
        End Get
        Set(ByVal Value As String)
            Me.m_Server = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property Server() As String
        Get
            Return Me.m_Server
        End Get
        Set(ByVal Value As String)
            Me.m_Server = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property Database() As String
        Get
            Return Me.m_Catalog
        End Get
        Set(ByVal Value As String)
            Me.m_Catalog = Value
            Call Me.BuildConnectString()
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Update type used for output data sources only"), System.Xml.Serialization.XmlIgnore()> Public Property Action() As BSDBActions
        Get
            Return Me.m_Action
        End Get
        Set(ByVal Value As BSDBActions)
            ' Also regenerates the SELECT while GenerateSQL is Yes, as TableName does.
            Me.m_Action = Value
            Call Me.SetDocChanged(True)
            If Me.m_GenerateSQL = BSDBSQLGenerate.Yes Then
                Dim SQLBuilder As New SQLBuilder(Me)
                Me.m_SQL = SQLBuilder.BuildSelectSQLStatement()
                SQLBuilder = Nothing
            End If
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Should the system attempt to generate the SQL"), System.Xml.Serialization.XmlIgnore()> Public Property GenerateSQL() As BSDBSQLGenerate
        Get
            Return Me.m_GenerateSQL
        End Get
        Set(ByVal Value As BSDBSQLGenerate)
            Me.m_GenerateSQL = Value
            Call Me.SetDocChanged(True)
            ' Switching to No keeps the current m_SQL; switching to Yes replaces it immediately.
            If Value = BSDBSQLGenerate.Yes Then
                Dim SQLBuilder As New SQLBuilder(Me)
                Me.m_SQL = SQLBuilder.BuildSelectSQLStatement()
                SQLBuilder = Nothing
            End If
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("SQL Select Statement: used for input data objects"), System.ComponentModel.Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property SQLSelect() As String
        Get
            Return Me.m_SQL
        End Get
        Set(ByVal Value As String)
            ' Manual edits persist only while GenerateSQL is No; otherwise the next TableName,
            ' Action or file-structure change overwrites them.
            Me.m_SQL = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property WhereClause() As String
        Get
            Return Me.m_WHERE
        End Get
        Set(ByVal Value As String)
            Me.m_WHERE = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property HavingClause() As String
        Get
            Return Me.m_HAVING
        End Get
        Set(ByVal Value As String)
            Me.m_HAVING = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Connect String used for this Data Object"), System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property ConnectString() As String
        Get
            ' Calls BuildViewableConnectString on each read, so the grid displays the masked
            ' password rather than the stored one.
            Return Me.BuildViewableConnectString
        End Get
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Default date format for incoming DateTime type columns"), System.ComponentModel.Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> Public Property DateTimeFormat() As String
        Get
            Return Me.m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            Me.m_DateTimeFormat = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Path and filename to SQL output file (output only). Set to log SQL statements."), System.Xml.Serialization.XmlIgnore()> Public Property SQLOutputFile() As String
        Get
            Return Me.m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            Me.m_SQLOutputFile = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Transactional Properties"), System.ComponentModel.Description("Number of SQL rows to process in a single database transaction set"), System.Xml.Serialization.XmlIgnore()> Public Property RowsPerTransaction() As Integer
        Get
            Return Me.m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            Me.m_RowsPerTransaction = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL"), System.ComponentModel.Description("Character to append to the end of all SQL Statements when using batch transactions (i.e. "";"""), System.Xml.Serialization.XmlIgnore()> Public Property AppendSQLWith() As String
        Get
            Return Me.m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            ' Length is judged after trimming, but the untrimmed value is stored, so " ; " is
            ' accepted and kept with its spaces. A value such as ";;" shows a message box and
            ' keeps the old value. Blank or whitespace-only input stores an empty string.
            If Value.Trim.Length > 0 Then
                If Value.Trim.Length > 1 Then
                    MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Validation")
                Else
                    Me.m_AppendSQLWith = Value
                    Call Me.SetDocChanged(True)
                End If
            Else
                Me.m_AppendSQLWith = ""
                Call Me.SetDocChanged(True)
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property UseStoredProcedures() As Boolean
        Get
            ' Always False; the setter discards whatever is assigned.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            'Not Used
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> Public Property CacheObj() As CacheObject
        Get
            Return Me.m_CacheObject
        End Get
        Set(ByVal Value As CacheObject)
            Me.m_CacheObject = Value
            Call Me.SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings"), System.ComponentModel.Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only."), System.ComponentModel.Editor(GetType(UITypeEditorCacheWizard), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), System.ComponentModel.NotifyParentProperty(True), System.Xml.Serialization.XmlIgnore()> Public Property Cache() As String
        Get
            ' Reports caching only when the cache object is enabled and the action is
            ' UpdateOrInsertNew, so an enabled cache under any other action still reads Cache
            ' Wizard.... Both sides of And are evaluated. The setter ignores its value.
            If Me.m_CacheObject.Enabled And Me.m_Action = BSDBActions.UpdateOrInsertNew Then
                Return "Caching Enabled..."
            Else
                Return "Cache Wizard..."
            End If
        End Get
        Set(ByVal Value As String)
            'Not Used
        End Set
    End Property

#End Region

#Region " Enums "

    ''' <summary>
    ''' Values map one to one onto the static encodings in TextEncoding; Default (0) is also what
    ''' the getter returns when nothing matches.
    ''' </summary>
    Public Enum BSDBEncodingTypes
        [Default] = 0
        [ASCII] = 1
        [BigEndianUnicode] = 2
        [Unicode] = 3
        [UTF7] = 4
        [UTF8] = 5
    End Enum

    ''' <summary>
    ''' None is the Initialize default for primary-input and reference icons, and InsertOnly for all
    ''' others. UpdateOnly, UpdateOrInsertNew and DeleteOnKeyMatch require a key column in
    ''' ValidateObject.
    ''' </summary>
    Public Enum BSDBActions
        None = 0
        ClearThenInsert = 1
        InsertOnly = 2
        UpdateOnly = 3
        UpdateOrInsertNew = 4
        DeleteOnKeyMatch = 5
    End Enum

    ''' <summary>
    ''' Yes is 0, so a field holding its numeric default means generation is on.
    ''' </summary>
    Public Enum BSDBSQLGenerate
        Yes = 0
        No = 1
    End Enum

    ''' <summary>
    ''' ForCode doubles double quotes in the extra parameters; ForInternal passes them through
    ''' unchanged.
    ''' </summary>
    Public Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

    ''' <summary>
    ''' AbortJob is what Initialize sets for both the pre- and post-DML failure options.
    ''' </summary>
    Public Enum BSDBPrePostActions
        AbortJob = 0
        ContinueOn = 1
    End Enum

    ''' <summary>
    ''' No explicit values, so ValtaTecDatabase is 0 and is also the Initialize default.
    ''' </summary>
    Public Enum BSDBRunningAs
        ValtaTecDatabase
        SQLite
    End Enum

#End Region

End Class
End Namespace
