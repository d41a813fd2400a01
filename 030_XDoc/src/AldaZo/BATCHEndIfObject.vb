' Represents an End If step on a design surface, using the same construction, cloning and
' serialization pattern as the Else If object. Its code text defaults to End If and travels
' through the xmlEndIfLogic carrier: SyncronizeSerializedMembers copies it in and
' InitializeSerializedMembers copies it out. There is no code editor, so double-click, F4 and
' selection all open the document's property window.
#Region " Imports "

Imports CRJoin.CRJoiner
Imports PelreTo.PririRia
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

#End Region

Namespace AldaZo

    ''' <summary>
    ''' Every constructor ends in Initialize, so the default text and the F4 and selection handlers
    ''' are in place however the object is created.
    ''' </summary>
    <Serializable()> _
    Public Class BATCHEndIfCRObjectIcon

        Inherits CRObjectIcon
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Neither GetObjectData nor XmlSerializer writes these private fields, so after Clone or
        ''' deserialization they stay Nothing and 0 until SetExternalMembers supplies them.
        ''' </summary>
        Private MyConnection As SmartConnection ' PelreTo
        Private ServerWaitTime As Integer
        ''' <summary>
        ''' Defaults to End If, both here and in xmlEndIfLogicCRObject, and is stored only through
        ''' xmlEndIfLogic.
        ''' </summary>
        Private m_Code As String
        Public xmlEndIfLogic As xmlEndIfLogicCRObject
        Public Event CodeStoreClick()

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, _
                        ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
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
        ''' m_Code keeps the End If default from Me.New() until InitializeSerializedMembers copies
        ''' the stored text out of xmlEndIfLogic.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Call the default constructor to ensure all our member fields get initialized
            ' this ensures a complete new copy of the object (deep copy)
            Me.New()
            ' Retrieve the new property
            Try
                xmlEndIfLogic = CType(info.GetValue("xmlEndIfLogic", GetType(xmlEndIfLogicCRObject)), xmlEndIfLogicCRObject)
            Catch objException As Exception
                ' A missing or unreadable entry gives the same default as Me.New().
                xmlEndIfLogic = New xmlEndIfLogicCRObject
            End Try
            Deserialize(info, context)
        End Sub

        ''' <summary>
        ''' Writes xmlEndIfLogic as it stands, so SyncronizeSerializedMembers must run first for the
        ''' current m_Code to be included.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlEndIfLogic", xmlEndIfLogic)
            Serialize(info, context)
        End Sub

        Private Sub SetDocChanged(ByVal Value As Boolean)
            If (Not XDocument Is Nothing) Then
                XDocument.DocumentChanged = Value
            End If
        End Sub

        Public Function BuildConnectString() As String
            Return ""
        End Function

        Private Sub Initialize()
            m_Code = "End If"
            xmlEndIfLogic = New xmlEndIfLogicCRObject
            AddHandler CRObjectF4, AddressOf BatchEndIfCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf BatchEndIfCRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Deep copy through an XmlSerializer round trip in memory. The sync before serializing and
        ''' the initialize on the copy move m_Code through the public carrier field. The connection
        ''' and wait time are not copied.
        ''' </summary>
        Public Function Clone() As BATCHEndIfCRObjectIcon
            Try
                Dim pXS As New XmlSerializer(GetType(BATCHEndIfCRObjectIcon))

                Dim MemoryWriter As New MemoryStream

                SyncronizeSerializedMembers()

                pXS.Serialize(MemoryWriter, Me)

                MemoryWriter.Seek(0, SeekOrigin.Begin)

                Clone = CType(pXS.Deserialize(MemoryWriter), BATCHEndIfCRObjectIcon)

                Clone.InitializeSerializedMembers()

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Sub InitCacheProperties()

        End Sub

        ''' <summary>
        ''' Returns Nothing rather than an empty list, so callers must test for Nothing.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Errors As ArrayList = Nothing
            Return Errors
        End Function

        ''' <summary>
        ''' Window position is one third of the container's right edge and one fifth of its bottom
        ''' edge; Left 30 and Width 90 give x = 40.
        ''' </summary>
        Private Sub BatchEndIfCRObjectIcon_F4()
            XDocument.ShowProperties(True, Me, Name, CInt((Container.Left + Container.Width) / 3), _
                                     CInt((Container.Top + Container.Height) / 5))
        End Sub

        Private Sub BatchEndIfCRObjectIcon_Selected()
            XDocument.ShowProperties(False, Me, Name, CInt((Container.Left + Container.Width) / 3), _
                                     CInt((Container.Top + Container.Height) / 5))
        End Sub

        Public Sub CodeStore_Click()
            RaiseEvent CodeStoreClick()
        End Sub

        ''' <summary>
        ''' Restores the connection and wait time after a clone or load; the document, container and
        ''' image lists go to the base overload.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, _
                                                ByVal pContainer As System.Windows.Forms.UserControl, _
                                                ByRef ptrConn As SmartConnection, _
                                                ByVal WaitTime As Integer, _
                                                ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                                ByVal SmallImageList As System.Windows.Forms.ImageList)
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
        End Sub

        Public Overrides Sub SyncronizeSerializedMembers()
            xmlEndIfLogic.m_Code = m_Code
            MyBase.SyncronizeSerializedMembers()
        End Sub

        Public Overrides Sub InitializeSerializedMembers()
            m_Code = xmlEndIfLogic.m_Code
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' This object has no code editor, so a double click opens the property window the same way
        ''' F4 does.
        ''' </summary>
        Private Sub BatchEndIfCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            BatchEndIfCRObjectIcon_F4()
        End Sub

#Region " Public Properties "

        ''' <summary>
        ''' Marks the document changed, so XDocument must be set before this setter is used.
        ''' </summary>
        <XmlIgnore(), BrowsableAttribute(False)> Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
            Get
                Return MyBase.ColumnLayout
            End Get
            Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
                MyBase.ColumnLayout = Value
                XDocument.DocumentChanged = True
            End Set
        End Property

        ''' <summary>
        ''' The only way to read or change the text, since this class has no grid-visible Code
        ''' property.
        ''' </summary>
        <XmlIgnore(), BrowsableAttribute(False)> Public Property NonVisibleCode() As String
            Get
                Return m_Code
            End Get
            Set(ByVal Value As String)
                m_Code = Value
            End Set
        End Property

        <BrowsableAttribute(False), XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection ' PelreTo
            Get
                Return (MyConnection)
            End Get
        End Property

        <BrowsableAttribute(False), XmlIgnore()> Public ReadOnly Property WaitTime() As Integer
            Get
                Return (ServerWaitTime)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' The default text and the fallback for a missing or unreadable entry are both End If,
    ''' matching Initialize.
    ''' </summary>
    <Serializable()> _
    Public Class xmlEndIfLogicCRObject
        Implements System.Runtime.Serialization.ISerializable

        Public m_Code As String

        Public Sub New()
            m_Code = "End If"
        End Sub

        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_Code = CType(info.GetValue("m_Code", GetType(String)), String)
            Catch ex As Exception
                m_Code = "End If"
            End Try
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_Code", m_Code)
        End Sub

    End Class


End Namespace
