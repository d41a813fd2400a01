' Represents one batch-job step on a design surface. It records which job to run (name, relative
' path, application domain and its path), whether the sequence waits for it, what happens when it
' aborts, two mail notification settings and condition code. The working values live in private
' fields, and xmlBatchJob is only a shadow copy for serialization. SyncronizeSerializedMembers
' must copy the fields into the shadow before any save or clone, and InitializeSerializedMembers
' must copy them back after any load. The property grid shows placeholder strings whose real data
' sits behind hidden properties. SyncParamsWithSequenceJob makes up to two server round trips to
' merge parameters into the job's parameter file.
Imports PelreTo.PririRia
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Namespace AldaZo
''' <summary>
''' With ISerializable, binary formatting goes through GetObjectData and the (info, context)
''' constructor rather than copying fields one by one.
''' </summary>
<Serializable()> _
 Public Class BATCHJobCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' Given by the designer constructor or by SetExternalMembers. It stays Nothing after the
    ''' parameterless constructor until SetExternalMembers runs.
    ''' </summary>
    Private MyConnection As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Passed to frmGet.Reset after each server exchange. The forms themselves are built with
    ''' XDocument.ServerWaitTime, not with this field.
    ''' </summary>
    Private ServerWaitTime As Integer
    'Icon specific
    Private m_SelectJob As String
    ''' <summary>
    ''' Together with the next three fields, set by SetJobInfo. ValidateObject reports an error for
    ''' each one that is blank.
    ''' </summary>
    Private m_JobName As String
    Private m_RelativePath As String
    Private m_AppDomain As String
    Private m_AppDomainPath As String
    ''' <summary>
    ''' RunWait is the default that Initialize assigns.
    ''' </summary>
    Private m_WaitType As BatchJobWaitTypes
    ''' <summary>
    ''' AbortJob is the default that Initialize assigns.
    ''' </summary>
    Private m_OnAbortEvent As BatchJobOnAbortTypes
    ''' <summary>
    ''' Reached only through NotifyOnAbortInternal. The browsable NotifyOnAbort property just shows
    ''' a placeholder.
    ''' </summary>
    Private m_NotifyOnAbort As visMailObject
    Private m_NotifyOnCompletion As visMailObject
    ''' <summary>
    ''' Held behind NonVisibleCode. ConditionCode only shows a placeholder in the grid.
    ''' </summary>
    Private m_ConditionalCode As String
    ''' <summary>
    ''' Holds current values only after SyncronizeSerializedMembers. It is Nothing when a binary
    ''' stream lacked the entry.
    ''' </summary>
    Public xmlBatchJob As xmlBatchJobCRObject

    Enum BatchJobWaitTypes
        RunWait
        RunNoWait
    End Enum
    Enum BatchJobOnAbortTypes
        AbortJob
        ContinueOn
    End Enum
    Enum BatchJobSendWhenTypes
        JobStarts
        JobFinished
    End Enum
    'Code Store Events
    Public Event CodeStoreClick()
    Public Event OpenDesign(ByVal sender As BATCHJobCRObjectIcon)
#Region " Constructors and Initializers "
    ''' <summary>
    ''' Used by the designer. The connection and wait time are kept for later server calls, then
    ''' Initialize sets defaults and attaches the F4 and selection handlers.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)

        'Icon specific
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
        Initialize()
    End Sub

    ''' <summary>
    ''' Needed by XmlSerializer in Clone and by the deserialization constructor. It leaves the
    ''' connection Nothing and the wait time 0 until SetExternalMembers is called.
    ''' </summary>
    Public Sub New()
        'Icon specific
        MyConnection = Nothing
        ServerWaitTime = 0
        Initialize()
    End Sub

    'Add the deserialization constructor to be able to deserialize only for the CRXML file
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Runs first so that defaults, a fresh shadow object and the event handlers exist before
        ' stored values overwrite them.
        Me.New()
        Try
            ' If the stream has no such entry, GetValue throws. The catch leaves the shadow
            ' Nothing instead of failing the whole load.
            xmlBatchJob = info.GetValue("xmlBatchJob", GetType(xmlBatchJobCRObject))
        Catch ex As Exception
            xmlBatchJob = Nothing
        End Try
        ' Base-class state is read after the shadow object, in the same order GetObjectData writes
        ' it.
        Deserialize(info, context)
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Writes the shadow as it stands, so it holds current values only if
        ' SyncronizeSerializedMembers ran beforehand.
        info.AddValue("xmlBatchJob", xmlBatchJob)
        Serialize(info, context)
    End Sub
    ''' <summary>
    ''' Shared by all three constructors. Each instance gets its own mail objects and shadow object,
    ''' and its handlers are attached exactly once.
    ''' </summary>
    Private Sub Initialize()
        m_SelectJob = "Select Job..."
        m_JobName = ""
        m_RelativePath = ""
        m_AppDomain = ""
        m_AppDomainPath = ""
        m_WaitType = BatchJobWaitTypes.RunWait
        m_OnAbortEvent = BatchJobOnAbortTypes.AbortJob
        m_NotifyOnAbort = New visMailObject
        m_NotifyOnCompletion = New visMailObject
        m_ConditionalCode = ""
        xmlBatchJob = New xmlBatchJobCRObject

        AddHandler CRObjectF4, AddressOf BatchJobCRObjectIcon_F4
        ' F4 opens the property page and selection refreshes it. Both use the same placement,
        ' described at BatchJobCRObjectIcon_F4.
        AddHandler CRObjectSelected, AddressOf BatchJobCRObjectIcon_Selected
    End Sub
