' Describes one column of a record layout: its alias and actual names, key flag, layout datatype
' with size and decimals, read and write flags, action, code, tag, quote handling and ordinal.
' Serialization stores every field by name, and the reading constructor falls back to each field's
' declared default when an entry is missing or will not convert. The Datatype string drives the
' MapDataTypeTo functions, which turn it into a VB type, a driver or loader type, an SQL type
' looked up in a DBTypeMappingCollection, an index or a default literal. MapDataTypeFromSystem and
' MapDataTypeFromSAP go the other way. GetCreateTableDefinition joins name choice, ParseColumnDef
' and the SQL mapping into one column clause.
Imports System
Imports System.Data

<Serializable()> Public Class FileStructure : Implements System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' Display name of the column. GetCreateTableDefinition uses it only when ActualColumnName is
    ''' blank.
    ''' </summary>
    Public AliasColumnName As String = ""
    ''' <summary>
    ''' Source column name, which may carry a "Table." prefix. ParseColumnDef strips that prefix
    ''' before the name goes into a definition.
    ''' </summary>
    Public ActualColumnName As String = ""
    Public IsKey As Boolean = False
    ''' <summary>
    ''' Layout type name, normally one from GetDataTypesList or "Binary". Any other text reaches the
    ''' Case Else branch of every MapDataTypeTo function.
    ''' </summary>
    Public Datatype As String = ""
    Public ColumnSize As Integer = 0
    Public ColumnDecs As Integer = 0
    Public ShouldRead As Boolean = True
    Public ShouldWrite As Boolean = True
    Public Comments As String = ""
    ''' <summary>
    ''' Expected to hold a name from GetActionsList.
    ''' </summary>
    Public Action As String = ""
    Public Code As String = ""
    ''' <summary>
    ''' Written as a Boolean but read back as a string through CBool, so the "True"/"False" text
    ''' round-trips.
    ''' </summary>
    Public AsExpression As Boolean = False
    Public Tag As String = ""

    Public FixSingleQuote As Boolean = False

    ''' <summary>
    ''' Place of the column in its source layout, counted from 1 by the field selector, which sorts
    ''' the chosen columns back into source order with it. 0 when never numbered.
    ''' </summary>
    Public Ordinal As Integer = 0

    ''' <summary>
    ''' Needed for New FileStructure in Duplicate and by callers. Once the serialization constructor
    ''' is declared, no parameterless one is supplied implicitly.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Each entry is read in its own Try. SerializationInfo throws for a name it does not hold, so
    ''' a stream lacking one entry, such as Ordinal, still loads. Only that field takes its default;
    ''' the other fields are unaffected.
    ''' </summary>
    Sub New(ByVal info As _
       System.Runtime.Serialization.SerializationInfo, ByVal c As _
       System.Runtime.Serialization.StreamingContext)
        Try
            AliasColumnName = info.GetString("AliasColumnName")
        Catch ex As System.Exception
            AliasColumnName = ""
        End Try

        Try
            ActualColumnName = info.GetString("ActualColumnName")
        Catch ex As System.Exception
            ActualColumnName = ""
        End Try

        Try
            IsKey = info.GetBoolean("IsKey")
        Catch ex As System.Exception
            IsKey = False
        End Try

        Try
            Datatype = info.GetString("Datatype")
        Catch ex As System.Exception
            Datatype = ""
        End Try

        Try
            ColumnSize = info.GetInt32("ColumnSize")
        Catch ex As System.Exception
            ColumnSize = 0
        End Try

        Try
            ColumnDecs = info.GetInt32("ColumnDecs")
        Catch ex As System.Exception
            ColumnDecs = 0
        End Try

        Try
            ShouldRead = info.GetBoolean("ShouldRead")
        Catch ex As System.Exception
            ShouldRead = True
        End Try

        Try
            ShouldWrite = info.GetBoolean("ShouldWrite")
        Catch ex As System.Exception
            ShouldWrite = True
        End Try

        Try
            Comments = info.GetString("Comments")
        Catch ex As System.Exception
            Comments = ""
        End Try

        Try
            Action = info.GetString("Action")
        Catch ex As System.Exception
            Action = ""
        End Try

        Try
            Code = info.GetString("Code")
        Catch ex As System.Exception
            Code = ""
        End Try

        Try
            ' GetObjectData stores a Boolean here. GetString converts it to "True" or "False", and
            ' CBool parses that text back. Text CBool cannot read lands in the Catch and gives
            ' False.
            AsExpression = CBool(info.GetString("AsExpression"))
        Catch ex As System.Exception
            AsExpression = False
        End Try

        Try
            Tag = info.GetString("Tag")
        Catch ex As System.Exception
            Tag = ""
        End Try

        Try
            ' Read the same way as AsExpression: string text passed through CBool, with False when
            ' it fails.
            FixSingleQuote = CBool(info.GetString("FixSingleQuote"))
        Catch ex As System.Exception
            FixSingleQuote = False
        End Try

        Try
            Ordinal = info.GetInt32("Ordinal")
        Catch ex As System.Exception
            Ordinal = 0
        End Try
    End Sub

#Region " ISerializable methods & supporting mthdes "

    ''' <summary>
    ''' Nothing strings are written as "". A deserialized object therefore never has Nothing in its
    ''' string fields. Every field the constructor reads must also be added here under the same
    ''' name.
    ''' </summary>
    Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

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

        ' A boxed Boolean or Integer is never Nothing. For the value-type fields the Else branch
        ' is the one taken, and the field's own value is written.
        If IsNothing(IsKey) = True Then
            info.AddValue("IsKey", False)
        Else
            info.AddValue("IsKey", IsKey)
        End If

        If Datatype Is Nothing Then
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

        If IsNothing(ShouldRead) = True Then
            info.AddValue("ShouldRead", True)
        Else
            info.AddValue("ShouldRead", ShouldRead)
        End If

        If IsNothing(ShouldWrite) = True Then
            info.AddValue("ShouldWrite", True)
        Else
            info.AddValue("ShouldWrite", ShouldWrite)
        End If

        If Comments Is Nothing Then
            info.AddValue("Comments", "")
        Else
            info.AddValue("Comments", Comments)
        End If

        If Action Is Nothing Then
            info.AddValue("Action", "")
        Else
            info.AddValue("Action", Action)
        End If

        If Code Is Nothing Then
            info.AddValue("Code", "")
        Else
            info.AddValue("Code", Code)
        End If

        ' Both branches write the field's current value.
        If AsExpression = False Then
            info.AddValue("AsExpression", False)
        Else
            info.AddValue("AsExpression", AsExpression)
        End If

        If Tag Is Nothing Then
            info.AddValue("Tag", "")
        Else
            info.AddValue("Tag", Tag)
        End If

        If FixSingleQuote = False Then
            info.AddValue("FixSingleQuote", False)
        Else
            info.AddValue("FixSingleQuote", FixSingleQuote)
        End If

        ' Written without a guard, since an Integer always has a value.
        info.AddValue("Ordinal", Ordinal)

    End Sub

    ''' <summary>
    ''' Copies all fifteen fields one by one into a new instance. A field added to the class must
    ''' also be added here, or copies will silently keep its default. Strings are immutable, so
    ''' sharing them between the two objects is harmless.
    ''' </summary>
    Function Duplicate() As FileStructure
        Dim tmp As New FileStructure
        tmp.Action = Me.Action
        tmp.ActualColumnName = Me.ActualColumnName
        tmp.AliasColumnName = Me.AliasColumnName
        tmp.ColumnDecs = Me.ColumnDecs
        tmp.ColumnSize = Me.ColumnSize
        tmp.Code = Me.Code
        tmp.AsExpression = Me.AsExpression
        tmp.Comments = Me.Comments
        tmp.Datatype = Me.Datatype
        tmp.IsKey = Me.IsKey
        tmp.ShouldRead = Me.ShouldRead
        tmp.ShouldWrite = Me.ShouldWrite
        tmp.Tag = Me.Tag
        tmp.FixSingleQuote = Me.FixSingleQuote
        tmp.Ordinal = Me.Ordinal
        Duplicate = tmp
    End Function

#End Region

    ''' <summary>
    ''' Builds twelve comma-separated values in a fixed order. Code, AsExpression and Ordinal are
    ''' not included. Booleans appear as "True"/"False".
    ''' </summary>
    Function GetFileStructureAsCSV() As String
        Dim x As String = ""
        x &= AliasColumnName & ","
        x &= ActualColumnName & ","
        x &= IsKey.ToString() & ","
        x &= Datatype & ","
        x &= CStr(ColumnSize) & ","
        x &= CStr(ColumnDecs) & ","
        x &= ShouldRead.ToString() & ","
        x &= ShouldWrite.ToString() & ","
        x &= Action & ","
        ' Only Comments has its commas replaced by a marker. A comma inside any other field adds
        ' an extra column and shifts the ones after it.
        x &= Comments.Replace(",", "<CRP>COMMA</CRP>") & ","
        x &= Tag & ","
        x &= FixSingleQuote.ToString()
        Return x
    End Function

    ''' <summary>
    ''' Names offered as layout types, in alphabetical order. "Binary" is not offered, though the
    ''' mapping functions handle it.
    ''' </summary>
    Function GetDataTypesList() As ArrayList
        Dim lst As New ArrayList
        lst.Add("BigInt")
        lst.Add("Boolean")
        lst.Add("Char")
        lst.Add("DateTime")
        lst.Add("Decimal")
        lst.Add("Double")
        lst.Add("Integer")
        lst.Add("Number")
        lst.Add("SmallInt")
        lst.Add("String")
        lst.Add("Varchar")
        Return lst
    End Function

    ''' <summary>
    ''' VB type names for choice lists. They match the names MapDataTypeToVB returns, except for
    ''' Byte().
    ''' </summary>
    Function GetVBDataTypesList() As ArrayList
        Dim lst As New ArrayList
        lst.Add("Boolean")
        lst.Add("Char")
        lst.Add("String")
        lst.Add("Short")
        lst.Add("Integer")
        lst.Add("Long")
        lst.Add("Double")
        lst.Add("Decimal")
        lst.Add("DateTime")
        Return lst
    End Function

    ''' <summary>
    ''' "None" and "Custom" come first, followed by the aggregate names.
    ''' </summary>
    Function GetActionsList() As ArrayList
        Dim lst As New ArrayList
        lst.Add("None")
        lst.Add("Custom")
        lst.Add("AVG")
        lst.Add("COUNT")
        lst.Add("GROUP")
        lst.Add("MAX")
        lst.Add("MIN")
        lst.Add("STDDEV")
        lst.Add("SUM")
        Return lst
    End Function

    ''' <summary>
    ''' Maps the layout type to the VB type a generated member is declared with. DateTime and Char
    ''' become String, and Binary becomes Byte(). For example, "BigInt" gives "Long", and an
    ''' unlisted value such as "Money" gives "String".
    ''' </summary>
    Function MapDataTypeToVB() As String
        Select Case Datatype
            Case "BigInt"
                Return "Long"
            Case "Boolean"
                Return "Boolean"
            Case "Char"
                Return "String"
            Case "String"
                Return "String"
            Case "DateTime"
                Return "String"
            Case "Decimal"
                Return "Decimal"
            Case "Double"
                Return "Double"
            Case "Integer"
                Return "Integer"
            Case "Number"
                Return "Double"
            Case "SmallInt"
                Return "Short"
            Case "Varchar"
                Return "String"
            Case "Binary"
                Return "Byte()"
            Case Else
                Return "String"
        End Select
    End Function
    ''' <summary>
    ''' Maps the layout type to a type name for the Oracle data provider. Boolean is carried as
    ''' Int16, and BigInt as Int32, the same as Integer. Unlisted types fall back to Varchar2.
    ''' </summary>
    Function MapDataTypeToOracleODPNET() As String
        Select Case Datatype
            Case "BigInt"
                Return "Int32"
            Case "Boolean"
                Return "Int16"
            Case "Char"
                Return "Char"
            Case "String"
                Return "Varchar2"
            Case "DateTime"
                Return "Date"
            Case "Decimal"
                Return "Decimal"
            Case "Double"
                Return "Double"
            Case "Integer"
                Return "Int32"
            Case "Number"
                Return "Double"
            Case "SmallInt"
                Return "Int16"
            Case "Varchar"
                Return "Varchar2"
            Case "Binary"
                Return "Blob"
            Case Else
                Return "Varchar2"
        End Select
    End Function
    ''' <summary>
    ''' Maps the layout type to an Oracle loader field type. Every integer and decimal type is read
    ''' as DECIMAL EXTERNAL text, Double as FLOAT EXTERNAL, text and Boolean as CHAR, and Binary as
    ''' RAW. Unlisted types give CHAR.
    ''' </summary>
    Function MapDataTypeToORCLBulk() As String
        Select Case Datatype
            Case "BigInt"
                Return "DECIMAL EXTERNAL"
            Case "Boolean"
                Return "CHAR"
            Case "Char"
                Return "CHAR"
            Case "String"
                Return "CHAR"
            Case "DateTime"
                Return "DATE"
            Case "Decimal"
                Return "DECIMAL EXTERNAL"
            Case "Double"
                Return "FLOAT EXTERNAL"
            Case "Integer"
                Return "DECIMAL EXTERNAL"
            Case "Number"
                Return "DECIMAL EXTERNAL"
            Case "SmallInt"
                Return "DECIMAL EXTERNAL"
            Case "Varchar"
                Return "CHAR"
            Case "Binary"
                Return "RAW"
            Case Else
                Return "CHAR"
        End Select
    End Function
    ''' <summary>
    ''' Each recognised type is looked up by name in dbTypesList. The DBType found becomes the
    ''' result, and IncludeSizing is returned through the ByRef InclSizing. Every listed name needs
    ''' an entry there, because m's members are read without a check. An unrecognised Datatype never
    ''' touches the collection and gives VARCHAR with sizing on.
    ''' </summary>
    Function MapDataTypeToANSISQL(ByVal dbTypesList As CRFs.CRStructure.DBTypeMappingCollection, ByRef InclSizing As Boolean) As String
        Dim m As CRFs.CRStructure.DBTypeMapping
        Select Case Datatype
            Case "BigInt"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Boolean"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Char"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "String"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "DateTime"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Decimal"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Double"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Integer"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Number"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "SmallInt"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Varchar"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case "Binary"
                m = dbTypesList.IndexOf(Datatype)
                MapDataTypeToANSISQL = m.DBType
                InclSizing = m.IncludeSizing
            Case Else
                MapDataTypeToANSISQL = "VARCHAR"
                InclSizing = True
        End Select
    End Function
    ''' <summary>
    ''' Returns one column clause: a leading space, the name, five spaces, the SQL type and an
    ''' optional size. It returns "" when both names are blank.
    ''' </summary>
    Function GetCreateTableDefinition(ByVal dbTypesList As CRFs.CRStructure.DBTypeMappingCollection) As String
        Dim strCreateTable As String = ""
        Dim s As String = ""
        Dim bInclSizing As Boolean
        ' The check reads as (ActualColumnName Is Nothing) = False, so the name is used only when
        ' it is set and not blank.
        If ActualColumnName Is Nothing = False AndAlso ActualColumnName.Trim <> "" Then
            s = ActualColumnName
        End If
        ' s is still "" here when the actual name was unusable. The alias is then tried in its
        ' place.
        If s.Trim = "" Then
            If AliasColumnName Is Nothing = False AndAlso AliasColumnName.Trim <> "" Then
                s = AliasColumnName
            End If
        End If
        If Not (s Is Nothing) AndAlso s.Trim <> "" Then
            ' A prefixed name such as "Orders.Qty" becomes "Qty" before it goes into the clause.
            s = ParseColumnDef(s)
            Dim strDataType As String = MapDataTypeToANSISQL(dbTypesList, bInclSizing)
            strCreateTable = " " & s & "     " & strDataType
            ' Sizing is appended only when the mapping asks for it and ColumnSize is positive.
            ' With size 0, the clause ends at the type name.
            If bInclSizing = True AndAlso ColumnSize > 0 Then
                'test if this datatype require sizing
                If strDataType = "DECIMAL" Then
                    ' This branch applies only when the mapped type is exactly "DECIMAL". For
                    ' example, size 10 with 2 decimals gives "DECIMAL(10,2)". Size 5 with 5
                    ' decimals gives "DECIMAL(5)", because the scale must be smaller than the
                    ' precision. Size 8 with 0 decimals gives "DECIMAL(8)".
                    If ColumnDecs > 0 Then
                        'decimal & decimal places
                        If ColumnDecs < ColumnSize Then
                            strCreateTable &= "(" & ColumnSize.ToString.Trim & "," & ColumnDecs.ToString.Trim & ")"
                        Else
                            strCreateTable &= "(" & ColumnSize.ToString.Trim & ")"
                        End If
                    Else
                        'decimal without decimal places
                        strCreateTable &= "(" & ColumnSize.ToString.Trim & ")"
                    End If
                Else
                    ' Any other sized type gets the size alone. For example, VARCHAR with size 30
                    ' gives "VARCHAR(30)".
                    strCreateTable &= "(" & ColumnSize.ToString.Trim & ")"
                End If
            End If
        End If
        Return strCreateTable
    End Function
    ''' <summary>
    ''' As GetCreateTableDefinition, with the brackets of a bracketed column name left out
    ''' (for parameter declarations such as "@Name VARCHAR(10)").
    ''' </summary>
    Function GetCreateTableDefinitionNoBrackets(ByVal dbTypesList As CRFs.CRStructure.DBTypeMappingCollection) As String
        ' Every "[" and "]" in the clause is removed, whether it appears in the name or in the
        ' type text.
        Return GetCreateTableDefinition(dbTypesList).Replace("[", "").Replace("]", "")
    End Function
    ''' <summary>
    ''' The database type alone, without size (for procedure parameters).
    ''' </summary>
    Function GetBasicDBType(ByVal dbTypesList As CRFs.CRStructure.DBTypeMappingCollection) As String
        ' The sizing flag is filled by the mapping but discarded here, so no size is ever
        ' appended.
        Dim bInclSizing As Boolean
        Return MapDataTypeToANSISQL(dbTypesList, bInclSizing)
    End Function
    Function ParseColumnDef(ByVal ColumnDef As String) As String
        'test for the existence of "."
        '   Reason for this duble is that ColumnDef might be "Table.Field"
        '   and for every relational DB we generate my type of statement the "." has a special meaning
        '   therefore in most case its not allowed in the Column Creation statements and other stmts
        '       eg. SELECT populatio => SELECT TABLE1.populatio  <= Error
        'Anything before the "." MUST BE REMOVED when creating statements.
        Dim s() As String
        ' Index of the last piece after the split.
        Dim e As Integer
        Dim ret As String = ColumnDef
        Try
            ' Names with no dot are returned unchanged.
            If InStr(ColumnDef, ".") > 0 Then
                s = ColumnDef.Split("."c)
                ' The last piece is kept, so "db.Orders.Qty" gives "Qty". A trailing dot, as in
                ' "Orders.", gives "".
                e = s.GetUpperBound(0)
                ret = s(e)
            End If
        Catch ex As Exception
            ret = ColumnDef
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Dt is expected to be a full .NET type name. A name not listed, such as "System.Char", gives
    ''' "Unknown". That is not a layout type, so the mapping functions later send it to their Case
    ''' Else defaults. Guid maps to BigInt, Single to Double, and both Byte and Byte[] to Binary.
    ''' </summary>
    Function MapDataTypeFromSystem(ByVal Dt As String) As String
        Dim ret As String = "Unknown"
        Select Case Dt
            Case "System.Int64"
                ret = "BigInt"
            Case "System.Byte"
                ret = "Binary"
            Case "System.String"
                ret = "String"
            Case "System.DateTime"
                ret = "DateTime"
            Case "System.Decimal"
                ret = "Decimal"
            Case "System.Double"
                ret = "Double"
            Case "System.Int32"
                ret = "Integer"
            Case "System.Int16"
                ret = "SmallInt"
            Case "System.Guid"
                ret = "BigInt"
            Case "System.Boolean"
                ret = "Boolean"
            Case "System.Byte[]"
                ret = "Binary"
            Case "System.Single"
                ret = "Double"
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' SapType is an SAP type as the connector names it: an RFC type (CHAR, INT, BCD, ...), a
    ''' dictionary type (NUMC, DATS, CURR, ...) or an ABAP type letter (C, I, P, ...), matched
    ''' after trimming and without regard to case. Numeric text (NUM, NUMC, N) keeps its leading
    ''' zeros as String, and TIME, which no layout type holds, is String too. Unlisted types,
    ''' tables and structures give String, the type the other SAP values are read as.
    ''' </summary>
    Function MapDataTypeFromSAP(ByVal SapType As String) As String
        Dim ret As String = "String"
        ' Returning early keeps Trim from being called on Nothing.
        If SapType Is Nothing Then Return ret
        ' For example, " dats " becomes "DATS", which maps to DateTime. "NUMC" matches no case and
        ' stays String.
        Select Case SapType.Trim.ToUpper()
            Case "CHAR", "C", "LANG", "UNIT", "CUKY", "CLNT"
                ret = "Char"
            Case "DATE", "DATS", "D"
                ret = "DateTime"
            Case "BCD", "P", "DEC", "CURR", "QUAN"
                ret = "Decimal"
            Case "FLOAT", "F", "FLTP"
                ret = "Double"
            Case "INT", "I", "INT4"
                ret = "Integer"
            Case "INT1", "INT2"
                ret = "SmallInt"
            Case "BYTE", "X", "XSTRING", "RAW", "RAWSTRING"
                ret = "Binary"
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Groups the layout types into codes: 0 for text and dates, 1 for numbers, 3 for Boolean and 4
    ''' for Binary. No type yields 2, and unlisted types give 0.
    ''' </summary>
    Function MapDataTypeToIndex() As Integer
        Select Case Datatype
            Case "BigInt"
                Return 1
            Case "Boolean"
                Return 3
            Case "Char"
                Return 0
            Case "String"
                Return 0
            Case "DateTime"
                Return 0
            Case "Decimal"
                Return 1
            Case "Double"
                Return 1
            Case "Integer"
                Return 1
            Case "Number"
                Return 1
            Case "SmallInt"
                Return 1
            Case "Varchar"
                Return 0
            Case "Binary"
                Return 4
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Returns VB source text for an initial value, matching the types MapDataTypeToVB declares.
    ''' Numbers give "0" and Boolean gives "False". """""" is the two-character literal "", used for
    ''' every type declared as String, DateTime included. Binary and unlisted types give "Nothing".
    ''' </summary>
    Function MapDataTypeToDefaultValue() As String
        Select Case Datatype
            Case "BigInt"
                Return "0"
            Case "Boolean"
                Return "False"
            Case "Char"
                Return """"""
            Case "String"
                Return """"""
            Case "DateTime"
                Return """"""
            Case "Decimal"
                Return "0"
            Case "Double"
                Return "0"
            Case "Integer"
                Return "0"
            Case "Number"
                Return "0"
            Case "SmallInt"
                Return "0"
            Case "Varchar"
                Return """"""
            Case "Binary"
                Return "Nothing"
            Case Else
                Return "Nothing"
        End Select
    End Function

End Class
