' Holds the design-time settings of an Oracle data-access object icon (server, credentials, table,
' generated SELECT, pre and post DML, transaction, stored-procedure and cache options) and exposes
' them as designer-attributed properties whose setters flag the owning document changed. Settings
' persist through the public xmlODPNETCRObject holder. SyncronizeSerializedMembers copies each
' private field into it before serializing, and InitializeSerializedMembers copies them back
' afterwards, so the two lists must stay in step. The live connection is never saved and comes
' back through the constructor or SetExternalMembers. Table, action and SQL-generation setters
' rebuild m_SQL through SQLBuilder, and ValidateObject gathers errors and warnings about the
' current settings.
Imports PelreTo.PririRia
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace AldaZo
''' <summary>
''' Supports two persistence routes. A binary formatter uses GetObjectData and the (info, context)
''' constructor. Clone uses XmlSerializer, which needs the parameterless constructor and writes only
''' public read-write members. Every property here carries XmlIgnore and the fields are private, so
''' among this class's members only xmlODPNETCRObject goes through XmlSerializer.
''' </summary>
<Serializable()> Public Class ODPNETCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' Runtime-only connection. It is XmlIgnore and absent from the holder, so a clone or a
    ''' reloaded object has Nothing here until the constructor or SetExternalMembers supplies it
    ''' again.
    ''' </summary>
    <XmlIgnore()> Private MyConnection As SmartConnection
    ''' <summary>
    ''' Saved through the holder, but the WaitTime property that sets it does not flag the document
    ''' changed.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_ReadAmount As Long
    ''' <summary>
    ''' Kept as an Encoding instance but saved as an ODPNETEncodingTypes value through TextEncoding.
    ''' Only the six instances that TextEncoding recognises survive a save; any other is saved as
    ''' Default.
    ''' </summary>
    Private m_Encoding As System.Text.Encoding
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    Private m_HiddenPassword As String
    Private m_TableName As String
    Private m_Catalog As String
    Private m_Server As String
    ''' <summary>
    ''' Initialize chooses the default from IOType. The value also gates key validation in
    ''' ValidateObject, stored-procedure naming and the text shown by the Cache property.
    ''' </summary>
    Private m_Action As ODPNETActions
    Private m_GenerateSQL As ODPNETSQLGenerate
    Private m_SQL As String
    Private m_WHERE As String
    Private m_HAVING As String
    ''' <summary>
    ''' Holds whatever the last connect-string builder produced. BuildConnectString writes the real
    ''' password and BuildViewableConnectString writes a masked one, and the most recent of the two
    ''' is what gets synced into the holder.
    ''' </summary>
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_OnPreDMLFailure As ODPNETPrePostActions
    Private m_OnPostDMLFailure As ODPNETPrePostActions
    Private m_DateTimeFormat As String
    ''' <summary>
    ''' Oracle-syntax counterpart of m_DateTimeFormat. Nothing in this class checks that the two
    ''' patterns agree.
    ''' </summary>
    Private m_DateTimeFormatNLS As String
    Private m_SQLOutputFile As String
    Private m_CommandTimeout As Integer
    Private m_RowsPerTransaction As Integer
    ''' <summary>
    ''' Statement terminator of at most one character after trimming, a limit the AppendSQLWith
    ''' setter enforces.
    ''' </summary>
    Private m_AppendSQLWith As String
    Private m_PreTransactionSQL As String
    Private m_PostTransactionSQL As String
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
    Private m_PreLoadKeys As Boolean
    Private m_UseStoredProcedures As Boolean
    Private m_StoredProcedureName As String
    ''' <summary>
    ''' Initialize creates it and InitializeSerializedMembers replaces a missing one. Both the Cache
    ''' getter and SetExternalMembers read Enabled from it without a Nothing check.
    ''' </summary>
    Private m_CacheObject As CacheObject

    ''' <summary>
    ''' Snapshot of the private fields, filled only when SyncronizeSerializedMembers runs. Between
    ''' syncs it can lag behind the fields it mirrors.
    ''' </summary>
    Public xmlODPNETCRObject As xmlODPNETCRObjectIcon

    ''' <summary>
    ''' Stores the connection and wait time, then applies defaults. Initialize runs after
    ''' MyBase.New, so the IOType it reads is whatever the base constructor left in place.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, _
     ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Initialize()
    End Sub

    ''' <summary>
    ''' XmlSerializer calls this constructor while Clone deserializes. It starts with no connection
    ''' and a zero wait time, and InitializeSerializedMembers later overwrites the defaults that
    ''' Initialize sets.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        Initialize()
    End Sub
    'We would then de-serialize the class using the following constructor and public routine.
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' This constructor does not call Initialize. Fields keep their type defaults; the F4
        ' and Selected handlers are attached at the end. Each entry is
        ' read in its own Try, so a missing entry leaves that holder Nothing instead of failing
        ' the whole load.
        Try
            ' The fresh instance is replaced by GetValue at once. When the entry is absent
            ' GetValue throws, and the Catch leaves the holder Nothing.
            xmlODPNETCRObject = New xmlODPNETCRObjectIcon
            xmlODPNETCRObject = DirectCast(info.GetValue("xmlODPNETCRObject", GetType(xmlODPNETCRObjectIcon)), xmlODPNETCRObjectIcon)
        Catch ex As Exception
            'no members were saved
            xmlODPNETCRObject = Nothing
        End Try

        ' The private fields stay at type defaults here; only InitializeSerializedMembers copies
        ' values from these holders into them.
        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = DirectCast(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)

        Catch ex As Exception
            'no members were saved
            xmlCRObjectIconObject = Nothing
        End Try
        AddHandler CRObjectF4, AddressOf ODPNETCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf ODPNETCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Writes the holder exactly as it stands, so SyncronizeSerializedMembers must run first or the
    ''' saved values are those of the last sync. Serialize is then called with the same info and
    ''' context.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        'Again in this function, the work is handled by sub Serialize. This sub
        'could be modified to serialize only certain members. For example, if the
        'members were last_name, first_name, age & department, perhaps only the
        'last_name & first_name need by saved.
        info.AddValue("xmlODPNETCRObject", xmlODPNETCRObject)
        Serialize(info, context)
    End Sub


    ''' <summary>
    ''' Sets every field default and attaches the F4 and Selected handlers. Both non-deserializing
    ''' constructors call it, so the deserializing constructor attaches those handlers itself.
    ''' </summary>
    Private Sub Initialize()
        m_ReadAmount = 0
        ' Must be one of the six instances TextEncoding recognises, or the value will not survive
        ' a save.
        m_Encoding = System.Text.Encoding.Default
        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        m_OtherConnectStringParams = ""
        ' The .NET pattern and the Oracle NLS pattern below describe the same layout in their two
        ' syntaxes.
        m_DateTimeFormat = "dd-MMM-yyyy hh:mm:ss tt"
        m_DateTimeFormatNLS = "DD-MON-RRRR HH:MI:SS AM"
        m_SQLOutputFile = ""
        m_CommandTimeout = 0
        m_PreLoadKeys = False
        ' Primary input and reference objects start with Action None, which ValidateObject accepts
        ' only when IsOutput is False. Every other IO type starts as InsertOnly.
        If Me.IOType = IOTypes.PrimaryInput Or _
           Me.IOType = IOTypes.Reference Then
            m_Action = ODPNETActions.None
        Else
            m_Action = ODPNETActions.InsertOnly
        End If
        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = ODPNETPrePostActions.AbortJob
        m_OnPostDMLFailure = ODPNETPrePostActions.AbortJob
        m_GenerateSQL = ODPNETSQLGenerate.Yes
        m_SQL = ""
        ' Assigned to the field directly, so the license check in the RowsPerTransaction setter
        ' does not apply to this default.
        m_RowsPerTransaction = 1000
        m_AppendSQLWith = ";"
        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False

        If m_Action = ODPNETActions.UpdateOnly Or m_Action = ODPNETActions.UpdateOrInsertNew Then
            m_UseStoredProcedures = True
            m_StoredProcedureName = GenerateStoredProcedureName()
        End If

        m_CacheObject = New CacheObject

        ' Empty until SyncronizeSerializedMembers fills it. It replaces the holder left by any
        ' earlier constructor step.
        xmlODPNETCRObject = New xmlODPNETCRObjectIcon
        AddHandler CRObjectF4, AddressOf ODPNETCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf ODPNETCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Makes a copy by XML round trip. Fields are synced into the holder, Me is serialized into
    ''' memory and the stream is rewound. Deserializing builds a new instance through New(), then
    ''' the holder values are copied back into its fields. The copy has a new holder and new member
    ''' objects, including its own CacheObject, and no connection.
    ''' </summary>
    Public Function Clone() As ODPNETCRObjectIcon
        Dim ser As XmlSerializer
        Dim oODBC As ODPNETCRObjectIcon

        Try
            '// Construct an instance of the XmlSerializer with the type of object
            ' that need to be serialized.
            ser = New XmlSerializer(GetType(ODPNETCRObjectIcon))

            '// A MemoryStream is used here to hold the serialized data
            ' (object)
            Dim memoryStr = New MemoryStream

            '// Serialize the object
            SyncronizeSerializedMembers()
            ser.Serialize(memoryStr, Me)
            ' Serialize leaves the position at the end of the stream. Without the rewind,
            ' Deserialize would find no data.
            memoryStr.Seek(0, SeekOrigin.Begin)

            oODBC = DirectCast(ser.Deserialize(memoryStr), ODPNETCRObjectIcon)

            '// Fix up the container icon and doc objects (not serialized)
            oODBC.InitializeSerializedMembers()
            Return oODBC
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Clears both DML statements and the action without flagging the document changed. DMLExists
    ''' keeps its previous value until UpdateDMLExists runs again.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
        m_Action = ODPNETActions.None
    End Sub

    ''' <summary>
    ''' The guard lets setters run while no document is attached, for example in an instance built
    ''' by New() or by deserialization.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)

        If Not XDocument Is Nothing Then
            XDocument.DocumentChanged = Value
        End If
    End Sub
    ''' <summary>
    ''' Runs when the base raises FileStructureChange. It regenerates the SELECT only when
    ''' GenerateSQL is Yes, and only then marks the document changed. It then refreshes the property
    ''' display at a position derived from the container's bounds.
    ''' </summary>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        Dim Lx As Integer
        Dim Ly As Integer
        Dim oFS As SQLBuilder
        If m_GenerateSQL = ODPNETSQLGenerate.Yes Then
            oFS = New SQLBuilder(Me)
            m_SQL = oFS.BuildSelectSQLStatement
            oFS = Nothing
            SetDocChanged(True)
        End If
        Try
            If Me.Container IsNot Nothing Then
                ' Worked example: Left 120 and Width 480 give 600 / 3 = 200, and Top 40 and Height
                ' 460 give 500 / 5 = 100. CInt rounds the Double result to the nearest integer,
                ' and halves go to the even value.
                Lx = CInt((Me.Container.Left + Me.Container.Width) / 3)
                Ly = CInt((Me.Container.Top + Me.Container.Height) / 5)
                Me.XDocument.ShowProperties(False, Me, Me.Name, Lx, Ly)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reattaches the runtime-only pieces in order: the base members through the four-argument
    ''' overload, then the connection and wait time. It then turns the saved PreLoadKeys flag into
    ''' cache settings and recomputes DMLExists from the loaded DML text.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, _
       ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, _
       ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        ' With PreLoadKeys on and the cache off, the cache is enabled in Express mode. A cache
        ' that is already enabled keeps its wizard type.
        If m_PreLoadKeys And Not m_CacheObject.Enabled Then
            m_CacheObject.Enabled = True
            m_CacheObject.CacheWizardType = CacheWizardTypes.Express
        End If
        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' Resets to False first, so clearing both statements turns the flag off. Nothing and
    ''' whitespace-only text both count as no DML; for example PreDML "  " with PostDML "COMMIT"
    ''' gives True.
    ''' </summary>
    Sub UpdateDMLExists()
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
    ''' <summary>
    ''' Copies each private field into the holder. Clone calls this before serializing;
    ''' GetObjectData does not. Every line here needs a matching line in
    ''' InitializeSerializedMembers. Encoding goes through TextEncoding, so an unrecognised instance
    ''' is stored as Default. The base class syncs its own members last.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        xmlODPNETCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlODPNETCRObject.m_ReadAmount = m_ReadAmount
        xmlODPNETCRObject.m_ODPNETEncoding = TextEncoding
        xmlODPNETCRObject.m_DNSName = m_DNSName
        xmlODPNETCRObject.m_UserName = m_UserName
        xmlODPNETCRObject.m_Password = m_Password
        xmlODPNETCRObject.m_HiddenPassword = m_HiddenPassword
        xmlODPNETCRObject.m_TableName = m_TableName
        xmlODPNETCRObject.m_Server = m_Server
        xmlODPNETCRObject.m_Catalog = m_Catalog
        xmlODPNETCRObject.m_Action = m_Action
        xmlODPNETCRObject.m_GenerateSQL = m_GenerateSQL
        xmlODPNETCRObject.m_SQL = m_SQL
        xmlODPNETCRObject.m_WHERE = m_WHERE
        xmlODPNETCRObject.m_HAVING = m_HAVING
        xmlODPNETCRObject.m_ConnectString = m_ConnectString
        xmlODPNETCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlODPNETCRObject.m_PreDML = m_PreDML
        xmlODPNETCRObject.m_PostDML = m_PostDML
        xmlODPNETCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlODPNETCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlODPNETCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlODPNETCRObject.m_DateTimeFormatNLS = m_DateTimeFormatNLS
        xmlODPNETCRObject.m_SQLOutputFile = m_SQLOutputFile
        xmlODPNETCRObject.m_CommandTimeout = m_CommandTimeout
        xmlODPNETCRObject.m_RowsPerTransaction = m_RowsPerTransaction
        xmlODPNETCRObject.m_AppendSQLWith = m_AppendSQLWith
        xmlODPNETCRObject.m_PreTransactionSQL = m_PreTransactionSQL
        xmlODPNETCRObject.m_PostTransactionSQL = m_PostTransactionSQL
        xmlODPNETCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlODPNETCRObject.m_DropTable = m_DropTable
        xmlODPNETCRObject.m_PreLoadKeys = m_PreLoadKeys
        xmlODPNETCRObject.m_CacheObject = m_CacheObject
        xmlODPNETCRObject.m_UseStoredProcedures = m_UseStoredProcedures
        xmlODPNETCRObject.m_StoredProcedureName = m_StoredProcedureName

        MyBase.SyncronizeSerializedMembers()

    End Sub


    ''' <summary>
    ''' Inverse of SyncronizeSerializedMembers. It requires xmlODPNETCRObject to be set, and the
    ''' deserializing constructor leaves it Nothing when its entry is missing. Assigning through
    ''' TextEncoding runs that setter, which flags the document changed when XDocument is present.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        '// Shows how to fix up the contianer icon and doc objects 
        ' because these are not serialized
        m_ServerWaitTime = xmlODPNETCRObject.m_ServerWaitTime
        m_ReadAmount = xmlODPNETCRObject.m_ReadAmount
        TextEncoding = xmlODPNETCRObject.m_ODPNETEncoding
        m_DNSName = xmlODPNETCRObject.m_DNSName
        m_UserName = xmlODPNETCRObject.m_UserName
        m_Password = xmlODPNETCRObject.m_Password
        m_HiddenPassword = xmlODPNETCRObject.m_HiddenPassword
        m_TableName = xmlODPNETCRObject.m_TableName
        m_Server = xmlODPNETCRObject.m_Server
        m_Catalog = xmlODPNETCRObject.m_Catalog
        m_Action = xmlODPNETCRObject.m_Action
        m_GenerateSQL = xmlODPNETCRObject.m_GenerateSQL
        m_SQL = xmlODPNETCRObject.m_SQL
        m_WHERE = xmlODPNETCRObject.m_WHERE
        m_HAVING = xmlODPNETCRObject.m_HAVING
        m_ConnectString = xmlODPNETCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlODPNETCRObject.m_OtherConnectStringParams
        m_PreDML = xmlODPNETCRObject.m_PreDML
        m_PostDML = xmlODPNETCRObject.m_PostDML
        m_OnPreDMLFailure = xmlODPNETCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlODPNETCRObject.m_OnPostDMLFailure
        m_DateTimeFormat = xmlODPNETCRObject.m_DateTimeFormat
        m_DateTimeFormatNLS = xmlODPNETCRObject.m_DateTimeFormatNLS
        m_SQLOutputFile = xmlODPNETCRObject.m_SQLOutputFile
        m_CommandTimeout = xmlODPNETCRObject.m_CommandTimeout
        m_RowsPerTransaction = xmlODPNETCRObject.m_RowsPerTransaction
        m_AppendSQLWith = xmlODPNETCRObject.m_AppendSQLWith
        m_PreTransactionSQL = xmlODPNETCRObject.m_PreTransactionSQL
        m_PostTransactionSQL = xmlODPNETCRObject.m_PostTransactionSQL
        m_CreateTableSQL = xmlODPNETCRObject.m_CreateTableSQL
        m_DropTable = xmlODPNETCRObject.m_DropTable
        m_PreLoadKeys = xmlODPNETCRObject.m_PreLoadKeys
        m_CacheObject = xmlODPNETCRObject.m_CacheObject
        m_UseStoredProcedures = xmlODPNETCRObject.m_UseStoredProcedures
        m_StoredProcedureName = xmlODPNETCRObject.m_StoredProcedureName

        ' When the holder carried no cache object, a new one keeps m_CacheObject non-Nothing for
        ' the Cache getter and SetExternalMembers.
        If m_CacheObject Is Nothing Then
            m_CacheObject = New CacheObject
        End If
        MyBase.InitializeSerializedMembers()


    End Sub

    ''' <summary>
    ''' Runs each check in turn and returns the problems in check order as ValidationWarningClass
    ''' entries. Only the empty-ColumnLayout check is a Warning; the rest are Errors. IsOutput adds
    ''' the action, key and write-flag checks. The method can also set m_StoredProcedureName as a
    ''' side effect.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim ValidationError As ValidationWarningClass
        Dim oFS As CRFs.CRStructure.FileStructure
        Dim HasKeyMember As Boolean
        Dim ValidateCollections As New ArrayList

        'Error if IsOutput = True and no action set
        If IsOutput Then
            If Me.m_Action = ODPNETActions.None Then
                ValidationError = New ValidationWarningClass
                ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationError.ObjectName = Name & " (" & [Alias] & ")"
                ValidationError.ObjectType = "ODPNET"
                ValidationError.Comment = "Output objects require the Action property to be set to something other than None"
                ValidateCollections.Add(ValidationError)
            End If
        End If

        'Warning if no columns defined
        If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
            ValidationError = New ValidationWarningClass
            ValidationError.WarningType = ValidationWarningClass.WarningTypes.Warning
            ValidationError.ObjectName = Name & " (" & [Alias] & ")"
            ValidationError.ObjectType = "ODPNET"
            ValidationError.Comment = "No columns are defined for this object in the ColumnLayout property"
            ValidateCollections.Add(ValidationError)
        End If

        'Server is required
        If Not m_Server Is Nothing Then
            If m_Server.Trim = "" Then
                ValidationError = New ValidationWarningClass
                ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationError.ObjectName = Name & " (" & [Alias] & ")"
                ValidationError.ObjectType = "ODPNET"
                ValidationError.Comment = "No Server is defined for this object"
                ValidateCollections.Add(ValidationError)
            End If
        Else
            ValidationError = New ValidationWarningClass
            ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationError.ObjectName = Name & " (" & [Alias] & ")"
            ValidationError.ObjectType = "ODPNET"
            ValidationError.Comment = "No Server is defined for this object"
            ValidateCollections.Add(ValidationError)
        End If


        'Table name is required
        If Not m_TableName Is Nothing Then
            If m_TableName.Trim = "" Then
                ValidationError = New ValidationWarningClass
                ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationError.ObjectName = Name & " (" & [Alias] & ")"
                ValidationError.ObjectType = "ODPNET"
                ValidationError.Comment = "No Table name has been defined"
                ValidateCollections.Add(ValidationError)
            End If
        Else
            ValidationError = New ValidationWarningClass
            ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationError.ObjectName = Name & " (" & [Alias] & ")"
            ValidationError.ObjectType = "ODPNET"
            ValidationError.Comment = "No Table name has been defined"
            ValidateCollections.Add(ValidationError)
        End If

        'Alias cannot be null
        If Me.Alias.Trim = "" Then
            ValidationError = New ValidationWarningClass
            ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationError.ObjectName = Name & " (" & [Alias] & ")"
            ValidationError.ObjectType = "ODPNET"
            ValidationError.Comment = "Alias cannot be null"
            ValidateCollections.Add(ValidationError)
        End If

        'Name cannot be null
        If Me.Name.Trim = "" Then
            ValidationError = New ValidationWarningClass
            ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationError.ObjectName = Name & " (" & [Alias] & ")"
            ValidationError.ObjectType = "ODPNET"
            ValidationError.Comment = "Object Name property cannot be null"
            ValidateCollections.Add(ValidationError)
        End If

        'Check Stored Procedure Name
        If m_UseStoredProcedures Then
            If m_Action = ODPNETActions.UpdateOnly Or m_Action = ODPNETActions.UpdateOrInsertNew Then
                Dim tempStringArray() As String
                Dim SPName As String

                If m_StoredProcedureName Is Nothing Then
                    m_StoredProcedureName = ""
                End If

                'if we are using dbname. then need to strip from beginning of name
                If InStr(m_StoredProcedureName, ".") > 0 Then
                    tempStringArray = m_StoredProcedureName.Split(".")
                    SPName = tempStringArray(tempStringArray.GetUpperBound(0))
                Else
                    SPName = m_StoredProcedureName
                End If
                If SPName Is Nothing Then
                    SPName = ""
                End If

                ' A blank name is replaced by a generated one. SPName is not recomputed, so the
                ' length check below measures the blank value and passes.
                If SPName.Trim = "" Then
                    m_StoredProcedureName = GenerateStoredProcedureName()
                End If

                If SPName.Length > 30 Then
                    'max lenght for stored procedure name is 30 characters
                    ValidationError = New ValidationWarningClass
                    ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                    ValidationError.ObjectName = Name & " (" & [Alias] & ")"
                    ValidationError.ObjectType = "ODPNET"
                    ValidationError.Comment = "Stored Procedure Name cannot be greater than 30 characters in length"
                    ValidateCollections.Add(ValidationError)
                End If
            End If

        End If


        ' The Catch discards any exception, so a failure while reading the layout silently drops
        ' the key check.
        Try
            'At least one key if update/insert, update, delete
            If IsOutput Then
                ' These three actions match rows by key. ClearThenInsert and InsertOnly need no
                ' key column.
                If (m_Action = ODPNETActions.UpdateOnly) Or (m_Action = ODPNETActions.UpdateOrInsertNew) Or (m_Action = ODPNETActions.DeleteOnKeyMatch) Then
                    'must have at least 1 key
                    'loop throught to verify that we have at least 1 key set
                    HasKeyMember = False
                    ' If ColumnLayout is Nothing no key can be set, so the key error is reported.
                    If MyBase.ColumnLayout IsNot Nothing Then
                        ' The first key column found settles the check, so the loop stops there.
                        For Each oFS In MyBase.ColumnLayout
                            If oFS.IsKey Then
                                HasKeyMember = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not HasKeyMember Then
                        ValidationError = New ValidationWarningClass
                        ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                        ValidationError.ObjectName = Name & " (" & [Alias] & ")"
                        ValidationError.ObjectType = "ODPNET"
                        ValidationError.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                        ValidateCollections.Add(ValidationError)
                    End If
                End If
            End If
        Catch exODPNETKey As Exception
            'do nothing
        End Try

        Try
            'Error if IsOutput = True and no structure elements set to write
            'Must have at least one column to write if output
            If IsOutput Then
                ' WriteFlagSet starts True and any column with ShouldWrite clears it, so it stays
                ' True only when no column is written. Example: three columns with one write flag
                ' on ends False and adds no error. With ColumnLayout Nothing this check adds
                ' nothing, since the earlier warning already covers that case.
                Dim WriteFlagSet As Boolean
                WriteFlagSet = True
                If Not MyBase.ColumnLayout Is Nothing Then
                    For Each oFS In MyBase.ColumnLayout
                        If oFS.ShouldWrite Then
                            WriteFlagSet = False
                        End If
                    Next
                    If WriteFlagSet Then
                        ValidationError = New ValidationWarningClass
                        ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                        ValidationError.ObjectName = Name & " (" & [Alias] & ")"
                        ValidationError.ObjectType = "ODPNET"
                        ValidationError.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        ValidateCollections.Add(ValidationError)
                    End If
                End If
            End If
        Catch exOutputWrite As Exception
            'do nothing
        End Try

        ' Callers get Nothing rather than an empty list when every check passes.
        If ValidateCollections.Count = 0 Then
            ValidateCollections = Nothing
        End If
        Return ValidateCollections
    End Function

    ''' <summary>
    ''' Builds the name from DesignName and Alias. It requires XDocument and a non-Nothing
    ''' m_StoredProcedureName, because it calls Trim on that field. A user-chosen name is returned
    ''' unchanged.
    ''' </summary>
    Function GenerateStoredProcedureName() As String
        'build a stored procedure name from the design name and alias
        Dim temp As String

        Dim DesignName As String = Me.XDocument.DesignName


        ' Keeps DesignName plus Alias within 30 characters after the "sp" prefix. Example: an
        ' 18-character design name and a 12-character alias total 30, so lenDiff is 2. The design
        ' name is cut to 16 characters and prefixed to 18, and the upper-cased result is 30 long.
        ' Math.Max stops a negative length when the alias alone exceeds 28.
        If DesignName.Length + [Alias].Length > 28 Then
            Dim lenDiff As Integer
            lenDiff = DesignName.Length + [Alias].Length - 28
            DesignName = DesignName.Substring(0, Math.Max(0, DesignName.Length - lenDiff))
            DesignName = "sp" & DesignName
        End If

        ' The untitled design name gives "SP_BIS_" plus the alias in its original case. Every
        ' other design name is combined with the alias and upper-cased.
        If DesignName = "Untitled" Then
            temp = "SP_BIS_" & [Alias]
        Else
            temp = DesignName & [Alias]
            temp = temp.ToUpper
        End If

        If m_StoredProcedureName.Trim <> "" Then
            'we are using a user defined stored procedure name
            If m_StoredProcedureName.ToUpper <> temp AndAlso m_StoredProcedureName <> "BIS_SP_" & [Alias] Then
                temp = m_StoredProcedureName
            End If
        End If

        Return (temp)
    End Function

    Function GetActionAsString() As String
        ' Returns the enum member's name, for example "UpdateOrInsertNew".
        Return (m_Action.ToString)
    End Function
    ''' <summary>
    ''' Returns a new list on every call with four fixed identifiers in a fixed order, so a caller
    ''' can change it without affecting later calls.
    ''' </summary>
    Function GetCapableConversions() As ArrayList
        Dim ConversionList As New ArrayList
        ConversionList.Add("MSSQL")
        ConversionList.Add("SQLBULK")
        ConversionList.Add("ORCL")
        ConversionList.Add("DBSWITCHER")
        Return ConversionList
    End Function

    ''' <summary>
    ''' Selects whether _BuildConnectString doubles double-quote characters in the extra parameters
    ''' (ForCode) or copies them unchanged (ForInternal).
    ''' </summary>
    Public Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

    ''' <summary>
    ''' Joins the parts with semicolons: "Data Source=" plus the server, then User ID and Password
    ''' only when non-blank after trimming, then the extra parameters. Example: server ORCL1, user
    ''' u1, password p1 and extras "Pooling=false" give "Data Source=ORCL1;User
    ''' ID=u1;Password=p1;Pooling=false". m_DNSName and m_Catalog never appear in the result.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        Dim tempString As String
        'Add data source
        tempString &= "Data Source=" & m_Server

        'Add userid
        If Not m_UserName Is Nothing Then
            If m_UserName.Trim <> "" Then
                tempString &= ";User ID=" & m_UserName
            End If
        End If

        'Add password
        If Not m_Password Is Nothing Then
            If m_Password.Trim <> "" Then
                tempString &= ";Password=" & m_Password
            End If
        End If

        If Not m_OtherConnectStringParams Is Nothing Then
            If m_OtherConnectStringParams.Trim <> "" Then
                If ct = ConnectStringTypes.ForCode Then
                    Dim OtherParams As String
                    ' Each double quote becomes two, the form a quote takes inside a VB string
                    ' literal. For example Extra="x" becomes Extra=""x"".
                    If InStr(m_OtherConnectStringParams, Chr(34)) > 0 Then
                        OtherParams = m_OtherConnectStringParams.Replace(Chr(34), Chr(34) & Chr(34))
                    Else
                        OtherParams = m_OtherConnectStringParams
                    End If
                    tempString &= ";" & OtherParams
                Else
                    tempString &= ";" & m_OtherConnectStringParams
                End If
            End If
        End If
        ' Overwrites m_ConnectString, replacing any masked version left by
        ' BuildViewableConnectString.
        m_ConnectString = tempString
        Return (m_ConnectString)
    End Function
    Function BuildConnectString() As String
        Return (_BuildConnectString(ConnectStringTypes.ForCode))
    End Function


    Function BuildConnectStringInternal() As String
        Return (_BuildConnectString(ConnectStringTypes.ForInternal))
    End Function

    ''' <summary>
    ''' Copies the settings out through ByRef parameters, with m_DNSName returned as sDataSource. It
    ''' returns True on every call.
    ''' </summary>
    Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, _
    ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        'gather all of the connection info into the data object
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
    ''' Replaces all seven values at once and rebuilds the connect string once, where the property
    ''' setters rebuild it per value. It does not flag the document changed and returns True on
    ''' every call.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, _
   ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
        'gather all of the connection info into the data object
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


    'Builds connectstring based on setting for property = ConnectString
    Public Function BuildViewableConnectString() As String
        Dim tempString As String
        Dim PwdString As String
        PwdString = ""
        If Not m_Password Is Nothing Then
            If m_Password.Length > 0 Then
                ' One asterisk per character, spaces included. For example "abc12" becomes
                ' "*****".
                For I As Integer = 0 To m_Password.Length - 1
                    PwdString += "*"
                Next
            End If
        End If

        'Add data source
        tempString &= "Data Source=" & m_Server

        'Add userid
        If Not m_UserName Is Nothing Then
            If m_UserName.Trim <> "" Then
                tempString &= ";User ID=" & m_UserName
            End If
        End If

        'Add password
        If Not m_Password Is Nothing Then
            ' The masked segment appears only when the trimmed password is non-empty, so a
            ' password of three spaces adds no Password part.
            If m_Password.Trim <> "" Then
                tempString &= ";Password=" & PwdString
            End If
        End If

        If Not m_OtherConnectStringParams Is Nothing Then
            If m_OtherConnectStringParams.Trim <> "" Then
                tempString &= ";" & m_OtherConnectStringParams
            End If
        End If
        ' Stores the masked string in m_ConnectString, so reading the ConnectString property
        ' replaces the unmasked value until BuildConnectString runs again.
        m_ConnectString = tempString
        Return (m_ConnectString)
    End Function

    ''' <summary>
    ''' Handles the F4 event with the same position formula as FileStructureChanged and True as the
    ''' first argument. Unlike that method, it reads Container and XDocument without Nothing checks.
    ''' </summary>
    Private Sub ODPNETCRObjectIcon_F4()
        Dim Lx As Integer
        Dim Ly As Integer


        Lx = CInt((Me.Container.Left + Me.Container.Width) / 3)
        Ly = CInt((Me.Container.Top + Me.Container.Height) / 5)
        Me.XDocument.ShowProperties(True, Me, Me.Name, Lx, Ly)


    End Sub
    ''' <summary>
    ''' Same placement as the F4 handler but passes False as the first argument to ShowProperties.
    ''' </summary>
    Private Sub ODPNETCRObjectIcon_Selected()
        Dim Lx As Integer
        Dim Ly As Integer
        Lx = CInt((Me.Container.Left + Me.Container.Width) / 3)
        Ly = CInt((Me.Container.Top + Me.Container.Height) / 5)
        Me.XDocument.ShowProperties(False, Me, Me.Name, Lx, Ly)

    End Sub

    ''' <summary>
    ''' The document's DblClickObjectOpensColumnLayout setting decides the outcome. Either the
    ''' column layout form opens modally with the current roles and is disposed once closed, or the
    ''' F4 property display is shown.
    ''' </summary>
    Private Sub ODPNETCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        Dim oFSF As FileStructureForm
        Dim oRoles As ArrayList

        If Me.XDocument.DblClickObjectOpensColumnLayout Then
            oRoles = Me.XDocument.CurrentRoles
            oFSF = New FileStructureForm(Me, oRoles)
            oFSF.ShowDialog()
            oFSF.Dispose()
            oFSF = Nothing
        Else
            ODPNETCRObjectIcon_F4()
        End If

    End Sub

    ''' <summary>
    ''' Each member maps to the System.Text.Encoding property of the same name in TextEncoding.
    ''' Default is the first member, which TextEncoding returns when no instance matches.
    ''' </summary>
    Public Enum ODPNETEncodingTypes
        [Default]
        ASCII
        BigEndianUnicode
        Unicode
        UTF7
        UTF8
    End Enum
    ''' <summary>
    ''' Yes makes the TableName, Action and GenerateSQL setters and FileStructureChanged regenerate
    ''' m_SQL. No leaves m_SQL to manual editing.
    ''' </summary>
    Public Enum ODPNETSQLGenerate
        Yes
        No
    End Enum
    ''' <summary>
    ''' None is the default for input and reference objects and is an error for outputs. UpdateOnly,
    ''' UpdateOrInsertNew and DeleteOnKeyMatch require a key column, and only the first two involve
    ''' stored procedures.
    ''' </summary>
    Public Enum ODPNETActions
        None
        ClearThenInsert
        InsertOnly
        UpdateOnly
        UpdateOrInsertNew
        DeleteOnKeyMatch
    End Enum
    ''' <summary>
    ''' Initialize sets both pre-DML and post-DML failure actions to AbortJob.
    ''' </summary>
    Public Enum ODPNETPrePostActions
        AbortJob
        ContinueOn
    End Enum

