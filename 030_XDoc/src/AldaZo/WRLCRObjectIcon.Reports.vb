Imports System.ComponentModel

Namespace AldaZo

    ''' <summary>
    ''' The report list that RetailLinkMain edits (opened from Reports). A public read/write
    ''' property, so the design's XmlSerializer saves it with the step.
    ''' </summary>
    Partial Public Class WRLCRObjectIcon

        Private m_RetailLinkReports As String() = New String() {}

        <Browsable(False)> _
        Public Property RetailLinkReports() As String()
            Get
                Return m_RetailLinkReports
            End Get
            Set(ByVal Value As String())
                If Value Is Nothing Then Value = New String() {}
                m_RetailLinkReports = Value
                SetDocChanged(True)
            End Set
        End Property

    End Class

End Namespace
