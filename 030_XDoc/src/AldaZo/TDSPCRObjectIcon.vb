Namespace AldaZo
''' <summary>
''' Job step for one Teradata stored procedure. It keeps connection, procedure and parameter settings,
''' and its run time and order. The state is saved through the xmlTDSPCRObjectIcon holder.
''' </summary>
<Serializable()> Public Class TDSPCRObjectIcon : Inherits SPCRObjectIconBase : Implements System.Runtime.Serialization.ISerializable
    Private m_OnPreDMLFailure As TDSPPrePostActions
    Private m_OnPostDMLFailure As TDSPPrePostActions
    Private m_Execute As TDSPExecute

    ''' <summary>
    ''' Public so XmlSerializer writes it. It holds the field values copied by
    ''' SyncronizeSerializedMembers.
    ''' </summary>
    Public xmlTDSPCRObject As xmlTDSPCRObjectIcon

    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As Windows.Forms.UserControl, ByVal CRObjectType As String, _
    ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "TDSP", "Database")
        Dim eo As New ExecutionOrder
        ' A new object starts as BeforeJob, matching the default set in Initialize, so it takes
        ' the next order for that group. Initialize runs afterwards and does not touch
        ' m_ExecutionOrder or m_ServerWaitTime.
        m_ExecutionOrder = eo.GetNextExecutionOrder(pDoc, TDSPExecute.BeforeJob.ToString)
        eo = Nothing
        Initialize()
    End Sub

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New("TDSP", "Database")
        Initialize()
    End Sub

    ''' <summary>
    ''' Restores only the two holder objects, and a missing or unreadable entry leaves that holder
    ''' Nothing. The private fields stay at their defaults until InitializeSerializedMembers copies
    ''' them out of xmlTDSPCRObject.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, "TDSP", "Database")
        Try
            Me.xmlTDSPCRObject = New xmlTDSPCRObjectIcon
            Me.xmlTDSPCRObject = info.GetValue("xmlTDSPCRObject", GetType(xmlTDSPCRObjectIcon))
        Catch ex As Exception
            Me.xmlTDSPCRObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only the holder object is written here, and the private fields reach it only through
    ''' SyncronizeSerializedMembers, so call that first or the stream gets the holder's last copied
    ''' values.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlTDSPCRObject", Me.xmlTDSPCRObject)
        Serialize(info, context)
    End Sub

    Private Sub Initialize()
        ' By default a failing pre or post DML stops the job.
        m_OnPreDMLFailure = TDSPPrePostActions.AbortJob
        m_OnPostDMLFailure = TDSPPrePostActions.AbortJob
        m_Execute = TDSPExecute.BeforeJob
        Me.xmlTDSPCRObject = New xmlTDSPCRObjectIcon
    End Sub

    Public Overrides Sub SyncronizeSerializedMembers()
        CopyToHolder(xmlTDSPCRObject)
        xmlTDSPCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlTDSPCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlTDSPCRObject.m_Execute = m_Execute
        MyBase.SyncronizeSerializedMembers()
    End Sub

    Public Overrides Sub InitializeSerializedMembers()
        CopyFromHolder(xmlTDSPCRObject)
        m_OnPreDMLFailure = xmlTDSPCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlTDSPCRObject.m_OnPostDMLFailure
        m_Execute = xmlTDSPCRObject.m_Execute
        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' A Teradata stored procedure can be turned into a DB2 one (XDocument.ConvertObjectTo).
    ''' </summary>
    Public Function GetCapableConversions() As ArrayList
        Dim ConversionCodes As New ArrayList()
        ConversionCodes.Add("DB2PROC")
        Return ConversionCodes
    End Function

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> _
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

    Public Enum TDSPPrePostActions
        AbortJob
        ContinueOn
    End Enum

	<System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property OnPreDMLFailure() As TDSPPrePostActions
		Get
			Return Me.m_OnPreDMLFailure
		End Get
		Set(ByVal Value As TDSPPrePostActions)
			Me.m_OnPreDMLFailure = Value
            SetDocChanged(True)
		End Set
	End Property

	<System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property OnPostDMLFailure() As TDSPPrePostActions
		Get
			Return Me.m_OnPostDMLFailure
		End Get
		Set(ByVal Value As TDSPPrePostActions)
			Me.m_OnPostDMLFailure = Value
            SetDocChanged(True)
		End Set
	End Property

    Public Enum TDSPExecute
        BeforeJob
        AfterJob
        WithinSequence
    End Enum

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("When the command should execute")> _
    Public Property Execute() As TDSPExecute
        Get
            Return m_Execute
        End Get
        Set(ByVal Value As TDSPExecute)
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
    Public Property SetRunWhen() As TDSPExecute
        Get
            Return m_Execute
        End Get
        Set(ByVal Value As TDSPExecute)
            ' Sets the run time directly, without the checks of Execute, without a new execution
            ' order and without marking the document changed.
            m_Execute = Value
        End Set
    End Property
End Class
End Namespace