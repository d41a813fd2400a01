' Implements a draggable, resizable, skinnable note control that wraps a multiline text box
' (NotePad) with a painted header and four border strips. The note attaches mouse handlers to its
' parent container, so clicks on the parent hide the sizers and end a corner resize; closing
' detaches them, removes the control and raises StickyNoteClosed. Property setters send changes to
' NotePad, the header painters and the caret helpers, while SkinPainter and
' SetNotePadBackgroundColor derive all colours from m_SkinType. Persistence goes through the
' public xmlStickyNote object: SyncronizeSerializedMembers copies state into it before saving, and
' InitializeSerializedMembers copies it back after loading.
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

<Serializable()> Partial Public Class StickyNote
    Implements ISerializable

#Region " Fields "

    ''' <summary>
    ''' Colour of the StickyNote skin. It serves as both NotePad's background and the far end of
    ''' that skin's header gradient, so changing it changes both together.
    ''' </summary>
    <XmlIgnore()> Private DefaultColor As Color = Color.FromArgb(255, 255, 192)
    <XmlIgnore()> Private m_SkinType As SkinTypes
    <XmlIgnore()> Private m_HeaderText As String
    <XmlIgnore()> Private m_HeaderToolTip As String
    <XmlIgnore()> Private m_AllowInPlaceEditing As Boolean
    <XmlIgnore()> Private m_WordWrap As Boolean
    ''' <summary>
    ''' Set only through EditMode. While it is True, the edit and close buttons do nothing.
    ''' </summary>
    <XmlIgnore()> Private m_EditMode As Boolean

    'Sizing related constants and variables
    Private Declare Function ReleaseCapture Lib "user32" () As Long
    ''' <summary>
    ''' The move handlers below use SendMessage together with ReleaseCapture to hand a left-button
    ''' press to Windows. WM_NCLBUTTONDOWN with HTCAPTION tells the window it was pressed on its
    ''' title bar, so the system moves it with the mouse.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCAPTION As Integer = 2

    ''' <summary>
    ''' Each corner-resize handler rejects a mouse move that would leave the height or width at or
    ''' below this many pixels.
    ''' </summary>
    Private Const MIN_WINDOW_SIZE As Integer = 40
    ''' <summary>
    ''' m_IsResizing is shared by all four corner resizers. m_PreviousX and m_PreviousY hold the
    ''' press point in the pressed resizer's own coordinates and are not updated while the mouse
    ''' moves, so each move is measured from the press point.
    ''' </summary>
    <XmlIgnore()> Private m_IsResizing As Boolean
    <XmlIgnore()> Private m_PreviousX As Integer
    <XmlIgnore()> Private m_PreviousY As Integer
    ''' <summary>
    ''' Container the note lives in, typed as Object. The Load handler, AddToParent and the close
    ''' button each test for Form, then Panel, then try a ContainerControl cast. Panel needs its own
    ''' branch because it does not derive from ContainerControl.
    ''' </summary>
    <XmlIgnore()> Private m_Parent As Object
    'Public Property to determine if the current note is selected
    <XmlIgnore()> Private m_IsSelected As Boolean
    'Flag indicating to display header date
    <XmlIgnore()> Private m_ShowHeaderDate As Boolean
    ''' <summary>
    ''' Created only by the parent constructor. After binary deserialization it stays Nothing, and
    ''' the tooltip code in HeaderToolTip and InitializeSerializedMembers then skips its work.
    ''' </summary>
    <XmlIgnore()> Private tt As ToolTip
    'Unique identifier for the current sticky note
    <XmlIgnore()> Private m_Alias As String
    ''' <summary>
    ''' Holds the persisted state. It is current only after SyncronizeSerializedMembers runs, and
    ''' the control reflects it only after InitializeSerializedMembers runs, so callers must call
    ''' those around any save or load.
    ''' </summary>
    Public xmlStickyNote As xmlStickyNoteObject

#End Region

#Region " Events "
    ''' <summary>
    ''' Raised on every move and on each resize step or release, so listeners can redraw.
    ''' </summary>
    Public Event RepaintObjects()
    ''' <summary>
    ''' Carries m_Alias of the note being closed. It is raised from btnClose_Click only after the
    ''' user confirms.
    ''' </summary>
    Public Event StickyNoteClosed(ByVal sAlias As String)
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Regular constructor. ParentContainer is stored but the control is not added to it here;
    ''' AddToParent does that. The skin defaults to StickyNote, and NotePad colours are applied at
    ''' once.
    ''' </summary>
    Public Sub New(ByVal ParentContainer As Object)
        MyBase.New()

        InitializeComponent()
        m_ShowHeaderDate = False

        m_Parent = ParentContainer
        'Initialize to defaults
        m_SkinType = SkinTypes.StickyNote
        SetNotePadBackgroundColor()

        tt = New ToolTip
        m_EditMode = False
        xmlStickyNote = New xmlStickyNoteObject
    End Sub

    ''' <summary>
    ''' Deserialization constructor used through ISerializable. It restores only xmlStickyNote and
    ''' leaves tt, m_Parent and the skin at their defaults; m_SkinType is WinXP, the enum's zero
    ''' value. If reading fails, xmlStickyNote becomes Nothing, and a later
    ''' InitializeSerializedMembers call would throw a NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New()
        InitializeComponent()
        Try
            xmlStickyNote = New xmlStickyNoteObject
            xmlStickyNote = CType(info.GetValue("xmlStickyNote", GetType(xmlStickyNoteObject)), xmlStickyNoteObject)
        Catch ex As Exception
            xmlStickyNote = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only xmlStickyNote is written, so SyncronizeSerializedMembers must run first or older values
    ''' are saved.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlStickyNote", xmlStickyNote)
    End Sub

