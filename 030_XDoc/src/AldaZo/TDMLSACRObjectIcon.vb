' Holds the settings of one bulk-load icon and turns them into a load-utility control script,
' command-line redirect arguments, connection strings and validation findings. The private m_
' fields are edited through public properties, all marked XmlIgnore, so
' SyncronizeSerializedMembers copies them into the xmlTDMLSACRObject holder before serialization
' and InitializeSerializedMembers copies them back afterwards; the two lists must match.
' BuildStarterScript reads the fields and calls the layout, DML label and INSERT, UPDATE and
' DELETE builders, each of which walks ColumnLayout. Setting TableName fills log, work and error
' table names through SetTableDefaults, and setting ControlFile or OutputLogFile rebuilds
' CommandLineArgs.
#Region "Imports"
Imports PelreTo.PririRia
Imports CREncryption
Imports System
Imports System.Xml.Serialization
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Design

#End Region

Namespace AldaZo
    ''' <summary>
    ''' Supports two copy paths. The first is XmlSerializer, used by Clone, which needs the public
    ''' parameterless constructor and reads only public members such as the holder field. The second
    ''' is runtime serialization through ISerializable: GetObjectData writes the holder, and the
    ''' info/context constructor reads it back, along with the base icon's holder under the key
    ''' xmlCRObjectIconObject. On both paths this class's settings travel only inside the holder, so
    ''' the m_ fields must be synchronized before a copy and restored after it.
    ''' </summary>
    <Serializable()> Public Class TDMLSACRObjectIcon
        Inherits CRObjectIcon
        Implements System.Runtime.Serialization.ISerializable

#Region "TDMLSA Object Properties"

        ''' <summary>
        ''' Public mirror of the m_ fields, so serializers can reach them. Deserialization replaces
        ''' it wholesale, and SyncronizeSerializedMembers and InitializeSerializedMembers
        ''' dereference it without a check, so it must not be left Nothing. Both normal constructors
        ''' create one through Initialize.
        ''' </summary>
        Public xmlTDMLSACRObject As XDoc.AldaZo.xmlTDMLSACRObjectIcon

        'Note that this object is also marked as Serializable in its parent class
        <XmlIgnore()> Public MyConnection As SmartConnection

        Private m_ServerWaitTime As Integer         'in seconds
        Private m_UserName As String
        Private m_Password As String
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_DNSName As String
        Private m_Catalog As String
        Private m_Server As String
        Private m_Action As TDMLSAActions
        ''' <summary>
        ''' Holds whichever connect string was built most recently. _BuildConnectString stores the
        ''' full text here and BuildViewableConnectString stores the masked text, so the contents
        ''' depend on which of the two ran last.
        ''' </summary>
        Private m_ConnectString As String
        Private m_OtherConnectStringParams As String
        Private m_PreDML As String
        Private m_PostDML As String
        Private m_OnPreDMLFailure As XDoc.AldaZo.TDMLSACRObjectIcon.TDMLSAPrePostActions
        Private m_OnPostDMLFailure As XDoc.AldaZo.TDMLSACRObjectIcon.TDMLSAPrePostActions
        Private m_DateTimeFormat As String
        Private m_CommandTimeout As Integer
        Private m_PreTransactionSQL As String
        Private m_PostTransactionSQL As String
        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean
        ''' <summary>
        ''' Either a single delimiter character or the word TAB. ValidateObject enforces that, and
        ''' BuildStarterScript writes TAB as a hex tab literal in the FORMAT clause.
        ''' </summary>
        Private m_DelimiterChar As String
        ''' <summary>
        ''' Kept as a string and written after SESSIONS in the BEGIN block exactly as typed, without
        ''' parsing.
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
        ''' Record range for the IMPORT line. A value of 0 means no bound, so FROM or THRU is left
        ''' out of the script when the matching field is 0.
        ''' </summary>
        Private m_RecordStartAt As Integer
        Private m_RecordEndAt As Integer
        Private m_ErrorTable1 As String
        Private m_ErrorTable2 As String
        Private m_Checkpoint As Integer
        Private m_DataEncryption As XDoc.AldaZo.TDMLSACRObjectIcon.TDMLSADataEncryption
        Private m_SupportRestarting As XDoc.AldaZo.TDMLSACRObjectIcon.TDMLSASupportRestarting
        Private m_Command As String
        Private m_CommandLineArgs As String
        ''' <summary>
        ''' Staging table used as the FROM source of BuildMultiLoadAPPENDSQLStmt. The TableName
        ''' setter fills it with the table name plus _BISFL when Action is InsertOnly and this field
        ''' is blank.
        ''' </summary>
        Private m_TempLoadTable As String
        Private m_TempLoadTableCreateStmt As String
        Private m_DEFINELayout As String
        Private m_SCRIPTInsertStmt As String
        Private m_TeradataDateFormat As String
        Private m_AMPCheck As TDMLSAAMPCheckTypes
        Private m_DateForm As TDMLSADateFormTypes
        Private m_WorkTable As String
        Private m_LogTable As String
        Private m_TableWaitHours As Integer
        ''' <summary>
        ''' Free text of extra DML label clauses, one per line. BuildDMLLabel splits it on line
        ''' breaks and joins the non-blank lines with spaces.
        ''' </summary>
        Private m_ImportTasks As String
        Private m_CustomScript As String
        Private m_UseCustomScript As Boolean
        Private m_AbortOnErrorRows As Boolean
        ''' <summary>
        ''' The enum name of this value is passed, together with a candidate order, to the
        ''' uniqueness check in the ExecutionOrder setter.
        ''' </summary>
        Private m_RunTime As TDMLSARuntimes
        Private m_ExecutionOrder As Integer

        ''' <summary>
        ''' BuildStarterScript compares m_Action.ToString with these literal names, so renaming a
        ''' member changes the generated script. ClearThenInsert emits DELETE ... ALL before the
        ''' load and then INSERT. InsertOnly emits INSERT and UpdateOnly emits UPDATE.
        ''' UpdateOrInsertNew emits UPDATE then INSERT and adds DO INSERT FOR MISSING UPDATE ROWS to
        ''' the DML label. DeleteOnKeyMatch emits the key-matched DELETE.
        ''' </summary>
        Public Enum TDMLSAActions
            ClearThenInsert
            InsertOnly
            UpdateOnly
            UpdateOrInsertNew
            DeleteOnKeyMatch
        End Enum

        ''' <summary>
        ''' Values for the OnPreDMLFailure and OnPostDMLFailure settings. Within this class they are
        ''' only stored and copied to and from the holder.
        ''' </summary>
        Public Enum TDMLSAPrePostActions
            AbortJob
            ContinueOn
        End Enum

        ''' <summary>
        ''' Values of the Execute property. The chosen name is also handed to the ExecutionOrder
        ''' uniqueness check.
        ''' </summary>
        Public Enum TDMLSARuntimes
            BeforeJob
            AfterJob
            WithinSequence
        End Enum

#End Region

#Region "Added Multiload properties"
        ''' <summary>
        ''' Selects how _BuildConnectString treats double quotes in the extra parameters: ForCode
        ''' doubles each one, while ForInternal copies the text unchanged.
        ''' </summary>
        Public Enum ConnectStringTypes
            ForCode
            ForInternal
        End Enum
        ''' <summary>
        ''' The member name is written straight after DATAENCRYPTION, so ON or OFF appears literally
        ''' in the script. ON is bracketed because On is a Visual Basic keyword.
        ''' </summary>
        Public Enum TDMLSADataEncryption
            [ON]
            OFF
        End Enum
        ''' <summary>
        ''' Copied to and from the holder with the other settings, but BuildStarterScript does not
        ''' write it into the script.
        ''' </summary>
        Public Enum TDMLSASupportRestarting
            [ON]
            OFF
        End Enum
        ''' <summary>
        ''' Written as AMPCHECK followed by the member name. BuildStarterScript skips that line only
        ''' for the text DEFAULT, which none of these three names equals, so the line appears for
        ''' every value.
        ''' </summary>
        Public Enum TDMLSAAMPCheckTypes
            NONE
            APPLY
            ALL
        End Enum
        ''' <summary>
        ''' DEFAULT suppresses the DATEFORM line in the script, while ANSIDATE or INTEGERDATE is
        ''' written after DATEFORM. DEFAULT is bracketed because Default is a Visual Basic keyword.
        ''' </summary>
        Public Enum TDMLSADateFormTypes
            [DEFAULT]
            ANSIDATE
            INTEGERDATE
        End Enum
#End Region

