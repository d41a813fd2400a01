' Holds the settings of a folder-watch step placed on an XDocument canvas and edits them through
' the property grid, where each setter flags the document as changed. The private fields are the
' working copy, and the public xmlFolderWatch holder is the copy that gets persisted.
' SyncronizeSerializedMembers must run before the object is written, and
' InitializeSerializedMembers after it is read back, or the two copies drift apart. Binary
' serialization goes through ISerializable on both classes, and Clone does an XmlSerializer round
' trip that carries the data through the same holder.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports PelreTo.PririRia

Namespace AldaZo
<Serializable()> _
Public Class BATCHFolderWatchCRObjectIcon
	Inherits CRObjectIcon
	Implements ISerializable

	' Declare Pub Vars
	Public MyConnection As SmartConnection
	''' <summary>
	''' The connection and wait time come from the first constructor or from SetExternalMembers.
	''' GetObjectData does not write them, so after binary loading they stay Nothing and 0 until
	''' SetExternalMembers is called.
	''' </summary>
	Public ServerWaitTime As Integer
	Private m_FolderToWatch As String
	''' <summary>
	''' Parsed form of m_WildcardText, rebuilt by SetWildcards; m_WildcardText keeps the text
	''' exactly as the user typed it.
	''' </summary>
	Private m_Wildcards As ArrayList
	Private m_WildcardText As String
	Private m_CheckEveryXSeconds As Integer
	Private m_ParameterToMapFilePathTo As String
	Private m_MoveProcessedFileTo As String
	Private m_DateStampArchivedFiles As Boolean
	Private m_DeleteFileAfterProcessed As Boolean
	Private m_LoopUntil As LoopControlOptions
	Private m_IncludeSubFolders As SearchSubFolderOptions
	''' <summary>
	''' Unlike the other settings, this value is not copied into xmlFolderWatch, so it is not
	''' carried through serialization or Clone.
	''' </summary>
	Private m_MatchingLoopCode As String

	' Declare Public Serialized Member
	Public xmlFolderWatch As xmlFolderWatchCRObject


#Region "Constructors +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"
	''' <summary>
	''' Designer path: the base class gets the document, container and type, the runtime connection
	''' is stored, and then the settings get their defaults, including a 30 second poll and delete
	''' after processing.
	''' </summary>
	Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
		MyBase.New(pDoc, pContainer, CRObjectType)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
		m_FolderToWatch = ""
		m_Wildcards = New ArrayList
		m_WildcardText = ""
		m_CheckEveryXSeconds = 30
		m_ParameterToMapFilePathTo = ""
		m_MoveProcessedFileTo = ""
		m_DateStampArchivedFiles = False
		m_DeleteFileAfterProcessed = True
		m_LoopUntil = LoopControlOptions.FileIsFound
		m_IncludeSubFolders = SearchSubFolderOptions.No
		m_MatchingLoopCode = ""

		' Creates a fresh xmlFolderWatch holder and wires the F4 and selection handlers, so every
		' constructor path ends up with event wiring.
		Initialize()
	End Sub

	''' <summary>
	''' Parameterless path used by XmlSerializer in Clone and by the binary constructor. It sets the
	''' same defaults as the designer path but leaves MyConnection as Nothing and ServerWaitTime as
	''' 0.
	''' </summary>
	Public Sub New()
		MyBase.New()
		MyConnection = Nothing
		ServerWaitTime = 0
		m_FolderToWatch = ""
		m_Wildcards = New ArrayList
		m_WildcardText = ""
		m_CheckEveryXSeconds = 30
		m_ParameterToMapFilePathTo = ""
		m_MoveProcessedFileTo = ""
		m_DateStampArchivedFiles = False
		m_DeleteFileAfterProcessed = True
		m_LoopUntil = LoopControlOptions.FileIsFound
		m_IncludeSubFolders = SearchSubFolderOptions.No
		m_MatchingLoopCode = ""

		Initialize()
	End Sub

	Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' Runs the parameterless constructor first so the defaults and handlers are in place
		' before the stored holder replaces the fresh one.
		Me.New()
		Try
			xmlFolderWatch = DirectCast(info.GetValue("xmlFolderWatch", GetType(xmlFolderWatchCRObject)), xmlFolderWatchCRObject)
		Catch ex As Exception
			' A missing or wrongly typed entry leaves the holder as Nothing, not as the fresh one
			' Initialize created.
			xmlFolderWatch = Nothing
		End Try
		' The private fields still hold defaults at this point; InitializeSerializedMembers has to
		' be called afterwards to copy the holder's values into them.
		Deserialize(info, context)
	End Sub

	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		' The holder is written as it currently stands, so changes in the private fields reach the
		' stream only if SyncronizeSerializedMembers ran beforehand.
		info.AddValue("xmlFolderWatch", xmlFolderWatch)
		Serialize(info, context)
	End Sub
#End Region

#Region "PUBLIC METHODS +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"
	''' <summary>
	''' Checks the three required settings and returns a list of Error warnings, or Nothing when all
	''' pass, so callers must test for Nothing rather than for an empty list. A Nothing value and a
	''' blank or whitespace-only value produce the same warning.
	''' </summary>
	Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
		Dim ValidationResults As New ArrayList
		Dim warning As ValidationWarningClass

		If Not m_FolderToWatch Is Nothing Then
			If m_FolderToWatch.Trim = "" Then
				warning = New ValidationWarningClass
				warning.WarningType = ValidationWarningClass.WarningTypes.Error
				warning.ObjectName = Name & " (" & [Alias] & ")"
				warning.ObjectType = "Folder Watch"
				warning.Comment = "The FolderToWatch property is empty, please specify the folder to watch"
				ValidationResults.Add(warning)
			End If
		Else
			warning = New ValidationWarningClass
			warning.WarningType = ValidationWarningClass.WarningTypes.Error
			warning.ObjectName = Name & " (" & [Alias] & ")"
			warning.ObjectType = "Folder Watch"
			warning.Comment = "The FolderToWatch property is empty, please specify the folder to watch"
			ValidationResults.Add(warning)
		End If

		If Not m_ParameterToMapFilePathTo Is Nothing Then
			If m_ParameterToMapFilePathTo.Trim = "" Then
				warning = New ValidationWarningClass
				warning.WarningType = ValidationWarningClass.WarningTypes.Error
				warning.ObjectName = Name & " (" & [Alias] & ")"
				warning.ObjectType = "Folder Watch"
				warning.Comment = "The ParameterToMapFilePathTo property is empty, please specify the parameter name to map the path and file into"
				ValidationResults.Add(warning)
			End If
		Else
			warning = New ValidationWarningClass
			warning.WarningType = ValidationWarningClass.WarningTypes.Error
			warning.ObjectName = Name & " (" & [Alias] & ")"
			warning.ObjectType = "Folder Watch"
			warning.Comment = "The ParameterToMapFilePathTo property is empty, please specify the parameter name to map the path and file into"
			ValidationResults.Add(warning)
		End If

		If Not m_MoveProcessedFileTo Is Nothing Then
			If m_MoveProcessedFileTo.Trim = "" Then
				warning = New ValidationWarningClass
				warning.WarningType = ValidationWarningClass.WarningTypes.Error
				warning.ObjectName = Name & " (" & [Alias] & ")"
				warning.ObjectType = "Folder Watch"
				warning.Comment = "No MoveProcessedFileTo has been specified. The file will be deleted after processing occurs, please specify a folder to move the file to after processing has completed."
				ValidationResults.Add(warning)
			End If
		Else
			warning = New ValidationWarningClass
			warning.WarningType = ValidationWarningClass.WarningTypes.Error
			warning.ObjectName = Name & " (" & [Alias] & ")"
			warning.ObjectType = "Folder Watch"
			warning.Comment = "No MoveProcessedFileTo has been specified. The file will be deleted after processing occurs, please specify a folder to move the file to after processing has completed."
			ValidationResults.Add(warning)
		End If

		' Empty results become Nothing, which is how "no problems" is reported to the caller.
		If ValidationResults.Count = 0 Then
			ValidationResults = Nothing
		End If
		Return ValidationResults
	End Function
