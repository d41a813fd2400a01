' Holds serializable settings: FTP connection and script settings, and a named parameter whose
' name, mode, type, value and size are all kept as strings. SPParameterCollection wraps
' CollectionBase's untyped InnerList, casting entries back to SPParameter on read and allowing
' lookup either by object or by ParameterName.
Imports System


Namespace AldaZo

    <Serializable()> Public Class SimpleFTPInfo
        Public DoFTP As Boolean = False
        Public FTPServer As String = ""
        Public FTPServerPath As String = ""
        Public FTPUsername As String = ""
        Public FTPPassword As String = ""
        Public FTPScript As String = ""
        Public FTPBatchFileCode As String = ""
    End Class

    <Serializable()> Public Class SPParameter
        Public ParameterName As String = ""
        Public ParameterMode As String = ""
        Public ParameterType As String = ""
        Public ParameterValue As String = ""
        Public ParameterSize As String = ""
        ''' <summary>
        ''' Copies all five string fields into a new instance, so later changes to the copy never
        ''' affect the original.
        ''' </summary>
        Public Function Clone() As SPParameter
            Dim clnValue As New SPParameter
            clnValue.ParameterMode = ParameterMode
            clnValue.ParameterName = ParameterName
            clnValue.ParameterSize = ParameterSize
            clnValue.ParameterType = ParameterType
            clnValue.ParameterValue = ParameterValue
            Return clnValue
        End Function
    End Class

    <Serializable()> <Xml.Serialization.XmlInclude(GetType(SPParameter))> Public Class SPParameterCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Throws InvalidCastException if Value is not an SPParameter, which keeps the list uniform
        ''' for the casts in the readers below.
        ''' </summary>
        Public Sub Add(ByVal Value As Object)
            InnerList.Add(CType(Value, SPParameter))
        End Sub 'Add


        Public Function Add(ByVal Value As SPParameter) As SPParameter
            InnerList.Add(Value)
            Return Value
        End Function

        Public Function ParameterCount() As Integer
            Return InnerList.Count
        End Function

        Default Public Property Item(ByVal idx As Integer) As SPParameter
            Get
                Return CType(InnerList.Item(idx), SPParameter)
            End Get
            Set(ByVal Value As SPParameter)
                InnerList.Item(idx) = Value
            End Set
        End Property


        ''' <summary>
        ''' p must already be in the list, matched by reference because Equals is not overridden;
        ''' otherwise idx is -1 and the item lookup throws.
        ''' </summary>
        Public Function ItemData(ByVal p As SPParameter) As SPParameter
            Dim idx As Integer = InnerList.IndexOf(p)
            Return CType(InnerList.Item(idx), SPParameter)
        End Function

        Public Function ItemData(ByVal ParamName As String) As SPParameter
            Dim idx As Integer = IndexOf(ParamName)
            If idx >= 0 Then
                Return CType(InnerList.Item(idx), SPParameter)
            Else
                ' A miss returns a fresh parameter carrying only the name, and it is not added to
                ' the collection, so callers must Add it themselves.
                Dim np As New SPParameter
                np.ParameterName = ParamName
                Return np
            End If
        End Function

        Public Function IndexOf(ByVal p As SPParameter) As Integer
            Dim idx As Integer = InnerList.IndexOf(p)
            Return idx
        End Function

        Public Function IndexOf(ByVal ParamName As String) As Integer
            Dim idx As Integer = -1
            Dim p As SPParameter
            ' The loop runs to the end without exiting, so with duplicate names the last match
            ' wins: names A, B, A give 2 for A, and no match leaves -1.
            For Each p In InnerList
                If p.ParameterName = ParamName Then
                    idx = InnerList.IndexOf(p)
                End If
            Next
            Return idx
        End Function

        Public Sub Remove(ByVal p As SPParameter)
            InnerList.Remove(p)
        End Sub

        Public Sub Remove(ByVal Index As Integer)

            ' Index must be in range, or the indexer throws before the Nothing check is reached.
            Dim itm As SPParameter = CType(InnerList(Index), SPParameter)

            If Not itm Is Nothing Then
                InnerList.Remove(itm)
            End If

        End Sub

    End Class

End Namespace
