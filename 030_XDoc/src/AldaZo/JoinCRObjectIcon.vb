' Puts a join step on the design surface as an icon and opens a mapping dialog when the icon is
' double-clicked. The icon keeps optional pre-join and post-join code, an error limit for
' aborting, and an execution order. These settings live in private fields that the property grid
' edits. Before a save or clone, SyncronizeSerializedMembers copies them into the public xmlJoin
' holder, and InitializeSerializedMembers copies them back afterwards, so the two calls must
' bracket every round trip. While the mapping dialog is open, selecting the icon or pressing F4 no
' longer moves the property window.
Imports PelreTo.PririRia
Imports CRHash.CRHashTables
Imports System.Collections
Imports System.ComponentModel
Imports CRFs.CRStructure
Imports System.Drawing.Design
Imports ActiproSoftware.SyntaxEditor
Imports System.IO
Imports System.Xml.Serialization
Imports XDoc.DataPipesXMLObject
Imports CRWizard.DataPipesTables
Imports System.Runtime.Serialization
Imports XDoc.Properties

Namespace AldaZo
    <Serializable()> _
    Public Class JoinCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable


#Region " Private Members "

        ''' <summary>
        ''' Connection and wait time passed to the code store dialog. They come from the full
        ''' constructor or SetExternalMembers; the parameterless constructor sets them to Nothing
        ''' and 0, and the deserializing constructor leaves them at their defaults.
        ''' </summary>
        Private MyConnection As SmartConnection
        Private ServerWaitTime As Integer

        'Integers
        Private m_ExecutionOrder As Integer
        'Strings
        Private m_PreJoinCode As String
        Private m_PostJoinCode As String

        ''' <summary>
        ''' Error count at which the job aborts, defaulting to 1; the AbortOnXErrors getter turns
        ''' any negative value into 0.
        ''' </summary>
        Private m_AbortOnXErrors As Integer

        ''' <summary>
        ''' True only while the mapping dialog opened by a double-click is showing; the selection
        ''' and F4 handlers check it and do nothing while it is set.
        ''' </summary>
        Private m_InMappingWindow As Boolean

#End Region

        ''' <summary>
        ''' This field is public, so XmlSerializer writes it, while it skips the XmlIgnore
        ''' properties. It carries the join settings through Clone and binary serialization, but it
        ''' holds current values only after SyncronizeSerializedMembers has run.
        ''' </summary>
        Public xmlJoin As xmlJoinCRObject

#Region " HashDataPipeCRObjectIcon "

        ''' <summary>
        ''' Sets the same defaults as the parameterless constructor but keeps the caller's
        ''' connection and wait time; Initialize then creates an empty xmlJoin and hooks the
        ''' selection and F4 handlers.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)

            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            m_PreJoinCode = ""
            m_PostJoinCode = ""
            m_AbortOnXErrors = 1
            m_InMappingWindow = False

            Initialize()
        End Sub

        ''' <summary>
        ''' Used by XmlSerializer when Clone deserializes a copy; the connection and wait time stay
        ''' unset until SetExternalMembers is called.
        ''' </summary>
        Public Sub New()
            MyConnection = Nothing
            ServerWaitTime = 0
            m_PreJoinCode = ""
            m_PostJoinCode = ""
            m_AbortOnXErrors = 1
            m_InMappingWindow = False

            Initialize()
        End Sub

        ''' <summary>
        ''' Binary deserialization entry point. Initialize hooks the handlers and creates a holder,
        ''' the stored xmlJoin then replaces that holder, and the base Deserialize restores the
        ''' inherited state. This constructor copies nothing from xmlJoin into the private fields.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Initialize()
            Try
                m_InMappingWindow = False
                If xmlJoin Is Nothing Then
                    xmlJoin = New xmlJoinCRObject
                End If

                ' If the entry is missing or cannot be read, the Catch leaves xmlJoin as a new empty object.
                xmlJoin = CType(info.GetValue("xmlJoin", GetType(xmlJoinCRObject)), xmlJoinCRObject)
            Catch ex As Exception
                xmlJoin = New xmlJoinCRObject
            End Try

            Deserialize(info, context)
        End Sub

        ''' <summary>
        ''' Writes xmlJoin as it stands, so it holds the current private values only if
        ''' SyncronizeSerializedMembers ran first; Serialize then adds the inherited data.
        ''' </summary>
        Public Shadows Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlJoin", xmlJoin)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Initializes all internal members to their default or static values
        ''' </summary>
        Private Sub Initialize()
            xmlJoin = New xmlJoinCRObject

            ' Each constructor calls Initialize once, so each instance subscribes once to each
            ' event.
            AddHandler CRObjectSelected, AddressOf JoinCRObjectIcon_Selected
            AddHandler CRObjectF4, AddressOf JoinCRObjectIcon_F4
        End Sub

        ''' <summary>
        ''' Allows an object to be cloned through XML Serialization
        ''' </summary>
        ''' <returns>Cloned Object</returns>
        Public Function Clone() As JoinCRObjectIcon
            Try
                Dim oSerializer As New XmlSerializer(GetType(JoinCRObjectIcon))
                Dim oStream As New MemoryStream
                ' Copies the private settings into xmlJoin, which is the only carrier of the join
                ' data that XmlSerializer writes, because the matching properties carry XmlIgnore.
                SyncronizeSerializedMembers()
                oSerializer.Serialize(oStream, Me)
                oStream.Seek(0, SeekOrigin.Begin)

                Dim newObject As JoinCRObjectIcon = DirectCast(oSerializer.Deserialize(oStream), JoinCRObjectIcon)
                ' Restores the private fields from the deserialized xmlJoin; without this call the
                ' clone would keep the defaults set by its parameterless constructor.
                newObject.InitializeSerializedMembers()

                Return newObject
            Catch exp As Exception
                Throw exp
            End Try

        End Function

        Public Sub InitCacheProperties()
        End Sub

        ''' <summary>
        ''' Returns Nothing rather than an empty list when both checks pass, so callers must test
        ''' for Nothing. A value of only spaces, such as "  ", counts as empty after Trim.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim arr As New ArrayList
            Dim warn As ValidationWarningClass

            If Me.Alias.Trim = "" Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "JoinObject"
                warn.Comment = "Alias cannot be null"
                arr.Add(warn)
            End If

            If Me.Name.Trim = "" Then
                warn = New ValidationWarningClass
                warn.WarningType = ValidationWarningClass.WarningTypes.Error
                warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                warn.ObjectType = "JoinObject"
                warn.Comment = "Object Name property cannot be null"
                arr.Add(warn)
            End If


            If arr.Count = 0 Then
                arr = Nothing
            End If

            Return arr
        End Function

        ''' <summary>
        ''' Marks the owning document as modified, and skips the flag when no document is attached.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