#End Region

#Region "PRIVATE METHODS +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"
	''' <summary>
	''' Does nothing when no document is attached, which lets the property setters run before
	''' SetExternalMembers or outside a document.
	''' </summary>
	Private Sub SetDocChanged(ByVal Value As Boolean)
		If Not XDocument Is Nothing Then
			XDocument.DocumentChanged = Value
		End If
	End Sub

	Private Sub Initialize()
		xmlFolderWatch = New xmlFolderWatchCRObject
		AddHandler CRObjectF4, AddressOf FolderWatchCRObjectIcon_F4
		AddHandler CRObjectSelected, AddressOf FolderWatchCRObjectIcon_Selected
	End Sub

#End Region

#Region "CLONE +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"
	''' <summary>
	''' Copies the object by XML-serializing it into memory and reading it back. The properties are
	''' XmlIgnore, so the settings travel only in the public xmlFolderWatch field.
	''' </summary>
	Public Function Clone() As BATCHFolderWatchCRObjectIcon
		Dim mySerializer As XmlSerializer
		Dim Tmp As BATCHFolderWatchCRObjectIcon
		Try
			' SET UP XML SERIALIZER
			mySerializer = New XmlSerializer(GetType(BATCHFolderWatchCRObjectIcon))

			' SYNC THE MEMBERS
			Dim memStream As New System.IO.MemoryStream
			' Must come before Serialize, otherwise the copy would get whatever the holder last
			' held instead of the current field values.
			SyncronizeSerializedMembers()
			mySerializer.Serialize(memStream, Me)
			' Rewinds to the start so Deserialize reads what was just written.
			memStream.Seek(0, System.IO.SeekOrigin.Begin)
			Tmp = DirectCast(mySerializer.Deserialize(memStream), BATCHFolderWatchCRObjectIcon)
			' Pushes the deserialized holder back into the copy's private fields. The copy was
			' built with New(), so its runtime connection still needs SetExternalMembers.
			Tmp.InitializeSerializedMembers()
		Catch ex As Exception
			Throw ex
		End Try
		Return Tmp
	End Function
