' Keeps the settings of an Excel worksheet used as a data source or target: the provider, the
' workbook path, credentials, the table, the action, and the SQL text. It also builds the OLE DB
' connect string from those settings and checks that they are complete. The live values sit in
' private fields behind properties marked XmlIgnore. SyncronizeSerializedMembers copies them into
' xmlExcelCRObject before any serialization, and InitializeSerializedMembers copies them back
' afterwards; both Clone and the ISerializable members depend on that pair. Most setters mark the
' owning XDocument as changed. Setters that affect the connection rebuild the connect string, and
' setters that affect the query regenerate the SELECT through SQLBuilder while GenerateSQL is Yes.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports PelreTo
Imports PelreTo.PririRia
Imports XDoc.AldaZo
Imports CRFs

Namespace AldaZo

    ''' <summary>
    ''' Uses custom binary serialization through ISerializable and XML serialization in Clone. Both
    ''' paths carry this class's settings only inside xmlExcelCRObject, so any new setting needs a
    ''' field here, a line in each synchronize method and a member on xmlExcelCRObjectIcon.
    ''' </summary>
    <Serializable()> Public Class ExcelCRObjectIcon
        Inherits CRObjectIcon
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Yes is 0, so a field of this type that has never been assigned reads as Yes.
        ''' BuildOtherConnectStringParams turns Yes into HDR=YES and anything else into HDR=NO.
        ''' </summary>
        Public Enum ExcelHeaderValues As Integer
            Yes = 0
            No = 1
        End Enum

        ''' <summary>
        ''' Yes is 0, so an unassigned field reads as Yes. Only Yes adds IMEX=1 to the Extended
        ''' Properties; Initialize starts the field at No.
        ''' </summary>
        Public Enum ExcelIMEXValues As Integer
            Yes = 0
            No = 1
        End Enum

#Region "Class Variables"
        ''' <summary>
        ''' Runtime connection reference supplied by the first constructor or SetExternalMembers. It
        ''' is XmlIgnore and never copied into xmlExcelCRObject, so a clone or deserialized object
        ''' has no connection until SetExternalMembers runs.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> Public MyConnection As SmartConnection
        Private m_ServerWaitTime As Integer
        Private m_ReadAmount As Long
        ''' <summary>
        ''' Kept as a System.Text.Encoding instance. It is stored and restored through the
        ''' TextEncoding enum, so only the six encodings that property maps survive a save.
        ''' </summary>
        Private m_Encoding As System.Text.Encoding
        ''' <summary>
        ''' Holds the OLE DB provider name, despite its name. It is written after "Provider=" in the
        ''' connect string and exposed as DataProvider.
        ''' </summary>
        Private m_DNSName As String
        Private m_UserName As String
        Private m_Password As String
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_Catalog As String
        ''' <summary>
        ''' Holds the workbook file path. It becomes the "Data Source=" value and is exposed as
        ''' ExcelFileName; ValidateObject reports it as the Server name when empty.
        ''' </summary>
        Private m_Server As String
        Private m_Action As OLEDBCRObjectIcon.OleDbActions
        Private m_GenerateSQL As OLEDBCRObjectIcon.OleDbSQLGenerate
        Private m_SQL As String
        Private m_WHERE As String
        Private m_HAVING As String
        ''' <summary>
        ''' Caches whichever connect string was built last. BuildConnectString,
        ''' BuildConnectStringInternal and BuildViewableConnectString all overwrite it, so it may
        ''' hold either the real password or the masked one.
        ''' </summary>
        Private m_ConnectString As String
        ''' <summary>
        ''' Regenerated from ExcelVersion, ContainsColumnHeaders and ReadIntermixedColsAsText on
        ''' every connect-string build. Any value assigned through SetConnectionInfo is therefore
        ''' replaced by the generated Extended Properties text.
        ''' </summary>
        Private m_OtherConnectStringParams As String
        Private m_PreDML As String
        Private m_PostDML As String
        Private m_OnPreDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions
        Private m_OnPostDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions
        Private m_DateTimeFormat As String
        Private m_SQLOutputFile As String
        Private m_CommandTimeout As Integer
        Private m_RowsPerTransaction As Integer
        Private m_AppendSQLWith As String
        Private m_PreTransactionSQL As String
        Private m_PostTransactionSQL As String
        Private m_ExcelVersion As String
        Private m_ContainsColumnHeaders As ExcelHeaderValues
        Private m_ReadIntermixedColsAsText As ExcelIMEXValues
        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean
        ''' <summary>
        ''' Must not be Nothing, because the Cache property getter reads m_CacheObject.Enabled.
        ''' Initialize and InitializeSerializedMembers both guarantee an instance.
        ''' </summary>
        Private m_CacheObject As CacheObject
        ''' <summary>
        ''' Serializable snapshot of every setting in this class. It is public so XmlSerializer
        ''' includes it, and it is the only place the settings travel during Clone or binary
        ''' serialization.
        ''' </summary>
        Public xmlExcelCRObject As xmlExcelCRObjectIcon
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Designer constructor. The base class receives the document, container and type, then the
        ''' connection and wait time are stored before Initialize sets defaults and attaches the F4
        ''' and selection handlers.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)

            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()

        End Sub
        ''' <summary>
        ''' Parameterless constructor. XmlSerializer needs it when Clone deserializes a copy. The
        ''' connection is left Nothing and the wait time zero until SetExternalMembers supplies
        ''' them.
        ''' </summary>
        Public Sub New()

            MyBase.New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()

        End Sub
        ''' <summary>
        ''' Deserialization constructor. It does not call Initialize, so the private fields keep
        ''' type defaults (Nothing, 0, the zero enum members) and no F4 or selection handlers are
        ''' attached. The values only arrive if InitializeSerializedMembers runs afterwards.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New()

            ' If the stored value is missing or of another type, the exception is swallowed and
            ' the snapshot becomes Nothing. The New instance created just before is discarded
            ' either way.
            Try
                xmlExcelCRObject = New xmlExcelCRObjectIcon
                xmlExcelCRObject = info.GetValue("xmlExcelCRObject", GetType(xmlExcelCRObjectIcon))
            Catch ex As Exception
                xmlExcelCRObject = Nothing
            End Try

            ' Restores the base class snapshot the same way; a failure leaves it Nothing instead
            ' of stopping the whole deserialization.
            Try
                xmlCRObjectIconObject = New xmlCRObjectIcon
                xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
            Catch ex As Exception
                xmlCRObjectIconObject = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Writes xmlExcelCRObject exactly as it stands, then lets the base class add its own
        ''' values. The snapshot matches the live fields only if SyncronizeSerializedMembers ran
        ''' before serialization.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("xmlExcelCRObject", xmlExcelCRObject)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Makes a deep copy by writing this object to XML in memory and reading it back. Because
        ''' every visible property is XmlIgnore, the data crosses only through xmlExcelCRObject and
        ''' the base class's serialized members.
        ''' </summary>
        Public Function Clone() As ExcelCRObjectIcon
            Dim xmlSerializer As System.Xml.Serialization.XmlSerializer
            Dim Copy As ExcelCRObjectIcon

            Try
                xmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ExcelCRObjectIcon))
                Dim memStream As New System.IO.MemoryStream()

                ' Must come before Serialize. Without it the XML would carry the snapshot from the
                ' last synchronize instead of the current field values.
                SyncronizeSerializedMembers()
                xmlSerializer.Serialize(memStream, Me)

                ' Rewinds the stream so Deserialize reads from the first byte written instead of
                ' from the end.
                memStream.Seek(0, System.IO.SeekOrigin.Begin)

                Copy = CType(xmlSerializer.Deserialize(memStream), ExcelCRObjectIcon)
                ' Deserialize runs the parameterless constructor, so the copy starts with
                ' Initialize defaults. This call then overwrites those defaults with the values
                ' from the restored snapshot.
                Copy.InitializeSerializedMembers()

            Catch Ex As Exception
                Throw Ex
            End Try

            Return Copy

        End Function
