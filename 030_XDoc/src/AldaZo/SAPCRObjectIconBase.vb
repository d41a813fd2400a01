Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' What the SAP source objects (table, query, function module, BW cube) share: the SAP logon
    ''' (server or HTTP address, system number, client, user, language, proxy) kept in one
    ''' SAPConnection, the selection parameters in a SAPSelectionParameterCollection, the checks of
    ''' ValidateObject and the SAP wizard a double click opens. Each object keeps its own settings
    ''' and its own xml holder, the only public field that carries them through serialization; all
    ''' the properties here are XmlIgnore, so a saved design has the same shape as before.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class SAPCRObjectIconBase
        Inherits CRObjectIcon

        ''' <summary>
        ''' Runtime-only: the connection is not serialized and is supplied again through
        ''' SetExternalMembers.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As PelreTo.PririRia.SmartConnection
        Protected m_ServerWaitTime As Integer
        Protected m_SAPConn As SAPConnection
        Protected m_SelectionParameters As SAPSelectionParameterCollection
        ' The object's kind in validation warnings (SAPTBL, SAPQUERY, ABAP, SAPBW) and what it
        ' reads (Table, Query, Function, Cube); set by each constructor, not serialized.
        Private m_WarningObjectType As String
        Private m_SAPObjectKind As String

        Protected Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal WarningObjectType As String, ByVal SAPObjectKind As String)
            MyBase.New(pDoc, pContainer, CRObjectType)
            m_WarningObjectType = WarningObjectType
            m_SAPObjectKind = SAPObjectKind
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs. The object has no connection and
        ''' a zero wait time until SetExternalMembers supplies them.
        ''' </summary>
        Protected Sub New(ByVal WarningObjectType As String, ByVal SAPObjectKind As String)
            MyBase.New()
            m_WarningObjectType = WarningObjectType
            m_SAPObjectKind = SAPObjectKind
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization: only the kind is set here; the object reads its holder and the base
        ''' members.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal WarningObjectType As String, ByVal SAPObjectKind As String)
            MyBase.New()
            m_WarningObjectType = WarningObjectType
            m_SAPObjectKind = SAPObjectKind
        End Sub

        Private Sub Initialize()
            m_SAPConn = New SAPConnection
            m_SelectionParameters = New SAPSelectionParameterCollection

            AddHandler CRObjectF4, AddressOf SAPObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf SAPObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' The name of what the object reads, which ValidateObject requires.
        ''' </summary>
        Protected MustOverride ReadOnly Property SAPObjectName() As String

        ''' <summary>
        ''' Does nothing while no document is attached, so setters can run on a detached object.
        ''' </summary>
        Protected Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        ''' <summary>
        ''' Re-attaches the runtime members that are not serialized.
        ''' </summary>
        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
        End Sub

        ''' <summary>
        ''' Runs after the object has copied its holder back: a design saved without the SAP
        ''' holder keeps the defaults; a missing logon or parameter list is made new.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If m_SAPConn Is Nothing Then m_SAPConn = New SAPConnection
            If m_SelectionParameters Is Nothing Then m_SelectionParameters = New SAPSelectionParameterCollection
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Returns ValidationWarningClass items, or Nothing when there are none. A SAP object is
        ''' a source only, so IsOutput is not used.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Warnings As New ArrayList

            If m_SAPConn.ConnectionType = SAPConnection.SAPConnectionTypes.HTTP Then
                If m_SAPConn.HttpURL Is Nothing OrElse m_SAPConn.HttpURL.Trim = "" Then
                    AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No Http URL is defined for this object")
                End If
            ElseIf m_SAPConn.Server Is Nothing OrElse m_SAPConn.Server.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No Server is defined for this object")
            End If
            If SAPObjectName Is Nothing OrElse SAPObjectName.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No " & m_SAPObjectKind & " name is defined for this object")
            End If
            If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Warning, "No columns are defined for this object in the ColumnLayout property")
            End If
            If [Alias].Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Alias cannot be null")
            End If
            If Name.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Object Name property cannot be null")
            End If

            If Warnings.Count = 0 Then Warnings = Nothing
            Return Warnings
        End Function

        Private Sub AddWarning(ByVal Warnings As ArrayList, ByVal WarningType As ValidationWarningClass.WarningTypes, ByVal Comment As String)
            Dim twc As New ValidationWarningClass
            twc.WarningType = WarningType
            twc.ObjectName = Name & " (" & [Alias] & ")"
            twc.ObjectType = m_WarningObjectType
            twc.Comment = Comment
            Warnings.Add(twc)
        End Sub

        Private Sub SAPObjectIcon_F4()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(True, Me, Name, dl, dt)
        End Sub

        Private Sub SAPObjectIcon_Selected()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(False, Me, Name, dl, dt)
        End Sub

        ''' <summary>
        ''' Opens the SAP wizard with the document's SAP licence; the wizard writes the settings,
        ''' the column layout and the selection parameters back into this object.
        ''' </summary>
        Private Sub SAPObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
            Dim wiz As SAPWizard
            Dim license As String = ""
            If Me.XDocument IsNot Nothing Then license = Me.XDocument.CurrentSAPLicense
            wiz = New SAPWizard(Me, license)
            wiz.ShowDialog()
            wiz.Dispose()
            SetDocChanged(True)
        End Sub