#End Region

#Region " Implementation "

    ''' <summary>
    ''' Runs when the control is first loaded and attaches handlers to whatever m_Parent holds. If
    ''' AddToParent already attached them, they end up attached twice. A parent that is not a Form,
    ''' a Panel or a ContainerControl fails the cast, and the exception is swallowed.
    ''' </summary>
    Private Sub StickyNote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_IsResizing = False
        'If the parent is a form, Subscribe to the form's mouse up event
        If TypeOf m_Parent Is Form Then
            AddHandler CType(m_Parent, Form).MouseUp, AddressOf BottomRightResizer_MouseUp
            AddHandler CType(m_Parent, Form).MouseDown, AddressOf Container_MouseDown
        ElseIf TypeOf m_Parent Is Panel Then
            AddHandler CType(m_Parent, Panel).MouseUp, AddressOf BottomRightResizer_MouseUp
            AddHandler CType(m_Parent, Panel).MouseDown, AddressOf Container_MouseDown
        Else
            Try
                AddHandler CType(m_Parent, ContainerControl).MouseUp, AddressOf BottomRightResizer_MouseUp
                AddHandler CType(m_Parent, ContainerControl).MouseDown, AddressOf Container_MouseDown
            Catch ex As Exception

            End Try
        End If

        'Hide the sizers
        ShowSizers(False)

        ' Set the multiline property of our text box to true (this permits us 
        ' to type/display multiple lines).  Note: Multiline defaults to "False"
        NotePad.Multiline = True

        ' Applies the read-only caret rule to NotePad. The same branch is repeated wherever
        ' selection or focus changes, so the caret stays in step with m_AllowInPlaceEditing.
        If Not m_AllowInPlaceEditing Then
            HideCaret(NotePad.Handle)
        Else
            ShowCaret(NotePad.Handle)
        End If
    End Sub
    ''' <summary>
    ''' Sets m_Parent, subscribes to its MouseUp and MouseDown, and adds the note to its Controls.
    ''' An unsupported parent type fails the ContainerControl cast and the exception is swallowed,
    ''' leaving the note unattached while m_Parent still points at that object.
    ''' </summary>
    Public Sub AddToParent(ByVal ParentContainer As Object)
        m_Parent = ParentContainer

        'If the parent is a form, Subscribe to the form's mouse up event
        If TypeOf m_Parent Is Form Then
            AddHandler CType(m_Parent, Form).MouseUp, AddressOf BottomRightResizer_MouseUp
            AddHandler CType(m_Parent, Form).MouseDown, AddressOf Container_MouseDown
            CType(m_Parent, Form).Controls.Add(Me)
        ElseIf TypeOf m_Parent Is Panel Then
            AddHandler CType(m_Parent, Panel).MouseUp, AddressOf BottomRightResizer_MouseUp
            AddHandler CType(m_Parent, Panel).MouseDown, AddressOf Container_MouseDown
            CType(m_Parent, Panel).Controls.Add(Me)
        Else
            Try
                AddHandler CType(m_Parent, ContainerControl).MouseUp, AddressOf BottomRightResizer_MouseUp
                AddHandler CType(m_Parent, ContainerControl).MouseDown, AddressOf Container_MouseDown
                CType(m_Parent, ContainerControl).Controls.Add(Me)
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' NotePad's text is stored with each CR LF pair replaced by the literal &lt;NL&gt;, so "a" CR
    ''' LF "b" is stored as "a&lt;NL&gt;b"; a lone LF is not replaced. Tag must be Nothing or
    ''' convertible to String for the CType to succeed.
    ''' </summary>
    Public Sub SyncronizeSerializedMembers()
        'Copy member variables to the serializable field variables
        Dim sNewLine As String = Chr(13) & Chr(10)
        Dim sPlaceHolder As String = "<NL>"

        xmlStickyNote.m_Alias = m_Alias
        xmlStickyNote.m_HeaderText = m_HeaderText
        xmlStickyNote.m_Skin = m_SkinType
        xmlStickyNote.m_WrapText = NotePad.WordWrap
        xmlStickyNote.m_FontSize = NotePad.Font.Size
        'Replace each New Line with a place holder.
        xmlStickyNote.m_StickyNoteText = NotePad.Text.Replace(sNewLine, sPlaceHolder)
        xmlStickyNote.m_Height = Height
        xmlStickyNote.m_Width = Width
        xmlStickyNote.m_BubbleHelpText = m_HeaderToolTip
        xmlStickyNote.m_Tag = CType(Me.Tag, String)
        xmlStickyNote.X = Location.X
        xmlStickyNote.Y = Location.Y
    End Sub
    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers. Every &lt;NL&gt; in the stored text becomes CR LF,
    ''' so text that literally contained &lt;NL&gt; comes back as a line break. The font keeps
    ''' NotePad's current family but is rebuilt at the stored size in Regular style.
    ''' </summary>
    Public Sub InitializeSerializedMembers()
        'Copy field variables to the member variables
        Dim sNewLine As String = Chr(13) & Chr(10)
        Dim sPlaceHolder As String = "<NL>"

        m_Alias = xmlStickyNote.m_Alias
        m_HeaderText = xmlStickyNote.m_HeaderText
        m_SkinType = xmlStickyNote.m_Skin
        NotePad.WordWrap = xmlStickyNote.m_WrapText

        Dim fnt As Font = New Font(NotePad.Font.FontFamily, xmlStickyNote.m_FontSize, FontStyle.Regular)
        NotePad.Font = fnt


        'Replace each placeholder with a new line.
        NotePad.Text = xmlStickyNote.m_StickyNoteText.Replace(sPlaceHolder, sNewLine)
        Height = xmlStickyNote.m_Height
        Width = xmlStickyNote.m_Width
        ' tt is Nothing on a deserialized instance. In that case neither the tooltip nor
        ' m_HeaderToolTip is restored.
        If Not (tt Is Nothing) Then
            tt.RemoveAll()
            tt.SetToolTip(Header, xmlStickyNote.m_BubbleHelpText)
            m_HeaderToolTip = xmlStickyNote.m_BubbleHelpText
        End If

        Tag = xmlStickyNote.m_Tag
        Dim pt As Point = New Point()
        pt.X = xmlStickyNote.X
        pt.Y = xmlStickyNote.Y
        ' The header is not invalidated in this method, so the restored title and skin show in the
        ' header on its next repaint.
        Location = pt
        'Set the background color of the notepad
        SetNotePadBackgroundColor()

        If Not m_AllowInPlaceEditing Then
            HideCaret(NotePad.Handle)
        Else
            ShowCaret(NotePad.Handle)
        End If
    End Sub
    ''' <summary>
    ''' Only records the flag. Callers set it to True to block btnEdit_Click and btnClose_Click.
    ''' </summary>
    Public Sub EditMode(ByVal IsInEditMode As Boolean)
        m_EditMode = IsInEditMode
    End Sub

#End Region

#Region " Properties "

    <Browsable(False), XmlIgnore()> Public Property [Alias]() As String
        Get
            Return m_Alias
        End Get
        Set(ByVal Value As String)
            m_Alias = Value
        End Set
    End Property
    ''' <summary>
    ''' Changing this updates the caret at once. Key input is filtered separately in
    ''' NotePad_KeyPress.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property AllowInPlaceEditing() As Boolean
        Get
            Return m_AllowInPlaceEditing
        End Get
        Set(ByVal Value As Boolean)
            m_AllowInPlaceEditing = Value
            'Lock the caret if we're only going to permmit viewing.
            If Not m_AllowInPlaceEditing Then
                HideCaret(NotePad.Handle)
            Else
                ShowCaret(NotePad.Handle)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Shadows the base member and forwards to NotePad, so the value lives in the text box rather
    ''' than in a field.
    ''' </summary>
    <XmlIgnore()> <Browsable(False)> Public Shadows Property WordWrap() As Boolean
        Get
            Return NotePad.WordWrap
        End Get
        Set(ByVal Value As Boolean)
            NotePad.WordWrap = Value
        End Set
    End Property
    ''' <summary>
    ''' Each set builds a new Font in NotePad's current family with Regular style, so bold or italic
    ''' is dropped. Reading returns the size in the font's own unit.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property FontSize() As Single
        Get
            Return NotePad.Font.Size
        End Get
        Set(ByVal Value As Single)
            Dim fnt As Font = New Font(NotePad.Font.FontFamily, Value, FontStyle.Regular)
            NotePad.Font = fnt
        End Set
    End Property
    ''' <summary>
    ''' Setting the skin repaints both header parts and recolours NotePad. The border strips are not
    ''' invalidated because their painting ignores the skin.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property SkinType() As SkinTypes
        Get
            Return (m_SkinType)
        End Get
        Set(ByVal Value As SkinTypes)
            m_SkinType = Value
            Header.Invalidate()
            RightHeader.Invalidate()
            SetNotePadBackgroundColor()
        End Set
    End Property
    ''' <summary>
    ''' The setter does not invalidate the header, so a new title appears only on the next repaint.
    ''' btnEdit_Click sets SkinType right after this, which triggers that repaint.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property HeaderText() As String
        Get
            Return m_HeaderText
        End Get
        Set(ByVal Value As String)
            m_HeaderText = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is stored only when tt exists. RemoveAll clears every tooltip on tt before the
    ''' header's tooltip is set.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property HeaderToolTip() As String
        Get
            Return m_HeaderToolTip
        End Get
        Set(ByVal Value As String)
            If Not (tt Is Nothing) Then
                tt.RemoveAll()
                tt.SetToolTip(Header, Value)
                m_HeaderToolTip = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' ShowSizers, which this setter calls, keeps the selection state. The caret branch for False
    ''' repeats what ShowSizers(False) already does.
    ''' </summary>
    <Browsable(False), XmlIgnore()> Public Property IsSelected() As Boolean
        Get
            Return m_IsSelected
        End Get
        Set(ByVal Value As Boolean)
            ShowSizers(Value)
            If Not Value Then
                'Lock the caret if we're only going to permmit viewing.
                If Not m_AllowInPlaceEditing Then
                    HideCaret(NotePad.Handle)
                Else
                    ShowCaret(NotePad.Handle)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overrides the control's own Text so that reading and writing it goes to NotePad's text.
    ''' </summary>
    <XmlIgnore(), Browsable(False)> Public Overrides Property Text() As String
        Get
            Return NotePad.Text
        End Get
        Set(ByVal Value As String)
            NotePad.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Triggers a repaint so that Header_Paint adds or drops the date suffix.
    ''' </summary>
    <XmlIgnore(), Browsable(False)> Public Property ShowHeaderDate() As Boolean
        Get
            Return m_ShowHeaderDate
        End Get
        Set(ByVal Value As Boolean)
            m_ShowHeaderDate = Value
            InvalidateComponents()
        End Set
    End Property

    ''' <summary>
    ''' Win32 entry points behind the shared HideCaret and ShowCaret wrappers below.
    ''' </summary>
    Private Declare Auto Function HideCaretWin Lib "user32.dll" Alias "HideCaret" _
        (ByVal hwnd As IntPtr) As Integer
    Private Declare Auto Function ShowCaretWin Lib "user32.dll" Alias "ShowCaret" _
        (ByVal hwnd As IntPtr) As Integer

    ' Where user32 is missing (Mono on Linux) the caret is left as it is.
    Public Shared Function HideCaret(ByVal hwnd As IntPtr) As Integer
        ' Returns 0 instead of throwing when the library or entry point is absent. Any other
        ' exception still propagates.
        Try : Return HideCaretWin(hwnd) : Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException : Return 0 : End Try
    End Function
    Public Shared Function ShowCaret(ByVal hwnd As IntPtr) As Integer
        Try : Return ShowCaretWin(hwnd) : Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException : Return 0 : End Try
    End Function

#End Region

#Region " EventHandlers "

    ''' <summary>
    ''' A click on the header or on the text selects the note by showing its sizers. Deselection
    ''' comes from Container_MouseDown.
    ''' </summary>
    Private Sub Header_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Header.Click
        ShowSizers(True)
    End Sub
    ''' <summary>
    ''' With in-place editing off, each character that reaches KeyPress is marked as handled and so
    ''' never reaches the text.
    ''' </summary>
    Private Sub NotePad_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NotePad.KeyPress
        If Not m_AllowInPlaceEditing Then
            e.Handled = True
        End If
    End Sub
    Private Sub NotePad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotePad.Click
        ShowSizers(True)
    End Sub
    ''' <summary>
    ''' Reapplies the caret rule when focus leaves the text box.
    ''' </summary>
    Private Sub NotePad_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotePad.LostFocus
        If Not NotePad Is Nothing Then
            'Lock the caret if we're only going to permmit viewing.
            If Not m_AllowInPlaceEditing Then
                HideCaret(NotePad.Handle)
            Else
                ShowCaret(NotePad.Handle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles presses on the note's own surface and, through the handlers attached in Load and
    ''' AddToParent, on the parent. In either case the note is deselected.
    ''' </summary>
    Private Sub Container_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ShowSizers(False)
    End Sub
    ''' <summary>
    ''' Shows selection by widening the four border strips from 2 to 6 pixels and making the four
    ''' corner resizers visible; hiding reverses both and reapplies the caret rule. m_IsSelected is
    ''' assigned only here, in both branches, so this is the one place where selection changes.
    ''' </summary>
    Public Sub ShowSizers(ByVal bShow As Boolean)
        If bShow Then
            'Set the size of the shaders
            TopSizer.Height = 6
            LeftSizer.Width = 6
            RightSizer.Width = 6
            BottomSizer.Height = 6
            'Show the resize anchors
            TopRightResizer.Visible = True
            TopLeftResizer.Visible = True
            BottomRightResizer.Visible = True
            BottomLeftResizer.Visible = True
            'Redraw the sizers
            TopSizer.Invalidate()
            LeftSizer.Invalidate()
            RightSizer.Invalidate()
            BottomSizer.Invalidate()
            'Set the IsSelected flag
            m_IsSelected = True

        Else

            'Set the size of the shaders to a minimum value
            TopSizer.Height = 2
            LeftSizer.Width = 2
            RightSizer.Width = 2
            BottomSizer.Height = 2
            'Hide the resize anchors
            TopRightResizer.Visible = False
            TopLeftResizer.Visible = False
            BottomRightResizer.Visible = False
            BottomLeftResizer.Visible = False
            'Redraw the sizers
            TopSizer.Invalidate()
            LeftSizer.Invalidate()
            RightSizer.Invalidate()
            BottomSizer.Invalidate()
            'Set the IsSelected flag
            m_IsSelected = False
            'Lock the caret if we're only going to permmit viewing.
            If Not m_AllowInPlaceEditing Then
                HideCaret(NotePad.Handle)
            Else
                ShowCaret(NotePad.Handle)
            End If

        End If

        Header.Invalidate()
        RightHeader.Invalidate()
    End Sub

#End Region

#Region " Private methods "
    ''' <summary>
    ''' Repaints the four border strips and both header parts; the corner resizers are not included.
    ''' </summary>
    Private Sub InvalidateComponents()
        TopSizer.Invalidate()
        LeftSizer.Invalidate()
        RightSizer.Invalidate()
        BottomSizer.Invalidate()

        Header.Invalidate()
        RightHeader.Invalidate()
    End Sub
    ''' <summary>
    ''' Chooses a painting style in SkinPainter. Border ignores the skin, and XButton differs from
    ''' Header only for the StickyNote skin.
    ''' </summary>
    Private Enum ControlType
        Border
        Header
        XButton
    End Enum
    ''' <summary>
    ''' WinXP is the zero value, so an instance whose skin was never set, such as one built by the
    ''' deserialization constructor, starts as WinXP.
    ''' </summary>
    Public Enum SkinTypes
        WinXP
        StickyNote
        Caramel
        Asphalt
        Sky
        RedAlert
    End Enum
    ''' <summary>
    ''' Fills a w-by-h rectangle at the origin of the given Graphics with a two-colour gradient
    ''' running in the direction of mode. Border always uses system control colours with a raised
    ''' outer edge, whatever the skin. Other types take their colours from m_SkinType, and some
    ''' skins add a raised inner edge. Each exit path disposes the brushes it created.
    ''' </summary>
    Private Sub SkinPainter(ByRef e As Graphics, ByVal w As Integer, ByVal h As Integer, ByVal mode As LinearGradientMode, ByVal Type As ControlType)
        Dim g As Graphics = e
        Dim Gradient As LinearGradientBrush = Nothing
        Dim rect As System.Drawing.Rectangle = New Rectangle(0, 0, w, h)
        Dim sBrush As Brush = New SolidBrush(Color.Black)

        'If we are drawing a border, make it a standard border.
        If Type = ControlType.Border Then
            Gradient = New LinearGradientBrush(rect, SystemColors.Control, SystemColors.ControlLightLight, mode)
            g.FillRectangle(Gradient, rect)
            ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedOuter)
            Gradient.Dispose()
            sBrush.Dispose()
            Exit Sub
        End If

        Select Case m_SkinType
            Case SkinTypes.StickyNote
                'Create the background for a sticky note.  It is same color throughout.
                If Type = ControlType.XButton Then
                    Gradient = New LinearGradientBrush(rect, Color.White, DefaultColor, mode)
                    g.FillRectangle(Gradient, rect)
                    ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner)
                    Gradient.Dispose()
                    sBrush.Dispose()
                    Exit Sub
                End If

                Gradient = New LinearGradientBrush(rect, Color.White, DefaultColor, mode)
                g.FillRectangle(Gradient, rect)

            Case SkinTypes.WinXP
                Gradient = New LinearGradientBrush(rect, Color.White, Color.FromArgb(165, 163, 189), mode)
                g.FillRectangle(Gradient, rect)

            Case SkinTypes.Caramel
                Gradient = New LinearGradientBrush(rect, Color.FromArgb(244, 242, 235), Color.FromArgb(233, 225, 208), mode)
                g.FillRectangle(Gradient, rect)
                ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner)

            Case SkinTypes.Asphalt
                Gradient = New LinearGradientBrush(rect, Color.FromArgb(252, 252, 252), Color.FromArgb(220, 220, 220), mode)
                g.FillRectangle(Gradient, rect)
                ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner)

            Case SkinTypes.Sky
                Gradient = New LinearGradientBrush(rect, Color.FromArgb(234, 252, 255), Color.FromArgb(153, 212, 248), mode)
                g.FillRectangle(Gradient, rect)
                ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner)

            Case SkinTypes.RedAlert
                Gradient = New LinearGradientBrush(rect, Color.LightGray, Color.Red, mode)
                g.FillRectangle(Gradient, rect)

        End Select
        ' Gradient stays Nothing when m_SkinType matches no case, so it is checked before
        ' disposal.
        If Gradient IsNot Nothing Then Gradient.Dispose()
        sBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Sets NotePad's colours to match the skin and removes the borders of NotePad and HeaderBase.
    ''' A value outside the enum leaves all of them unchanged.
    ''' </summary>
    Private Sub SetNotePadBackgroundColor()
        Select Case m_SkinType
            Case SkinTypes.StickyNote
                NotePad.ForeColor = Color.Black
                NotePad.BackColor = DefaultColor
                NotePad.BorderStyle = BorderStyle.None
                HeaderBase.BorderStyle = BorderStyle.None
            Case SkinTypes.WinXP
                NotePad.ForeColor = Color.Black
                NotePad.BackColor = Color.White
                NotePad.BorderStyle = BorderStyle.None
                HeaderBase.BorderStyle = BorderStyle.None
            Case SkinTypes.Caramel
                NotePad.ForeColor = Color.Black
                NotePad.BackColor = Color.FromArgb(244, 242, 235)
                NotePad.BorderStyle = BorderStyle.None
                HeaderBase.BorderStyle = BorderStyle.None
            Case SkinTypes.Asphalt
                NotePad.ForeColor = Color.Black
                NotePad.BackColor = Color.FromArgb(248, 248, 248)
                NotePad.BorderStyle = BorderStyle.None
                HeaderBase.BorderStyle = BorderStyle.None
            Case SkinTypes.Sky
                NotePad.ForeColor = Color.Black
                NotePad.BackColor = Color.FromArgb(234, 252, 255)
                NotePad.BorderStyle = BorderStyle.None
                HeaderBase.BorderStyle = BorderStyle.None
            Case SkinTypes.RedAlert
                NotePad.ForeColor = Color.White
                NotePad.BackColor = Color.Red
                NotePad.BorderStyle = BorderStyle.None
                HeaderBase.BorderStyle = BorderStyle.None
        End Select
    End Sub

