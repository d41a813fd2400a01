' Holds the design-time settings for FTP steps, generic objects and hash-table file objects, and
' moves them through binary (ISerializable) and XML serialization. The hash icon keeps its working
' values in private fields behind XmlIgnore properties. SyncronizeSerializedMembers copies those
' values into the public xmlHash holder before saving, and InitializeSerializedMembers copies them
' back after loading. Clone depends on that pair to round-trip the icon through an in-memory
' XmlSerializer. Connections are never read from the XML, so they come through a constructor or
' SetExternalMembers. Most hash-icon setters flag the owning XDocument as changed through
' SetDocChanged.
Imports XDoc.AldaZo
Imports System.Xml.Serialization
Imports CRFs.CRStructure

Namespace AldaZo

#Region " FTP Metadata class "

   ''' <summary>
   ''' Binary-serializable record of one FTP step's settings. Every value is a public field, so
   ''' GetObjectData and the deserializing constructor can move each one by name, and the key
   ''' strings must match exactly in both places.
   ''' </summary>
   <Serializable()> _
   Public Class xmlFTPCRObjectIcon
      Implements System.Runtime.Serialization.ISerializable

      'Serialized member variables
      Public m_Direction As FTPCRObjectIcon.FTPDirections
      Public m_Server As String
      Public m_UserName As String
      Public m_Pwd As String
      Public m_ServerPath As String
      Public m_LocalPath As String
      Public m_Files As String
      Public m_FTPScript As String
      Public m_Generate As FTPCRObjectIcon.FTPGenerate
      Public m_PreFTPOpSysCommands As String
      Public m_PostFTPOpSysCommands As String
      Public m_TransferType As FTPCRObjectIcon.FTPTypes
      Public m_BatchFileScript As String
      Public m_Runtime As FTPCRObjectIcon.FTPRuntimes
      Public m_ExecutionOrder As Integer

      ''' <summary>
      ''' The empty constructor leaves every String field Nothing and every enum field at its zero
      ''' member. The blank-string and named defaults come only from the deserializing constructor.
      ''' </summary>
      Public Sub New()
      End Sub

      ''' <summary>
      ''' Each field is read in its own Try. A stream that lacks an entry, or holds one that cannot
      ''' be converted, still loads: that one field takes its default and the rest keep their stored
      ''' values. For example, a stream without m_ExecutionOrder loads every other setting intact,
      ''' with m_ExecutionOrder = 0.
      ''' </summary>
      Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

         Try
            ' Enum fields are written as enum values, read back as Integer and assigned to the
            ' enum field. If the read fails, the direction falls back to get.
            m_Direction = info.GetValue("m_Direction", GetType(Integer))
         Catch ex As Exception
            m_Direction = FTPCRObjectIcon.FTPDirections.get
         End Try

         Try
            m_Server = info.GetValue("m_Server", GetType(String))
         Catch ex As Exception
            m_Server = ""
         End Try

         Try
            m_UserName = info.GetValue("m_UserName", GetType(String))
         Catch ex As Exception
            m_UserName = ""
         End Try

         Try
            m_Pwd = info.GetValue("m_Pwd", GetType(String))
         Catch ex As Exception
            m_Pwd = ""
         End Try

         Try
            m_ServerPath = info.GetValue("m_ServerPath", GetType(String))
         Catch ex As Exception
            m_ServerPath = ""
         End Try

         Try
            m_LocalPath = info.GetValue("m_LocalPath", GetType(String))
         Catch ex As Exception
            m_LocalPath = ""
         End Try

         Try
            m_Files = info.GetValue("m_Files", GetType(String))
         Catch ex As Exception
            m_Files = ""
         End Try

         Try
            m_FTPScript = info.GetValue("m_FTPScript", GetType(String))
         Catch ex As Exception
            m_FTPScript = ""
         End Try

         Try
            m_Generate = info.GetValue("m_Generate", GetType(Integer))
         Catch ex As Exception
            m_Generate = FTPCRObjectIcon.FTPGenerate.Yes
         End Try

         Try
            m_PreFTPOpSysCommands = info.GetValue("m_PreFTPOpSysCommands", GetType(String))
         Catch ex As Exception
            m_PreFTPOpSysCommands = ""
         End Try

         Try
            m_PostFTPOpSysCommands = info.GetValue("m_PostFTPOpSysCommands", GetType(String))
         Catch ex As Exception
            m_PostFTPOpSysCommands = ""
         End Try

         Try
            m_TransferType = info.GetValue("m_TransferType", GetType(Integer))
         Catch ex As Exception
            m_TransferType = FTPCRObjectIcon.FTPTypes.ascii
         End Try

         Try
            m_BatchFileScript = info.GetValue("m_BatchFileScript", GetType(String))
         Catch ex As Exception
            m_BatchFileScript = ""
         End Try

         Try
            m_Runtime = info.GetValue("m_Runtime", GetType(Integer))
         Catch ex As Exception
            m_Runtime = FTPCRObjectIcon.FTPRuntimes.BeforeJob
         End Try

         Try
            m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
         Catch ex As Exception
            m_ExecutionOrder = 0
         End Try

      End Sub

      ''' <summary>
      ''' Writes the same fifteen keys the deserializing constructor reads. A new field needs both a
      ''' line here and a matching Try block there, or it will quietly take its default on load.
      ''' </summary>
      Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
         info.AddValue("m_Direction", m_Direction)
         info.AddValue("m_Server", m_Server)
         info.AddValue("m_UserName", m_UserName)
         info.AddValue("m_Pwd", m_Pwd)
         info.AddValue("m_ServerPath", m_ServerPath)
         info.AddValue("m_LocalPath", m_LocalPath)
         info.AddValue("m_Files", m_Files)
         info.AddValue("m_FTPScript", m_FTPScript)
         info.AddValue("m_Generate", m_Generate)
         info.AddValue("m_PreFTPOpSysCommands", m_PreFTPOpSysCommands)
         info.AddValue("m_PostFTPOpSysCommands", m_PostFTPOpSysCommands)
         info.AddValue("m_TransferType", m_TransferType)
         info.AddValue("m_BatchFileScript", m_BatchFileScript)
         info.AddValue("m_Runtime", m_Runtime)
         info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
      End Sub

   End Class

#End Region

#Region " Generic CRObject "
   ''' <summary>
   ''' Icon whose own state is a connection, a wait time and a CRFileStructure. Its serialization is
   ''' handed entirely to the base class through Serialize and Deserialize.
   ''' </summary>
   <Serializable()> _
    Public Class GenericCRObjectIcon
      Inherits CRObjectIcon
      Implements System.Runtime.Serialization.ISerializable

#Region " Private Member Variables "
      Private MyConnection As PelreTo.PririRia.SmartConnection
      Private ServerWaitTime As Integer

      ''' <summary>
      ''' Created by Initialize, which every constructor runs, so it exists after construction;
      ''' nothing else in this class reads or writes it.
      ''' </summary>
      Private m_FileStructure As CRFileStructure

#End Region

#Region " Sub New "
      Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                     ByVal CRObjectType As String, _
                     ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
         MyBase.New(pDoc, pContainer, CRObjectType)
         MyConnection = ptrConn
         ServerWaitTime = WaitTime
         Initialize()
      End Sub

      Public Sub New()
         MyBase.New()
         MyConnection = Nothing
         ServerWaitTime = 0
         Initialize()
      End Sub

      ''' <summary>
      ''' Me.New() runs first, so MyConnection is Nothing, ServerWaitTime is 0 and m_FileStructure
      ''' exists before the base class restores its state.
      ''' </summary>
      Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
         Me.New()
         Deserialize(info, context)
      End Sub
#End Region

      Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
         Serialize(info, context)
      End Sub

#Region " Initialize "

      Private Sub Initialize()
         m_FileStructure = New CRFileStructure
      End Sub

#End Region

#Region " Clone "

      Public Function Clone() As GenericCRObjectIcon

      End Function

#End Region

#Region " Initialize Cache Properties "
      Public Sub InitCacheProperties()

      End Sub

#End Region

#Region " Set External Members "
      ''' <summary>
      ''' Calls the four-argument base overload for the document, container and image lists, then
      ''' stores the connection and wait time, which that overload does not take. A deserialized
      ''' icon, whose constructor set them to Nothing and 0, gets them back this way.
      ''' </summary>
      Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                                        ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, _
                                        ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
         SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
         MyConnection = ptrConn
         ServerWaitTime = WaitTime
      End Sub
