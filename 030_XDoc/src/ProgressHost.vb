Option Strict On
Option Explicit On 
Partial Public Class ProgressHost

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Properties"

    Public Property LabelText() As String
        Get
            Return lblStatusText.Text

        End Get
        Set(ByVal Value As String)
            lblStatusText.Text = Value

        End Set

    End Property

    'This is the percent complete and is set as so.. for now
    ' the property value should be between 0 and 100
    Public Property PercentValue() As Integer
        Get
            Return ProgressBar.Value

        End Get
        'Prevent setting the value to anything greater than 100 %
        Set(ByVal Value As Integer)
            ' ProgressBar keeps its default 0 to 100 range and throws outside it, so 150 becomes
            ' 100 and -5 becomes 0.
            If Value > 100 Then Value = 100
            If Value < 0 Then Value = 0
            ProgressBar.Value = Value

        End Set

    End Property
    ''' <summary>
    ''' Set by the Cancel button and by closing the window, so a caller polling IsCancelled also
    ''' stops when the user closes the dialog.
    ''' </summary>
    Private CancelFlag As Boolean
    Public ReadOnly Property IsCancelled() As Boolean
        Get
            Return CancelFlag

        End Get

    End Property
    Public Sub CloseWindow()
        Close()
    End Sub
#End Region
    ' evt handler for the sole button on the form
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CancelFlag = True

    End Sub

    Private Sub ProgressHost_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load resets the flag, so a value set before the form is shown is discarded.
        CancelFlag = False
    End Sub

    Private Sub ProgressHost_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        CancelFlag = True
    End Sub

End Class