#End Region


#Region " Painters "

#Region " Borders "

    ''' <summary>
    ''' Each border strip passes its current size, so the gradient spans 2 or 6 pixels across
    ''' depending on selection. Top and bottom strips shade vertically; left and right strips shade
    ''' horizontally.
    ''' </summary>
    Private Sub TopSizer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TopSizer.Paint
        SkinPainter(e.Graphics, TopSizer.Width, TopSizer.Height, LinearGradientMode.Vertical, ControlType.Border)
    End Sub

    Private Sub LeftSizer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LeftSizer.Paint
        SkinPainter(e.Graphics, LeftSizer.Width, LeftSizer.Height, LinearGradientMode.Horizontal, ControlType.Border)
    End Sub

    Private Sub RightSizer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles RightSizer.Paint
        SkinPainter(e.Graphics, RightSizer.Width, RightSizer.Height, LinearGradientMode.Horizontal, ControlType.Border)
    End Sub
    Private Sub BottomSizer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BottomSizer.Paint
        SkinPainter(e.Graphics, BottomSizer.Width, BottomSizer.Height, LinearGradientMode.Vertical, ControlType.Border)
    End Sub
#End Region

#Region " Header "
    ''' <summary>
    ''' Paints the skin gradient, then draws the title at offset (2, 2) in an underlined copy of
    ''' Header's font and a skin-specific colour. With ShowHeaderDate on, the current short date is
    ''' appended, so a title of Notes shows as "Notes - [date]" and follows today's date rather than
    ''' a stored one.
    ''' </summary>
    Private Sub Header_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Header.Paint
        Dim sHeaderText As String
        SkinPainter(e.Graphics, Header.Width, Header.Height, LinearGradientMode.Vertical, ControlType.Header)

        Dim onFont As Font = New Font(Header.Font, FontStyle.Underline)
        Dim g As Graphics = e.Graphics
        Dim pBrush As Brush = Nothing
        Select Case m_SkinType
            Case SkinTypes.StickyNote
                pBrush = New SolidBrush(Color.Black)
            Case SkinTypes.WinXP
                pBrush = New SolidBrush(Color.Black)
            Case SkinTypes.Caramel
                pBrush = New SolidBrush(Color.Black)
            Case SkinTypes.Asphalt
                pBrush = New SolidBrush(Color.SteelBlue)
            Case SkinTypes.Sky
                pBrush = New SolidBrush(Color.Navy)
            Case SkinTypes.RedAlert
                pBrush = New SolidBrush(Color.White)
        End Select

        If m_ShowHeaderDate Then
            sHeaderText = m_HeaderText & " - [" & Now.ToShortDateString & "]"
        Else
            sHeaderText = m_HeaderText
        End If

        ' Both GDI objects made here are disposed. pBrush is set for all six SkinTypes values.
        g.DrawString(sHeaderText, onFont, pBrush, 2, 2)
        onFont.Dispose()
        pBrush.Dispose()
    End Sub

#End Region

#End Region

#Region " Move and Resize Logic "

    ''' <summary>
    ''' Fires for drags started from the header or the border strips, as well as for Location
    ''' changes made in code.
    ''' </summary>
    Private Sub StickyNote_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        'Raise an event to request the painting of objects.
        RaiseEvent RepaintObjects()
    End Sub
    'Handles custom moving of the sticky note
    Private Sub TopSizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopSizer.MouseDown
        ' ReleaseCapture drops the mouse capture the strip took on the press. The message then
        ' makes Windows run its own move loop for the note, as if its caption were being dragged.
        ' Only the left button starts a move.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    Private Sub LeftSizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LeftSizer.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    Private Sub RightSizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RightSizer.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    Private Sub BottomSizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomSizer.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    ''' <summary>
    ''' Pressing the header both selects the note and starts a caption drag.
    ''' </summary>
    Private Sub Header_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Header.MouseDown
        ShowSizers(True)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub
    'Handles resizing of the sticky note
    Private Sub TopLeftResizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopLeftResizer.MouseDown
        ' Starts a resize and records the press point relative to the resizer; the MouseMove
        ' handlers measure their offsets from it.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_IsResizing = True
            m_PreviousX = e.X
            m_PreviousY = e.Y
        End If
    End Sub

    Private Sub TopLeftResizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopLeftResizer.MouseMove
        ' Both limits are checked before m_IsResizing, so plain hovering also exits early.
        ' Example: with Height 100, a press at Y 5 and a move to Y 15 give an offset of 10, so
        ' Height becomes 90 and Top moves down 10, keeping the bottom edge fixed. An offset of 60
        ' would give 40 and is rejected.
        If (Me.Height - (e.Y - m_PreviousY)) <= MIN_WINDOW_SIZE Then Exit Sub
        If (Me.Width - (e.X - m_PreviousX)) <= MIN_WINDOW_SIZE Then Exit Sub

        ' The top and left edges move opposite to the size change, so the bottom-right corner
        ' stays where it is.
        If m_IsResizing Then
            Me.Height = Me.Height - (e.Y - m_PreviousY)
            If Me.Height > MIN_WINDOW_SIZE Then
                Me.Top = Me.Top + (e.Y - m_PreviousY)
                Me.Width = Me.Width - (e.X - m_PreviousX)
            End If
            If Me.Width > MIN_WINDOW_SIZE Then
                Me.Left = Me.Left + (e.X - m_PreviousX)
            End If
            InvalidateComponents()
            RaiseEvent RepaintObjects()
        End If
    End Sub

    ''' <summary>
    ''' Clears the shared resize flag and repaints.
    ''' </summary>
    Private Sub TopLeftResizer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopLeftResizer.MouseUp
        m_IsResizing = False

        InvalidateComponents()
        RaiseEvent RepaintObjects()
    End Sub

    Private Sub TopRightResizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopRightResizer.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_IsResizing = True
            m_PreviousX = e.X
            m_PreviousY = e.Y
        End If
    End Sub

    Private Sub TopRightResizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopRightResizer.MouseMove
        ' Height shrinks as the pointer moves down while width grows as it moves right, so the
        ' bottom-left corner stays put.
        If (Me.Height - (e.Y - m_PreviousY)) <= MIN_WINDOW_SIZE Then Exit Sub
        If (Me.Width + (e.X - m_PreviousX)) <= MIN_WINDOW_SIZE Then Exit Sub

        If m_IsResizing Then
            Me.Height = Me.Height - (e.Y - m_PreviousY)
            If Me.Height > MIN_WINDOW_SIZE Then
                Me.Top = Me.Top + (e.Y - m_PreviousY)
                Me.Width = Me.Width + (e.X - m_PreviousX)
            End If
            InvalidateComponents()
            RaiseEvent RepaintObjects()
        End If
    End Sub

    Private Sub TopRightResizer_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopRightResizer.MouseUp
        m_IsResizing = False
        InvalidateComponents()
        RaiseEvent RepaintObjects()
    End Sub
    Private Sub BottomLeftResizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomLeftResizer.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_IsResizing = True
            m_PreviousX = e.X
            m_PreviousY = e.Y
        End If
    End Sub

    Private Sub BottomLeftResizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomLeftResizer.MouseMove
        ' Height grows with downward motion, width shrinks with rightward motion, and Left shifts
        ' by the same offset to keep the right edge fixed.
        If (Me.Height + (e.Y - m_PreviousY)) <= MIN_WINDOW_SIZE Then Exit Sub
        If (Me.Width - (e.X - m_PreviousX)) <= MIN_WINDOW_SIZE Then Exit Sub

        If m_IsResizing Then
            Me.Height = Me.Height + (e.Y - m_PreviousY)
            Me.Width = Me.Width - (e.X - m_PreviousX)

            If Me.Width > MIN_WINDOW_SIZE Then
                Me.Left = Me.Left + (e.X - m_PreviousX)
            End If

            InvalidateComponents()
            RaiseEvent RepaintObjects()
        End If
    End Sub

    Private Sub BottomLeftResizer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomLeftResizer.MouseUp
        m_IsResizing = False
        InvalidateComponents()
        RaiseEvent RepaintObjects()
    End Sub
    Private Sub BottomRightResizer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomRightResizer.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_IsResizing = True
            m_PreviousX = e.X
            m_PreviousY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' No position change is needed here: both offsets add straight to Height and Width. Example:
    ''' with Width 200, a press at X 3 and a move to X 13 give Width 210.
    ''' </summary>
    Private Sub BottomRightResizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomRightResizer.MouseMove
        If (Me.Height + (e.Y - m_PreviousY)) <= MIN_WINDOW_SIZE Then Exit Sub
        If (Me.Width + (e.X - m_PreviousX)) <= MIN_WINDOW_SIZE Then Exit Sub

        If m_IsResizing Then
            Me.Height = Me.Height + (e.Y - m_PreviousY)
            Me.Width = Me.Width + (e.X - m_PreviousX)
            InvalidateComponents()
            RaiseEvent RepaintObjects()
        End If
    End Sub

    ''' <summary>
    ''' Also attached to the parent's MouseUp in Load and AddToParent, so releasing the button over
    ''' the parent clears m_IsResizing for whichever corner was being dragged.
    ''' </summary>
    Private Sub BottomRightResizer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BottomRightResizer.MouseUp
        m_IsResizing = False
        InvalidateComponents()
        RaiseEvent RepaintObjects()
    End Sub

#End Region

#Region " Sticky Note Editor Logic "
    ''' <summary>
    ''' Opens a modal StickyNoteEditor seeded with the current values. When its Status is True, the
    ''' results are applied through the public properties so their side effects run: SkinType
    ''' repaints the header and recolours NotePad, FontSize rebuilds the font, and HeaderToolTip
    ''' resets the tooltip. The dialog is disposed whether or not the changes were accepted.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        'Don't let them pop more than one
        If m_EditMode Then Exit Sub

        Dim PropertyEditor As StickyNoteEditor = New StickyNoteEditor(m_HeaderText, m_SkinType, NotePad.WordWrap, NotePad.Font.Size, NotePad.Text, Height, Width, HeaderToolTip)

        PropertyEditor.ShowDialog()
        If PropertyEditor.Status Then
            Me.HeaderText = PropertyEditor.HeaderText
            Me.SkinType = PropertyEditor.Skin
            Me.WordWrap = PropertyEditor.WrapText
            Me.Text = PropertyEditor.StickyNoteText
            Me.FontSize = PropertyEditor.FontSize
            Me.Height = PropertyEditor.StickyNoteHeight
            Me.Width = PropertyEditor.StickyNoteWidth
            Me.HeaderToolTip = PropertyEditor.BubbleHelpText
        End If
        PropertyEditor.Dispose()
    End Sub
