' Defines a designer icon for a batch step that stops the job, with one setting: the status the
' job is stopped as. The setting lives in m_StopStatusAs, is edited through StopStatusAs, and is
' copied into the xmlStop holder for persistence. Binary persistence stores the holder alongside
' the base Serialize/Deserialize data. Clone round-trips the icon through XmlSerializer, calling
' SyncronizeSerializedMembers before serializing and InitializeSerializedMembers after, so that
' the status survives the copy. The connection and wait time are never serialized and come back
' only through SetExternalMembers.
Imports XDoc.Utils
Imports XDoc.AldaZo

Namespace AldaZo
<Serializable()> _
Public Class BATCHStopCRObjectIcon
	Inherits CRObjectIcon
	Implements System.Runtime.Serialization.ISerializable

	Private MyConnection As PelreTo.PririRia.SmartConnection
	Private ServerWaitTime As Integer

	Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
		MyBase.New(pDoc, pContainer, CRObjectType)
		AddHandler CRObjectDblClick, New CRObjectIcon.CRObjectDblClickEventHandler(AddressOf BatchCRObjectIcon_DblClick)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
		' Sets the default status to CurrentStatus before Initialize creates the holder; the
		' holder's own default is also CurrentStatus, because 0 is the enum's first value.
		m_StopStatusAs = StopStatusTypes.CurrentStatus
		Initialize()
	End Sub

	Public Sub New()
		MyBase.New()
		AddHandler CRObjectDblClick, New CRObjectIcon.CRObjectDblClickEventHandler(AddressOf BatchCRObjectIcon_DblClick)
		MyConnection = Nothing
		ServerWaitTime = 0
		m_StopStatusAs = StopStatusTypes.CurrentStatus
		Initialize()
	End Sub

	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		' Me.New() supplies the default status and holder, and the stored holder then replaces
		' that holder.
		Me.New()
		Try
			xmlStop = DirectCast(info.GetValue("xmlStop", GetType(XDoc.AldaZo.xmlStopCRObject)), xmlStopCRObject)
		Catch ex As Exception
			' A missing or mistyped entry leaves the holder Nothing, and m_StopStatusAs keeps
			' CurrentStatus until InitializeSerializedMembers runs.
			xmlStop = Nothing
		End Try
		Deserialize(info, context)
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' The holder is written as it stands, so it carries the status only as of the last
		' SyncronizeSerializedMembers call.
		info.AddValue("xmlStop", xmlStop)
		Serialize(info, context)
	End Sub

#Region " CRObject Overridables & Shadowables "
	Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
		' Always returns Nothing rather than an empty list.
		Dim arRet As ArrayList = Nothing

		Return arRet
	End Function

#End Region

	''' <summary>
	''' Skips the change flag when no document is attached, for example after the parameterless
	''' constructor.
	''' </summary>
	Private Sub SetDocChanged(ByVal Value As Boolean)
		If Not (XDocument Is Nothing) Then
			XDocument.DocumentChanged = Value
		End If
	End Sub

	Private Sub Initialize()
		xmlStop = New xmlStopCRObject
		AddHandler CRObjectF4, New CRObjectIcon.CRObjectF4EventHandler(AddressOf StopCRObjectIcon_F4)
		AddHandler CRObjectSelected, New CRObjectIcon.CRObjectSelectedEventHandler(AddressOf StopCRObjectIcon_Selected)
	End Sub

	''' <summary>
	''' Deep-copies the icon through XmlSerializer; because StopStatusAs is XmlIgnore, the status
	''' reaches the copy only through the public xmlStop field.
	''' </summary>
	Public Function Clone() As BATCHStopCRObjectIcon
		Dim xmlSerial As System.Xml.Serialization.XmlSerializer
		Dim cloneObj As BATCHStopCRObjectIcon
		Try
			xmlSerial = New System.Xml.Serialization.XmlSerializer(GetType(BATCHStopCRObjectIcon))

			Dim m As New System.IO.MemoryStream

			SyncronizeSerializedMembers()
			xmlSerial.Serialize(m, Me)

			' Rewinds the stream, because Serialize leaves it at the end and Deserialize reads
			' from the current position.
			m.Seek(0, System.IO.SeekOrigin.Begin)
			cloneObj = DirectCast(xmlSerial.Deserialize(m), BATCHStopCRObjectIcon)
			' The copy was built by the parameterless constructor with CurrentStatus, and this
			' call overwrites that default with the holder's value.
			cloneObj.InitializeSerializedMembers()
		Catch ex As Exception
			' Failures propagate to the caller, and no partial clone is returned.
			Throw ex
		End Try
		Return cloneObj
	End Function

	Public Sub InitCacheProperties()
		'Init any cached properties here
	End Sub

	Private Sub StopCRObjectIcon_Selected()
		'Fill the properties window so they get seeded right away
		XDocument.ShowProperties(False, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
	End Sub
	Private Sub StopCRObjectIcon_F4()
		' Unlike the Selected handler, rounds the coordinates with CInt, which rounds halves to
		' even. For example, (301 + 150) / 3 = 150.33 becomes 150, and (102 + 400) / 5 = 100.4
		' becomes 100.
		XDocument.ShowProperties(False, Me, Name, CInt((Container.Left + Container.Width) / 3), CInt((Container.Top + Container.Height) / 5))
	End Sub

	Private Sub BatchCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)
		' Double-click shows the same window as F4.
		StopCRObjectIcon_F4()
	End Sub

