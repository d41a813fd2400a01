' CommentCRObjectIcon is a CRObjectIcon that holds a free-text documentation note and a database
' connection with a wait time. The note lives in m_Comments while it is being edited, and is
' copied into the xmlComment holder before serialization and back out after it. Both binary
' serialization and the XML round trip in Clone therefore carry the text only through xmlComment.
' Users edit the note in two ways: a double-click opens CommentsForm, and selecting the icon or
' pressing F4 opens the property grid. Every change made through Documentation marks the owning
' XDocument as changed.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports PelreTo.PririRia
Imports CRFs.CRStructure

Namespace AldaZo
<Serializable()> Public Class CommentCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Not serialized by either path, so a clone or a deserialized icon starts with Nothing and 0
    ''' until SetExternalMembers supplies them.
    ''' </summary>
    Private MyConnection As SmartConnection
    Private ServerWaitTime As Integer

    ''' <summary>
    ''' Live note text. xmlComment holds the serialized copy, and the two match only right after
    ''' SyncronizeSerializedMembers or InitializeSerializedMembers.
    ''' </summary>
    Private m_Comments As String
    Public xmlComment As xmlCommentCRObject

    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
        m_Comments = ""
        Initialize()
    End Sub

    ''' <summary>
    ''' Parameterless constructor, which XmlSerializer in Clone needs to build the copy. No
    ''' document, container or connection is set here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        ServerWaitTime = 0
        m_Comments = ""
        Initialize()
    End Sub

    ''' <summary>
    ''' Me.New runs first so the event handlers are attached and a default holder exists; the holder
    ''' is then replaced from the stream, or set to Nothing if the key is missing or unreadable.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        Try
            xmlComment = CType(info.GetValue("xmlComment", GetType(xmlCommentCRObject)), xmlCommentCRObject)
        Catch ex As Exception
            xmlComment = Nothing
        End Try
        Deserialize(info, context)
    End Sub

    ''' <summary>
    ''' Does not copy m_Comments itself, so the text written is whatever the last
    ''' SyncronizeSerializedMembers put into xmlComment.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlComment", xmlComment)      ' comment parameters
        Serialize(info, context)
    End Sub

    Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
        Dim Results As System.Collections.ArrayList = Nothing
        Return Results
    End Function

    Private Sub SetDocChanged(ByVal Value As Boolean)
        ' The Nothing check covers icons built by the parameterless constructor, which have no
        ' document yet.
        If Not XDocument Is Nothing Then XDocument.DocumentChanged = Value
    End Sub


    ''' <summary>
    ''' Both constructors call this, so every instance gets a fresh holder and the same Selected and
    ''' F4 handlers.
    ''' </summary>
    Private Sub Initialize()
        xmlComment = New xmlCommentCRObject
        AddHandler CRObjectF4, AddressOf CommentCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf CommentCRObjectIcon_Selected

    End Sub

    ''' <summary>
    ''' Copies the icon by writing it to XML in memory and reading it back. Because Documentation is
    ''' XmlIgnore, the note is synchronized into xmlComment before writing and restored after
    ''' reading. The copy has no connection, since those members are not serialized.
    ''' </summary>
    Public Function Clone() As CommentCRObjectIcon
        Dim xmlizer As System.Xml.Serialization.XmlSerializer
        Dim strm As System.IO.MemoryStream
        Dim pd As CommentCRObjectIcon
        Try
            xmlizer = New System.Xml.Serialization.XmlSerializer(GetType(CommentCRObjectIcon))
            strm = New System.IO.MemoryStream()
            SyncronizeSerializedMembers()
            xmlizer.Serialize(strm, Me)
            strm.Seek(0, System.IO.SeekOrigin.Begin)
            pd = CType(xmlizer.Deserialize(strm), CommentCRObjectIcon)
            pd.InitializeSerializedMembers()
        Catch e As Exception
            Throw e
        End Try
        Return pd
    End Function
    Public Sub InitCacheProperties()
    End Sub

    Private Sub CommentCRObjectIcon_Selected()
        Dim x, y As Integer
        ' Places the property window relative to the container, for example Left 30 and Width 270
        ' give x = 100, and Top 50 and Height 200 give y = 50.
        x = CInt((Container.Left + Container.Width) / 3)
        y = CInt((Container.Top + Container.Height) / 5)
        XDocument.ShowProperties(False, Me, Name, x, y)
    End Sub

    ''' <summary>
    ''' Same placement and call as selection, so F4 and a click show the same window.
    ''' </summary>
    Private Sub CommentCRObjectIcon_F4()
        Dim x, y As Integer
        x = CInt((Container.Left + Container.Width) / 3)
        y = CInt((Container.Top + Container.Height) / 5)
        XDocument.ShowProperties(False, Me, Name, x, y)
    End Sub

    <XmlIgnore(), Browsable(True), Editor(GetType(UITypeCommentsEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("Data Settings"), Description("Job Documentation")> _
    Public Property Documentation() As String
        Get
            Return m_Comments
        End Get
        Set(ByVal Value As String)
            ' Setting the property, including from the grid editor or the dialog, flags the
            ' document as changed.
            m_Comments = Value
            SetDocChanged(True)
        End Set
    End Property


    <XmlIgnore(), Browsable(False)> _
    Public Overrides Property ColumnLayout() As CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFileStructure)
            MyBase.ColumnLayout = Value
            ' Marks the change on XDocument directly, without the Nothing check used by
            ' SetDocChanged.
            XDocument.DocumentChanged = True
        End Set

    End Property

    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        ' Sets document, container and image lists through the base overload, then restores the
        ' connection and wait time that serialization leaves unset.
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
    End Sub

    Public Overrides Sub SyncronizeSerializedMembers()
        ' The local text is copied before the base class synchronizes its own members.
        xmlComment.m_Comments = m_Comments
        MyBase.SyncronizeSerializedMembers()
    End Sub

    Public Overrides Sub InitializeSerializedMembers()
        m_Comments = xmlComment.m_Comments
        MyBase.InitializeSerializedMembers()
    End Sub


    ''' <summary>
    ''' The dialog edits a copy of the text. Only a true Status writes it back through
    ''' Documentation, so a cancel leaves both the text and the changed flag alone.
    ''' </summary>
    Private Sub CommentCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        Dim f As New CommentsForm
        f.Comments = m_Comments
        f.ShowDialog()
        If f.Status = True Then Documentation = f.Comments
        f.Dispose()
    End Sub

    <XmlIgnore(), Browsable(False)> _
    Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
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
End Class

''' <summary>
''' Serializable holder for the note text, so the text travels under its own key inside the icon's
''' stream.
''' </summary>
<Serializable()> Public Class xmlCommentCRObject
    Implements System.Runtime.Serialization.ISerializable

    Public m_Comments As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            ' A missing or unreadable key gives an empty string rather than Nothing.
            m_Comments = CType(info.GetValue("m_Comments", GetType(String)), String)
        Catch ex As Exception
            m_Comments = ""
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_Comments", m_Comments)
    End Sub

End Class


End Namespace
