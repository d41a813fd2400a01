' Holds the settings for a bulk load job in public fields: connection details, SQL to run before
' and after the load, the load file layout and its formats, and limits and output paths, with
' several fields typed by nested enums of NZBULKCRObjectIcon. The class implements ISerializable,
' so GetObjectData writes each field as a named entry, and the two-argument constructor reads each
' entry back by the same name. Each read sits in its own Try. An entry that is missing or cannot
' be converted resets only that one field to a fixed fallback, and the rest of the load goes on.
Namespace AldaZo

  ''' <summary>
  ''' The attribute and ISerializable together make a formatter call GetObjectData to save an
  ''' instance and the (info, context) constructor to restore one, instead of copying the fields
  ''' itself.
  ''' </summary>
  <SerializableAttribute()> _
  Public Class xmlNZBULKCRObjectIcon
    Implements Runtime.Serialization.ISerializable
    ''' <summary>
    ''' When loaded from data that has no readable entry for it, this field gets 600.
    ''' </summary>
    Public ServerWaitTime As Integer
    '** Connect string
    Public m_OleDbDriverName As String
    Public m_Server As String
    Public m_Port As Integer
    Public m_UserName As String
    Public m_Password As String
    Public m_Catalog As String
    Public m_OtherConnectStringParams As String
    ''' <summary>
    ''' Falls back to 1800 on load.
    ''' </summary>
    Public m_CommandTimeout As Integer
    '** pre/post dml
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As NZBULKCRObjectIcon.NZBULKPrePostActions
    Public m_OnPostDMLFailure As NZBULKCRObjectIcon.NZBULKPrePostActions
    ' bulk
    Public m_DateTimeFormat As String
    Public m_NZLoadPath As String
    Public m_CommandLineArgs As String
    Public m_TableName As String
    ''' <summary>
    ''' Falls back to INSERT, with text as the file format fallback.
    ''' </summary>
    Public m_LoadType As NZBULKCRObjectIcon.NZBULKLoadTypes
    Public m_LoadFilename As String
    Public m_ControlFileName As String
    Public m_LoadFileFormat As NZBULKCRObjectIcon.NZBULKLoadFileFormats
    ''' <summary>
    ''' Nothing in this class checks the one-character length, so a longer string is stored and
    ''' written as it is. The fallback is ",".
    ''' </summary>
    Public m_FieldDelimiter As String 'one character
    Public m_FillRecord As Boolean
    Public m_QuotedValue As NZBULKCRObjectIcon.NZBULKQuotedValueTypes
    Public m_RequireQuotes As Boolean
    Public m_DateStyle As NZBULKCRObjectIcon.NZBULKDateFormats
    ''' <summary>
    ''' Falls back to 1976 when the entry is absent.
    ''' </summary>
    Public m_Y2Base As Integer
    Public m_TimeStyle As NZBULKCRObjectIcon.NZBULKTimeStyles
    Public m_DateDelimiter As String
    Public m_TimeDelimiter As String
    ''' <summary>
    ''' The fallbacks are 1 for m_MaxErrors and 0 for m_MaxRows.
    ''' </summary>
    Public m_MaxErrors As Integer
    Public m_MaxRows As Integer
    Public m_TruncString As Boolean
    ''' <summary>
    ''' The fallback is the literal four-letter string "NULL", not Nothing.
    ''' </summary>
    Public m_NullValue As String
    Public m_OutputDirectory As String
    Public m_LogFile As String
    Public m_BadFile As String
    Public m_BoolStyle As NZBULKCRObjectIcon.NZBULKBooleanStyles
    Public m_CRInString As Boolean
    Public m_CtrlCharacters As Boolean ' this is not really used in send from CR - this is an option for this dll
    Public m_DecimalDelimiter As String ' used when sending numeric data
    Public m_Encoding As NZBULKCRObjectIcon.NZBULKEncodings
    Public m_UseEscapeChar As Boolean
    Public m_IgnoreZeroByte As Boolean
    Public m_SkipRows As Integer
    ''' <summary>
    ''' Falls back to 8192000 on load.
    ''' </summary>
    Public m_SocketBufferSize As Integer

    ''' <summary>
    ''' This constructor sets no values. Every field keeps its language default: Nothing for
    ''' strings, 0 for numbers and enums, and False for Booleans. These are not the fallbacks the
    ''' deserializing constructor uses. For example, m_Port is 0 here but 5480 after loading data
    ''' that lacks "m_Port", and m_FieldDelimiter is Nothing here but "," after such a load.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Each GetValue raises an exception when its name is not in info or its value cannot be
    ''' converted. The broad Catch around each read turns that into the fallback for that field
    ''' alone. For example, data holding only "m_Server" = "db1" restores m_Server as "db1", and
    ''' every other field takes its fallback: m_CommandTimeout 1800, m_DateStyle YMD, m_NullValue
    ''' "NULL", and so on. The order of the reads does not matter, because each entry is found by
    ''' name.
    ''' </summary>
    Public Sub New _
    (ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
      Try
        ServerWaitTime = CInt(info.GetValue("ServerWaitTime", GetType(Int32)))
      Catch ex As Exception
        ServerWaitTime = 600
      End Try
      Try
        m_OleDbDriverName = CStr(info.GetValue("m_OleDbDriverName", GetType(System.String)))
      Catch ex As Exception
        m_OleDbDriverName = "NZOLEDB"
      End Try
      Try
        m_Server = CStr(info.GetValue("m_Server", GetType(System.String)))
      Catch ex As Exception
        m_Server = ""
      End Try
      Try
        m_Port = CInt(info.GetValue("m_Port", GetType(System.Int32)))
      Catch ex As Exception
        m_Port = 5480
      End Try
      Try
        m_UserName = CStr(info.GetValue("m_UserName", GetType(System.String)))
      Catch ex As Exception
        m_UserName = ""
      End Try
      Try
        m_Password = CStr(info.GetValue("m_Password", GetType(System.String)))
      Catch ex As Exception
        m_Password = ""
      End Try
      Try
        m_Catalog = CStr(info.GetValue("m_Catalog", GetType(System.String)))
      Catch ex As Exception
        m_Catalog = ""
      End Try
      Try
        m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(System.String)))
      Catch ex As Exception
        m_OtherConnectStringParams = ""
      End Try
      Try
        m_CommandTimeout = CInt(info.GetValue("m_CommandTimeout", GetType(Int32)))
      Catch ex As Exception
        m_CommandTimeout = 1800
      End Try
      Try
        m_PreDML = CStr(info.GetValue("m_PreDML", GetType(System.String)))
      Catch ex As Exception
        m_PreDML = ""
      End Try
      Try
        m_PostDML = CStr(info.GetValue("m_PostDML", GetType(System.String)))
      Catch ex As Exception
        m_PostDML = ""
      End Try
      Try
        ' Enum fields are stored as Integer values and read back as Integer. A missing or
        ' unreadable entry gets the default below. A stored number that is not a defined member is
        ' kept as it is.
        m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), NZBULKCRObjectIcon.NZBULKPrePostActions)
      Catch ex As Exception
        m_OnPreDMLFailure = NZBULKCRObjectIcon.NZBULKPrePostActions.AbortJob
      End Try
      Try
        m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), NZBULKCRObjectIcon.NZBULKPrePostActions)
      Catch ex As Exception
        m_OnPostDMLFailure = NZBULKCRObjectIcon.NZBULKPrePostActions.AbortJob
      End Try
      ' Falls back to the pattern "yyyy-MM-dd" when the entry is missing.
      Try
        m_DateTimeFormat = CStr(info.GetValue("m_DateTimeFormat", GetType(System.String)))
      Catch ex As Exception
        m_DateTimeFormat = "yyyy-MM-dd"
      End Try

      Try
        m_NZLoadPath = CStr(info.GetValue("m_NZLoadPath", GetType(System.String)))
      Catch ex As Exception
        m_NZLoadPath = ""
      End Try
      Try
        m_CommandLineArgs = CStr(info.GetValue("m_CommandLineArgs", GetType(System.String)))
      Catch ex As Exception
        m_CommandLineArgs = ""
      End Try
      Try
        m_TableName = CStr(info.GetValue("m_TableName", GetType(System.String)))
      Catch ex As Exception
        m_TableName = ""
      End Try
      Try
        m_LoadType = CType(info.GetValue("m_LoadType", GetType(Integer)), NZBULKCRObjectIcon.NZBULKLoadTypes)
      Catch ex As Exception
        m_LoadType = NZBULKCRObjectIcon.NZBULKLoadTypes.INSERT
      End Try

      Try
        m_LoadFilename = CStr(info.GetValue("m_LoadFilename", GetType(System.String)))
      Catch ex As Exception
        m_LoadFilename = ""
      End Try
      Try
        m_ControlFileName = CStr(info.GetValue("m_ControlFileName", GetType(System.String)))
      Catch ex As Exception
        m_ControlFileName = ""
      End Try
      Try
        m_LoadFileFormat = CType(info.GetValue("m_LoadFileFormat", GetType(Integer)), NZBULKCRObjectIcon.NZBULKLoadFileFormats)
      Catch ex As Exception
        m_LoadFileFormat = NZBULKCRObjectIcon.NZBULKLoadFileFormats.text
      End Try
      Try
        m_FieldDelimiter = CStr(info.GetValue("m_FieldDelimiter", GetType(System.String)))
      Catch ex As Exception
        m_FieldDelimiter = ","
      End Try
      Try
        ' m_FillRecord and m_TruncString fall back to True. Every other Boolean here falls back to
        ' False.
        m_FillRecord = CBool(info.GetValue("m_FillRecord", GetType(System.Boolean)))
      Catch ex As Exception
        m_FillRecord = True
      End Try
      Try
        m_QuotedValue = CType(info.GetValue("m_QuotedValue", GetType(Integer)), NZBULKCRObjectIcon.NZBULKQuotedValueTypes)
      Catch ex As Exception
        m_QuotedValue = NZBULKCRObjectIcon.NZBULKQuotedValueTypes.DOUBLE
      End Try
      Try
        m_RequireQuotes = CBool(info.GetValue("m_RequireQuotes", GetType(System.Boolean)))
      Catch ex As Exception
        m_RequireQuotes = False
      End Try

      Try
        m_DateStyle = CType(info.GetValue("m_DateStyle", GetType(Integer)), NZBULKCRObjectIcon.NZBULKDateFormats)
      Catch ex As Exception
        m_DateStyle = NZBULKCRObjectIcon.NZBULKDateFormats.YMD
      End Try
      Try
        m_Y2Base = CInt(info.GetValue("m_Y2Base", GetType(Int32)))
      Catch ex As Exception
        m_Y2Base = 1976
      End Try
      Try
        m_TimeStyle = CType(info.GetValue("m_TimeStyle", GetType(Integer)), NZBULKCRObjectIcon.NZBULKTimeStyles)
      Catch ex As Exception
        m_TimeStyle = NZBULKCRObjectIcon.NZBULKTimeStyles.As24HOUR
      End Try

      ' The date and time delimiters fall back to "-" and ":", which fit the "yyyy-MM-dd" fallback
      ' and the As24HOUR time style chosen above.
      Try
        m_DateDelimiter = CStr(info.GetValue("m_DateDelimiter", GetType(System.String)))
      Catch ex As Exception
        m_DateDelimiter = "-"
      End Try
      Try
        m_TimeDelimiter = CStr(info.GetValue("m_TimeDelimiter", GetType(System.String)))
      Catch ex As Exception
        m_TimeDelimiter = ":"
      End Try
      Try
        m_MaxErrors = CInt(info.GetValue("m_MaxErrors", GetType(Int32)))
      Catch ex As Exception
        m_MaxErrors = 1
      End Try
      Try
        m_MaxRows = CInt(info.GetValue("m_MaxRows", GetType(Int32)))
      Catch ex As Exception
        m_MaxRows = 0
      End Try

      Try
        m_TruncString = CBool(info.GetValue("m_TruncString", GetType(System.Boolean)))
      Catch ex As Exception
        m_TruncString = True
      End Try
      Try
        m_NullValue = CStr(info.GetValue("m_NullValue", GetType(System.String)))
      Catch ex As Exception
        m_NullValue = "NULL"
      End Try
      Try
        m_OutputDirectory = CStr(info.GetValue("m_OutputDirectory", GetType(System.String)))
      Catch ex As Exception
        m_OutputDirectory = ""
      End Try
      Try
        m_LogFile = CStr(info.GetValue("m_LogFile", GetType(System.String)))
      Catch ex As Exception
        m_LogFile = ""
      End Try
      Try
        m_BadFile = CStr(info.GetValue("m_BadFile", GetType(System.String)))
      Catch ex As Exception
        m_BadFile = ""
      End Try
      Try
        m_BoolStyle = CType(info.GetValue("m_BoolStyle", GetType(Integer)), NZBULKCRObjectIcon.NZBULKBooleanStyles)
      Catch ex As Exception
        m_BoolStyle = NZBULKCRObjectIcon.NZBULKBooleanStyles.Style_1_0
      End Try


      Try
        m_CRInString = CBool(info.GetValue("m_CRInString", GetType(System.Boolean)))
      Catch ex As Exception
        m_CRInString = False
      End Try

      Try
        m_CtrlCharacters = CBool(info.GetValue("m_CtrlCharacters", GetType(System.Boolean)))
      Catch ex As Exception
        m_CtrlCharacters = False
      End Try

      Try
        ' This read names the String type directly rather than System.String as the other string
        ' reads do. Both refer to the same type. The fallback is ".".
        m_DecimalDelimiter = CStr(info.GetValue("m_DecimalDelimiter", GetType(String)))
      Catch ex As Exception
        m_DecimalDelimiter = "."
      End Try


      Try
        m_Encoding = CType(info.GetValue("m_Encoding", GetType(Integer)), NZBULKCRObjectIcon.NZBULKEncodings)
      Catch ex As Exception
        ' Falls back to the internal member of the encoding enum.
        m_Encoding = NZBULKCRObjectIcon.NZBULKEncodings.internal
      End Try
      Try
        m_UseEscapeChar = CBool(info.GetValue("m_UseEscapeChar", GetType(System.Boolean)))
      Catch ex As Exception
        m_UseEscapeChar = False
      End Try
      Try
        m_IgnoreZeroByte = CBool(info.GetValue("m_IgnoreZeroByte", GetType(System.Boolean)))
      Catch ex As Exception
        m_IgnoreZeroByte = False
      End Try
      Try
        m_SkipRows = CInt(info.GetValue("m_SkipRows", GetType(Int32)))
      Catch ex As Exception
        m_SkipRows = 0
      End Try
      Try
        ' CType to Integer here converts the same way as the CInt used for the other integer
        ' reads.
        m_SocketBufferSize = CType(info.GetValue("m_SocketBufferSize", GetType(Int32)), Integer)
      Catch ex As Exception
        m_SocketBufferSize = 8192000
      End Try
    End Sub

    ''' <summary>
    ''' This method writes every field under a key spelled exactly like the field name, and the
    ''' constructor looks up those same strings. If a key is spelled differently on the two sides,
    ''' no error is raised. That field just takes its fallback each time it is loaded, and its saved
    ''' value is lost.
    ''' </summary>
    Public Sub GetObjectData _
    (ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext) _
    Implements System.Runtime.Serialization.ISerializable.GetObjectData

      ' ServerWaitTime is the only key without the m_ prefix, and the constructor reads it under
      ' the same unprefixed name.
      info.AddValue("ServerWaitTime", ServerWaitTime)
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
      ' These two action fields go through the same enum-to-Integer round trip described below for
      ' m_LoadType.
      info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
      info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)

      info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
      info.AddValue("m_NZLoadPath", m_NZLoadPath)
      info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
      info.AddValue("m_TableName", m_TableName)
      ' Enum values are written as Integer values, which the constructor reads back as Integer
      ' and casts to the enum.
      info.AddValue("m_LoadType", m_LoadType)
      info.AddValue("m_LoadFilename", m_LoadFilename)
      info.AddValue("m_ControlFileName", m_ControlFileName)
      info.AddValue("m_LoadFileFormat", m_LoadFileFormat)
      info.AddValue("m_FieldDelimiter", m_FieldDelimiter)
      info.AddValue("m_FillRecord", m_FillRecord)
      info.AddValue("m_QuotedValue", m_QuotedValue)
      info.AddValue("m_RequireQuotes", m_RequireQuotes)
      info.AddValue("m_DateStyle", m_DateStyle)
      info.AddValue("m_Y2Base", m_Y2Base)
      info.AddValue("m_TimeStyle", m_TimeStyle)
      info.AddValue("m_DateDelimiter", m_DateDelimiter)
      info.AddValue("m_TimeDelimiter", m_TimeDelimiter)
      info.AddValue("m_MaxErrors", m_MaxErrors)
      info.AddValue("m_MaxRows", m_MaxRows)
      info.AddValue("m_TruncString", m_TruncString)
      info.AddValue("m_NullValue", m_NullValue)
      info.AddValue("m_OutputDirectory", m_OutputDirectory)
      info.AddValue("m_LogFile", m_LogFile)
      info.AddValue("m_BadFile", m_BadFile)
      info.AddValue("m_BoolStyle", m_BoolStyle)
      info.AddValue("m_CRInString", m_CRInString)
      info.AddValue("m_CtrlCharacters", m_CtrlCharacters)
      info.AddValue("m_DecimalDelimiter", m_DecimalDelimiter)
      info.AddValue("m_Encoding", m_Encoding)
      info.AddValue("m_UseEscapeChar", m_UseEscapeChar)
      info.AddValue("m_IgnoreZeroByte", m_IgnoreZeroByte)
      info.AddValue("m_SkipRows", m_SkipRows)
      ' A new field needs both an AddValue line here and a matching Try block in the constructor.
      ' Without the line here, every load resets the field to the constructor's fallback. Without
      ' the block in the constructor, every load leaves the field at its language default.
      info.AddValue("m_SocketBufferSize", m_SocketBufferSize)
    End Sub

  End Class


End Namespace
