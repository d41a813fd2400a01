Imports System.Drawing
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization


Namespace AldaZo

    ''' <summary>
    ''' The Serializable attribute plus ISerializable makes a formatter call GetObjectData when
    ''' saving and the (SerializationInfo, StreamingContext) constructor when loading, rather than
    ''' copying fields on its own; the attribute, the interface and that constructor are all needed
    ''' for this to work.
    ''' </summary>
    <Serializable()> _
    Public Class xmlTDMLCRObjectIcon
        Implements ISerializable
        ' TPump options
        Public m_ServerWaitTime As Integer
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As TDMLCRObjectIcon.TDMLActions
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As TDMLCRObjectIcon.TDMLPrePostActions
        Public m_OnPostDMLFailure As TDMLCRObjectIcon.TDMLPrePostActions
     
        Public m_DateTimeFormat As String
        ''' <summary>
        ''' A new instance starts at 7200, but the deserialization constructor always overwrites
        ''' this with the stored value or 1800, so 7200 only survives on objects built with the
        ''' parameterless constructor.
        ''' </summary>
        Public m_CommandTimeout As Integer = 7200

        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean

        Public m_DelimiterChar As String
        ''' <summary>
        ''' Kept as text rather than a number; a load with no entry for it gives the string "4".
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

        Public m_DataEncryption As TDMLCRObjectIcon.TDMLDataEncryption
        Public m_SupportRestarting As TDMLCRObjectIcon.TDMLSupportRestarting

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
        ''' Scratch text used only while the deserialization constructor reads m_CommandTimeout; it
        ''' is private and GetObjectData never writes it.
        ''' </summary>
        Private m_buf As String
        Public m_AMPCheck As TDMLCRObjectIcon.AMPCheckTypes
        Public m_DateForm As TDMLCRObjectIcon.DateFormTypes

        Public m_WorkTable As String
        Public m_LogTable As String
        Public m_TableWaitHours As Integer
        Public m_ImportTasks As String
        Public m_CustomScript As String
        Public m_UseCustomScript As Boolean
        ''' <summary>
        ''' Has no initializer, so a new instance holds False, yet a load whose data lacks this key
        ''' sets it to True.
        ''' </summary>
        Public m_AbortOnErrorRows As Boolean

        ''' <summary>
        ''' Leaves every field at its type default (Nothing, 0, False, or the enum's zero value)
        ''' except m_CommandTimeout, which its initializer sets to 7200.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

#Region "Serialize Methods"
        ''' <summary>
        ''' The implicit base call runs the field initializers first, then each entry is read by
        ''' name. GetValue throws when a key is absent or its value cannot be converted, and because
        ''' every read has its own Try, such a failure only affects that one field. A string stored
        ''' as Nothing does not throw and stays Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Try
                m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
            Catch ex As Exception
                m_ServerWaitTime = 0
            End Try
            Try
                m_UserName = CType(info.GetValue("m_UserName", GetType(String)), String)
            Catch ex As Exception
                ' The connection-related text fields (user name, both passwords, table, temp load
                ' table, server, catalog, connect string) fall back to Nothing, while most other
                ' text fields fall back to an empty string, so after a load either kind of blank
                ' can appear.
                m_UserName = Nothing
            End Try
            Try
                m_Password = CType(info.GetValue("m_Password", GetType(String)), String)
            Catch ex As Exception
                m_Password = Nothing
            End Try
            Try
                m_HiddenPassword = CType(info.GetValue("m_HiddenPassword", GetType(String)), String)
            Catch ex As Exception
                m_HiddenPassword = Nothing
            End Try
            Try
                m_TableName = CType(info.GetValue("m_TableName", GetType(String)), String)
            Catch ex As Exception
                m_TableName = Nothing
            End Try
            Try
                m_TempLoadTable = CType(info.GetValue("m_TempLoadTable", GetType(String)), String)
            Catch ex As Exception
                m_TempLoadTable = Nothing
            End Try
            Try
                m_Server = CType(info.GetValue("m_Server", GetType(String)), String)
            Catch ex As Exception
                m_Server = Nothing
            End Try
            Try
                m_Catalog = CType(info.GetValue("m_Catalog", GetType(String)), String)
            Catch ex As Exception
                m_Catalog = Nothing
            End Try
            Try
                ' Enum values are stored as Integer values and read back as Integer. A missing or
                ' unreadable entry gets the default.
                m_Action = CType(info.GetValue("m_Action", GetType(Integer)), TDMLCRObjectIcon.TDMLActions)
            Catch ex As Exception
                m_Action = TDMLCRObjectIcon.TDMLActions.ClearThenInsert
            End Try
            Try
                m_ConnectString = CType(info.GetValue("m_ConnectString", GetType(String)), String)
            Catch ex As Exception
                m_ConnectString = Nothing
            End Try
            Try
                m_OtherConnectStringParams = CType(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
            Catch ex As Exception
                ' From here on, text fields without a specific default fall back to an empty
                ' string rather than Nothing.
                m_OtherConnectStringParams = ""
            End Try
            Try
                m_PreDML = CType(info.GetValue("m_PreDML", GetType(String)), String)
            Catch ex As Exception
                m_PreDML = ""
            End Try
            Try
                m_PostDML = CType(info.GetValue("m_PostDML", GetType(String)), String)
            Catch ex As Exception
                m_PostDML = ""
            End Try
            Try
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), TDMLCRObjectIcon.TDMLPrePostActions)
            Catch ex As Exception
                m_OnPreDMLFailure = TDMLCRObjectIcon.TDMLPrePostActions.AbortJob
            End Try
            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), TDMLCRObjectIcon.TDMLPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = TDMLCRObjectIcon.TDMLPrePostActions.AbortJob
            End Try
            Try
                m_DateTimeFormat = CType(info.GetValue("m_DateTimeFormat", GetType(String)), String)
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try
            Try
                ' The entry is read first as text only to test for an empty value. The converter
                ' turns a stored Integer such as 3600 into "3600", which is not empty, so the
                ' second read as Integer returns 3600. A missing key throws on the first read and
                ' lands in the Catch.
                m_buf = CType(info.GetValue("m_CommandTimeout", GetType(String)), String)
                If m_buf = "" Then
                    ' An empty value gives 1800, the same as a missing entry, and not the 7200 set
                    ' by the field initializer.
                    m_CommandTimeout = 1800
                Else
                    m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
                End If
              
            Catch ex As Exception
                m_CommandTimeout = 1800
            End Try
            Try
                m_PreTransactionSQL = CType(info.GetValue("m_PreTransactionSQL", GetType(String)), String)
            Catch ex As Exception
                m_PreTransactionSQL = ""
            End Try
            Try
                m_PostTransactionSQL = CType(info.GetValue("m_PostTransactionSQL", GetType(String)), String)
            Catch ex As Exception
                m_PostTransactionSQL = ""
            End Try
            Try
                m_CreateTableSQL = CType(info.GetValue("m_CreateTableSQL", GetType(String)), String)
            Catch ex As Exception
                m_CreateTableSQL = ""
            End Try
            Try
                m_DropTable = CType(info.GetValue("m_DropTable", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_DropTable = False
            End Try
            Try
                m_DelimiterChar = CType(info.GetValue("m_DelimiterChar", GetType(String)), String)
            Catch ex As Exception
                m_DelimiterChar = "|"
            End Try
            Try
                m_Sessions = CType(info.GetValue("m_Sessions", GetType(String)), String)
            Catch ex As Exception
                m_Sessions = "4"
            End Try
            Try
                ' These numeric fallbacks (50 here, then 6 and 3) are nonzero, unlike a new
                ' instance, where all three are 0.
                m_ErrorLimit = CType(info.GetValue("m_ErrorLimit", GetType(Integer)), Integer)
            Catch ex As Exception
                m_ErrorLimit = 50
            End Try
            Try
                m_Sleep = CType(info.GetValue("m_Sleep", GetType(Integer)), Integer)
            Catch ex As Exception
                m_Sleep = 6
            End Try
            Try
                m_Tenacity = CType(info.GetValue("m_Tenacity", GetType(Integer)), Integer)
            Catch ex As Exception
                m_Tenacity = 3
            End Try
            Try
                m_PreRunOSCommand = CType(info.GetValue("m_PreRunOSCommand", GetType(String)), String)
            Catch ex As Exception
                m_PreRunOSCommand = ""
            End Try
            Try
                m_PostRunOSCommand = CType(info.GetValue("m_PostRunOSCommand", GetType(String)), String)
            Catch ex As Exception
                m_PostRunOSCommand = ""
            End Try
            Try
                m_LoadFile = CType(info.GetValue("m_LoadFile", GetType(String)), String)
            Catch ex As Exception
                m_LoadFile = ""
            End Try
            Try
                m_ControlFile = CType(info.GetValue("m_ControlFile", GetType(String)), String)
            Catch ex As Exception
                m_ControlFile = ""
            End Try

            Try
                m_OutputLogFile = CType(info.GetValue("m_OutputLogFile", GetType(String)), String)
            Catch ex As Exception
                m_OutputLogFile = ""
            End Try
            Try
                m_RecordStartAt = CType(info.GetValue("m_RecordStartAt", GetType(Integer)), Integer)
            Catch ex As Exception
                ' Both record bounds fall back to 0, which matches a new instance.
                m_RecordStartAt = 0
            End Try
            Try
                m_RecordEndAt = CType(info.GetValue("m_RecordEndAt", GetType(Integer)), Integer)
            Catch ex As Exception
                m_RecordEndAt = 0
            End Try
            Try
                m_ErrorTable1 = CType(info.GetValue("m_ErrorTable1", GetType(String)), String)
            Catch ex As Exception
                ' Missing entries get the literal names ErrorTable1 and ErrorTable2, whereas a new
                ' instance holds Nothing in both.
                m_ErrorTable1 = "ErrorTable1"
            End Try
            Try
                m_ErrorTable2 = CType(info.GetValue("m_ErrorTable2", GetType(String)), String)
            Catch ex As Exception
                m_ErrorTable2 = "ErrorTable2"
            End Try

            Try
                m_Checkpoint = CType(info.GetValue("m_Checkpoint", GetType(Integer)), Integer)
            Catch ex As Exception
                ' Falls back to 50000, while a new instance has 0.
                m_Checkpoint = 50000
            End Try

            Try
                m_DataEncryption = CType(info.GetValue("m_DataEncryption", GetType(Integer)), TDMLCRObjectIcon.TDMLDataEncryption)
            Catch ex As Exception
                m_DataEncryption = TDMLCRObjectIcon.TDMLDataEncryption.OFF
            End Try
            Try
                m_SupportRestarting = CType(info.GetValue("m_SupportRestarting", GetType(Integer)), TDMLCRObjectIcon.TDMLSupportRestarting)
            Catch ex As Exception
                m_SupportRestarting = TDMLCRObjectIcon.TDMLSupportRestarting.OFF
            End Try
            Try
                m_Command = CType(info.GetValue("m_Command", GetType(String)), String)
            Catch ex As Exception
                ' A load without this key names the command "MultiLoad.exe", whereas a new
                ' instance holds Nothing.
                m_Command = "MultiLoad.exe"
            End Try

            Try
                m_CommandLineArgs = CType(info.GetValue("m_CommandLineArgs", GetType(String)), String)
            Catch ex As Exception
                m_CommandLineArgs = ""
            End Try

            Try
                m_TempLoadTableCreateStmt = CType(info.GetValue("m_TempLoadTableCreateStmt", GetType(String)), String)
            Catch ex As Exception
                m_TempLoadTableCreateStmt = ""
            End Try
            Try
                m_DEFINELayout = CType(info.GetValue("m_DEFINELayout", GetType(String)), String)
            Catch ex As Exception
                m_DEFINELayout = ""
            End Try
            Try
                m_SCRIPTInsertStmt = CType(info.GetValue("m_SCRIPTInsertStmt", GetType(String)), String)
            Catch ex As Exception
                m_SCRIPTInsertStmt = ""
            End Try
            Try
                m_TeradataDateFormat = CType(info.GetValue("m_TeradataDateFormat", GetType(String)), String)
            Catch ex As Exception
                ' In .NET format strings MM means month and mm means minutes. Only
                ' m_VBNetDateFormat's fallback uses MM; m_TeradataDateFormat's fallback keeps
                ' lower-case mm.
                m_TeradataDateFormat = "yyyy-mm-dd"
            End Try
            Try
                m_VBNetDateFormat = CType(info.GetValue("m_VBNetDateFormat", GetType(String)), String)
            Catch ex As Exception
                m_VBNetDateFormat = "yyyy-MM-dd"
            End Try
            Try
                m_WorkingDirectory = CType(info.GetValue("m_WorkingDirectory", GetType(String)), String)
            Catch ex As Exception
                m_WorkingDirectory = ""
            End Try
            Try
                m_AMPCheck = CType(info.GetValue("m_AMPCheck", GetType(Integer)), TDMLCRObjectIcon.AMPCheckTypes)
            Catch ex As Exception
                m_AMPCheck = TDMLCRObjectIcon.AMPCheckTypes.APPLY
            End Try
            Try
                m_DateForm = CType(info.GetValue("m_DateForm", GetType(Integer)), TDMLCRObjectIcon.DateFormTypes)
            Catch ex As Exception
                m_DateForm = TDMLCRObjectIcon.DateFormTypes.DEFAULT
            End Try
            Try
                m_WorkTable = CType(info.GetValue("m_WorkTable", GetType(String)), String)
            Catch ex As Exception
                m_WorkTable = ""
            End Try
            Try
                m_LogTable = CType(info.GetValue("m_LogTable", GetType(String)), String)
            Catch ex As Exception
                m_LogTable = ""
            End Try
            Try
                m_TableWaitHours = CType(info.GetValue("m_TableWaitHours", GetType(Integer)), Integer)
            Catch ex As Exception
                ' Falls back to 1, not 0.
                m_TableWaitHours = 1
            End Try
            Try
                m_ImportTasks = CType(info.GetValue("m_ImportTasks", GetType(String)), String)
            Catch ex As Exception
                m_ImportTasks = ""
            End Try
            Try
                m_CustomScript = CType(info.GetValue("m_CustomScript", GetType(String)), String)
            Catch ex As Exception
                m_CustomScript = ""
            End Try
            Try
                m_UseCustomScript = CType(info.GetValue("m_UseCustomScript", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_UseCustomScript = False
            End Try
            Try
                m_AbortOnErrorRows = CType(info.GetValue("m_AbortOnErrorRows", GetType(Boolean)), Boolean)
            Catch ex As Exception
                ' This is the only Boolean whose fallback is True; m_DropTable and
                ' m_UseCustomScript fall back to False.
                m_AbortOnErrorRows = True
            End Try

        End Sub
       
        ''' <summary>
        ''' Writes each public field once, and m_buf not at all. Enum fields are added as enum
        ''' values, and the constructor reads them back by asking for Integer, which the converter
        ''' supplies. m_Password and m_HiddenPassword are added as they are, so whatever they hold
        ''' ends up in the saved data.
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
            info.AddValue("m_PostDML", m_PostDML)
            info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
            info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
            info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
            ' Stored as an Integer; the constructor's first read of this key asks for String and
            ' gets the converter's digit text, for example "7200".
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
            ' Written here, away from the other table fields, while the constructor reads it right
            ' after m_TableName; lookup is by key, so the differing order has no effect.
            info.AddValue("m_TempLoadTable", m_TempLoadTable)
            info.AddValue("m_Command", m_Command)
            info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
            info.AddValue("m_TempLoadTableCreateStmt", m_TempLoadTableCreateStmt)
            info.AddValue("m_DEFINELayout", m_DEFINELayout)
            info.AddValue("m_SCRIPTInsertStmt", m_SCRIPTInsertStmt)
            info.AddValue("m_TeradataDateFormat", m_TeradataDateFormat)
            info.AddValue("m_VBNetDateFormat", m_VBNetDateFormat)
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
        End Sub

    
#End Region

    End Class
End Namespace
