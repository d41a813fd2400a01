' Stand-in for Oracle's managed ODP.NET provider (Oracle.ManagedDataAccess), which no registry
' serves for .NET Framework. A generated job finds OracleConnection by name; Open fails as it does
' when no Oracle listener answers, so an Oracle job stops at connect time.
Imports System.Data.Common

Namespace Oracle.ManagedDataAccess.Client

    Public Class OracleException
        Inherits DbException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class OracleConnection
        Inherits UnreachableConnection

        Protected Overrides Function ConnectFailure() As DbException
            Return New OracleException("No Oracle server answers at " & ConnectionString.Split(";"c)(0) & ".")
        End Function
    End Class

End Namespace
