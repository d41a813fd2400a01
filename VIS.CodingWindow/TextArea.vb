Imports VIS.CodingWindow.Document
Imports VIS.CodingWindow.Actions

''' <summary>
''' The editing surface of a text editor control: takes keys and mouse input, keeps the caret
''' and the selection, and paints the document through its TextView. It scrolls by VirtualTop,
''' which the TextAreaControl around it keeps in step with its scroll bars.
''' </summary>
Public Class TextArea
    Inherits Control

    Private m_Mother As TextEditorControl
    Private m_Caret As Caret
    Private m_TextView As TextView
    Private m_SelectionManager As SelectionManager
    Private m_ClipboardHandler As TextAreaClipboardHandler
    Private m_VirtualTop As Point
    Private m_AutoClearSelection As Boolean = True
    Private m_UpdateLevel As Integer
    Private m_SelectionAnchor As Integer
    Private m_MouseSelecting As Boolean
    Private m_Actions As New Dictionary(Of Keys, AbstractEditAction)

    ''' <summary>
    ''' Raised with each typed character, before it goes into the document.
    ''' </summary>
    Public Event KeyEventHandler(ByVal ch As Char)
    Friend Event VirtualTopChanged As EventHandler

    Public Sub New(ByVal motherTextEditorControl As TextEditorControl)
        m_Mother = motherTextEditorControl
        m_Caret = New Caret(Me)
        m_TextView = New TextView(Me)
        m_SelectionManager = New SelectionManager(Document)
        m_ClipboardHandler = New TextAreaClipboardHandler(Me)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
        Cursor = Cursors.IBeam
        AddHandler Document.DocumentChanged, AddressOf DocumentChanged
        AddHandler m_Caret.PositionChanged, AddressOf CaretChanged
        AddHandler m_SelectionManager.SelectionChanged, AddressOf CaretChanged
        AddActions()
    End Sub

    Private Sub AddActions()
        m_Actions(Keys.Left) = New CaretLeft
        m_Actions(Keys.Right) = New CaretRight
        m_Actions(Keys.Up) = New CaretUp
        m_Actions(Keys.Down) = New CaretDown
        m_Actions(Keys.Home) = New Home
        m_Actions(Keys.End) = New [End]
        m_Actions(Keys.Control Or Keys.Home) = New MoveToStart
        m_Actions(Keys.Control Or Keys.End) = New MoveToEnd
        m_Actions(Keys.PageUp) = New MovePageUp
        m_Actions(Keys.PageDown) = New MovePageDown
        For Each k As Keys In New List(Of Keys)(m_Actions.Keys)
            m_Actions(k Or Keys.Shift) = New ShiftSelection(m_Actions(k))
        Next
        m_Actions(Keys.Back) = New Backspace
        m_Actions(Keys.Delete) = New Delete
        m_Actions(Keys.Tab) = New Tab
        m_Actions(Keys.Enter) = New [Return]
        m_Actions(Keys.Control Or Keys.A) = New SelectWholeDocument
        m_Actions(Keys.Control Or Keys.C) = New Copy
        m_Actions(Keys.Control Or Keys.Insert) = New Copy
        m_Actions(Keys.Control Or Keys.X) = New Cut
        m_Actions(Keys.Shift Or Keys.Delete) = New Cut
        m_Actions(Keys.Control Or Keys.V) = New Paste
        m_Actions(Keys.Shift Or Keys.Insert) = New Paste
    End Sub