#End Region

#Region " Delete Sticky Note "

    ''' <summary>
    ''' Asks for confirmation, then detaches the parent handlers and removes the note from the
    ''' parent's Controls.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'Don't let them close the control if we're editing the properties
        If m_EditMode Then Exit Sub
        If MsgBox("This will permanently remove this sticky note" & Chr(13) & Chr(10) & "Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Close Sticky Note") = MsgBoxResult.No Then Exit Sub
        Try
            If TypeOf m_Parent Is Form Then
                ' Both Load and AddToParent may have attached the parent handlers.
                RemoveHandler CType(m_Parent, Form).MouseUp, AddressOf BottomRightResizer_MouseUp
                RemoveHandler CType(m_Parent, Form).MouseDown, AddressOf Container_MouseDown
                RemoveHandler CType(m_Parent, Form).MouseUp, AddressOf BottomRightResizer_MouseUp
                RemoveHandler CType(m_Parent, Form).MouseDown, AddressOf Container_MouseDown
                CType(m_Parent, Form).Controls.Remove(Me)
            ElseIf TypeOf m_Parent Is Panel Then
                RemoveHandler CType(m_Parent, Panel).MouseUp, AddressOf BottomRightResizer_MouseUp
                RemoveHandler CType(m_Parent, Panel).MouseDown, AddressOf Container_MouseDown
                RemoveHandler CType(m_Parent, Panel).MouseUp, AddressOf BottomRightResizer_MouseUp
                RemoveHandler CType(m_Parent, Panel).MouseDown, AddressOf Container_MouseDown
                CType(m_Parent, Panel).Controls.Remove(Me)
            Else
                Try
                    RemoveHandler CType(m_Parent, ContainerControl).MouseUp, AddressOf BottomRightResizer_MouseUp
                    RemoveHandler CType(m_Parent, ContainerControl).MouseDown, AddressOf Container_MouseDown
                    RemoveHandler CType(m_Parent, ContainerControl).MouseUp, AddressOf BottomRightResizer_MouseUp
                    RemoveHandler CType(m_Parent, ContainerControl).MouseDown, AddressOf Container_MouseDown
                    CType(m_Parent, ContainerControl).Controls.Remove(Me)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
        Finally
            ' Raised in Finally, so listeners get the alias even if detaching or removal threw. It
            ' is not raised when the user answers No or when edit mode is on.
            RaiseEvent StickyNoteClosed(m_Alias)
        End Try

    End Sub

#End Region

End Class
