' Holds the settings for a bulk-load job: connection details, target and temporary tables, SQL to
' run before and after the load, OS commands, error tables, retry and checkpoint values, and the
' external command with its script pieces. The settings are saved and restored through custom
' ISerializable code. GetObjectData writes each field under a key equal to its own name. The
' deserialization constructor reads each key back inside its own Try, so older saved data that
' lacks a key still loads and that field gets a fallback value. Renaming a key on only one side
' breaks nothing loudly; the value simply falls back to its default on every load.
Imports System
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Namespace AldaZo
  <Serializable()> _
  Public Class xmlTDFLCRObjectIcon
    Implements ISerializable

    Public m_ServerWaitTime As Integer
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String
    ''' <summary>
    ''' Written as its enum value but read back as an Integer and narrowed into the enum. A missing
    ''' key falls back to ClearThenInsert.
    ''' </summary>
    Public m_Action As TDFLCRObjectIcon.TDFLActions
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As TDFLCRObjectIcon.TDFLPrePostActions
    Public m_OnPostDMLFailure As TDFLCRObjectIcon.TDFLPrePostActions
    Public m_DateTimeFormat As String
    ''' <summary>
    ''' VB runs field initializers in every constructor, so new objects start at 7200. The
    ''' deserialization constructor then always overwrites this, and uses 1800 when no usable stored
    ''' value exists.
    ''' </summary>
    Public m_CommandTimeout As Integer = 7200
    Public m_PreTransactionSQL As String
    Public m_PostTransactionSQL As String
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean
    Public m_DelimiterChar As String
    ''' <summary>
    ''' Kept as a String rather than an Integer, so the stored value is never range-checked here. It
    ''' becomes "4" only when the key is missing.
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
    Public m_RecordStartAt As Integer
    Public m_RecordEndAt As Integer
    Public m_ErrorTable1 As String
    Public m_ErrorTable2 As String
    Public m_Checkpoint As Integer
    ''' <summary>
    ''' This enum and the next one are read back through an Integer and CType, and fall back to OFF.
    ''' </summary>
    Public m_DataEncryption As TDFLCRObjectIcon.TDFLDataEncryption
    Public m_SupportRestarting As TDFLCRObjectIcon.TDFLSupportRestarting

    Public m_Command As String
    Public m_CommandLineArgs As String
    Public m_TempLoadTable As String
    Public m_TempLoadTableCreateStmt As String
    Public m_DEFINELayout As String
    Public m_SCRIPTInsertStmt As String
    Public m_TeradataDateFormat As String
    Public m_VBNetDateFormat As String
    Public m_WorkingDirectory As String

    ''' <summary>
    ''' Scratch value used only by the deserialization constructor to test whether the stored
    ''' timeout is an empty string. It is never written out.
    ''' </summary>
    Private m_buf As String

    ''' <summary>
    ''' Leaves every field at its language default (Nothing, 0, False), except m_CommandTimeout,
    ''' which gets its initializer. The fallbacks in the deserialization constructor do not apply
    ''' here; for example, m_DelimiterChar stays Nothing instead of "|".
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The formatter calls this constructor when restoring. SerializationInfo.GetValue throws when
    ''' a key is absent or cannot be converted, and each catch replaces that one field with a
    ''' default. Reads happen by name, so their order does not need to match the order in
    ''' GetObjectData. The string fallbacks are not uniform: connection and table fields become
    ''' Nothing, while most SQL and file fields become "".
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

      Try
        ' Same pattern for every field: read by name and convert to the field's type, or fall back
        ' on any exception.
        m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
      Catch ex As Exception
        m_ServerWaitTime = 0
      End Try
      Try
        m_UserName = CStr(info.GetValue("m_UserName", GetType(String)))
      Catch ex As Exception
        m_UserName = Nothing
      End Try
      Try
        m_Password = CStr(info.GetValue("m_Password", GetType(String)))
      Catch ex As Exception
        m_Password = Nothing
      End Try
      Try
        m_HiddenPassword = CStr(info.GetValue("m_HiddenPassword", GetType(String)))
      Catch ex As Exception
        m_HiddenPassword = Nothing
      End Try
      Try
        m_TableName = CStr(info.GetValue("m_TableName", GetType(String)))
      Catch ex As Exception
        m_TableName = Nothing
      End Try
      Try
        m_TempLoadTable = CStr(info.GetValue("m_TempLoadTable", GetType(String)))
      Catch ex As Exception
        m_TempLoadTable = Nothing
      End Try
      Try
        m_Server = CStr(info.GetValue("m_Server", GetType(String)))
      Catch ex As Exception
        m_Server = Nothing
      End Try
      Try
        m_Catalog = CStr(info.GetValue("m_Catalog", GetType(String)))
      Catch ex As Exception
        m_Catalog = Nothing
      End Try
      Try
        ' A missing key or a value that cannot convert to Integer leaves the action as
        ' ClearThenInsert.
        m_Action = CInt(info.GetValue("m_Action", GetType(Integer)))
      Catch ex As Exception
        m_Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert
      End Try
      Try
        m_ConnectString = CStr(info.GetValue("m_ConnectString", GetType(String)))
      Catch ex As Exception
        m_ConnectString = Nothing
      End Try
      Try
        m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(String)))
      Catch ex As Exception
        ' This and the later SQL, command and file fields fall back to an empty string, so callers
        ' see "" rather than Nothing for data saved before these keys existed.
        m_OtherConnectStringParams = ""
      End Try
      Try
        m_PreDML = CStr(info.GetValue("m_PreDML", GetType(String)))
      Catch ex As Exception
        m_PreDML = ""
      End Try
      Try
        m_PostDML = CStr(info.GetValue("m_PostDML", GetType(String)))
      Catch ex As Exception
        m_PostDML = ""
      End Try
      Try
        m_OnPreDMLFailure = CInt(info.GetValue("m_OnPreDMLFailure", GetType(Integer)))
      Catch ex As Exception
        m_OnPreDMLFailure = TDFLCRObjectIcon.TDFLPrePostActions.AbortJob
      End Try
      Try
        m_OnPostDMLFailure = CInt(info.GetValue("m_OnPostDMLFailure", GetType(Integer)))
      Catch ex As Exception
        m_OnPostDMLFailure = TDFLCRObjectIcon.TDFLPrePostActions.AbortJob
      End Try
      Try
        m_DateTimeFormat = CStr(info.GetValue("m_DateTimeFormat", GetType(String)))
      Catch ex As Exception
        m_DateTimeFormat = ""
      End Try

      Try
        ' The timeout is probed as a String first. A stored Integer such as 3600 converts to
        ' "3600", which is not empty, so the second read returns 3600. A stored "" gives 1800. A
        ' non-numeric string such as "abc" fails the Integer read, and the catch also gives 1800.
        m_buf = CStr(info.GetValue("m_CommandTimeout", GetType(String)))
        If m_buf = "" Then
          m_CommandTimeout = 1800
        Else
          m_CommandTimeout = CInt(info.GetValue("m_CommandTimeout", GetType(Integer)))
        End If
      Catch ex As Exception
        m_CommandTimeout = 1800
      End Try
      Try
        m_PreTransactionSQL = CStr(info.GetValue("m_PreTransactionSQL", GetType(String)))
      Catch ex As Exception
        m_PreTransactionSQL = ""
      End Try
      Try
        m_PostTransactionSQL = CStr(info.GetValue("m_PostTransactionSQL", GetType(String)))
      Catch ex As Exception
        m_PostTransactionSQL = ""
      End Try
      Try
        m_CreateTableSQL = CStr(info.GetValue("m_CreateTableSQL", GetType(String)))
      Catch ex As Exception
        m_CreateTableSQL = ""
      End Try
      Try
        ' An absent key means the table is not dropped.
        m_DropTable = CBool(info.GetValue("m_DropTable", GetType(Boolean)))
      Catch ex As Exception
        m_DropTable = False
      End Try
      Try
        m_DelimiterChar = CStr(info.GetValue("m_DelimiterChar", GetType(String)))
      Catch ex As Exception
        ' The delimiter falls back to a pipe only when the key is missing. A stored empty string
        ' is kept as is.
        m_DelimiterChar = "|"
      End Try
      Try
        m_Sessions = CStr(info.GetValue("m_Sessions", GetType(String)))
      Catch ex As Exception
        m_Sessions = "4"
      End Try
      Try
        ' The error limit, sleep and tenacity settings fall back to 50, 6 and 3 when absent. A
        ' stored 0 is kept and not replaced.
        m_ErrorLimit = CInt(info.GetValue("m_ErrorLimit", GetType(Integer)))
      Catch ex As Exception
        m_ErrorLimit = 50
      End Try
      Try
        m_Sleep = CInt(info.GetValue("m_Sleep", GetType(Integer)))
      Catch ex As Exception
        m_Sleep = 6
      End Try
      Try
        m_Tenacity = CInt(info.GetValue("m_Tenacity", GetType(Integer)))
      Catch ex As Exception
        m_Tenacity = 3
      End Try
      Try
        m_PreRunOSCommand = CStr(info.GetValue("m_PreRunOSCommand", GetType(String)))
      Catch ex As Exception
        m_PreRunOSCommand = ""
      End Try
      Try
        m_PostRunOSCommand = CStr(info.GetValue("m_PostRunOSCommand", GetType(String)))
      Catch ex As Exception
        m_PostRunOSCommand = ""
      End Try
      Try
        m_LoadFile = CStr(info.GetValue("m_LoadFile", GetType(String)))
      Catch ex As Exception
        m_LoadFile = ""
      End Try
      Try
        m_ControlFile = CStr(info.GetValue("m_ControlFile", GetType(String)))
      Catch ex As Exception
        m_ControlFile = ""
      End Try
      Try
        m_OutputLogFile = CStr(info.GetValue("m_OutputLogFile", GetType(String)))
      Catch ex As Exception
        m_OutputLogFile = ""
      End Try
      Try
        ' Both record bounds fall back to 0 when absent. No check here ties the start bound to the
        ' end bound.
        m_RecordStartAt = CInt(info.GetValue("m_RecordStartAt", GetType(Integer)))
      Catch ex As Exception
        m_RecordStartAt = 0
      End Try
      Try
        m_RecordEndAt = CInt(info.GetValue("m_RecordEndAt", GetType(Integer)))
      Catch ex As Exception
        m_RecordEndAt = 0
      End Try
      Try
        ' The error table names get fixed placeholder names, so a restored job always has
        ' non-empty names for data saved without them.
        m_ErrorTable1 = CStr(info.GetValue("m_ErrorTable1", GetType(String)))
      Catch ex As Exception
        m_ErrorTable1 = "ErrorTable1"
      End Try
      Try
        m_ErrorTable2 = CStr(info.GetValue("m_ErrorTable2", GetType(String)))
      Catch ex As Exception
        m_ErrorTable2 = "ErrorTable2"
      End Try
      Try
        m_Checkpoint = CInt(info.GetValue("m_Checkpoint", GetType(Integer)))
      Catch ex As Exception
        ' The checkpoint falls back to 50000 when absent.
        m_Checkpoint = 50000
      End Try
      Try
        m_DataEncryption = CType(info.GetValue("m_DataEncryption", GetType(Integer)), TDFLCRObjectIcon.TDFLDataEncryption)
      Catch ex As Exception
        m_DataEncryption = TDFLCRObjectIcon.TDFLDataEncryption.OFF
      End Try
      Try
        m_SupportRestarting = CType(info.GetValue("m_SupportRestarting", GetType(Integer)), TDFLCRObjectIcon.TDFLSupportRestarting)
      Catch ex As Exception
        m_SupportRestarting = TDFLCRObjectIcon.TDFLSupportRestarting.OFF
      End Try

      Try
        m_Command = CStr(info.GetValue("m_Command", GetType(String)))
      Catch ex As Exception
        ' A missing command key yields a fixed executable name, so a restored job still has
        ' something to run.
        m_Command = "fastload.exe"
      End Try
      Try
        m_CommandLineArgs = CStr(info.GetValue("m_CommandLineArgs", GetType(String)))
      Catch ex As Exception
        m_CommandLineArgs = ""
      End Try
      Try
        m_TempLoadTableCreateStmt = CStr(info.GetValue("m_TempLoadTableCreateStmt", GetType(String)))
      Catch ex As Exception
        m_TempLoadTableCreateStmt = ""
      End Try
      Try
        m_DEFINELayout = CStr(info.GetValue("m_DEFINELayout", GetType(String)))
      Catch ex As Exception
        m_DEFINELayout = ""
      End Try
      Try
        m_SCRIPTInsertStmt = CStr(info.GetValue("m_SCRIPTInsertStmt", GetType(String)))
      Catch ex As Exception
        m_SCRIPTInsertStmt = ""
      End Try
      Try
        m_TeradataDateFormat = CStr(info.GetValue("m_TeradataDateFormat", GetType(String)))
      Catch ex As Exception
        ' The two date-format defaults differ only in the case of the month letters. In .NET
        ' format strings "mm" means minutes, so only the lowercase form would misread in .NET
        ' formatting; the .NET-side field below must use "MM".
        m_TeradataDateFormat = "yyyy-mm-dd"
      End Try
      Try
        m_VBNetDateFormat = CStr(info.GetValue("m_VBNetDateFormat", GetType(String)))
      Catch ex As Exception
        m_VBNetDateFormat = "yyyy-MM-dd"
      End Try
      Try
        m_WorkingDirectory = CStr(info.GetValue("m_WorkingDirectory", GetType(String)))
      Catch ex As Exception
        m_WorkingDirectory = ""
      End Try

    End Sub
    ''' <summary>
    ''' Writes every public field except the scratch m_buf. Each value is added under its field
    ''' name, which must match the key the constructor reads. Enum fields are added as enum values
    ''' and the constructor converts them back through Integer.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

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
      ' Written as an Integer, so on reading it passes the String probe as its digit text before
      ' the second Integer read.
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

      ' Written apart from the table fields above. This causes no trouble, because the constructor
      ' looks the key up by name, not by position.
      info.AddValue("m_TempLoadTable", m_TempLoadTable)

      info.AddValue("m_Command", m_Command)
      info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
      info.AddValue("m_TempLoadTableCreateStmt", m_TempLoadTableCreateStmt)
      info.AddValue("m_DEFINELayout", m_DEFINELayout)
      info.AddValue("m_SCRIPTInsertStmt", m_SCRIPTInsertStmt)
      info.AddValue("m_TeradataDateFormat", m_TeradataDateFormat)
      info.AddValue("m_VBNetDateFormat", m_VBNetDateFormat)

      ' Last key written. Any new field needs a matching AddValue here and a guarded read in the
      ' constructor, or it will not survive a round trip.
      info.AddValue("m_WorkingDirectory", m_WorkingDirectory)

    End Sub

  End Class
End Namespace
