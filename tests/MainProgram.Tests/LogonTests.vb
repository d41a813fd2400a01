Imports SoltaRix

''' <summary>
''' The main program's logon behind the licence check, against the server on 127.0.0.1: the Logon
''' dialog, the connection and the server's SENDCLIENTINFO handled by MainForm itself.
''' </summary>
<Collection("Program")>
Public Class LogonTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    <Fact>
    Public Sub DefaultAdministrator_LogsOnAndGetsAdministratorMenus()
        Using main As New MainForm
            LogOn(main, S.Port, "administrator", "manager")
            Assert.Equal(MainForm.SignonStates.OK, SignOnState(main))
            Assert.Contains(MyCurrentRoles.Cast(Of DralaVio.LanraTor.DranoZo), Function(r) r.Rolename = "Administrator")
            Dim tools = Field(main, "UltraToolbarsManager1").Tools
            For Each i As Integer In {1, 29, 32, 52, 64}
                Assert.True(tools.Item(i).SharedProps.Enabled, "tool " & i & " " & tools.Item(i).Key)
            Next
            Assert.DoesNotContain("manager", File.ReadAllText(AppPath() & "CRCurrentConnection.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub Start_DeletesTheLastRunsFilesInTemp()
        Dim stale As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp", "Stale.vb")
        Directory.CreateDirectory(Path.GetDirectoryName(stale))
        File.WriteAllText(stale, "")
        ClientTempDirectory = Nothing ' as at a program's start
        Using main As New MainForm
            ShowMain(main)
        End Using
        Assert.False(File.Exists(stale))
    End Sub

    <Fact>
    Public Sub WrongPassword_IsRefusedAndDisconnects()
        Using main As New MainForm
            Dim closer = WhenShownMessageBox()
            LogOn(main, S.Port, "administrator", "wrong")
            Assert.Equal(MainForm.SignonStates.Invalid, SignOnState(main))
            Assert.True(WaitUntil(Function() CBool(Field(main, "m_ForceReconnect"))), "the message box stays open")
            Assert.Null(MyConnection)
            closer.Stop()
        End Using
    End Sub
End Class
