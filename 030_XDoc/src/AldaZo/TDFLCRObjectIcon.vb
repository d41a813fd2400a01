' Holds every setting for one bulk table load whose default command is fastload.exe: connection
' details, the target and staging tables, the SQL to run before and after, the file names and the
' loader options. The property setters feed the designer's property grid, refresh the cached
' connect string or command-line arguments, and usually flag the owning XDocument as changed.
' Persistence never reads the properties, which are all XmlIgnore. SyncronizeSerializedMembers
' copies the private fields into the public xmlTDFLCRObject mirror before saving or cloning, and
' InitializeSerializedMembers copies them back afterwards, so the two lists must stay in step.
' ValidateObject checks the settings, and the Build and Generate methods turn ColumnLayout and
' these fields into CREATE TABLE, INSERT, INSERT...SELECT and column-definition text plus
' redirection arguments.
Imports PelreTo.PririRia, System.IO, System.Xml, System.Xml.Serialization
Imports System.Drawing.Design, System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Windows.Forms

Namespace AldaZo
   ''' <summary>
   ''' Binary serialization goes through GetObjectData and the (info, context) constructor, which
   ''' move only the mirror objects and never the private fields directly.
   ''' </summary>
   <Serializable()> _
   Public Class TDFLCRObjectIcon
      Inherits CRObjectIcon
      Implements ISerializable

      ''' <summary>
      ''' Marked XmlIgnore and not copied into the mirror, so an object made by Clone or by
      ''' deserialization has Nothing here until the five-argument constructor or SetExternalMembers
      ''' supplies a connection.
      ''' </summary>
      <XmlIgnore()> Public MyConnection As SmartConnection
      ''' <summary>
      ''' Comes from the constructor or SetExternalMembers and is exposed as WaitTime; unlike
      ''' MyConnection it is copied through the mirror, so it survives Clone.
      ''' </summary>
      Private m_ServerWaitTime As Integer
      Private m_UserName As String
      Private m_Password As String
      Private m_HiddenPassword As String
      Private m_TableName As String
      Private m_DNSName As String
      Private m_Catalog As String
      Private m_Server As String
      Private m_Action As TDFLActions
      ''' <summary>
      ''' Cache overwritten by every connect-string builder, so it holds whichever form was built
      ''' last: quote-doubled (ForCode), verbatim (ForInternal) or password-masked
      ''' (BuildViewableConnectString).
      ''' </summary>
      Private m_ConnectString As String
      Private m_OtherConnectStringParams As String
      Private m_PreDML As String
      Private m_PostDML As String
      Private m_OnPreDMLFailure As TDFLPrePostActions
      Private m_OnPostDMLFailure As TDFLPrePostActions

      Private m_DateTimeFormat As String
      Private m_CommandTimeout As Integer
      Private m_PreTransactionSQL As String
      Private m_PostTransactionSQL As String
      Private m_CreateTableSQL As String
      Private m_DropTable As Boolean
      Private m_DelimiterChar As String

      Private m_Sessions As String
      Private m_ErrorLimit As Integer
      Private m_Sleep As Integer
      Private m_Tenacity As Integer
      Private m_PreRunOSCommand As String
      Private m_PostRunOSCommand As String
      Private m_LoadFile As String
      Private m_ControlFile As String
      Private m_OutputLogFile As String
      Private m_WorkingDirectory As String
      Private m_RecordStartAt As Integer
      Private m_RecordEndAt As Integer
      Private m_ErrorTable1 As String
      Private m_ErrorTable2 As String
      Private m_Checkpoint As Integer
      Private m_DataEncryption As TDFLDataEncryption
      Private m_SupportRestarting As TDFLSupportRestarting
      Private m_Command As String
      ''' <summary>
      ''' Derived from the control and log file names by BuildCommandLineArgs, which the ControlFile
      ''' and OutputLogFile setters call; the CommandLineArgs property can also overwrite it
      ''' directly.
      ''' </summary>
      Private m_CommandLineArgs As String
      Private m_TempLoadTable As String
      Private m_TempLoadTableCreateStmt As String
      Private m_DEFINELayout As String

      Private m_SCRIPTInsertStmt As String
      Private m_TeradataDateFormat As String
      Private m_VBNetDateFormat As String

      ''' <summary>
      ''' A public field without XmlIgnore, so it is the part of this class that XmlSerializer
      ''' actually writes and reads; its values are only as current as the last
      ''' SyncronizeSerializedMembers call.
      ''' </summary>
      Public xmlTDFLCRObject As xmlTDFLCRObjectIcon

      ''' <summary>
      ''' Chooses whether _BuildConnectString doubles the double quotes in the extra parameters
      ''' (ForCode) or appends them unchanged (ForInternal).
      ''' </summary>
      Public Enum ConnectStringTypes
         ForCode
         ForInternal
      End Enum

      ''' <summary>
      ''' InsertOnly is the case in which ValidateObject requires a temp load table, the TableName
      ''' setter derives one, and BuildFastloadAPPENDSQLStmt copies rows out of it.
      ''' </summary>
      Public Enum TDFLActions
         ClearThenInsert
         InsertOnly
      End Enum

      Public Enum TDFLPrePostActions
         AbortJob
         ContinueOn
      End Enum

      ''' <summary>
      ''' ON is bracketed because On is a Visual Basic keyword; ToString still yields "ON" or "OFF".
      ''' </summary>
      Public Enum TDFLDataEncryption
         [ON]
         OFF
      End Enum

      Public Enum TDFLSupportRestarting
         [ON]
         OFF
      End Enum

      ' custom constructor
      Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
         ' The base constructor runs first, then the connection and wait time are stored, then
         ' Initialize fills in every other default and hooks the F4 and Selected handlers.
         MyBase.New(pDoc, pContainer, CRObjectType)

         Me.MyConnection = ptrConn
         m_ServerWaitTime = WaitTime

         Initialize()
      End Sub

      Public Sub New()
         ' XmlSerializer needs this constructor when Clone deserializes; Initialize gives the full
         ' default set, which the deserializer then replaces by assigning the xmlTDFLCRObject
         ' field.
         MyBase.New()
         Me.MyConnection = Nothing
         m_ServerWaitTime = 0

         Initialize()
      End Sub

      ' serialization constructor
      Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         ' Calls MyBase.New() but not Initialize, so no defaults are set and the F4 and Selected
         ' handlers are not attached; the private fields keep their type defaults until
         ' InitializeSerializedMembers copies them from the mirror. A missing or unreadable entry
         ' leaves that mirror Nothing instead of throwing.
         MyBase.New()

         Try
            xmlTDFLCRObject = New xmlTDFLCRObjectIcon
            xmlTDFLCRObject = CType(info.GetValue("xmlTDFLCRObject", GetType(xmlTDFLCRObjectIcon)), xmlTDFLCRObjectIcon)
         Catch ex As Exception
            xmlTDFLCRObject = Nothing
         End Try

         Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
         Catch ex As Exception
            xmlCRObjectIconObject = Nothing
         End Try
      End Sub

      Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
         ' The key names must match the ones the serialization constructor reads. The mirror is
         ' written as it stands, so SyncronizeSerializedMembers must run first or the stored
         ' values are those of the last sync; Me.Serialize then adds the base object's state.
         info.AddValue("xmlTDFLCRObject", xmlTDFLCRObject)
         Me.Serialize(info, context)
      End Sub

      ''' <summary>
      ''' Deep copy by an in-memory XmlSerializer round trip: the fields are synced into the mirror,
      ''' the object is serialized, the stream is rewound and a new instance is deserialized, then
      ''' InitializeSerializedMembers moves the mirror back into its fields. The copy has
      ''' MyConnection Nothing, and any exception reaches the caller.
      ''' </summary>
      Public Function Clone() As TDFLCRObjectIcon
         Dim mySerializer As XmlSerializer
         Dim myStream As MemoryStream
         Dim ds As TDFLCRObjectIcon

         Try
            mySerializer = New Xml.Serialization.XmlSerializer(GetType(TDFLCRObjectIcon))
            myStream = New MemoryStream

            Me.SyncronizeSerializedMembers()

            mySerializer.Serialize(myStream, Me)
            ' Without rewinding, Deserialize would start reading at the end of the stream the
            ' serializer just wrote.
            myStream.Seek(0, SeekOrigin.Begin)
            ds = CType(mySerializer.Deserialize(myStream), TDFLCRObjectIcon)
            ds.InitializeSerializedMembers()
         Catch ex As Exception
            Throw ex
         End Try

         Return ds
      End Function

      ''' <summary>
      ''' Resets only PreDML, PostDML and Action; it neither marks the document changed nor
      ''' refreshes DMLExists.
      ''' </summary>
      Public Sub InitCacheProperties()
         m_PreDML = ""
         m_PostDML = ""
         m_Action = TDFLActions.ClearThenInsert
      End Sub

      ''' <summary>
      ''' Default set shared by both normal constructors. ErrorTable1 and ErrorTable2 start as
      ''' placeholder names that the TableName setter replaces. WorkingDirectory and LoadFile start
      ''' empty, and ValidateObject reports both as errors until they are filled in. CommandTimeout
      ''' starts at 7200 and Checkpoint at 100000.
      ''' </summary>
      Private Sub Initialize()
         m_UserName = ""
         m_Password = ""
         m_TableName = ""
         m_Server = ""
         m_Catalog = ""
         m_ConnectString = ""
         m_OtherConnectStringParams = ""

         m_Action = TDFLActions.ClearThenInsert
         m_PreDML = ""
         m_PostDML = ""
         m_OnPreDMLFailure = TDFLPrePostActions.AbortJob
         m_OnPostDMLFailure = TDFLPrePostActions.AbortJob
         m_DateTimeFormat = "yyyy-MM-dd"
         m_TeradataDateFormat = "yyyy-mm-dd"
         m_VBNetDateFormat = "yyyy-MM-dd"
         m_CommandTimeout = 7200
         m_PreTransactionSQL = ""
         m_PostTransactionSQL = ""
         m_CreateTableSQL = ""
         m_DropTable = False

         'Data Provider-specific properties
         m_DNSName = ""
         m_TempLoadTable = ""
         m_DelimiterChar = "|"
         m_Sessions = "4"
         m_ErrorLimit = 50
         m_Sleep = 6
         m_Tenacity = 3
         m_PreRunOSCommand = ""
         m_PostRunOSCommand = ""
         m_LoadFile = ""
         m_ControlFile = "flCmds.txt"
         m_OutputLogFile = "flLog.txt"
         m_WorkingDirectory = ""
         m_RecordStartAt = 0
         m_RecordEndAt = 0
         m_ErrorTable1 = "ErrorTable1"
         m_ErrorTable2 = "ErrorTable2"
         m_Checkpoint = 100000
         m_DataEncryption = TDFLDataEncryption.OFF
         m_SupportRestarting = TDFLSupportRestarting.OFF

         m_TempLoadTableCreateStmt = ""
         m_DEFINELayout = ""
         m_SCRIPTInsertStmt = ""

         m_Command = "fastload.exe"
         m_CommandLineArgs = ""

         ' A fresh mirror gives SyncronizeSerializedMembers somewhere to write before any load has
         ' happened.
         xmlTDFLCRObject = New xmlTDFLCRObjectIcon

         ' The handlers are attached only here, so an object built by the serialization
         ' constructor does not react to F4 or selection.
         AddHandler Me.CRObjectF4, AddressOf TDFLCRObjectIcon_F4
         AddHandler CRObjectSelected, AddressOf TDFLCRObjectIcon_Selected
      End Sub

      Private Sub SetDocChanged(ByVal Value As Boolean)
         ' An object built by the parameterless constructor has no document until
         ' SetExternalMembers runs, so the guard makes property setters harmless in that state.
         If XDocument IsNot Nothing Then XDocument.DocumentChanged = Value
      End Sub

      ''' <summary>
      ''' Runs on the FileStructureChange event: it marks the document dirty, then redraws the
      ''' property grid for this object near the container. Any exception from the redraw is
      ''' discarded.
      ''' </summary>
      Public Sub FileStructureChanged() Handles Me.FileStructureChange
         SetDocChanged(True)

         Try
            If Me.Container IsNot Nothing Then
               ' The "/" operator yields a Double that is rounded to the nearest Integer, with
               ' halves going to the even number. For example, Left 100 and Width 800 give x =
               ' 300, and Top 50 and Height 600 give y = 130.
               Dim x As Integer = (Me.Container.Left + Me.Container.Width) / 3
               Dim y As Integer = (Me.Container.Top + Me.Container.Height) / 5

               Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
            End If
         Catch ex As Exception

         End Try
      End Sub

      ''' <summary>
      ''' Reattaches what Clone and deserialization leave unset: the base overload takes the
      ''' document, container and image lists, then the connection and wait time follow. DMLExists
      ''' is recomputed last, so that it reflects the PreDML and PostDML values that were restored.
      ''' </summary>
      Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
         SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
         Me.MyConnection = ptrConn
         m_ServerWaitTime = WaitTime
         UpdateDMLExists()
      End Sub

      ''' <summary>
      ''' DMLExists ends up True when either PreDML or PostDML has non-blank text. Nothing, an empty
      ''' string and whitespace all count as absent, so "  " alone leaves it False.
      ''' </summary>
      Public Sub UpdateDMLExists()
         DMLExists = False

         If m_PreDML IsNot Nothing Then
            If m_PreDML.Trim <> "" Then DMLExists = True
         End If

         If m_PostDML IsNot Nothing Then
            If m_PostDML.Trim <> "" Then DMLExists = True
         End If
      End Sub

      ''' <summary>
      ''' Copies this class's fields into the mirror, then lets the base copy its own. A field added
      ''' to the class must appear here and in InitializeSerializedMembers, or it is lost across
      ''' Clone and save/load.
      ''' </summary>
      Public Overrides Sub SyncronizeSerializedMembers()
         Me.xmlTDFLCRObject.m_ServerWaitTime = m_ServerWaitTime
         Me.xmlTDFLCRObject.m_UserName = m_UserName
         Me.xmlTDFLCRObject.m_Password = m_Password
         Me.xmlTDFLCRObject.m_HiddenPassword = m_HiddenPassword
         Me.xmlTDFLCRObject.m_TableName = m_TableName
         Me.xmlTDFLCRObject.m_Server = m_Server
         Me.xmlTDFLCRObject.m_Catalog = m_Catalog
         Me.xmlTDFLCRObject.m_Action = m_Action
         Me.xmlTDFLCRObject.m_ConnectString = m_ConnectString
         Me.xmlTDFLCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
         Me.xmlTDFLCRObject.m_PreDML = m_PreDML
         Me.xmlTDFLCRObject.m_PostDML = m_PostDML
         Me.xmlTDFLCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
         Me.xmlTDFLCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
         Me.xmlTDFLCRObject.m_DateTimeFormat = m_DateTimeFormat
         Me.xmlTDFLCRObject.m_CommandTimeout = m_CommandTimeout
         Me.xmlTDFLCRObject.m_PreTransactionSQL = m_PreTransactionSQL
         Me.xmlTDFLCRObject.m_PostTransactionSQL = m_PostTransactionSQL
         Me.xmlTDFLCRObject.m_CreateTableSQL = m_CreateTableSQL
         Me.xmlTDFLCRObject.m_DropTable = m_DropTable
         Me.xmlTDFLCRObject.m_DelimiterChar = m_DelimiterChar

         'Data Provider-specific properties
         Me.xmlTDFLCRObject.m_Sessions = m_Sessions
         Me.xmlTDFLCRObject.m_ErrorLimit = m_ErrorLimit
         Me.xmlTDFLCRObject.m_Sleep = m_Sleep
         Me.xmlTDFLCRObject.m_Tenacity = m_Tenacity
         Me.xmlTDFLCRObject.m_PreRunOSCommand = m_PreRunOSCommand
         Me.xmlTDFLCRObject.m_PostRunOSCommand = m_PostRunOSCommand
         Me.xmlTDFLCRObject.m_LoadFile = m_LoadFile
         Me.xmlTDFLCRObject.m_ControlFile = m_ControlFile
         Me.xmlTDFLCRObject.m_OutputLogFile = m_OutputLogFile
         Me.xmlTDFLCRObject.m_RecordStartAt = m_RecordStartAt
         Me.xmlTDFLCRObject.m_RecordEndAt = m_RecordEndAt
         Me.xmlTDFLCRObject.m_ErrorTable1 = m_ErrorTable1
         Me.xmlTDFLCRObject.m_ErrorTable2 = m_ErrorTable2
         Me.xmlTDFLCRObject.m_Checkpoint = m_Checkpoint
         Me.xmlTDFLCRObject.m_DataEncryption = m_DataEncryption
         Me.xmlTDFLCRObject.m_SupportRestarting = m_SupportRestarting
         Me.xmlTDFLCRObject.m_Command = m_Command
         Me.xmlTDFLCRObject.m_CommandLineArgs = m_CommandLineArgs
         Me.xmlTDFLCRObject.m_TempLoadTable = m_TempLoadTable
         Me.xmlTDFLCRObject.m_TempLoadTableCreateStmt = m_TempLoadTableCreateStmt
         Me.xmlTDFLCRObject.m_DEFINELayout = m_DEFINELayout
         Me.xmlTDFLCRObject.m_SCRIPTInsertStmt = m_SCRIPTInsertStmt
         Me.xmlTDFLCRObject.m_TeradataDateFormat = m_TeradataDateFormat
         Me.xmlTDFLCRObject.m_VBNetDateFormat = m_VBNetDateFormat
         Me.xmlTDFLCRObject.m_WorkingDirectory = m_WorkingDirectory

         MyBase.SyncronizeSerializedMembers()
      End Sub

      ''' <summary>
      ''' Exact inverse of SyncronizeSerializedMembers, and it also finishes with the base call. It
      ''' assumes xmlTDFLCRObject was set by deserialization or Initialize.
      ''' </summary>
      Public Overrides Sub InitializeSerializedMembers()
         m_ServerWaitTime = xmlTDFLCRObject.m_ServerWaitTime
         m_UserName = xmlTDFLCRObject.m_UserName
         m_Password = xmlTDFLCRObject.m_Password
         m_HiddenPassword = xmlTDFLCRObject.m_HiddenPassword
         m_TableName = xmlTDFLCRObject.m_TableName
         m_Server = xmlTDFLCRObject.m_Server
         m_Catalog = xmlTDFLCRObject.m_Catalog
         m_Action = xmlTDFLCRObject.m_Action
         m_ConnectString = xmlTDFLCRObject.m_ConnectString
         m_OtherConnectStringParams = xmlTDFLCRObject.m_OtherConnectStringParams
         m_PreDML = xmlTDFLCRObject.m_PreDML
         m_PostDML = xmlTDFLCRObject.m_PostDML
         m_OnPreDMLFailure = xmlTDFLCRObject.m_OnPreDMLFailure
         m_OnPostDMLFailure = xmlTDFLCRObject.m_OnPostDMLFailure
         m_DateTimeFormat = xmlTDFLCRObject.m_DateTimeFormat
         m_CommandTimeout = xmlTDFLCRObject.m_CommandTimeout
         m_PreTransactionSQL = xmlTDFLCRObject.m_PreTransactionSQL
         m_PostTransactionSQL = xmlTDFLCRObject.m_PostTransactionSQL
         m_CreateTableSQL = xmlTDFLCRObject.m_CreateTableSQL
         m_DropTable = xmlTDFLCRObject.m_DropTable
         m_DelimiterChar = xmlTDFLCRObject.m_DelimiterChar

         'Data Provider-specific properties
         m_Sessions = xmlTDFLCRObject.m_Sessions
         m_ErrorLimit = xmlTDFLCRObject.m_ErrorLimit
         m_Sleep = xmlTDFLCRObject.m_Sleep
         m_Tenacity = xmlTDFLCRObject.m_Tenacity
         m_PreRunOSCommand = xmlTDFLCRObject.m_PreRunOSCommand
         m_PostRunOSCommand = xmlTDFLCRObject.m_PostRunOSCommand
         m_LoadFile = xmlTDFLCRObject.m_LoadFile
         m_ControlFile = xmlTDFLCRObject.m_ControlFile
         m_OutputLogFile = xmlTDFLCRObject.m_OutputLogFile
         m_RecordStartAt = xmlTDFLCRObject.m_RecordStartAt
         m_RecordEndAt = xmlTDFLCRObject.m_RecordEndAt
         m_ErrorTable1 = xmlTDFLCRObject.m_ErrorTable1
         m_ErrorTable2 = xmlTDFLCRObject.m_ErrorTable2
         m_Checkpoint = xmlTDFLCRObject.m_Checkpoint
         m_DataEncryption = xmlTDFLCRObject.m_DataEncryption
         m_SupportRestarting = xmlTDFLCRObject.m_SupportRestarting
         m_Command = xmlTDFLCRObject.m_Command
         m_CommandLineArgs = xmlTDFLCRObject.m_CommandLineArgs
         m_TempLoadTable = xmlTDFLCRObject.m_TempLoadTable
         m_TempLoadTableCreateStmt = xmlTDFLCRObject.m_TempLoadTableCreateStmt
         m_DEFINELayout = xmlTDFLCRObject.m_DEFINELayout
         m_SCRIPTInsertStmt = xmlTDFLCRObject.m_SCRIPTInsertStmt
         m_TeradataDateFormat = xmlTDFLCRObject.m_TeradataDateFormat
         m_VBNetDateFormat = xmlTDFLCRObject.m_VBNetDateFormat
         m_WorkingDirectory = xmlTDFLCRObject.m_WorkingDirectory

         MyBase.InitializeSerializedMembers()
      End Sub

      ''' <summary>
      ''' Collects ValidationWarningClass entries tagged "TDFL" in a fixed order. Most problems are
      ''' Errors; an empty ColumnLayout and a zero CommandTimeout are Warnings, and a missing
      ''' RecordStartAt is Informational. Any null WorkingDirectory or TempLoadTable is replaced by
      ''' "" as a side effect. Returns Nothing, not an empty list, when nothing was found.
      ''' </summary>
      Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
         Dim warnings As New ArrayList
         Dim fs As CRFs.CRStructure.FileStructure
         Dim AllNo As Boolean
         Dim Warning As ValidationWarningClass

         ' make sure ColumnLayout columns exist
         If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "No columns are defined for this object in the ColumnLayout property"
            warnings.Add(Warning)
         End If

         ' A Nothing server and a blank one produce the same Error; the two branches exist only so
         ' Trim is never called on Nothing.
         If m_Server IsNot Nothing Then
            If m_Server.Trim = "" Then
               Warning = New ValidationWarningClass
               Warning.WarningType = ValidationWarningClass.WarningTypes.Error
               Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
               Warning.ObjectType = "TDFL"
               Warning.Comment = "No Server is defined for this object"
               warnings.Add(Warning)
            End If
         Else
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "No Server is defined for this object"
            warnings.Add(Warning)
         End If

         If m_TableName IsNot Nothing Then
            If m_TableName.Trim = "" Then
               Warning = New ValidationWarningClass
               Warning.WarningType = ValidationWarningClass.WarningTypes.Error
               Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
               Warning.ObjectType = "TDFL"
               Warning.Comment = "No Table name has been defined"
               warnings.Add(Warning)
            End If
         Else
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "No Table name has been defined"
            warnings.Add(Warning)
         End If

         ' Unlike Server and TableName, Alias and Name are trimmed without a Nothing check.
         If [Alias].Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Alias cannot be null"
            warnings.Add(Warning)
         End If

         If Me.Name.Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Object Name property cannot be null"
            warnings.Add(Warning)
         End If

         Try
            ' The CommandTimeout setter clamps negative values to 0, so 0 is the only value that
            ' can reach this Warning.
            If m_CommandTimeout = 0 Then
               Warning = New ValidationWarningClass
               Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
               Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
               Warning.ObjectType = "TDFL"
               Warning.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
               warnings.Add(Warning)
            End If
         Catch ex As Exception
         End Try

         ' Replacing Nothing with "" here lets the Trim below run, and it also leaves the stored
         ' value changed after validation.
         If m_WorkingDirectory Is Nothing Then m_WorkingDirectory = ""
         If m_WorkingDirectory.Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Working Directory is a required property"
            warnings.Add(Warning)
         End If

         If m_LoadFile.Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Load File is a required property"
            warnings.Add(Warning)
         End If

         If m_ControlFile.Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Control File is a required property"
            warnings.Add(Warning)
         End If

         If m_OutputLogFile.Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Output Log File is a required property"
            warnings.Add(Warning)
         End If

         ' The two delimiter checks are independent. "|" and "TAB" pass both; "" fails only the
         ' first; "||" fails only the second; two spaces fail both, because they trim to "" and
         ' also have length 2.
         If m_DelimiterChar.Trim = "" Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Delimiter Char is a required property"
            warnings.Add(Warning)
         End If

         If m_DelimiterChar.Length > 1 And (m_DelimiterChar <> "TAB") Then
            Warning = New ValidationWarningClass
            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
            Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
            Warning.ObjectType = "TDFL"
            Warning.Comment = "Delimiter Char must be a single character, or the word TAB"
            warnings.Add(Warning)
         End If

         ' Only InsertOnly needs a staging table. With ClearThenInsert an empty TempLoadTable is
         ' accepted.
         If m_Action = TDFLActions.InsertOnly Then
            If m_TempLoadTable Is Nothing Then m_TempLoadTable = ""
            If m_TempLoadTable.Trim = "" Then
               Warning = New ValidationWarningClass
               Warning.WarningType = ValidationWarningClass.WarningTypes.Error
               Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
               Warning.ObjectType = "TDFL"
               Warning.Comment = "Temp Load Table property is required when Action is set to InsertOnly"
               warnings.Add(Warning)
            End If
         End If

         Try
            ' AllNo starts True and clears on the first column with ShouldWrite set, so an empty
            ' ColumnLayout also leaves it True and raises this Error. When ColumnLayout is
            ' Nothing, the check is skipped.
            If IsOutput Then
               AllNo = True
               If Me.ColumnLayout IsNot Nothing Then
                  For Each fs In Me.ColumnLayout
                     If fs.ShouldWrite Then AllNo = False
                  Next

                  If AllNo Then
                     Warning = New ValidationWarningClass
                     Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                     Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
                     Warning.ObjectType = "TDFL"
                     Warning.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                     warnings.Add(Warning)
                  End If
               End If
            End If
         Catch ex As Exception
         End Try

         Try
            ' 0 and 0 mean the whole file and pass. Start 0 with End 500 gives only the
            ' Informational note that the start is taken as 1. Start 10 with End 0 is an Error.
            ' Both set, such as 10 and 500, passes without an ordering check.
            If m_RecordEndAt > 0 And m_RecordStartAt = 0 Then
               Warning = New ValidationWarningClass
               Warning.WarningType = ValidationWarningClass.WarningTypes.Informational
               Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
               Warning.ObjectType = "TDFL"
               Warning.Comment = "Record Start At defaulted to 1"
               warnings.Add(Warning)
            End If

            If m_RecordStartAt > 0 And m_RecordEndAt = 0 Then
               Warning = New ValidationWarningClass
               Warning.WarningType = ValidationWarningClass.WarningTypes.Error
               Warning.ObjectName = Me.Name & " (" & [Alias] & ")"
               Warning.ObjectType = "TDFL"
               Warning.Comment = "If using the Record Start At property, you must also supply a Record End At"
               warnings.Add(Warning)
            End If
         Catch ex As Exception
         End Try

         ' Callers must test for Nothing rather than for Count = 0.
         If warnings.Count = 0 Then warnings = Nothing
         Return warnings
      End Function

      ''' <summary>
      ''' Gives the enum member name, either "ClearThenInsert" or "InsertOnly".
      ''' </summary>
      Public Function GetActionAsString() As String
         Return m_Action.ToString
      End Function

      ''' <summary>
      ''' The list always holds exactly one entry, "DB2BULK".
      ''' </summary>
      Public Function GetCapableConversions() As ArrayList
         Dim al As New ArrayList

         al.Add("DB2BULK")

         Return al
      End Function

      ''' <summary>
      ''' Fills the ByRef arguments from the fields. sDataSource is always set to "" and the result
      ''' is always True.
      ''' </summary>
      Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
         sTblName = m_TableName
         sDataSource = ""
         sUser = m_UserName
         sPwd = m_Password
         sCatalog = m_Catalog
         sOtherParams = m_OtherConnectStringParams
         sServer = m_Server

         Return True
      End Function

      ''' <summary>
      ''' sDataSource is accepted but not stored. After the fields are set, the cached connect
      ''' string is rebuilt in ForCode form, and the result is always True.
      ''' </summary>
      Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
         m_TableName = sTblName
         m_UserName = sUser
         m_Password = sPwd
         m_Catalog = sCatalog
         m_OtherConnectStringParams = sOtherParams
         m_Server = sServer

         BuildConnectString()

         Return True
      End Function

      ''' <summary>
      ''' Builds "Data Source=" plus the server, always included even when empty, then appends User
      ''' ID, Password, Database and the extra parameters, each only if non-blank. For example,
      ''' server S, user U, an empty password, catalog D and extras X=1 give "Data Source=S;User
      ''' ID=U;Database=D;X=1". The result also replaces m_ConnectString.
      ''' </summary>
      Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
         Dim TotalConnectString As String = ""

         TotalConnectString &= "Data Source=" & m_Server

         If m_UserName IsNot Nothing Then
            If m_UserName.Trim <> "" Then TotalConnectString &= ";User ID=" & m_UserName
         End If

         If m_Password IsNot Nothing Then
            If m_Password.Trim <> "" Then TotalConnectString &= ";Password=" & m_Password
         End If

         If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then TotalConnectString &= ";Database=" & m_Catalog
         End If

         If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim <> "" Then
               If ct = ConnectStringTypes.ForCode Then ' code-specific characters are being used
                  Dim accParams As String
                  ' Doubling turns Mode="A" into Mode=""A"", so the result can sit inside a
                  ' double-quoted string literal; extras without quotes are appended unchanged.
                  If InStr(m_OtherConnectStringParams, """") > 0 Then
                     accParams = m_OtherConnectStringParams.Replace("""", """""")
                  Else
                     accParams = m_OtherConnectStringParams
                  End If

                  TotalConnectString &= ";" & accParams
               Else ' for internal used, for storage in XDF file
                  TotalConnectString &= ";" & m_OtherConnectStringParams
               End If
            End If
         End If

         m_ConnectString = TotalConnectString
         Return m_ConnectString
      End Function

      ''' <summary>
      ''' Refreshes m_ConnectString in its ForCode form; the connection-related setters call it to
      ''' keep that cache in step.
      ''' </summary>
      Public Function BuildConnectString() As String
         _BuildConnectString(ConnectStringTypes.ForCode)
         Return m_LoadFile
      End Function

      Public Function BuildConnectStringInternal() As String
         Return _BuildConnectString(ConnectStringTypes.ForInternal)
      End Function

      ''' <summary>
      ''' Same layout as _BuildConnectString, but the password is shown as one "*" per character
      ''' (for example "abc" becomes "***"), and the extra parameters are never quote-doubled. A
      ''' whitespace-only password is left out entirely, because inclusion is decided after Trim.
      ''' </summary>
      Public Function BuildViewableConnectString() As String
         Dim TotalConnectString As String = ""
         Dim v As Integer
         Dim pw As String = ""

         If m_Password IsNot Nothing Then
            If m_Password.Length > 0 Then
               For v = 0 To m_Password.Length - 1
                  pw &= "*"
               Next
            End If
         End If

         TotalConnectString &= "Data Source=" & m_Server

         If m_UserName IsNot Nothing Then
            If m_UserName.Trim <> "" Then TotalConnectString &= ";User ID=" & m_UserName
         End If

         If m_Password IsNot Nothing Then
            If m_Password.Trim <> "" Then TotalConnectString &= ";Password=" & pw
         End If

         If m_Catalog IsNot Nothing Then
            If Trim(m_Catalog) <> "" Then TotalConnectString &= ";Database=" & m_Catalog
         End If

         If m_OtherConnectStringParams IsNot Nothing Then
            If m_OtherConnectStringParams.Trim <> "" Then
               TotalConnectString &= ";" & m_OtherConnectStringParams
            End If
         End If

         m_ConnectString = TotalConnectString
         Return m_ConnectString
      End Function

      ''' <summary>
      ''' Passes True as the first argument to ShowProperties, where selection passes False. It is
      ''' also the fallback for double-click, and it assumes that Container and XDocument are both
      ''' set.
      ''' </summary>
      Private Sub TDFLCRObjectIcon_F4()
         Dim x As Integer = (Me.Container.Left + Me.Container.Width) / 3
         Dim y As Integer = (Me.Container.Top + Me.Container.Height) / 5

         Me.XDocument.ShowProperties(True, Me, Me.Name, x, y)
      End Sub

      ''' <summary>
      ''' Same placement arithmetic as the F4 handler, but with False as the first argument to
      ''' ShowProperties.
      ''' </summary>
      Private Sub TDFLCRObjectIcon_Selected()
         Dim x As Integer = (Me.Container.Left + Me.Container.Width) / 3
         Dim y As Integer = (Me.Container.Top + Me.Container.Height) / 5

         Me.XDocument.ShowProperties(False, Me, Me.Name, x, y)
      End Sub

      ''' <summary>
      ''' The document setting decides the outcome: either the column layout editor opens modally
      ''' with the user's current roles and is disposed once it closes, or the property grid is
      ''' shown as if F4 had been pressed.
      ''' </summary>
      Private Sub TDFLCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
         If Me.XDocument.DblClickObjectOpensColumnLayout Then
            Dim userRoles As ArrayList = Me.XDocument.CurrentRoles
            Dim fsf As New FileStructureForm(Me, userRoles)

            fsf.ShowDialog()
            fsf.Dispose()
            fsf = Nothing
         Else
            TDFLCRObjectIcon_F4()
         End If
      End Sub

      ''' <summary>
      ''' Produces redirection-style arguments from the two file names, quoting any name that
      ''' contains a space. The defaults give "&lt;flCmds.txt &gt;flLog.txt", while a control file
      ''' "my cmds.txt" gives "&lt;"my cmds.txt" &gt;flLog.txt". Null names are first replaced by
      ''' "".
      ''' </summary>
      Public Sub BuildCommandLineArgs()
         m_CommandLineArgs = ""

         If m_ControlFile Is Nothing Then m_ControlFile = ""
         If m_OutputLogFile Is Nothing Then m_OutputLogFile = ""

         Dim ControlFileString As String
         Dim LogFileString As String

         If InStr(m_ControlFile, " ") > 0 Then
            ControlFileString = """" + m_ControlFile + """"
         Else
            ControlFileString = m_ControlFile
         End If

         If InStr(m_OutputLogFile, " ") > 0 Then
            LogFileString = """" + m_OutputLogFile + """"
         Else
            LogFileString = m_OutputLogFile
         End If

         m_CommandLineArgs = "<" + ControlFileString + " >" + LogFileString
      End Sub

      ''' <summary>
      ''' Same shape as BuildCommandLineArgs, but "end" is prefixed to both names and the result is
      ''' returned instead of stored. The defaults give "&lt;endflCmds.txt &gt;endflLog.txt".
      ''' Because the prefix goes in front of the whole value, this relies on the names being bare
      ''' file names.
      ''' </summary>
      Public Function BuildENDLOADINGCommandLineArgs() As String
         Dim sCmdLine As String = ""

         If m_ControlFile Is Nothing Then m_ControlFile = ""
         If m_OutputLogFile Is Nothing Then m_OutputLogFile = ""

         Dim ControlFileString As String
         Dim LogFileString As String

         If InStr(m_ControlFile, " ") > 0 Then
            ControlFileString = """end" + m_ControlFile + """"
         Else
            ControlFileString = "end" + m_ControlFile
         End If

         If InStr(m_OutputLogFile, " ") > 0 Then
            LogFileString = """end" + m_OutputLogFile + """"
         Else
            LogFileString = "end" + m_OutputLogFile
         End If

         sCmdLine = "<" + ControlFileString + " >" + LogFileString

         Return sCmdLine
      End Function

      ''' <summary>
      ''' Every column in ColumnLayout contributes, whatever its ShouldWrite flag, using the
      ''' definition text each column produces for the "Teradata" type map. Columns A and B give
      ''' "CREATE TABLE T( defA, defB  );", and a Nothing layout gives "CREATE TABLE T(   );".
      ''' </summary>
      Public Function GenerateCreateTable(ByVal tbl As String) As String
         Dim sFullSQL As String
         Dim bFirst As Boolean = True
         Dim fs As CRFs.CRStructure.FileStructure
         Dim CommaHandler As String
         Dim sCRLF As String = " "

         Dim dbtm As New CRFs.CRStructure.DBTypeMappingFunctions

         sFullSQL = "CREATE TABLE " & tbl & "(" & sCRLF

         If ColumnLayout IsNot Nothing Then
            For Each fs In ColumnLayout
               If bFirst Then
                  bFirst = False
                  CommaHandler = ""
               Else
                  CommaHandler = "," & sCRLF
                  sFullSQL &= CommaHandler
               End If

               sFullSQL &= fs.GetCreateTableDefinition(dbtm.DBTypes.GetTypes("Teradata"))
            Next
         End If

         sFullSQL &= " " & sCRLF & ");"

         Return sFullSQL
      End Function

      ''' <summary>
      ''' Lists only the columns with ShouldWrite set, first as names and then as ":name"
      ''' placeholders. Columns ID and D, where D is DateTime, give "INSERT INTO T (ID, D)
      ''' VALUES(:ID, :D (date, format 'yyyy-mm-dd'));" followed by two spaces. ColumnLayout must
      ''' not be Nothing here.
      ''' </summary>
      Public Function BuildFastloadScriptINSERTStmt(ByVal tbl As String) As String
         Dim sFullSQL As String = ""
         Dim bFirst As Boolean = True
         Dim fs As CRFs.CRStructure.FileStructure
         Dim CommaHandler As String = ""
         Dim sCRLF As String = " "

         'build the "INSERT INTO <table>(col1, col2...
         sFullSQL = "INSERT INTO " & tbl & sCRLF

         For Each fs In ColumnLayout
            If fs.ShouldWrite Then
               If bFirst Then
                  bFirst = False
                  sFullSQL &= "("
               Else
                  CommaHandler = ", "
               End If

               sFullSQL &= CommaHandler & fs.ActualColumnName
            End If
         Next

         sFullSQL &= ")"

         bFirst = True
         CommaHandler = ""

         For Each fs In ColumnLayout
            If fs.ShouldWrite Then
               If bFirst Then
                  bFirst = False
                  sFullSQL &= " VALUES("
               Else
                  CommaHandler = ", "
               End If

               ' Only a Datatype of exactly "DateTime" gets the format clause, and the clause uses
               ' TeradataDateFormat verbatim.
               If fs.Datatype = "DateTime" Then
                  sFullSQL &= CommaHandler & ":" & fs.ActualColumnName & " (date, format '" & m_TeradataDateFormat & "')"
               Else
                  sFullSQL &= CommaHandler & ":" & fs.ActualColumnName
               End If

            End If
         Next

         sFullSQL &= ");"


         Return sFullSQL & sCRLF & sCRLF
      End Function

      ''' <summary>
      ''' Copies the staged rows into the real table for the InsertOnly action, using the same
      ''' ShouldWrite filter on both sides. For example, target F, staging table F_BISFL and columns
      ''' A and B give "INSERT INTO F (A, B) SELECT A, B FROM F_BISFL" followed by two spaces.
      ''' </summary>
      Public Function BuildFastloadAPPENDSQLStmt() As String
         Dim sFullSQL As String = ""
         Dim bFirst As Boolean = True
         Dim fs As CRFs.CRStructure.FileStructure
         Dim CommaHandler As String = ""
         Dim sCRLF As String = " "

         'build the "INSERT INTO <table>(col1, col2...
         sFullSQL = "INSERT INTO " & m_TableName & sCRLF

         For Each fs In ColumnLayout
            If fs.ShouldWrite Then
               If bFirst Then
                  bFirst = False
                  sFullSQL &= "("
               Else
                  CommaHandler = ", "
               End If

               sFullSQL &= CommaHandler & fs.ActualColumnName
            End If
         Next

         sFullSQL &= ")"

         sFullSQL &= " SELECT "
         bFirst = True
         CommaHandler = ""

         For Each fs In ColumnLayout
            If fs.ShouldWrite Then
               If bFirst Then
                  bFirst = False
               Else
                  CommaHandler = ", "
               End If

               sFullSQL &= CommaHandler & fs.ActualColumnName
            End If
         Next

         sFullSQL &= " FROM " & m_TempLoadTable


         Return sFullSQL & sCRLF & sCRLF
      End Function

      ''' <summary>
      ''' Unlike the INSERT builders, this includes every column in ColumnLayout, and each is
      ''' declared as VARCHAR, separated by ", ". Two columns give "ID     (VARCHAR(5)), AMT
      ''' (VARCHAR(12))" plus a trailing space.
      ''' </summary>
      Public Function BuildInputTextFileDefinition() As String
         Dim sFullSQL As String = ""
         Dim bFirst As Boolean = True
         Dim fs As CRFs.CRStructure.FileStructure
         Dim CommaHandler As String = ""
         Dim sCRLF As String = " "
         Dim iLen As Integer

         For Each fs In ColumnLayout

            If bFirst Then
               bFirst = False
            Else
               CommaHandler = ", " & sCRLF
            End If

            ' Size and decimals are added together, so a column with ColumnSize 10 and ColumnDecs
            ' 2 is declared VARCHAR(12).
            iLen = fs.ColumnSize + fs.ColumnDecs
            sFullSQL &= CommaHandler & fs.ActualColumnName & "     (VARCHAR(" & iLen.ToString & "))"
         Next

         Return sFullSQL & sCRLF
      End Function

      <XmlIgnore(), Browsable(False)> Public ReadOnly Property Connection() As SmartConnection
         Get
            Return Me.MyConnection
         End Get
      End Property

      ''' <summary>
      ''' Hidden from the property grid and excluded from XML by its attribute; it persists only
      ''' through the mirror's copy of m_ServerWaitTime.
      ''' </summary>
      <XmlIgnore(), Browsable(False)> Public Property WaitTime() As Integer
         Get
            Return Me.m_ServerWaitTime
         End Get
         Set(ByVal value As Integer)
            Me.m_ServerWaitTime = value
         End Set
      End Property

      ''' <summary>
      ''' Changing the extras rebuilds the cached connect string right away, so ConnectString and
      ''' TDDNConnectString reflect the change on their next read.
      ''' </summary>
      <Description("Other Connect String Parameters, see help file for additional Teradata-specific options"), XmlIgnore(), Category("Connection Settings")> Public Property ConnectStringOtherParams() As String
         Get
            Return Me.m_OtherConnectStringParams
         End Get
         Set(ByVal value As String)
            m_OtherConnectStringParams = value
            BuildConnectString()
            SetDocChanged(True)
         End Set
      End Property

      ''' <summary>
      ''' Stores m_DNSName, which the mirror does not carry, then rebuilds the connect string and
      ''' marks the document changed.
      ''' </summary>
      <Browsable(False), XmlIgnore(), Category("Data Settings")> Public Property DataProvider() As String
         Get
            Return Me.m_DNSName
         End Get
         Set(ByVal value As String)
            Me.m_DNSName = value
            BuildConnectString()
            SetDocChanged(True)
         End Set
      End Property

      <XmlIgnore(), Description("Max seconds to wait for a command to complete"), Category("Connection Settings")> Public Property CommandTimeout() As Integer
         Get
            Return m_CommandTimeout
         End Get
         Set(ByVal Value As Integer)
            ' Negative input is stored as 0, which ValidateObject then flags as a Warning.
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
         End Set
      End Property

      <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), Category("SQL"), XmlIgnore(), Editor(GetType(UITypePreDMLEditor), GetType(UITypeEditor))> Public Property PreDML() As String
         Get
            Return m_PreDML
         End Get
         Set(ByVal Value As String)
            m_PreDML = Value
            SetDocChanged(True)
         End Set
      End Property

      <Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), Category("SQL"), XmlIgnore(), Editor(GetType(UITypePostDMLEditor), GetType(UITypeEditor))> Public Property PostDML() As String
         Get
            Return m_PostDML
         End Get
         Set(ByVal value As String)
            m_PostDML = value
            SetDocChanged(True)
         End Set
      End Property

      <Browsable(False), XmlIgnore(), Category("Data Settings")> Public Property PreTransactionSQL() As String
         Get
            Return m_PreTransactionSQL
         End Get
         Set(ByVal value As String)
            m_PreTransactionSQL = value
            SetDocChanged(True)
         End Set
      End Property

      <Browsable(False), XmlIgnore(), Category("Data Settings")> Public Property PostTransactionSQL() As String
         Get
            Return m_PostTransactionSQL
         End Get
         Set(ByVal value As String)
            m_PostTransactionSQL = value
            SetDocChanged(True)
         End Set
      End Property

      <Description("Action to take if PreDML Statement fails"), Category("SQL"), XmlIgnore()> Public Property OnPreDMLFailure() As TDFLPrePostActions
         Get
            Return m_OnPreDMLFailure
         End Get
         Set(ByVal value As TDFLPrePostActions)
            m_OnPreDMLFailure = value
            SetDocChanged(True)
         End Set
      End Property

      <Description("Action to take if PostDML Statement fails"), Category("SQL"), XmlIgnore()> Public Property OnPostDMLFailure() As TDFLPrePostActions
         Get
            Return m_OnPostDMLFailure
         End Get
         Set(ByVal value As TDFLPrePostActions)
            m_OnPostDMLFailure = value
            SetDocChanged(True)
         End Set
      End Property

      ''' <summary>
      ''' The getter turns a Nothing value into "", so callers never receive Nothing.
      ''' </summary>
      <Description("Create table statement: used to pre-create an output table prior to running the job"), XmlIgnore(), Editor(GetType(UITypeCreateTableEditor), GetType(UITypeEditor)), Category("SQL")> Public Property CreateTable() As String
         Get
            If m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
            Return m_CreateTableSQL
         End Get
         Set(ByVal value As String)
            m_CreateTableSQL = value
            SetDocChanged(True)
         End Set
      End Property

      <XmlIgnore(), Browsable(False)> Public Property DropTable() As Boolean
         Get
            Return m_DropTable
         End Get
         Set(ByVal value As Boolean)
            m_DropTable = value
            SetDocChanged(True)
         End Set
      End Property

      <Browsable(False), XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
         Get
            ' With DropTable True and TableName Sales this gives "DROP TABLE Sales"; otherwise it
            ' returns "".
            If m_DropTable Then Return "DROP TABLE " & m_TableName
            Return ""
         End Get
      End Property

      ''' <summary>
      ''' Only the user name is stored here; every change rebuilds the cached connect string and
      ''' marks the document changed.
      ''' </summary>
      <Description("Username and Password used to connect to the data source"), XmlIgnore(), Category("Connection Settings"), Editor(GetType(UITypeUserPassEditor), GetType(UITypeEditor))> Public Property SignOn() As String
         Get
            Return Me.m_UserName
         End Get
         Set(ByVal Value As String)
            m_UserName = Value
            BuildConnectString()
            SetDocChanged(True)
         End Set
      End Property

      ''' <summary>
      ''' Hidden from the grid; the grid shows the password only in masked form, through the
      ''' ConnectString property.
      ''' </summary>
      <XmlIgnore(), Browsable(False)> Public Property Password() As String
         Get
            Return Me.m_Password
         End Get
         Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
         End Set
      End Property

      <XmlIgnore(), Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor)), Category("Data Settings"), Description("Database Table name")> Public Property TableName() As String
         Get
            Return Me.m_TableName
         End Get
         Set(ByVal Value As String)
            ' Besides storing the name, this fills in dependent names. If the Action is InsertOnly
            ' and no temp table is set, TableName Sales gives Sales_BISFL. The error tables become
            ' Sales_ET1 and Sales_ET2 only while they still hold their placeholder defaults, so
            ' later renames leave derived or user-set names alone. Setting Action afterwards
            ' derives nothing.
            Me.m_TableName = Value
            If m_TempLoadTable Is Nothing Then m_TempLoadTable = ""
            If m_Action = TDFLActions.InsertOnly And m_TempLoadTable.Trim = "" Then m_TempLoadTable = m_TableName & "_BISFL"
            If m_ErrorTable1 = "ErrorTable1" Then m_ErrorTable1 = m_TableName.Trim & "_ET1"
            If m_ErrorTable2 = "ErrorTable2" Then m_ErrorTable2 = m_TableName.Trim & "_ET2"
            SetDocChanged(True)
         End Set
      End Property

      <Description("For Append operations, this is the tablename that the data will be loaded into.  Once the data has been loaded it will be copied into the final destination table via a INSERT INTO ... SELECT FROM statement"), Category("Data Settings"), Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor)), XmlIgnore()> Public Property TempLoadTableName() As String
         Get
            Return m_TempLoadTable
         End Get
         Set(ByVal value As String)
            m_TempLoadTable = value
            SetDocChanged(True)
         End Set
      End Property

      <Description("Database Server name"), Category("Connection Settings"), XmlIgnore()> Public Property Server() As String
         Get
            Return Me.m_Server
         End Get
         Set(ByVal Value As String)
            Me.m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
         End Set
      End Property

      <XmlIgnore(), Category("Connection Settings"), Description("Database if applicable")> Public Property Database() As String
         Get
            Return Me.m_Catalog
         End Get
         Set(ByVal Value As String)
            Me.m_Catalog = Value
            BuildConnectString()
            SetDocChanged(True)
         End Set
      End Property

      <Category("Fastload Settings"), Description("ClearThenInsert will automatically clear out the destination table, then Fastload the data.  InsertOnly will FastLoad the data into a temporary load table (TempLoadTableName), then insert the records into the output table via a INSERT INTO...SELECT FROM statement"), XmlIgnore()> Public Property Action() As TDFLActions
         Get
            Return Me.m_Action
         End Get
         Set(ByVal Value As TDFLActions)
            m_Action = Value
            SetDocChanged(True)
         End Set
      End Property

      ''' <summary>
      ''' Read-only and always masked; reading it also replaces m_ConnectString with the masked
      ''' form.
      ''' </summary>
      <Description("Connect String used for this Data Object"), XmlIgnore(), Category("Connection Settings")> Public ReadOnly Property ConnectString() As String
         Get
            Return BuildViewableConnectString()
         End Get
      End Property

      ''' <summary>
      ''' Rebuilds the ForCode form first, so the value returned is unmasked and has its quotes
      ''' doubled.
      ''' </summary>
      <XmlIgnore(), Browsable(False)> Public ReadOnly Property TDDNConnectString() As String
         Get
            BuildConnectString()
            Return Me.m_ConnectString
         End Get
      End Property

      <XmlIgnore(), Browsable(False)> Public Property DateTimeFormat() As String
         Get
            Return Me.m_DateTimeFormat
         End Get
         Set(ByVal value As String)
            Me.m_DateTimeFormat = value
            SetDocChanged(True)
         End Set
      End Property

      <Category("Fastload Settings"), Description("VB.NET date format specifier for incoming DateTime type columns.  If a value is given, all DateTime type data will automatically be formatted before being written."), Editor(GetType(UITypeDateFormatBuilder), GetType(UITypeEditor)), XmlIgnore()> Public Property VBNetDateFormat() As String
         Get
            Return Me.m_VBNetDateFormat
         End Get
         Set(ByVal value As String)
            ' Also copies the value into DateTimeFormat, so the two stay equal when set from the
            ' grid. In .NET patterns MM means month and mm means minutes, so this value and
            ' TeradataDateFormat cannot be swapped.
            m_VBNetDateFormat = value
            m_DateTimeFormat = Me.m_VBNetDateFormat
            SetDocChanged(True)
         End Set
      End Property

      <Category("Fastload Settings"), Description("Teradata Fastload date format specifier.  If a value is given, the Fastload operation will expect all Dates to be formatted based on the format specifier entered.  To be used in conjunction with the VBNetDateFormat property."), XmlIgnore()> Public Property TeradataDateFormat() As String
         Get
            Return Me.m_TeradataDateFormat
         End Get
         Set(ByVal value As String)
            ' Placed verbatim inside the format clause that BuildFastloadScriptINSERTStmt
            ' generates for DateTime columns.
            m_TeradataDateFormat = value
            SetDocChanged(True)
         End Set
      End Property

      <XmlIgnore(), Browsable(False)> Public Property UseStoredProcedures() As Boolean
         Get
            ' Always reports False, and the setter discards whatever it is given.
            Return False
         End Get
         Set(ByVal value As Boolean)
         End Set
      End Property

      <XmlIgnore(), Browsable(False)> Public Property Command() As String
         Get
            Return Me.m_Command
         End Get
         Set(ByVal Value As String)
            Me.m_Command = Value
         End Set
      End Property
      <XmlIgnore(), Browsable(False)> Public Property CommandLineArgs() As String
         Get
            Return Me.m_CommandLineArgs
         End Get
         Set(ByVal Value As String)
            Me.m_CommandLineArgs = Value
         End Set
      End Property

      ''' <summary>
      ''' The setter does no checking; ValidateObject enforces a single character or "TAB".
      ''' </summary>
      <Description("Load file column delimiter character.  Enter a single character, or the word: TAB"), Category("Fastload Settings"), XmlIgnore()> Public Property DelimiterChar() As String
         Get
            Return Me.m_DelimiterChar
         End Get
         Set(ByVal Value As String)
            Me.m_DelimiterChar = Value
         End Set
      End Property

      ''' <summary>
      ''' Kept as text, unlike the other numeric loader settings, with a default of "4".
      ''' </summary>
      <Category("Fastload Settings"), Description("The SESSIONS command specifies how many FastLoad sessions will be logged on when you enter a LOGON command and, optionally, the minimum number of sessions required to run the job."), XmlIgnore()> Public Property Sessions() As String
         Get
            Return Me.m_Sessions
         End Get
         Set(ByVal Value As String)
            Me.m_Sessions = Value
         End Set
      End Property

      <Description("The ERRLIMIT command limits the number of records that can be rejected while inserting data into the FastLoad table."), Category("Fastload Settings"), XmlIgnore()> Public Property ErrorLimit() As Integer
         Get
            Return Me.m_ErrorLimit
         End Get
         Set(ByVal Value As Integer)
            Me.m_ErrorLimit = Value
         End Set
      End Property

      <Category("Fastload Settings"), Description("The SLEEP command specifies the number of minutes that the FastLoad utility pauses before retrying a logon"), XmlIgnore()> Public Property Sleep() As Integer
         Get
            Return Me.m_Sleep
         End Get
         Set(ByVal Value As Integer)
            Me.m_Sleep = Value
         End Set
      End Property

      <Category("Fastload Settings"), Description("The TENACITY command specifies the number of hours that the FastLoad utility continues trying to log on when the maximum number of load operations are already running on the Teradata Database."), XmlIgnore()> Public Property Tenacity() As Integer
         Get
            Return Me.m_Tenacity
         End Get
         Set(ByVal Value As Integer)
            Me.m_Tenacity = Value
         End Set
      End Property

      <Description("The OS command submits an operating system command to your client environment during a FastLoad session."), Category("Fastload Settings"), XmlIgnore()> Public Property PreRunOSCommand() As String
         Get
            Return Me.m_PreRunOSCommand
         End Get
         Set(ByVal Value As String)
            Me.m_PreRunOSCommand = Value
         End Set
      End Property

      <Description("The OS command submits an operating system command to your client environment during a FastLoad session."), Category("Fastload Settings"), XmlIgnore()> Public Property PostRunOSCommand() As String
         Get
            Return Me.m_PostRunOSCommand
         End Get
         Set(ByVal Value As String)
            Me.m_PostRunOSCommand = Value
         End Set
      End Property

      <Category("Fastload Settings"), NotifyParentProperty(True), Description("The full path and file name of the load file.  This file is automatically generated and contains the raw data to be Fastloaded into Teradata."), XmlIgnore(), Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor)), RefreshProperties(RefreshProperties.Repaint)> Public Property LoadFile() As String
         Get
            Return Me.m_LoadFile
         End Get
         Set(ByVal Value As String)
            ' The load file is not part of the redirection arguments, so, unlike ControlFile and
            ' OutputLogFile, this setter does not rebuild them.
            Me.m_LoadFile = Value
         End Set
      End Property

      <Description("FastLoad control file (filename only).  This file is automatically generated and contains all of the Fastload commands necessary to run this job."), Category("Fastload Settings"), XmlIgnore(), Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor)), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property ControlFile() As String
         Get
            Return Me.m_ControlFile
         End Get
         Set(ByVal Value As String)
            ' Rebuilding here keeps CommandLineArgs matched to the new control file name.
            Me.m_ControlFile = Value
            BuildCommandLineArgs()
         End Set
      End Property

      <Description("FastLoad output log file (filename only).  This file is automatically generated and will contain the output log information from Fastload"), Category("Fastload Settings"), XmlIgnore(), Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor)), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property OutputLogFile() As String
         Get
            Return Me.m_OutputLogFile
         End Get
         Set(ByVal Value As String)
            Me.m_OutputLogFile = Value
            ' Rebuilding here keeps CommandLineArgs matched to the new log file name.
            BuildCommandLineArgs()
         End Set
      End Property

      <Description("Working directory where the control file and log files will be generated, and where Fastload will be run from."), Category("Fastload Settings"), Editor(GetType(UITypeSelectPathEditor), GetType(UITypeEditor)), RefreshProperties(RefreshProperties.Repaint), NotifyParentProperty(True), XmlIgnore()> Public Property WorkingDirectory() As String
         Get
            Return Me.m_WorkingDirectory
         End Get
         Set(ByVal Value As String)
            Me.m_WorkingDirectory = Value
            ' Appends a trailing backslash when one is missing, so a value of C:\work is stored as
            ' C:\work\. Nothing and "" pass through unchanged.
            If m_WorkingDirectory <> "" AndAlso m_WorkingDirectory(m_WorkingDirectory.Length - 1) <> "\" Then m_WorkingDirectory &= "\"
         End Set
      End Property

      <Category("Fastload Settings"), Description("Start loading data from the load file at record.  Set to 0 (zero) for all"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property RecordStartAt() As Integer
         Get
            Return Me.m_RecordStartAt
         End Get
         Set(ByVal Value As Integer)
            ' No range check here; ValidateObject judges the start and end values as a pair.
            Me.m_RecordStartAt = Value
         End Set
      End Property

      <Category("Fastload Settings"), Description("Stop loading data from the load file at record. Set to 0 (zero) for all"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property RecordEndAt() As Integer
         Get
            Return Me.m_RecordEndAt
         End Get
         Set(ByVal Value As Integer)
            Me.m_RecordEndAt = Value
         End Set
      End Property

      <Description("Error table where Fastload errors records are created"), Category("Fastload Settings"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property ErrorTable1() As String
         Get
            Return Me.m_ErrorTable1
         End Get
         Set(ByVal Value As String)
            ' Any value other than "ErrorTable1" stops the TableName setter from replacing it.
            Me.m_ErrorTable1 = Value
         End Set
      End Property

      <Description("Error table where Fastload bad records are inserted"), Category("Fastload Settings"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property ErrorTable2() As String
         Get
            Return Me.m_ErrorTable2
         End Get
         Set(ByVal Value As String)
            ' Any value other than "ErrorTable2" stops the TableName setter from replacing it.
            Me.m_ErrorTable2 = Value
         End Set
      End Property

      <Description("Checkpoint in the log file at every 'x' number of records"), Category("Fastload Settings"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property Checkpoint() As Integer
         Get
            Return Me.m_Checkpoint
         End Get
         Set(ByVal Value As Integer)
            ' Stored as given with no check; the default is 100000.
            Me.m_Checkpoint = Value
         End Set
      End Property

      <Description("Enable or Disable data encryption while sending data to Teradata"), Category("Fastload Settings"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property DataEncryption() As TDFLDataEncryption
         Get
            Return Me.m_DataEncryption
         End Get
         Set(ByVal Value As TDFLDataEncryption)
            Me.m_DataEncryption = Value
         End Set
      End Property

      <Description("Enable or Disable the ability to manually restart a load.  If OFF, the END LOADING command will be automatically submitted in the event of an error, otherwise the load is left in a Paused state, keeping a lock on the fastload table"), Category("Fastload Settings"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> Public Property SupportRestarting() As TDFLSupportRestarting
         Get
            Return Me.m_SupportRestarting
         End Get
         Set(ByVal Value As TDFLSupportRestarting)
            ' Stored as given; this class only keeps the value and copies it through the mirror.
            Me.m_SupportRestarting = Value
         End Set
      End Property

      <XmlIgnore(), Browsable(False)> Public Property TempLoadTableCreateStmt() As String
         Get
            Return m_TempLoadTableCreateStmt
         End Get
         Set(ByVal value As String)
            ' This class never reads it; it is only stored and carried through the mirror.
            m_TempLoadTableCreateStmt = value
         End Set
      End Property

      <XmlIgnore(), Browsable(False)> Public Property DEFINELayout() As String
         Get
            Return m_DEFINELayout
         End Get
         Set(ByVal value As String)
            ' This class never reads it; it is only stored and carried through the mirror.
            m_DEFINELayout = value
         End Set
      End Property

      <XmlIgnore(), Browsable(False)> Public Property SCRIPTInsertStmt() As String
         Get
            Return m_SCRIPTInsertStmt
         End Get
         Set(ByVal value As String)
            ' Kept apart from BuildFastloadScriptINSERTStmt, which neither reads nor writes it; it
            ' is only stored and carried through the mirror.
            m_SCRIPTInsertStmt = value
         End Set
      End Property

   End Class
End Namespace
