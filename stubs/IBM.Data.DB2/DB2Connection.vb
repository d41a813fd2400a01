' Stand-in for IBM's DB2 .NET provider (IBM.Data.DB2), which no registry serves for .NET
' Framework. A generated job finds DB2Connection by name; Open fails as it does when no DB2
' server answers, so a DB2 job stops at connect time with the provider's kind of error.
Imports System.Data.Common

Namespace IBM.Data.DB2

    Public Class DB2Exception
        Inherits DbException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class DB2Connection
        Inherits UnreachableConnection

        Protected Overrides Function ConnectFailure() As DbException
            Return New DB2Exception("No DB2 server answers at " & ConnectionString.Split(";"c)(0) & ".")
        End Function
    End Class

End Namespace
