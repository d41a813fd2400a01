' STAND-IN: starts the always-refusing licence server stand-in (see LicenseServerStandIn.vb).
''' <summary>
''' mono LicenseServer.exe [port]   (default 18731, on 127.0.0.1). Runs until it is stopped.
''' </summary>
Public Module Program
    Public Sub Main(ByVal args() As String)
        Dim port As Integer = LicenseServerStandIn.DefaultPort
        If args.Length > 0 Then port = CInt(args(0))
        Dim server As New LicenseServerStandIn
        server.Start(port)
        Console.WriteLine("Licence server stand-in (always refuses) on http://127.0.0.1:" & port.ToString & "/")
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
    End Sub
End Module