#Region "Constructor New, Close, and Dispose"

        ''' <summary>
        ''' Designer constructor. The base icon is built first, then the connection and wait time
        ''' are kept, and finally Initialize sets the defaults and attaches the F4 and Selected
        ''' handlers. Only the connection reference is stored, even though the parameter is ByRef.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()   'Initialize internal members
        End Sub

        ''' <summary>
        ''' Parameterless constructor required by XmlSerializer. Clone's deserialization goes
        ''' through it, so Initialize's defaults and a fresh holder exist before the serializer
        ''' overwrites the holder's public fields.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' Runtime serialization constructor. It does not call Initialize, so it attaches the F4 and
        ''' Selected handlers itself. The m_ fields keep Nothing or 0 until
        ''' InitializeSerializedMembers copies the holder's values in.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' Each key is read in its own Try, so a missing or mismatched entry leaves that holder
            ' Nothing instead of failing the whole constructor. A Nothing xmlTDMLSACRObject then
            ' makes InitializeSerializedMembers and SyncronizeSerializedMembers throw when they
            ' dereference it.
            Try
                Me.xmlTDMLSACRObject = New XDoc.AldaZo.xmlTDMLSACRObjectIcon
                Me.xmlTDMLSACRObject = info.GetValue("xmlTDMLSACRObject", GetType(XDoc.AldaZo.xmlTDMLSACRObjectIcon))
            Catch ex As Exception
                Me.xmlTDMLSACRObject = Nothing
            End Try

            'Get the base icon's members
            Try
                Me.xmlCRObjectIconObject = New xmlCRObjectIcon
                Me.xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
            Catch ex As Exception
                Me.xmlCRObjectIconObject = Nothing
            End Try

            AddHandler Me.CRObjectF4, AddressOf Me.TDMLSACRObjectIcon_F4
            AddHandler Me.CRObjectSelected, AddressOf Me.TDMLSACRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Writes the holder exactly as it stands, so SyncronizeSerializedMembers must run first or
        ''' the stream receives stale values. The same info and context are then passed to the base
        ''' Serialize.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("xmlTDMLSACRObject", Me.xmlTDMLSACRObject)
            Me.Serialize(info, context)
        End Sub

        Public Function Clone() As TDMLSACRObjectIcon

            Dim serializer As XmlSerializer
            Dim objCopy As TDMLSACRObjectIcon

            Try

                ' Deep copy by XML round trip. The m_ fields are pushed into the holder, the whole
                ' icon is serialized to memory and read back as a new instance, and the copy's m_
                ' fields are refilled from its holder. Properties and MyConnection are XmlIgnore,
                ' so this class's settings reach the copy only through the holder.
                serializer = New XmlSerializer(GetType(TDMLSACRObjectIcon))
                Dim memStr As IO.MemoryStream = New IO.MemoryStream

                'Copy member values to the serialized members
                Me.SyncronizeSerializedMembers()

                'Serialize the source object to the memory stream
                serializer.Serialize(memStr, Me)

                ' Serialize leaves the stream position at the end. Without rewinding, Deserialize
                ' would start reading at the end and find no document.
                memStr.Seek(0, IO.SeekOrigin.Begin)

                'Re-hydrate / deserialize the object from the memory stream
                objCopy = CType(serializer.Deserialize(memStr), TDMLSACRObjectIcon)

                'Copy values back into the properties members
                objCopy.InitializeSerializedMembers()

            Catch ex As Exception

                ' Passes the exception on to the caller, so a serialization failure surfaces from
                ' Clone rather than Clone returning Nothing.
                Throw ex

            End Try

            Return objCopy
        End Function

        'Used when copying Data From One Object to Another
        Public Sub InitCacheProperties()
            'Blank these so they do not copy to the new object
            m_PreDML = ""       'blank
            m_PostDML = ""      'blank
            ' Resets the action to ClearThenInsert, not the UpdateOnly default that Initialize
            ' sets, and leaves DMLExists untouched. UpdateDMLExists has to be called if that flag
            ' must reflect the cleared DML.
            m_Action = TDMLSAActions.ClearThenInsert
        End Sub

        ''' <summary>
        ''' Defaults for a new icon; a deserialized icon keeps them until
        ''' InitializeSerializedMembers overwrites them. Several go straight into the script: with
        ''' no edits, BuildStarterScript emits ERRLIMIT 50, SESSIONS 4, SLEEP 6, TENACITY 3,
        ''' CHECKPOINT 100000 and TABLEWAIT 1, uses the pipe as delimiter, and BuildCommandLineArgs
        ''' redirects from mlCommands.txt to mlLog.txt.
        ''' </summary>
        Private Sub Initialize()
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""
            m_Action = TDMLSAActions.UpdateOnly
            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = TDMLSAPrePostActions.AbortJob
            m_OnPostDMLFailure = TDMLSAPrePostActions.AbortJob
            ' DateTimeFormat uses .NET custom format letters, in which MM is the month.
            ' TeradataDateFormat is a separate setting held as plain text, and BuildStarterScript
            ' reads neither of them.
            m_DateTimeFormat = "yyyy-MM-dd"
            m_TeradataDateFormat = "yyyy-mm-dd"
            ' 7200 seconds is two hours. ValidateObject warns only when this value is 0, which the
            ' CommandTimeout setter also produces from any negative input.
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
            m_ControlFile = "mlCommands.txt"
            m_OutputLogFile = "mlLog.txt"
            m_WorkingDirectory = ""
            m_RecordStartAt = 0
            m_RecordEndAt = 0
            m_ErrorTable1 = ""
            m_ErrorTable2 = ""
            m_Checkpoint = 100000
            m_DataEncryption = TDMLSADataEncryption.OFF
            m_SupportRestarting = TDMLSASupportRestarting.OFF
            m_TempLoadTableCreateStmt = ""
            m_DEFINELayout = ""
            m_SCRIPTInsertStmt = ""
            m_Command = "MLOAD.EXE"
            m_CommandLineArgs = ""
            m_AMPCheck = TDMLSAAMPCheckTypes.APPLY
            m_DateForm = TDMLSADateFormTypes.DEFAULT
            m_WorkTable = ""
            m_LogTable = ""
            ' One hour produces a TABLEWAIT 1 line in the BEGIN block; a value of 0 drops the
            ' line.
            m_TableWaitHours = 1
            m_ImportTasks = ""

            m_CustomScript = ""
            m_UseCustomScript = False

            m_AbortOnErrorRows = True

            m_RunTime = TDMLSARuntimes.AfterJob
            m_ExecutionOrder = 0

            ' A fresh holder guarantees that SyncronizeSerializedMembers has an object to write
            ' into, for icons built by either normal constructor.
            xmlTDMLSACRObject = New XDoc.AldaZo.xmlTDMLSACRObjectIcon

            ' Attached here so that both constructors which call Initialize get the F4 and
            ' Selected handlers without repeating the lines.
            AddHandler Me.CRObjectF4, AddressOf Me.TDMLSACRObjectIcon_F4
            AddHandler Me.CRObjectSelected, AddressOf Me.TDMLSACRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Guards against an icon with no document attached, which property setters can reach
        ''' before SetExternalMembers has supplied one.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

#End Region

