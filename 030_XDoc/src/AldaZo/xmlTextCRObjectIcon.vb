' Persists the settings of a text-file data source (file location, header, quoting and delimiter
' options, encoding, row skipping and flushing, an action and a wait time) through .NET custom
' serialization. GetObjectData writes every public field under a key equal to its own name, and
' the special constructor reads each key back. Because each read is guarded separately, a stream
' that lacks a key or holds it as another type still loads, with that one field set to a fixed
' fallback. The two methods must keep their key strings and stored types in step.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

Imports XDoc.AldaZo.TextCRObjectIcon

Namespace AldaZo

  ''' <summary>
  ''' Implementing ISerializable means the formatter calls GetObjectData when writing and the
  ''' (SerializationInfo, StreamingContext) constructor when reading, instead of copying fields
  ''' itself.
  ''' </summary>
  <Serializable()> Public Class xmlTextCRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' The public fields are the object's whole persisted state, and there is no validation between
    ''' them.
    ''' </summary>
    Public m_PathAndFilename As String
    Public m_Path As String
    Public m_Filename As String
    Public m_FirstRowColumnHeaders As Boolean
    Public m_StringsWrappedIn As Boolean
    Public m_StringsWrappedInChar As Integer
    Public m_EOFMarker As EOFMarkers
    Public m_LayoutType As LayoutTypes
    Public m_DelimiterType As DelimiterTypes
    Public m_DelimiterTypeOther As Integer
    Public m_ServerWaitTime As Integer
    Public m_ReadAmount As Long
    Public m_TextEncoding As TextEncodingTypes
    Public m_Action As TEXTActions
    Public m_DateTimeFormat As String
    Public m_SkipBlankRows As Boolean
    Public m_SkipHeaderRows As Integer
    Public m_FlushAfterXRows As Integer
    Public m_StopReadingAtFirstBlankRow As Boolean

    ''' <summary>
    ''' Leaves every field at its language default: Nothing for strings, zero for numbers and enums,
    ''' False for flags. These differ from the deserialization fallbacks, so m_ServerWaitTime is 0
    ''' here but 30 when read from a stream that lacks it.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each field is read in its own Try. If GetValue throws because a key is absent or cannot be
    ''' converted, only that field takes its fallback and the remaining reads continue.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      Try
        Me.m_PathAndFilename = CType(info.GetValue("m_PathAndFilename", GetType(String)), String)
      Catch ex As Exception
        Me.m_PathAndFilename = ""
      End Try

      Try
        Me.m_Path = CType(info.GetValue("m_Path", GetType(String)), String)
      Catch ex As Exception
        Me.m_Path = ""
      End Try

      Try
        Me.m_Filename = CType(info.GetValue("m_Filename", GetType(String)), String)
      Catch ex As Exception
        Me.m_Filename = ""
      End Try

      Try
        Me.m_FirstRowColumnHeaders = CType(info.GetValue("m_FirstRowColumnHeaders", GetType(Boolean)), Boolean)
      Catch ex As Exception
        Me.m_FirstRowColumnHeaders = False
      End Try

      Try
        ' SerializationInfo looks values up by name, so reading this key fifth while GetObjectData
        ' writes it last does no harm.
        Me.m_StopReadingAtFirstBlankRow = CType(info.GetValue("m_StopReadingAtFirstBlankRow", GetType(Boolean)), Boolean)
      Catch ex As Exception
        Me.m_StopReadingAtFirstBlankRow = False
      End Try

      Try
        Me.m_StringsWrappedIn = CType(info.GetValue("m_StringsWrappedIn", GetType(Boolean)), Boolean)
      Catch ex As Exception
        Me.m_StringsWrappedIn = False
      End Try

      Try
        Me.m_StringsWrappedInChar = CType(info.GetValue("m_StringsWrappedInChar", GetType(Integer)), Integer)
      Catch ex As Exception
        Me.m_StringsWrappedInChar = 0
      End Try

      Try
        ' Enums are stored as Integer, so they are fetched as Integer and then cast. CType to an
        ' enum accepts any integer, including one that matches no defined member.
        Me.m_EOFMarker = CType(info.GetValue("m_EOFMarker", GetType(Integer)), EOFMarkers)
      Catch ex As Exception
        Me.m_EOFMarker = EOFMarkers.DOS
      End Try

      Try
        Me.m_LayoutType = CType(info.GetValue("m_LayoutType", GetType(Integer)), LayoutTypes)
      Catch ex As Exception
        Me.m_LayoutType = LayoutTypes.Delimited
      End Try

      Try
        Me.m_DelimiterType = CType(info.GetValue("m_DelimiterType", GetType(Integer)), DelimiterTypes)
      Catch ex As Exception
        Me.m_DelimiterType = DelimiterTypes.Comma
      End Try

      Try
        Me.m_DelimiterTypeOther = CType(info.GetValue("m_DelimiterTypeOther", GetType(Integer)), Integer)
      Catch ex As Exception
        Me.m_DelimiterTypeOther = 0
      End Try

      Try
        Me.m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
      Catch ex As Exception
        ' A stream without this key yields 30, not the 0 of a newly constructed object.
        Me.m_ServerWaitTime = 30
      End Try

      Try
        ' Read as Long to match the Long written by GetObjectData.
        Me.m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long)
      Catch ex As Exception
        Me.m_ReadAmount = 0
      End Try

      Try
        Me.m_TextEncoding = CType(info.GetValue("m_TextEncoding", GetType(Integer)), TextEncodingTypes)
      Catch ex As Exception
        Me.m_TextEncoding = TextEncodingTypes.Default
      End Try

      Try
        Me.m_Action = CType(info.GetValue("m_Action", GetType(Integer)), TEXTActions)
      Catch ex As Exception
        Me.m_Action = TextCRObjectIcon.TEXTActions.None
      End Try

      Try
        Me.m_DateTimeFormat = CType(info.GetValue("m_DateTimeFormat", GetType(String)), String)
      Catch ex As Exception
        Me.m_DateTimeFormat = ""
      End Try

      Try
        Me.m_SkipBlankRows = CType(info.GetValue("m_SkipBlankRows", GetType(Boolean)), Boolean)
      Catch ex As Exception
        Me.m_SkipBlankRows = False
      End Try

      Try
        Me.m_SkipHeaderRows = CType(info.GetValue("m_SkipHeaderRows", GetType(Integer)), Integer)
      Catch ex As Exception
        Me.m_SkipHeaderRows = 0
      End Try

      Try
        Me.m_FlushAfterXRows = CType(info.GetValue("m_FlushAfterXRows", GetType(Integer)), Integer)
      Catch ex As Exception
        ' Fallback of 10000 rows when the key is missing or unreadable.
        Me.m_FlushAfterXRows = 10000
      End Try

    End Sub

    ''' <summary>
    ''' Called by the formatter on serialization. Every key string here must equal the one the
    ''' constructor reads, or that field silently falls back on load.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
      info.AddValue("m_PathAndFilename", Me.m_PathAndFilename)
      info.AddValue("m_Path", Me.m_Path)
      info.AddValue("m_Filename", Me.m_Filename)
      info.AddValue("m_FirstRowColumnHeaders", Me.m_FirstRowColumnHeaders)
      info.AddValue("m_StringsWrappedIn", Me.m_StringsWrappedIn)
      info.AddValue("m_StringsWrappedInChar", Me.m_StringsWrappedInChar)
      ' Casting enums to Integer keeps the stored type in line with the GetType(Integer) reads in
      ' the constructor.
      info.AddValue("m_EOFMarker", CType(Me.m_EOFMarker, Integer))
      info.AddValue("m_LayoutType", CType(Me.m_LayoutType, Integer))
      info.AddValue("m_DelimiterType", CType(Me.m_DelimiterType, Integer))
      info.AddValue("m_DelimiterTypeOther", Me.m_DelimiterTypeOther)
      info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
      info.AddValue("m_ReadAmount", Me.m_ReadAmount)
      info.AddValue("m_TextEncoding", CType(Me.m_TextEncoding, Integer))
      info.AddValue("m_Action", CType(Me.m_Action, Integer))
      info.AddValue("m_DateTimeFormat", Me.m_DateTimeFormat)
      info.AddValue("m_SkipBlankRows", Me.m_SkipBlankRows)
      info.AddValue("m_SkipHeaderRows", Me.m_SkipHeaderRows)
      info.AddValue("m_FlushAfterXRows", Me.m_FlushAfterXRows)
      ' Written last, yet read by name, so its position in this list does not matter.
      info.AddValue("m_StopReadingAtFirstBlankRow", Me.m_StopReadingAtFirstBlankRow)
    End Sub

  End Class

End Namespace