#Region " Properties "

        Private Sub JoinCRObjectIcon_F4()
            If m_InMappingWindow Then
                Exit Sub
            Else
                ' Places the property window at a third of the container's right edge and a fifth
                ' of its bottom edge. The "/" operator yields a Double that is rounded into the
                ' Integer, so Left 100 plus Width 201 gives 301 / 3 = 100.33, which is stored as
                ' 100. F4 passes True where selection passes False.
                Dim x As Integer = (Me.Container.Left + Me.Container.Width) / 3
                Dim y As Integer = (Me.Container.Top + Me.Container.Height) / 5

                Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
            End If
        End Sub

        Private Sub JoinCRObjectIcon_Selected()
            If m_InMappingWindow Then
                Exit Sub
            Else
                Dim x As Integer = (Me.Container.Left + Me.Container.Width) / 3
                Dim y As Integer = (Me.Container.Top + Me.Container.Height) / 5

                Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
            End If
        End Sub

        <XmlIgnore(), Browsable(False)> Public ReadOnly Property InMappingWindow() As Boolean
            Get
                Return m_InMappingWindow
            End Get
        End Property

        ''' <summary>
        ''' Holds the stored pre-join code for code that reads or sets it directly; the setter also
        ''' flags the document as changed.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public Property InternalPreJoinCode() As String
            Get
                Return m_PreJoinCode
            End Get
            Set(ByVal Value As String)
                m_PreJoinCode = Value
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> Public Property InternalPostJoinCode() As String
            Get
                Return m_PostJoinCode
            End Get
            Set(ByVal Value As String)
                m_PostJoinCode = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Always shows the fixed text "Code..." in the property grid and does not store an
        ''' assigned value; assigning only flags the document changed. The grid uses
        ''' UITypePreJoinCode as the editor, and the code text itself lives in InternalPreJoinCode.
        ''' </summary>
        <XmlIgnore()> _
        <Editor(GetType(UITypePreJoinCode), GetType(UITypeEditor))> _
        <Category("Code")> _
        <Description("This code will be executed prior to this Join process")> _
        Public Property PreJoinCode() As String
            Get
                Return "Code..."
            End Get
            Set(ByVal Value As String)
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Works like PreJoinCode, with UITypePostJoinCode as the editor and the text held in
        ''' InternalPostJoinCode.
        ''' </summary>
        <XmlIgnore()> _
        <Editor(GetType(UITypePostJoinCode), GetType(UITypeEditor))> _
        <Category("Code")> _
        <Description("This code will be executed after this Join process finishes successfully")> _
        Public Property PostJoinCode() As String
            Get
                Return "Code..."
            End Get
            Set(ByVal Value As String)
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("If this transform process generates X number of errors, the job will automatically Abort (set to 0 to allow all errors)")> _
        Public Property AbortOnXErrors() As Integer
            Get
                ' A negative value such as -5 is reset to 0 in the field itself on read, so
                ' SyncronizeSerializedMembers, which reads the field directly, sees 0 only after
                ' this getter has run.
                If m_AbortOnXErrors < 0 Then m_AbortOnXErrors = 0
                Return m_AbortOnXErrors
            End Get
            Set(ByVal Value As Integer)
                m_AbortOnXErrors = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Read-only in the grid; the value is set through InternalExecutionOrder, which, unlike
        ''' the other setters, does not flag the document changed.
        ''' </summary>
        <XmlIgnore()> _
        <Category("Data Settings"), Browsable(True)> _
        <Description("Execution Order")> _
        Public ReadOnly Property ExecutionOrder() As Integer
            Get
                Return m_ExecutionOrder
            End Get
        End Property

        <XmlIgnore(), Browsable(False)> Public Overrides Property ColumnLayout() As CRFileStructure
            Get
                Return MyBase.ColumnLayout
            End Get
            Set(ByVal Value As CRFileStructure)
                MyBase.ColumnLayout = Value
                Me.XDocument.DocumentChanged = True
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property InternalExecutionOrder() As Integer
            Get
                Return m_ExecutionOrder
            End Get
            Set(ByVal Value As Integer)
                m_ExecutionOrder = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Reattaches the document, container and image lists through the base overload, then
        ''' restores the connection and wait time, which serialization does not carry.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, _
                                                    ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)

            Me.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

            MyConnection = ptrConn
            ServerWaitTime = WaitTime

        End Sub

        ''' <summary>
        ''' Must run before any serialization so that xmlJoin holds current values; the base call
        ''' then synchronizes the inherited members.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()

            xmlJoin.m_ExecutionOrder = m_ExecutionOrder
            xmlJoin.m_PostJoinCode = m_PostJoinCode
            xmlJoin.m_PreJoinCode = m_PreJoinCode
            xmlJoin.m_AbortOnXErrors = m_AbortOnXErrors


            MyBase.SyncronizeSerializedMembers()

        End Sub

        ''' <summary>
        ''' Copies xmlJoin back into the private fields after deserialization, then lets the base
        ''' restore its own members.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()

            m_ExecutionOrder = xmlJoin.m_ExecutionOrder
            m_PreJoinCode = xmlJoin.m_PreJoinCode
            m_PostJoinCode = xmlJoin.m_PostJoinCode
            m_AbortOnXErrors = xmlJoin.m_AbortOnXErrors


            MyBase.InitializeSerializedMembers()

        End Sub

        Private Sub JoinCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
            Dim myForm As MappingForm = Nothing

            Try
                ' While this flag is set, the selection and F4 handlers return at once.
                m_InMappingWindow = True

                myForm = New MappingForm(Me.XDocument, Me.Tag)

                AddHandler myForm.CodeStoreClick, AddressOf Me.CodeStore_Click

                myForm.Caption = Me.Name

                myForm.InitializeIntellisenseForVB()
                myForm.ConfigureSyntaxEditorForVB()
                myForm.ShowDialog()

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ' The Finally block clears the flag and disposes the form even when construction
                ' or ShowDialog throws; the error is shown in a message box and not passed to the
                ' caller.
                m_InMappingWindow = False
                If Not myForm Is Nothing Then
                    myForm.Dispose()
                    myForm = Nothing
                End If
            End Try

        End Sub

        Public Sub CodeStore_Click()
            ' Uses the stored connection and wait time, which the full constructor or
            ' SetExternalMembers supplies, together with the document's current roles.
            Dim CSadmin As New CodeStoreAdmin(MyConnection, ServerWaitTime, Me.XDocument.CurrentRoles)

            CSadmin.ShowDialog()
        End Sub


        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property WaitTime() As Integer
            Get
                Return ServerWaitTime
            End Get
        End Property

#End Region

    End Class


    ''' <summary>
    ''' Serializable holder for the join settings that JoinCRObjectIcon copies in and out; it writes
    ''' four entries keyed by field name.
    ''' </summary>
    <Serializable()> Public Class xmlJoinCRObject
        Implements ISerializable

        Public m_ExecutionOrder As Integer
        Public m_PreJoinCode As String
        Public m_PostJoinCode As String
        Public m_AbortOnXErrors As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                ' Each entry is read in its own Try, so a missing or unreadable entry falls back
                ' on its own: 0 for the execution order, an empty string for each code text, and 1
                ' for the abort count, matching the icon's defaults.
                m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
            Catch
                m_ExecutionOrder = 0
            End Try

            Try
                m_PreJoinCode = info.GetValue("m_PreJoinCode", GetType(String))
                ' A stored Nothing also becomes an empty string, so neither code field is Nothing
                ' after this constructor.
                If m_PreJoinCode Is Nothing Then m_PreJoinCode = ""
            Catch
                m_PreJoinCode = ""
            End Try

            Try
                m_PostJoinCode = info.GetValue("m_PostJoinCode", GetType(String))
                If m_PostJoinCode Is Nothing Then m_PostJoinCode = ""
            Catch
                m_PostJoinCode = ""
            End Try

            Try
                m_AbortOnXErrors = info.GetValue("m_AbortOnXErrors", GetType(Integer))
            Catch
                m_AbortOnXErrors = 1
            End Try
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
            info.AddValue("m_PreJoinCode", m_PreJoinCode)
            info.AddValue("m_PostJoinCode", m_PostJoinCode)
            info.AddValue("m_AbortOnXErrors", m_AbortOnXErrors)
        End Sub

    End Class

End Namespace
