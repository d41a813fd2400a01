Imports SoltaRix

''' <summary>Designs made in MainForm and kept on the server on 127.0.0.1, through the File menu.</summary>
<Collection("Program")>
Public Class DesignTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    <Fact>
    Public Sub NewDesign_SavedToServer_OpensAgain()
        Dim saved As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharedDomain", "Jobs", "RoundTrip.xml")
        File.Delete(saved)
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            Drop(NewDesign(main), "Text")
            SaveDesign(main, "SharedDomain", "RoundTrip")
            Assert.True(File.Exists(saved))

            ClickTool(main, "FileClose")
            Assert.Empty(main.MdiChildren.OfType(Of XFormDoc))
            ChooseOnServer("SharedDomain", "RoundTrip")
            ClickTool(main, "FileOpen")
            Assert.True(WaitUntil(Function() main.MdiChildren.OfType(Of XFormDoc).Any), "the design did not open")
            Dim opened As XFormDoc = main.MdiChildren.OfType(Of XFormDoc).Single
            Assert.Equal("RoundTrip", opened.xDoc.DesignName)
            Assert.Equal(1, opened.xDoc.CRObjectArray.Count)
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
    End Sub
End Class
