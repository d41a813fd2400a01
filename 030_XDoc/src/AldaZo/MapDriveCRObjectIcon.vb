' Represents one drive-mapping step on a designer surface. It holds a network share path, a drive
' letter, credentials and two failure actions, and each edit from the property grid marks the
' owning document as changed. These values live in private fields. They are saved through the
' nested xmlMapDriveCRObject holder: SyncronizeSerializedMembers copies the fields into the holder
' before writing, and InitializeSerializedMembers copies them back after reading. The database
' connection and wait time are never persisted, so SetExternalMembers must reattach them after
' loading or cloning.
Imports XDoc.AldaZo
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports PelreTo.PririRia
Imports System.Runtime.Serialization
Imports System.ComponentModel


Namespace AldaZo
    ''' <summary>
    ''' Binary serialization goes through the ISerializable members below, while Clone uses
    ''' XmlSerializer. That second path sees only public members not marked XmlIgnore, which here
    ''' means the xmlMapDrive field plus anything inherited.
    ''' </summary>
    <Serializable()> _
    Public Class MapDriveCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' Runtime-only connection, set by the designer constructor or by SetExternalMembers. Both
        ''' serializers leave it empty on a loaded copy.
        ''' </summary>
        Private MyConnection As PelreTo.PririRia.SmartConnection = Nothing
        Private ServerWaitTime As Integer = 0
        ''' <summary>
        ''' Public and not XmlIgnore, so XmlSerializer writes it. Its contents are current only
        ''' right after SyncronizeSerializedMembers has run.
        ''' </summary>
        Public xmlMapDrive As xmlMapDriveCRObject

        ''' <summary>
        ''' Designer constructor: the base is built first, then the connection and wait time are
        ''' stored, and Initialize wires the event handlers.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, _
                       ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, _
                       ByRef ptrConn As PelreTo.PririRia.SmartConnection, _
                       ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            Initialize()
        End Sub

        Public Sub New()
            'This constructor is used for the serializer
            Initialize()
        End Sub

