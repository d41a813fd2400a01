Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' Definition of one custom function: name, parameters, return type, body, imports and group.
''' The ISerializable members apply only to formatters that use them. XmlSerializer, as used by
''' CREvaluatorFunctions, ignores them and goes through the public properties and the
''' parameterless constructor.
''' </summary>
<Serializable()> Public Class CREvaluatorInterface
    Implements ISerializable
    ''' <summary>
    ''' A new definition starts with the standard imports the generated code relies on. Callers
    ''' add more through AppendImports.
    ''' </summary>
    Public Sub New() 'serialization constructor
        'creates a new instance of the CREvaluatorInterface 
        'when first added to CREvaluation list, sets basic header information - including imports necessary to create a customfunction
        Dim sb As New System.Text.StringBuilder
        Dim CrLf As String = ControlChars.CrLf

        sb.Append("Imports System" & CrLf)
        sb.Append("Imports System.Configuration" & CrLf)
        sb.Append("Imports System.Runtime.Serialization" & CrLf)
        sb.Append("Imports System.Xml.Serialization" & CrLf)
        sb.Append("Imports System.Diagnostics" & CrLf)
        sb.Append("Imports System.DateTime" & CrLf)
        sb.Append("Imports System.Data" & CrLf)
        sb.Append("Imports System.IO" & CrLf)
        sb.Append("Imports System.Text" & CrLf)
        sb.Append("Imports System.Collections" & CrLf)
        sb.Append("Imports Microsoft.VisualBasic" & CrLf)
        sb.Append("Imports System.Reflection" & CrLf)

        mParams = New CREvalParamCollection
        mImports = sb.ToString
        mFunctionName = ""
        mReturnType = ""
        mCode = ""
        mReturnValue = Nothing
        mLastError = ""
        m_IsValid = False
        m_GroupName = "Default"
    End Sub
    ''' <summary>
    ''' Each field is read in its own Try so that an entry missing from the stream falls back to
    ''' a default, instead of failing the whole load.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        'deserialization constructor - necessary because access to members is private
        Try
            mFunctionName = CType(info.GetValue("m_FunctionName", GetType(String)), String)
        Catch e As Exception
            mFunctionName = "" 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        Try
            mParams = New CREvalParamCollection
            mParams = CType(info.GetValue("m_Params", GetType(CREvalParamCollection)), CREvalParamCollection)
        Catch e As Exception
            mParams = New CREvalParamCollection
        End Try
        Try
            mReturnType = CType(info.GetValue("m_ReturnType", GetType(String)), String)
        Catch e As Exception
            mReturnType = "" 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        Try
            mCode = CType(info.GetValue("m_Code", GetType(String)), String)
        Catch e As Exception
            mCode = "" 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        Try
            mReturnValue = New Object
            mReturnValue = CType(info.GetValue("m_ReturnValue", GetType(Object)), Object)
        Catch e As Exception
            mReturnValue = Nothing 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        Try
            mImports = CType(info.GetValue("m_Imports", GetType(String)), String) 'imports needed to run custom function
        Catch e As Exception
            ' This fallback holds only "Imports System", not the full list that the
            ' parameterless constructor sets.
            mImports = "Imports System" 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        Try
            mLastError = CType(info.GetValue("m_LastError", GetType(String)), String)
        Catch e As Exception
            mLastError = "" 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        Try
            m_IsValid = CType(info.GetValue("m_IsValid", GetType(Boolean)), Boolean)
        Catch e As Exception
            m_IsValid = False 'specify default value if member doesn't exist - in case interface object was saved
            'previous to adding the member
        End Try
        ' A missing, Nothing or blank group is normalised to "Default", the same value a new
        ' instance gets.
        Try
            Me.m_GroupName = CType(info.GetValue("m_GroupName", GetType(String)), String)
            If Me.m_GroupName Is Nothing Then Me.m_GroupName = "Default"
            If Me.m_GroupName.Trim = "" Then Me.m_GroupName = "Default"
        Catch e As Exception
            Me.m_GroupName = "Default"
        End Try
    End Sub
    ''' <summary>
    ''' These keys must match the names read in the deserialization constructor. A renamed key
    ''' would load as its default value.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_FunctionName", Me.mFunctionName) 'customfunctionname
        info.AddValue("m_Params", Me.mParams) 'collection of parameter objects
        info.AddValue("m_ReturnType", Me.mReturnType) 'type to return
        info.AddValue("m_Code", Me.mCode) 'vb.net code
        info.AddValue("m_ReturnValue", Me.mReturnValue) 'any value returned from custom function
        info.AddValue("m_Imports", Me.mImports) 'all imports for custom function
        info.AddValue("m_LastError", Me.mLastError) 'any error from evaluating custom function
        info.AddValue("m_IsValid", Me.m_IsValid) 'is function valid
        info.AddValue("m_GroupName", Me.m_GroupName) 'group name
    End Sub
