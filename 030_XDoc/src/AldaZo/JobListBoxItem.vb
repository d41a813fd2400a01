' Pairs a display text with an arbitrary object and exposes both as settable properties, with
' ToString returning the text.
Namespace AldaZo
Public Class JobListBoxItem

    Private m_Text As String
    Private m_JobWorld As Object

    Public Sub New(ByVal ListText As String, ByVal JobWorld As Object)
        m_Text = ListText
        m_JobWorld = JobWorld
    End Sub

    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    Public Property JobWorld() As Object
        Get
            Return m_JobWorld
        End Get
        Set(ByVal value As Object)
            m_JobWorld = value
        End Set
    End Property

    ''' <summary>
    ''' Any list or string conversion that calls ToString shows the stored text instead of the type
    ''' name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Text
    End Function

End Class
End Namespace
