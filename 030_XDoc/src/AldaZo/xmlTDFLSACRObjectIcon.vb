' Holds the settings of one load step as public fields and persists them through ISerializable.
' The settings cover connection details, SQL run before and after the load and around the
' transaction, the external command with its files and arguments, error and retry limits, and when
' and in what order the step runs. GetObjectData writes every field under a key equal to its field
' name. The deserializing constructor reads each key back in its own Try block, so a stream that
' lacks a key, or holds a value that cannot be converted, still loads with that field set to a
' fixed default. Option Strict Off lets the Object values returned by SerializationInfo.GetValue
' be assigned to typed fields and enums without explicit casts.
Option Strict Off
Option Explicit On 

Imports System.Runtime.Serialization

Namespace AldaZo
''' <summary>
''' Because the class is both Serializable and ISerializable, the formatter calls GetObjectData and
''' the (SerializationInfo, StreamingContext) constructor instead of copying fields itself. A field
''' added here is therefore lost on a round trip unless both methods are extended with the same key.
''' </summary>
<Serializable()> Public Class xmlTDFLSACRObjectIcon
    Implements ISerializable
#Region "Variable Declarations."
    Public m_ServerWaitTime As Integer
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String
    Public m_Action As TDFLSACRObjectIcon.TDFLSAActions
    Public m_ConnectString As String

    '**** Added for implementation of pre/post-processing.
    Public m_OtherConnectStringParams As String
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As TDFLSACRObjectIcon.TDFLSAPrePostActions
    Public m_OnPostDMLFailure As TDFLSACRObjectIcon.TDFLSAPrePostActions
    Public m_DateTimeFormat As String

    ''' <summary>
    ''' A new instance starts at 7200. After deserialization the value is either the stored one or
    ''' 1800, because the constructor below overwrites this initializer on every path.
    ''' </summary>
    Public m_CommandTimeout As Integer = 7200 'From 30 minutes to 120 minutes
    Public m_PreTransactionSQL As String
    Public m_PostTransactionSQL As String
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean
    Public m_DelimiterChar As String
    ''' <summary>
    ''' Kept as a string, unlike the other counts. When the key cannot be read it defaults to the
    ''' text "4", not a number.
    ''' </summary>
    Public m_Sessions As String
    Public m_ErrorLimit As Integer
    Public m_Sleep As Integer
    Public m_Tenacity As Integer
    Public m_PreRunOSCommand As String
    Public m_PostRunOSCommand As String
    Public m_LoadFile As String
    Public m_ControlFile As String
    Public m_OutputLogFile As String
    ''' <summary>
    ''' Both record bounds default to 0 when their keys cannot be read, which is also their value in
    ''' a new instance.
    ''' </summary>
    Public m_RecordStartAt As Integer
    Public m_RecordEndAt As Integer
    Public m_ErrorTable1 As String
    Public m_ErrorTable2 As String
    Public m_Checkpoint As Integer
    Public m_DataEncryption As TDFLSACRObjectIcon.TDFLSADataEncryption
    Public m_SupportRestarting As TDFLSACRObjectIcon.TDFLSASupportRestarting
    Public m_TempLoadTable As String
    Public m_Command As String
    Public m_CommandLineArgs As String
    Public m_TempLoadTableCreateStmt As String
    Public m_DEFINELayout As String
    Public m_SCRIPTInsertStmt As String
    Public m_TeradataDateFormat As String
    Public m_WorkingDirectory As String
    Public m_RunTime As TDFLSACRObjectIcon.TDFLSARuntimes
    Public m_ExecutionOrder As Integer

    ''' <summary>
    ''' Scratch string used only while reading the command timeout. GetObjectData does not write it,
    ''' so it is never persisted.
    ''' </summary>
    Dim m_buf As String
#End Region

    ''' <summary>
    ''' Leaves every field at its declared default: zero, False or Nothing, enums at their zero
    ''' value, and m_CommandTimeout at 7200. None of the fallback values in the deserializing
    ''' constructor apply here.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Called by the formatter during deserialization. Each field is guarded separately, so a
    ''' missing key (GetValue throws SerializationException) or a failed conversion affects only
    ''' that field, and the Catch assigns its default. The reads run in a different order from the
    ''' writes in GetObjectData, which does not matter because values are looked up by name.
    ''' </summary>
    Sub New(ByVal info As SerializationInfo, _
       ByVal context As StreamingContext)

        Try
            m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
        Catch ex As Exception
            m_ServerWaitTime = 0
        End Try
        Try
            m_UserName = info.GetValue("m_UserName", GetType(String))
        Catch ex As Exception
            m_UserName = Nothing
        End Try
        Try
            m_Password = info.GetValue("m_Password", GetType(String))
        Catch ex As Exception
            m_Password = Nothing
        End Try
        Try
            m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
        Catch ex As Exception
            m_HiddenPassword = Nothing
        End Try
        Try
            m_TableName = info.GetValue("m_TableName", GetType(String))
        Catch ex As Exception
            m_TableName = Nothing
        End Try
        Try
            m_TempLoadTable = info.GetValue("m_TempLoadTable", GetType(String))
        Catch ex As Exception
            m_TempLoadTable = Nothing
        End Try
        Try
            m_Server = info.GetValue("m_Server", GetType(String))
        Catch ex As Exception
            m_Server = Nothing
        End Try
        Try
            m_Catalog = info.GetValue("m_Catalog", GetType(String))
        Catch ex As Exception
            m_Catalog = Nothing
        End Try
        Try
            ' Enum fields are read back as Integer through the SerializationInfo converter, even
            ' though GetObjectData stores the enum value itself. The implicit narrowing to the
            ' enum type relies on Option Strict Off. If the read fails, the action becomes
            ' ClearThenInsert.
            m_Action = info.GetValue("m_Action", GetType(Integer))
        Catch ex As Exception
            m_Action = TDFLSACRObjectIcon.TDFLSAActions.ClearThenInsert
        End Try
        Try
            m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
        Catch ex As Exception
            m_ConnectString = Nothing
        End Try
        Try
            ' From here on, string fields that cannot be read become "" rather than the Nothing
            ' used for the connection fields above. Code that tests these fields against Nothing
            ' will see the difference.
            m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
        Catch ex As Exception
            m_OtherConnectStringParams = ""
        End Try

        '****Added to support Pre/Post-Processing
        Try
            m_PreDML = info.GetValue("m_PreDML", GetType(String))
        Catch ex As Exception
            m_PreDML = ""
        End Try
        Try
            m_PostDML = info.GetValue("m_PostDML", GetType(String))
        Catch ex As Exception
            m_PostDML = ""
        End Try
        Try
            m_OnPreDMLFailure = info.GetValue("m_OnPreDMLFailure", GetType(Integer))
        Catch ex As Exception
            m_OnPreDMLFailure = TDFLSACRObjectIcon.TDFLSAPrePostActions.AbortJob
        End Try
        Try
            m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
        Catch ex As Exception
            m_OnPostDMLFailure = TDFLSACRObjectIcon.TDFLSAPrePostActions.AbortJob
        End Try
        Try
            m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
        Catch ex As Exception
            m_DateTimeFormat = ""
        End Try

        ' The timeout is read twice: first as a String to detect an empty stored value, then as an
        ' Integer. For example, a stored 3600 converts to "3600", which is not empty, so the
        ' second read yields 3600. A stream without the key throws on the first read, and the
        ' Catch sets 1800.
        Try
            m_buf = info.GetValue("m_CommandTimeout", GetType(String))
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                ' A stored value that converts to text but not to Integer fails here and also
                ' falls into the Catch, giving 1800.
                m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
            End If
        Catch ex As Exception
            m_CommandTimeout = 1800
        End Try
        Try
            m_PreTransactionSQL = info.GetValue("m_PreTransactionSQL", GetType(String))
        Catch ex As Exception
            m_PreTransactionSQL = ""
        End Try
        Try
            m_PostTransactionSQL = info.GetValue("m_PostTransactionSQL", GetType(String))
        Catch ex As Exception
            m_PostTransactionSQL = ""
        End Try
        Try
            m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(String))
        Catch ex As Exception
            m_CreateTableSQL = ""
        End Try
        Try
            m_DropTable = info.GetValue("m_DropTable", GetType(Boolean))
        Catch ex As Exception
            m_DropTable = False
        End Try
        ' The defaults here and below, such as delimiter "|", error limit 50, sleep 6, tenacity 3,
        ' checkpoint 50000 and command "fastload.exe", apply only when the key cannot be read. A
        ' stored empty string is kept as it is.
        Try
            m_DelimiterChar = info.GetValue("m_DelimiterChar", GetType(String))
        Catch ex As Exception
            m_DelimiterChar = "|"
        End Try
        Try
            m_Sessions = info.GetValue("m_Sessions", GetType(String))
        Catch ex As Exception
            m_Sessions = "4"
        End Try
        Try
            m_ErrorLimit = info.GetValue("m_ErrorLimit", GetType(Integer))
        Catch ex As Exception
            m_ErrorLimit = 50
        End Try
        Try
            m_Sleep = info.GetValue("m_Sleep", GetType(Integer))
        Catch ex As Exception
            m_Sleep = 6
        End Try
        Try
            m_Tenacity = info.GetValue("m_Tenacity", GetType(Integer))
        Catch ex As Exception
            m_Tenacity = 3
        End Try
        Try
            m_PreRunOSCommand = info.GetValue("m_PreRunOSCommand", GetType(String))
        Catch ex As Exception
            m_PreRunOSCommand = ""
        End Try
        Try
            m_PostRunOSCommand = info.GetValue("m_PostRunOSCommand", GetType(String))
        Catch ex As Exception
            m_PostRunOSCommand = ""
        End Try
        Try
            m_LoadFile = info.GetValue("m_LoadFile", GetType(String))
        Catch ex As Exception
            m_LoadFile = ""
        End Try
        Try
            m_ControlFile = info.GetValue("m_ControlFile", GetType(String))
        Catch ex As Exception
            m_ControlFile = ""
        End Try
        Try
            m_OutputLogFile = info.GetValue("m_OutputLogFile", GetType(String))
        Catch ex As Exception
            m_OutputLogFile = ""
        End Try
        Try
            m_RecordStartAt = info.GetValue("m_RecordStartAt", GetType(Integer))
        Catch ex As Exception
            m_RecordStartAt = 0
        End Try
        Try
            m_RecordEndAt = info.GetValue("m_RecordEndAt", GetType(Integer))
        Catch ex As Exception
            m_RecordEndAt = 0
        End Try
        Try
            m_ErrorTable1 = info.GetValue("m_ErrorTable1", GetType(String))
        Catch ex As Exception
            ' The error table names fall back to the literal texts "ErrorTable1" and
            ' "ErrorTable2", while a new instance leaves both as Nothing.
            m_ErrorTable1 = "ErrorTable1"
        End Try
        Try
            m_ErrorTable2 = info.GetValue("m_ErrorTable2", GetType(String))
        Catch ex As Exception
            m_ErrorTable2 = "ErrorTable2"
        End Try
        Try
            m_Checkpoint = info.GetValue("m_Checkpoint", GetType(Integer))
        Catch ex As Exception
            m_Checkpoint = 50000
        End Try
        Try
            m_DataEncryption = info.GetValue("m_DataEncryption", GetType(Integer))
        Catch ex As Exception
            m_DataEncryption = TDFLSACRObjectIcon.TDFLSADataEncryption.OFF
        End Try
        Try
            m_SupportRestarting = info.GetValue("m_SupportRestarting", GetType(Integer))
        Catch ex As Exception
            m_SupportRestarting = TDFLSACRObjectIcon.TDFLSASupportRestarting.OFF
        End Try
        Try
            m_Command = info.GetValue("m_Command", GetType(String))
        Catch ex As Exception
            m_Command = "fastload.exe"
        End Try
        Try
            m_CommandLineArgs = info.GetValue("m_CommandLineArgs", GetType(String))
        Catch ex As Exception
            m_CommandLineArgs = ""
        End Try
        Try
            m_TempLoadTableCreateStmt = info.GetValue("m_TempLoadTableCreateStmt", GetType(String))
        Catch ex As Exception
            m_TempLoadTableCreateStmt = ""
        End Try
        Try
            m_DEFINELayout = info.GetValue("m_DEFINELayout", GetType(String))
        Catch ex As Exception
            m_DEFINELayout = ""
        End Try
        Try
            m_SCRIPTInsertStmt = info.GetValue("m_SCRIPTInsertStmt", GetType(String))
        Catch ex As Exception
            m_SCRIPTInsertStmt = ""
        End Try
        Try
            m_TeradataDateFormat = info.GetValue("m_TeradataDateFormat", GetType(String))
        Catch ex As Exception
            m_TeradataDateFormat = "yyyy-mm-dd"
        End Try
        Try
            m_WorkingDirectory = info.GetValue("m_WorkingDirectory", GetType(String))
        Catch ex As Exception
            m_WorkingDirectory = ""
        End Try
        Try
            ' A run time that cannot be read becomes AfterJob, whereas a new instance holds the
            ' enum's zero value.
            m_RunTime = info.GetValue("m_RunTime", GetType(Integer))
        Catch ex As Exception
            m_RunTime = TDFLSACRObjectIcon.TDFLSARuntimes.AfterJob
        End Try
        Try
            ' A missing execution order falls back to 0, the same value a new instance has.
            m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
        Catch ex As Exception
            m_ExecutionOrder = 0
        End Try

    End Sub

    ''' <summary>
    ''' Writes every public field and nothing else, with no validation or transformation. Each key
    ''' string must match the one the deserializing constructor reads exactly. A mismatched key is
    ''' treated there as missing and silently replaced by a default. A string written as Nothing
    ''' comes back as Nothing rather than as the constructor's default, because GetValue returns
    ''' null for it without throwing.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, _
    ByVal context As StreamingContext) _
    Implements ISerializable.GetObjectData

        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
        info.AddValue("m_UserName", m_UserName)
        info.AddValue("m_Password", m_Password)
        info.AddValue("m_HiddenPassword", m_HiddenPassword)
        info.AddValue("m_TableName", m_TableName)
        info.AddValue("m_Server", m_Server)
        info.AddValue("m_Catalog", m_Catalog)
        info.AddValue("m_Action", m_Action)
        info.AddValue("m_ConnectString", m_ConnectString)

        info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
        info.AddValue("m_PreDML", m_PreDML)
        info.AddValue("m_PostDML", m_PostDML)
        info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
        info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
        info.AddValue("m_DateTimeFormat", m_DateTimeFormat)

        ' Written as an Integer. The constructor's first read of this key depends on the converter
        ' turning it into text, and its second read takes it back as an Integer.
        info.AddValue("m_CommandTimeout", m_CommandTimeout)
        info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
        info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
        info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
        info.AddValue("m_DropTable", m_DropTable)
        info.AddValue("m_DelimiterChar", m_DelimiterChar)
        info.AddValue("m_Sessions", m_Sessions)
        info.AddValue("m_ErrorLimit", m_ErrorLimit)
        info.AddValue("m_Sleep", m_Sleep)
        info.AddValue("m_Tenacity", m_Tenacity)
        info.AddValue("m_PreRunOSCommand", m_PreRunOSCommand)
        info.AddValue("m_PostRunOSCommand", m_PostRunOSCommand)
        info.AddValue("m_LoadFile", m_LoadFile)
        info.AddValue("m_ControlFile", m_ControlFile)
        info.AddValue("m_OutputLogFile", m_OutputLogFile)
        info.AddValue("m_RecordStartAt", m_RecordStartAt)
        info.AddValue("m_RecordEndAt", m_RecordEndAt)
        info.AddValue("m_ErrorTable1", m_ErrorTable1)
        info.AddValue("m_ErrorTable2", m_ErrorTable2)
        info.AddValue("m_Checkpoint", m_Checkpoint)
        info.AddValue("m_DataEncryption", m_DataEncryption)
        info.AddValue("m_SupportRestarting", m_SupportRestarting)
        info.AddValue("m_TempLoadTable", m_TempLoadTable)
        info.AddValue("m_Command", m_Command)
        info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
        info.AddValue("m_TempLoadTableCreateStmt", m_TempLoadTableCreateStmt)
        info.AddValue("m_DEFINELayout", m_DEFINELayout)
        info.AddValue("m_SCRIPTInsertStmt", m_SCRIPTInsertStmt)
        info.AddValue("m_TeradataDateFormat", m_TeradataDateFormat)
        info.AddValue("m_WorkingDirectory", m_WorkingDirectory)
        info.AddValue("m_RunTime", m_RunTime)
        info.AddValue("m_ExecutionOrder", m_ExecutionOrder)

    End Sub
End Class
End Namespace
