' STAND-IN: this is not the vendor's licence server. It stands in for the licence web service
' (VISLicenseWS) and the web check page that 009 VISSysComp calls, and it ALWAYS REFUSES
' activation. It grants nothing, writes nothing and knows no keys.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' Answers on http://127.0.0.1:port/ only. Any GET (the wizard's web check) gets a small page.
''' A SOAP POST to TestConnectivity answers "OK"; a SOAP POST to RegisterOnline answers an
''' "ERROR: ..." text, which the wizard treats as a failed activation.
''' </summary>
Public Class LicenseServerStandIn
    Public Const DefaultPort As Integer = 18731
    Public Const Refusal As String = "ERROR: Activation refused by the licence server stand-in"
    Private Const ServiceNamespace As String = "http://tempuri.org/VISLicenseWS/VISLicenseWS"

    Private m_Listener As HttpListener
    Private m_Thread As Thread

    Public Sub Start(ByVal port As Integer)
        m_Listener = New HttpListener
        m_Listener.Prefixes.Add("http://127.0.0.1:" & port.ToString & "/")
        m_Listener.Start()
        m_Thread = New Thread(AddressOf Serve)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub

    Public Sub [Stop]()
        If m_Listener Is Nothing Then Exit Sub
        m_Listener.Close()
        m_Listener = Nothing
    End Sub

    Private Sub Serve()
        Dim listener As HttpListener = m_Listener
        While listener IsNot Nothing AndAlso listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Try
                Answer(ctx)
            Catch ex As Exception
                Console.Error.WriteLine("LicenseServer: " & ex.Message)
            End Try
        End While
    End Sub

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim body As String
        Dim contentType As String
        If ctx.Request.HttpMethod = "POST" Then
            Dim action As String = If(ctx.Request.Headers("SOAPAction"), "")
            Using r As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                r.ReadToEnd()
            End Using
            If action.Contains("TestConnectivity") Then
                body = SoapReply("TestConnectivity", "OK")
            Else
                body = SoapReply("RegisterOnline", Refusal)
            End If
            contentType = "text/xml; charset=utf-8"
        Else
            body = "<html><body>Licence server stand-in</body></html>"
            contentType = "text/html; charset=utf-8"
        End If
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
        ctx.Response.StatusCode = 200
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Function SoapReply(ByVal operation As String, ByVal result As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & _
          "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & _
          "<soap:Body><" & operation & "Response xmlns=""" & ServiceNamespace & """><" & operation & "Result>" & _
          System.Security.SecurityElement.Escape(result) & "</" & operation & "Result></" & operation & "Response></soap:Body></soap:Envelope>"
    End Function
End Class
