' Defines a column schema, a typed row of values built from that schema, and a formatter for error
' text. A CRTextFileStructure holds TextFileStructure definitions in order, and passing it to the
' CRTextRow constructor creates one empty CRTextColumn per definition, sharing the definition
' instances. Values are stored raw through Add or SetValue and are only converted, by the Datatype
' string, when read through Column or GetValue. Name lookups match AliasColumnName, and when
' aliases repeat the last match wins. CRTextRow.Add and Item report failures through LastError,
' built by LogMessageEx, instead of throwing.
Imports System
Imports System.Exception
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Text
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Collections


''' <summary>
''' Ordered list of CRTextColumn entries. The name lookups dereference each entry's ColumnDef, so
''' entries and their definitions must be non-null.
''' </summary>
<Serializable()> _
Public Class CRTextRow : Inherits System.Collections.CollectionBase
  Private m_LastError As String

  ''' <summary>
  ''' A Nothing structure gives an empty row. Each column starts with no value, so it reads as its
  ''' type's default until a value is set.
  ''' </summary>
  Sub New(ByVal crFs As CRTextFileStructure)
    If crFs Is Nothing = False Then
      For Each tfs As TextFileStructure In crFs
        Dim col As New CRTextColumn(tfs)
        col.Value = Nothing
        Me.InnerList.Add(col)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Add, Item and Column reset this to "" on entry and fill it on failure. IndexOf, SetValue and
  ''' Remove never touch it, so it can hold an earlier call's error.
  ''' </summary>
  ReadOnly Property LastError() As String
    Get
      Return m_LastError
    End Get
  End Property

  ''' <summary>
  ''' Joins the message, the inner exception's message in brackets on a new line, then a blank line
  ''' and the stack trace. For example, message "x" with inner "y" and no trace gives "x" CrLf "
  ''' [y]". A Nothing exception gives "".
  ''' </summary>
  Shared Function ParseException(ByVal Ex As Exception) As String
    Const CrLf As String = ControlChars.CrLf
    Dim msg As String = ""
    If Ex Is Nothing = False Then
      If Ex.Message Is Nothing = False Then
        msg = Ex.Message
      End If
      If Ex.InnerException Is Nothing = False Then
        msg = msg & CrLf & " [" &
          Ex.InnerException.Message & "]"
      End If
      If Ex.StackTrace Is Nothing = False Then
        msg = msg & CrLf & CrLf & Ex.StackTrace
      End If
    End If
    Return (msg)
  End Function

  ''' <summary>
  ''' Returns False with LastError set rather than throwing. A Nothing value is stored as is.
  ''' </summary>
  Public Function Add(ByVal Value As CRTextColumn) As Boolean
    Dim fsmsg As LogMessageEx
    Dim ret As Boolean = True
    m_LastError = ""
    Try
      Me.InnerList.Add(Value)
    Catch ex As Exception
      fsmsg = New LogMessageEx("Error", ParseException(ex), "Error in CRTextRow.Add", "Unable to add column to text row")
      m_LastError = fsmsg.BuildMessage()
      ret = False
    Finally
      If fsmsg Is Nothing = False Then
        fsmsg = Nothing
      End If
    End Try
    Return (ret)
  End Function

  ''' <summary>
  ''' Wraps the definition in a new column and stores the value unconverted. The conversion happens
  ''' later in GetValue.
  ''' </summary>
  Public Function Add(ByVal Fs As TextFileStructure, ByVal Value As Object) As Boolean
    Dim col As CRTextColumn
    col = New CRTextColumn(Fs)
    col.Value = Value
    Return (Me.Add(col))
  End Function


  Public Function ColumnCount() As Integer
    Return (Me.InnerList.Count)
  End Function

  ''' <summary>
  ''' An index outside the list is caught here. The method then returns Nothing and LastError holds
  ''' the formatted exception.
  ''' </summary>
  Public Function Item(ByVal Index As Integer) As CRTextColumn
    Dim msg As LogMessageEx
    m_LastError = ""
    Dim ret As CRTextColumn
    Try
      ret = CType(Me.InnerList(Index), CRTextColumn)
    Catch ex As Exception
      msg = New LogMessageEx("Error", ParseException(ex), "Error in CRTextRow.Item", "")
      m_LastError = msg.BuildMessage()
      ret = Nothing
    Finally
      If msg Is Nothing = False Then
        msg = Nothing
      End If
    End Try
    Return (ret)
  End Function

  ''' <summary>
  ''' Scans every column without stopping early, so with duplicate aliases the last one's position
  ''' is kept. An unknown name returns Nothing and puts the name into LastError.
  ''' </summary>
  Public Function Item(ByVal Index As String) As CRTextColumn
    m_LastError = ""
    Dim col As CRTextColumn
    Dim idx As Integer = -1
    For Each col In Me.InnerList
      If col.ColumnDef.AliasColumnName = Index Then
        idx = Me.InnerList.IndexOf(col)
      End If
    Next
    If idx = -1 Then
      Dim msg As New LogMessageEx("Error", "", "Column name does not exist", "Attempting to access Column: " & Index)
      m_LastError = msg.BuildMessage()
      msg = Nothing
      Return (Nothing)
    End If
    ' Delegates to Item(Integer), which resets LastError again before the positional read.
    Return (Item(idx))
  End Function

  ''' <summary>
  ''' Returns the converted value, or the type default when unset. Returns Nothing only when the
  ''' name is unknown. Conversion exceptions from GetValue are not caught here.
  ''' </summary>
  Public Function Column(ByVal Index As String) As Object
    m_LastError = ""
    Dim c As CRTextColumn = Me.Item(Index)
    If c Is Nothing = False Then
      Return (c.GetValue())
    End If
    Return (Nothing)
  End Function

  ''' <summary>
  ''' Returns -1 when no column has this alias, otherwise the position of the last match.
  ''' </summary>
  Public Function IndexOf(ByVal ColumnName As String) As Integer
    Dim col As CRTextColumn
    Dim idx As Integer = -1
    For Each col In Me.InnerList
      If col.ColumnDef.AliasColumnName = ColumnName Then
        idx = Me.InnerList.IndexOf(col)
      End If
    Next
    Return (idx)
  End Function

  ''' <summary>
  ''' Returns False for an unknown alias without setting LastError. The value is stored raw and
  ''' validated only when read.
  ''' </summary>
  Public Function SetValue(ByVal ColumnName As String, ByVal Value As Object) As Boolean
    Dim col As CRTextColumn
    Dim idx As Integer = -1
    Dim ret As Boolean = False
    For Each col In Me.InnerList
      If col.ColumnDef.AliasColumnName = ColumnName Then
        idx = Me.InnerList.IndexOf(col)
      End If
    Next
    col = Nothing
    If idx >= 0 Then
      col = CType(Me.InnerList(idx), CRTextColumn)
      col.Value = Value
      ' CRTextColumn is a class, so this writes back the same instance already changed on the
      ' previous line.
      Me.InnerList(idx) = col
      ret = True
    End If
    Return (ret)
  End Function

  Public Sub Remove(ByVal str As CRTextColumn)
    Me.InnerList.Remove(str)
  End Sub

  ''' <summary>
  ''' The position is found by the last alias match, but InnerList.Remove then drops the first
  ''' occurrence of that instance. Both are the same entry unless the instance was added twice.
  ''' </summary>
  Public Function Remove(ByVal ColumnName As String) As Boolean
    Dim col As CRTextColumn
    Dim idx As Integer = -1
    Dim ret As Boolean = False
    For Each col In Me.InnerList
      If col.ColumnDef.AliasColumnName = ColumnName Then
        idx = Me.InnerList.IndexOf(col)
      End If
    Next
    If idx < 0 Then
      ret = False
    Else
      col = CType(Me.InnerList(idx), CRTextColumn)
      If col Is Nothing = False Then
        Me.InnerList.Remove(col)
        ret = True
      End If
    End If
    Return (ret)
  End Function

  Public Function Remove(ByVal Index As Integer) As Boolean
    Dim ret As Boolean = False
    ' An index outside the list throws here, since nothing catches it. The entry at Index is
    ' removed by position, even when the same instance was added more than once.
    Dim col As CRTextColumn = CType(Me.InnerList(Index), CRTextColumn)
    If col Is Nothing = False Then
      Me.InnerList.RemoveAt(Index)
      ret = True
    End If
    Return (ret)
  End Function

  ''' <summary>
  ''' Numeric and Boolean types are trimmed, while text and date types keep their spacing. For
  ''' example, "Double" with "  3.5 " gives "3.5". An unlisted Datatype falls through to plain CStr.
  ''' This never reads the row's own columns.
  ''' </summary>
  Public Function ConvertValueToString(ByVal Value As Object, ByVal fs As TextFileStructure) As String
    Select Case fs.Datatype
      Case "BigInt"
        Return (CStr(Value).Trim())
      Case "Long"
        Return (CStr(Value).Trim())
      Case "Boolean"
        Return (CStr(Value).Trim())
      Case "Char"
        Return (CStr(Value))
      Case "String"
        Return (CStr(Value))
      Case "DateTime"
        Return (CStr(Value))
      Case "Date"
        Return (CStr(Value))
      Case "Decimal"
        Return (CStr(Value).Trim())
      Case "Double"
        Return (CStr(Value).Trim())
      Case "Integer"
        Return (CStr(Value).Trim())
      Case "Number"
        Return (CStr(Value).Trim())
      Case "SmallInt"
        Return (CStr(Value).Trim())
      Case "Varchar"
        Return (CStr(Value))
    End Select
    Return (CStr(Value))
  End Function
