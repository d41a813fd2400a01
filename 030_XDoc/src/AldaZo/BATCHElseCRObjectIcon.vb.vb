' A document icon that holds one code string, defaulting to "Else", along with a connection and a
' wait time supplied by its owner. For saving, the code string is copied into an
' xmlElseLogicCRObject by SyncronizeSerializedMembers before serialization, and copied back by
' InitializeSerializedMembers after loading. Clone relies on this order. Pressing F4, selecting or
' double-clicking the icon asks the owning XDocument to show its properties at a point derived
' from the container's bounds.
Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.IO
Imports PelreTo.PririRia

Namespace AldaZo
<Serializable()> Public Class BATCHElseCRObjectIcon
	Inherits CRObjectIcon
	
	Implements ISerializable
	
	''' <summary>
	''' The connection and wait time are set only by the first constructor or by SetExternalMembers;
	''' they are not written by GetObjectData, so deserialized or cloned icons hold Nothing and 0
	''' until SetExternalMembers is called.
	''' </summary>
	Private MyConnection As SmartConnection
	Private ServerWaitTime As Integer
	''' <summary>
	''' Working copy of the code string; xmlElseLogic.m_Code is the copy that gets saved, and the
	''' two agree only after one of the synchronize calls.
	''' </summary>
	Private m_Code As String
	Public xmlElseLogic As xmlElseLogicCRObject
	
	Public Event CodeStoreClick()
	
	Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer) 
		MyBase.New(pDoc, pContainer, CRObjectType)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
		Initialize()
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		MyConnection = Nothing
		ServerWaitTime = 0
		Initialize()
	End Sub
	
	''' <summary>
	''' Me.New() runs Initialize first, so event handlers are attached and xmlElseLogic exists
	''' before the stored copy replaces it.
	''' </summary>
	Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Me.New()
		
		Try
			xmlElseLogic = CType(info.GetValue("xmlElseLogic", GetType(xmlElseLogicCRObject)), xmlElseLogicCRObject)
		Catch ex As System.Exception
			' A missing entry gives the same default as Initialize.
			xmlElseLogic = New xmlElseLogicCRObject()
		End Try
		
		Call Me.Deserialize(info, context)
	End Sub
	
	''' <summary>
	''' Writes xmlElseLogic as it stands, so SyncronizeSerializedMembers must be called beforehand
	''' for the current m_Code to be saved; base fields follow through Serialize.
	''' </summary>
	Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		
		info.AddValue("xmlElseLogic", xmlElseLogic)
		
		Call Me.Serialize(info, context)
	End Sub
	
	Private Sub SetDocChanged(ByVal Value As Boolean)
		If Me.XDocument IsNot Nothing Then
			Me.XDocument.DocumentChanged = Value
		End If
	End Sub
	
	Public Function BuildConnectString() As String
		
		Return ""
		
	End Function
	
	''' <summary>
	''' Every constructor reaches this exactly once, the deserialization one through Me.New(), so
	''' the F4 and selection handlers are attached once per instance.
	''' </summary>
	Private Sub Initialize()
		m_Code = "Else"
		
		'Xml instantiation
		xmlElseLogic = New xmlElseLogicCRObject()
		
		AddHandler CRObjectF4, AddressOf BatchElseCRObjectIcon_F4
		AddHandler CRObjectSelected, AddressOf BatchElseCRObjectIcon_Selected
		
	End Sub
	
	Public Shadows Function Clone() As BATCHElseCRObjectIcon
		
		Try
			
			' XmlSerializer builds the copy through New() and carries only public, non-XmlIgnore
			' members, so the code travels inside the public xmlElseLogic field.
			Dim ser As New XmlSerializer(GetType(BATCHElseCRObjectIcon))
			Dim ms As New MemoryStream
			
			'Sync the serializable members with the main object
			Call Me.SyncronizeSerializedMembers()
			ser.Serialize(ms, Me)
			ms.Seek(0, SeekOrigin.Begin)
			Clone = CType(ser.Deserialize(ms), BATCHElseCRObjectIcon)
			' Copies the deserialized xmlElseLogic.m_Code back into the clone's m_Code, which
			' New() had reset to "Else".
			Call Clone.InitializeSerializedMembers()
			
		Catch ex As System.Exception
			Throw ex
		End Try
		
	End Function
	
	Public Sub InitCacheProperties()
		
	End Sub
	
	
	''' <summary>
	''' Always returns Nothing rather than an empty list.
	''' </summary>
	Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
		ValidateObject = Nothing
	End Function
	
	Private Sub BatchElseCRObjectIcon_F4()
		
		Dim X As Integer
		Dim Y As Integer
		' "/" divides as Double and the result is rounded to Integer; Left 100 and Width 500 give
		' X 200, and Top 50 and Height 300 give Y 70.
		X = (Container.Left + Container.Width) / 3
		Y = (Container.Top + Container.Height) / 5
		XDocument.ShowProperties(True, Me, Name, X, Y)
	End Sub
	
	Private Sub BatchElseCRObjectIcon_Selected()
		Dim X As Integer
		Dim Y As Integer
		X = (Container.Left + Container.Width) / 3
		Y = (Container.Top + Container.Height) / 5
		' Same position as the F4 handler; only the first argument differs, False here and True
		' for F4.
		XDocument.ShowProperties(False, Me, Name, X, Y)
	End Sub
	
	Public Sub CodeStore_Click()
		RaiseEvent CodeStoreClick()
	End Sub
	
	Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
		Call SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
		MyConnection = ptrConn
		ServerWaitTime = WaitTime
	End Sub
	
	
	''' <summary>
	''' The child copy is set before the base call runs.
	''' </summary>
	Public Overrides Sub SyncronizeSerializedMembers()
		xmlElseLogic.m_Code = m_Code
		'Call the base after set
		Call MyBase.SyncronizeSerializedMembers()
	End Sub
	
	Public Overrides Sub InitializeSerializedMembers()
		m_Code = xmlElseLogic.m_Code
		'Call base after set
		Call MyBase.InitializeSerializedMembers()
	End Sub
	
	Private Sub BatchElseCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
		BatchElseCRObjectIcon_F4()
	End Sub
	
	<Browsable(False), XmlIgnoreAttribute()> Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
		
		Get
			Return MyBase.ColumnLayout
		End Get
		
		Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
			MyBase.ColumnLayout = Value
			' Unlike SetDocChanged, this setter requires XDocument to be set.
			Me.XDocument.DocumentChanged = True
		End Set
	End Property
	
	<Browsable(False), XmlIgnoreAttribute()> Public Property NonVisibleCode() As String
		Get
			NonVisibleCode = m_Code
		End Get
		
		Set(ByVal Value As String)
			' Changing the code here does not mark the document changed.
			m_Code = Value
		End Set
	End Property
	
	
	<Browsable(False), XmlIgnoreAttribute()> Public ReadOnly Property Connection() As SmartConnection
		Get
			Connection = MyConnection
		End Get
	End Property
	
	<Browsable(False), XmlIgnoreAttribute()> Public ReadOnly Property WaitTime() As Integer
		
		Get
			WaitTime = ServerWaitTime
		End Get
		
	End Property

End Class
End Namespace
