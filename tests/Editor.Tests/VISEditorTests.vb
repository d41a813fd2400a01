Imports VISEditor
Imports VISEditor.PrideTec
Imports VISEditor.ValteTia

Public Class VISEditorTests

    Private Const Metadata As String =
        "<?xml version=""1.0""?>" & vbCrLf &
        "<ArrayOfMethod>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Widget"" Name="".ctor"" CanonicalName=""Shop.Widget"" ShortName=""Widget"" IsConstructor=""true"" ReturnType=""Shop.Widget""><TriggerIcon>0</TriggerIcon></Method>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Widget"" Name=""Paint"" CanonicalName=""Shop.Widget.Paint"" ShortName=""Widget.Paint"" ReturnType=""System.Void""><TriggerIcon>1</TriggerIcon></Method>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Widget"" Name=""Price"" CanonicalName=""Shop.Widget.Price"" ShortName=""Widget.Price"" ReturnType=""System.Decimal""><TriggerIcon>2</TriggerIcon></Method>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Gadget"" Name=""Spin"" CanonicalName=""Shop.Gadget.Spin"" ShortName=""Gadget.Spin"" ReturnType=""System.Void""><TriggerIcon>1</TriggerIcon></Method>" & vbCrLf &
        "</ArrayOfMethod>"

    <Fact>
    Public Sub PeriodAfterTypeListsItsMembersFromMetadata()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "EditorTests" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            File.WriteAllText(Path.Combine(dir, "Shop.xml"), Metadata)
            Dim corlib As New CRCorLibMethods(dir, False)
            corlib.ReadFile(Path.Combine(dir, "Shop.xml"))

            Using f As New Form, ed As New VISEditorControl
                f.Controls.Add(ed)
                f.Show()
                ed.SetCorlib(corlib)
                Dim ta As VIS.CodingWindow.TextArea = ed.ActiveTextAreaControl.TextArea

                Type(ta, "x = Widget.")

                Dim shown As New List(Of String)
                For Each item As PopUpTypesList.TriggerListItem In CType(ed.SyntaxPopupList.ListBox, ListBox).Items
                    shown.Add(item.Display)
                Next
                ' The constructor entry is left out of the list.
                shown.Sort()
                Assert.Equal(New String() {"Paint", "Price"}, shown.ToArray)
                Assert.Equal("x = Widget.", ed.Text)
                ed.SyntaxPopupList.HideList()
            End Using
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ReadOnlyEditorIgnoresTyping()
        Using f As New Form, ed As New VISEditorControl
            f.Controls.Add(ed)
            f.Show()
            ed.Text = "Dim a"
            ed.Editable = False
            Dim ta As VIS.CodingWindow.TextArea = ed.ActiveTextAreaControl.TextArea
            Type(ta, "b")
            Press(ta, Keys.Back, ControlChars.Back)
            Assert.Equal("Dim a", ed.Text)
        End Using
    End Sub

End Class
