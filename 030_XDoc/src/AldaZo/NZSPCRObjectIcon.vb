Namespace AldaZo
''' <summary>
''' Job step for one Netezza stored procedure. It keeps connection, procedure and parameter settings,
''' and its run time and order. The state is saved through the xmlNZSPCRObjectIcon holder.
''' </summary>
<Serializable()> Public Class NZSPCRObjectIcon : Inherits SPCRObjectIconBase : Implements System.Runtime.Serialization.ISerializable
    Private m_OnPreDMLFailure As NZSPPrePostActions
    Private m_OnPostDMLFailure As NZSPPrePostActions
    Private m_Execute As NZSPExecute

    ''' <summary>
    ''' Public so XmlSerializer writes it. It holds the field values copied by
    ''' SyncronizeSerializedMembers.
    ''' </summary>
    Public xmlNZSPCRObject As xmlNZSPCRObjectIcon

    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As Windows.Forms.UserControl, ByVal CRObjectType As String, _
    ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "NZSP", "Initial Catalog")
        Dim eo As New ExecutionOrder
        ' A new object starts as BeforeJob, matching the default set in Initialize, so it takes
        ' the next order for that group. Initialize runs afterwards and does not touch
        ' m_ExecutionOrder or m_ServerWaitTime.
        m_ExecutionOrder = eo.GetNextExecutionOrder(pDoc, NZSPExecute.BeforeJob.ToString)
        eo = Nothing
        Initialize()
    End Sub

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New("NZSP", "Initial Catalog")
        Initialize()
    End Sub

    ''' <summary>
    ''' Restores only the two holder objects, and a missing or unreadable entry leaves that holder
    ''' Nothing. The private fields stay at their defaults until InitializeSerializedMembers copies
    ''' them out of xmlNZSPCRObject.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, "NZSP", "Initial Catalog")
        Try
            Me.xmlNZSPCRObject = New xmlNZSPCRObjectIcon
            Me.xmlNZSPCRObject = info.GetValue("xmlNZSPCRObject", GetType(xmlNZSPCRObjectIcon))
        Catch ex As Exception
            Me.xmlNZSPCRObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only the holder object is written here, and the private fields reach it only through
    ''' SyncronizeSerializedMembers, so call that first or the stream gets the holder's last copied
    ''' values.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlNZSPCRObject", Me.xmlNZSPCRObject)
        Serialize(info, context)
    End Sub

    Private Sub Initialize()
        ' By default a failing pre or post DML stops the job.
        m_OnPreDMLFailure = NZSPPrePostActions.AbortJob
        m_OnPostDMLFailure = NZSPPrePostActions.AbortJob
        m_Execute = NZSPExecute.BeforeJob
        Me.xmlNZSPCRObject = New xmlNZSPCRObjectIcon
    End Sub

    Public Overrides Sub SyncronizeSerializedMembers()
        CopyToHolder(xmlNZSPCRObject)
        xmlNZSPCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlNZSPCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlNZSPCRObject.m_Execute = m_Execute
        MyBase.SyncronizeSerializedMembers()
    End Sub

    Public Overrides Sub InitializeSerializedMembers()
        CopyFromHolder(xmlNZSPCRObject)
        m_OnPreDMLFailure = xmlNZSPCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlNZSPCRObject.m_OnPostDMLFailure
        m_Execute = xmlNZSPCRObject.m_Execute
        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' The Netezza OLE DB form: Provider (the driver, NZOLEDB unless set otherwise) and Data
    ''' Source always come first.
    ''' </summary>
    Protected Overrides Function DataSourcePart() As String
        Return "Provider=" & ProviderName() & ";Data Source=" & m_Server
    End Function

    ''' <summary>
    ''' The OLE DB driver kept in m_DNSName, or NZOLEDB when none is set.
    ''' </summary>
    Private Function ProviderName() As String
        If m_DNSName Is Nothing OrElse m_DNSName.Trim() = "" Then Return "NZOLEDB"
        Return m_DNSName
    End Function

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("Other Connect String Parameters, see help file for additional Netezza-specific options")> _
    Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    Public Enum NZSPPrePostActions
        AbortJob
        ContinueOn
    End Enum

	<System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property OnPreDMLFailure() As NZSPPrePostActions
		Get
			Return Me.m_OnPreDMLFailure
		End Get
		Set(ByVal Value As NZSPPrePostActions)
			Me.m_OnPreDMLFailure = Value
            SetDocChanged(True)
		End Set
	End Property

	<System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property OnPostDMLFailure() As NZSPPrePostActions
		Get
			Return Me.m_OnPostDMLFailure
		End Get
		Set(ByVal Value As NZSPPrePostActions)
			Me.m_OnPostDMLFailure = Value
            SetDocChanged(True)
		End Set
	End Property

    Public Enum NZSPExecute
        BeforeJob
        AfterJob
        WithinSequence
    End Enum

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("When the command should execute")> _
    Public Property Execute() As NZSPExecute
        Get
            Return m_Execute
        End Get
        Set(ByVal Value As NZSPExecute)
            m_Execute = ChangeRunWhen(Me, m_Execute, Value, m_ExecutionOrder)
        End Set
    End Property

    Protected Overrides ReadOnly Property RunWhenName() As String
        Get
            Return m_Execute.ToString()
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.NotifyParentProperty(True), _
    System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property SetRunWhen() As NZSPExecute
        Get
            Return m_Execute
        End Get
        Set(ByVal Value As NZSPExecute)
            ' Sets the run time directly, without the checks of Execute, without a new execution
            ' order and without marking the document changed.
            m_Execute = Value
        End Set
    End Property
End Class
End Namespace