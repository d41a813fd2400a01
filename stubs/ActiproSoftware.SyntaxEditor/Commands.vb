' Stand-in (not the vendor's code): the editor commands the project raises on the syntax editor
' stand-in's view, here the keystroke macro commands.
Namespace ActiproSoftware.SyntaxEditor.Commands

    Public MustInherit Class EditCommand
        Friend MustOverride Sub Execute(ByVal view As EditorView)
    End Class

    ''' <summary>Starts recording typed keys, or stops and keeps the recording.</summary>
    Public Class ToggleMacroRecordingCommand
        Inherits EditCommand
        Friend Overrides Sub Execute(ByVal view As EditorView)
            view.ToggleMacroRecording()
        End Sub
    End Class

    Public Class PauseResumeMacroRecordingCommand
        Inherits EditCommand
        Friend Overrides Sub Execute(ByVal view As EditorView)
            view.PauseResumeMacroRecording()
        End Sub
    End Class

    Public Class CancelMacroRecordingCommand
        Inherits EditCommand
        Friend Overrides Sub Execute(ByVal view As EditorView)
            view.CancelMacroRecording()
        End Sub
    End Class

    Public Class RunMacroCommand
        Inherits EditCommand
        Friend Overrides Sub Execute(ByVal view As EditorView)
            view.RunMacro()
        End Sub
    End Class

End Namespace