#Region "Private Members"
    Private mFunctionName As String
    Private mParams As CREvalParamCollection
    Private mReturnType As String
    Private mCode As String
    Private mReturnValue As Object
    Private mImports As String
    Private mLastError As String
    Private m_IsValid As Boolean
    Private m_GroupName As String

#End Region

#Region "Public Property Access members"
    Public Property IsValid() As Boolean
        Get
            Return Me.m_IsValid
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsValid = Value
        End Set
    End Property
    Public Property FunctionName() As String
        'property to access the function name of the customfunction
        Get
            Return Me.mFunctionName
        End Get
        Set(ByVal Value As String)
            Me.mFunctionName = Value
        End Set
    End Property
    Public Property GroupName() As String
        'property to access the group name of the customfunction
        Get
            Return Me.m_GroupName
        End Get
        Set(ByVal Value As String)
            Me.m_GroupName = Value
        End Set
    End Property
    Public Property ReturnType() As String
        'property to access the returntype of the customfunction
        Get
            Return Me.mReturnType
        End Get
        Set(ByVal Value As String)
            Me.mReturnType = Value
        End Set
    End Property
    Public Property Code() As String
        'property to access the code that defines the custom function - not including the parameters, functionname, returntype
        Get
            Return Me.mCode
        End Get
        Set(ByVal Value As String)
            Me.mCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Brackets are required because Imports is a Visual Basic keyword.
    ''' </summary>
    Public Property [Imports]() As String
        'property to access the imports that are necessary to compile the function in the code
        Get
            Return Me.mImports
        End Get
        Set(ByVal Value As String)
            Me.mImports = Value
        End Set
    End Property
    Public Property Params() As CREvalParamCollection
        'property to access the collection of parameters that define the custom function
        Get
            Return mParams
        End Get
        Set(ByVal Value As CREvalParamCollection)
            Me.mParams = Value
        End Set
    End Property
    Public Property ReturnValue() As Object
        'property to return and set the value returned from evaluating the custom function
        Get
            Return Me.mReturnValue
        End Get
        Set(ByVal Value As Object)
            Me.mReturnValue = Value
        End Set
    End Property
    Public Property LastError() As String
        'access to store error from evaluating function
        Get
            Return Me.mLastError
        End Get
        Set(ByVal Value As String)
            Me.mLastError = Value
        End Set
    End Property
#End Region

#Region "Public functions to add/remove/set parameter values and for creating CustomFunction"
    ''' <summary>
    ''' Duplicate parameter names are not checked here.
    ''' </summary>
    Public Function AddParameter(ByVal pName As String, ByVal pType As String)
        'used to add a new parmater to the customfunction interface
        Me.mParams.Add(New CREvalParam(pName, pType))
    End Function
    Public Function RemoveParameter(ByVal pName As String)
        'used to remove a parameter by string name from the interface
        Me.mParams.Remove(pName)
    End Function
    ''' <summary>
    ''' Every parameter with this name receives the value. An unknown name changes nothing.
    ''' </summary>
    Public Function SetParameterValue(ByVal pName As String, ByVal pObj As Object)
        'used to set the test value of a parameter by string name
        Me.mParams.SetValue(pName, pObj)
    End Function
    Public Function ClearParameters()
        'used to remove all parameters from the interface
        Me.mParams.Clear()
    End Function
    ''' <summary>
    ''' Same header text that BuildCode generates, as an instance function and without a line
    ''' ending.
    ''' </summary>
    Public Function GetFunctionHeader() As String
        'used to return the first line of the function - including parameters
        Dim b As Boolean
        Dim p As CREvalParam
        Dim s As String = ""

        s &= "Public Function " & Me.mFunctionName & "("
        b = True
        For Each p In Me.mParams
            If b = True Then
                b = False
            Else
                s &= ","
            End If
            s &= "ByVal " & p.ParameterName & " As " & p.ParameterType
        Next
        s &= ") As " & Me.mReturnType
        Return s
    End Function
    ''' <summary>
    ''' Shared version with a blank line before and after, so several functions can be joined
    ''' into one class body.
    ''' </summary>
    Public Function BuildFunction() As String
        'used to return the code for the function to the custom function code section of the larger CR function
        Dim returnString As String = ControlChars.CrLf

        Dim b As Boolean
        Dim p As CREvalParam
        Dim s As String = ""

        s &= returnString

        s &= "Public Shared Function " & Me.mFunctionName & "("
        b = True
        For Each p In Me.mParams
            If b = True Then
                b = False
            Else
                s &= ","
            End If
            s &= "ByVal " & p.ParameterName & " As " & p.ParameterType
        Next
        s &= ") As " & Me.mReturnType & returnString

        s &= returnString

        s &= Me.mCode.Replace(ControlChars.Lf, ControlChars.CrLf) & returnString

        s &= "End Function" & returnString

        s &= returnString

        Return s
    End Function
#End Region

End Class
