Imports System.Reflection
Imports System.Windows.Forms

' The personal server's Configuration tab: its "..." button picks the cache folder.
Public Class CacheFolderTests

    <Fact>
    Public Sub CacheFolderButtonFillsThePickedFolder()
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Using form As New CRServer.CRServerForm
            ' In the folder picker the home folder is chosen; OK is pressed there, or on the box an error shows.
            Dim tm As New Timer With {.Interval = 200}
            AddHandler tm.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                        For Each tree As TreeView In f.Controls.OfType(Of TreeView)()
                                            tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Personal")
                                        Next
                                        For Each ok As Button In f.Controls.OfType(Of Button).Where(Function(b) b.Text = "OK")
                                            tm.Stop()
                                            ok.PerformClick()
                                        Next
                                    Next
                                End Sub
            tm.Start()
            GetType(Button).GetMethod("OnClick", flags).Invoke(GetType(CRServer.CRServerForm).GetProperty("btnDir", flags).GetValue(form), {EventArgs.Empty})
            tm.Stop()
            Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\", CType(GetType(CRServer.CRServerForm).GetProperty("txtCachePath", flags).GetValue(form), TextBox).Text)
        End Using
    End Sub
End Class
