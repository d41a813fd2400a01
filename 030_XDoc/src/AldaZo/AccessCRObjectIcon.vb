' Holds the settings for one icon in a document that reads from or writes to a database file
' through an OLE DB provider. Each setting is exposed as a property-grid property that marks the
' owning document changed when it is set. Connection setters rebuild the connect string, while
' table, action and generate-SQL changes regenerate the SELECT text through SQLBuilder. For
' persistence, SyncronizeSerializedMembers copies every field into xmlAccessCRObject before a save
' and InitializeSerializedMembers copies the fields back afterwards; Clone depends on this pairing
' for its XML round trip. ValidateObject checks the settings before a run and returns a list of
' warnings and errors.
Imports PelreTo
Imports CRHash.CRHash
Imports PelreTo.PririRia
Imports System.Threading
Imports CRWizard
Imports LanraTor
Imports CRJoin
Imports CRFs.CRStructure
Imports CREvaluator
Imports PelreTo.CRQueue
Imports CREncryption.Encryption


Namespace AldaZo
''' <summary>
''' Two persistence routes exist: ISerializable, through the custom constructor and GetObjectData
''' below, and XML serialization, which Clone uses. In both routes the settings travel inside
''' xmlAccessCRObject, because every property carries XmlIgnore.
''' </summary>
<Serializable()> Public Class AccessCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable
    <System.Xml.Serialization.XmlIgnore()> _
    Public Shadows MyConnection As SmartConnection             'Pointer to the CRCom communications class
    ''' <summary>
    ''' Set by the constructors, SetExternalMembers and WaitTime, and persisted through the sync
    ''' methods. Unlike most settings, changing it does not mark the document changed.
    ''' </summary>
    Private m_ServerWaitTime As Integer                             'Number of seconds the server should wait for data

    'Data Properties
    Private m_ReadAmount As Long                            'Number of records to read
    ''' <summary>
    ''' Held as an Encoding object but persisted as the TextEncoding enum. Only the six encodings
    ''' that TextEncoding maps survive a save and reload.
    ''' </summary>
    Private m_Encoding As System.Text.Encoding              'Text encoding type
    ''' <summary>
    ''' Provider name written after "Provider=" in every connect string. The value set in Initialize
    ''' is also what DataProvider shows until the user changes it.
    ''' </summary>
    Private m_DNSName As String                             'Full DSN name 
    Private m_UserName As String                            'User name to get in
    Private m_Password As String                            'Password for database access
    ''' <summary>
    ''' Only copied to and from xmlAccessCRObject by the two sync methods; nothing else in this
    ''' class reads it.
    ''' </summary>
    Private m_HiddenPassword As String                      'Password for database access
    Private m_TableName As String                           'DataBase Name
    Private m_Catalog As String                             'Database Catalog
    ''' <summary>
    ''' Set through DatabaseFileName and written as the "Data Source=" value of the connect string.
    ''' ValidateObject reports an error when it is Nothing or blank.
    ''' </summary>
    Private m_Server As String                              'Database Server to talk to  
    'Data: DML Statements
    Private m_Action As OLEDBCRObjectIcon.OleDbActions                        'Action to perform
    ''' <summary>
    ''' When Yes, changes to TableName, Action, GenerateSQL and the file structure overwrite m_SQL
    ''' with a freshly built SELECT.
    ''' </summary>
    Private m_GenerateSQL As OLEDBCRObjectIcon.OleDbSQLGenerate             'Should SQL be auto-generated?
    ''' <summary>
    ''' Holds either generated or hand-typed SELECT text. Hand edits last only until the next
    ''' regeneration while m_GenerateSQL is Yes.
    ''' </summary>
    Private m_SQL As String                                 'Actual SQL Statement
    Private m_WHERE As String                               'WHERE statement for the select
    Private m_HAVING As String                              'HAVING condition for the select
    ''' <summary>
    ''' Caches whichever connect string was built last. After the viewable form is read, it holds
    ''' the masked password rather than the real one.
    ''' </summary>
    Private m_ConnectString As String                       'Saved connection string
    Private m_OtherConnectStringParams As String            'Other Connection String parameters
    ''' <summary>
    ''' Its blank state, together with m_PostDML's, decides the inherited DMLExists flag through
    ''' UpdateDMLExists.
    ''' </summary>
    Private m_PreDML As String                              'Pre dml action
    Private m_PostDML As String                             'Post DML action
    ''' <summary>
    ''' Both failure actions default to AbortJob in Initialize.
    ''' </summary>
    Private m_OnPreDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions      'Onpre dml failure action
    Private m_OnPostDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions    'On post dml failure action
    Private m_DateTimeFormat As String                      'Default date time format
    Private m_SQLOutputFile As String                       'Filename to log SQL statments to
    ''' <summary>
    ''' Value in seconds. The CommandTimeout setter clamps negative input to 0, and ValidateObject
    ''' warns when the value is 0.
    ''' </summary>
    Private m_CommandTimeout As Integer                     'Command timeout in seconds
    ''' <summary>
    ''' Defaults to 500. The RowsPerTransaction setter forces 1 when the attached document lacks
    ''' batch SQL capability.
    ''' </summary>
    Private m_RowsPerTransaction As Integer                 'Rows per transactoion
    ''' <summary>
    ''' The AppendSQLWith setter accepts at most one non-blank character; the default is a
    ''' semicolon.
    ''' </summary>
    Private m_AppendSQLWith As String                       'Terminator for append operations ;
    Private m_PreTransactionSQL As String                   'SQL to run before each transaction set
    Private m_PostTransactionSQL As String                  'SQL to run after each transaction set

    'Create Table Statement
    Private m_CreateTableSQL As String                      'Create Table SQL Statement
    ''' <summary>
    ''' When True, GetDropTableStatement yields a DROP TABLE statement for m_TableName.
    ''' </summary>
    Private m_DropTable As Boolean                          'Drops the table before running any SQL

    'Caching Classes
    Private m_CacheObject As CacheObject

    'Extra Serialization
    Public xmlAccessCRObject As xmlAccessCRObjectIcon

    ''' <summary>
    ''' Designer-side constructor. The base constructor attaches the document and container first.
    ''' The connection and wait time are then stored before Initialize sets defaults and hooks the
    ''' F4 and selection events.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDoc.AldaZo.XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn                              'Set the smartConnection
        m_ServerWaitTime = WaitTime
        Initialize()
    End Sub

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor and uses this one when Clone
    ''' deserializes. As a result, defaults and event handlers are in place before
    ''' InitializeSerializedMembers overwrites the settings.
    ''' </summary>
    Public Sub New()
        MyConnection = Nothing                              'Set the smartConnection
        m_ServerWaitTime = 0
        Initialize()
    End Sub

    ''' <summary>
    ''' Clears only the pre/post DML text and resets Action to None, leaving every other setting
    ''' untouched. DMLExists is not recomputed here.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
        m_Action = OLEDBCRObjectIcon.OleDbActions.None
    End Sub

    '==========================================================
    ' Deserialization Constructor
    '   We have to manually define a constructor to override the one
    '       contained in the base class. 
    '==========================================================
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        'Try to de-serialize the IMPORT structure
        Try
            ' Initialize is not run on this path, so the m_ fields keep their type defaults and no
            ' event handlers are attached. The blank object created here is replaced by GetValue
            ' on success or set to Nothing on any failure. It must be non-Nothing before
            ' InitializeSerializedMembers runs, because that method reads it on its first line.
            xmlAccessCRObject = New xmlAccessCRObjectIcon                   'Create a new blank setup object
            xmlAccessCRObject = info.GetValue("xmlAccessCRObject", GetType(xmlAccessCRObjectIcon)) 'Try to de-serialize it
        Catch ex As Exception
            xmlAccessCRObject = Nothing
        End Try

        'Try to de-serialize the IMPORT structure
        Try
            ' Same pattern for the base-class structure, read under its own key, so a failure on
            ' one entry does not block the other.
            xmlCRObjectIconObject = New xmlCRObjectIcon                   'Create a new blank setup object
            xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)) 'Try to de-serialize it
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try
    End Sub

    '==========================================================
    ' GetObjectData Sub
    '   Serializes the class into a stream of data
    '==========================================================
    Public Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Writes the structure as it currently stands. SyncronizeSerializedMembers has to run
        ' first, or older values are saved.
        info.AddValue("xmlAccessCRObject", xmlAccessCRObject)            'Serialize our structure
        Serialize(info, context)                                            'Call the base class's serialize routine to send in the data to be serialized
    End Sub

    '==========================================================
    '   Function        : Clone
    '   Purpose         : Creates a deep copy of this object
    '   Parameters      : None
    '   Description     : Serializes this object and deserializes it back to create
    '                       a deep copy
    Public Function Clone() As AccessCRObjectIcon
        Dim tSerializer As System.Xml.Serialization.XmlSerializer       'Temp serializer to use to clone the object
        Dim tCloneCR As AccessCRObjectIcon                                           'Temp storage for the cloned object
        Dim tStream As System.IO.MemoryStream                           'Temp memory stream to hold the data

        '====================================================================================
        'Serialize down this structure
        '====================================================================================
        Try
            ' The XML serializer honours XmlIgnore, so only public members without it reach the
            ' stream, chiefly xmlAccessCRObject plus whatever the base exposes. That is why the
            ' sync runs before serializing and InitializeSerializedMembers runs on the copy
            ' afterwards.
            tSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AccessCRObjectIcon))
            tStream = New System.IO.MemoryStream

            'Sync-up all the serializable members so they are saved out
            SyncronizeSerializedMembers()

            'Save this down to a temporary stream
            tSerializer.Serialize(tStream, Me)                   'Serialize the data into our stream

            'Re-hydrate the stream into a new file structure area
            tStream.Seek(0, IO.SeekOrigin.Begin)                            'Go back to the beginning of the stream
            ' Deserialize builds the copy through the parameterless constructor. The copy
            ' therefore gets Initialize defaults and event handlers before its fields are restored
            ' on the next line.
            tCloneCR = tSerializer.Deserialize(tStream)
            tCloneCR.InitializeSerializedMembers()

        Catch ex As Exception
            ' Any serialization failure is rethrown to the caller, so no partially built clone is
            ' ever returned.
            Throw ex
        End Try

        ' The returned object is a new instance whose MyConnection is Nothing. Its
        ' m_ServerWaitTime is restored from the stream via xmlAccessCRObject.
        Return tCloneCR
    End Function

    ''' <summary>
    ''' Sets defaults for every setting and runs from both non-deserialization constructors. Values
    ''' restored later by InitializeSerializedMembers replace these defaults.
    ''' </summary>
    Private Sub Initialize()
        m_ReadAmount = 0
        m_Encoding = System.Text.Encoding.Default
        ' Default provider string, shown by DataProvider and used in the connect string until
        ' another provider is chosen.
        m_DNSName = "Microsoft Jet 4.0 OLE DB Provider"
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""

        m_ConnectString = ""
        m_OtherConnectStringParams = ""

        ' Input and reference objects default to no DML action. Any other IOType, as set by the
        ' base at construction time, defaults to InsertOnly. ValidateObject rejects None for
        ' outputs.
        If IOType = CRObjectIcon.IOTypes.PrimaryInput Or IOType = CRObjectIcon.IOTypes.Reference Then
            m_Action = OLEDBCRObjectIcon.OleDbActions.None
        Else
            m_Action = OLEDBCRObjectIcon.OleDbActions.InsertOnly
        End If
        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
        m_OnPostDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob

        m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes
        m_SQL = ""
        m_DateTimeFormat = ""
        m_SQLOutputFile = ""
        ' 1800 seconds is a half-hour limit per command. ValidateObject warns only when the value
        ' reaches 0.
        m_CommandTimeout = 1800
        m_RowsPerTransaction = 500
        m_AppendSQLWith = ";"

        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False

        'Cache Object
        m_CacheObject = New CacheObject

        'Add extra serialization object
        xmlAccessCRObject = New xmlAccessCRObjectIcon

        'Defines the event handlers
        AddHandler MyBase.CRObjectF4, AddressOf AccessCRObjectIcon_F4
        ' Both events open the property view through the handlers below: F4 passes True as the
        ' first ShowProperties argument and selection passes False.
        AddHandler MyBase.CRObjectSelected, AddressOf AccessCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Marks the owning document dirty only when the icon is attached to one; with no document the
    ''' call does nothing.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Me.XDocument Is Nothing = False Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

    '------------------------------------------------
    ' Called when the binary file structure changes
    '------------------------------------------------
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        ' Handles the base FileStructureChange event. It regenerates the SELECT when generation is
        ' on, then refreshes the property view.
        Dim X As Integer
        Dim Y As Integer

        'update the SQL property
        If m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
            Dim SQLb As New SQLBuilder(Me)

            'Now Use a SQL Builder
            m_SQL = SQLb.BuildSelectSQLStatement()

            SQLb = Nothing
            SetDocChanged(True)
        End If

        ' Any error while showing properties is swallowed, so a structure change never fails on
        ' the display step.
        Try
            If Me.Container Is Nothing = False Then
                ' The window sits at a third of the container's right edge and a fifth of its
                ' bottom edge. For example, Left 90 and Width 210 give X = 100, and Top 40 and
                ' Height 60 give Y = 20. The division yields a Double that is rounded to Integer
                ' on assignment.
                X = (Me.Container.Left + Me.Container.Width) / 3
                Y = (Me.Container.Top + Me.Container.Height) / 5
                Me.XDocument.ShowProperties(False, Me, Me.Name, X, Y)
            End If
        Catch ex As Exception

        End Try
    End Sub

    '_________________________________________________________
    ' Member Variables
    ' ********************************

    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDoc.AldaZo.XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
        ' The base overload restores the document, container and image lists. This overload then
        ' adds the connection and wait time, which XML persistence does not carry, and recomputes
        ' DMLExists from the restored DML text.
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime

        '   Add in the DMLExists routine
        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' Sets the inherited DMLExists flag to True when either PreDML or PostDML holds non-blank
    ''' text. For example, PreDML of three spaces with PostDML "DELETE FROM T" gives True, while
    ''' Nothing or blank in both gives False. The PreDML and PostDML setters do not call this, so it
    ''' must be called separately.
    ''' </summary>
    Public Sub UpdateDMLExists()

        DMLExists = False
        If m_PreDML Is Nothing = False Then
            If m_PreDML.Trim = "" = False Then
                DMLExists = True
            End If
        End If

        If m_PostDML Is Nothing = False Then
            If m_PostDML.Trim = "" = False Then
                DMLExists = True
            End If
        End If

    End Sub

    '==========================================================
    ' Function:     SynronizeSerializedMembers
    ' Purpose:      Causes the data structures' internal member
    '               variables to be saved to the corresponding
    '               serialization structure's member variables.
    '                   This is required for situations where
    '                   the serialization structure needs to
    '                   expose writable properties internally.
    '   This must be called prior to serializing this object instance.
    '==========================================================
    Public Overrides Sub SyncronizeSerializedMembers()
        ' Copies every setting into the persistence structure field by field. A setting added to
        ' this class needs a matching line here and in InitializeSerializedMembers, or it is lost
        ' on save and clone.
        xmlAccessCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlAccessCRObject.m_ReadAmount = m_ReadAmount
        ' The encoding is stored as the enum returned by TextEncoding, not as the Encoding object
        ' itself.
        xmlAccessCRObject.m_OleDbEncoding = TextEncoding
        xmlAccessCRObject.m_DNSName = m_DNSName
        xmlAccessCRObject.m_UserName = m_UserName
        xmlAccessCRObject.m_Password = m_Password
        xmlAccessCRObject.m_HiddenPassword = m_HiddenPassword
        xmlAccessCRObject.m_TableName = m_TableName
        xmlAccessCRObject.m_Server = m_Server
        xmlAccessCRObject.m_Catalog = m_Catalog
        xmlAccessCRObject.m_Action = m_Action
        xmlAccessCRObject.m_GenerateSQL = m_GenerateSQL
        xmlAccessCRObject.m_SQL = m_SQL
        xmlAccessCRObject.m_WHERE = m_WHERE
        xmlAccessCRObject.m_HAVING = m_HAVING
        xmlAccessCRObject.m_ConnectString = m_ConnectString
        xmlAccessCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlAccessCRObject.m_PreDML = m_PreDML
        xmlAccessCRObject.m_PostDML = m_PostDML
        xmlAccessCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlAccessCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlAccessCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlAccessCRObject.m_SQLOutputFile = m_SQLOutputFile
        xmlAccessCRObject.m_CommandTimeout = m_CommandTimeout
        xmlAccessCRObject.m_RowsPerTransaction = m_RowsPerTransaction
        xmlAccessCRObject.m_AppendSQLWith = m_AppendSQLWith

        'PreTransactionSQL Statements
        xmlAccessCRObject.m_PreTransactionSQL = m_PreTransactionSQL
        xmlAccessCRObject.m_PostTransactionSQL = m_PostTransactionSQL

        'Create a table statement stuff
        xmlAccessCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlAccessCRObject.m_DropTable = m_DropTable

        'Store the cache object
        xmlAccessCRObject.m_CacheObject = m_CacheObject

        'Call the base clase saver
        MyBase.SyncronizeSerializedMembers()
    End Sub

    '==========================================================
    ' Function:     InitializeSerializedMembers
    ' Purpose:      Causes the serialization structure's member
    '               variables to be saved to instance's 
    '               assocaited member variables.
    '                   This must be used for objects which expose
    '                   writable properties that intrinsically alter
    '                   internal member variables.  IOW, you will
    '                   need to run this when property X affects
    '                   member variable Y because you won't be using
    '                   the methods to set property X. You will be
    '                   setting its' associated member variable directly.
    '   This must be called immediately after this object is deserialized.
    '==========================================================
    Public Overrides Sub InitializeSerializedMembers()
        ' Reverse of SyncronizeSerializedMembers. It reads xmlAccessCRObject on its first line, so
        ' the structure must be non-Nothing when this runs.
        m_ServerWaitTime = xmlAccessCRObject.m_ServerWaitTime
        m_ReadAmount = xmlAccessCRObject.m_ReadAmount
        ' Going through the TextEncoding setter maps the enum back to an Encoding object. It also
        ' calls SetDocChanged(True), so restoring an attached icon marks its document changed.
        Me.TextEncoding = xmlAccessCRObject.m_OleDbEncoding
        m_DNSName = xmlAccessCRObject.m_DNSName
        m_UserName = xmlAccessCRObject.m_UserName
        m_Password = xmlAccessCRObject.m_Password
        m_HiddenPassword = xmlAccessCRObject.m_HiddenPassword
        m_TableName = xmlAccessCRObject.m_TableName
        m_Server = xmlAccessCRObject.m_Server
        m_Catalog = xmlAccessCRObject.m_Catalog
        m_Action = xmlAccessCRObject.m_Action
        m_GenerateSQL = xmlAccessCRObject.m_GenerateSQL
        m_SQL = xmlAccessCRObject.m_SQL
        m_WHERE = xmlAccessCRObject.m_WHERE
        m_HAVING = xmlAccessCRObject.m_HAVING
        m_ConnectString = xmlAccessCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlAccessCRObject.m_OtherConnectStringParams
        m_PreDML = xmlAccessCRObject.m_PreDML
        m_PostDML = xmlAccessCRObject.m_PostDML
        m_OnPreDMLFailure = xmlAccessCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlAccessCRObject.m_OnPostDMLFailure
        m_DateTimeFormat = xmlAccessCRObject.m_DateTimeFormat
        m_SQLOutputFile = xmlAccessCRObject.m_SQLOutputFile
        m_CommandTimeout = xmlAccessCRObject.m_CommandTimeout
        m_RowsPerTransaction = xmlAccessCRObject.m_RowsPerTransaction
        m_AppendSQLWith = xmlAccessCRObject.m_AppendSQLWith

        'PreTransactionSQL Statements
        m_PreTransactionSQL = xmlAccessCRObject.m_PreTransactionSQL
        m_PostTransactionSQL = xmlAccessCRObject.m_PostTransactionSQL

        'Create a table statement
        m_CreateTableSQL = xmlAccessCRObject.m_CreateTableSQL
        m_DropTable = xmlAccessCRObject.m_DropTable

        'Get the cache object
        m_CacheObject = xmlAccessCRObject.m_CacheObject
        ' A stream without a cache entry yields Nothing, which is replaced so the Cache getter has
        ' an object to read.
        If m_CacheObject Is Nothing Then m_CacheObject = New CacheObject

        'Call the base clase initializer
        MyBase.InitializeSerializedMembers()
    End Sub

    '_______________________________________________________
    '   Class Level Functions
    '_______________________________________________________
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        ' Collects ValidationWarningClass entries. IsOutput enables the action, key and write-flag
        ' checks, while the remaining checks run for every object. Each entry names the object as
        ' "Name (Alias)" with the type "Access".
        Dim RetArray As New ArrayList
        Dim tCol As CRFs.CRStructure.FileStructure              'Used to access the ColumnLayout property
        Dim ValidationEntry As ValidationWarningClass           'Temp storage for validation error
        Dim foundKey As Boolean                                 'used to determine if a key has been set
        Dim hasNoColsToWrite As Boolean


        'Is this Object specified properly
        'Server property is valid if no database server is defined 
        'and all required database properties are set (if required)
        If IsOutput = True Then
            ' An output whose Action is None has nothing to write, so this is reported as an error
            ' rather than a warning.
            If m_Action = OLEDBCRObjectIcon.OleDbActions.None Then
                ValidationEntry = New ValidationWarningClass
                ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                ValidationEntry.ObjectType = "Access"
                ValidationEntry.Comment = "Output objects require the Action property to be set to something other than None"
                RetArray.Add(ValidationEntry)
            End If
        End If

        'Check for analyzing a column layout if no columns are specified to be selected 
        If MyBase.ColumnLayout Is Nothing = True OrElse MyBase.ColumnLayout.Count = 0 Then
            ValidationEntry = New ValidationWarningClass
            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Warning
            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
            ValidationEntry.ObjectType = "Access"
            ValidationEntry.Comment = "No columns are defined for this object in the ColumnLayout property"
            RetArray.Add(ValidationEntry)
        End If

        ' m_Server holds the DatabaseFileName value, so this message covers a missing database
        ' file path. Nothing and blank both produce the same error.
        If m_Server Is Nothing = False Then
            If m_Server.Trim = "" Then
                ValidationEntry = New ValidationWarningClass
                ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                ValidationEntry.ObjectType = "Access"
                ValidationEntry.Comment = "No Server name has been defined in the Server property"
                RetArray.Add(ValidationEntry)
            End If
        Else
            ValidationEntry = New ValidationWarningClass
            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
            ValidationEntry.ObjectType = "Access"
            ValidationEntry.Comment = "No Server name has been defined in the Server property"
            RetArray.Add(ValidationEntry)
        End If

        ' Nothing and blank table names produce the same error through the two branches.
        If m_TableName Is Nothing = False Then
            If m_TableName.Trim = "" Then
                ValidationEntry = New ValidationWarningClass
                ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                ValidationEntry.ObjectType = "Access"
                ValidationEntry.Comment = "No Table name has been defined"
                RetArray.Add(ValidationEntry)
            End If
        Else
            ValidationEntry = New ValidationWarningClass
            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
            ValidationEntry.ObjectType = "Access"
            ValidationEntry.Comment = "No Table name has been defined"
            RetArray.Add(ValidationEntry)
        End If

        ' Blank alias and blank name are both errors. Whitespace-only text counts as blank because
        ' of Trim.
        If [Alias].Trim = "" Then
            ValidationEntry = New ValidationWarningClass
            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
            ValidationEntry.ObjectType = "Access"
            ValidationEntry.Comment = "Alias cannot be null"
            RetArray.Add(ValidationEntry)
        End If

        If Name.Trim = "" Then
            ValidationEntry = New ValidationWarningClass
            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
            ValidationEntry.ObjectType = "Access"
            ValidationEntry.Comment = "Object Name property cannot be null"
            RetArray.Add(ValidationEntry)
        End If

        ' The provider name goes after "Provider=" in the connect string, so a blank one is an
        ' error.
        If m_DNSName Is Nothing = False Then
            If m_DNSName.Trim = "" Then
                ValidationEntry = New ValidationWarningClass
                ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
                ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                ValidationEntry.ObjectType = "Access"
                ValidationEntry.Comment = "No Data Provider name has been specified"
                RetArray.Add(ValidationEntry)
            End If
        Else
            ValidationEntry = New ValidationWarningClass
            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
            ValidationEntry.ObjectType = "Access"
            ValidationEntry.Comment = "No Data Provider name has been specified"
            RetArray.Add(ValidationEntry)
        End If

        Try
            ' The CommandTimeout setter clamps negatives to 0, so entering -10 also ends up
            ' triggering this warning.
            If m_CommandTimeout = 0 Then
                ValidationEntry = New ValidationWarningClass
                ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.[Warning]
                ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                ValidationEntry.ObjectType = "Access"
                ValidationEntry.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                RetArray.Add(ValidationEntry)
            End If
        Catch ex As Exception

        End Try

        'Check action to see if a Key Column in ColumnLayout is nessecary
        Try
            If IsOutput = True Then
                ' Only updates, upserts and key-matched deletes require a key column in the
                ' layout. InsertOnly and the other actions skip this check.
                If m_Action = OLEDBCRObjectIcon.OleDbActions.UpdateOnly Or m_Action = OLEDBCRObjectIcon.OleDbActions.UpdateOrInsertNew Or m_Action = OLEDBCRObjectIcon.OleDbActions.DeleteOnKeyMatch Then
                    foundKey = False
                    ' If ColumnLayout is Nothing no key is found and the key error is added.
                    If MyBase.ColumnLayout IsNot Nothing Then
                        ' Stops at the first column with IsKey set, since one key column is
                        ' enough.
                        For Each tCol In MyBase.ColumnLayout
                            If tCol.IsKey = True Then
                                foundKey = True
                                Exit For
                            End If
                        Next
                    End If
                    If foundKey = False Then
                        ValidationEntry = New ValidationWarningClass
                        ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
                        ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                        ValidationEntry.ObjectType = "Access"
                        ValidationEntry.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                        RetArray.Add(ValidationEntry)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If IsOutput = True Then
                    ' Starts as True and is cleared by any column whose ShouldWrite is set. For
                    ' example, three columns all with ShouldWrite False leave it True and produce
                    ' the error.
                    hasNoColsToWrite = True
                    If MyBase.ColumnLayout Is Nothing = False Then
                        For Each tCol In MyBase.ColumnLayout
                            If tCol.ShouldWrite = True Then
                                hasNoColsToWrite = False
                            End If
                        Next

                        If hasNoColsToWrite = True Then
                            ValidationEntry = New ValidationWarningClass
                            ValidationEntry.WarningType = ValidationWarningClass.WarningTypes.Error
                            ValidationEntry.ObjectName = Name & " (" & [Alias] & ")"
                            ValidationEntry.ObjectType = "Access"
                            ValidationEntry.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            RetArray.Add(ValidationEntry)
                        End If
                    End If
            End If
        Catch ex As Exception
            
        End Try

        ' An empty result is returned as Nothing, so callers must test for Nothing rather than for
        ' Count = 0.
        If RetArray.Count = 0 Then RetArray = Nothing
        Return RetArray
    End Function


    ''' <summary>
    ''' Returns the enum member name of the current action, for example "InsertOnly".
    ''' </summary>
    Public Function GetActionAsString() As String
        Return m_Action.ToString
    End Function

    ''' <summary>
    ''' Hands back the stored settings through the ByRef arguments, including the real password. The
    ''' result is always True.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        sTblName = m_TableName
        sDataSource = m_DNSName
        sUser = m_UserName
        sPwd = m_Password
        sCatalog = m_Catalog            'Get the catalog
        sOtherParams = m_OtherConnectStringParams
        sServer = m_Server              'Get the other server name property
        Return True
    End Function

    ''' <summary>
    ''' Replaces all seven settings at once and rebuilds m_ConnectString in its code form. It always
    ''' returns True, and the values are not checked.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
        m_TableName = sTblName
        m_DNSName = sDataSource
        m_UserName = sUser
        m_Password = sPwd
        m_Catalog = sCatalog    'Set the catalog 
        m_OtherConnectStringParams = sOtherParams
        m_Server = sServer      'Set the other server name property

        'build connection string
        BuildConnectString()
        Return True
    End Function

    ''' <summary>
    ''' Builds "Provider=...;Data Source=..." and appends User ID, Password, Initial Catalog and the
    ''' extra parameters only when each is non-blank. Provider and Data Source are always written,
    ''' even when empty. For example, provider P, server C:\a.mdb, user admin, blank password and
    ''' catalog, and extra "Mode=Read" give "Provider=P;Data Source=C:\a.mdb;User
    ''' ID=admin;Mode=Read". Values are appended untrimmed; Trim is used only for the blank test.
    ''' </summary>
    Private Function _BuildConnectString(ByVal ct As OLEDBCRObjectIcon.ConnectStringTypes) As String
        'Build the connect string for this DB table
        Dim tConnString As String                   'Temp storage for the connect string
        tConnString = "Provider=" & m_DNSName
        tConnString = tConnString & ";Data Source=" & m_Server
        If m_UserName Is Nothing = False Then
            If m_UserName.Trim = "" = False Then
                tConnString = tConnString & ";User ID=" & m_UserName
            End If
        End If

        If m_Password Is Nothing = False Then
            If m_Password.Trim = "" = False Then
                tConnString = tConnString & ";Password=" & m_Password
            End If
        End If

        If m_Catalog Is Nothing = False Then
            If Trim(m_Catalog) = "" = False Then
                tConnString = tConnString & ";Initial Catalog=" & m_Catalog
            End If
        End If

        If m_OtherConnectStringParams Is Nothing = False Then
            If (Trim(m_OtherConnectStringParams) = "") = False Then
                'Check if we are run as code or for internal usage
                If ct = OLEDBCRObjectIcon.ConnectStringTypes.ForCode Then
                    'Going to be run as code, escape any illegal values
                    Dim tmp As String               'Used for extra escaping needed
                    ' For the code form, each double quote in the extra parameters is doubled,
                    ' matching VB string-literal quoting. For example, Extended Properties="x"
                    ' becomes Extended Properties=""x"". The other parts are appended without
                    ' escaping.
                    If InStr(m_OtherConnectStringParams, """") > 0 Then
                        tmp = m_OtherConnectStringParams.Replace("""", """""")
                    Else
                        tmp = m_OtherConnectStringParams
                    End If

                    tConnString = tConnString & ";" & tmp
                Else
                    'not running as code, no escaping needed
                    tConnString = tConnString & ";" & m_OtherConnectStringParams
                End If
            End If
        End If
        ' The result overwrites the cached m_ConnectString on every call, whichever form is being
        ' built.
        m_ConnectString = tConnString                                   'Save for later, if needed
        Return m_ConnectString

    End Function

    ''' <summary>
    ''' Code form, with quotes in the extra parameters doubled. The connection setters and
    ''' SetConnectionInfo rebuild this form.
    ''' </summary>
    Public Function BuildConnectString() As String
        'Build the connect string for this DB table
        Return _BuildConnectString(OLEDBCRObjectIcon.ConnectStringTypes.ForCode)

    End Function

    '==========================================================
    ' Function      : BuildConnectStringInternal
    ' Purpose       : Returns a full connect string for
    '                   Internal Usage (NOT for code usage)
    '==========================================================
    Public Function BuildConnectStringInternal() As String
        'Build the connect string for this DB table
        Return _BuildConnectString(OLEDBCRObjectIcon.ConnectStringTypes.ForInternal)

    End Function

    ''' <summary>
    ''' Produces the same layout as _BuildConnectString without quote escaping, but replaces the
    ''' password with one asterisk per character. For example, a four-character password becomes
    ''' "****". The ConnectString property returns this form.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        'Returns a CORRECT connect string that has password information hidden
        Dim Emask As String = ""
        ' A password made only of spaces still gets a mask, but the blank test below leaves the
        ' Password part out anyway.
        If m_Password Is Nothing = False AndAlso m_Password.Length > 0 Then
            For x As Integer = 0 To m_Password.Length - 1
                Emask = Emask & "*"
            Next
        End If

        'Build the connect string for this DB table
        Dim tConnString As String                   'Temp storage for the connect string
        tConnString = "Provider=" & m_DNSName
        tConnString = tConnString & ";Data Source=" & m_Server
        If m_UserName Is Nothing = False Then
            If m_UserName.Trim = "" = False Then
                tConnString = tConnString & ";User ID=" & m_UserName
            End If
        End If

        If m_Password Is Nothing = False Then
            If m_Password.Trim = "" = False Then
                tConnString = tConnString & ";Password=" & Emask
            End If
        End If

        If m_Catalog Is Nothing = False Then
            If Trim(m_Catalog) = "" = False Then
                tConnString = tConnString & ";Initial Catalog=" & m_Catalog
            End If
        End If

        If m_OtherConnectStringParams Is Nothing = False Then
            If (Trim(m_OtherConnectStringParams) = "") = False Then
                tConnString = tConnString & ";" & m_OtherConnectStringParams
            End If
        End If
        ' This also overwrites m_ConnectString, so after the ConnectString property is read the
        ' cached string holds the masked password.
        m_ConnectString = tConnString                                   'Save for later, if needed
        Return m_ConnectString

    End Function

    ''' <summary>
    ''' Opens the property view with True as the first argument and is also reached by double-click.
    ''' The position math matches FileStructureChanged, but unlike that method, errors here reach
    ''' the caller.
    ''' </summary>
    Private Sub AccessCRObjectIcon_F4()
        Dim X As Integer
        Dim Y As Integer

        X = (Me.Container.Left + Me.Container.Width) / 3
        Y = (Me.Container.Top + Me.Container.Height) / 5
        Me.XDocument.ShowProperties(True, Me, Me.Name, X, Y)
    End Sub

    ''' <summary>
    ''' Runs on selection with False as the first argument, so selection and F4 differ only in that
    ''' flag.
    ''' </summary>
    Private Sub AccessCRObjectIcon_Selected()
        Dim X As Integer
        Dim Y As Integer

        X = (Me.Container.Left + Me.Container.Width) / 3
        Y = (Me.Container.Top + Me.Container.Height) / 5
        Me.XDocument.ShowProperties(False, Me, Me.Name, X, Y)
    End Sub

    ''' <summary>
    ''' Routes double-click to the F4 handler so both gestures behave the same.
    ''' </summary>
    Private Sub AccessCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        AccessCRObjectIcon_F4()
    End Sub

    '==========================================================
    ' PelreTo Communication object property
    ' Notes:            Defines the PelreTo Communication object property
    '                   to this then deligates send/receive messages and
    '                   such to this item
    '==========================================================
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Connection() As SmartConnection
        Get
            ' Returns the shadowed field set by the constructor or SetExternalMembers; it is
            ' hidden from both the grid and XML.
            Return MyConnection
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> _
    Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime                         'Return the wait time
        End Get
        Set(ByVal Value As Integer)
            ' Setting the wait time does not flag the document as changed.
            m_ServerWaitTime = Value                       'Set the wait time
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Data Settings")> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property ReadAmount() As Long
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal Value As Long)
            ' Persisted through the sync methods; changing it flags the document.
            m_ReadAmount = Value
            SetDocChanged(True)
        End Set
    End Property


    '==========================================================
    ' Member Variables
    ' ********************************

    <System.ComponentModel.Browsable(True)> _
   <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("Data Settings")> _
    <System.ComponentModel.Description("Sets the type of Text Encoding to use")> _
    Public Property TextEncoding() As OLEDBCRObjectIcon.OleDbEncodingTypes
        'Returns the ASCII or NON-ASCII encodings
        Get
            ' The getter compares object identity with the shared Encoding instances. An Encoding
            ' assigned through the Encoding property that is none of these six matches no branch,
            ' so the getter returns the enum's zero value.
            If m_Encoding Is System.Text.Encoding.ASCII Then Return OLEDBCRObjectIcon.OleDbEncodingTypes.ASCII
            If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then Return OLEDBCRObjectIcon.OleDbEncodingTypes.BigEndianUnicode
            If m_Encoding Is System.Text.Encoding.Default Then Return OLEDBCRObjectIcon.OleDbEncodingTypes.Default
            If m_Encoding Is System.Text.Encoding.Unicode Then Return OLEDBCRObjectIcon.OleDbEncodingTypes.Unicode
            If m_Encoding Is System.Text.Encoding.UTF7 Then Return OLEDBCRObjectIcon.OleDbEncodingTypes.UTF7
            If m_Encoding Is System.Text.Encoding.UTF8 Then Return OLEDBCRObjectIcon.OleDbEncodingTypes.UTF8
        End Get
        Set(ByVal Value As OLEDBCRObjectIcon.OleDbEncodingTypes)
            'Sets the member variable to a new encoding type
            If Value = OLEDBCRObjectIcon.OleDbEncodingTypes.ASCII Then m_Encoding = System.Text.Encoding.ASCII
            ' Each enum value selects the matching shared instance, so the getter's identity test
            ' finds it again. A value outside the six leaves m_Encoding unchanged but still marks
            ' the document changed.
            If Value = OLEDBCRObjectIcon.OleDbEncodingTypes.BigEndianUnicode Then m_Encoding = System.Text.Encoding.BigEndianUnicode
            If Value = OLEDBCRObjectIcon.OleDbEncodingTypes.Default Then m_Encoding = System.Text.Encoding.Default
            If Value = OLEDBCRObjectIcon.OleDbEncodingTypes.Unicode Then m_Encoding = System.Text.Encoding.Unicode
            If Value = OLEDBCRObjectIcon.OleDbEncodingTypes.UTF7 Then m_Encoding = System.Text.Encoding.UTF7
            If Value = OLEDBCRObjectIcon.OleDbEncodingTypes.UTF8 Then m_Encoding = System.Text.Encoding.UTF8
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Encoding() As System.Text.Encoding
        'Retruns the member variable
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As System.Text.Encoding)
            ' Accepts any Encoding object, but only the six known instances round-trip through
            ' TextEncoding and the sync methods.
            m_Encoding = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Editor(GetType(UITypeSelectDSNEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Description("Data Provider to use for this data source")> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            ' Changing the provider rebuilds the cached connect string immediately.
            m_DNSName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("SQL")> _
    <System.ComponentModel.Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
    Public Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            ' Changing the DML text does not refresh DMLExists; that happens only in
            ' UpdateDMLExists.
            m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("SQL")> _
    <System.ComponentModel.Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
    Public Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            ' Same rule as PreDML: DMLExists stays as it was until UpdateDMLExists runs.
            m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     <System.Xml.Serialization.XmlIgnore()> _
    Public Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal value As String)
            ' Stored, persisted and hidden from the grid; no checking is done here.
            m_PreTransactionSQL = value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     <System.Xml.Serialization.XmlIgnore()> _
    Public Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal value As String)
            m_PostTransactionSQL = value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("SQL")> _
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Description("Action to take if PreDML Statement fails")> _
    Public Property OnPreDMLFailure() As OLEDBCRObjectIcon.OleDbPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As OLEDBCRObjectIcon.OleDbPrePostActions)
            ' Stored as given and persisted through the sync methods.
            m_OnPreDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("SQL")> _
    <System.ComponentModel.Description("Action to take if PostDML Statement fails")> _
    Public Property OnPostDMLFailure() As OLEDBCRObjectIcon.OleDbPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As OLEDBCRObjectIcon.OleDbPrePostActions)
            m_OnPostDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("SQL")> _
    <System.ComponentModel.Description("Create table statement: used to pre-create an output table prior to running the job")> _
    Public Property CreateTable() As String
        Get
            Return m_CreateTableSQL
        End Get
        Set(ByVal value As String)
            ' Stored as given; no SQL is built or checked here.
            m_CreateTableSQL = value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     <System.Xml.Serialization.XmlIgnore()> _
    Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal value As Boolean)
            m_DropTable = value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property GetDropTableStatement() As String
        Get
            ' For example, table name Orders gives "DROP TABLE Orders", with the name inserted as
            ' is. When m_DropTable is False, the result is an empty string.
            If m_DropTable = True Then
                Return "DROP TABLE " & m_TableName
            End If
            Return ""
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Description("Username and Password used to connect to the data source")> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property SignOn() As String
        Get
            ' Despite the description, this property reads and writes only the user name; the
            ' password is set separately through Password.
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
     <System.ComponentModel.Category("Data Settings")> _
     <System.ComponentModel.Description("Max seconds to wait for a command to complete")> _
     Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Negative values become 0, so -30 is stored as 0, which ValidateObject then warns
            ' about.
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            ' The password is stored as given and placed unmasked in the code-form connect string
            ' rebuilt on the next line.
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Description("Database Table name")> _
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("Data Settings")> _
    <System.ComponentModel.Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            ' The document is flagged before the SELECT is rebuilt, and the rebuild happens only
            ' while generation is Yes.
            m_TableName = Value
            SetDocChanged(True)
            If m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                'Now Use a SQL Builder
                Dim SQLb As New SQLBuilder(Me)
                m_SQL = SQLb.BuildSelectSQLStatement()
                SQLb = Nothing
            End If
        End Set
    End Property


    <System.ComponentModel.Category("Data Settings")> _
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Description("Full path and filename to the MS Access Database")> _
    <System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DatabaseFileName() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            ' The file path becomes the Data Source value of the connect string, and the
            ' validation check on m_Server applies to it.
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings")> _
    <System.ComponentModel.Description("Other Connect String Parameters")> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            ' Double quotes in this text are doubled only in the code form of the connect string,
            ' not in the internal or viewable forms.
            m_OtherConnectStringParams = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Category("Data Settings")> _
    <System.ComponentModel.Description("Connect String used for this Data Object")> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property ConnectString() As String        'Points at the connectstring
        Get
            ' Always returns the masked form and, as a side effect, replaces m_ConnectString with
            ' that form.
            Return Me.BuildViewableConnectString
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Catalog() As String
        Get
            Return m_Catalog
        End Get
        Set(ByVal Value As String)
            m_Catalog = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Description("Update type used for output data sources only")> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property Action() As OLEDBCRObjectIcon.OleDbActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As OLEDBCRObjectIcon.OleDbActions)
            ' Changing the action also regenerates the SELECT when generation is on, just as
            ' TableName does.
            m_Action = Value
            SetDocChanged(True)
            If m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                'Now Use a SQL Builder
                Dim SQLb As New SQLBuilder(Me)
                m_SQL = SQLb.BuildSelectSQLStatement()
                SQLb = Nothing
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Should the system attempt to generate the SQL")> _
   <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("SQL")> _
   Public Property GenerateSQL() As OLEDBCRObjectIcon.OleDbSQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As OLEDBCRObjectIcon.OleDbSQLGenerate)
            'Assign the value
            m_GenerateSQL = Value
            SetDocChanged(True)
            ' Switching to Yes rebuilds the SELECT at once and discards hand edits. Switching to
            ' No keeps the last text so it can be edited.
            If Value = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                'Now Use a SQL Builder
                Dim SQLb As New SQLBuilder(Me)
                m_SQL = SQLb.BuildSelectSQLStatement()
                SQLb = Nothing
            End If
        End Set
    End Property

    <System.ComponentModel.Description("SQL Select Statement: used for input data objects")> _
    <System.ComponentModel.Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
   <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("SQL")> _
    Public Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            ' A hand edit is kept only until the next regeneration while GenerateSQL is Yes.
            m_SQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     <System.Xml.Serialization.XmlIgnore()> _
    Public Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            ' Hidden from the grid but persisted with the rest of the settings; HavingClause
            ' follows the same pattern.
            m_WHERE = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     <System.Xml.Serialization.XmlIgnore()> _
    Public Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Description("Default date format for incoming DateTime type columns")> _
    <System.ComponentModel.Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
   <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            ' Stored as given; the format is not checked here.
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> _
    <System.ComponentModel.Category("SQL")> _
            Public Property SQLOutputFile() As String
        Get
            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            SetDocChanged(True)
        End Set
    End Property
    <System.ComponentModel.Description("Number of SQL rows to process in a single database transaction set")> _
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("Transactional Properties")> _
     Public Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal value As Integer)
            ' Values above 1 require batch SQL capability on the attached document. Without it, a
            ' message box appears and 1 is stored without flagging the document changed. With no
            ' document attached, any value is accepted, for example 500 stays 500. Values of 1 or
            ' less are always stored as given.
            If value > 1 AndAlso Me.XDocument IsNot Nothing AndAlso Me.XDocument.HasBatchSQLCapability = False Then
                MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation, "License Manager")
                m_RowsPerTransaction = 1
            Else
                m_RowsPerTransaction = value
                SetDocChanged(True)
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("SQL")> _
    <System.ComponentModel.Description("Character to append to the end of all SQL Statements when using batch transactions")> _
    Public Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            ' The length test uses the trimmed text, but the untrimmed value is stored. For
            ' example, " ; " trims to one character and is stored with its spaces, "ab" shows a
            ' message and keeps the old value, and blank input stores an empty string.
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

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property UseStoredProcedures() As Boolean
        Get
            ' Always reports False, and the setter ignores any value it is given.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            Exit Property
        End Set
    End Property

    '==========================================================
    ' Caching Objects
    '==========================================================
    <System.ComponentModel.Browsable(False)> _
      <System.Xml.Serialization.XmlIgnore()> _
    Public Property CacheObj() As CacheObject
        Get
            Return m_CacheObject
        End Get
        Set(ByVal Value As CacheObject)
            ' Replacing the cache object marks the document changed; the new object is persisted
            ' through the sync methods.
            m_CacheObject = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.NotifyParentProperty(True), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only.")> _
    <System.ComponentModel.Editor(GetType(UITypeEditorCacheWizard), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property Cache() As String
        Get
            ' Only a display string for the grid. It reads "Caching Enabled..." only when the
            ' cache is enabled and the action is UpdateOrInsertNew, and "Cache Wizard..."
            ' otherwise. The setter discards input.
            If m_CacheObject.Enabled = True And m_Action = OLEDBCRObjectIcon.OleDbActions.UpdateOrInsertNew Then
                Return "Caching Enabled..."
            Else
                Return "Cache Wizard..."
            End If
        End Get
        Set(ByVal Value As String)
            Exit Property
        End Set
    End Property

End Class
End Namespace