#End Region

#Region " Synchronize Serialized Members "

      Public Overrides Sub SyncronizeSerializedMembers()
         MyBase.SyncronizeSerializedMembers()
      End Sub

#End Region

#Region " Initialize Serialized Memebers "

      Public Overrides Sub InitializeSerializedMembers()
         MyBase.InitializeSerializedMembers()
      End Sub

#End Region

#Region " Validate object "

      Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
         Dim WarningList As ArrayList = Nothing

         Return WarningList

      End Function

#End Region

#Region " CRObjectDblClick "
      Private Sub JoinCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
         MsgBox("DoubleClick")
      End Sub
#End Region

#Region " Connection Property "

      ''' <summary>
      ''' Hidden from both the property grid and XML, so the connection can only be set through a
      ''' constructor or SetExternalMembers.
      ''' </summary>
      <XmlIgnore()> _
      <System.ComponentModel.Browsable(False)> _
      Public ReadOnly Property Connection() As PelreTo.PririRia.SmartConnection
         Get
            Return MyConnection
         End Get
      End Property
#End Region

#Region " WaitTime "
      <XmlIgnore()> _
      <System.ComponentModel.Browsable(False)> _
      Public ReadOnly Property WaitTime() As Integer
         Get
            Return ServerWaitTime
         End Get
      End Property