#Region "TDMLSACRObjectIcon Object Project Functions"

        ''' <summary>
        ''' When the document is configured for it, a double-click opens the column layout dialog
        ''' modally with the current roles. Otherwise it behaves exactly like pressing F4.
        ''' </summary>
        Private Sub TDMLSACRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick

            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                Dim myRoles As ArrayList = Me.XDocument.CurrentRoles
                Dim frmOutFields As New XDoc.AldaZo.FileStructureForm(Me, myRoles)
                frmOutFields.ShowDialog()   'all done.
                frmOutFields = Nothing
            Else
                'Normally we call the F4 event
                Me.TDMLSACRObjectIcon_F4()
            End If

        End Sub

        ''' <summary>
        ''' Runs when the base reports a column layout change. It marks the document changed and
        ''' refreshes the property window, passing False where F4 passes True. The position is (Left
        ''' + Width) / 3 and (Top + Height) / 5; for example, Left 0, Width 900, Top 30 and Height
        ''' 570 give 300 and 120. Any failure is swallowed, so a layout change never throws from
        ''' here.
        ''' </summary>
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange

            Me.SetDocChanged(True)
            Try

                'Show the corresponding properties in the property form
                If Not Me.Container Is Nothing Then
                    Dim winPosX As Integer = CInt((Container.Left + Container.Width) / 3)
                    Dim winPosY As Integer = CInt((Container.Top + Container.Height) / 5)
                    Me.XDocument.ShowProperties(False, Me, Me.Name, winPosX, winPosY)
                End If

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Reattaches the runtime-only pieces that a cloned or reloaded icon lacks. The document,
        ''' container and image lists go to the base, and the connection and wait time are kept
        ''' here. DMLExists is then recomputed from the restored PreDML and PostDML.
        ''' </summary>
        Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            'Set the 'DML Exists' Flag
            Me.UpdateDMLExists()
        End Sub

        ''' <summary>
        ''' DMLExists ends True when either PreDML or PostDML has non-whitespace text. Nothing and
        ''' whitespace-only both count as absent: PreDML "  " with PostDML "DELETE X" gives True,
        ''' and both blank gives False.
        ''' </summary>
        Public Sub UpdateDMLExists()
            DMLExists = False
            If Not m_PreDML Is Nothing Then
                If m_PreDML.Trim <> "" Then DMLExists = True
            End If
            If Not m_PostDML Is Nothing Then
                If m_PostDML.Trim <> "" Then DMLExists = True
            End If
        End Sub

#End Region

#Region "Inherited from CRObjectIcon Methods and Functions"
        ''' <summary>
        ''' Copies each listed setting into the holder, then lets the base do the same for its own
        ''' members. A new m_ field must be added here and in InitializeSerializedMembers, in
        ''' matching form, or it is lost on Clone and on saving.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            Me.xmlTDMLSACRObject.m_ServerWaitTime = m_ServerWaitTime
            Me.xmlTDMLSACRObject.m_UserName = m_UserName
            Me.xmlTDMLSACRObject.m_Password = m_Password
            Me.xmlTDMLSACRObject.m_HiddenPassword = m_HiddenPassword
            Me.xmlTDMLSACRObject.m_TableName = m_TableName
            Me.xmlTDMLSACRObject.m_Server = m_Server
            Me.xmlTDMLSACRObject.m_Catalog = m_Catalog
            Me.xmlTDMLSACRObject.m_Action = m_Action
            Me.xmlTDMLSACRObject.m_ConnectString = m_ConnectString
            Me.xmlTDMLSACRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            Me.xmlTDMLSACRObject.m_PreDML = m_PreDML
            Me.xmlTDMLSACRObject.m_PostDML = m_PostDML
            Me.xmlTDMLSACRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            Me.xmlTDMLSACRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            Me.xmlTDMLSACRObject.m_DateTimeFormat = m_DateTimeFormat
            Me.xmlTDMLSACRObject.m_CommandTimeout = m_CommandTimeout
            Me.xmlTDMLSACRObject.m_PreTransactionSQL = m_PreTransactionSQL
            Me.xmlTDMLSACRObject.m_PostTransactionSQL = m_PostTransactionSQL
            Me.xmlTDMLSACRObject.m_CreateTableSQL = m_CreateTableSQL
            Me.xmlTDMLSACRObject.m_DropTable = m_DropTable

            Me.xmlTDMLSACRObject.m_DelimiterChar = m_DelimiterChar
            Me.xmlTDMLSACRObject.m_Sessions = m_Sessions
            Me.xmlTDMLSACRObject.m_ErrorLimit = m_ErrorLimit
            Me.xmlTDMLSACRObject.m_Sleep = m_Sleep
            Me.xmlTDMLSACRObject.m_Tenacity = m_Tenacity
            Me.xmlTDMLSACRObject.m_PreRunOSCommand = m_PreRunOSCommand
            Me.xmlTDMLSACRObject.m_PostRunOSCommand = m_PostRunOSCommand
            Me.xmlTDMLSACRObject.m_LoadFile = m_LoadFile
            Me.xmlTDMLSACRObject.m_ControlFile = m_ControlFile
            Me.xmlTDMLSACRObject.m_OutputLogFile = m_OutputLogFile
            Me.xmlTDMLSACRObject.m_RecordStartAt = m_RecordStartAt
            Me.xmlTDMLSACRObject.m_RecordEndAt = m_RecordEndAt
            Me.xmlTDMLSACRObject.m_ErrorTable1 = m_ErrorTable1
            Me.xmlTDMLSACRObject.m_ErrorTable2 = m_ErrorTable2
            Me.xmlTDMLSACRObject.m_Checkpoint = m_Checkpoint
            Me.xmlTDMLSACRObject.m_DataEncryption = m_DataEncryption
            Me.xmlTDMLSACRObject.m_SupportRestarting = m_SupportRestarting
            Me.xmlTDMLSACRObject.m_Command = m_Command
            Me.xmlTDMLSACRObject.m_CommandLineArgs = m_CommandLineArgs
            Me.xmlTDMLSACRObject.m_TempLoadTable = m_TempLoadTable
            Me.xmlTDMLSACRObject.m_TempLoadTableCreateStmt = m_TempLoadTableCreateStmt
            Me.xmlTDMLSACRObject.m_DEFINELayout = m_DEFINELayout
            Me.xmlTDMLSACRObject.m_SCRIPTInsertStmt = m_SCRIPTInsertStmt
            Me.xmlTDMLSACRObject.m_TeradataDateFormat = m_TeradataDateFormat
            Me.xmlTDMLSACRObject.m_AMPCheck = m_AMPCheck
            Me.xmlTDMLSACRObject.m_DateForm = m_DateForm
            Me.xmlTDMLSACRObject.m_WorkingDirectory = m_WorkingDirectory

            Me.xmlTDMLSACRObject.m_WorkTable = m_WorkTable
            Me.xmlTDMLSACRObject.m_LogTable = m_LogTable
            Me.xmlTDMLSACRObject.m_TableWaitHours = m_TableWaitHours
            Me.xmlTDMLSACRObject.m_ImportTasks = m_ImportTasks

            Me.xmlTDMLSACRObject.m_CustomScript = m_CustomScript
            Me.xmlTDMLSACRObject.m_UseCustomScript = m_UseCustomScript
            Me.xmlTDMLSACRObject.m_AbortOnErrorRows = m_AbortOnErrorRows

            Me.xmlTDMLSACRObject.m_RunTime = m_RunTime
            Me.xmlTDMLSACRObject.m_ExecutionOrder = m_ExecutionOrder

            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers: whatever the holder carries replaces the current
        ''' values, including Nothing strings. This is why ValidateObject, BuildDMLLabel and the
        ''' command-line builders turn Nothing into "" before calling Trim.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            m_ServerWaitTime = Me.xmlTDMLSACRObject.m_ServerWaitTime
            m_UserName = Me.xmlTDMLSACRObject.m_UserName
            m_Password = Me.xmlTDMLSACRObject.m_Password
            m_HiddenPassword = Me.xmlTDMLSACRObject.m_HiddenPassword
            m_TableName = Me.xmlTDMLSACRObject.m_TableName
            m_Server = Me.xmlTDMLSACRObject.m_Server
            m_Catalog = Me.xmlTDMLSACRObject.m_Catalog
            m_Action = Me.xmlTDMLSACRObject.m_Action
            m_ConnectString = Me.xmlTDMLSACRObject.m_ConnectString
            m_OtherConnectStringParams = Me.xmlTDMLSACRObject.m_OtherConnectStringParams
            m_PreDML = Me.xmlTDMLSACRObject.m_PreDML
            m_PostDML = Me.xmlTDMLSACRObject.m_PostDML
            m_OnPreDMLFailure = Me.xmlTDMLSACRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = Me.xmlTDMLSACRObject.m_OnPostDMLFailure
            m_DateTimeFormat = Me.xmlTDMLSACRObject.m_DateTimeFormat
            m_CommandTimeout = Me.xmlTDMLSACRObject.m_CommandTimeout
            m_PreTransactionSQL = Me.xmlTDMLSACRObject.m_PreTransactionSQL
            m_PostTransactionSQL = Me.xmlTDMLSACRObject.m_PostTransactionSQL
            m_CreateTableSQL = Me.xmlTDMLSACRObject.m_CreateTableSQL
            m_DropTable = Me.xmlTDMLSACRObject.m_DropTable

            m_DelimiterChar = Me.xmlTDMLSACRObject.m_DelimiterChar
            m_Sessions = Me.xmlTDMLSACRObject.m_Sessions
            m_ErrorLimit = Me.xmlTDMLSACRObject.m_ErrorLimit
            m_Sleep = Me.xmlTDMLSACRObject.m_Sleep
            m_Tenacity = Me.xmlTDMLSACRObject.m_Tenacity
            m_PreRunOSCommand = Me.xmlTDMLSACRObject.m_PreRunOSCommand
            m_PostRunOSCommand = Me.xmlTDMLSACRObject.m_PostRunOSCommand
            m_LoadFile = Me.xmlTDMLSACRObject.m_LoadFile
            m_ControlFile = Me.xmlTDMLSACRObject.m_ControlFile
            m_OutputLogFile = Me.xmlTDMLSACRObject.m_OutputLogFile
            m_RecordStartAt = Me.xmlTDMLSACRObject.m_RecordStartAt
            m_RecordEndAt = Me.xmlTDMLSACRObject.m_RecordEndAt
            m_ErrorTable1 = Me.xmlTDMLSACRObject.m_ErrorTable1
            m_ErrorTable2 = Me.xmlTDMLSACRObject.m_ErrorTable2
            m_Checkpoint = Me.xmlTDMLSACRObject.m_Checkpoint
            m_DataEncryption = Me.xmlTDMLSACRObject.m_DataEncryption
            m_SupportRestarting = Me.xmlTDMLSACRObject.m_SupportRestarting
            m_Command = Me.xmlTDMLSACRObject.m_Command
            m_CommandLineArgs = Me.xmlTDMLSACRObject.m_CommandLineArgs
            m_TempLoadTable = Me.xmlTDMLSACRObject.m_TempLoadTable
            m_TempLoadTableCreateStmt = Me.xmlTDMLSACRObject.m_TempLoadTableCreateStmt
            m_DEFINELayout = Me.xmlTDMLSACRObject.m_DEFINELayout
            m_SCRIPTInsertStmt = Me.xmlTDMLSACRObject.m_SCRIPTInsertStmt
            m_TeradataDateFormat = Me.xmlTDMLSACRObject.m_TeradataDateFormat
            m_AMPCheck = Me.xmlTDMLSACRObject.m_AMPCheck
            m_DateForm = Me.xmlTDMLSACRObject.m_DateForm
            m_WorkingDirectory = Me.xmlTDMLSACRObject.m_WorkingDirectory

            m_WorkTable = Me.xmlTDMLSACRObject.m_WorkTable
            m_LogTable = Me.xmlTDMLSACRObject.m_LogTable
            m_TableWaitHours = Me.xmlTDMLSACRObject.m_TableWaitHours
            m_ImportTasks = Me.xmlTDMLSACRObject.m_ImportTasks

            m_CustomScript = Me.xmlTDMLSACRObject.m_CustomScript
            m_UseCustomScript = Me.xmlTDMLSACRObject.m_UseCustomScript
            m_AbortOnErrorRows = Me.xmlTDMLSACRObject.m_AbortOnErrorRows

            m_RunTime = Me.xmlTDMLSACRObject.m_RunTime
            m_ExecutionOrder = Me.xmlTDMLSACRObject.m_ExecutionOrder

            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Runs every check in turn and gathers all findings rather than stopping at the first.
        ''' Each finding carries "Name (Alias)", type TDMLSA and a severity: Warning for an empty
        ''' column layout or a zero timeout, Informational for an implied start record, and Error
        ''' for the rest. The result is Nothing, not an empty list, when nothing was found, so
        ''' callers must test for Nothing.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList

            'Returns an arraylist of validation warnings / communicates.  
            Dim alWarnings As New ArrayList
            Dim vr As ValidationWarningClass

            '=============================================
            'Column Layout is null
            '=============================================
            If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
                ' A missing layout and a layout with no columns both produce this warning.
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Warning
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "No columns are defined for this object in the ColumnLayout property"
                alWarnings.Add(vr)
            End If

            ' A Nothing server and a blank server give the same error through two branches. The
            ' same pattern repeats for the table, work table and log table names.
            If Not m_Server Is Nothing Then
                If m_Server.Trim = "" Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Error
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "No Server is defined for this object"
                    alWarnings.Add(vr)
                End If
            Else
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "No Server is defined for this object"
                alWarnings.Add(vr)
            End If

            If Not m_TableName Is Nothing Then
                If m_TableName.Trim = "" Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Error
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "No Table name has been defined"
                    alWarnings.Add(vr)
                End If
            Else
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "No Table name has been defined"
                alWarnings.Add(vr)
            End If

            If Not m_WorkTable Is Nothing Then
                If m_WorkTable.Trim = "" Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Error
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "No WorkTable name has been defined"
                    alWarnings.Add(vr)
                End If
            Else
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "No WorkTable name has been defined"
                alWarnings.Add(vr)
            End If

            If Not m_LogTable Is Nothing Then
                If m_LogTable.Trim = "" Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Error
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "No LogTable name has been defined"
                    alWarnings.Add(vr)
                End If
            Else
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "No LogTable name has been defined"
                alWarnings.Add(vr)
            End If

            'Check for Custom Script
            If m_UseCustomScript Then
                ' Checked only while CustomScriptEnabled is True; a blank script with the flag off
                ' is not reported.
                If Not m_CustomScript Is Nothing Then
                    If m_CustomScript.Trim = "" Then
                        vr = New ValidationWarningClass
                        vr.WarningType = ValidationWarningClass.WarningTypes.Error
                        vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                        vr.ObjectType = "TDMLSA"
                        vr.Comment = "The Use Custom Script flag is set to True, however no custom script has been defined."
                        alWarnings.Add(vr)
                    End If
                Else
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Error
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "The Use Custom Script flag is set to True, however no custom script has been defined."
                    alWarnings.Add(vr)
                End If
            End If

            '=============================================
            'Alias cannot be Null (validates all objects)
            '=============================================
            If Me.Alias.Trim = "" Then
                ' Alias and Name are checked regardless of the other settings. Because of Trim, a
                ' name made only of spaces counts as empty.
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Alias cannot be null"
                alWarnings.Add(vr)
            End If

            '=====================================================================
            'Object Name property cannot be Null (validates all CR object types)
            '=====================================================================
            If Me.Name.Trim = "" Then
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Object Name property cannot be null"
                alWarnings.Add(vr)
            End If

            'CommandTimeout = 0
            Try
                If m_CommandTimeout = 0 Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Warning
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    alWarnings.Add(vr)
                End If
            Catch ex As Exception
            End Try

            'Working Directory is required
            'Bug Fix 2008-07-23 When existing DT's are opened the .WorkingDirectory variable is null
            If m_WorkingDirectory Is Nothing Then m_WorkingDirectory = ""

            ' The guard just above replaces a missing working directory with "", so validating an
            ' icon can also change its stored state.
            If m_WorkingDirectory.Trim = "" Then
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Working Directory is a required property"
                alWarnings.Add(vr)
            End If

            'Load File is required
            If m_LoadFile.Trim = "" Then
                ' LoadFile, ControlFile and OutputLogFile each produce their own error when blank,
                ' so all three can appear in one result.
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Load File is a required property"
                alWarnings.Add(vr)
            End If

            'Control File is required
            If m_ControlFile.Trim = "" Then
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Control File is a required property"
                alWarnings.Add(vr)
            End If

            'Output Log File is required
            If m_OutputLogFile.Trim = "" Then
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Output Log File is a required property"
                alWarnings.Add(vr)
            End If

            'Delimiter Char cannot be null
            If m_DelimiterChar.Trim = "" Then
                ' A delimiter that is a single space trims to "" and is reported here as missing.
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Delimiter Char is a required property"
                alWarnings.Add(vr)
            End If

            'Delimiter Char must be a single character
            If m_DelimiterChar.Length > 1 And m_DelimiterChar <> "TAB" Then
                ' Length counts the raw text, and the TAB test is case-sensitive: "|" and "TAB"
                ' pass, while "||" and "tab" are both reported. BuildStarterScript, by contrast,
                ' compares with ToUpper.
                vr = New ValidationWarningClass
                vr.WarningType = ValidationWarningClass.WarningTypes.Error
                vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                vr.ObjectType = "TDMLSA"
                vr.Comment = "Delimiter Char must be a single character, or the word TAB"
                alWarnings.Add(vr)
            End If

            'Additional validation for OUTPUT TDMLSA objects
            Try
                ' hasFastloadFields starts True and turns False as soon as any column has
                ' ShouldWrite set. The error therefore fires when a non-Nothing layout has no
                ' writable column, for example three columns all with ShouldWrite False, and also
                ' for an empty layout.
                If IsOutput = True Then

                    Dim hasFastloadFields As Boolean = True
                    If Not Me.ColumnLayout Is Nothing Then
                        For Each f As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                            If f.ShouldWrite = True Then hasFastloadFields = False
                        Next

                        If hasFastloadFields = True Then
                            vr = New ValidationWarningClass
                            vr.WarningType = ValidationWarningClass.WarningTypes.Error
                            vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                            vr.ObjectType = "TDMLSA"
                            vr.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            alWarnings.Add(vr)
                        End If
                    End If

                End If
            Catch ex As Exception
            End Try

            'RecordStartAt must be less or equal to RecordEndAt
            Try
                ' Only the two half-set cases are judged. End 500 with Start 0 gives an
                ' informational note that the start defaults to 1, and Start 10 with End 0 is an
                ' error. When both are set, or both are 0, this block adds nothing.
                If m_RecordEndAt > 0 And m_RecordStartAt = 0 Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Informational
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "Record Start At defaulted to 1"
                    alWarnings.Add(vr)
                End If
                If m_RecordStartAt > 0 And m_RecordEndAt = 0 Then
                    vr = New ValidationWarningClass
                    vr.WarningType = ValidationWarningClass.WarningTypes.Error
                    vr.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    vr.ObjectType = "TDMLSA"
                    vr.Comment = "If using the Record Start At property, you must also supply a Record End At"
                    alWarnings.Add(vr)
                End If
            Catch ex As Exception
            End Try

            If alWarnings.Count = 0 Then alWarnings = Nothing

            Return alWarnings
        End Function

        ''' <summary>
        ''' Returns the enum member name, for example "UpdateOrInsertNew", which is the same text
        ''' BuildStarterScript compares against.
        ''' </summary>
        Public Function GetActionAsString() As String

            Return m_Action.ToString

        End Function

        ''' <summary>
        ''' Always returns a new, empty list.
        ''' </summary>
        Public Function GetCapableConversions() As Arraylist
            Dim arObjectsToReturn As Arraylist
            arObjectsToReturn = New Arraylist

            Return arObjectsToReturn

        End Function

        ''' <summary>
        ''' Copies the stored connection settings out through the ByRef arguments. There is no data
        ''' source field, so sDataSource always comes back "", and the result is always True.
        ''' </summary>
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String _
                , ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean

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
        ''' sDataSource is accepted but not stored. Once the new values are in place,
        ''' SetTableDefaults fills any blank log, work or error table names from the new table name,
        ''' and BuildConnectString refreshes m_ConnectString. The result is always True.
        ''' </summary>
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, _
                    ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean

            m_TableName = sTblName
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer

            SetTableDefaults()
            BuildConnectString()

            Return True
        End Function

        ''' <summary>
        ''' Joins the parts in a fixed order and omits any that are Nothing or whitespace, except
        ''' Data Source, which is present even when the server is empty. Example: server S, user U,
        ''' password P, no database and extra parameters Mode="x" give Data Source=S;User
        ''' ID=U;Password=P;Mode=""x"" for ForCode, while ForInternal keeps the single quotes. The
        ''' result is also stored in m_ConnectString.
        ''' </summary>
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            'Builds the connect string for the object, no application string is included here
            'ct has two values, ForCode or for Internal use.
            'If ct = ForInternal, no processing will be performed.
            Dim str As String = ""

            str = str & "Data Source=" & m_Server
            If m_UserName IsNot Nothing Then
                If m_UserName.Trim <> "" Then
                    str = str & ";User ID=" & m_UserName
                End If
            End If
            If m_Password IsNot Nothing Then
                If m_Password.Trim <> "" Then
                    str = str & ";Password=" & m_Password
                End If
            End If
            If m_Catalog IsNot Nothing Then
                If Trim(m_Catalog) <> "" Then str = str & ";Database=" & m_Catalog
            End If
            If m_OtherConnectStringParams IsNot Nothing Then
                If m_OtherConnectStringParams.Trim <> "" Then
                    If ct = ConnectStringTypes.ForCode Then
                        ' Doubling only matters when a quote is present, so the InStr test skips
                        ' Replace otherwise. Without quotes both paths append the same text.
                        If InStr(m_OtherConnectStringParams, """", CompareMethod.Binary) > 0 Then
                            'Replace any double quotes with double double quotes ... ex:  replace(" with "" 
                            Dim p As String = m_OtherConnectStringParams.Replace("""", """""")
                            str = str & ";" & p
                        Else
                            str = str & ";" & m_OtherConnectStringParams
                        End If
                    Else
                        str = str & ";" & m_OtherConnectStringParams
                    End If
                End If
            End If
            m_ConnectString = str
            Return m_ConnectString
        End Function

        ''' <summary>
        ''' Refreshes m_ConnectString with the quote-doubling form. The return value is the LoadFile
        ''' setting, not the connect string, so callers that need the string read m_ConnectString
        ''' afterwards, as TDDNConnectString does.
        ''' </summary>
        Public Function BuildConnectString() As String
            'This is called:  A) When the document is being serialized for output
            '                   to be read by the Window's Service / Application Host
            '                   and B) by the GUI

            'Add the standard connection string
            'Ex: The host value can have the following values.
            'localhost
            'databaseservername
            'databaseservername\instancename
            'xx.xx.xx.xx\instancename      
            'if the ValtaTec server and the db server have different authentication methods

            Call _BuildConnectString(ConnectStringTypes.ForCode)

            Return m_LoadFile
        End Function

        ''' <summary>
        ''' Returns the built string itself, with any quotes in the extra parameters left as typed.
        ''' </summary>
        Public Function BuildConnectStringInternal() As String
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function

        ''' <summary>
        ''' Same layout as _BuildConnectString, but the password becomes one asterisk per character
        ''' ("secret" shows as six asterisks) and quotes are never doubled. It also overwrites
        ''' m_ConnectString with this masked text, which stays there until another builder runs.
        ''' </summary>
        Public Function BuildViewableConnectString() As String
            'This is called by the GUI when the ConnectString property is used.
            'It just masks (replaces the password with *'s

            Dim str As String = ""
            Dim strPass As String = ""
            Dim i As Integer
            ' The mask uses the untrimmed length, so leading and trailing spaces are counted. A
            ' password made only of spaces is left out of the string by the Trim test below.
            If m_Password IsNot Nothing Then
                If m_Password.Length > 0 Then
                    For i = 0 To m_Password.Length - 1
                        strPass = strPass & "*"
                    Next
                End If
            End If

            str = str & "Data Source=" & m_Server
            If m_UserName IsNot Nothing Then
                If m_UserName.Trim <> "" Then
                    str = str & ";User ID=" & m_UserName
                End If
            End If
            If m_Password IsNot Nothing Then
                If m_Password.Trim <> "" Then
                    str = str & ";Password=" & strPass
                End If
            End If
            If m_Catalog IsNot Nothing Then
                If Trim(m_Catalog) <> "" Then str = str & ";Database=" & m_Catalog
            End If
            If m_OtherConnectStringParams IsNot Nothing Then
                If m_OtherConnectStringParams.Trim <> "" Then str = str & ";" & m_OtherConnectStringParams
            End If
            m_ConnectString = str
            Return m_ConnectString

        End Function

        ''' <summary>
        ''' F4 refreshes the property window with True, where selection passes False. It places the
        ''' window at the same thirds and fifths of the container's extents as FileStructureChanged.
        ''' </summary>
        Private Sub TDMLSACRObjectIcon_F4()
            'Add handler for F4 keypress while the icon's focus is selected in The
            'embedded DesignPanel icon container
            'Get the passed container's container rectangle
            Dim winPosX As Integer = CInt((Me.Container.Left + Me.Container.Width) / 3)
            Dim winPosY As Integer = CInt((Me.Container.Top + Me.Container.Height) / 5)
            'Pass all object properties to the grid object.
            Me.XDocument.ShowProperties(True, Me, Me.Name, winPosX, winPosY)
        End Sub

        Private Sub TDMLSACRObjectIcon_Selected()
            'Get the passed container's container rectangle
            Dim winPosX As Integer = CInt((Me.Container.Left + Me.Container.Width) / 3)
            Dim winPosY As Integer = CInt((Me.Container.Top + Me.Container.Height) / 5)
            Me.XDocument.ShowProperties(False, Me, Me.Name, winPosX, winPosY)
        End Sub

