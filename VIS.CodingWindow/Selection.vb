Namespace Document

    Public Interface ISelection
        ReadOnly Property StartPosition() As Point
        ReadOnly Property EndPosition() As Point
        ReadOnly Property Offset() As Integer
        ReadOnly Property Length() As Integer
        ReadOnly Property SelectedText() As String
        ReadOnly Property IsEmpty() As Boolean
    End Interface

    ''' <summary>
    ''' A selection between two positions of a document. The positions may be given in either
    ''' order; StartPosition is always the earlier one.
    ''' </summary>
    Public Class DefaultSelection
        Implements ISelection

        Private m_Document As IDocument
        Private m_Start As Point
        Private m_End As Point

        Public Sub New(ByVal document As IDocument, ByVal startPosition As Point, ByVal endPosition As Point)
            m_Document = document
            If document.PositionToOffset(endPosition) < document.PositionToOffset(startPosition) Then
                m_Start = endPosition
                m_End = startPosition
            Else
                m_Start = startPosition
                m_End = endPosition
            End If
        End Sub

        Public ReadOnly Property StartPosition() As Point Implements ISelection.StartPosition
            Get
                Return m_Start
            End Get
        End Property

        Public ReadOnly Property EndPosition() As Point Implements ISelection.EndPosition
            Get
                Return m_End
            End Get
        End Property

        Public ReadOnly Property Offset() As Integer Implements ISelection.Offset
            Get
                Return m_Document.PositionToOffset(m_Start)
            End Get
        End Property

        Public ReadOnly Property Length() As Integer Implements ISelection.Length
            Get
                Return m_Document.PositionToOffset(m_End) - Offset
            End Get
        End Property

        Public ReadOnly Property SelectedText() As String Implements ISelection.SelectedText
            Get
                Return m_Document.GetText(Offset, Length)
            End Get
        End Property

        Public ReadOnly Property IsEmpty() As Boolean Implements ISelection.IsEmpty
            Get
                Return Length <= 0
            End Get
        End Property
    End Class

    Public Class SelectionManager

        Private m_Document As IDocument
        Private m_Selections As New List(Of ISelection)

        Public Event SelectionChanged As EventHandler

        Public Sub New(ByVal document As IDocument)
            m_Document = document
        End Sub

        Public ReadOnly Property SelectionCollection() As List(Of ISelection)
            Get
                Return m_Selections
            End Get
        End Property

        Public ReadOnly Property HasSomethingSelected() As Boolean
            Get
                Return m_Selections.Count > 0 AndAlso Not m_Selections(0).IsEmpty
            End Get
        End Property

        Public ReadOnly Property SelectedText() As String
            Get
                If Not HasSomethingSelected Then Return ""
                Return m_Selections(0).SelectedText
            End Get
        End Property

        Public Sub SetSelection(ByVal selection As ISelection)
            m_Selections.Clear()
            If Not selection Is Nothing AndAlso Not selection.IsEmpty Then m_Selections.Add(selection)
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub ClearSelection()
            If m_Selections.Count = 0 Then Exit Sub
            m_Selections.Clear()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Removes the selected text and returns the offset where it began, or -1 when nothing
        ''' was selected.
        ''' </summary>
        Public Function RemoveSelectedText() As Integer
            If Not HasSomethingSelected Then Return -1
            Dim offset As Integer = m_Selections(0).Offset
            Dim length As Integer = m_Selections(0).Length
            m_Selections.Clear()
            m_Document.Remove(offset, length)
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            Return offset
        End Function

    End Class

    Public Interface ITextEditorProperties
        Property ShowHorizontalRuler() As Boolean
        Property ShowVerticalRuler() As Boolean
        Property ShowLineNumbers() As Boolean
        Property ShowEOLMarker() As Boolean
        Property ShowInvalidLines() As Boolean
        Property ShowMatchingBracket() As Boolean
        Property ShowSpaces() As Boolean
        Property ShowTabs() As Boolean
        Property ConvertTabsToSpaces() As Boolean
        Property EnableFolding() As Boolean
        Property TabIndent() As Integer
        Property Font() As Font
    End Interface

    Public Class DefaultTextEditorProperties
        Implements ITextEditorProperties

        Private m_Font As Font = New Font(FontFamily.GenericMonospace, 10.0F)

        Public Property ShowHorizontalRuler As Boolean Implements ITextEditorProperties.ShowHorizontalRuler
        Public Property ShowVerticalRuler As Boolean Implements ITextEditorProperties.ShowVerticalRuler
        Public Property ShowLineNumbers As Boolean = True Implements ITextEditorProperties.ShowLineNumbers
        Public Property ShowEOLMarker As Boolean Implements ITextEditorProperties.ShowEOLMarker
        Public Property ShowInvalidLines As Boolean Implements ITextEditorProperties.ShowInvalidLines
        Public Property ShowMatchingBracket As Boolean = True Implements ITextEditorProperties.ShowMatchingBracket
        Public Property ShowSpaces As Boolean Implements ITextEditorProperties.ShowSpaces
        Public Property ShowTabs As Boolean Implements ITextEditorProperties.ShowTabs
        Public Property ConvertTabsToSpaces As Boolean Implements ITextEditorProperties.ConvertTabsToSpaces
        Public Property EnableFolding As Boolean Implements ITextEditorProperties.EnableFolding
        Public Property TabIndent As Integer = 4 Implements ITextEditorProperties.TabIndent

        Public Property Font() As Font Implements ITextEditorProperties.Font
            Get
                Return m_Font
            End Get
            Set(ByVal value As Font)
                m_Font = value
            End Set
        End Property
    End Class

End Namespace
