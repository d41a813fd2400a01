' Keeps a canvas icon that holds a batch of SQL statements, the connection settings they run
' against, and when the job should run them: before the job, after it, or within a sequence. Each
' setting lives in two places. The m_ fields are edited through the property grid, and the
' xmlRunSQL mirror is what gets serialized. SyncronizeSerializedMembers copies the fields into the
' mirror before saving or cloning. InitializeSerializedMembers copies them back after loading.
' Connect strings are not built here: a temporary icon of the matching source type is filled with
' the connection fields and asked to build the string, and the result is cached in
' m_ConnectString.
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports PelreTo
Imports System.Runtime.Serialization
Imports XDoc.AldaZo

Namespace AldaZo

''' <summary>
''' Serializable through ISerializable for binary streams and through XmlSerializer in Clone. In
''' both paths the persisted state travels inside xmlRunSQL, because every property that carries
''' state is marked XmlIgnore.
''' </summary>
<Serializable()> _
Public Class RunSQLCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

#Region "Member Variables"
    ''' <summary>
    ''' Runtime-only link set by the full constructor or SetExternalMembers. It is not copied into
    ''' xmlRunSQL, so a deserialized or cloned icon has Nothing here until SetExternalMembers runs.
    ''' </summary>
    Private MyConnection As PririRia.SmartConnection
    ''' <summary>
    ''' Runtime-only value exposed through WaitTime. Like MyConnection, it is not serialized and
    ''' reads 0 after the parameterless constructor.
    ''' </summary>
    Private ServerWaitTime As Integer

    ''' <summary>
    ''' Command timeout in seconds. Both constructors set 1800 (30 minutes), and ValidateObject
    ''' warns when it is 0.
    ''' </summary>
    Private m_Timeout As Integer
    ''' <summary>
    ''' Position of this object among the execution-based objects that share the same runtime. The
    ''' ExecutionOrder class allocates it and checks that it is unique within that runtime.
    ''' </summary>
    Private m_ExecutionOrder As Integer
    ''' <summary>
    ''' Selects which execution-order group this object belongs to. The Execute setter controls
    ''' changes to it according to job type and connection state.
    ''' </summary>
    Private m_Runtime As RunSQLRuntimes

    Private m_DBType As RunSQLDBTypes
    Private m_DSNName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Copied to and from xmlRunSQL alongside the other fields. No other member of this class reads
    ''' or writes it.
    ''' </summary>
    Private m_HiddenPassword As String
    Private m_Catalog As String
    Private m_Server As String
    ''' <summary>
    ''' Cache of the last connect string built. Both _BuildConnectString and
    ''' BuildViewableConnectString overwrite it, so it holds whichever form ran most recently.
    ''' </summary>
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String

    ''' <summary>
    ''' No constructor creates this collection. It stays Nothing until the SQL property or
    ''' InitializeSerializedMembers assigns it, which is why ValidateObject checks it for Nothing
    ''' first.
    ''' </summary>
    Private m_SQL As SQLStatementCollection
#End Region

    ''' <summary>
    ''' Public so that XmlSerializer writes it in Clone. It carries the serialized copy of every m_
    ''' field, filled by SyncronizeSerializedMembers and read back by InitializeSerializedMembers.
    ''' </summary>
    Public xmlRunSQL As xmlRunSQLCRObject

#Region "Constructors and Initialize"
    ''' <summary>
    ''' Full constructor used when an icon is placed on a document. It stores the runtime connection
    ''' links, applies the defaults, and takes the next free execution order in the BeforeJob group
    ''' of pDoc, so a new icon does not collide with existing BeforeJob objects.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime

        m_Timeout = 1800
        m_Runtime = RunSQLRuntimes.BeforeJob
        Dim objExecutionOrder As New ExecutionOrder
        m_ExecutionOrder = objExecutionOrder.GetNextExecutionOrder(pDoc, RunSQLRuntimes.BeforeJob.ToString)
        objExecutionOrder = Nothing
        Initialize()
    End Sub

    ''' <summary>
    ''' Parameterless constructor needed by XmlSerializer and by the ISerializable constructor. It
    ''' has no document, so the execution order is left at 0 and the connection links stay empty.
    ''' </summary>
    Public Sub New() ' required for serialization
        MyBase.New()
        MyConnection = Nothing
        ' Assigning Nothing to an Integer gives 0.
        ServerWaitTime = Nothing

        m_Timeout = 1800
        m_Runtime = RunSQLRuntimes.BeforeJob
        m_ExecutionOrder = Nothing
        Initialize()
    End Sub
