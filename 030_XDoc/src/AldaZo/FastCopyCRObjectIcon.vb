' Models a copy job on a document as an icon that holds a source icon, a destination icon,
' documentation text, and the connection and wait time it was given. Double-clicking opens a
' FastCopyWizard on this icon; selecting it or pressing F4 opens the document's property window.
' State is saved in two ways. The XML path (used by Clone) needs SyncronizeSerializedMembers to
' copy the private fields into the public xmlFastCopy snapshot before writing, and
' InitializeSerializedMembers to copy them back after reading. The ISerializable path stores the
' same snapshot next to the base class's data. Property setters flag the owning document as
' changed.
Imports System.Windows.Forms
Imports PelreTo.PririRia
Imports PelreTo.Sort
Imports CRWizard
Imports CRWizard.CompanyWizard
Imports CREvaluator.Evaluator
Imports XDoc.DocumentCR
Imports CRText
Imports RSIDataControls

Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data
Imports System.IO
Imports System.Runtime.Serialization
Imports CRFs

Namespace AldaZo
    ''' <summary>
    ''' Copy-job icon. Its source and destination are themselves CRObjectIcon instances, so each one
    ''' carries its own serialization and external-member setup, and this class calls those for
    ''' them.
    ''' </summary>
    <Serializable()>
    Public Class FastCopyCRObjectIcon : Inherits CRObjectIcon : Implements ISerializable

#Region "Class Variables"
        ''' <summary>
        ''' Runtime-only reference. It is neither in xmlFastCopy nor written by the XML serializer,
        ''' so a cloned or deserialized icon has Nothing here until SetExternalMembers supplies it.
        ''' </summary>
        Private MyConnection As PelreTo.PririRia.SmartConnection
        ''' <summary>
        ''' Runtime-only value with the same lifetime as MyConnection. The parameterless constructor
        ''' leaves it at 0.
        ''' </summary>
        Private ServerWaitTime As Integer

        ''' <summary>
        ''' Starts as an empty CRObjectIcon placeholder rather than Nothing. Its concrete type
        ''' decides which branch of the sync and initialize dispatch runs; an unlisted type such as
        ''' the placeholder gets no call.
        ''' </summary>
        Private m_SourceObject As CRObjectIcon
        Private m_DestObject As CRObjectIcon
        ''' <summary>
        ''' Display text for the Wizard grid entry. It is not saved anywhere, so each new or cloned
        ''' icon shows "Wizard...".
        ''' </summary>
        Private m_WizardText As String
        Private m_Comments As String
        ''' <summary>
        ''' Public so the XmlSerializer writes it. It is the only place the comments and the two
        ''' child icons survive a round trip, because their properties are XmlIgnore.
        ''' </summary>
        Public xmlFastCopy As xmlFastCopyCRObject
#End Region

