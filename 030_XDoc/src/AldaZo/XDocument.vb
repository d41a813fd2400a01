' Holds one editable design document: collections of object icons, connections and sticky notes,
' plus code sections, watermark, icon, grid and server settings, and links to the hosting control,
' properties form and server connection. Two ordinary constructors fill every setting with a
' default and create empty collections. A third constructor rebuilds an instance during
' serialization. That path, together with GetObjectData, carries only xmlCRDesign. Every
' constructor then reads the column-layout double-click option from the configuration file.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Security.Policy
Imports System.Data

Namespace AldaZo
<System.Serializable()> _
Partial Public Class XDocument
    Implements ISerializable

#Region "Private Variables"

    ' Private member variables
    Private m_CRObjectArray As CRCollectionCRObjectIcon

    Private m_ConnectionArray As CRCollectionConnections

    Private m_StickyNoteArray As CRCollectionStickyNotes

    Private m_StickyNoteDefs As StickyNoteDefinitionCollection

    ''' <summary>
    ''' Both ordinary constructors reset this to zero. The deserialization constructor leaves it at
    ''' the Long default, which is also zero.
    ''' </summary>
    Private CRObjectKeyIndex As Long ' Numeric Index to appl key value to each object in the array

    Private m_FileName As String ' Design file name 

    Private m_DesignName As String  'Name that shows up on the tab

    Private m_AppDomain As String 'AppDomain used to run the design

    Private m_SmallLargeIconFlag As IconSize ' Small Large Icon Value

    Private m_GridSize As Integer ' Grid Size

    Private m_LineButtonStatus As Boolean ' Status of the Line Button

    Private m_ServerWaitTime As Integer ' Waittime for the server

    Private m_GlobalNewCode As String ' New code at the top of cr_init
    Private m_GlobalVarCode As String  'Global Variable Code located under cr_constants

    Private m_PreJobCode As String
    Private m_PostJobCode As String

    Private m_WatermarkText As String
    Private m_WatermarkSize As Integer
    Private m_WatermarkColor As Color

    Private m_JobType As JobTypes

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_AdditionalIncludes As String

    'Used for Low Level Code Generation
    <System.Xml.Serialization.XmlIgnore()> _
    Public BufferGraphics As Graphics
    ''' <summary>
    ''' XmlIgnore keeps these public drawing buffers out of XML serialization. No constructor here
    ''' creates them.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public BufferBitmap As Bitmap

    'Server Metadata Capability
    <System.Xml.Serialization.XmlIgnore()> _
    Public HasMetadataCapability As Boolean
    <System.Xml.Serialization.XmlIgnore()> _
    Public HasBatchSQLCapability As Boolean

    ''' <summary>
    ''' The field is public and excluded from XML. Both ordinary constructors set it to True, so a
    ''' new document starts out marked as changed.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public m_DocChanged As Boolean

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_CurrentSAPLicense As String

    Private m_Container As UserControl

    Private m_Properties As Form

    ''' <summary>
    ''' WithEvents lets Handles clauses receive events from whichever icon is currently assigned.
    ''' Assigning another icon detaches handlers from the previous one.
    ''' </summary>
    Private WithEvents m_CRObjectIcon As CRObjectIcon

    Private m_PropertyForm As PropertyForm

    Private m_PtrConn As PelreTo.PririRia.SmartConnection

    Private m_Parameters As String

    Private m_ParamCollection As LanraTor.LanraTor.CRParametersCollection

    Private m_AutoLogPurge As Long

    Private m_RunServerStats As Boolean

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_InRename As Boolean

    <System.Xml.Serialization.XmlIgnore()> _
    Public DblClickObjectOpensColumnLayout As Boolean

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_CurAppDomains As LanraTor.LanraTor.CRApplicationDomain()

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_CurrentRoles As ArrayList

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_CurrentDBBuilderLocation As String

    <System.Xml.Serialization.XmlIgnore()> _
    Private m_CurrentDBWatermarkLocation As String

    <System.Xml.Serialization.XmlIgnore()> _
    Public CurrentUserName As String

    ''' <summary>
    ''' GetObjectData writes only this member, and the deserialization constructor reads only this
    ''' member back.
    ''' </summary>
    Public xmlCRDesign As xmlPelroDorDesign

#End Region

#Region "Events"
    'Event to call when a connection object is attached to a CRObject
    Public Event ConnectorAttached As ConnectorAttachedEventHandler

    Public Event Invalidate As InvalidateEventHandler

    Public Event RefreshProperties As RefreshPropertiesEventHandler

    Public Event CodeStoreClicked As CodeStoreClickedEventHandler

    Public Event RepaintObjects As RepaintObjectsEventHandler

    Public Event OpenDesignEvent As OpenDesignEventEventHandler
#End Region

