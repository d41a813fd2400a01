' Models a mail-sending object on an XDocument design surface, holding the SMTP server, sender,
' recipients, subject, body, format, priority, send timing, enabled flag and file attachments. The
' property grid edits the private m_ fields, and most setters then mark the document changed. For
' storage, SyncronizeSerializedMembers copies those fields into the xmlMail holder
' (xmlMailCRObject), which is the only mail data that GetObjectData writes. After loading or
' cloning, InitializeSerializedMembers copies the values back. MailFiles wraps one attachment file
' name, and MailFileCollection lists them in a form the design view can edit.
Imports System.ComponentModel
Imports System.Web.Mail
Imports System.Xml.Serialization
Imports PelreTo.PririRia

Namespace AldaZo
<Serializable()> Public Class MailCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

#Region "Declarations"
   ''' <summary>
   ''' Runtime-only connection, set by the designer constructor or SetExternalMembers. It is not
   ''' written by GetObjectData and is XmlIgnore'd, so loaded or cloned objects start with Nothing
   ''' here.
   ''' </summary>
   Private MyConnection As SmartConnection
   ''' <summary>
   ''' Runtime-only wait time, handled like MyConnection: a loaded or cloned object starts with 0
   ''' until SetExternalMembers supplies a value.
   ''' </summary>
   Private ServerWaitTime As Integer

    ''' <summary>
    ''' Working values that the properties read and write. They reach storage only after
    ''' SyncronizeSerializedMembers copies them into xmlMail.
    ''' </summary>
    Private m_SmtpServer As String
    Private m_From As String
    Private m_To As String
    Private m_CC As String
    Private m_BCC As String
    Private m_Re As String
    Private m_Memo As String
    ''' <summary>
    ''' Can become Nothing through the FileAttachments setter. AddFileAttachment,
    ''' ClearFileAttachments and InitializeSerializedMembers each replace Nothing with a new empty
    ''' collection.
    ''' </summary>
    Private m_Files As MailFileCollection
    Private m_MemoType As MailFormat
    Private m_Priority As MailPriority
    Private m_SendWhen As MailSendWhenTypes
    Private m_Enabled As Boolean

    ''' <summary>
    ''' Public so that XmlSerializer includes it in Clone, since every mail property is XmlIgnore.
    ''' Its contents are only as current as the last SyncronizeSerializedMembers call.
    ''' </summary>
    Public xmlMail As xmlMailCRObject
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Designer constructor: the base class gets the document, container and type, while this class
    ''' keeps the connection and wait time and sets defaults through Initialize.
    ''' </summary>
    Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
        Initialize()
    End Sub

   ''' <summary>
   ''' Parameterless constructor, needed by XmlSerializer in Clone and reused by the deserialization
   ''' constructor. It leaves the object without connection or wait time.
   ''' </summary>
   Public Sub New()
      MyBase.New()
      MyConnection = Nothing
      ServerWaitTime = 0
      Initialize()
   End Sub

   'Symmetric to Class serialization above, every time a new version
   'is implemented, TRY-CATCH the assignments to take care of previous versions
   Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                  ByVal context As System.Runtime.Serialization.StreamingContext)
      ' Runs Initialize first so the defaults and event handlers exist before the stored xmlMail
      ' replaces the fresh one.
      Me.New()

      Try
         xmlMail = DirectCast(info.GetValue("xmlMail", GetType(xmlMailCRObject)), xmlMailCRObject)
      Catch ex As Exception
         ' A stream without an "xmlMail" entry, or one that fails to convert, leaves xmlMail as
         ' Nothing instead of aborting the whole load.
         xmlMail = Nothing
      End Try

      'Hand off to the base class
      Deserialize(info, context)
   End Sub

   ''' <summary>
   ''' Writes only xmlMail and the base data, so SyncronizeSerializedMembers must run before this
   ''' method. Otherwise the stored values are whatever xmlMail held from its last sync.
   ''' </summary>
   Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                            ByVal context As System.Runtime.Serialization.StreamingContext) _
                            Implements System.Runtime.Serialization.ISerializable.GetObjectData

      info.AddValue("xmlMail", xmlMail)
      'Hand off to the base class
      Serialize(info, context)

   End Sub

