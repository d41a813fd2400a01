' Represents a DataBeacon build step on a job design surface. It holds the builder, profile, cube,
' watermark, parameter, exclude, FTP and mail settings edited through the property grid, and turns
' them into an executable path plus an argument string. Every setter that touches a command input
' calls BuildFullCommand, so Command and CommandLineArguments stay derived, and then flags the
' owning document as changed. Nearly every property is XmlIgnore, so persisted state travels only
' through the xmlDataBeacon field: SyncronizeSerializedMembers copies the fields into it before
' saving or cloning, and InitializeSerializedMembers copies them back afterwards. Execution order
' numbers are allocated per runtime group through ExecutionOrder and reassigned when the runtime
' changes.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Namespace AldaZo
<Serializable()> _
Public Class DataBeaconCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

#Region "Class Members"
    ''' <summary>
    ''' Live connection supplied by the designer. It is excluded from XML and from the xmlDataBeacon
    ''' snapshot, so a clone or deserialized copy starts with Nothing until SetExternalMembers
    ''' restores it.
    ''' </summary>
    <XmlIgnore()> Public MyConnection As PelreTo.PririRia.SmartConnection
#End Region

#Region "Private member properties"
    ''' <summary>
    ''' Builder executable path produced by BuildFullCommand. It is empty when no builder location
    ''' is set, which ValidateObject reports as an error.
    ''' </summary>
    Private m_Command As String
    ''' <summary>
    ''' Space-joined argument string built by BuildFullCommand. It is left unchanged when the
    ''' builder location is blank.
    ''' </summary>
    Private m_CommandLineArgs As String
    Private m_Timeout As Integer
    Private m_Tail As Integer '1/27/10 - handle tail export limiting on output data
    ''' <summary>
    ''' Selects the execution-order group this step belongs to. Its enum name is the group key
    ''' passed to ExecutionOrder.
    ''' </summary>
    Private m_Runtime As DataBeaconRuntimes
    Private m_ExecutionOrder As Integer
    Private m_WaitType As DataBeaconWaitTypes
    Private m_BuilderLocation As String
    Private m_ProfileLocation As String
    Private m_WatermarkLocation As String
    Private m_AdditionalProperties As String
    ''' <summary>
    ''' Not copied into xmlDataBeacon, so it resets to 0 on clone or deserialization and must be set
    ''' again through SetExternalMembers or ServerWaitTime.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_SimpleFTP As SimpleFTPInfo
    Private m_CubeFileOutputName As String
    ''' <summary>
    ''' Labels shown in the grid for the wizard-style properties. None of these label fields is
    ''' copied into the snapshot.
    ''' </summary>
    Private m_FTPWizardText As String
    Private m_QBE As DataBeaconQBECollection
    Private m_QBEText As String
    Private m_Excludes As DataBeaconExcludeCollection
    Private m_ExcludeText As String
    Private m_MailText As String
    Private m_MailInfo As DataBeaconMailInfo
    Private m_IsStandAlone As Boolean
#End Region

