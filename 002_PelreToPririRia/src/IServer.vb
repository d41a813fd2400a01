Imports System.Net.Sockets

'One server object per client connection; SmartListener hands each accepted client to one.
Public Interface IServer
    Property ServerType() As String
    Sub SetServerType(ByVal TheServerType As String)
    Sub ConnectTo(ByVal client As TcpClient)
    Sub Close()
End Interface

'Makes the server object for each client that SmartListener accepts.
Public Interface IServerFactory
    Function GetServer() As IServer
End Interface
