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
        Inherits CRObjectIcon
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
        Public Enum ConnectStringTypes As Integer
            ForCode
            ForInternal
        End Enum

        ''' <summary>
        ''' Runtime-only: the connection is not serialized and is supplied again through
        ''' SetExternalMembers.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As SmartConnection
        Private ServerWaitTime As Integer
        Private m_OleDbDriverName As String
        Private m_Server As String
        Private m_Port As Integer
        Private m_UserName As String
        Private m_Password As String
        Private m_Catalog As String
        Private m_OtherConnectStringParams As String
        Private m_CommandTimeout As Integer
        Private m_PreDML As String
        Private m_PostDML As String
        Private m_OnPreDMLFailure As NZBULKPrePostActions
        Private m_OnPostDMLFailure As NZBULKPrePostActions
        Private m_DateTimeFormat As String
        Private m_NZLoadPath As String
        Private m_CommandLineArgs As String
        Private m_TableName As String
        Private m_LoadType As NZBULKLoadTypes
        Private m_LoadFilename As String
        Private m_ControlFileName As String
        Private m_LoadFileFormat As NZBULKLoadFileFormats
        Private m_FieldDelimiter As String
        Private m_FillRecord As Boolean
        Private m_QuotedValue As NZBULKQuotedValueTypes
        Private m_RequireQuotes As Boolean
        Private m_DateStyle As NZBULKDateFormats
        Private m_Y2Base As Integer
        Private m_TimeStyle As NZBULKTimeStyles
        Private m_DateDelimiter As String
        Private m_TimeDelimiter As String
        Private m_MaxErrors As Integer
        Private m_MaxRows As Integer
        Private m_TruncString As Boolean
        Private m_NullValue As String
        Private m_OutputDirectory As String
        Private m_LogFile As String
        Private m_BadFile As String
        Private m_BoolStyle As NZBULKBooleanStyles
        Private m_CRInString As Boolean
        Private m_CtrlCharacters As Boolean
        Private m_DecimalDelimiter As String
        Private m_Encoding As NZBULKEncodings
        Private m_UseEscapeChar As Boolean
        Private m_IgnoreZeroByte As Boolean
        Private m_SkipRows As Integer
        Private m_SocketBufferSize As Integer

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlNZBULKCRObject As xmlNZBULKCRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            Initialize()
            ServerWaitTime = WaitTime
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyConnection = Nothing
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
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
        ''' Defaults of a new object: the same values xmlNZBULKCRObjectIcon gives a design that lacks a
        ''' setting.
        ''' </summary>
        Private Sub Initialize()
            ServerWaitTime = 600
            m_OleDbDriverName = "NZOLEDB"
            m_Server = ""
            m_Port = 5480
            m_UserName = ""
            m_Password = ""
            m_Catalog = ""
            m_OtherConnectStringParams = ""
            m_CommandTimeout = 1800
            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = NZBULKPrePostActions.AbortJob
            m_OnPostDMLFailure = NZBULKPrePostActions.AbortJob
            m_DateTimeFormat = "yyyy-MM-dd"
            m_NZLoadPath = ""
            m_CommandLineArgs = ""
            m_TableName = ""
            m_LoadType = NZBULKLoadTypes.INSERT
            m_LoadFilename = ""
            m_ControlFileName = ""
            m_LoadFileFormat = NZBULKLoadFileFormats.text
            m_FieldDelimiter = ","
            m_FillRecord = True
            m_QuotedValue = NZBULKQuotedValueTypes.DOUBLE
            m_RequireQuotes = False
            m_DateStyle = NZBULKDateFormats.YMD
            m_Y2Base = 1976
            m_TimeStyle = NZBULKTimeStyles.As24HOUR
            m_DateDelimiter = "-"
            m_TimeDelimiter = ":"
            m_MaxErrors = 1
            m_MaxRows = 0
            m_TruncString = True
            m_NullValue = "NULL"
            m_OutputDirectory = ""
            m_LogFile = ""
            m_BadFile = ""
            m_BoolStyle = NZBULKBooleanStyles.Style_1_0
            m_CRInString = False
            m_CtrlCharacters = False
            m_DecimalDelimiter = "."
            m_Encoding = NZBULKEncodings.internal
            m_UseEscapeChar = False
            m_IgnoreZeroByte = False
            m_SkipRows = 0
            m_SocketBufferSize = 8192000

            xmlNZBULKCRObject = New xmlNZBULKCRObjectIcon

            AddHandler CRObjectF4, AddressOf NZBULKCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf NZBULKCRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Does nothing while no document is attached, so setters can run on a detached object.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        ''' <summary>
        ''' Re-attaches the runtime members that are not serialized. DMLExists is recomputed from
        ''' the loaded PreDML and PostDML.
        ''' </summary>
        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            UpdateDMLExists()
        End Sub

        ''' <summary>
        ''' DMLExists is True when PreDML or PostDML holds anything besides whitespace.
        ''' </summary>
        Public Sub UpdateDMLExists()
            DMLExists = False
            If m_PreDML IsNot Nothing AndAlso m_PreDML.Trim <> "" Then DMLExists = True
            If m_PostDML IsNot Nothing AndAlso m_PostDML.Trim <> "" Then DMLExists = True
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlNZBULKCRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlNZBULKCRObject.ServerWaitTime = ServerWaitTime
            xmlNZBULKCRObject.m_OleDbDriverName = m_OleDbDriverName
            xmlNZBULKCRObject.m_Server = m_Server
            xmlNZBULKCRObject.m_Port = m_Port
            xmlNZBULKCRObject.m_UserName = m_UserName
            xmlNZBULKCRObject.m_Password = m_Password
            xmlNZBULKCRObject.m_Catalog = m_Catalog
            xmlNZBULKCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlNZBULKCRObject.m_CommandTimeout = m_CommandTimeout
            xmlNZBULKCRObject.m_PreDML = m_PreDML
            xmlNZBULKCRObject.m_PostDML = m_PostDML
            xmlNZBULKCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlNZBULKCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlNZBULKCRObject.m_DateTimeFormat = m_DateTimeFormat
            xmlNZBULKCRObject.m_NZLoadPath = m_NZLoadPath
            xmlNZBULKCRObject.m_CommandLineArgs = m_CommandLineArgs
            xmlNZBULKCRObject.m_TableName = m_TableName
            xmlNZBULKCRObject.m_LoadType = m_LoadType
            xmlNZBULKCRObject.m_LoadFilename = m_LoadFilename
            xmlNZBULKCRObject.m_ControlFileName = m_ControlFileName
            xmlNZBULKCRObject.m_LoadFileFormat = m_LoadFileFormat
            xmlNZBULKCRObject.m_FieldDelimiter = m_FieldDelimiter
            xmlNZBULKCRObject.m_FillRecord = m_FillRecord
            xmlNZBULKCRObject.m_QuotedValue = m_QuotedValue
            xmlNZBULKCRObject.m_RequireQuotes = m_RequireQuotes
            xmlNZBULKCRObject.m_DateStyle = m_DateStyle
            xmlNZBULKCRObject.m_Y2Base = m_Y2Base
            xmlNZBULKCRObject.m_TimeStyle = m_TimeStyle
            xmlNZBULKCRObject.m_DateDelimiter = m_DateDelimiter
            xmlNZBULKCRObject.m_TimeDelimiter = m_TimeDelimiter
            xmlNZBULKCRObject.m_MaxErrors = m_MaxErrors
            xmlNZBULKCRObject.m_MaxRows = m_MaxRows
            xmlNZBULKCRObject.m_TruncString = m_TruncString
            xmlNZBULKCRObject.m_NullValue = m_NullValue
            xmlNZBULKCRObject.m_OutputDirectory = m_OutputDirectory
            xmlNZBULKCRObject.m_LogFile = m_LogFile
            xmlNZBULKCRObject.m_BadFile = m_BadFile
            xmlNZBULKCRObject.m_BoolStyle = m_BoolStyle
            xmlNZBULKCRObject.m_CRInString = m_CRInString
            xmlNZBULKCRObject.m_CtrlCharacters = m_CtrlCharacters
            xmlNZBULKCRObject.m_DecimalDelimiter = m_DecimalDelimiter
            xmlNZBULKCRObject.m_Encoding = m_Encoding
            xmlNZBULKCRObject.m_UseEscapeChar = m_UseEscapeChar
            xmlNZBULKCRObject.m_IgnoreZeroByte = m_IgnoreZeroByte
            xmlNZBULKCRObject.m_SkipRows = m_SkipRows
            xmlNZBULKCRObject.m_SocketBufferSize = m_SocketBufferSize
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load or a clone.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlNZBULKCRObject IsNot Nothing Then
                ServerWaitTime = xmlNZBULKCRObject.ServerWaitTime
                m_OleDbDriverName = xmlNZBULKCRObject.m_OleDbDriverName
                m_Server = xmlNZBULKCRObject.m_Server
                m_Port = xmlNZBULKCRObject.m_Port
                m_UserName = xmlNZBULKCRObject.m_UserName
                m_Password = xmlNZBULKCRObject.m_Password
                m_Catalog = xmlNZBULKCRObject.m_Catalog
                m_OtherConnectStringParams = xmlNZBULKCRObject.m_OtherConnectStringParams
                m_CommandTimeout = xmlNZBULKCRObject.m_CommandTimeout
                m_PreDML = xmlNZBULKCRObject.m_PreDML
                m_PostDML = xmlNZBULKCRObject.m_PostDML
                m_OnPreDMLFailure = xmlNZBULKCRObject.m_OnPreDMLFailure
                m_OnPostDMLFailure = xmlNZBULKCRObject.m_OnPostDMLFailure
                m_DateTimeFormat = xmlNZBULKCRObject.m_DateTimeFormat
                m_NZLoadPath = xmlNZBULKCRObject.m_NZLoadPath
                m_CommandLineArgs = xmlNZBULKCRObject.m_CommandLineArgs
                m_TableName = xmlNZBULKCRObject.m_TableName
                m_LoadType = xmlNZBULKCRObject.m_LoadType
                m_LoadFilename = xmlNZBULKCRObject.m_LoadFilename
                m_ControlFileName = xmlNZBULKCRObject.m_ControlFileName
                m_LoadFileFormat = xmlNZBULKCRObject.m_LoadFileFormat
                m_FieldDelimiter = xmlNZBULKCRObject.m_FieldDelimiter
                m_FillRecord = xmlNZBULKCRObject.m_FillRecord
                m_QuotedValue = xmlNZBULKCRObject.m_QuotedValue
                m_RequireQuotes = xmlNZBULKCRObject.m_RequireQuotes
                m_DateStyle = xmlNZBULKCRObject.m_DateStyle
                m_Y2Base = xmlNZBULKCRObject.m_Y2Base
                m_TimeStyle = xmlNZBULKCRObject.m_TimeStyle
                m_DateDelimiter = xmlNZBULKCRObject.m_DateDelimiter
                m_TimeDelimiter = xmlNZBULKCRObject.m_TimeDelimiter
                m_MaxErrors = xmlNZBULKCRObject.m_MaxErrors
                m_MaxRows = xmlNZBULKCRObject.m_MaxRows
                m_TruncString = xmlNZBULKCRObject.m_TruncString
                m_NullValue = xmlNZBULKCRObject.m_NullValue
                m_OutputDirectory = xmlNZBULKCRObject.m_OutputDirectory
                m_LogFile = xmlNZBULKCRObject.m_LogFile
                m_BadFile = xmlNZBULKCRObject.m_BadFile
                m_BoolStyle = xmlNZBULKCRObject.m_BoolStyle
                m_CRInString = xmlNZBULKCRObject.m_CRInString
                m_CtrlCharacters = xmlNZBULKCRObject.m_CtrlCharacters
                m_DecimalDelimiter = xmlNZBULKCRObject.m_DecimalDelimiter
                m_Encoding = xmlNZBULKCRObject.m_Encoding
                m_UseEscapeChar = xmlNZBULKCRObject.m_UseEscapeChar
                m_IgnoreZeroByte = xmlNZBULKCRObject.m_IgnoreZeroByte
                m_SkipRows = xmlNZBULKCRObject.m_SkipRows
                m_SocketBufferSize = xmlNZBULKCRObject.m_SocketBufferSize
            Else
                xmlNZBULKCRObject = New xmlNZBULKCRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Returns ValidationWarningClass items, or Nothing when there are none.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Warnings As New ArrayList

            If Not IsOutput Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "A Netezza bulk load object can only be an output")
            End If
            If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Warning, "No columns are defined for this object in the ColumnLayout property")
            End If
            If m_Server Is Nothing OrElse m_Server.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No Server is defined for this object")
            End If
            If m_Catalog Is Nothing OrElse m_Catalog.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No Database is defined for this object")
            End If
            If m_TableName Is Nothing OrElse m_TableName.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No Table name has been defined")
            End If
            If m_LoadFilename Is Nothing OrElse m_LoadFilename.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No LoadFilename has been defined")
            End If
            If m_ControlFileName Is Nothing OrElse m_ControlFileName.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No ControlFileName has been defined")
            End If
            If m_FieldDelimiter Is Nothing OrElse m_FieldDelimiter = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No FieldDelimiter has been defined")
            End If
            If [Alias].Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Alias cannot be null")
            End If
            If Name.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Object Name property cannot be null")
            End If
            If m_CommandTimeout = 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Warning, "CommandTimeout should not be zero, the job may wait indefinitely")
            End If

            If Warnings.Count = 0 Then Warnings = Nothing
            Return Warnings
        End Function

        Private Sub AddWarning(ByVal Warnings As ArrayList, ByVal WarningType As ValidationWarningClass.WarningTypes, ByVal Comment As String)
            Dim twc As New ValidationWarningClass
            twc.WarningType = WarningType
            twc.ObjectName = Name & " (" & [Alias] & ")"
            twc.ObjectType = "NZBULK"
            twc.Comment = Comment
            Warnings.Add(twc)
        End Sub

        ''' <summary>
        ''' Shared signature for database objects; sDataSource is the OLE DB driver. The result is
        ''' always True.
        ''' </summary>
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
            sTblName = m_TableName
            sDataSource = m_OleDbDriverName
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server
            Return True
        End Function

        ''' <summary>
        ''' A blank sDataSource keeps the current driver. The document is not marked changed here.
        ''' </summary>
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
            m_TableName = sTblName
            If sDataSource IsNot Nothing AndAlso sDataSource.Trim <> "" Then m_OleDbDriverName = sDataSource
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer
            Return True
        End Function

        ''' <summary>
        ''' The OLE DB connect string of the Netezza server (for PreDML/PostDML and the metadata
        ''' import). ForCode doubles every double quote in the extra parameters.
        ''' </summary>
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            Dim s As String
            s = "Provider=" & m_OleDbDriverName & ";Data Source=" & m_Server
            If m_Port > 0 Then s = s & ";Port=" & m_Port.ToString
            If m_Catalog IsNot Nothing AndAlso m_Catalog.Trim <> "" Then s = s & ";Initial Catalog=" & m_Catalog
            If m_UserName IsNot Nothing AndAlso m_UserName.Trim <> "" Then s = s & ";User ID=" & m_UserName
            If m_Password IsNot Nothing AndAlso m_Password.Trim <> "" Then s = s & ";Password=" & m_Password
            If m_OtherConnectStringParams IsNot Nothing AndAlso m_OtherConnectStringParams.Trim <> "" Then
                If ct = ConnectStringTypes.ForCode Then
                    s = s & ";" & m_OtherConnectStringParams.Replace("""", """""")
                Else
                    s = s & ";" & m_OtherConnectStringParams
                End If
            End If
            Return s
        End Function

        Public Function BuildConnectString() As String
            Return _BuildConnectString(ConnectStringTypes.ForCode)
        End Function

        Public Function BuildConnectStringInternal() As String
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function

        ''' <summary>
        ''' The lines of the nzload control file: a DATAFILE block naming the data file, with the
        ''' database, table and the load options of this object, one option a line. The compiler
        ''' puts each line into a string literal of the generated code, so a double quote in a
        ''' value is doubled here.
        ''' </summary>
        Public Function BuildControlFile() As ArrayList
            Dim lines As New ArrayList
            lines.Add("DATAFILE " & Q(m_LoadFilename))
            lines.Add("{")
            lines.Add("  Database " & Q(m_Catalog))
            lines.Add("  TableName " & Q(m_TableName))
            lines.Add("  Format " & m_LoadFileFormat.ToString)
            lines.Add("  Delimiter '" & DelimiterChar() & "'")
            lines.Add("  Encoding " & m_Encoding.ToString)
            If m_QuotedValue = NZBULKQuotedValueTypes.False Then
                lines.Add("  QuotedValue NO")
            Else
                lines.Add("  QuotedValue " & m_QuotedValue.ToString)
            End If
            lines.Add("  RequireQuotes " & YesNo(m_RequireQuotes))
            lines.Add("  NullValue '" & Q(m_NullValue) & "'")
            lines.Add("  FillRecord " & YesNo(m_FillRecord))
            lines.Add("  TruncString " & YesNo(m_TruncString))
            lines.Add("  CtrlChars " & YesNo(m_CtrlCharacters))
            lines.Add("  CrInString " & YesNo(m_CRInString))
            lines.Add("  IgnoreZero " & YesNo(m_IgnoreZeroByte))
            If m_UseEscapeChar Then lines.Add("  EscapeChar '\'")
            lines.Add("  DateStyle " & m_DateStyle.ToString)
            lines.Add("  DateDelim '" & Q(m_DateDelimiter) & "'")
            lines.Add("  Y2Base " & m_Y2Base.ToString)
            lines.Add("  TimeStyle " & m_TimeStyle.ToString.Substring(2))
            lines.Add("  TimeDelim '" & Q(m_TimeDelimiter) & "'")
            lines.Add("  BoolStyle " & m_BoolStyle.ToString.Substring(6))
            lines.Add("  DecimalDelim '" & Q(m_DecimalDelimiter) & "'")
            lines.Add("  MaxErrors " & m_MaxErrors.ToString)
            If m_MaxRows > 0 Then lines.Add("  MaxRows " & m_MaxRows.ToString)
            If m_SkipRows > 0 Then lines.Add("  SkipRows " & m_SkipRows.ToString)
            lines.Add("  SocketBufSize " & m_SocketBufferSize.ToString)
            If m_OutputDirectory IsNot Nothing AndAlso m_OutputDirectory.Trim <> "" Then lines.Add("  OutputDir " & Q(m_OutputDirectory))
            If m_LogFile IsNot Nothing AndAlso m_LogFile.Trim <> "" Then lines.Add("  LogFile " & Q(m_LogFile))
            If m_BadFile IsNot Nothing AndAlso m_BadFile.Trim <> "" Then lines.Add("  BadFile " & Q(m_BadFile))
            lines.Add("}")
            Return lines
        End Function

        ''' <summary>
        ''' The delimiter as a character: a numeric FieldDelimiter is a character code (9 is tab).
        ''' </summary>
        Private Function DelimiterChar() As String
            If m_FieldDelimiter Is Nothing OrElse m_FieldDelimiter = "" Then Return ","
            If IsNumeric(m_FieldDelimiter) Then Return ChrW(CInt(m_FieldDelimiter)).ToString
            Return Q(m_FieldDelimiter.Substring(0, 1))
        End Function

        Private Shared Function Q(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Return Value.Replace("""", """""")
        End Function

        Private Shared Function YesNo(ByVal Value As Boolean) As String
            If Value Then Return "true"
            Return "false"
        End Function

        Private Sub FileStructureChanged() Handles MyBase.FileStructureChange
            Try
                If Container IsNot Nothing Then
                    Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
                    Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
                    Me.XDocument.ShowProperties(False, Me, Name, dl, dt)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub NZBULKCRObjectIcon_F4()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(True, Me, Name, dl, dt)
        End Sub

        Private Sub NZBULKCRObjectIcon_Selected()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(False, Me, Name, dl, dt)
        End Sub

        ''' <summary>
        ''' Opens the column layout dialog when the document option asks for it; otherwise the
        ''' Netezza bulk wizard, which writes its settings back into this object.
        ''' </summary>
        Private Sub NZBULKCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
            Dim ff As FileStructureForm
            Dim wiz As NetezzaBulkWizard
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                ff = New FileStructureForm(Me, Me.XDocument.CurrentRoles)
                ff.ShowDialog()
                ff = Nothing
            Else
                wiz = New NetezzaBulkWizard(Me, MyConnection, ServerWaitTime, NetezzaBulkWizard.NetezzaWizardTypes.ETL)
                wiz.ShowDialog()
                wiz.Dispose()
                UpdateDMLExists()
            End If
        End Sub

#Region "Public Properties"

        <Browsable(False)> _
        <XmlIgnore()> _
        Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property WaitTime() As Integer
            Get
                Return ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                ServerWaitTime = Value
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Connection Settings")> _
        <Description("Connect String used for this Data Object")> _
        Public ReadOnly Property ConnectString() As String
            Get
                ' Display only: the password is shown as asterisks.
                Dim s As String = BuildConnectStringInternal()
                If m_Password IsNot Nothing AndAlso m_Password.Trim <> "" Then
                    s = s.Replace(";Password=" & m_Password, ";Password=" & New String("*"c, m_Password.Length))
                End If
                Return s
            End Get
        End Property
        ''' <summary>
        ''' The logon user under the name the Netezza bulk wizard uses; the same value as SignOn.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property Username() As String
            Get
                Return m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("OLE DB driver used to reach the Netezza server")> _
        Public Property OleDbDriverName() As String
            Get
                Return m_OleDbDriverName
            End Get
            Set(ByVal Value As String)
                m_OleDbDriverName = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("Netezza host name")> _
        Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("Netezza port")> _
        Public Property Port() As Integer
            Get
                Return m_Port
            End Get
            Set(ByVal Value As Integer)
                m_Port = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("Username and Password used to connect to the database"), System.ComponentModel.Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property SignOn() As String
            Get
                Return m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Browsable(False)> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("Netezza database")> _
        Public Property Database() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("Other Connect String Parameters")> _
        Public Property OtherConnectStringParams() As String
            Get
                Return m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                m_OtherConnectStringParams = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Connection Settings"), Description("Max seconds to wait for the load to complete")> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative timeouts become zero, which ValidateObject then reports as a warning.
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("SQL"), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), System.ComponentModel.Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                m_PreDML = Value
                UpdateDMLExists()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("SQL"), Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), System.ComponentModel.Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PostDML() As String
            Get
                Return m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                UpdateDMLExists()
                SetDocChanged(True)
            End Set
        End Property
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
        <XmlIgnore(), Category("Load Settings"), Description("Format in which DateTime columns are written to the load file"), System.ComponentModel.Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property DateTimeFormat() As String
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Folder of the nzload program on the server"), System.ComponentModel.Editor(GetType(UITypeSelectPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property NZLoadPath() As String
            Get
                Return m_NZLoadPath
            End Get
            Set(ByVal Value As String)
                m_NZLoadPath = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Other nzload command line arguments")> _
        Public Property CommandLineArgs() As String
            Get
                Return m_CommandLineArgs
            End Get
            Set(ByVal Value As String)
                m_CommandLineArgs = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Netezza table loaded"), System.ComponentModel.Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("Path and filename of the data file loaded"), System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property LoadFilename() As String
            Get
                Return m_LoadFilename
            End Get
            Set(ByVal Value As String)
                m_LoadFilename = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Path and filename of the nzload control file written for the load"), System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property ControlFileName() As String
            Get
                Return m_ControlFileName
            End Get
            Set(ByVal Value As String)
                m_ControlFileName = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("Column delimiter: one character, or its decimal character code")> _
        Public Property FieldDelimiter() As String
            Get
                Return m_FieldDelimiter
            End Get
            Set(ByVal Value As String)
                m_FieldDelimiter = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Missing trailing columns of a row load as null")> _
        Public Property FillRecord() As Boolean
            Get
                Return m_FillRecord
            End Get
            Set(ByVal Value As Boolean)
                m_FillRecord = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("Every value must be quoted")> _
        Public Property RequireQuotes() As Boolean
            Get
                Return m_RequireQuotes
            End Get
            Set(ByVal Value As Boolean)
                m_RequireQuotes = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("First year of the century window for two-digit years")> _
        Public Property Y2Base() As Integer
            Get
                Return m_Y2Base
            End Get
            Set(ByVal Value As Integer)
                m_Y2Base = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("Delimiter between the date parts")> _
        Public Property DateDelimiter() As String
            Get
                Return m_DateDelimiter
            End Get
            Set(ByVal Value As String)
                m_DateDelimiter = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Delimiter between the time parts")> _
        Public Property TimeDelimiter() As String
            Get
                Return m_TimeDelimiter
            End Get
            Set(ByVal Value As String)
                m_TimeDelimiter = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Rows in error after which the load stops")> _
        Public Property MaxErrors() As Integer
            Get
                Return m_MaxErrors
            End Get
            Set(ByVal Value As Integer)
                m_MaxErrors = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Rows to load at most (0 is all)")> _
        Public Property MaxRows() As Integer
            Get
                Return m_MaxRows
            End Get
            Set(ByVal Value As Integer)
                m_MaxRows = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Strings longer than their column are truncated")> _
        Public Property TruncString() As Boolean
            Get
                Return m_TruncString
            End Get
            Set(ByVal Value As Boolean)
                m_TruncString = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Text that stands for a null value")> _
        Public Property NullValue() As String
            Get
                Return m_NullValue
            End Get
            Set(ByVal Value As String)
                m_NullValue = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Folder for the nzload log and bad-row files"), System.ComponentModel.Editor(GetType(UITypeSelectPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property OutputDirectory() As String
            Get
                Return m_OutputDirectory
            End Get
            Set(ByVal Value As String)
                m_OutputDirectory = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Name of the nzload log file"), System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property LogFile() As String
            Get
                Return m_LogFile
            End Get
            Set(ByVal Value As String)
                m_LogFile = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Name of the file that takes rows that fail"), System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property BadFile() As String
            Get
                Return m_BadFile
            End Get
            Set(ByVal Value As String)
                m_BadFile = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("Carriage returns may occur inside string values")> _
        Public Property CRInString() As Boolean
            Get
                Return m_CRInString
            End Get
            Set(ByVal Value As Boolean)
                m_CRInString = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Control characters may occur inside string values")> _
        Public Property CtrlCharacters() As Boolean
            Get
                Return m_CtrlCharacters
            End Get
            Set(ByVal Value As Boolean)
                m_CtrlCharacters = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Decimal separator of numeric values")> _
        Public Property DecimalDelimiter() As String
            Get
                Return m_DecimalDelimiter
            End Get
            Set(ByVal Value As String)
                m_DecimalDelimiter = Value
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
        <XmlIgnore(), Category("Load Settings"), Description("A backslash escapes the next character")> _
        Public Property UseEscapeChar() As Boolean
            Get
                Return m_UseEscapeChar
            End Get
            Set(ByVal Value As Boolean)
                m_UseEscapeChar = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Zero bytes in the data file are ignored")> _
        Public Property IgnoreZeroByte() As Boolean
            Get
                Return m_IgnoreZeroByte
            End Get
            Set(ByVal Value As Boolean)
                m_IgnoreZeroByte = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Rows skipped at the top of the data file")> _
        Public Property SkipRows() As Integer
            Get
                Return m_SkipRows
            End Get
            Set(ByVal Value As Integer)
                m_SkipRows = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Category("Load Settings"), Description("Size of the nzload socket buffer in bytes")> _
        Public Property SocketBufferSize() As Integer
            Get
                Return m_SocketBufferSize
            End Get
            Set(ByVal Value As Integer)
                m_SocketBufferSize = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
