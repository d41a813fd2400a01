Imports System.Runtime.Serialization

Namespace AldaZo
    ''' <summary>
    ''' The QBE parameters of a DataBeacon icon, kept like its excludes (DataBeaconExcludeCollection):
    ''' each entry adds its DataBeaconCommand to the command line the icon builds.
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlInclude(GetType(XDoc.AldaZo.DataBeaconQBE))> Public Class DataBeaconQBECollection
        Inherits System.Collections.CollectionBase

        Public Function Add(ByVal Value As DataBeaconQBE) As DataBeaconQBE
            Me.InnerList.Add(Value)
            Return Value
        End Function

        Public Function QBECount() As Integer
            Return Me.InnerList.Count
        End Function

        Default Public Property Item(ByVal idx As Integer) As DataBeaconQBE
            Get
                Return DirectCast(Me.InnerList(idx), DataBeaconQBE)
            End Get
            Set(ByVal value As DataBeaconQBE)
                Me.InnerList(idx) = value
            End Set
        End Property

    End Class

    <Serializable()> Public Class DataBeaconQBE
        Public ParameterName As String = ""
        Public ExpressionString As String = ""
        Public Value As String = ""
        Public AsQBE As String = ""
        Public DataBeaconCommand As String = ""
    End Class

End Namespace
