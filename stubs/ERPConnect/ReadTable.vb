' Stand-in (not the vendor's code): the table reader of the connector, written from the calls the
' project makes. It reads a table's field definitions from the stand-in SAP system's folder.
Imports System.Collections.ObjectModel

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

        ''' <summary>Replaces Fields with every field of the table TableName.</summary>
        Public Sub RetrieveAllFieldsOfTable()
            Fields.Clear()
            For Each f As ReadTableField In m_Connection.SapSystem.TableFields(TableName)
                Fields.Add(f)
            Next
        End Sub
    End Class

End Namespace
