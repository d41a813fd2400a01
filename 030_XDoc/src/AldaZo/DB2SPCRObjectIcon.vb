' Holds the settings for one stored-procedure step in a document: connection details, procedure
' name and body, parameters, optional pre/post DML with failure actions, and when and in what
' order the step runs. Every value lives in private fields exposed through property-grid
' properties marked XmlIgnore, and is carried through serialization by the companion
' xmlDB2SPCRObject. SyncronizeSerializedMembers copies the fields into the companion before
' writing, and InitializeSerializedMembers copies them back after reading; Clone uses this pair
' around an XmlSerializer round trip. Property setters flag the owning XDocument as changed, and
' the connection setters rebuild the cached connect string.
Namespace AldaZo
''' <summary>
''' Binary serialization goes through GetObjectData and the matching constructor, while XML
''' serialization picks up only the public fields, since every property here is XmlIgnore.
''' </summary>
<Serializable()> Public Class DB2SPCRObjectIcon : Inherits XDoc.AldaZo.CRObjectIcon : Implements System.Runtime.Serialization.ISerializable
    <System.Xml.Serialization.XmlIgnore()> _
    Public MyConnection As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Only changed through the constructors, SetExternalMembers and WaitTime; unlike the other
    ''' setters, changing it does not flag the document as changed.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_ReadAmount As Long
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Written into the companion by SyncronizeSerializedMembers but not read back by
    ''' InitializeSerializedMembers.
    ''' </summary>
    Private m_HiddenPassword As String
    Private m_Catalog As String
    Private m_Server As String
    Private m_SQL As String
    ''' <summary>
    ''' Cache of whichever builder ran last: _BuildConnectString stores the real string here, and
    ''' BuildViewableConnectString stores the masked one.
    ''' </summary>
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_OnPreDMLFailure As DB2SPPrePostActions
    Private m_OnPostDMLFailure As DB2SPPrePostActions
    Private m_CommandTimeout As Integer
    ''' <summary>
    ''' Group key for execution ordering; its ToString name is passed to ExecutionOrder when orders
    ''' are looked up or checked.
    ''' </summary>
    Private m_Execute As DB2SPExecute
    'v5.5 Save execution order (only used when executing stand alone objects in ETL jobs)
    Private m_ExecutionOrder As Integer   'v5.1
    Private m_ParameterValues As SPParameterCollection
    Private m_ProcedureName As String
    Private m_ProcedureBuilder As String
    ''' <summary>
    ''' Selects how _BuildConnectString treats the free-form extra parameters: ForCode doubles
    ''' embedded double quotes, and ForInternal keeps them as entered.
    ''' </summary>
    Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

    ''' <summary>
    ''' Serialization carrier; every persisted value of this class passes through this object.
    ''' </summary>
    Public xmlDB2SPCRObject As xmlDB2SPCRObjectIcon

    ''' <summary>
    ''' Designer constructor: it binds the object to a document, a container and a connection, then
    ''' takes the next free execution order in the BeforeJob group, which matches the default
    ''' Execute value that Initialize sets.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As Windows.Forms.UserControl, ByVal CRObjectType As String, _
    ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Dim eo As New ExecutionOrder
        ' Set before Initialize runs, which is safe because Initialize never touches
        ' m_ExecutionOrder, so the value survives.
        m_ExecutionOrder = eo.GetNextExecutionOrder(pDoc, DB2SPExecute.BeforeJob.ToString)
        m_ParameterValues = New SPParameterCollection
        eo = Nothing
        Initialize()
    End Sub

    ''' <summary>
    ''' Used by XmlSerializer, which needs a parameterless constructor; there is no document, so the
    ''' execution order stays 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        m_ExecutionOrder = 0
        Initialize()
    End Sub

    ''' <summary>
    ''' Deserialization constructor: the private fields keep their Initialize defaults until a
    ''' caller runs InitializeSerializedMembers to copy values out of the restored companion.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Initialize()
        Try
            Me.xmlDB2SPCRObject = New xmlDB2SPCRObjectIcon
            ' If the entry is missing or has the wrong type, the catch leaves the companion as
            ' Nothing, and a later InitializeSerializedMembers would then fail on it.
            Me.xmlDB2SPCRObject = info.GetValue("xmlDB2SPCRObject", GetType(xmlDB2SPCRObjectIcon))
        Catch ex As Exception
            Me.xmlDB2SPCRObject = Nothing
        End Try
        Try
            Me.xmlCRObjectIconObject = New xmlCRObjectIcon
            Me.xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
        Catch ex As Exception
            Me.xmlCRObjectIconObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes whatever the companion holds at this moment; it does not resync it, so
    ''' SyncronizeSerializedMembers must run first for the live field values to be captured.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlDB2SPCRObject", Me.xmlDB2SPCRObject)
        Serialize(info, context)
    End Sub

    Public Function Clone() As DB2SPCRObjectIcon
        'Clone the object and return a new object
        Try
            Dim xml As New System.Xml.Serialization.XmlSerializer(GetType(DB2SPCRObjectIcon))
            Dim streamI As New System.IO.MemoryStream
            ' Must precede Serialize, because the properties are XmlIgnore and the companion is
            ' the only thing that carries this object's state.
            SyncronizeSerializedMembers()
            xml.Serialize(streamI, Me)
            ' Rewinds to the start of the stream so Deserialize reads the bytes just written
            ' rather than starting at the end.
            streamI.Seek(0, System.IO.SeekOrigin.Begin)
            Dim O As DB2SPCRObjectIcon
            O = xml.Deserialize(streamI)
            ' The copy came from the parameterless constructor with defaults in its fields; this
            ' call moves the deserialized values into them, but MyConnection stays Nothing.
            O.InitializeSerializedMembers()
            Return O
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Clears both DML texts without flagging the document or refreshing DMLExists.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
    End Sub

    ''' <summary>
    ''' Shared reset used by every constructor; it leaves m_ExecutionOrder, m_ServerWaitTime and
    ''' m_HiddenPassword alone.
    ''' </summary>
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
        m_OnPreDMLFailure = DB2SPPrePostActions.AbortJob
        m_OnPostDMLFailure = DB2SPPrePostActions.AbortJob
        m_SQL = ""
        ' Default of 1800 seconds, which is 30 minutes.
        m_CommandTimeout = 1800
        m_Execute = DB2SPExecute.BeforeJob
        m_ProcedureName = ""
        m_ProcedureBuilder = ""
        m_ParameterValues = New SPParameterCollection
        Me.xmlDB2SPCRObject = New xmlDB2SPCRObjectIcon
        ' Handlers are attached on each call, so calling Initialize twice on one instance would
        ' make F4 and selection open the property view twice.
        AddHandler CRObjectF4, AddressOf DB2SPCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf DB2SPCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Guarded so that property sets made before a document is attached, for example during
    ''' deserialization, do not throw.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Not Me.XDocument Is Nothing Then
            Me.XDocument.DocumentChanged = Value
        End If
    End Sub

    ''' <summary>
    ''' Reopens the property view in non-F4 mode when the base raises FileStructureChange; any error
    ''' raised while showing it is swallowed.
    ''' </summary>
    Public Sub FileStructureChanged() Handles Me.FileStructureChange
        Try
            If Not Container Is Nothing Then
                ' Anchor point is one third of the container's right edge and one fifth of its
                ' bottom edge: Left 30, Width 600 gives 630/3 = 210; Top 20, Height 480 gives
                ' 500/5 = 100. Division is floating, and the result is rounded on conversion to
                ' Integer.
                Dim iX As Integer = (Container.Left + Container.Width) / 3
                Dim iY As Integer = (Container.Top + Container.Height) / 5
                XDocument.ShowProperties(False, Me, Me.Name, iX, iY)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reattaches runtime-only members after loading or cloning: base members first, then the
    ''' connection and wait time, then DMLExists is recomputed from the restored DML text.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As Windows.Forms.ImageList, ByVal SmallImageList As Windows.Forms.ImageList)
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        UpdateDMLExists()
    End Sub

    ''' <summary>
    ''' True when at least one of the two DML texts has a non-blank character; for example, PreDML "
    ''' " with PostDML "DELETE FROM T" gives True, and Nothing with Nothing gives False.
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
    ''' Copies every field into the companion and then lets the base sync its own members; it must
    ''' run before any serializer touches this object.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        Me.xmlDB2SPCRObject.m_ServerWaitTime = Me.m_ServerWaitTime
        xmlDB2SPCRObject.m_ReadAmount = m_ReadAmount
        xmlDB2SPCRObject.m_DNSName = m_DNSName
        xmlDB2SPCRObject.m_UserName = m_UserName
        xmlDB2SPCRObject.m_Password = m_Password
        xmlDB2SPCRObject.m_HiddenPassword = m_HiddenPassword
        xmlDB2SPCRObject.m_Server = m_Server
        xmlDB2SPCRObject.m_Catalog = m_Catalog
        xmlDB2SPCRObject.m_SQL = m_SQL
        xmlDB2SPCRObject.m_ConnectString = m_ConnectString
        xmlDB2SPCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlDB2SPCRObject.m_PreDML = m_PreDML
        xmlDB2SPCRObject.m_PostDML = m_PostDML
        xmlDB2SPCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlDB2SPCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlDB2SPCRObject.m_CommandTimeout = m_CommandTimeout
        xmlDB2SPCRObject.m_Execute = m_Execute
        xmlDB2SPCRObject.m_ExecutionOrder = m_ExecutionOrder
        xmlDB2SPCRObject.m_ParameterValues = m_ParameterValues
        xmlDB2SPCRObject.m_ProcedureName = m_ProcedureName
        xmlDB2SPCRObject.m_ProcedureBuilder = m_ProcedureBuilder
        MyBase.SyncronizeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers and needs a non-Nothing companion; the base restores
    ''' its members last.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        m_ServerWaitTime = xmlDB2SPCRObject.m_ServerWaitTime
        m_ReadAmount = xmlDB2SPCRObject.m_ReadAmount
        m_DNSName = xmlDB2SPCRObject.m_DNSName
        m_UserName = xmlDB2SPCRObject.m_UserName
        m_Password = xmlDB2SPCRObject.m_Password
        m_Server = xmlDB2SPCRObject.m_Server
        m_Catalog = xmlDB2SPCRObject.m_Catalog
        m_SQL = xmlDB2SPCRObject.m_SQL
        m_ConnectString = xmlDB2SPCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlDB2SPCRObject.m_OtherConnectStringParams
        m_PreDML = xmlDB2SPCRObject.m_PreDML
        m_PostDML = xmlDB2SPCRObject.m_PostDML
        m_OnPreDMLFailure = xmlDB2SPCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlDB2SPCRObject.m_OnPostDMLFailure
        m_CommandTimeout = xmlDB2SPCRObject.m_CommandTimeout
        m_Execute = xmlDB2SPCRObject.m_Execute
        m_ExecutionOrder = xmlDB2SPCRObject.m_ExecutionOrder
        m_ParameterValues = xmlDB2SPCRObject.m_ParameterValues
        m_ProcedureName = xmlDB2SPCRObject.m_ProcedureName
        m_ProcedureBuilder = xmlDB2SPCRObject.m_ProcedureBuilder
        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Gathers design-time problems as ValidationWarningClass entries: a missing server, alias or
    ''' name is an Error, and a zero timeout is a Warning.
    ''' </summary>
    Public Overloads Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim Warnings As New ArrayList
        Dim VW As ValidationWarningClass
        ' A Nothing server and a blank server produce the same error entry.
        If m_Server IsNot Nothing Then
            If m_Server.Trim() = "" Then
                VW = New ValidationWarningClass()
                VW.WarningType = ValidationWarningClass.WarningTypes.Error
                VW.ObjectName = Me.Name & " (" & Me.Alias & ")"
                VW.ObjectType = "DB2PROC"
                VW.Comment = "No Server is defined for this object"
                Warnings.Add(VW)
            End If
        Else
            VW = New ValidationWarningClass()
            VW.WarningType = ValidationWarningClass.WarningTypes.Error
            VW.ObjectName = Me.Name & " (" & Me.Alias & ")"
            VW.ObjectType = "DB2PROC"
            VW.Comment = "No Server is defined for this object"
            Warnings.Add(VW)
        End If

        ' Alias and Name are trimmed without a Nothing check, so both must already hold strings.
        If Me.Alias.Trim = "" Then
            VW = New ValidationWarningClass()
            VW.WarningType = ValidationWarningClass.WarningTypes.Error
            VW.ObjectName = Me.Name & " (" & Me.Alias & ")"
            VW.ObjectType = "DB2PROC"
            VW.Comment = "Alias cannot be null"
            Warnings.Add(VW)
        End If

        If Me.Name.Trim = "" Then
            VW = New ValidationWarningClass()
            VW.WarningType = ValidationWarningClass.WarningTypes.Error
            VW.ObjectName = Me.Name & " (" & Me.Alias & ")"
            VW.ObjectType = "DB2PROC"
            VW.Comment = "Object Name property cannot be null"
            Warnings.Add(VW)
        End If
        Try
            ' The CommandTimeout setter raises negative values to 0, so a value typed as -5 also
            ' ends up here.
            If m_CommandTimeout = 0 Then
                VW = New ValidationWarningClass()
                VW.WarningType = ValidationWarningClass.WarningTypes.Warning
                VW.ObjectName = Me.Name & " (" & Me.Alias & ")"
                VW.ObjectType = "DB2PROC"
                VW.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                Warnings.Add(VW)
            End If
        Catch ex As Exception
        End Try

        ' Returns Nothing rather than an empty list when nothing was found, so callers must test
        ' for Nothing before counting. For example, Server "" with timeout 0 gives a list of two
        ' entries.
        If Warnings.Count = 0 Then Warnings = Nothing
        Return Warnings
    End Function

    ''' <summary>
    ''' Always returns an empty string.
    ''' </summary>
    Public Function GetActionAsString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Always returns a new, empty list.
    ''' </summary>
    Public Function GetCapableConversions() As ArrayList
        Dim ConversionCodes As New ArrayList()
        Return ConversionCodes
    End Function

    ''' <summary>
    ''' Fills the ByRef outputs from the stored settings; the table name is always cleared to "",
    ''' and the result is always True.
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

	''' <summary>
	''' sTblName is not stored; the other values replace the fields, and the connect string is
	''' rebuilt into the cache.
	''' </summary>
	Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
		m_DNSName = sDataSource
		m_UserName = sUser
		m_Password = sPwd
		m_Catalog = sCatalog
		m_OtherConnectStringParams = sOtherParams
		m_Server = sServer
		BuildConnectString()
		Return True
	End Function

    ''' <summary>
    ''' Builds the string piece by piece: Server is always present, even when empty ("Server="), and
    ''' UID, PWD, Database and the extra parameters are added only when non-blank after trimming, in
    ''' that fixed order.
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As DB2SPCRObjectIcon.ConnectStringTypes) As String
        Dim ConnectStr As String = ""
        ConnectStr &= "Server=" & m_Server
        If m_UserName IsNot Nothing Then
            If m_UserName.Trim() <> "" Then ConnectStr &= ";UID=" & m_UserName
        End If
        If m_Password IsNot Nothing Then
            If m_Password.Trim() <> "" Then ConnectStr &= ";PWD=" & m_Password
        End If
        If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then ConnectStr &= ";Database=" & m_Catalog
        End If
        If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim() <> "" Then
                ' Example: Server "S1", user "u", empty password, catalog "D" and extras Opt="a b"
                ' give Server=S1;UID=u;Database=D;Opt=""a b"" for ForCode and
                ' Server=S1;UID=u;Database=D;Opt="a b" for ForInternal.
                If ct = ConnectStringTypes.ForCode Then
                    Dim strWork$
                    ' Doubling each double quote is the escape used inside VB double-quoted string
                    ' literals.
                    If InStr(m_OtherConnectStringParams, Chr(34)) > 0 Then strWork = m_OtherConnectStringParams.Replace(Chr(34), Chr(34) & Chr(34)) Else strWork = m_OtherConnectStringParams
                    ConnectStr &= ";" & strWork
                Else
                    ConnectStr &= ";" & m_OtherConnectStringParams
                End If
            End If
        End If
        ' Caches the result, so reading m_ConnectString afterwards returns this unmasked form
        ' until another builder overwrites it.
        Me.m_ConnectString = ConnectStr
        Return Me.m_ConnectString
    End Function

    ''' <summary>
    ''' Called by every connection setter, so after an edit the cache holds the quote-doubled form.
    ''' </summary>
    Public Function BuildConnectString() As String
        Return Me._BuildConnectString(ConnectStringTypes.ForCode)
    End Function

    Public Function BuildConnectStringInternal() As String
        Return Me._BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Same layout as _BuildConnectString, but the password is replaced by one asterisk per
    ''' character, so "abc1" shows as "****"; the extra parameters are kept as entered.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        Dim ConnectStr As String = ""
        Dim ViewPassword As String = ""
        Dim i As Integer
        If m_Password IsNot Nothing Then
            If m_Password.Length > 0 Then
                ' Built from the untrimmed length, but the PWD part below is skipped for an
                ' all-blank password, so "   " adds nothing to the string.
                For i = 0 To m_Password.Length - 1 Step 1
                    ViewPassword &= "*"
                Next
            End If
        End If
        ConnectStr &= "Server=" & m_Server
        If m_UserName IsNot Nothing Then
            If m_UserName.Trim() <> "" Then ConnectStr &= ";UID=" & m_UserName
        End If
        If m_Password IsNot Nothing Then
            If m_Password.Trim() <> "" Then ConnectStr &= ";PWD=" & ViewPassword
        End If
        If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then ConnectStr &= ";Database=" & m_Catalog
        End If
        If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim() <> "" Then ConnectStr &= ";" & m_OtherConnectStringParams
        End If
        ' Overwrites the cached m_ConnectString with the masked text, so any read of the
        ' ConnectString property leaves the cache masked.
        Me.m_ConnectString = ConnectStr
        Return Me.m_ConnectString
    End Function

    ''' <summary>
    ''' F4 opens the property view with True, and plain selection uses False; Container and
    ''' XDocument must both be set here, because neither is checked.
    ''' </summary>
    Private Sub DB2SPCRObjectIcon_F4()
        Dim iX As Integer = (Container.Left + Container.Width) / 3
        Dim iY As Integer = (Container.Top + Container.Height) / 5
        XDocument.ShowProperties(True, Me, Me.Name, iX, iY)
	End Sub

    Private Sub DB2SPCRObjectIcon_Selected()
        Dim iX As Integer = (Container.Left + Container.Width) / 3
        Dim iY As Integer = (Container.Top + Container.Height) / 5
        XDocument.ShowProperties(False, Me, Me.Name, iX, iY)
    End Sub

    ''' <summary>
    ''' A double-click behaves exactly like F4.
    ''' </summary>
    Private Sub DB2SPCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
        DB2SPCRObjectIcon_F4()
    End Sub

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        'Gets the connection for the object
        Get
            Return MyConnection
        End Get
    End Property

    ''' <summary>
    ''' Not serialized and not shown in the grid, and its setter leaves the document-changed flag
    ''' alone.
    ''' </summary>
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

    ''' <summary>
    ''' Hidden from the grid, but setting it still flags the document as changed.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.Category("Data Settings")> _
    Public Property ReadAmount() As Long
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal value As Long)
            m_ReadAmount = value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one writes XDocument directly without a Nothing check, so a
    ''' document must be attached.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
            Me.XDocument.DocumentChanged = True
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.Category("Data Settings")> _
    Public Property DataProvider() As String
        Get
            Return m_DNSName
        End Get
        Set(ByVal Value As String)
            m_DNSName = Value
            ' Rebuilds the cache for consistency, although m_DNSName itself is not part of the
            ' string _BuildConnectString produces.
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property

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

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Description("Max seconds to wait for a command to complete"), _
    System.ComponentModel.Category("Data Settings")> _
    Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Negative input is clamped to 0, which ValidateObject then reports as a possible
            ' indefinite wait.
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Setting PreDML or PostDML does not refresh DMLExists; UpdateDMLExists has to run for that.
    ''' </summary>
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

    ''' <summary>
    ''' Action chosen when the pre or post DML fails; both default to AbortJob.
    ''' </summary>
    Public Enum DB2SPPrePostActions
        AbortJob
        ContinueOn
    End Enum

	<System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property OnPreDMLFailure() As DB2SPPrePostActions
		Get
			Return Me.m_OnPreDMLFailure
		End Get
		Set(ByVal Value As DB2SPPrePostActions)
			Me.m_OnPreDMLFailure = Value
            SetDocChanged(True)
		End Set
	End Property

	<System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False)> _
    Public Property OnPostDMLFailure() As DB2SPPrePostActions
		Get
			Return Me.m_OnPostDMLFailure
		End Get
		Set(ByVal Value As DB2SPPrePostActions)
			Me.m_OnPostDMLFailure = Value
            SetDocChanged(True)
		End Set
	End Property

    ''' <summary>
    ''' Edited through UITypeUserPassEditor, which appears in the grid under the user name; the
    ''' password itself is hidden there and set through Password.
    ''' </summary>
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

    ''' <summary>
    ''' Hidden from the grid; every change rebuilds the unmasked connect string.
    ''' </summary>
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

    ''' <summary>
    ''' Always returns the masked form, so passwords never show in the grid; reading it also
    ''' replaces the cached m_ConnectString.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("Connect String used for this Data Object")> _
    Public ReadOnly Property ConnectString() As String
        Get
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
            ' Orders must be unique within the group named by the current Execute value; on a
            ' clash the user is warned and the old order is kept, for example setting 3 when
            ' another BeforeJob object already has 3.
            Dim exo As New ExecutionOrder
            If exo.DoesExecutionOrderExist(Me.XDocument, m_Execute.ToString(), Value) Then
                MsgBox("Execution Order must be a unique integer value across all " & "execution based objects (Stored Procedures, Execute, DataBeacon, and/or " & "FTP)", MsgBoxStyle.OkOnly, "Warning")
            Else
                m_ExecutionOrder = Value
                SetDocChanged(True)
            End If
            exo = Nothing
        End Set
    End Property

    ''' <summary>
    ''' BeforeJob and AfterJob group stand-alone objects for execution ordering, and WithinSequence
    ''' ties the object to a sequence, with no ordering of its own.
    ''' </summary>
    Public Enum DB2SPExecute
        BeforeJob
        AfterJob
        WithinSequence
    End Enum

    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Data Settings"), _
    System.ComponentModel.Description("When the command should execute")> _
    Public Property Execute() As DB2SPExecute
        Get
            Return m_Execute
        End Get
        Set(ByVal Value As DB2SPExecute)
            Dim i As DB2SPExecute = m_Execute
            ' A connected object in a batch job is always forced to WithinSequence, whatever value
            ' was requested, and its execution order is not recomputed.
            If Me.IsConnected() And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                m_Execute = DB2SPExecute.WithinSequence
                SetDocChanged(True)
            ElseIf Not Me.IsConnected() And Value = DB2SPExecute.WithinSequence And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                MsgBox("This object is not currently connected to anything, " & "so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
                m_Execute = i
            ElseIf Me.XDocument.JobType = XDocument.JobTypes.ETLJob And Value = DB2SPExecute.WithinSequence Then
                MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
                m_Execute = i
            Else
                ' A real change of group takes the next free order in the new group; for example,
                ' moving from BeforeJob to AfterJob asks ExecutionOrder for the next AfterJob
                ' slot, while setting the same value keeps the current order.
                If m_Execute <> Value Then
                    Dim execorder As New ExecutionOrder
                    m_ExecutionOrder = execorder.GetNextExecutionOrder(Me.XDocument, Value.ToString())
                End If
                m_Execute = Value
                SetDocChanged(True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The collection is edited through UITypeSPParameters; replacing it flags the document, but
    ''' changes made inside the existing collection do not pass through this setter.
    ''' </summary>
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
    ''' Writes m_Execute directly, skipping every rule in Execute: no connection or job-type check,
    ''' no new execution order and no document-changed flag.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.NotifyParentProperty(True), _
    System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property SetRunWhen() As DB2SPExecute
        Get
            Return m_Execute
        End Get
        Set(ByVal Value As DB2SPExecute)
            m_Execute = Value
        End Set
    End Property
End Class
End Namespace