#End Region

   ''' <summary>
   ''' Marks the document dirty only when an XDocument is attached, e.g. not yet for an object built
   ''' with the parameterless constructor.
   ''' </summary>
   Private Sub SetDocChanged(ByVal Value As Boolean)
      If (Me.XDocument IsNot Nothing) Then
         Me.XDocument.DocumentChanged = Value
      End If
   End Sub

#Region "CRObject Interface"
   ''' <summary>
   ''' Returns an empty string whatever the settings; nothing here reads MyConnection.
   ''' </summary>
   Function BuildConnectString() As String
      Return ""
   End Function

   ''' <summary>
   ''' Sets the defaults: empty strings, Text format, Normal priority, JobFinished, enabled, and an
   ''' empty attachment list. Each constructor path calls this exactly once, so the two event
   ''' handlers are attached once per instance.
   ''' </summary>
   Private Sub Initialize()
      m_SmtpServer = ""
      m_From = ""
      m_To = ""
      m_CC = ""
      m_BCC = ""
      m_Re = ""
      m_Memo = ""
      m_MemoType = MailFormat.Text
      m_Priority = MailPriority.Normal
      m_SendWhen = MailSendWhenTypes.JobFinished
      m_Files = New MailFileCollection
      m_Enabled = True

      ' A fresh holder whose fields stay at type defaults (Nothing strings, m_SendWhen JobStarts,
      ' m_Enabled False) rather than the values above, until SyncronizeSerializedMembers copies
      ' them over.
      xmlMail = New xmlMailCRObject

      ' Define event to handle when user hits F4 in the DrawObjectFrame
      AddHandler Me.CRObjectF4, AddressOf MailCRObjectIcon_F4
      ' Define event to handle when user selects the object in the DrawObjectFrame
      AddHandler Me.CRObjectSelected, AddressOf MailCRObjectIcon_Selected

   End Sub

   ''' <summary>
   ''' Deep-copies the object through an in-memory XML round trip. Syncing first puts the current
   ''' values into xmlMail, the only mail data that travels. The copy then rebuilds its m_ fields
   ''' from that data. The copy has no connection and a wait time of 0 until SetExternalMembers is
   ''' called on it.
   ''' </summary>
   Public Function Clone() As MailCRObjectIcon
      Try
         'Save a copy of this object
         Dim slMail As New Xml.Serialization.XmlSerializer(GetType(MailCRObjectIcon))
         Dim objStream As New IO.MemoryStream
         Me.SyncronizeSerializedMembers()
         slMail.Serialize(objStream, Me)
         ' Rewinds the stream so Deserialize reads from the first byte that Serialize wrote.
         objStream.Seek(0, IO.SeekOrigin.Begin)
         Clone = CType(slMail.Deserialize(objStream), MailCRObjectIcon)
         Clone.InitializeSerializedMembers()
      Catch ex As Exception
         ' Any serialization failure reaches the caller; no partial clone is returned.
         Throw ex
      End Try
   End Function

   Public Sub InitCacheProperties()

   End Sub

   ''' <summary>
   ''' Collects ValidationWarningClass entries for blank fields, where blank means empty or
   ''' whitespace after Trim. Example: From and Re blank, To filled gives two entries, an Error for
   ''' From and a Warning for Re.
   ''' </summary>
   Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
      Dim foundErrs As New ArrayList
      Dim wClass As ValidationWarningClass

      ' Test for proper data
      If (m_From.Trim = "") Then
          wClass = New ValidationWarningClass
          wClass.WarningType = ValidationWarningClass.WarningTypes.Error
          wClass.ObjectName = Me.Name & " (" & Me.Alias & ")"
          wClass.ObjectType = "Mail"
          wClass.Comment = "From property cannot be null"
          foundErrs.Add(wClass)
      End If

      If (m_To.Trim = "") Then
          wClass = New ValidationWarningClass
          wClass.WarningType = ValidationWarningClass.WarningTypes.Error
          wClass.ObjectName = Me.Name & " (" & Me.Alias & ")"
          wClass.ObjectType = "Mail"
          wClass.Comment = "[To] property cannot be null"
          foundErrs.Add(wClass)
      End If

      ' A missing subject is only a Warning, while a missing From or To is an Error.
      If (m_Re.Trim = "") Then
          wClass = New ValidationWarningClass
          wClass.WarningType = ValidationWarningClass.WarningTypes.Warning
          wClass.ObjectName = Me.Name & " (" & Me.Alias & ")"
          wClass.ObjectType = "Mail"
          wClass.Comment = "Re: property cannot be null"
          foundErrs.Add(wClass)
      End If

      ' Callers get Nothing, not an empty list, when nothing was found.
      If foundErrs.Count = 0 Then foundErrs = Nothing
      Return foundErrs
   End Function
#End Region

#Region "Events"
   ''' <summary>
   ''' Opens the property window at one third of the container's right edge and one fifth of its
   ''' bottom edge. Example: Left 30, Width 600, Top 20, Height 480 gives x = 210 and y = 100.
   ''' </summary>
   Private Sub MailCRObjectIcon_F4()
      Dim x, y As Integer
      Try
         x = CInt((Me.Container.Left + Me.Container.Width) / 3)
         y = CInt((Me.Container.Top + Me.Container.Height) / 5)

         ' Passes True here, while selection passes False. Any exception, such as a missing
         ' container or document, is swallowed.
         Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Same position calculation as the F4 handler, but calls ShowProperties with False.
   ''' </summary>
   Private Sub MailCRObjectIcon_Selected()
      Dim x, y As Integer
      Try
         x = CInt((Me.Container.Left + Me.Container.Width) / 3)
         y = CInt((Me.Container.Top + Me.Container.Height) / 5)

         Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
      Catch ex As Exception

      End Try
   End Sub
