' Persists one set of load-job settings through .NET custom serialization. GetObjectData writes
' every public field into a SerializationInfo under a fixed string key, and the deserialization
' constructor reads the same keys back. Each read sits in its own Try block, so a key that is
' missing or cannot be converted gets a default value and the rest of the object still loads. The
' key strings are the real storage contract, so both methods must keep using identical spellings.
' The order of the calls does not matter, because values are looked up by name.
Imports System.Runtime.Serialization

Namespace AldaZo
''' <summary>
''' Holds the settings in public fields that other code reads and writes directly, and implements
''' ISerializable so that it controls the stored key names. The Serializable attribute is still
''' needed for the formatter to accept the type.
''' </summary>
<Serializable()> Public Class xmlTDMLSACRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' Leaves every field at its type default, except m_CommandTimeout, which keeps its initializer
    ''' of 7200. A new instance therefore differs from one built from an empty SerializationInfo:
    ''' for example m_DelimiterChar is Nothing here but "|" there, and the timeout is 7200 here but
    ''' 1800 there.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called by the formatter during deserialization. Field initializers run first, then each
    ''' value is restored. Any exception from a single read, whether a missing key or a failed
    ''' conversion, is swallowed and replaced by that field's default, so a partial payload never
    ''' fails the whole object.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
        Catch ex As Exception
            m_ServerWaitTime = 0
        End Try
        Try
            ' A key that was stored with a Nothing value reads back as Nothing and is not replaced
            ' by the Catch default. The defaults apply only when the read throws.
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
            ' Enums are written with their enum type but read back as Integer, which the
            ' formatter's converter allows. CType does not check that the number is a defined
            ' member, so an unknown value is kept as it is.
            m_Action = CType(info.GetValue("m_Action", GetType(Integer)), TDMLSACRObjectIcon.TDMLSAActions)
        Catch ex As Exception
            m_Action = TDMLSACRObjectIcon.TDMLSAActions.ClearThenInsert
        End Try
        Try
            m_ConnectString = CStr(info.GetValue("m_ConnectString", GetType(String)))
        Catch ex As Exception
            m_ConnectString = Nothing
        End Try
        Try
            m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(String)))
        Catch ex As Exception
            ' This field and the string fields below it fall back to an empty string, whereas the
            ' connection fields above fall back to Nothing. Code that reads them sees different
            ' empty values depending on the field.
            m_OtherConnectStringParams = ""
        End Try
        Try
            m_PreDML = CStr(info.GetValue("m_PreDML", GetType(String)))
        Catch ex As Exception
            m_PreDML = ""
        End Try
        Try
            ' The key "m_PosTDMLSA" differs from the field name, but GetObjectData writes the same
            ' spelling. Renaming the key on only one side would make every stored value fall back
            ' to "".
            m_PostDML = CStr(info.GetValue("m_PosTDMLSA", GetType(String)))
        Catch ex As Exception
            m_PostDML = ""
        End Try
        Try
            ' Both failure-handling settings default to AbortJob when absent, so a payload without
            ' these keys stops the job on a failed pre or post statement.
            m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), TDMLSACRObjectIcon.TDMLSAPrePostActions)
        Catch ex As Exception
            m_OnPreDMLFailure = TDMLSACRObjectIcon.TDMLSAPrePostActions.AbortJob
        End Try
        Try
            ' Reads the post-statement failure action under the key "m_OnPosTDMLSAFailure",
            ' matching the writer rather than the field name.
            m_OnPostDMLFailure = CType(info.GetValue("m_OnPosTDMLSAFailure", GetType(Integer)), TDMLSACRObjectIcon.TDMLSAPrePostActions)
        Catch ex As Exception
            m_OnPostDMLFailure = TDMLSACRObjectIcon.TDMLSAPrePostActions.AbortJob
        End Try
        Try
            m_DateTimeFormat = CStr(info.GetValue("m_DateTimeFormat", GetType(String)))
        Catch ex As Exception
            m_DateTimeFormat = ""
        End Try
        Try
            ' Probes the key as a string first. A stored Integer 3600 converts to "3600", which is
            ' not empty, so the Integer read on the next branch returns 3600. A missing key throws
            ' and lands in the Catch.
            m_buf = CStr(info.GetValue("m_CommandTimeout", GetType(String)))
            ' An empty string value maps to 1800 instead of failing the Integer conversion.
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                m_CommandTimeout = CInt(info.GetValue("m_CommandTimeout", GetType(Integer)))
            End If
        Catch ex As Exception
            ' 1800 overrides the 7200 field initializer whenever the key is missing or unreadable,
            ' so deserialized objects default lower than newly constructed ones.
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
            m_DropTable = CBool(info.GetValue("m_DropTable", GetType(Boolean)))
        Catch ex As Exception
            m_DropTable = False
        End Try
        Try
            m_DelimiterChar = CStr(info.GetValue("m_DelimiterChar", GetType(String)))
        Catch ex As Exception
            ' Defaults to a pipe delimiter only when the key is absent.
            m_DelimiterChar = "|"
        End Try
        Try
            m_Sessions = CStr(info.GetValue("m_Sessions", GetType(String)))
        Catch ex As Exception
            ' The session count is kept as a string, so its default is the text "4" rather than a
            ' number.
            m_Sessions = "4"
        End Try
        Try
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
            ' Both record bounds default to 0 when missing. The shown code gives 0 no special
            ' meaning.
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
            m_Checkpoint = 50000
        End Try
        Try
            ' Encryption and restart support both default to OFF when their keys are missing.
            m_DataEncryption = CType(info.GetValue("m_DataEncryption", GetType(Integer)), TDMLSACRObjectIcon.TDMLSADataEncryption)
        Catch ex As Exception
            m_DataEncryption = TDMLSACRObjectIcon.TDMLSADataEncryption.OFF
        End Try
        Try
            m_SupportRestarting = CType(info.GetValue("m_SupportRestarting", GetType(Integer)), TDMLSACRObjectIcon.TDMLSASupportRestarting)
        Catch ex As Exception
            m_SupportRestarting = TDMLSACRObjectIcon.TDMLSASupportRestarting.OFF
        End Try
        Try
            m_Command = CStr(info.GetValue("m_Command", GetType(String)))
        Catch ex As Exception
            ' The default command is a bare executable name with no path, so where it resolves
            ' depends on whatever later runs it.
            m_Command = "MultiLoad.exe"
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
            ' The fallback date pattern is lowercase "yyyy-mm-dd". This is stored as text and
            ' never used by this class to format anything.
            m_TeradataDateFormat = "yyyy-mm-dd"
        End Try
        Try
            m_WorkingDirectory = CStr(info.GetValue("m_WorkingDirectory", GetType(String)))
        Catch ex As Exception
            m_WorkingDirectory = ""
        End Try
        Try
            m_AMPCheck = CType(info.GetValue("m_AMPCheck", GetType(Integer)), TDMLSACRObjectIcon.TDMLSAAMPCheckTypes)
        Catch ex As Exception
            m_AMPCheck = TDMLSACRObjectIcon.TDMLSAAMPCheckTypes.APPLY
        End Try
        Try
            m_DateForm = CType(info.GetValue("m_DateForm", GetType(Integer)), TDMLSACRObjectIcon.TDMLSADateFormTypes)
        Catch ex As Exception
            m_DateForm = TDMLSACRObjectIcon.TDMLSADateFormTypes.DEFAULT
        End Try
        Try
            m_WorkTable = CStr(info.GetValue("m_WorkTable", GetType(String)))
        Catch ex As Exception
            m_WorkTable = ""
        End Try
        Try
            m_LogTable = CStr(info.GetValue("m_LogTable", GetType(String)))
        Catch ex As Exception
            m_LogTable = ""
        End Try
        Try
            m_TableWaitHours = CInt(info.GetValue("m_TableWaitHours", GetType(Integer)))
        Catch ex As Exception
            ' The wait defaults to 1, an hour count by its name, when absent.
            m_TableWaitHours = 1
        End Try
        Try
            m_ImportTasks = CStr(info.GetValue("m_ImportTasks", GetType(String)))
        Catch ex As Exception
            m_ImportTasks = ""
        End Try

        Try
            m_CustomScript = CStr(info.GetValue("m_CustomScript", GetType(String)))
        Catch ex As Exception
            m_CustomScript = ""
        End Try

        Try
            m_UseCustomScript = CBool(info.GetValue("m_UseCustomScript", GetType(Boolean)))
        Catch ex As Exception
            m_UseCustomScript = False
        End Try

        Try
            m_AbortOnErrorRows = CBool(info.GetValue("m_AbortOnErrorRows", GetType(Boolean)))
        Catch ex As Exception
            ' This Boolean defaults to True, unlike m_DropTable and m_UseCustomScript, so an older
            ' payload without the key aborts on error rows.
            m_AbortOnErrorRows = True
        End Try

        Try
            m_RunTime = CType(info.GetValue("m_RunTime", GetType(Integer)), TDMLSACRObjectIcon.TDMLSARuntimes)
        Catch ex As Exception
            ' The runtime phase defaults to AfterJob when the key is missing or the stored number
            ' cannot be read.
            m_RunTime = TDMLSACRObjectIcon.TDMLSARuntimes.AfterJob
        End Try
    
        Try
        ' The execution order defaults to 0 when the key is missing.
        m_ExecutionOrder = CInt(info.GetValue("m_ExecutionOrder", GetType(Integer)))
        Catch ex As Exception
            m_ExecutionOrder = 0
        End Try

    End Sub
    ''' <summary>
    ''' Writes every field except m_buf under the keys the constructor reads. Enum and Boolean
    ''' values are added with their own types, and Nothing strings are stored as null entries, which
    ''' later read back as Nothing.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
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
        ' Must stay paired with the constructor's read of "m_PosTDMLSA". The two key spellings are
        ' the only link between the field and its stored value.
        info.AddValue("m_PosTDMLSA", m_PostDML)
        info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
        info.AddValue("m_OnPosTDMLSAFailure", m_OnPostDMLFailure)
        info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
        ' Always stores an Integer, so on reload the string probe sees digits and takes the
        ' Integer branch.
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
        ' The write order here differs from the read order in the constructor, which is harmless
        ' because SerializationInfo is keyed by name.
        info.AddValue("m_TempLoadTable", m_TempLoadTable)
        info.AddValue("m_Command", m_Command)
        info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
        info.AddValue("m_TempLoadTableCreateStmt", m_TempLoadTableCreateStmt)
        info.AddValue("m_DEFINELayout", m_DEFINELayout)
        info.AddValue("m_SCRIPTInsertStmt", m_SCRIPTInsertStmt)
        info.AddValue("m_TeradataDateFormat", m_TeradataDateFormat)
        info.AddValue("m_WorkingDirectory", m_WorkingDirectory)
        info.AddValue("m_AMPCheck", m_AMPCheck)
        info.AddValue("m_DateForm", m_DateForm)
        info.AddValue("m_WorkTable", m_WorkTable)
        info.AddValue("m_LogTable", m_LogTable)
        info.AddValue("m_TableWaitHours", m_TableWaitHours)
        info.AddValue("m_ImportTasks", m_ImportTasks)
        info.AddValue("m_CustomScript", m_CustomScript)
        info.AddValue("m_UseCustomScript", m_UseCustomScript)
        info.AddValue("m_AbortOnErrorRows", m_AbortOnErrorRows)
        info.AddValue("m_RunTime", m_RunTime)
        info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
    End Sub
    ''' <summary>
    ''' Defaults to 0 on deserialization when absent.
    ''' </summary>
    Public m_ServerWaitTime As Integer
    'TDMLSA Icon Interface
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String
    ''' <summary>
    ''' Defaults to ClearThenInsert on deserialization when the key is missing.
    ''' </summary>
    Public m_Action As TDMLSACRObjectIcon.TDMLSAActions
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As TDMLSACRObjectIcon.TDMLSAPrePostActions
    Public m_OnPostDMLFailure As TDMLSACRObjectIcon.TDMLSAPrePostActions
    Public m_DateTimeFormat As String
    ''' <summary>
    ''' The initializer runs in both constructors, but in the deserialization constructor the value
    ''' is always overwritten by the stored value or by 1800.
    ''' </summary>
    Public m_CommandTimeout As Integer = 7200
    Public m_PreTransactionSQL As String
    Public m_PostTransactionSQL As String
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean
    Public m_DelimiterChar As String
    ''' <summary>
    ''' Typed as String, so any text round-trips unchanged, and nothing here checks that it is
    ''' numeric.
    ''' </summary>
    Public m_Sessions As String
    Public m_ErrorLimit As Integer
    Public m_Sleep As Integer
    Public m_Tenacity As Integer

    'OS Shell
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
    Public m_DataEncryption As TDMLSACRObjectIcon.TDMLSADataEncryption
    Public m_SupportRestarting As TDMLSACRObjectIcon.TDMLSASupportRestarting
    Public m_Command As String
    Public m_CommandLineArgs As String
    Public m_TempLoadTable As String
    Public m_TempLoadTableCreateStmt As String
    Public m_DEFINELayout As String
    Public m_SCRIPTInsertStmt As String
    Public m_TeradataDateFormat As String
    Public m_WorkingDirectory As String
    ''' <summary>
    ''' Scratch space used only while probing the timeout key. GetObjectData does not write it, so
    ''' it holds nothing meaningful after construction.
    ''' </summary>
    Private m_buf As String
    Public m_AMPCheck As TDMLSACRObjectIcon.TDMLSAAMPCheckTypes
    Public m_DateForm As TDMLSACRObjectIcon.TDMLSADateFormTypes
    Public m_WorkTable As String
    Public m_LogTable As String
    Public m_TableWaitHours As Integer
    Public m_ImportTasks As String

    'Custom Override for TDMLSA
    Public m_CustomScript As String
    ''' <summary>
    ''' Defaults to False on deserialization, so m_CustomScript is kept but marked unused unless the
    ''' stored flag says otherwise.
    ''' </summary>
    Public m_UseCustomScript As Boolean

    'TDMLSA
    Public m_AbortOnErrorRows As Boolean

#Region "Runtime Routine"
    ''' <summary>
    ''' Stored as its enum type and read back through an Integer conversion, like the other enum
    ''' fields.
    ''' </summary>
    Public m_RunTime As TDMLSACRObjectIcon.TDMLSARuntimes
#End Region

    ''' <summary>
    ''' Defaults to 0 when the key is missing, so items loaded without it all share the same order
    ''' value.
    ''' </summary>
    Public m_ExecutionOrder As Integer
End Class
End Namespace
