' Holds the settings of an editor icon that runs an external command as a job step: command,
' arguments, timeout, output tail, wait mode, when it runs, and its execution order. Property-grid
' edits go into private fields and mark the owning document changed. Persistence goes through the
' xmlExecCRObject mirror. SyncronizeSerializedMembers copies the fields into the mirror before
' saving, and InitializeSerializedMembers copies them back after loading. Clone relies on that
' pair around an XML round-trip, while binary serialization stores the mirror under the key
' "xmlExec". The ExecutionOrder helper assigns orders and checks that each order is unique within
' a run-timing group.
Option Strict Off
Imports System.Xml.Serialization
Imports System.Web.UI
Imports PelreTo
Imports PelreTo.PririRia
Imports XDoc.Base
Imports ActiproSoftware.Products.SyntaxEditor
Imports XDoc.AldaZo.CRObjectIcon
Imports System.ComponentModel


Namespace AldaZo
''' <summary>
''' Every editable property is marked XmlIgnore, so XmlSerializer persists this object's own
''' settings only through the public xmlExec field.
''' </summary>
<Serializable()> _
Public Class ExecCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable


#Region " MyBase Overrides "

    ''' <summary>
    ''' These two are runtime links set by the first constructor or SetExternalMembers. They never
    ''' enter the mirror, so deserialized or cloned objects lack them until SetExternalMembers is
    ''' called.
    ''' </summary>
    Private MyConnection As SmartConnection
    Private ServerWaitTime As Integer


    Private m_Command As String
    Private m_CommandLineArgs As String
    Private m_Timeout As Integer
    Private m_Tail As Integer
    ''' <summary>
    ''' Execution orders are grouped by this value: uniqueness checks and automatic numbering both
    ''' use m_Runtime.ToString as the group.
    ''' </summary>
    Private m_Runtime As ExecRuntimes
    Private m_ExecutionOrder As Integer
    ''' <summary>
    ''' No constructor assigns this field, so it starts at the enum's zero value, Wait.
    ''' </summary>
    Private m_WaitType As WaitTypes



    ''' <summary>
    ''' Stored in the mirror as integers 0, 1 and 2 in declaration order.
    ''' </summary>
    Public Enum ExecRuntimes
        BeforeJob
        AfterJob
        WithinSequence
    End Enum


    Public Enum WaitTypes
        Wait
        NoWait
    End Enum


    ''' <summary>
    ''' Replaced with an empty instance by Initialize. It only holds current values right after
    ''' SyncronizeSerializedMembers or after loading.
    ''' </summary>
    Public xmlExec As xmlExecCRObject
    
#Region " New Methods "

    ''' <summary>
    ''' Each new icon starts in the BeforeJob group and takes the next free order there from the
    ''' document.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                   ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)

        MyBase.New(pDoc, pContainer, CRObjectType)

        MyConnection = ptrConn
        ServerWaitTime = WaitTime

        m_Command = ""
        m_CommandLineArgs = ""
        m_Timeout = 0
        m_Tail = 0
        m_Runtime = ExecRuntimes.BeforeJob

        ' set the execution order automatically
        Dim Order As New ExecutionOrder
        ' The group name passed here must match the m_Runtime default set just above, or the order
        ' would be numbered in the wrong group.
        m_ExecutionOrder = Order.GetNextExecutionOrder(pDoc, ExecRuntimes.BeforeJob.ToString)
        Order = Nothing

        ' Initialize runs last so the mirror exists and the F4/selection handlers are attached
        ' before the icon is used.
        Initialize()
    End Sub


    ''' <summary>
    ''' Used by XmlSerializer and the deserialization constructor. With no document there is nothing
    ''' to number against, so the order stays 0.
    ''' </summary>
    Public Sub New()

        MyConnection = Nothing
        ServerWaitTime = 0
        m_Command = ""
        m_CommandLineArgs = ""
        m_Timeout = 0
        m_Tail = 0
        m_Runtime = ExecRuntimes.BeforeJob
        m_ExecutionOrder = 0

        Initialize()
    End Sub

    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)

        ' Chaining to New() creates a fresh mirror and handlers first, which the stored mirror
        ' then overwrites. A missing or mistyped "xmlExec" entry leaves xmlExec as Nothing.
        Me.New()

        Try
            xmlExec = CType(info.GetValue("xmlExec", GetType(xmlExecCRObject)), xmlExecCRObject)
        Catch Ex As Exception
            xmlExec = Nothing
        End Try

        ' The base class reads the remaining entries from the same info. The private fields are
        ' not filled from xmlExec at this point.
        Me.Deserialize(info, context)

    End Sub

    ''' <summary>
    ''' Writes the mirror as it stands without syncing it first, so SyncronizeSerializedMembers must
    ''' run beforehand for current edits to be saved.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("xmlExec", xmlExec)
        Me.Serialize(info, context)

    End Sub

    ''' <summary>
    ''' Each call attaches another pair of handlers, so it is meant to run once per instance, from
    ''' the constructors.
    ''' </summary>
    Public Overloads Sub Initialize()

        xmlExec = New xmlExecCRObject

        AddHandler CRObjectF4, AddressOf ExecCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf ExecCRObjectIcon_Selected

    End Sub

    ''' <summary>
    ''' Produces the copy by an XML round-trip. The copy is built through the parameterless
    ''' constructor, so it has no connection or wait time.
    ''' </summary>
    Public Shadows Function Clone() As ExecCRObjectIcon

        Dim Ser As System.Xml.Serialization.XmlSerializer
        Dim NewObject As ExecCRObjectIcon

        Try
            ' create a serializer based on the ExecCRObjectIcon type
            Ser = New XmlSerializer(GetType(ExecCRObjectIcon))
            Dim Str As New System.IO.MemoryStream

            ' serialize the object
            Me.SyncronizeSerializedMembers()
            Ser.Serialize(Str, Me)
            ' Rewinds the stream so deserialization reads from the start rather than from the end
            ' left by Serialize.
            Str.Seek(0, IO.SeekOrigin.Begin)

            ' deserialize the object into a duplicate
            NewObject = Ser.Deserialize(Str)
            ' After deserialization the settings exist only in the copy's mirror, and this moves
            ' them into the fields the properties read.
            NewObject.InitializeSerializedMembers()
        Catch Exc As Exception
            Throw Exc
        End Try

        Return NewObject

    End Function

    Public Sub InitCacheProperties()



    End Sub

    ''' <summary>
    ''' Only a blank or whitespace-only command is checked. For example, a Command of "   " trims to
    ''' "" and yields one Error warning named "Name (Alias)". With no warnings the method returns
    ''' Nothing rather than an empty list.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList

        Dim ObjectWarnings As New ArrayList
        Dim Warn As ValidationWarningClass

        ' verify command is populated
        If m_Command.Trim = "" Then
            Warn = New ValidationWarningClass
            Warn.WarningType = ValidationWarningClass.WarningTypes.Error
            Warn.ObjectName = Me.Name & " (" & Me.Alias & ")"
            Warn.ObjectType = "Execute"
            Warn.Comment = "Command property cannot be null"
            ObjectWarnings.Add(Warn)
        End If

        If ObjectWarnings.Count = 0 Then ObjectWarnings = Nothing
        Return ObjectWarnings

    End Function


#End Region




#End Region


    ''' <summary>
    ''' The null check lets setters run on an instance that has no document yet, such as one built
    ''' by the parameterless constructor.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)

        If Not (Me.XDocument Is Nothing) Then
            Me.XDocument.DocumentChanged = Value
        End If

    End Sub

