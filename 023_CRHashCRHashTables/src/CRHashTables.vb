' Holds column definitions for a keyed table layout and turns raw column values into typed values
' based on those definitions. HashFileStructure describes one column (alias and actual name, key
' flag, type name, size, decimals) and writes and reads itself by field name during serialization.
' CRHashFileStructure keeps these definitions in insertion order and finds or removes them by
' position, by reference or by alias. CRHashColumn points at one definition and reads its Datatype
' each time a value is asked for, so the definition must be set before GetValue is called.
Imports System.Data
Imports System.Runtime.Serialization

''' <summary>
''' The value can only be written through Value; reading goes through GetValue or
''' ConvertValueToDefinition, both keyed on the definition's Datatype string.
''' </summary>
<Serializable()> Public Class CRHashColumn
    Private m_Definition As HashFileStructure
    Private m_Value As Object
    ''' <summary>
    ''' A Nothing Def makes GetValue fail later, because both the default and the conversion paths
    ''' read m_Definition.Datatype.
    ''' </summary>
    Public Sub New(ByVal Def As HashFileStructure)
        m_Definition = Def
        m_Value = Nothing
    End Sub
    Public WriteOnly Property Value() As Object
        Set(ByVal vNewValue As Object)
            m_Value = vNewValue
        End Set
    End Property
    ''' <summary>
    ''' Nothing and the empty string both count as missing and give the type's default. For example,
    ''' with Datatype "Integer", "" gives 0 and "42" gives the Integer 42, while "abc" makes CInt
    ''' throw InvalidCastException.
    ''' </summary>
    Public Function GetValue() As Object
        If m_Value Is Nothing Then
            Return GetDefault()
        ElseIf TypeOf (m_Value) Is String Then
            If m_Value = "" Then
                Return GetDefault()
            Else
                Return ConvertValueToDefinition()
            End If
        Else
            Return ConvertValueToDefinition()
        End If
    End Function

    ''' <summary>
    ''' Being public, this skips the empty-value handling in GetValue. "DateTime" comes back as a
    ''' String, not a Date, and any unlisted type name also comes back as a String. Out-of-range
    ''' input throws: "SmallInt" with 40000 overflows CShort.
    ''' </summary>
    Public Function ConvertValueToDefinition() As Object
        Select Case m_Definition.Datatype
            Case "BigInt"
                Return CLng(m_Value)
            Case "Boolean"
                Return CBool(m_Value)
            Case "Char"
                Return CStr(m_Value)
            Case "String"
                Return CStr(m_Value)
            Case "DateTime"
                Return CStr(m_Value)
            Case "Decimal"
                Return CDec(m_Value)
            Case "Double"
                Return CDbl(m_Value)
            Case "Integer"
                Return CInt(m_Value)
            Case "Number"
                Return CDec(m_Value)
            Case "SmallInt"
                Return CShort(m_Value)
            Case "Varchar"
                Return CStr(m_Value)
            Case Else
                Return CStr(m_Value)
        End Select
    End Function
    ''' <summary>
    ''' Swapping the definition changes how the value already stored is converted on the next read.
    ''' </summary>
    Public Property ColumnDef() As HashFileStructure
        Get
            Return m_Definition
        End Get
        Set(ByVal Value As HashFileStructure)
            m_Definition = Value
        End Set
    End Property

#Region "FunctionCode"
    ''' <summary>
    ''' Each branch returns the zero or empty value of the same type that ConvertValueToDefinition
    ''' returns for that name, so callers get a consistent type whether or not a value was set.
    ''' </summary>
    Private Function GetDefault() As Object
        Select Case m_Definition.Datatype
            Case "BigInt"
                Return 0L
            Case "Boolean"
                Return False
            Case "Char"
                Return ""
            Case "String"
                Return ""
            Case "DateTime"
                Return ""
            Case "Decimal"
                Return 0D
            Case "Double"
                Return 0.0
            Case "Integer"
                Return 0
            Case "Number"
                Return 0D
            Case "SmallInt"
                Return 0S
            Case "Varchar"
                Return ""
            Case Else
                Return ""
        End Select
    End Function
#End Region
End Class
''' <summary>
''' All fields are public and writable, and serialization goes through the ISerializable members
''' below rather than the default field copy.
''' </summary>
<Serializable()> Public Class HashFileStructure
    Implements ISerializable
    Public AliasColumnName As String = ""
    Public ActualColumnName As String = ""
    Public IsKey As Boolean = False
    Public Datatype As String = ""
    Public ColumnSize As Integer = 0
    Public ColumnDecs As Integer = 0
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Each field is read inside its own Try, so an entry missing from the stream, such as a stream
    ''' with no "ColumnDecs", leaves that field at its default instead of failing the whole object.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal c As StreamingContext)
        Try
            AliasColumnName = CStr(info.GetString("AliasColumnName"))
        Catch ex As Exception
            AliasColumnName = ""
        End Try
        Try
            ActualColumnName = CStr(info.GetString("ActualColumnName"))
        Catch ex As Exception
            ActualColumnName = ""
        End Try
        Try
            IsKey = CBool(info.GetBoolean("IsKey"))
        Catch ex As Exception
            IsKey = False
        End Try
        Try
            Datatype = CStr(info.GetString("Datatype"))
        Catch ex As Exception
            Datatype = ""
        End Try
        Try
            ColumnSize = (info.GetInt32("ColumnSize"))
        Catch ex As Exception
            ColumnSize = 0
        End Try
        Try
            ColumnDecs = (info.GetInt32("ColumnDecs"))
        Catch ex As Exception
            ColumnDecs = 0
        End Try
    End Sub
    ''' <summary>
    ''' The entry names written here must match those read in the constructor; renaming one side
    ''' alone silently resets that field to its default on reading. Null strings are written as "".
    ''' </summary>
    Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        If AliasColumnName Is Nothing Then
            info.AddValue("AliasColumnName", "")
        Else
            info.AddValue("AliasColumnName", AliasColumnName)
        End If
        If ActualColumnName Is Nothing Then
            info.AddValue("ActualColumnName", "")
        Else
            info.AddValue("ActualColumnName", ActualColumnName)
        End If
        If IsNothing(IsKey) Then
            info.AddValue("IsKey", False)
        Else
            info.AddValue("IsKey", IsKey)
        End If
        If Datatype Is Nothing Then
            info.AddValue("Datatype", "")
        Else
            info.AddValue("Datatype", Datatype)
        End If
        If IsNothing(ColumnSize) Then
            info.AddValue("ColumnSize", 0)
        Else
            info.AddValue("ColumnSize", ColumnSize)
        End If
        If IsNothing(ColumnDecs) Then
            info.AddValue("ColumnDecs", 0)
        Else
            info.AddValue("ColumnDecs", ColumnDecs)
        End If
    End Sub