#End Region

#Region "CacheProperties"
	Public Sub InitCacheProperties()
	End Sub

#End Region

#Region "FORM CALLS"

	''' <summary>
	''' A double click opens the properties the same way F4 does.
	''' </summary>
	Private Sub FolderWatchCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
		FolderWatchCRObjectIcon_F4()
	End Sub

	''' <summary>
	''' Places the property window relative to the container. For example, Left 100 and Width 500
	''' give (100+500)/3 = 200, and Top 50 and Height 450 give (50+450)/5 = 100. CInt rounds the
	''' Double result to the nearest integer.
	''' </summary>
	Private Sub FolderWatchCRObjectIcon_Selected()
		Dim leftX As Integer = CInt((Container.Left + Container.Width) / 3)
		Dim rghtY As Integer = CInt((Container.Top + Container.Height) / 5)
		XDocument.ShowProperties(False, Me, Me.Name, leftX, rghtY)
	End Sub

	Private Sub FolderWatchCRObjectIcon_F4()
		Dim leftX As Integer = CInt((Container.Left + Container.Width) / 3)
		Dim rghtY As Integer = CInt((Container.Top + Container.Height) / 5)
		' Same position as on selection; the only difference is True as the first argument.
		XDocument.ShowProperties(True, Me, Me.Name, leftX, rghtY)
	End Sub
#End Region

