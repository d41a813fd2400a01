Imports System.Reflection

''' <summary>
''' Presses keys on a control the way Windows Forms delivers them (KeyDown, then KeyPress
''' unless suppressed, then KeyUp), for tests that run without a keyboard.
''' </summary>
Friend Module KeyPresser

    Private Sub Invoke(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {e})
    End Sub

    Friend Sub Press(ByVal c As Control, ByVal key As Keys, Optional ByVal ch As Char = Nothing)
        Dim down As New KeyEventArgs(key)
        Invoke(c, "OnKeyDown", down)
        If ch <> Nothing AndAlso Not down.SuppressKeyPress Then Invoke(c, "OnKeyPress", New KeyPressEventArgs(ch))
        Invoke(c, "OnKeyUp", New KeyEventArgs(key))
    End Sub

    Friend Sub Type(ByVal c As Control, ByVal text As String)
        For Each ch As Char In text
            Dim key As Keys
            If ch = "."c Then
                key = Keys.OemPeriod
            ElseIf ch = " "c Then
                key = Keys.Space
            Else
                key = CType(Asc(Char.ToUpperInvariant(ch)), Keys)
            End If
            Press(c, key, ch)
        Next
    End Sub

End Module
