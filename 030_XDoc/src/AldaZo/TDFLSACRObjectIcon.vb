' Holds the settings for one bulk-load step on a document canvas (connection parts, target and
' temporary table names, error tables, file names and run timing) and turns them into the text a
' load job needs. That text covers connect strings, a command-line redirection of the control and
' log files, CREATE TABLE, INSERT and INSERT...SELECT statements, and an input-file column
' definition built from ColumnLayout. Every property declared here carries XmlIgnore, so persisted
' state travels through the public xmlTDFLSACRObject mirror. SyncronizeSerializedMembers copies
' the private fields into that mirror before saving or cloning, and InitializeSerializedMembers
' copies them back afterwards. Setters for connection parts rebuild m_ConnectString and flag the
' owning XDocument as changed. ValidateObject reports missing or inconsistent settings as a list
' of warnings and errors.
Option Strict On
Option Explicit On

Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel
Imports System.Drawing.Design
Imports XDoc.AldaZo

Namespace AldaZo
    ''' <summary>
    ''' A canvas icon for a bulk-load step. It supports both binary serialization, through
    ''' ISerializable, and XML serialization, through the xmlTDFLSACRObject mirror. In both cases
    ''' the private m_ fields must be synchronized with the mirror around the save or load, because
    ''' the fields themselves are never written directly.
    ''' </summary>
    <Serializable()> _
    Public Class TDFLSACRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' Selects how _BuildConnectString treats the free-form extra parameters. ForCode doubles
        ''' every double-quote character in them; ForInternal appends them unchanged.
        ''' </summary>
        Public Enum ConnectStringTypes
            ForCode
            ForInternal
        End Enum
        ''' <summary>
        ''' Load strategy chosen through the Action property. ClearThenInsert clears the destination
        ''' and loads it directly. InsertOnly loads into TempLoadTableName and then copies the rows
        ''' across with the statement from BuildFastloadAPPENDSQLStmt. ValidateObject and the
        ''' TableName setter both branch on InsertOnly.
        ''' </summary>
        Public Enum TDFLSAActions
            ClearThenInsert = 0
            InsertOnly = 1
        End Enum
        ''' <summary>
        ''' What the job does when the PreDML or PostDML statement fails. Initialize sets both to
        ''' AbortJob.
        ''' </summary>
        Public Enum TDFLSAPrePostActions
            AbortJob = 0
            ContinueOn = 1
        End Enum

        ''' <summary>
        ''' When the step runs relative to the job. Its name, as text, is passed to the
        ''' execution-order uniqueness check in the ExecutionOrder setter, so orders are compared
        ''' within one runtime group.
        ''' </summary>
        Public Enum TDFLSARuntimes
            BeforeJob
            AfterJob
            WithinSequence
        End Enum

        ''' <summary>
        ''' Connection handed in by the owner through the first constructor or SetExternalMembers.
        ''' It is XmlIgnore and the parameterless constructor sets it to Nothing, so an
        ''' XML-deserialized or cloned object has no connection until SetExternalMembers runs.
        ''' </summary>
        <XmlIgnore()> Public MyConnection As PelreTo.PririRia.SmartConnection
        ''' <summary>
        ''' Server wait time passed in by the owner. It is not shown in the property grid but is
        ''' carried through the XML mirror.
        ''' </summary>
        Private m_ServerWaitTime As Integer
        Private m_UserName As String
        Private m_Password As String
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_DNSName As String
        Private m_Catalog As String
        Private m_Server As String
        Private m_Action As TDFLSAActions
        Private m_ConnectString As String
        Private m_OtherConnectStringParams As String
        ''' <summary>
        ''' Statements run before and after the step. UpdateDMLExists derives the base DMLExists
        ''' flag from whether either one is non-blank.
        ''' </summary>
        Private m_PreDML, m_PostDML As String
        Private m_OnPreDMLFailure As TDFLSAPrePostActions
        Private m_OnPostDMLFailure As TDFLSAPrePostActions
        ''' <summary>
        ''' Two date formats are kept apart. m_DateTimeFormat uses .NET format syntax, where MM is
        ''' the month. m_TeradataDateFormat is embedded verbatim in the generated INSERT for
        ''' DateTime columns, where the target uses lowercase mm.
        ''' </summary>
        Private m_DateTimeFormat As String
        Private m_CommandTimeout As Integer
        Private m_PreTransactionSQL As String
        Private m_PostTransactionSQL As String
        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean

        'Teradata FastLoad properties:
        Private m_DelimiterChar As String
        ''' <summary>
        ''' Kept as a string rather than a number; it is copied as text to and from the mirror and
        ''' nothing in this class parses it.
        ''' </summary>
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
        ''' <summary>
        ''' Record range for the load. ValidateObject treats 0 as unset: only an end gives an
        ''' informational message, and only a start gives an error.
        ''' </summary>
        Private m_RecordStartAt As Integer
        Private m_RecordEndAt As Integer
        ''' <summary>
        ''' Initialize sets these to placeholder names. The TableName setter replaces a placeholder
        ''' with a name derived from the table only while it still equals the placeholder exactly.
        ''' </summary>
        Private m_ErrorTable1 As String
        Private m_ErrorTable2 As String
        Private m_Checkpoint As Integer
        Private m_DataEncryption As TDFLSADataEncryption
        Private m_SupportRestarting As TDFLSASupportRestarting
        ''' <summary>
        ''' The executable name, defaulting to fastload.exe, and its argument string.
        ''' BuildCommandLineArgs rebuilds the argument string whenever ControlFile or OutputLogFile
        ''' is set.
        ''' </summary>
        Private m_Command As String
        Private m_CommandLineArgs As String
        ''' <summary>
        ''' Staging table for InsertOnly loads. The TableName setter may fill it in, and
        ''' ValidateObject requires it when Action is InsertOnly.
        ''' </summary>
        Private m_TempLoadTable As String
        Private m_TempLoadTableCreateStmt As String
        Private m_DEFINELayout As String
        Private m_SCRIPTInsertStmt As String
        Private m_TeradataDateFormat As String
        Private m_RunTime As TDFLSARuntimes
        Private m_ExecutionOrder As Integer

        ''' <summary>
        ''' Serializable mirror of every private field listed in SyncronizeSerializedMembers. It is
        ''' the only carrier of this object's own settings across XML serialization and Clone, so it
        ''' must be synchronized before writing and read back after reading.
        ''' </summary>
        Public xmlTDFLSACRObject As xmlTDFLSACRObjectIcon

        ''' <summary>
        ''' Constructor used when placing the icon on a document. The base call attaches it to the
        ''' document and container, then the connection and wait time are stored before Initialize
        ''' sets defaults and wires the F4 and selection handlers.
        ''' </summary>
        Public Sub New( _
            ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, _
            ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs to rebuild the object in Clone. It
        ''' runs Initialize, so every field starts at its default until InitializeSerializedMembers
        ''' overwrites them from the mirror.
        ''' </summary>
        Public Sub New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
        End Sub

#Region " Serialization "

        ' The special constructor is used to deserialize values. 
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Binary deserialization constructor. It does not call Initialize, so no defaults are
            ' set and no event handlers are attached here. Each mirror is read in its own Try, so
            ' a missing or unreadable entry leaves that mirror as Nothing without stopping the
            ' other read. The caller must still run InitializeSerializedMembers to move the values
            ' into the fields.
            Try
                xmlTDFLSACRObject = New xmlTDFLSACRObjectIcon()
                xmlTDFLSACRObject = CType(info.GetValue("xmlTDFLSACRObject", GetType(xmlTDFLSACRObjectIcon)), xmlTDFLSACRObjectIcon)
            Catch ex As Exception
                xmlTDFLSACRObject = Nothing
            End Try
            ' The base class mirror is restored independently of the one above, so either can
            ' survive when the other fails.
            Try
                xmlCRObjectIconObject = New xmlCRObjectIcon()
                xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
            Catch ex As Exception
                xmlCRObjectIconObject = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Writes this class's mirror under the same key the deserialization constructor reads,
        ''' then lets the base Serialize add its own data to the same info. The mirror is written as
        ''' it stands, so SyncronizeSerializedMembers must have run beforehand for current field
        ''' values to be saved.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlTDFLSACRObject", xmlTDFLSACRObject)
            Serialize(info, context)
        End Sub

#End Region

        ''' <summary>
        ''' Deep copy made by an XML round trip through a MemoryStream. Every property is XmlIgnore,
        ''' so the state travels only in the public mirror fields. That is why the fields are pushed
        ''' into the mirror first and the clone pulls them back out afterwards. The clone is built
        ''' by the parameterless constructor, so it has defaults, wired handlers and no connection.
        ''' </summary>
        Public Function Clone() As TDFLSACRObjectIcon
            Dim serializer As XmlSerializer
            Dim oClonedObject As TDFLSACRObjectIcon

            Try
                serializer = New XmlSerializer(GetType(TDFLSACRObjectIcon))
                Dim oStream As MemoryStream = New MemoryStream()

                ' Must precede Serialize; without it the clone would receive whatever the mirror
                ' held at the last sync rather than the current settings.
                SyncronizeSerializedMembers()

                serializer.Serialize(oStream, Me)
                oStream.Seek(0, SeekOrigin.Begin)
                oClonedObject = CType(serializer.Deserialize(oStream), TDFLSACRObjectIcon)

                ' Moves the deserialized mirror values into the clone's private fields. Skipping
                ' this leaves the clone with Initialize defaults.
                oClonedObject.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try

            Return oClonedObject

        End Function

        ''' <summary>
        ''' Resets only the pre/post statements and the action to their defaults. Every other
        ''' setting is left as it is.
        ''' </summary>
        Public Sub InitCacheProperties()
            m_PreDML = ""
            m_PostDML = ""
            m_Action = TDFLSAActions.ClearThenInsert
        End Sub

        ''' <summary>
        ''' Sets the defaults shared by both normal constructors and creates a fresh XML mirror.
        ''' Text fields start as empty strings rather than Nothing, which the later Trim calls in
        ''' ValidateObject rely on. It also attaches the F4 and selection handlers, so each call
        ''' adds another subscription.
        ''' </summary>
        Private Sub Initialize()

            'Global vars
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""
            m_Action = TDFLSAActions.ClearThenInsert
            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = TDFLSAPrePostActions.AbortJob
            m_OnPostDMLFailure = TDFLSAPrePostActions.AbortJob
            ' MM is the .NET month token; the lowercase form on the next line is the load-side
            ' format written into generated scripts.
            m_DateTimeFormat = "yyyy-MM-dd"
            m_TeradataDateFormat = "yyyy-mm-dd"
            m_CommandTimeout = 7200
            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_CreateTableSQL = ""
            m_DropTable = False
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
            ' Default control and log file names. They are bare file names, which
            ' BuildENDLOADINGCommandLineArgs relies on when it prefixes them with "end".
            m_ControlFile = "flCmds.txt"
            m_OutputLogFile = "flLog.txt"
            m_WorkingDirectory = ""
            m_RecordStartAt = 0
            m_RecordEndAt = 0
            ' Placeholder names that the TableName setter recognises and replaces with
            ' table-derived names.
            m_ErrorTable1 = "ErrorTable1"
            m_ErrorTable2 = "ErrorTable2"
            m_Checkpoint = 100000
            m_DataEncryption = TDFLSADataEncryption.OFF
            m_SupportRestarting = TDFLSASupportRestarting.OFF
            m_TempLoadTableCreateStmt = ""
            m_DEFINELayout = ""
            m_SCRIPTInsertStmt = ""

            'Fastload
            m_Command = "fastload.exe"
            m_CommandLineArgs = ""

            'Execute
            m_RunTime = TDFLSARuntimes.AfterJob
            m_ExecutionOrder = 0

            'Instantiate XML object
            xmlTDFLSACRObject = New xmlTDFLSACRObjectIcon

            'Default F4 behavior
            AddHandler CRObjectF4, AddressOf TDFLSACRObjectIcon_F4
            ' This handler and the F4 handler above both open the property grid for this object,
            ' at a position derived from the container's bounds.
            AddHandler CRObjectSelected, AddressOf TDFLSACRObjectIcon_Selected

        End Sub

        ''' <summary>
        ''' Marks the owning document as modified. It does nothing while the object is not yet
        ''' attached to an XDocument.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Me.XDocument Is Nothing = False Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        ''' <summary>
        ''' Runs when the base raises FileStructureChange, that is, after the column layout changes.
        ''' It flags the document as changed and refreshes the property grid. Any exception from
        ''' positioning or showing the grid is swallowed, so a layout edit is never interrupted by
        ''' the refresh.
        ''' </summary>
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
            Me.SetDocChanged(True)
            Try
                If Me.Container Is Nothing = False Then
                    ' The grid position is a fraction of the container's far edges. For example,
                    ' Left 300 and Width 600 give x = 900 / 3 = 300, and Top 100 and Height 400
                    ' give y = 500 / 5 = 100. The floating-point quotient is rounded to Integer by
                    ' CType.
                    Dim xAsFraction As Integer = CType((Me.Container.Left + Me.Container.Width) / 3, Integer)
                    Dim yAsFraction As Integer = CType((Me.Container.Top + Me.Container.Height) / 5, Integer)
                    Me.XDocument.ShowProperties(False, Me, Me.Name, xAsFraction, yAsFraction)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reattaches runtime-only objects after deserialization or cloning. The base overload
        ''' binds the document, container and image lists, then the connection and wait time are
        ''' restored and DMLExists is recomputed from the restored statements.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            UpdateDMLExists()
        End Sub
        ''' <summary>
        ''' DMLExists becomes True when either PreDML or PostDML holds non-whitespace text. Nothing,
        ''' "" and "   " all count as absent, so for example PreDML = "  " with PostDML = Nothing
        ''' gives False.
        ''' </summary>
        Public Sub UpdateDMLExists()
            Me.DMLExists = False
            If m_PreDML Is Nothing = False AndAlso m_PreDML.Trim() <> "" Then
                Me.DMLExists = True
            End If
            If m_PostDML Is Nothing = False AndAlso m_PostDML.Trim() <> "" Then
                Me.DMLExists = True
            End If
        End Sub



        ''' <summary>
        ''' Copies each private field into the XML mirror and then lets the base do the same for its
        ''' own members. A field added to this class must be copied here and back in
        ''' InitializeSerializedMembers, or it will be lost on save and on Clone.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            Me.xmlTDFLSACRObject.m_ServerWaitTime = Me.m_ServerWaitTime
            Me.xmlTDFLSACRObject.m_UserName = Me.m_UserName
            Me.xmlTDFLSACRObject.m_Password = Me.m_Password
            Me.xmlTDFLSACRObject.m_HiddenPassword = Me.m_HiddenPassword
            Me.xmlTDFLSACRObject.m_TableName = Me.m_TableName
            Me.xmlTDFLSACRObject.m_Server = Me.m_Server
            Me.xmlTDFLSACRObject.m_Catalog = Me.m_Catalog
            Me.xmlTDFLSACRObject.m_Action = Me.m_Action
            Me.xmlTDFLSACRObject.m_ConnectString = Me.m_ConnectString
            Me.xmlTDFLSACRObject.m_OtherConnectStringParams = Me.m_OtherConnectStringParams
            Me.xmlTDFLSACRObject.m_PreDML = Me.m_PreDML
            Me.xmlTDFLSACRObject.m_PostDML = Me.m_PostDML
            Me.xmlTDFLSACRObject.m_OnPreDMLFailure = Me.m_OnPreDMLFailure
            Me.xmlTDFLSACRObject.m_OnPostDMLFailure = Me.m_OnPostDMLFailure
            Me.xmlTDFLSACRObject.m_DateTimeFormat = Me.m_DateTimeFormat
            Me.xmlTDFLSACRObject.m_CommandTimeout = Me.m_CommandTimeout
            Me.xmlTDFLSACRObject.m_PreTransactionSQL = Me.m_PreTransactionSQL
            Me.xmlTDFLSACRObject.m_PostTransactionSQL = Me.m_PostTransactionSQL
            Me.xmlTDFLSACRObject.m_CreateTableSQL = Me.m_CreateTableSQL
            Me.xmlTDFLSACRObject.m_DropTable = Me.m_DropTable
            Me.xmlTDFLSACRObject.m_DelimiterChar = Me.m_DelimiterChar
            Me.xmlTDFLSACRObject.m_Sessions = Me.m_Sessions
            Me.xmlTDFLSACRObject.m_ErrorLimit = Me.m_ErrorLimit
            Me.xmlTDFLSACRObject.m_Sleep = Me.m_Sleep
            Me.xmlTDFLSACRObject.m_Tenacity = Me.m_Tenacity
            Me.xmlTDFLSACRObject.m_PreRunOSCommand = Me.m_PreRunOSCommand
            Me.xmlTDFLSACRObject.m_PostRunOSCommand = Me.m_PostRunOSCommand
            Me.xmlTDFLSACRObject.m_LoadFile = Me.m_LoadFile
            Me.xmlTDFLSACRObject.m_ControlFile = Me.m_ControlFile
            Me.xmlTDFLSACRObject.m_OutputLogFile = Me.m_OutputLogFile
            Me.xmlTDFLSACRObject.m_RecordStartAt = Me.m_RecordStartAt
            Me.xmlTDFLSACRObject.m_RecordEndAt = Me.m_RecordEndAt
            Me.xmlTDFLSACRObject.m_ErrorTable1 = Me.m_ErrorTable1
            Me.xmlTDFLSACRObject.m_ErrorTable2 = Me.m_ErrorTable2
            Me.xmlTDFLSACRObject.m_Checkpoint = Me.m_Checkpoint
            Me.xmlTDFLSACRObject.m_DataEncryption = Me.m_DataEncryption
            Me.xmlTDFLSACRObject.m_SupportRestarting = Me.m_SupportRestarting
            Me.xmlTDFLSACRObject.m_Command = Me.m_Command
            Me.xmlTDFLSACRObject.m_CommandLineArgs = Me.m_CommandLineArgs
            Me.xmlTDFLSACRObject.m_TempLoadTable = Me.m_TempLoadTable
            Me.xmlTDFLSACRObject.m_TempLoadTableCreateStmt = Me.m_TempLoadTableCreateStmt
            Me.xmlTDFLSACRObject.m_DEFINELayout = Me.m_DEFINELayout
            Me.xmlTDFLSACRObject.m_SCRIPTInsertStmt = Me.m_SCRIPTInsertStmt
            Me.xmlTDFLSACRObject.m_TeradataDateFormat = m_TeradataDateFormat

            Me.xmlTDFLSACRObject.m_WorkingDirectory = Me.m_WorkingDirectory
            'Execution
            Me.xmlTDFLSACRObject.m_RunTime = Me.m_RunTime
            Me.xmlTDFLSACRObject.m_ExecutionOrder = Me.m_ExecutionOrder
            ' Base members are synchronized last, after this class's fields, keeping the same
            ' order as InitializeSerializedMembers.
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' The exact inverse of SyncronizeSerializedMembers: it reads every mirrored value back
        ''' into the private fields, then restores the base members. It must run after any
        ''' deserialization, because the fields are otherwise left at their defaults (XML) or at
        ''' their type defaults (binary).
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            Me.m_ServerWaitTime = Me.xmlTDFLSACRObject.m_ServerWaitTime
            Me.m_UserName = Me.xmlTDFLSACRObject.m_UserName
            Me.m_Password = Me.xmlTDFLSACRObject.m_Password
            Me.m_HiddenPassword = Me.xmlTDFLSACRObject.m_HiddenPassword
            Me.m_TableName = Me.xmlTDFLSACRObject.m_TableName
            Me.m_Server = Me.xmlTDFLSACRObject.m_Server
            Me.m_Catalog = Me.xmlTDFLSACRObject.m_Catalog
            Me.m_Action = Me.xmlTDFLSACRObject.m_Action
            Me.m_ConnectString = Me.xmlTDFLSACRObject.m_ConnectString
            Me.m_OtherConnectStringParams = Me.xmlTDFLSACRObject.m_OtherConnectStringParams
            Me.m_PreDML = Me.xmlTDFLSACRObject.m_PreDML
            Me.m_PostDML = Me.xmlTDFLSACRObject.m_PostDML
            Me.m_OnPreDMLFailure = Me.xmlTDFLSACRObject.m_OnPreDMLFailure
            Me.m_OnPostDMLFailure = Me.xmlTDFLSACRObject.m_OnPostDMLFailure
            Me.m_DateTimeFormat = Me.xmlTDFLSACRObject.m_DateTimeFormat
            Me.m_CommandTimeout = Me.xmlTDFLSACRObject.m_CommandTimeout
            Me.m_PreTransactionSQL = Me.xmlTDFLSACRObject.m_PreTransactionSQL
            Me.m_PostTransactionSQL = Me.xmlTDFLSACRObject.m_PostTransactionSQL
            Me.m_CreateTableSQL = Me.xmlTDFLSACRObject.m_CreateTableSQL
            Me.m_DropTable = Me.xmlTDFLSACRObject.m_DropTable
            Me.m_DelimiterChar = Me.xmlTDFLSACRObject.m_DelimiterChar
            Me.m_Sessions = Me.xmlTDFLSACRObject.m_Sessions
            Me.m_ErrorLimit = Me.xmlTDFLSACRObject.m_ErrorLimit
            Me.m_Sleep = Me.xmlTDFLSACRObject.m_Sleep
            Me.m_Tenacity = Me.xmlTDFLSACRObject.m_Tenacity
            Me.m_PreRunOSCommand = Me.xmlTDFLSACRObject.m_PreRunOSCommand
            Me.m_PostRunOSCommand = Me.xmlTDFLSACRObject.m_PostRunOSCommand
            Me.m_LoadFile = Me.xmlTDFLSACRObject.m_LoadFile
            Me.m_ControlFile = Me.xmlTDFLSACRObject.m_ControlFile
            Me.m_OutputLogFile = Me.xmlTDFLSACRObject.m_OutputLogFile
            Me.m_RecordStartAt = Me.xmlTDFLSACRObject.m_RecordStartAt
            Me.m_RecordEndAt = Me.xmlTDFLSACRObject.m_RecordEndAt
            Me.m_ErrorTable1 = Me.xmlTDFLSACRObject.m_ErrorTable1
            Me.m_ErrorTable2 = Me.xmlTDFLSACRObject.m_ErrorTable2
            Me.m_Checkpoint = Me.xmlTDFLSACRObject.m_Checkpoint
            Me.m_DataEncryption = Me.xmlTDFLSACRObject.m_DataEncryption
            Me.m_SupportRestarting = Me.xmlTDFLSACRObject.m_SupportRestarting
            Me.m_Command = Me.xmlTDFLSACRObject.m_Command
            Me.m_CommandLineArgs = Me.xmlTDFLSACRObject.m_CommandLineArgs
            Me.m_TempLoadTable = Me.xmlTDFLSACRObject.m_TempLoadTable
            Me.m_TempLoadTableCreateStmt = Me.xmlTDFLSACRObject.m_TempLoadTableCreateStmt
            Me.m_DEFINELayout = Me.xmlTDFLSACRObject.m_DEFINELayout
            Me.m_SCRIPTInsertStmt = Me.xmlTDFLSACRObject.m_SCRIPTInsertStmt
            Me.m_TeradataDateFormat = Me.xmlTDFLSACRObject.m_TeradataDateFormat

            Me.m_WorkingDirectory = Me.xmlTDFLSACRObject.m_WorkingDirectory
            'Execution
            Me.m_RunTime = Me.xmlTDFLSACRObject.m_RunTime
            Me.m_ExecutionOrder = Me.xmlTDFLSACRObject.m_ExecutionOrder
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Collects validation findings in a fixed order: column layout, server, table, alias,
        ''' name, timeout, working directory, the three file names, delimiter, temp table for
        ''' InsertOnly, write flags for output, then the record range. It returns Nothing rather
        ''' than an empty list when nothing is found, so callers must test for Nothing. It also
        ''' replaces a Nothing working directory or temp table with "" as a side effect.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim ReturnList As New ArrayList
            Dim ValWarn As ValidationWarningClass
            ' Only a warning: a Nothing or empty layout is flagged here but does not stop the
            ' remaining checks.
            If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Warning
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "No columns are defined for this object in the ColumnLayout property"
                ReturnList.Add(ValWarn)
            End If
            ' Nothing and blank server names produce the same error through separate branches.
            If Not m_Server Is Nothing Then
                If CType(m_Server, String).Trim = "" Then
                    ValWarn = New ValidationWarningClass
                    ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                    ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    ValWarn.ObjectType = "TDFLSA"
                    ValWarn.Comment = "No Server is defined for this object"
                    ReturnList.Add(ValWarn)
                End If
            Else
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "No Server is defined for this object"
                ReturnList.Add(ValWarn)
            End If

            If Not m_TableName Is Nothing Then
                If m_TableName.Trim() = "" Then
                    ValWarn = New ValidationWarningClass
                    ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                    ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    ValWarn.ObjectType = "TDFLSA"
                    ValWarn.Comment = "No Table name has been defined"
                    ReturnList.Add(ValWarn)
                End If
            Else
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "No Table name has been defined"
                ReturnList.Add(ValWarn)
            End If
            ' Alias and Name are trimmed without a Nothing check, so both must be non-Nothing when
            ' this method is called.
            If Me.Alias.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Alias cannot be null"
                ReturnList.Add(ValWarn)
            End If
            If Me.Name.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Object Name property cannot be null"
                ReturnList.Add(ValWarn)
            End If

            Try
                ' Zero is reachable because the CommandTimeout setter turns negative input into 0,
                ' so both cases end up here as a warning.
                If CommandTimeout = 0 Then
                    ValWarn = New ValidationWarningClass
                    ValWarn.WarningType = ValidationWarningClass.WarningTypes.Warning
                    ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    ValWarn.ObjectType = "TDFLSA"
                    ValWarn.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    ReturnList.Add(ValWarn)
                End If
            Catch ex As Exception
            End Try

            ' Normalised to "" so the Trim below cannot fail; this writes back to the field
            ' itself.
            If Me.m_WorkingDirectory Is Nothing Then Me.m_WorkingDirectory = ""
            If Me.m_WorkingDirectory.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Working Directory is a required property"
                ReturnList.Add(ValWarn)
            End If

            ' The load, control and log file names are trimmed directly and rely on Initialize
            ' having set them to non-Nothing strings.
            If Me.m_LoadFile.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Load File is a required property"
                ReturnList.Add(ValWarn)
            End If

            If Me.m_ControlFile.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Control File is a required property"
                ReturnList.Add(ValWarn)
            End If

            If Me.m_OutputLogFile.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Output Log File is a required property"
                ReturnList.Add(ValWarn)
            End If

            If Me.m_DelimiterChar.Trim = "" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Delimiter Char is a required property"
                ReturnList.Add(ValWarn)
            End If
            ' Checked in addition to the blank test above. For example, "|" passes, "TAB" passes
            ' (the comparison is case-sensitive, so "tab" fails), "||" fails, and " " is caught
            ' only by the blank test because its length is 1.
            If m_DelimiterChar.Length > 1 And Not m_DelimiterChar = "TAB" Then
                ValWarn = New ValidationWarningClass
                ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                ValWarn.ObjectType = "TDFLSA"
                ValWarn.Comment = "Delimiter Char must be a single character, or the word TAB"
                ReturnList.Add(ValWarn)
            End If

            ' A temp table is required only for InsertOnly, because that action loads into the
            ' staging table first.
            If m_Action = TDFLSAActions.InsertOnly Then
                If m_TempLoadTable Is Nothing Then
                    m_TempLoadTable = ""
                End If
                If m_TempLoadTable.Trim() = "" Then
                    ValWarn = New ValidationWarningClass
                    ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                    ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    ValWarn.ObjectType = "TDFLSA"
                    ValWarn.Comment = "Temp Load Table property is required when Action is set to InsertOnly"
                    ReturnList.Add(ValWarn)
                End If
            End If

            Try
                ' Applies only when validating as output and when a layout exists. AllWritesOff
                ' starts True, so an empty layout with no columns also produces this error,
                ' alongside the earlier warning.
                If IsOutput Then
                    Dim AllWritesOff As Boolean = True
                    If Me.ColumnLayout Is Nothing = False Then
                        Dim oFS As FileStructure
                        ' A single column with ShouldWrite set clears the flag.
                        For Each oFS In Me.ColumnLayout
                            If oFS.ShouldWrite Then
                                AllWritesOff = False
                            End If
                        Next
                        ' Reached with AllWritesOff still True when no column in the layout has
                        ' ShouldWrite set.
                        If AllWritesOff Then
                            ValWarn = New ValidationWarningClass
                            ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                            ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                            ValWarn.ObjectType = "TDFLSA"
                            ValWarn.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            ReturnList.Add(ValWarn)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Try


                ' Informational only: this method reports that the start defaults to 1 but does
                ' not change m_RecordStartAt. For example, start 0 and end 500 gives the message,
                ' while start 10 and end 0 gives the error below.
                If m_RecordEndAt > 0 And m_RecordStartAt = 0 Then
                    ValWarn = New ValidationWarningClass
                    ValWarn.WarningType = ValidationWarningClass.WarningTypes.Informational
                    ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    ValWarn.ObjectType = "TDFLSA"
                    ValWarn.Comment = "Record Start At defaulted to 1"
                    ReturnList.Add(ValWarn)
                End If
                If m_RecordStartAt > 0 And m_RecordEndAt = 0 Then
                    ValWarn = New ValidationWarningClass
                    ValWarn.WarningType = ValidationWarningClass.WarningTypes.Error
                    ValWarn.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    ValWarn.ObjectType = "TDFLSA"
                    ValWarn.Comment = "If using the Record Start At property, you must also supply a Record End At"
                    ReturnList.Add(ValWarn)
                End If
            Catch ex As Exception
            End Try
            ' An empty list is turned into Nothing, which is the "no problems" signal to callers.
            If ReturnList.Count = 0 Then ReturnList = Nothing
            Return ReturnList
        End Function

        ''' <summary>
        ''' Returns the enum member name, for example "ClearThenInsert" or "InsertOnly", read
        ''' through the Action property.
        ''' </summary>
        Public Function GetActionAsString() As String
            Dim s As String
            s = CType(Action, System.Enum).ToString()
            Return s
        End Function

        ''' <summary>
        ''' Lists the conversion targets this object offers. The list currently holds one entry,
        ''' "DB2BULK".
        ''' </summary>
        Public Function GetCapableConversions() As ArrayList
            Dim conv As New ArrayList
            conv.Add("DB2BULK")
            Return conv
        End Function

        ''' <summary>
        ''' Hands the stored connection parts back through ByRef arguments. sDataSource is always
        ''' set to "", and the function always returns True.
        ''' </summary>
        Public Function GetConnectionInfo( _
            ByRef sTblName As String, _
            ByRef sDataSource As String, _
            ByRef sUser As String, _
            ByRef sPwd As String, _
            ByRef sCatalog As String, _
            ByRef sOtherParams As String, _
            ByRef sServer As String) As Boolean

            sTblName = m_TableName
            ' There is no separate data-source field; the server name carries that role in the
            ' connect string.
            sDataSource = ""
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server
            Return True
        End Function

        ''' <summary>
        ''' Stores the connection parts and rebuilds m_ConnectString. sDataSource is accepted but
        ''' not stored. Unlike the property setters, this does not mark the document as changed.
        ''' Always returns True.
        ''' </summary>
        Public Function SetConnectionInfo( _
                ByVal sTblName As String, _
                ByVal sDataSource As String, _
                ByVal sUser As String, _
                ByVal sPwd As String, _
                ByVal sCatalog As String, _
                ByVal sOtherParams As String, _
                ByVal sServer As String) As Boolean

            m_TableName = sTblName

            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer

            ' Refreshes m_ConnectString in ForCode form from the values just stored.
            BuildConnectString()
            Return True
        End Function

        ''' <summary>
        ''' Builds the connect string from its parts, writes it to m_ConnectString and returns it.
        ''' "Data Source=" is always present, and User ID, Password, Database and the extra
        ''' parameters are appended only when non-blank. For example, server srv1, user u, password
        ''' p, catalog db and extra parameters Charset="x" give, in ForCode, Data Source=srv1;User
        ''' ID=u;Password=p;Database=db;Charset=""x"".
        ''' </summary>
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            '
            'after connect string is built at run-time, copy it back into the
            'ConnectString property
            '
            Dim cs As String = ""

            ' m_Server is appended even when Nothing, which VB concatenates as an empty string,
            ' giving "Data Source=".
            cs = cs & "Data Source=" & m_Server
            If Not m_UserName Is Nothing Then
                If m_UserName.Trim() <> "" Then
                    cs = cs & ";User ID=" & m_UserName
                End If
            End If
            If Not m_Password Is Nothing Then
                If m_Password.Trim <> "" Then
                    cs = cs & ";Password=" & m_Password
                End If
            End If
            If Not m_Catalog Is Nothing Then
                If Trim(m_Catalog) <> "" Then
                    cs = cs & ";Database=" & m_Catalog
                End If
            End If

            'escape any double quotes with 2 double quotes for code
            If Not m_OtherConnectStringParams Is Nothing Then
                If m_OtherConnectStringParams.Trim <> "" Then
                    ' Only the free-form parameters are escaped; the server, user, password and
                    ' catalog values are appended as they are in both modes.
                    If ct = ConnectStringTypes.ForCode Then
                        Dim sAdded As String
                        If InStr(m_OtherConnectStringParams, Chr(34), CompareMethod.Binary) > 0 Then
                            sAdded = m_OtherConnectStringParams.Replace(Chr(34), Chr(34) & Chr(34))
                        Else
                            sAdded = m_OtherConnectStringParams
                        End If
                        cs = cs & ";" & sAdded
                    Else
                        cs = cs & ";" & m_OtherConnectStringParams
                    End If
                End If
            End If

            'Store the connect string off in a private member:
            m_ConnectString = cs

            ' The returned value and m_ConnectString are identical. The builders here all write
            ' that same field, so its content reflects whichever one ran last.
            Return m_ConnectString
        End Function

        ''' <summary>
        ''' Runs the ForCode build for its side effect on m_ConnectString. Callers that need the
        ''' connect string read m_ConnectString afterwards, as TDDNConnectString does.
        ''' </summary>
        Public Function BuildConnectString() As String
            _BuildConnectString(ConnectStringTypes.ForCode)
            Return m_LoadFile
        End Function

        ''' <summary>
        ''' Same build without quote doubling in the extra parameters; the result is returned
        ''' directly.
        ''' </summary>
        Public Function BuildConnectStringInternal() As String
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function

        ''' <summary>
        ''' Builds a display version of the connect string in which the password is replaced by one
        ''' asterisk per character, so "abc" shows as "***". The extra parameters are not escaped.
        ''' The masked result is also written to m_ConnectString.
        ''' </summary>
        Public Function BuildViewableConnectString() As String
            Dim cs, NewPassString As String
            Dim x As Integer

            cs = ""
            NewPassString = ""
            ' The mask keeps the password's full length, including any surrounding spaces.
            If Not (m_Password Is Nothing) AndAlso m_Password.Length > 0 Then
                For x = 0 To m_Password.Length - 1
                    NewPassString = NewPassString & "*"
                Next
            End If

            cs = cs & "Data Source=" & m_Server
            If Not m_UserName Is Nothing Then
                If m_UserName.Trim() <> "" Then
                    cs = cs & ";User ID=" & m_UserName
                End If
            End If
            If Not m_Password Is Nothing Then
                If m_Password.Trim <> "" Then
                    ' A whitespace-only password is left out entirely, as in _BuildConnectString.
                    cs = cs & ";Password=" & NewPassString
                End If
            End If
            If Not m_Catalog Is Nothing Then
                If Trim(m_Catalog) <> "" Then
                    cs = cs & ";Database=" & m_Catalog
                End If
            End If

            If Not m_OtherConnectStringParams Is Nothing Then
                If m_OtherConnectStringParams.Trim <> "" Then
                    cs = cs & ";" & m_OtherConnectStringParams
                End If
            End If

            'Store the connect string off in a private member:
            m_ConnectString = cs

            Return m_ConnectString
        End Function

        ''' <summary>
        ''' F4 handler. It opens the property grid at the same computed position as the selection
        ''' handler and differs only in passing True as the first argument. It assumes Container and
        ''' XDocument are set.
        ''' </summary>
        Private Sub TDFLSACRObjectIcon_F4()
            Dim xAsFraction As Integer = CType((Me.Container.Left + Me.Container.Width) / 3, Integer)
            Dim yAsFraction As Integer = CType((Me.Container.Top + Me.Container.Height) / 5, Integer)
            Me.XDocument.ShowProperties(True, Me, Me.Name, xAsFraction, yAsFraction)
        End Sub

        ''' <summary>
        ''' Selection handler. It refreshes the property grid for this object, passing False as the
        ''' first argument.
        ''' </summary>
        Private Sub TDFLSACRObjectIcon_Selected()
            Dim xAsFraction As Integer = CType((Me.Container.Left + Me.Container.Width) / 3, Integer)
            Dim yAsFraction As Integer = CType((Me.Container.Top + Me.Container.Height) / 5, Integer)
            Me.XDocument.ShowProperties(False, Me, Me.Name, xAsFraction, yAsFraction)
        End Sub

        ''' <summary>
        ''' Double-click either opens the modal column-layout editor, filtered by the document's
        ''' current roles, or falls back to the F4 behaviour, depending on a document-level setting.
        ''' The form is disposed as soon as the dialog closes.
        ''' </summary>
        Private Sub TDFLSACRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                Dim rlist As ArrayList = Me.XDocument.CurrentRoles
                Dim frmFS As FileStructureForm
                frmFS = New FileStructureForm(Me, rlist)
                frmFS.ShowDialog()
                frmFS.Dispose()
                frmFS = Nothing
            Else
                TDFLSACRObjectIcon_F4()
            End If
        End Sub

        ''' <summary>
        ''' Builds the redirection argument string from the control and log file names, quoting a
        ''' name that contains a space. For example, flCmds.txt and "my log.txt" give &lt;flCmds.txt
        ''' &gt;"my log.txt". Nothing names are first normalised to "", in the fields themselves.
        ''' </summary>
        Public Sub BuildCommandLineArgs()
            m_CommandLineArgs = ""
            If m_ControlFile Is Nothing Then m_ControlFile = ""
            If m_OutputLogFile Is Nothing Then m_OutputLogFile = ""

            'put quotes around file names if they container spaces
            Dim ctlf As String
            If InStr(m_ControlFile, " ", CompareMethod.Binary) > 0 Then
                ctlf = Chr(34) & m_ControlFile & Chr(34)
            Else
                ctlf = m_ControlFile
            End If
            Dim logf As String
            If InStr(m_OutputLogFile, " ", CompareMethod.Binary) > 0 Then
                logf = Chr(34) & m_OutputLogFile & Chr(34)
            Else
                logf = m_OutputLogFile
            End If

            ' The control file feeds standard input and the log receives standard output, with a
            ' single space between the two redirections.
            m_CommandLineArgs = "<" & ctlf & " >" & logf
        End Sub

        ''' <summary>
        ''' Same form as BuildCommandLineArgs, but with "end" prefixed to each name, and the result
        ''' is returned instead of stored. The defaults give &lt;endflCmds.txt &gt;endflLog.txt. The
        ''' prefix goes before the whole value, so it names a sibling file only when the value is a
        ''' bare file name.
        ''' </summary>
        Public Function BuildENDLOADINGCommandLineArgs() As String
            Dim s As String
            s = ""

            If m_ControlFile Is Nothing Then m_ControlFile = ""
            If m_OutputLogFile Is Nothing Then m_OutputLogFile = ""

            'put quotes around file names if they container spaces
            Dim ctlf As String
            ' When quoting is needed, the prefix goes inside the quotes: "a b.txt" becomes "enda
            ' b.txt" with its surrounding quotes.
            If InStr(m_ControlFile, " ", CompareMethod.Binary) > 0 Then
                ctlf = Chr(34) & "end" & m_ControlFile & Chr(34)
            Else
                ctlf = "end" & m_ControlFile
            End If
            Dim logf As String
            If InStr(m_OutputLogFile, " ", CompareMethod.Binary) > 0 Then
                logf = Chr(34) & "end" & m_OutputLogFile & Chr(34)
            Else
                logf = "end" & m_OutputLogFile
            End If

            s = "<" & ctlf & " >" & logf
            Return s
        End Function

        ''' <summary>
        ''' Builds a CREATE TABLE statement for the given table from every ColumnLayout column,
        ''' whatever its write flag, using the type mapping registered under "Teradata". Columns A
        ''' and B give CREATE TABLE T( defA, defB  ); with the definitions supplied by each
        ''' FileStructure. An absent layout yields a table with no columns.
        ''' </summary>
        Public Function GenerateCreateTable(ByVal tbl As String) As String
            Dim sb As String
            Dim NoFlags As Boolean = True
            Dim col As FileStructure
            Dim DBTM As New DBTypeMappingFunctions
            Dim NewLine As String = " "

            ' NewLine is a single space, so the whole statement stays on one line.
            sb = "CREATE TABLE " & tbl & "(" & NewLine
            Dim sComma As String
            If Not Me.ColumnLayout Is Nothing Then
                For Each col In Me.ColumnLayout
                    If NoFlags Then
                        NoFlags = False
                        sComma = ""
                    Else
                        sComma = "," & NewLine
                        sb = sb & sComma
                    End If
                    ' The first column is written without a leading separator; each later one is
                    ' preceded by ", ".
                    sb = sb & col.GetCreateTableDefinition(DBTM.DBTypes.GetTypes("Teradata"))
                Next
            End If
            ' Two spaces precede the closing ");".
            sb = sb & " " & NewLine & ");"
            Return sb
        End Function

        ''' <summary>
        ''' Builds the INSERT with named parameters for the load script, covering only columns whose
        ''' ShouldWrite is set. DateTime columns get the load-side date format attached. For columns
        ''' A, B (DateTime) and C (not written), with format yyyy-mm-dd, the result is INSERT INTO T
        ''' (A, B) VALUES(:A, :B (date, format 'yyyy-mm-dd'));  followed by two spaces. ColumnLayout
        ''' must not be Nothing.
        ''' </summary>
        Public Function BuildFastloadScriptINSERTStmt(ByVal tbl As String) As String
            Dim sb As String = ""
            Dim NoFlags As Boolean = True
            Dim col As FileStructure
            Dim apstr, SpaceStr, NewLine As String
            apstr = ""
            NewLine = " "
            SpaceStr = " "

            sb = "INSERT INTO " & tbl & SpaceStr
            'Build column list
            For Each col In Me.ColumnLayout
                If col.ShouldWrite Then
                    If NoFlags Then
                        NoFlags = False
                        sb = sb & "("
                    Else
                        apstr = ", "
                    End If
                    sb = sb & apstr & col.ActualColumnName
                End If
            Next
            ' The opening parenthesis was added with the first written column, and the closing one
            ' is added here.
            sb = sb & ")"

            'Build VALUES list
            NoFlags = True
            apstr = ""
            For Each col In Me.ColumnLayout
                If col.ShouldWrite Then
                    If NoFlags Then
                        NoFlags = False
                        sb = sb & " VALUES("
                    Else
                        apstr = ", "
                    End If
                    ' The Datatype comparison is exact and case-sensitive against "DateTime".
                    If col.[Datatype] = "DateTime" Then
                        sb = sb & apstr & ":" & col.ActualColumnName & " (date, format '" + m_TeradataDateFormat + "')"
                    Else
                        sb = sb & apstr & ":" & col.ActualColumnName
                    End If
                End If
            Next
            sb = sb & ");"
            ' The result always ends with two trailing spaces.
            Return sb & SpaceStr & SpaceStr
        End Function

        ''' <summary>
        ''' Builds the copy step for InsertOnly loads: the written columns are inserted into the
        ''' final table, selected by the same names from the temp load table. Columns A and B give
        ''' INSERT INTO Final (A, B) SELECT A, B FROM Tmp followed by two spaces. Both column lists
        ''' come from the same ShouldWrite filter, so they always match in count and order.
        ''' </summary>
        Public Function BuildFastloadAPPENDSQLStmt() As String
            Dim sb As String = ""
            Dim NoFlags As Boolean = True
            Dim col As FileStructure
            Dim apstr, SpaceStr, NewLine As String
            apstr = ""
            NewLine = " "
            SpaceStr = " "

            sb = "INSERT INTO " & Me.m_TableName & SpaceStr
            'Build column list
            For Each col In Me.ColumnLayout
                If col.ShouldWrite Then
                    If NoFlags Then
                        NoFlags = False
                        sb = sb & "("
                    Else
                        apstr = ", "
                    End If
                    sb = sb & apstr & col.ActualColumnName
                End If
            Next
            sb = sb & ")"

            ' The SELECT list repeats the column names, so the temp table must use the same column
            ' names as the destination.
            sb = sb & " SELECT "

            NoFlags = True
            apstr = ""
            For Each col In Me.ColumnLayout
                If col.ShouldWrite Then
                    If NoFlags Then
                        NoFlags = False
                    Else
                        apstr = ", "
                    End If
                    sb = sb & apstr & col.ActualColumnName
                End If
            Next

            ' m_TempLoadTable is used as it stands; ValidateObject is what ensures it is non-blank
            ' for InsertOnly.
            sb = sb & " FROM " & Me.m_TempLoadTable
            Return sb & SpaceStr & SpaceStr
        End Function

        ''' <summary>
        ''' Builds the input-file column definition, declaring every ColumnLayout column as VARCHAR
        ''' regardless of its write flag. For column A with size 10 and 2 decimals, and column B
        ''' with size 5 and 0 decimals, the result is A     (VARCHAR(12)),  B     (VARCHAR(5))
        ''' followed by one space. The separator is a comma and two spaces.
        ''' </summary>
        Public Function BuildInputTextFileDefinition() As String
            Dim sb As String = ""
            Dim NoFlags As Boolean = True
            Dim col As FileStructure
            Dim apstr, SpaceStr, NewLine As String
            Dim ColSize As Integer
            apstr = ""
            NewLine = " "
            SpaceStr = " "

            'Loop through all columns and build the defintion for the input text file.
            For Each col In Me.ColumnLayout
                If NoFlags Then
                    NoFlags = False
                Else
                    apstr = ", " & SpaceStr
                End If

                ' The width adds the decimal count to the column size, so a value with decimals
                ' still fits as text.
                ColSize = col.ColumnSize + col.ColumnDecs
                sb = sb & apstr & col.ActualColumnName & "     (VARCHAR(" & ColSize.ToString & "))"
            Next
            Return sb & SpaceStr
        End Function

#Region " Public Properties.  These are the properties visible in the property grid "

#Region " Config Settings "

        ''' <summary>
        ''' Runtime-only connection, hidden from the grid.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property WaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property
        ''' <summary>
        ''' Every connection-related setter rebuilds m_ConnectString immediately and flags the
        ''' document as changed, so the ConnectString views stay in step with their parts.
        ''' </summary>
        <Category("Connection Settings")> _
        <XmlIgnore()> _
        <Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> _
        Public Property ConnectStringOtherParams() As String
            Get
                Return m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                m_OtherConnectStringParams = Value
                BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property DataProvider() As String
            Get
                Return m_DNSName
            End Get
            Set(ByVal Value As String)
                m_DNSName = Value
                BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Timeout in seconds, defaulting to 7200; a zero value is reported as a warning by
        ''' ValidateObject.
        ''' </summary>
        <Category("Connection Settings")> _
        <Description("Max seconds to wait for a command to complete")> _
        <XmlIgnore()> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative input is clamped, so -5 is stored as 0.
                If Value < 0 Then
                    Value = 0
                End If
                m_CommandTimeout = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL")> _
        <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <XmlIgnore()> _
                <Editor(GetType(UITypePreDMLEditor), GetType(UITypeEditor))> Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                m_PreDML = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL")> _
        <Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <XmlIgnore()> _
                <Editor(GetType(UITypePostDMLEditor), GetType(UITypeEditor))> Public Property PostDML() As String
            Get
                Return m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Browsable(False)> _
            Public Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Browsable(False)> _
            Public Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property


        <Category("SQL")> _
        <XmlIgnore()> _
        <Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As TDFLSAPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As TDFLSAPrePostActions)
                m_OnPreDMLFailure = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL")> _
        <XmlIgnore()> _
        <Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As TDFLSAPrePostActions
            Get
                Return m_OnPostDMLFailure
            End Get
            Set(ByVal Value As TDFLSAPrePostActions)
                m_OnPostDMLFailure = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' The getter turns a Nothing statement into "" in the field itself, so callers always
        ''' receive a string.
        ''' </summary>
        <Category("SQL")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeCreateTableEditor), GetType(UITypeEditor))> _
        <Description("Create table statement: used to pre-create an output table prior to running the job")> _
        Public Property CreateTable() As String
            Get
                If m_CreateTableSQL Is Nothing Then
                    m_CreateTableSQL = ""
                End If
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
            Public Property DropTable() As Boolean
            Get
                Return m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Returns DROP TABLE followed by the target table name when DropTable is set, for example
        ''' "DROP TABLE Sales", and "" otherwise.
        ''' </summary>
        <Browsable(False)> <XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
            Get
                If m_DropTable Then
                    Return "DROP TABLE " & Me.m_TableName
                Else
                    Return ""
                End If
            End Get
        End Property

        <Category("Connection Settings")> _
        <Editor(GetType(UITypeUserPassEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        <Description("Username and Password used to connect to the data source")> _
            Public Property SignOn() As String
            Get
                Return m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
            Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Setting the table also derives dependent names. With Action InsertOnly and a blank temp
        ''' table, "Sales" gives "Sales_BISFL". Error tables still holding their placeholders become
        ''' "Sales_ET1" and "Sales_ET2". The value must not be Nothing, because it is trimmed for
        ''' the error-table names.
        ''' </summary>
        <XmlIgnore()> _
        <Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor))> _
        <Description("Database Table name")> _
        <Category("Data Settings")> _
            Public Property TableName() As String
            'The the Table that we will build an upload from
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
                If m_TempLoadTable Is Nothing Then
                    m_TempLoadTable = ""
                End If
                ' The temp name uses the untrimmed table name while the error tables trim it, so
                ' "Sales " gives "Sales _BISFL" but "Sales_ET1".
                If m_Action = TDFLSAActions.InsertOnly And m_TempLoadTable.Trim() = "" Then
                    m_TempLoadTable = m_TableName & "_BISFL"
                End If

                ' Once replaced, the error-table names no longer match the placeholder, so a later
                ' change of TableName leaves them as they are.
                If m_ErrorTable1 = "ErrorTable1" Then
                    m_ErrorTable1 = m_TableName.Trim() & "_ET1"
                End If
                If m_ErrorTable2 = "ErrorTable2" Then
                    m_ErrorTable2 = m_TableName.Trim() & "_ET2"
                End If
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Staging table for InsertOnly; BuildFastloadAPPENDSQLStmt selects from it.
        ''' </summary>
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor))> _
        <Description("For Append operations, this is the tablename that the data will be loaded into.  Once the data has been loaded it will be copied into the final destination table via a INSERT INTO ... SELECT FROM statement")> _
        Public Property TempLoadTableName() As String
            Get
                Return m_TempLoadTable
            End Get
            Set(ByVal Value As String)
                m_TempLoadTable = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Connection Settings")> _
        <XmlIgnore()> _
        <Description("Database Server name")> _
            Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Description("Database if applicable")> _
        <XmlIgnore()> _
        <Category("Connection Settings")> _
        Public Property Database() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Changing Action does not fill in TempLoadTableName; that only happens when TableName is
        ''' set while Action is already InsertOnly.
        ''' </summary>
        <Category("Fastload Settings")> _
        <XmlIgnore()> _
        <Description("ClearThenInsert will automatically clear out the destination table, then Fastload the data.  InsertOnly will FastLoad the data into a temporary load table (TempLoadTableName), then insert the records into the output table via a INSERT INTO...SELECT FROM statement")> _
          Public Property Action() As TDFLSAActions
            Get
                Return m_Action
            End Get
            Set(ByVal Value As TDFLSAActions)
                m_Action = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Fastload Settings")> _
        <Description("When should this object execute?")> _
        <XmlIgnore()> _
        Public Property Execute() As TDFLSARuntimes
            Get
                Return m_RunTime
            End Get
            Set(ByVal Value As TDFLSARuntimes)
                m_RunTime = Value
            End Set
        End Property

        ''' <summary>
        ''' Order within the chosen runtime group.
        ''' </summary>
        <Browsable(True)> _
        <XmlIgnore()> _
        <Description("When multiple Execute objects exist, this determines the order in which they are executed. Not used when object is part of a Sequence.")> _
        <Category("Fastload Settings")> _
        Public Property ExecutionOrder() As Integer
            Get
                Return m_ExecutionOrder
            End Get
            Set(ByVal value As Integer)
                Dim oEO As New ExecutionOrder
                ' A value is accepted only if the document-wide check reports no clash for the
                ' current runtime group. On a clash a message box is shown and the old order is
                ' kept, so callers cannot assume the assignment took effect. Changing Execute
                ' afterwards does not recheck the order.
                If oEO.DoesExecutionOrderExist(Me.XDocument, CType(m_RunTime, System.Enum).ToString(), value) Then
                    MsgBox("Execution Order must be a unique integer value across all execution based objects (Fastload, Execute, and/or FTP)", MsgBoxStyle.OkOnly, "Warning")
                Else
                    m_ExecutionOrder = value
                    Me.SetDocChanged(True)
                End If
                oEO = Nothing
            End Set
        End Property

        ''' <summary>
        ''' Grid display value. The password is masked, and reading this property also overwrites
        ''' m_ConnectString with the masked form.
        ''' </summary>
        <Category("Connection Settings")> _
        <XmlIgnore()> _
        <Description("Connect String used for this Data Object")> _
        Public ReadOnly Property ConnectString() As String
            Get
                Return BuildViewableConnectString()
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the ForCode connect string just before reading m_ConnectString, so the value
        ''' returned is current and unmasked even if the masked view was built last.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property TDDNConnectString() As String
            Get
                BuildConnectString()
                Return m_ConnectString
            End Get
        End Property

        ''' <summary>
        ''' Hidden from the grid; .NET format for DateTime values.
        ''' </summary>
        <Browsable(False)> _
        <XmlIgnore()> _
            Public Property DateTimeFormat() As String
            'The format string to convert our .NET DateTime objects to strings for loading into Teradata
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Written verbatim into the INSERT for DateTime columns by BuildFastloadScriptINSERTStmt.
        ''' </summary>
        <Category("Fastload Settings")> _
        <XmlIgnore()> _
        <Description("Teradata Fastload date format specifier.  If a value is given, the Fastload operation will expect all Dates to be formatted based on the format specifier entered.  To be used in conjunction with the VBNetDateFormat property.")> _
        Public Property TeradataDateFormat() As String
            Get
                Return m_TeradataDateFormat
            End Get
            Set(ByVal value As String)
                m_TeradataDateFormat = value
                Me.SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Fixed at False; values assigned to it are discarded.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
            Public Property UseStoredProcedures() As Boolean
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property Command() As String
            Get
                Return m_Command
            End Get
            Set(ByVal Value As String)
                m_Command = Value
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property CommandLineArgs() As String
            Get
                Return m_CommandLineArgs
            End Get
            Set(ByVal Value As String)
                m_CommandLineArgs = Value
            End Set
        End Property

        ''' <summary>
        ''' ON is bracketed because On is a Visual Basic keyword. Initialize sets both of these
        ''' options to OFF.
        ''' </summary>
        Public Enum TDFLSADataEncryption
            [ON]
            OFF
        End Enum

        Public Enum TDFLSASupportRestarting
            [ON]
            OFF
        End Enum

#End Region


        ''' <summary>
        ''' ValidateObject accepts a single character or the exact word TAB; the setter stores any
        ''' value without checking it.
        ''' </summary>
        <Category("Fastload Settings")> _
        <Description("Load file column delimiter character.  Enter a single character, or the word: TAB")> _
        <XmlIgnore()> _
        Public Property DelimiterChar() As String
            Get
                Return m_DelimiterChar
            End Get
            Set(ByVal Value As String)
                m_DelimiterChar = Value
            End Set
        End Property

        ''' <summary>
        ''' Text, defaulting to "4"; it is not parsed here.
        ''' </summary>
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <Description("The SESSIONS command specifies how many FastLoad sessions will be logged on when you enter a LOGON command and, optionally, the minimum number of sessions required to run the job.")> _
          Public Property Sessions() As String
            Get
                Return m_Sessions
            End Get
            Set(ByVal Value As String)
                m_Sessions = Value
            End Set
        End Property

        <Description("The ERRLIMIT command limits the number of records that can be rejected while inserting data into the FastLoad table.")> _
        <Category("Fastload Settings")> _
        <XmlIgnore()> _
        Public Property ErrorLimit() As Integer
            Get
                Return m_ErrorLimit
            End Get
            Set(ByVal Value As Integer)
                m_ErrorLimit = Value
            End Set
        End Property

        <Category("Fastload Settings")> _
        <Description("The SLEEP command specifies the number of minutes that the FastLoad utility pauses before retrying a logon")> _
        <XmlIgnore()> _
        Public Property Sleep() As Integer
            Get
                Return m_Sleep
            End Get
            Set(ByVal Value As Integer)
                m_Sleep = Value
            End Set
        End Property

        <Description("The TENACITY command specifies the number of hours that the FastLoad utility continues trying to log on when the maximum number of load operations are already running on the Teradata Database.")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        Public Property Tenacity() As Integer
            Get
                Return m_Tenacity
            End Get
            Set(ByVal Value As Integer)
                m_Tenacity = Value
            End Set
        End Property


        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <Description("The OS command submits an operating system command to your client environment during a FastLoad session.")> _
        Public Property PreRunOSCommand() As String
            Get
                Return m_PreRunOSCommand
            End Get
            Set(ByVal Value As String)
                m_PreRunOSCommand = Value
            End Set
        End Property

        <XmlIgnore()> _
        <Description("The OS command submits an operating system command to your client environment during a FastLoad session.")> _
        <Category("Fastload Settings")> _
        Public Property PostRunOSCommand() As String
            Get
                Return m_PostRunOSCommand
            End Get
            Set(ByVal Value As String)
                m_PostRunOSCommand = Value
            End Set
        End Property

        <Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor))> _
        <Description("The full path and file name of the text load file.  This is the file that will get loaded into Teradata")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        Public Property LoadFile() As String
            Get
                Return m_LoadFile
            End Get
            Set(ByVal Value As String)
                m_LoadFile = Value
            End Set
        End Property
        ''' <summary>
        ''' Setting this or OutputLogFile immediately rebuilds CommandLineArgs, so the arguments
        ''' always reflect the latest file names.
        ''' </summary>
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <Description("FastLoad control file (filename only).  This file is automatically generated and contains all of the Fastload commands necessary to run this job.")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor))> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property ControlFile() As String
            Get
                Return m_ControlFile
            End Get
            Set(ByVal Value As String)
                m_ControlFile = Value
                BuildCommandLineArgs()
            End Set
        End Property
        <Category("Fastload Settings")> _
        <Description("FastLoad output log file (filename only).  This file is automatically generated and will contain the output log information from Fastload")> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        <XmlIgnore()> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor))> _
        Public Property OutputLogFile() As String
            Get
                Return m_OutputLogFile
            End Get
            Set(ByVal Value As String)
                m_OutputLogFile = Value
                BuildCommandLineArgs()
            End Set
        End Property

        ''' <summary>
        ''' The setter adds a trailing backslash to any non-empty path that lacks one, so "C:\work"
        ''' is stored as "C:\work\", while "" and Nothing are stored as they are. File names can
        ''' then be appended directly.
        ''' </summary>
        <Description("Working directory where the control file and log files will be generated, and where Fastload will be run from.")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        <Editor(GetType(UITypeSelectPathEditor), GetType(UITypeEditor))> _
        Public Property WorkingDirectory() As String
            Get
                Return m_WorkingDirectory
            End Get
            Set(ByVal value As String)
                m_WorkingDirectory = value
                If m_WorkingDirectory Is Nothing = False AndAlso m_WorkingDirectory.Length > 0 AndAlso m_WorkingDirectory(m_WorkingDirectory.Length - 1) <> "\" Then
                    m_WorkingDirectory += "\"
                End If
            End Set
        End Property

        ''' <summary>
        ''' 0 means no limit; see ValidateObject for how start and end must be paired.
        ''' </summary>
        <Description("Start loading data from the load file at record.  Set to 0 (zero) for all")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property RecordStartAt() As Integer
            Get
                Return m_RecordStartAt
            End Get
            Set(ByVal Value As Integer)
                m_RecordStartAt = Value
            End Set
        End Property

        <Description("Stop loading data from the load file at record. Set to 0 (zero) for all")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property RecordEndAt() As Integer
            Get
                Return m_RecordEndAt
            End Get
            Set(ByVal Value As Integer)
                m_RecordEndAt = Value
            End Set
        End Property

        <Description("Error table where Fastload errors records are created")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property ErrorTable1() As String
            Get
                Return m_ErrorTable1
            End Get
            Set(ByVal Value As String)
                m_ErrorTable1 = Value
            End Set
        End Property

        <Description("Error table where Fastload bad records are inserted")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
            Public Property ErrorTable2() As String
            Get
                Return m_ErrorTable2
            End Get
            Set(ByVal Value As String)
                m_ErrorTable2 = Value
            End Set
        End Property

        <Description("Checkpoint in the log file at every 'x' number of records")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property Checkpoint() As Integer
            Get
                Return m_Checkpoint
            End Get
            Set(ByVal Value As Integer)
                m_Checkpoint = Value
            End Set
        End Property

        <Description("Enable or Disable data encryption while sending data to Teradata")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property DataEncryption() As TDFLSADataEncryption
            Get
                Return m_DataEncryption
            End Get
            Set(ByVal Value As TDFLSADataEncryption)
                m_DataEncryption = Value
            End Set
        End Property

        ''' <summary>
        ''' Initialize sets this to OFF.
        ''' </summary>
        <Description("Enable or Disable the ability to manually restart a load.  If OFF, the END LOADING command will be automatically submitted in the event of an error, otherwise the load is left in a Paused state, keeping a lock on the fastload table")> _
        <XmlIgnore()> _
        <Category("Fastload Settings")> _
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
        Public Property SupportRestarting() As TDFLSASupportRestarting
            Get
                Return m_SupportRestarting
            End Get
            Set(ByVal Value As TDFLSASupportRestarting)
                m_SupportRestarting = Value
            End Set
        End Property

        ''' <summary>
        ''' Script fragments kept with the object and carried through the mirror; they are hidden
        ''' from the grid and no method shown here assigns them.
        ''' </summary>
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property TempLoadTableCreateStmt() As String
            Get
                Return m_TempLoadTableCreateStmt
            End Get
            Set(ByVal Value As String)
                m_TempLoadTableCreateStmt = Value
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
         Public Property DEFINELayout() As String
            Get
                Return m_DEFINELayout
            End Get
            Set(ByVal Value As String)
                m_DEFINELayout = Value
            End Set
        End Property

        <Browsable(False)> _
        <XmlIgnore()> _
         Public Property SCRIPTInsertStmt() As String
            Get
                Return m_SCRIPTInsertStmt
            End Get
            Set(ByVal Value As String)
                m_SCRIPTInsertStmt = Value
            End Set
        End Property

#End Region


    End Class
End Namespace