#Region "ISerializable"

        ''' <summary>
        ''' Deserialization constructor. Me.New runs Initialize, which creates a default holder and
        ''' attaches the handlers. The holder is then replaced by the stored one, or by Nothing if
        ''' the "xmlMapDrive" entry is missing or cannot be read.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Me.New()

            Try
                xmlMapDrive = info.GetValue("xmlMapDrive", GetType(xmlMapDriveCRObject))
            Catch ex As Exception
                xmlMapDrive = Nothing
            End Try

            Me.Deserialize(info, context)

        End Sub

        ''' <summary>
        ''' Writes the holder exactly as it stands. SyncronizeSerializedMembers must be called
        ''' first, or edits made since the last sync are lost.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            info.AddValue("xmlMapDrive", xmlMapDrive)

            Me.Serialize(info, context)
        End Sub

#End Region

        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Tasks As ArrayList = Nothing

            Return Tasks
        End Function

        ''' <summary>
        ''' Null check lets the property setters run while no document is attached, for example on
        ''' objects built by the parameterless constructor during deserialization or cloning.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not (Me.XDocument Is Nothing) Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        ''' <summary>
        ''' Shared by both constructors, so every instance, including deserialized ones, opens the
        ''' property window on F4 and on selection.
        ''' </summary>
        Private Sub Initialize()
            Me.xmlMapDrive = New xmlMapDriveCRObject

            AddHandler CRObjectF4, AddressOf MapDriveCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf MapDriveCRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Deep copy by XML round trip. Private fields reach the copy only through the holder, so
        ''' they are synced in first and copied back out after reading. The copy is built with the
        ''' parameterless constructor and has no document, container or connection until
        ''' SetExternalMembers is called on it.
        ''' </summary>
        Public Function Clone() As MapDriveCRObjectIcon

            Dim serializer As System.Xml.Serialization.XmlSerializer
            Dim docNew As MapDriveCRObjectIcon
            Try
                serializer = New System.Xml.Serialization.XmlSerializer(GetType(MapDriveCRObjectIcon))
                Dim ms As New MemoryStream
                Me.SyncronizeSerializedMembers()
                serializer.Serialize(ms, Me)
                ' Rewinds the stream so the deserializer reads from the first byte written.
                ms.Seek(0, SeekOrigin.Begin)
                docNew = serializer.Deserialize(ms)
                docNew.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try

            Return docNew
        End Function

        Public Sub InitCacheProperties()

        End Sub

        ''' <summary>
        ''' Double-click behaves exactly like F4.
        ''' </summary>
        Private Sub MapDriveCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
            MapDriveCRObjectIcon_F4()
        End Sub

        Private Sub MapDriveCRObjectIcon_Selected()
            ' Window position comes from the container's right and bottom edges. With Left 100 and
            ' Width 900, X is 1000 / 3 = 333.33, stored as 333. With Top 0 and Height 500, Y is
            ' 100. The "/" operator yields a Double, which becomes Integer on assignment.
            Dim WinPosX As Integer = (Me.Container.Left + Me.Container.Width) / 3
            Dim WinPosY As Integer = (Me.Container.Top + Me.Container.Height) / 5

            ' Same position as the F4 handler. The two differ only in the first argument: False
            ' here, True there.
            Me.XDocument.ShowProperties(False, Me, Me.Name, WinPosX, WinPosY)
        End Sub

        Private Sub MapDriveCRObjectIcon_F4()
            Dim WinPosX As Integer = (Me.Container.Left + Me.Container.Width) / 3
            Dim WinPosY As Integer = (Me.Container.Top + Me.Container.Height) / 5

            Me.XDocument.ShowProperties(True, Me, Me.Name, WinPosX, WinPosY)
        End Sub

        ''' <summary>
        ''' Kept out of XML and hidden from the grid. Setting it marks the document changed.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
            Get
                Return MyBase.ColumnLayout
            End Get
            Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
                MyBase.ColumnLayout = Value
                Me.XDocument.DocumentChanged = True
            End Set
        End Property

        ''' <summary>
        ''' Reattaches runtime members after deserialization or Clone: the base overload takes the
        ''' document, container and image lists, then the connection and wait time are stored here.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, _
               ByVal pContainer As System.Windows.Forms.UserControl, _
               ByRef ptrConn As PelreTo.PririRia.SmartConnection, _
               ByVal WaitTime As Integer, _
               ByVal LargeImageList As ImageList, _
               ByVal SmallImageList As ImageList)
            Me.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
        End Sub

        ''' <summary>
        ''' Copies each edited field into the holder before any serializer reads it, then lets the
        ''' base class sync its own members.
        ''' </summary>
        Overrides Sub SyncronizeSerializedMembers()
            xmlMapDrive.m_Comments = m_Comments
            xmlMapDrive.m_DriveLetter = m_DriveLetter
            xmlMapDrive.m_OnFailureAction = m_OnFailureAction
            xmlMapDrive.m_OnDriveAlreadyMapped = m_OnDriveAlreadyMapped
            xmlMapDrive.m_Username = m_Username
            xmlMapDrive.m_Password = m_Password
            xmlMapDrive.m_UNCPath = m_UNCPath

            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers, used after a holder has been read back. Each
        ''' field takes the holder's value, then the base class restores its own members.
        ''' </summary>
        Overrides Sub InitializeSerializedMembers()
            m_Comments = xmlMapDrive.m_Comments
            m_DriveLetter = xmlMapDrive.m_DriveLetter
            m_OnFailureAction = xmlMapDrive.m_OnFailureAction
            m_OnDriveAlreadyMapped = xmlMapDrive.m_OnDriveAlreadyMapped
            m_Username = xmlMapDrive.m_Username
            m_Password = xmlMapDrive.m_Password
            m_UNCPath = xmlMapDrive.m_UNCPath

            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' No property here exposes this field. It still travels through the holder in both
        ''' directions.
        ''' </summary>
        Private m_Comments As String = ""

#Region "Connection Properties"

        ''' <summary>
        ''' Neither property is saved or shown in the grid. Both only report what the constructor or
        ''' SetExternalMembers stored.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
          <System.Xml.Serialization.XmlIgnore()> _
        ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
            Get
                Return MyConnection
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        ReadOnly Property WaitTime() As Integer
            Get
                Return ServerWaitTime
            End Get
        End Property

        ''' <summary>
        ''' Saved by the holder as the plain Integer values 0 and 1.
        ''' </summary>
        Public Enum OnFailureActions
            AbortJob = 0
            ContinueOn = 1
        End Enum

