Namespace AldaZo
    ''' <summary>
    ''' The Retail Link reports that one Retail Link step requests. The list starts as the step's
    ''' RetailLinkReports; OK writes the edited list back to the step and marks the design changed,
    ''' Cancel leaves the step as it was.
    ''' </summary>
    Public Class RetailLinkMain
        Inherits System.Windows.Forms.Form

        Private m_WRL As WRLCRObjectIcon
        Private m_Connection As PelreTo.PririRia.SmartConnection
        Private m_WaitTime As Integer
        Private m_Status As Boolean = False

        Public Sub New(ByRef WRL As WRLCRObjectIcon, ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New()
            InitializeComponent()
            m_WRL = WRL
            m_Connection = Conn
            m_WaitTime = WaitTime
            lblHeader.Text = "Reports requested by " & WRL.Name & " (" & WRL.Alias & ")"
            If Not WRL.RetailLinkReports Is Nothing Then
                For Each r As String In WRL.RetailLinkReports
                    lstReports.Items.Add(r)
                Next
            End If
        End Sub

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        ''' <summary>
        ''' Called by the property editor after the dialog closes; drops the step and the
        ''' connection so the form holds nothing of the design.
        ''' </summary>
        Public Sub CleanUp()
            m_WRL = Nothing
            m_Connection = Nothing
            Me.Dispose()
        End Sub

        ''' <summary>
        ''' A blank name or one already listed (in any case) is refused.
        ''' </summary>
        Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
            Dim r As String = txtReport.Text.Trim
            If r = "" Then
                MsgBox("Please enter a report name", MsgBoxStyle.Information, "Retail Link")
                Exit Sub
            End If
            For Each s As String In lstReports.Items
                If String.Compare(s, r, True) = 0 Then
                    MsgBox("The report " & r & " is already in the list", MsgBoxStyle.Information, "Retail Link")
                    Exit Sub
                End If
            Next
            lstReports.Items.Add(r)
            txtReport.Text = ""
            txtReport.Focus()
        End Sub

        Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
            If lstReports.SelectedIndex >= 0 Then lstReports.Items.RemoveAt(lstReports.SelectedIndex)
        End Sub

        Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Dim reports(lstReports.Items.Count - 1) As String
            lstReports.Items.CopyTo(reports, 0)
            m_WRL.RetailLinkReports = reports
            m_Status = True
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            m_Status = False
            Me.Close()
        End Sub

    End Class
End Namespace