#Region " BatchStopCRObjectIcon Overridables & Shadowables "
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()> _
		Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
		Get
			Return MyBase.ColumnLayout
		End Get
		Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
			MyBase.ColumnLayout = Value
			' XDocument is used without a Nothing check, so setting the layout needs a document
			' attached.
			XDocument.DocumentChanged = True
		End Set
	End Property
#End Region

#Region " Shadows & Overrides "

	''' <summary>
	''' Restores the runtime-only members after Clone or deserialization: the base overload takes
	''' the document, container and image lists, and the connection and wait time are set here.
	''' </summary>
	Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
		SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
	End Sub

	Overrides Sub SyncronizeSerializedMembers()
		'Move our local members to the XML serialized members
		xmlStop.m_StopStatusAs = m_StopStatusAs
		MyBase.SyncronizeSerializedMembers()
	End Sub
	Overrides Sub InitializeSerializedMembers()
		'Re-initialize our local members once deserialized
		m_StopStatusAs = xmlStop.m_StopStatusAs
		MyBase.InitializeSerializedMembers()
	End Sub

#End Region

#Region " BATCHStopCRObjectIcon Properties "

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
	''' The values are explicit because the holder stores the status as its integer value and casts
	''' it back on load.
	''' </summary>
	Public Enum StopStatusTypes
		CurrentStatus = 0
		Finished = 1
		Aborted = 2
		Stopped = 3
	End Enum

	Private m_StopStatusAs As StopStatusTypes
	<System.ComponentModel.Category("Job Settings")> _
	<System.ComponentModel.Description("Status the job will be stopped as")> _
	<System.ComponentModel.NotifyParentProperty(True)> _
	<System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
	<System.ComponentModel.Browsable(True)> _
	<System.Xml.Serialization.XmlIgnore()>
	Public Property StopStatusAs() As StopStatusTypes
		Get
			Return m_StopStatusAs
		End Get
		Set(ByVal Value As StopStatusTypes)
			' Any enum value, or any integer cast to the enum, is stored as given, and the
			' document is then marked changed.
			m_StopStatusAs = Value
			SetDocChanged(True)
		End Set
	End Property

	''' <summary>
	''' A public field without XmlIgnore, so it is the member XmlSerializer writes for the status
	''' during Clone.
	''' </summary>
	Public xmlStop As xmlStopCRObject

#End Region

End Class

<Serializable()> _
Public Class xmlStopCRObject
	Implements System.Runtime.Serialization.ISerializable

	''' <summary>
	''' With the empty constructor this stays at 0, which is CurrentStatus.
	''' </summary>
	Public m_StopStatusAs As BATCHStopCRObjectIcon.StopStatusTypes

	Public Sub New()
	End Sub

	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Try
			' Reads the stored value as an Integer and casts it to the enum; any failure falls
			' back to CurrentStatus instead of leaving the field unset.
			m_StopStatusAs = CType(info.GetValue("m_StopStatusAs", GetType(Integer)), BATCHStopCRObjectIcon.StopStatusTypes)
		Catch ex As Exception
			m_StopStatusAs = BATCHStopCRObjectIcon.StopStatusTypes.CurrentStatus
		End Try
	End Sub

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' The key must match the one read in the serialization constructor.
		info.AddValue("m_StopStatusAs", m_StopStatusAs)
	End Sub
End Class
End Namespace