#End Region

   End Class
#End Region

#Region " CRHash CRObject "
''' <summary>
''' Icon for a hash-table file: location, encoding, key case handling and update action. The
''' settings live in private fields and xmlHash holds the persisted copy.
''' </summary>
<Serializable()> _
Public Class HashCRObjectIcon
   Inherits CRObjectIcon
   Implements System.Runtime.Serialization.ISerializable

#Region " Private Member Variables "
   ''' <summary>
   ''' Public but excluded from XML, so an XmlSerializer round trip such as Clone leaves it Nothing
   ''' in the copy.
   ''' </summary>
   <XmlIgnore()> _
   Public MyConnection As PelreTo.PririRia.SmartConnection
   ''' <summary>
   ''' Never set directly: the Path and Filename setters rebuild it as m_Path &amp; m_Filename once
   ''' m_Path is non-blank, and BuildConnectString returns it.
   ''' </summary>
   Private m_PathAndFilename As String
   Private m_Path As String
   Private m_Filename As String
   ''' <summary>
   ''' Stored as Integer, although ServerWaitTime exposes it as Int64.
   ''' </summary>
   Private m_ServerWaitTime As Integer
   Private m_ReadAmount As Int64
   ''' <summary>
   ''' m_Encoding is the live Encoding object and m_HashEncoding is its enum form, which is the one
   ''' persisted. TextEncoding's setter updates both; the Encoding setter updates only m_Encoding.
   ''' </summary>
   Private m_Encoding As System.Text.Encoding
   Private m_HashEncoding As HashEncodingTypes
   Private m_CaseType As CRHash.CRHashTables.CRHashTable.HashTypes
   Private m_Action As HASHActions
   Private m_DateTimeFormat As String

   ''' <summary>
   ''' Persisted snapshot of this icon's settings. XML serialization sees these settings only
   ''' through this field, because every matching property is XmlIgnore. GetObjectData writes it
   ''' under the key "xmlHash".
   ''' </summary>
   Public xmlHash As xmlHashCRObject
#End Region

#Region " HashEncodingTypes "
   ''' <summary>
   ''' Default is listed first, so it is the zero value the TextEncoding getter returns when
   ''' m_Encoding matches none of the six shared instances.
   ''' </summary>
   Public Enum HashEncodingTypes
      [Default]
      ASCII
      BigEndianUnicode
      [Unicode]
      [UTF7]
      [UTF8]
   End Enum
#End Region

