''' <summary>
''' One page of a Wizard. The wizard raises CloseFromNext or CloseFromBack when the page is left and
''' ShowFromNext when the page is reached with Next. On a finish page the Next button reads
''' "Finish".
''' </summary>
Public Class WizardPage
    Inherits System.Windows.Forms.Panel

    Public Event CloseFromNext(ByVal sender As Object, ByVal e As PageEventArgs)
    Public Event CloseFromBack(ByVal sender As Object, ByVal e As PageEventArgs)
    Public Event ShowFromNext(ByVal sender As Object, ByVal e As EventArgs)

    Private m_IsFinishPage As Boolean = False

    Public Property IsFinishPage() As Boolean
        Get
            Return m_IsFinishPage
        End Get
        Set(ByVal Value As Boolean)
            m_IsFinishPage = Value
        End Set
    End Property

    Friend Sub OnCloseFromNext(ByVal e As PageEventArgs)
        RaiseEvent CloseFromNext(Me, e)
    End Sub

    Friend Sub OnCloseFromBack(ByVal e As PageEventArgs)
        RaiseEvent CloseFromBack(Me, e)
    End Sub

    Friend Sub OnShowFromNext()
        RaiseEvent ShowFromNext(Me, EventArgs.Empty)
    End Sub
End Class
