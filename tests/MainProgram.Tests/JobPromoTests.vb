Imports System.Reflection
Imports SoltaRix
Imports XDoc.AldaZo

''' <summary>Server › Job Promotion: a job of the server on 127.0.0.1 copied to a second server, on 127.0.0.2, which compiles it.</summary>
<Collection("Program")>
Public Class JobPromoTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    ''' <summary>Clicks a label that serves as a button.</summary>
    Private Shared Sub Press(ByVal form As Form, ByVal name As String)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Find(Of Label)(form, name), {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub JobPromotion_CopiesAJobToASecondServerWhichCompilesIt()
        Dim importFile As New LanraTor.LanraTor.CRImportFunctions(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CRImports.xml"), 3)
        If Not File.Exists(importFile.Filename) Then importFile.CreateNew()
        Dim port2 As Integer
        Dim second As PelreTo.PririRia.SmartListener = ServerFixture.StartServer("127.0.0.2", port2)
        ' A new name each run: the second server's domain would keep an earlier run's job, and the promotion ask to overwrite it.
        Dim name As String = "Promo" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim promoted As New LanraTor.LanraTor.CRJobWorld(name, "\", "SharedDomain", AppPath())
        Dim noDestination As String = ""
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            Dim t As TextCRObjectIcon = Drop(NewDesign(main), "Text")
            t.PathAndFilename = Path.Combine(S.RootDir, "promo.csv")
            t.ColumnLayout = New CRFs.CRStructure.CRFileStructure
            t.ColumnLayout.Add("Name", "Name", False, "String", 20, 0, "")
            SaveDesign(main, ServerFixture.Domain, name)

            WhenShown(Of JobPromo)(
                Sub(f)
                    WhenShown(Of XDoc.Logon)(Sub(l)
                                                 Find(Of TextBox)(l, "txtServer").Text = "127.0.0.2"
                                                 Find(Of NumericUpDown)(l, "nudPort").Value = port2
                                                 Find(Of TextBox)(l, "txtUsername").Text = "administrator"
                                                 Find(Of TextBox)(l, "txtPassword").Text = "manager"
                                                 Find(Of Button)(l, "btnOK").PerformClick()
                                             End Sub)
                    Press(f, "btnRightConnect")
                    WhenShown(Of JobPromo)(
                        Sub(f2)
                            Find(Of ComboBox)(f2, "cboAppDomainsLeft").SelectedItem = ServerFixture.Domain
                            Dim leftTree = Find(Of LanraTor.CRMultiSelectTreeView)(f2, "LeftTree")
                            leftTree.SelectedNodes.Add(leftTree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = name))
                            Try
                                Press(f2, "btnMoveRight") ' no destination yet: the form asks for one
                            Catch ex As TargetInvocationException
                                noDestination = ex.InnerException.Message
                            End Try
                            Dim rightTree = Find(Of LanraTor.CRMultiSelectTreeView)(f2, "RightTree")
                            rightTree.SelectedNodes.Add(rightTree.Nodes(0))
                            Press(f2, "btnMoveRight")
                            f2.Close()
                        End Sub, Function(f2) Find(Of TreeView)(f2, "RightTree").Nodes.Count > 0)
                End Sub, Function(f) Find(Of TreeView)(f, "LeftTree").Nodes.Count > 0)
            ClickTool(main, "JobPromo")
            answers.Stop()
        End Using
        ServerFixture.CloseServer(second)
        Assert.Equal("", noDestination)
        Assert.Equal("", Stalled)
        Dim compiled As Boolean = File.Exists(promoted.JobPath)
        File.Delete(promoted.JobDesignFile)
        If Directory.Exists(promoted.ExePathOnly) Then Directory.Delete(promoted.ExePathOnly, True)
        Assert.True(compiled, "the job was not compiled on the second server")
    End Sub
End Class