#Region " Action Types "
   ''' <summary>
   ''' None is the zero value. ValidateObject reports it as an error for output objects.
   ''' </summary>
   Public Enum HASHActions
      None
      ClearThenInsert
      InsertOnly
      UpdateOnly
      UpdateOrInsertNew
      DeleteOnKeyMatch
   End Enum
#End Region

#Region " Sub New "
   ''' <summary>
   ''' ServerWaitTime is assigned through its property setter, which does not mark the document
   ''' changed.
   ''' </summary>
   Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                  ByVal CRObjectType As String, _
                  ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
      MyBase.New(pDoc, pContainer, CRObjectType)
      MyConnection = ptrConn
      ServerWaitTime = WaitTime
      Initialize()           'Note: Initialize does not call SetExternalMembers()
   End Sub

   Public Sub New()
      MyBase.New()
      MyConnection = Nothing
      ServerWaitTime = 0
      Initialize()
   End Sub

   ''' <summary>
   ''' Me.New() runs Initialize first, so the F4 and selection handlers are attached and the
   ''' defaults are set. xmlHash comes from the stream, or is a new empty instance when that
   ''' entry is absent.
   ''' </summary>
   Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      Me.New()

      Try
         xmlHash = info.GetValue("xmlHash", GetType(xmlHashCRObject))
      Catch ex As Exception
         xmlHash = New xmlHashCRObject
      End Try

      Deserialize(info, context)
   End Sub
#End Region

#Region " GetObjectData "
   ''' <summary>
   ''' xmlHash is written as it stands, so it carries the values from the last
   ''' SyncronizeSerializedMembers call rather than the current fields.
   ''' </summary>
   Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
      info.AddValue("xmlHash", xmlHash)
      Serialize(info, context)
   End Sub
#End Region

#Region " Clone "
   ''' <summary>
   ''' Makes an independent copy by round-tripping through an XmlSerializer in memory. Because the
   ''' settings properties are XmlIgnore, SyncronizeSerializedMembers must run first to put them
   ''' into xmlHash. InitializeSerializedMembers must then run on the copy to move them back into
   ''' its fields. The copy is built with the parameterless constructor, so its connection must be
   ''' supplied through SetExternalMembers.
   ''' </summary>
   Public Function Clone() As HashCRObjectIcon
      Dim mySerializer As System.Xml.Serialization.XmlSerializer
      Dim myStream As System.IO.MemoryStream
      Dim NewObject As HashCRObjectIcon

      Try
         mySerializer = New System.Xml.Serialization.XmlSerializer(GetType(HashCRObjectIcon))
         myStream = New System.IO.MemoryStream
         SyncronizeSerializedMembers()
         mySerializer.Serialize(myStream, Me)
         ' Rewinds the stream; otherwise Deserialize would start reading at the end of what was
         ' just written.
         myStream.Seek(0, System.IO.SeekOrigin.Begin)
         NewObject = CType(mySerializer.Deserialize(myStream), HashCRObjectIcon)
         NewObject.InitializeSerializedMembers()
      Catch ex As Exception
         Throw ex
      End Try

      Return NewObject
   End Function
#End Region

#Region " Initialize Cache Properties "
   ''' <summary>
   ''' Resets only the action; every other setting keeps its value.
   ''' </summary>
   Public Sub InitCacheProperties()
      m_Action = HASHActions.None
   End Sub
#End Region

#Region " Initialize "
   ''' <summary>
   ''' Every constructor runs this after MyBase.New, so IOType here is whatever the base constructor
   ''' left. Input and reference objects start with action None and all others start as InsertOnly.
   ''' It also replaces xmlHash with an empty instance and attaches the F4 and selection handlers
   ''' once per object.
   ''' </summary>
   Private Sub Initialize()
      m_ReadAmount = 0
      m_PathAndFilename = ""
      m_Encoding = System.Text.Encoding.Default
      m_DateTimeFormat = ""

      If IOType = CRObjectIcon.IOTypes.PrimaryInput Or IOType = CRObjectIcon.IOTypes.Reference Then
         m_Action = HASHActions.None
      Else
         m_Action = HASHActions.InsertOnly
      End If

      xmlHash = New xmlHashCRObject

      AddHandler CRObjectF4, New CRObjectIcon.CRObjectF4EventHandler(AddressOf HashCRObjectIcon_F4)
      AddHandler CRObjectSelected, New CRObjectIcon.CRObjectSelectedEventHandler(AddressOf HashCRObjectIcon_Selected)
   End Sub
#End Region