#Region "Constructors/Destructors"

    ''' <summary>
    ''' This constructor does not assign m_DesignName, m_AppDomain or m_Parameters, so they stay
    ''' Nothing. The parameterless constructor sets them to text values instead.
    ''' </summary>
    Public Sub New(ByVal sFileName As String, ByRef pContainer As UserControl, ByRef Properties As Form, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal UserRoles As ArrayList _
        )

        CRObjectKeyIndex = 0
        m_FileName = sFileName
        m_Container = pContainer
        m_PtrConn = ptrConn
        m_Properties = Properties
        m_ServerWaitTime = WaitTime
        m_SmallLargeIconFlag = IconSize.SmallIcons
        m_DocChanged = True
        m_AutoLogPurge = 500
        m_RunServerStats = False

        ' The roles list is stored by reference, not copied.
        m_CurrentRoles = UserRoles

        m_InRename = False

        'Code Sections
        m_GlobalNewCode = ""
        m_GlobalVarCode = ""
        m_PreJobCode = ""
        m_PostJobCode = ""

        m_CurrentDBBuilderLocation = ""
        m_CurrentDBWatermarkLocation = ""

        'Assume those Capabilities Exist
        HasMetadataCapability = True
        HasBatchSQLCapability = True

        m_JobType = JobTypes.ETLJob

        m_CurrentSAPLicense = ""
        m_WatermarkColor = Color.LightGray
        m_WatermarkSize = 20
        m_WatermarkText = ""

        ' The object and connection collections are assigned through CRObjectArray and
        ' ConnectionArray. The sticky-note collections are written straight to their fields.
        CRObjectArray = New CRCollectionCRObjectIcon
        ConnectionArray = New CRCollectionConnections
        m_StickyNoteArray = New CRCollectionStickyNotes
        m_StickyNoteDefs = New StickyNoteDefinitionCollection

        xmlCRDesign = New xmlPelroDorDesign

        m_AdditionalIncludes = ""
        Dim cfg As New BradaVex.CR.CRConfigFile
        ' If reading the setting throws, the exception is swallowed and
        ' DblClickObjectOpensColumnLayout keeps its Boolean default of False. Finally still calls
        ' Cleanup.
        Try
            Me.DblClickObjectOpensColumnLayout = cfg.ConfigSettings.ObjectDblClickOpensColumnLayout
        Catch ex As Exception
        Finally
            cfg.Cleanup()
            cfg = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' This constructor sets the same defaults as the full one but with no container, properties
    ''' form or connection. File name, design name and AppDomain become empty strings.
    ''' </summary>
    Public Sub New()
        CRObjectKeyIndex = 0
        m_FileName = ""
        m_Container = Nothing
        m_PtrConn = Nothing
        m_Properties = Nothing
        m_ServerWaitTime = 0
        m_SmallLargeIconFlag = IconSize.SmallIcons
        m_DesignName = ""
        m_AppDomain = ""
        m_DocChanged = True
        m_AdditionalIncludes = ""
        ' The parameters text starts as the literal "Parameters ..." rather than an empty string.
        m_Parameters = "Parameters ..."
        m_AutoLogPurge = 500
        m_RunServerStats = False
        m_CurrentRoles = Nothing
        m_InRename = False
        m_GlobalNewCode = ""
        m_GlobalVarCode = ""
        m_PreJobCode = ""
        m_PostJobCode = ""
        m_CurrentDBBuilderLocation = ""
        m_CurrentDBWatermarkLocation = ""

        'Assume those Capabilities Exist
        HasMetadataCapability = True
        HasBatchSQLCapability = True

        m_JobType = JobTypes.ETLJob

        m_CurrentSAPLicense = ""
        m_WatermarkColor = Color.LightGray
        m_WatermarkSize = 20
        m_WatermarkText = ""

        CRObjectArray = New CRCollectionCRObjectIcon
        ConnectionArray = New CRCollectionConnections
        m_StickyNoteArray = New CRCollectionStickyNotes
        m_StickyNoteDefs = New StickyNoteDefinitionCollection

        xmlCRDesign = New xmlPelroDorDesign

        Dim cfg As New BradaVex.CR.CRConfigFile
        Try
            Me.DblClickObjectOpensColumnLayout = cfg.ConfigSettings.ObjectDblClickOpensColumnLayout
        Catch ex As Exception
        Finally
            cfg.Cleanup()
            cfg = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only xmlCRDesign and the column-layout flag are restored here. Collections, strings and
    ''' settings keep their type defaults: Nothing, zero or False.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            ' If the "xmlCRDesign" entry is missing or cannot be converted, the exception is
            ' caught and xmlCRDesign becomes Nothing. Callers must handle a Nothing design after
            ' deserialization.
            xmlCRDesign = CType(info.GetValue("xmlCRDesign", GetType(xmlPelroDorDesign)), xmlPelroDorDesign)
        Catch ex As Exception
            xmlCRDesign = Nothing
        End Try

        Dim cfg As New BradaVex.CR.CRConfigFile
        Try
            Me.DblClickObjectOpensColumnLayout = cfg.ConfigSettings.ObjectDblClickOpensColumnLayout
        Catch ex As Exception
        Finally
            cfg.Cleanup()
            cfg = Nothing
        End Try
    End Sub

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Writes one entry named "xmlCRDesign", which matches the key read by the deserialization
    ''' constructor. Renaming either side breaks the round trip.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("xmlCRDesign", xmlCRDesign)
    End Sub

#End Region

End Class

End Namespace
