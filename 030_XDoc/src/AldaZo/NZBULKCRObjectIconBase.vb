Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' What the Netezza bulk load target (NZBULK) and the stand-alone Netezza load step (NZBULKSA)
    ''' share: the connection, the nzload settings, the checks of ValidateObject, the connect string
    ''' and the nzload control file, and the Netezza bulk wizard a double click opens. Each object
    ''' keeps its own enums and its own xml holder, the only public field that carries its settings
    ''' through serialization; all the properties here are XmlIgnore, so a saved design keeps its
    ''' shape.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class NZBULKCRObjectIconBase
        Inherits CRObjectIcon

        Public Enum ConnectStringTypes As Integer
            ForCode
            ForInternal
        End Enum

        ''' <summary>
        ''' Runtime-only: the connection is not serialized and is supplied again through
        ''' SetExternalMembers.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As SmartConnection
        Protected ServerWaitTime As Integer
        Protected m_OleDbDriverName As String
        Protected m_Server As String
        Protected m_Port As Integer
        Protected m_UserName As String
        Protected m_Password As String
        Protected m_Catalog As String
        Protected m_OtherConnectStringParams As String
        Protected m_CommandTimeout As Integer
        Protected m_PreDML As String
        Protected m_PostDML As String
        Protected m_DateTimeFormat As String
        Protected m_NZLoadPath As String
        Protected m_CommandLineArgs As String
        Protected m_TableName As String
        Protected m_LoadFilename As String
        Protected m_ControlFileName As String
        Protected m_FieldDelimiter As String
        Protected m_FillRecord As Boolean
        Protected m_RequireQuotes As Boolean
        Protected m_Y2Base As Integer
        Protected m_DateDelimiter As String
        Protected m_TimeDelimiter As String
        Protected m_MaxErrors As Integer
        Protected m_MaxRows As Integer
        Protected m_TruncString As Boolean
        Protected m_NullValue As String
        Protected m_OutputDirectory As String
        Protected m_LogFile As String
        Protected m_BadFile As String
        Protected m_CRInString As Boolean
        Protected m_CtrlCharacters As Boolean
        Protected m_DecimalDelimiter As String
        Protected m_UseEscapeChar As Boolean
        Protected m_IgnoreZeroByte As Boolean
        Protected m_SkipRows As Integer
        Protected m_SocketBufferSize As Integer

        ' The object's kind in validation warnings (NZBULK, NZBULKSA) and the wizard it opens; set by
        ' each constructor, not serialized.
        Private m_ObjectType As String
        Private m_WizardType As NetezzaBulkWizard.NetezzaWizardTypes

        Protected Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal ObjectType As String, ByVal WizardType As NetezzaBulkWizard.NetezzaWizardTypes)
            MyBase.New(pDoc, pContainer, CRObjectType)
            m_ObjectType = ObjectType
            m_WizardType = WizardType
            MyConnection = ptrConn
            Initialize()
            ServerWaitTime = WaitTime
        End Sub

        Protected Sub New(ByVal ObjectType As String, ByVal WizardType As NetezzaBulkWizard.NetezzaWizardTypes)
            MyBase.New()
            m_ObjectType = ObjectType
            m_WizardType = WizardType
            MyConnection = Nothing
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization: only the kind is set here; the object reads its holder and the base
        ''' members.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal ObjectType As String, ByVal WizardType As NetezzaBulkWizard.NetezzaWizardTypes)
            MyBase.New()
            m_ObjectType = ObjectType
            m_WizardType = WizardType
        End Sub

        ''' <summary>
        ''' Defaults of a new object: the same values the xml holders give a design that lacks a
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
            m_DateTimeFormat = "yyyy-MM-dd"
            m_NZLoadPath = ""
            m_CommandLineArgs = ""
            m_TableName = ""
            m_LoadFilename = ""
            m_ControlFileName = ""
            m_FieldDelimiter = ","
            m_FillRecord = True
            m_RequireQuotes = False
            m_Y2Base = 1976
            m_DateDelimiter = "-"
            m_TimeDelimiter = ":"
            m_MaxErrors = 1
            m_MaxRows = 0
            m_TruncString = True
            m_NullValue = "NULL"
            m_OutputDirectory = ""
            m_LogFile = ""
            m_BadFile = ""
            m_CRInString = False
            m_CtrlCharacters = False
            m_DecimalDelimiter = "."
            m_UseEscapeChar = False
            m_IgnoreZeroByte = False
            m_SkipRows = 0
            m_SocketBufferSize = 8192000

            AddHandler CRObjectF4, AddressOf NZBULKObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf NZBULKObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Does nothing while no document is attached, so setters can run on a detached object.
        ''' </summary>
        Protected Sub SetDocChanged(ByVal Value As Boolean)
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
        ''' Copies the shared settings into the object's holder (late bound: each object has its own
        ''' holder class with these fields); the object copies its enums itself.
        ''' </summary>
        Protected Sub CopyToHolder(ByVal Holder As Object)
            Holder.ServerWaitTime = ServerWaitTime
            Holder.m_OleDbDriverName = m_OleDbDriverName
            Holder.m_Server = m_Server
            Holder.m_Port = m_Port
            Holder.m_UserName = m_UserName
            Holder.m_Password = m_Password
            Holder.m_Catalog = m_Catalog
            Holder.m_OtherConnectStringParams = m_OtherConnectStringParams
            Holder.m_CommandTimeout = m_CommandTimeout
            Holder.m_PreDML = m_PreDML
            Holder.m_PostDML = m_PostDML
            Holder.m_DateTimeFormat = m_DateTimeFormat
            Holder.m_NZLoadPath = m_NZLoadPath
            Holder.m_CommandLineArgs = m_CommandLineArgs
            Holder.m_TableName = m_TableName
            Holder.m_LoadFilename = m_LoadFilename
            Holder.m_ControlFileName = m_ControlFileName
            Holder.m_FieldDelimiter = m_FieldDelimiter
            Holder.m_FillRecord = m_FillRecord
            Holder.m_RequireQuotes = m_RequireQuotes
            Holder.m_Y2Base = m_Y2Base
            Holder.m_DateDelimiter = m_DateDelimiter
            Holder.m_TimeDelimiter = m_TimeDelimiter
            Holder.m_MaxErrors = m_MaxErrors
            Holder.m_MaxRows = m_MaxRows
            Holder.m_TruncString = m_TruncString
            Holder.m_NullValue = m_NullValue
            Holder.m_OutputDirectory = m_OutputDirectory
            Holder.m_LogFile = m_LogFile
            Holder.m_BadFile = m_BadFile
            Holder.m_CRInString = m_CRInString
            Holder.m_CtrlCharacters = m_CtrlCharacters
            Holder.m_DecimalDelimiter = m_DecimalDelimiter
            Holder.m_UseEscapeChar = m_UseEscapeChar
            Holder.m_IgnoreZeroByte = m_IgnoreZeroByte
            Holder.m_SkipRows = m_SkipRows
            Holder.m_SocketBufferSize = m_SocketBufferSize
        End Sub

        Protected Sub CopyFromHolder(ByVal Holder As Object)
            ServerWaitTime = Holder.ServerWaitTime
            m_OleDbDriverName = Holder.m_OleDbDriverName
            m_Server = Holder.m_Server
            m_Port = Holder.m_Port
            m_UserName = Holder.m_UserName
            m_Password = Holder.m_Password
            m_Catalog = Holder.m_Catalog
            m_OtherConnectStringParams = Holder.m_OtherConnectStringParams
            m_CommandTimeout = Holder.m_CommandTimeout
            m_PreDML = Holder.m_PreDML
            m_PostDML = Holder.m_PostDML
            m_DateTimeFormat = Holder.m_DateTimeFormat
            m_NZLoadPath = Holder.m_NZLoadPath
            m_CommandLineArgs = Holder.m_CommandLineArgs
            m_TableName = Holder.m_TableName
            m_LoadFilename = Holder.m_LoadFilename
            m_ControlFileName = Holder.m_ControlFileName
            m_FieldDelimiter = Holder.m_FieldDelimiter
            m_FillRecord = Holder.m_FillRecord
            m_RequireQuotes = Holder.m_RequireQuotes
            m_Y2Base = Holder.m_Y2Base
            m_DateDelimiter = Holder.m_DateDelimiter
            m_TimeDelimiter = Holder.m_TimeDelimiter
            m_MaxErrors = Holder.m_MaxErrors
            m_MaxRows = Holder.m_MaxRows
            m_TruncString = Holder.m_TruncString
            m_NullValue = Holder.m_NullValue
            m_OutputDirectory = Holder.m_OutputDirectory
            m_LogFile = Holder.m_LogFile
            m_BadFile = Holder.m_BadFile
            m_CRInString = Holder.m_CRInString
            m_CtrlCharacters = Holder.m_CtrlCharacters
            m_DecimalDelimiter = Holder.m_DecimalDelimiter
            m_UseEscapeChar = Holder.m_UseEscapeChar
            m_IgnoreZeroByte = Holder.m_IgnoreZeroByte
            m_SkipRows = Holder.m_SkipRows
            m_SocketBufferSize = Holder.m_SocketBufferSize
        End Sub

        ''' <summary>
        ''' Returns ValidationWarningClass items, or Nothing when there are none.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Warnings As New ArrayList

            AddRoleWarnings(Warnings, IsOutput)
            RequireText(Warnings, m_Server, "No Server is defined for this object")
            RequireText(Warnings, m_Catalog, "No Database is defined for this object")
            RequireText(Warnings, m_TableName, "No Table name has been defined")
            RequireText(Warnings, m_LoadFilename, "No LoadFilename has been defined")
            RequireText(Warnings, m_ControlFileName, "No ControlFileName has been defined")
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

        ' An error with Comment when Value is Nothing or blank.
        Private Sub RequireText(ByVal Warnings As ArrayList, ByVal Value As String, ByVal Comment As String)
            If Value Is Nothing OrElse Value.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, Comment)
            End If
        End Sub

        Protected Sub AddWarning(ByVal Warnings As ArrayList, ByVal WarningType As ValidationWarningClass.WarningTypes, ByVal Comment As String)
            Dim twc As New ValidationWarningClass
            twc.WarningType = WarningType
            twc.ObjectName = Name & " (" & [Alias] & ")"
            twc.ObjectType = m_ObjectType
            twc.Comment = Comment
            Warnings.Add(twc)
        End Sub

        ''' <summary>
        ''' Checks that hold for one kind only, made before the shared ones; none here.
        ''' </summary>
        Protected Overridable Sub AddRoleWarnings(ByVal Warnings As ArrayList, ByVal IsOutput As Boolean)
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
        ''' value is doubled here. The object passes its own enum settings.
        ''' </summary>
        Protected Function ControlFileLines(ByVal LoadFileFormat As [Enum], ByVal Encoding As [Enum], ByVal QuotedValue As [Enum], ByVal DateStyle As [Enum], ByVal TimeStyle As [Enum], ByVal BoolStyle As [Enum]) As ArrayList
            Dim lines As New ArrayList
            lines.Add("DATAFILE " & Q(m_LoadFilename))
            lines.Add("{")
            lines.Add("  Database " & Q(m_Catalog))
            lines.Add("  TableName " & Q(m_TableName))
            lines.Add("  Format " & LoadFileFormat.ToString)
            lines.Add("  Delimiter '" & DelimiterChar() & "'")
            lines.Add("  Encoding " & Encoding.ToString)
            If QuotedValue.ToString = "False" Then
                lines.Add("  QuotedValue NO")
            Else
                lines.Add("  QuotedValue " & QuotedValue.ToString)
            End If
            lines.Add("  RequireQuotes " & YesNo(m_RequireQuotes))
            lines.Add("  NullValue '" & Q(m_NullValue) & "'")
            lines.Add("  FillRecord " & YesNo(m_FillRecord))
            lines.Add("  TruncString " & YesNo(m_TruncString))
            lines.Add("  CtrlChars " & YesNo(m_CtrlCharacters))
            lines.Add("  CrInString " & YesNo(m_CRInString))
            lines.Add("  IgnoreZero " & YesNo(m_IgnoreZeroByte))
            If m_UseEscapeChar Then lines.Add("  EscapeChar '\'")
            lines.Add("  DateStyle " & DateStyle.ToString)
            lines.Add("  DateDelim '" & Q(m_DateDelimiter) & "'")
            lines.Add("  Y2Base " & m_Y2Base.ToString)
            lines.Add("  TimeStyle " & TimeStyle.ToString.Substring(2))
            lines.Add("  TimeDelim '" & Q(m_TimeDelimiter) & "'")
            lines.Add("  BoolStyle " & BoolStyle.ToString.Substring(6))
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

        Private Sub NZBULKObjectIcon_F4()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(True, Me, Name, dl, dt)
        End Sub

        Private Sub NZBULKObjectIcon_Selected()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(False, Me, Name, dl, dt)
        End Sub

        ''' <summary>
        ''' Opens the column layout dialog when the document option asks for it; otherwise the
        ''' Netezza bulk wizard, which writes its settings back into this object.
        ''' </summary>
        Private Sub NZBULKObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
            Dim ff As FileStructureForm
            Dim wiz As NetezzaBulkWizard
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                ff = New FileStructureForm(Me, Me.XDocument.CurrentRoles)
                ff.ShowDialog()
                ff.Dispose()
                ff = Nothing
            Else
                wiz = New NetezzaBulkWizard(Me, MyConnection, ServerWaitTime, m_WizardType)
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
