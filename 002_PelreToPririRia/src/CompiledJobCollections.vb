''' <summary>
''' The jobs sent to the server to compile in one request ("FILEIO_COMPILEJOBS"), and the results
''' it sends back, one per job. Both travel through the binary formatter, so they are Serializable.
''' </summary>
<Serializable()> Public Class UploadCompiledJobs
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As UploadCompiledJob) As UploadCompiledJob
        Me.InnerList.Add(Value)
        Return Value
    End Function

    Default Public ReadOnly Property Item(ByVal idx As Integer) As UploadCompiledJob
        Get
            Return DirectCast(Me.InnerList(idx), UploadCompiledJob)
        End Get
    End Property
End Class

<Serializable()> Public Class CompilationReturnObjects
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As CompilationReturnObject) As CompilationReturnObject
        Me.InnerList.Add(Value)
        Return Value
    End Function

    Default Public ReadOnly Property Item(ByVal idx As Integer) As CompilationReturnObject
        Get
            Return DirectCast(Me.InnerList(idx), CompilationReturnObject)
        End Get
    End Property

    ''' <summary>
    ''' The result for the job of this name (case ignored), or Nothing. The name is read late
    ''' bound from the result's JobName field.
    ''' </summary>
    Public Function ItemData(ByVal JobName As String) As CompilationReturnObject
        For Each o As Object In Me.InnerList
            If Not o Is Nothing AndAlso String.Compare(CStr(o.JobName), JobName, True) = 0 Then
                Return DirectCast(o, CompilationReturnObject)
            End If
        Next
        Return Nothing
    End Function
End Class
