' Represents a data object icon that holds database connection details, a table name, SQL text and
' an output action, exposes them as property-grid properties, and validates them for input or
' output use. The settings live in private fields. SyncronizeSerializedMembers copies them into
' the public xmlDB2CRObject holder before serialization, and InitializeSerializedMembers copies
' them back afterwards; both Clone and the ISerializable path carry state this way. Setters mark
' the owning XDocument as changed. Setters for connection parts rebuild the connect string, and
' the TableName, Action and GenerateSQL setters regenerate the select statement through SQLBuilder
' when GenerateSQL is Yes. Selecting the icon, pressing F4 or double-clicking opens the document's
' property window or the column layout form.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.CodeDom
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports XDoc.AldaZo
Imports CRWizard.DateTimeFormatWizardForm
Imports CRWizard.SelectTableForm
Imports CRWizard.SQLBuilderForm
Imports CRWizard.CreateTableForm
Imports PelreTo.PririRia
Imports PelreTo.CRObjectForm
Imports CRFs

Namespace AldaZo

	''' <summary>
	''' Binary serialization goes through GetObjectData and the (info, context) constructor. The XML
	''' round trip in Clone carries state only through the public xmlDB2CRObject holder, because the
	''' backing fields are private and every property is marked XmlIgnore.
	''' </summary>
	<Serializable()> _
Public Class DB2CRObjectIcon
	Inherits CRObjectIcon
	Implements ISerializable


#Region "Properties and Enumerated types"


	''' <summary>
	''' With Yes, the TableName, Action and GenerateSQL setters and the FileStructureChange handler
	''' overwrite m_SQL with a freshly built select. With No, m_SQL keeps whatever was entered
	''' through SQLSelect.
	''' </summary>
	Public Enum DB2SQLGenerate
		Yes
		No
	End Enum

	''' <summary>
	''' Initialize picks None for input and reference objects and InsertOnly for others.
	''' ValidateObject rejects None on outputs and requires an IsKey column for UpdateOnly,
	''' UpdateOrInsertNew and DeleteOnKeyMatch.
	''' </summary>
	Enum DB2Actions
		None
		ClearThenInsert
		InsertOnly
		UpdateOnly
		UpdateOrInsertNew
		DeleteOnKeyMatch
	End Enum

	''' <summary>
	''' Selects how _BuildConnectString treats the extra parameters. ForCode doubles every quote
	''' character in them; ForInternal appends them unchanged.
	''' </summary>
	Public Enum ConnectStringTypes
		ForCode
		ForInternal
	End Enum

	''' <summary>
	''' Values for OnPreDMLFailure and OnPostDMLFailure. Both default to AbortJob in Initialize and
	''' are only stored and serialized here.
	''' </summary>
	Public Enum DB2PrePostActions
		AbortJob
		ContinueOn
	End Enum

	''' <summary>
	''' Serializable form of m_Encoding. TextEncoding maps each member to the Encoding shared
	''' instance of the same name and back. Default is the zero value, so it is also what the getter
	''' yields when no member matches.
	''' </summary>
	Public Enum DB2EncodingTypes
		[Default]
		[ASCII]
		[BigEndianUnicode]
		[Unicode]
		[UTF7]
		[UTF8]
	End Enum

    <XmlIgnore()> Dim MyConnection As SmartConnection         'Not Serialized!!!
    ''' <summary>
    ''' Comes from the design-time constructor or SetExternalMembers and is exposed through
    ''' WaitTime. It is zero after the parameterless constructor.
    ''' </summary>
    Dim m_ServerWaitTime As Integer

    Dim m_ReadAmount As Long
    ''' <summary>
    ''' The Encoding object itself is not copied into the holder. SyncronizeSerializedMembers stores
    ''' it as a DB2EncodingTypes value read through TextEncoding.
    ''' </summary>
    Dim m_Encoding As Encoding
    Dim m_DNSName As String
    Dim m_UserName As String
    Dim m_Password As String
    ''' <summary>
    ''' Only copied to and from the holder. Nothing else in this class reads or writes it.
    ''' </summary>
    Dim m_HiddenPassword As String
    Dim m_TableName As String
    Dim m_Catalog As String
    Dim m_Server As String
    Dim m_Action As DB2Actions
    Dim m_GenerateSQL As DB2SQLGenerate
    Dim m_SQL As String
    Dim m_WHERE As String
    Dim m_HAVING As String
    ''' <summary>
    ''' Holds whichever string was built last, by _BuildConnectString or by
    ''' BuildViewableConnectString, so it can contain either the real password or the masked form.
    ''' </summary>
    Dim m_ConnectString As String
    Dim m_OtherConnectStringParams As String
    Dim m_PreDML As String
    Dim m_PostDML As String
    Dim m_OnPreDMLFailure As DB2PrePostActions
    Dim m_OnPostDMLFailure As DB2PrePostActions
    Dim m_DateTimeFormat As String
    Dim m_SQLOutputFile As String
    Dim m_CommandTimeout As Integer
    Dim m_RowsPerTransaction As Integer
    Dim m_AppendSQLWith As String
    Dim m_PreTransactionSQL As String
    Dim m_PostTransactionSQL As String
    Dim m_CreateTableSQL As String
    Dim m_DropTable As Boolean
    ''' <summary>
    ''' Never Nothing once Initialize or InitializeSerializedMembers has run; the Cache getter
    ''' dereferences it without a check.
    ''' </summary>
    Dim m_CacheObject As CacheObject

    ''' <summary>
    ''' Its values match the fields only right after SyncronizeSerializedMembers, and the fields
    ''' take its values only when InitializeSerializedMembers runs.
    ''' </summary>
    Public xmlDB2CRObject As xmlDB2CRObjectIcon

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The base constructor runs first, so Initialize sees whatever IOType the base has set when it
    ''' chooses the default Action.
    ''' </summary>
    Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, _
    ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
		MyConnection = ptrConn
		m_ServerWaitTime = WaitTime
		Initialize()
    End Sub

    ''' <summary>
    ''' XmlSerializer needs this constructor in Clone. The object starts with no connection and a
    ''' wait time of zero until SetExternalMembers supplies both.
    ''' </summary>
    Sub New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        Initialize()
    End Sub

    ''' <summary>
    ''' Initialize is not called, so every private field stays at its language default until
    ''' InitializeSerializedMembers copies values from the holder. If an entry is missing or
    ''' unreadable, its holder is set to Nothing instead of failing the whole deserialization. The
    ''' two event handlers are therefore attached here directly.
    ''' </summary>
    Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            xmlDB2CRObject = New xmlDB2CRObjectIcon
            xmlDB2CRObject = info.GetValue("xmlDB2CRObject", GetType(xmlDB2CRObjectIcon))
        Catch ex As Exception
            xmlDB2CRObject = Nothing
        End Try
        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try

        AddHandler CRObjectF4, AddressOf DB2CRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf DB2CRObjectIcon_Selected

    End Sub

#End Region


#Region "Methods"

	''' <summary>
	''' Writes the holder under the same name the (info, context) constructor reads, then lets the
	''' base Serialize add its own part. Field values reach the stream only as far as they have been
	''' copied into the holder.
	''' </summary>
	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		info.AddValue("xmlDB2CRObject", xmlDB2CRObject)
		Me.Serialize(info, context)
	End Sub

	''' <summary>
	''' Makes a deep copy through an XML round trip of this object. The copy gets its own holder,
	''' cache object and handlers, but no document, container or connection until SetExternalMembers
	''' is called on it.
	''' </summary>
	Function Clone() As DB2CRObjectIcon
		Dim xmls As XmlSerializer
		Dim memStream As MemoryStream
		Dim o As Object

		Try
			xmls = New XmlSerializer(GetType(DB2CRObjectIcon))
			memStream = New MemoryStream

			' Must run before Serialize. The XML writer sees only the holder, so skipping this
			' step would clone stale or default settings.
			SyncronizeSerializedMembers()
			xmls.Serialize(memStream, Me)
			' Rewinds the stream so Deserialize reads from the first byte that was written.
			memStream.Seek(0, SeekOrigin.Begin)

			o = xmls.Deserialize(memStream)
			Clone = CType(o, DB2CRObjectIcon)

            ' The deserialized object was built by the parameterless constructor with Initialize
            ' defaults. This call overwrites those defaults with the values carried in the holder.
            Clone.InitializeSerializedMembers()
        Catch myException As Exception

			' Any serializer failure goes back to the caller; no partial clone is returned.
			Throw myException
		End Try
	End Function

	''' <summary>
	''' Clears the DML statements and the action. It does not call UpdateDMLExists or SetDocChanged,
	''' so DMLExists and the document flag keep their previous values.
	''' </summary>
	Sub InitCacheProperties()
		m_PreDML = ""
		m_PostDML = ""
		m_Action = DB2Actions.None
	End Sub

	''' <summary>
	''' Sets the defaults for a new object, creates an empty holder and cache object, and attaches
	''' the F4 and selection handlers.
	''' </summary>
	Private Sub Initialize()

		m_ReadAmount = 0
		m_Encoding = Encoding.Default
		
		m_DNSName = ""
		m_UserName = ""
		m_Password = ""
		m_TableName = ""
		m_Server = ""
		m_Catalog = ""
		m_ConnectString = ""
		m_OtherConnectStringParams = ""

		' For example, a PrimaryInput object starts with None and reads only, while an output
		' object starts with InsertOnly, so it passes the Action check in ValidateObject without
		' further setup.
		If IOType = CRObjectIcon.IOTypes.PrimaryInput Or IOType = CRObjectIcon.IOTypes.Reference Then
			m_Action = DB2Actions.None
		Else
			m_Action = DB2Actions.InsertOnly
		End If

		m_PreDML = ""
		m_PostDML = ""
		m_OnPreDMLFailure = DB2PrePostActions.AbortJob
		m_OnPostDMLFailure = DB2PrePostActions.AbortJob

		m_GenerateSQL = DB2SQLGenerate.Yes
		m_SQL = ""
		m_DateTimeFormat = "yyyy-MM-dd"
		m_SQLOutputFile = ""
		' CommandTimeout is in seconds, so 1800 is thirty minutes. Rows are grouped 1000 per
		' transaction, and batch statements end with a semicolon.
		m_CommandTimeout = 1800
		m_RowsPerTransaction = 1000
		m_AppendSQLWith = ";"
		m_PreTransactionSQL = ""
		m_PostTransactionSQL = ""
		m_CreateTableSQL = ""
		m_DropTable = False

		m_CacheObject = New CacheObject
		xmlDB2CRObject = New xmlDB2CRObjectIcon

		' Handlers are attached here and also in the deserialization constructor.
		AddHandler CRObjectF4, AddressOf DB2CRObjectIcon_F4
		AddHandler CRObjectSelected, AddressOf DB2CRObjectIcon_Selected

	End Sub

	''' <summary>
	''' Does nothing while no XDocument is attached, such as during construction, so setters can run
	''' before SetExternalMembers without failing.
	''' </summary>
	Private Sub SetDocChanged(ByVal Value As Boolean)
		If Me.XDocument IsNot Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
	End Sub

	''' <summary>
	''' Handles the base FileStructureChange event. It rebuilds the select so the SQL follows the
	''' new column layout, then refreshes the property window near the container.
	''' </summary>
	Sub FileStructureChanged() Handles MyBase.FileStructureChange
		Dim X As Integer
		Dim Y As Integer

		If m_GenerateSQL = DB2SQLGenerate.Yes Then
            Dim o As SQLBuilder = New SQLBuilder(Me)
            m_SQL = o.BuildSelectSQLStatement
            o = Nothing
			SetDocChanged(True)
		End If

		' Any failure while showing the property window is ignored, so a structure change is never
		' aborted by the UI step.
		Try
			If Container IsNot Nothing Then
				' For example, Left 30 and Width 270 give 300 / 3 = 100 for X, and Top 20 and
				' Height 480 give 500 / 5 = 100 for Y.
				X = CType(((Container.Left + Container.Width) / 3), Integer)
				Y = CType(((Container.Top + Container.Height) / 5), Integer)
                Me.XDocument.ShowProperties(False, Me, Name, X, Y)
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Attaches runtime objects after construction, deserialization or Clone. The base overload
	''' sets the document, container and image lists first, then the connection and wait time are
	''' stored.
	''' </summary>
	Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, _
	ByVal pContainer As UserControl, _
	ByRef ptrConn As SmartConnection, _
	ByVal WaitTime As Integer, _
	ByVal LargeImageList As ImageList, _
	ByVal SmallImageList As ImageList)

		SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
		MyConnection = ptrConn
		m_ServerWaitTime = WaitTime
		' Runs last because the DML fields may just have been restored from serialization while
		' DMLExists was not.
		UpdateDMLExists()
	End Sub

	''' <summary>
	''' Sets the base DMLExists flag when either PreDML or PostDML has non-blank text. Nothing or
	''' whitespace-only strings count as absent.
	''' </summary>
	Sub UpdateDMLExists()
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
	''' Copies every setting into the holder, then lets the base copy its own members. Any new field
	''' must be added here and in InitializeSerializedMembers, or it will be lost on save and clone.
	''' </summary>
	Overrides Sub SyncronizeSerializedMembers()
		xmlDB2CRObject.m_ServerWaitTime = m_ServerWaitTime
		xmlDB2CRObject.m_ReadAmount = m_ReadAmount
		xmlDB2CRObject.m_DB2Encoding = Me.TextEncoding
		xmlDB2CRObject.m_DNSName = m_DNSName
		xmlDB2CRObject.m_UserName = m_UserName
		xmlDB2CRObject.m_Password = m_Password
		xmlDB2CRObject.m_HiddenPassword = m_HiddenPassword
		xmlDB2CRObject.m_TableName = m_TableName
		xmlDB2CRObject.m_Server = m_Server
		xmlDB2CRObject.m_Catalog = m_Catalog
		xmlDB2CRObject.m_Action = m_Action
		xmlDB2CRObject.m_GenerateSQL = m_GenerateSQL
		xmlDB2CRObject.m_SQL = m_SQL
		xmlDB2CRObject.m_WHERE = m_WHERE
		xmlDB2CRObject.m_HAVING = m_HAVING
		xmlDB2CRObject.m_ConnectString = m_ConnectString
		xmlDB2CRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
		xmlDB2CRObject.m_PreDML = m_PreDML
		xmlDB2CRObject.m_PostDML = m_PostDML
		xmlDB2CRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
		xmlDB2CRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
		xmlDB2CRObject.m_DateTimeFormat = m_DateTimeFormat
		xmlDB2CRObject.m_SQLOutputFile = m_SQLOutputFile
		xmlDB2CRObject.m_CommandTimeout = m_CommandTimeout
		xmlDB2CRObject.m_RowsPerTransaction = m_RowsPerTransaction
		xmlDB2CRObject.m_AppendSQLWith = m_AppendSQLWith
		xmlDB2CRObject.m_PreTransactionSQL = m_PreTransactionSQL
		xmlDB2CRObject.m_PostTransactionSQL = m_PostTransactionSQL
		xmlDB2CRObject.m_CreateTableSQL = m_CreateTableSQL
		xmlDB2CRObject.m_DropTable = m_DropTable
		xmlDB2CRObject.m_CacheObject = m_CacheObject

		MyBase.SyncronizeSerializedMembers()
	End Sub

	''' <summary>
	''' Reverse of SyncronizeSerializedMembers. It must run after the holder has been populated by
	''' deserialization, or every field would be overwritten with the holder's defaults.
	''' </summary>
	Overrides Sub InitializeSerializedMembers()
		m_ServerWaitTime = xmlDB2CRObject.m_ServerWaitTime
		m_ReadAmount = xmlDB2CRObject.m_ReadAmount
		' This goes through the TextEncoding setter, which also calls SetDocChanged(True) whenever
		' a document is already attached.
		Me.TextEncoding = xmlDB2CRObject.m_DB2Encoding
		m_DNSName = xmlDB2CRObject.m_DNSName
		m_UserName = xmlDB2CRObject.m_UserName
		m_Password = xmlDB2CRObject.m_Password
		m_HiddenPassword = xmlDB2CRObject.m_HiddenPassword
		m_TableName = xmlDB2CRObject.m_TableName
		m_Server = xmlDB2CRObject.m_Server
		m_Catalog = xmlDB2CRObject.m_Catalog
		m_Action = xmlDB2CRObject.m_Action
		m_GenerateSQL = xmlDB2CRObject.m_GenerateSQL
		m_SQL = xmlDB2CRObject.m_SQL
		m_WHERE = xmlDB2CRObject.m_WHERE
		m_HAVING = xmlDB2CRObject.m_HAVING
		m_ConnectString = xmlDB2CRObject.m_ConnectString
		m_OtherConnectStringParams = xmlDB2CRObject.m_OtherConnectStringParams
		m_PreDML = xmlDB2CRObject.m_PreDML
		m_PostDML = xmlDB2CRObject.m_PostDML
		m_OnPreDMLFailure = xmlDB2CRObject.m_OnPreDMLFailure
		m_OnPostDMLFailure = xmlDB2CRObject.m_OnPostDMLFailure
		m_DateTimeFormat = xmlDB2CRObject.m_DateTimeFormat
		m_SQLOutputFile = xmlDB2CRObject.m_SQLOutputFile
		m_CommandTimeout = xmlDB2CRObject.m_CommandTimeout
		m_RowsPerTransaction = xmlDB2CRObject.m_RowsPerTransaction
		m_AppendSQLWith = xmlDB2CRObject.m_AppendSQLWith
		m_PreTransactionSQL = xmlDB2CRObject.m_PreTransactionSQL
		m_PostTransactionSQL = xmlDB2CRObject.m_PostTransactionSQL
		m_CreateTableSQL = xmlDB2CRObject.m_CreateTableSQL
		m_DropTable = xmlDB2CRObject.m_DropTable
		m_CacheObject = xmlDB2CRObject.m_CacheObject
		' Older or partial data can carry no cache object. A fresh one keeps the Cache getter from
		' dereferencing Nothing.
		If m_CacheObject Is Nothing Then m_CacheObject = New CacheObject

		MyBase.InitializeSerializedMembers()
	End Sub

	''' <summary>
	''' Collects ValidationWarningClass entries describing problems for use as input (IsOutput
	''' False) or output (IsOutput True). Errors and warnings are mixed in one list in check order.
	''' </summary>
	Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
		Dim rtnArr As New ArrayList
		Dim fs As CRStructure.FileStructure
		Dim keyExists As Boolean
		Dim valMsg As ValidationWarningClass
		Dim allWritesOff As Boolean

		' Only outputs need a write action; inputs with None pass this check.
		If IsOutput AndAlso m_Action = DB2Actions.None Then
			valMsg = New ValidationWarningClass
			valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
			valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
			valMsg.ObjectType = "DB2DOTNET"
			valMsg.Comment = "Output objects require the Action property to be set to something other than None"
			rtnArr.Add(valMsg)
		End If

		' A missing or empty layout is only a warning here. For outputs, an empty layout also
		' yields the all-writes-off error below.
		If (MyBase.ColumnLayout Is Nothing) = True OrElse MyBase.ColumnLayout.Count = 0 Then
			valMsg = New ValidationWarningClass
			valMsg.WarningType = ValidationWarningClass.WarningTypes.Warning
			valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
			valMsg.ObjectType = "DB2DOTNET"
			valMsg.Comment = "No columns are defined for this object in the ColumnLayout property"
			rtnArr.Add(valMsg)
		End If

		' Nothing and whitespace-only server names produce the same error text.
		If m_Server IsNot Nothing Then
			If m_Server.Trim = "" Then
				valMsg = New ValidationWarningClass
				valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
				valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
				valMsg.ObjectType = "DB2DOTNET"
				valMsg.Comment = "No Server is defined for this object"
				rtnArr.Add(valMsg)
			End If
		Else
			valMsg = New ValidationWarningClass
			valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
			valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
			valMsg.ObjectType = "DB2DOTNET"
			valMsg.Comment = "No Server is defined for this object"
			rtnArr.Add(valMsg)
		End If

		If m_TableName IsNot Nothing Then
			If m_TableName.Trim = "" Then
				valMsg = New ValidationWarningClass
				valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
				valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
				valMsg.ObjectType = "DB2DOTNET"
				valMsg.Comment = "No Table name has been defined"
				rtnArr.Add(valMsg)
			End If
		Else
			valMsg = New ValidationWarningClass
			valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
			valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
			valMsg.ObjectType = "DB2DOTNET"
			valMsg.Comment = "No Table name has been defined"
			rtnArr.Add(valMsg)
		End If

		' Alias and Name are tested after Trim, so a value of spaces counts as empty.
		If Me.Alias.Trim = "" Then
			valMsg = New ValidationWarningClass
			valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
			valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
			valMsg.ObjectType = "DB2DOTNET"
			valMsg.Comment = "Alias cannot be null"
			rtnArr.Add(valMsg)
		End If

		If Me.Name.Trim = "" Then
			valMsg = New ValidationWarningClass
			valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
			valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
			valMsg.ObjectType = "DB2DOTNET"
			valMsg.Comment = "Object Name property cannot be null"
			rtnArr.Add(valMsg)
		End If

		Try
			' The CommandTimeout setter turns negative input into 0, so a negative entry also ends
			' up raising this warning.
			If m_CommandTimeout = 0 Then
				valMsg = New ValidationWarningClass
				valMsg.WarningType = ValidationWarningClass.WarningTypes.Warning
				valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
				valMsg.ObjectType = "DB2DOTNET"
                valMsg.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                rtnArr.Add(valMsg)
			End If
		Catch myEx As Exception

		End Try

		Try
			' These actions match existing rows by key, so at least one IsKey column is required;
			' ClearThenInsert and InsertOnly need none. If ColumnLayout is Nothing, no key is found
			' and the key error is added.
			If IsOutput AndAlso (m_Action = DB2Actions.UpdateOnly Or m_Action = DB2Actions.UpdateOrInsertNew Or _
			m_Action = DB2Actions.DeleteOnKeyMatch) Then
				keyExists = False
				If MyBase.ColumnLayout IsNot Nothing Then
					For Each fs In MyBase.ColumnLayout
						If fs.IsKey = True Then
							keyExists = True
							Exit For
						End If
					Next
				End If
				If keyExists = False Then
					valMsg = New ValidationWarningClass
					valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
					valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
					valMsg.ObjectType = "DB2DOTNET"
					valMsg.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString() _
				    & " requires a key column to be defined"
					rtnArr.Add(valMsg)
				End If
			End If
		Catch myException As Exception
		End Try

    	' For outputs, at least one column must have ShouldWrite set. For example, an empty but
    	' non-Nothing layout leaves allWritesOff True and adds this error. A Nothing layout skips
    	' the check.
    	Try
	    	If IsOutput Then
 		    	allWritesOff = True
			    If MyBase.ColumnLayout IsNot Nothing Then
			        For Each fs In MyBase.ColumnLayout
				        If fs.ShouldWrite = True Then allWritesOff = False
				      Next
                    If allWritesOff Then
                        valMsg = New ValidationWarningClass
                        valMsg.WarningType = ValidationWarningClass.WarningTypes.Error
                        valMsg.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        valMsg.ObjectType = "DB2DOTNET"
                        valMsg.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        rtnArr.Add(valMsg)
                    End If
			    End If
		    End If
	    Catch myException As Exception
    	End Try

		' Nothing, not an empty list, means no problems were found, so callers must test for
		' Nothing.
		If rtnArr.Count = 0 Then rtnArr = Nothing
		Return rtnArr

	End Function

	''' <summary>
	''' Returns the enum member name, for example "UpdateOrInsertNew".
	''' </summary>
	Function GetActionAsString() As String
		Return m_Action.ToString()
	End Function

	''' <summary>
	''' No conversions are offered; the list is always empty.
	''' </summary>
	Function GetCapableConversions() As ArrayList
		Dim arrLst As New ArrayList
		Return arrLst
	End Function

	''' <summary>
	''' Hands the stored connection parts back through ByRef parameters, including the real
	''' password, and always returns True.
	''' </summary>
	Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, _
	ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, _
	ByRef sOtherParams As String, ByRef sServer As String) As Boolean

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
	''' Replaces all connection parts at once and rebuilds the connect string. Unlike the TableName
	''' setter, it does not regenerate the SQL or mark the document changed, and it always returns
	''' True.
	''' </summary>
	Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, _
	ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, _
	ByVal sOtherParams As String, ByVal sServer As String) As Boolean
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
	''' Builds the string in a fixed order: Server, then UID, PWD and Database when their values are
	''' non-blank, then the extra parameters. The result is stored in m_ConnectString and also
	''' returned. m_DNSName is not part of the string.
	''' </summary>
	Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
		Dim cString As String
		cString = ""
		' Server is always written, even when Nothing or blank, which gives a string that begins
		' with "Server=" and has no value.
		cString += "Server=" & m_Server
		If (m_UserName Is Nothing) = False Then
			If m_UserName.Trim <> "" Then cString += ";UID=" & m_UserName
		End If

		If (m_Password Is Nothing) = False Then
			If m_Password.Trim <> "" Then cString += ";PWD=" & m_Password
		End If
		If m_Catalog IsNot Nothing Then
			If Trim(m_Catalog) <> "" Then cString += ";Database=" & m_Catalog
		End If
		If m_OtherConnectStringParams IsNot Nothing Then
			If m_OtherConnectStringParams.Trim <> "" Then
				' ForCode example: with server S, user U and extra params App="X", the result is
				' Server=S;UID=U;App=""X"" after the quote doubling.
				If ct = ConnectStringTypes.ForCode Then
					Dim newParams As String
					'If the Param string has a quote in it, replace it with 
					'a double quote so it can be processed by the code
					If InStr(m_OtherConnectStringParams, Chr(34)) > 0 Then
						newParams = m_OtherConnectStringParams.Replace(Chr(34), Chr(34) & Chr(34))
					Else
						newParams = m_OtherConnectStringParams
					End If
					cString += ";" & newParams
				Else
					cString += ";" & m_OtherConnectStringParams
				End If
			End If

		End If

		m_ConnectString = cString
		Return m_ConnectString
	End Function

	Function BuildConnectString() As String
		Return _BuildConnectString(ConnectStringTypes.ForCode)
	End Function

	Function BuildConnectStringInternal() As String
		Return _BuildConnectString(ConnectStringTypes.ForInternal)
	End Function

	''' <summary>
	''' Builds the same layout as _BuildConnectString, with each password character shown as an
	''' asterisk, for display. It also overwrites m_ConnectString with this masked text.
	''' </summary>
	Function BuildViewableConnectString() As String
		Dim cString As String
		Dim i As Integer
		Dim mString As String

		cString = ""
		mString = ""
		If m_Password IsNot Nothing Then
			'Mask the password by showing asterisks...
			'This code exists so we always use the password instead of the hiddenpass
			'variable which needs to be deprecated....
			If m_Password.Length > 0 Then
				' For example, a six-character password becomes ******.
				For i = 0 To m_Password.Length - 1
					mString = mString & "*"
				Next
			End If
		End If

		cString += "Server=" & m_Server
		If (m_UserName Is Nothing) = False Then
			If m_UserName.Trim <> "" Then cString += ";UID=" & m_UserName
		End If

		If (m_Password Is Nothing) = False Then
			' The PWD part is added only if the trimmed password is non-blank, but the mask length
			' counts the untrimmed characters, spaces included.
			If m_Password.Trim <> "" Then cString += ";PWD=" & mString
		End If
		If m_Catalog IsNot Nothing Then
			If Trim(m_Catalog) <> "" Then cString += ";Database=" & m_Catalog
		End If
		If m_OtherConnectStringParams IsNot Nothing Then
			' Extra parameters are shown as entered, without quote doubling.
			If m_OtherConnectStringParams.Trim <> "" Then cString += ";" & m_OtherConnectStringParams
		End If


		m_ConnectString = cString
		Return m_ConnectString
	End Function

#End Region

#Region "Event Handling..."

    ''' <summary>
    ''' Uses the same placement as FileStructureChanged but passes True to ShowProperties, where
    ''' selection passes False. The division yields a Double that is converted to Integer with
    ''' banker's rounding, so 302 / 3 gives 101.
    ''' </summary>
    Private Sub DB2CRObjectIcon_F4()
        Dim y As Integer
        Dim x As Integer
        x = (Container.Left + Container.Width) / 3
        y = (Container.Top + Container.Height) / 5
        Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
    End Sub

    Private Sub DB2CRObjectIcon_Selected()
        Dim y As Integer
        Dim x As Integer
        x = (Container.Left + Container.Width) / 3
        y = (Container.Top + Container.Height) / 5
        Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
    End Sub

	''' <summary>
	''' Depending on the document setting, opens the column layout form modally with the current
	''' roles, or behaves like F4. The form is disposed as soon as the dialog closes.
	''' </summary>
	Private Sub DB2CRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) _
	Handles MyBase.CRObjectDblClick

		If Me.XDocument.DblClickObjectOpensColumnLayout = True Then
			Dim roles As ArrayList = Me.XDocument.CurrentRoles
            Dim frm As New FileStructureForm(Me, roles)
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
		Else
			DB2CRObjectIcon_F4()
		End If

	End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Not serialized. It is set only by the design-time constructor and SetExternalMembers, so it
    ''' is Nothing after deserialization or Clone until SetExternalMembers runs.
    ''' </summary>
    <Browsable(False), XmlIgnore()> ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    <Browsable(False), XmlIgnore()> Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    <Browsable(False), XmlIgnore(), Category("Data Settings")> Property ReadAmount() As Long
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal Value As Long)
            m_ReadAmount = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The getter compares m_Encoding by reference with each shared Encoding instance and assigns
    ''' the match to the property name as the return value. If nothing matches, for instance with
    ''' another encoding assigned through the Encoding property, it returns the zero value, Default.
    ''' </summary>
    <Browsable(False), XmlIgnore()> _
    Property TextEncoding() As DB2EncodingTypes
        Get
            If m_Encoding Is Encoding.ASCII Then
                TextEncoding = DB2EncodingTypes.ASCII
            End If
            If m_Encoding Is Encoding.BigEndianUnicode Then
                TextEncoding = DB2EncodingTypes.BigEndianUnicode
            End If
            If m_Encoding Is Encoding.Default Then
                TextEncoding = DB2EncodingTypes.Default
            End If
            If m_Encoding Is Encoding.Unicode Then
                TextEncoding = DB2EncodingTypes.Unicode
            End If
            If m_Encoding Is Encoding.UTF7 Then
                TextEncoding = DB2EncodingTypes.UTF7
            End If
            If m_Encoding Is Encoding.UTF8 Then
                TextEncoding = DB2EncodingTypes.UTF8
            End If
        End Get
        Set(ByVal value As DB2EncodingTypes)
            ' Each member selects its shared instance. The checks are independent, so exactly one
            ' matches for any defined value.
            If value = DB2EncodingTypes.ASCII Then
                m_Encoding = Encoding.ASCII
            End If
            If value = DB2EncodingTypes.BigEndianUnicode Then
                m_Encoding = Encoding.BigEndianUnicode
            End If
            If value = DB2EncodingTypes.Default Then
                m_Encoding = Encoding.Default
            End If
            If value = DB2EncodingTypes.Unicode Then
                m_Encoding = Encoding.Unicode
            End If
            If value = DB2EncodingTypes.UTF7 Then
                m_Encoding = Encoding.UTF7
            End If
            If value = DB2EncodingTypes.UTF8 Then
                m_Encoding = Encoding.UTF8
            End If
            SetDocChanged(True)
        End Set
    End Property


    ''' <summary>
    ''' Accepts any Encoding. Only the six shared instances survive serialization, through
    ''' TextEncoding.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Property Encoding() As Encoding
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As Encoding)
            m_Encoding = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_DNSName. The rebuild runs, but _BuildConnectString does not include this
    ''' value, so the string itself does not change.
    ''' </summary>
    <Browsable(False), XmlIgnore(), Category("Data Settings")> Property DataProvider() As String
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
    ''' Appended after a semicolon at the end of the connect string. Quotes are doubled only in the
    ''' ForCode form.
    ''' </summary>
    <Category("Data Settings"), XmlIgnore(), Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> Property ConnectStringOtherParams() As String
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
    ''' Negative values are clamped, so -5 is stored as 0, which ValidateObject then flags.
    ''' </summary>
    <Category("Data Settings"), XmlIgnore(), Description("Max seconds to wait for a command to complete")> Property CommandTimeout() As Integer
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
    ''' Setting the PreDML or PostDML text does not refresh DMLExists; that happens only in
    ''' UpdateDMLExists, which SetExternalMembers calls.
    ''' </summary>
    <Category("SQL"), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePreDMLEditor), GetType(UITypeEditor)), XmlIgnore()> Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePostDMLEditor), GetType(UITypeEditor)), XmlIgnore()> Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), Category("Data Settings"), XmlIgnore()> Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PreTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), Category("Data Settings"), XmlIgnore()> Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal Value As String)
            m_PostTransactionSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("Action to take if PreDML Statement fails"), XmlIgnore()> Property OnPreDMLFailure() As DB2PrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As DB2PrePostActions)
            m_OnPreDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("Action to take if PostDML Statement fails"), XmlIgnore()> Property OnPostDMLFailure() As DB2PrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As DB2PrePostActions)
            m_OnPostDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The getter turns a Nothing field into an empty string and stores it, so later reads never
    ''' return Nothing.
    ''' </summary>
    <Category("SQL"), Editor(GetType(UITypeCreateTableEditor), GetType(UITypeEditor)), Description("Create table statement: used to pre-create an output table prior to running the job"), XmlIgnore()> Property CreateTable() As String
        Get
            If m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
            Return m_CreateTableSQL
        End Get
        Set(ByVal Value As String)
            m_CreateTableSQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), XmlIgnore()> Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal Value As Boolean)
            m_DropTable = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' For example, with DropTable True and table T1 this returns "DROP TABLE T1". With DropTable
    ''' False it returns an empty string.
    ''' </summary>
    <Browsable(False), XmlIgnore()> ReadOnly Property GetDropTableStatement() As String
        Get
            If (Me.m_DropTable) Then
                Return "DROP TABLE " & Me.m_TableName
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Backed by the user name field. Its editor is meant for both user and password, while the
    ''' password itself is kept through the hidden Password property.
    ''' </summary>
    <Category("Data Settings"), Editor(GetType(UITypeUserPassEditor), GetType(UITypeEditor)), Description("Username and Password used to connect to the data source"), XmlIgnore()> Property SignOn() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), XmlIgnore()> Property Password() As String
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
    ''' The field is set before the builder runs, so the regenerated select uses the new table name.
    ''' </summary>
    <Category("Data Settings"), Editor(GetType(UITypeSelectTableEditor), _
     GetType(UITypeEditor)), Description("Database Table name"), XmlIgnore()> Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value
            SetDocChanged(True)
            If m_GenerateSQL = DB2SQLGenerate.Yes Then
                Dim o As SQLBuilder = New SQLBuilder(Me)
                m_SQL = o.BuildSelectSQLStatement
                o = Nothing
            End If
        End Set
    End Property

    <Category("Data Settings"), Description("Database Server name"), XmlIgnore()> Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), Description("Database if applicable"), XmlIgnore()> Property Database() As String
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
    ''' Changing the action also rebuilds the select when generation is on, and it changes what the
    ''' Cache property displays.
    ''' </summary>
    <Category("Data Settings"), XmlIgnore(), Description("Update type used for output data sources only")> Property Action() As DB2Actions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As DB2Actions)
            m_Action = Value
            SetDocChanged(True)
            If m_GenerateSQL = DB2SQLGenerate.Yes Then
                Dim o As SQLBuilder = New SQLBuilder(Me)
                m_SQL = o.BuildSelectSQLStatement
                o = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only switching to Yes rebuilds the SQL. Switching to No keeps the current text so it can be
    ''' edited by hand.
    ''' </summary>
    <Category("SQL"), Description("Should the system attempt to generate the SQL"), XmlIgnore()> Property GenerateSQL() As DB2SQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As DB2SQLGenerate)
            m_GenerateSQL = Value
            SetDocChanged(True)
            If Value = DB2SQLGenerate.Yes Then
                Dim o As SQLBuilder = New SQLBuilder(Me)
                m_SQL = o.BuildSelectSQLStatement
                o = Nothing
            End If
        End Set
    End Property

    <Category("SQL"), Editor(GetType(UITypeSQLEditor), GetType(UITypeEditor)), Description("SQL Select Statement: used for input data objects"), XmlIgnore()> Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), XmlIgnore()> Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            m_WHERE = Value
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), XmlIgnore()> Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Always shows the masked form. Each read rebuilds it and replaces m_ConnectString with the
    ''' masked text.
    ''' </summary>
    <Category("Data Settings"), XmlIgnore(), Description("Connect String used for this Data Object")> ReadOnly Property ConnectString() As String
        Get
            Return BuildViewableConnectString()
        End Get
    End Property

    <Category("Data Settings"), Editor(GetType(UITypeDateFormatBuilder), GetType(UITypeEditor)), Description("Default date format for incoming DateTime type columns"), XmlIgnore()> Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("SQL"), Description("Path and filename to SQL output file (output only). Set to log SQL statements."), XmlIgnore()> Property SQLOutputFile() As String
        Get
            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Transactional Properties"), Description("Number of SQL rows to process in a single database transaction set"), XmlIgnore()> Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            m_RowsPerTransaction = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The length is checked after trimming but the untrimmed value is stored, so " ; " is accepted
    ''' as is. Two or more visible characters show a message and leave the value and document flag
    ''' unchanged, and blank input stores an empty string.
    ''' </summary>
    <Category("SQL"), Description("Character to append to the end of all SQL Statements when using batch transactions (i.e. "";"""), XmlIgnore()> Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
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
    ''' Always reports False, and assignments are ignored.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Property UseStoredProcedures() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    <Browsable(False), XmlIgnore()> Property CacheObj() As CacheObject
        Get
            Return m_CacheObject
        End Get
        Set(ByVal Value As CacheObject)
            m_CacheObject = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Only a label for the cache wizard editor. It reads "Caching Enabled..." only when the cache
    ''' is enabled and the action is UpdateOrInsertNew, and assignments to it are ignored.
    ''' </summary>
    <Category("Data Settings"), Editor(GetType(UITypeEditorCacheWizard), GetType(UITypeEditor)), RefreshProperties(RefreshProperties.Repaint), Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only."), XmlIgnore(), NotifyParentProperty(True)> _
    Property Cache() As String
        Get
            If m_CacheObject.Enabled = True And m_Action = DB2Actions.UpdateOrInsertNew Then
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
