' Defines a designer icon for a batch status-report step whose only own setting is an e-mail
' notification object, along with the holder class that carries that setting through
' serialization. Binary persistence goes through GetObjectData and the serialization constructor,
' which store and restore the xmlStatusReport holder around the base Serialize/Deserialize calls.
' Clone instead round-trips the icon through XmlSerializer, so SyncronizeSerializedMembers must
' copy m_MailTo into the holder first and InitializeSerializedMembers must copy it back
' afterwards. The connection and wait time are not part of either route and have to be supplied
' again through SetExternalMembers.
Imports XDoc.Utils
Imports XDoc.AldaZo

Namespace AldaZo
<Serializable()> _
Public Class BATCHStatusReportCRObjectIcon
	Inherits CRObjectIcon
	Implements System.Runtime.Serialization.ISerializable

	''' <summary>
	''' Private, so neither XmlSerializer nor GetObjectData writes it; after Clone or
	''' deserialization it stays Nothing until SetExternalMembers supplies it.
	''' </summary>
	Private MyConnection As PelreTo.PririRia.SmartConnection
	Private ServerWaitTime As Integer

	Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
		MyBase.New(pDoc, pContainer, CRObjectType)
		' Double-click is routed to the same handler as F4, so both gestures show the property
		' window the same way.
		AddHandler CRObjectDblClick, New CRObjectIcon.CRObjectDblClickEventHandler(AddressOf BatchElseCRObjectIcon_DblClick)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
		' Initialize runs last, so the fresh mail object and holder it creates are in place once
		' construction returns.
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
		' Me.New() first builds a fully defaulted icon, which the stored values then overwrite.
		Me.New()
		Try
			xmlStatusReport = DirectCast(info.GetValue("xmlStatusReport", GetType(XDoc.AldaZo.xmlStatusReportCRObject)), xmlStatusReportCRObject)
		Catch ex As Exception
			' A missing or mistyped entry leaves the holder Nothing rather than the default
			' instance that Me.New() created.
			xmlStatusReport = Nothing
		End Try
		' The holder is restored but m_MailTo is not refreshed from it here; only
		' InitializeSerializedMembers copies it across.
		Deserialize(info, context)
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' The key must match the one read in the serialization constructor. The holder is written
		' as it stands, so it carries m_MailTo only as of the last SyncronizeSerializedMembers
		' call.
		info.AddValue("xmlStatusReport", xmlStatusReport)
		Serialize(info, context)
	End Sub

	''' <summary>
	''' Guards against XDocument being Nothing, as it is after the parameterless constructor, so
	''' setters can flag changes without a document attached.
	''' </summary>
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
		' This object and the holder's own visMailObject are separate instances until
		' SyncronizeSerializedMembers makes the holder point at m_MailTo.
		m_MailTo = New visMailObject
		xmlStatusReport = New xmlStatusReportCRObject
		AddHandler CRObjectF4, New CRObjectIcon.CRObjectF4EventHandler(AddressOf BatchStatusReportCRObjectIcon_F4)
		AddHandler CRObjectSelected, New CRObjectIcon.CRObjectSelectedEventHandler(AddressOf BatchStatusReportCRObjectIcon_Selected)
	End Sub

	''' <summary>
	''' Makes a deep copy by serializing to XML in memory and reading it back. Members marked
	''' XmlIgnore are skipped, so the copy keeps only public serializable members such as
	''' xmlStatusReport and what the base class writes.
	''' </summary>
	Public Function Clone() As BATCHStatusReportCRObjectIcon
		Dim xmlSerial As System.Xml.Serialization.XmlSerializer
		Dim cloneObj As BATCHStatusReportCRObjectIcon
		Try
			xmlSerial = New System.Xml.Serialization.XmlSerializer(GetType(BATCHStatusReportCRObjectIcon))

			Dim m As New System.IO.MemoryStream

			SyncronizeSerializedMembers()
			xmlSerial.Serialize(m, Me)

			' Serialize leaves the stream positioned at its end, so it must be rewound before
			' Deserialize can read anything.
			m.Seek(0, System.IO.SeekOrigin.Begin)
			cloneObj = DirectCast(xmlSerial.Deserialize(m), BATCHStatusReportCRObjectIcon)
			' XmlSerializer builds the copy with the parameterless constructor, so this call is
			' what moves the holder's mail object back into the copy's m_MailTo.
			cloneObj.InitializeSerializedMembers()
		Catch ex As Exception
			' Any serialization failure is passed on to the caller, and no partial clone is
			' returned.
			Throw ex
		End Try
		Return cloneObj
	End Function


#Region " CRObject Overridables & Shadowables "
	Public Sub InitCacheProperties()
		'Init any cached properties here

	End Sub

	''' <summary>
	''' Always returns Nothing rather than an empty list.
	''' </summary>
	Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
		Dim arRet As ArrayList = Nothing

		Return arRet
	End Function

	''' <summary>
	''' Places the window at a third of the container's right edge and a fifth of its bottom edge.
	''' For example, Left 300 and Width 150 give 150, and Top 100 and Height 400 give 100.
	''' </summary>
	Private Sub BatchStatusReportCRObjectIcon_F4()
		'Show the smart property window
		XDocument.ShowProperties(True, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)

	End Sub

	''' <summary>
	''' Uses the same position as F4 but passes False as the first argument.
	''' </summary>
	Private Sub BatchStatusReportCRObjectIcon_Selected()
		'Fill the properties window so they get seeded right away
		XDocument.ShowProperties(False, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
	End Sub

	Public Event CodeStoreClick()
	Public Sub CodeStore_Click()
		RaiseEvent CodeStoreClick()
	End Sub
#End Region

#Region " Shadows & Overrides "

	''' <summary>
	''' Reattaches the runtime-only members that serialization drops: the document, container and
	''' image lists go through the base overload, and the connection and wait time are set here.
	''' </summary>
	Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
		SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
	End Sub

	Overrides Sub SyncronizeSerializedMembers()
		'Move our local members to the XML serialized members
		xmlStatusReport.m_MailTo = m_MailTo
		MyBase.SyncronizeSerializedMembers()
	End Sub
	Overrides Sub InitializeSerializedMembers()
		'Re-initialize our local members once deserialized
		m_MailTo = xmlStatusReport.m_MailTo
		MyBase.InitializeSerializedMembers()
	End Sub

	Private Sub BatchElseCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)
		BatchStatusReportCRObjectIcon_F4()
	End Sub

#End Region

#Region " BATCHStatusReportCRObjectIcon Properties "
	<System.Xml.Serialization.XmlIgnore()> _
		<System.ComponentModel.Browsable(False)> _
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
	''' Holds the real notification settings; the string MailTo property only puts a placeholder in
	''' the property grid.
	''' </summary>
	Private m_MailTo As visMailObject
	<System.ComponentModel.Category("Notification")> _
	<System.ComponentModel.Description("SMTP e-mail settings to send a message if this job aborts")> _
	<System.ComponentModel.NotifyParentProperty(True)> _
	<System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
	<System.ComponentModel.Editor(GetType(UITypeJobMailerOnAbort), GetType(Drawing.Design.UITypeEditor))> _
	<System.ComponentModel.Browsable(True)> _
	<System.Xml.Serialization.XmlIgnore()> _
		Public Property MailTo() As String
		Get
			' Always shows fixed text in the grid and discards anything assigned; the mail
			' settings are read and written through MailToInternal.
			Return "Email..."
		End Get
		Set(ByVal Value As String)
			'Do Nothing
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()>
	Public Property MailToInternal() As visMailObject
		Get
			Return m_MailTo
		End Get
		Set(ByVal Value As visMailObject)
			' Hidden from the grid, but still marks the document changed when it is replaced.
			m_MailTo = Value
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
	''' A public field without XmlIgnore, so XmlSerializer writes it during Clone; it is the carrier
	''' for m_MailTo.
	''' </summary>
	Public xmlStatusReport As xmlStatusReportCRObject

#End Region

End Class

''' <summary>
''' A serialization holder for the icon's notification settings, kept separate from the icon's
''' working field.
''' </summary>
<Serializable()> _
Public Class xmlStatusReportCRObject
	Implements System.Runtime.Serialization.ISerializable

	Public m_MailTo As visMailObject

	Public Sub New()
		' The default constructor creates its own mail object, so a fresh holder never carries
		' Nothing.
		m_MailTo = New visMailObject
	End Sub

	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Try
			m_MailTo = New visMailObject
			m_MailTo = DirectCast(info.GetValue("m_MailTo", GetType(visMailObject)), visMailObject)
		Catch ex As Exception
			' If the entry is missing or cannot be cast, the holder ends up with Nothing.
			m_MailTo = Nothing
		End Try
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' Writes the key that the serialization constructor reads back.
		info.AddValue("m_MailTo", m_MailTo)
	End Sub
End Class
End Namespace
