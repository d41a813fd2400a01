' Keeps the connection, SQL and output settings of a database data object drawn as an icon on an
' XDocument, shows them as property-grid properties, and builds connection strings and validation
' messages from them. The private m_ fields hold the live state. SyncronizeSerializedMembers
' copies them into the public xmlPROVCRObject snapshot before a save, and
' InitializeSerializedMembers copies them back after a load, so these two calls must bracket every
' serialization, as Clone shows. The connection object and container are not in that snapshot and
' arrive through the constructor or SetExternalMembers. Most setters flag the owning document as
' changed, and the table, action and generation setters rebuild the SELECT text through SQLBuilder
' while GenerateSQL is Yes.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace AldaZo
'****************************************************************************
'	Data Object Icon Class:
'		This class represents the data object icon in the drawing document
' WARNING - none of these properties can be changed without serious consequences
'****************************************************************************

<Serializable()> Public Class PROVCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

#Region " Enumerators "
    ''' <summary>
    ''' Initialize picks None for primary-input and reference objects and InsertOnly otherwise.
    ''' ValidateObject rejects None on output and demands a key column for UpdateOnly,
    ''' UpdateOrInsertNew and DeleteOnKeyMatch.
    ''' </summary>
    Enum PROVActions
        None
        ClearThenInsert
        InsertOnly
        UpdateOnly
        UpdateOrInsertNew
        DeleteOnKeyMatch
    End Enum

    ''' <summary>
    ''' Each member maps to one shared System.Text.Encoding instance through the TextEncoding
    ''' property, which is how the encoding travels through serialization.
    ''' </summary>
    Enum PROVEncodingTypes
        [Default]
        ASCII
        BigEndianUnicode
        Unicode
        UTF7
        UTF8
    End Enum
    ''' <summary>
    ''' Both OnPreDMLFailure and OnPostDMLFailure start as AbortJob in Initialize.
    ''' </summary>
    Enum PROVPrePostActions
        AbortJob
        ContinueOn
    End Enum
    ''' <summary>
    ''' While set to Yes, FileStructureChanged and the TableName, Action and GenerateSQL setters
    ''' overwrite m_SQL with a freshly built SELECT statement.
    ''' </summary>
    Enum PROVSQLGenerate
        Yes
        No
    End Enum
    ''' <summary>
    ''' Selects how _BuildConnectString treats the extra parameters: ForCode doubles every double
    ''' quote, and ForInternal copies them unchanged.
    ''' </summary>
    Public Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

