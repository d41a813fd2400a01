' Stand-in (not the vendor's code): the date/time editor of Infragistics.Win.UltraWinEditors,
' written from the calls the project makes. It is a Windows Forms DateTimePicker that shows its
' value through MaskInput (e.g. "hh:mm tt"); a mask with no date part edits the time with spin
' buttons instead of a calendar.
Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraDateTimeEditor
        Inherits DateTimePicker

        Private m_MaskInput As String = ""
        Private m_PromptChar As Char = "_"c
        Private m_DisplayStyle As EmbeddableElementDisplayStyle
        Private m_DropDownButtonDisplayStyle As ButtonDisplayStyle
        Private m_SpinButtonDisplayStyle As ButtonDisplayStyle

        Public Sub New()
            MyBase.New()
            Format = DateTimePickerFormat.Short
        End Sub

        ' A date outside what the picker can show (an unset DateTime is year 1) is moved to the
        ' nearest date it can show.
        Public Property DateTime() As DateTime
            Get
                Return Value
            End Get
            Set(ByVal value As DateTime)
                If value < MinDate Then value = MinDate
                If value > MaxDate Then value = MaxDate
                Me.Value = value
            End Set
        End Property

        Public Property MaskInput() As String
            Get
                Return m_MaskInput
            End Get
            Set(ByVal value As String)
                m_MaskInput = If(value, "")
                If m_MaskInput.Length = 0 Then
                    Format = DateTimePickerFormat.Short
                    ShowUpDown = False
                Else
                    CustomFormat = m_MaskInput
                    Format = DateTimePickerFormat.Custom
                    Dim lower As String = m_MaskInput.ToLowerInvariant()
                    ShowUpDown = Not (lower.Contains("d") OrElse lower.Contains("y"))
                End If
            End Set
        End Property

        ' The picker shows no empty positions, so the prompt character is only kept.
        Public Property PromptChar() As Char
            Get
                Return m_PromptChar
            End Get
            Set(ByVal value As Char)
                m_PromptChar = value
            End Set
        End Property

        Public Property DisplayStyle() As EmbeddableElementDisplayStyle
            Get
                Return m_DisplayStyle
            End Get
            Set(ByVal value As EmbeddableElementDisplayStyle)
                m_DisplayStyle = value
            End Set
        End Property

        Public Property DropDownButtonDisplayStyle() As ButtonDisplayStyle
            Get
                Return m_DropDownButtonDisplayStyle
            End Get
            Set(ByVal value As ButtonDisplayStyle)
                m_DropDownButtonDisplayStyle = value
            End Set
        End Property

        Public Property SpinButtonDisplayStyle() As ButtonDisplayStyle
            Get
                Return m_SpinButtonDisplayStyle
            End Get
            Set(ByVal value As ButtonDisplayStyle)
                m_SpinButtonDisplayStyle = value
            End Set
        End Property

    End Class

End Namespace