#Region "PROPERTIES"
	<Browsable(False), XmlIgnore()> Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
		Get
			Return MyBase.ColumnLayout
		End Get
		Set(ByVal value As CRFs.CRStructure.CRFileStructure)
			MyBase.ColumnLayout = value
			' Unlike SetDocChanged, this writes DocumentChanged directly, so XDocument must
			' already be set when the layout is assigned.
			Me.XDocument.DocumentChanged = True
		End Set
	End Property

	''' <summary>
	''' These values are saved as integers by xmlFolderWatchCRObject: FileIsFound is 0,
	''' FolderIsEmpty is 1 and ManualStop is 2. Reordering or inserting members changes how files
	''' saved earlier are read.
	''' </summary>
	Public Enum LoopControlOptions
		FileIsFound
		FolderIsEmpty
		ManualStop
	End Enum
	''' <summary>
	''' Also saved as an integer: Yes is 0 and No is 1.
	''' </summary>
	Public Enum SearchSubFolderOptions
		Yes
		No
	End Enum

	''' <summary>
	''' Reattaches the runtime-only pieces (document, container, connection, wait time and image
	''' lists) after an object has been loaded or cloned, since neither path restores them.
	''' </summary>
	Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, _
																														ByVal LargeImageList As System.Windows.Forms.ImageList, _
																														ByVal SmallImageList As System.Windows.Forms.ImageList)
		MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
	End Sub
