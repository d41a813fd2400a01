' Stand-in part shared by the database provider stand-ins (IBM.Data.DB2, Oracle.ManagedDataAccess):
' a connection whose Open fails as it does when the server named in its connect string does not
' answer. Each provider's connection names its own exception and message.
Imports System.Data.Common

Public MustInherit Class UnreachableConnection
    Inherits DbConnection

    Public Overrides Property ConnectionString As String = ""

    Protected MustOverride Function ConnectFailure() As DbException

    Public Overrides Sub Open()
        Throw ConnectFailure()
    End Sub

    Public Overrides Sub Close()
    End Sub

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return ConnectionState.Closed
        End Get
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Throw ConnectFailure()
    End Sub

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Throw ConnectFailure()
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Throw ConnectFailure()
    End Function
End Class