#Region " Validate object "
   ''' <summary>
   ''' Returns Nothing rather than an empty list when every check passes, so callers must test for
   ''' Nothing. Output objects need an action other than None. Every object needs columns, an alias,
   ''' a name, a non-blank filename and path, and at least one key column. For example, an output
   ''' object with action None, no filename and no key column yields three Error entries.
   ''' </summary>
   Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
      Dim WarningList As New ArrayList
      Dim f As FileStructure
      Dim KeyExists As Boolean
      Dim wObj As ValidationWarningClass

      If IsOutput Then
         If m_Action = HASHActions.None Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Name & " (" & [Alias] & ")"
            wObj.ObjectType = "Hash"
            wObj.Comment = "Output objects require the Action property to be set to something other than None"
            WarningList.Add(wObj)
         End If
      End If

      Try
         ' Or evaluates both operands, so a Nothing ColumnLayout throws on Count and the Catch
         ' below adds the same warning. Either way, exactly one warning results.
         If ColumnLayout Is Nothing Or ColumnLayout.Count = 0 Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Warning
            wObj.ObjectName = Name & " (" & [Alias] & ")"
            wObj.ObjectType = "Hash"
            wObj.Comment = "No columns are defined for this object in the ColumnLayout property"
            WarningList.Add(wObj)
         End If
      Catch e As Exception
         wObj = New ValidationWarningClass
         wObj.WarningType = ValidationWarningClass.WarningTypes.Warning
         wObj.ObjectName = Name & " (" & [Alias] & ")"
         wObj.ObjectType = "Hash"
         wObj.Comment = "No columns are defined for this object in the ColumnLayout property"
         WarningList.Add(wObj)
      End Try

      If [Alias].Trim = "" Then
         wObj = New ValidationWarningClass
         wObj.WarningType = ValidationWarningClass.WarningTypes.Error
         wObj.ObjectName = Name & " (" & [Alias] & ")"
         wObj.ObjectType = "Hash"
         wObj.Comment = "Alias cannot be null"
         WarningList.Add(wObj)
      End If

      If Name.Trim = "" Then
         wObj = New ValidationWarningClass
         wObj.WarningType = ValidationWarningClass.WarningTypes.Error
         wObj.ObjectName = Name & " (" & [Alias] & ")"
         wObj.ObjectType = "Hash"
         wObj.Comment = "Object Name property cannot be null"
         WarningList.Add(wObj)
      End If

      ' A Nothing filename and a blank one produce the same error entry.
      If Not m_Filename Is Nothing Then
         If m_Filename.Trim = "" Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Name & " (" & [Alias] & ")"
            wObj.ObjectType = "Hash"
            wObj.Comment = "FileName property cannot be null"
            WarningList.Add(wObj)
         End If
      Else
         wObj = New ValidationWarningClass
         wObj.WarningType = ValidationWarningClass.WarningTypes.Error
         wObj.ObjectName = Name & " (" & [Alias] & ")"
         wObj.ObjectType = "Hash"
         wObj.Comment = "FileName property cannot be null"
         WarningList.Add(wObj)
      End If

      If Not m_Path Is Nothing Then
         If m_Path.Trim = "" Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Name & " (" & [Alias] & ")"
            wObj.ObjectType = "Hash"
            wObj.Comment = "Path property cannot be null, you must specify a Path location"
            WarningList.Add(wObj)
         End If
      Else
         wObj = New ValidationWarningClass
         wObj.WarningType = ValidationWarningClass.WarningTypes.Error
         wObj.ObjectName = Name & " (" & [Alias] & ")"
         wObj.ObjectType = "Hash"
         wObj.Comment = "Path property cannot be null, you must specify a Path location"
         WarningList.Add(wObj)
      End If

      'Validate that there is Key defined in the ColumnLayout
      Try
         KeyExists = False
         ' With no ColumnLayout, KeyExists stays False, so the missing-key error is added as well
         ' as the no-columns warning above.
         If ColumnLayout IsNot Nothing Then
            For Each f In ColumnLayout
               ' Stops at the first key column found; one key column is enough.
               If f.IsKey Then
                  KeyExists = True
                  Exit For
               End If
            Next
         End If
         If Not KeyExists Then
            wObj = New ValidationWarningClass
            wObj.WarningType = ValidationWarningClass.WarningTypes.Error
            wObj.ObjectName = Name & " (" & [Alias] & ")"
            wObj.ObjectType = "Hash"
            wObj.Comment = "No Key set in ColumnLayout.  Hash tables require a key column to be defined"
            WarningList.Add(wObj)
         End If

      Catch ex As Exception
         'Do nothing
      End Try

      If WarningList.Count = 0 Then
         WarningList = Nothing
      End If

      Return WarningList

   End Function