#End Region

	''' <summary>
	''' Copies the working fields into the holder and then lets the base class do its own part.
	''' </summary>
	Public Overrides Sub SyncronizeSerializedMembers()
		xmlFolderWatch.m_FolderToWatch = m_FolderToWatch
		' Only the reference is copied, so the holder and the icon share one ArrayList;
		' SetWildcards clears and refills that same list until either side is reassigned.
		xmlFolderWatch.m_Wildcards = m_Wildcards
		xmlFolderWatch.m_WildcardText = m_WildcardText
		xmlFolderWatch.m_CheckEveryXSeconds = m_CheckEveryXSeconds
		xmlFolderWatch.m_ParameterToMapFilePathTo = m_ParameterToMapFilePathTo
		xmlFolderWatch.m_MoveProcessedFileTo = m_MoveProcessedFileTo
		xmlFolderWatch.m_DateStampArchivedFiles = m_DateStampArchivedFiles
		xmlFolderWatch.m_DeleteFileAfterProcessed = m_DeleteFileAfterProcessed
		xmlFolderWatch.m_LoopUntil = m_LoopUntil
		xmlFolderWatch.m_IncludeSubFolders = m_IncludeSubFolders
		MyBase.SyncronizeSerializedMembers()
	End Sub

	''' <summary>
	''' Reverse of SyncronizeSerializedMembers. It requires xmlFolderWatch to be non-Nothing, and
	''' afterwards m_Wildcards again shares the holder's list.
	''' </summary>
	Public Overrides Sub InitializeSerializedMembers()
		m_FolderToWatch = xmlFolderWatch.m_FolderToWatch
		m_Wildcards = xmlFolderWatch.m_Wildcards
		m_WildcardText = xmlFolderWatch.m_WildcardText
		m_CheckEveryXSeconds = xmlFolderWatch.m_CheckEveryXSeconds
		m_ParameterToMapFilePathTo = xmlFolderWatch.m_ParameterToMapFilePathTo
		m_MoveProcessedFileTo = xmlFolderWatch.m_MoveProcessedFileTo
		m_DateStampArchivedFiles = xmlFolderWatch.m_DateStampArchivedFiles
		m_DeleteFileAfterProcessed = xmlFolderWatch.m_DeleteFileAfterProcessed
		m_LoopUntil = xmlFolderWatch.m_LoopUntil
		m_IncludeSubFolders = xmlFolderWatch.m_IncludeSubFolders
		MyBase.InitializeSerializedMembers()
	End Sub

#Region "WILDCARDS"
	''' <summary>
	''' Rebuilds the parsed list from comma-separated text. Entries are kept untrimmed and blank
	''' ones are dropped, so "*.txt, ,*.csv" gives "*.txt" and "*.csv", while "*.txt, *.csv" gives
	''' "*.txt" and " *.csv" with the leading space. WildCardText must not be Nothing because Trim
	''' is called on it.
	''' </summary>
	Public Sub SetWildcards(ByVal WildCardText As String)
		If m_Wildcards Is Nothing Then m_Wildcards = New ArrayList
		' Clearing first means repeated calls replace the list instead of adding to it.
		m_Wildcards.Clear()

		If WildCardText.Trim = "" Then
			m_WildcardText = ""
			WildCardText = ""
		ElseIf InStr(WildCardText, ",") > 0 Then
			Dim Temp As String

			Dim aryNames() As String = WildCardText.Split(","c)
			For Each Temp In aryNames
				If Temp.Trim <> "" Then
					m_Wildcards.Add(Temp)
				End If
			Next
		Else
			' Text without a comma becomes a single entry stored as given, for example "*.txt".
			m_Wildcards.Add(WildCardText)
		End If
	End Sub
#End Region

#Region "PROPERTIES"
	<Browsable(False), XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection
		Get
			Return MyConnection
		End Get
	End Property
	<Browsable(False), XmlIgnore()> Public ReadOnly Property WaitTime() As Integer
		Get
			Return ServerWaitTime
		End Get
	End Property
	''' <summary>
	''' Hidden from the grid and not part of the serialized holder, so it is set and read only by
	''' code.
	''' </summary>
	<Browsable(False), XmlIgnore()> Public Property MatchingLoopCode() As String
		Get
			Return m_MatchingLoopCode
		End Get
		Set(ByVal value As String)
			m_MatchingLoopCode = value
		End Set
	End Property
#End Region

#Region "Properties - Pick List"
	<Category("Folder Settings"), NotifyParentProperty(True), _
	Description("Folder (directory) to watch for files"), _
	Editor(GetType(UITypeSelectPathEditor), GetType(Drawing.Design.UITypeEditor)), _
	RefreshProperties(ComponentModel.RefreshProperties.Repaint), XmlIgnore()> _
	Public Property FolderToWatch() As String
		Get
			Return m_FolderToWatch
		End Get
		Set(ByVal value As String)
			m_FolderToWatch = value
			SetDocChanged(True)
		End Set
	End Property

	<Category("Folder Settings"), XmlIgnore(), _
	Description("If you only want to search for specific file types, enter the wildcards here, separated by a comma (ex:  *.txt,*.csv )")> _
	Public Property Wildcards() As String
		Get
			Return m_WildcardText
		End Get
		Set(ByVal value As String)
			m_WildcardText = value
			' Stores the raw text first and then reparses it, so the Wildcards text and the parsed
			' list always change together here.
			SetWildcards(m_WildcardText)
			SetDocChanged(True)
		End Set
	End Property

	<Category("Folder Settings"), XmlIgnore(), _
	Description("Folder (directory) to watch for files")> _
	Public Property CheckEveryXSeconds() As Integer
		Get
			Return m_CheckEveryXSeconds
		End Get
		Set(ByVal value As Integer)
			m_CheckEveryXSeconds = value
			SetDocChanged(True)
		End Set
	End Property

	<Category("Folder Settings"), NotifyParentProperty(True), _
	Description("When a file is found, the path and file name will be mapped into this job parameter to be passed along to the next object in the sequence"), _
	Editor(GetType(UITypeEditorSelectParameter), GetType(Drawing.Design.UITypeEditor)), _
	RefreshProperties(ComponentModel.RefreshProperties.Repaint), _
	 XmlIgnore()> Public Property ParameterToMapFilePathTo() As String
		Get
			Return m_ParameterToMapFilePathTo
		End Get
		Set(ByVal value As String)
			m_ParameterToMapFilePathTo = value
			SetDocChanged(True)
		End Set
	End Property

	<Category("Folder Settings"), NotifyParentProperty(True), _
	Description("Once the file is successfully processed, it will moved to this directory so that it is not processed again"), _
	Editor(GetType(UITypeSelectPathEditor), GetType(Drawing.Design.UITypeEditor)), _
	RefreshProperties(ComponentModel.RefreshProperties.Repaint), XmlIgnore()> _
	Public Property MoveProcessedFileTo() As String
		Get
			Return m_MoveProcessedFileTo
		End Get
		Set(ByVal value As String)
			m_MoveProcessedFileTo = value
			SetDocChanged(True)
		End Set
	End Property


	<Category("Folder Settings"), XmlIgnore(), _
	 Description("Append a date time stamp to the end of archived files")> Public Property DateStampArchivedFiles() As Boolean
		Get
			Return m_DateStampArchivedFiles
		End Get
		Set(ByVal value As Boolean)
			m_DateStampArchivedFiles = value
			SetDocChanged(True)
		End Set
	End Property

	''' <summary>
	''' Hidden from the grid, so only code changes it. The icon's constructors default it to True,
	''' while a new holder defaults it to False.
	''' </summary>
	<Browsable(False), XmlIgnore()> Public Property DeleteFileAfterProcessed() As Boolean
		Get
			Return m_DeleteFileAfterProcessed
		End Get
		Set(ByVal value As Boolean)
			m_DeleteFileAfterProcessed = value
			SetDocChanged(True)
		End Set
	End Property

	<Category("Folder Settings"), XmlIgnore(), _
	 Description("Should the file be deleted after it has been processed")> Public Property LoopUntil() As LoopControlOptions
		Get
			Return m_LoopUntil
		End Get
		Set(ByVal value As LoopControlOptions)
			m_LoopUntil = value
			SetDocChanged(True)
		End Set
	End Property


	<Category("Folder Settings"), XmlIgnore(), _
	 Description("When searching the FolderToWatch, should it also search all sub-folders within that folder?")> Public Property IncludeSubfolders() As SearchSubFolderOptions
		Get
			Return m_IncludeSubFolders
		End Get
		Set(ByVal value As SearchSubFolderOptions)
			m_IncludeSubFolders = value
			SetDocChanged(True)
		End Set
	End Property
#End Region


End Class

''' <summary>
''' Serializable copy of the folder-watch settings that the icon stores and restores through
''' ISerializable. Each field is read back independently, so a missing or mismatched entry resets
''' only that one field to its default.
''' </summary>
<Serializable()> Public Class xmlFolderWatchCRObject
	Implements ISerializable

	' Declare Pub Vars 
	Public m_FolderToWatch As String
	Public m_Wildcards As ArrayList
	Public m_WildcardText As String
	Public m_CheckEveryXSeconds As Integer
	Public m_ParameterToMapFilePathTo As String
	Public m_MoveProcessedFileTo As String
	Public m_DateStampArchivedFiles As Boolean
	Public m_DeleteFileAfterProcessed As Boolean
	Public m_LoopUntil As BATCHFolderWatchCRObjectIcon.LoopControlOptions
	Public m_IncludeSubFolders As BATCHFolderWatchCRObjectIcon.SearchSubFolderOptions

