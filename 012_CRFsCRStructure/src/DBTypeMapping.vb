Imports System
Imports System.Collections

''' <summary>
''' How one column data type of the layouts (BigInt, String, ...) is written for one database.
''' IncludeSizing tells GetCreateTableDefinition to add "(size)" after DBType.
''' </summary>
<Serializable()> _
Public Class DBTypeMapping
    Public TypeName As String = ""
    Public DBType As String = ""
    Public IncludeSizing As Boolean = False

    Public Sub New()
    End Sub

    Public Sub New(ByVal TypeName As String, ByVal DBType As String, ByVal IncludeSizing As Boolean)
        Me.TypeName = TypeName
        Me.DBType = DBType
        Me.IncludeSizing = IncludeSizing
    End Sub
End Class

''' <summary>
''' The type mappings of one database.
''' </summary>
<Serializable()> _
Public Class DBTypeMappingCollection
    Inherits CollectionBase

    Public DatabaseName As String = ""

    Public Function Add(ByVal Value As DBTypeMapping) As DBTypeMapping
        InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Returns the mapping (not its index) of the layout type name, or Nothing when the
    ''' database has no mapping for it. The name is matched without regard to case.
    ''' </summary>
    Public Function IndexOf(ByVal TypeName As String) As DBTypeMapping
        Dim m As DBTypeMapping
        For Each m In InnerList
            If String.Compare(m.TypeName, TypeName, True) = 0 Then
                Return m
            End If
        Next
        Return Nothing
    End Function
End Class

''' <summary>
''' The databases known to the type mappings and their type lists.
''' </summary>
Public Class DBTypeMappingDatabases

    ' One line a database: its name, then "LayoutType=DBType" pairs; a "*" after DBType means the
    ' type takes a size. Every database maps the twelve layout types that FileStructure knows.
    Private Shared ReadOnly m_Data As String() = { _
        "MS SQL Server|BigInt=BIGINT|Boolean=BIT|Char=CHAR*|String=VARCHAR*|DateTime=DATETIME|Decimal=DECIMAL*|Double=FLOAT|Integer=INT|Number=DECIMAL*|SmallInt=SMALLINT|Varchar=VARCHAR*|Binary=VARBINARY*", _
        "Oracle|BigInt=NUMBER|Boolean=NUMBER|Char=CHAR*|String=VARCHAR2*|DateTime=DATE|Decimal=DECIMAL*|Double=FLOAT|Integer=INTEGER|Number=NUMBER*|SmallInt=SMALLINT|Varchar=VARCHAR2*|Binary=RAW*", _
        "Teradata|BigInt=BIGINT|Boolean=BYTEINT|Char=CHAR*|String=VARCHAR*|DateTime=TIMESTAMP|Decimal=DECIMAL*|Double=FLOAT|Integer=INTEGER|Number=DECIMAL*|SmallInt=SMALLINT|Varchar=VARCHAR*|Binary=VARBYTE*", _
        "IBM DB2|BigInt=BIGINT|Boolean=SMALLINT|Char=CHAR*|String=VARCHAR*|DateTime=TIMESTAMP|Decimal=DECIMAL*|Double=DOUBLE|Integer=INTEGER|Number=DECIMAL*|SmallInt=SMALLINT|Varchar=VARCHAR*|Binary=BLOB*", _
        "MySQL|BigInt=BIGINT|Boolean=BOOLEAN|Char=CHAR*|String=VARCHAR*|DateTime=DATETIME|Decimal=DECIMAL*|Double=DOUBLE|Integer=INT|Number=DECIMAL*|SmallInt=SMALLINT|Varchar=VARCHAR*|Binary=VARBINARY*", _
        "PostgreSQL|BigInt=BIGINT|Boolean=BOOLEAN|Char=CHAR*|String=VARCHAR*|DateTime=TIMESTAMP|Decimal=DECIMAL*|Double=DOUBLE PRECISION|Integer=INTEGER|Number=DECIMAL*|SmallInt=SMALLINT|Varchar=VARCHAR*|Binary=BYTEA", _
        "MS Excel|BigInt=NUMBER|Boolean=BIT|Char=TEXT|String=TEXT|DateTime=DATETIME|Decimal=NUMBER|Double=NUMBER|Integer=NUMBER|Number=NUMBER|SmallInt=NUMBER|Varchar=TEXT|Binary=TEXT"}

    ''' <summary>
    ''' Names of the known databases; keys and values are both the name.
    ''' </summary>
    Public Function GetDatabaseList() As Dictionary(Of String, String)
        Dim lst As New Dictionary(Of String, String)
        Dim line As String
        For Each line In m_Data
            Dim dbName As String = line.Split("|"c)(0)
            lst.Add(dbName, dbName)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' The type list of a database named as in GetDatabaseList (case does not matter).
    ''' An unknown name raises an ArgumentException.
    ''' </summary>
    Public Function GetTypes(ByVal dbName As String) As DBTypeMappingCollection
        Dim line As String
        For Each line In m_Data
            Dim parts As String() = line.Split("|"c)
            If dbName Is Nothing = False AndAlso String.Compare(parts(0), dbName.Trim, True) = 0 Then
                Dim coll As New DBTypeMappingCollection
                coll.DatabaseName = parts(0)
                Dim i As Integer
                For i = 1 To parts.GetUpperBound(0)
                    Dim pair As String() = parts(i).Split("="c)
                    Dim sized As Boolean = pair(1).EndsWith("*")
                    coll.Add(New DBTypeMapping(pair(0), pair(1).TrimEnd("*"c), sized))
                Next
                Return coll
            End If
        Next
        Throw New ArgumentException("No type mappings for database '" & dbName & "'.")
    End Function
End Class

''' <summary>
''' Entry point the designers use: DBTypes.GetTypes(database) and DBTypes.GetDatabaseList().
''' </summary>
Public Class DBTypeMappingFunctions
    Private m_DBTypes As New DBTypeMappingDatabases

    Public ReadOnly Property DBTypes() As DBTypeMappingDatabases
        Get
            Return m_DBTypes
        End Get
    End Property
End Class
