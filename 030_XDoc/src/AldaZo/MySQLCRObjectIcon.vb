' Wraps one MySQL data object on a document canvas: it holds the object's connection, SQL,
' transaction and caching settings, shows them as property-grid properties, builds connect strings
' from them and checks them in ValidateObject. Every MySQL-specific setting lives in a private
' field and is copied into and out of the public xmlMySQLCRObject holder by
' SyncronizeSerializedMembers and InitializeSerializedMembers. That copy has to bracket any
' serialization, as Clone does. Most property setters mark the owning document changed. Server,
' user and catalog setters rebuild the connect string, and TableName, Action and GenerateSQL
' setters regenerate the select SQL through SQLBuilder while GenerateSQL is Yes.
#Region "Imports"
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.ComponentModel
#End Region

Namespace AldaZo
    <Serializable()> _
    Public Class MySQLCRObjectIcon : Inherits XDoc.AldaZo.CRObjectIcon : Implements ISerializable

#Region "Declarations"

        'the following members are specific to MySQL objects
        Public Enum ConnectStringTypes
            ForCode = 0
            ForInternal = 1
        End Enum

        ''' <summary>
        ''' The live connection is excluded from XML, so a clone made through XmlSerializer comes
        ''' back with no connection until SetExternalMembers supplies one.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As PelreTo.PririRia.SmartConnection
        Private m_ServerWaitTime As Integer
        ''' <summary>
        ''' Has no Browsable property, so it can change only through code or through the serialized
        ''' holder.
        ''' </summary>
        Private m_ReadAmount As Long
        ''' <summary>
        ''' Kept as an Encoding instance rather than an enum. TextEncoding maps it to
        ''' MySQLEncodingTypes by reference, and only that enum value is serialized.
        ''' </summary>
        Private m_Encoding As System.Text.Encoding
        Private m_DNSName As String
        Private m_UserName As String
        Private m_Password As String
        ''' <summary>
        ''' Copied to and from the holder alongside m_Password but never assigned by any member
        ''' shown here.
        ''' </summary>
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_Catalog As String
        Private m_Server As String

        ''' <summary>
        ''' Initialize defaults this to None for input and reference objects and to InsertOnly for
        ''' all others, and ValidateObject rejects None on an output object.
        ''' </summary>
        Private m_Action As MySQLActions
        Public Enum MySQLActions
            None = 0
            ClearThenInsert = 1
            InsertOnly = 2
            UpdateOnly = 3
            UpdateOrInsertNew = 4
            ''' <summary>
            ''' UpdateOnly, UpdateOrInsertNew and DeleteOnKeyMatch need at least one key column in
            ''' ColumnLayout, as ValidateObject checks.
            ''' </summary>
            DeleteOnKeyMatch = 5
        End Enum
        Private m_GenerateSQL As MySQLSQLGenerate
        Public Enum MySQLSQLGenerate
            ''' <summary>
            ''' Yes means any change to TableName, Action or the column layout overwrites m_SQL with
            ''' freshly built select text, discarding hand edits.
            ''' </summary>
            Yes = 0
            No = 1
        End Enum
        Private m_SQL As String
        Private m_WHERE As String
        Private m_HAVING As String
        ''' <summary>
        ''' Holds whichever connect string was built last, by BuildConnectString,
        ''' BuildConnectStringInternal or BuildViewableConnectString, so it can hold the masked form
        ''' and is serialized that way.
        ''' </summary>
        Private m_ConnectString As String
        Private m_OtherConnectStringParams As String
        Private m_PreDML As String, m_PostDML As String
        Private m_OnPreDMLFailure As MySQLPrePostActions
        Private m_OnPostDMLFailure As MySQLPrePostActions
        Public Enum MySQLPrePostActions
            AbortJob = 0
            ContinueOn = 1
        End Enum
        Public Enum MySQLEncodingTypes
            ''' <summary>
            ''' Zero is also what the TextEncoding getter returns when m_Encoding matches none of
            ''' the six listed encodings.
            ''' </summary>
            [Default] = 0
            ASCII = 1
            BigEndianUnicode = 2
            Unicode = 3
            UTF7 = 4
            UTF8 = 5
        End Enum

        Private m_DateTimeFormat As String
        Private m_SQLOutputFile As String
        Private m_CommandTimeout As Integer
        ''' <summary>
        ''' Initialize sets this to 1000. The setter falls back to 1 when the document lacks batch
        ''' SQL capability.
        ''' </summary>
        Private m_RowsPerTransaction As Integer
        ''' <summary>
        ''' Limited to one character, or empty, by the AppendSQLWith setter.
        ''' </summary>
        Private m_AppendSQLWith As String

        Private m_PreTransactionSQL As String
        Private m_PostTransactionSQL As String

        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean

        ''' <summary>
        ''' Never left Nothing after Initialize or InitializeSerializedMembers, because the Cache
        ''' getter dereferences it.
        ''' </summary>
        Private m_CacheObject As CacheObject

        ''' <summary>
        ''' Every property carries XmlIgnore, so this public field is where XmlSerializer finds the
        ''' MySQL settings. It is only current after SyncronizeSerializedMembers has run.
        ''' </summary>
        Public xmlMySQLCRObject As xmlMySQLCRObjectIcon

#End Region

#Region "Construction"
        'the New() constructor sets the intial values for the CRObject
        Sub New(ByRef pDoc As XDoc.AldaZo.XDocument, ByVal pContainer As Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            ' The connection and wait time are stored before Initialize runs. Initialize does not
            ' touch them, so they survive the reset of every other field.
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()
        End Sub

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor and uses it during Clone, so a
        ''' deserialized object first gets the Initialize defaults and then has them overwritten by
        ''' InitializeSerializedMembers.
        ''' </summary>
        Sub New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' Restores only the two holder objects from the binary stream. The working fields keep
        ''' their type defaults until InitializeSerializedMembers copies the holder values back.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New()
            Try
                xmlMySQLCRObject = New xmlMySQLCRObjectIcon
                ' If the value is absent or of the wrong type, the exception sets the holder to
                ' Nothing rather than failing the whole deserialization.
                xmlMySQLCRObject = info.GetValue("xmlMySQLCRObject", GetType(xmlMySQLCRObjectIcon))
            Catch ex As Exception
                xmlMySQLCRObject = Nothing
            End Try
            Try
                XmlCRObjectIconObject = New xmlCRObjectIcon
                XmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
            Catch ex As Exception
                XmlCRObjectIconObject = Nothing
            End Try
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            ' Stores the holder as it stands, so the caller must run SyncronizeSerializedMembers
            ' first or unsaved property changes are lost from the stream.
            info.AddValue("xmlMySQLCRObject", xmlMySQLCRObject)
            Me.Serialize(info, context)
        End Sub

#End Region

#Region "Custom Methods"

        ''' <summary>
        ''' Deep-copies the object by XML round trip. State is pushed into the holder, written to a
        ''' memory stream, the stream is rewound to the start, read back as a new instance, and then
        ''' the holder is unpacked into that instance's fields.
        ''' </summary>
        Public Function Clone() As MySQLCRObjectIcon
            Dim xs As XmlSerializer, newMySQLObject As MySQLCRObjectIcon
            Try
                xs = New XmlSerializer(GetType(MySQLCRObjectIcon)) 'allows cloning objects that were originally placed in the document as other objecttypes (in versions 5.1 or higher) and then converted to MySQL
                Dim ms As New System.IO.MemoryStream
                SyncronizeSerializedMembers()
                xs.Serialize(ms, Me)
                ' Without rewinding, Deserialize would start reading at the end of the stream and
                ' find no document.
                ms.Seek(0, IO.SeekOrigin.Begin)
                newMySQLObject = xs.Deserialize(ms)
                newMySQLObject.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try
            Return newMySQLObject
        End Function

        ''' <summary>
        ''' Clears only the pre/post DML text and resets Action to None. Connection and SQL settings
        ''' are left as they are.
        ''' </summary>
        Public Sub InitCacheProperties()
            m_PreDML = ""
            m_PostDML = ""
            m_Action = MySQLActions.None
        End Sub

        ''' <summary>
        ''' Resets every MySQL field to its default and attaches the F4 and Selected handlers, so
        ''' running it twice on the same instance would attach each handler twice.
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

            ' IOType comes from the base class, so the default action depends on IOType as it
            ' stands when Initialize runs.
            If Me.IOType = CRObjectIcon.IOTypes.PrimaryInput Or Me.IOType = CRObjectIcon.IOTypes.Reference Then
                m_Action = MySQLActions.None
            Else
                m_Action = MySQLActions.InsertOnly
            End If

            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = MySQLPrePostActions.AbortJob
            m_OnPostDMLFailure = MySQLPrePostActions.AbortJob

            m_GenerateSQL = MySQLSQLGenerate.Yes
            m_SQL = ""
            ' Default pattern for reading DateTime columns; "yyyy-MM-dd" formats 5 March 2021 as
            ' 2021-03-05.
            m_DateTimeFormat = "yyyy-MM-dd"
            m_SQLOutputFile = ""
            ' Command timeout in seconds: 1800 is thirty minutes. Zero draws a validation warning.
            m_CommandTimeout = 1800
            m_RowsPerTransaction = 1000
            ' Default terminator appended to each statement in batch transactions.
            m_AppendSQLWith = ";"
            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_CreateTableSQL = ""
            m_DropTable = False

            m_CacheObject = New CacheObject

            xmlMySQLCRObject = New xmlMySQLCRObjectIcon

            ' These handlers assume Container and XDocument are set before the base class raises
            ' the events.
            AddHandler CRObjectF4, AddressOf Me.MySQLCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf Me.MySQLCRObjectIcon_Selected

        End Sub

        ''' <summary>
        ''' A detached object with no XDocument silently skips marking, so setters stay usable
        ''' before SetExternalMembers.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then Me.XDocument.DocumentChanged = Value
        End Sub

        ''' <summary>
        ''' Runs when the base class reports a column-layout change. It regenerates the select SQL
        ''' when generation is on, then reopens the property page near the container.
        ''' </summary>
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
            If Me.m_GenerateSQL = MySQLSQLGenerate.Yes Then
                Dim sb As New XDoc.AldaZo.SQLBuilder(Me)
                Me.m_SQL = sb.BuildSelectSQLStatement
                sb = Nothing
                Me.SetDocChanged(True)
            End If
            'show the properties page if the user hits F4 while the FS window is open
            Try
                If Not Me.Container Is Nothing Then
                    ' VB "/" is floating division and the Integer assignment rounds, so Left 100
                    ' plus Width 501 gives 601 / 3 = 200.33, stored as 200. Top 50 plus Height 400
                    ' gives 450 / 5 = 90.
                    Dim pLeft As Integer = (Me.Container.Left + Me.Container.Width) / 3
                    Dim pTop As Integer = (Me.Container.Top + Me.Container.Height) / 5
                    Me.XDocument.ShowProperties(False, Me, Me.Name, pLeft, pTop)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reattaches runtime-only members after deserialization or cloning. The base overload
        ''' takes the document, container and image lists, then the connection and wait time are
        ''' stored and the DML flag is recomputed from the loaded text.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDoc.AldaZo.XDocument, ByVal pContainer As Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            Me.MyConnection = ptrConn
            Me.m_ServerWaitTime = WaitTime
            UpdateDMLExists()
        End Sub

        ''' <summary>
        ''' DMLExists becomes True when either PreDML or PostDML holds non-blank text. Nothing and
        ''' whitespace-only both count as empty, so "  " on both sides leaves it False.
        ''' </summary>
        Public Sub UpdateDMLExists()
            Me.DMLExists = False
            If Not Me.m_PreDML Is Nothing Then If Not Me.m_PreDML.Trim = "" Then DMLExists = True
            If Not Me.m_PostDML Is Nothing Then If Not Me.m_PostDML.Trim = "" Then DMLExists = True
        End Sub

