' Stand-in (not the vendor's code): the tabbed MDI manager of Infragistics.Win.UltraWinTabbedMdi.
' The project only imports this namespace and calls nothing in it, so the manager is a component
' that leaves the MDI children as ordinary Windows Forms MDI windows.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinTabbedMdi

    Public Class UltraTabbedMdiManager
        Inherits Component

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

    End Class

End Namespace
