Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

''' <summary>
''' Public fields, so XmlSerializer writes them along with the definition.
''' </summary>
<Serializable()> Public Class CREvalParam
    'simple object to define one parameter for a custom function
    Public ParameterName As String
    Public ParameterType As String
    Public TestValue As Object
    Public Sub New()
        ParameterName = ""
        ParameterType = ""
        TestValue = Nothing
    End Sub
    Public Sub New(ByVal pName As String, ByVal pType As String)
        ParameterName = pName
        ParameterType = pType
        TestValue = Nothing
    End Sub
End Class
''' <summary>
''' Serves both as the parameter list of a definition and as one row of test values. ReturnValue
''' holds the result of running that row.
''' </summary>
<Serializable()> Public Class CREvalParamCollection
    'typed collection of parameter objects that define all parameters for a custom function
    Inherits CollectionBase
    'holds the ReturnValue - only one return value allowed, class maintains return values for eacht test data run
    Private m_ReturnValue As Object
    ''' <summary>
    ''' The value must be a CREvalParam, or the cast throws InvalidCastException.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, CREvalParam))
    End Sub
    Public Function Add(ByVal Value As CREvalParam) As CREvalParam
        InnerList.Add(Value)
        Return Value
    End Function
    Public Function ParameterCount() As Integer
        'returns the number of parameters currently in the collection
        Return InnerList.Count
    End Function
    Public Property ReturnValue() As Object
        Get
            Return Me.m_ReturnValue
        End Get
        Set(ByVal Value As Object)
            Me.m_ReturnValue = Value
        End Set
    End Property
    Default Public Property Item(ByVal idx As Integer) As CREvalParam
        Get
            Return CType(InnerList(idx), CREvalParam)
        End Get
        Set(ByVal Value As CREvalParam)
            InnerList(idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' With duplicate names, the last match is used.
    ''' </summary>
    Public Function ItemData(ByVal Index As String) As CREvalParam
        'get the parameter from the collection assuming that the string name of the parameter is known
        Dim parm As CREvalParam
        Dim i As Integer = -1

        For Each parm In InnerList
            If parm.ParameterName = Index Then
                i = InnerList.IndexOf(parm)
            End If
        Next
        parm = CType(InnerList(i), CREvalParam)
        Return parm
    End Function
    Public Function ItemData(ByVal parm As CREvalParam) As CREvalParam
        'get the parameter from the collection assuming that the parameter object is known
        Dim i As Integer = InnerList.IndexOf(parm)
        Return CType(InnerList(i), CREvalParam)
    End Function
    ''' <summary>
    ''' Sets every parameter with this name and returns True if at least one matched.
    ''' </summary>
    Public Function SetValue(ByVal Index As String, ByVal obj As Object) As Boolean
        'sets the value of the parameter in the collection assuming the string name of the parameter is known
        Dim parm As CREvalParam
        Dim returnValue As Boolean = False
        For Each parm In InnerList
            If parm.ParameterName = Index Then
                parm.TestValue = obj
                returnValue = True
            End If
        Next
        Return returnValue
    End Function
    Public Function IndexOf(ByVal parm As CREvalParam) As Integer
        'returns the index of a given parameter object
        Dim index As Integer = InnerList.IndexOf(parm)
        Return index
    End Function
    ''' <summary>
    ''' Returns the index of the last parameter with this name, or -1 when none matches.
    ''' </summary>
    Public Function IndexOf(ByVal Index As String) As Integer
        'returns the index of a given parameter name
        Dim pcurInd As Integer = -1
        Dim parm As CREvalParam
        For Each parm In InnerList
            If parm.ParameterName = Index Then
                pcurInd = InnerList.IndexOf(parm)
            End If
        Next
        Return pcurInd
    End Function
    Public Sub Remove(ByVal parm As CREvalParam)
        'removes a given parameter object from the collection
        InnerList.Remove(parm)
    End Sub
    ''' <summary>
    ''' Removes only the last parameter with this name. Nothing changes when no name matches.
    ''' </summary>
    Public Function Remove(ByVal Index As String) As CREvalParam
        'removes a given parameter object from the collection using the name of the parameter
        Dim pcurInd As Integer = -1
        Dim parm As CREvalParam
        For Each parm In InnerList
            If parm.ParameterName = Index Then
                pcurInd = InnerList.IndexOf(parm)
            End If
        Next
        If pcurInd >= 0 Then
            parm = CType(InnerList(pcurInd), CREvalParam)
            If Not parm Is Nothing Then
                InnerList.Remove(parm)
            End If
            Return parm
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' An index outside the list throws.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        'removes a given parameter object from the collection using the index of the parameter object
        Dim parm As CREvalParam = CType(InnerList(Index), CREvalParam)
        If Not parm Is Nothing Then
            InnerList.Remove(parm)
        End If
    End Sub
End Class
''' <summary>
''' Each item is one test row. Evaluate passes a row's values in order and stores the result on
''' that row.
''' </summary>
<Serializable()> Public Class CREvalTestDataCollection
    'holds one or more parameter value collections - functionality will depend upon developers need at the time
    'could use test values in either a serie
    'currently maintains ReturnValue for each row of test values
    Inherits CollectionBase
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, CREvalParamCollection))
    End Sub
    Public Function Add(ByVal Value As CREvalParamCollection) As CREvalParamCollection
        InnerList.Add(Value)
        Return Value
    End Function
    Public Function ListCount() As Integer
        Return InnerList.Count
    End Function
    Default Public Property Item(ByVal idx As Integer) As CREvalParamCollection
        Get
            Return CType(InnerList(idx), CREvalParamCollection)
        End Get
        Set(ByVal Value As CREvalParamCollection)
            InnerList(idx) = Value
        End Set
    End Property
    Public Function IndexOf(ByVal parm As CREvalParamCollection) As Integer
        Dim index As Integer = InnerList.IndexOf(parm)
        Return index
    End Function
    Public Sub Remove(ByVal parm As CREvalParamCollection)
        InnerList.Remove(parm)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        Dim parm As CREvalParamCollection = CType(InnerList(Index), CREvalParamCollection)
        If Not parm Is Nothing Then
            InnerList.Remove(parm)
        End If
    End Sub
End Class