#End Region

#Region "Header Definition Populator..."
        ''' <summary>
        ''' Builds the redirect text "&lt;control &gt;log" into m_CommandLineArgs, wrapping a name
        ''' that contains a space in double quotes. With the defaults this gives &lt;mlCommands.txt
        ''' &gt;mlLog.txt; a control file "my ctl.txt" gives &lt;"my ctl.txt" &gt;mlLog.txt. Nothing
        ''' file names become "" first, so the stored fields change too.
        ''' </summary>
        Public Sub BuildCommandLineArgs()

            Me.m_CommandLineArgs = ""

            If m_ControlFile Is Nothing Then m_ControlFile = ""
            If m_OutputLogFile Is Nothing Then m_OutputLogFile = ""

            'Add " around a path if required
            Dim mlc As String
            If InStr(m_ControlFile, " ") > 0 Then
                mlc = """" & m_ControlFile & """"
            Else
                mlc = m_ControlFile
            End If

            Dim mle As String
            If InStr(m_OutputLogFile, " ") > 0 Then
                mle = """" & m_OutputLogFile & """"
            Else
                mle = m_OutputLogFile
            End If
            m_CommandLineArgs = "<" & mlc & " >" & mle

        End Sub

        ''' <summary>
        ''' Same redirect text with "end" in front of both names, returned only; m_CommandLineArgs
        ''' is left as it was. The defaults give &lt;endmlCommands.txt &gt;endmlLog.txt. The prefix
        ''' goes before the whole value, so a value that includes a directory becomes
        ''' endC:\jobs\x.txt.
        ''' </summary>
        Public Function BuildENDLOADINGCommandLineArgs() As String
            Dim cla As String = ""

            If m_ControlFile Is Nothing Then m_ControlFile = ""
            If m_OutputLogFile Is Nothing Then m_OutputLogFile = ""

            'Add " around a path if required
            Dim mlc As String
            If InStr(m_ControlFile, " ") > 0 Then
                mlc = """end" & m_ControlFile & """"
            Else
                mlc = "end" & m_ControlFile
            End If

            Dim mle As String
            If InStr(m_OutputLogFile, " ") > 0 Then
                mle = """end" & m_OutputLogFile & """"
            Else
                mle = "end" & m_OutputLogFile
            End If

            cla = "<" & mlc & " >" & mle

            Return cla
        End Function

        ''' <summary>
        ''' Produces CREATE TABLE text from every column in ColumnLayout, regardless of ShouldWrite,
        ''' asking each column for its definition against the type set named in GetTypes. The
        ''' firstpass flag puts ", " before every column but the first. Two columns give "CREATE
        ''' TABLE T( def1, def2  );", and a Nothing layout gives "CREATE TABLE T(   );".
        ''' </summary>
        Public Function GenerateCreateTable(ByVal tbl As String) As String
            Dim firstpass As Boolean = True
            Dim str As String
            Dim rowset As New CRFs.CRStructure.DBTypeMappingFunctions
            Dim s As String = " "

            str = "CREATE TABLE " & tbl & "(" & s
            Dim fstr As String
            If Not Me.ColumnLayout Is Nothing Then
                For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                    If firstpass = True Then
                        firstpass = False
                        fstr = ""
                    Else
                        fstr = "," & s
                        str = str & fstr
                    End If
                    str = str & fs.GetCreateTableDefinition(rowset.DBTypes.GetTypes("Teradata"))
                Next
            End If

            str = str & " " & s & ");"

            Return str
        End Function

        ''' <summary>
        ''' Builds INSERT ... VALUES from the columns with ShouldWrite set. Each value is the
        ''' colon-prefixed name of the .FIELD that BuildInputTextFileDefinition declares for that
        ''' column. actColName starts empty and becomes ", " after the first written column, so
        ''' columns A (written), B (not written) and C (written) in table T give "INSERT INTO T (A,
        ''' C) VALUES(:A, :C);" followed by two spaces.
        ''' </summary>
        Public Function BuildMultiLoadScriptINSERTStmt(ByVal tbl As String) As String
            Dim str As String = ""
            Dim firstpass As Boolean = True
            Dim actColName As String = ""
            '======= Insert ======
            Dim s As String = " "

            str = "INSERT INTO " & tbl & s
            'Column Names
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.ShouldWrite Then
                    If firstpass Then
                        firstpass = False
                        str = str & "("
                    Else
                        actColName = ", "
                    End If
                    str = str & actColName & fs.ActualColumnName
                End If
            Next
            str = str & ")"
            'Column Values
            firstpass = True
            actColName = ""
            ' The flag and separator are reset before this loop. Without the reset, " VALUES("
            ' would never be written and the first value would be preceded by ", ".
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.ShouldWrite Then
                    If firstpass Then
                        firstpass = False
                        str = str & " VALUES("
                    Else
                        actColName = ", "
                    End If
                    str = str & actColName & ":" & fs.ActualColumnName
                End If
            Next
            str = str & ");"

            Return str & s & s

        End Function

        ''' <summary>
        ''' SET lists the written non-key columns, and WHERE lists every key column, written or not,
        ''' joined with AND. Key K with written columns A and B in table T gives "UPDATE T SET A =
        ''' :A, B = :B WHERE (K = :K);". With keys K1 and K2 the clause becomes (K1 = :K1 AND K2 =
        ''' :K2).
        ''' </summary>
        Public Function BuildMultiLoadScriptUPDATEStmt(ByVal tbl As String) As String
            Dim str As String = ""
            Dim firstpass As Boolean = True
            Dim actColName As String = ""
            '======= Update ======
            Dim s As String = " "

            str = "UPDATE " & tbl & " SET "
            'Column Names
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.ShouldWrite = True Then
                    If fs.IsKey = False Then
                        If firstpass = True Then
                            firstpass = False
                            actColName = ""
                        Else
                            actColName = ", "
                        End If
                        str = str & actColName & fs.ActualColumnName & " = " & ":" & fs.ActualColumnName
                    End If
                End If
            Next
            str = str & " WHERE ("

            firstpass = True
            actColName = ""
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.IsKey Then
                    If firstpass Then
                        firstpass = False
                        actColName = ""
                    Else
                        actColName = " AND "
                    End If
                    str = str & actColName & fs.ActualColumnName & " = " & ":" & fs.ActualColumnName
                End If
            Next
            str = str & ");"
            Return str & s & s

        End Function

        ''' <summary>
        ''' Matches rows on every key column with AND and ignores ShouldWrite. Key K in table T
        ''' gives "DELETE FROM T  WHERE (K = :K);", with two spaces before WHERE and two trailing
        ''' spaces.
        ''' </summary>
        Public Function BuildMultiLoadScriptDELETEStmt(ByVal tbl As String) As String
            Dim str As String = ""
            Dim firstpass As Boolean = True
            Dim actColName As String = ""
            '======= Delete ======
            Dim s As String = " "

            str = "DELETE FROM " & tbl & " "

            str = str & " WHERE ("

            firstpass = True
            actColName = ""
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.IsKey Then
                    If firstpass Then
                        firstpass = False
                        actColName = ""
                    Else
                        actColName = " AND "
                    End If
                    str = str & actColName & fs.ActualColumnName & " = " & ":" & fs.ActualColumnName
                End If
            Next
            str = str & ");"
            Return str & s & s

        End Function

        ''' <summary>
        ''' Builds INSERT INTO the target, then SELECT of the same written columns FROM the staging
        ''' table. Both table names come from the fields rather than a parameter, and the text ends
        ''' without a semicolon: "INSERT INTO T (A, C) SELECT A, C FROM T_BISFL". BuildStarterScript
        ''' does not use this statement.
        ''' </summary>
        Public Function BuildMultiLoadAPPENDSQLStmt() As String
            Dim str As String = ""
            Dim firstpass As Boolean = True
            Dim actColName As String = ""
            '======= Insert ======
            Dim s As String = " "

            'Do the INSERT INTO 
            str = "INSERT INTO " & m_TableName & s
            'Column Names
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.ShouldWrite Then
                    If firstpass Then
                        firstpass = False
                        str = str & "("
                    Else
                        actColName = ", "
                    End If
                    str = str & actColName & fs.ActualColumnName
                End If
            Next
            str = str & ")"

            'Do the SELECT statement
            str = str & " SELECT "
            firstpass = True
            actColName = ""
            For Each fs As CRFs.CRStructure.FileStructure In Me.ColumnLayout
                If fs.ShouldWrite Then
                    If firstpass Then
                        firstpass = False
                    Else
                        actColName = ", "
                    End If
                    str = str & actColName & fs.ActualColumnName
                End If
            Next
            'Add the FROM Clause
            str = str & " FROM " & m_TempLoadTable


            Return str & s & s

        End Function

        ''' <summary>
        ''' Writes the layout named input_layout, which the IMPORT line in BuildStarterScript refers
        ''' to by that name. It has one VARCHAR .FIELD per column in ColumnLayout order, written or
        ''' not, each on its own line.
        ''' </summary>
        Public Function BuildInputTextFileDefinition() As String
            Dim str As String = ""
            Dim firstpass As Boolean = True
            Dim nt As CRFs.CRStructure.FileStructure
            Dim s As String = vbNewLine

            'Field definition
            str = ".LAYOUT input_layout; " & s
            Dim tl As Integer
            For Each nt In Me.ColumnLayout
                'This must include any Decimal points, as well as any Negative Signs in the Length of a number
                tl = nt.ColumnSize + nt.ColumnDecs 'etc.
                ' Width is ColumnSize plus ColumnDecs; for example, a column Amount with size 10
                ' and 2 decimals gives .FIELD Amount * VARCHAR(12);
                str = str & ".FIELD " & nt.ActualColumnName & " * " & "VARCHAR(" & tl.ToString & "); " & s
            Next

            Return str & s

        End Function

        ''' <summary>
        ''' Starts the label named DML_LABEL, which the IMPORT line applies by that name.
        ''' UpdateOrInsertNew adds DO INSERT FOR MISSING UPDATE ROWS, then each non-blank
        ''' ImportTasks line follows, separated by single spaces; the caller appends the semicolon.
        ''' ImportTasks "IGNORE DUPLICATE INSERT ROWS" gives ".DML LABEL DML_LABEL IGNORE DUPLICATE
        ''' INSERT ROWS ".
        ''' </summary>
        Public Function BuildDMLLabel() As String
            Dim str As String = ""
            Dim pars() As String
            Dim pars2() As String = {vbNewLine, Chr(10)}
            Dim p As String = ""
            Dim i As Integer
            Dim s As String = " "
            str = str & ".DML LABEL DML_LABEL" & s

            If m_Action = TDMLSAActions.UpdateOrInsertNew Then
                str = str & "DO INSERT FOR MISSING UPDATE ROWS" & s
            End If

            If m_ImportTasks Is Nothing Then m_ImportTasks = ""
            If m_ImportTasks.Trim <> "" Then
                ' Splitting on both CR LF and a bare LF accepts either line ending. The split
                ' drops empty pieces, and the Trim test below drops whitespace-only ones.
                pars = m_ImportTasks.Split(pars2, StringSplitOptions.RemoveEmptyEntries)
                For i = 0 To pars.GetUpperBound(0)
                    p = pars(i)
                    If p IsNot Nothing Then
                        If p.Trim <> "" Then
                            str = str & p & s
                        End If
                    End If
                Next
            End If
            Return str
        End Function

