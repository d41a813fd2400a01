' Stand-in (not the vendor's code): the syntax editor control, written from the calls the project
' makes. It is a multi-line TextBox that edits the text of its Document, with the document's own
' undo / redo, a caret, an editor view with the edit commands, printing and page setup.
' It draws no highlighting and has one view: the split settings are kept but show no split.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace ActiproSoftware.SyntaxEditor

    Public Enum SyntaxEditorSplitType
        FourWay
    End Enum

    Public Class SyntaxEditor
        Inherits TextBox

        Private m_Document As Document
        Private ReadOnly m_View As EditorView
        Private ReadOnly m_Caret As Caret
        Private m_Showing As Boolean
        Private m_PageSettings As New PageSettings()
        Private m_PrintLine As Integer

        Public Sub New()
            MyBase.New()
            Multiline = True
            AcceptsReturn = True
            AcceptsTab = True
            WordWrap = False
            ScrollBars = Windows.Forms.ScrollBars.Both
            MaxLength = Integer.MaxValue
            HideSelection = False
            Font = New Font(FontFamily.GenericMonospace, 9.75!)
            m_View = New EditorView(Me)
            m_Caret = New Caret(Me)
            Me.Document = New Document()
        End Sub

        Public Property Document() As Document
            Get
                Return m_Document
            End Get
            Set(ByVal value As Document)
                If value Is Nothing Then value = New Document()
                If m_Document IsNot Nothing AndAlso m_Document.Editor Is Me Then m_Document.Editor = Nothing
                If value.Editor IsNot Nothing AndAlso value.Editor IsNot Me Then value.Editor.Document = New Document()
                m_Document = value
                value.Editor = Me
                MyBase.ReadOnly = value.ReadOnly
                ShowDocumentText(value.Text)
            End Set
        End Property

        ''' <summary>Setting the text sets the document's text (a new undo history).</summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                If m_Document Is Nothing Then
                    MyBase.Text = value
                Else
                    m_Document.Text = value
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedView() As EditorView
            Get
                Return m_View
            End Get
        End Property

        Public ReadOnly Property Caret() As Caret
            Get
                Return m_Caret
            End Get
        End Property

        Public Property SplitType As SyntaxEditorSplitType = SyntaxEditorSplitType.FourWay
        Public Property HasHorizontalSplit As Boolean
        Public Property HasVerticalSplit As Boolean

        Public Sub RefreshOutlining()
            Invalidate()
        End Sub

        Public Sub RefreshOutlining(ByVal range As TextRange)
            Invalidate()
        End Sub

#Region " Printing "

        Public Sub ShowPageSetupForm(ByVal owner As IWin32Window)
            Using dlg As New PageSetupDialog()
                dlg.PageSettings = m_PageSettings
                dlg.ShowDialog(owner)
            End Using
        End Sub

        Public Sub Print(ByVal showDialog As Boolean)
            Using pd As PrintDocument = CreatePrintDocument()
                If showDialog Then
                    Using dlg As New PrintDialog()
                        dlg.Document = pd
                        If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                    End Using
                End If
                pd.Print()
            End Using
        End Sub

        Public Sub PrintPreview()
            Using pd As PrintDocument = CreatePrintDocument()
                Using dlg As New PrintPreviewDialog()
                    dlg.Document = pd
                    dlg.ShowDialog(Me)
                End Using
            End Using
        End Sub

        Private Function CreatePrintDocument() As PrintDocument
            Dim pd As New PrintDocument()
            pd.DefaultPageSettings = CType(m_PageSettings.Clone(), PageSettings)
            pd.DocumentName = If(m_Document.Filename, "")
            AddHandler pd.BeginPrint, Sub(s, e) m_PrintLine = 0
            AddHandler pd.PrintPage, AddressOf PrintPage
            Return pd
        End Function

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim lines() As String = m_Document.Text.Replace(vbCrLf, vbLf).Replace(vbTab, "    ").Split(ControlChars.Lf)
            Dim lineHeight As Single = Font.GetHeight(e.Graphics)
            Dim y As Single = e.MarginBounds.Top
            Do While m_PrintLine < lines.Length AndAlso y + lineHeight <= e.MarginBounds.Bottom
                e.Graphics.DrawString(lines(m_PrintLine), Font, Brushes.Black, e.MarginBounds.Left, y, StringFormat.GenericTypographic)
                y += lineHeight
                m_PrintLine += 1
            Loop
            e.HasMorePages = m_PrintLine < lines.Length
        End Sub

#End Region

#Region " Text kept in step with the document "

        ''' <summary>Shows the document's text without recording an edit.</summary>
        Friend Sub ShowDocumentText(ByVal value As String)
            m_Showing = True
            Try
                MyBase.Text = value
            Finally
                m_Showing = False
            End Try
        End Sub

        Friend Sub ReplaceRange(ByVal offset As Integer, ByVal length As Integer, ByVal value As String)
            Dim wasReadOnly As Boolean = MyBase.ReadOnly
            MyBase.ReadOnly = False
            [Select](offset, length)
            SelectedText = value
            MyBase.ReadOnly = wasReadOnly
            ' Some runtimes report no change for a replacement; keep the document in step anyway.
            If m_Document IsNot Nothing Then m_Document.TextEdited(MyBase.Text)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If Not m_Showing AndAlso m_Document IsNot Nothing Then m_Document.TextEdited(MyBase.Text)
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            m_View.KeyTyped(e.KeyChar)
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Control Or Keys.Z
                    m_Document.UndoRedo.Undo()
                    Return True
                Case Keys.Control Or Keys.Y
                    m_Document.UndoRedo.Redo()
                    Return True
                Case Keys.Control Or Keys.A
                    SelectAll()
                    Return True
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

#End Region

    End Class

    Public Class DocumentPosition
        Private ReadOnly m_Line As Integer
        Friend Sub New(ByVal line As Integer)
            m_Line = line
        End Sub
        Public ReadOnly Property Line() As Integer
            Get
                Return m_Line
            End Get
        End Property
    End Class

    ''' <summary>The insertion point of an editor.</summary>
    Public Class Caret
        Private ReadOnly m_Editor As SyntaxEditor
        Friend Sub New(ByVal editor As SyntaxEditor)
            m_Editor = editor
        End Sub

        Public Property Offset() As Integer
            Get
                Return m_Editor.SelectionStart + m_Editor.SelectionLength
            End Get
            Set(ByVal value As Integer)
                m_Editor.Select(Math.Max(0, Math.Min(value, m_Editor.TextLength)), 0)
            End Set
        End Property

        Public ReadOnly Property DocumentPosition() As DocumentPosition
            Get
                Return New DocumentPosition(m_Editor.Document.GetLineIndex(Offset))
            End Get
        End Property
    End Class

End Namespace
