Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Designer object for a delimited or fixed-width text file, as source or target. The file is
    ''' read and written on the server by the job's text class (CRText), so the layout, delimiter,
    ''' end-of-line and encoding names here are the ones that class takes. Settings live in private
    ''' fields behind XmlIgnore properties; only the public xmlTextCRObject field carries them
    ''' through serialization.
    ''' </summary>
    <Serializable()> _
    Public Class TextCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' Same names and order as CRText's delimiter types; Other takes the character code in
        ''' DelimiterTypeOther.
        ''' </summary>
        Public Enum DelimiterTypes As Integer
            Tab
            Space
            Comma
            Other
        End Enum
        Public Enum LayoutTypes As Integer
            Delimited
            FixedWidth
        End Enum
        Public Enum EOFMarkers As Integer
            DOS
            UNIX
        End Enum
        ''' <summary>
        ''' In the order of the encoding lists of the wizards; CodePage1252 is Windows-1252.
        ''' </summary>
        Public Enum TextEncodingTypes As Integer
            [Default]
            ASCII
            UTF7
            UTF8
            Unicode
            BigEndianUnicode
            CodePage1252
        End Enum
        ''' <summary>
        ''' Used for outputs only: ClearThenInsert writes the file anew.
        ''' </summary>
        Public Enum TEXTActions As Integer
            None
            ClearThenInsert
        End Enum

        ''' <summary>
        ''' Runtime-only: the connection is not serialized and is supplied again through
        ''' SetExternalMembers.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As SmartConnection
        Private m_ServerWaitTime As Integer
        Private m_ReadAmount As Long
        Private m_Encoding As System.Text.Encoding
        Private m_Path As String
        Private m_Filename As String
        Private m_FirstRowColumnHeaders As Boolean
        Private m_StringsWrappedIn As Boolean
        Private m_StringsWrappedInChar As Integer
        Private m_EOFMarker As EOFMarkers
        Private m_LayoutType As LayoutTypes
        Private m_DelimiterType As DelimiterTypes
        Private m_DelimiterTypeOther As Integer
        Private m_Action As TEXTActions
        Private m_DateTimeFormat As String
        Private m_SkipBlankRows As Boolean
        Private m_SkipHeaderRows As Integer
        Private m_FlushAfterXRows As Integer
        Private m_StopReadingAtFirstBlankRow As Boolean

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlTextCRObject As xmlTextCRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            Initialize()
            m_ServerWaitTime = WaitTime
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs and which the data viewer and the
        ''' metadata import use for a detached object.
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
                xmlTextCRObject = CType(info.GetValue("xmlTextCRObject", GetType(xmlTextCRObjectIcon)), xmlTextCRObjectIcon)
            Catch ex As Exception
                xmlTextCRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlTextCRObject", xmlTextCRObject)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Defaults of a new object: the same values xmlTextCRObjectIcon gives a design that lacks
        ''' a setting.
        ''' </summary>
        Private Sub Initialize()
            m_ServerWaitTime = 30
            m_ReadAmount = 0
            m_Encoding = System.Text.Encoding.Default
            m_Path = ""
            m_Filename = ""
            m_FirstRowColumnHeaders = False
            m_StringsWrappedIn = False
            m_StringsWrappedInChar = 0
            m_EOFMarker = EOFMarkers.DOS
            m_LayoutType = LayoutTypes.Delimited
            m_DelimiterType = DelimiterTypes.Comma
            m_DelimiterTypeOther = 0
            m_Action = TEXTActions.None
            m_DateTimeFormat = ""
            m_SkipBlankRows = False
            m_SkipHeaderRows = 0
            m_FlushAfterXRows = 10000
            m_StopReadingAtFirstBlankRow = False

            xmlTextCRObject = New xmlTextCRObjectIcon

            AddHandler CRObjectF4, AddressOf TextCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf TextCRObjectIcon_Selected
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
        ''' Re-attaches the runtime members that are not serialized.
        ''' </summary>
        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlTextCRObject before serialization. The encoding
        ''' travels as its TextEncodingTypes name, so only the listed encodings survive a save.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlTextCRObject.m_PathAndFilename = PathAndFilename
            xmlTextCRObject.m_Path = m_Path
            xmlTextCRObject.m_Filename = m_Filename
            xmlTextCRObject.m_FirstRowColumnHeaders = m_FirstRowColumnHeaders
            xmlTextCRObject.m_StringsWrappedIn = m_StringsWrappedIn
            xmlTextCRObject.m_StringsWrappedInChar = m_StringsWrappedInChar
            xmlTextCRObject.m_EOFMarker = m_EOFMarker
            xmlTextCRObject.m_LayoutType = m_LayoutType
            xmlTextCRObject.m_DelimiterType = m_DelimiterType
            xmlTextCRObject.m_DelimiterTypeOther = m_DelimiterTypeOther
            xmlTextCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlTextCRObject.m_ReadAmount = m_ReadAmount
            xmlTextCRObject.m_TextEncoding = TextEncoding
            xmlTextCRObject.m_Action = m_Action
            xmlTextCRObject.m_DateTimeFormat = m_DateTimeFormat
            xmlTextCRObject.m_SkipBlankRows = m_SkipBlankRows
            xmlTextCRObject.m_SkipHeaderRows = m_SkipHeaderRows
            xmlTextCRObject.m_FlushAfterXRows = m_FlushAfterXRows
            xmlTextCRObject.m_StopReadingAtFirstBlankRow = m_StopReadingAtFirstBlankRow

            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load or a clone.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlTextCRObject IsNot Nothing Then
                m_Path = xmlTextCRObject.m_Path
                m_Filename = xmlTextCRObject.m_Filename
                m_FirstRowColumnHeaders = xmlTextCRObject.m_FirstRowColumnHeaders
                m_StringsWrappedIn = xmlTextCRObject.m_StringsWrappedIn
                m_StringsWrappedInChar = xmlTextCRObject.m_StringsWrappedInChar
                m_EOFMarker = xmlTextCRObject.m_EOFMarker
                m_LayoutType = xmlTextCRObject.m_LayoutType
                m_DelimiterType = xmlTextCRObject.m_DelimiterType
                m_DelimiterTypeOther = xmlTextCRObject.m_DelimiterTypeOther
                m_ServerWaitTime = xmlTextCRObject.m_ServerWaitTime
                m_ReadAmount = xmlTextCRObject.m_ReadAmount
                TextEncoding = xmlTextCRObject.m_TextEncoding
                m_Action = xmlTextCRObject.m_Action
                m_DateTimeFormat = xmlTextCRObject.m_DateTimeFormat
                m_SkipBlankRows = xmlTextCRObject.m_SkipBlankRows
                m_SkipHeaderRows = xmlTextCRObject.m_SkipHeaderRows
                m_FlushAfterXRows = xmlTextCRObject.m_FlushAfterXRows
                m_StopReadingAtFirstBlankRow = xmlTextCRObject.m_StopReadingAtFirstBlankRow
                ' A design that kept only the full name is split here.
                If (m_Path Is Nothing OrElse m_Path = "") AndAlso (m_Filename Is Nothing OrElse m_Filename = "") _
                    AndAlso xmlTextCRObject.m_PathAndFilename IsNot Nothing AndAlso xmlTextCRObject.m_PathAndFilename <> "" Then
                    SplitPathAndFilename(xmlTextCRObject.m_PathAndFilename)
                End If
            Else
                xmlTextCRObject = New xmlTextCRObjectIcon
            End If

            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Returns ValidationWarningClass items, or Nothing when there are none.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Warnings As New ArrayList

            If IsOutput AndAlso m_Action = TEXTActions.None Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Output objects require the Action property to be set to something other than None")
            End If
            If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Warning, "No columns are defined for this object in the ColumnLayout property")
            End If
            If m_Filename Is Nothing OrElse m_Filename.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "No file name has been defined")
            End If
            If m_LayoutType = LayoutTypes.Delimited AndAlso m_DelimiterType = DelimiterTypes.Other AndAlso m_DelimiterTypeOther <= 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "DelimiterType is Other but no DelimiterTypeOther character code is set")
            End If
            If m_StringsWrappedIn AndAlso m_StringsWrappedInChar <= 0 Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "StringsWrappedIn is set but no StringsWrappedInChar character code is set")
            End If
            If [Alias].Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Alias cannot be null")
            End If
            If Name.Trim = "" Then
                AddWarning(Warnings, ValidationWarningClass.WarningTypes.Error, "Object Name property cannot be null")
            End If

            If Warnings.Count = 0 Then Warnings = Nothing
            Return Warnings
        End Function

        Private Sub AddWarning(ByVal Warnings As ArrayList, ByVal WarningType As ValidationWarningClass.WarningTypes, ByVal Comment As String)
            Dim twc As New ValidationWarningClass
            twc.WarningType = WarningType
            twc.ObjectName = Name & " (" & [Alias] & ")"
            twc.ObjectType = "Text"
            twc.Comment = Comment
            Warnings.Add(twc)
        End Sub

        ''' <summary>
        ''' A text object has no database connection: the connect string is the file's path and
        ''' name, which the server opens.
        ''' </summary>
        Public Function BuildConnectString() As String
            Return PathAndFilename
        End Function

        ''' <summary>
        ''' Splits "C:\in\a.txt" into the path "C:\in\" and the name "a.txt"; a value without a
        ''' backslash is the name alone.
        ''' </summary>
        Private Sub SplitPathAndFilename(ByVal Value As String)
            Dim i As Integer
            If Value Is Nothing Then Value = ""
            i = InStrRev(Value, "\")
            If i > 0 Then
                m_Path = Value.Substring(0, i)
                m_Filename = Value.Substring(i)
            Else
                m_Path = ""
                m_Filename = Value
            End If
        End Sub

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

        Private Sub TextCRObjectIcon_F4()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(True, Me, Name, dl, dt)
        End Sub

        Private Sub TextCRObjectIcon_Selected()
            Dim dl As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim dt As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(False, Me, Name, dl, dt)
        End Sub

        ''' <summary>
        ''' Opens the column layout dialog when the document option asks for it; otherwise it
        ''' behaves like F4.
        ''' </summary>
        Private Sub TextCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
            Dim ff As FileStructureForm
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                ff = New FileStructureForm(Me, Me.XDocument.CurrentRoles)
                ff.ShowDialog()
                ff.Dispose()
                ff = Nothing
            Else
                TextCRObjectIcon_F4()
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
        Public Property ServerWaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Path and filename of the text file on the server")> _
        <Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PathAndFilename() As String
            Get
                Dim p As String = If(m_Path, "")
                Dim f As String = If(m_Filename, "")
                If p.Trim <> "" AndAlso Not p.EndsWith("\") Then p = p & "\"
                Return p & f
            End Get
            Set(ByVal Value As String)
                SplitPathAndFilename(Value)
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal Value As String)
                m_Path = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Filename() As String
            Get
                Return m_Filename
            End Get
            Set(ByVal Value As String)
                m_Filename = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("The first row holds the column names")> _
        Public Property FirstRowColumnHeaders() As Boolean
            Get
                Return m_FirstRowColumnHeaders
            End Get
            Set(ByVal Value As Boolean)
                m_FirstRowColumnHeaders = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("String values are wrapped in the StringsWrappedInChar character")> _
        Public Property StringsWrappedIn() As Boolean
            Get
                Return m_StringsWrappedIn
            End Get
            Set(ByVal Value As Boolean)
                m_StringsWrappedIn = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Character code of the string wrapper (34 is a double quote)")> _
        Public Property StringsWrappedInChar() As Integer
            Get
                Return m_StringsWrappedInChar
            End Get
            Set(ByVal Value As Integer)
                m_StringsWrappedInChar = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Line ends: DOS (CR LF) or UNIX (LF)")> _
        Public Property EOFMarker() As EOFMarkers
            Get
                Return m_EOFMarker
            End Get
            Set(ByVal Value As EOFMarkers)
                m_EOFMarker = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Delimited columns or fixed-width columns (widths from the ColumnLayout)")> _
        Public Property LayoutType() As LayoutTypes
            Get
                Return m_LayoutType
            End Get
            Set(ByVal Value As LayoutTypes)
                m_LayoutType = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Column delimiter of a delimited file")> _
        Public Property DelimiterType() As DelimiterTypes
            Get
                Return m_DelimiterType
            End Get
            Set(ByVal Value As DelimiterTypes)
                m_DelimiterType = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Character code of the delimiter when DelimiterType is Other (124 is |)")> _
        Public Property DelimiterTypeOther() As Integer
            Get
                Return m_DelimiterTypeOther
            End Get
            Set(ByVal Value As Integer)
                m_DelimiterTypeOther = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Sets the type of Text Encoding to use")> _
        Public Property TextEncoding() As TextEncodingTypes
            Get
                ' Matched by reference against the shared Encoding instances; any other instance
                ' reads as Default.
                If m_Encoding Is System.Text.Encoding.ASCII Then Return TextEncodingTypes.ASCII
                If m_Encoding Is System.Text.Encoding.UTF7 Then Return TextEncodingTypes.UTF7
                If m_Encoding Is System.Text.Encoding.UTF8 Then Return TextEncodingTypes.UTF8
                If m_Encoding Is System.Text.Encoding.Unicode Then Return TextEncodingTypes.Unicode
                If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then Return TextEncodingTypes.BigEndianUnicode
                If m_Encoding Is System.Text.Encoding.GetEncoding(1252) Then Return TextEncodingTypes.CodePage1252
                Return TextEncodingTypes.Default
            End Get
            Set(ByVal Value As TextEncodingTypes)
                Select Case Value
                    Case TextEncodingTypes.ASCII : m_Encoding = System.Text.Encoding.ASCII
                    Case TextEncodingTypes.UTF7 : m_Encoding = System.Text.Encoding.UTF7
                    Case TextEncodingTypes.UTF8 : m_Encoding = System.Text.Encoding.UTF8
                    Case TextEncodingTypes.Unicode : m_Encoding = System.Text.Encoding.Unicode
                    Case TextEncodingTypes.BigEndianUnicode : m_Encoding = System.Text.Encoding.BigEndianUnicode
                    Case TextEncodingTypes.CodePage1252 : m_Encoding = System.Text.Encoding.GetEncoding(1252)
                    Case Else : m_Encoding = System.Text.Encoding.Default
                End Select
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Encoding() As System.Text.Encoding
            Get
                Return m_Encoding
            End Get
            Set(ByVal Value As System.Text.Encoding)
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Update type used for output files only")> _
        Public Property Action() As TEXTActions
            Get
                Return m_Action
            End Get
            Set(ByVal Value As TEXTActions)
                m_Action = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
        <Description("Default date format for DateTime type columns")> _
        Public Property DateTimeFormat() As String
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Skip rows that hold nothing when reading")> _
        Public Property SkipBlankRows() As Boolean
            Get
                Return m_SkipBlankRows
            End Get
            Set(ByVal Value As Boolean)
                m_SkipBlankRows = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Number of rows to skip at the top of the file when reading")> _
        Public Property SkipHeaderRows() As Integer
            Get
                Return m_SkipHeaderRows
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Then Value = 0
                m_SkipHeaderRows = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Stop reading the file at the first blank row")> _
        Public Property StopReadingAtFirstBlankRow() As Boolean
            Get
                Return m_StopReadingAtFirstBlankRow
            End Get
            Set(ByVal Value As Boolean)
                m_StopReadingAtFirstBlankRow = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Text Settings")> _
        <Description("Write buffered rows to the output file after this many rows")> _
        Public Property FlushAfterXRows() As Integer
            Get
                Return m_FlushAfterXRows
            End Get
            Set(ByVal Value As Integer)
                If Value < 1 Then Value = 1
                m_FlushAfterXRows = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
