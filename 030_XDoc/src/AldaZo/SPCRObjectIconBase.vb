Namespace AldaZo
''' <summary>
''' What the Netezza and Teradata stored procedure steps share: connection, procedure and parameter
''' settings, their run time and order, the checks of ValidateObject and the connect strings. Each
''' step keeps its own enums and its own xml holder, the only public field that carries its state
''' through serialization; the properties here are all XmlIgnore, so a saved design keeps its shape.
''' </summary>
<Serializable()> Public MustInherit Class SPCRObjectIconBase : Inherits CRObjectIcon
    ''' <summary>
    ''' Not serialized. It is set again by SetExternalMembers after loading or cloning.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public MyConnection As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Private fields are not written by XmlSerializer. They are saved and restored only by copying
    ''' to and from the step's holder (CopyToHolder, CopyFromHolder).
    ''' </summary>
    Protected m_ServerWaitTime As Integer
    Protected m_ReadAmount As Long
    Protected m_DNSName As String
    Protected m_UserName As String
    Protected m_Password As String
    Protected m_HiddenPassword As String
    Protected m_Catalog As String
    Protected m_Server As String
    Protected m_SQL As String
    Protected m_ConnectString As String
    Protected m_OtherConnectStringParams As String
    Protected m_PreDML As String
    Protected m_PostDML As String
    Protected m_CommandTimeout As Integer
    'v5.5 Save execution order (only used when executing stand alone objects in ETL jobs)
    Protected m_ExecutionOrder As Integer   'v5.1
    Protected m_ParameterValues As SPParameterCollection
    Protected m_ProcedureName As String
    Protected m_ProcedureBuilder As String
    ' The step's kind in validation warnings (NZSP, TDSP) and the keyword its connect string puts
    ' the database under; set by each constructor, not serialized.
    Private m_ObjectType As String
    Private m_CatalogKeyword As String
    Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

    Protected Sub New(ByRef pDoc As XDocument, ByVal pContainer As Windows.Forms.UserControl, ByVal CRObjectType As String, _
    ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal ObjectType As String, ByVal CatalogKeyword As String)
        MyBase.New(pDoc, pContainer, CRObjectType)
        m_ObjectType = ObjectType
        m_CatalogKeyword = CatalogKeyword
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Initialize()
    End Sub

    Protected Sub New(ByVal ObjectType As String, ByVal CatalogKeyword As String)
        MyBase.New()
        m_ObjectType = ObjectType
        m_CatalogKeyword = CatalogKeyword
        MyConnection = Nothing
        m_ServerWaitTime = 0
        m_ExecutionOrder = 0
        Initialize()
    End Sub

    ''' <summary>
    ''' Restores only the base holder here (the step restores its own), and a missing or unreadable
    ''' entry leaves it Nothing.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext, ByVal ObjectType As String, ByVal CatalogKeyword As String)
        MyBase.New()
        m_ObjectType = ObjectType
        m_CatalogKeyword = CatalogKeyword
        Try
            Me.xmlCRObjectIconObject = New xmlCRObjectIcon
            Me.xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
        Catch ex As Exception
            Me.xmlCRObjectIconObject = Nothing
        End Try
    End Sub

    Private Sub Initialize()
        m_ReadAmount = 0
        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        m_OtherConnectStringParams = ""
        m_PreDML = ""
        m_PostDML = ""
        m_SQL = ""
        ' 1800 seconds, that is 30 minutes.
        m_CommandTimeout = 1800
        m_ProcedureName = ""
        m_ProcedureBuilder = ""
        m_ParameterValues = New SPParameterCollection
        ' Initialize is called only from the constructors, so each instance attaches these
        ' handlers once.
        AddHandler CRObjectF4, AddressOf SPCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf SPCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Does nothing while no document is attached, as after New() or before SetExternalMembers.
    ''' </summary>
    Protected Sub SetDocChanged(ByVal Value As Boolean)
        If Not Me.XDocument Is Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

    Public Sub FileStructureChanged() Handles Me.FileStructureChange
        Try
            If Not Container Is Nothing Then
                ' Places the properties window from the container's right and bottom edges. For
                ' example Left 100 and Width 500 give 600 / 3 = 200, and Top 50 and Height 450
                ' give 500 / 5 = 100. Any exception here is swallowed.
                Dim iX As Integer = (Container.Left + Container.Width) / 3
                Dim iY As Integer = (Container.Top + Container.Height) / 5
                XDocument.ShowProperties(False, Me, Me.Name, iX, iY)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reattaches the document, container and connection, none of which are serialized, then
    ''' recomputes DMLExists from the restored DML text.
    ''' </summary>
    Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As Windows.Forms.ImageList, ByVal SmallImageList As Windows.Forms.ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' DMLExists is true when the pre or post DML has any non-blank text. Nothing and whitespace
    ''' both count as empty.
    ''' </summary>
    Public Sub UpdateDMLExists()
        Me.DMLExists = False
        If m_PreDML IsNot Nothing Then
            If m_PreDML.Trim() <> "" Then Me.DMLExists = True
        End If
        If m_PostDML IsNot Nothing Then
            If m_PostDML.Trim() <> "" Then Me.DMLExists = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the shared settings into the step's holder (late bound: each step has its own holder
    ''' class with these fields); the step copies its enums itself.
    ''' </summary>
    Protected Sub CopyToHolder(ByVal Holder As Object)
        Holder.m_ServerWaitTime = Me.m_ServerWaitTime
        Holder.m_ReadAmount = m_ReadAmount
        Holder.m_DNSName = m_DNSName
        Holder.m_UserName = m_UserName
        Holder.m_Password = m_Password
        Holder.m_HiddenPassword = m_HiddenPassword
        Holder.m_Server = m_Server
        Holder.m_Catalog = m_Catalog
        Holder.m_SQL = m_SQL
        Holder.m_ConnectString = m_ConnectString
        Holder.m_OtherConnectStringParams = m_OtherConnectStringParams
        Holder.m_PreDML = m_PreDML
        Holder.m_PostDML = m_PostDML
        Holder.m_CommandTimeout = m_CommandTimeout
        Holder.m_ExecutionOrder = m_ExecutionOrder
        Holder.m_ParameterValues = m_ParameterValues
        Holder.m_ProcedureName = m_ProcedureName
        Holder.m_ProcedureBuilder = m_ProcedureBuilder
    End Sub

    Protected Sub CopyFromHolder(ByVal Holder As Object)
        m_ServerWaitTime = Holder.m_ServerWaitTime
        m_ReadAmount = Holder.m_ReadAmount
        m_DNSName = Holder.m_DNSName
        m_UserName = Holder.m_UserName
        m_Password = Holder.m_Password
        m_Server = Holder.m_Server
        m_Catalog = Holder.m_Catalog
        m_SQL = Holder.m_SQL
        m_ConnectString = Holder.m_ConnectString
        m_OtherConnectStringParams = Holder.m_OtherConnectStringParams
        m_PreDML = Holder.m_PreDML
        m_PostDML = Holder.m_PostDML
        m_CommandTimeout = Holder.m_CommandTimeout
        m_ExecutionOrder = Holder.m_ExecutionOrder
        m_ParameterValues = Holder.m_ParameterValues
        m_ProcedureName = Holder.m_ProcedureName
        m_ProcedureBuilder = Holder.m_ProcedureBuilder
    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty list, when there is nothing to report, so callers must test
    ''' for Nothing. A missing server, alias or name is an error. A zero timeout is only a warning.
    ''' </summary>
    Public Overloads Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim Warnings As New ArrayList
        If m_Server Is Nothing OrElse m_Server.Trim() = "" Then
            AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No Server is defined for this object")
        End If

        If Me.Alias.Trim = "" Then
            AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Alias cannot be null")
        End If

        If Me.Name.Trim = "" Then
            AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Object Name property cannot be null")
        End If
        ' The CommandTimeout setter turns negatives into 0, so 0 is the only non-positive value
        ' that can reach this check.
        If m_CommandTimeout = 0 Then
            AddWarning(Warnings, ValidationWarningClass.WarningTypes.Warning, "CommandTimeout should not be zero, the job may wait indefinitely")
        End If

        ' An empty list is turned into Nothing here.
        If Warnings.Count = 0 Then Warnings = Nothing
        Return Warnings
    End Function

    Private Sub AddWarning(ByVal Warnings As ArrayList, ByVal WarningType As ValidationWarningClass.WarningTypes, ByVal Comment As String)
        Dim VW As New ValidationWarningClass()
        VW.WarningType = WarningType
        VW.ObjectName = Me.Name & " (" & Me.Alias & ")"
        VW.ObjectType = m_ObjectType
        VW.Comment = Comment
        Warnings.Add(VW)
    End Sub


    ''' <summary>
    ''' The table name always comes back empty and the result is always True.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        sTblName = ""
        sDataSource = m_DNSName
        sUser = m_UserName
        sPwd = m_Password
        sCatalog = m_Catalog
        sOtherParams = m_OtherConnectStringParams
        sServer = m_Server
        Return True
    End Function

	Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
		m_DNSName = sDataSource
		m_UserName = sUser
		m_Password = sPwd
		m_Catalog = sCatalog
		m_OtherConnectStringParams = sOtherParams
		m_Server = sServer
		' Any change to the connection parts rebuilds the code form of the connect string.
		BuildConnectString()
		Return True
	End Function

    ''' <summary>
    ''' The step's DataSourcePart always comes first, even when the server is blank; User ID,
    ''' Password and the catalog follow only when non-blank, then the extra parameters. The
    ''' result is also stored in m_ConnectString.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
        Dim OtherParams As String = m_OtherConnectStringParams
        ' For code output each double quote in the extra parameters is doubled, as needed inside a
        ' VB string literal. ForInternal passes the text unchanged.
        If ct = ConnectStringTypes.ForCode AndAlso OtherParams IsNot Nothing Then OtherParams = OtherParams.Replace(Chr(34), Chr(34) & Chr(34))
        Return ConnectStringWith(m_Password, OtherParams)
    End Function

    ''' <summary>
    ''' The connect string with the password and the extra parameters shown as given; each part
    ''' is left out when its setting is blank. The result is also stored in m_ConnectString.
    ''' </summary>
    Private Function ConnectStringWith(ByVal ShownPassword As String, ByVal OtherParams As String) As String
        Dim ConnectStr As String = ""
        ConnectStr &= DataSourcePart()
        If m_UserName IsNot Nothing Then
            If m_UserName.Trim() <> "" Then ConnectStr &= ";User ID=" & m_UserName
        End If
        If m_Password IsNot Nothing Then
            If m_Password.Trim() <> "" Then ConnectStr &= ";Password=" & ShownPassword
        End If
        If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then ConnectStr &= ";" & m_CatalogKeyword & "=" & m_Catalog
        End If
        If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim() <> "" Then ConnectStr &= ";" & OtherParams
        End If
        Me.m_ConnectString = ConnectStr
        Return Me.m_ConnectString
    End Function

    ''' <summary>
    ''' The Teradata .NET provider form, as the TDDN object builds it; the Netezza step puts its OLE
    ''' DB provider first.
    ''' </summary>
    Protected Overridable Function DataSourcePart() As String
        Return "Data Source=" & m_Server
    End Function

    Public Function BuildConnectString() As String
        Return Me._BuildConnectString(ConnectStringTypes.ForCode)
    End Function

    Public Function BuildConnectStringInternal() As String
        Return Me._BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Same layout as _BuildConnectString, but the password shows as one "*" per character, so
    ''' "abc" shows as "***". This also overwrites m_ConnectString with the masked form.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        Dim ViewPassword As String = ""
        If m_Password IsNot Nothing Then ViewPassword = New String("*"c, m_Password.Length)
        Return ConnectStringWith(ViewPassword, m_OtherConnectStringParams)
    End Function

    Private Sub SPCRObjectIcon_F4()
        Dim iX As Integer = (Container.Left + Container.Width) / 3
        Dim iY As Integer = (Container.Top + Container.Height) / 5
        XDocument.ShowProperties(True, Me, Me.Name, iX, iY)
	End Sub

    Private Sub SPCRObjectIcon_Selected()
        Dim iX As Integer = (Container.Left + Container.Width) / 3
        Dim iY As Integer = (Container.Top + Container.Height) / 5
        XDocument.ShowProperties(False, Me, Me.Name, iX, iY)
    End Sub

    Private Sub SPCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
        SPCRObjectIcon_F4()
    End Sub

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        'Gets the connection for the object
        Get
            Return MyConnection
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Description("Max seconds to wait for a command to complete"), _
    System.ComponentModel.Category("Data Settings")> _
    Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Negative values are stored as 0.
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property PreDML() As String
        Get
            Return Me.m_PreDML
        End Get
        Set(ByVal Value As String)
            Me.m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
   Public Property PostDML() As String
        Get
            Return Me.m_PostDML
        End Get
        Set(ByVal Value As String)
            Me.m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Description("Username and Password used to connect to the data source"), _
    System.ComponentModel.Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    System.ComponentModel.NotifyParentProperty(True), _
    System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings")> _
    Public Property SignOn() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    System.ComponentModel.Description("Database Server name"), _
    System.ComponentModel.NotifyParentProperty(True)> _
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("Database if applicable"), _
    System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    System.ComponentModel.NotifyParentProperty(True)> _
    Public Property Database() As String
        Get
            Return m_Catalog
        End Get
        Set(ByVal value As String)
            m_Catalog = value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("Connect String used for this Data Object")> _
    Public ReadOnly Property ConnectString() As String
        Get
            ' Reading this property replaces m_ConnectString with the masked string.
            Return BuildViewableConnectString()
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("When multiple execution-type objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence.")> _
    Public Property ExecutionOrder() As Integer
        Get
            Return m_ExecutionOrder
        End Get
        Set(ByVal Value As Integer)
            Dim exo As New ExecutionOrder
            ' The check is given the name of the current Execute value. A duplicate is refused
            ' with a message, the old order stays, and the document is not marked changed.
            If exo.DoesExecutionOrderExist(Me.XDocument, RunWhenName, Value) Then
                MsgBox("Execution Order must be a unique integer value across all " & "execution based objects (Stored Procedures, Execute, DataBeacon, and/or " & "FTP)", MsgBoxStyle.OkOnly, "Warning")
            Else
                m_ExecutionOrder = Value
                SetDocChanged(True)
            End If
            exo = Nothing
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(UITypeSPParameters), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), _
    System.ComponentModel.NotifyParentProperty(True), _
    System.ComponentModel.Description("Define Stored Procedure parameters and default values"), _
    System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings")> _
    Public Property ParameterValues() As SPParameterCollection
        Get
            Return m_ParameterValues
        End Get
        Set(ByVal Value As SPParameterCollection)
            m_ParameterValues = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("Stored Procedure name")> _
    Public Property ProcedureName() As String
        Get
            Return m_ProcedureName
        End Get
        Set(ByVal Value As String)
            m_ProcedureName = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(UITypeSQLEditorDialog), GetType(System.Drawing.Design.UITypeEditor)), _
   System.ComponentModel.NotifyParentProperty(True), _
   System.ComponentModel.Category("Data Settings"), _
   System.Xml.Serialization.XmlIgnore(), _
   System.ComponentModel.Description("Stored Procedure builder where you write the code for the Stored Procedure"), _
   System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property ProcedureBuilder() As String
        Get
            Return m_ProcedureBuilder
        End Get
        Set(ByVal Value As String)
            m_ProcedureBuilder = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The name of the step's run time (BeforeJob, AfterJob, WithinSequence).
    ''' </summary>
    Protected MustOverride ReadOnly Property RunWhenName() As String
