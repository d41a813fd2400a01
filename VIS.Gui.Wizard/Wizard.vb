''' <summary>
''' Hosts the WizardPage controls listed in Pages and shows one at a time, with Back, Next (Finish
''' on a finish page) and Cancel buttons along the bottom. Next and Back move through Pages in
''' order; the page being left may reroute the move through PageEventArgs.Page. Finish and Cancel
''' close the form that holds the wizard with DialogResult OK or Cancel.
''' </summary>
Public Class Wizard
    Inherits System.Windows.Forms.UserControl

    Private m_Pages As PageCollection
    Private m_Current As WizardPage
    Private WithEvents pnlButtons As Panel
    Private WithEvents btnBack As Button
    Private WithEvents btnNext As Button
    Private WithEvents btnCancel As Button

    Public Sub New()
        MyBase.New()
        m_Pages = New PageCollection(Me)
        pnlButtons = New Panel
        btnBack = New Button
        btnNext = New Button
        btnCancel = New Button
        pnlButtons.Dock = DockStyle.Bottom
        pnlButtons.Height = 48
        pnlButtons.Name = "pnlButtons"
        btnBack.Name = "btnBack"
        btnBack.Text = "< &Back"
        btnNext.Name = "btnNext"
        btnNext.Text = "&Next >"
        btnCancel.Name = "btnCancel"
        btnCancel.Text = "Cancel"
        For Each b As Button In New Button() {btnBack, btnNext, btnCancel}
            b.Size = New Size(75, 23)
            b.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            b.FlatStyle = FlatStyle.System
            pnlButtons.Controls.Add(b)
        Next
        Me.Controls.Add(pnlButtons)
        LayoutButtons()
        UpdateButtons()
    End Sub

    Public ReadOnly Property Pages() As PageCollection
        Get
            Return m_Pages
        End Get
    End Property

    ''' <summary>
    ''' The first page added becomes the shown page; pages added later stay hidden.
    ''' </summary>
    Friend Sub PageAdded(ByVal page As WizardPage)
        If m_Current Is Nothing Then
            ShowPage(page)
        ElseIf page IsNot m_Current Then
            page.Visible = False
        End If
        UpdateButtons()
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        If TypeOf e.Control Is WizardPage AndAlso m_Current IsNot Nothing AndAlso e.Control IsNot m_Current Then
            e.Control.Visible = False
        End If
        ' The button strip docks first, so pages that fill the wizard stop above it.
        If e.Control IsNot pnlButtons Then pnlButtons.SendToBack()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutButtons()
    End Sub

    Private Sub LayoutButtons()
        If pnlButtons Is Nothing Then Exit Sub
        Dim top As Integer = (pnlButtons.Height - btnNext.Height) \ 2
        btnCancel.Location = New Point(pnlButtons.ClientSize.Width - btnCancel.Width - 12, top)
        btnNext.Location = New Point(btnCancel.Left - btnNext.Width - 12, top)
        btnBack.Location = New Point(btnNext.Left - btnBack.Width, top)
    End Sub

    Private Sub ShowPage(ByVal page As WizardPage)
        Dim old As WizardPage = m_Current
        m_Current = page
        page.Visible = True
        page.BringToFront()
        If old IsNot Nothing AndAlso old IsNot page Then old.Visible = False
        UpdateButtons()
    End Sub

    Private Sub UpdateButtons()
        Dim index As Integer = -1
        If m_Current IsNot Nothing Then index = m_Pages.IndexOf(m_Current)
        btnBack.Enabled = index > 0
        btnNext.Enabled = m_Current IsNot Nothing AndAlso (m_Current.IsFinishPage OrElse index < m_Pages.Count - 1)
        If m_Current IsNot Nothing AndAlso m_Current.IsFinishPage Then
            btnNext.Text = "&Finish"
        Else
            btnNext.Text = "&Next >"
        End If
    End Sub

    ''' <summary>
    ''' Leaves the shown page forwards. The page's CloseFromNext handler sees the next page in order
    ''' (Nothing on a finish page) and may change it; the page it leaves in e.Page is shown and gets
    ''' ShowFromNext. A finish page whose handler leaves e.Page Nothing closes the form with OK.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        If m_Current Is Nothing Then Exit Sub
        Dim leaving As WizardPage = m_Current
        Dim index As Integer = m_Pages.IndexOf(leaving)
        Dim nextPage As WizardPage = Nothing
        If Not leaving.IsFinishPage AndAlso index + 1 < m_Pages.Count Then nextPage = m_Pages(index + 1)
        Dim args As New PageEventArgs(nextPage)
        leaving.OnCloseFromNext(args)
        If args.Page Is Nothing Then
            If leaving.IsFinishPage Then CloseForm(DialogResult.OK)
            Exit Sub
        End If
        If args.Page Is leaving Then Exit Sub
        ShowPage(args.Page)
        args.Page.OnShowFromNext()
    End Sub

    ''' <summary>
    ''' Leaves the shown page backwards, to the previous page in order unless the page's
    ''' CloseFromBack handler names another in e.Page.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        If m_Current Is Nothing Then Exit Sub
        Dim leaving As WizardPage = m_Current
        Dim index As Integer = m_Pages.IndexOf(leaving)
        Dim args As New PageEventArgs(If(index > 0, m_Pages(index - 1), Nothing))
        leaving.OnCloseFromBack(args)
        If args.Page Is Nothing OrElse args.Page Is leaving Then Exit Sub
        ShowPage(args.Page)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        CloseForm(DialogResult.Cancel)
    End Sub

    Private Sub CloseForm(ByVal result As DialogResult)
        Dim f As Form = Me.FindForm()
        If f Is Nothing Then Exit Sub
        f.DialogResult = result
        f.Close()
    End Sub
End Class
