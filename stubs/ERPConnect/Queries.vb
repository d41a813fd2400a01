' Stand-in (not the vendor's code): SAP queries of the connector, written from the calls the project
' makes. A query's selection parameters and fields come from the stand-in SAP system's folder.
Imports System.Collections.ObjectModel
Imports System.Linq

Namespace ERPConnect.Queries

    Public Enum WorkSpace
        StandardArea
        GlobalArea
    End Enum

    Public Class SelectionParameter
        Inherits RangeSelection
        Friend Sub New(ByVal name As String, ByVal abapType As RFCTYPE, ByVal obligatory As Boolean)
            Me.Name = name
            Me.ABAPType = abapType
            Me.Obligatory = obligatory
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property ABAPType As RFCTYPE
        Public ReadOnly Property Obligatory As Boolean
    End Class

    Public Class SelectionParameterCollection
        Inherits NamedCollection(Of SelectionParameter)

        Protected Overrides Function ItemName(ByVal item As SelectionParameter) As String
            Return item.Name
        End Function
    End Class

    Public Class QueryField
        Friend Sub New(ByVal name As String, ByVal abapType As RFCTYPE, ByVal length As Integer, ByVal decimals As Integer, ByVal description As String)
            Me.Name = name
            Me.ABAPType = abapType
            Me.Length = length
            Me.Decimals = decimals
            Me.Description = description
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property ABAPType As RFCTYPE
        Public ReadOnly Property Length As Integer
        Public ReadOnly Property Decimals As Integer
        Public ReadOnly Property Description As String
    End Class

    Public Class QueryFieldCollection
        Inherits Collection(Of QueryField)
    End Class

    Public Class Query
        Friend Sub New()
        End Sub
        Public ReadOnly Property SelectionParameters As New SelectionParameterCollection()
        Public ReadOnly Property Fields As New QueryFieldCollection()
        Friend Rows As New List(Of String())
        Public Property Result As DataTable

        ''' <summary>Runs the query: the stand-in system's rows of the query (its [ROWS] lines) as the
        ''' fields' columns. The stand-in takes the selections but does not apply them.</summary>
        Public Sub Execute()
            Dim keep As New List(Of Integer)
            For i As Integer = 0 To Fields.Count - 1
                keep.Add(i)
            Next
            Result = SapSystemFolder.ResultTable(Fields.Select(Function(f) f.Name).ToList(), Fields.Select(Function(f) f.ABAPType).ToList(), Rows, keep)
        End Sub
    End Class

End Namespace
