Imports LanraTor.LanraTor
Imports System.Windows.Forms

Public Class ParameterOrderTests
    <Fact>
    Public Sub ParametersMoveUpAndDownWithinTheList()
        Dim ps As New CRParametersCollection
        ps.Add(New CRParameter("A", "1"))
        ps.Add(New CRParameter("B", "2"))
        ps.MoveUp("B")
        Assert.Equal("B", ps(0).pName)
        ps.MoveUp("B")
        ps.MoveDown("A")
        ps.MoveDown("Missing")
        Assert.Equal("B", ps(0).pName)
        Assert.Equal("A", ps(1).pName)
        ps.MoveDown("B")
        Assert.Equal("A", ps(0).pName)
    End Sub

    <Fact>
    Public Sub AddingToAnUnreadableFileKeepsIt()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Params_" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            ' A parameter file cut short, as an interrupted write leaves it.
            File.WriteAllText(path, "<?xml version=""1.0""?><CRParametersCollection><CRParameter><pName>A</pName>")
            Assert.False(New CRParameterFunctions(path, 30).AddParameter("B", "2"))
            Assert.Contains("<pName>A</pName>", File.ReadAllText(path))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ToolTipShowsTheTitleOfItsControl()
        Using f As New Form, tip As New LanraTor.ToolTip
            Dim titled As New Label, plain As New Label
            f.Controls.Add(titled)
            f.Controls.Add(plain)
            tip.SetToolTip(titled, "text")
            tip.SetToolTipTitle(titled, "Title")
            tip.SetToolTip(plain, "text")
            f.Show()
            tip.Show("text", titled)
            Assert.Equal("Title", tip.ToolTipTitle)
            tip.Show("text", plain)
            Assert.Equal("", tip.ToolTipTitle)
        End Using
    End Sub
End Class
