' Defines a designer icon for a batch step that waits for selected jobs to reach a completion
' status. It holds four settings: the job list, the reaction when a waited-for job aborts, e-mail
' settings for that case, and the polling interval in seconds. These live in private fields edited
' through property-grid properties and are mirrored into the xmlWaitForJobs holder for
' persistence. Binary persistence stores the holder next to the base data. Clone round-trips the
' icon through XmlSerializer, so SyncronizeSerializedMembers has to run before serializing and
' InitializeSerializedMembers after. The connection and wait time are never serialized and come
' back only through SetExternalMembers.
Imports XDoc.Utils
Imports XDoc.AldaZo

Namespace AldaZo
<Serializable()> _
Public Class BATCHWaitForJobsCRObjectIcon
	Inherits CRObjectIcon
	Implements System.Runtime.Serialization.ISerializable

	''' <summary>
	''' Private, so it is not carried by Clone or GetObjectData; it is Nothing until a constructor
	''' with a connection or SetExternalMembers sets it.
	''' </summary>
	Private MyConnection As PelreTo.PririRia.SmartConnection
	Private ServerWaitTime As Integer

	Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
		MyBase.New(pDoc, pContainer, CRObjectType)
		AddHandler CRObjectDblClick, New CRObjectIcon.CRObjectDblClickEventHandler(AddressOf BatchElseCRObjectIcon_DblClick)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
		Initialize()
	End Sub

	Public Sub New()
		MyBase.New()
		AddHandler CRObjectDblClick, New CRObjectIcon.CRObjectDblClickEventHandler(AddressOf BatchElseCRObjectIcon_DblClick)
		MyConnection = Nothing
		ServerWaitTime = 0
		Initialize()
	End Sub

	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		' Me.New() sets every default first, including the 30-second interval; only the holder is
		' then replaced from the stored data.
		Me.New()
		Try
			xmlWaitForJobs = DirectCast(info.GetValue("xmlWaitForJobs", GetType(XDoc.AldaZo.xmlWaitForJobsCRObject)), xmlWaitForJobsCRObject)
		Catch ex As Exception
			' A missing or mistyped entry leaves the holder Nothing, and the icon's own fields
			' keep the defaults from Initialize.
			xmlWaitForJobs = Nothing
		End Try
		Deserialize(info, context)
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' The holder is written as it stands, so it holds the four settings only as of the last
		' SyncronizeSerializedMembers call.
		info.AddValue("xmlWaitForJobs", xmlWaitForJobs)
		Serialize(info, context)
	End Sub

	Private Sub SetDocChanged(ByVal Value As Boolean)
		If Not (XDocument Is Nothing) Then
			XDocument.DocumentChanged = Value
		End If
	End Sub

	Function BuildConnectString() As String
		' Always returns an empty string.
		Return "" 'Not connected to a DB, so not needed here
	End Function

	Private Sub Initialize()
		' Defaults are an empty job list, AbortJob, a new mail object and a 30-second interval. A
		' new holder differs, with no mail object and an interval of 0, until
		' SyncronizeSerializedMembers copies these values into it.
		m_SelectedJobs = New ArrayList
		m_OnAbortEvent = WaitForJobsOnAbortTypes.AbortJob
		m_NotifyOnAbort = New visMailObject
		m_CheckEveryXSeconds = 30
		xmlWaitForJobs = New xmlWaitForJobsCRObject
		AddHandler CRObjectF4, New CRObjectIcon.CRObjectF4EventHandler(AddressOf BatchWaitForJobsCRObjectIcon_F4)
		AddHandler CRObjectSelected, New CRObjectIcon.CRObjectSelectedEventHandler(AddressOf BatchWaitForJobsCRObjectIcon_Selected)
	End Sub
	''' <summary>
	''' Deep-copies the icon through XmlSerializer; the four settings are XmlIgnore on the icon and
	''' reach the copy only inside the public xmlWaitForJobs field.
	''' </summary>
	Public Function Clone() As BATCHWaitForJobsCRObjectIcon
		Dim xmlSerial As System.Xml.Serialization.XmlSerializer
		Dim cloneObj As BATCHWaitForJobsCRObjectIcon
		Try
			xmlSerial = New System.Xml.Serialization.XmlSerializer(GetType(BATCHWaitForJobsCRObjectIcon))

			Dim m As New System.IO.MemoryStream

			SyncronizeSerializedMembers()
			xmlSerial.Serialize(m, Me)

			' Rewinds the stream, because Serialize leaves it at the end.
			m.Seek(0, System.IO.SeekOrigin.Begin)
			cloneObj = DirectCast(xmlSerial.Deserialize(m), BATCHWaitForJobsCRObjectIcon)
			' Replaces the copy's Initialize defaults with the holder's values, including an
			' interval of 0 or a Nothing mail object if the holder had those.
			cloneObj.InitializeSerializedMembers()
		Catch ex As Exception
			' Failures propagate to the caller, and no partial clone is returned.
			Throw ex
		End Try
		Return cloneObj
	End Function

