Namespace VISSys
''' <summary>
''' Handles its base Load event with an empty handler, so loading adds no behaviour of its own.
''' </summary>
Public Class LicWizardErrorPage

    Private Sub LicWizardErrorPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
