''' <summary>
''' Passed to WizardPage.CloseFromNext and CloseFromBack. Page holds the page the wizard will show
''' next; a handler reroutes the wizard by setting it, and setting it to the page being left keeps
''' the wizard where it is.
''' </summary>
Public Class PageEventArgs
    Inherits EventArgs

    Private m_Page As WizardPage

    Public Sub New(ByVal page As WizardPage)
        MyBase.New()
        m_Page = page
    End Sub

    Public Property Page() As WizardPage
        Get
            Return m_Page
        End Get
        Set(ByVal Value As WizardPage)
            m_Page = Value
        End Set
    End Property
End Class
