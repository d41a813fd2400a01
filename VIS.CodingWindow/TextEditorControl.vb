Imports VIS.CodingWindow.Document

''' <summary>
''' A code editor: a document shown in a scrollable text area with caret, selection, key
''' handling and simple syntax colouring. Controls derived from it find the area in
''' textAreaPanel.
''' </summary>
Public Class TextEditorControl
    Inherits UserControl

    Protected textAreaPanel As Panel

    Private m_Document As IDocument = New DefaultDocument
    Private m_Properties As ITextEditorProperties = New DefaultTextEditorProperties
    Private m_TextAreaControl As TextAreaControl
    Private m_Highlighting As String = ""

    Public Sub New()
        MyBase.New()
        textAreaPanel = New Panel
        textAreaPanel.Dock = DockStyle.Fill
        m_TextAreaControl = New TextAreaControl(Me)
        m_TextAreaControl.Dock = DockStyle.Fill
        textAreaPanel.Controls.Add(m_TextAreaControl)
        Controls.Add(textAreaPanel)
        AddHandler m_Document.DocumentChanged, AddressOf DocumentChanged
    End Sub

    Public ReadOnly Property ActiveTextAreaControl() As TextAreaControl
        Get
            Return m_TextAreaControl
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Document() As IDocument
        Get
            Return m_Document
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property TextEditorProperties() As ITextEditorProperties
        Get
            Return m_Properties
        End Get
    End Property

    ''' <summary>
    ''' The whole text. Setting it puts the caret at the start and drops the selection.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    Public Overrides Property Text() As String
        Get
            Return m_Document.TextContent
        End Get
        Set(ByVal value As String)
            m_Document.TextContent = value
            m_TextAreaControl.TextArea.Caret.Offset = 0
            m_TextAreaControl.TextArea.VirtualTop = Point.Empty
        End Set
    End Property

    Private Sub DocumentChanged(ByVal sender As Object, ByVal e As EventArgs)
        OnTextChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Picks the colouring: "VBNET" colours Visual Basic; any other name shows plain text.
    ''' </summary>
    Public Sub SetHighlighting(ByVal name As String)
        m_Highlighting = If(name, "")
        Refresh()
    End Sub

    Public ReadOnly Property HighlightingName() As String
        Get
            Return m_Highlighting
        End Get
    End Property

#Region "View options"

    Public Property ShowEOLMarkers() As Boolean
        Get
            Return m_Properties.ShowEOLMarker
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowEOLMarker = value
            Refresh()
        End Set
    End Property

    Public Property ShowHRuler() As Boolean
        Get
            Return m_Properties.ShowHorizontalRuler
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowHorizontalRuler = value
            Refresh()
        End Set
    End Property

    Public Property ShowVRuler() As Boolean
        Get
            Return m_Properties.ShowVerticalRuler
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowVerticalRuler = value
            Refresh()
        End Set
    End Property

    Public Property ShowInvalidLines() As Boolean
        Get
            Return m_Properties.ShowInvalidLines
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowInvalidLines = value
            Refresh()
        End Set
    End Property

    Public Property ShowLineNumbers() As Boolean
        Get
            Return m_Properties.ShowLineNumbers
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowLineNumbers = value
            Refresh()
        End Set
    End Property

    Public Property ShowMatchingBracket() As Boolean
        Get
            Return m_Properties.ShowMatchingBracket
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowMatchingBracket = value
            Refresh()
        End Set
    End Property

    Public Property ShowSpaces() As Boolean
        Get
            Return m_Properties.ShowSpaces
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowSpaces = value
            Refresh()
        End Set
    End Property

    Public Property ShowTabs() As Boolean
        Get
            Return m_Properties.ShowTabs
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ShowTabs = value
            Refresh()
        End Set
    End Property

    Public Property ConvertTabsToSpaces() As Boolean
        Get
            Return m_Properties.ConvertTabsToSpaces
        End Get
        Set(ByVal value As Boolean)
            m_Properties.ConvertTabsToSpaces = value
        End Set
    End Property

    Public Property EnableFolding() As Boolean
        Get
            Return m_Properties.EnableFolding
        End Get
        Set(ByVal value As Boolean)
            m_Properties.EnableFolding = value
        End Set
    End Property

#End Region

End Class