#Region " CRObject Overridables & Shadowables "
	Public Sub InitCacheProperties()
		'Init any cached properties here
	End Sub

	Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
		' Always returns Nothing rather than an empty list.
		Dim arRet As ArrayList = Nothing

		Return arRet
	End Function

	''' <summary>
	''' Places the window at a third of the container's right edge and a fifth of its bottom edge.
	''' For example, Left 200 and Width 100 give 100, and Top 50 and Height 200 give 50.
	''' </summary>
	Private Sub BatchWaitForJobsCRObjectIcon_F4()
		'Show the smart property window
		XDocument.ShowProperties(True, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
	End Sub

	''' <summary>
	''' Uses the same position as F4 but passes False as the first argument.
	''' </summary>
	Private Sub BatchWaitForJobsCRObjectIcon_Selected()
		'Fill the properties window so they get seeded right away
		XDocument.ShowProperties(False, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
	End Sub

	Public Event CodeStoreClick()
	Public Sub CodeStore_Click()
		' The event is raised only from this method.
		RaiseEvent CodeStoreClick()
	End Sub
#End Region

#Region " Shadows & Overrides "

	Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
		' Reattaches the members that neither serialization route carries: the base overload sets
		' the document, container and image lists, and the connection and wait time are set here.
		SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
	End Sub

	Overrides Sub SyncronizeSerializedMembers()
		'Move our local members to the XML serialized members
		xmlWaitForJobs.m_SelectedJobs = m_SelectedJobs
		xmlWaitForJobs.m_OnAbortEvent = m_OnAbortEvent
		xmlWaitForJobs.m_NotifyOnAbort = m_NotifyOnAbort
		xmlWaitForJobs.m_CheckEveryXSeconds = m_CheckEveryXSeconds
		MyBase.SyncronizeSerializedMembers()
	End Sub
	Overrides Sub InitializeSerializedMembers()
		'Re-initialize our local members once deserialized
		m_SelectedJobs = xmlWaitForJobs.m_SelectedJobs
		m_OnAbortEvent = xmlWaitForJobs.m_OnAbortEvent
		m_NotifyOnAbort = xmlWaitForJobs.m_NotifyOnAbort
		m_CheckEveryXSeconds = xmlWaitForJobs.m_CheckEveryXSeconds
		MyBase.InitializeSerializedMembers()
	End Sub

	Private Sub BatchElseCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)
		BatchWaitForJobsCRObjectIcon_F4()
	End Sub

#End Region

#Region " BATCHWaitForJobsCRObjectIcon Properties "
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()> _
		Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
		Get
			Return MyBase.ColumnLayout
		End Get
		Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
			MyBase.ColumnLayout = Value
			' XDocument is used without a Nothing check, so this setter needs a document attached.
			XDocument.DocumentChanged = True
		End Set
	End Property

	''' <summary>
	''' The values are explicit because the holder saves the choice as its integer value and casts
	''' it back on load.
	''' </summary>
	Public Enum WaitForJobsOnAbortTypes
		AbortJob = 0
		ContinueOn = 1
	End Enum

	Private m_OnAbortEvent As WaitForJobsOnAbortTypes
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Category("Job Settings")> _
	<System.ComponentModel.Description("AbortJob = The sequence job will abort as well. ContinueOn = This sequence job will continue on, ignoring the error")> _
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property OnJobAbort() As WaitForJobsOnAbortTypes
		Get
			Return m_OnAbortEvent
		End Get
		Set(ByVal Value As WaitForJobsOnAbortTypes)
			m_OnAbortEvent = Value
			SetDocChanged(True)
		End Set
	End Property

	Private m_CheckEveryXSeconds As Integer
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Category("Job Settings")> _
	<System.ComponentModel.Description("Seconds to wait for each interval when checking to see if the Job(s) are complete")> _
	<System.Xml.Serialization.XmlIgnore()>
	Public Property CheckEveryXSeconds() As Integer
		Get
			Return m_CheckEveryXSeconds
		End Get
		Set(ByVal Value As Integer)
			' No range check is applied, so zero or negative seconds are stored as given before
			' the document is marked changed.
			m_CheckEveryXSeconds = Value
			SetDocChanged(True)
		End Set
	End Property

	''' <summary>
	''' Holds the actual job selection; the string SelectedJobs property only shows placeholder text
	''' in the grid.
	''' </summary>
	Private m_SelectedJobs As ArrayList
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Category("Job Settings")> _
	<System.ComponentModel.Description("Selected jobs to wait for a completion status (Finished or Aborted)")> _
	<System.ComponentModel.Editor(GetType(UITypeEditorSelectJobs), GetType(Drawing.Design.UITypeEditor))> _
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property SelectedJobs() As String
		Get
			' Always shows "Jobs..." and discards anything assigned; the list is read and written
			' through InternalSelectedJobs.
			Return "Jobs..."
		End Get
		Set(ByVal Value As String)
			'Do nothing
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()>
	Public Property InternalSelectedJobs() As ArrayList
		Get
			Return m_SelectedJobs
		End Get
		Set(ByVal Value As ArrayList)
			' Replacing the list does not call SetDocChanged, so a caller that needs the document
			' marked changed must do that itself.
			m_SelectedJobs = Value
		End Set
	End Property

	Private m_NotifyOnAbort As visMailObject
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Category("Notification")> _
	<System.ComponentModel.Description("SMTP e-mail settings to send a message if this job aborts")> _
	<System.ComponentModel.NotifyParentProperty(True)> _
	<System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
	<System.ComponentModel.Editor(GetType(UITypeJobMailerOnAbort), GetType(Drawing.Design.UITypeEditor))> _
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property NotifyOnAbort() As String
		Get
			' Always shows "Email..." and discards anything assigned; the mail settings are read
			' and written through NotifyOnAbortInternal.
			Return "Email..."
		End Get
		Set(ByVal Value As String)
			'Do Nothing
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()>
	Public Property NotifyOnAbortInternal() As visMailObject
		Get
			Return m_NotifyOnAbort
		End Get
		Set(ByVal Value As visMailObject)
			' Hidden from the grid, but replacing the mail object still marks the document
			' changed.
			m_NotifyOnAbort = Value
			SetDocChanged(True)
		End Set
	End Property

	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
		Get
			Return MyConnection
		End Get
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property WaitTime() As Integer
		Get
			Return ServerWaitTime
		End Get
	End Property

	''' <summary>
	''' A public field without XmlIgnore, so XmlSerializer writes it during Clone and it carries all
	''' four settings.
	''' </summary>
	Public xmlWaitForJobs As xmlWaitForJobsCRObject

#End Region

End Class

<Serializable()> _
Public Class xmlWaitForJobsCRObject
	Implements System.Runtime.Serialization.ISerializable

	''' <summary>
	''' Public fields, so XmlSerializer writes all four when the icon is cloned.
	''' </summary>
	Public m_SelectedJobs As ArrayList
	Public m_OnAbortEvent As BATCHWaitForJobsCRObjectIcon.WaitForJobsOnAbortTypes
	Public m_NotifyOnAbort As visMailObject
	Public m_CheckEveryXSeconds As Integer

	Public Sub New()
		' Only the list is created here; m_NotifyOnAbort stays Nothing, m_CheckEveryXSeconds 0,
		' and m_OnAbortEvent AbortJob, because 0 is that enum's first value.
		m_SelectedJobs = New ArrayList
	End Sub

	''' <summary>
	''' Each field is read in its own Try block, so one missing or bad entry does not stop the
	''' others from loading.
	''' </summary>
	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Try
			m_SelectedJobs = New ArrayList
			m_SelectedJobs = DirectCast(info.GetValue("m_SelectedJobs", GetType(ArrayList)), ArrayList)
		Catch ex As Exception
			' On failure the list becomes Nothing, not the empty list created just before.
			m_SelectedJobs = Nothing
		End Try
		Try
			m_OnAbortEvent = CType(info.GetValue("m_OnAbortEvent", GetType(Integer)), BATCHWaitForJobsCRObjectIcon.WaitForJobsOnAbortTypes)
		Catch ex As Exception
			' Falls back to AbortJob, which matches the icon's default.
			m_OnAbortEvent = BATCHWaitForJobsCRObjectIcon.WaitForJobsOnAbortTypes.AbortJob
		End Try
		Try
			m_NotifyOnAbort = New visMailObject
			m_NotifyOnAbort = DirectCast(info.GetValue("m_NotifyOnAbort", GetType(visMailObject)), visMailObject)
		Catch ex As Exception
			m_NotifyOnAbort = Nothing
		End Try
		Try
			' Falls back to 0 instead of the icon's 30-second default.
			m_CheckEveryXSeconds = CInt(info.GetValue("m_CheckEveryXSeconds", GetType(Integer)))
		Catch ex As Exception
			m_CheckEveryXSeconds = 0
		End Try
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' The key names must match those read in the serialization constructor. The enum is
		' written as-is and read back as an Integer.
		info.AddValue("m_SelectedJobs", m_SelectedJobs)
		info.AddValue("m_OnAbortEvent", m_OnAbortEvent)
		info.AddValue("m_NotifyOnAbort", m_NotifyOnAbort)
		info.AddValue("m_CheckEveryXSeconds", m_CheckEveryXSeconds)
	End Sub
End Class
End Namespace