#Region "XML Serialization properties"
    ''' <summary>
    ''' Sole carrier of persisted state, since nearly every property is XmlIgnore. It only reflects
    ''' current values after SyncronizeSerializedMembers has run.
    ''' </summary>
    Public xmlDataBeacon As xmlDataBeaconCRObject
    ''' <summary>
    ''' Member names matter here: ToString() of these values is used as the group key for execution
    ''' order lookups, so renaming one changes which numbers are considered taken.
    ''' </summary>
    Public Enum DataBeaconRuntimes
        BeforeJob = 0
        AfterJob = 1
        WithinSequence = 2
    End Enum
    Public Enum DataBeaconWaitTypes
        Wait = 0
        NoWait = 1
    End Enum
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Designer-time constructor. A new step starts as AfterJob and immediately takes the next free
    ''' order number in that group from the document.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        m_Command = ""
        m_CommandLineArgs = ""
        m_Timeout = 0
        m_Tail = 0
        m_Runtime = DataBeaconRuntimes.AfterJob
        'Get the next general execution order for this execution step
        Dim oExOrder As New ExecutionOrder()
        m_ExecutionOrder = oExOrder.GetNextExecutionOrder(pDoc, DataBeaconRuntimes.AfterJob.ToString())
        oExOrder = Nothing
        m_BuilderLocation = ""
        m_ProfileLocation = ""
        m_WatermarkLocation = ""
        ' Default builder switch, which appears in the arguments unless the user clears
        ' AdditionalProperties.
        m_AdditionalProperties = "-ecubeonly"
        m_SimpleFTP = New SimpleFTPInfo()
        m_CubeFileOutputName = ""
        m_FTPWizardText = "FTP Wizard..."
        m_QBEText = "Parameters..."
        m_QBE = New DataBeaconQBECollection()
        m_ExcludeText = "Excludes..."
        m_Excludes = New DataBeaconExcludeCollection()
        m_MailText = "Email..."
        m_MailInfo = New DataBeaconMailInfo()
        m_WaitType = DataBeaconWaitTypes.Wait
        m_IsStandAlone = True
        Initialize()
    End Sub

    ''' <summary>
    ''' Parameterless constructor used by XmlSerializer in Clone and by the ISerializable
    ''' constructor. The order number starts at 0 and no connection is attached, so callers restore
    ''' these afterwards.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        m_Command = ""
        m_CommandLineArgs = ""
        m_Timeout = 0
        m_Tail = 0
        m_Runtime = DataBeaconRuntimes.AfterJob
        m_ExecutionOrder = 0
        m_BuilderLocation = ""
        m_ProfileLocation = ""
        m_WatermarkLocation = ""
        m_AdditionalProperties = "-ecubeonly"
        m_SimpleFTP = New SimpleFTPInfo()
        m_CubeFileOutputName = ""
        m_FTPWizardText = "FTP Wizard..."
        m_QBEText = "Parameters..."
        m_QBE = New DataBeaconQBECollection()
        m_ExcludeText = "Excludes..."
        m_Excludes = New DataBeaconExcludeCollection()
        m_MailText = "Email..."
        m_MailInfo = New DataBeaconMailInfo()
        m_WaitType = DataBeaconWaitTypes.Wait
        m_IsStandAlone = True
        Initialize()
    End Sub

    ''' <summary>
    ''' Binary deserialization path: Me.New() builds defaults and a fresh snapshot, and then the
    ''' stored snapshot replaces it. A missing or unreadable entry leaves xmlDataBeacon as Nothing
    ''' instead of failing the whole load.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        Try
            xmlDataBeacon = CType(info.GetValue("xmlDataBeacon", GetType(xmlDataBeaconCRObject)), xmlDataBeaconCRObject)
        Catch ex As Exception
            xmlDataBeacon = Nothing
        End Try
        Deserialize(info, context)
    End Sub

    ''' <summary>
    ''' Stores xmlDataBeacon as it stands, so SyncronizeSerializedMembers has to run before
    ''' serialization for current edits to be included.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("xmlDataBeacon", xmlDataBeacon)
        Serialize(info, context)
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Runs from both constructors. It creates an empty snapshot and wires the CRObjectF4 and
    ''' CRObjectSelected events; calling it again would attach the handlers a second time.
    ''' </summary>
    Public Sub Initialize()
        xmlDataBeacon = New xmlDataBeaconCRObject()
        AddHandler CRObjectF4, AddressOf DataBeaconCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf DataBeaconCRObjectIcon_Selected
    End Sub
    Public Function GetFTPFileName() As String
        ' File names are derived from the trimmed alias, e.g. alias " Cube1 " gives
        ' "Cube1FTPFile.ftp". Two steps with the same alias would share these names.
        Return [Alias].Trim() & "FTPFile" & ".ftp"
    End Function
    Public Function GetBatchFileName() As String
        Return [Alias].Trim() & "BatchFile" & ".bat"
    End Function
    Public Function GetOutputFileName() As String
        Return [Alias].Trim() & "Output" & ".txt"
    End Function
    Public Function Clone() As DataBeaconCRObjectIcon
        Dim xmlSer As XmlSerializer
        Dim objNew As DataBeaconCRObjectIcon
        Try
            ' Deep copy by XML round trip: current values are pushed into xmlDataBeacon, the
            ' object is serialized to memory, and the stream is rewound so Deserialize reads from
            ' the start. The copy then pulls its fields back out of its own snapshot.
            xmlSer = New XmlSerializer(GetType(DataBeaconCRObjectIcon))
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

            'do some maintenance to make sure data is ok
            Me.SyncronizeSerializedMembers()

            xmlSer.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            objNew = DirectCast(xmlSer.Deserialize(ms), DataBeaconCRObjectIcon)
            ' The copy comes from the parameterless constructor, so it has no connection and a
            ' server wait time of 0 until SetExternalMembers is called.
            objNew.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try
        Return objNew
    End Function
    Public Sub InitCacheProperties()
        'Not needed - all properties are pulled directly from the member variables - always up to date
    End Sub

    ' ------------------------------------------------------------------------------
    ' ** Validate
    '
    ' Description   : Data for the current object is validated here
    ' Parameters    : Is the Validation for the output step in the system or not?  Generally
    '                 not output as related to the default validation.
    ' Returns       : An array of validation warnings, or Nothing if there are none
    ' ------------------------------------------------------------------------------
    Public Overloads Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim arr As New ArrayList()
        'Check to see if everything is set appropriately here
        If (m_Command.Trim() = "") Then
            ' Only the derived command is checked, and it is empty whenever BuilderLocation is
            ' blank.
            Dim objWarning As New ValidationWarningClass()
            objWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            objWarning.ObjectName = Name & " (" & [Alias] & ")"
            objWarning.ObjectType = "DataBeacon"
            objWarning.Comment = "Command property cannot be null"
            arr.Add(objWarning)
        End If
        ' Returning Nothing instead of an empty list means callers test for Nothing to detect an
        ' object with no warnings.
        If (arr.Count = 0) Then
            arr = Nothing
        End If
        Return arr
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Guarded because a clone or deserialized object may have no document attached yet.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If (Not XDocument Is Nothing) Then
            XDocument.DocumentChanged = Value
        End If
    End Sub

    Private Sub DataBeaconCRObjectIcon_Selected()
        ' Places the property panel relative to the container. For example, Left 100 and Width 200
        ' give X = 300 / 3 = 100, and Top 50 and Height 50 give Y = 100 / 5 = 20. CInt rounds
        ' halves to even.
        Dim LocX As Integer = CInt((Container.Left + Container.Width) / 3)
        Dim LocY As Integer = CInt((Container.Top + Container.Height) / 5)
        XDocument.ShowProperties(False, Me, Name, LocX, LocY)
    End Sub

    Private Sub DataBeaconCRObjectIcon_F4()
        Dim LocX As Integer = CInt((Container.Left + Container.Width) / 3)
        Dim LocY As Integer = CInt((Container.Top + Container.Height) / 5)
        ' Uses the same placement as selection, but passes True as the first ShowProperties
        ' argument where selection passes False.
        XDocument.ShowProperties(True, Me, Name, LocX, LocY)
    End Sub

    ''' <summary>
    ''' Rebuilds Command and CommandLineArguments from the location fields and the parameter and
    ''' exclude collections. Every setter of those inputs calls it, so apart from the constructors
    ''' and InitializeSerializedMembers it is the only writer of both values.
    ''' </summary>
    Public Sub BuildFullCommand()
        Dim Com, OutputName, Profile, Watermark, AddProps As String
        Dim qbe As DataBeaconQBE
        Dim strQBE As String
        Dim exclude As DataBeaconExclude
        Dim strExcludes As String
        If (Not m_BuilderLocation Is Nothing) Then
            ' A blank builder path clears the command and stops before the argument string is
            ' touched, so the previous arguments remain.
            If (m_BuilderLocation.Trim() = "") Then
                m_Command = ""
                Exit Sub
            Else
                Com = m_BuilderLocation.Trim()
            End If
        End If
        If (Not m_ProfileLocation Is Nothing) Then
            If (m_ProfileLocation.Trim() = "") Then
                Profile = ""
            Else
                Profile = m_ProfileLocation.Trim()
            End If
        End If
        If (Not m_CubeFileOutputName Is Nothing) Then
            If (m_CubeFileOutputName.Trim() = "") Then
                OutputName = ""
            Else
                ' Output and watermark paths get their builder switches here, e.g. cube C:\c.cb4
                ' becomes "-o C:\c.cb4".
                OutputName = "-o " & m_CubeFileOutputName.Trim()
            End If
        End If
        If (Not m_WatermarkLocation Is Nothing) Then
            If (m_WatermarkLocation.Trim() = "") Then
                Watermark = ""
            Else
                Watermark = "-w " & m_WatermarkLocation.Trim()
            End If
        End If
        If (Not m_AdditionalProperties Is Nothing) Then
            If (m_AdditionalProperties.Trim() = "") Then
                AddProps = ""
            Else
                AddProps = m_AdditionalProperties.Trim()
            End If
        End If
        If (Not m_QBE Is Nothing AndAlso m_QBE.QBECount > 0) Then
            strQBE = ""
            ' Each non-blank parameter command is appended untrimmed with one trailing space. An
            ' empty or missing collection leaves strQBE as Nothing, which concatenates as an empty
            ' string.
            For Each qbe In m_QBE
                If (Not qbe.DataBeaconCommand Is Nothing AndAlso qbe.DataBeaconCommand.Trim() <> "") Then
                    strQBE = strQBE & qbe.DataBeaconCommand & " "
                End If
            Next
        End If
        If (Not m_Excludes Is Nothing AndAlso m_Excludes.ExcludesCount > 0) Then
            strExcludes = ""
            For Each exclude In m_Excludes
                If (Not exclude.DataBeaconCommand Is Nothing AndAlso exclude.DataBeaconCommand.Trim() <> "") Then
                    strExcludes = strExcludes & exclude.DataBeaconCommand & " "
                End If
            Next
        End If
        m_Command = Com
        ' Parts are joined with single spaces even when empty. Example: profile C:\p.prf, cube
        ' C:\c.cb4, no watermark, the default -ecubeonly, and no excludes or parameters give
        ' "C:\p.prf -o C:\c.cb4  -ecubeonly  ", with doubled and trailing spaces.
        m_CommandLineArgs = Profile & " " & OutputName & " " & Watermark & " " & AddProps & " " & strExcludes & " " & strQBE
    End Sub
    Public Function GetCubeFilename() As String
        ' An explicit cube name wins and is returned untrimmed. Otherwise the name is derived from
        ' the profile path, and "" is returned when neither yields one.
        If (Not m_CubeFileOutputName Is Nothing AndAlso m_CubeFileOutputName.Trim() <> "") Then
            Return m_CubeFileOutputName
        Else
            If (Not m_ProfileLocation Is Nothing AndAlso m_ProfileLocation.Trim() <> "") Then
                Dim Loc As Integer = InStrRev(m_ProfileLocation, ".")
                ' Requiring the dot to come after the last backslash stops a dot in a folder name,
                ' as in C:\v1.0\sales, from being treated as the extension.
                If (Loc > 0 AndAlso Loc > InStrRev(m_ProfileLocation, "\")) Then
                    ' InStrRev is 1-based, so Loc - 1 is the number of characters before the last
                    ' dot in the file name. Example: "C:\cubes\sales.prf" gives
                    ' "C:\cubes\sales.cb4". A profile file name with no dot gives "".
                    Dim CubeFileName As String = m_ProfileLocation.Substring(0, Loc - 1)
                    Return CubeFileName & ".cb4"
                End If
            End If
        End If
        Return ""
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Read-only in the grid. Its value comes only from BuildFullCommand or from a loaded snapshot.
    ''' </summary>
    <Category("Data Settings"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Browsable(True), _
    Description("Command to execute")> _
    <XmlIgnore()> Public ReadOnly Property Command() As String
        Get
            Return m_Command
        End Get
    End Property

    <Category("Data Settings"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Browsable(True), _
    Description("Command line arguments to be sent to the DataBeacon Builder")> _
    <XmlIgnore()> Public ReadOnly Property CommandLineArguments() As String
        Get
            Return m_CommandLineArgs
        End Get
    End Property

    <Category("Data Settings"), _
    Description("The full path to the DataBeacon Builder executable program"), _
    Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <XmlIgnore()> Public Property BuilderLocation() As String
        Get
            Return m_BuilderLocation
        End Get
        Set(ByVal Value As String)
            ' Each command-input setter stores the raw value, rebuilds the command and then marks
            ' the document changed, in that order.
            m_BuilderLocation = Value
            BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Description("The full path to the DataBeacon Profile file"), _
    Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <XmlIgnore()> Public Property ProfileLocation() As String
        Get
            Return m_ProfileLocation
        End Get
        Set(ByVal Value As String)
            m_ProfileLocation = Value
            BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Description("The full path to the DataBeacon cube file to be built"), _
    Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <XmlIgnore()> Public Property CubeLocation() As String
        Get
            Return m_CubeFileOutputName
        End Get
        Set(ByVal Value As String)
            m_CubeFileOutputName = Value
            BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Description("The full path to the DataBeacon Watermark file"), _
    Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <XmlIgnore()> Public Property WatermarkLocation() As String
        Get
            Return m_WatermarkLocation
        End Get
        Set(ByVal Value As String)
            m_WatermarkLocation = Value
            BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint), _
    Description("Additional properties to send to the DataBeacon Builder Program")> _
    <XmlIgnore()> Public Property AdditionalProperties() As String
        Get
            Return m_AdditionalProperties
        End Get
        Set(ByVal Value As String)
            m_AdditionalProperties = Value
            BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <Browsable(False), _
    XmlIgnore()> Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
            XDocument.DocumentChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Settable flag for code; StandAlone below exposes the same field read-only in the grid.
    ''' Neither of them marks the document changed.
    ''' </summary>
    <Browsable(False), _
    XmlIgnore()> _
    Public Property IsStandAlone() As Boolean
        Get
            Return m_IsStandAlone
        End Get
        Set(ByVal value As Boolean)
            m_IsStandAlone = value
        End Set
    End Property
    <Category("Data Settings"), _
    Browsable(True), _
    Description("Internal flag, determines if the object is standalone or a connected process"), _
    XmlIgnore()> Public ReadOnly Property StandAlone() As Boolean
        Get
            Return m_IsStandAlone
        End Get
    End Property
    ''' <summary>
    ''' Hidden from the grid, so only code changes it. It is persisted through the snapshot.
    ''' </summary>
    <Browsable(False), _
    XmlIgnore()> Public Property WaitType() As DataBeaconWaitTypes
        Get
            Return m_WaitType
        End Get
        Set(ByVal Value As DataBeaconWaitTypes)
            m_WaitType = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), _
    Description("Timeout if command does not complete in 'x' seconds (0 = forever)"), _
    Browsable(True), _
    XmlIgnore()> Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            ' Stored as given with no range check. The description treats 0 as no timeout.
            m_Timeout = Value
            SetDocChanged(True)
        End Set
    End Property
    '1/27/10 - handle tail export limiting
    <Category("Data Settings"), _
    Description("Only return last 'x' characters from return output (0 = all)"), _
    Browsable(True), _
    XmlIgnore()> Public Property TailOutput() As Integer
        Get
            Return m_Tail
        End Get
        Set(ByVal Value As Integer)
            ' Stored as given with no range check. The description treats 0 as returning all
            ' output.
            m_Tail = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), _
    Description("When multiple Execute, DataBeacon and/or FTP objects exist, this determines the order in which they are executed"), _
    Browsable(True), _
    XmlIgnore()> Public Property ExecutionOrder() As Integer
        Get
            Return m_ExecutionOrder
        End Get
        Set(ByVal Value As Integer)
            'Validate to see if the value already exists - if it does, produce a warning and do not allow the value to be set
            Dim tmpExecOrd As New ExecutionOrder()
            ' Uniqueness is checked only within the current runtime group, so the same number can
            ' exist in both BeforeJob and AfterJob. A taken number leaves the old order and the
            ' document-changed flag untouched.
            If (tmpExecOrd.DoesExecutionOrderExist(XDocument, m_Runtime.ToString(), Value)) Then
                MsgBox("Execution Order must be a unique integer value across all execution based objects (Execute, DataBeacon, and/or FTP)", _
                       MsgBoxStyle.OkOnly, "Warning")
            Else
                m_ExecutionOrder = Value
                SetDocChanged(True)
            End If
            tmpExecOrd = Nothing
        End Set
    End Property

    <Browsable(False), _
    XmlIgnore(), NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint)> Public Property SetRunWhen() As DataBeaconRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As DataBeaconRuntimes)
            ' Raw setter for code: unlike Execute, it changes the group without reallocating the
            ' order number or flagging the document.
            m_Runtime = Value
        End Set
    End Property
    <Category("Data Settings"), _
    Description("When the command should execute"), _
    Browsable(True), _
    XmlIgnore()> Public Property Execute() As DataBeaconRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As DataBeaconRuntimes)
            ' The first branch ignores Value. A connected object in a batch process is always
            ' forced into WithinSequence, and it takes a new sequence order number only when it
            ' was not already there.
            Dim OldRuntime As DataBeaconRuntimes = m_Runtime
            'Set the runtime
            If (IsConnected() And XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess) Then
                'This is connected on the sequence - it will run within the sequence
                If (m_Runtime <> DataBeaconRuntimes.WithinSequence) Then
                    Dim tmpSeqExecOrd As New ExecutionOrder()
                    m_ExecutionOrder = tmpSeqExecOrd.GetNextExecutionOrder(XDocument, DataBeaconRuntimes.WithinSequence.ToString())
                    tmpSeqExecOrd = Nothing
                End If
                m_Runtime = DataBeaconRuntimes.WithinSequence
                SetDocChanged(True)
            ElseIf (Not IsConnected() And Value = DataBeaconRuntimes.WithinSequence And XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess) Then
                MsgBox("This object is not currently connected to anything, so it cannot run within a Sequence.", _
                       MsgBoxStyle.Information, "Informational")
                m_Runtime = OldRuntime
            ElseIf (XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.ETLJob And Value = DataBeaconRuntimes.WithinSequence) Then
                MsgBox("This object can only be run as a stand alone object in ETL Job processes.", _
                   MsgBoxStyle.Information, "Informational")
                m_Runtime = OldRuntime
            Else
                ' Moving to another group draws the next free number from that group, since the
                ' old number may clash there. For example, switching AfterJob to BeforeJob
                ' replaces the order with BeforeJob's next value, while reselecting the same
                ' runtime keeps the current one.
                If (m_Runtime <> Value) Then
                    'Assign a new execution order number for this execution object
                    Dim tmpExecOrd As New ExecutionOrder()
                    m_ExecutionOrder = tmpExecOrd.GetNextExecutionOrder(XDocument, Value.ToString())
                    tmpExecOrd = Nothing
                End If
                m_Runtime = Value
                SetDocChanged(True)
            End If
        End Set
    End Property

    <Category("Data Settings"), _
    Description("Information necessary to FTP the DataBeacon cube file after the cube is finished building"), _
    Editor(GetType(UITypeDataBeaconFTPWizard), GetType(System.Drawing.Design.UITypeEditor))> _
    <XmlIgnore()> Public Property FTPWizard() As String
        Get
            Return m_FTPWizardText
        End Get
        Set(ByVal Value As String)
            ' The entered text is discarded: the grid keeps showing the fixed label, and only the
            ' document-changed flag is raised.
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), _
    Browsable(False)> Public Property FTPObject() As SimpleFTPInfo
        Get
            ' Lazy re-creation, here and in the other object getters, covers a snapshot or setter
            ' that left the field as Nothing.
            If (m_SimpleFTP Is Nothing) Then
                m_SimpleFTP = New SimpleFTPInfo()
            End If
            Return m_SimpleFTP
        End Get
        Set(ByVal value As SimpleFTPInfo)
            m_SimpleFTP = value
            SetDocChanged(True)
        End Set
    End Property

    <NotifyParentProperty(True), _
    XmlIgnore(), Browsable(False), _
    RefreshProperties(RefreshProperties.Repaint)> Public Property QBEObject() As DataBeaconQBECollection
        Get
            If (m_QBE Is Nothing) Then
                m_QBE = New DataBeaconQBECollection()
            End If
            Return m_QBE
        End Get
        Set(ByVal value As DataBeaconQBECollection)
            m_QBE = value
            ' Assigning the label goes through the Parameters setter, which rebuilds the command
            ' so the new parameter set reaches the arguments.
            Parameters = "Parameters..."
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), _
    Description("DataBeacon Parameters if parameters exist in the DataBeacon profile"), _
    Editor(GetType(UITypeDataBeaconQBEWizard), GetType(System.Drawing.Design.UITypeEditor)), _
    NotifyParentProperty(True), XmlIgnore(), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property Parameters() As String
        Get
            Return m_QBEText
        End Get
        Set(ByVal Value As String)
            ' The value is ignored; setting this property only triggers a rebuild of the arguments
            ' from the parameter collection.
            Call BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), _
    Description("Exclude any or all of the optional categories and measures specified in a cube profile"), _
   Editor(GetType(UITypeDataBeaconExcludeWizard), GetType(System.Drawing.Design.UITypeEditor)), _
   NotifyParentProperty(True), _
   XmlIgnore() _
   , RefreshProperties(RefreshProperties.Repaint)> _
    Public Property Excludes() As String
        Get
            Return m_ExcludeText
        End Get
        Set(ByVal Value As String)
            m_ExcludeText = Value
            BuildFullCommand()
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False), _
    NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property ExcludesObject() As DataBeaconExcludeCollection
        Get
            If (m_Excludes Is Nothing) Then
                m_Excludes = New DataBeaconExcludeCollection()
            End If
            Return m_Excludes
        End Get
        Set(ByVal value As DataBeaconExcludeCollection)
            m_Excludes = value
            ' Same trigger pattern as QBEObject: the Excludes setter rebuilds the arguments.
            Excludes = "Excludes..."
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings"), _
    Description("E-mail wizard: Information necessary to e-mail a cube file after it has been built"), _
    Editor(GetType(UITypeDataBeaconMailWizard), GetType(System.Drawing.Design.UITypeEditor)), _
    NotifyParentProperty(True), _
    XmlIgnore(), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property EMail() As String
        Get
            Return m_MailText
        End Get
        Set(ByVal Value As String)
            m_MailText = Value
            SetDocChanged(True)
        End Set
    End Property

    <XmlIgnore(), Browsable(False), _
    NotifyParentProperty(True), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property MailObject() As DataBeaconMailInfo
        Get
            If (m_MailInfo Is Nothing) Then
                m_MailInfo = New DataBeaconMailInfo()
            End If
            Return m_MailInfo
        End Get
        Set(ByVal value As DataBeaconMailInfo)
            m_MailInfo = value
            ' Mail settings are not part of the command line, so the EMail setter only stores the
            ' label and flags the change.
            EMail = "Email..."
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Reattaches runtime references that serialization drops: the base document, container and
    ''' image lists, plus the connection and server wait time kept by this class.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
    End Sub
    ''' <summary>
    ''' Copies each persisted field into the snapshot and then lets the base class sync its own. The
    ''' labels, connection and server wait time are left out and are therefore not saved.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        xmlDataBeacon.m_Command = m_Command
        xmlDataBeacon.m_CommandLineArgs = m_CommandLineArgs
        xmlDataBeacon.m_Timeout = m_Timeout
        xmlDataBeacon.m_Tail = m_Tail
        xmlDataBeacon.m_Runtime = m_Runtime
        xmlDataBeacon.m_ExecutionOrder = m_ExecutionOrder
        xmlDataBeacon.m_WaitType = m_WaitType
        xmlDataBeacon.m_BuilderLocation = m_BuilderLocation
        xmlDataBeacon.m_ProfileLocation = m_ProfileLocation
        xmlDataBeacon.m_WatermarkLocation = m_WatermarkLocation
        xmlDataBeacon.m_AdditionalProperties = m_AdditionalProperties
        xmlDataBeacon.m_CubeFileOutputName = m_CubeFileOutputName
        xmlDataBeacon.m_SimpleFTP = m_SimpleFTP
        xmlDataBeacon.m_QBE = m_QBE
        xmlDataBeacon.m_Excludes = m_Excludes
        xmlDataBeacon.m_MailInfo = m_MailInfo
        xmlDataBeacon.m_IsStandAlone = m_IsStandAlone
        MyBase.SyncronizeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Mirror of SyncronizeSerializedMembers in the same field order. Run it after deserialization
    ''' so the live fields match the loaded snapshot; it does not rebuild the command.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        m_Command = xmlDataBeacon.m_Command
        m_CommandLineArgs = xmlDataBeacon.m_CommandLineArgs
        m_Timeout = xmlDataBeacon.m_Timeout
        m_Tail = xmlDataBeacon.m_Tail
        m_Runtime = xmlDataBeacon.m_Runtime
        m_ExecutionOrder = xmlDataBeacon.m_ExecutionOrder
        m_WaitType = xmlDataBeacon.m_WaitType
        m_BuilderLocation = xmlDataBeacon.m_BuilderLocation
        m_ProfileLocation = xmlDataBeacon.m_ProfileLocation
        m_WatermarkLocation = xmlDataBeacon.m_WatermarkLocation
        m_AdditionalProperties = xmlDataBeacon.m_AdditionalProperties
        m_CubeFileOutputName = xmlDataBeacon.m_CubeFileOutputName
        m_SimpleFTP = xmlDataBeacon.m_SimpleFTP
        m_QBE = xmlDataBeacon.m_QBE
        m_Excludes = xmlDataBeacon.m_Excludes
        m_MailInfo = xmlDataBeacon.m_MailInfo
        m_IsStandAlone = xmlDataBeacon.m_IsStandAlone
        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Double-click opens the properties the same way as F4.
    ''' </summary>
    Private Sub ExecCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
        DataBeaconCRObjectIcon_F4()
    End Sub

    <XmlIgnore(), _
    Browsable(False)> Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    ''' <summary>
    ''' Read-only alias of ServerWaitTime; both read the same field.
    ''' </summary>
    <XmlIgnore(), _
    Browsable(False)> Public ReadOnly Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
    End Property

    <XmlIgnore(), _
    Browsable(False)> Public Property ServerWaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

#End Region

End Class
End Namespace