#Region "Initialization"
        ''' <summary>
        ''' Designer-side constructor. The base constructor runs first, so the base events exist
        ''' before Initialize attaches handlers to them.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument,
                       ByVal pContainer As System.Windows.Forms.UserControl,
                       ByVal CRObjectType As String,
                       ByRef ptrConn As SmartConnection,
                       ByVal WaitTime As Integer)
            MyBase.new(pDoc, pContainer, CRObjectType)

            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            m_Comments = ""
            m_WizardText = "Wizard..."
            ' Placeholders let the Nothing checks in SetExternalMembers and
            ' SyncronizeSerializedMembers pass without branching before a wizard has set real
            ' objects.
            m_DestObject = New CRObjectIcon
            m_SourceObject = New CRObjectIcon
            Me.Initialize()
        End Sub
        ''' <summary>
        ''' Parameterless constructor, which the XmlSerializer uses when Clone reads an icon back.
        ''' It sets the same defaults as the designer constructor, with no connection and a wait
        ''' time of 0.
        ''' </summary>
        Public Sub New()
            MyBase.new()
            MyConnection = Nothing
            ServerWaitTime = 0
            m_Comments = ""
            m_WizardText = "Wizard..."
            m_DestObject = New CRObjectIcon
            m_SourceObject = New CRObjectIcon
            Me.Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor for the ISerializable path. Me.New() runs first, so handlers
        ''' and placeholder children exist before stored values overwrite the fresh snapshot.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()

            Try
                ' GetValue throws when the entry is missing or cannot be read. The catch turns
                ' that into Nothing instead of failing the whole load, and a later
                ' InitializeSerializedMembers then needs a snapshot to be present.
                xmlFastCopy = info.GetValue("xmlFastCopy", GetType(xmlFastCopyCRObject))
            Catch ex As Exception
                xmlFastCopy = Nothing
            End Try

            ' Deserialize receives the same info and context for the inherited state. The private
            ' fields here keep their constructor defaults until InitializeSerializedMembers copies
            ' the snapshot into them.
            Me.Deserialize(info, context)
        End Sub
        ''' <summary>
        ''' Stores the snapshot as it stands and adds no sync of its own. The current comments and
        ''' children reach it only if SyncronizeSerializedMembers ran beforehand.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlFastCopy", xmlFastCopy)
            Serialize(info, context)
        End Sub
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim validateList As ArrayList = Nothing

            Return validateList
        End Function
        ''' <summary>
        ''' Skips the flag when no document is attached, for example on an icon built with the
        ''' parameterless constructor.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub
        ''' <summary>
        ''' Called by both constructors. It gives each instance its own empty snapshot and routes
        ''' the base F4 and selection events to the same property-window display.
        ''' </summary>
        Private Sub Initialize()
            xmlFastCopy = New xmlFastCopyCRObject
            AddHandler CRObjectF4, AddressOf FastCopyCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf FastCopyCRObjectIcon_Selected
        End Sub
        ''' <summary>
        ''' Deep copy by XML round trip. The result has its own child icons rather than shared
        ''' references, but its connection, wait time and wizard text are reset to the parameterless
        ''' defaults.
        ''' </summary>
        Public Function Clone() As FastCopyCRObjectIcon
            Dim ObjectSerializer As XmlSerializer
            Dim ClonedObject As FastCopyCRObjectIcon

            Try
                ObjectSerializer = New XmlSerializer(GetType(FastCopyCRObjectIcon))
                Dim mStream As New MemoryStream
                ' Copies the fields into xmlFastCopy first. The XmlIgnore properties are skipped
                ' by the serializer, so without this the clone would get stale or empty values.
                SyncronizeSerializedMembers()
                ObjectSerializer.Serialize(mStream, Me)
                ' Rewinds the stream written just above; otherwise Deserialize would start reading
                ' at its end.
                mStream.Seek(0, SeekOrigin.Begin)
                ClonedObject = ObjectSerializer.Deserialize(mStream)
                ' Restores the private fields and the children's own members from the snapshot the
                ' serializer filled in.
                ClonedObject.InitializeSerializedMembers()
            Catch ex As System.Exception
                Throw ex
            End Try
            Return ClonedObject
        End Function
        Public Sub InitCacheProperties()
            ' Nothing to do here because our member variables of class CRObjectIcon inherits are already set after the Base.new() calls

        End Sub
        ''' <summary>
        ''' Opens the property window at a position derived from the container's bounds. For
        ''' example, Left 30 and Width 600 give X = 630 / 3 = 210, and Top 20 and Height 480 give Y
        ''' = 500 / 5 = 100. VB's / divides as floating point and CInt rounds, so 631 / 3 = 210.33
        ''' becomes 210.
        ''' </summary>
        Private Sub FastCopyCRObjectIcon_Selected()
            Dim X As Integer, Y As Integer
            X = CInt((Container.Left + Container.Width) / 3)
            Y = CInt((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(False, Me, Name, X, Y)
        End Sub

        ''' <summary>
        ''' F4 uses the same formula as selection, so both open the property window at the same
        ''' spot.
        ''' </summary>
        Private Sub FastCopyCRObjectIcon_F4()
            Dim X As Integer, Y As Integer
            X = CInt((Container.Left + Container.Width) / 3)
            Y = CInt((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(False, Me, Name, X, Y)
        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' Edited through a comments editor in the grid. The value is saved only through
        ''' xmlFastCopy.m_Comments.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        <System.ComponentModel.Category("Data Settings")>
        <System.ComponentModel.Editor(GetType(UITypeCommentsEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Job Documentation")>
        Public Property Documentation() As String
            Get
                Return m_Comments
            End Get
            Set(ByVal Value As String)
                m_Comments = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid and from XML. Unlike the other setters, this one goes to XDocument
        ''' directly without SetDocChanged's Nothing check, so it needs a document attached.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        <System.Xml.Serialization.XmlIgnore()>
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
        ''' Reattaches runtime references after a clone or load. The four-argument base overload
        ''' runs first, and the children then receive Me.Container as it reads after that call.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer,
                                                ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)

            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime

            If Not m_SourceObject Is Nothing Then
                m_SourceObject.SetExternalMembers(pDoc, Me.Container, LargeImageList, SmallImageList)
            End If

            If Not m_DestObject Is Nothing Then
                m_DestObject.SetExternalMembers(pDoc, Me.Container, LargeImageList, SmallImageList)
            End If
        End Sub
        ''' <summary>
        ''' Fills xmlFastCopy before serialization. Each child is first cast to its concrete icon
        ''' type so its own members are synchronized into its own snapshot, then the references are
        ''' copied here, and finally the base class synchronizes.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            ' Synchronize public members with xmlused for serialization
            If Not m_SourceObject Is Nothing Then
                If TypeOf m_SourceObject Is ODBCCRObjectIcon Then
                    CType(m_SourceObject, ODBCCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is OLEDBCRObjectIcon Then
                    CType(m_SourceObject, OLEDBCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is ExcelCRObjectIcon Then
                    CType(m_SourceObject, ExcelCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is AccessCRObjectIcon Then
                    CType(m_SourceObject, AccessCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is PROVCRObjectIcon Then
                    CType(m_SourceObject, PROVCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is ODPNETCRObjectIcon Then
                    CType(m_SourceObject, ODPNETCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is MSSQLCRObjectIcon Then
                    CType(m_SourceObject, MSSQLCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is MySQLCRObjectIcon Then
                    CType(m_SourceObject, MySQLCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is DB2CRObjectIcon Then
                    CType(m_SourceObject, DB2CRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is TDDNCRObjectIcon Then
                    CType(m_SourceObject, TDDNCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is BSDBCRObjectIcon Then
                    CType(m_SourceObject, BSDBCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is PGDBCRObjectIcon Then
                    CType(m_SourceObject, PGDBCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is PGCPCRObjectIcon Then
                    CType(m_SourceObject, PGCPCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is TextCRObjectIcon Then
                    CType(m_SourceObject, TextCRObjectIcon).SyncronizeSerializedMembers()
                End If
            End If

            If Not m_DestObject Is Nothing Then
                If TypeOf m_DestObject Is ODBCCRObjectIcon Then
                    CType(m_DestObject, ODBCCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is OLEDBCRObjectIcon Then
                    CType(m_DestObject, OLEDBCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is ExcelCRObjectIcon Then
                    CType(m_DestObject, ExcelCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is AccessCRObjectIcon Then
                    CType(m_DestObject, AccessCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is PROVCRObjectIcon Then
                    CType(m_DestObject, PROVCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is ODPNETCRObjectIcon Then
                    CType(m_DestObject, ODPNETCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is MSSQLCRObjectIcon Then
                    CType(m_DestObject, MSSQLCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is MySQLCRObjectIcon Then
                    CType(m_DestObject, MySQLCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is DB2CRObjectIcon Then
                    CType(m_DestObject, DB2CRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is TDDNCRObjectIcon Then
                    CType(m_DestObject, TDDNCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is BSDBCRObjectIcon Then
                    CType(m_DestObject, BSDBCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is PGDBCRObjectIcon Then
                    CType(m_DestObject, PGDBCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is PGCPCRObjectIcon Then
                    CType(m_DestObject, PGCPCRObjectIcon).SyncronizeSerializedMembers()
                ElseIf TypeOf m_DestObject Is TextCRObjectIcon Then
                    CType(m_DestObject, TextCRObjectIcon).SyncronizeSerializedMembers()
                End If
            End If

            ' Plain reference assignments: the snapshot points at the same child objects.
            ' Independent copies only appear once the snapshot is serialized and read back.
            xmlFastCopy.m_Comments = m_Comments
            xmlFastCopy.m_SourceObject = m_SourceObject
            xmlFastCopy.m_DestObject = m_DestObject

            MyBase.SyncronizeSerializedMembers()
        End Sub
        ''' <summary>
        ''' Reverses SyncronizeSerializedMembers. The fields are taken from the snapshot first,
        ''' because the child dispatch below has to test the restored objects and not the
        ''' constructor placeholders.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()

            ' Dereferences xmlFastCopy without a check, so the snapshot must be present. The
            ' binary constructor can set it to Nothing when its entry could not be read.
            m_Comments = xmlFastCopy.m_Comments
            m_SourceObject = xmlFastCopy.m_SourceObject
            m_DestObject = xmlFastCopy.m_DestObject

            ' The base class initializes before the children, so the container-level state exists
            ' when each child restores itself.
            MyBase.InitializeSerializedMembers()
            ' Initialize the public memebers of our inherited classes here
            If Not m_SourceObject Is Nothing Then
                If TypeOf m_SourceObject Is ODBCCRObjectIcon Then
                    CType(m_SourceObject, ODBCCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is OLEDBCRObjectIcon Then
                    CType(m_SourceObject, OLEDBCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is ExcelCRObjectIcon Then
                    CType(m_SourceObject, ExcelCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is AccessCRObjectIcon Then
                    CType(m_SourceObject, AccessCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is PROVCRObjectIcon Then
                    CType(m_SourceObject, PROVCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is ODPNETCRObjectIcon Then
                    CType(m_SourceObject, ODPNETCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is MSSQLCRObjectIcon Then
                    CType(m_SourceObject, MSSQLCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is MySQLCRObjectIcon Then
                    CType(m_SourceObject, MySQLCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is DB2CRObjectIcon Then
                    CType(m_SourceObject, DB2CRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is TDDNCRObjectIcon Then
                    CType(m_SourceObject, TDDNCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is BSDBCRObjectIcon Then
                    CType(m_SourceObject, BSDBCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is PGDBCRObjectIcon Then
                    CType(m_SourceObject, PGDBCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is PGCPCRObjectIcon Then
                    CType(m_SourceObject, PGCPCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_SourceObject Is TextCRObjectIcon Then
                    CType(m_SourceObject, TextCRObjectIcon).InitializeSerializedMembers()
                End If
            End If

            If Not m_DestObject Is Nothing Then
                If TypeOf m_DestObject Is ODBCCRObjectIcon Then
                    CType(m_DestObject, ODBCCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is OLEDBCRObjectIcon Then
                    CType(m_DestObject, OLEDBCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is ExcelCRObjectIcon Then
                    CType(m_DestObject, ExcelCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is AccessCRObjectIcon Then
                    CType(m_DestObject, AccessCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is PROVCRObjectIcon Then
                    CType(m_DestObject, PROVCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is ODPNETCRObjectIcon Then
                    CType(m_DestObject, ODPNETCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is MSSQLCRObjectIcon Then
                    CType(m_DestObject, MSSQLCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is MySQLCRObjectIcon Then
                    CType(m_DestObject, MySQLCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is DB2CRObjectIcon Then
                    CType(m_DestObject, DB2CRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is TDDNCRObjectIcon Then
                    CType(m_DestObject, TDDNCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is BSDBCRObjectIcon Then
                    CType(m_DestObject, BSDBCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is PGDBCRObjectIcon Then
                    CType(m_DestObject, PGDBCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is PGCPCRObjectIcon Then
                    CType(m_DestObject, PGCPCRObjectIcon).InitializeSerializedMembers()
                ElseIf TypeOf m_DestObject Is TextCRObjectIcon Then
                    CType(m_DestObject, TextCRObjectIcon).InitializeSerializedMembers()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Modal: ShowDialog blocks until the wizard closes, and its result is ignored. The wizard
        ''' gets this icon, so any changes it makes go through the properties below.
        ''' </summary>
        Private Sub FastCopyCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
            Dim oWizard As FastCopyWizard

            oWizard = New FastCopyWizard(Me)
            oWizard.ShowDialog()
        End Sub
        ''' <summary>
        ''' Read-only. It changes only through the designer constructor or SetExternalMembers, and
        ''' it is not saved by either serialization path.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection

            Get
                Return MyConnection
            End Get

        End Property
        ''' <summary>
        ''' Read-only, with the same source and lifetime as Connection.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property WaitTime() As Integer

            Get
                Return ServerWaitTime
            End Get
        End Property

        ''' <summary>
        ''' A grid entry that hosts the wizard editor rather than holding data. Any text written
        ''' here still marks the document changed, but it is not serialized.
        ''' </summary>
        <System.ComponentModel.Category("Data Settings")>
        <System.ComponentModel.Description("Wizard to help you walk through the process of copying data from source to destination")>
        <System.Xml.Serialization.XmlIgnore()>
        <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)>
        <System.ComponentModel.NotifyParentProperty(True)>
        <System.ComponentModel.Editor(GetType(UITypeFastCopyWizard), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property Wizard() As String
            Get
                Return m_WizardText
            End Get
            Set(ByVal Value As String)
                m_WizardText = Value
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' Hidden and XmlIgnore. The value reaches storage only through the snapshot, and assigning
        ''' it marks the document changed.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property SourceObject() As CRObjectIcon
            Get
                Return m_SourceObject
            End Get
            Set(ByVal Value As CRObjectIcon)
                m_SourceObject = Value
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' Mirrors SourceObject for the destination side.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property DestinationObject() As CRObjectIcon
            Get
                Return m_DestObject
            End Get
            Set(ByVal Value As CRObjectIcon)
                m_DestObject = Value
                SetDocChanged(True)
            End Set
        End Property
#End Region

    End Class

    ''' <summary>
    ''' Serialization carrier for the copy icon. Public fields serve the XmlSerializer, and the
    ''' ISerializable members serve the binary path under the same three names.
    ''' </summary>
    <System.Serializable()>
    Public Class xmlFastCopyCRObject : Implements ISerializable

        Public m_Comments As String
        Public m_SourceObject As CRObjectIcon
        Public m_DestObject As CRObjectIcon
        ''' <summary>
        ''' Leaves all three fields Nothing. The XmlSerializer needs this public parameterless
        ''' constructor to create the carrier.
        ''' </summary>
        Public Sub New()
            Return
        End Sub

        ''' <summary>
        ''' Each entry is read in its own Try, so a missing or unreadable entry resets only that
        ''' field: the icons to Nothing and the comments to an empty string.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_SourceObject = info.GetValue("m_SourceObject", GetType(CRObjectIcon))
            Catch ex As Exception
                m_SourceObject = Nothing
            End Try
            Try
                m_DestObject = info.GetValue("m_DestObject", GetType(CRObjectIcon))
            Catch ex As Exception
                m_DestObject = Nothing
            End Try
            Try
                m_Comments = info.GetValue("m_Comments", GetType(String))
            Catch ex As Exception
                m_Comments = ""
            End Try
        End Sub
        ''' <summary>
        ''' Key names must match the reads in the constructor above. A renamed key would make that
        ''' field come back as its fallback value.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_SourceObject", m_SourceObject)
            info.AddValue("m_DestObject", m_DestObject)
            info.AddValue("m_Comments", m_Comments)
        End Sub
    End Class
End Namespace
