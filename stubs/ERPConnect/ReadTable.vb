' Stand-in (not the vendor's code): the table reader of the connector, written from the calls the
' project makes. It reads a table's field definitions from the stand-in SAP system's folder.
Imports System.Collections.ObjectModel
Imports System.Linq

Namespace ERPConnect.Utils

    Public Class ReadTableField
        Friend Sub New(ByVal fieldName As String, ByVal abapType As RFCTYPE, ByVal length As Integer, ByVal decimals As Integer, ByVal fieldText As String)
            Me.FieldName = fieldName
            Me.ABAPType = abapType
            Me.Length = length
            Me.Decimals = decimals
            Me.FieldText = fieldText
        End Sub
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property ABAPType As RFCTYPE
        Public ReadOnly Property Length As Integer
        Public ReadOnly Property Decimals As Integer
        Public ReadOnly Property FieldText As String
    End Class

    Public Class ReadTableFieldCollection
        Inherits Collection(Of ReadTableField)
    End Class

    Public Class ReadTable
        Private ReadOnly m_Connection As R3Connection

        Public Sub New(ByVal connection As R3Connection)
            m_Connection = connection
        End Sub

        Public Property TableName As String = ""

        Public ReadOnly Property Fields As New ReadTableFieldCollection()

        Public Property WhereClause As String = ""
        Public Property PackageSize As Integer
        Public Property Result As DataTable
        Private ReadOnly m_Selected As New List(Of String)

        Public Sub AddField(ByVal fieldName As String)
            m_Selected.Add(fieldName)
        End Sub

        ''' <summary>Reads the table's rows (the stand-in system's [ROWS] lines) with the added fields
        ''' (all when none was added). The stand-in takes the WHERE clause but does not apply it.</summary>
        Public Sub Run()
            Dim all As List(Of ReadTableField) = m_Connection.SapSystem.TableFields(TableName)
            Dim keep As New List(Of Integer)
            For i As Integer = 0 To all.Count - 1
                Dim n As String = all(i).FieldName
                If m_Selected.Count = 0 OrElse m_Selected.Exists(Function(x) String.Equals(x, n, StringComparison.OrdinalIgnoreCase)) Then keep.Add(i)
            Next
            Result = SapSystemFolder.ResultTable(all.Select(Function(f) f.FieldName).ToList(), all.Select(Function(f) f.ABAPType).ToList(), m_Connection.SapSystem.TableRows(TableName), keep)
        End Sub

        ''' <summary>Replaces Fields with every field of the table TableName.</summary>
        Public Sub RetrieveAllFieldsOfTable()
            Fields.Clear()
            For Each f As ReadTableField In m_Connection.SapSystem.TableFields(TableName)
                Fields.Add(f)
            Next
        End Sub
    End Class

End Namespace
