' Holds the settings for one bulk-load step as public fields: connection and command options, SQL
' run before and after the load, the load tool path and arguments, the target table, file-format
' and date/time options, error limits, output files, and when and in what order the step runs. It
' implements ISerializable by hand, so the deserializing constructor and GetObjectData must stay
' in step, each using a string key spelled exactly like its field name. Enum fields are written as
' Integer and read back as Integer. Each key is read inside its own Try, so a stream that lacks a
' key, or holds a value that cannot convert, falls back to a default for that field alone while
' every other field keeps its stored value.
Imports System.Runtime.Serialization
Imports DralaVio
Namespace AldaZo

    ''' <summary>
    ''' With both the Serializable attribute and ISerializable present, the formatter calls
    ''' GetObjectData and the (info, context) constructor instead of copying fields itself, so a new
    ''' field is only persisted once it is added to both methods.
    ''' </summary>
    <System.Serializable()> _
    Public Class xmlNZBULKSACRObjectIcon
        Implements ISerializable
        ' Connect Params
        Public ServerWaitTime As Integer
        ''' <summary>
        ''' Falls back to "NZOLEDB" on deserialization when the key is absent.
        ''' </summary>
        Public m_OleDbDriverName As String
        Public m_Server As String
        ''' <summary>
        ''' Falls back to 5480 when the key is absent or not convertible to Integer.
        ''' </summary>
        Public m_Port As Integer
        Public m_UserName As String
        Public m_Password As String
        Public m_Catalog As String
        Public m_OtherConnectStringParams As String
        ''' <summary>
        ''' Falls back to 1800 on deserialization.
        ''' </summary>
        Public m_CommandTimeout As Integer
        Public m_PreDML As String
        Public m_PostDML As String
        ''' <summary>
        ''' The enum fields are assigned from an Integer during deserialization through an implicit
        ''' conversion, so this file depends on Option Strict being off; any stored integer is
        ''' accepted as is, with no check that it names a defined member.
        ''' </summary>
        Public m_OnPreDMLFailure As NZBULKSACRObjectIcon.NZBULKSAPrePostActions
        Public m_OnPostDMLFailure As NZBULKSACRObjectIcon.NZBULKSAPrePostActions

        ''' <summary>
        ''' Falls back to "yyyy-MM-dd" when missing.
        ''' </summary>
        Public m_DateTimeFormat As String


        ' nzload path
        Public m_NZLoadPath As String
        ''' <summary>
        ''' Like the other string fields, falls back to an empty string when the key is missing.
        ''' </summary>
        Public m_CommandLineArgs As String

        ' Database Params
        Public m_TableName As String
        ' Load Params
        Public m_LoadType As NZBULKSACRObjectIcon.NZBULKSALoadTypes
        Public m_LoadFilename As String
        Public m_ControlFileName As String
        Public m_LoadFileFormat As NZBULKSACRObjectIcon.NZBULKSALoadFileFormats
        ''' <summary>
        ''' Falls back to "," when missing.
        ''' </summary>
        Public m_FieldDelimiter As String
        ''' <summary>
        ''' Falls back to True when missing, unlike most Boolean fields here, which fall back to
        ''' False.
        ''' </summary>
        Public m_FillRecord As Boolean
        'QuotedValue "quoted",double|single|none
        Public m_QuotedValue As NZBULKSACRObjectIcon.NZBULKSAQuotedValueTypes
        ''' <summary>
        ''' Falls back to False when missing.
        ''' </summary>
        Public m_RequireQuotes As Boolean
        'DateStyle ("YMD"|"MDY"|"DMY"|"Y2MD"|
        '"MDY2"|"DMY2"|"YYYYMMDD"|"YYYYDDMM"|"MMDDYYYY"|"DDMMYYYY")
        Public m_DateStyle As NZBULKSACRObjectIcon.NZBULKSADateFormats
        ''' <summary>
        ''' Falls back to 1976 when missing; the value is kept as a plain Integer with no range
        ''' check.
        ''' </summary>
        Public m_Y2Base As Integer
        Public m_TimeStyle As NZBULKSACRObjectIcon.NZBULKSATimeStyles
        Public m_DateDelimiter As String
        Public m_TimeDelimiter As String
        ''' <summary>
        ''' Falls back to 1 when missing, and m_MaxRows below falls back to 0.
        ''' </summary>
        Public m_MaxErrors As Integer
        Public m_MaxRows As Integer
        ''' <summary>
        ''' Falls back to True when missing.
        ''' </summary>
        Public m_TruncString As Boolean
        ''' <summary>
        ''' Falls back to the text "NULL" when missing, not to an empty string or Nothing.
        ''' </summary>
        Public m_NullValue As String
        Public m_OutputDirectory As String
        Public m_LogFile As String
        Public m_BadFile As String

        ' new stuff
        Public m_BoolStyle As NZBULKSACRObjectIcon.NZBULKSABooleanStyles
        ''' <summary>
        ''' The fields from here to m_SocketBufferSize are read after all the earlier ones; each
        ''' still has its own Try, so a stream holding none of them restores every earlier field
        ''' normally.
        ''' </summary>
        Public m_CRInString As Boolean
        Public m_CtrlCharacters As Boolean
        ''' <summary>
        ''' Falls back to "." when missing.
        ''' </summary>
        Public m_DecimalDelimiter As String
        ''' <summary>
        ''' Falls back to the internal member when missing.
        ''' </summary>
        Public m_Encoding As NZBULKSACRObjectIcon.NZBULKSAEncodings
        Public m_UseEscapeChar As Boolean
        Public m_IgnoreZeroByte As Boolean
        ''' <summary>
        ''' Falls back to 0 when missing.
        ''' </summary>
        Public m_SkipRows As Integer
        ''' <summary>
        ''' Falls back to 8192000 when missing.
        ''' </summary>
        Public m_SocketBufferSize As Integer

        ''' <summary>
        ''' Falls back to AfterJob when missing.
        ''' </summary>
        Public m_RunTime As NZBULKSACRObjectIcon.NZBULKSARuntimes

        ''' <summary>
        ''' Falls back to 0 when missing.
        ''' </summary>
        Public m_ExecutionOrder As Integer
        ' default constructor
        Public Sub New()
        End Sub
        ' Used for deserialization...
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Try is more graceful with added properties than checking info.MemberCount

            Try
                ' The Catch takes any exception, so a missing key (SerializationException) and a
                ' stored value that cannot convert to the requested type are handled alike, by
                ' using the default. For example, a stream written without m_SocketBufferSize
                ' yields 8192000 for that field, while all the keys it does hold keep their saved
                ' values.
                ServerWaitTime = CType(info.GetValue("ServerWaitTime", GetType(Integer)), Integer)
            Catch ex As Exception
                ServerWaitTime = 600
            End Try

            Try
                ' If Nothing was stored for a string field, GetValue returns Nothing without
                ' throwing, so the Catch default is not applied and the field stays Nothing; code
                ' reading these strings must allow for that.
                m_OleDbDriverName = CType(info.GetValue("m_OleDbDriverName", GetType(String)), String)
            Catch ex As Exception
                m_OleDbDriverName = "NZOLEDB"
            End Try


            Try
                m_Server = CType(info.GetValue("m_Server", GetType(String)), String)
            Catch ex As Exception
                m_Server = ""
            End Try
            Try
                m_Port = CType(info.GetValue("m_Port", GetType(Integer)), Integer)
            Catch ex As Exception
                m_Port = 5480
            End Try
            Try
                m_UserName = CType(info.GetValue("m_UserName", GetType(String)), String)
            Catch ex As Exception
                m_UserName = ""
            End Try
            Try
                m_Password = CType(info.GetValue("m_Password", GetType(String)), String)
            Catch ex As Exception
                m_Password = ""
            End Try
            Try
                m_Catalog = CType(info.GetValue("m_Catalog", GetType(String)), String)
            Catch ex As Exception
                m_Catalog = ""
            End Try
            Try
                m_OtherConnectStringParams = CType(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
            Catch ex As Exception
                m_OtherConnectStringParams = ""
            End Try
            Try
                m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
            Catch ex As Exception
                m_CommandTimeout = 1800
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
                ' The value is read back as Integer and then assigned to
                ' the enum field. On the writing side, GetObjectData stores it with CInt.
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), Integer)
            Catch ex As Exception
                ' Both failure actions fall back to AbortJob when their key is missing.
                m_OnPreDMLFailure = NZBULKSACRObjectIcon.NZBULKSAPrePostActions.AbortJob
            End Try
            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), Integer)
            Catch ex As Exception
                m_OnPostDMLFailure = NZBULKSACRObjectIcon.NZBULKSAPrePostActions.AbortJob
            End Try
            Try
                m_DateTimeFormat = CType(info.GetValue("m_DateTimeFormat", GetType(String)), String)
            Catch ex As Exception
                m_DateTimeFormat = "yyyy-MM-dd"
            End Try


            Try
                m_NZLoadPath = CType(info.GetValue("m_NZLoadPath", GetType(String)), String)
            Catch ex As Exception
                m_NZLoadPath = ""
            End Try
            Try
                m_CommandLineArgs = CType(info.GetValue("m_CommandLineArgs", GetType(String)), String)
            Catch ex As Exception
                m_CommandLineArgs = ""
            End Try

            Try
                m_TableName = CType(info.GetValue("m_TableName", GetType(String)), String)
            Catch ex As Exception
                m_TableName = ""
            End Try

            Try
                ' As with the other enum fields, the stored Integer becomes the enum value
                ' directly; INSERT is used only when the read throws.
                m_LoadType = CType(info.GetValue("m_LoadType", GetType(Integer)), Integer)
            Catch ex As Exception
                m_LoadType = NZBULKSACRObjectIcon.NZBULKSALoadTypes.INSERT
            End Try
            Try
                m_LoadFilename = CType(info.GetValue("m_LoadFilename", GetType(String)), String)
            Catch ex As Exception
                m_LoadFilename = ""
            End Try
            Try
                m_ControlFileName = CType(info.GetValue("m_ControlFileName", GetType(String)), String)
            Catch ex As Exception
                m_ControlFileName = ""
            End Try
            Try
                m_LoadFileFormat = CType(info.GetValue("m_LoadFileFormat", GetType(Integer)), Integer)
            Catch ex As Exception
                m_LoadFileFormat = NZBULKSACRObjectIcon.NZBULKSALoadFileFormats.text
            End Try
            Try
                m_FieldDelimiter = CType(info.GetValue("m_FieldDelimiter", GetType(String)), String)
            Catch ex As Exception
                m_FieldDelimiter = ","
            End Try
            Try
                m_FillRecord = CType(info.GetValue("m_FillRecord", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_FillRecord = True
            End Try
            Try
                ' Falls back to the DOUBLE member when the key is missing.
                m_QuotedValue = CType(info.GetValue("m_QuotedValue", GetType(Integer)), Integer)
            Catch ex As Exception
                m_QuotedValue = NZBULKSACRObjectIcon.NZBULKSAQuotedValueTypes.DOUBLE
            End Try
            Try
                m_RequireQuotes = CType(info.GetValue("m_RequireQuotes", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_RequireQuotes = False
            End Try
            Try
                ' Falls back to YMD when missing; m_TimeStyle below falls back to As24HOUR.
                m_DateStyle = CType(info.GetValue("m_DateStyle", GetType(Integer)), Integer)
            Catch ex As Exception
                m_DateStyle = NZBULKSACRObjectIcon.NZBULKSADateFormats.YMD
            End Try
            Try
                m_Y2Base = CType(info.GetValue("m_Y2Base", GetType(Integer)), Integer)
            Catch ex As Exception
                m_Y2Base = 1976
            End Try
            Try
                m_TimeStyle = CType(info.GetValue("m_TimeStyle", GetType(Integer)), Integer)
            Catch ex As Exception
                m_TimeStyle = NZBULKSACRObjectIcon.NZBULKSATimeStyles.As24HOUR
            End Try
            Try
                m_DateDelimiter = CType(info.GetValue("m_DateDelimiter", GetType(String)), String)
            Catch ex As Exception
                m_DateDelimiter = "-"
            End Try
            Try
                m_TimeDelimiter = CType(info.GetValue("m_TimeDelimiter", GetType(String)), String)
            Catch ex As Exception
                m_TimeDelimiter = ":"
            End Try
            Try
                m_MaxErrors = CType(info.GetValue("m_MaxErrors", GetType(Integer)), Integer)
            Catch ex As Exception
                m_MaxErrors = 1
            End Try
            Try
                m_MaxRows = CType(info.GetValue("m_MaxRows", GetType(Integer)), Integer)
            Catch ex As Exception
                m_MaxRows = 0
            End Try
            Try
                m_TruncString = CType(info.GetValue("m_TruncString", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_TruncString = True
            End Try
            Try
                m_NullValue = CType(info.GetValue("m_NullValue", GetType(String)), String)
            Catch ex As Exception
                m_NullValue = "NULL"
            End Try
            Try
                m_OutputDirectory = CType(info.GetValue("m_OutputDirectory", GetType(String)), String)
            Catch ex As Exception
                m_OutputDirectory = ""
            End Try
            Try
                m_LogFile = CType(info.GetValue("m_LogFile", GetType(String)), String)
            Catch ex As Exception
                m_LogFile = ""
            End Try
            Try
                m_BadFile = CType(info.GetValue("m_BadFile", GetType(String)), String)
            Catch ex As Exception
                m_BadFile = ""
            End Try

            ' new stuff
            Try
                ' Falls back to Style_1_0 when missing.
                m_BoolStyle = CType(info.GetValue("m_BoolStyle", GetType(Integer)), Integer)
            Catch ex As Exception
                m_BoolStyle = NZBULKSACRObjectIcon.NZBULKSABooleanStyles.Style_1_0
            End Try
            Try
                m_CRInString = CType(info.GetValue("m_CRInString", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_CRInString = False
            End Try
            Try
                m_CtrlCharacters = CType(info.GetValue("m_CtrlCharacters", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_CtrlCharacters = False
            End Try
            Try
                m_DecimalDelimiter = CType(info.GetValue("m_DecimalDelimiter", GetType(String)), String)
            Catch ex As Exception
                m_DecimalDelimiter = "."
            End Try
            Try
                m_Encoding = CType(info.GetValue("m_Encoding", GetType(Integer)), Integer)
            Catch ex As Exception
                m_Encoding = NZBULKSACRObjectIcon.NZBULKSAEncodings.internal
            End Try
            Try
                m_UseEscapeChar = CType(info.GetValue("m_UseEscapeChar", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_UseEscapeChar = False
            End Try
            Try
                m_IgnoreZeroByte = CType(info.GetValue("m_IgnoreZeroByte", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_IgnoreZeroByte = False
            End Try
            Try
                m_SkipRows = CType(info.GetValue("m_SkipRows", GetType(Integer)), Integer)
            Catch ex As Exception
                m_SkipRows = 0
            End Try
            Try
                m_SocketBufferSize = CType(info.GetValue("m_SocketBufferSize", GetType(Integer)), Integer)
            Catch ex As Exception
                m_SocketBufferSize = 8192000
            End Try

            Try
                m_RunTime = CType(info.GetValue("m_RunTime", GetType(Integer)), Integer)
            Catch ex As Exception
                m_RunTime = NZBULKSACRObjectIcon.NZBULKSARuntimes.AfterJob
            End Try
            Try
                m_ExecutionOrder = CType(info.GetValue("m_ExecutionOrder", GetType(Integer)), Integer)
            Catch ex As Exception
                m_ExecutionOrder = 0
            End Try

        End Sub

        ' GetObjectData from the ISerializable interface
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            ' Add the property values
            info.AddValue("ServerWaitTime", ServerWaitTime)
            ' Every key written here must match the key read in the deserializing constructor
            ' character for character; a mismatch does not throw, because the reader treats the
            ' unknown key as missing and quietly uses its default.
            info.AddValue("m_OleDbDriverName", m_OleDbDriverName)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_Port", m_Port)
            info.AddValue("m_UserName", m_UserName)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_PreDML", m_PreDML)
            info.AddValue("m_PostDML", m_PostDML)
            ' CInt stores the enum as a plain Int32, which is the type the constructor asks for
            ' with GetType(Integer), so the read succeeds and gives back the same member.
            info.AddValue("m_OnPreDMLFailure", CInt(m_OnPreDMLFailure))
            info.AddValue("m_OnPostDMLFailure", CInt(m_OnPostDMLFailure))
            info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
            info.AddValue("m_NZLoadPath", m_NZLoadPath)
            info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
            info.AddValue("m_TableName", m_TableName)
            info.AddValue("m_LoadType", CInt(m_LoadType))
            ' String fields are added as they are, including Nothing, and Nothing is read back as
            ' Nothing rather than replaced by the default.
            info.AddValue("m_LoadFilename", m_LoadFilename)
            info.AddValue("m_ControlFileName", m_ControlFileName)
            info.AddValue("m_LoadFileFormat", CInt(m_LoadFileFormat))
            info.AddValue("m_FieldDelimiter", m_FieldDelimiter)
            info.AddValue("m_FillRecord", m_FillRecord)
            info.AddValue("m_QuotedValue", CInt(m_QuotedValue))
            info.AddValue("m_RequireQuotes", m_RequireQuotes)
            info.AddValue("m_DateStyle", CInt(m_DateStyle))
            info.AddValue("m_Y2Base", m_Y2Base)
            info.AddValue("m_TimeStyle", CInt(m_TimeStyle))
            info.AddValue("m_DateDelimiter", m_DateDelimiter)
            info.AddValue("m_TimeDelimiter", m_TimeDelimiter)
            info.AddValue("m_MaxErrors", m_MaxErrors)
            info.AddValue("m_MaxRows", m_MaxRows)
            info.AddValue("m_TruncString", m_TruncString)
            info.AddValue("m_NullValue", m_NullValue)
            info.AddValue("m_OutputDirectory", m_OutputDirectory)
            info.AddValue("m_LogFile", m_LogFile)
            info.AddValue("m_BadFile", m_BadFile)
            ' Each enum field is written through CInt, for the same reason as the DML failure
            ' actions above.
            info.AddValue("m_BoolStyle", CInt(m_BoolStyle))
            info.AddValue("m_CRInString", m_CRInString)
            info.AddValue("m_CtrlCharacters", m_CtrlCharacters)
            info.AddValue("m_DecimalDelimiter", m_DecimalDelimiter)
            info.AddValue("m_Encoding", CInt(m_Encoding))
            info.AddValue("m_UseEscapeChar", m_UseEscapeChar)
            info.AddValue("m_IgnoreZeroByte", m_IgnoreZeroByte)
            info.AddValue("m_SkipRows", m_SkipRows)
            info.AddValue("m_SocketBufferSize", m_SocketBufferSize)
            info.AddValue("m_RunTime", CInt(m_RunTime))
            ' Written last; a new field needs an AddValue here and a matching Try block with its
            ' own default in the constructor, or it will not round-trip.
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)

        End Sub

    End Class

End Namespace