End Class


''' <summary>
''' Pairs a shared definition with a raw value. The value can only be written, and reading goes
''' through GetValue so the Datatype conversion is applied.
''' </summary>
<Serializable()> _
Public Class CRTextColumn
  Private m_Definition As TextFileStructure
  Private m_Value As Object

  Sub New(ByVal Def As TextFileStructure)
    m_Definition = Def
    m_Value = Nothing
  End Sub
  WriteOnly Property Value() As Object
    Set(ByVal Value As Object)
      m_Value = Value
    End Set
  End Property
  Property ColumnDef() As TextFileStructure
    Get
      Return (m_Definition)
    End Get
    Set(ByVal Value As TextFileStructure)
      m_Definition = Value
    End Set
  End Property
  ''' <summary>
  ''' The definition must be set, since Datatype is read on every path except a Nothing value.
  ''' </summary>
  Public Function GetValue() As Object
    If m_Value Is Nothing = True Then
      Return (GetDefault())
    End If
    ' For "String", an empty value also returns the default "". Other types pass the value to the
    ' conversion.
    If m_Definition.Datatype = "String" AndAlso CStr(m_Value) = "" Then
      Return (GetDefault())
    End If
    Return (ConvertValueToDefinition())
  End Function

  ''' <summary>
  ''' Date and DateTime stay strings, and Char returns a String. Numbers use the VB conversion
  ''' operators, so non-numeric text throws InvalidCastException. An out-of-range value throws
  ''' OverflowException, for example 40000 as "SmallInt" in CShort.
  ''' </summary>
  Public Function ConvertValueToDefinition() As Object
    Select Case m_Definition.Datatype
      Case "BigInt"
        Return (CLng(m_Value))
      Case "Long"
        Return (CLng(m_Value))
      Case "Boolean"
        Return (CBool(m_Value))
      Case "Char"
        Return (CStr(m_Value))
      Case "String"
        Return (CStr(m_Value))
      Case "DateTime"
        Return (CStr(m_Value))
      Case "Date"
        Return (CStr(m_Value))
      Case "Decimal"
        Return (CDec(m_Value))
      Case "Double"
        Return (CDbl(m_Value))
      Case "Integer"
        Return (CInt(m_Value))
      Case "Number"
        Return (CDec(m_Value))
      Case "SmallInt"
        Return (CShort(m_Value))
      Case "Varchar"
        Return (CStr(m_Value))
    End Select
    Return (CStr(m_Value))
  End Function

  ''' <summary>
  ''' Each default is boxed with the same type ConvertValueToDefinition returns for that Datatype,
  ''' such as Long 0 for "BigInt". Callers therefore see one runtime type per column.
  ''' </summary>
  Public Function GetDefault() As Object
    Select Case m_Definition.Datatype
      Case "BigInt"
        Return (0&)
      Case "Long"
        Return (0&)
      Case "Boolean"
        Return (False)
      Case "Char"
        Return ("")
      Case "String"
        Return ("")
      Case "DateTime"
        Return ("")
      Case "Date"
        Return ("")
      Case "Decimal"
        Return (0D)
      Case "Double"
        Return (0R)
      Case "Integer"
        Return (0I)
      Case "Number"
        Return (0D)
      Case "SmallInt"
        Return (CType(0, Short))
      Case "Varchar"
        Return ("")
    End Select
    Return ("")
  End Function

