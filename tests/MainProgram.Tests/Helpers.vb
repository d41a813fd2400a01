Imports System.Reflection
Imports System.Net
Imports System.Threading
Imports System.Drawing
Imports PelreTo.PririRia
Imports SoltaRix

Friend Module Helpers

    ''' <summary>The windows WhenShown had to close because the program stalled (cleared by LogOn).</summary>
    Friend Stalled As String = ""

    ''' <summary>
    ''' Runs action on the first shown form of type T, from inside that form's modal loop, once ready
    ''' holds and no other window (a message box, even one not shown yet, a send-and-wait window)
    ''' is open over it: a form closed under another modal window stays open under Mono. The program waits on the server
    ''' without a limit here, so a second timer (a timer does not tick while its own handler runs)
    ''' closes the topmost window, one each tick, from 60 seconds after the start or the action until
    ''' the form is gone: its ShowDialog returns and the test fails instead of hanging.
    ''' </summary>
    Friend Sub WhenShown(Of T As Form)(ByVal action As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing)
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 200}
        Dim dog As New System.Windows.Forms.Timer With {.Interval = 500}
        Dim till As Date = Now.AddSeconds(60)
        Dim acted As Boolean
        Dim shown As Func(Of Form()) = Function() OpenFormsNow().Where(Function(f) f.Visible).ToArray
        AddHandler tm.Tick, Sub()
                                Dim open As Form() = shown()
                                If OpenFormsNow().Any(Function(b) b.GetType.Name = "MessageBoxForm") Then Return
                                If open.Length > 0 AndAlso TypeOf open.Last Is T AndAlso (ready Is Nothing OrElse ready(CType(open.Last, T))) Then
                                    tm.Stop()
                                    acted = True
                                    till = Now.AddSeconds(60)
                                    action(CType(open.Last, T))
                                End If
                            End Sub
        AddHandler dog.Tick, Sub()
                                 Dim open As Form() = shown()
                                 Dim isOpen As Boolean = open.Any(Function(f) TypeOf f Is T)
                                 If (acted OrElse Now > till) AndAlso Not isOpen Then
                                     tm.Stop()
                                     dog.Stop()
                                 ElseIf Now > till Then
                                     Stalled &= open.Last.GetType.Name & " "
                                     open.Last.Close()
                                 End If
                             End Sub
        tm.Start()
        dog.Start()
    End Sub

    ''' <summary>Answers each message box the program shows (it may show one from the connection's thread).</summary>
    Friend Function WhenShownMessageBox() As System.Windows.Forms.Timer
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In OpenFormsNow()
                                    If f.GetType.Name = "MessageBoxForm" AndAlso f.Visible Then f.BeginInvoke(New MethodInvoker(Sub() Answer(f)))
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>
    ''' The open forms as they stand; a box the program shows from the connection's thread changes
    ''' the list while it is read, and then it is read again (an empty list would tell the watchdog
    ''' that the form is gone).
    ''' </summary>
    Private Function OpenFormsNow() As Form()
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).ToArray
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    ''' <summary>Answers Yes or OK where the box offers it, else closes it.</summary>
    Private Sub Answer(ByVal box As Form)
        For Each b As Button In box.Controls.OfType(Of Button)()
            If b.Text.Replace("&", "") = "Yes" OrElse b.Text.Replace("&", "") = "OK" Then
                b.PerformClick()
                Return
            End If
        Next
        box.Close()
    End Sub

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Friend Function Field(ByVal obj As Object, ByVal name As String) As Object
        Const all As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim fi As FieldInfo = obj.GetType.GetField(name, all)
        If fi IsNot Nothing Then Return fi.GetValue(obj)
        Return obj.GetType.GetProperty(name, all).GetValue(obj, Nothing) ' WithEvents members are properties
    End Function

    ''' <summary>Calls a form's own (private) handler or method, as its control or menu would.</summary>
    Friend Function CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    ''' <summary>Drops text on a tree node as a drag from another control ends there.</summary>
    Friend Sub DropOn(ByVal form As Form, ByVal handler As String, ByVal tree As TreeView, ByVal node As TreeNode, ByVal text As String)
        Dim p As Point = tree.PointToScreen(New Point(node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height \ 2))
        CallPrivate(form, handler, tree, New DragEventArgs(New DataObject(DataFormats.Text, text), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
    End Sub

    ''' <summary>The program's folder as ReConnect names it: ends in a backslash.</summary>
    Friend Function AppPath() As String
        Dim sAppPath As String = AppDomain.CurrentDomain.BaseDirectory
        If sAppPath.Chars(sAppPath.Length - 1) <> "\" Then sAppPath &= "\"
        Return sAppPath
    End Function

    ''' <summary>
    ''' Pumps messages until the condition holds or 60 seconds pass (the server waits up to about 31
    ''' seconds for a settings file it has not written yet).
    ''' </summary>
    Friend Function WaitUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim till As Date = Now.AddSeconds(60)
        While Now < till
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(50)
        End While
        Return False
    End Function

    ''' <summary>
    ''' The part of MainForm.ReConnect that runs after the licence check (MainForm.Reconnect.vb,
    ''' from the Logon dialog on): the dialog is filled and confirmed from a timer, its values go into
    ''' Globals and CRCurrentConnection.xml, and MyConnection connects with MainForm's DataReceived
    ''' handler.
    ''' </summary>
    Friend Sub LogOn(ByVal main As MainForm, ByVal port As Integer, ByVal user As String, ByVal pwd As String)
        Dim sAppPath As String = AppPath()
        Stalled = ""
        WhenShown(Of XDoc.Logon)(Sub(f)
                                     Find(Of TextBox)(f, "txtServer").Text = "127.0.0.1"
                                     Find(Of NumericUpDown)(f, "nudPort").Value = port
                                     Find(Of TextBox)(f, "txtUsername").Text = user
                                     Find(Of TextBox)(f, "txtPassword").Text = pwd
                                     Find(Of Button)(f, "btnOK").PerformClick()
                                 End Sub)
        Dim fLoginForm As New XDoc.Logon(ServerIPAddress, CurrentUsername, ServerPort, ServerWaitTime)
        fLoginForm.ShowDialog()
        Assert.True(fLoginForm.ReturnValue, "no logon; open windows: " & String.Join(", ", OpenFormsNow().Select(Function(f) f.GetType.Name & " " & f.Text)))
        ServerIPAddress = fLoginForm.ServerAddress
        ServerPort = fLoginForm.Port
        CurrentUsername = fLoginForm.Username
        CurrentPassword = fLoginForm.Password
        ServerWaitTime = fLoginForm.ServerTimeout

        Dim fCurrConnection As New CRCurrentConnection
        fCurrConnection.Hostname = ServerIPAddress
        fCurrConnection.Port = ServerPort
        fCurrConnection.Username = CurrentUsername
        fCurrConnection.DecryptedPassword = CurrentPassword
        fCurrConnection.ServerWaitTime = ServerWaitTime
        fCurrConnection.EncryptPassword()
        fCurrConnection.SaveConnectionData(sAppPath & "CRCurrentConnection.xml")

        ValidConnection = False
        ClientDNSName = UCase(Dns.GetHostName)
        ClientIPAddress = "127.0.0.1"

        MyConnection = New SmartConnection
        MyConnection.Synchronize(Nothing)
        Dim handler As MethodInfo = GetType(MainForm).GetMethod("MyConnection_DataReceived", BindingFlags.Instance Or BindingFlags.NonPublic)
        AddHandler MyConnection.DataReceived, CType([Delegate].CreateDelegate(GetType(SmartConnection.DataReceivedEventHandler), main, handler), SmartConnection.DataReceivedEventHandler)
        MyConnection.ConnectTo(ServerIPAddress, CType(ServerPort, Integer))
        Assert.True(MyConnection.ConnectionValid, "no server on 127.0.0.1:" & port)
    End Sub

    ''' <summary>Clicks a menu tool of MainForm as the toolbar does: through its ToolClick handler.</summary>
    Friend Sub ClickTool(ByVal main As MainForm, ByVal key As String)
        Dim manager As Object = Field(main, "UltraToolbarsManager1")
        Dim handler As MethodInfo = GetType(MainForm).GetMethod("UltraToolbarsManager1_ToolClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        handler.Invoke(main, New Object() {manager, New Infragistics.Win.UltraWinToolbars.ToolClickEventArgs(manager.Tools.Item(key))})
    End Sub

    ''' <summary>The code editor's metadata load that the last main window started has ended.</summary>
    Private MetadataLoaded As Boolean = True

    ''' <summary>
    ''' Shows the main window (designers are its MDI children and load only when it is shown) and
    ''' stops the startup timer of its Load, whose ReConnect would run the licence check: the test
    ''' logs on with the steps after the check (LogOn). Each main window loads the code editor's
    ''' metadata from MetaData on a thread of its own (its metadataTimer, into Globals.corlib); two
    ''' windows of one test process loading at once open the same files, and one shows a sharing
    ''' violation. So a window is shown once the load of the one before has ended.
    ''' </summary>
    Friend Sub ShowMain(ByVal main As MainForm)
        WaitUntil(Function() MetadataLoaded)
        Dim before As VISEditor.PrideTec.CRCorLibMethods = corlib
        main.Show()
        CType(Field(main, "StartupLogonTimer"), System.Windows.Forms.Timer).Enabled = False
        MetadataLoaded = False
        WaitUntil(Function() corlib IsNot before)
        AddHandler corlib.LoadMessage, Sub(sender, msg) If msg = "Done" Then MetadataLoaded = True
    End Sub

    ''' <summary>
    ''' Fills the server's open/save dialog: the domain, its Jobs folder, the design name. The first
    ''' domain is selected before the wanted one: the dialog opens on the last domain used but with
    ''' the first domain's folder (XDoc ServerFileOpenSave.ProcessAppDomainList), and a change of
    ''' selection sets the folder right. Each pick waits for the folder list it asks for.
    ''' </summary>
    Friend Sub ChooseOnServer(ByVal domain As String, ByVal name As String)
        Dim picks As Queue(Of Integer) = Nothing
        WhenShown(Of XDoc.AldaZo.ServerFileOpenSave)(
            Sub(f)
                Dim tree = Find(Of TreeView)(f, "TreeView1")
                tree.SelectedNode = tree.Nodes(0)
                Find(Of TextBox)(f, "txtDesignName").Text = name
                Find(Of Button)(f, "btnOK").PerformClick()
            End Sub,
            Function(f)
                Dim domains = Find(Of ComboBox)(f, "cboAppDomain")
                If f.Cursor IsNot Cursors.Default OrElse domains.Items.Count = 0 Then Return False
                If picks Is Nothing Then picks = New Queue(Of Integer)({0, domains.FindStringExact(domain)})
                While picks.Count > 0
                    Dim d As Integer = picks.Dequeue()
                    If domains.SelectedIndex <> d Then
                        domains.SelectedIndex = d
                        Return False
                    End If
                End While
                Return True
            End Function)
    End Sub

    ''' <summary>File › New: the new design's window.</summary>
    Friend Function NewDesign(ByVal main As MainForm) As XFormDoc
        ClickTool(main, "FileNew")
        Return main.MdiChildren.OfType(Of XFormDoc).Single
    End Function

    ''' <summary>
    ''' Drops a toolbox item on the canvas as the toolbox's drag does (at a point of the canvas, in
    ''' screen coordinates); returns the new icon.
    ''' </summary>
    Friend Function Drop(ByVal doc As XFormDoc, ByVal kind As String) As XDoc.AldaZo.CRObjectIcon
        Dim p As Point = doc.WorkArea.PointToScreen(New Point(40 + 150 * doc.xDoc.CRObjectArray.Count, 40))
        CallPrivate(doc, "WorkArea_DragDrop", doc.WorkArea, New DragEventArgs(New DataObject(DataFormats.Text, kind), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy))
        Return doc.xDoc.CRObjectArray.Cast(Of XDoc.AldaZo.CRObjectIcon).Last
    End Function

    ''' <summary>File › Save to the domain's Jobs folder; waits for the server's reply.</summary>
    Friend Sub SaveDesign(ByVal main As MainForm, ByVal domain As String, ByVal name As String)
        ChooseOnServer(domain, name)
        ClickTool(main, "FileSave")
        Assert.True(WaitUntil(Function() Field(main, "m_SendAndWait") Is Nothing), "no reply to the save")
    End Sub

    ''' <summary>Logs on as the server's default administrator and waits for the sign-on.</summary>
    Friend Sub LogOnAdmin(ByVal main As MainForm, ByVal port As Integer)
        LogOn(main, port, "administrator", "manager")
        Assert.Equal(MainForm.SignonStates.OK, SignOnState(main))
    End Sub

    ''' <summary>Pumps messages until MainForm's sign-on state leaves Checking (or the wait ends).</summary>
    Friend Function SignOnState(ByVal main As MainForm) As MainForm.SignonStates
        WaitUntil(Function() CType(Field(main, "m_SignOnState"), MainForm.SignonStates) <> MainForm.SignonStates.Checking)
        Return CType(Field(main, "m_SignOnState"), MainForm.SignonStates)
    End Function
End Module