#End Region
#Region " Private Member variables "
    ''' <summary>
    ''' Runtime-only link set by the first constructor or SetExternalMembers; it is neither copied
    ''' into xmlPROVCRObject nor restored by the serialization constructor.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Private MyConnection As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_ReadAmount As Long
    ''' <summary>
    ''' Stored as an Encoding object, but it is persisted only through its PROVEncodingTypes value
    ''' in SyncronizeSerializedMembers.
    ''' </summary>
    Private m_Encoding As System.Text.Encoding
    ''' <summary>
    ''' Exposed as DataProvider and handed out as the data source by GetConnectionInfo, but never
    ''' written into the connection string text.
    ''' </summary>
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Only carried through SyncronizeSerializedMembers and InitializeSerializedMembers; nothing
    ''' else here reads or sets it.
    ''' </summary>
    Private m_HiddenPassword As String
    Private m_TableName As String
    Private m_Catalog As String
    Private m_Server As String
    Private m_Action As PROVActions
    Private m_GenerateSQL As PROVSQLGenerate
    Private m_SQL As String
    Private m_WHERE As String
    Private m_HAVING As String
    ''' <summary>
    ''' Cache of the last string built; it is overwritten by both _BuildConnectString and
    ''' BuildViewableConnectString.
    ''' </summary>
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_DataProviderPrefix As String
    Private m_OnPreDMLFailure As PROVPrePostActions
    Private m_OnPostDMLFailure As PROVPrePostActions
    Private m_DateTimeFormat As String
    Private m_SQLOutputFile As String
    Private m_CommandTimeout As Integer
    Private m_RowsPerTransaction As Integer
    Private m_AppendSQLWith As String
    Private m_PreTransactionSQL As String
    Private m_PostTransactionSQL As String
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
#End Region
    ''' <summary>
    ''' Public so XmlSerializer writes it. It holds only what the last SyncronizeSerializedMembers
    ''' copied, not necessarily the current field values.
    ''' </summary>
    Public xmlPROVCRObject As xmlPROVCRObjectIcon
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                   ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        ' The base constructor runs first, so IOType is already available when Initialize chooses
        ' the default Action.
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Initialize()
    End Sub
    ''' <summary>
    ''' XmlSerializer needs this constructor when Clone deserializes. No connection is attached
    ''' until SetExternalMembers is called.
    ''' </summary>
    Public Sub New() 'Overloaded variation for binary serialization
        MyConnection = Nothing
        m_ServerWaitTime = 0
        Initialize()
    End Sub
    ''' <summary>
    ''' Initialize is not called here, so the private fields keep their type defaults (Nothing or
    ''' zero) until InitializeSerializedMembers copies them out of the restored snapshot.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' A missing or unreadable entry leaves the snapshot Nothing instead of failing the whole
        ' deserialization.
        Try
            xmlPROVCRObject = New xmlPROVCRObjectIcon()
            xmlPROVCRObject = CType(info.GetValue("xmlPROVCRObject", GetType(xmlPROVCRObjectIcon)), xmlPROVCRObjectIcon)
        Catch ex As Exception
            xmlPROVCRObject = Nothing
        End Try
        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon()
            xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try
        ' Initialize is skipped on this path, so the two event handlers have to be attached here.
        AddHandler CRObjectF4, AddressOf PROVCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf PROVCRObjectIcon_Selected
    End Sub
    ''' <summary>
    ''' Writes the snapshot as it stands without calling SyncronizeSerializedMembers first, so
    ''' callers must synchronize before binary serialization. The key names must match the ones read
    ''' by the serialization constructor.
    ''' </summary>
    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("xmlPROVCRObject", xmlPROVCRObject)
        Serialize(info, context)
    End Sub
    ''' <summary>
    ''' Sets the defaults for a fresh object and attaches the F4 and selection handlers. Both public
    ''' constructors call it.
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
        m_DataProviderPrefix = ""
        m_DateTimeFormat = ""
        m_SQLOutputFile = ""
        m_CommandTimeout = 0
        ' Output objects get a working default of InsertOnly, so ValidateObject does not flag a
        ' new output object for Action None.
        If Me.IOType = IOTypes.PrimaryInput Or Me.IOType = IOTypes.Reference Then
            m_Action = PROVActions.None
        Else
            m_Action = PROVActions.InsertOnly
        End If
        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = PROVPrePostActions.AbortJob
        m_OnPostDMLFailure = PROVPrePostActions.AbortJob
        m_GenerateSQL = PROVSQLGenerate.Yes
        m_SQL = ""
        ' A value of 1 means one row per transaction, which is the only value the
        ' RowsPerTransaction setter allows without batch capability.
        m_RowsPerTransaction = 1
        m_AppendSQLWith = ";"
        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False
        xmlPROVCRObject = New xmlPROVCRObjectIcon()
        AddHandler CRObjectF4, AddressOf PROVCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf PROVCRObjectIcon_Selected
    End Sub
    ''' <summary>
    ''' Deep-copies through an in-memory XML round trip. Only public read/write members and the xml
    ''' snapshots travel, and the live properties are XmlIgnore, so the fields must be synced before
    ''' writing and restored after reading. The copy has no connection or container until
    ''' SetExternalMembers is called.
    ''' </summary>
    Public Function Clone() As PROVCRObjectIcon
        Dim xSer As System.Xml.Serialization.XmlSerializer
        Dim RetDatabaseCRObjectIcon As PROVCRObjectIcon
        Try
            xSer = New System.Xml.Serialization.XmlSerializer(GetType(PROVCRObjectIcon))
            Dim ms As New System.IO.MemoryStream
            ' Without this step the XML would carry stale snapshot values rather than the current
            ' property values.
            Me.SyncronizeSerializedMembers()
            xSer.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            RetDatabaseCRObjectIcon = CType(xSer.Deserialize(ms), PROVCRObjectIcon)
            ' XmlSerializer only fills the snapshot, so this copies the snapshot back into the
            ' clone's private fields.
            RetDatabaseCRObjectIcon.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try
        Return RetDatabaseCRObjectIcon
    End Function
    ''' <summary>
    ''' Resets only the pre/post DML text and the Action. It does not flag the document as changed
    ''' or refresh DMLExists.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
        m_Action = PROVActions.None
    End Sub
    ''' <summary>
    ''' Does nothing while no document is attached, so setters can run during construction or
    ''' loading without a document.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Me.XDocument IsNot Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub
    ''' <summary>
    ''' Runs when the base class raises FileStructureChange. It regenerates the SELECT text if
    ''' generation is on, then reopens the property panel for this object.
    ''' </summary>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        Dim x As Integer
        Dim y As Integer
        Dim b As SQLBuilder
        If m_GenerateSQL = PROVSQLGenerate.Yes Then
            b = New SQLBuilder(Me)
            m_SQL = b.BuildSelectSQLStatement
            b = Nothing
            SetDocChanged(True)
        End If

        Try
            If Not Me.Container Is Nothing Then
                ' Places the panel at a third of the container's right edge and a fifth of its
                ' bottom edge. For example, Left 30 and Width 600 give x = 210, and Top 10 and
                ' Height 490 give y = 100.
                x = CInt((Me.Container.Left + Me.Container.Width) / 3)
                y = CInt((Me.Container.Top + Me.Container.Height) / 5)
                Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reattaches the runtime members that serialization does not carry, then recomputes DMLExists
    ''' from the restored DML text.
    ''' </summary>
    Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                                  ByRef ptrConn As PelreTo.PririRia.SmartConnection, _
                                  ByVal WaitTime As Integer, _
                                  ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                  ByVal SmallImageList As System.Windows.Forms.ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        UpdateDMLExists()
    End Sub
    ''' <summary>
    ''' DMLExists is True when PreDML or PostDML holds anything other than whitespace. Both being
    ''' Nothing, empty or blank gives False.
    ''' </summary>
    Public Sub UpdateDMLExists()
        DMLExists = False
        If m_PreDML IsNot Nothing Then
            If m_PreDML.Trim <> "" Then
                DMLExists = True
            End If
        End If
        If m_PostDML IsNot Nothing Then
            If m_PostDML.Trim <> "" Then
                DMLExists = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies every private field into the snapshot, then lets the base class do the same for its
    ''' own members. It must run before any serialization so the saved data is current.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        xmlPROVCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlPROVCRObject.m_ReadAmount = m_ReadAmount
        ' The encoding is saved as its enum value through the TextEncoding getter, so an Encoding
        ' object that is not one of the six shared instances is saved as Default.
        xmlPROVCRObject.m_PROVEncoding = TextEncoding
        xmlPROVCRObject.m_DNSName = m_DNSName
        xmlPROVCRObject.m_UserName = m_UserName
        xmlPROVCRObject.m_Password = m_Password
        xmlPROVCRObject.m_HiddenPassword = m_HiddenPassword
        xmlPROVCRObject.m_TableName = m_TableName
        xmlPROVCRObject.m_Server = m_Server
        xmlPROVCRObject.m_Catalog = m_Catalog
        xmlPROVCRObject.m_Action = m_Action
        xmlPROVCRObject.m_GenerateSQL = m_GenerateSQL
        xmlPROVCRObject.m_SQL = m_SQL
        xmlPROVCRObject.m_WHERE = m_WHERE
        xmlPROVCRObject.m_HAVING = m_HAVING
        xmlPROVCRObject.m_ConnectString = m_ConnectString
        xmlPROVCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlPROVCRObject.m_PreDML = m_PreDML
        xmlPROVCRObject.m_PostDML = m_PostDML
        xmlPROVCRObject.m_DataProviderPrefix = m_DataProviderPrefix
        xmlPROVCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlPROVCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlPROVCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlPROVCRObject.m_SQLOutputFile = m_SQLOutputFile
        xmlPROVCRObject.m_CommandTimeout = m_CommandTimeout
        xmlPROVCRObject.m_RowsPerTransaction = m_RowsPerTransaction
        xmlPROVCRObject.m_AppendSQLWith = m_AppendSQLWith
        xmlPROVCRObject.m_PreTransactionSQL = m_PreTransactionSQL
        xmlPROVCRObject.m_PostTransactionSQL = m_PostTransactionSQL
        xmlPROVCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlPROVCRObject.m_DropTable = m_DropTable
        MyBase.SyncronizeSerializedMembers()
    End Sub
    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers: it copies the snapshot back into the fields, then
    ''' restores the base members. It needs a non-Nothing xmlPROVCRObject.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        m_ServerWaitTime = xmlPROVCRObject.m_ServerWaitTime
        m_ReadAmount = xmlPROVCRObject.m_ReadAmount
        ' Going through the TextEncoding setter turns the stored enum back into the matching
        ' shared Encoding instance.
        TextEncoding = xmlPROVCRObject.m_PROVEncoding
        m_DNSName = xmlPROVCRObject.m_DNSName
        m_UserName = xmlPROVCRObject.m_UserName
        m_Password = xmlPROVCRObject.m_Password
        m_HiddenPassword = xmlPROVCRObject.m_HiddenPassword
        m_TableName = xmlPROVCRObject.m_TableName
        m_Server = xmlPROVCRObject.m_Server
        m_Catalog = xmlPROVCRObject.m_Catalog
        m_Action = xmlPROVCRObject.m_Action
        m_GenerateSQL = xmlPROVCRObject.m_GenerateSQL
        m_SQL = xmlPROVCRObject.m_SQL
        m_WHERE = xmlPROVCRObject.m_WHERE
        m_HAVING = xmlPROVCRObject.m_HAVING
        m_ConnectString = xmlPROVCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlPROVCRObject.m_OtherConnectStringParams
        m_PreDML = xmlPROVCRObject.m_PreDML
        m_PostDML = xmlPROVCRObject.m_PostDML
        m_DataProviderPrefix = xmlPROVCRObject.m_DataProviderPrefix
        m_OnPreDMLFailure = xmlPROVCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlPROVCRObject.m_OnPostDMLFailure
        m_DateTimeFormat = xmlPROVCRObject.m_DateTimeFormat
        m_SQLOutputFile = xmlPROVCRObject.m_SQLOutputFile
        m_CommandTimeout = xmlPROVCRObject.m_CommandTimeout
        m_RowsPerTransaction = xmlPROVCRObject.m_RowsPerTransaction
        m_AppendSQLWith = xmlPROVCRObject.m_AppendSQLWith
        m_PreTransactionSQL = xmlPROVCRObject.m_PreTransactionSQL
        m_PostTransactionSQL = xmlPROVCRObject.m_PostTransactionSQL
        m_CreateTableSQL = xmlPROVCRObject.m_CreateTableSQL
        m_DropTable = xmlPROVCRObject.m_DropTable
        MyBase.InitializeSerializedMembers()
    End Sub
    ''' <summary>
    ''' Collects errors and warnings for the object's current settings; IsOutput adds the
    ''' output-only checks. It returns Nothing, not an empty list, when nothing is found, so callers
    ''' must test for Nothing.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim col As New ArrayList
        Dim objColumn As CRFs.CRStructure.FileStructure
        Dim FoundKey As Boolean
        Dim WriteFlagsFalse As Boolean
        Dim objWarning As ValidationWarningClass

        If IsOutput Then
            ' Only output objects need an Action; input objects are left at None by Initialize.
            If m_Action = PROVActions.None Then
                objWarning = New ValidationWarningClass
                objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                objWarning.ObjectType = "dotnetProvider"
                objWarning.Comment = "Output objects require the Action property to be set to something other than None"
                col.Add(objWarning)
            End If
        End If

        ' A missing or empty ColumnLayout is reported as a warning, not an error, so it does not
        ' block on its own.
        If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
            objWarning = New ValidationWarningClass
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
            objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            objWarning.ObjectType = "dotnetProvider"
            objWarning.Comment = "No columns are defined for this object in the ColumnLayout property"
            col.Add(objWarning)
        End If

        ' Nothing and whitespace-only values both produce the same Server error; the else branch
        ' covers Nothing.
        If m_Server IsNot Nothing Then
            If m_Server.Trim = "" Then
                objWarning = New ValidationWarningClass
                objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                objWarning.ObjectType = "dotnetProvider"
                objWarning.Comment = "No Server is defined for this object"
                col.Add(objWarning)
            End If
        Else
            objWarning = New ValidationWarningClass
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            objWarning.ObjectType = "dotnetProvider"
            objWarning.Comment = "No Server is defined for this object"
            col.Add(objWarning)
        End If

        ' Same two-way check as the server: Nothing and blank table names give the same error.
        If m_TableName IsNot Nothing Then
            If m_TableName.Trim = "" Then
                objWarning = New ValidationWarningClass
                objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                objWarning.ObjectType = "dotnetProvider"
                objWarning.Comment = "No Table name has been defined"
                col.Add(objWarning)
            End If
        Else
            objWarning = New ValidationWarningClass
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            objWarning.ObjectType = "dotnetProvider"
            objWarning.Comment = "No Table name has been defined"
            col.Add(objWarning)
        End If
        If Me.Alias.Trim = "" Then
            objWarning = New ValidationWarningClass
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            objWarning.ObjectType = "dotnetProvider"
            objWarning.Comment = "Alias cannot be null"
            col.Add(objWarning)
        End If
        If Me.Name.Trim = "" Then
            objWarning = New ValidationWarningClass
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            objWarning.ObjectType = "dotnetProvider"
            objWarning.Comment = "Object Name property cannot be null"
            col.Add(objWarning)
        End If
        ' The prefix is required for every object, input or output, and is checked for Nothing and
        ' blank alike.
        If m_DataProviderPrefix IsNot Nothing Then
            If m_DataProviderPrefix.Trim = "" Then
                objWarning = New ValidationWarningClass
                objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                objWarning.ObjectType = "dotnetProvider"
                objWarning.Comment = "DataProviderPrefix must be entered"
                col.Add(objWarning)
            End If
        Else
            objWarning = New ValidationWarningClass
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
            objWarning.ObjectType = "dotnetProvider"
            objWarning.Comment = "DataProviderPrefix must be entered"
            col.Add(objWarning)
        End If

        Try
            ' Only these three actions match rows by key. If ColumnLayout is Nothing, no key is
            ' found and the key error is reported too.
            If IsOutput AndAlso (m_Action = PROVActions.UpdateOnly Or m_Action = PROVActions.UpdateOrInsertNew Or m_Action = PROVActions.DeleteOnKeyMatch) Then
                FoundKey = False
                If Me.ColumnLayout IsNot Nothing Then
                    For Each objColumn In Me.ColumnLayout
                        If objColumn.IsKey = True Then
                            FoundKey = True
                            Exit For
                        End If
                    Next
                End If
                If FoundKey = False Then
                    objWarning = New ValidationWarningClass
                    objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                    objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    objWarning.ObjectType = "dotnetProvider"
                    objWarning.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                    col.Add(objWarning)
                End If
            End If
        Catch ex As Exception
        End Try

        ' Any single column with ShouldWrite set clears the flag. The error appears only when a
        ' ColumnLayout exists and every column is marked not to write.
        Try
            If IsOutput Then
                WriteFlagsFalse = True
                ' With no ColumnLayout this check is skipped, since the earlier ColumnLayout
                ' warning already covers that case.
                If Not Me.ColumnLayout Is Nothing Then
                    For Each objColumn In Me.ColumnLayout
                        If objColumn.ShouldWrite = True Then
                            WriteFlagsFalse = False
                        End If
                    Next
                    If WriteFlagsFalse Then
                        objWarning = New ValidationWarningClass
                        objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                        objWarning.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        objWarning.ObjectType = "dotnetProvider"
                        objWarning.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        col.Add(objWarning)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        ' An empty result is turned into Nothing here.
        If col.Count = 0 Then col = Nothing
        Return col
    End Function

    ''' <summary>
    ''' Joins the non-blank parts in a fixed order: server, user, password, catalog, then extra
    ''' parameters. A semicolon goes in only when the text so far is non-empty and does not already
    ''' end in one. For example, server "srv1", user "bob", blank password, catalog "Sales" and
    ''' extras "Timeout=30" give "Data Source=srv1;User ID=bob;Initial Catalog=Sales;Timeout=30".
    ''' The result is also cached in m_ConnectString.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        Dim ConnectionString As String = ""
        Dim DecodedOtherParams As String
        If m_Server IsNot Nothing Then
            If m_Server.Trim <> "" Then ConnectionString &= "Data Source=" & m_Server
        End If
        If m_UserName IsNot Nothing Then
            If m_UserName.Trim <> "" Then
                ' The end check stops a doubled separator when an earlier part ended with a
                ' semicolon.
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If
                ConnectionString &= "User ID=" & m_UserName
            End If
        End If
        If m_Password IsNot Nothing Then
            If m_Password.Trim <> "" Then
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If
                ConnectionString &= "Password=" & m_Password
            End If
        End If
        If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If
                ConnectionString &= "Initial Catalog=" & m_Catalog
            End If
        End If
        If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim <> "" Then
                ' ForCode doubles each double quote, the escape form used inside Visual Basic
                ' string literals. For example, App="X" becomes App=""X"".
                If ct = ConnectStringTypes.ForCode Then
                    If InStr(m_OtherConnectStringParams, """") > 0 Then
                        DecodedOtherParams = m_OtherConnectStringParams.Replace("""", """""")
                    Else
                        DecodedOtherParams = m_OtherConnectStringParams
                    End If
                    If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                        ConnectionString &= ";"
                    End If
                    ConnectionString &= DecodedOtherParams
                Else
                    If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                        ConnectionString &= ";"
                    End If
                    ConnectionString &= m_OtherConnectStringParams
                End If
            End If
        End If
        m_ConnectString = ConnectionString
        Return m_ConnectString
    End Function
    ''' <summary>
    ''' Used by the connection-related setters and by SetConnectionInfo, so m_ConnectString is
    ''' refreshed in the ForCode form after each such change.
    ''' </summary>
    Public Function BuildConnectString() As String
        Return _BuildConnectString(ConnectStringTypes.ForCode)
    End Function
    Public Function BuildConnectStringInternal() As String
        Return _BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Copies the connection fields out through ByRef parameters. sDataSource gets the DataProvider
    ''' value, not the server, and the result is always True.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, _
      ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean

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
    ''' Sets all connection fields in one call and rebuilds the cached connection string. Unlike the
    ''' single setters, it does not flag the document as changed. It always returns True.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, _
      ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean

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
    ''' Builds the same layout as _BuildConnectString, with the password shown as one asterisk per
    ''' character (for example "abc" becomes "***") and the extra parameters inserted without quote
    ''' doubling.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        Dim ConnectionString As String = ""
        Dim i As Integer
        Dim StrPwd As String = ""
        ' The mask keeps the password's full length, spaces included, while the password part
        ' below is added only when the trimmed password is non-empty.
        If m_Password IsNot Nothing AndAlso m_Password.Length > 0 Then
            For i = 0 To m_Password.Length - 1
                StrPwd &= "*"
            Next
        End If
        If m_Server IsNot Nothing Then
            If m_Server.Trim <> "" Then ConnectionString &= "Data Source=" & m_Server
        End If
        If m_UserName IsNot Nothing Then
            If m_UserName.Trim <> "" Then
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If
                ConnectionString &= "User ID=" & m_UserName
            End If
        End If
        If m_Password IsNot Nothing Then
            If m_Password.Trim <> "" Then
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If
                ConnectionString &= "Password=" & StrPwd
            End If
        End If
        If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If
                ConnectionString &= "Initial Catalog=" & m_Catalog
            End If
        End If
        If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim <> "" Then
                If ConnectionString.Length > 0 AndAlso ConnectionString.Chars(ConnectionString.Length - 1) <> ";" Then
                    ConnectionString &= ";"
                End If

                ConnectionString &= m_OtherConnectStringParams

            End If
        End If
        m_ConnectString = ConnectionString
        Return m_ConnectString
    End Function
    ''' <summary>
    ''' Returns a new list on each call, so a caller can change it without affecting later calls.
    ''' </summary>
    Public Function GetCapableConversions() As ArrayList
        Dim Capable As New ArrayList
        Capable.Add("MSSQL")
        Capable.Add("SQLBULK")
        Capable.Add("ODPNET")
        Capable.Add("MYSQL")
        Capable.Add("DBSWITCHER")
        Return Capable
    End Function
    ''' <summary>
    ''' Opens the property panel with True as the first argument, unlike the selection handler. It
    ''' uses the same position formula as FileStructureChanged but has no guard for a missing
    ''' container.
    ''' </summary>
    Private Sub PROVCRObjectIcon_F4()
        Dim x As Integer
        Dim y As Integer
        x = CInt((Me.Container.Left + Me.Container.Width) / 3)
        y = CInt((Me.Container.Top + Me.Container.Height) / 5)
        Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
    End Sub

    ''' <summary>
    ''' Same position and panel call as the F4 handler, but with False as the first argument.
    ''' </summary>
    Private Sub PROVCRObjectIcon_Selected()
        Dim x As Integer
        Dim y As Integer
        x = CInt((Me.Container.Left + Me.Container.Width) / 3)
        y = CInt((Me.Container.Top + Me.Container.Height) / 5)
        Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
    End Sub
    ''' <summary>
    ''' Either opens the column layout editor with the document's current roles or acts like F4,
    ''' depending on a document-level setting.
    ''' </summary>
    Private Sub PROVCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        If Me.XDocument.DblClickObjectOpensColumnLayout Then
            Dim ra As ArrayList = Me.XDocument.CurrentRoles
            Dim frmStructure As New FileStructureForm(Me, ra)

            ' The form is modal, so it is disposed only after the user closes it.
            frmStructure.ShowDialog()
            frmStructure.Dispose()
            frmStructure = Nothing
        Else
            PROVCRObjectIcon_F4()
        End If
    End Sub
#Region " Shared Properties "
    <System.Xml.Serialization.XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore(), Browsable(False)> _
    Public Overloads Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), Browsable(False), Category("Data Settings")> _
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
    ''' The grid-facing form of the encoding, which the serialization code also goes through.
    ''' </summary>
    <Browsable(True), System.Xml.Serialization.XmlIgnore(), Category("Data Settings"), Description("Sets the type of Text Encoding to use")> _
    Public Overloads Property TextEncoding() As PROVEncodingTypes
        Get
            Dim RetEncoding As PROVEncodingTypes
            ' The checks compare object identity in order, and the last match wins. If nothing
            ' matches, RetEncoding keeps its zero value, which is Default.
            If m_Encoding Is System.Text.Encoding.ASCII Then
                RetEncoding = PROVEncodingTypes.ASCII
            End If
            If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then
                RetEncoding = PROVEncodingTypes.BigEndianUnicode
            End If
            If m_Encoding Is System.Text.Encoding.Default Then
                RetEncoding = PROVEncodingTypes.Default
            End If
            If m_Encoding Is System.Text.Encoding.Unicode Then
                RetEncoding = PROVEncodingTypes.Unicode
            End If
            If m_Encoding Is System.Text.Encoding.UTF7 Then
                RetEncoding = PROVEncodingTypes.UTF7
            End If
            If m_Encoding Is System.Text.Encoding.UTF8 Then
                RetEncoding = PROVEncodingTypes.UTF8
            End If
            Return RetEncoding
        End Get
        Set(ByVal Value As PROVEncodingTypes)
            ' Every enum value maps to exactly one shared instance; the document is flagged as
            ' changed whatever the value.
            If Value = PROVEncodingTypes.ASCII Then
                m_Encoding = System.Text.Encoding.ASCII
            End If
            If Value = PROVEncodingTypes.BigEndianUnicode Then
                m_Encoding = System.Text.Encoding.BigEndianUnicode
            End If
            If Value = PROVEncodingTypes.Default Then
                m_Encoding = System.Text.Encoding.Default
            End If
            If Value = PROVEncodingTypes.Unicode Then
                m_Encoding = System.Text.Encoding.Unicode
            End If
            If Value = PROVEncodingTypes.UTF7 Then
                m_Encoding = System.Text.Encoding.UTF7
            End If
            If Value = PROVEncodingTypes.UTF8 Then
                m_Encoding = System.Text.Encoding.UTF8
            End If
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Accepts any Encoding object. One that is not among the six shared instances is reported, and
    ''' therefore saved, as Default by TextEncoding.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), Browsable(False)> _
    Public Shadows Property Encoding() As System.Text.Encoding
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As System.Text.Encoding)
            m_Encoding = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the connection string on set, although this value is not part of the text that
    ''' _BuildConnectString produces.
    ''' </summary>
    <Category("Data Settings"), Browsable(False), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            m_DNSName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Changing the extras rebuilds the cached connection string in the ForCode form.
    ''' </summary>
    <Category("Data Settings"), System.Xml.Serialization.XmlIgnore(), Description("Other Connect String Parameters"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> _
    Public Overloads Property ConnectStringOtherParams() As String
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
    ''' Checked by ValidateObject, which treats a blank prefix as an error.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), Description("Data Provider Prefix"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Category("Data Settings")> _
    Public Property DataProviderPrefix() As String
        Get
            Return m_DataProviderPrefix
        End Get
        Set(ByVal Value As String)
            m_DataProviderPrefix = Value
            SetDocChanged(True)
        End Set
    End Property

    <Description("Default date format for incoming DateTime type columns"), _
    Category("Data Settings"), System.Xml.Serialization.XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), _
    Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
     Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore(), Description("Path and filename to SQL output file (output only). Set to log SQL statements."), Category("SQL")> _
    Public Property SQLOutputFile() As String
        Get

            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' PreDML and PostDML setters do not refresh DMLExists; that happens only in UpdateDMLExists,
    ''' which SetExternalMembers calls.
    ''' </summary>
    <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), Category("SQL"), Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property
    <Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), Category("SQL"), Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property
    <Category("Transactional Properties"), Description("SQL Code to prepend when using transaction-based SQL (ex: BEGIN)"), Editor(GetType(UITypePreTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PreTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property
    <Description("SQL Code to append to the end of the SQL transaction batch when using transaction-based SQL (ex: END;)"), Category("Transactional Properties"), Editor(GetType(UITypePostTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PostTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Values above 1 need batch capability on the attached document. Without it, a message is
    ''' shown and the value falls back to 1 with no change flag. With no document attached, any
    ''' value is accepted.
    ''' </summary>
    <Category("Transactional Properties"), Description("Number of SQL rows to process in a single database transaction set"), System.Xml.Serialization.XmlIgnore()> _
       Public Shadows Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            If Value > 1 AndAlso Me.XDocument IsNot Nothing AndAlso Not Me.XDocument.HasBatchSQLCapability Then
                MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation, "License Manager")
                m_RowsPerTransaction = 1
            Else
                m_RowsPerTransaction = Value
                SetDocChanged(True)
            End If
        End Set
    End Property
    <Category("SQL"), Description("Character to append to the end of all SQL Statements when using batch transactions"), System.Xml.Serialization.XmlIgnore()> _
    Public Shadows Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            ' Blank or empty input clears the setting. Otherwise, the trimmed length must be
            ' exactly 1, but the untrimmed value is stored, so " ; " is saved with its spaces. A
            ' rejected value keeps the old one.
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
    <Category("SQL"), Description("Action to take if PreDML Statement fails"), System.Xml.Serialization.XmlIgnore()> _
    Public Property OnPreDMLFailure() As PROVPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As PROVPrePostActions)
            m_OnPreDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property
    <Category("SQL"), Description("Action to take if PostDML Statement fails"), System.Xml.Serialization.XmlIgnore()> _
    Public Property OnPostDMLFailure() As PROVPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As PROVPrePostActions)
            m_OnPostDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property
    <Category("SQL"), Description("Create table statement: used to pre-create an output table prior to running the job"), System.Xml.Serialization.XmlIgnore(), Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property CreateTable() As String
        Get
            Return m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            m_CreateTableSQL = Value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Returns "DROP TABLE " followed by the table name, for example "DROP TABLE Orders", when
    ''' DropTable is set, and an empty string otherwise.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> _
       Public ReadOnly Property GetDropTableStatement() As String
        Get
            If m_DropTable Then
                Return "DROP TABLE " & m_TableName
            Else
                Return ""
            End If
        End Get
    End Property
    <Description("Username and Password used to connect to the data source"), Category("Data Settings"), NotifyParentProperty(True), System.Xml.Serialization.XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Overloads Property SignOn() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), Browsable(False)> _
    Public Overloads Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Negative values are stored as 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Category("Data Settings"), Description("Max seconds to wait for a command to complete")> _
    Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' The document is flagged before the SELECT text is rebuilt, so SQLBuilder sees the new table
    ''' name already stored.
    ''' </summary>
    <Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Database Table name"), Category("Data Settings"), System.Xml.Serialization.XmlIgnore()> _
    Public Overloads Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value
            SetDocChanged(True)
            If m_GenerateSQL = PROVSQLGenerate.Yes Then
                Dim b As New SQLBuilder(Me)
                m_SQL = b.BuildSelectSQLStatement
                b = Nothing
            End If
        End Set
    End Property
    <Category("Data Settings"), NotifyParentProperty(True), System.Xml.Serialization.XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), Description("Database Server name")> _
    Public Overloads Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore(), Description("Database Catalog if applicable"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Category("Data Settings")> _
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
    ''' <summary>
    ''' Changing the action also rebuilds the SELECT text while generation is on, so any hand edit
    ''' of SQLSelect is replaced.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), Category("Data Settings"), Description("Update type used for output data sources only")> _
    Public Shadows Property Action() As PROVActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As PROVActions)
            m_Action = Value
            SetDocChanged(True)
            If m_GenerateSQL = PROVSQLGenerate.Yes Then
                Dim b As New SQLBuilder(Me)
                m_SQL = b.BuildSelectSQLStatement
                b = Nothing
            End If  ' using here to force the SQL to rebuilt
        End Set
    End Property
    ''' <summary>
    ''' Turning generation on rebuilds the SQL at once. Turning it off keeps the last text so it can
    ''' be edited by hand.
    ''' </summary>
    <Description("Should the system attempt to generate the SQL"), System.Xml.Serialization.XmlIgnore(), Category("SQL")> _
    Public Property GenerateSQL() As PROVSQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As PROVSQLGenerate)
            m_GenerateSQL = Value
            SetDocChanged(True)
            If Value = PROVSQLGenerate.Yes Then
                Dim b As New SQLBuilder(Me)
                m_SQL = b.BuildSelectSQLStatement
                b = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' A hand-written value stays only until the next regeneration while GenerateSQL is Yes.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("SQL"), Description("SQL Select Statement: used for input data objects")> _
    Public Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> _
    Public Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            m_WHERE = Value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), System.Xml.Serialization.XmlIgnore()> _
    Public Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Rebuilt on every read with the password masked, so the property grid never shows the real
    ''' password.
    ''' </summary>
    <Category("Data Settings"), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Description("Connect String used for this Data Object"), System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property ConnectString() As String
        Get
            Return BuildViewableConnectString()
        End Get
    End Property
#End Region

End Class
End Namespace