End Class

''' <summary>
''' Schema of one column. Datatype selects the conversion used by CRTextColumn and CRTextRow.
''' </summary>
<Serializable()> _
Public Class TextFileStructure : Implements System.Runtime.Serialization.ISerializable

  Public AliasColumnName As String = ""
  Public ActualColumnName As String = ""
  Public IsKey As Boolean = False
  Public Datatype As String = ""
  Public ColumnSize As Integer = 0
  Public ColumnDecs As Integer = 0

  Sub New()

  End Sub
  ''' <summary>
  ''' Each field is read in its own Try, so a stream missing a field or holding the wrong type still
  ''' loads, with that field at its default.
  ''' </summary>
  Sub New(ByVal info As SerializationInfo, ByVal c As StreamingContext)
    Try
      AliasColumnName = info.GetString("AliasColumnName")
    Catch ex As Exception
      AliasColumnName = ""
    End Try
    Try
      ActualColumnName = info.GetString("ActualColumnName")
    Catch ex As Exception
      ActualColumnName = ""
    End Try
    Try
      IsKey = info.GetBoolean("IsKey")
    Catch ex As Exception
      IsKey = False
    End Try
    Try
      Datatype = info.GetString("Datatype")
    Catch ex As Exception
      Datatype = ""
    End Try
    Try
      ColumnSize = info.GetInt32("ColumnSize")
    Catch ex As Exception
      ColumnSize = 0
    End Try
    Try
      ColumnDecs = info.GetInt32("ColumnDecs")
    Catch ex As Exception
      ColumnDecs = 0
    End Try
  End Sub
  ''' <summary>
  ''' Nothing strings are written as "", so a round trip yields "" rather than Nothing for the name
  ''' and type fields.
  ''' </summary>
  Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    If AliasColumnName Is Nothing = True Then
      info.AddValue("AliasColumnName", "")
    Else
      info.AddValue("AliasColumnName", AliasColumnName)
    End If
    If ActualColumnName Is Nothing = True Then
      info.AddValue("ActualColumnName", "")
    Else
      info.AddValue("ActualColumnName", ActualColumnName)
    End If
    If IsNothing(IsKey) = True Then
      info.AddValue("IsKey", False)
    Else
      info.AddValue("IsKey", IsKey)
    End If
    If Datatype Is Nothing = True Then
      info.AddValue("Datatype", "")
    Else
      info.AddValue("Datatype", Datatype)
    End If
    If IsNothing(ColumnSize) = True Then
      info.AddValue("ColumnSize", 0)
    Else
      info.AddValue("ColumnSize", ColumnSize)
    End If
    If IsNothing(ColumnDecs) = True Then
      info.AddValue("ColumnDecs", 0)
    Else
      info.AddValue("ColumnDecs", ColumnDecs)
    End If
  End Sub
End Class

''' <summary>
''' Order of definitions here becomes the column order of every CRTextRow built from it. Duplicate
''' aliases are not rejected.
''' </summary>
<Serializable()> _
Public Class CRTextFileStructure : Inherits System.Collections.CollectionBase

  Sub New()
    MyBase.New()
  End Sub

  Public Function Add(ByVal Value As TextFileStructure) As TextFileStructure
    Me.InnerList.Add(Value)
    Return (Value)
  End Function

  ''' <summary>
  ''' Returns the new definition so the caller can keep the same instance that rows will share.
  ''' </summary>
  Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer) As TextFileStructure
    Dim sdef As New TextFileStructure

    sdef.ActualColumnName = ActualColumnName
    sdef.AliasColumnName = AliasColumnName
    sdef.IsKey = IsKey
    sdef.ColumnDecs = ColumnDecs
    sdef.ColumnSize = ColumnSize
    sdef.Datatype = Datatype
    Me.InnerList.Add(sdef)
    Return (sdef)
  End Function

  Public Function StructureItemCount() As Integer
    Return (Me.InnerList.Count)
  End Function

  ''' <summary>
  ''' ArrayList throws ArgumentOutOfRangeException for a bad index. Replacing an entry does not
  ''' affect rows already built, since they hold the old instance.
  ''' </summary>
  Default Public Property Item(ByVal idx As Integer) As TextFileStructure
    Get
      Return (CType(Me.InnerList(idx), TextFileStructure))
    End Get
    Set(ByVal Value As TextFileStructure)
      Me.InnerList(idx) = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns the last definition with this alias, or Nothing if none matches.
  ''' </summary>
  Public Function ItemData(ByVal Index As String) As TextFileStructure
    Dim str As TextFileStructure = Nothing
    Dim itemfound As Integer = -1
    Dim ret As TextFileStructure = Nothing
    For Each str In Me.InnerList
      If str.AliasColumnName = Index Then
        itemfound = Me.InnerList.IndexOf(str)
      End If
    Next
    If itemfound >= 0 Then
      ret = CType(Me.InnerList(itemfound), TextFileStructure)
    End If
    Return (ret)
  End Function

  Public Function IndexOf(ByVal str As TextFileStructure) As Integer
    Dim itemfound As Integer = Me.InnerList.IndexOf(str)
    Return (itemfound)
  End Function

  ''' <summary>
  ''' Returns the stored instance. For an absent definition IndexOf gives -1 and the indexer throws.
  ''' </summary>
  Public Function ItemData(ByVal str As TextFileStructure) As TextFileStructure
    Dim itemfound As Integer = Me.InnerList.IndexOf(str)
    Return (CType(Me.InnerList(itemfound), TextFileStructure))
  End Function

  Public Sub Remove(ByVal str As TextFileStructure)
    Me.InnerList.Remove(str)
  End Sub

  ''' <summary>
  ''' Returns the removed definition, or Nothing when the alias is absent.
  ''' </summary>
  Public Function Remove(ByVal Index As String) As TextFileStructure
    Dim idx As Integer = -1
    Dim ret As TextFileStructure
    Dim str As TextFileStructure
    For Each str In Me.InnerList
      If str.AliasColumnName = Index Then
        idx = Me.InnerList.IndexOf(str)
      End If
    Next
    If idx >= 0 Then
      str = CType(Me.InnerList(idx), TextFileStructure)
      If str Is Nothing = False Then
        Me.InnerList.Remove(str)
        ret = str
      End If
    End If
    Return (ret)
  End Function
  ''' <summary>
  ''' An index outside the list throws from the indexer before any removal.
  ''' </summary>
  Public Sub Remove(ByVal Index As Integer)
    Dim str As TextFileStructure = CType(Me.InnerList(Index), TextFileStructure)
    If str Is Nothing = False Then
      Me.InnerList.RemoveAt(Index)
    End If
  End Sub