#End Region

#Region " SetDocChanged "
   ''' <summary>
   ''' Skips the flag when the icon is not attached to a document, so setters can run on a detached
   ''' copy without failing.
   ''' </summary>
   Private Sub SetDocChanged(ByVal Value As Boolean)
      If Not (Me.XDocument Is Nothing) Then
         Me.XDocument.DocumentChanged = Value
      End If
   End Sub
#End Region

#Region " GetConnectionInfo "
   ''' <summary>
   ''' Blanks every ByRef output and always returns True; the file location comes from
   ''' BuildConnectString instead.
   ''' </summary>
   Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean

      'Set all Connect values to nothing
      sTblName = ""
      sDataSource = ""
      sUser = ""
      sPwd = ""
      sCatalog = ""
      sOtherParams = ""
      sServer = ""

      'Everything is nothing, so build connect string will return a "" string
      Return True

   End Function
#End Region

#Region " BuildConnectString "
   ''' <summary>
   ''' Returns the combined path and filename built by the Path and Filename setters, or "" when it
   ''' is Nothing. It can be Nothing after InitializeSerializedMembers copies an unset value from
   ''' xmlHash.
   ''' </summary>
   Public Function BuildConnectString() As String
      If m_PathAndFilename Is Nothing Then Return ""
      Return m_PathAndFilename
   End Function

#End Region

#Region " HashCRObjectIcon F4 "
   ''' <summary>
   ''' Places the property window from the container's bounds, rounding the Double from / into
   ''' Integer. For a container at Left 30, Width 600, Top 20, Height 480: x = 630 / 3 = 210 and y =
   ''' 500 / 5 = 100. The selection handler uses the same numbers and differs only in passing False
   ''' as the first argument.
   ''' </summary>
   Private Sub HashCRObjectIcon_F4()       'Shows this objects properties in PropChangeWin
      Dim xPercent As Integer = (Me.Container.Left + Me.Container.Width) / 3
      Dim yPercent As Integer = (Me.Container.Top + Me.Container.Height) / 5

      Me.XDocument.ShowProperties(True, Me, Me.Name, xPercent, yPercent)

   End Sub
#End Region

#Region " HashCRObjectIcon Selected "
   Private Sub HashCRObjectIcon_Selected()
      Dim xPercent As Integer = (Me.Container.Left + Me.Container.Width) / 3
      Dim yPercent As Integer = (Me.Container.Top + Me.Container.Height) / 5

      Me.XDocument.ShowProperties(False, Me, Me.Name, xPercent, yPercent)
   End Sub
#End Region

#Region " HashCRObjectIcon DblClick "
   ''' <summary>
   ''' A double-click does the same as pressing F4.
   ''' </summary>
   Private Sub HashCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
      HashCRObjectIcon_F4()
   End Sub
#End Region

#Region " ServerWaitTime "
   ''' <summary>
   ''' The setter narrows the Int64 into the Integer field, so a value outside Integer range fails
   ''' with an overflow. Unlike the other setters, it does not mark the document changed.
   ''' </summary>
   <XmlIgnore()> _
   <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Category("Data Settings")> _
   Public Property ServerWaitTime() As Int64
      Get
         Return m_ServerWaitTime
      End Get
      Set(ByVal value As Int64)
         m_ServerWaitTime = value
      End Set
   End Property
#End Region

#Region " ReadNumRecords "
   <XmlIgnore()> _
   <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Category("Data Settings")> _
   Public Property ReadNumRecords() As Int64
      Get
         Return m_ReadAmount
      End Get
      Set(ByVal value As Int64)
         m_ReadAmount = value
         SetDocChanged(True)
      End Set
   End Property
#End Region