#End Region

#Region "ISerializable"
    ''' <summary>
    ''' Me.New() runs Initialize first, which wires the event handlers and creates an empty
    ''' xmlRunSQL. The stored xmlRunSQL then replaces it.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New() ' required for serialization
        Try
            ' An older stream without this entry gets a new empty xmlRunSQL. The active fields
            ' keep their constructor defaults until
            ' InitializeSerializedMembers runs.
            xmlRunSQL = DirectCast(info.GetValue("xmlRunSQL", GetType(xmlRunSQLCRObject)), xmlRunSQLCRObject)
        Catch ex As Exception
            xmlRunSQL = New xmlRunSQLCRObject
        End Try
        ' Hands the rest of the stream to the base class. The m_ fields keep their defaults here;
        ' the caller must call InitializeSerializedMembers to copy the mirror into them.
        Deserialize(info, context)
    End Sub

    ' GetObjectData
    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Writes xmlRunSQL as it currently stands. This method does not call
        ' SyncronizeSerializedMembers, so edits made through the properties reach the stream only
        ' if that sync has already run.
        info.AddValue("xmlRunSQL", xmlRunSQL)
        Serialize(info, context)
    End Sub
#End Region

#Region "Functions/Methods"
    ''' <summary>
    ''' Shared setup for both constructors. It gives each instance a fresh mirror and hooks the base
    ''' F4 and selection events to the property-window handlers. Calling it a second time on the
    ''' same instance would add each handler again.
    ''' </summary>
    Sub Initialize()
        Me.xmlRunSQL = New xmlRunSQLCRObject
        AddHandler CRObjectF4, AddressOf RunSQLCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf RunSQLCRObjectIcon_Selected
    End Sub
    ''' <summary>
    ''' Makes a deep copy by running the object through XmlSerializer in memory. Deserialization
    ''' goes through the parameterless constructor, so the copy gets its own handlers and mirror but
    ''' no connection link or wait time.
    ''' </summary>
    Public Function Clone() As RunSQLCRObjectIcon
        Try
            Dim mySerializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RunSQLCRObjectIcon))
            Dim myFileStream As IO.MemoryStream = New IO.MemoryStream

            ' Must run before Serialize. Only xmlRunSQL is written, and without this step the copy
            ' would get the values from the last sync instead of the current ones.
            SyncronizeSerializedMembers()
            mySerializer.Serialize(myFileStream, Me)
            myFileStream.Seek(0, IO.SeekOrigin.Begin)

            ' The stream is rewound before this call because Deserialize reads from the current
            ' position, which is at the end after Serialize.
            Clone = DirectCast(mySerializer.Deserialize(myFileStream), RunSQLCRObjectIcon)
            ' Moves the deserialized mirror into the active fields of the copy. Without it, the
            ' copy's properties would show constructor defaults.
            Clone.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Copies every active field into the mirror, then lets the base class sync its own members.
    ''' m_SQL is assigned by reference, so the mirror and the object share one statement collection.
    ''' </summary>
    Overrides Sub SyncronizeSerializedMembers()
        'Copy OO members to XML serialize class
        xmlRunSQL.m_Timeout = Me.m_Timeout
        xmlRunSQL.m_Runtime = Me.m_Runtime
        xmlRunSQL.m_ExecutionOrder = Me.m_ExecutionOrder
        xmlRunSQL.m_DBType = Me.m_DBType
        xmlRunSQL.m_DSNName = Me.m_DSNName
        xmlRunSQL.m_UserName = Me.m_UserName
        xmlRunSQL.m_Password = Me.m_Password
        xmlRunSQL.m_HiddenPassword = Me.m_HiddenPassword
        xmlRunSQL.m_Server = Me.m_Server
        xmlRunSQL.m_Catalog = Me.m_Catalog
        xmlRunSQL.m_ConnectString = Me.m_ConnectString
        xmlRunSQL.m_OtherConnectStringParams = Me.m_OtherConnectStringParams
        xmlRunSQL.m_SQL = Me.m_SQL
        ' The base sync runs after this class's fields are copied, so base members are synced
        ' last.
        MyBase.SyncronizeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers: it overwrites every active field from the mirror,
    ''' including the defaults the constructors set. Call it after deserializing and before reading
    ''' any property.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        'copy from serialize to active members
        m_Timeout = xmlRunSQL.m_Timeout
        m_Runtime = xmlRunSQL.m_Runtime
        m_ExecutionOrder = xmlRunSQL.m_ExecutionOrder
        m_DBType = xmlRunSQL.m_DBType
        m_DSNName = xmlRunSQL.m_DSNName
        m_UserName = xmlRunSQL.m_UserName
        m_Password = xmlRunSQL.m_Password
        m_HiddenPassword = xmlRunSQL.m_HiddenPassword
        m_Server = xmlRunSQL.m_Server
        m_Catalog = xmlRunSQL.m_Catalog
        m_ConnectString = xmlRunSQL.m_ConnectString
        m_OtherConnectStringParams = xmlRunSQL.m_OtherConnectStringParams
        m_SQL = xmlRunSQL.m_SQL
        ' The base members are restored after this class's fields.
        MyBase.InitializeSerializedMembers()
    End Sub


    Public Sub InitCacheProperties()
    End Sub

    ' Validate function for JobValidation
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        ' Collects validation findings for the job check. Missing SQL, server, alias or name each
        ' add an Error; a zero timeout adds only a Warning. When nothing is found, the result is
        ' Nothing rather than an empty list.
        Dim myArrayList As ArrayList
        Dim myWarning As ValidationWarningClass
        Dim count As Integer = 0
        myArrayList = New ArrayList

        Dim mySQLstatement As SQLStatement
        ' Counts statements whose text is not blank. For example, statements with text Nothing, "
        ' " and "select 1" give a count of 1, so no "No SQL" error is added.
        If m_SQL IsNot Nothing Then
        For Each mySQLstatement In m_SQL
            ' Side effect: a statement whose SQL is Nothing is normalised to an empty string in
            ' the shared collection, so that Trim can be called on it.
            If mySQLstatement.SQL Is Nothing Then
                mySQLstatement.SQL = ""
            End If
            If mySQLstatement.SQL.Trim <> "" Then
                count = count + 1
            End If
        Next
        End If
        ' Fires both when m_SQL is Nothing and when every statement is blank.
        If count = 0 Then
            myWarning = New ValidationWarningClass
            myWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            myWarning.ObjectName = Name + " (" + [Alias] + ")"
            myWarning.ObjectType = "RunSQL"
            myWarning.Comment = "No SQL has been defined for this object"
            myArrayList.Add(myWarning)
        End If
        ' Server required
        If (m_Server IsNot Nothing) Then
            ' Whitespace-only server names count as missing.
            If m_Server.Trim = "" Then
                myWarning = New ValidationWarningClass
                myWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                myWarning.ObjectName = Name + " (" + [Alias] + ")"
                myWarning.ObjectType = "RunSQL"
                myWarning.Comment = "No Server is defined for this object"
                myArrayList.Add(myWarning)
            End If
        Else
            ' A Nothing server gives the same message as a blank one.
            myWarning = New ValidationWarningClass
            myWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            myWarning.ObjectName = Name + " (" + [Alias] + ")"
            myWarning.ObjectType = "RunSQL"
            myWarning.Comment = "No Server is defined for this object"
            myArrayList.Add(myWarning)
        End If
        ' Alias required
        If [Alias].Trim = "" Then
            ' Each finding repeats the same "Name (Alias)" label, so the caller can show all
            ' findings for one object under a single name.
            myWarning = New ValidationWarningClass
            myWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            myWarning.ObjectName = Name + " (" + [Alias] + ")"
            myWarning.ObjectType = "RunSQL"
            myWarning.Comment = "Alias cannot be null"
            myArrayList.Add(myWarning)
        End If
        ' Object Name required
        If Name.Trim = "" Then
            ' Checks the object name with the same Trim test used for Alias.
            myWarning = New ValidationWarningClass
            myWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            myWarning.ObjectName = Name + " (" + [Alias] + ")"
            myWarning.ObjectType = "RunSQL"
            myWarning.Comment = "Object Name property cannot be null"
            myArrayList.Add(myWarning)
        End If
        ' Timeout should not be zero
        Try
            ' Only exactly 0 is flagged. Any other value passes this check.
            If m_Timeout = 0 Then

                myWarning = New ValidationWarningClass
                myWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
                myWarning.ObjectName = Name + " (" + [Alias] + ")"
                myWarning.ObjectType = "RunSQL"
                myWarning.Comment = "Timeout should not be zero, the job may wait indefinitely"
                myArrayList.Add(myWarning)
            End If
        Catch ex As Exception

        End Try



        ' Callers must test the result for Nothing. They cannot rely on Count being 0.
        If myArrayList.Count = 0 Then
            myArrayList = Nothing
        End If
        Return myArrayList
    End Function
#End Region

    ''' <summary>
    ''' Guards against a missing document, which is the case after the parameterless constructor
    ''' until SetExternalMembers supplies one.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Not Me.XDocument Is Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