End Class

''' <summary>
''' Holds four texts that BuildMessage formats. It is used by CRTextRow to fill LastError.
''' </summary>
Public Class LogMessageEx
  Public MessageType As String
  Public ExceptionError As String
  Public MessageHeader As String
  Public MessageBody As String
  Sub New(ByVal MsgType As String, ByVal ExceptErr As String, ByVal MsgHeader As String, ByVal MsgBody As String)
    MessageType = MsgType
    ExceptionError = ExceptErr
    MessageHeader = MsgHeader
    MessageBody = MsgBody
  End Sub
  ''' <summary>
  ''' Output order is type, blank line, header, body, blank line, exception. Empty or whitespace
  ''' fields are skipped, but both separator line breaks are always added. For example, ("Error",
  ''' "", "H", "") gives "MessageType: Error" CrLf CrLf "MessageHeader: H" CrLf CrLf.
  ''' </summary>
  Function BuildMessage() As String
    Dim msg As StringBuilder = New StringBuilder
    Dim LineBreak As String = ControlChars.CrLf
    If MessageType Is Nothing = False AndAlso MessageType.Trim() <> "" Then
      msg.Append("MessageType: " & MessageType & LineBreak)
    End If
    msg.Append(LineBreak)
    If MessageHeader Is Nothing = False AndAlso MessageHeader.Trim() <> "" Then
      msg.Append("MessageHeader: " & MessageHeader & LineBreak)
    End If
    If MessageBody Is Nothing = False AndAlso MessageBody.Trim() <> "" Then
      msg.Append("MessageBody: " & MessageBody & LineBreak)
    End If
    msg.Append(LineBreak)
    If ExceptionError Is Nothing = False AndAlso ExceptionError.Trim() <> "" Then
      msg.Append("ExceptionError: " & ExceptionError & LineBreak)
    End If
    Return (msg.ToString)
  End Function

End Class
