' Holds three designer icon classes and their serialization holders. The batch job holder carries
' one job's settings. The loop logic icon and the batch icon keep their working fields (m_Code,
' and m_SendWhen for the batch icon) apart from a public holder object, which is what the
' serializers see. SyncronizeSerializedMembers copies the working fields into the holder, and
' InitializeSerializedMembers copies them back. The XML round trip in Clone calls both in that
' order. GetObjectData writes the holder and then calls the base Serialize. The deserialization
' constructor runs the parameterless constructor, reads the holder and calls the base Deserialize;
' m_Code keeps its Initialize default until InitializeSerializedMembers is called.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace AldaZo
#Region "BatchJobCRObjectIcon"
    ''' <summary>
    ''' Data holder for one batch job's settings: names and paths, wait and abort behaviour, two
    ''' mail notification objects and conditional code. Sub New gives every field a non-Nothing
    ''' default.
    ''' </summary>
    <Serializable()> Public Class xmlBatchJobCRObject
        Implements ISerializable
        Public m_JobName, m_RelativePath, m_AppDomain, m_AppDomainPath As String
        Public m_WaitType As BATCHJobCRObjectIcon.BatchJobWaitTypes
        Public m_OnAbortEvent As BATCHJobCRObjectIcon.BatchJobOnAbortTypes
        Public m_NotifyOnAbort, m_NotifyOnCompletion As visMailObject
        Public m_ConditionalCode As String
        Sub New()
            m_JobName = ""
            m_RelativePath = ""
            m_AppDomain = ""
            m_AppDomainPath = ""
            m_WaitType = BATCHJobCRObjectIcon.BatchJobWaitTypes.RunWait
            m_OnAbortEvent = BATCHJobCRObjectIcon.BatchJobOnAbortTypes.AbortJob
            m_NotifyOnAbort = New visMailObject
            m_NotifyOnCompletion = New visMailObject
            m_ConditionalCode = ""
        End Sub
        ''' <summary>
        ''' Each field is read inside its own Try, so a stream that lacks one entry still loads the
        ''' others. The missing field takes the same default that Sub New gives it.
        ''' </summary>
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_JobName = CStr(info.GetValue("m_JobName", GetType(String)))
            Catch ex As Exception
                m_JobName = ""
            End Try
            Try
                m_RelativePath = CStr(info.GetValue("m_RelativePath", GetType(String)))
            Catch ex As Exception
                m_RelativePath = ""
            End Try
            Try
                m_AppDomain = CStr(info.GetValue("m_AppDomain", GetType(String)))
            Catch ex As Exception
                m_AppDomain = ""
            End Try
            Try
                m_AppDomainPath = CStr(info.GetValue("m_AppDomainPath", GetType(String)))
            Catch ex As Exception
                m_AppDomainPath = ""
            End Try
            Try
                ' The stored enum is requested as Integer and cast back without a range check, so
                ' any integer in the stream is kept as it is.
                m_WaitType = CType(info.GetValue("m_WaitType", GetType(Integer)), BATCHJobCRObjectIcon.BatchJobWaitTypes)
            Catch ex As Exception
                m_WaitType = BATCHJobCRObjectIcon.BatchJobWaitTypes.RunWait
            End Try
            Try
                m_OnAbortEvent = CType(info.GetValue("m_OnAbortEvent", GetType(Integer)), BATCHJobCRObjectIcon.BatchJobOnAbortTypes)
            Catch ex As Exception
                m_OnAbortEvent = BATCHJobCRObjectIcon.BatchJobOnAbortTypes.AbortJob
            End Try
            Try
                ' The fresh object is replaced as soon as GetValue succeeds. If the stream stored
                ' Nothing under this key, the field ends up Nothing; a fresh visMailObject is
                ' assigned only when GetValue throws.
                m_NotifyOnAbort = New visMailObject
                m_NotifyOnAbort = CType(info.GetValue("m_NotifyOnAbort", GetType(visMailObject)), visMailObject)
            Catch ex As Exception
                m_NotifyOnAbort = New visMailObject
            End Try
            Try
                m_NotifyOnCompletion = New visMailObject
                m_NotifyOnCompletion = CType(info.GetValue("m_NotifyOnCompletion", GetType(visMailObject)), visMailObject)
            Catch ex As Exception
                m_NotifyOnCompletion = New visMailObject
            End Try
            Try
                m_ConditionalCode = ""
                m_ConditionalCode = CStr(info.GetValue("m_ConditionalCode", GetType(String)))
            Catch ex As Exception
                m_ConditionalCode = ""
            End Try
        End Sub
        ''' <summary>
        ''' These nine key names must match the ones the constructor reads exactly. Any key that
        ''' differs loads as its default.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_JobName", m_JobName)
            info.AddValue("m_RelativePath", m_RelativePath)
            info.AddValue("m_AppDomain", m_AppDomain)
            info.AddValue("m_AppDomainPath", m_AppDomainPath)
            info.AddValue("m_WaitType", m_WaitType)
            info.AddValue("m_OnAbortEvent", m_OnAbortEvent)
            info.AddValue("m_NotifyOnAbort", m_NotifyOnAbort)
            info.AddValue("m_NotifyOnCompletion", m_NotifyOnCompletion)
            info.AddValue("m_ConditionalCode", m_ConditionalCode)
        End Sub
    End Class
#End Region

#Region "Batch Loop Logic Object"
    ''' <summary>
    ''' Designer icon holding the code that decides whether a loop keeps going. m_Code is the
    ''' working copy; xmlLoopLogicBatch carries it through both serializers.
    ''' </summary>
    <Serializable()> _
    Public Class BATCHLoopLogicCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable
        ''' <summary>
        ''' The connection and wait time are not written by GetObjectData and are not public fields
        ''' for XmlSerializer. After a load or a Clone they stay Nothing and 0 until
        ''' SetExternalMembers supplies them.
        ''' </summary>
        Private MyConnection As PelreTo.PririRia.SmartConnection
        Private ServerWaitTime As Integer
        Private m_Code As String
        ''' <summary>
        ''' The matching alias and object are only stored here and returned by their properties.
        ''' Both are XmlIgnore, so a Clone drops them.
        ''' </summary>
        Private m_MatchingAliasObject As String
        Private m_MatchingObject As CRObjectIcon
        Public xmlLoopLogicBatch As xmlBatchLoopLogicCRObject

        'Event used to inform program to popup code editor UI
        Public Event CodeStoreClick()

        ''' <summary>
        ''' The base class receives the document, container and type first, so Initialize can attach
        ''' its handlers to base events that already exist.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            Initialize()
        End Sub
        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor to rebuild the object in Clone, and
        ''' the deserialization constructor calls it. Every construction path therefore runs
        ''' Initialize exactly once.
        ''' </summary>
        Public Sub New()
            MyConnection = Nothing
            ServerWaitTime = 0
            Initialize()
        End Sub
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Runs Initialize first, so the event handlers are attached and defaults set, before
            ' the stored xmlLoopLogicBatch replaces the fresh one. If the entry is missing a
            ' default one is left.
            MyClass.New()
            Try
                xmlLoopLogicBatch = CType(info.GetValue("xmlLoopLogicBatch", GetType(xmlBatchLoopLogicCRObject)), xmlBatchLoopLogicCRObject)
            Catch ex As Exception
                xmlLoopLogicBatch = New xmlBatchLoopLogicCRObject
            End Try
            ' Passes the rest of the stream to the base class, matching the Serialize call in
            ' GetObjectData, so the base reads what it wrote.
            Deserialize(info, context)
        End Sub
        ''' <summary>
        ''' The holder is written as it stands. Edits to m_Code reach the stream only if
        ''' SyncronizeSerializedMembers has run before this call.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlLoopLogicBatch", xmlLoopLogicBatch)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Changes the flag only when a document is attached.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not XDocument Is Nothing Then XDocument.DocumentChanged = Value
        End Sub

        Public Function BuildConnectString() As String
            Dim ConnString As String = ""
            Return ConnString
        End Function
        ''' <summary>
        ''' The fresh holder's m_Code is "" until SyncronizeSerializedMembers copies "Return True"
        ''' or the edited code into it.
        ''' </summary>
        Private Sub Initialize()
            'New default Code
            m_Code = "Return True"

            xmlLoopLogicBatch = New xmlBatchLoopLogicCRObject

            AddHandler CRObjectF4, AddressOf BatchLoopLogicCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf BatchLoopLogicCRObjectIcon_Selected
        End Sub
        ''' <summary>
        ''' Makes a deep copy by XML round trip in memory. Sync first pushes m_Code into the public
        ''' holder field, because the private field is not written. Deserialize builds the copy
        ''' through the parameterless constructor, so the copy gets its own handlers.
        ''' InitializeSerializedMembers then pulls m_Code back out of the holder.
        ''' </summary>
        Public Function [Clone]() As BATCHLoopLogicCRObjectIcon
            Dim xSer As System.Xml.Serialization.XmlSerializer
            Dim ms As System.IO.MemoryStream
            Dim Newobj As BATCHLoopLogicCRObjectIcon
            Try
                xSer = New XmlSerializer(GetType(BATCHLoopLogicCRObjectIcon))
                ms = New System.IO.MemoryStream
                SyncronizeSerializedMembers()
                xSer.Serialize(ms, Me)
                ms.Seek(0, IO.SeekOrigin.Begin)
                Newobj = CType(xSer.Deserialize(ms), BATCHLoopLogicCRObjectIcon)

                'Set members not serialized
                Newobj.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try
            Return Newobj
        End Function
        Public Sub InitCacheProperties()

        End Sub
        ''' <summary>
        ''' Validation never adds an entry, so the result is Nothing every time. As a side effect,
        ''' Nothing or blank code is reset to "Return True", e.g. "   " becomes "Return True".
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
            Dim ObjectValidation As New ArrayList

            'Empty code condition
            If m_Code Is Nothing Then m_Code = "Return True"
            If m_Code.Trim = "" Then m_Code = "Return True"

            'Return nothing for no errors
            If ObjectValidation.Count = 0 Then ObjectValidation = Nothing
            Return ObjectValidation
        End Function

        Private Sub BatchLoopLogicCRObjectIcon_F4()
            ' F4 passes True to ShowProperties; the Selected handler below passes False. The
            ' position is computed from the container: with Left 30, Width 120, Top 20 and Height
            ' 80, x = 150 / 3 = 50 and y = 100 / 5 = 20. VB's "/" yields Doubles here.
            Me.XDocument.ShowProperties(True, Me, Name, ((Me.Container.Left + Me.Container.Width) / 3), (Me.Container.Top + Me.Container.Height) / 5)
        End Sub
        Private Sub BatchLoopLogicCRObjectIcon_Selected()
            Me.XDocument.ShowProperties(False, Me, Name, ((Me.Container.Left + Me.Container.Width) / 3), (Me.Container.Top + Me.Container.Height) / 5)
        End Sub
        ''' <summary>
        ''' A VB event can be raised only inside its declaring class, so outside code fires
        ''' CodeStoreClick through this method.
        ''' </summary>
        Public Sub CodeStore_Click()
            RaiseEvent CodeStoreClick()
        End Sub
        ''' <summary>
        ''' Shadows hides the base method instead of overriding it. A call through a CRObjectIcon
        ''' reference reaches only the base version and leaves the connection and wait time
        ''' unchanged.
        ''' </summary>
        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
        End Sub
        ''' <summary>
        ''' Must run before any serialization of the holder, both in Clone and before GetObjectData.
        ''' Otherwise the holder carries stale code.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlLoopLogicBatch.m_Code = m_Code
            'Call base class function
            MyBase.SyncronizeSerializedMembers()
        End Sub
        ''' <summary>
        ''' The reverse of SyncronizeSerializedMembers: the holder's code becomes the working
        ''' m_Code. Clone calls it on the new copy.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            m_Code = xmlLoopLogicBatch.m_Code
            'Call base class function
            MyBase.InitializeSerializedMembers()
        End Sub

        ' PURPOSE: Double-click event handler
        ' PARMS:
        '   ByVal sender as Object
        '   ByVal e as EventArgs
        Private Sub BatchCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            ' Double-click goes the same way as F4, so ShowProperties also receives True here.
            BatchLoopLogicCRObjectIcon_F4()
        End Sub
        ''' <summary>
        ''' Every set marks the document changed, even when the layout passed in is the same one.
        ''' </summary>
        <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False)> _
        Public Overrides Property ColumnLayout() As CRFS.CRStructure.CRFileStructure
            Get
                Return MyBase.ColumnLayout
            End Get
            Set(ByVal Value As CRFS.CRStructure.CRFileStructure)
                MyBase.ColumnLayout = Value

                'Set the change flag
                XDocument.DocumentChanged = True
            End Set
        End Property
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public Property MatchingAliasObject() As String
            Get
                Return m_MatchingAliasObject
            End Get
            Set(ByVal Value As String)
                m_MatchingAliasObject = Value
            End Set
        End Property
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public Property MatchingObject() As CRObjectIcon
            Get
                Return m_MatchingObject
            End Get
            Set(ByVal Value As CRObjectIcon)
                m_MatchingObject = Value
            End Set
        End Property
        ''' <summary>
        ''' The property grid shows the fixed text "Code..." here, and its Editor attribute opens
        ''' UITypeCodeEditor. The setter discards whatever the grid writes back, so the real code
        ''' stays in NonVisibleCode.
        ''' </summary>
        <Browsable(True), Description("Code to determine whether or not the loop should continue or stop looping. Return boolean value"), Editor(GetType(UITypeCodeEditor), GetType(System.Drawing.Design.UITypeEditor)), Xml.Serialization.XmlIgnore(), Category("Data Settings")> _
        Public Property LoopControlCode() As String
            Get
                Return ("Code...")
            End Get
            Set(ByVal Value As String)
                'DO NOTHING!!
            End Set
        End Property
        ''' <summary>
        ''' A blank or whitespace value is stored as "Return True". Any other text is stored
        ''' unchanged.
        ''' </summary>
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public Property NonVisibleCode() As String
            Get
                Return (m_Code)
            End Get
            Set(ByVal Value As String)
                If Value.Trim = "" Then
                    m_Code = "Return True"
                Else
                    m_Code = Value
                End If
            End Set
        End Property
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property WaitTime() As Integer
            Get
                Return ServerWaitTime
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Serialization holder for the loop code. Sub New leaves m_Code as "", but a stream that lacks
    ''' the entry loads "Return True".
    ''' </summary>
    <Serializable()> _
    Public Class xmlBatchLoopLogicCRObject
        Implements ISerializable
        Public m_Code As String

        Sub New()
            m_Code = ""
        End Sub
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_Code = CStr(info.GetValue("m_Code", GetType(String)))
            Catch ex As Exception
                m_Code = "Return True"
            End Try
        End Sub
        ''' <summary>
        ''' Writes only m_Code, under the same key the constructor reads.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_Code", m_Code)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Designer icon for a batch code step. It also records when that step runs relative to the
    ''' job: at its start, at its end, or inside a connected sequence.
    ''' </summary>
    <Serializable()> Public Class BatchCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable
        Private MyConnection As PelreTo.PririRia.SmartConnection
        Private ServerWaitTime As Integer
        Private m_Code As String
        ''' <summary>
        ''' The working copy of the run-when choice. It reaches the stream only through
        ''' xmlBatch.m_SendWhen.
        ''' </summary>
        Private m_SendWhen As BatchSendWhenTypes

        Public xmlBatch As xmlBatchCRObject

        ''' <summary>
        ''' The explicit values 0, 1 and 2 are the integers xmlBatchCRObject matches on load.
        ''' Renumbering them changes how stored settings read back.
        ''' </summary>
        Public Enum BatchSendWhenTypes
            JobStarts = 0
            JobFinished = 1
            WithinSequence = 2
        End Enum
        'Event used to inform program to popup code editor UI
        Public Event CodeStoreClick()

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            Initialize()
        End Sub
        Public Sub New()
            MyConnection = Nothing
            ServerWaitTime = 0
            Initialize()
        End Sub
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Same order as the loop logic object: Initialize runs first, then the stored xmlBatch
            ' replaces the default one. A missing entry leaves a default xmlBatch.
            MyClass.New()
            Try
                xmlBatch = CType(info.GetValue("xmlBatch", GetType(xmlBatchCRObject)), xmlBatchCRObject)
            Catch ex As Exception
                xmlBatch = New xmlBatchCRObject
            End Try
            Deserialize(info, context)
        End Sub
        ''' <summary>
        ''' As in the loop object, xmlBatch must have been synchronised first, or a changed m_Code
        ''' or m_SendWhen is not written.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlBatch", xmlBatch)
            Serialize(info, context)
        End Sub

        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not XDocument Is Nothing Then XDocument.DocumentChanged = Value
        End Sub

        Public Function BuildConnectString() As String
            Dim ConnString As String = ""
            Return ConnString
        End Function
        ''' <summary>
        ''' The icon defaults to JobFinished, while a fresh xmlBatch defaults to JobStarts. The two
        ''' differ until SyncronizeSerializedMembers runs.
        ''' </summary>
        Private Sub Initialize()
            'New default Code
            m_Code = ""
            'Set default send when
            m_SendWhen = BatchSendWhenTypes.JobFinished

            xmlBatch = New xmlBatchCRObject

            AddHandler CRObjectF4, AddressOf BatchCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf BatchCRObjectIcon_Selected
        End Sub
        ''' <summary>
        ''' Same round trip as the loop object's Clone. m_SendWhen travels through the holder
        ''' because RunWhen and SetRunWhen are XmlIgnore.
        ''' </summary>
        Public Function [Clone]() As BatchCRObjectIcon
            Dim xSer As System.Xml.Serialization.XmlSerializer
            Dim ms As System.IO.MemoryStream
            Dim Newobj As BatchCRObjectIcon
            Try
                xSer = New XmlSerializer(GetType(BatchCRObjectIcon))
                ms = New System.IO.MemoryStream
                SyncronizeSerializedMembers()
                xSer.Serialize(ms, Me)
                ms.Seek(0, IO.SeekOrigin.Begin)
                Newobj = CType(xSer.Deserialize(ms), BatchCRObjectIcon)

                'Set members not serialized
                Newobj.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try
            Return Newobj
        End Function
        Public Sub InitCacheProperties()

        End Sub

        ''' <summary>
        ''' Returns Nothing in every case; no check is made.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
            Dim ObjectValidation As ArrayList = Nothing

            Return ObjectValidation
        End Function

        ''' <summary>
        ''' Uses the same ShowProperties placement formula as the loop object. F4 and double-click
        ''' pass True, selection passes False.
        ''' </summary>
        Private Sub BatchCRObjectIcon_F4()
            Me.XDocument.ShowProperties(True, Me, Name, ((Me.Container.Left + Me.Container.Width) / 3), (Me.Container.Top + Me.Container.Height) / 5)
        End Sub
        Private Sub BatchCRObjectIcon_Selected()
            Me.XDocument.ShowProperties(False, Me, Name, ((Me.Container.Left + Me.Container.Width) / 3), (Me.Container.Top + Me.Container.Height) / 5)
        End Sub
        Public Sub CodeStore_Click()
            RaiseEvent CodeStoreClick()
        End Sub
        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
        End Sub
        ''' <summary>
        ''' Both working fields are copied, so code and run-when reach XML and binary output
        ''' together.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlBatch.m_Code = m_Code
            xmlBatch.m_SendWhen = m_SendWhen
            'Call base class function
            MyBase.SyncronizeSerializedMembers()
        End Sub
        Public Overrides Sub InitializeSerializedMembers()
            m_Code = xmlBatch.m_Code
            m_SendWhen = xmlBatch.m_SendWhen
            'Call base class function
            MyBase.InitializeSerializedMembers()
        End Sub

        ' PURPOSE: Double-click event handler
        ' PARMS:
        '   ByVal sender as Object
        '   ByVal e as EventArgs
        Private Sub BatchCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            BatchCRObjectIcon_F4()
        End Sub
        <Xml.Serialization.XmlIgnore(), ComponentModel.Browsable(False)> _
        Public Overrides Property ColumnLayout() As CRFS.CRStructure.CRFileStructure
            Get
                Return MyBase.ColumnLayout
            End Get
            Set(ByVal Value As CRFS.CRStructure.CRFileStructure)
                MyBase.ColumnLayout = Value

                'Set the change flag
                XDocument.DocumentChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Hidden from the grid. It assigns any value directly, without the connection and job-type
        ''' checks that RunWhen applies.
        ''' </summary>
        <RefreshProperties(RefreshProperties.Repaint), Browsable(False), Xml.Serialization.XmlIgnore(), NotifyParentProperty(True)> _
        Public Property SetRunWhen() As BatchSendWhenTypes
            Get
                Return (m_SendWhen)
            End Get
            Set(ByVal Value As BatchSendWhenTypes)
                m_SendWhen = Value
            End Set
        End Property

        ''' <summary>
        ''' The grid-facing run-when setting. Its setter applies rules based on whether the icon is
        ''' connected and on the document's job type.
        ''' </summary>
        <Browsable(True), Description("Run Batch when..."), Xml.Serialization.XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), Category("Data Settings")> _
        Public Property RunWhen() As BatchSendWhenTypes
            Get
                Return (m_SendWhen)
            End Get
            Set(ByVal Value As BatchSendWhenTypes)
                ' The VB And operator evaluates both sides, so IsConnected and XDocument.JobType
                ' are read in each test. A document must be attached before this setter is used.
                Dim OldValue As BatchSendWhenTypes = m_SendWhen
                'Can not set this to within sequence if not connected
                If IsConnected() And XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                    m_SendWhen = BatchSendWhenTypes.WithinSequence
                ElseIf Not IsConnected() And Value = BatchSendWhenTypes.WithinSequence And XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                    MsgBox("This object is not currently connected to anything, so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
                    m_SendWhen = OldValue
                ElseIf Me.XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.ETLJob And Value = BatchSendWhenTypes.WithinSequence Then
                    MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
                    m_SendWhen = OldValue
                Else
                    m_SendWhen = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A grid placeholder like LoopControlCode. It always displays "Code...", opens the code
        ''' editor and ignores values written back; the real text lives in NonVisibleCode.
        ''' </summary>
        <Browsable(True), Editor(GetType(UITypeCodeEditor), GetType(System.Drawing.Design.UITypeEditor)), Xml.Serialization.XmlIgnore(), Category("Data Settings"), Description("Batch Code...")> _
        Public Property Code() As String
            Get
                Return ("Code...")
            End Get
            Set(ByVal Value As String)
                'DO NOTHING!!!!!!
            End Set
        End Property
        ''' <summary>
        ''' Unlike the loop object, blank text is stored as given, and "" is the default here.
        ''' </summary>
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public Property NonVisibleCode() As String
            Get
                Return (m_Code)
            End Get
            Set(ByVal Value As String)
                m_Code = Value
            End Set
        End Property
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        <Browsable(False), Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property WaitTime() As Integer
            Get
                Return ServerWaitTime
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Serialization holder for the batch icon's code and run-when choice. Sub New defaults to
    ''' JobStarts, but a failed or out-of-range load gives JobFinished.
    ''' </summary>
    <Serializable()> Public Class xmlBatchCRObject
        Implements ISerializable
        Public m_Code As String
        Public m_SendWhen As BatchCRObjectIcon.BatchSendWhenTypes

        Sub New()
            m_Code = ""
            m_SendWhen = BatchCRObjectIcon.BatchSendWhenTypes.JobStarts
        End Sub
        ''' <summary>
        ''' A missing code entry loads as "", the same as Sub New.
        ''' </summary>
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_Code = CStr(info.GetValue("m_Code", GetType(String)))
            Catch ex As Exception
                m_Code = ""
            End Try
            Try
                ' Any stored value other than 0, 1 or 2 loads as JobFinished. The value was
                ' written as the enum and is read back here as an Integer.
                Select Case CInt(info.GetValue("m_SendWhen", GetType(Integer)))
                    Case 0
                        m_SendWhen = BatchCRObjectIcon.BatchSendWhenTypes.JobStarts
                    Case 1
                        m_SendWhen = BatchCRObjectIcon.BatchSendWhenTypes.JobFinished
                    Case 2
                        m_SendWhen = BatchCRObjectIcon.BatchSendWhenTypes.WithinSequence
                    Case Else
                        m_SendWhen = BatchCRObjectIcon.BatchSendWhenTypes.JobFinished
                End Select

            Catch ex As Exception
                m_SendWhen = BatchCRObjectIcon.BatchSendWhenTypes.JobFinished
            End Try
        End Sub
        ''' <summary>
        ''' The two keys written here are the ones the constructor reads. Renaming either one makes
        ''' that field load as its default.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_Code", m_Code)

            info.AddValue("m_SendWhen", m_SendWhen)
        End Sub
    End Class
End Namespace
