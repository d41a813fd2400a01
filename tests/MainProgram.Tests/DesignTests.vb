Imports SoltaRix

''' <summary>Designs made in MainForm: kept on the server on 127.0.0.1 through the File menu, edited with the keys, documented through the Build menu.</summary>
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

    <Fact>
    Public Sub FileClose_SaveAskedThenCancelled_KeepsTheDesignOpen()
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox() ' Yes to "Save Changes?"
            Dim doc As XFormDoc = NewDesign(main)
            Drop(doc, "Text")
            doc.xDoc.DocumentChanged = True
            WhenShown(Of XDoc.AldaZo.ServerFileOpenSave)(Sub(f) Find(Of Button)(f, "btnCancel").PerformClick())
            ClickTool(main, "FileClose")
            answers.Stop()
            Assert.Same(doc, main.MdiChildren.OfType(Of XFormDoc).SingleOrDefault)
            Assert.True(doc.xDoc.DocumentChanged)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteKey_RemovesOnlyTheSelectedIcon()
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim doc As XFormDoc = NewDesign(main)
            Dim focused = Drop(doc, "Text")
            Dim selected = Drop(doc, "XFORM")
            focused.SetupCRObjectSelector(False)
            selected.SetupCRObjectSelector(True)
            focused.CRObjectLabel.Focus()
            SendKey(focused.CRObjectLabel, &H100, Keys.Delete)
            WaitUntil(Function() doc.xDoc.CRObjectArray.Count < 2)
            Application.DoEvents()
            Assert.Same(focused, doc.xDoc.CRObjectArray.Cast(Of XDoc.AldaZo.CRObjectIcon).Single)
        End Using
    End Sub

    <Fact>
    Public Sub RenameBox_EnterTakesTheName_F2OnAnUnselectedIconOpensNone()
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim doc As XFormDoc = NewDesign(main)
            Dim selected = Drop(doc, "Text")
            Dim focused = Drop(doc, "XFORM")
            selected.SetupCRObjectSelector(True)
            focused.SetupCRObjectSelector(False)
            Dim box = doc.WorkArea.Controls.OfType(Of TextBox).Where(Function(t) t.Visible)
            SendKey(focused.CRObjectLabel, &H100, Keys.F2)
            Assert.Empty(box)
            SendKey(selected.CRObjectLabel, &H100, Keys.F2)
            Dim edit As TextBox = box.Single
            edit.Text = "Renamed"
            SendKey(edit, &H100, Keys.Return) ' WM_KEYDOWN, then the WM_CHAR made of it
            SendKey(edit, &H102, Keys.Return)
            Assert.False(edit.Visible)
            Assert.Equal("Renamed", selected.Alias)
        End Using
    End Sub

    ''' <summary>A key message as the message loop hands it to the focused control (no window is active under Xvfb).</summary>
    Private Shared Sub SendKey(ByVal target As Control, ByVal msg As Integer, ByVal key As Keys)
        Dim m As Message = Message.Create(target.Handle, msg, New IntPtr(key), IntPtr.Zero)
        If Not target.PreProcessMessage(m) Then CallPrivate(target, "WndProc", m)
    End Sub

    <Fact>
    Public Sub JobDocumentation_WritesTheDesignPictureBesideThePage()
        Dim temp As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp")
        File.Delete(Path.Combine(temp, "jobscreen.jpg"))
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox() ' no program here opens the page
            Dim doc As XFormDoc = NewDesign(main)
            Drop(doc, "Text")
            Dim shown As Date = Now.AddSeconds(1) ' drawn on the screen, as a user sees it before the menu
            While Now < shown
                Application.DoEvents()
            End While
            ClickTool(main, "JobDoc")
            answers.Stop()
        End Using
        For Each f As String In {"JobDoc.html", "jobscreen.jpg", "visheader.gif"}
            Assert.True(File.Exists(Path.Combine(temp, f)), f)
        Next
        Using pic As New Drawing.Bitmap(Path.Combine(temp, "jobscreen.jpg"))
            Assert.True(Enumerable.Range(0, pic.Width * pic.Height).Any(Function(i) pic.GetPixel(i Mod pic.Width, i \ pic.Width).GetBrightness < 0.5), "the picture shows no icon")
        End Using
    End Sub
End Class
