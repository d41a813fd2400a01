Imports VIS.CodingWindow.Document

''' <summary>
''' The insertion point of a text area. It is kept as an offset into the document; Line,
''' Column and Position are worked out from it. Changes made to the document elsewhere do not
''' move it, but it never points past the end of the text.
''' </summary>
Public Class Caret

    Private m_TextArea As TextArea
    Private m_Offset As Integer
    Private m_DesiredColumn As Integer

    Public Event PositionChanged As EventHandler

    Public Sub New(ByVal textArea As TextArea)
        m_TextArea = textArea
    End Sub

    Public Property Offset() As Integer
        Get
            Return Math.Min(m_Offset, m_TextArea.Document.TextLength)
        End Get
        Set(ByVal value As Integer)
            m_Offset = Math.Max(0, Math.Min(value, m_TextArea.Document.TextLength))
            ' An offset inside a line break is moved to the end of that line.
            Dim seg As LineSegment = m_TextArea.Document.GetLineSegment(Line)
            If m_Offset > seg.Offset + seg.Length Then m_Offset = seg.Offset + seg.Length
            m_DesiredColumn = Column
            RaiseEvent PositionChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Public ReadOnly Property Line() As Integer
        Get
            Return m_TextArea.Document.GetLineNumberForOffset(Offset)
        End Get
    End Property

    Public ReadOnly Property Column() As Integer
        Get
            Return Offset - m_TextArea.Document.GetLineSegment(Line).Offset
        End Get
    End Property

    ''' <summary>
    ''' X is the column, Y the line.
    ''' </summary>
    Public Property Position() As Point
        Get
            Return New Point(Column, Line)
        End Get
        Set(ByVal value As Point)
            Offset = m_TextArea.Document.PositionToOffset(value)
        End Set
    End Property

    ''' <summary>
    ''' The column that moving up or down tries to keep, so that passing a short line does not
    ''' lose it.
    ''' </summary>
    Friend Property DesiredColumn() As Integer
        Get
            Return m_DesiredColumn
        End Get
        Set(ByVal value As Integer)
            m_DesiredColumn = value
        End Set
    End Property

End Class