#Region "Constructors +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"
	''' <summary>
	''' The defaults match the icon's except that m_WildcardText is left as Nothing and
	''' m_DeleteFileAfterProcessed is False.
	''' </summary>
	Public Sub New()
		m_FolderToWatch = ""
		m_Wildcards = New ArrayList
		m_CheckEveryXSeconds = 30
		m_ParameterToMapFilePathTo = ""
		m_MoveProcessedFileTo = ""
		m_DateStampArchivedFiles = False
		m_DeleteFileAfterProcessed = False
		m_LoopUntil = BATCHFolderWatchCRObjectIcon.LoopControlOptions.FileIsFound
		m_IncludeSubFolders = BATCHFolderWatchCRObjectIcon.SearchSubFolderOptions.No
	End Sub

	''' <summary>
	''' Each value sits in its own Try, so data written without some of these keys still loads, with
	''' defaults for the keys that are missing.
	''' </summary>
	Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

		Try
			m_FolderToWatch = CStr(info.GetValue("m_FolderToWatch", GetType(String)))
		Catch ex As Exception
			m_FolderToWatch = ""
		End Try

		Try
			m_Wildcards = New ArrayList
			' The value read from the stream replaces the list created on the line before; that
			' list is used only if the read throws.
			m_Wildcards = DirectCast(info.GetValue("m_Wildcards", GetType(ArrayList)), ArrayList)
		Catch ex As Exception
			m_Wildcards = New ArrayList
		End Try
		Try
			m_WildcardText = CStr(info.GetValue("m_WildcardText", GetType(String)))
		Catch ex As Exception
			m_WildcardText = ""
		End Try

		Try
			m_CheckEveryXSeconds = CInt(info.GetValue("m_CheckEveryXSeconds", GetType(Integer)))
		Catch ex As Exception
			m_CheckEveryXSeconds = 30
		End Try
		Try
			m_ParameterToMapFilePathTo = CStr(info.GetValue("m_ParameterToMapFilePathTo", GetType(String)))
		Catch ex As Exception
			m_ParameterToMapFilePathTo = ""
		End Try
		Try
			m_MoveProcessedFileTo = CStr(info.GetValue("m_MoveProcessedFileTo", GetType(String)))
		Catch ex As Exception
			m_MoveProcessedFileTo = ""
		End Try
		Try
			m_DateStampArchivedFiles = CBool(info.GetValue("m_DateStampArchivedFiles", GetType(Boolean)))
		Catch ex As Exception
			m_DateStampArchivedFiles = False
		End Try
		Try
			m_DeleteFileAfterProcessed = CBool(info.GetValue("m_DeleteFileAfterProcessed", GetType(Boolean)))
		Catch ex As Exception
			m_DeleteFileAfterProcessed = False
		End Try
		Try
			' Enums are stored as Integer (see GetObjectData) and cast back here. A stored 1, for
			' instance, becomes FolderIsEmpty.
			m_LoopUntil = CType(info.GetValue("m_LoopUntil", GetType(Integer)), BATCHFolderWatchCRObjectIcon.LoopControlOptions)
		Catch ex As Exception
			m_LoopUntil = BATCHFolderWatchCRObjectIcon.LoopControlOptions.FileIsFound
		End Try

		Try
			m_IncludeSubFolders = CType(info.GetValue("m_IncludeSubFolders", GetType(Integer)), BATCHFolderWatchCRObjectIcon.SearchSubFolderOptions)
		Catch ex As Exception
			m_IncludeSubFolders = BATCHFolderWatchCRObjectIcon.SearchSubFolderOptions.No
		End Try
	End Sub

	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		info.AddValue("m_FolderToWatch", m_FolderToWatch)
		info.AddValue("m_Wildcards", m_Wildcards)
		info.AddValue("m_WildcardText", m_WildcardText)
		info.AddValue("m_CheckEveryXSeconds", m_CheckEveryXSeconds)
		info.AddValue("m_ParameterToMapFilePathTo", m_ParameterToMapFilePathTo)
		info.AddValue("m_MoveProcessedFileTo", m_MoveProcessedFileTo)
		info.AddValue("m_DateStampArchivedFiles", m_DateStampArchivedFiles)
		info.AddValue("m_DeleteFileAfterProcessed", m_DeleteFileAfterProcessed)
		' Enums are written as plain integers so the stream does not depend on the enum types, and
		' the constructor reads them back with GetType(Integer).
		info.AddValue("m_LoopUntil", CInt(m_LoopUntil))
		info.AddValue("m_IncludeSubFolders", CInt(m_IncludeSubFolders))

	End Sub
#End Region
End Class
End Namespace
