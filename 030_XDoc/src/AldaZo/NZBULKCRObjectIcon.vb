Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Netezza bulk load target: the job writes its rows to a delimited data file and then runs
    ''' nzload with the control file that BuildControlFile describes (BuildNZBULKClass). Settings
    ''' live in private fields behind XmlIgnore properties; only the public xmlNZBULKCRObject field
    ''' carries them through serialization.
    ''' </summary>
    <Serializable()> _
    Public Class NZBULKCRObjectIcon
        Inherits NZBULKCRObjectIconBase
        Implements ISerializable

        Public Enum NZBULKPrePostActions As Integer
            AbortJob
            ContinueOn
        End Enum
        ''' <summary>
        ''' The enums below are in the order of the Netezza bulk wizard's lists, which store the
        ''' selected position.
        ''' </summary>
        Public Enum NZBULKLoadTypes As Integer
            INSERT
            TRUNCATE
        End Enum
        Public Enum NZBULKLoadFileFormats As Integer
            text
        End Enum
        ''' <summary>
        ''' False turns quoting off.
        ''' </summary>
        Public Enum NZBULKQuotedValueTypes As Integer
            [False]
            [DOUBLE]
            [SINGLE]
        End Enum
        Public Enum NZBULKDateFormats As Integer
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
        Public Enum NZBULKTimeStyles As Integer
            As12HOUR
            As24HOUR
        End Enum
        ''' <summary>
        ''' nzload's 1_0, T_F, Y_N, YES_NO and TRUE_FALSE.
        ''' </summary>
        Public Enum NZBULKBooleanStyles As Integer
            Style_1_0
            Style_T_F
            Style_Y_N
            Style_YES_NO
            Style_TRUE_FALSE
        End Enum
        Public Enum NZBULKEncodings As Integer
            internal
            utf8
            latin9
        End Enum
        Private m_OnPreDMLFailure As NZBULKPrePostActions
        Private m_OnPostDMLFailure As NZBULKPrePostActions
        Private m_LoadType As NZBULKLoadTypes
        Private m_LoadFileFormat As NZBULKLoadFileFormats
        Private m_QuotedValue As NZBULKQuotedValueTypes
        Private m_DateStyle As NZBULKDateFormats
        Private m_TimeStyle As NZBULKTimeStyles
        Private m_BoolStyle As NZBULKBooleanStyles
        Private m_Encoding As NZBULKEncodings

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlNZBULKCRObject As xmlNZBULKCRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "NZBULK", NetezzaBulkWizard.NetezzaWizardTypes.ETL)
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs.
        ''' </summary>
        Public Sub New()
            MyBase.New("NZBULK", NetezzaBulkWizard.NetezzaWizardTypes.ETL)
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context, "NZBULK", NetezzaBulkWizard.NetezzaWizardTypes.ETL)
            Try
                xmlNZBULKCRObject = CType(info.GetValue("xmlNZBULKCRObject", GetType(xmlNZBULKCRObjectIcon)), xmlNZBULKCRObjectIcon)
            Catch ex As Exception
                xmlNZBULKCRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlNZBULKCRObject", xmlNZBULKCRObject)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Defaults of this object's own settings; the shared ones are set by the base class.
        ''' </summary>
        Private Sub Initialize()
            m_OnPreDMLFailure = NZBULKPrePostActions.AbortJob
            m_OnPostDMLFailure = NZBULKPrePostActions.AbortJob
            m_LoadType = NZBULKLoadTypes.INSERT
            m_LoadFileFormat = NZBULKLoadFileFormats.text
            m_QuotedValue = NZBULKQuotedValueTypes.DOUBLE
            m_DateStyle = NZBULKDateFormats.YMD
            m_TimeStyle = NZBULKTimeStyles.As24HOUR
            m_BoolStyle = NZBULKBooleanStyles.Style_1_0
            m_Encoding = NZBULKEncodings.internal

            xmlNZBULKCRObject = New xmlNZBULKCRObjectIcon
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlNZBULKCRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            CopyToHolder(xmlNZBULKCRObject)
            xmlNZBULKCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlNZBULKCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlNZBULKCRObject.m_LoadType = m_LoadType
            xmlNZBULKCRObject.m_LoadFileFormat = m_LoadFileFormat
            xmlNZBULKCRObject.m_QuotedValue = m_QuotedValue
            xmlNZBULKCRObject.m_DateStyle = m_DateStyle
            xmlNZBULKCRObject.m_TimeStyle = m_TimeStyle
            xmlNZBULKCRObject.m_BoolStyle = m_BoolStyle
            xmlNZBULKCRObject.m_Encoding = m_Encoding
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load or a clone.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlNZBULKCRObject IsNot Nothing Then
                CopyFromHolder(xmlNZBULKCRObject)
                m_OnPreDMLFailure = xmlNZBULKCRObject.m_OnPreDMLFailure
                m_OnPostDMLFailure = xmlNZBULKCRObject.m_OnPostDMLFailure
                m_LoadType = xmlNZBULKCRObject.m_LoadType
                m_LoadFileFormat = xmlNZBULKCRObject.m_LoadFileFormat
                m_QuotedValue = xmlNZBULKCRObject.m_QuotedValue
                m_DateStyle = xmlNZBULKCRObject.m_DateStyle
                m_TimeStyle = xmlNZBULKCRObject.m_TimeStyle
                m_BoolStyle = xmlNZBULKCRObject.m_BoolStyle
                m_Encoding = xmlNZBULKCRObject.m_Encoding
            Else
                xmlNZBULKCRObject = New xmlNZBULKCRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' A load target is an output, and needs its columns.
        ''' </summary>
        Protected Overrides Sub AddRoleWarnings(ByVal Warnings As ArrayList, ByVal IsOutput As Boolean)
            If Not IsOutput Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "A Netezza bulk load object can only be an output")
            End If
            If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Warning, "No columns are defined for this object in the ColumnLayout property")
            End If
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
        Public Property OnPreDMLFailure() As NZBULKPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As NZBULKPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("SQL"), Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As NZBULKPrePostActions
            Get
                Return m_OnPostDMLFailure
            End Get
            Set(ByVal Value As NZBULKPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("How rows are loaded")> _
        Public Property LoadType() As NZBULKLoadTypes
            Get
                Return m_LoadType
            End Get
            Set(ByVal Value As NZBULKLoadTypes)
                m_LoadType = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Format of the data file")> _
        Public Property LoadFileFormat() As NZBULKLoadFileFormats
            Get
                Return m_LoadFileFormat
            End Get
            Set(ByVal Value As NZBULKLoadFileFormats)
                m_LoadFileFormat = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Quote character around values")> _
        Public Property QuotedValue() As NZBULKQuotedValueTypes
            Get
                Return m_QuotedValue
            End Get
            Set(ByVal Value As NZBULKQuotedValueTypes)
                m_QuotedValue = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Order of the date parts in the data file")> _
        Public Property DateStyle() As NZBULKDateFormats
            Get
                Return m_DateStyle
            End Get
            Set(ByVal Value As NZBULKDateFormats)
                m_DateStyle = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Time format of the data file")> _
        Public Property TimeStyle() As NZBULKTimeStyles
            Get
                Return m_TimeStyle
            End Get
            Set(ByVal Value As NZBULKTimeStyles)
                m_TimeStyle = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("How Boolean values are written")> _
        Public Property BoolStyle() As NZBULKBooleanStyles
            Get
                Return m_BoolStyle
            End Get
            Set(ByVal Value As NZBULKBooleanStyles)
                m_BoolStyle = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Character encoding of the data file")> _
        Public Property Encoding() As NZBULKEncodings
            Get
                Return m_Encoding
            End Get
            Set(ByVal Value As NZBULKEncodings)
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
