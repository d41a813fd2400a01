Imports VISEditor
Imports VISEditor.PrideTec
Imports VISEditor.ValteTia

Public Class VISEditorTests

    <Fact>
    Public Sub PeriodAfterTypeListsItsMembersFromMetadata()
        WithMetadata(
            Sub(corlib)
                Using f As New Form, ed As New VISEditorControl
                    f.Controls.Add(ed)
                    f.Show()
                    ed.SetCorlib(corlib)
                    Dim ta As VIS.CodingWindow.TextArea = ed.ActiveTextAreaControl.TextArea

                    Type(ta, "x = Widget.")

                    ' The constructor entry is left out of the list.
                    Assert.Equal(New String() {"Paint", "Price"}, Shown(ed.SyntaxPopupList.ListBox))
                    Assert.Equal("x = Widget.", ed.Text)
                    ed.SyntaxPopupList.HideList()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ParseWhileAnAssemblyLoadsKeepsOneSetOfCodeVariables()
        Dim corlib As New CRCorLibMethods(Path.GetTempPath, False)
        corlib.Initialize("mscorlib")
        corlib.ParseVBCodeBlockNonThreaded("Dim sb As StringBuilder", vbLf, Method.VISTYPE_CODEVAR)
        Dim once As Integer = corlib.GetTypesListFull("sb").Count
        Dim counts As New List(Of Integer)
        Dim load As New Threading.Thread(Sub() corlib.Initialize("System.Xml"))
        load.Start()
        While load.IsAlive
            corlib.ParseVBCodeBlockNonThreaded("Dim sb As StringBuilder", vbLf, Method.VISTYPE_CODEVAR)
            counts.Add(corlib.GetTypesListFull("sb").Count)
        End While
        Assert.True(once > 0)
        Assert.All(counts, Sub(c) Assert.Equal(once, c))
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

    <Fact>
    Public Sub ReadOnlyEditorIgnoresTypingWithPopupListsOff()
        Using f As New Form, ed As New VISEditorControl
            f.Controls.Add(ed)
            f.Show()
            ed.Text = "Dim a"
            ed.PopupListsEnabled = False
            ed.Editable = False
            Type(ed.ActiveTextAreaControl.TextArea, "b")
            Assert.Equal("Dim a", ed.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PrettyCodeKeepsMembersAtClassDepthAfterReturnAndEndSub()
        Dim pc As New CylaVo
        pc.TextIn = String.Join(vbLf, "Public Class A", "Public Enum E", "Red", "End Enum",
                                "Public Sub One()", "If x Then", "Return", "End If", "End Sub",
                                "Public Sub Two()", "End Sub", "End Class")
        pc.PrettyCode()
        Dim expected As String = String.Join(vbLf, "Public Class A", vbTab & "Public Enum E",
                                             vbTab & vbTab & "Red", vbTab & "End Enum",
                                             vbTab & "Public Sub One()", vbTab & vbTab & "If x Then",
                                             vbTab & vbTab & vbTab & "Return", vbTab & vbTab & "End If",
                                             vbTab & "End Sub", vbTab & "Public Sub Two()",
                                             vbTab & "End Sub", "End Class") & vbLf
        Assert.Equal(expected, pc.TextOut.ToString)
    End Sub

    ' An If with its action after Then opens no block; one with only a comment there does.
    <Fact>
    Public Sub PrettyCodeKeepsDepthAfterASingleLineIf()
        Dim pc As New CylaVo
        pc.TextIn = String.Join(vbLf, "Public Sub One()", "If x Then y = 1", "If z Then ' note", "y = 2", "End If", "End Sub")
        pc.PrettyCode()
        Dim t As String = vbTab
        Assert.Equal(String.Join(vbLf, "Public Sub One()", t & "If x Then y = 1", t & "If z Then ' note",
                                 t & t & "y = 2", t & "End If", "End Sub") & vbLf, pc.TextOut.ToString)
    End Sub

End Class