#Region " RXObjectIcon Overrides "

    ''' <summary>
    ''' Selection and F4 differ only in the first argument passed to ShowProperties. The position is
    ''' derived from the container: Left 100 with Width 50 gives x = 150/3 = 50, and Top 40 with
    ''' Height 60 gives y = 100/5 = 20.
    ''' </summary>
    Private Sub ExecCRObjectIcon_Selected()

        Me.XDocument.ShowProperties(False, Me, Me.Name, CInt((Me.Container.Left + Me.Container.Width) / 3), _
        CInt((Me.Container.Top + Me.Container.Height) / 5))

    End Sub

    ''' <summary>
    ''' Also reached from a double-click through ExecCRObjectIcon_DblClick.
    ''' </summary>
    Private Sub ExecCRObjectIcon_F4()

        Me.XDocument.ShowProperties(True, Me, Me.Name, CInt((Me.Container.Left + Me.Container.Width) / 3), _
        CInt((Me.Container.Top + Me.Container.Height) / 5))

    End Sub

#End Region


    <XmlIgnore()> _
    <Browsable(True)> _
    <Category("Data Settings")> _
    <Description("Command to execute")> _
    Public Property Command() As String
        Get
            Return m_Command
        End Get
        Set(ByVal Value As String)
            m_Command = Value
            SetDocChanged(True)
        End Set
    End Property


    <Browsable(False)> _
    <XmlIgnore()> _
    Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
            ' Unlike the other setters, this one sets the flag directly and skips SetDocChanged,
            ' so it needs XDocument to be set.
            Me.XDocument.DocumentChanged = True
        End Set
    End Property

    <XmlIgnore()> _
    <Browsable(True)> _
    <Description("Wait = Wait until command completes, NoWait = Execute and continue processing")> _
    <Category("Data Settings")> _
    Public Property WaitType() As WaitTypes
        Get
            Return m_WaitType
        End Get
        Set(ByVal Value As WaitTypes)
            m_WaitType = Value
            SetDocChanged(True)
        End Set
    End Property

    <Description("Command Line Arguments")> _
    <Browsable(True)> _
    <XmlIgnore()> _
    <Category("Data Settings")> _
    Public Property CommandLineArguments() As String
        Get
            Return m_CommandLineArgs
        End Get
        Set(ByVal Value As String)
            m_CommandLineArgs = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings")> _
    <Description("Timeout if command does not complete in 'x' seconds (0 = forever)")> _
    <XmlIgnore()> _
    <Browsable(True)> _
    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
            SetDocChanged(True)
        End Set
    End Property


    <Description("Only return last 'x' characters from return output (0 = all)")> _
   <XmlIgnore()> _
   <Category("Data Settings")> _
   <Browsable(True)> _
    Public Property TailOutput() As Integer
        Get
            Return m_Tail
        End Get
        Set(ByVal Value As Integer)
            m_Tail = Value
            SetDocChanged(True)
        End Set
    End Property

    <Category("Data Settings")> _
    <Description("When multiple Execute, DataBeacon and/or FTP objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence.")> _
    <XmlIgnore()> _
    <Browsable(True)> _
    Public Property ExecutionOrder() As Integer
        Get
            Return m_ExecutionOrder
        End Get
        Set(ByVal Value As Integer)
            ' The proposed order is checked only within the current run-timing group. A duplicate
            ' shows a warning and leaves both the order and the document-changed flag untouched.
            Dim ExecOrder As New ExecutionOrder

            If ExecOrder.DoesExecutionOrderExist(Me.XDocument, m_Runtime.ToString, Value) Then
                MsgBox("Execution Order must be a unique integer value across all execution based objects (Execute, DataBeacon, and/or FTP)", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, MsgBoxStyle), "Warning")
            Else
                m_ExecutionOrder = Value
                SetDocChanged(True)
            End If

            ExecOrder = Nothing
        End Set
    End Property


    ''' <summary>
    ''' Hidden from the grid. It sets the timing directly, with none of the checks, renumbering or
    ''' change flag that the Execute setter applies.
    ''' </summary>
    <XmlIgnore()> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    <Browsable(False)> _
    <NotifyParentProperty(True)> _
    Public Property SetRunWhen() As ExecRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As ExecRuntimes)
            m_Runtime = Value
        End Set
    End Property


    <XmlIgnore()> _
    <Description("When the command should execute")> _
    <Browsable(True)> _
    <Category("Data Settings")> _
    Public Property Execute() As ExecRuntimes
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As ExecRuntimes)
            ' The branches run in order. In a batch job a connected icon is forced to
            ' WithinSequence whatever value was asked for, and its order is not renumbered.
            Dim Original As ExecRuntimes = m_Runtime

            ' The non-short-circuit And evaluates every operand, so XDocument must be set whenever
            ' this setter runs.
            If Me.IsConnected And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                ' you can only set it to run inside a sequence
                m_Runtime = ExecRuntimes.WithinSequence
                SetDocChanged(True)
            ElseIf Not Me.IsConnected And Value = ExecRuntimes.WithinSequence And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                'don't allow the user to set it to WithinSequence if its not connected to anything
                MsgBox("This object is not currently connected to anything, so it cannot run within a Sequence.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MsgBoxStyle), "Informational")
                m_Runtime = Original
            ElseIf Me.XDocument.JobType = XDocument.JobTypes.ETLJob And Value = ExecRuntimes.WithinSequence Then
                ' you cannot run anything within a sequence
                MsgBox("This object can only be run as a stand alone object in ETL Job processes.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MsgBoxStyle), "Informational")
                m_Runtime = Original
            Else
                ' set the execution order automatically
                If m_Runtime <> Value Then
                    Dim Order As New ExecutionOrder
                    m_ExecutionOrder = Order.GetNextExecutionOrder(Me.XDocument, Value.ToString)
                End If

                m_Runtime = Value
                SetDocChanged(True)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Restores the links that serialization does not carry, after the base class reattaches the
    ''' document, container and image lists.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
    ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, _
    ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)

        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime

    End Sub


    ''' <summary>
    ''' Must run before any save or Clone, because the mirror is the only serialized copy of these
    ''' seven settings.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()

        xmlExec.m_Command = m_Command
        xmlExec.m_CommandLineArgs = m_CommandLineArgs
        xmlExec.m_Timeout = m_Timeout
        xmlExec.m_Tail = m_Tail
        xmlExec.m_Runtime = m_Runtime
        xmlExec.m_ExecutionOrder = m_ExecutionOrder
        xmlExec.m_WaitType = m_WaitType

        MyBase.SyncronizeSerializedMembers()

    End Sub

    ''' <summary>
    ''' Reverses SyncronizeSerializedMembers after loading, and needs xmlExec to be non-null.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()

        m_Command = xmlExec.m_Command
        m_CommandLineArgs = xmlExec.m_CommandLineArgs
        m_Timeout = xmlExec.m_Timeout
        m_Tail = xmlExec.m_Tail
        m_Runtime = xmlExec.m_Runtime
        m_ExecutionOrder = xmlExec.m_ExecutionOrder
        m_WaitType = xmlExec.m_WaitType

        MyBase.InitializeSerializedMembers()

    End Sub

    ''' <summary>
    ''' Handles CRObjectDblClick event raised by parent CRObjectIcon class
    ''' </summary>
    ''' <param name="sender">This ExecCRObjectIcon object</param>
    ''' <param name="e">Event data</param>
    Private Sub ExecCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick

        ' Double-click opens the properties the same way F4 does.
        ExecCRObjectIcon_F4()

    End Sub

    <XmlIgnore()> _
    <Browsable(False)> _
    Public ReadOnly Property Connection() As SmartConnection
        Get
            Return Me.MyConnection
        End Get
    End Property

    <XmlIgnore()> _
    <Browsable(False)> _
    Public ReadOnly Property WaitTime() As Integer
        Get
            Return Me.ServerWaitTime
        End Get
    End Property

End Class

#Region " Serialization Class "

''' <summary>
''' Public fields let XmlSerializer write them, while ISerializable controls the binary format with
''' one named entry per field.
''' </summary>
<Serializable()> _
Public Class xmlExecCRObject
    Implements System.Runtime.Serialization.ISerializable
    Public m_Command As String
    Public m_CommandLineArgs As String
    Public m_Timeout As Integer
    Public m_Tail As Integer
    Public m_Runtime As ExecCRObjectIcon.ExecRuntimes
    Public m_ExecutionOrder As Integer
    Public m_WaitType As ExecCRObjectIcon.WaitTypes

    Public Sub New()
        ' parameterless constructor is required for serialization
    End Sub

    ''' <summary>
    ''' Each entry is read in its own Try, so a missing or mistyped key resets only that field to
    ''' its default. A stream without m_WaitType still loads the other six.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)

        ' Get the values from info and assign them to the appropriate properties
        Try
            m_Command = CType(info.GetValue("m_Command", GetType(String)), String)
        Catch Exc As Exception
            m_Command = ""
        End Try

        Try
            m_CommandLineArgs = CType(info.GetValue("m_CommandLineArgs", GetType(String)), String)
        Catch Exc As Exception
            m_CommandLineArgs = ""
        End Try

        Try
            m_Timeout = CType(info.GetValue("m_Timeout", GetType(Integer)), Integer)
        Catch Exc As Exception
            m_Timeout = 0
        End Try

        Try
            m_Tail = CType(info.GetValue("m_Tail", GetType(Integer)), Integer)
        Catch Exc As Exception
            m_Tail = 0
        End Try

        Try
            ' Read as Integer to match the CInt value written by GetObjectData, then cast to the
            ' enum without a range check.
            m_Runtime = CType(info.GetValue("m_Runtime", GetType(Integer)), ExecCRObjectIcon.ExecRuntimes)
        Catch Exc As Exception
            m_Runtime = ExecCRObjectIcon.ExecRuntimes.BeforeJob
        End Try

        Try
            m_ExecutionOrder = CType(info.GetValue("m_ExecutionOrder", GetType(Integer)), Integer)
        Catch Exc As Exception
            m_ExecutionOrder = 0
        End Try

        Try
            ' Stored values map explicitly: 0 becomes Wait, 1 becomes NoWait, and any other value,
            ' such as 5, falls back to Wait.
            Select Case CType(info.GetValue("m_WaitType", GetType(Integer)), Integer)
                Case 0
                    m_WaitType = ExecCRObjectIcon.WaitTypes.Wait
                Case 1
                    m_WaitType = ExecCRObjectIcon.WaitTypes.NoWait
                Case Else
                    m_WaitType = ExecCRObjectIcon.WaitTypes.Wait
            End Select
        Catch Exc As Exception
            m_WaitType = ExecCRObjectIcon.WaitTypes.Wait
        End Try

    End Sub

    ''' <summary>
    ''' Enums are written as Integer so the GetType(Integer) reads in the constructor match their
    ''' type.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("m_Command", m_Command)
        info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
        info.AddValue("m_Timeout", m_Timeout)
        info.AddValue("m_Tail", m_Tail)
        info.AddValue("m_Runtime", CInt(m_Runtime))
        info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
        info.AddValue("m_WaitType", CInt(m_WaitType))

    End Sub

End Class

#End Region

End Namespace