#Region "XML Serializing Overrides"

        ''' <summary>
        ''' Copies each field into the holder before the base class syncs its own members. Any new
        ''' field must be added here and in InitializeSerializedMembers or it will not survive save
        ''' or clone.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlMySQLCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlMySQLCRObject.m_ReadAmount = m_ReadAmount
            ' Goes through TextEncoding, so an Encoding instance outside the six known ones is
            ' saved as Default.
            xmlMySQLCRObject.m_MySQLEncoding = TextEncoding
            xmlMySQLCRObject.m_DNSName = m_DNSName
            xmlMySQLCRObject.m_UserName = m_UserName
            xmlMySQLCRObject.m_Password = m_Password
            xmlMySQLCRObject.m_HiddenPassword = m_HiddenPassword
            xmlMySQLCRObject.m_TableName = m_TableName
            xmlMySQLCRObject.m_Server = m_Server
            xmlMySQLCRObject.m_Catalog = m_Catalog
            xmlMySQLCRObject.m_Action = m_Action
            xmlMySQLCRObject.m_GenerateSQL = m_GenerateSQL
            xmlMySQLCRObject.m_SQL = m_SQL
            xmlMySQLCRObject.m_WHERE = m_WHERE
            xmlMySQLCRObject.m_HAVING = m_HAVING
            xmlMySQLCRObject.m_ConnectString = m_ConnectString
            xmlMySQLCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlMySQLCRObject.m_PreDML = m_PreDML
            xmlMySQLCRObject.m_PostDML = m_PostDML
            xmlMySQLCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlMySQLCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlMySQLCRObject.m_DateTimeFormat = m_DateTimeFormat
            xmlMySQLCRObject.m_SQLOutputFile = Me.m_SQLOutputFile
            xmlMySQLCRObject.m_CommandTimeout = Me.m_CommandTimeout
            xmlMySQLCRObject.m_RowsPerTransaction = Me.m_RowsPerTransaction
            xmlMySQLCRObject.m_AppendSQLWith = m_AppendSQLWith
            xmlMySQLCRObject.m_PreTransactionSQL = m_PreTransactionSQL
            xmlMySQLCRObject.m_PostTransactionSQL = m_PostTransactionSQL
            xmlMySQLCRObject.m_CreateTableSQL = m_CreateTableSQL
            xmlMySQLCRObject.m_DropTable = m_DropTable
            xmlMySQLCRObject.m_CacheObject = m_CacheObject

            ' The base class syncs last, so this override is complete before any base-level
            ' serialization step runs.
            MyBase.SyncronizeSerializedMembers()

        End Sub

        ''' <summary>
        ''' Mirror of SyncronizeSerializedMembers: each holder value is copied back into its field,
        ''' then the base class restores its own members.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            m_ServerWaitTime = xmlMySQLCRObject.m_ServerWaitTime
            m_ReadAmount = xmlMySQLCRObject.m_ReadAmount
            ' Uses the TextEncoding setter, which also marks the document changed when one is
            ' attached.
            TextEncoding = xmlMySQLCRObject.m_MySQLEncoding
            m_DNSName = xmlMySQLCRObject.m_DNSName
            m_UserName = xmlMySQLCRObject.m_UserName
            m_Password = xmlMySQLCRObject.m_Password
            m_HiddenPassword = xmlMySQLCRObject.m_HiddenPassword
            m_TableName = xmlMySQLCRObject.m_TableName
            m_Server = xmlMySQLCRObject.m_Server
            m_Catalog = xmlMySQLCRObject.m_Catalog
            m_Action = xmlMySQLCRObject.m_Action
            m_GenerateSQL = xmlMySQLCRObject.m_GenerateSQL
            m_SQL = xmlMySQLCRObject.m_SQL
            m_WHERE = xmlMySQLCRObject.m_WHERE
            m_HAVING = xmlMySQLCRObject.m_HAVING
            m_ConnectString = xmlMySQLCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlMySQLCRObject.m_OtherConnectStringParams
            m_PreDML = xmlMySQLCRObject.m_PreDML
            m_PostDML = xmlMySQLCRObject.m_PostDML
            m_OnPreDMLFailure = xmlMySQLCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlMySQLCRObject.m_OnPostDMLFailure
            m_DateTimeFormat = xmlMySQLCRObject.m_DateTimeFormat
            m_SQLOutputFile = xmlMySQLCRObject.m_SQLOutputFile
            m_CommandTimeout = xmlMySQLCRObject.m_CommandTimeout
            m_RowsPerTransaction = xmlMySQLCRObject.m_RowsPerTransaction
            m_AppendSQLWith = xmlMySQLCRObject.m_AppendSQLWith
            m_PreTransactionSQL = xmlMySQLCRObject.m_PreTransactionSQL
            m_PostTransactionSQL = xmlMySQLCRObject.m_PostTransactionSQL
            m_CreateTableSQL = xmlMySQLCRObject.m_CreateTableSQL
            m_DropTable = xmlMySQLCRObject.m_DropTable

            m_CacheObject = xmlMySQLCRObject.m_CacheObject
            ' A holder saved without a cache object yields Nothing here, so a fresh CacheObject is
            ' put in its place.
            If m_CacheObject Is Nothing Then m_CacheObject = New CacheObject

            MyBase.InitializeSerializedMembers()
        End Sub

#End Region

        ''' <summary>
        ''' Builds a list of ValidationWarningClass entries. Output-only checks run when IsOutput is
        ''' True. The result is Nothing, not an empty list, when nothing is found, so callers must
        ''' test for Nothing.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim retArray As New ArrayList, tmpCRFs As CRFs.CRStructure.FileStructure, keyFound As Boolean, anyWrite As Boolean, tmpObj As ValidationWarningClass
            If IsOutput = True Then
                If Me.m_Action = MySQLActions.None Then
                    tmpObj = New ValidationWarningClass
                    tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                    tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    tmpObj.ObjectType = "MySQL"
                    tmpObj.Comment = "Output objects require the Action property to be set to something other than None"
                    retArray.Add(tmpObj)
                End If
            End If
            ' A missing or empty column layout is only a warning, while the other checks here are
            ' errors.
            If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
                tmpObj = New ValidationWarningClass
                tmpObj.WarningType = ValidationWarningClass.WarningTypes.Warning
                tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                tmpObj.ObjectType = "MySql"
                tmpObj.Comment = "No columns are defined for this object in the ColumnLayout property"
                retArray.Add(tmpObj)
            End If
            ' A Nothing server and a blank one produce the same error entry.
            If Not Me.m_Server Is Nothing Then
                If Me.m_Server.Trim = "" Then
                    tmpObj = New ValidationWarningClass
                    tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                    tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    tmpObj.ObjectType = "MySql"
                    tmpObj.Comment = "No Server is defined for this object"
                    retArray.Add(tmpObj)
                End If
            Else
                tmpObj = New ValidationWarningClass
                tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                tmpObj.ObjectType = "MySql"
                tmpObj.Comment = "No Server is defined for this object"
                retArray.Add(tmpObj)
            End If
            If Not Me.m_TableName Is Nothing Then
                If Me.m_TableName.Trim = "" Then
                    tmpObj = New ValidationWarningClass
                    tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                    tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    tmpObj.ObjectType = "MySql"
                    tmpObj.Comment = "No Table name has been defined"
                    retArray.Add(tmpObj)
                End If
            Else
                tmpObj = New ValidationWarningClass
                tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                tmpObj.ObjectType = "MySql"
                tmpObj.Comment = "No Table name has been defined"
                retArray.Add(tmpObj)
            End If
            If Me.Alias.Trim = "" Then
                tmpObj = New ValidationWarningClass
                tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                tmpObj.ObjectType = "MySql"
                tmpObj.Comment = "Alias cannot be null"
                retArray.Add(tmpObj)
            End If
            If Me.Name.Trim = "" Then
                tmpObj = New ValidationWarningClass
                tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                tmpObj.ObjectType = "MySql"
                tmpObj.Comment = "Object Name property cannot be null"
                retArray.Add(tmpObj)
            End If
            Try
                ' Only exactly zero is flagged; the CommandTimeout setter already turns negative
                ' values into zero.
                If Me.m_CommandTimeout = 0 Then
                    tmpObj = New ValidationWarningClass
                    tmpObj.WarningType = ValidationWarningClass.WarningTypes.Warning
                    tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    tmpObj.ObjectType = "MySql"
                    tmpObj.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    retArray.Add(tmpObj)
                End If
            Catch ex As Exception
            End Try
            Try
                ' Key columns matter only for output actions that match existing rows;
                ' ClearThenInsert and InsertOnly skip this check.
                If IsOutput = True AndAlso (Me.m_Action = MySQLActions.UpdateOnly Or Me.m_Action = MySQLActions.UpdateOrInsertNew Or Me.m_Action = MySQLActions.DeleteOnKeyMatch) Then
                    keyFound = False
                    If Me.ColumnLayout IsNot Nothing Then
                        ' Stops at the first column marked IsKey, since one key is enough to pass.
                        For Each tmpCRFs In Me.ColumnLayout
                            If tmpCRFs.IsKey = True Then
                                keyFound = True
                                Exit For
                            End If
                        Next
                    End If
                    If keyFound = False Then
                        tmpObj = New ValidationWarningClass
                        tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                        tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        tmpObj.ObjectType = "MySql"
                        tmpObj.Comment = "No Key set in ColumnLayout.  " & Me.m_Action.ToString & " requires a key column to be defined"
                        retArray.Add(tmpObj)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If IsOutput = True Then
                    ' Starts True and drops to False as soon as any column has ShouldWrite set. It
                    ' stays True, and raises the error, only when no column writes; a Nothing
                    ' layout skips the check entirely.
                    anyWrite = True
                    If Not Me.ColumnLayout Is Nothing Then
                        For Each tmpCRFs In Me.ColumnLayout
                            If tmpCRFs.ShouldWrite = True Then
                                anyWrite = False
                            End If
                        Next
                        If anyWrite = True Then
                            tmpObj = New ValidationWarningClass
                            tmpObj.WarningType = ValidationWarningClass.WarningTypes.Error
                            tmpObj.ObjectName = Me.Name & " (" & Me.Alias & ")"
                            tmpObj.ObjectType = "MySql"
                            tmpObj.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            retArray.Add(tmpObj)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Turns an empty result into Nothing.
            If retArray.Count = 0 Then retArray = Nothing
            Return retArray
        End Function

        Public Function GetActionAsString() As String
            Return m_Action.ToString
        End Function

        ''' <summary>
        ''' Returns a fixed list of three conversion target names, the same for every instance and
        ''' setting.
        ''' </summary>
        Public Function GetCapableConversions() As ArrayList
            Dim tmpArray As New ArrayList
            tmpArray.Add("MSSQL")
            tmpArray.Add("SQLBULK")
            tmpArray.Add("ODPNET")
            Return tmpArray
        End Function

        ''' <summary>
        ''' Hands back the raw stored values, including the plain password, through ByRef parameters
        ''' and always returns True.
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
        ''' Replaces all seven connection parts at once and rebuilds the ForCode connect string. It
        ''' always returns True and does not mark the document changed.
        ''' </summary>
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
            Me.m_TableName = sTblName
            Me.m_DNSName = sDataSource
            Me.m_UserName = sUser
            Me.m_Password = sPwd
            Me.m_Catalog = sCatalog
            Me.m_OtherConnectStringParams = sOtherParams
            Me.m_Server = sServer
            BuildConnectString()
            Return True
        End Function

        ''' <summary>
        ''' Data Source is always written, even when the server is Nothing or blank; user, password,
        ''' catalog and extra parameters are added only when non-blank. With server db1, user u,
        ''' empty password and catalog sales the result is Data Source=db1;User ID=u;Initial
        ''' Catalog=sales.
        ''' </summary>
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            Dim ConnectString As String = ""
            ConnectString = ConnectString + "Data Source=" & Me.m_Server
            If Not Me.m_UserName Is Nothing Then If Not Me.m_UserName.Trim = "" Then ConnectString = ConnectString + ";User ID=" & Me.m_UserName
            If Not Me.m_Password Is Nothing Then If Not Me.m_Password.Trim = "" Then ConnectString = ConnectString + ";Password=" & Me.m_Password
            If Not Me.m_Catalog Is Nothing Then If Not Trim(Me.m_Catalog) = "" Then ConnectString = ConnectString + ";Initial Catalog=" & Me.m_Catalog
            If Not Me.m_OtherConnectStringParams Is Nothing Then
                If Not Me.m_OtherConnectStringParams.Trim = "" Then
                    If ct = ConnectStringTypes.ForCode Then
                        Dim tmpParams As String
                        ' For ForCode each double quote is doubled: Option="x" becomes
                        ' Option=""x"" before it is appended.
                        If InStr(Me.m_OtherConnectStringParams, """") > 0 Then
                            tmpParams = Me.m_OtherConnectStringParams.Replace("""", """""")
                        Else
                            tmpParams = Me.m_OtherConnectStringParams
                        End If
                        ConnectString = ConnectString + ";" + tmpParams
                    Else
                        ConnectString = ConnectString + ";" + Me.m_OtherConnectStringParams
                    End If
                End If
            End If
            ' Overwrites the stored connect string, so the form most recently built is the one
            ' later serialized.
            Me.m_ConnectString = ConnectString
            Return Me.m_ConnectString
        End Function

        Public Function BuildConnectString() As String
            Return _BuildConnectString(ConnectStringTypes.ForCode)
        End Function

        Public Function BuildConnectStringInternal() As String
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function

        ''' <summary>
        ''' Builds the same shape as _BuildConnectString but replaces the password with one asterisk
        ''' per character, so "secret" shows as ******. Extra parameters are appended without quote
        ''' doubling.
        ''' </summary>
        Public Function BuildViewableConnectString() As String
            Dim ConnectString As String = "", HiddenPwd As String = "", x As Integer
            If Me.m_Password Is Nothing = False Then
                If Me.m_Password.Length > 0 Then
                    For x = 0 To Me.m_Password.Length - 1
                        HiddenPwd = HiddenPwd & "*"
                    Next
                End If
            End If
            ConnectString = ConnectString + "Data Source=" & Me.m_Server
            If Not Me.m_UserName Is Nothing Then If Not Me.m_UserName.Trim = "" Then ConnectString = ConnectString + ";User ID=" & Me.m_UserName
            ' A whitespace-only password yields a mask but is still left out, because the Trim
            ' test fails.
            If Not Me.m_Password Is Nothing Then If Not Me.m_Password.Trim = "" Then ConnectString = ConnectString + ";Password=" & HiddenPwd
            If Not Me.m_Catalog Is Nothing Then If Not Trim(Me.m_Catalog) = "" Then ConnectString = ConnectString + ";Initial Catalog=" & Me.m_Catalog
            If Not Me.m_OtherConnectStringParams Is Nothing Then If Not Me.m_OtherConnectStringParams.Trim = "" Then ConnectString = ConnectString + ";" + Me.m_OtherConnectStringParams
            ' Reading the ConnectString property lands here, so merely viewing it leaves the
            ' masked text in m_ConnectString until another build runs.
            Me.m_ConnectString = ConnectString
            Return Me.m_ConnectString
        End Function