#End Region

#Region "LogTable, WorkTable and ErrorTble Setter"
        Public Sub SetTableDefaults()

            If m_TableName Is Nothing Then
                m_TableName = ""
            End If
            ' Fills only names that are Nothing or blank, using the trimmed table name, so " SALES
            ' " yields SALES_ET1, SALES_ET2, SALES_LG and SALES_WT. Names that already exist are
            ' kept, so renaming the table later leaves them unchanged. With a blank table name
            ' nothing is derived. Each name is tested for Nothing first, so the Trim that follows
            ' never runs on Nothing.
            If m_TableName.Trim <> "" Then
                'Bug Fix 2008-04-29 ErrorTable 1 
                If m_ErrorTable1 Is Nothing Then
                    m_ErrorTable1 = m_TableName.Trim & "_ET1"
                End If
                If m_ErrorTable1.Trim = "" Then
                    m_ErrorTable1 = m_TableName.Trim & "_ET1"
                End If
                If m_ErrorTable2 Is Nothing Then
                    m_ErrorTable2 = m_TableName.Trim & "_ET2"
                End If
                If m_ErrorTable2.Trim = "" Then
                    m_ErrorTable2 = m_TableName.Trim & "_ET2"
                End If
                If m_LogTable Is Nothing Then
                    m_LogTable = m_TableName.Trim & "_LG"
                End If
                If m_LogTable.Trim = "" Then
                    m_LogTable = m_TableName.Trim & "_LG"
                End If

                If m_WorkTable Is Nothing Then
                    m_WorkTable = m_TableName.Trim & "_WT"
                End If
                If m_WorkTable.Trim = "" Then
                    m_WorkTable = m_TableName.Trim & "_WT"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the whole control script from the current fields in a fixed order: log table,
        ''' optional DATEFORM, LOGON, optional pre OS command, optional DROP and CREATE, DELETE for
        ''' ClearThenInsert, and the BEGIN IMPORT block. Then come the field layout, the DML label,
        ''' the statements for the action, IMPORT, END, the optional post OS command and LOGOFF. It
        ''' does not read CustomScript, CustomScriptEnabled, PreDML or PostDML.
        ''' </summary>
        Public Function BuildStarterScript() As String

            '===========================================
            'Collect all of the settings used by the script
            '===========================================
            Dim ctrlFileName As String = Me.m_ControlFile                              'control file name
            Dim strDelimiterChar As String = Me.m_DelimiterChar                        'load file delimiter
            Dim strLoadFilePath As String
            Dim strSessions As String = Me.m_Sessions
            Dim strErrorLimit As String = Me.m_ErrorLimit.ToString
            Dim strSleep As String = Me.m_Sleep.ToString
            Dim strTenacity As String = Me.m_Tenacity.ToString
            Dim strServer As String = Me.m_Server
            Dim strUserName As String = Me.m_UserName
            Dim strPassword As String = Me.m_Password
            Dim strCatalog As String = Me.m_Catalog
            Dim strPreRunOSCommand As String = Me.m_PreRunOSCommand
            Dim strTableName As String = Me.m_TableName
            Dim CreateTableSQL As String = Me.m_CreateTableSQL
            ' Every statement is built up front whatever the action; only those the action needs
            ' are appended further down.
            Dim strInputTableLayout As String = Me.BuildInputTextFileDefinition()
            Dim strLoadFile As String = Me.m_LoadFile
            Dim strRecordStart As String = Me.m_RecordStartAt.ToString
            Dim strRecordEnd As String = Me.m_RecordEndAt.ToString
            Dim strCheckpoint As String = Me.m_Checkpoint.ToString
            Dim strIMInsertStmt As String = Me.BuildMultiLoadScriptINSERTStmt(Me.m_TableName)
            Dim strPostRunOSCommand As String = Me.m_PostRunOSCommand
            Dim blnDropTable As Boolean = Me.m_DropTable
            Dim strAction As String = Me.m_Action.ToString
            Dim strErrorTable1 As String = Me.m_ErrorTable1
            Dim strErrorTable2 As String = Me.m_ErrorTable2
            Dim strDataEncryption As String = Me.m_DataEncryption.ToString
            Dim strAMPCheck As String = Me.m_AMPCheck.ToString
            Dim strDateForm As String = Me.m_DateForm.ToString
            Dim strWorktable As String = Me.m_WorkTable
            Dim strLogTable As String = Me.m_LogTable
            ' Read through the TableWaitHours property. CStr gives "0" for zero, which the BEGIN
            ' block test uses to leave out TABLEWAIT.
            Dim strTableWaitHours As String = CStr(Me.TableWaitHours)
            Dim strRunDML As String = Me.BuildDMLLabel()
            Dim strUPDATEStmt As String = Me.BuildMultiLoadScriptUPDATEStmt(Me.m_TableName)
            Dim strDELETEStmt As String = Me.BuildMultiLoadScriptDELETEStmt(Me.m_TableName)

            Dim sbOut As System.Text.StringBuilder
            Dim j As String

            sbOut = New System.Text.StringBuilder
            ' Lines end with CR LF; the layout text from BuildInputTextFileDefinition uses
            ' vbNewLine, which is the same pair.
            j = Chr(13) & Chr(10)

            strLoadFilePath = ""

            sbOut.Append("/* =========================================================== */" & j)
            sbOut.Append("/* Generated by ValtaTec Integration Studio                     */" & j)
            ' The header carries the current date and time, so two scripts built from identical
            ' settings differ in this line.
            sbOut.Append("/* " & Now.ToLongDateString & " " & Now.ToLongTimeString & "   */" & j)
            sbOut.Append("/* =========================================================== */" & j)
            sbOut.Append("/*                                                             */" & j)

            '===========================================
            'Add in the default settings and overrides for all MultiLoad jobs
            '===========================================
            'Set MultiLoad run defaults
            sbOut.Append("/* Set the log table                                           */" & j)
            ' The log table name is written as stored; SetTableDefaults normally fills it as the
            ' table name plus _LG.
            sbOut.Append(".LOGTABLE " & strLogTable & ";" & j)

            ' Only ANSIDATE or INTEGERDATE produce a DATEFORM line.
            If strDateForm.Trim <> "DEFAULT" Then sbOut.Append("DATEFORM " & strDateForm & ";" & j)

            sbOut.Append(" " & j)
            sbOut.Append("/* Login                                                       */" & j)
            ' The logon takes the form server/user,password; the password is written into the
            ' script text as stored. The Catalog setting is not used anywhere in the script.
            sbOut.Append("LOGON " & strServer & "/" & strUserName & "," & strPassword & ";" & j)
            sbOut.Append(" " & j)

            If strPreRunOSCommand Is Nothing Then strPreRunOSCommand = ""
            ' The command text is placed between single quotes exactly as stored.
            If strPreRunOSCommand.Trim <> "" Then
                sbOut.Append("/* ======================================================= */" & j)
                sbOut.Append("/* PRE - OS shell command                                  */" & j)
                sbOut.Append("/* ======================================================= */" & j)
                sbOut.Append("SYSTEM '" & strPreRunOSCommand & "';" & j)
                sbOut.Append(" " & j)
            End If

            '===========================================
            'Create Table (if necessary)
            '===========================================
            sbOut.Append("/* =========================================================== */" & j)
            sbOut.Append("/* CREATE TABLE statements                                     */" & j)
            sbOut.Append("/* =========================================================== */" & j)
            ' The block header is written even when there is no CREATE statement. When
            ' CreateTableSQL has text, DROP TABLE comes first if DropTable is set, and a semicolon
            ' is appended to the stored text.
            If CreateTableSQL Is Nothing Then CreateTableSQL = ""
            If CreateTableSQL.Trim <> "" Then
                If blnDropTable Then sbOut.Append("DROP TABLE " & strTableName & ";" & j)
                sbOut.Append(CreateTableSQL & ";" & j)
            End If
            sbOut.Append(" " & j)

            '===========================================
            'Delete Table (if necessary)
            '===========================================
            If strAction = "ClearThenInsert" Then
                ' ClearThenInsert empties the target before the BEGIN block, so the table is
                ' cleared before any data is loaded.
                sbOut.Append("DELETE FROM " & strTableName & " ALL;" & j)
                sbOut.Append(" " & j)
            End If

            '==================================================
            'Begin Import MLOAD
            '==================================================
            sbOut.Append(".BEGIN IMPORT MLOAD TABLES " & strTableName & j)
            sbOut.Append("WORKTABLES" & j)
            sbOut.Append(strWorktable & j)
            sbOut.Append("ERRORTABLES" & j)
            sbOut.Append(strErrorTable1 & j)
            sbOut.Append(strErrorTable2 & j)
            sbOut.Append("ERRLIMIT " & strErrorLimit & j)
            sbOut.Append("SESSIONS " & strSessions & j)
            sbOut.Append("SLEEP " & strSleep & j)
            sbOut.Append("TENACITY " & strTenacity & j)
            sbOut.Append("CHECKPOINT " & strCheckpoint & j)
            ' TABLEWAIT is left out when the hours are 0, while DATAENCRYPTION is written for both
            ' ON and OFF.
            If strTableWaitHours <> "0" Then sbOut.Append("TABLEWAIT " & strTableWaitHours & j)
            If strAMPCheck <> "DEFAULT" Then sbOut.Append("AMPCHECK " & strAMPCheck & j)
            sbOut.Append("DATAENCRYPTION " & strDataEncryption & j)
            'In theory .BEGIN MLOAD has a nested ; as well as a ; at the end.
            'I believe that the Nested parsing is done to determine whether or not to 
            'treat commas in the Table List differently from commas in other commandlines
            sbOut.Append(";" & j)

            '===========================================
            'Define Input Text Layout
            '===========================================
            sbOut.Append(" " & j)
            'FileLayout Code Snippet
            sbOut.Append(strInputTableLayout.Replace("<CRNL>", vbCrLf) & j)

            'Add in the ImportTasks (if any)
            sbOut.Append(" " & j)
            ' The label text already ends with a space; the semicolon that closes it is added
            ' here.
            sbOut.Append(strRunDML & ";" & j)
            sbOut.Append(" " & j)

            '===========================================
            'Insert or Update or Both ...
            '===========================================
            If strAction = "UpdateOnly" Or strAction = "UpdateOrInsertNew" Then
                ' UpdateOrInsertNew gets the UPDATE here and the INSERT below, in that order,
                ' matching the DO INSERT FOR MISSING UPDATE ROWS clause that BuildDMLLabel adds
                ' for this action.
                sbOut.Append(strUPDATEStmt & j)
                sbOut.Append(" " & j)
            End If

            If strAction = "InsertOnly" Or strAction = "ClearThenInsert" Or strAction = "UpdateOrInsertNew" Then
                sbOut.Append(strIMInsertStmt & j)
                sbOut.Append(" " & j)
            End If

            If strAction = "DeleteOnKeyMatch" Then
                sbOut.Append(strDELETEStmt & j)
                sbOut.Append(" " & j)
            End If

            'LoadFile Code Snippet
            strLoadFilePath = ""
            ' Load file C:\d.txt, start 5, end 100 and delimiter | give ".IMPORT INFILE C:\d.txt
            ' FROM 5 THRU 100 FORMAT VARText '|' LAYOUT input_layout APPLY DML_LABEL;". With both
            ' bounds 0, FROM and THRU are omitted. The path is not quoted, and TAB in any letter
            ' case becomes the hex literal '09'XC.
            strLoadFilePath = strLoadFilePath & ".IMPORT INFILE " & strLoadFile
            If strRecordStart <> "0" Then
                strLoadFilePath = strLoadFilePath & " FROM " & strRecordStart
            End If
            If strRecordEnd <> "0" Then
                strLoadFilePath = strLoadFilePath & " THRU " & strRecordEnd
            End If
            If strDelimiterChar.ToUpper = "TAB" Then
                strLoadFilePath = strLoadFilePath & " FORMAT VARText '09'XC " &
                         "LAYOUT input_layout APPLY DML_LABEL;"
            Else
                strLoadFilePath = strLoadFilePath & " FORMAT VARText '" &
                         strDelimiterChar & "' " & "LAYOUT input_layout APPLY DML_LABEL;"
            End If
            sbOut.Append(strLoadFilePath & j)
            sbOut.Append(" " & j)

            '===========================================
            'End Import
            '===========================================
            sbOut.Append(".END MLOAD;" & j)
            sbOut.Append(" " & j)

            '===========================================
            'Add in the PostRunOSCommand (if any)
            '===========================================
            If strPostRunOSCommand Is Nothing Then strPostRunOSCommand = ""
            If strPostRunOSCommand.Trim <> "" Then
                sbOut.Append("/* ================================================ */" & j)
                sbOut.Append("/* POST - OS shell command                          */" & j)
                sbOut.Append("/* ================================================ */" & j)
                sbOut.Append("SYSTEM '" & strPostRunOSCommand & "';" & j)
                sbOut.Append(" " & j)
            End If


            ' Every script closes with LOGOFF, after the optional post OS command.
            sbOut.Append(".LOGOFF;" & j)
            sbOut.Append(" " & j)

            Return sbOut.ToString

        End Function


#End Region

#Region "Member Properties"

        ''' <summary>
        ''' Runtime connection handle, excluded from XML and hidden from the grid. It returns
        ''' whatever SetExternalMembers or the designer constructor supplied, or Nothing on a fresh
        ''' clone.
        ''' </summary>
        <XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property

        <XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        Public Property WaitTime() As Integer
            Get
                ' Hidden and XmlIgnore, yet the value still travels through the holder as
                ' m_ServerWaitTime.
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property

        <Category("Connection Settings")> _
        <XmlIgnore()> _
        <Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> _
        Public Property ConnectStringOtherParams() As String
            Get
                Return m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                ' Connection-related setters such as this one call BuildConnectString, so
                ' m_ConnectString follows the edit before the document is marked changed.
                m_OtherConnectStringParams = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <System.ComponentModel.Browsable(False)> _
        <Category("Data Settings")> _
        Public Property DataProvider() As String
            Get
                Return m_DNSName
            End Get
            Set(ByVal Value As String)
                m_DNSName = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Connection Settings")> _
        <XmlIgnore()> _
        <Description("Max seconds to wait for a command to complete")> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative values are clamped, so -30 is stored as 0, which ValidateObject then
                ' reports as a possible indefinite wait.
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL")> _
        <Editor(GetType(UITypePreDMLEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                ' Setting PreDML or PostDML does not recompute DMLExists; that is done by
                ' UpdateDMLExists, which SetExternalMembers calls.
                m_PreDML = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("SQL")> _
        <Editor(GetType(UITypePostDMLEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        <Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
        Public Property PostDML() As String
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
        Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings")> _
        <Browsable(False)> _
        <XmlIgnore()> _
        Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Description("Action to take if PreDML Statement fails")> _
        <Category("SQL")> _
        Public Property OnPreDMLFailure() As TDMLSACRObjectIcon.TDMLSAPrePostActions
            Get
                Return Me.m_OnPreDMLFailure
            End Get
            Set(ByVal Value As TDMLSACRObjectIcon.TDMLSAPrePostActions)
                Me.m_OnPreDMLFailure = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Description("Action to take if PosTDMLSA Statement fails")> _
        <Category("SQL")> _
        <XmlIgnore()> _
        Public Property OnPostDMLFailure() As TDMLSACRObjectIcon.TDMLSAPrePostActions
            Get
                Return Me.m_OnPostDMLFailure
            End Get
            Set(ByVal Value As TDMLSACRObjectIcon.TDMLSAPrePostActions)
                Me.m_OnPostDMLFailure = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Editor(GetType(UITypeCreateTableEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        <Description("Create table statement: used to pre-create an output table prior to running the job")> _
        <Category("SQL")> _
        Public Property CreateTable() As String
            Get
                ' The getter replaces Nothing with "" and stores it, so reading the property can
                ' change the field.
                If m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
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

        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property GetDropTableStatement() As String
            Get
                ' Returns the statement without a semicolon, for example "DROP TABLE T", or ""
                ' when DropTable is off.
                If m_DropTable = True Then
                    Return "DROP TABLE " & m_TableName
                Else
                    Return ""
                End If
            End Get

        End Property

        <Category("Connection Settings")> _
        <Description("Username and Password used to connect to the data source")> _
        <Editor(GetType(UITypeUserPassEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        Public Property SignOn() As String
            Get
                ' The grid shows the user name under SignOn; the password has its own property,
                ' which is hidden from the grid.
                Return m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("Data Settings")> _
        <Description("Database Table name")> _
        <Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
                If m_TempLoadTable Is Nothing Then m_TempLoadTable = ""
                ' A staging name is derived only if Action is already InsertOnly when the table
                ' name is set and no staging name exists yet. With Action InsertOnly, setting T
                ' gives T_BISFL, but changing the action afterwards derives nothing. The name is
                ' used untrimmed here, unlike in SetTableDefaults, which then fills blank log,
                ' work and error names.
                If m_Action = TDMLSAActions.InsertOnly And m_TempLoadTable.Trim = "" Then
                    m_TempLoadTable = m_TableName & "_BISFL"
                End If
                Me.SetTableDefaults()
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property TempLoadTableName() As String
            Get
                Return m_TempLoadTable
            End Get
            Set(ByVal Value As String)
                m_TempLoadTable = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Category("Connection Settings")> _
        <Description("Database Server name")> _
        Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Description("Database if applicable")> _
        <Category("Connection Settings")> _
        Public Property Database() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                Me.BuildConnectString()
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        <Description("ClearThenInsert will automatically clear out the destination table, then MultiLoad the data.  " & _
                "InsertOnly will MultiLoad the data into a temporary load table (TempLoadTableName), then insert " & _
                "the records into the output table via a INSERT INTO...SELECT FROM statement")> _
        Public Property Action() As TDMLSAActions
            Get
                Return Me.m_Action
            End Get
            Set(ByVal Value As TDMLSAActions)
                Me.m_Action = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        <Description("When should this object execute?")> _
        Public Property Execute() As TDMLSARuntimes
            Get
                Return Me.m_RunTime
            End Get
            Set(ByVal Value As TDMLSARuntimes)
                Me.m_RunTime = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("When multiple Execute objects exist, this determines the order in which they are " & _
                   "executed. Not used when object is part of a Sequence.")> _
        <XmlIgnore()> _
        <Browsable(True)> _
        Public Property ExecutionOrder() As Integer
            Get
                Return m_ExecutionOrder
            End Get
            Set(ByVal Value As Integer)
                'Ensure no other object has this value
                Dim eo As New ExecutionOrder
                ' The check receives the document, the run time's name and the candidate value. On
                ' a clash a message box is shown and the previous order is kept; the document is
                ' marked changed only when the new value is accepted.
                If eo.DoesExecutionOrderExist(Me.XDocument, Me.m_RunTime.ToString, Value) Then
                    MsgBox("Execution Order must be a unique integer value across all execution based objects " & _
                           "(Fastload, Execute, and/or FTP)", MsgBoxStyle.OkOnly, "Warning")
                Else
                    m_ExecutionOrder = Value
                    Me.SetDocChanged(True)
                End If
                eo = Nothing
            End Set
        End Property

        <Category("Connection Settings")> _
        <XmlIgnore()> _
        <Description("Connect String used for this Data Object")> _
        ReadOnly Property ConnectString() As String
            Get
                ' Each read rebuilds the masked string and leaves it in m_ConnectString.
                Return Me.BuildViewableConnectString
            End Get
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        ReadOnly Property TDDNConnectString() As String
            Get
                ' Forces the full, quote-doubling build and returns the field that build filled,
                ' not BuildConnectString's return value.
                Call Me.BuildConnectString()
                Return m_ConnectString
            End Get
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property DateTimeFormat() As String
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property TeradataDateFormat() As String
            Get
                Return m_TeradataDateFormat
            End Get
            Set(ByVal Value As String)
                m_TeradataDateFormat = Value
                Me.SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property UseStoredProcedures() As Boolean
            Get
                ' Always False; the setter discards its value.
                Return False
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Command() As String
            Get
                Return m_Command
            End Get
            Set(ByVal Value As String)
                m_Command = Value
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property CommandLineArgs() As String
            Get
                Return m_CommandLineArgs
            End Get
            Set(ByVal Value As String)
                m_CommandLineArgs = Value
            End Set
        End Property

        <Description("Load file column delimiter character.  Enter a single character, or the word: TAB")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property DelimiterChar() As String
            Get
                Return m_DelimiterChar
            End Get
            Set(ByVal Value As String)
                ' Nothing is checked on assignment; ValidateObject reports a value that is blank,
                ' or longer than one character and not TAB.
                m_DelimiterChar = Value
            End Set
        End Property

        <Description("The SESSIONS command specifies how many MultiLoad sessions will be logged on when you " & _
        "enter a LOGON command and, optionally, the minimum number of sessions required to run the job.")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property Sessions() As String
            Get
                Return m_Sessions
            End Get
            Set(ByVal Value As String)
                m_Sessions = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("The ERRLIMIT command limits the number of records that can be rejected while " & _
                     "inserting data into the MultiLoad table.")> _
        <XmlIgnore()> _
        Public Property ErrorLimit() As Integer
            Get
                Return m_ErrorLimit
            End Get
            Set(ByVal Value As Integer)
                m_ErrorLimit = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("The SLEEP command specifies the number of minutes that the MultiLoad utility " & _
                     "pauses before retrying a logon")> _
        <XmlIgnore()> _
        Public Property Sleep() As Integer
            Get
                Return m_Sleep
            End Get
            Set(ByVal Value As Integer)
                m_Sleep = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        <Description("The TENACITY command specifies the number of hours that the MultiLoad utility " & _
                     "continues trying to log on when the maximum number of load operations are already " & _
                     "running on the Teradata Database.")> _
        Public Property Tenacity() As Integer
            Get
                Return m_Tenacity
            End Get
            Set(ByVal Value As Integer)
                m_Tenacity = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("The OS command submits an operating system command to your client environment " & _
                     "during a MultiLoad session.")> _
        <XmlIgnore()> _
        Public Property PreRunOSCommand() As String
            Get
                Return m_PreRunOSCommand
            End Get
            Set(ByVal Value As String)
                m_PreRunOSCommand = Value
            End Set
        End Property

        <Description("The OS command submits an operating system command to your client environment during " & _
                     "a MultiLoad session.")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property PostRunOSCommand() As String
            Get
                Return m_PostRunOSCommand
            End Get
            Set(ByVal Value As String)
                m_PostRunOSCommand = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("The full path and file name of the load file.  This file is automatically generated " & _
                     "and contains the raw data to be MultiLoaded into Teradata.")> _
        <Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor))> _
        <XmlIgnore()> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        Public Property LoadFile() As String
            Get
                Return m_LoadFile
            End Get
            Set(ByVal Value As String)
                ' Unlike ControlFile and OutputLogFile, this setter does not touch
                ' CommandLineArgs, because the load file is named in the script's IMPORT line
                ' instead.
                m_LoadFile = Value
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("MultiLoad control file (filename only).  This file is automatically generated and " & _
                     "contains all of the MultiLoad commands necessary to run this job.")> _
        <Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor))> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <XmlIgnore()> _
        Public Property ControlFile() As String
            Get
                Return m_ControlFile
            End Get
            Set(ByVal Value As String)
                m_ControlFile = Value
                ' Keeps CommandLineArgs in step with the file name. A restored CommandLineArgs
                ' keeps its saved text until this setter, the OutputLogFile setter or
                ' BuildCommandLineArgs runs.
                Me.BuildCommandLineArgs()
            End Set
        End Property

        <Description("MultiLoad output log file (filename only).  This file is automatically generated and " & _
                   "will contain the output log information from MultiLoad")> _
        <Editor(GetType(UITypeSelectFilePathEditor), GetType(UITypeEditor))> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        Public Property OutputLogFile() As String
            Get
                Return m_OutputLogFile
            End Get
            Set(ByVal Value As String)
                m_OutputLogFile = Value
                Me.BuildCommandLineArgs()
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("Working directory where the control file and log files will be generated, and " & _
                   "where MultiLoad will be run from.")> _
        <Editor(GetType(UITypeSelectPathEditor), GetType(UITypeEditor))> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <XmlIgnore()> _
        Public Property WorkingDirectory() As String
            Get
                Return m_WorkingDirectory
            End Get
            Set(ByVal Value As String)
                m_WorkingDirectory = Value
                ' A trailing backslash is added when missing, so C:\jobs becomes C:\jobs\, while
                ' an empty or Nothing value is stored unchanged. A value restored by
                ' InitializeSerializedMembers bypasses this setter and stays as saved.
                If Not String.IsNullOrEmpty(m_WorkingDirectory) AndAlso m_WorkingDirectory(m_WorkingDirectory.Length - 1) <> "\" Then
                    m_WorkingDirectory = m_WorkingDirectory & "\"
                End If
            End Set
        End Property

        <Category("MultiLoad Settings")> _
        <Description("Start loading data from the load file at record.  Set to 0 (zero) for all")> _
        <XmlIgnore()> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        Public Property RecordStartAt() As Integer
            Get
                Return m_RecordStartAt
            End Get
            Set(ByVal Value As Integer)
                ' A value of 0 leaves FROM out of the IMPORT line; ValidateObject reports a start
                ' without an end as an error.
                m_RecordStartAt = Value
            End Set
        End Property

        <Description("Stop loading data from the load file at record. Set to 0 (zero) for all")> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        Public Property RecordEndAt() As Integer
            Get
                Return m_RecordEndAt
            End Get
            Set(ByVal Value As Integer)
                m_RecordEndAt = Value
            End Set
        End Property

        <Description("Error table where MultiLoad errors records are created")> _
        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <NotifyParentProperty(True)> _
        Public Property ErrorTable1() As String
            Get
                Return m_ErrorTable1
            End Get
            Set(ByVal Value As String)
                m_ErrorTable1 = Value
            End Set
        End Property

        <Description("Error table where MultiLoad bad records are inserted")> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        Public Property ErrorTable2() As String
            Get
                Return m_ErrorTable2
            End Get
            Set(ByVal Value As String)
                m_ErrorTable2 = Value
            End Set
        End Property

        <Description("Checkpoint in the log file at every 'x' number of records")> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <Category("MultiLoad Settings")> _
        <XmlIgnore()> _
        Public Property Checkpoint() As Integer
            Get
                Return m_Checkpoint
            End Get
            Set(ByVal Value As Integer)
                ' Written after CHECKPOINT in the BEGIN block with no range check.
                m_Checkpoint = Value
            End Set
        End Property

        <Description("Enable or Disable data encryption while sending data to Teradata")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        Public Property DataEncryption() As TDMLSADataEncryption
            Get
                Return m_DataEncryption
            End Get
            Set(ByVal Value As TDMLSADataEncryption)
                m_DataEncryption = Value
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property SupportRestarting() As TDMLSASupportRestarting
            Get
                Return m_SupportRestarting
            End Get
            Set(ByVal Value As TDMLSASupportRestarting)
                m_SupportRestarting = Value
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property TempLoadTableCreateStmt() As String
            Get
                Return m_TempLoadTableCreateStmt
            End Get
            Set(ByVal Value As String)
                m_TempLoadTableCreateStmt = Value
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property DEFINELayout() As String
            Get
                Return m_DEFINELayout
            End Get
            Set(ByVal Value As String)
                m_DEFINELayout = Value
            End Set
        End Property

        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property SCRIPTInsertStmt() As String
            Get
                Return m_SCRIPTInsertStmt
            End Get
            Set(ByVal Value As String)
                m_SCRIPTInsertStmt = Value
            End Set
        End Property

        <Description("The MultiLoad response to a down AMP condition: NONE allows the MultiLoad job to " & _
                     "start, restart or continue as long as no more than one AMP is down in a cluster.  " & _
                     "APPLY inhibits the MultiLoad job from entering or exiting the application phase " & _
                     "when an AMP is down. ALL pauses the MultiLoad job when an AMP is down.")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property AMPCheck() As TDMLSAAMPCheckTypes
            Get
                Return m_AMPCheck
            End Get
            Set(ByVal Value As TDMLSAAMPCheckTypes)
                ' Each of the three values produces an AMPCHECK line in the BEGIN block.
                m_AMPCheck = Value
            End Set
        End Property

        <Description("The DATEFORM command specifies the form of the DATE data type specifications for " & _
                     "the MultiLoad job.")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property DateForm() As TDMLSADateFormTypes
            Get
                Return m_DateForm
            End Get
            Set(ByVal Value As TDMLSADateFormTypes)
                m_DateForm = Value
            End Set
        End Property

        <Description("Specify the tablename for the work tables. Typically <tablename>_WT")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property WorkTable() As String
            Get
                Return m_WorkTable
            End Get
            Set(ByVal Value As String)
                ' SetTableDefaults fills this as the trimmed table name plus _WT when it is blank,
                ' and ValidateObject reports it as an error if it is still blank.
                m_WorkTable = Value
            End Set
        End Property

        <Description("Specify the tablename for the Multiload log table. Typically <tablename>_LG")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property LogTable() As String
            Get
                Return m_LogTable
            End Get
            Set(ByVal Value As String)
                ' SetTableDefaults fills this as the trimmed table name plus _LG when it is blank.
                ' The script writes it on the .LOGTABLE line.
                m_LogTable = Value
            End Set
        End Property

        <Description("The TABLEWAIT run-time option in which hours is the number of hours that the " & _
                     "Multiload utility continues trying to start Multiload when one of the target " & _
                     "tables is being loaded by some other job.")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property TableWaitHours() As Integer
            Get
                Return m_TableWaitHours
            End Get
            Set(ByVal Value As Integer)
                ' Written as TABLEWAIT followed by the hours; 0 leaves the option out of the
                ' script.
                m_TableWaitHours = Value
            End Set
        End Property

        <Description("That the MultiLoad utility either places (MARK) or does not place (IGNORE) rows " & _
                     "in the error table for the type of entry you specify. " & _
                     "Ex: IGNORE DUPLICATE INSERT ROWS")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeTeradataMultiloadImportTasks), GetType(UITypeEditor))> _
        <Category("MultiLoad Settings")> _
        Public Property ImportTasks() As String
            Get
                Return m_ImportTasks
            End Get
            Set(ByVal Value As String)
                ' One clause per line; BuildDMLLabel appends the non-blank lines to the label,
                ' separated by spaces.
                m_ImportTasks = Value
            End Set
        End Property

        <Description("Override the automatically generated Multiload script and develop your own custom " & _
                     "script based on your requirements.")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeTextEditorWindow), GetType(UITypeEditor))> _
        <Category("MultiLoad Settings")> _
        Public Property CustomScript() As String
            Get
                Return m_CustomScript
            End Get
            Set(ByVal Value As String)
                ' Stored and checked by ValidateObject while CustomScriptEnabled is True, but
                ' BuildStarterScript never includes it.
                m_CustomScript = Value
            End Set
        End Property

        <Description("When this property is set to True, the Custom Multiload Script will be used " & _
                     "instead via the CustomScript property")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Property CustomScriptEnabled() As Boolean
            Get
                ' While this is True, ValidateObject requires a non-blank CustomScript.
                Return m_UseCustomScript
            End Get
            Set(ByVal Value As Boolean)
                m_UseCustomScript = Value
            End Set
        End Property

        <Description("When this property is set to True, and rows exist in the error tables, the job will " & _
                     "be Aborted automatically")> _
        <XmlIgnore()> _
        <Category("MultiLoad Settings")> _
        Public Property AbortOnErrorRows() As Boolean
            Get
                Return m_AbortOnErrorRows
            End Get
            Set(ByVal Value As Boolean)
                m_AbortOnErrorRows = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
