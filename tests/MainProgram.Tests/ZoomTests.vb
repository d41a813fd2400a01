Imports SoltaRix
Imports Infragistics.Win.UltraWinToolbars

''' <summary>The designer's zoom button switches the icons between the large and the small pictures.</summary>
<Collection("Program")>
Public Class ZoomTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    <Fact>
    Public Sub Zoom_ChangesIconSize()
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim icon = Drop(NewDesign(main), "Text")
            Dim before As Drawing.Size = icon.CRObjectLabel.Size
            Dim zoom As StateButtonTool = CType(Field(main, "UltraToolbarsManager1"), UltraToolbarsManager).Tools("tbZoom")
            zoom.Checked = Not zoom.Checked
            ClickTool(main, "tbZoom")
            Assert.NotEqual(before, icon.CRObjectLabel.Size)
        End Using
        Assert.Equal("", Stalled)
    End Sub
End Class
