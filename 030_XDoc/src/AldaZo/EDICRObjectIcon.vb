' Holds the settings of one EDI conversion icon: the schema, the EDI input and text output paths,
' and the line-end and delimiter choices for both files. Each setting lives in a private field and
' is exposed through a property in the property grid; the browsable setters mark the owning
' document changed. For persistence, SyncronizeSerializedMembers copies the fields into a
' companion xmlEDICRObjectIcon before saving, and InitializeSerializedMembers copies them back
' after loading. Clone and binary serialization both carry the state through that companion.
' ValidateObject gathers problems into a list, and the F4, select and double-click events open the
' properties window beside the container.
Imports System.Collections
Imports System.ComponentModel
Imports PelreTo
Imports System.Reflection
Imports System.Runtime.Serialization
Imports XDoc.AldaZo.XDocument
Imports System.Windows.Forms
Imports CRFs.CRStructure
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic

Namespace AldaZo

<Serializable()> Public Class EDICRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

#Region "Class variables"

    '* This serialization of object is made to solve the referance problem by
    '* directly setting the serialized objects into their referances.
    <XmlIgnore()> Public MyConnection As PelreTo.PririRia.SmartConnection

    ''' <summary>
    ''' These three paths are copied to and from the companion fields of the same names, and
    ''' ValidateObject treats each one as required.
    ''' </summary>
    Private m_EDISchemaPath As String
    Private m_EDIFilePath As String
    Private m_TextOutputPath As String

    Private m_EDIEOLMarker As EDIEOLMarkers
    ''' <summary>
    ''' This is a character code that is used only when the EDI line end is Other. The constructors
    ''' and Initialize start it at 0.
    ''' </summary>
    Private m_EDIEOLMarkerOther As Integer

    Private m_EDIDelimiterType As EDIDelimiterTypes
    ''' <summary>
    ''' This is the element delimiter's character code, used when EDIDelimiterType is Other; it
    ''' starts at 0.
    ''' </summary>
    Private m_EDIDelimiterTypeOther As Integer

    Private m_TextDelimiterType As TextDelimiterTypes
    ''' <summary>
    ''' This is the field delimiter's character code for the text output. ValidateObject reports an
    ''' error when the type is Other and this is 0.
    ''' </summary>
    Private m_TextDelimiterTypeOther As Integer

    Private m_TextEOLMarker As TextEOLMarkers

    Private m_FirstTenRecords As Array  '* Array of strings, each strings contains one line from the text file

    '* Specifies a wait time in order for the server to finish
    '* reporting without network break out, thus affecting a pipeline task accepted
    '* status
    Private m_ServerWaitTime As Integer

    ''' <summary>
    ''' These two paths are hidden from the property grid, and setting them does not mark the
    ''' document changed; they persist only through the companion.
    ''' </summary>
    Private m_LocalTestingEDIFile As String
    Private m_LocalTestingTextFile As String

    'public storage for the serialization object
    Public xmlEDICRObject As xmlEDICRObjectIcon

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' The enum values go into saved data as numbers, so reordering the members would change what
    ''' existing files mean.
    ''' </summary>
    Public Enum EDIEOLMarkers
        DOS
        UNIX
        Other
    End Enum

    ''' <summary>
    ''' Star is declared after Other, so Other is 3 and Star is 4. Initialize and the companion both
    ''' use Star as the default.
    ''' </summary>
    Public Enum EDIDelimiterTypes
        Tab
        Space
        Comma
        Other
        Star
    End Enum

    ''' <summary>
    ''' This enum has a single member, and the Action property always returns it.
    ''' </summary>
    Public Enum EDIActions
        InsertOnly
    End Enum

    ''' <summary>
    ''' Other here pairs with m_TextDelimiterTypeOther, which must then be non-zero to pass
    ''' ValidateObject.
    ''' </summary>
    Public Enum TextDelimiterTypes
        Tab
        Space
        Comma
        Other
    End Enum

    Public Enum TextEOLMarkers
        DOS
        UNIX
    End Enum

#End Region

#Region "Constructors"
    '
    '* Added for easier constructor and for differed serialization
    '
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        ' Initialize does not touch the connection or the wait time, so the values set just before
        ' it stay as given.
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
        Call Initialize()
    End Sub

    ''''*******************************************************************
    '''' <summary>Public constructor</summary>
    ''''*******************************************************************
    Public Sub New()
        ' XmlSerializer needs a public parameterless constructor to rebuild a copy in Clone; this
        ' one leaves no connection and a wait time of 0.
        MyBase.New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        Call Initialize()
    End Sub

    'deserialize the object here
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            ' If reading the companion fails for any reason, the field is left as Nothing. This
            ' constructor does not copy the companion's values into the private fields itself.
            xmlEDICRObject = CType(info.GetValue("xmlEDICRObject", GetType(xmlEDICRObjectIcon)), xmlEDICRObjectIcon)
            'just incase we had a null pointer issue with the Field datatype.
        Catch ex As Exception
            xmlEDICRObject = Nothing
        End Try
        'deserialize the class again
        Deserialize(info, context)
    End Sub

    'serialize the object here.  Place all objects you want serialized in the xmlEDICRObjectIcon class.
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' The key must match the one read in the deserialization constructor. The companion holds
        ' only what the last SyncronizeSerializedMembers call copied into it, so that call should
        ' come first.
        info.AddValue("xmlEDICRObject", xmlEDICRObject)
        Serialize(info, context)
    End Sub