#Region " Path "
   ''' <summary>
   ''' The value must not be Nothing, since Trim is called on it. A blank path is stored as given
   ''' and leaves m_PathAndFilename unchanged. Otherwise a trailing backslash is added if missing
   ''' and the full name is rebuilt. For example, Path "C:\data" with Filename "h.dat" gives m_Path
   ''' "C:\data\" and m_PathAndFilename "C:\data\h.dat"; with no filename yet it gives "C:\data\".
   ''' </summary>
   <System.ComponentModel.Category("Data Settings")> _
   <System.ComponentModel.Editor(GetType(UITypeSelectPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
   <XmlIgnore()> _
   <System.ComponentModel.Description("The full path to the hash file")> _
   Public Property Path() As String
      Get
         Return m_Path
      End Get
      Set(ByVal Value As String)
         m_Path = Value
         SetDocChanged(True)

         If m_Path.Trim <> "" Then
            If m_Path.Chars(m_Path.Length - 1) <> "\" Then
               m_Path = m_Path & "\"
            End If

            m_PathAndFilename = m_Path & m_Filename
         End If
      End Set
   End Property
#End Region

#Region " FileName "
   ''' <summary>
   ''' Unlike Path, this tolerates m_Path being Nothing, so the filename can be set first. The
   ''' combined name is rebuilt, with the same trailing-backslash rule, only once a non-blank path
   ''' exists.
   ''' </summary>
   <System.ComponentModel.BrowsableAttribute(True)> _
   <XmlIgnore()> _
   <System.ComponentModel.Description("The filename of the hash file")> _
   <System.ComponentModel.Category("Data Settings")> _
   Public Property Filename() As String
      Get
         Return m_Filename
      End Get
      Set(ByVal Value As String)
         m_Filename = Value
         SetDocChanged(True)

         If Not IsNothing(m_Path) Then
            If m_Path.Trim <> "" Then
               If m_Path.Chars(m_Path.Length - 1) <> "\" Then
                  m_Path = m_Path & "\"
               End If

               m_PathAndFilename = m_Path & m_Filename
            End If
         End If
      End Set
   End Property
#End Region

#Region " Encoding "
   ''' <summary>
   ''' Sets only the live encoding object and leaves m_HashEncoding, the persisted form, unchanged.
   ''' To keep an encoding across a save or Clone, set TextEncoding instead.
   ''' </summary>
   <System.ComponentModel.Browsable(False)> _
   <XmlIgnore()> _
   Public Property Encoding() As System.Text.Encoding
      Get
         Return m_Encoding
      End Get
      Set(ByVal Value As System.Text.Encoding)
         m_Encoding = Value
         SetDocChanged(True)
      End Set
   End Property

#End Region

#Region " KeyCaseType "
   <System.ComponentModel.Description("Key lookups should be Case sensitive or Case Insensitive")> _
   <System.ComponentModel.BrowsableAttribute(True)> _
   <XmlIgnore()> _
   <System.ComponentModel.Category("Data Settings")> _
   Public Property KeyCaseType() As CRHash.CRHashTables.CRHashTable.HashTypes
      Get
         Return m_CaseType
      End Get
      Set(ByVal Value As CRHash.CRHashTables.CRHashTable.HashTypes)
         m_CaseType = Value
         SetDocChanged(True)
      End Set
   End Property
#End Region

#Region " Text Type "
   <System.ComponentModel.Description("Sets the type of Text Encoding to use")> _
   <System.ComponentModel.Category("Data Settings")> _
   <System.ComponentModel.BrowsableAttribute(True)> _
   <XmlIgnore()> _
   Public Property TextEncoding() As HashEncodingTypes
      Get
         ' Maps back by reference identity against the six shared Encoding instances. Any other
         ' instance leaves Result at its zero value, Default.
         Dim Result As HashEncodingTypes
         If m_Encoding Is System.Text.Encoding.ASCII Then Result = HashEncodingTypes.ASCII
         If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then Result = HashEncodingTypes.BigEndianUnicode
         If m_Encoding Is System.Text.Encoding.Default Then Result = HashEncodingTypes.Default
         If m_Encoding Is System.Text.Encoding.Unicode Then Result = HashEncodingTypes.Unicode
         If m_Encoding Is System.Text.Encoding.UTF7 Then Result = HashEncodingTypes.UTF7
         If m_Encoding Is System.Text.Encoding.UTF8 Then Result = HashEncodingTypes.UTF8
         Return Result
      End Get
      Set(ByVal Value As HashEncodingTypes)
         ' Stores the enum for persistence and the matching shared instance for use; for example,
         ' UTF8 sets m_HashEncoding to UTF8 and m_Encoding to Encoding.UTF8.
         m_HashEncoding = Value
         If Value = HashEncodingTypes.ASCII Then m_Encoding = System.Text.Encoding.ASCII
         If Value = HashEncodingTypes.BigEndianUnicode Then m_Encoding = System.Text.Encoding.BigEndianUnicode
         If Value = HashEncodingTypes.Default Then m_Encoding = System.Text.Encoding.Default
         If Value = HashEncodingTypes.Unicode Then m_Encoding = System.Text.Encoding.Unicode
         If Value = HashEncodingTypes.UTF7 Then m_Encoding = System.Text.Encoding.UTF7
         If Value = HashEncodingTypes.UTF8 Then m_Encoding = System.Text.Encoding.UTF8
         SetDocChanged(True)
      End Set
   End Property

#End Region

#Region " Action "
   ''' <summary>
   ''' Initialize and InitCacheProperties choose its starting value, and ValidateObject rejects None
   ''' on output objects.
   ''' </summary>
   <XmlIgnore()> _
   <System.ComponentModel.Category("Data Settings")> _
   <System.ComponentModel.Description("Update type used for output data sources only")> _
   Public Property Action() As HASHActions
      Get
         Return m_Action
      End Get
      Set(ByVal Value As HASHActions)
         m_Action = Value
         SetDocChanged(True)
      End Set
   End Property
#End Region

#Region " DateTimeFormat "
   <System.Xml.Serialization.XmlIgnore()> _
   <System.ComponentModel.Category("Data Settings")> _
   <System.ComponentModel.Description("Default date format for incoming DateTime type columns")> _
   <System.ComponentModel.Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
   Public Property DateTimeFormat() As String
      Get
         Return m_DateTimeFormat
      End Get
      Set(ByVal value As String)
         m_DateTimeFormat = value
         SetDocChanged(True)
      End Set
   End Property
#End Region

#Region " Set External Members "
   ''' <summary>
   ''' The connection is XmlIgnore, so a cloned or XML-loaded icon regains it only through this
   ''' call.
   ''' </summary>
   Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, _
                                         ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, _
                                         ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
      SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
      MyConnection = ptrConn
      ServerWaitTime = WaitTime
   End Sub
#End Region

#Region " Synchronize Serialized Members "
   ''' <summary>
   ''' Copies every persisted setting into xmlHash, then lets the base class synchronise its own
   ''' state. This must run before xmlHash is serialized, as it does in Clone. The live Encoding
   ''' object is not copied, only its enum form m_HashEncoding.
   ''' </summary>
   Public Overrides Sub SyncronizeSerializedMembers()
      xmlHash.m_PathAndFilename = m_PathAndFilename
      xmlHash.m_Path = m_Path
      xmlHash.m_Filename = m_Filename
      xmlHash.m_ServerWaitTime = m_ServerWaitTime
      xmlHash.m_ReadAmount = m_ReadAmount
      xmlHash.m_HashEncoding = m_HashEncoding
      xmlHash.m_CaseType = m_CaseType
      xmlHash.m_Action = m_Action
      xmlHash.m_DateTimeFormat = m_DateTimeFormat

      MyBase.SyncronizeSerializedMembers()
   End Sub
#End Region

#Region " Initialize Serialized Memebers "
   ''' <summary>
   ''' Reverse of SyncronizeSerializedMembers, run after loading or cloning to move xmlHash back
   ''' into the working fields.
   ''' </summary>
   Public Overrides Sub InitializeSerializedMembers()
      m_PathAndFilename = xmlHash.m_PathAndFilename
      m_Path = xmlHash.m_Path
      m_Filename = xmlHash.m_Filename
      m_ServerWaitTime = xmlHash.m_ServerWaitTime
      m_ReadAmount = xmlHash.m_ReadAmount
      m_HashEncoding = xmlHash.m_HashEncoding
      m_CaseType = xmlHash.m_CaseType
      ' Going through the TextEncoding setter rebuilds m_Encoding from the enum. When a document
      ' is attached, it also marks that document changed.
      TextEncoding = m_HashEncoding
      m_Action = xmlHash.m_Action
      m_DateTimeFormat = xmlHash.m_DateTimeFormat

      MyBase.InitializeSerializedMembers()
   End Sub

#End Region

End Class
#End Region

End Namespace
