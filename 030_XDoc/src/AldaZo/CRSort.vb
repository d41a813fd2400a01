Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports CRFs.CRStructure
Imports LanraTor.LanraTor

Namespace AldaZo
	''' <summary>
	''' Parameter Descriptor Object Icon
	''' </summary>
	''' <remarks>
	''' It has the following properties beyond the base object icon:
	''' <list type="bullets">
	'''		<item>Parameters(Optional, Read/Write)</item>
	'''		<item>ParamCollection(Optional, Write)</item>
	'''	</list>
	''' </remarks>
	<Serializable()> _
	Public Class ParamCRObjectIcon
		Inherits CRObjectIcon
		Implements ISerializable

	#Region " - Class Member Declarations - "
		<XmlIgnore()> Private MyConnection as PelreTo.PririRia.SmartConnection
		Private ServerWaitTime as Integer
		Private m_Parameters As String
		Private m_ParamCollection As LanraTor.LanraTor.CRParametersCollection
		Private m_Action As JobParamActions

	#End Region

	#Region " - Class Property Declarations - "
		<XmlIgnore(), Browsable(False)> _
		Public Shadows ReadOnly Property Connection as PelreTo.PririRia.SmartConnection
			Get
				Return MyConnection
			End Get
		End Property

		<XmlIgnore(), Browsable(False)> _
		Public Property WaitTime() As Integer
			Get
				WaitTime = ServerWaitTime
			End Get
			Set
				ServerWaitTime = Value
			End Set
		End Property

		''' <summary>
		''' Carries the members that are XmlIgnore on this class through XML serialization.
		''' </summary>
		Public xmlParamCRObject As xmlParamCRObjectIcon

		<XmlIgnore(), Browsable(False)> _
		Public Property Action() As JobParamActions
			Get
				Return m_Action
			End Get
			Set
				m_Action = JobParamActions.UpdateOnly
			End Set
		End Property

		<XmlIgnore(), Browsable(False)> _
		Public Property ParameterCollection() As LanraTor.LanraTor.CRParametersCollection
			Get
				Return m_ParamCollection
			End Get
			Set
				' The document is marked changed even when Value is Nothing, though
				' SyncUpColumnLayout then returns without touching anything.
				SyncUpColumnLayout(Value)
				Me.XDocument.DocumentChanged = True
			End Set
		End Property

		<XmlIgnore()> _
		<Editor(GetType(UITypeParametersEditor), GetType(System.Drawing.Design.UITypeEditor))> _
		<Browsable(True), Category("Data Settings"), Description("Job Parameters you can use for dynamic variable declaration")> _
		Public Property JobParameters() As String
			Get
				Return m_Parameters
			End Get
			Set(ByVal Value As String)
				m_Parameters = "Parameters ..."
				Me.XDocument.DocumentChanged = True
			End Set
		End Property


		Public Enum JobParamActions
			UpdateOnly = 0
		End Enum
	#End Region

	#Region " - Initialization - "
		''' <summary>
		''' Initializes the object
		''' </summary>
		''' <param name="pDoc">Parent XDocument to draw on</param>
		''' <param name="pContainer">Usercontrol on top of which this object will be drawn</param>
		''' <param name="CRObjectType">The type of the icon, to set picture and descriptive text</param>
		''' <remarks></remarks>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
			MyBase.New(pDoc, pContainer, CRObjectType)

			MyConnection = ptrConn
			ServerWaitTime = WaitTime
			m_Action = JobParamActions.UpdateOnly
			Initialize()
		End Sub

		''' <summary>
		''' Initializes the object
		''' </summary>
		''' <remarks></remarks>
		Public Sub New()
			MyBase.New()

			MyConnection = Nothing
			ServerWaitTime = 0
			m_Action = JobParamActions.UpdateOnly
			Initialize()
		End Sub

		''' <summary>
		''' Creates a ParamCRObjectIcon object from the passed in data
		''' </summary>
		''' <param name="info">Serialized object information</param>
		''' <param name="context">Serialized stream context</param>
		''' <remarks>Used for deserialization purposes</remarks>
		Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New()


			' A missing or unreadable entry leaves xmlParamCRObject as a default holder instead of failing
			' the whole load; base members are restored by Deserialize.
			Try
				xmlParamCRObject = New xmlParamCRObjectIcon
				xmlParamCRObject = CType(info.GetValue("xmlParamCRObject", GetType(xmlParamCRObjectIcon)), xmlParamCRObjectIcon)

			Catch ex As Exception
				xmlParamCRObject = New xmlParamCRObjectIcon
			End Try


			Deserialize(info, context)

		End Sub

		''' <summary>
		''' Fills the <see cref="System.Runtime.Serialization.SerializationInfo"/> with the information needed to serialize the object
		''' </summary>
		''' <param name="info">Serialized object information</param>
		''' <param name="context">Serialized stream context</param>
		''' <remarks>Used for serialization purposes</remarks>
		Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
			info.AddValue("xmlParamCRObject", Me.xmlParamCRObject)

			Serialize(info, context)
		End Sub

		''' <summary>
		''' Makes a clone of the object
		''' </summary>
		''' <returns>A clone of the object</returns>
		''' <remarks></remarks>
		Public Function Clone() As ParamCRObjectIcon
			Dim oXmlSerializer As XmlSerializer
			Dim out As ParamCRObjectIcon
			Dim mStream As MemoryStream

			Try
				oXmlSerializer = New XmlSerializer(GetType(ParamCRObjectIcon))

				mStream = New MemoryStream
				'serialize this db object into the memory stream
				Me.SyncronizeSerializedMembers()
				oXmlSerializer.Serialize(mStream, Me)
				' The stream position is at the end after writing, so it must go back to the start
				' before reading.
				mStream.Seek(0, SeekOrigin.Begin)
				out = CType(oXmlSerializer.Deserialize(mStream), ParamCRObjectIcon)
				' Moves the serialized wait time back into WaitTime. Connection is XmlIgnore, so
				' the clone has none until SetExternalMembers is called.
				out.InitializeSerializedMembers()
			Catch ex As Exception
				Throw ex
			End Try

			Return out

		End Function

		Public Sub InitCacheProperties()

		End Sub

		''' <summary>
		''' Initializes the object
		''' </summary>
		''' <remarks></remarks>
		Private Sub Initialize()
            xmlParamCRObject = New xmlParamCRObjectIcon

			' Both regular constructors call Initialize, so these handlers are attached on those
			' paths.
			AddHandler CRObjectF4, AddressOf ParamCRObjectIcon_F4
			AddHandler CRObjectSelected, AddressOf ParamCRObjectIcon_Selected

		End Sub

		Private Sub SetDocChanged(ByVal Value As Boolean)
			' Skipped when no document is attached.
			If Me.XDocument Is Nothing = False Then
				Me.XDocument.DocumentChanged = Value
			End If
		End Sub

		''' <summary>
		''' Sets variable members that were NotSerialized
		''' </summary>
		''' <param name="pDoc">Parent XDocument to draw on</param>
		''' <param name="pContainer">Usercontrol on top of which this object will be drawn</param>
		''' <param name="ptrConn">The connection to the CR Server</param>
		''' <param name="WaitTime">Timeout</param>
		''' <param name="LargeImageList">Reference to large icons image list</param>
		''' <param name="SmallImageList">Reference to small icons image list</param>
		''' <remarks>This sub is meant to be used after deserialization, most likely from an Intranet</remarks>
		Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
			' Members that serialization does not carry must be set again through this call before
			' the object is used.
			MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

			MyConnection = ptrConn
			ServerWaitTime = WaitTime
		End Sub

		Overrides Sub SyncronizeSerializedMembers()

			' Own members are copied before the base class runs its synchronization.
			Me.xmlParamCRObject.ServerWaitTime = Me.WaitTime


			MyBase.SyncronizeSerializedMembers()

		End Sub

		Overrides Sub InitializeSerializedMembers()

			Me.WaitTime = Me.xmlParamCRObject.ServerWaitTime

			MyBase.InitializeSerializedMembers()
		End Sub

	#End Region

	#Region " - Public Helper Functions - "
		''' <summary>
		''' Validates the object
		''' </summary>
		''' <param name="IsOutput">When true, the object is acting as an output object</param>
		''' <returns>An ArrayList of Warnings relative to the object</returns>
		''' <remarks></remarks>
		Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
			Dim aColl As New ArrayList
			Dim oFS As FileStructure
			Dim bAllWriteFlagsOff As Boolean
			Dim Warning As ValidationWarningClass

			' A missing layout is only a warning, while a blank alias or name below is an error.
			If ColumnLayout Is Nothing = True OrElse ColumnLayout.Count = 0 Then
				'No columns defined
				Warning = New ValidationWarningClass
				Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
				Warning.ObjectName = Me.Name & " (" & Me.Alias & ")"
				Warning.ObjectType = "Param"
				Warning.Comment = "No columns are defined for this object in the ColumnLayout property"
				aColl.Add(Warning)
			End If

			If Me.Alias.Trim = "" Then
				Warning = New ValidationWarningClass
				Warning.WarningType = ValidationWarningClass.WarningTypes.Error
				Warning.ObjectName = Me.Name & " (" & Me.Alias & ")"
				Warning.ObjectType = "Param"
				Warning.Comment = "Alias cannot be null"
				aColl.Add(Warning)
			End If

			If Me.Name.Trim = "" Then
				Warning = New ValidationWarningClass
				Warning.WarningType = ValidationWarningClass.WarningTypes.Error
				Warning.ObjectName = Me.Name & " (" & Me.Alias & ")"
				Warning.ObjectType = "Param"
				Warning.Comment = "Object Name property cannot be null"
				aColl.Add(Warning)
			End If

			Try
				If IsOutput = True Then
					' With an empty layout the loop never runs, so this error is added as well as
					' the no-columns warning.
					bAllWriteFlagsOff = True 'WriteFlagsOff and atleast one column
					If ColumnLayout Is Nothing = False Then
						For Each oFS In ColumnLayout
							If oFS.ShouldWrite = True Then
								bAllWriteFlagsOff = False
							End If
						Next

						If bAllWriteFlagsOff = True Then
							Warning = New ValidationWarningClass
							Warning.WarningType = ValidationWarningClass.WarningTypes.Error
							Warning.ObjectName = Me.Name & " (" & Me.Alias & ")"
							Warning.ObjectType = "Param"
							Warning.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
							aColl.Add(Warning)
						End If
					End If

				End If
			Catch ex As Exception
				'do nothing
			End Try

			' Callers get Nothing rather than an empty list when there are no warnings.
			If aColl.Count = 0 Then aColl = Nothing

			Return aColl
		End Function

		Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean


			sTblName = ""
			sDataSource = ""
			sUser = ""
			sPwd = ""
			sCatalog = ""
			sOtherParams = ""
			sServer = ""

			Return True
		End Function

		Function BuildConnectString() As String

			Return ""

		End Function

		''' <summary>
		''' Rebuilds ColumnLayout so it holds exactly one column per parameter, in parameter order.
		''' Only the Code of an old column whose alias matches a parameter name is kept; every other
		''' setting is reset, and old columns with no matching parameter are dropped. For example,
		''' parameters A and B with an old layout of A (Code "x") and C give A (Code "x") and B
		''' (Code "").
		''' </summary>
		Public Sub SyncUpColumnLayout(ByVal pc As LanraTor.LanraTor.CRParametersCollection)
			If pc Is Nothing = True Then
				Exit Sub
			End If
            m_ParamCollection = pc
			Dim fs As FileStructure
			Dim temp As CRFileStructure
			If Me.ColumnLayout Is Nothing Then temp = New CRFileStructure Else temp = Me.ColumnLayout.Clone
			' The collection is already stored at this point, so a Nothing clone leaves the new
			' collection beside the old layout.
			If temp Is Nothing = True Then Exit Sub
			Dim out As New CRFileStructure

			For Each t As CRParameter In pc
                fs = New FileStructure
                ' Each parameter becomes a string column of size 1024 that is readable and
                ' writable, named after the parameter for both alias and actual name.
                fs.AliasColumnName = t.pName
				fs.ActualColumnName = t.pName
				fs.Datatype = "String"
				fs.ColumnSize = "1024"
				fs.AsExpression = False
				fs.Code = ""
				fs.ColumnDecs = 0
				fs.Comments = "Job Parameter"
				fs.FixSingleQuote = False
				fs.IsKey = False
				fs.ShouldRead = True
				fs.ShouldWrite = True
				fs.Tag = ""

				out.Add(fs)
			Next

			' This runs after the new columns exist, because Code can only be copied onto a column
			' that ItemData can find by alias.
			For Each fs2 As FileStructure In temp
				If out.ItemData(fs2.AliasColumnName) Is Nothing = False Then
					out.ItemData(fs2.AliasColumnName).Code = fs2.Code
				End If
			Next

			Me.ColumnLayout = Nothing
            Me.ColumnLayout = out


		End Sub


	#End Region

	#Region " - CRObjectIcon Implementation - "
		''' <summary>
		''' Invokes the properties browser
		''' </summary>
		''' <remarks>Used to set the container's properties</remarks>
		Private Sub FileStructureChanged() Handles Me.FileStructureChange
			SetDocChanged(True)
			Dim intLeft As Integer
			Dim intTop As Integer

			' For example, Left 30 and Width 600 give 630 / 3 = 210, and Top 20 and Height 480
			' give 500 / 5 = 100.
			intLeft = CInt((Container.Left + Container.Width) / 3)
			intTop = CInt((Container.Top + Container.Height) / 5)
			Me.XDocument.ShowProperties(False, Me, Me.Name, intLeft, intTop)
		End Sub
		Private Sub ParamCRObjectIcon_F4()
			Dim intLeft As Integer
			Dim intTop As Integer

			intLeft = CInt((Container.Left + Container.Width) / 3)
			intTop = CInt((Container.Top + Container.Height) / 5)
			' F4 and double-click pass True, while selection and layout changes pass False.
			Me.XDocument.ShowProperties(True, Me, Me.Name, intLeft, intTop)
		End Sub
		Private Sub ParamCRObjectIcon_Selected()
			Dim intLeft As Integer
			Dim intTop As Integer

			intLeft = CInt((Container.Left + Container.Width) / 3)
			intTop = CInt((Container.Top + Container.Height) / 5)
			Me.XDocument.ShowProperties(False, Me, Me.Name, intLeft, intTop)
		End Sub
		Private Sub ParamCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
			ParamCRObjectIcon_F4()
		End Sub
	#End Region

	End Class

	<Serializable()> _
	Public Class xmlParamCRObjectIcon
		Implements ISerializable

		Public ServerWaitTime As Integer

		Private m_buf As String

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)


			Try
				ServerWaitTime = CInt(info.GetValue("ServerWaitTime", GetType(Integer)))
			Catch ex As Exception
				' A stream without this entry still loads.
				ServerWaitTime = 600   '10 minute default timeout
			End Try

		End Sub

		Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
			info.AddValue("ServerWaitTime", ServerWaitTime)

		End Sub
	End Class




End Namespace
