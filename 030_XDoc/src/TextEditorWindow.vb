Imports PelreTo.wscom

Public Class TextEditorWindow

    ''' <summary>
    ''' Records whether the window was closed through OK; Load resets it, each button sets it just
    ''' before closing, and Status reports it.
    ''' </summary>
    Private m_Status As Boolean

    Private Sub TextEditorWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False

        Dim W As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim H As Integer = Screen.PrimaryScreen.Bounds.Height

        ' On a 1920x1080 screen this gives 1344x756, with Left 288 and Top 81 (a quarter of the
        ' spare height, so the window sits above centre).
        Me.Width = W * 0.7           ' set the window width to be 70% of the screen.
        Me.Height = H * 0.7          ' set the window height to be 70% of the screen.
        Me.Left = (W - Me.Width) / 2     ' position the window
        Me.Top = (H - Me.Height) / 4     ' position the window
    End Sub

    Property IsReadOnly() As Boolean
        Get
            ' Read-only mode is stored only as the OK button's visibility, so this reads back
            ' whatever the setter last chose.
            Return Not btnOK.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                btnOK.Visible = False       ' Make the OK button not visible
                btnCancel.Text = "Close"    ' rename the cancel button to "Close"
            Else
                btnOK.Visible = True
                btnCancel.Text = "Cancel"
            End If
        End Set
    End Property

    Property EditorText() As String
        Get
            Return cw.Text
        End Get
        Set(ByVal value As String)
            cw.Text = value
        End Set
    End Property

    Property WindowTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ReadOnly Property Status() As String
        Get
            ' Callers get the text "True" or "False" rather than a Boolean.
            Return CStr(m_Status)
        End Get
    End Property

    Sub SetFontToCourier(ByVal fontSize As Single)
        ' If the font cannot be created, the exception is discarded and the editor keeps its
        ' current font.
        Try
            Me.cw.Font = New Font("Courier New", fontSize, FontStyle.Regular, GraphicsUnit.Point)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub
End Class
