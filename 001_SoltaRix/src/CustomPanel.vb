''' <summary>
''' A Panel that watches its own scroll window messages and raises OnVScroll or OnHScroll for each
''' one, plus EndScroll when the request code is SB_ENDSCROLL. The events fire before the base panel
''' handles the message.
''' </summary>
Public Class CustomPanel
	Inherits System.Windows.Forms.Panel

	Public Event DrawObjects()
       Public Event EndScroll()
	Public Event OnHScroll()
	Public Event OnVScroll()

	Private Const WM_HSCROLL As Integer = &H114
	Private Const WM_VSCROLL As Integer = &H115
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

       Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
           Select Case m.Msg
               Case WM_VSCROLL
                   RaiseEvent OnVScroll()
                   ' The low 16 bits of wParam carry the scroll request code. For example, wParam
                   ' &H50004 masks to 4 (SB_THUMBPOSITION), so EndScroll is not raised.
                   If (m.WParam.ToInt64() And &HFFFFL) = SB_ENDSCROLL Then
                       RaiseEvent EndScroll()
                   End If
               Case WM_HSCROLL
                   RaiseEvent OnHScroll()
                   If (m.WParam.ToInt64() And &HFFFFL) = SB_ENDSCROLL Then
                       RaiseEvent EndScroll()
                   End If
           End Select
           ' Every message, scroll or not, still reaches the base handler, so the panel keeps its
           ' normal scrolling.
           MyBase.WndProc(m)
       End Sub

   End Class