#End Region

#Region "Set method for external values"
   ''' <summary>
   ''' Reattaches runtime objects after loading or cloning, since the connection and wait time are
   ''' never stored.
   ''' </summary>
   Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, _
                                           ByVal pContainer As System.Windows.Forms.UserControl, _
                                           ByRef ptrConn As SmartConnection, _
                                           ByVal WaitTime As Integer, _
                                           ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                           ByVal SmallImageList As System.Windows.Forms.ImageList)

      ' Call the base class with the arguments
      SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

      MyConnection = ptrConn
      ServerWaitTime = WaitTime
   End Sub

#End Region

#Region " Serialization Methods "
   ''' <summary>
   ''' Copies every working field into xmlMail before any serialization. m_Files is a reference
   ''' type, so both objects then share the same collection instead of holding copies.
   ''' </summary>
   Public Overrides Sub SyncronizeSerializedMembers()
      xmlMail.m_BCC = m_BCC
      xmlMail.m_CC = m_CC
      xmlMail.m_Files = m_Files
      xmlMail.m_From = m_From
      xmlMail.m_Memo = m_Memo
      xmlMail.m_MemoType = m_MemoType
      xmlMail.m_Priority = m_Priority
      xmlMail.m_Re = m_Re
      xmlMail.m_SmtpServer = m_SmtpServer
      xmlMail.m_To = m_To
      xmlMail.m_SendWhen = m_SendWhen
      xmlMail.m_Enabled = m_Enabled

      MyBase.SyncronizeSerializedMembers()
   End Sub

   ''' <summary>
   ''' Reverse of SyncronizeSerializedMembers, run after loading or cloning so the properties show
   ''' the stored values.
   ''' </summary>
   Public Overrides Sub InitializeSerializedMembers()
      m_BCC = xmlMail.m_BCC
      m_CC = xmlMail.m_CC
      m_Files = xmlMail.m_Files
      m_From = xmlMail.m_From
      m_Memo = xmlMail.m_Memo
      m_MemoType = xmlMail.m_MemoType
      m_Priority = xmlMail.m_Priority
      m_Re = xmlMail.m_Re
      m_SmtpServer = xmlMail.m_SmtpServer
      m_To = xmlMail.m_To
      m_SendWhen = xmlMail.m_SendWhen
      m_Enabled = xmlMail.m_Enabled

      ' xmlMail.m_Files is Nothing when its entry failed to load, so an empty list replaces it
      ' here.
      If (m_Files Is Nothing) Then m_Files = New MailFileCollection
      MyBase.InitializeSerializedMembers()
   End Sub
