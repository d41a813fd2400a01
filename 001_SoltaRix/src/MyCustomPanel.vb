' Turns the panel's horizontal and vertical scroll messages into .NET events and lets callers
' scroll it from code. Each scroll message raises OnVScroll or OnHScroll, plus EndScroll when the
' scroll ends, before the base class handles it. ScrollToTop and ScrollToLeft send the same
' messages to the panel's own handle, so they raise these events too.
Option Strict On
Option Explicit On 

Partial Public Class MyCustomPanel

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#Region " Methods to send notifications "
    Public Event OnVScroll()
    Public Event OnHScroll()
    Public Event EndScroll()

#End Region


    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_HSCROLL As Integer = &H114
        Const WM_VSCROLL As Integer = &H115

        Select Case m.Msg
            Case WM_VSCROLL
                RaiseEvent OnVScroll()
                ' The scroll request code is in the low 16 bits of wParam. Masking with &HFFFF
                ' isolates it, so a value of 8 (SB_ENDSCROLL) marks the end of a scroll.
                If (m.WParam.ToInt64() And &HFFFFL) = SB_ENDSCROLL Then RaiseEvent EndScroll()
            Case WM_HSCROLL
                RaiseEvent OnHScroll()
                If (m.WParam.ToInt64() And &HFFFFL) = SB_ENDSCROLL Then RaiseEvent EndScroll()
        End Select
        ' Any exception from the default handling is discarded, so it does not propagate out of
        ' the message loop.
        Try
            MyBase.WndProc(m)
        Catch ex As Exception
        End Try

    End Sub
#Region " API related Methods to set scroll bars "
    Private Const SB_LINEUP As Integer = 0
    Private Const SB_LINELEFT As Integer = 0
    Private Const SB_LINEDOWN As Integer = 1
    Private Const SB_LINERIGHT As Integer = 1
    Private Const SB_PAGEUP As Integer = 2
    Private Const SB_PAGELEFT As Integer = 2
    Private Const SB_PAGEDOWN As Integer = 3
    Private Const SB_PAGERIGHT As Integer = 3
    Private Const SB_THUMBPOSITION As Integer = 4
    Private Const SB_THUMBTRACK As Integer = 5
    Private Const SB_TOP As Integer = 6
    Private Const SB_LEFT As Integer = 6
    Private Const SB_BOTTOM As Integer = 7
    Private Const SB_RIGHT As Integer = 7
    Private Const SB_ENDSCROLL As Integer = 8
    Private Const WM_HSCROLL As Integer = &H114
    Private Const WM_VSCROLL As Integer = &H115


    Private Declare Function SendMessageAPI Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Sub ScrollToTop()
        SendMessageAPI((Me.Handle.ToInt32), WM_VSCROLL, SB_TOP, 0)

    End Sub

    Public Sub ScrollToLeft()
        ' SB_TOP and SB_LEFT share the value 6, so this horizontal request moves the thumb to the
        ' left end.
        SendMessageAPI((Me.Handle.ToInt32), WM_HSCROLL, SB_TOP, 0)

    End Sub
#End Region

End Class
