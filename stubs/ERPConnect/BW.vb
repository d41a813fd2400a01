' Stand-in (not the vendor's code): BW cubes of the connector, written from the calls the project
' makes. A cube's variables, dimensions and measures come from the stand-in SAP system's folder.
Imports System.Collections.ObjectModel
Imports System.Linq

Namespace ERPConnect.BW

    Public Class BWVariable
        Inherits RangeSelection
        Friend Sub New(ByVal name As String, ByVal type As RFCTYPE, ByVal required As Boolean)
            Me.Name = name
            Me.Type = type
            Me.Required = required
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As RFCTYPE
        Public ReadOnly Property Required As Boolean
    End Class

    Public Class BWVariableCollection
        Inherits NamedCollection(Of BWVariable)

        Protected Overrides Function ItemName(ByVal item As BWVariable) As String
            Return item.Name
        End Function
    End Class

    ''' <summary>A characteristic (dimension) or key figure (measure) of a cube.</summary>
    Public Class BWDimension
        Friend Sub New(ByVal name As String, ByVal dataType As RFCTYPE, ByVal decimals As Integer, ByVal description As String)
            Me.Name = name
            Me.DataType = dataType
            Me.Decimals = decimals
            Me.Description = description
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property DataType As RFCTYPE
        Public ReadOnly Property Decimals As Integer
        Public ReadOnly Property Description As String
        ''' <summary>Whether the column is in the result of Execute.</summary>
        Public Property SelectForFlatMDX As Boolean
    End Class

    Public Class BWMeasure
        Inherits BWDimension
        Friend Sub New(ByVal name As String, ByVal dataType As RFCTYPE, ByVal decimals As Integer, ByVal description As String)
            MyBase.New(name, dataType, decimals, description)
        End Sub
    End Class

    Public Class BWDimensionCollection
        Inherits NamedCollection(Of BWDimension)

        Protected Overrides Function ItemName(ByVal item As BWDimension) As String
            Return item.Name
        End Function
    End Class

    Public Class BWMeasureCollection
        Inherits NamedCollection(Of BWMeasure)

        Protected Overrides Function ItemName(ByVal item As BWMeasure) As String
            Return item.Name
        End Function
    End Class

    Public Class BWCube
        Friend Sub New()
        End Sub
        Public ReadOnly Property Variables As New BWVariableCollection()
        Public ReadOnly Property Dimensions As New BWDimensionCollection()
        Public ReadOnly Property Measures As New BWMeasureCollection()
        Friend Rows As New List(Of String())
        Public Property Result As DataTable

        ''' <summary>Runs the flat MDX selection: the stand-in system's rows of the cube (its [ROWS]
        ''' lines, dimensions then measures) with the selected columns. The stand-in takes the
        ''' variables' ranges but does not apply them.</summary>
        Public Sub Execute()
            Dim all As New List(Of BWDimension)(Dimensions)
            all.AddRange(Measures)
            Dim keep As New List(Of Integer)
            For i As Integer = 0 To all.Count - 1
                If all(i).SelectForFlatMDX Then keep.Add(i)
            Next
            Result = SapSystemFolder.ResultTable(all.Select(Function(d) d.Name).ToList(), all.Select(Function(d) d.DataType).ToList(), Rows, keep)
        End Sub
    End Class

End Namespace