#End Region

#Region "CRObjectIcon Events"

        ''' <summary>
        ''' F4 passes True as the first ShowProperties argument where Selected passes False. Both
        ''' place the page at one third of the container's right edge and one fifth of its bottom
        ''' edge.
        ''' </summary>
        Private Sub MySQLCRObjectIcon_F4()
            Dim pLeft As Integer = (Me.Container.Left + Me.Container.Width) / 3
            Dim pTop As Integer = (Me.Container.Top + Me.Container.Height) / 5
            Me.XDocument.ShowProperties(True, Me, Me.Name, pLeft, pTop)
        End Sub

        Private Sub MySQLCRObjectIcon_Selected()
            Dim pLeft As Integer = (Me.Container.Left + Me.Container.Width) / 3
            Dim pTop As Integer = (Me.Container.Top + Me.Container.Height) / 5
            Me.XDocument.ShowProperties(False, Me, Me.Name, pLeft, pTop)
        End Sub

        ''' <summary>
        ''' Depending on the document's double-click setting, opens the column-layout form modally
        ''' with the current roles, or shows the property page as F4 does.
        ''' </summary>
        Private Sub MySQLCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                Dim roles As ArrayList = XDocument.CurrentRoles
                Dim frm As New FileStructureForm(Me, roles)
                frm.ShowDialog()
                ' The form is disposed right after ShowDialog returns, because a modal form is not
                ' disposed when it closes.
                frm.Dispose()
                frm = Nothing
            Else
                Me.MySQLCRObjectIcon_F4()
            End If
        End Sub

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Read-only on purpose in the grid and in XML: the connection is supplied only through the
        ''' constructor or SetExternalMembers.
        ''' </summary>
        <Browsable(False), XmlIgnore()> Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
            Get
                Connection = MyConnection
            End Get
        End Property


        ''' <summary>
        ''' The setter does not mark the document changed, although the value is carried in the
        ''' serialized holder.
        ''' </summary>
        <Browsable(False), XmlIgnore()> Public Property [WaitTime]() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal value As Integer)
                m_ServerWaitTime = value
            End Set
        End Property

        <Category("Data Settings"), Browsable(False), XmlIgnore()> Public Property [ReadAmount]() As Long
            Get
                Return m_ReadAmount
            End Get
            Set(ByVal value As Long)
                m_ReadAmount = value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Maps m_Encoding to the enum by reference against the static Encoding instances. An
        ''' instance that is equal but distinct, such as a new UTF8Encoding, matches none of the
        ''' tests and reads back as Default.
        ''' </summary>
        <Category("Data Settings"), Browsable(True), XmlIgnore(), DescriptionAttribute("Sets the type of Text Encoding to use")> Public Property TextEncoding() As MySQLEncodingTypes
            Get
                Dim returnValue As MySQLEncodingTypes
                If Me.m_Encoding Is System.Text.Encoding.ASCII Then returnValue = MySQLCRObjectIcon.MySQLEncodingTypes.ASCII
                If Me.m_Encoding Is System.Text.Encoding.BigEndianUnicode Then returnValue = MySQLCRObjectIcon.MySQLEncodingTypes.BigEndianUnicode
                If Me.m_Encoding Is System.Text.Encoding.Default Then returnValue = MySQLCRObjectIcon.MySQLEncodingTypes.Default
                If Me.m_Encoding Is System.Text.Encoding.Unicode Then returnValue = MySQLCRObjectIcon.MySQLEncodingTypes.Unicode
                If Me.m_Encoding Is System.Text.Encoding.UTF7 Then returnValue = MySQLCRObjectIcon.MySQLEncodingTypes.UTF7
                If Me.m_Encoding Is System.Text.Encoding.UTF8 Then returnValue = MySQLCRObjectIcon.MySQLEncodingTypes.UTF8
                Return returnValue
            End Get
            Set(ByVal value As MySQLEncodingTypes)
                If value = MySQLCRObjectIcon.MySQLEncodingTypes.ASCII Then Me.m_Encoding = System.Text.Encoding.ASCII
                If value = MySQLCRObjectIcon.MySQLEncodingTypes.BigEndianUnicode Then Me.m_Encoding = System.Text.Encoding.BigEndianUnicode
                If value = MySQLCRObjectIcon.MySQLEncodingTypes.Default Then Me.m_Encoding = System.Text.Encoding.Default
                If value = MySQLCRObjectIcon.MySQLEncodingTypes.Unicode Then Me.m_Encoding = System.Text.Encoding.Unicode
                If value = MySQLCRObjectIcon.MySQLEncodingTypes.UTF7 Then Me.m_Encoding = System.Text.Encoding.UTF7
                If value = MySQLCRObjectIcon.MySQLEncodingTypes.UTF8 Then Me.m_Encoding = System.Text.Encoding.UTF8
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property Encoding() As System.Text.Encoding
            Get
                Encoding = m_Encoding
            End Get
            Set(ByVal value As System.Text.Encoding)
                m_Encoding = value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Stores m_DNSName and rebuilds the connect string, though m_DNSName is not one of the
        ''' parts _BuildConnectString reads.
        ''' </summary>
        <Category("Data Settings"), Browsable(False), XmlIgnore()> Public Property DataProvider() As String
            Get
                DataProvider = Me.m_DNSName
            End Get
            Set(ByVal Value As String)
                Me.m_DNSName = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings"), DescriptionAttribute("Other Connect String Parameters"), XmlIgnore()> Public Property ConnectStringOtherParams() As String
            Get
                Return Me.m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                Me.m_OtherConnectStringParams = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings"), DescriptionAttribute("Max seconds to wait for a command to complete"), XmlIgnore()> Public Property CommandTimeout() As Integer
            Get
                CommandTimeout = Me.m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative input is clamped, so -5 is stored as 0.
                If Value < 0 Then Value = 0
                Me.m_CommandTimeout = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("Before this object executes it will run this SQL Statement (insert, update, delete...)"), XmlIgnore(), EditorAttribute(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property PreDML() As String
            Get
                Return Me.m_PreDML
            End Get
            Set(ByVal Value As String)
                Me.m_PreDML = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("After this object executes it will run this SQL Statement (insert, update, delete...)"), XmlIgnore(), EditorAttribute(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property PostDML() As String
            Get
                Return Me.m_PostDML
            End Get
            Set(ByVal Value As String)
                Me.m_PostDML = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Transactional Properties"), DescriptionAttribute("SQL Code to prepend when using transaction-based SQL (ex: BEGIN)"), XmlIgnore(), EditorAttribute(GetType(UITypePreTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Transactional Properties"), DescriptionAttribute("SQL Code to append to the end of the SQL transaction batch when using transaction-based SQL (ex: END;)"), XmlIgnore(), EditorAttribute(GetType(UITypePostTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("Action to take if PreDML Statement fails"), XmlIgnore()> Public Property OnPreDMLFailure() As MySQLPrePostActions
            Get
                Return Me.m_OnPreDMLFailure
            End Get
            Set(ByVal Value As MySQLPrePostActions)
                Me.m_OnPreDMLFailure = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("Action to take if PostDML Statement fails"), XmlIgnore()> Public Property OnPostDMLFailure() As MySQLPrePostActions
            Get
                Return Me.m_OnPostDMLFailure
            End Get
            Set(ByVal Value As MySQLPrePostActions)
                Me.m_OnPostDMLFailure = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("Create table statement: used to pre-create an output table prior to running the job"), XmlIgnore(), EditorAttribute(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property CreateTable() As String
            Get
                ' Normalises Nothing to an empty string on read, so callers never see Nothing from
                ' this property.
                If Me.m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property DropTable() As Boolean
            Get
                Return Me.m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                Me.m_DropTable = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Yields DROP TABLE followed by the table name when DropTable is set, for example DROP
        ''' TABLE orders, and an empty string otherwise; the name is used exactly as stored.
        ''' </summary>
        <Browsable(False), XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
            Get
                If Me.m_DropTable = True Then
                    Return "DROP TABLE " + Me.m_TableName
                End If
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Despite the editor's username-and-password label, this property stores only m_UserName;
        ''' the password goes through Password.
        ''' </summary>
        <Category("Data Settings"), DescriptionAttribute("Username and Password used to connect to the data source"), XmlIgnore(), EditorAttribute(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property SignOn() As String
            Get
                Return Me.m_UserName
            End Get
            Set(ByVal value As String)
                Me.m_UserName = value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property Password() As String
            Get
                Return Me.m_Password
            End Get
            Set(ByVal value As String)
                Me.m_Password = value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings"), DescriptionAttribute("Database Table name"), XmlIgnore(), EditorAttribute(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property TableName() As String
            Get
                Return Me.m_TableName
            End Get
            Set(ByVal value As String)
                ' The document is marked changed before the SQL is regenerated. With generation
                ' on, any hand-written SQLSelect text is replaced.
                Me.m_TableName = value
                Me.SetDocChanged(True)
                If Me.m_GenerateSQL = MySQLSQLGenerate.Yes Then
                    Dim sb As New XDoc.AldaZo.SQLBuilder(Me)
                    Me.m_SQL = sb.BuildSelectSQLStatement
                    sb = Nothing
                End If
            End Set
        End Property

        <Category("Data Settings"), DescriptionAttribute("Database Server name"), XmlIgnore()> Public Property Server() As String
            Get
                Return Me.m_Server
            End Get
            Set(ByVal value As String)
                Me.m_Server = value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings"), XmlIgnore(), DescriptionAttribute("Database Catalog if applicable")> Public Property Catalog() As String
            Get
                Return Me.m_Catalog
            End Get
            Set(ByVal value As String)
                Me.m_Catalog = value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings"), DescriptionAttribute("Update type used for output data sources only"), XmlIgnore()> Public Property Action() As MySQLActions
            Get
                Action = Me.m_Action
            End Get
            Set(ByVal Value As MySQLActions)
                ' The select SQL is regenerated even though Action describes output behaviour, so
                ' switching actions with generation on discards custom SQL.
                Me.m_Action = Value
                Me.SetDocChanged(True)
                If Me.m_GenerateSQL = MySQLSQLGenerate.Yes Then
                    Dim sb As New XDoc.AldaZo.SQLBuilder(Me)
                    Me.m_SQL = sb.BuildSelectSQLStatement
                    sb = Nothing
                End If
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("Should the system attempt to generate the SQL"), XmlIgnore()> Public Property GenerateSQL() As MySQLSQLGenerate
            Get
                Return Me.m_GenerateSQL
            End Get
            Set(ByVal value As MySQLSQLGenerate)
                Me.m_GenerateSQL = value
                Me.SetDocChanged(True)
                ' Only switching to Yes rebuilds the SQL; switching to No keeps the current text
                ' for manual editing.
                If value = MySQLSQLGenerate.Yes Then
                    Dim sb As New XDoc.AldaZo.SQLBuilder(Me)
                    Me.m_SQL = sb.BuildSelectSQLStatement
                    sb = Nothing
                End If
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("SQL Select Statement: used for input data objects"), XmlIgnore(), EditorAttribute(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property SQLSelect() As String
            Get
                Return Me.m_SQL
            End Get
            Set(ByVal Value As String)
                ' A manual edit stays only until the next regeneration while GenerateSQL is Yes.
                Me.m_SQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property WhereClause() As String
            Get
                Return Me.m_WHERE
            End Get
            Set(ByVal Value As String)
                Me.m_WHERE = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property HavingClause() As String
            Get
                Return Me.m_HAVING
            End Get
            Set(ByVal Value As String)
                Me.m_HAVING = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings"), DescriptionAttribute("Connect String used for this Data Object"), XmlIgnore()> Public ReadOnly Property ConnectString() As String
            Get
                Return BuildViewableConnectString()
            End Get
        End Property

        <Category("Data Settings"), DescriptionAttribute("Default date format for incoming DateTime type columns"), XmlIgnore(), EditorAttribute(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> Public Property DateTimeFormat() As String
            Get
                Return Me.m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                Me.m_DateTimeFormat = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL"), DescriptionAttribute("Path and filename to SQL output file (output only). Set to log SQL statements."), XmlIgnore()> Public Property SQLOutputFile() As String
            Get
                Return Me.m_SQLOutputFile
            End Get
            Set(ByVal Value As String)
                Me.m_SQLOutputFile = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Transactional Properties"), DescriptionAttribute("Number of SQL rows to process in a single database transaction set"), XmlIgnore()> Public Property RowsPerTransaction() As Integer
            Get
                Return m_RowsPerTransaction
            End Get
            Set(ByVal Value As Integer)
                ' Only values above 1 need batch capability. With an attached document lacking it,
                ' the user is warned, the value is forced to 1 and the document is not marked
                ' changed. Values of 1 or less, or any value on a detached object, are stored as
                ' given.
                If Value > 1 Then
                    If Not Me.XDocument Is Nothing Then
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

        <Category("SQL"), DescriptionAttribute("Character to append to the end of all SQL Statements when using batch transactions"), XmlIgnore()> Public Property AppendSQLWith() As String
            Get
                Return m_AppendSQLWith
            End Get
            Set(ByVal Value As String)
                ' The length test uses the trimmed text but the untrimmed text is stored, so " ; "
                ' passes as one character and is kept with its spaces. "ab" is rejected with a
                ' message and the old value stays.
                If Value.Trim.Length > 0 Then
                    If Value.Trim.Length > 1 Then
                        MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information, "Validation")
                    Else
                        m_AppendSQLWith = Value
                        Me.SetDocChanged(True)
                    End If
                Else
                    ' Whitespace-only input clears the terminator to an empty string.
                    m_AppendSQLWith = ""
                    Me.SetDocChanged(True)
                End If
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property UseStoredProcedures() As Boolean
            Get
                ' Always reports False, and the setter discards whatever is assigned.
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property CacheObj() As CacheObject
            Get
                Return m_CacheObject
            End Get
            Set(ByVal Value As CacheObject)
                m_CacheObject = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False), XmlIgnore()> Public Property Cache() As String
            Get
                ' Shows "Caching Enabled..." only when the cache object is enabled and Action is
                ' UpdateOrInsertNew; every other combination shows the wizard label. The setter
                ' ignores input, so the text serves only as a label.
                If m_CacheObject.Enabled = True And m_Action = MySQLActions.UpdateOrInsertNew Then
                    Return "Caching Enabled..."
                Else
                    Return "Cache Wizard..."
                End If
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

#End Region

    End Class

End Namespace