End Class
''' <summary>
''' The list keeps insertion order and does not reject duplicate aliases or the same object added
''' twice.
''' </summary>
<Serializable()> Public Class CRHashFileStructure
    Inherits System.Collections.CollectionBase

    Public Sub New()
    End Sub

    Public Function Add(ByVal Value As HashFileStructure) As HashFileStructure
        InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Builds a fresh definition from the arguments, appends it and returns it, so the caller can
    ''' keep a reference for reference-based lookup or removal.
    ''' </summary>
    Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer) As HashFileStructure
        Dim l_obj As New HashFileStructure()
        l_obj.ActualColumnName = ActualColumnName
        l_obj.AliasColumnName = AliasColumnName
        l_obj.IsKey = IsKey
        l_obj.ColumnDecs = ColumnDecs
        l_obj.ColumnSize = ColumnSize
        l_obj.Datatype = Datatype
        InnerList.Add(l_obj)
        Return l_obj
    End Function

    Public Function StructureItemCount() As Integer
        Return InnerList.Count
    End Function

    ''' <summary>
    ''' An index outside 0 to Count-1 throws from the underlying list.
    ''' </summary>
    Default Public Property Item(ByVal idx As Integer) As HashFileStructure
        Get
            Return CType(InnerList(idx), HashFileStructure)
        End Get
        Set(ByVal Value As HashFileStructure)
            InnerList(idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' The loop does not stop at the first hit, so when aliases repeat, the last matching entry is
    ''' returned. Nothing comes back when no alias matches.
    ''' </summary>
    Public Function ItemData(ByVal Index As String) As HashFileStructure
        Dim FoundIndex As Integer = -1
        Dim tempObj As HashFileStructure
        Dim tempActObj As HashFileStructure

        For Each tempActObj In InnerList
            If tempActObj.AliasColumnName = Index Then
                FoundIndex = InnerList.IndexOf(tempActObj)
            End If
        Next

        If FoundIndex < 0 Then
            Return Nothing
        End If
        tempObj = CType(InnerList.Item(FoundIndex), HashFileStructure)
        If tempObj Is Nothing Then
            Return Nothing
        Else
            Return tempObj
        End If
    End Function
    Public Function IndexOf(ByVal str As HashFileStructure) As Integer
        Dim FindIndex As Integer
        FindIndex = InnerList.IndexOf(str)
        Return FindIndex
    End Function
    ''' <summary>
    ''' A definition not in the list gives IndexOf -1, and Item(-1) then throws
    ''' ArgumentOutOfRangeException instead of returning Nothing.
    ''' </summary>
    Public Function ItemData(ByVal str As HashFileStructure) As HashFileStructure
        Dim FoundIndex As Integer
        FoundIndex = InnerList.IndexOf(str)
        Return CType(InnerList.Item(FoundIndex), HashFileStructure)
    End Function
    Public Sub Remove(ByVal str As HashFileStructure)
        InnerList.Remove(str)
    End Sub
    ''' <summary>
    ''' Follows the same last-match rule as the alias lookup in ItemData. It removes that entry and
    ''' returns it, or returns Nothing without changing the list when the alias is absent.
    ''' </summary>
    Public Function Remove(ByVal Index As String) As HashFileStructure
        Dim FoundIndex As Integer = -1
        Dim tempObj, tempActObj As HashFileStructure
        For Each tempActObj In InnerList
            If tempActObj.AliasColumnName = Index Then
                FoundIndex = InnerList.IndexOf(tempActObj)
            End If
        Next
        If FoundIndex < 0 Then
            Return Nothing
        End If
        tempObj = CType(InnerList.Item(FoundIndex), HashFileStructure)
        If tempObj Is Nothing Then
        Else
            InnerList.Remove(tempObj)
        End If
        Return tempObj
    End Function
    ''' <summary>
    ''' An Index outside 0 to Count-1 throws ArgumentOutOfRangeException. Both branches below remove
    ''' at the same position.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim tempObj As HashFileStructure
        tempObj = CType(InnerList.Item(Index), HashFileStructure)
        If tempObj Is Nothing Then
            InnerList.RemoveAt(Index)
        Else
            ' The removal is by position, not by reference. If this object also sits at a lower
            ' index, only the one at Index goes.
            InnerList.RemoveAt(Index)
        End If
    End Sub

End Class
