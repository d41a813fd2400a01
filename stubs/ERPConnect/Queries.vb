' Stand-in (not the vendor's code): SAP queries of the connector, written from the calls the project
' makes. A query's selection parameters and fields come from the stand-in SAP system's folder.
Imports System.Collections.ObjectModel

Namespace ERPConnect.Queries

    Public Enum WorkSpace
        StandardArea
        GlobalArea
    End Enum

    Public Class SelectionParameter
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
        Inherits Collection(Of SelectionParameter)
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
    End Class

End Namespace