#End Region

#Region "Initialization"

    ''' <summary>
    ''' This overload first runs the base overload with the image lists, then attaches the
    ''' connection and wait time. It overwrites any wait time that came back from the companion.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
    End Sub

    'serialization function
    Public Overrides Sub SyncronizeSerializedMembers()

        ' Every setting is copied into the companion before the base class syncs its own members.
        ' A field added to this class needs a line here, a line in InitializeSerializedMembers and
        ' keys in the companion.
        xmlEDICRObject.m_EDISchemaPath = m_EDISchemaPath
        xmlEDICRObject.m_EDIFilePath = m_EDIFilePath
        xmlEDICRObject.m_TextOutputPath = m_TextOutputPath

        xmlEDICRObject.m_EDIEOLMarker = m_EDIEOLMarker
        xmlEDICRObject.m_EDIEOLMarkerOther = m_EDIEOLMarkerOther
        xmlEDICRObject.m_EDIDelimiterType = m_EDIDelimiterType
        xmlEDICRObject.m_EDIDelimiterTypeOther = m_EDIDelimiterTypeOther

        xmlEDICRObject.m_TextEOLMarker = m_TextEOLMarker
        xmlEDICRObject.m_TextDelimiterType = m_TextDelimiterType
        xmlEDICRObject.m_TextDelimiterTypeOther = m_TextDelimiterTypeOther
        xmlEDICRObject.m_ServerWaitTime = m_ServerWaitTime

        xmlEDICRObject.m_LocalTestingEDIFile = m_LocalTestingEDIFile
        xmlEDICRObject.m_LocalTestingTextFile = m_LocalTestingTextFile

        MyBase.SyncronizeSerializedMembers()

    End Sub
    'initialize seriliazed class members here
    Public Overrides Sub InitializeSerializedMembers()

        ' This is the exact reverse of SyncronizeSerializedMembers. It reads from the companion,
        ' so the companion must already be filled by deserialization or by Clone.
        m_EDISchemaPath = xmlEDICRObject.m_EDISchemaPath
        m_EDIFilePath = xmlEDICRObject.m_EDIFilePath
        m_TextOutputPath = xmlEDICRObject.m_TextOutputPath

        m_EDIEOLMarker = xmlEDICRObject.m_EDIEOLMarker
        m_EDIEOLMarkerOther = xmlEDICRObject.m_EDIEOLMarkerOther
        m_EDIDelimiterType = xmlEDICRObject.m_EDIDelimiterType
        m_EDIDelimiterTypeOther = xmlEDICRObject.m_EDIDelimiterTypeOther
        m_TextEOLMarker = xmlEDICRObject.m_TextEOLMarker
        m_TextDelimiterType = xmlEDICRObject.m_TextDelimiterType
        m_TextDelimiterTypeOther = xmlEDICRObject.m_TextDelimiterTypeOther

        m_ServerWaitTime = xmlEDICRObject.m_ServerWaitTime

        m_LocalTestingEDIFile = xmlEDICRObject.m_LocalTestingEDIFile
        m_LocalTestingTextFile = xmlEDICRObject.m_LocalTestingTextFile

        MyBase.InitializeSerializedMembers()

    End Sub


    ''' <summary>
    ''' Only the two non-serialization constructors run this. It sets the defaults, creates an empty
    ''' companion and wires the F4 and selection events.
    ''' </summary>
    Private Sub Initialize()

        'initialize state vraiables
        m_EDIEOLMarker = EDIEOLMarkers.DOS
        m_EDIEOLMarkerOther = 0
        m_EDIDelimiterType = EDIDelimiterTypes.Star
        m_EDIDelimiterTypeOther = 0
        m_TextEOLMarker = TextEOLMarkers.DOS
        m_TextDelimiterType = TextDelimiterTypes.Comma
        m_TextDelimiterTypeOther = 0

        ' The paths start as empty strings rather than Nothing, so ValidateObject takes its Trim
        ' branch and reports them as empty.
        m_EDISchemaPath = ""
        m_EDIFilePath = ""
        m_TextOutputPath = ""

        m_LocalTestingEDIFile = ""
        m_LocalTestingTextFile = ""

        'initialize serialization object
        xmlEDICRObject = New xmlEDICRObjectIcon

        ' AddHandler runs once for each construction. Calling Initialize again would attach the
        ' handlers a second time.
        AddHandler CRObjectF4, AddressOf EDICRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf EDICRObjectIcon_Selected

    End Sub

#End Region

#Region "Methods"

    'Just do the same the EKP does
    Public Sub SyncronizeFileStructure(ByVal NewFs As Object)

        ' A Nothing argument leaves ColumnLayout as it was. Any other argument is cast to
        ' CRFileStructure, so a value of another type raises InvalidCastException at the cast.
        If TypeOf NewFs Is Object Then

            ColumnLayout = CType(NewFs, CRFs.CRStructure.CRFileStructure)

        ElseIf TypeOf NewFs Is CRFs.CRStructure.CRFileStructure Then

            ColumnLayout = CType(NewFs, CRFs.CRStructure.CRFileStructure)

        End If

    End Sub
    Public Function Clone() As EDICRObjectIcon
        Try

            ' Every settings property is XmlIgnore, so the XML round trip carries the settings
            ' only through the public xmlEDICRObject field. That is why the sync runs before
            ' serializing and InitializeSerializedMembers runs on the new copy afterwards.
            Dim ser As New XmlSerializer(GetType(EDICRObjectIcon))

            Dim m As New IO.MemoryStream

            SyncronizeSerializedMembers()
            ser.Serialize(m, Me)

            ' The stream has to be rewound to the start, or Deserialize would read from the end of
            ' the data just written.
            m.Seek(0, IO.SeekOrigin.Begin)

            Clone = CType(ser.Deserialize(m), EDICRObjectIcon)
            Clone.InitializeSerializedMembers()

        Catch ex As Exception

            Throw ex

        End Try
    End Function
#End Region

#Region "PreTasking functions"

    Public Sub InitCacheProperties()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and all of them are evaluated, so one call can report
    ''' several problems. For example, an object with a name and alias but no columns and blank
    ''' paths yields one Warning followed by three Errors. The only check reported as a Warning is
    ''' the one for missing columns.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim ptrArrayList As New ArrayList
        Dim ptrWarningClass As ValidationWarningClass

        '*--- Make sure EDICRObjectIcon has (at least) one column in its FileStructure ---*
        If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then

            ptrWarningClass = New ValidationWarningClass
            ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Warning
            ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
            ptrWarningClass.ObjectType = "EDI"
            ptrWarningClass.Comment = "No columns are defined for this object in the ColumnLayout property"
            ptrArrayList.Add(ptrWarningClass)

        End If

        '*--- Make sure the EDICRObjectIcon.Alias property is not null ---*
        If ([Alias].Trim = "") Then

            ptrWarningClass = New ValidationWarningClass
            ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
            ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
            ptrWarningClass.ObjectType = "EDI"
            ptrWarningClass.Comment = "Alias cannot be null"
            ptrArrayList.Add(ptrWarningClass)

        End If

        '*--- Make sure Name is not null ---*
        If (Name.Trim = "") Then

            ptrWarningClass = New ValidationWarningClass
            ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
            ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
            ptrWarningClass.ObjectType = "EDI"
            ptrWarningClass.Comment = "Object Name property cannot be null"
            ptrArrayList.Add(ptrWarningClass)

        End If

        '*--- If m_TextDelimiterType=Other, make sure TextDelimiterTypeOther has been specified ---*
        If m_TextDelimiterType = TextDelimiterTypes.Other Then
            ' A code of 0 counts as not specified. The EDI side's Other codes are not checked
            ' here.
            If m_TextDelimiterTypeOther = 0 Then

                ptrWarningClass = New ValidationWarningClass
                ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
                ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
                ptrWarningClass.ObjectType = "EDI"
                ptrWarningClass.Comment = "TextDelimiterType is Other, but TextDelimiterTypeOther is 0, please specify an Ascii value"
                ptrArrayList.Add(ptrWarningClass)

            End If
        End If

        '*--- Make sure Text properties are not null ---*
        If m_EDIFilePath IsNot Nothing Then
            If (m_EDIFilePath.Trim = "") Then

                ptrWarningClass = New ValidationWarningClass
                ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
                ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
                ptrWarningClass.ObjectType = "EDI"
                ptrWarningClass.Comment = "EDIFilePath property cannot be null"
                ptrArrayList.Add(ptrWarningClass)
            End If
        Else
            ptrWarningClass = New ValidationWarningClass
            ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
            ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
            ptrWarningClass.ObjectType = "EDI"
            ptrWarningClass.Comment = "EDIFilePath property cannot be null"
            ptrArrayList.Add(ptrWarningClass)
        End If
        '
        If m_TextOutputPath IsNot Nothing Then
            If (m_TextOutputPath.Trim = "") Then
                ptrWarningClass = New ValidationWarningClass
                ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
                ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
                ptrWarningClass.ObjectType = "EDI"
                ptrWarningClass.Comment = "TextOutputPath property cannot be null"
                ptrArrayList.Add(ptrWarningClass)
            End If
        Else
            ptrWarningClass = New ValidationWarningClass
            ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
            ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
            ptrWarningClass.ObjectType = "EDI"
            ptrWarningClass.Comment = "TextOutputPath property cannot be null"
            ptrArrayList.Add(ptrWarningClass)
        End If
        '
        If m_EDISchemaPath IsNot Nothing Then
            If (m_EDISchemaPath.Trim = "") Then
                ptrWarningClass = New ValidationWarningClass
                ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
                ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
                ptrWarningClass.ObjectType = "EDI"
                ptrWarningClass.Comment = "EDISchemaPath property cannot be null, you must specify a Path location"
                ptrArrayList.Add(ptrWarningClass)
            End If
        Else
            ptrWarningClass = New ValidationWarningClass
            ptrWarningClass.WarningType = ValidationWarningClass.WarningTypes.Error
            ptrWarningClass.ObjectName = Name + " (" + [Alias] + ")"
            ptrWarningClass.ObjectType = "EDI"
            ptrWarningClass.Comment = "EDISchemaPath property cannot be null, you must specify a Path location"
            ptrArrayList.Add(ptrWarningClass)
        End If

        ' When nothing is found the result is Nothing instead of an empty list, so callers must
        ' test for Nothing before reading Count.
        If ptrArrayList.Count = 0 Then ptrArrayList = Nothing

        Return ptrArrayList
    End Function

    ''' <summary>
    ''' The result is just the text output path, with Nothing turned into an empty string.
    ''' </summary>
    Public Function BuildConnectString() As String
        'create a string based on bits of information
        If m_TextOutputPath Is Nothing Then
            Return ""
        Else
            Return Me.m_TextOutputPath
        End If
    End Function

    ''' <summary>
    ''' The window position comes from the container: for example, Left 30 and Width 270 give
    ''' LeftPos 100, and Top 20 and Height 480 give TopPos 100. CInt rounds halves to the nearest
    ''' even number. Any exception from this is swallowed.
    ''' </summary>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange

        Dim LeftPos As Integer
        Dim TopPos As Integer
        Try
            If Container IsNot Nothing Then
                LeftPos = CInt((Container.Left + Container.Width) / 3)
                TopPos = CInt((Container.Top + Container.Height) / 5)
                XDocument.ShowProperties(False, Me, Name, LeftPos, TopPos)
            End If

        Catch ex As Exception

            'Do nothing...

        End Try

    End Sub

    'when F4 is pressed..
    Private Sub EDICRObjectIcon_F4()
        Dim LeftPos As Integer
        Dim TopPos As Integer
        ' This uses the same position formula as FileStructureChanged, but passes True to
        ' ShowProperties where the selection handler passes False.
        LeftPos = CInt((Container.Left + Container.Width) / 3)
        TopPos = CInt((Container.Top + Container.Height) / 5)
        Me.XDocument.ShowProperties(True, Me, Name, LeftPos, TopPos)
    End Sub

    'when object is selected ..
    Private Sub EDICRObjectIcon_Selected()
        Dim LeftPos As Integer
        Dim TopPos As Integer
        LeftPos = CInt((Container.Left + Container.Width) / 3)
        TopPos = CInt((Container.Top + Container.Height) / 5)
        Me.XDocument.ShowProperties(False, Me, Name, LeftPos, TopPos)
    End Sub
    ''' <summary>
    ''' A double click takes the same path as pressing F4.
    ''' </summary>
    Private Sub EDICRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick

        Call EDICRObjectIcon_F4()

    End Sub

#End Region

#Region "Properties"

    <Browsable(False), XmlIgnore()> Public ReadOnly Property Action() As EDIActions
        Get
            Return EDIActions.InsertOnly
        End Get
    End Property
    ''' <summary>
    ''' The setter does not mark the document changed. The value is still saved through the
    ''' companion.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property ServerWaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal value As Integer)
            m_ServerWaitTime = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns a fixed label for the grid cell. The setter ignores the value it receives
    ''' and only marks the document changed; the attached editor type supplies the actual tool.
    ''' </summary>
    <XmlIgnore(), Category("Data Settings"), Description("EDI Wizard tool"), _
    Editor(GetType(UITypeEDIWizard), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property EDIWizard() As String
        Get
            Return "Click here...  >> "
        End Get
        Set(ByVal value As String)
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), Description("The full path to the output text file"), _
    Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextOutputPath() As String
        Get
            Return m_TextOutputPath
        End Get
        Set(ByVal Value As String)
            m_TextOutputPath = Value
            SetDocChanged(True)
        End Set
    End Property

    <Editor(GetType(UITypeSelectEDISchema), GetType(System.Drawing.Design.UITypeEditor)), _
        XmlIgnore(), NotifyParentProperty(True), RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
        Category("Data Settings"), Description("The full path to the EDI Schema file")> _
    Public Property EDISchema() As String
        Get
            Return m_EDISchemaPath
        End Get
        Set(ByVal Value As String)
            m_EDISchemaPath = Value
            SetDocChanged(True)
        End Set
    End Property


    <XmlIgnore(), Category("Data Settings"), Description("The full path to the EDI file"), _
    Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property EDIFilePath() As String
        Get
            Return m_EDIFilePath
        End Get
        Set(ByVal Value As String)
            m_EDIFilePath = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), _
     Description("Defines whether the text file contains DOS or UNIX End-of-file characters")> _
     Public Property EDIEOLMarker() As EDIEOLMarkers
        Get
            Return m_EDIEOLMarker
        End Get
        Set(ByVal Value As EDIEOLMarkers)
            m_EDIEOLMarker = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), _
     Description("Numeric Character code of the character that delimits the lines (if EDIEOLMarker is Other): for instance character 126 is the ~ character")> _
     Public Property EDIEOLMarkerOther() As Integer
        Get
            Return m_EDIEOLMarkerOther
        End Get
        Set(ByVal Value As Integer)
            If IsNumeric(Value) Then
                m_EDIEOLMarkerOther = Value
                SetDocChanged(True)
            End If
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), _
    Description("Sets the delimiter character of the EDI file")> _
    Public Property EDIDelimiterType() As EDIDelimiterTypes
        Get
            Return m_EDIDelimiterType
        End Get
        Set(ByVal Value As EDIDelimiterTypes)
            m_EDIDelimiterType = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), _
     Description("Numeric Character code of the character that delimits the elements (if DelimiterType is Other) in the EDI File")> _
     Public Property EDIDelimiterTypeOther() As Integer
        Get
            Return m_EDIDelimiterTypeOther
        End Get
        Set(ByVal Value As Integer)
            If IsNumeric(Value) Then
                m_EDIDelimiterTypeOther = Value
                SetDocChanged(True)
            End If
        End Set
    End Property
    <XmlIgnore(), Category("Data Settings"), _
     Description("Defines whether the text file will be written with DOS or UNIX End-of-line characters")> _
     Public Property TextEOLMarker() As TextEOLMarkers
        Get
            Return m_TextEOLMarker
        End Get
        Set(ByVal Value As TextEOLMarkers)
            m_TextEOLMarker = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), _
     Description("Sets the delimiter character of the file")> _
    Public Property TextDelimiterType() As TextDelimiterTypes
        Get
            Return m_TextDelimiterType
        End Get
        Set(ByVal Value As TextDelimiterTypes)
            m_TextDelimiterType = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Category("Data Settings"), _
     Description("Numeric Character code of the character that delimits the fields (if DelimiterType is Other) for instance character 9 is the <tab> character")> _
     Public Property TextDelimiterTypeOther() As Integer
        Get
            Return m_TextDelimiterTypeOther
        End Get
        Set(ByVal Value As Integer)
            If IsNumeric(Value) Then
                m_TextDelimiterTypeOther = Value
                SetDocChanged(True)
            End If
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property LocalTestingEDIFile() As String
        Get
            Return m_LocalTestingEDIFile
        End Get
        Set(ByVal Value As String)
            m_LocalTestingEDIFile = Value
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> Public Property LocalTestingTextFile() As String
        Get
            Return m_LocalTestingTextFile
        End Get
        Set(ByVal Value As String)
            m_LocalTestingTextFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The guard lets the setters run without error when no document is attached.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If XDocument IsNot Nothing Then XDocument.DocumentChanged = Value
    End Sub

#End Region

End Class
End Namespace
