Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Stand-alone Netezza bulk load: a job step that runs nzload on a data file that already
    ''' exists, before or after the job or as a step of a batch sequence (the compiler's exec list
    ''' and BuildBATCHNZBULKSACode). The load settings are those of the NZBULK object. Settings live
    ''' in private fields behind XmlIgnore properties; only the public xmlNZBULKSACRObject field carries them
    ''' through serialization.
    ''' </summary>
    <Serializable()> _
    Public Class NZBULKSACRObjectIcon
        Inherits NZBULKCRObjectIconBase
        Implements ISerializable

        Public Enum NZBULKSAPrePostActions As Integer
            AbortJob
            ContinueOn
        End Enum
        ''' <summary>
        ''' The enums below are in the order of the Netezza bulk wizard's lists, which store the
        ''' selected position.
        ''' </summary>
        Public Enum NZBULKSALoadTypes As Integer
            INSERT
            TRUNCATE
        End Enum
        Public Enum NZBULKSALoadFileFormats As Integer
            text
        End Enum
        ''' <summary>
        ''' False turns quoting off.
        ''' </summary>
        Public Enum NZBULKSAQuotedValueTypes As Integer
            [False]
            [DOUBLE]
            [SINGLE]
        End Enum
        Public Enum NZBULKSADateFormats As Integer
            YMD
            MDY
            DMY
            DMONY
            MONDY
            Y2MD
            MDY2
            DMY2
            DMONY2
            MONDY2
        End Enum
        ''' <summary>
        ''' nzload's 12HOUR and 24HOUR; a name cannot start with a digit.
        ''' </summary>
        Public Enum NZBULKSATimeStyles As Integer
            As12HOUR
            As24HOUR
        End Enum
        ''' <summary>
        ''' nzload's 1_0, T_F, Y_N, YES_NO and TRUE_FALSE.
        ''' </summary>
        Public Enum NZBULKSABooleanStyles As Integer
            Style_1_0
            Style_T_F
            Style_Y_N
            Style_YES_NO
            Style_TRUE_FALSE
        End Enum
        Public Enum NZBULKSAEncodings As Integer
            internal
            utf8
            latin9
        End Enum
        ''' <summary>
        ''' The names BeforeJob and AfterJob are compared as text with the compiler's exec groups.
        ''' </summary>
        Public Enum NZBULKSARuntimes As Integer
            BeforeJob
            AfterJob
            WithinSequence
        End Enum
        Private m_OnPreDMLFailure As NZBULKSAPrePostActions
        Private m_OnPostDMLFailure As NZBULKSAPrePostActions
        Private m_LoadType As NZBULKSALoadTypes
        Private m_LoadFileFormat As NZBULKSALoadFileFormats
        Private m_QuotedValue As NZBULKSAQuotedValueTypes
        Private m_DateStyle As NZBULKSADateFormats
        Private m_TimeStyle As NZBULKSATimeStyles
        Private m_BoolStyle As NZBULKSABooleanStyles
        Private m_Encoding As NZBULKSAEncodings
        Private m_RunTime As NZBULKSARuntimes
        Private m_ExecutionOrder As Integer

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlNZBULKSACRObject As xmlNZBULKSACRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "NZBULKSA", NetezzaBulkWizard.NetezzaWizardTypes.StandAlone)
            Initialize()
            ' A new step runs after the job and takes the next free order of that group.
            Dim eo As New ExecutionOrder
            m_ExecutionOrder = eo.GetNextExecutionOrder(pDoc, NZBULKSARuntimes.AfterJob.ToString)
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs.
        ''' </summary>
        Public Sub New()
            MyBase.New("NZBULKSA", NetezzaBulkWizard.NetezzaWizardTypes.StandAlone)
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context, "NZBULKSA", NetezzaBulkWizard.NetezzaWizardTypes.StandAlone)
            Try
                xmlNZBULKSACRObject = CType(info.GetValue("xmlNZBULKSACRObject", GetType(xmlNZBULKSACRObjectIcon)), xmlNZBULKSACRObjectIcon)
            Catch ex As Exception
                xmlNZBULKSACRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlNZBULKSACRObject", xmlNZBULKSACRObject)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Defaults of this object's own settings; the shared ones are set by the base class.
        ''' </summary>
        Private Sub Initialize()
            m_OnPreDMLFailure = NZBULKSAPrePostActions.AbortJob
            m_OnPostDMLFailure = NZBULKSAPrePostActions.AbortJob
            m_LoadType = NZBULKSALoadTypes.INSERT
            m_LoadFileFormat = NZBULKSALoadFileFormats.text
            m_QuotedValue = NZBULKSAQuotedValueTypes.DOUBLE
            m_DateStyle = NZBULKSADateFormats.YMD
            m_TimeStyle = NZBULKSATimeStyles.As24HOUR
            m_BoolStyle = NZBULKSABooleanStyles.Style_1_0
            m_Encoding = NZBULKSAEncodings.internal
            m_RunTime = NZBULKSARuntimes.AfterJob
            m_ExecutionOrder = 0

            xmlNZBULKSACRObject = New xmlNZBULKSACRObjectIcon
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlNZBULKSACRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            CopyToHolder(xmlNZBULKSACRObject)
            xmlNZBULKSACRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlNZBULKSACRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlNZBULKSACRObject.m_LoadType = m_LoadType
            xmlNZBULKSACRObject.m_LoadFileFormat = m_LoadFileFormat
            xmlNZBULKSACRObject.m_QuotedValue = m_QuotedValue
            xmlNZBULKSACRObject.m_DateStyle = m_DateStyle
            xmlNZBULKSACRObject.m_TimeStyle = m_TimeStyle
            xmlNZBULKSACRObject.m_BoolStyle = m_BoolStyle
            xmlNZBULKSACRObject.m_Encoding = m_Encoding
            xmlNZBULKSACRObject.m_RunTime = m_RunTime
            xmlNZBULKSACRObject.m_ExecutionOrder = m_ExecutionOrder
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load or a clone.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlNZBULKSACRObject IsNot Nothing Then
                CopyFromHolder(xmlNZBULKSACRObject)
                m_OnPreDMLFailure = xmlNZBULKSACRObject.m_OnPreDMLFailure
                m_OnPostDMLFailure = xmlNZBULKSACRObject.m_OnPostDMLFailure
                m_LoadType = xmlNZBULKSACRObject.m_LoadType
                m_LoadFileFormat = xmlNZBULKSACRObject.m_LoadFileFormat
                m_QuotedValue = xmlNZBULKSACRObject.m_QuotedValue
                m_DateStyle = xmlNZBULKSACRObject.m_DateStyle
                m_TimeStyle = xmlNZBULKSACRObject.m_TimeStyle
                m_BoolStyle = xmlNZBULKSACRObject.m_BoolStyle
                m_Encoding = xmlNZBULKSACRObject.m_Encoding
                m_RunTime = xmlNZBULKSACRObject.m_RunTime
                m_ExecutionOrder = xmlNZBULKSACRObject.m_ExecutionOrder
            Else
                xmlNZBULKSACRObject = New xmlNZBULKSACRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' The lines of the nzload control file: a DATAFILE block naming the data file, with the
        ''' database, table and the load options of this object, one option a line. The compiler
        ''' puts each line into a string literal of the generated code, so a double quote in a
        ''' value is doubled here.
        ''' </summary>
        Public Function BuildControlFile() As ArrayList
            Return ControlFileLines(m_LoadFileFormat, m_Encoding, m_QuotedValue, m_DateStyle, m_TimeStyle, m_BoolStyle)
        End Function

#Region "Public Properties"

        <XmlIgnore(), Category("SQL"), Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As NZBULKSAPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As NZBULKSAPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("SQL"), Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As NZBULKSAPrePostActions
            Get
                Return m_OnPostDMLFailure
            End Get
            Set(ByVal Value As NZBULKSAPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("How rows are loaded")> _
        Public Property LoadType() As NZBULKSALoadTypes
            Get
                Return m_LoadType
            End Get
            Set(ByVal Value As NZBULKSALoadTypes)
                m_LoadType = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Format of the data file")> _
        Public Property LoadFileFormat() As NZBULKSALoadFileFormats
            Get
                Return m_LoadFileFormat
            End Get
            Set(ByVal Value As NZBULKSALoadFileFormats)
                m_LoadFileFormat = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Quote character around values")> _
        Public Property QuotedValue() As NZBULKSAQuotedValueTypes
            Get
                Return m_QuotedValue
            End Get
            Set(ByVal Value As NZBULKSAQuotedValueTypes)
                m_QuotedValue = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Order of the date parts in the data file")> _
        Public Property DateStyle() As NZBULKSADateFormats
            Get
                Return m_DateStyle
            End Get
            Set(ByVal Value As NZBULKSADateFormats)
                m_DateStyle = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Time format of the data file")> _
        Public Property TimeStyle() As NZBULKSATimeStyles
            Get
                Return m_TimeStyle
            End Get
            Set(ByVal Value As NZBULKSATimeStyles)
                m_TimeStyle = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("How Boolean values are written")> _
        Public Property BoolStyle() As NZBULKSABooleanStyles
            Get
                Return m_BoolStyle
            End Get
            Set(ByVal Value As NZBULKSABooleanStyles)
                m_BoolStyle = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Character encoding of the data file")> _
        Public Property Encoding() As NZBULKSAEncodings
            Get
                Return m_Encoding
            End Get
            Set(ByVal Value As NZBULKSAEncodings)
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Browsable(True), Category("Load Settings"), Description("When should this object execute?")> _
        Public Property Execute() As NZBULKSARuntimes
            Get
                Return m_RunTime
            End Get
            Set(ByVal Value As NZBULKSARuntimes)
                m_RunTime = ChangeRunWhen(Me, m_RunTime, Value, m_ExecutionOrder)
            End Set
        End Property

        <XmlIgnore(), Browsable(True), Category("Load Settings"), Description("When multiple execution-type objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence.")> _
        Public Property ExecutionOrder() As Integer
            Get
                Return m_ExecutionOrder
            End Get
            Set(ByVal Value As Integer)
                Dim oEO As New ExecutionOrder
                If oEO.DoesExecutionOrderExist(Me.XDocument, m_RunTime.ToString(), Value) Then
                    MsgBox("Execution Order must be a unique integer value across all execution based objects", MsgBoxStyle.OkOnly, "Warning")
                Else
                    m_ExecutionOrder = Value
                    SetDocChanged(True)
                End If
            End Set
        End Property

#End Region

    End Class

End Namespace