#Region " Public properties "
    ''' <summary>
    ''' Nothing after New() or Clone until a constructor argument or SetExternalMembers supplies a
    ''' connection.
    ''' </summary>
    <Browsable(False)> <XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection
        'Esentially returns the file system handle. For our purposes, this allows us
        'to get at the DB connection if needed.
        Get
            Return MyConnection
        End Get
    End Property

    <Browsable(False)> <XmlIgnore()> Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property
    <Category("Data Settings")> <XmlIgnore()> <Browsable(False)> Public Property ReadAmount() As Long
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal Value As Long)
            m_ReadAmount = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The getter compares references against the static Encoding instances. A later match
    ''' overrides an earlier one, and when nothing matches the property returns its default,
    ''' ODPNETEncodingTypes.Default.
    ''' </summary>
    <Browsable(False)> <XmlIgnore()> Public Property TextEncoding() As ODPNETEncodingTypes
        Get
            If m_Encoding Is System.Text.Encoding.ASCII Then
                TextEncoding = ODPNETEncodingTypes.ASCII
            End If
            If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then
                TextEncoding = ODPNETEncodingTypes.BigEndianUnicode
            End If
            If m_Encoding Is System.Text.Encoding.Default Then
                TextEncoding = ODPNETEncodingTypes.Default
            End If
            If m_Encoding Is System.Text.Encoding.Unicode Then
                TextEncoding = ODPNETEncodingTypes.Unicode
            End If
            If m_Encoding Is System.Text.Encoding.UTF7 Then
                TextEncoding = ODPNETEncodingTypes.UTF7
            End If
            If m_Encoding Is System.Text.Encoding.UTF8 Then
                TextEncoding = ODPNETEncodingTypes.UTF8
            End If
        End Get
        Set(ByVal Value As ODPNETEncodingTypes)
            ' A value outside the six members leaves m_Encoding unchanged but still flags the
            ' document changed.
            If Value = ODPNETEncodingTypes.ASCII Then
                m_Encoding = System.Text.Encoding.ASCII
            End If
            If Value = ODPNETEncodingTypes.BigEndianUnicode Then
                m_Encoding = System.Text.Encoding.BigEndianUnicode
            End If
            If Value = ODPNETEncodingTypes.Default Then
                m_Encoding = System.Text.Encoding.Default
            End If
            If Value = ODPNETEncodingTypes.Unicode Then
                m_Encoding = System.Text.Encoding.Unicode
            End If
            If Value = ODPNETEncodingTypes.UTF7 Then
                m_Encoding = System.Text.Encoding.UTF7
            End If
            If Value = ODPNETEncodingTypes.UTF8 Then
                m_Encoding = System.Text.Encoding.UTF8
            End If
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Accepts any Encoding instance, but only the six that TextEncoding recognises are saved as
    ''' themselves.
    ''' </summary>
    <XmlIgnore()> <Browsable(False)> Public Property Encoding() As System.Text.Encoding
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As System.Text.Encoding)
            m_Encoding = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Stored in m_DNSName. The setter rebuilds the connect string even though m_DNSName is not
    ''' part of it.
    ''' </summary>
    <XmlIgnore()> <Browsable(False)> <Category("Data Settings")> Public Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            m_DNSName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property


    <XmlIgnore()> <Description("Other Connect String Parameters")> <RefreshProperties(RefreshProperties.Repaint)> <NotifyParentProperty(True)> <Category("Data Settings")> Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property


    <Description("Default date format for incoming DateTime type columns. This format should match the either the current Oracle NLS_DATE_FORMAT, or the DateTimeFormatForNLS property below."), Editor(GetType(UITypeDateFormatBuilder), GetType(Drawing.Design.UITypeEditor)), XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Category("Data Settings")> Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), Description("NLS_DATE_FORMAT setting. When this property has a value, an ALTER SESSION is called to automatically set the NLS_DATE_FORMAT.  This format should match the DateTimeFormat property above."), XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property DateTimeFormatForNLS() As String
        Get
            Return m_DateTimeFormatNLS
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormatNLS = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property PreLoadKeysIntoMemory() As Boolean
        Get
            Return m_PreLoadKeys
        End Get
        Set(ByVal Value As Boolean)
            m_PreLoadKeys = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore()> <Category("SQL")> <Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> <RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property SQLOutputFile() As String
        Get
            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            SetDocChanged(True)
        End Set
    End Property

    <NotifyParentProperty(True), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), XmlIgnore(), Category("SQL"), Editor(GetType(UITypePreDMLEditor), GetType(Drawing.Design.UITypeEditor)), RefreshProperties(RefreshProperties.Repaint)> Public Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property


    <XmlIgnore(), Category("SQL"), Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePostDMLEditor), GetType(Drawing.Design.UITypeEditor)), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PreTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PostTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Values above 1 need batch SQL capability when a document is attached.
    ''' </summary>
    <Description("Number of SQL rows to process in a single database transaction set"), XmlIgnore(), Category("Transactional Properties"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            ' Example: setting 500 on a document without the capability shows the message, forces
            ' the value to 1 and does not flag the document changed. Values of 1 or less,
            ' including 0 and negatives, pass unchanged, and with no document any value passes.
            If Value > 1 AndAlso Me.XDocument IsNot Nothing AndAlso Not Me.XDocument.HasBatchSQLCapability Then
                MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "License Manager")
                m_RowsPerTransaction = 1
                Exit Property
            End If
            m_RowsPerTransaction = Value
            SetDocChanged(True)
        End Set
    End Property


    <XmlIgnore(), Browsable(False)> Public Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            ' Length is judged after trimming, but the untrimmed value is stored. For example " ;"
            ' is stored as " ;", "  " becomes "", and ";;" is rejected with a message and leaves
            ' the old value.
            If Value.Trim.Length > 0 Then
                If Value.Trim.Length > 1 Then
                    MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Validation")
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


    <Category("SQL"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), Description("Action to take if PreDML Statement fails")> Public Property OnPreDMLFailure() As ODPNETPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As ODPNETPrePostActions)
            m_OnPreDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property


    <Description("Action to take if PostDML Statement fails"), XmlIgnore(), Category("SQL")> Public Property OnPostDMLFailure() As ODPNETPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As ODPNETPrePostActions)
            m_OnPostDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property


    <Description("Create table statement: used to pre-create an output table prior to running the job"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), Category("SQL"), Editor(GetType(UITypeCreateTableEditor), GetType(Drawing.Design.UITypeEditor))> Public Property CreateTable() As String
        Get
            Return m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            m_CreateTableSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value
            SetDocChanged(True)
        End Set
    End Property
    <XmlIgnore(), Browsable(False)> Public ReadOnly Property GetDropTableStatement() As String
        Get
            ' Returns "DROP TABLE " followed by the table name only when DropTable is set.
            ' Otherwise it returns an empty string, never Nothing.
            If m_DropTable Then
                Return "DROP TABLE " & m_TableName
            End If
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Stored in m_UserName; each change rebuilds the connect string.
    ''' </summary>
    <Description("Username and Password used to connect to the data source"), XmlIgnore(), NotifyParentProperty(True), Category("Data Settings"), RefreshProperties(RefreshProperties.Repaint), Editor(GetType(UITypeUserPassEditor), GetType(Drawing.Design.UITypeEditor))> Public Property SignOn() As String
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
    ''' Kept as entered and hidden from the designer. The ConnectString property shows it only as
    ''' asterisks.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Description("Max seconds to wait for a command to complete"), RefreshProperties(RefreshProperties.Repaint), XmlIgnore(), Category("Data Settings"), NotifyParentProperty(True)> Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Negative values are clamped, so -5 is stored as 0.
            If Value < 0 Then
                Value = 0
            End If
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Category("Data Settings"), Description("Database Table name"), Editor(GetType(UITypeSelectTableEditor), GetType(Drawing.Design.UITypeEditor))> Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            ' The field is set before SQLBuilder(Me) runs, so the regenerated SELECT uses the new
            ' table name.
            m_TableName = Value
            SetDocChanged(True)
            If Me.m_GenerateSQL = ODPNETSQLGenerate.Yes Then
                Dim oFS As SQLBuilder
                oFS = New SQLBuilder(Me)
                m_SQL = oFS.BuildSelectSQLStatement
                oFS = Nothing
            End If

        End Set
    End Property


    <RefreshProperties(RefreshProperties.Repaint), XmlIgnore(), Category("Data Settings"), Description("Database Server name"), NotifyParentProperty(True)> Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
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
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), Category("Data Settings"), Description("Update type used for output data sources only")> Public Property Action() As ODPNETActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As ODPNETActions)
            m_Action = Value
            SetDocChanged(True)
            ' SQL is regenerated after the action changes, on the same field-first order as
            ' TableName.
            If Me.m_GenerateSQL = ODPNETSQLGenerate.Yes Then
                Dim oFS As SQLBuilder
                oFS = New SQLBuilder(Me)
                m_SQL = oFS.BuildSelectSQLStatement
                oFS = Nothing
            End If
        End Set
    End Property

    <Category("SQL"), XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), Description("Should the system attempt to generate the SQL"), NotifyParentProperty(True)> Public Property GenerateSQL() As ODPNETSQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As ODPNETSQLGenerate)
            m_GenerateSQL = Value
            SetDocChanged(True)
            ' Switching to No leaves m_SQL as its last generated text rather than clearing it.
            If Value = ODPNETSQLGenerate.Yes Then
                Dim oFS As SQLBuilder
                oFS = New SQLBuilder(Me)
                m_SQL = oFS.BuildSelectSQLStatement
                oFS = Nothing
            End If
        End Set
    End Property

    <RefreshProperties(RefreshProperties.Repaint), Category("SQL"), NotifyParentProperty(True), Description("SQL Select Statement: used for input data objects"), Editor(GetType(UITypeSQLEditor), GetType(Drawing.Design.UITypeEditor)), XmlIgnore()> Public Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            ' Hand-written SQL is replaced the next time a regenerating setter or
            ' FileStructureChanged runs while GenerateSQL is Yes.
            m_SQL = Value
            SetDocChanged(True)
        End Set
    End Property
    <XmlIgnore(), Browsable(False)> Public Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            m_WHERE = Value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), XmlIgnore()> Public Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            SetDocChanged(True)
        End Set
    End Property
    <XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), Description("Connect String used for this Data Object"), Category("Data Settings"), NotifyParentProperty(True)> Public ReadOnly Property ConnectString() As String
        Get
            ' Reading this property rebuilds the masked string and stores it in m_ConnectString as
            ' a side effect.
            Return BuildViewableConnectString()
        End Get
    End Property

    <Browsable(False), XmlIgnore()> Public Property CacheObj() As CacheObject
        Get
            Return m_CacheObject
        End Get
        Set(ByVal Value As CacheObject)
            m_CacheObject = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), Editor(GetType(UITypeEditorCacheWizard), GetType(Drawing.Design.UITypeEditor)), XmlIgnore(), Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only."), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property Cache() As String
        Get
            ' Display text only; the assigned value is discarded by the empty setter. The text
            ' reports caching as enabled only when the cache is on and Action is
            ' UpdateOrInsertNew.
            If m_CacheObject.Enabled And m_Action = ODPNETActions.UpdateOrInsertNew Then
                Return "Caching Enabled..."
            End If
            Return "Cache Wizard..."
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    <XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), Description("Use Oracle Stored Procedures for batch update statements (faster)"), NotifyParentProperty(True), Category("Stored Procedures")> Public Property UseStoredProcedures() As Boolean
        Get
            Return m_UseStoredProcedures
        End Get
        Set(ByVal Value As Boolean)
            ' Enabling with a blank name generates one, which needs an attached XDocument.
            ' Disabling keeps the existing name.
            m_UseStoredProcedures = Value

            If m_StoredProcedureName Is Nothing Then
                m_StoredProcedureName = ""
            End If
            If Value And m_StoredProcedureName.Trim = "" Then
                m_StoredProcedureName = GenerateStoredProcedureName()
            End If

            SetDocChanged(True)
        End Set
    End Property

    <Description("Oracle Stored Procedure that will be generated automatically for use with batch update statements"), RefreshProperties(RefreshProperties.Repaint), XmlIgnore(), NotifyParentProperty(True), Category("Stored Procedures")> Public Property StoredProcedureName() As String
        Get
            Return m_StoredProcedureName
        End Get
        Set(ByVal Value As String)
            ' No length check happens here; ValidateObject limits the last dot-separated segment
            ' to 30 characters.
            m_StoredProcedureName = Value
            SetDocChanged(True)
        End Set
    End Property

#End Region

End Class

End Namespace
