' A Windows Forms editor that hosts a live StickyNote preview inside DesignerContainer and lets
' the user change its header text, skin, word wrap, font size and tooltip. The constructor only
' stores the starting values, and the Load handler builds the note from them. Each edit control's
' event calls ApplyChanges, which copies the control values onto the note, so the preview updates
' at once. OK, or answering Yes to the prompt when the form closes any other way, runs
' SaveAndStatusOK to copy the note's state back into the fields and set Status to True. Callers
' should check Status before reading the properties back.
Imports VB = Microsoft.VisualBasic

Public Class StickyNoteEditor

    ''' <summary>
    ''' Nothing is applied to a note here, because the note does not exist until Load, so Height and
    ''' Width wait in m_Height and m_Width until then.
    ''' </summary>
    Public Sub New(ByVal HeaderText As String, ByVal Skin As StickyNote.SkinTypes, ByVal WrapText As Boolean, ByVal FontSize As Single, ByVal StickyNoteText As String, ByVal Height As Integer, ByVal Width As Integer, ByVal HeaderToolTip As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_HeaderText = HeaderText
        m_Skin = Skin
        m_WrapText = WrapText
        m_FontSize = FontSize
        m_StickyNoteText = StickyNoteText
        m_Height = Height
        m_Width = Width
        m_BubbleHelpText = HeaderToolTip

    End Sub

#Region "Business Code"
    ''' <summary>
    ''' This stays Nothing until Load runs. StickyNoteHeight and StickyNoteWidth dereference it with
    ''' no check, so they are only usable after the form has loaded.
    ''' </summary>
    Private cSn As StickyNote

#Region "Form needs"
    Private Sub StickyNoteEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This local shadows the field, which is set later once the note is in the container.
        ' Until then ApplyChanges returns early for any control event that fires.
        Dim cSn As New StickyNote(DesignerContainer)
        cSn.Left = 20
        cSn.Top = 40
        cSn.SkinType = m_Skin
        cSn.Text = m_StickyNoteText
        cSn.HeaderText = m_HeaderText
        cSn.HeaderToolTip = ""
        cSn.ShowHeaderDate = False
        cSn.FontSize = m_FontSize
        cSn.NotePad.WordWrap = m_WrapText
        cSn.HeaderToolTip = m_BubbleHelpText
        ' If setting the size throws, the exception is swallowed and the note keeps whatever size
        ' it had, so loading goes on.
        Try
            cSn.Height = m_Height
            cSn.Width = m_Width
        Catch oException As Exception
            Dim sException As String = oException.Message
        End Try

        DesignerContainer.Controls.Add(cSn)
        cSn.EditMode(True)
        Me.cSn = cSn
        cSn.AllowInPlaceEditing = True

        ' The text boxes must be filled before the combos are selected below. Each selection fires
        ' ApplyChanges, which reads these boxes and would otherwise put empty header and tooltip
        ' text on the note.
        txtHeaderText.Text = m_HeaderText
        txtBubbleHelpText.Text = m_BubbleHelpText

        Dim iIndex As Integer
        ' The skin is matched by its enum name; for example, Sky gives "Sky", which selects that
        ' item. If no item matches, nothing is selected and the skin set above stays.
        For iIndex = 0 To cboSkin.Items.Count - 1
            If cboSkin.Items(iIndex) = m_Skin.ToString Then
                cboSkin.SelectedIndex = iIndex
                Exit For
            End If
        Next

        ' Index 0 stands for True and 1 for False. ApplyChanges compares the combo text with
        ' "True", so the item order must keep that mapping.
        If m_WrapText = True Then
            cboWrapText.SelectedIndex = 0
        Else
            cboWrapText.SelectedIndex = 1
        End If

        uFontSize.Value = m_FontSize

        ' Status starts False on every load, so the form reports success only when a save runs.
        m_Status = False
        m_IgnoreClosingEvent = False
    End Sub

#End Region

#Region "Properties"

    Private m_HeaderText As String
    Public Property HeaderText() As String
        Get
            Return m_HeaderText
        End Get
        Set(ByVal Value As String)
            m_HeaderText = Value
        End Set
    End Property

    Private m_Skin As StickyNote.SkinTypes
    Public Property Skin() As StickyNote.SkinTypes
        Get
            Return m_Skin
        End Get
        Set(ByVal Value As StickyNote.SkinTypes)
            m_Skin = Value
        End Set
    End Property

    Private m_WrapText As Boolean
    Public Property WrapText() As Boolean
        Get
            Return m_WrapText
        End Get
        Set(ByVal Value As Boolean)
            m_WrapText = Value
        End Set
    End Property

    Private m_FontSize As Single
    Public Property FontSize() As Single
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Single)
            m_FontSize = Value
        End Set
    End Property

    Private m_StickyNoteText As String
    Public Property StickyNoteText() As String
        Get
            Return m_StickyNoteText
        End Get
        Set(ByVal Value As String)
            m_StickyNoteText = Value
        End Set
    End Property

    Private m_Status As Boolean
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' This field only seeds the note at Load and receives its height at save. The property reads
    ''' and writes the live note directly.
    ''' </summary>
    Private m_Height As Integer
    Public Property StickyNoteHeight() As Integer
        Get
            Return cSn.Height
        End Get
        Set(ByVal Value As Integer)
            cSn.Height = Value
        End Set
    End Property

    Private m_Width As Integer
    Public Property StickyNoteWidth() As Integer
        Get
            Return cSn.Width
        End Get
        Set(ByVal Value As Integer)
            cSn.Width = Value
        End Set
    End Property

    Private m_BubbleHelpText As String
    Public Property BubbleHelpText() As String
        Get
            Return m_BubbleHelpText
        End Get
        Set(ByVal Value As String)
            m_BubbleHelpText = Value
            ' Once the note exists, a new tooltip is also shown on the preview right away.
            If Not cSn Is Nothing Then cSn.HeaderToolTip = Value
        End Set
    End Property