#End Region

        ''' <summary>
        ''' Resets only the pre- and post-DML text and the action. DMLExists is not recalculated
        ''' here and the document is not marked changed, so callers that depend on either must do
        ''' that themselves.
        ''' </summary>
        Public Sub InitCacheProperties()
            m_PreDML = ""
            m_PostDML = ""
            m_Action = OLEDBCRObjectIcon.OleDbActions.None
        End Sub


        ''' <summary>
        ''' Sets every setting to its default, creates a fresh cache object and snapshot, and
        ''' attaches the F4 and selection handlers. Both non-serialization constructors call it
        ''' once, after the base constructor has run.
        ''' </summary>
        Private Sub Initialize()

            m_ReadAmount = 0
            ' The TextEncoding getter recognizes this instance by reference, so the default
            ' round-trips through the Default enum member.
            m_Encoding = System.Text.Encoding.Default
            m_DNSName = "Microsoft Jet 4.0 OLE DB Provider"
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""

            ' Input and reference objects default to no write action; every other IOType starts as
            ' InsertOnly. The result depends on IOType as left by the base constructor.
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
            ' Default command timeout of 1800 seconds (30 minutes). CommandTimeout clamps negative
            ' values to 0, and ValidateObject warns when it is 0.
            m_CommandTimeout = 1800
            ' Starts at 500. The RowsPerTransaction setter forces the value to 1 when the document
            ' lacks batch SQL capability, but this direct assignment bypasses that check.
            m_RowsPerTransaction = 500
            ' Default terminator of one character, which matches the single-character limit the
            ' AppendSQLWith setter enforces.
            m_AppendSQLWith = ";"
            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_ExcelVersion = "8.0"
            m_ContainsColumnHeaders = ExcelHeaderValues.Yes
            m_ReadIntermixedColsAsText = ExcelIMEXValues.No
            m_CreateTableSQL = ""
            m_DropTable = False
            ' Always creates a cache object so the Cache getter can read Enabled before any cache
            ' wizard has run.
            m_CacheObject = New CacheObject

            xmlExcelCRObject = New xmlExcelCRObjectIcon

            ''Call Application Specific Events
            AddHandler CRObjectF4, AddressOf ExcelCRObjectIcon_F4
            ' These handlers are attached only here. An instance built by the deserialization
            ' constructor therefore does not react to F4 or selection.
            AddHandler CRObjectSelected, AddressOf ExcelCRObjectIcon_Selected

        End Sub