#End Region

   ''' <summary>
   ''' Double-clicking acts the same as pressing F4.
   ''' </summary>
   Private Sub MailCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
      Call MailCRObjectIcon_F4()
   End Sub

   ''' <summary>
   ''' Creates the list if needed. The name is not checked, and duplicate names are added again.
   ''' </summary>
   Public Sub AddFileAttachment(ByVal sFile As String)
      If Not (m_Files Is Nothing) Then
         m_Files.Add(New MailFiles(sFile))
      Else
         m_Files = New MailFileCollection
         m_Files.Add(New MailFiles(sFile))
      End If
   End Sub

   ''' <summary>
   ''' Empties the list, or creates an empty one when it is Nothing.
   ''' </summary>
   Public Sub ClearFileAttachments()
      If Not (m_Files Is Nothing) Then
         m_Files.Clear()
      Else
         m_Files = New MailFileCollection
      End If
   End Sub

#Region "Enumerations"
   ''' <summary>
   ''' xmlMailCRObject stores these as integers 0 to 3, so reordering the members would change what
   ''' saved documents mean.
   ''' </summary>
   Enum MailSendWhenTypes
      JobStarts
      JobFinished
      JobAborts
      WithinSequence
   End Enum
#End Region

#Region "Properties"
   <Browsable(False), _
    XmlIgnore()> _
   Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
      Get
         Return MyBase.ColumnLayout
      End Get
      Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
         MyBase.ColumnLayout = Value
         Me.XDocument.DocumentChanged = True
      End Set
   End Property

   ''' <summary>
   ''' Exposed as a String for the grid: the getter gives "True" or "False", and the setter's CBool
   ''' also accepts numeric strings but throws InvalidCastException on other text.
   ''' </summary>
   <Browsable(True), _
   Category("Data Settings"), _
   XmlIgnore(), _
   Description("You can quickly disable this object without having to remove it by setting this value to False")> _
   Public Property Enabled() As String
      Get
         Return CStr(m_Enabled)
      End Get
      Set(ByVal Value As String)
         m_Enabled = CBool(Value)
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    Category("Data Settings"), _
    XmlIgnore(), _
    Description("IP Address or DNS Name of the SMTP Server")> _
   Public Property SmtpServer() As String
      Get
         Return m_SmtpServer
      End Get
      Set(ByVal Value As String)
         m_SmtpServer = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   ''' <summary>
   ''' Hidden setter that assigns any value directly, bypassing the job-type checks in SendWhen.
   ''' </summary>
   <Browsable(False), _
   XmlIgnore(), _
   RefreshProperties(RefreshProperties.Repaint), _
   NotifyParentProperty(True)> _
   Public Property SetRunWhen() As MailSendWhenTypes
      Get
         Return m_SendWhen
      End Get
      Set(ByVal Value As MailSendWhenTypes)
         m_SendWhen = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
   Category("Data Settings"), _
   XmlIgnore(), _
   Description("Send e-mail when...")> _
   Public Property SendWhen() As MailSendWhenTypes
      Get
         Return m_SendWhen
      End Get
      Set(ByVal Value As MailSendWhenTypes)
         ' Kept so that a rejected choice can be restored.
         Dim orig As MailSendWhenTypes = m_SendWhen

         ' When connected inside a BatchProcess job, the value is forced to WithinSequence
         ' whatever was picked. Example: choosing JobStarts there still stores WithinSequence.
         If Me.IsConnected And Me.XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
            m_SendWhen = MailSendWhenTypes.WithinSequence
            Me.SetDocChanged(True)

         ElseIf Not Me.IsConnected And Value = MailSendWhenTypes.WithinSequence _
                          And Me.XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
            ' An unconnected object in a batch cannot run within a sequence. The old value stays
            ' and the document is not marked changed.
            MsgBox("This object is not currently connected to anything, so it cannot run within a Sequence.", MsgBoxStyle.Information, "Informational")
            m_SendWhen = orig

         ElseIf Me.XDocument.JobType = XDoc.AldaZo.XDocument.JobTypes.ETLJob And Value = MailSendWhenTypes.WithinSequence Then
            ' ETL jobs reject WithinSequence the same way, with a message and the previous value
            ' kept.
            MsgBox("This object can only be run as a stand alone object in ETL Job processes.", MsgBoxStyle.Information, "Informational")
            m_SendWhen = orig

         Else
            ' All other combinations are accepted, e.g. JobAborts in an ETL job.
            m_SendWhen = Value
            Me.SetDocChanged(True)
         End If
      End Set
   End Property


   ''' <summary>
   ''' Stored as typed; the commas are not split or checked here.
   ''' </summary>
   <Browsable(True), _
XmlIgnore(), _
Category("Data Settings"), _
Description("E-Mail addresses to send the mail to, separated by commas")> _
   Public Property [To]() As String
      Get
         Return m_To
      End Get
      Set(ByVal value As String)
         m_To = value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("E-Mail address who this message is from (i.e. any@anywhere.com)")> _
   Public Property From() As String
      Get
         Return m_From
      End Get
      Set(ByVal Value As String)
         m_From = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("E-Mail Priority")> _
   Public Property Priority() As MailPriority
      Get
         Return m_Priority
      End Get
      Set(ByVal value As MailPriority)
         m_Priority = value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("E-Mail addresses to send the mail CC'd, separated by commas")> _
   Public Property [CC]() As String
      Get
         Return m_CC
      End Get
      Set(ByVal value As String)
         m_CC = value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("E-Mail addresses to send the mail BCC'd, separated by commas")> _
   Public Property [BCC]() As String
      Get
         Return m_BCC
      End Get
      Set(ByVal Value As String)
         m_BCC = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("Subject line")> _
   Public Property [Re]() As String
      Get
         Return m_Re
      End Get
      Set(ByVal Value As String)
         m_Re = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   ''' <summary>
   ''' Edited with UITypeCommentsEditor. The text is sent as plain text or HTML according to
   ''' MemoType.
   ''' </summary>
   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("E-mail body as text or html")> _
   <Editor(GetType(UITypeCommentsEditor), GetType(System.Drawing.Design.UITypeEditor))> _
   Public Property Memo() As String
      Get
         Return m_Memo
      End Get
      Set(ByVal Value As String)
         m_Memo = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("Send mail as Text or Html format")> _
   Public Property MemoType() As MailFormat
      Get
         Return m_MemoType
      End Get
      Set(ByVal Value As MailFormat)
         m_MemoType = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   ''' <summary>
   ''' Edited with UITypeFileAttachments. The setter accepts Nothing, which the attachment methods
   ''' later replace with an empty list.
   ''' </summary>
   <Browsable(True), _
    XmlIgnore(), _
    Category("Data Settings"), _
    Description("FileAttachments"), _
    Editor(GetType(UITypeFileAttachments), GetType(System.Drawing.Design.UITypeEditor))> _
   Public Property FileAttachments() As MailFileCollection
      Get
         Return m_Files
      End Get
      Set(ByVal Value As MailFileCollection)
         m_Files = Value
         Me.SetDocChanged(True)
      End Set
   End Property

   ''' <summary>
   ''' Read-only views of the runtime-only connection and wait time.
   ''' </summary>
   <Browsable(False), _
    XmlIgnore()> _
   Public ReadOnly Property Connection() As SmartConnection
      Get
         Return MyConnection
      End Get
   End Property

   <Browsable(False), _
    XmlIgnore()> _
    Public ReadOnly Property WaitTime() As Integer
        Get
            Return ServerWaitTime
        End Get
    End Property