#End Region


#Region "Control events: applying properties to sticky"

    ''' <summary>
    ''' Paints Panel3 with a vertical gradient from white to a grey-violet and a raised 3D border,
    ''' then disposes the GDI+ objects it created.
    ''' </summary>
    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        Dim grfx As System.Drawing.Graphics = e.Graphics
        Dim oRectangle As Rectangle = New Rectangle(0, 0, Panel3.Width, Panel3.Height)
        Dim oFont As Font = New Font(Panel3.Font, FontStyle.Bold)
        Dim oForeBrush As Brush = New SolidBrush(Color.Black)
        Dim lgBrush As New Drawing.Drawing2D.LinearGradientBrush(oRectangle, Color.White, Color.FromArgb(165, 163, 189), Drawing.Drawing2D.LinearGradientMode.Vertical)

        grfx.FillRectangle(lgBrush, oRectangle)


        'And then put a raised border around it
        ControlPaint.DrawBorder3D(grfx, oRectangle, Border3DStyle.RaisedOuter)
        lgBrush.Dispose()
        oForeBrush.Dispose()
        oFont.Dispose()

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyChanges()
    End Sub

    Private Sub ApplyChanges()
        ' This guard covers control events that fire during Load before the note field is
        ' assigned.
        If cSn Is Nothing Then Exit Sub

        cSn.HeaderText = txtHeaderText.Text

        ' If the combo text matches none of these names, the note's current skin is left as it is.
        Select Case cboSkin.Text
            Case "StickyNote"
                cSn.SkinType = StickyNote.SkinTypes.StickyNote
            Case "WinXP"
                cSn.SkinType = StickyNote.SkinTypes.WinXP
            Case "Asphalt"
                cSn.SkinType = StickyNote.SkinTypes.Asphalt
            Case "Sky"
                cSn.SkinType = StickyNote.SkinTypes.Sky
            Case "Caramel"
                cSn.SkinType = StickyNote.SkinTypes.Caramel
            Case "RedAlert"
                cSn.SkinType = StickyNote.SkinTypes.RedAlert
        End Select

        cSn.FontSize = uFontSize.Value

        If cboWrapText.Text = "True" Then
            cSn.NotePad.WordWrap = True
        Else
            cSn.NotePad.WordWrap = False
        End If

        cSn.HeaderToolTip = txtBubbleHelpText.Text
    End Sub

#End Region

#Region "Ok Button and Cancel Buttons: status to fetch ok where to go?"

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveAndStatusOK()
        Me.Close()
        Return
    End Sub

    Private m_IgnoreClosingEvent As Boolean
    ''' <summary>
    ''' The flag is set first so the Closing handler raised by Me.Close does not ask again after OK.
    ''' </summary>
    Private Sub SaveAndStatusOK()
        m_IgnoreClosingEvent = True
        m_HeaderText = cSn.HeaderText
        m_Skin = cSn.SkinType
        m_WrapText = cSn.NotePad.WordWrap
        m_FontSize = cSn.FontSize
        ' The text is read from the note's pad, so anything typed straight into the preview is
        ' kept.
        m_StickyNoteText = cSn.NotePad.Text
        m_Height = cSn.Height
        m_Width = cSn.Width
        ' The tooltip comes from the text box rather than the note, so text not yet applied is
        ' still saved.
        m_BubbleHelpText = txtBubbleHelpText.Text
        m_Status = True

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel skips the prompt and leaves Status False, so callers ignore the edited values.
        m_IgnoreClosingEvent = True
        m_Status = False
        Me.Close()
        Return
    End Sub

#End Region


    Private Sub txtHeaderText_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeaderText.LostFocus
        ApplyChanges()
    End Sub

    Private Sub cboSkin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSkin.SelectedIndexChanged
        ApplyChanges()
    End Sub

    Private Sub cboWrapText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWrapText.SelectedIndexChanged
        ApplyChanges()
    End Sub

    Private Sub uFontSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uFontSize.ValueChanged
        ApplyChanges()
    End Sub


    Private Sub txtBubbleHelpText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBubbleHelpText.LostFocus
        ApplyChanges()
    End Sub

    Private Sub txtBubbleHelpText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBubbleHelpText.KeyUp
        If e.KeyCode = Keys.Enter Then
            ApplyChanges()
            ' Enter applies the tooltip at once and moves focus to the note. Handled stops further
            ' handling of the key.
            cSn.Select()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' This handler runs only for closes that OK or Cancel did not start, such as the title bar.
    ''' Answering No leaves Status False, and the close is never cancelled.
    ''' </summary>
    Private Sub StickyNoteEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If m_IgnoreClosingEvent Then Exit Sub
        If VB.MsgBox("Save Changes?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Save?") = MsgBoxResult.Yes Then
            SaveAndStatusOK()
        End If
    End Sub

#End Region


End Class
