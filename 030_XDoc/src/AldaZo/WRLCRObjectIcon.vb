Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Job step that runs the Retail Link call (code store items RetailLinkCallFunction and
    ''' RetailLinkCallFunctionCheckStatusForSequence, filled with the alias and name). It cannot be
    ''' linked in an ETL job: it runs before or after the job, in ExecutionOrder, or as a step of a
    ''' batch sequence. The state is saved through the xmlWRLCRObject holder.
    ''' </summary>
    <Serializable()> _
    Public Class WRLCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' The names BeforeJob and AfterJob are compared as text with the compiler's exec groups.
        ''' </summary>
        Public Enum WRLRuntimes As Integer
            BeforeJob
            AfterJob
            WithinSequence
        End Enum

        ''' <summary>
        ''' Runtime-only: the connection is not serialized and is supplied again through
        ''' SetExternalMembers.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As PelreTo.PririRia.SmartConnection
        Private m_ServerWaitTime As Integer
        Private m_Execute As WRLRuntimes
        Private m_ExecutionOrder As Integer

        ''' <summary>
        ''' Public so XmlSerializer writes it; it holds the values copied by
        ''' SyncronizeSerializedMembers.
        ''' </summary>
        Public xmlWRLCRObject As xmlWRLCRObjectIcon

        ''' <summary>
        ''' A new step runs before the job and takes the next free order of that group.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()
            Dim eo As New ExecutionOrder
            m_ExecutionOrder = eo.GetNextExecutionOrder(pDoc, WRLRuntimes.BeforeJob.ToString)
        End Sub

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            m_ExecutionOrder = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' Restores the holder objects only; InitializeSerializedMembers copies them into the
        ''' fields. A missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                xmlWRLCRObject = CType(info.GetValue("xmlWRLCRObject", GetType(xmlWRLCRObjectIcon)), xmlWRLCRObjectIcon)
            Catch ex As Exception
                xmlWRLCRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlWRLCRObject", xmlWRLCRObject)
            Serialize(info, context)
        End Sub

        Private Sub Initialize()
            m_Execute = WRLRuntimes.BeforeJob
            xmlWRLCRObject = New xmlWRLCRObjectIcon
            AddHandler CRObjectF4, AddressOf WRLCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf WRLCRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Does nothing while no document is attached.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
        End Sub

        Public Overrides Sub SyncronizeSerializedMembers()
            xmlWRLCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlWRLCRObject.m_Execute = m_Execute
            xmlWRLCRObject.m_ExecutionOrder = m_ExecutionOrder
            MyBase.SyncronizeSerializedMembers()
        End Sub

        Public Overrides Sub InitializeSerializedMembers()
            If xmlWRLCRObject IsNot Nothing Then
                m_ServerWaitTime = xmlWRLCRObject.m_ServerWaitTime
                m_Execute = xmlWRLCRObject.m_Execute
                m_ExecutionOrder = xmlWRLCRObject.m_ExecutionOrder
            Else
                xmlWRLCRObject = New xmlWRLCRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Returns Nothing, not an empty list, when there is nothing to report.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Warnings As New ArrayList
            If [Alias].Trim = "" Then AddWarning(Warnings, "Alias cannot be null")
            If Name.Trim = "" Then AddWarning(Warnings, "Object Name property cannot be null")
            If m_Execute = WRLRuntimes.WithinSequence AndAlso Not Me.IsConnected() Then
                AddWarning(Warnings, "Execute is WithinSequence but the object is not connected to a sequence")
            End If
            If Warnings.Count = 0 Then Warnings = Nothing
            Return Warnings
        End Function

        Private Sub AddWarning(ByVal Warnings As ArrayList, ByVal Comment As String)
            Dim twc As New ValidationWarningClass
            twc.WarningType = ValidationWarningClass.WarningTypes.Error
            twc.ObjectName = Name & " (" & [Alias] & ")"
            twc.ObjectType = "RETAILLINK"
            twc.Comment = Comment
            Warnings.Add(twc)
        End Sub

        Private Sub WRLCRObjectIcon_F4()
            Dim iX As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim iY As Integer = CInt((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(True, Me, Me.Name, iX, iY)
        End Sub

        Private Sub WRLCRObjectIcon_Selected()
            Dim iX As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim iY As Integer = CInt((Container.Top + Container.Height) / 5)
            XDocument.ShowProperties(False, Me, Me.Name, iX, iY)
        End Sub

        Private Sub WRLCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
            WRLCRObjectIcon_F4()
        End Sub

        <XmlIgnore(), Browsable(False)> _
        Public Property WaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property

        ''' <summary>
        ''' The same rules as the other execution objects: in a batch process a connected step runs
        ''' within the sequence; an ETL job runs it only before or after the job.
        ''' </summary>
        <XmlIgnore(), Browsable(True), Category("Data Settings"), Description("When the Retail Link call should execute")> _
        Public Property Execute() As WRLRuntimes
            Get
                Return m_Execute
            End Get
            Set(ByVal Value As WRLRuntimes)
                Dim i As WRLRuntimes = m_Execute
                If Me.IsConnected() And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                    m_Execute = WRLRuntimes.WithinSequence
                    SetDocChanged(True)
                ElseIf Not Me.IsConnected() And Value = WRLRuntimes.WithinSequence And Me.XDocument.JobType = XDocument.JobTypes.BatchProcess Then
                    MsgBox("This object is not currently connected to anything, " & "so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
                    m_Execute = i
                ElseIf Me.XDocument.JobType = XDocument.JobTypes.ETLJob And Value = WRLRuntimes.WithinSequence Then
                    MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
                    m_Execute = i
                Else
                    If m_Execute <> Value Then
                        Dim execorder As New ExecutionOrder
                        m_ExecutionOrder = execorder.GetNextExecutionOrder(Me.XDocument, Value.ToString())
                    End If
                    m_Execute = Value
                    SetDocChanged(True)
                End If
            End Set
        End Property

        <XmlIgnore(), Browsable(True), Category("Data Settings"), Description("When multiple execution-type objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence.")> _
        Public Property ExecutionOrder() As Integer
            Get
                Return m_ExecutionOrder
            End Get
            Set(ByVal Value As Integer)
                Dim exo As New ExecutionOrder
                If exo.DoesExecutionOrderExist(Me.XDocument, m_Execute.ToString(), Value) Then
                    MsgBox("Execution Order must be a unique integer value across all execution based objects", MsgBoxStyle.OkOnly, "Warning")
                Else
                    m_ExecutionOrder = Value
                    SetDocChanged(True)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets the run time directly (the document does so when a link puts the step in a
        ''' sequence), without the checks of Execute.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property SetRunWhen() As WRLRuntimes
            Get
                Return m_Execute
            End Get
            Set(ByVal Value As WRLRuntimes)
                m_Execute = Value
            End Set
        End Property

        ''' <summary>
        ''' Opens the Retail Link report selection (UITypeRetailLinkDialog); the grid shows a
        ''' fixed label.
        ''' </summary>
        <NotifyParentProperty(True), _
        RefreshProperties(RefreshProperties.Repaint), _
        Editor(GetType(UITypeRetailLinkDialog), GetType(System.Drawing.Design.UITypeEditor)), _
        Category("Data Settings"), _
        Description("Retail Link reports requested by this step"), _
        XmlIgnore()> _
        Public Property Reports() As String
            Get
                Return "Select Reports..."
            End Get
            Set(ByVal value As String)
                'Handled in the typeeditor
            End Set
        End Property

    End Class

End Namespace
