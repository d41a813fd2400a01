' Answering the message boxes a form shows while a test drives it.
Friend Module MessageBoxes

    ''' <summary>
    ''' Answers each message box Yes (or its only button) from a timer, noting its text in
    ''' messages, in the order they came.
    ''' </summary>
    Friend Function AnswerMessages(ByVal messages As List(Of String)) As Timer
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                If box Is Nothing Then Return
                                messages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                Dim buttons = box.Controls.OfType(Of Button)()
                                Call If(buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes"), buttons.First()).PerformClick()
                            End Sub
        tm.Start()
        Return tm
    End Function
End Module
