' Stand-in (not the vendor's code): BW cubes of the connector, written from the calls the project
' makes. A cube's variables, dimensions and measures come from the stand-in SAP system's folder.
Imports System.Collections.ObjectModel

Namespace ERPConnect.BW

    Public Class BWVariable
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
        Inherits Collection(Of BWVariable)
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
    End Class

    Public Class BWMeasure
        Inherits BWDimension
        Friend Sub New(ByVal name As String, ByVal dataType As RFCTYPE, ByVal decimals As Integer, ByVal description As String)
            MyBase.New(name, dataType, decimals, description)
        End Sub
    End Class

    Public Class BWDimensionCollection
        Inherits Collection(Of BWDimension)
    End Class

    Public Class BWMeasureCollection
        Inherits Collection(Of BWMeasure)
    End Class

    Public Class BWCube
        Friend Sub New()
        End Sub
        Public ReadOnly Property Variables As New BWVariableCollection()
        Public ReadOnly Property Dimensions As New BWDimensionCollection()
        Public ReadOnly Property Measures As New BWMeasureCollection()
    End Class

End Namespace