#Region "Properties"

    Public ReadOnly Property MotherTextEditorControl() As TextEditorControl
        Get
            Return m_Mother
        End Get
    End Property

    Public ReadOnly Property Document() As IDocument
        Get
            Return m_Mother.Document
        End Get
    End Property

    Public ReadOnly Property TextEditorProperties() As ITextEditorProperties
        Get
            Return m_Mother.TextEditorProperties
        End Get
    End Property

    Public ReadOnly Property Caret() As Caret
        Get
            Return m_Caret
        End Get
    End Property

    Public ReadOnly Property TextView() As TextView
        Get
            Return m_TextView
        End Get
    End Property

    Public ReadOnly Property SelectionManager() As SelectionManager
        Get
            Return m_SelectionManager
        End Get
    End Property

    Public ReadOnly Property ClipboardHandler() As TextAreaClipboardHandler
        Get
            Return m_ClipboardHandler
        End Get
    End Property

    ''' <summary>
    ''' When True, moving the caret with the keys drops the selection.
    ''' </summary>
    Public Property AutoClearSelection() As Boolean
        Get
            Return m_AutoClearSelection
        End Get
        Set(ByVal value As Boolean)
            m_AutoClearSelection = value
        End Set
    End Property

    ''' <summary>
    ''' The scroll offset in pixels: X across, Y down.
    ''' </summary>
    Public Property VirtualTop() As Point
        Get
            Return m_VirtualTop
        End Get
        Set(ByVal value As Point)
            Dim maxY As Integer = Math.Max(0, (Document.TotalNumberOfLines - 1) * m_TextView.FontHeight)
            value = New Point(Math.Max(0, value.X), Math.Max(0, Math.Min(value.Y, maxY)))
            If value = m_VirtualTop Then Exit Property
            m_VirtualTop = value
            RaiseEvent VirtualTopChanged(Me, EventArgs.Empty)
            Redraw()
        End Set
    End Property

    ''' <summary>
    ''' The fixed end of a selection made with Shift and the caret keys or the mouse.
    ''' </summary>
    Friend Property SelectionAnchor() As Integer
        Get
            Return m_SelectionAnchor
        End Get
        Set(ByVal value As Integer)
            m_SelectionAnchor = value
        End Set
    End Property

#End Region

#Region "Editing"

    ''' <summary>
    ''' Holds back repainting until the matching EndUpdate. Calls may be nested.
    ''' </summary>
    Public Sub BeginUpdate()
        m_UpdateLevel += 1
    End Sub

    Public Sub EndUpdate()
        If m_UpdateLevel > 0 Then m_UpdateLevel -= 1
        If m_UpdateLevel = 0 Then
            ScrollToCaret()
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Types one character at the caret, in place of the selection if there is one.
    ''' </summary>
    Public Sub InsertChar(ByVal ch As Char)
        InsertString(ch.ToString)
    End Sub

    ''' <summary>
    ''' Types a string at the caret, in place of the selection if there is one, and leaves the
    ''' caret after it.
    ''' </summary>
    Public Sub InsertString(ByVal str As String)
        BeginUpdate()
        Try
            Dim removedAt As Integer = m_SelectionManager.RemoveSelectedText()
            If removedAt >= 0 Then m_Caret.Offset = removedAt
            Dim offset As Integer = m_Caret.Offset
            Document.Insert(offset, str)
            m_Caret.Offset = offset + If(str, "").Length
        Finally
            EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the edit action bound to a key (caret moves, Backspace, Delete, Tab, Enter,
    ''' clipboard keys). Returns False for a key with no action.
    ''' </summary>
    Public Function ExecuteDialogKey(ByVal keyData As Keys) As Boolean
        Dim action As AbstractEditAction = Nothing
        If Not m_Actions.TryGetValue(keyData, action) Then Return False
        BeginUpdate()
        Try
            action.Execute(Me)
        Finally
            EndUpdate()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Selects from the anchor to the caret.
    ''' </summary>
    Friend Sub SelectToCaret(ByVal anchor As Integer)
        m_SelectionAnchor = anchor
        m_SelectionManager.SetSelection(New DefaultSelection(Document, Document.OffsetToPosition(anchor), m_Caret.Position))
    End Sub

    Public Sub ScrollToCaret()
        If m_TextView.FontHeight <= 0 Then Exit Sub
        Dim p As Point = m_Caret.Position
        Dim fh As Integer = m_TextView.FontHeight
        Dim area As Rectangle = m_TextView.DrawingPosition
        Dim top As Point = m_VirtualTop
        If p.Y * fh < top.Y Then
            top.Y = p.Y * fh
        ElseIf (p.Y + 1) * fh > top.Y + area.Height AndAlso area.Height >= fh Then
            top.Y = (p.Y + 1) * fh - area.Height
        End If
        Dim x As Integer = m_TextView.GetVisualColumn(p.Y, p.X) * m_TextView.CharWidth
        If x < top.X Then
            top.X = x
        ElseIf x + m_TextView.CharWidth > top.X + area.Width AndAlso area.Width > m_TextView.CharWidth Then
            top.X = x + m_TextView.CharWidth - area.Width
        End If
        VirtualTop = top
    End Sub

    Private Sub Redraw()
        If m_UpdateLevel = 0 Then Invalidate()
    End Sub

    Private Sub DocumentChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_SelectionManager.ClearSelection()
        RaiseEvent VirtualTopChanged(Me, EventArgs.Empty)
        Redraw()
    End Sub

    Private Sub CaretChanged(ByVal sender As Object, ByVal e As EventArgs)
        Redraw()
    End Sub

#End Region

#Region "Input"

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        If m_Actions.ContainsKey(keyData) Then Return True
        Return MyBase.IsInputKey(keyData)
    End Function

    ''' <summary>
    ''' KeyDown handlers run first; a handler that marks the key handled keeps it from the
    ''' document, and the character it would type is not typed either.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.Handled Then
            e.SuppressKeyPress = True
            Exit Sub
        End If
        If ExecuteDialogKey(e.KeyData) Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Char.IsControl(e.KeyChar) Then Exit Sub
        RaiseEvent KeyEventHandler(e.KeyChar)
        InsertChar(e.KeyChar)
        e.Handled = True
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim anchor As Integer = If(m_SelectionManager.HasSomethingSelected, m_SelectionAnchor, m_Caret.Offset)
        m_Caret.Position = m_TextView.GetLogicalPosition(e.X, e.Y)
        If (ModifierKeys And Keys.Shift) = Keys.Shift Then
            SelectToCaret(anchor)
        Else
            m_SelectionManager.ClearSelection()
            m_SelectionAnchor = m_Caret.Offset
        End If
        m_MouseSelecting = True
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not m_MouseSelecting Then Exit Sub
        m_Caret.Position = m_TextView.GetLogicalPosition(e.X, e.Y)
        SelectToCaret(m_SelectionAnchor)
        ScrollToCaret()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_MouseSelecting = False
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        VirtualTop = New Point(m_VirtualTop.X, m_VirtualTop.Y - Math.Sign(e.Delta) * 3 * m_TextView.FontHeight)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        m_TextView.Paint(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

#End Region

End Class