#End Region
    ''' <summary>
    ''' Marks the owning document as modified. This is a no-op while no document is attached, for
    ''' example after the parameterless constructor.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Not XDocument Is Nothing Then XDocument.DocumentChanged = Value

    End Sub
    ''' <summary>
    ''' Returns an empty string; this icon builds no connection text.
    ''' </summary>
    Public Function BuildConnectString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Makes a deep copy by round-tripping the object through XML in memory. XmlSerializer skips
    ''' private fields and XmlIgnore properties, so the job settings travel only inside xmlBatchJob.
    ''' That is why the fields are synchronized before serializing and reloaded after deserializing.
    ''' The copy is built by the parameterless constructor, so it has handlers but no connection;
    ''' call SetExternalMembers on it.
    ''' </summary>
    Public Function Clone() As BATCHJobCRObjectIcon
        Dim x As System.Xml.Serialization.XmlSerializer
        Dim ms As System.IO.MemoryStream
        Dim NewObject As BATCHJobCRObjectIcon

        Try
            'Clone all serialized properties
            x = New System.Xml.Serialization.XmlSerializer(GetType(BATCHJobCRObjectIcon))
            ms = New System.IO.MemoryStream
            'Create a memory stream to just serialize inside the memory
            SyncronizeSerializedMembers()

            x.Serialize(ms, Me)
            ' Rewinds to the start; without this, Deserialize would begin reading at the end of
            ' the stream.
            ms.Seek(0, System.IO.SeekOrigin.Begin) 'Reset the stream reader
            NewObject = x.Deserialize(ms)
            ' At this point the copy has only its shadow filled. This step moves those values into
            ' the working fields.
            NewObject.InitializeSerializedMembers() 'Update the shadow members to reflect the serialized members
        Catch ex As Exception
            Throw ex
        End Try

        Return NewObject
    End Function
    ''' <summary>
    ''' Ran after an object is pasted and documentation has been imported.
    ''' This code allows the object behind to change certain things.
    ''' </summary>
    Public Sub InitCacheProperties()

    End Sub
    ''' <summary>
    ''' Returns one error entry per missing item, or Nothing when all checks pass. For example, a
    ''' selected job with an empty AppDomain yields a single entry saying AppDomain is empty.
    ''' IsOutput does not affect the result.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
        Dim AL As New System.Collections.ArrayList
        ' Turns Nothing into an empty string so the Trim calls below cannot throw. This also
        ' writes the empty string back into the fields.
        If m_JobName Is Nothing Then m_JobName = ""
        If m_RelativePath Is Nothing Then m_RelativePath = ""
        If m_AppDomain Is Nothing Then m_AppDomain = ""
        If m_AppDomainPath Is Nothing Then m_AppDomainPath = ""
        If m_JobName.Trim = "" Then
            Dim Warning As New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Name & " (" & [Alias] & ")"
            Warning.ObjectType = "RunJob"
            Warning.Comment = "No Job has been defined"
            AL.Add(Warning)
        End If
        If m_RelativePath.Trim = "" Then
            Dim Warning As New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Name & " (" & [Alias] & ")"
            Warning.ObjectType = "RunJob"
            Warning.Comment = "No Job has been defined, relative path is empty. Please re-select your job"
            AL.Add(Warning)
        End If
        If m_AppDomain.Trim = "" Then
            Dim Warning As New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Name & " (" & [Alias] & ")"
            Warning.ObjectType = "RunJob"
            Warning.Comment = "No Job has been defined, AppDomain is empty. Please re-select your job"
            AL.Add(Warning)
        End If
        If m_AppDomainPath.Trim = "" Then
            Dim Warning As New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Name & " (" & [Alias] & ")"
            Warning.ObjectType = "RunJob"
            Warning.Comment = "No Job has been defined, AppDomainPath is empty. Please re-select your job"
            AL.Add(Warning)
        End If
        ' Alias and Name are trimmed without a null check, so they must not be Nothing when
        ' validation runs.
        If [Alias].Trim = "" Then
            Dim Warning As New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Name & " (" & [Alias] & ")"
            Warning.ObjectType = "RunJob"
            Warning.Comment = "Alias cannot be null"
            AL.Add(Warning)
        End If
        If Name.Trim = "" Then
            Dim Warning As New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Name & " (" & [Alias] & ")"
            Warning.ObjectType = "RunJob"
            Warning.Comment = "Object Name property cannot be null"
            AL.Add(Warning)
        End If

        ' Callers receive Nothing, not an empty list, when there are no errors.
        If AL.Count = 0 Then AL = Nothing
        Return AL
    End Function
#Region " MelveDor Events "

    ''' <summary>
    ''' Open the properties page when a CRObject is double clicked
    ''' </summary>
    Private Sub BatchJobCRObjectIcon_F4()
        ' Places the property page at a third of the container's right edge and a fifth of its
        ' bottom edge. For example, Left 0 and Width 900 give X 300, and Top 0 and Height 500 give
        ' Y 100. F4 passes True as the first argument, while selection passes False.
        Dim X As Integer
        Dim Y As Integer


        X = CInt((Me.Container.Left + Me.Container.Width) / 3)
        Y = CInt((Me.Container.Top + Me.Container.Height) / 5)
        XDocument.ShowProperties(True, Me, Me.Name, X, Y)
    End Sub

    ''' <summary>
    ''' Show the properties when the object is selected
    ''' </summary>
    Private Sub BatchJobCRObjectIcon_Selected()
        Dim X As Integer
        Dim Y As Integer

        X = CInt((Container.Left + Container.Width) / 3)
        Y = CInt((Container.Top + Container.Height) / 5)
        XDocument.ShowProperties(False, Me, Name, X, Y)
    End Sub
#End Region

#Region " CRObjectIcon Specific "
    ''' <summary>
    ''' Lets outside listeners react to the code store being clicked.
    ''' </summary>
    Public Sub CodeStore_Click()
        RaiseEvent CodeStoreClick()
    End Sub

    ''' <summary>
    ''' Reattaches the document, container, image lists, connection and wait time. Deserialization
    ''' and Clone leave the last two unset.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
    End Sub
    ''' <summary>
    ''' Copies the shadow into the working fields, then lets the base class do the same for its own
    ''' members. It must run after any load, and it needs xmlBatchJob to be non-null.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        m_JobName = xmlBatchJob.m_JobName
        m_RelativePath = xmlBatchJob.m_RelativePath
        m_AppDomain = xmlBatchJob.m_AppDomain
        m_AppDomainPath = xmlBatchJob.m_AppDomainPath
        m_WaitType = xmlBatchJob.m_WaitType
        m_OnAbortEvent = xmlBatchJob.m_OnAbortEvent
        m_NotifyOnAbort = xmlBatchJob.m_NotifyOnAbort
        m_NotifyOnCompletion = xmlBatchJob.m_NotifyOnCompletion
        m_ConditionalCode = xmlBatchJob.m_ConditionalCode
        MyBase.InitializeSerializedMembers()
    End Sub
    ''' <summary>
    ''' The reverse of InitializeSerializedMembers. It must run before any serialization so the
    ''' shadow reflects current edits.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        xmlBatchJob.m_JobName = m_JobName
        xmlBatchJob.m_RelativePath = m_RelativePath
        xmlBatchJob.m_AppDomain = m_AppDomain
        xmlBatchJob.m_AppDomainPath = m_AppDomainPath
        xmlBatchJob.m_WaitType = m_WaitType
        xmlBatchJob.m_OnAbortEvent = m_OnAbortEvent
        xmlBatchJob.m_NotifyOnAbort = m_NotifyOnAbort
        xmlBatchJob.m_NotifyOnCompletion = m_NotifyOnCompletion
        xmlBatchJob.m_ConditionalCode = m_ConditionalCode
        MyBase.SyncronizeSerializedMembers()
    End Sub
    ''' <summary>
    ''' Sends a double-click down the same path as F4, so both open the properties the same way.
    ''' </summary>
    Private Sub BatchCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        BatchJobCRObjectIcon_F4()
    End Sub


    '******************************************************
    'CRJob properties
    '******************************************************
    ''' <summary>
    ''' Set the job information used to run this job
    ''' </summary>
    ''' <param name="JobName"></param>
    ''' <param name="RelativePath"></param>
    ''' <param name="AppDomain"></param>
    ''' <param name="AppDomainPath"></param>
    ''' <remarks></remarks>
    Public Sub SetJobInfo(ByVal JobName As String, ByVal RelativePath As String, ByVal AppDomain As String, ByVal AppDomainPath As String)
        ' Stores the four job values without marking the document as changed. The object is
        ' renamed to JobName only when its current Name contains the text of DataType; a name
        ' without that text is kept.
        m_JobName = JobName
        m_RelativePath = RelativePath
        m_AppDomain = AppDomain
        m_AppDomainPath = AppDomainPath
        If InStr(Name, DataType.ToString) > 0 Then
            Name = JobName
        End If

    End Sub

    ''' <summary>
    ''' Does nothing for Nothing or an empty collection. Otherwise it finds the parameter file name,
    ''' asks the server for the file's current parameters, and appends any names that are missing.
    ''' The merged collection is then saved back. Existing entries keep their file values. For
    ''' example, if the file holds A and B and the job passes A and C, the saved result is A, B and
    ''' C, with A unchanged.
    ''' </summary>
    Public Sub SyncParamsWithSequenceJob(ByVal JobParams As LanraTor.LanraTor.CRParametersCollection)
        If JobParams Is Nothing Then Exit Sub

        'We first need to pick up the current parameters for this job from the parameter file and sync those with this collection

        If JobParams.Count > 0 Then
            Dim JobParamsFromFile As LanraTor.LanraTor.CRParametersCollection = Nothing
            Dim sParamFileName As String
            Dim ad As LanraTor.LanraTor.CRApplicationDomain
            Dim ada As LanraTor.LanraTor.CRApplicationDomain() = XDocument.CurrentAppDomains
            Dim JobParamsList As ArrayList
            Dim JP As LanraTor.LanraTor.CRParameter
            Dim AdminJP As LanraTor.LanraTor.CRParameter
            Dim Msg As String
            Dim al As LanraTor.LanraTor.CRJobWorld
            Dim ad1 As LanraTor.LanraTor.CRApplicationDomain = Nothing
            'Get the Application Domain Path so we can pick up the parameter file name for this admin object
            For Each ad In ada
                ' Matches the document's application domain by name, ignoring case.
                If ad.m_ApplicationDomainName.ToUpper = XDocument.AppDomain.ToUpper Then
                    ad1 = ad
                    Exit For
                End If
            Next
            If Not ad1 Is Nothing Then
                ' With a matching domain, the parameter file name comes from a CRJobWorld built on
                ' the document file name and the domain's file path.
                al = New LanraTor.LanraTor.CRJobWorld(XDocument.Filename, ad1.m_ApplicationDomainName, ad1.m_FilePath)
                sParamFileName = al.ParameterFileName
            Else
                ' With no matching domain, the name is derived from the design name and the
                ' document's file name.
                sParamFileName = BuildBestGuessPath(Me.XDocument.DesignName, Me.XDocument.Filename)
            End If

            Dim frmGet As PelreTo.PririRia.CRSendAndWaitForm = Nothing
            Dim sm As PelreTo.PririRia.SmartConnection
            Dim cm As PelreTo.PririRia.CRSimpleMessage
            Dim sc As PelreTo.PririRia.CRProcessCommand
            Try
                sm = XDocument.ConnectionPointer
                ' A modal form that sends SendObject when it is shown and waits for a reply
                ' carrying ExpectedReturnCommand.
                frmGet = New PelreTo.PririRia.CRSendAndWaitForm(sm, XDocument.ServerWaitTime)

                cm = New PelreTo.PririRia.CRSimpleMessage(sParamFileName)

                sc = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
                sc.ObjectToProcess = cm
                frmGet.SendObject = sc

                frmGet.SendOnShowDialog = True
                frmGet.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
                frmGet.ShowDialog()
                ' A reply counts only if it did not time out and carries a parameters collection.
                ' In any other case JobParamsFromFile stays Nothing and nothing is saved.
                If Not frmGet.TimedOutFlag AndAlso Not frmGet.ReturnObject Is Nothing Then
                    If TypeOf (frmGet.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf (CType(frmGet.ReturnObject, PelreTo.PririRia.CRProcessCommand)).ObjectToProcess Is LanraTor.LanraTor.CRParametersCollection Then
                            JobParamsFromFile = CType(DirectCast(frmGet.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRParametersCollection)
                        End If
                    End If
                End If

            Catch oex As Exception
                ' Errors are shown to the user and not rethrown, so the method carries on to the
                ' merge check.
                MsgBox(oex.Message, MsgBoxStyle.Information, "Error")
            Finally
                If Not frmGet Is Nothing Then
                    ' Runs even after an error, releasing this form before the variable is reused
                    ' for the save request.
                    frmGet.Reset(XDocument.ConnectionPointer(), ServerWaitTime)
                    frmGet.UnHookEvents()
                    frmGet.Dispose()
                    frmGet = Nothing
                End If
            End Try
            If Not JobParamsFromFile Is Nothing Then
                JobParamsList = New ArrayList
                For Each JP In JobParams
                    Dim Found As Boolean = False
                    For Each AdminJP In JobParamsFromFile
                        ' Parameters are matched by pName only; pValue is never compared.
                        If AdminJP.pName = JP.pName Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Not Found Then
                        'Add this parameter
                        JobParamsList.Add(JP)
                    End If
                Next
                ' Additions are deferred until all names are checked. As a result, two entries in
                ' JobParams that share a name and are absent from the file are both appended.
                For Each JP In JobParamsList
                    ' Appends a new CRParameter built from the name and value, rather than the
                    ' sequence's own parameter object.
                    JobParamsFromFile.Add(New LanraTor.LanraTor.CRParameter(JP.pName, JP.pValue))
                Next
                'now save this back into the file
                Try
                    cm = New PelreTo.PririRia.CRSimpleMessage(sParamFileName)
                    cm.Obj = JobParamsFromFile
                    sm = XDocument.ConnectionPointer
                    frmGet = New PelreTo.PririRia.CRSendAndWaitForm(sm, XDocument.ServerWaitTime)
                    sc = New PelreTo.PririRia.CRProcessCommand("ADMIN_SAVEJOBPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
                    sc.ObjectToProcess = cm
                    frmGet.SendObject = sc

                    frmGet.SendOnShowDialog = True
                    frmGet.ExpectedReturnCommand = "PROCESSSAVEJOBPARAMETERS"
                    frmGet.ShowDialog()
                    If Not frmGet.TimedOutFlag AndAlso Not frmGet.ReturnObject Is Nothing Then
                        If TypeOf (frmGet.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf (CType(frmGet.ReturnObject, PelreTo.PririRia.CRProcessCommand)).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                                Msg = (CType(DirectCast(frmGet.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)).Message
                                ' Any reply text other than "OK" is shown as an error.
                                If Msg <> "OK" Then
                                    MsgBox(Msg, MsgBoxStyle.Exclamation, "Error")
                                End If
                            End If
                        End If
                    End If

                Catch oex As Exception
                    MsgBox(oex.Message, MsgBoxStyle.Information, "Error")
                Finally
                    If Not frmGet Is Nothing Then
                        frmGet.Reset(XDocument.ConnectionPointer(), ServerWaitTime)
                        frmGet.UnHookEvents()
                        frmGet.Dispose()
                        frmGet = Nothing
                    End If
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Helper function to get a best guess path to derive the parameters for a sequence.
    ''' Taken from CRLoad.46.vb 
    ''' </summary>
    ''' <param name="Jobname">Job in question</param>
    ''' <param name="FullJobPathAndName">Complete filename and path used with this job.</param>
    ''' <returns>Parameters name used with this job.</returns>
    ''' <remarks></remarks>
    Public Function BuildBestGuessPath(ByVal Jobname As String, ByVal FullJobPathAndName As String) As String
        ' Scans backwards for the last backslash and keeps the directory part. For example,
        ' "C:\Jobs\seq.xml" with job "Load " gives "C:\Jobs\crj_Load\LoadParam.crf". A path with
        ' no backslash, an empty string or Nothing causes an exception inside the Try, so the
        ' result stays empty.
        Dim S As String
        Dim i As Integer
        Dim ExtractedPath As String = ""
        Try
            S = FullJobPathAndName
            For i = S.Length - 1 To 0 Step -1
                If S(i) = "\" Then Exit For
            Next
            ' When no backslash is found, i ends at -1 and Substring throws, which the catch turns
            ' into an empty result.
            S = FullJobPathAndName.Substring(0, i)
            ' Substring drops the found backslash. This adds exactly one separator unless the
            ' remaining text already ends with one.
            If S(S.Length - 1) <> "\" Then S = S & "\"
            ExtractedPath = S & "crj_" & Jobname.Trim & "\" & Jobname.Trim & "Param.crf"
        Catch oex As Exception
            S = ""
        Finally

        End Try
        Return ExtractedPath

    End Function

    '******************************************************
    'CRSelect properties (Access to outside without looking
    'like a native property)
    '******************************************************
    <Browsable(False), XmlIgnore()> _
    Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            ' Passes straight through to the base class. It is hidden from the grid and kept out
            ' of XML.
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
        End Set
    End Property

    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
        Get
            ' Read-only view of the connection given at construction or by SetExternalMembers.
            Return MyConnection
        End Get
    End Property
    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property WaitTime() As Integer
        Get
            ' Read-only view of the stored wait time.
            Return ServerWaitTime
        End Get
    End Property
    <Browsable(True), XmlIgnore(), Description("Here you can write code to place a condition on whether this object runs or not.  Return True (default) to Run it, Return False to not Run it."), EditorAttribute(GetType(UITypeCodeEditor), GetType(UITypeEditor)), Category("Data Settings")> _
    Public Property ConditionCode() As String
        Get
            ' Shows a fixed placeholder. The condition text itself is stored in m_ConditionalCode
            ' through NonVisibleCode, and assigning this property changes nothing.
            Return ("Code...")
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    <XmlIgnore(), Browsable(False)> _
    Public Property NonVisibleCode() As String
        Get
            ' Holds the real condition code, which the shadow object carries through
            ' serialization.
            Return (m_ConditionalCode)
        End Get
        Set(ByVal value As String)
            m_ConditionalCode = value
        End Set
    End Property

    <XmlIgnore(), Browsable(True), Description("Select job to run..."), RefreshProperties(RefreshProperties.Repaint), EditorAttribute(GetType(UITypeEditorSelectBatchJob), GetType(UITypeEditor)), Category("Data Settings"), NotifyParentProperty(True)> _
    Public Property SelectJob() As String
        Get
            ' A placeholder that gives the grid an entry for the job selection editor. Assigning
            ' it changes nothing.
            Return "Select Job..."
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    <Browsable(True), Description("The job name that will be executed."), XmlIgnore(), Category("Job Settings"), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
    Public ReadOnly Property JobName() As String
        Get
            ' Read-only. It changes only through SetJobInfo or a load.
            Return m_JobName
        End Get
    End Property

    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property RelativePath() As String
        Get
            Return m_RelativePath
        End Get
    End Property

    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property ApplicationDomain() As String
        Get
            ' Set by SetJobInfo or SetApplicationDomain.
            Return m_AppDomain
        End Get
    End Property

    'Fix bug # 415
    'Added SetApplicationDomain Sub
    'Allow the Xdocument to set the ApplicationDom from a sequence object
    Public Sub SetApplicationDomain(ByVal AppDomain As String)
        ' Replaces only the domain name. The domain path stays as it was, and the document is not
        ' marked as changed.
        m_AppDomain = AppDomain
    End Sub

    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property ApplicationDomainPath() As String
        Get
            Return m_AppDomainPath
        End Get
    End Property

    <XmlIgnore(), Browsable(True), Description("RunWait = Wait until the job completes before continuing on. RunNoWait = The job will be executed and immediately continue on to the next object in the sequence."), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), Category("Job Settings")> _
    Public Property WaitType() As BatchJobWaitTypes
        Get
            ' Persisted through the shadow object. Setting it marks the document as changed.
            Return m_WaitType
        End Get
        Set(ByVal value As BatchJobWaitTypes)
            m_WaitType = value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Declare when this types of events will cause the whole job to halt 
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(True), Description("AbortJob = The sequence job will abort as well. ContinueOn = This sequence job will continue on, ignoring the error"), XmlIgnore(), Category("Job Settings")> _
    Public Property OnJobAbort() As BatchJobOnAbortTypes
        Get
            ' Read when the sequence decides whether to abort along with this job or continue.
            ' Setting it marks the document as changed.
            Return m_OnAbortEvent
        End Get
        Set(ByVal value As BatchJobOnAbortTypes)
            m_OnAbortEvent = value
            SetDocChanged(True)
        End Set
    End Property

    <Editor(GetType(UITypeJobMailerOnAbort), GetType(UITypeEditor)), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), XmlIgnore(), Description("SMTP e-mail settings to send a message if this job aborts"), Category("Notification"), Browsable(True)> _
    Public Property NotifyOnAbort() As String
        Get
            ' A placeholder for the abort mail editor. The settings are held in
            ' NotifyOnAbortInternal.
            Return "Email..."
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    <Browsable(False), XmlIgnore()> _
    Public Property NotifyOnAbortInternal() As visMailObject
        Get
            Return m_NotifyOnAbort
        End Get
        Set(ByVal value As visMailObject)
            ' Replaces the abort mail settings and marks the document as changed.
            m_NotifyOnAbort = value
            SetDocChanged(True)
        End Set
    End Property


    <Description("SMTP e-mail settings to send a message when this job completes normally"), Category("Notification"), Browsable(True), Editor(GetType(UITypeJobMailerOnCompletion), GetType(UITypeEditor)), XmlIgnore(), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> _
    Public Property NotifyOnCompletion() As String
        Get
            ' A placeholder for the completion mail editor. The settings are held in
            ' NotifyOnCompletionInternal.
            Return "Email..."
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    <Browsable(False), XmlIgnore()> _
    Public Property NotifyOnCompletionInternal() As visMailObject
        Get
            Return m_NotifyOnCompletion
        End Get
        Set(ByVal value As visMailObject)
            ' Replaces the completion mail settings and marks the document as changed.
            m_NotifyOnCompletion = value
            SetDocChanged(True)
        End Set
    End Property


#End Region
End Class
End Namespace
