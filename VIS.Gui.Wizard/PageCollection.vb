''' <summary>
''' The ordered pages of a Wizard. Next and Back follow this order unless a page handler reroutes
''' them. The first page added is shown first.
''' </summary>
Public Class PageCollection
    Inherits System.Collections.ObjectModel.Collection(Of WizardPage)

    Private m_Owner As Wizard

    Friend Sub New(ByVal owner As Wizard)
        MyBase.New()
        m_Owner = owner
    End Sub

    Public Sub AddRange(ByVal pages() As WizardPage)
        For Each p As WizardPage In pages
            Me.Add(p)
        Next
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WizardPage)
        MyBase.InsertItem(index, item)
        m_Owner.PageAdded(item)
    End Sub
End Class
