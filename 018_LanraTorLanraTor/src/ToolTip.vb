' The designer forms name this type LanraTor.ToolTip (NetezzaBulkWizard), so it stands in namespace
' LanraTor rather than in this part's root namespace.
Namespace Global.LanraTor

    ''' <summary>
    ''' A tooltip whose title is given per control: SetToolTipTitle keeps a title for a control, and
    ''' as a tip pops up ToolTipTitle is set to the title of the tip's control ("" when it has none).
    ''' AutoClose is the time in milliseconds a tip stays shown.
    ''' </summary>
    Public Class ToolTip
        Inherits System.Windows.Forms.ToolTip

        Private m_Titles As New Dictionary(Of Control, String)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property AutoClose() As Integer
            Get
                Return AutoPopDelay
            End Get
            Set(ByVal Value As Integer)
                AutoPopDelay = Value
            End Set
        End Property

        Public Sub SetToolTipTitle(ByVal control As Control, ByVal title As String)
            m_Titles(control) = title
        End Sub

        Private Sub ToolTip_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles Me.Popup
            Dim title As String = ""
            If e.AssociatedControl IsNot Nothing AndAlso m_Titles.ContainsKey(e.AssociatedControl) Then
                title = m_Titles(e.AssociatedControl)
            End If
            Me.ToolTipTitle = title
        End Sub
    End Class

End Namespace
