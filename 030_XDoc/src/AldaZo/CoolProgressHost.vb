Namespace AldaZo
    ''' <summary>
    ''' The progress window the metadata manager and the main window show while the server
    ''' imports: it is the ProgressHost window (PercentValue kept to 0-100, LabelText, IsCancelled,
    ''' CloseWindow) under the name its callers use.
    ''' </summary>
    Public Class CoolProgressHost
        Inherits XDoc.ProgressHost
    End Class
End Namespace