#Region " Property and Method Overrides "
        ''' <summary>
        ''' Marks the owning document dirty when one is attached. Objects without an XDocument, such
        ''' as a fresh XML clone, are updated silently.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)

            If Not (XDocument Is Nothing) Then
                XDocument.DocumentChanged = Value
            End If

        End Sub

        ''' <summary>
        ''' Runs when the base class raises FileStructureChange. It rebuilds the SELECT from the new
        ''' layout only while GenerateSQL is Yes; hand-written SQL is kept untouched.
        ''' </summary>
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange

            'This object can be changed from within the FileStructureForm
            'When changed the layout columns will trigger this event.  Our job
            'is to handle the event by regenerating our SQL Statement to match the
            'modified column layout.

            If m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                Dim sqlBuilder As SQLBuilder
                sqlBuilder = New SQLBuilder(Me)
                m_SQL = sqlBuilder.BuildSelectSQLStatement
                sqlBuilder = Nothing
                SetDocChanged(True)
            End If

            ''Bring up the Objects Properties
            Try
                If Not (Container Is Nothing) Then
                    ' Places the properties view relative to the container. For example, Left 30
                    ' and Width 270 give X = 300 / 3 = 100, and Top 50 and Height 200 give Y = 250
                    ' / 5 = 50. Any exception while showing it is ignored.
                    Dim iXPos As Integer = CInt((Container.Left + Container.Width) / 3)
                    Dim iYPos As Integer = CInt((Container.Top + Container.Height) / 5)
                    XDocument.ShowProperties(False, Me, Name, iXPos, iYPos)
                End If
            Catch ex As System.Exception
            End Try

        End Sub

        ''' <summary>
        ''' Supplies the document, container, connection and wait time that neither serialization
        ''' path restores. It then recalculates DMLExists from the restored PreDML and PostDML text.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)

            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            UpdateDMLExists()

        End Sub

        ''' <summary>
        ''' Sets DMLExists to True when either PreDML or PostDML contains non-blank text. Nothing
        ''' and whitespace-only strings both count as absent, so "   " leaves the flag False.
        ''' </summary>
        Public Overloads Sub UpdateDMLExists()

            DMLExists = False
            If Not (m_PreDML Is Nothing) Then
                If m_PreDML.Trim <> "" Then
                    DMLExists = True
                End If
            End If

            If Not (m_PostDML Is Nothing) Then
                If m_PostDML.Trim <> "" Then
                    DMLExists = True
                End If
            End If

        End Sub

        ''' <summary>
        ''' Copies each setting into xmlExcelCRObject, then lets the base class synchronize its own
        ''' members. The encoding is stored as the TextEncoding enum, and the cache object is stored
        ''' as the same reference, not a copy.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()

            xmlExcelCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlExcelCRObject.m_ReadAmount = m_ReadAmount
            ' Stores the enum form because a System.Text.Encoding instance does not go through XML
            ' serialization; the reverse step converts it back through the TextEncoding setter.
            xmlExcelCRObject.m_OleDbEncoding = TextEncoding
            xmlExcelCRObject.m_DNSName = m_DNSName
            xmlExcelCRObject.m_UserName = m_UserName
            xmlExcelCRObject.m_Password = m_Password
            xmlExcelCRObject.m_HiddenPassword = m_HiddenPassword
            xmlExcelCRObject.m_TableName = m_TableName
            xmlExcelCRObject.m_Server = m_Server
            xmlExcelCRObject.m_Catalog = m_Catalog
            xmlExcelCRObject.m_Action = m_Action
            xmlExcelCRObject.m_GenerateSQL = m_GenerateSQL
            xmlExcelCRObject.m_SQL = m_SQL
            xmlExcelCRObject.m_WHERE = m_WHERE
            xmlExcelCRObject.m_HAVING = m_HAVING
            xmlExcelCRObject.m_ConnectString = m_ConnectString
            xmlExcelCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlExcelCRObject.m_PreDML = m_PreDML
            xmlExcelCRObject.m_PostDML = m_PostDML
            xmlExcelCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlExcelCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlExcelCRObject.m_DateTimeFormat = m_DateTimeFormat
            xmlExcelCRObject.m_SQLOutputFile = m_SQLOutputFile
            xmlExcelCRObject.m_CommandTimeout = m_CommandTimeout
            xmlExcelCRObject.m_RowsPerTransaction = m_RowsPerTransaction
            xmlExcelCRObject.m_AppendSQLWith = m_AppendSQLWith
            xmlExcelCRObject.m_PreTransactionSQL = m_PreTransactionSQL
            xmlExcelCRObject.m_PostTransactionSQL = m_PostTransactionSQL
            xmlExcelCRObject.m_ExcelVersion = m_ExcelVersion
            xmlExcelCRObject.m_ContainsColumnHeaders = m_ContainsColumnHeaders
            xmlExcelCRObject.m_ReadIntermixedColsAsText = m_ReadIntermixedColsAsText
            xmlExcelCRObject.m_CreateTableSQL = m_CreateTableSQL
            xmlExcelCRObject.m_DropTable = m_DropTable
            xmlExcelCRObject.m_CacheObject = m_CacheObject

            MyBase.SyncronizeSerializedMembers()

        End Sub

        ''' <summary>
        ''' Mirror of SyncronizeSerializedMembers: reads each setting back out of xmlExcelCRObject
        ''' and then restores the base class members. The order of assignments does not matter,
        ''' because none of them goes through a property setter except TextEncoding.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()

            m_ServerWaitTime = xmlExcelCRObject.m_ServerWaitTime
            m_ReadAmount = xmlExcelCRObject.m_ReadAmount
            ' Goes through the setter so the enum becomes a real Encoding instance. That setter
            ' also marks the document changed if one is attached.
            TextEncoding = xmlExcelCRObject.m_OleDbEncoding
            m_DNSName = xmlExcelCRObject.m_DNSName
            m_UserName = xmlExcelCRObject.m_UserName
            m_Password = xmlExcelCRObject.m_Password
            m_HiddenPassword = xmlExcelCRObject.m_HiddenPassword
            m_TableName = xmlExcelCRObject.m_TableName
            m_Server = xmlExcelCRObject.m_Server
            m_Catalog = xmlExcelCRObject.m_Catalog
            m_Action = xmlExcelCRObject.m_Action
            m_GenerateSQL = xmlExcelCRObject.m_GenerateSQL
            m_SQL = xmlExcelCRObject.m_SQL
            m_WHERE = xmlExcelCRObject.m_WHERE
            m_HAVING = xmlExcelCRObject.m_HAVING
            m_ConnectString = xmlExcelCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlExcelCRObject.m_OtherConnectStringParams
            m_PreDML = xmlExcelCRObject.m_PreDML
            m_PostDML = xmlExcelCRObject.m_PostDML
            m_OnPreDMLFailure = xmlExcelCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlExcelCRObject.m_OnPostDMLFailure
            m_DateTimeFormat = xmlExcelCRObject.m_DateTimeFormat
            m_SQLOutputFile = xmlExcelCRObject.m_SQLOutputFile
            m_CommandTimeout = xmlExcelCRObject.m_CommandTimeout
            m_RowsPerTransaction = xmlExcelCRObject.m_RowsPerTransaction
            m_AppendSQLWith = xmlExcelCRObject.m_AppendSQLWith
            m_PreTransactionSQL = xmlExcelCRObject.m_PreTransactionSQL
            m_PostTransactionSQL = xmlExcelCRObject.m_PostTransactionSQL
            m_ExcelVersion = xmlExcelCRObject.m_ExcelVersion
            m_ContainsColumnHeaders = xmlExcelCRObject.m_ContainsColumnHeaders
            m_ReadIntermixedColsAsText = xmlExcelCRObject.m_ReadIntermixedColsAsText
            m_CreateTableSQL = xmlExcelCRObject.m_CreateTableSQL
            m_DropTable = xmlExcelCRObject.m_DropTable
            m_CacheObject = xmlExcelCRObject.m_CacheObject
            ' An older or partial snapshot may carry no cache object. A fresh one keeps the Cache
            ' getter from dereferencing Nothing.
            If m_CacheObject Is Nothing Then
                m_CacheObject = New CacheObject()
            End If

            MyBase.InitializeSerializedMembers()

        End Sub


        ''' <summary>
        ''' Checks the settings and returns a list of ValidationWarningClass entries, or Nothing
        ''' when every check passes. Each check is independent, so one object can produce several
        ''' entries. For example, an output object with Action None and an empty file path yields
        ''' two errors. IsOutput enables the action, key-column and write-flag checks.
        ''' </summary>
        Public Overloads Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList

            Dim al As New System.Collections.ArrayList
            Dim cc As CRFs.CRStructure.FileStructure
            Dim bHaveKeyColumn As Boolean
            Dim bHaveNoWrites As Boolean

            ''Check Some Common Elements
            If IsOutput = True Then
                ' Output needs some write action. Note that the Action setter can itself turn
                ' DeleteOnKeyMatch into None.
                If (m_Action = OLEDBCRObjectIcon.OleDbActions.None) Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "Excel"
                    wc.Comment = "Output objects require the Action property to be set to something other than None"
                    al.Add(wc)
                End If
            End If

            ' A missing or empty layout is only a warning. The later key check then reports a
            ' missing key, while the write-flag check skips a Nothing layout entirely.
            If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Warning
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "No columns are defined for this object in the ColumnLayout property"
                al.Add(wc)
            End If

            ' m_Server holds the workbook path, so this error fires when no Excel file has been
            ' chosen. Nothing and blank text give the same message.
            If Not (m_Server Is Nothing) Then
                If m_Server.Trim = "" Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "Excel"
                    wc.Comment = "No Server name has been defined in the Server property"
                    al.Add(wc)
                End If
            Else
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "No Server name has been defined in the Server property"
                al.Add(wc)
            End If

            If Not (m_TableName Is Nothing) Then
                If m_TableName.Trim = "" Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "Excel"
                    wc.Comment = "No Table name has been defined"
                    al.Add(wc)
                End If
            Else
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "No Table name has been defined"
                al.Add(wc)
            End If

            ' A blank alias or name is an error. Both are still folded into the ObjectName text of
            ' every entry, as in "Name (Alias)".
            If [Alias].Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "Alias cannot be null"
                al.Add(wc)
            End If

            If Name.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "Object Name property cannot be null"
                al.Add(wc)
            End If

            If Not (m_DNSName Is Nothing) Then
                If m_DNSName.Trim = "" Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "Excel"
                    wc.Comment = "No Data Provider name has been specified"
                    al.Add(wc)
                End If
            Else
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "No Data Provider name has been specified"
                al.Add(wc)
            End If

            If Not (m_ExcelVersion Is Nothing) Then
                If m_ExcelVersion.Trim = "" Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "Excel"
                    wc.Comment = "Excel Version must be specified - [default = 8.0]"
                    al.Add(wc)
                End If
            Else
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "Excel"
                wc.Comment = "Excel Version must be specified - [default = 8.0]"
                al.Add(wc)
            End If

            ''If appropriate, check the KeyField and Save options within the ColumnLayout
            Try
                ' Only the exact value 0 is flagged. The CommandTimeout setter turns negative
                ' input into 0, so such input also lands here.
                If m_CommandTimeout = 0 Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Warning
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "Excel"
                    wc.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    al.Add(wc)
                End If
            Catch ex As Exception
            End Try

            Try
                If IsOutput = True Then
                    ' Only these three actions look rows up by key. InsertOnly and None never
                    ' require a key column, so their layouts pass this check without one.
                    If m_Action = OLEDBCRObjectIcon.OleDbActions.UpdateOnly Or m_Action = OLEDBCRObjectIcon.OleDbActions.UpdateOrInsertNew Or m_Action = OLEDBCRObjectIcon.OleDbActions.DeleteOnKeyMatch Then
                        bHaveKeyColumn = False
                        ' If ColumnLayout is Nothing, no key is found and the key error is added.
                        ' The loop stops at the first key column.
                        If ColumnLayout IsNot Nothing Then
                            For Each cc In ColumnLayout
                                If cc.IsKey = True Then
                                    bHaveKeyColumn = True
                                    Exit For
                                End If
                            Next
                        End If

                        ' The message includes the action name. For example, an UpdateOnly object
                        ' whose columns all have IsKey False gets "No Key set in ColumnLayout.
                        ' UpdateOnly requires a key column to be defined".
                        If bHaveKeyColumn = False Then
                            Dim wc As New ValidationWarningClass
                            wc.WarningType = ValidationWarningClass.WarningTypes.Error
                            wc.ObjectName = Name & " (" & [Alias] & ")"
                            wc.ObjectType = "Excel"
                            wc.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                            al.Add(wc)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

            Try
                If IsOutput = True Then
                    ' Starts as True and is cleared by any column with ShouldWrite set. A layout
                    ' of three columns all set to False therefore keeps it True and produces the
                    ' error below.
                    bHaveNoWrites = True

                    If Not (ColumnLayout Is Nothing) Then
                        For Each cc In ColumnLayout
                            If cc.ShouldWrite = True Then
                                bHaveNoWrites = False
                            End If
                        Next

                        If bHaveNoWrites = True Then
                            Dim wc As New ValidationWarningClass
                            wc.WarningType = ValidationWarningClass.WarningTypes.Error
                            wc.ObjectName = Name & " (" & [Alias] & ")"
                            wc.ObjectType = "Excel"
                            wc.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            al.Add(wc)
                        End If

                    End If
                End If
            Catch ex As Exception
            End Try

            ' Callers test for Nothing, not for an empty list, to learn that validation passed.
            If al.Count = 0 Then
                al = Nothing
            End If

            Return al

        End Function

        ''' <summary>
        ''' Returns the enum member's name, such as "InsertOnly", not its numeric value.
        ''' </summary>
        Public Function GetActionAsString() As String
            Return m_Action.ToString
        End Function

        ''' <summary>
        ''' Returns the connection parts through ByRef arguments and always reports True.
        ''' sDataSource receives the provider name, while the workbook path comes back in sServer.
        ''' </summary>
        Public Overloads Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean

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
        ''' Replaces all connection parts and rebuilds the connect string. It does not mark the
        ''' document changed or regenerate SQL, and sOtherParams is overwritten by the generated
        ''' Extended Properties during the rebuild.
        ''' </summary>
        Public Overloads Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean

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
        ''' Assembles the connect string in a fixed order: Provider, Data Source, then the optional
        ''' User ID, Password and Initial Catalog, then the regenerated extra parameters. The result
        ''' is cached in m_ConnectString and returned.
        ''' </summary>
        Private Overloads Function _BuildConnectString(ByVal ct As OLEDBCRObjectIcon.ConnectStringTypes) As String
            Dim ConStr As String
            ' Provider and Data Source are always written, even when empty. A Nothing provider and
            ' path give "Provider=;Data Source=".
            ConStr = "Provider=" & Me.m_DNSName
            ConStr = ConStr & ";Data Source=" & m_Server

            ' Optional parts are added only when they contain non-blank text, so a password of
            ' only spaces is left out entirely.
            If Not (m_UserName Is Nothing) Then
                If Not (m_UserName.Trim = "") Then
                    ConStr = ConStr & ";User ID=" & m_UserName
                End If
            End If

            If Not (m_Password Is Nothing) Then
                If Not (m_Password.Trim = "") Then
                    ConStr = ConStr & ";Password=" & m_Password
                End If
            End If

            If Not (m_Catalog Is Nothing) Then
                If Not (Trim(m_Catalog) = "") Then
                    ConStr = ConStr & ";Initial Catalog=" & m_Catalog
                End If
            End If

            ''Update the Generated OtherParams property to make sure its current
            BuildOtherConnectStringParams()

            ' After the regeneration above, this text is never empty. It always begins with
            ' Extended Properties and ends with a double quote.
            If Not (m_OtherConnectStringParams Is Nothing) Then
                If Not (Trim(m_OtherConnectStringParams) = "") Then
                    If ct = OLEDBCRObjectIcon.ConnectStringTypes.ForCode Then
                        Dim str As String
                        ' For ForCode each double quote is doubled. For example, Extended
                        ' Properties="Excel 8.0;HDR=YES" becomes Extended Properties=""Excel
                        ' 8.0;HDR=YES"". ForInternal keeps single quotes.
                        If InStr(m_OtherConnectStringParams, """") > 0 Then
                            str = m_OtherConnectStringParams.Replace("""", """""")
                            ConStr = ConStr & ";" & str
                        Else
                            ConStr = ConStr & ";" & m_OtherConnectStringParams
                        End If
                    Else
                        ConStr = ConStr & ";" & m_OtherConnectStringParams
                    End If
                End If
            End If

            ' Overwrites the cached string, which BuildViewableConnectString also writes to.
            m_ConnectString = ConStr
            Return m_ConnectString

        End Function

        ''' <summary>
        ''' Rebuilds the Extended Properties fragment, stores it in m_OtherConnectStringParams and
        ''' returns it. With version "8.0", headers Yes and IMEX No, the result is Extended
        ''' Properties="Excel 8.0;HDR=YES".
        ''' </summary>
        Private Function BuildOtherConnectStringParams() As String

            ' Opens a quoted value that the closing line below terminates. Anything appended in
            ' between stays inside the quotes.
            m_OtherConnectStringParams = "Extended Properties=""Excel "
            m_OtherConnectStringParams = m_OtherConnectStringParams & m_ExcelVersion & ";"

            If m_ContainsColumnHeaders = ExcelHeaderValues.Yes Then
                m_OtherConnectStringParams = m_OtherConnectStringParams & "HDR=YES"
            Else
                m_OtherConnectStringParams = m_OtherConnectStringParams & "HDR=NO"
            End If

            ' With IMEX Yes the example becomes Extended Properties="Excel 8.0;HDR=YES;IMEX=1".
            If m_ReadIntermixedColsAsText = ExcelIMEXValues.Yes Then
                m_OtherConnectStringParams = m_OtherConnectStringParams & ";IMEX=1"
            End If

            m_OtherConnectStringParams = m_OtherConnectStringParams & """"
            Return m_OtherConnectStringParams

        End Function

        ''' <summary>
        ''' Called by every setter that changes a connection part, which keeps m_ConnectString
        ''' current in the quote-doubled ForCode form.
        ''' </summary>
        Public Overloads Function BuildConnectString() As String
            Return _BuildConnectString(OLEDBCRObjectIcon.ConnectStringTypes.ForCode)
        End Function

        ''' <summary>
        ''' Same string as BuildConnectString but with the Extended Properties quotes left single.
        ''' </summary>
        Public Overloads Function BuildConnectStringInternal() As String
            Return _BuildConnectString(OLEDBCRObjectIcon.ConnectStringTypes.ForInternal)
        End Function

        ''' <summary>
        ''' Builds the same string as the internal form but replaces the password with asterisks for
        ''' display. It also stores this masked string in m_ConnectString, so reading the
        ''' ConnectString property leaves the cache masked until the next real build.
        ''' </summary>
        Public Overloads Function BuildViewableConnectString() As String

            Dim lpsTmp, ConStr As String
            Dim i As Integer

            lpsTmp = ""
            ' One asterisk per character of the untrimmed password: "abc" becomes "***" and " ab"
            ' becomes "***".
            If Not m_Password Is Nothing Then
                If m_Password.Length > 0 Then
                    For i = 0 To m_Password.Length - 1
                        lpsTmp += "*"
                    Next
                End If
            End If

            ConStr = "Provider=" & Me.m_DNSName
            ConStr = ConStr & ";Data Source=" & m_Server

            If Not (m_UserName Is Nothing) Then
                If Not (m_UserName.Trim = "") Then
                    ConStr = ConStr & ";User ID=" & m_UserName
                End If
            End If

            If Not (m_Password Is Nothing) Then
                If Not (m_Password.Trim = "") Then
                    ' The inclusion test uses the trimmed password, so a password of only spaces
                    ' produces no Password part at all.
                    ConStr = ConStr & ";Password=" & lpsTmp
                End If
            End If

            If Not (m_Catalog Is Nothing) Then
                If Not (Trim(m_Catalog) = "") Then
                    ConStr = ConStr & ";Initial Catalog=" & m_Catalog
                End If
            End If

            ''Update the Generated OtherParams property to make sure its current
            BuildOtherConnectStringParams()

            If Not (m_OtherConnectStringParams Is Nothing) Then
                If Not (Trim(m_OtherConnectStringParams) = "") Then
                    ConStr = ConStr & ";" & m_OtherConnectStringParams
                End If
            End If

            ' After this assignment the cache holds the masked text, not a usable connection
            ' string.
            m_ConnectString = ConStr
            Return m_ConnectString

        End Function

#End Region

#Region " Double-Clicking an Excel Object shows the Column Layout or the CRObjectIcon properties "
        ''' <summary>
        ''' Handler for CRObjectF4, attached in Initialize. It uses the same placement formula as
        ''' FileStructureChanged but passes True as the first ShowProperties argument, and it
        ''' assumes Container and XDocument are set.
        ''' </summary>
        Private Sub ExcelCRObjectIcon_F4()
            ''Bring up the Objects Properties
            Dim iXPos As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim iYPos As Integer = CInt((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(True, Me, Name, iXPos, iYPos)
        End Sub

        ''' <summary>
        ''' Handler for CRObjectSelected. It is the same as the F4 handler except that False is
        ''' passed to ShowProperties.
        ''' </summary>
        Private Sub ExcelCRObjectIcon_Selected()
            ''Bring up the Objects Properties
            Dim iXPos As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim iYPos As Integer = CInt((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(False, Me, Name, iXPos, iYPos)
        End Sub

        ''' <summary>
        ''' Opens either the column layout editor or the properties view, depending on the
        ''' document's DblClickObjectOpensColumnLayout setting.
        ''' </summary>
        Private Sub ExcelCRObjectIcon_DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick

            Dim objCR As Object
            Dim fsFileChanges As FileStructureForm
            Dim al As ArrayList

            With Me.XDocument
                ' The form runs modally with the document's current roles and is disposed as soon
                ' as it closes. Layout edits made there come back through FileStructureChanged.
                If .DblClickObjectOpensColumnLayout Then
                    al = .CurrentRoles
                    objCR = Me
                    fsFileChanges = New FileStructureForm(objCR, al)
                    fsFileChanges.ShowDialog()
                    fsFileChanges.Dispose()
                    fsFileChanges = Nothing
                Else
                    ExcelCRObjectIcon_F4()
                End If
            End With
        End Sub
#End Region

#Region " ExcelCRObject Properties "

        ''' <summary>
        ''' Read-only view of MyConnection, hidden from the property grid and from XML.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property WaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid. Setting it marks the document changed, but nothing in this class
        ''' reads it apart from serialization.
        ''' </summary>
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property ReadAmount() As Long
            Get
                Return m_ReadAmount
            End Get
            Set(ByVal Value As Long)
                m_ReadAmount = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Maps the stored Encoding instance to an enum member by reference comparison against the
        ''' shared static encodings, and maps back on set. The property grid shows this instead of
        ''' the raw Encoding.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Description("Sets the type of Text Encoding to use")> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property TextEncoding() As OLEDBCRObjectIcon.OleDbEncodingTypes
            Get
                Dim oEncoding As OLEDBCRObjectIcon.OleDbEncodingTypes
                ' Each test runs in turn, so if two static encodings return the same instance, the
                ' later match wins. An instance matching none of them leaves oEncoding at the
                ' enum's zero member.
                If m_Encoding Is System.Text.Encoding.ASCII Then
                    oEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.ASCII
                End If
                If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then
                    oEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.BigEndianUnicode
                End If
                If m_Encoding Is System.Text.Encoding.Default Then
                    oEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.Default
                End If
                If m_Encoding Is System.Text.Encoding.Unicode Then
                    oEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.Unicode
                End If
                If m_Encoding Is System.Text.Encoding.UTF7 Then
                    oEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.UTF7
                End If
                If m_Encoding Is System.Text.Encoding.UTF8 Then
                    oEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.UTF8
                End If
                Return oEncoding
            End Get
            Set(ByVal value As OLEDBCRObjectIcon.OleDbEncodingTypes)
                ' A value outside the six listed members leaves m_Encoding unchanged, but the
                ' document is still marked changed.
                If value = OLEDBCRObjectIcon.OleDbEncodingTypes.ASCII Then
                    m_Encoding = System.Text.Encoding.ASCII
                End If
                If value = OLEDBCRObjectIcon.OleDbEncodingTypes.BigEndianUnicode Then
                    m_Encoding = System.Text.Encoding.BigEndianUnicode
                End If
                If value = OLEDBCRObjectIcon.OleDbEncodingTypes.Default Then
                    m_Encoding = System.Text.Encoding.Default
                End If
                If value = OLEDBCRObjectIcon.OleDbEncodingTypes.Unicode Then
                    m_Encoding = System.Text.Encoding.Unicode
                End If
                If value = OLEDBCRObjectIcon.OleDbEncodingTypes.UTF7 Then
                    m_Encoding = System.Text.Encoding.UTF7
                End If
                If value = OLEDBCRObjectIcon.OleDbEncodingTypes.UTF8 Then
                    m_Encoding = System.Text.Encoding.UTF8
                End If

                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Raw Encoding access for code, hidden from the grid. An instance other than the six
        ''' shared ones is kept at runtime but cannot be expressed by TextEncoding when
        ''' synchronized.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property Encoding() As System.Text.Encoding
            Get
                Return m_Encoding
            End Get
            Set(ByVal Value As System.Text.Encoding)
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' The provider name goes after "Provider=", so a change here rebuilds the connect string
        ''' at once.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Description("Data Provider to use for this data source")> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Editor(GetType(UITypeSelectDSNEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property DataProvider() As String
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
        ''' Changing this does not update DMLExists; that flag is refreshed only by UpdateDMLExists,
        ''' which SetExternalMembers calls.
        ''' </summary>
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                m_PreDML = Value
                SetDocChanged(True)
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <System.ComponentModel.Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <System.ComponentModel.Category("SQL")> _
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
        ''' Hidden from the grid and not part of any generated SQL in this class; it is only stored,
        ''' marked as a change and serialized.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As OLEDBCRObjectIcon.OleDbPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As OLEDBCRObjectIcon.OleDbPrePostActions)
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

        ''' <summary>
        ''' Free text stored and serialized as given. Nothing in this class checks or runs it.
        ''' </summary>
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("Create table statement: used to pre-create an output table prior to running the job")> _
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property CreateTable() As String
            Get
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property DropTable() As Boolean
            Get
                Return m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Returns "DROP TABLE " plus the raw table name when DropTable is True, for example "DROP
        ''' TABLE Orders", and an empty string otherwise. The name is neither quoted nor bracketed.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
            Get
                If m_DropTable Then
                    Return "DROP TABLE " & m_TableName
                Else
                    Return ""
                End If

            End Get
        End Property

        ''' <summary>
        ''' Stores the user name and rebuilds the connect string. An empty or blank name drops the
        ''' User ID part.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Username and Password used to connect to the data source")> _
        <System.ComponentModel.Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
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
        ''' Seconds allowed for a command; a negative value such as -5 is stored as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Max seconds to wait for a command to complete")> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Then
                    Value = 0
                End If
                m_CommandTimeout = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid; the password is edited through the SignOn editor. A change
        ''' rebuilds the connect string, which holds it in plain text until
        ''' BuildViewableConnectString masks the cache.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.Xml.Serialization.XmlIgnore()> Public Property Password() As String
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
        ''' Changing the table marks the document changed and regenerates the SELECT while
        ''' GenerateSQL is Yes. The connect string is not rebuilt because the table name is not part
        ''' of it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Database Table name")> _
        <System.ComponentModel.Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
                SetDocChanged(True)
                ' SQLBuilder reads this object's current state, so m_TableName must be assigned
                ' before this runs.
                If m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                    Dim sqlBuilder As SQLBuilder
                    sqlBuilder = New SQLBuilder(Me)
                    m_SQL = sqlBuilder.BuildSelectSQLStatement()
                    sqlBuilder = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' The workbook path is stored in m_Server and becomes the Data Source of the connect
        ''' string.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Full path and filename to the MS Excel file")> _
        <System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property ExcelFileName() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Goes into the Extended Properties text, so "8.0" yields "Excel 8.0". ValidateObject
        ''' rejects an empty value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("OleDb Excel compatibility version")> _
        Public Property ExcelVersion() As String
            Get
                Return m_ExcelVersion
            End Get
            Set(ByVal Value As String)
                m_ExcelVersion = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Switches HDR between YES and NO in the Extended Properties and rebuilds the connect
        ''' string.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Does the Excel sheet contain column headers?")> _
        Public Property ContainsColumnHeaders() As ExcelHeaderValues
            Get
                Return m_ContainsColumnHeaders
            End Get
            Set(ByVal Value As ExcelHeaderValues)
                m_ContainsColumnHeaders = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Adds or removes IMEX=1 in the Extended Properties and rebuilds the connect string.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Always read intermixed data columns as text?")> _
        Public Property ReadIntermixedColsAsText() As ExcelIMEXValues
            Get
                Return m_ReadIntermixedColsAsText
            End Get
            Set(ByVal Value As ExcelIMEXValues)
                m_ReadIntermixedColsAsText = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Read-only; each read regenerates and stores the Extended Properties fragment, so it
        ''' always reflects the current version, header and IMEX settings.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Other Connect String Parameters")> _
        Public ReadOnly Property ConnectStringOtherParams() As String
            Get
                Return BuildOtherConnectStringParams()
            End Get
        End Property

        ''' <summary>
        ''' Each read calls BuildViewableConnectString, which masks the password and overwrites the
        ''' cached m_ConnectString with that masked form.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Connect String used for this Data Object")> _
        Public ReadOnly Property ConnectString() As String
            Get
                Return BuildViewableConnectString()
            End Get
        End Property

        ''' <summary>
        ''' Hidden from the grid. A non-blank value adds Initial Catalog to the connect string.
        ''' </summary>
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

        ''' <summary>
        ''' Accepts any action but rewrites the two delete-based ones after showing a message, then
        ''' regenerates the SELECT while GenerateSQL is Yes.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Update type used for output data sources only")> _
        Public Property Action() As OLEDBCRObjectIcon.OleDbActions
            Get
                Return m_Action
            End Get
            Set(ByVal Value As OLEDBCRObjectIcon.OleDbActions)
                m_Action = Value

                ' ClearThenInsert is downgraded to InsertOnly, so the insert part still happens.
                If m_Action = OLEDBCRObjectIcon.OleDbActions.ClearThenInsert Then
                    MsgBox("Excel does not support deleting data through a linked ISAM table, you can only insert data", MsgBoxStyle.Information, "Warning")
                    m_Action = OLEDBCRObjectIcon.OleDbActions.InsertOnly
                End If

                ' DeleteOnKeyMatch becomes None. ValidateObject then reports an error for an
                ' output object, because output needs an action other than None.
                If m_Action = OLEDBCRObjectIcon.OleDbActions.DeleteOnKeyMatch Then
                    MsgBox("Excel does not support deleting data through a linked ISAM table, you can only insert data", MsgBoxStyle.Information, "Warning")
                    m_Action = OLEDBCRObjectIcon.OleDbActions.None
                End If

                SetDocChanged(True)

                ' SQLBuilder reads the already-adjusted m_Action, so the regenerated SELECT
                ' matches the action that was actually stored.
                If m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                    Dim sqlBuilder As SQLBuilder
                    sqlBuilder = New SQLBuilder(Me)
                    m_SQL = sqlBuilder.BuildSelectSQLStatement()
                    sqlBuilder = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Turning generation on rebuilds the SELECT immediately. Turning it off keeps the current
        ''' text, which later table, action and layout changes then leave alone.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("Should the system attempt to generate the SQL")> _
        Public Property GenerateSQL() As OLEDBCRObjectIcon.OleDbSQLGenerate
            Get
                Return m_GenerateSQL
            End Get
            Set(ByVal Value As OLEDBCRObjectIcon.OleDbSQLGenerate)
                m_GenerateSQL = Value
                SetDocChanged(True)

                If Value = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                    Dim sqlBuilder As SQLBuilder
                    sqlBuilder = New SQLBuilder(Me)
                    m_SQL = sqlBuilder.BuildSelectSQLStatement()
                    sqlBuilder = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigning text here does not switch GenerateSQL off. While GenerateSQL is Yes, the next
        ''' table, action or layout change replaces this text with a generated statement.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("SQL Select Statement: used for input data objects")> _
        <System.ComponentModel.Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property SQLSelect() As String
            Get
                Return m_SQL
            End Get
            Set(ByVal Value As String)
                m_SQL = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid; only stored, marked as a change and serialized here.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        Public Property WhereClause() As String
            Get
                Return m_WHERE
            End Get
            Set(ByVal Value As String)
                m_WHERE = Value
                SetDocChanged(True)
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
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
        ''' Stored and serialized as given; nothing in this class parses or checks the format.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings")> _
        <System.ComponentModel.Description("Default date format for incoming DateTime type columns")> _
        <System.ComponentModel.Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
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
        ''' Only the path is kept here; nothing in this class writes to it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> _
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
        ''' Values above 1 need batch SQL capability from the document. Without it a message is
        ''' shown and 1 is stored without marking the document changed. With no document attached,
        ''' any value is accepted, including 0 or negative numbers.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Transactional Properties")> _
        <System.ComponentModel.Description("Number of SQL rows to process in a single database transaction set")> _
        Public Property RowsPerTransaction() As Integer
            Get
                Return m_RowsPerTransaction
            End Get
            Set(ByVal Value As Integer)
                ' A value of 1 or less never consults the license check, so 1 is always accepted.
                If Value > 1 Then
                    If Not XDocument Is Nothing Then
                        If XDocument.HasBatchSQLCapability = False Then
                            MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation, "License Manager")
                            m_RowsPerTransaction = 1
                            Exit Property
                        End If
                    End If
                End If
                m_RowsPerTransaction = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Accepts at most one non-blank character. "ab" shows a message and keeps the old value,
        ''' and blank input clears the terminator to an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("SQL")> _
        <System.ComponentModel.Description("Character to append to the end of all SQL Statements when using batch transactions")> _
        Public Property AppendSQLWith() As String
            Get
                Return m_AppendSQLWith
            End Get
            Set(ByVal Value As String)
                ' The length test uses the trimmed text, but the untrimmed value is what gets
                ' stored.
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
        ''' Always reports False and ignores any value assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        Public Property UseStoredProcedures() As Boolean
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid. The cache object is stored by reference and shared with the
        ''' snapshot after each synchronize.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        Public Property CacheObj() As CacheObject
            Get
                Return m_CacheObject
            End Get
            Set(ByVal Value As CacheObject)
                m_CacheObject = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Acts only as a label for the cache wizard editor: the getter reports the state and the
        ''' setter discards its value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Description("Cache the defined keys into memory. Used for the UpdateOrInsertNew action only.")> _
        <System.ComponentModel.Editor(GetType(UITypeEditorCacheWizard), GetType(System.Drawing.Design.UITypeEditor))> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint)> _
        <System.ComponentModel.Category("Data Settings")> _
        Public Property Cache() As String
            Get
                ' Shows "Caching Enabled..." only when caching is on and the action is
                ' UpdateOrInsertNew. With any other action, an enabled cache still shows "Cache
                ' Wizard...".
                If m_CacheObject.Enabled And m_Action = OLEDBCRObjectIcon.OleDbActions.UpdateOrInsertNew Then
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