#Region "Map Drive Properties"

        ''' <summary>
        ''' All the properties below are XmlIgnore and are saved only through the holder's copies of
        ''' their fields. Each setter flags the document as changed.
        ''' </summary>
        Private m_UNCPath As String = ""
        <System.ComponentModel.Category("Data Settings"), _
         Description("The network share path (example: \\myserver\c$)"), _
          System.Xml.Serialization.XmlIgnore()> _
        Property UNCPath() As String
            Get
                Return m_UNCPath
            End Get
            Set(ByVal Value As String)
                m_UNCPath = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_DriveLetter As String = ""
        <System.ComponentModel.Description("The drive letter to assign to the drive mapping (example: ""X:"""), _
        System.ComponentModel.Category("Data Settings"), _
          System.Xml.Serialization.XmlIgnore()> _
        Property DriveLetter() As String
            Get
                Return m_DriveLetter
            End Get
            Set(ByVal Value As String)
                m_DriveLetter = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_OnFailureAction As OnFailureActions = OnFailureActions.AbortJob
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Description("Action to take if the drive mapping fails"), _
        System.ComponentModel.Category("Data Settings")> _
        Property OnFailureAction() As OnFailureActions
            Get
                Return m_OnFailureAction
            End Get
            Set(ByVal Value As OnFailureActions)
                m_OnFailureAction = Value
                SetDocChanged(True)
            End Set
        End Property

        Private m_OnDriveAlreadyMapped As OnFailureActions = OnFailureActions.AbortJob
        <System.ComponentModel.Description("Action to take if the drive letter is already mapped"), _
          System.Xml.Serialization.XmlIgnore(), _
        System.ComponentModel.Category("Data Settings")> _
        Property OnDriveAlreadyMapped() As OnFailureActions
            Get
                Return m_OnDriveAlreadyMapped
            End Get
            Set(ByVal Value As OnFailureActions)
                m_OnDriveAlreadyMapped = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' SignOn and Username read and write the same field. SignOn is the one shown in the grid,
        ''' edited through the custom user and password editor.
        ''' </summary>
        Private m_Username As String = ""
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Category("Data Settings"), _
        System.ComponentModel.Description("Username and Password used to connect to the remote computer"), _
        Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
         Property SignOn() As String
            Get
                Return m_Username
            End Get
            Set(ByVal Value As String)
                m_Username = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid, so it is set through code or through the SignOn editor rather than
        ''' typed in directly.
        ''' </summary>
        Private m_Password As String = ""
        <System.Xml.Serialization.XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                SetDocChanged(True)
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> _
          <System.Xml.Serialization.XmlIgnore()> _
          Public Property Username() As String
            Get
                Return m_Username
            End Get
            Set(ByVal Value As String)
                m_Username = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region
#End Region

    End Class

    ''' <summary>
    ''' Plain holder for the persisted drive-mapping values. Its public fields serve XmlSerializer,
    ''' and its ISerializable members serve binary formatters.
    ''' </summary>
    <Serializable()> _
    Public Class xmlMapDriveCRObject
        Implements ISerializable

        Public m_Comments As String = ""
        Public m_UNCPath As String = ""
        Public m_DriveLetter As String = ""
        Public m_Username As String = ""
        Public m_Password As String = ""
        Public m_OnFailureAction As MapDriveCRObjectIcon.OnFailureActions = MapDriveCRObjectIcon.OnFailureActions.AbortJob
        Public m_OnDriveAlreadyMapped As MapDriveCRObjectIcon.OnFailureActions = MapDriveCRObjectIcon.OnFailureActions.AbortJob

        Public Sub New()

        End Sub

#Region "ISerializable"

        ''' <summary>
        ''' Each entry is read in its own Try block, so a stream lacking any one key still loads.
        ''' The missing value falls back to an empty string or AbortJob.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Try
                m_Comments = info.GetValue("m_Comments", GetType(String))
            Catch ex As Exception
                m_Comments = ""
            End Try

            Try
                m_UNCPath = info.GetValue("m_UNCPath", GetType(String))
            Catch ex As Exception
                m_UNCPath = ""
            End Try

            Try
                m_DriveLetter = info.GetValue("m_DriveLetter", GetType(String))
            Catch ex As Exception
                m_DriveLetter = ""
            End Try

            Try
                m_Username = info.GetValue("m_Username", GetType(String))
            Catch ex As Exception
                m_Username = ""
            End Try

            Try
                m_Password = info.GetValue("m_Password", GetType(String))
            Catch ex As Exception
                m_Password = ""
            End Try

            Try
                ' The enum was stored as an Integer and converts back on assignment. A stored 1
                ' becomes ContinueOn.
                m_OnFailureAction = info.GetValue("m_OnFailureAction", GetType(Integer))
            Catch ex As Exception
                m_OnFailureAction = MapDriveCRObjectIcon.OnFailureActions.AbortJob
            End Try

            Try
                m_OnDriveAlreadyMapped = info.GetValue("m_OnDriveAlreadyMapped", GetType(Integer))
            Catch ex As Exception
                m_OnDriveAlreadyMapped = MapDriveCRObjectIcon.OnFailureActions.AbortJob
            End Try

        End Sub

        ''' <summary>
        ''' Key names must match those read in the constructor above. Enums are written as Integer
        ''' so the reads with GetType(Integer) succeed.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            info.AddValue("m_Comments", m_Comments)
            info.AddValue("m_UNCPath", m_UNCPath)
            info.AddValue("m_DriveLetter", m_DriveLetter)
            info.AddValue("m_Username", m_Username)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_OnFailureAction", CType(m_OnFailureAction, Integer))
            info.AddValue("m_OnDriveAlreadyMapped", CType(m_OnDriveAlreadyMapped, Integer))

        End Sub

#End Region

    End Class
End Namespace
