Imports System.Configuration

' Helpers shared by the licensing tests: where the licence code keeps its file, the refusing
' licence server stand-in, and a way to act on a dialog once its modal loop shows it.
Friend Module Helpers

    ''' <summary>VIS.LIC as RSIUserInfo and VISCtrl name it: base directory, a backslash, the name.</summary>
    Friend Function LicenceFile() As String
        Dim p As String = AppDomain.CurrentDomain.BaseDirectory
        If Not p.EndsWith("\") Then p &= "\"
        Return p & "VIS.LIC"
    End Function

    Private m_Server As LicenseServer.LicenseServerStandIn

    ''' <summary>
    ''' Starts the stand-in on its default port unless one already listens there, after checking that
    ''' both web addresses of 009 point at this machine.
    ''' </summary>
    Friend Sub EnsureStandInServer()
        Assert.StartsWith("http://127.0.0.1:", ConfigurationSettings.AppSettings("VISSysComp.WebReference.VISLicenseWS"))
        Assert.StartsWith("http://127.0.0.1:", ConfigurationSettings.AppSettings("VISSysComp.VISSys.LicenseWizard.WebCheck"))
        If m_Server IsNot Nothing Then Exit Sub
        Dim s As New LicenseServer.LicenseServerStandIn
        Try
            s.Start(LicenseServer.LicenseServerStandIn.DefaultPort)
            m_Server = s
        Catch ex As System.Net.HttpListenerException
            ' Started from outside already (see README), on the same port.
        End Try
    End Sub

    ''' <summary>Runs action on the first shown form of type T, from inside that form's modal loop.</summary>
    Friend Function WhenShown(Of T As Form)(ByVal action As Action(Of T)) As Timer
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible Then
                                        tm.Stop()
                                        action(CType(f, T))
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function
End Module
