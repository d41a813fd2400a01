' Stand-in (not the vendor's code): the lists of the connector whose items are also found by
' name, and the range selections of query selections and cube variables.
Imports System.Collections.ObjectModel

Namespace ERPConnect

    Public MustInherit Class NamedCollection(Of T)
        Inherits Collection(Of T)

        Protected MustOverride Function ItemName(ByVal item As T) As String

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                For Each x As T In Me
                    If String.Equals(ItemName(x), name, StringComparison.OrdinalIgnoreCase) Then Return x
                Next
                Throw New ArgumentException("No item " & name & ".", "name")
            End Get
        End Property
    End Class

    Public MustInherit Class RangeSelection
        ''' <summary>The ranges (sign, option, low, high) the caller selects with.</summary>
        Public ReadOnly Property Ranges As New List(Of String())

        Public Sub AddRange(ByVal sign As String, ByVal [option] As String, ByVal low As Object, Optional ByVal high As Object = Nothing)
            Ranges.Add(New String() {sign, [option], System.Convert.ToString(low), System.Convert.ToString(high)})
        End Sub
    End Class

End Namespace