#End Region

End Class

'Simple class to serialize System.Web.Mail.Mailfiles
   <Serializable()> _
Public Class MailFiles
    Implements System.Runtime.Serialization.ISerializable

   ''' <summary>
   ''' Holds a single attachment path as given, unchecked.
   ''' </summary>
   Private m_FileName As String

    Public Sub New()
        m_FileName = ""
    End Sub

    Public Sub New(ByVal sFile As String)
        m_FileName = sFile
    End Sub


    ''' <summary>
    ''' A missing or unreadable entry leaves the name as Nothing, whereas the parameterless
    ''' constructor uses an empty string.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Try
            m_FileName = CStr(info.GetValue("m_FileName", GetType(String)))
        Catch ex As Exception
            m_FileName = Nothing
        End Try
    End Sub

   Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_FileName", m_FileName)
    End Sub

    <Browsable(False)> _
   Public Property Filename() As String
      Get
         Return m_FileName
      End Get
      Set(ByVal Value As String)
         m_FileName = Value
      End Set
   End Property


End Class

'To get the design view interface to work we have to
'create a collection of mailfiles and expose it as
'a CollectionBase type
<Serializable(), XmlInclude(GetType(MailFiles))> Public Class MailFileCollection
    Inherits CollectionBase

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Adds an item given as Object. A value that is not a MailFiles throws InvalidCastException
    ''' before anything is added.
    ''' </summary>
    Public Overloads Sub Add(ByVal Value As Object)
        Dim vRpt As MailFiles = CType(Value, MailFiles)
        Me.InnerList.Add(vRpt)
    End Sub

   ''' <summary>
   ''' Returns the same instance it adds, so callers can keep using it.
   ''' </summary>
   Public Overloads Function Add(ByVal Value As MailFiles) As MailFiles
      Me.InnerList.Add(Value)
      Return (Value)
   End Function

    ''' <summary>
    ''' Same count as the Count property inherited from CollectionBase.
    ''' </summary>
    Public Function FilesCount() As Integer
        Return Me.InnerList.Count
    End Function

   ''' <summary>
   ''' Indices outside 0 to Count - 1 throw ArgumentOutOfRangeException from the underlying
   ''' ArrayList.
   ''' </summary>
   Default Public Property Item(ByVal idx As Integer) As MailFiles
        Get
            Return CType(Me.InnerList.Item(idx), MailFiles)
        End Get
        Set(ByVal Value As MailFiles)
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

   ''' <summary>
   ''' Matches by reference, since MailFiles does not override Equals. A different instance with the
   ''' same file name gives -1.
   ''' </summary>
   Function IndexOf(ByVal mFile As MailFiles) As Integer
        Dim iFoundIdx As Integer

        'Find the object passed in
        iFoundIdx = Me.InnerList.IndexOf(mFile)
        Return iFoundIdx
    End Function

   ''' <summary>
   ''' Removes the first occurrence of that instance. It does nothing if the instance is absent.
   ''' </summary>
   Overloads Sub Remove(ByVal mFile As MailFiles)
      InnerList.Remove(mFile)
   End Sub

   ''' <summary>
   ''' Finds a file by exact name. The loop keeps the index of the last match, so with "a.txt" at
   ''' positions 0 and 2, only position 2 is removed. It returns Nothing in every case.
   ''' </summary>
   Overloads Function Remove(ByVal Index As String) As MailFiles
      Dim mFile As MailFiles
      Dim iFoundIdx As Integer = -1

      For Each mFile In Me.InnerList
         If mFile.Filename = Index Then
            iFoundIdx = Me.InnerList.IndexOf(mFile)
         End If
      Next

      If iFoundIdx >= 0 Then
         mFile = CType(Me.InnerList.Item(iFoundIdx), MailFiles)
         If Not mFile Is Nothing Then
            Me.InnerList.Remove(mFile)
         End If
      End If

      Return Nothing
   End Function

   ''' <summary>
   ''' Looks up the item by position, then removes it by reference. An index out of range throws.
   ''' </summary>
   Overloads Sub Remove(ByVal Index As Integer)
      Dim rpt As MailFiles

      rpt = CType(Me.InnerList.Item(Index), MailFiles)
      If Not rpt Is Nothing Then
         Me.InnerList.Remove(rpt)
      End If
   End Sub
