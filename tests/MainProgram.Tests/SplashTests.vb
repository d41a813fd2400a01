Imports SoltaRix

''' <summary>The start-up splash goes when its timer fires, also while a modal box (a refused logon's) is open.</summary>
Public Class SplashTests

    <Fact>
    Public Sub StartupSplash_ClosesUnderAModalBox()
        Dim splash As New Splash(True)
        splash.Show()
        Dim till As Date = Now.AddSeconds(15)
        Using box As New Form
            Dim tm As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler tm.Tick, Sub() If splash.IsDisposed OrElse Now > till Then tm.Stop() : box.Close()
            tm.Start()
            box.ShowDialog()
        End Using
        Assert.True(splash.IsDisposed)
    End Sub
End Class