#Region "Public Properties"

        <Browsable(False)> _
        <XmlIgnore()> _
        Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property WaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("Direct (RFC) or HTTP connection to the SAP system")> _
        Public Property ConnectionType() As SAPConnection.SAPConnectionTypes
            Get
                Return m_SAPConn.ConnectionType
            End Get
            Set(ByVal Value As SAPConnection.SAPConnectionTypes)
                m_SAPConn.ConnectionType = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("SAP application server (direct connections)")> _
        Public Property Server() As String
            Get
                Return m_SAPConn.Server
            End Get
            Set(ByVal Value As String)
                m_SAPConn.Server = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("Address of the SAP system (HTTP connections)")> _
        Public Property HttpURL() As String
            Get
                Return m_SAPConn.HttpURL
            End Get
            Set(ByVal Value As String)
                m_SAPConn.HttpURL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("SAP system number")> _
        Public Property SystemNumber() As Integer
            Get
                Return m_SAPConn.SystemNumber
            End Get
            Set(ByVal Value As Integer)
                m_SAPConn.SystemNumber = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("SAP client")> _
        Public Property ClientID() As String
            Get
                Return m_SAPConn.ClientID
            End Get
            Set(ByVal Value As String)
                m_SAPConn.ClientID = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("Logon language (e.g. EN)")> _
        Public Property Language() As String
            Get
                Return m_SAPConn.Language
            End Get
            Set(ByVal Value As String)
                m_SAPConn.Language = Value
                SetDocChanged(True)
            End Set
        End Property
        <Description("Username and Password used to connect to the SAP system")> _
        <Category("SAP Connection")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property SignOn() As String
            Get
                Return m_SAPConn.Username
            End Get
            Set(ByVal Value As String)
                m_SAPConn.Username = Value
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' The logon user, as the code generator reads it; the same value as SignOn.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property Username() As String
            Get
                Return m_SAPConn.Username
            End Get
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Password() As String
            Get
                Return m_SAPConn.Password
            End Get
            Set(ByVal Value As String)
                m_SAPConn.Password = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("HTTP proxy (HTTP connections)")> _
        Public Property HttpProxy() As String
            Get
                Return m_SAPConn.HttpProxy
            End Get
            Set(ByVal Value As String)
                m_SAPConn.HttpProxy = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("User name for the HTTP proxy")> _
        Public Property HttpProxyUsername() As String
            Get
                Return m_SAPConn.HttpProxyUsername
            End Get
            Set(ByVal Value As String)
                m_SAPConn.HttpProxyUsername = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property HttpProxyPassword() As String
            Get
                Return m_SAPConn.HttpProxyPassword
            End Get
            Set(ByVal Value As String)
                m_SAPConn.HttpProxyPassword = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Connection")> _
        <Description("Seconds to wait for an HTTP reply")> _
        Public Property HttpTimeout() As Integer
            Get
                Return m_SAPConn.HttpTimeout
            End Get
            Set(ByVal Value As Integer)
                m_SAPConn.HttpTimeout = Value
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' Edited in the SAP wizard, which changes the collection in place.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property SelectionParameters() As SAPSelectionParameterCollection
            Get
                Return m_SelectionParameters
            End Get
        End Property

#End Region

    End Class

End Namespace