End Class


'Class used mainly for serialization, as
'to avoid bloating the XDocument with data
'intended only for the Properties Window
<Serializable()> _
Public Class xmlMailCRObject
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Public fields so that XmlSerializer, which skips the XmlIgnore'd properties, carries the
    ''' mail data in Clone.
    ''' </summary>
    Public m_SmtpServer As String
    Public m_From As String
    Public m_To As String
    Public m_CC As String
    Public m_BCC As String
    Public m_Re As String
    Public m_Memo As String
    Public m_Files As MailFileCollection
    Public m_MemoType As MailFormat
    Public m_Priority As MailPriority
    Public m_SendWhen As MailCRObjectIcon.MailSendWhenTypes
    Public m_Enabled As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads each entry in its own Try, so a missing or unconvertible key falls back to its default
    ''' (strings "", Text, Normal, enabled True) without losing the others.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            m_SmtpServer = CStr(info.GetValue("m_SmtpServer", GetType(String)))
        Catch ex As Exception
            m_SmtpServer = ""
        End Try

        Try
            m_From = CStr(info.GetValue("m_From", GetType(String)))
        Catch ex As Exception
            m_From = ""
        End Try

        Try
            m_To = CStr(info.GetValue("m_To", GetType(String)))
        Catch ex As Exception
            m_To = ""
        End Try

        Try
            m_CC = CStr(info.GetValue("m_CC", GetType(String)))
        Catch ex As Exception
            m_CC = ""
        End Try

        Try
            m_BCC = CStr(info.GetValue("m_BCC", GetType(String)))
        Catch ex As Exception
            m_BCC = ""
        End Try

        Try
            m_Re = CStr(info.GetValue("m_Re", GetType(String)))
        Catch ex As Exception
            m_Re = ""
        End Try

        Try
            m_Memo = CStr(info.GetValue("m_Memo", GetType(String)))
        Catch ex As Exception
            m_Memo = ""
        End Try

        Try
            ' The new collection is replaced when the read succeeds and set to Nothing when it
            ' fails, so it never survives.
            m_Files = New MailFileCollection()

            m_Files = CType(info.GetValue("m_Files", GetType(MailFileCollection)), MailFileCollection)
        Catch ex As Exception
            ' InitializeSerializedMembers later turns this Nothing into an empty list.
            m_Files = Nothing
        End Try

        Try
            ' Enums are stored as Integer values by GetObjectData and cast back here.
            m_MemoType = CType(CInt(info.GetValue("m_MemoType", GetType(Integer))), MailFormat)
        Catch ex As Exception
            m_MemoType = MailFormat.Text
        End Try

        Try
            m_Priority = CType(CInt(info.GetValue("m_Priority", GetType(Integer))), MailPriority)
        Catch ex As Exception
            m_Priority = MailPriority.Normal
        End Try

        Try
            ' Stored values 0, 1, 2 and 3 map to JobStarts, JobFinished, JobAborts and
            ' WithinSequence. Any other value, or a missing entry, loads as JobFinished.
            Select Case CInt(info.GetValue("m_SendWhen", GetType(Integer)))
                Case 0
                    m_SendWhen = XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.JobStarts
                Case 1
                    m_SendWhen = XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.JobFinished
                Case 2
                    m_SendWhen = XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.JobAborts
                Case 3
                    m_SendWhen = XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.WithinSequence
                Case Else
                    m_SendWhen = XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.JobFinished
            End Select
        Catch ex As Exception
            m_SendWhen = XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.JobFinished
        End Try

        Try
            m_Enabled = CBool(info.GetValue("m_Enabled", GetType(Boolean)))
        Catch ex As Exception
            m_Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' The key names must match those read by the deserialization constructor. Enums are written as
    ''' Integer values so that the constructor's Integer reads succeed.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_SmtpServer", m_SmtpServer)
        info.AddValue("m_From", m_From)
        info.AddValue("m_To", m_To)
        info.AddValue("m_CC", m_CC)
        info.AddValue("m_BCC", m_BCC)
        info.AddValue("m_Re", m_Re)
        info.AddValue("m_Memo", m_Memo)
        info.AddValue("m_Files", m_Files)
        info.AddValue("m_MemoType", CInt(m_MemoType))
        info.AddValue("m_Priority", CInt(m_Priority))
        info.AddValue("m_SendWhen", CInt(m_SendWhen))
        info.AddValue("m_Enabled", m_Enabled)
    End Sub

End Class
End Namespace