#Region "Events"
    Private Sub RunSQLCRObjectIcon_Selected()

        ' Places the property window relative to the container. The division produces a Double,
        ' and assigning it to an Integer rounds it. For example, Left 10 and Width 15 give 25 / 3
        ' = 8.33, which becomes 8. Top 40 and Height 60 give 100 / 5 = 20.
        Dim tLeft As Integer = ((Me.Container.Left + Me.Container.Width) / 3)
        Dim dTop As Integer = ((Me.Container.Top + Me.Container.Height) / 5)

        ' The selection path passes False as the first argument. The F4 path passes True;
        ' otherwise the two calls are identical.
        Me.XDocument.ShowProperties(False, Me, Me.Name, CInt(tLeft), CInt(dTop))

    End Sub

    ''' <summary>
    ''' Also called by the double-click handler, so double-clicking behaves exactly like F4.
    ''' </summary>
    Private Sub RunSQLCRObjectIcon_F4()

        Dim tLeft As Integer = ((Me.Container.Left + Me.Container.Width) / 3)
        Dim dTop As Integer = ((Me.Container.Top + Me.Container.Height) / 5)

        Me.XDocument.ShowProperties(True, Me, Me.Name, CInt(tLeft), CInt(dTop))

    End Sub
#End Region

#Region "Properties"
    '-----------------------------------------------------------
    Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        ' Returns the stored connection fields through ByRef parameters. The table name is always
        ' returned empty, the database type is not among the outputs, and the result is always
        ' True.
        sTblName = ""
        sDataSource = m_DSNName
        sUser = m_UserName
        sPwd = m_Password
        sCatalog = m_Catalog
        sOtherParams = m_OtherConnectStringParams
        sServer = m_Server
        Return True
    End Function

    ''' <summary>
    ''' sTblName is accepted but ignored. After storing the fields, it rebuilds the code form of the
    ''' connect string into m_ConnectString. It neither changes m_DBType nor marks the document
    ''' changed.
    ''' </summary>
    Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
        m_DSNName = sDataSource
        m_UserName = sUser
        m_Password = sPwd
        m_Catalog = sCatalog
        m_OtherConnectStringParams = sOtherParams
        m_Server = sServer

        ' Refreshes the cached connect string so that it matches the fields just set.
        BuildConnectString()
        Return True
    End Function

    '-----------------------------------------------------------
    Enum ConnectStringTypes
        ''' <summary>
        ''' ForCode selects each helper's BuildConnectString; ForInternal selects its
        ''' BuildConnectStringInternal.
        ''' </summary>
        ForCode = 0
        ForInternal = 1
    End Enum

    ''' <summary>
    ''' Each member needs a matching Case in _BuildConnectString, BuildViewableConnectString and
    ''' DBTypeFromObject. A member without one leaves m_ConnectString unchanged in the builders and
    ''' maps to ODBC in DBTypeFromObject.
    ''' </summary>
    Public Enum RunSQLDBTypes
        OleDb = 0
        Odbc = 1
        MSSqlServer = 2
        MySQL = 3
        DB2 = 4
        Oracle = 5
        PostgreSQL = 6
        Teradata = 7
        XtremeData = 8
        MSExcel = 9
        MSAccess = 10
        ValtaTecDatabase = 11
        SQLite = 12
    End Enum

    ''' <summary>
    ''' Also used as the group key passed to ExecutionOrder, through ToString, so execution orders
    ''' are allocated and checked per runtime.
    ''' </summary>
    Public Enum RunSQLRuntimes
        BeforeJob = 0
        AfterJob = 1
        WithinSequence = 2
    End Enum

    ''' <summary>
    ''' For the current m_DBType, it creates a throwaway icon of the matching source type, loads the
    ''' connection fields into it with an empty table name, and returns the string that icon builds.
    ''' The result is also cached in m_ConnectString.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        Dim o As Object

        ' If m_DBType matches no Case, nothing is rebuilt, and the previously cached
        ' m_ConnectString is returned as it is.
        Select Case m_DBType

            Case RunSQLDBTypes.OleDb
                o = New OLEDBCRObjectIcon
                CType(o, OLEDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, OLEDBCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, OLEDBCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.Odbc
                o = New ODBCCRObjectIcon
                CType(o, ODBCCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, ODBCCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, ODBCCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.MSSqlServer
                o = New MSSQLCRObjectIcon()
                CType(o, MSSQLCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, MSSQLCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, MSSQLCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.MySQL
                o = New MySQLCRObjectIcon()
                CType(o, MySQLCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, MySQLCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, MySQLCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.DB2
                o = New DB2CRObjectIcon()
                CType(o, DB2CRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, DB2CRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, DB2CRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.Oracle
                o = New ODPNETCRObjectIcon()
                CType(o, ODPNETCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, ODPNETCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, ODPNETCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.PostgreSQL
                o = New PGDBCRObjectIcon()
                CType(o, PGDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, PGDBCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, PGDBCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.Teradata
                o = New TDDNCRObjectIcon
                CType(o, TDDNCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, TDDNCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, TDDNCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.XtremeData
                ' XtremeData is built with the same helper type as PostgreSQL, so both produce
                ' strings through that class.
                o = New PGDBCRObjectIcon()
                CType(o, PGDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, PGDBCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, PGDBCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.MSExcel
                o = New ExcelCRObjectIcon()
                CType(o, ExcelCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, ExcelCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, ExcelCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.MSAccess
                o = New AccessCRObjectIcon()
                CType(o, AccessCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, AccessCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, AccessCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.ValtaTecDatabase
                o = New BSDBCRObjectIcon()
                CType(o, BSDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, BSDBCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, BSDBCRObjectIcon).BuildConnectStringInternal()
                End If

            Case RunSQLDBTypes.SQLite
                ' SQLite shares the helper type used for ValtaTecDatabase.
                o = New BSDBCRObjectIcon()
                CType(o, BSDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                If (ct = ConnectStringTypes.ForCode) Then
                    m_ConnectString = CType(o, BSDBCRObjectIcon).BuildConnectString()
                Else
                    m_ConnectString = CType(o, BSDBCRObjectIcon).BuildConnectStringInternal()
                End If


        End Select
        ' Returns the cached field, so the caller and m_ConnectString always hold the same string.
        Return m_ConnectString

    End Function

    '-----------------------------------------------------------
    Public Function BuildConnectString() As String
        ' Code form of the string, used by the connection-field setters and by SetConnectionInfo.
        Return _BuildConnectString(ConnectStringTypes.ForCode)

    End Function
    '-----------------------------------------------------------
    Public Function BuildConnectStringInternal() As String
        ' Internal form, chosen through the same type mapping.
        Return _BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    '-----------------------------------------------------------
    Public Function BuildViewableConnectString() As String
        ' Uses the same type-to-helper mapping as _BuildConnectString but asks each helper for its
        ' viewable form. The result also overwrites m_ConnectString, replacing any code form
        ' cached earlier.
        Dim o As Object

        Select Case m_DBType

            Case RunSQLDBTypes.OleDb
                o = New OLEDBCRObjectIcon
                CType(o, OLEDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, OLEDBCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.Odbc
                o = New ODBCCRObjectIcon
                CType(o, ODBCCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, ODBCCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.MSSqlServer
                o = New MSSQLCRObjectIcon()
                CType(o, MSSQLCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, MSSQLCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.MySQL
                o = New MySQLCRObjectIcon()
                CType(o, MySQLCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, MySQLCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.DB2
                o = New DB2CRObjectIcon()
                CType(o, DB2CRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, DB2CRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.Oracle
                o = New ODPNETCRObjectIcon()
                CType(o, ODPNETCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, ODPNETCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.PostgreSQL
                o = New PGDBCRObjectIcon()
                CType(o, PGDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, PGDBCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.Teradata
                o = New TDDNCRObjectIcon()
                CType(o, TDDNCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, TDDNCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.XtremeData
                o = New PGDBCRObjectIcon()
                CType(o, PGDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, PGDBCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.MSExcel
                o = New ExcelCRObjectIcon()
                CType(o, ExcelCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, ExcelCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.MSAccess
                o = New AccessCRObjectIcon()
                CType(o, AccessCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, AccessCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.ValtaTecDatabase
                o = New BSDBCRObjectIcon()
                CType(o, BSDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, BSDBCRObjectIcon).BuildViewableConnectString()

            Case RunSQLDBTypes.SQLite
                o = New BSDBCRObjectIcon()
                CType(o, BSDBCRObjectIcon).SetConnectionInfo("", m_DSNName, m_UserName, m_Password, Me.m_Catalog, Me.m_OtherConnectStringParams, Me.m_Server)
                m_ConnectString = CType(o, BSDBCRObjectIcon).BuildViewableConnectString()

        End Select
        ' If no Case matched, the last cached string is returned unchanged.
        Return m_ConnectString
    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' This setter only stores the type. It does not rebuild the string or mark the document
    ''' changed, so the cache is refreshed at the next connection-field setter or ConnectString
    ''' read.
    ''' </summary>
    <Category("Data Settings")> _
    <Description("Database Type")> _
    <XmlIgnore()> _
    <RefreshProperties(RefreshProperties.All)> _
        <NotifyParentProperty(True)> _
    Public Property DatabaseType() As RunSQLDBTypes
        Get
            Return m_DBType
        End Get

        Set(ByVal Value As RunSQLDBTypes)
            m_DBType = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps the SQL database type to the name of the matching CRObjectIcon.DataTypes member. For
    ''' example, Oracle gives "ODPNET" and MSSqlServer gives the bulk variant "MSSQLBulk".
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public ReadOnly Property DBTypeFromObject() As String
        Get
            ' Starts from "ODBC", and Case Else repeats it, so unmapped types report ODBC.
            Dim s As String = "ODBC"
            Select Case m_DBType
                Case RunSQLDBTypes.ValtaTecDatabase
                    s = CRObjectIcon.DataTypes.BSDB.ToString
                Case RunSQLDBTypes.SQLite
                    s = CRObjectIcon.DataTypes.SQLite.ToString
                Case RunSQLDBTypes.DB2
                    s = CRObjectIcon.DataTypes.DB2DOTNET.ToString
                Case RunSQLDBTypes.MSAccess
                    s = CRObjectIcon.DataTypes.ACCESS.ToString
                Case RunSQLDBTypes.MSExcel
                    s = CRObjectIcon.DataTypes.EXCEL.ToString
                Case RunSQLDBTypes.MSSqlServer
                    s = CRObjectIcon.DataTypes.MSSQLBulk.ToString
                Case RunSQLDBTypes.MySQL
                    s = CRObjectIcon.DataTypes.MYSQL.ToString
                Case RunSQLDBTypes.Odbc
                    s = CRObjectIcon.DataTypes.ODBC.ToString
                Case RunSQLDBTypes.OleDb
                    s = CRObjectIcon.DataTypes.OLEDB.ToString
                Case RunSQLDBTypes.Oracle
                    s = CRObjectIcon.DataTypes.ODPNET.ToString
                Case RunSQLDBTypes.PostgreSQL
                    s = CRObjectIcon.DataTypes.POSTGRESQL.ToString
                Case RunSQLDBTypes.Teradata
                    s = CRObjectIcon.DataTypes.TDDN.ToString
                Case RunSQLDBTypes.XtremeData
                    s = CRObjectIcon.DataTypes.XTREME.ToString
                Case Else
                    s = CRObjectIcon.DataTypes.ODBC.ToString
            End Select
            Return s
        End Get
    End Property

    ''' <summary>
    ''' Second, hidden accessor for the same m_DBType field. Setting either property changes both.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property DbType() As RunSQLDBTypes
        Get
            Return m_DBType
        End Get

        Set(ByVal Value As RunSQLDBTypes)
            m_DBType = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other setters here, it writes DocumentChanged directly rather than through
    ''' SetDocChanged.
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
            Me.XDocument.DocumentChanged = True
        End Set
    End Property

    ''' <summary>
    ''' This setter, like SignOn, Password, Server, Database and ConnectStringOtherParams, follows
    ''' the same order: store the field, rebuild the code connect string so the cache matches, then
    ''' mark the document changed.
    ''' </summary>
    <Category("Data Settings")> _
    <XmlIgnore()> _
    <Description("OLEDB or ODBC Data Source Name")> _
    <Editor(GetType(UITypeSelectDSNEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property DataProvider() As String
        Get
            Return m_DSNName
        End Get
        Set(ByVal Value As String)
            m_DSNName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Free-form extra parameters, passed to the helper icon's SetConnectionInfo together with the
    ''' other connection fields.
    ''' </summary>
    <Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> _
    <Category("Data Settings")> _
    <XmlIgnore()> _
    <RefreshProperties(RefreshProperties.All)> _
    <NotifyParentProperty(True)> _
    Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings")> _
    <Description("Username and Password used to connect to the data source")> _
    <Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <RefreshProperties(RefreshProperties.All)> _
    <NotifyParentProperty(True)> _
    <XmlIgnore()> _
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
    ''' Hidden from the grid, but it rebuilds the connect string and marks the document changed like
    ''' the visible fields.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings")> _
    <Description("Database Server name")> _
    <RefreshProperties(RefreshProperties.All)> _
    <NotifyParentProperty(True)> _
    <XmlIgnore()> _
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings")> _
    <Description("Database if applicable")> _
    <RefreshProperties(RefreshProperties.All)> _
    <NotifyParentProperty(True)> _
    <XmlIgnore()> _
    Public Property Database() As String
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
    ''' The grid shows a string rebuilt from the individual fields each time it is read, so it
    ''' reflects the current fields rather than a stored value.
    ''' </summary>
    <Category("Data Settings")> _
    <Description("Database Connection String")> _
    <Editor(GetType(UITypeDatabaseConnectStringWizard), GetType(System.Drawing.Design.UITypeEditor))> _
    <RefreshProperties(RefreshProperties.All)> _
    <NotifyParentProperty(True)> _
    <XmlIgnore()> _
    Public Property ConnectString() As String
        Get
            ' Each read also overwrites m_ConnectString with the viewable form.
            Return BuildViewableConnectString()
        End Get
        Set(ByVal Value As String)
            ' The incoming Value is not stored. The field is recomputed from the individual
            ' connection fields instead.
            m_ConnectString = BuildViewableConnectString()
        End Set
    End Property

    ''' <summary>
    ''' Seconds before the command is abandoned. ValidateObject warns on 0 and does not check other
    ''' values.
    ''' </summary>
    <Category("Data Settings")> _
    <Description("Timeout if command does not complete in 'x' seconds")> _
    <Browsable(True)> _
    <XmlIgnore()> _
    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Changes are accepted only if no other execution-based object in the same runtime group
    ''' already uses the value.
    ''' </summary>
    <Category("Data Settings")> _
    <Description("When multiple RunSQL objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence.")> _
    <Browsable(True)> _
    <XmlIgnore()> _
    Public Property ExecutionOrder() As Integer
        Get
            Return m_ExecutionOrder
        End Get
        Set(ByVal Value As Integer)
            Dim po As New ExecutionOrder
            ' Checks uniqueness within the current m_Runtime group only. For example, if another
            ' BeforeJob object has order 2, setting 2 here is refused and the old value is kept,
            ' but the same number in the AfterJob group does not conflict.
            If po.DoesExecutionOrderExist(Me.XDocument, m_Runtime.ToString, Value) Then
                MsgBox("Execution Order must be a unique integer value across all execution based objects (RunSQL, Exec, and/or FTP)", MsgBoxStyle.OkOnly, "Warning")
            Else
                m_ExecutionOrder = Value
                SetDocChanged(True)
            End If
            po = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Raw setter for the runtime. Unlike Execute, it skips the job-type checks, does not reassign
    ''' the execution order and does not mark the document changed.
    ''' </summary>
    <XmlIgnore()> _
    <NotifyParentProperty(True)> _
    <Browsable(False)> _
    <RefreshProperties(RefreshProperties.All)> _
    Public Property SetRunWhen() As RunSQLRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As RunSQLRuntimes)
            m_Runtime = Value
        End Set
    End Property

    ''' <summary>
    ''' Grid-facing runtime setter. It enforces the sequence rules and moves the object to the end
    ''' of the new runtime's execution order.
    ''' </summary>
    <Category("Data Settings")> _
    <Browsable(True)> _
    <XmlIgnore()> _
    <Description("When the command should execute")> _
    Public Property Execute() As RunSQLRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As RunSQLRuntimes)
            Dim tempRuntime As RunSQLRuntimes = m_Runtime

            ' A connected object in a batch-process job is forced to WithinSequence, whatever
            ' value was requested.
            If IsConnected() And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                m_Runtime = RunSQLRuntimes.WithinSequence
                SetDocChanged(True)
            ElseIf IsConnected() = False And value = RunSQLRuntimes.WithinSequence And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                MsgBox("This object is not currently connected to anything, so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
                m_Runtime = tempRuntime
            ElseIf Me.XDocument.JobType = XDocument.JobTypes.ETLJob And value = RunSQLRuntimes.WithinSequence Then
                MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
                m_Runtime = tempRuntime
            Else
                ' The order is reassigned only on an actual change. For example, switching from
                ' BeforeJob to AfterJob takes the next free order in the AfterJob group, while
                ' re-selecting the same value keeps the current order.
                If Not m_Runtime = value Then
                    Dim po As New ExecutionOrder
                    m_ExecutionOrder = po.GetNextExecutionOrder(Me.XDocument, value.ToString)
                End If
                m_Runtime = value
                SetDocChanged(True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reattaches the runtime-only members that serialization does not carry: the document,
    ''' container and image lists through the base class, plus the connection link and wait time.
    ''' Call it after deserializing or cloning, before anything uses Connection or WaitTime.
    ''' </summary>
    Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PririRia.SmartConnection, ByVal WaitTime As Integer, _
                    ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
    End Sub

    ''' <summary>
    ''' Routes a double-click through the F4 handler so both open the property window the same way.
    ''' </summary>
    Private Sub RunSQLCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        RunSQLCRObjectIcon_F4()
    End Sub

    ''' <summary>
    ''' Returns the link supplied by the full constructor or SetExternalMembers. It is Nothing on a
    ''' deserialized or cloned icon until SetExternalMembers runs.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public ReadOnly Property Connection() As PririRia.SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    <Browsable(False)> _
    <XmlIgnore()> _
    Public ReadOnly Property WaitTime() As Integer
        Get
            Return ServerWaitTime
        End Get
    End Property

    ''' <summary>
    ''' A grid entry point only. The grid shows a fixed caption, and the attached editor type opens
    ''' the SQL dialog.
    ''' </summary>
    <Editor(GetType(UITypeRunSQLDialog), GetType(System.Drawing.Design.UITypeEditor))> _
    <Description("SQL Statements to run")> _
    <Category("Data Settings")> _
    <RefreshProperties(RefreshProperties.All)> _
    <XmlIgnore()> _
    <NotifyParentProperty(True)> _
    Public Property SQLStatements() As String
        Get
            ' The fixed caption is shown instead of the statements themselves, and the empty
            ' setter discards whatever the grid writes back.
            Return "SQL Dialog..."
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' The statement collection that ValidateObject reads and the sync methods copy by reference.
    ''' Assigning Nothing is possible, and ValidateObject then reports that no SQL is defined.
    ''' </summary>
    <Browsable(False)> _
    <XmlIgnore()> _
    Public Property SQL() As SQLStatementCollection
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As SQLStatementCollection)
            m_SQL = value
        End Set
    End Property


#End Region

End Class

End Namespace