End Class

''' <summary>
''' The rules of the Execute setters of the stand-alone execution steps (stored procedures, the
''' stand-alone Netezza load): Value is the run time asked for, Current the one set now; returns
''' the one to keep. When connected in a batch process the step is forced to run within a
''' Sequence, whatever value was asked for, and its execution order is left as it is.
''' </summary>
Friend Module ExecuteRules
    Friend Function ChangeRunWhen(Of T)(ByVal Icon As CRObjectIcon, ByVal Current As T, ByVal Value As T, ByRef Order As Integer) As T
        Dim WithinSequence As T = CType([Enum].Parse(GetType(T), "WithinSequence"), T)
        If Icon.IsConnected() And Icon.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
            Icon.XDocument.DocumentChanged = True
            Return WithinSequence
        ElseIf Not Icon.IsConnected() And Value.Equals(WithinSequence) And Icon.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
            MsgBox("This object is not currently connected to anything, " & "so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
            Return Current
        ElseIf Icon.XDocument.JobType = XDocument.JobTypes.ETLJob And Value.Equals(WithinSequence) Then
            MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
            Return Current
        End If
        ' A change of run time takes the next free order for the new group, fetched before the run
        ' time changes. Setting the same value again keeps the current order.
        If Not Current.Equals(Value) Then
            Dim execorder As New ExecutionOrder
            Order = execorder.GetNextExecutionOrder(Icon.XDocument, Value.ToString())
        End If
        Icon.XDocument.DocumentChanged = True
        Return Value
    End Function
End Module
End Namespace
