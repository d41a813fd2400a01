' Turns a rich text box into a code editor that recolours words from a keyword table as the user
' types, and that asks a code-metadata object for method lists to show in popups. Key events drive
' the work: KeyDown flags copy and paste, KeyPress handles copying, reparsing after Enter and the
' method list after "(", and KeyUp either recolours the whole text after a paste or only the word
' before the caret. The whole-text, visible-lines and last-word passes share one rule set. An odd
' number of quotes earlier on the line means the word is inside a string. An apostrophe outside
' strings starts a green comment. Any other word goes to SetWordAttributes for its keyword colour.
' Callers wrap the passes in a reference-counted redraw freeze, and every colour change goes
' through FormatText, which puts the caller's selection back.
Namespace ValteTia
Public Class WelroVel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Custom is only a starting value: the end of the constructor switches the language to
        ' VisualBasic and turns VB comment detection on.
        m_SyntaxLanguage = SyntaxLanguages.Custom
        m_PopupListEnabled = True
        m_IsCopying = False
        m_IsPasting = False
        ' The keyword table starts empty, so no word gets a keyword colour until
        ' BuildVBKeywordList, BuildSQLKeywordList or the Keywords setter fills it.
        TheKeywords = New KeywordCollection

        Dim fm As FontFamily = FontFamily.GenericMonospace

        ' SetWordAttributes sets this same 10-point monospace font again whenever a word is not a
        ' keyword, so this is the font that plain text keeps returning to.
        Me.Font = New Font(fm, 10, FontStyle.Regular)

        Me.WordWrap = False
        Me.AcceptsTab = True
        Me.AllowDrop = False
        Me.AutoWordSelection = False
        Me.BulletIndent = 0
        Me.DetectUrls = False
        Me.ShowSelectionMargin = False
        Me.ForeColor = System.Drawing.Color.Black
        Me.BackColor = System.Drawing.Color.White
        Me.MaxLength = Int32.MaxValue
        Me.Multiline = True
        Me.ScrollBars = RichTextBoxScrollBars.Both
        Me.ZoomFactor = 1.0!
        'Add any initialization after the InitializeComponent() call
        put = New CyleVik.ValteTia.PopUpText(Me)

        Dim myAppDomainDirectory As String

        myAppDomainDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' A trailing backslash is ensured so that "MetaData\" is added as a subfolder instead of
        ' being glued onto the last folder name.
        If myAppDomainDirectory(myAppDomainDirectory.Length - 1) <> "\" Then
            myAppDomainDirectory = myAppDomainDirectory & "\"
        End If

        myAppDomainDirectory &= "MetaData\"

        ' If the MetaData folder cannot be created, the path falls back to the application base
        ' folder itself, again with a trailing backslash, so the metadata object always gets a
        ' folder path ending in "\".
        If Not System.IO.Directory.Exists(myAppDomainDirectory) Then
            Try
                System.IO.Directory.CreateDirectory(myAppDomainDirectory)
            Catch
                myAppDomainDirectory = AppDomain.CurrentDomain.BaseDirectory
                If myAppDomainDirectory(myAppDomainDirectory.Length - 1) <> "\" Then
                    myAppDomainDirectory = myAppDomainDirectory & "\"
                End If
            End Try
        End If

        corlib = Nothing
        ' The metadata object gets the chosen folder. Its LoadMessage events are relayed unchanged
        ' through LoadMessageEvent to this control's own LoadMessages event.
        corlib = New VISEditor.PrideTec.CRCorLibMethods(myAppDomainDirectory, True)
        AddHandler corlib.LoadMessage, AddressOf LoadMessageEvent

        ' The popup list shows and returns items by their Display member and uses image 6 of
        ' ImageList1. Its KeyInserted event goes to puKeyPress, the same handler that typed keys
        ' reach, so a key inserted from the list gets the same Enter and "(" handling.
        pu = New PopUpTypesList(Me)
        If pu IsNot Nothing Then
            pu.ImageList = ImageList1
            pu.ImageIndex = 6
            pu.DisplayMember = "Display"
            pu.ValueMember = "Display"
            pu.Font = New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)
            pu.BackColor = Color.White
            pu.IncludeLeadingSpace = False
            pu.BorderStyle = BorderStyle.Fixed3D
            pu.AppendSelected = True
            AddHandler pu.KeyInserted, AddressOf puKeyPress
        End If

        ' These two settings replace the defaults chosen above, so a new control starts in Visual
        ' Basic mode and paints apostrophe comments green.
        Me.m_SyntaxLanguage = SyntaxLanguages.VisualBasic
        Me.m_VBComments = True
    End Sub

#Region "Properties and Events"

    'passes the windows message on unless it is the throw-away message.
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            ' Messages with the THROWAWAYMSG number are dropped and never reach the base handler.
            ' Any exception thrown by the base handler is swallowed.
            If m.Msg <> THROWAWAYMSG Then
                MyBase.WndProc(m)
            End If

        Catch oops As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reports the visible span as two character indices, each found by going back two line feeds
    ''' with RtfJumpLines. The first starts from the character at the top-left corner, the second
    ''' from the character at the point (Left, Top + Height). Each index is usually the start of the
    ''' line above the given one. The result goes out through LoadMessages as text such as "LT: 0  -
    ''' RB:120".
    ''' </summary>
    Private Sub RaiseScrollMessage()
        Dim bottom As Integer
        Dim top As Integer
        Dim s As String
        Dim p As Point

        p = New Point()

        s = Me.Text
        p.X = 0
        p.Y = 0
        top = RtfJumpLines(s, 2, Me.GetCharIndexFromPosition(p), Directions.Backward)

        p.X = Me.Left
        p.Y = Me.Top + Me.Height

        bottom = RtfJumpLines(s, 2, Me.GetCharIndexFromPosition(p), Directions.Backward)

        RaiseEvent LoadMessages(Me, "LT: " & top & "  -  RB:" & bottom)
    End Sub

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property ReflectionClass() As VISEditor.PrideTec.CRCorLibMethods
        Get
            Return corlib
        End Get
        Set(ByVal Value As VISEditor.PrideTec.CRCorLibMethods)
            corlib = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As Font)
            MyBase.Font = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            MyBase.BackColor = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As Color)
            MyBase.ForeColor = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AutoSize = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Property Multiline() As Boolean
        Get
            Return MyBase.Multiline
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Multiline = Value
        End Set
    End Property

    'can be set by user to either enable/disable the popupList
    Private m_PopupListEnabled As Boolean
    <System.ComponentModel.Category("Custom"), System.ComponentModel.DescriptionAttribute("Determines whether the popup list is enabled")> _
    Public Property SyntaxPopupListEnabled() As Boolean
        Get
            Return m_PopupListEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_PopupListEnabled = Value
        End Set
    End Property

    'can be set by user to specify whether autoformatting should look for VB style comments
    Private m_VBComments As Boolean = False
    <System.ComponentModel.DescriptionAttribute("Determines if the control will detect VB style comments in the code"), _
    System.ComponentModel.Category("Custom")> _
    Public Property VBComments() As Boolean
        Get
            Return m_VBComments
        End Get
        Set(ByVal value As Boolean)
            m_VBComments = value
        End Set
    End Property

    Private WithEvents pu As PopUpTypesList

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property SyntaxPopupList() As PopUpTypesList
        Get
            Return pu
        End Get
        Set(ByVal Value As PopUpTypesList)
            pu = Value
        End Set
    End Property

    'enum specifying whether Syntax highlighting is of the type VB or CSharp
    Private m_SyntaxLanguage As SyntaxLanguages
    Public Enum SyntaxLanguages
        Custom = 0
        VisualBasic = 1
        CSharp = 2
    End Enum


    'Can be set by user either in the designer or at runtime to specify a different language
    <System.ComponentModel.Category("Custom"), System.ComponentModel.DescriptionAttribute("Determines the language to use for syntax highlighting")> _
    Public Property SyntaxLanguage() As SyntaxLanguages
        Get
            Return m_SyntaxLanguage

        End Get
        Set(ByVal Value As SyntaxLanguages)
            m_SyntaxLanguage = Value
        End Set
    End Property

    Private NL As String = vbCrLf

    ''' <summary>
    ''' NL is a two-character string, so in this Char array it gives only its first character, the
    ''' carriage return. Every word search in FindWord and GetLastWord splits on these characters.
    ''' </summary>
    Private wordSeparators() As Char = New Char() {";"c, " "c, ","c, ":"c, _
    "!"c, "@"c, "#"c, "$"c, "%"c, "^"c, "&"c, "*"c, "("c, ")"c, "["c, "]"c, "<"c, ">"c, "/"c, """"c, ControlChars.Lf, ControlChars.Tab, NL, ControlChars.Back}

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property Separators() As Char()
        Get
            Return wordSeparators
        End Get
        Set(ByVal Value() As Char)
            ' A null or empty array is refused, so FindWord and GetLastWord always have at least
            ' one separator to search for.
            If Value Is Nothing Then
                Throw New ArgumentNullException
            End If
            If (Value.Length = 0) Then
                Throw New ArgumentException("The array must contain at least one character.")
            End If
            wordSeparators = CType(Value, Char())
        End Set
    End Property

    ''' <summary>
    ''' FormatLastWordOnly sets this to the word it last examined, which may be an empty string or a
    ''' single space.
    ''' </summary>
    Private m_LastWord As String

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property LastWord() As String
        Get
            Return m_LastWord
        End Get
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            ' Assigning Text recolours the whole document at once with painting frozen, so text
            ' loaded from code gets the same highlighting as typed text.
            ForcedKeyPress()
        End Set
    End Property

    'Collection of VB keywords
    Private TheKeywords As KeywordCollection

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property Keywords() As KeywordCollection
        Get
            Return TheKeywords
        End Get
        Set(ByVal Value As KeywordCollection)
            ' Nothing is refused because SetWordAttributes indexes the collection for every word
            ' it colours.
            If Value Is Nothing Then
                Throw New ArgumentNullException
            End If
            TheKeywords = Value

        End Set
    End Property

    ''' <summary>
    ''' Raised from cwKeyUp after a key release has recoloured the word before the caret, always
    ''' with the Bottom location.
    ''' </summary>
    Event SyntaxKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal loc As PopUpTypesList.PopupListLocations)
    ''' <summary>
    ''' Carries both the messages relayed from the metadata object and the span text built by
    ''' RaiseScrollMessage.
    ''' </summary>
    Event LoadMessages(ByVal sender As Object, ByVal msg As String)

#End Region

#Region " CorLib Interface "
    Private MethodList As ArrayList
    Private corlib As VISEditor.PrideTec.CRCorLibMethods
    ''' <summary>
    ''' Replaces the metadata object and passes the same instance to the popup list. The LoadMessage
    ''' handler added in the constructor is not attached to the new instance here.
    ''' </summary>
    Public Sub SetCorlib(ByRef cl As VISEditor.PrideTec.CRCorLibMethods)
        corlib = cl
        pu.SetCorLib(corlib)
    End Sub

    Public Sub InitCorlib(ByVal language As VISEditor.PrideTec.CRCorLibMethods.SyntaxLanguages)
        ' Does nothing when no metadata object is set. Otherwise the object is initialised for the
        ' given language before the popup list receives it again.
        If Not corlib Is Nothing Then
            corlib.InitControl(language)
            pu.SetCorLib(corlib)
        End If
    End Sub
#End Region

    Public Sub AddTrigger(ByVal sTriggerString As String, ByVal al As ArrayList)
        If pu IsNot Nothing Then
            ' The ArrayList is copied to an array and paired with the trigger string in a
            ' TriggerItem. Nothing is added when no popup list exists.
            pu.AddTrigger(New VISEditor.ValteTia.PopUpTypesList.TriggerItem(sTriggerString, al.ToArray))
        End If
    End Sub

    ''' <summary>
    ''' Recolours the whole text without touching the redraw freeze, for callers that already hold
    ''' one, such as the paste path in cwKeyUp. Exceptions are swallowed.
    ''' </summary>
    Public Sub ForcedKeyPressNoFreeze()
        Try
            Me.ApplyFormatsToAll(" "c)
        Catch
        Finally
        End Try
    End Sub

    'Forces KeyPress event to get invoked
    Public Sub ForcedKeyPress()
        ' The freeze taken here is always released in Finally, so the freeze count goes back to
        ' its old value even when recolouring throws.
        Me.FreezePainting(Me) = True
        Try
            Me.ApplyFormatsToAll(" "c)
        Catch
        Finally
            Me.FreezePainting(Me) = False
        End Try

    End Sub

    ''' <summary>
    ''' Per-key variant: only the word before the caret is recoloured. The freeze and release pair
    ''' works the same way as in the public overload.
    ''' </summary>
    Private Sub ForcedKeyPress(ByVal sender As Object, ByVal e As KeyEventArgs)
        Me.FreezePainting(Me) = True
        Try
            FormatLastWordOnly(Chr(e.KeyCode))
        Catch

        Finally
            Me.FreezePainting(Me) = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs when Enter is pressed and when Up or Down is released. If the line above the caret's
    ''' line contains "Dim", "Public" or "Private", the whole text is handed to the metadata
    ''' object's ParseVBCodeBlock with a line-feed separator. A caret on the first line gives index
    ''' -1, which fails the range test, so nothing is parsed. Errors are swallowed.
    ''' </summary>
    Private Sub ParseCode()
        Try
            Dim s As String = Me.Text
            Dim CurrentLine As Integer

            CurrentLine = Me.GetLineFromCharIndex(Me.SelectionStart)
            If (CurrentLine - 1) >= 0 And (CurrentLine - 1) <= Me.Lines.GetUpperBound(0) Then
                Dim ln As String = Me.Lines(CurrentLine - 1)
                If InStr(ln, "Dim") > 0 Or InStr(ln, "Public") > 0 Or InStr(ln, "Private") > 0 Then
                    corlib.ParseVBCodeBlock(s, ControlChars.Lf)
                End If
            End If
        Catch oops As Exception
        End Try

    End Sub

    Public Sub LoadMessageEvent(ByVal sender As Object, ByVal msg As String)
        RaiseEvent LoadMessages(sender, msg)
    End Sub

    Private LastChar As Char

    Private put As PopUpText

    ''' <summary>
    ''' Entry point for typed characters. A pending Ctrl+C is handled here, and every other key goes
    ''' on to puKeyPress.
    ''' </summary>
    Private Sub cwKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress

        If e.KeyChar = ControlChars.Back Then
            ' While a backspace is handled, the popup list's OverrideShow is set, and Finally
            ' clears it again whatever path is taken.
            If pu IsNot Nothing Then pu.OverrideShow = True
        End If

        Try
            If m_IsCopying Then
                m_IsCopying = False
                Dim innertext As String = ""

                innertext = Me.SelectedText()
                ' The box holds line feeds alone, so they are widened to CR LF before the
                ' selection goes to the clipboard. Setting Handled stops the key from reaching the
                ' text.
                Clipboard.SetDataObject(innertext.Replace(ControlChars.Lf, vbCrLf), True)
                e.Handled = True
            Else
                puKeyPress(sender, e)
            End If


        Catch
        Finally
            If pu IsNot Nothing Then
                pu.OverrideShow = False
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Remembers every typed character in LastChar, which cwKeyUp reads. Enter (CR or LF) triggers
    ''' ParseCode and nothing else. "(" asks the metadata object for the method list of the word
    ''' before the caret.
    ''' </summary>
    Private Sub puKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Try
            LastChar = e.KeyChar
            If e.KeyChar = ControlChars.Cr Then
                ParseCode()

                Exit Sub
            End If
            If e.KeyChar = ControlChars.Lf Then
                ParseCode()
                Exit Sub
            End If

            If e.KeyChar = "("c Then
                If put IsNot Nothing Then
                    If corlib IsNot Nothing Then

                        ' No list is requested until the metadata object reports that loading has
                        ' finished.
                        If Not (corlib.DoneLoading()) Then Exit Sub

                        Dim NewKey As Boolean
                        Dim ParenLines As Integer
                        Dim len As Integer
                        Dim st As Integer
                        Dim prevStart As Integer
                        Dim prevLength As Integer

                        ' KeyPress runs before the "(" is inserted, so the caret sits right after
                        ' the method name. For "x = New Foo" with the caret after "Foo",
                        ' GetLastWord gives st = 8 and len = 3.
                        Me.GetLastWord(Me.Text, Me.SelectionStart, st, len)
                        Dim method As String = Me.Text.Substring(st, len)

                        Try
                            ' Starting from the method's first character, GetLastWord skips the
                            ' separator in front of it and returns the word before. In "New Foo",
                            ' st = 4 gives prevStart 0 and prevLength 3, so NewKey becomes True.
                            ' With no earlier word, for example a method at the start of the text,
                            ' the lookup throws and NewKey stays False.
                            Me.GetLastWord(Me.Text, st, prevStart, prevLength)
                            Dim prevWord As String = Me.Text.Substring(prevStart, prevLength)

                            If prevWord.Trim.ToUpper = "NEW" Then
                                NewKey = True
                            Else
                                NewKey = False
                            End If


                        Catch oops As Exception
                            ' NOTHING TO TEST FOR (CLEAR OUT THE '(' IN THE TEXTBOX)
                            NewKey = False
                        End Try

                        ' The returned list is handed to the PopUpText as its ShowMethods before
                        ' ShowList is called.
                        Dim ml As ArrayList = corlib.GetMethodCompletion(method, NewKey)

                        put.ShowMethods = ml
                        put.ShowList()
                    End If
                End If
            End If

        Catch
        End Try
    End Sub

    Private m_IsPasting As Boolean
    Private m_IsCopying As Boolean
    Private m_PastingPos As Long
    ''' <summary>
    ''' Only sets flags for Ctrl+V and Ctrl+C and records the caret. KeyPress handles a pending
    ''' copy, and KeyUp handles a pending paste.
    ''' </summary>
    Private Sub cwKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.Control And e.KeyCode = Keys.V Then
            m_IsPasting = True
            m_PastingPos = Me.SelectionStart
        End If
        If e.Control And e.KeyCode = Keys.C Then
            m_IsCopying = True
            m_PastingPos = Me.SelectionStart
        End If

    End Sub

    Private Const WM_SETREDRAW As Integer = &HB

    Private Declare Function SendMessageAPI Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' A mutable counter is kept, so nested freezes of one control share a single count stored in
    ''' the table.
    ''' </summary>
    Private Class PaintFrozenCount
        Public Count As Integer
    End Class
    ''' <summary>
    ''' Keyed by the control's hash code, so calls that pass the same control share one entry.
    ''' </summary>
    Private mPaintFrozenHT As New Hashtable
    ''' <summary>
    ''' Reference-counted redraw switch. Only the first freeze turns drawing off and only the last
    ''' release turns it back on. For example, freezing twice and releasing twice sends just two
    ''' messages: one at count 0 to 1 and one at count 1 to 0.
    ''' </summary>
    Default Public Property FreezePainting(ByVal vControl As Control) As Boolean
        Get
            If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                Return False
            Else
                ' A control counts as frozen while its count is above zero. A control with no
                ' entry has never been frozen or has been fully released.
                Return CType(mPaintFrozenHT(vControl.GetHashCode), PaintFrozenCount).Count > 0
            End If
        End Get
        Set(ByVal FreezePaint As Boolean)
            Dim FozenCount As PaintFrozenCount
            If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                mPaintFrozenHT(vControl.GetHashCode) = New PaintFrozenCount
            End If
            FozenCount = CType(mPaintFrozenHT(vControl.GetHashCode), PaintFrozenCount)
            ' A freeze is counted only while the handle exists and the control is visible. For a
            ' hidden control the entry is created, but the count stays 0 and no message is sent.
            If FreezePaint And vControl.IsHandleCreated And vControl.Visible Then
                If FozenCount.Count = 0 Then
                    SendMessageAPI(vControl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
                End If
                FozenCount.Count += 1
            End If

            If Not FreezePaint Then
                ' A release with nothing to release is ignored, so an unmatched False cannot drive
                ' the count below zero.
                If FozenCount.Count = 0 Then Exit Property
                FozenCount.Count -= 1
                If FozenCount.Count = 0 Then
                    ' When the last freeze is released, drawing is switched back on and the
                    ' control and its children are invalidated so the changes made while frozen
                    ' get painted. The entry is then dropped.
                    SendMessageAPI(vControl.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
                    vControl.Invalidate(True)
                    mPaintFrozenHT.Remove(vControl.GetHashCode)
                End If
            End If
        End Set
    End Property

    Private LastKeyUp As Keys
    ''' <summary>
    ''' After a paste, the whole text is recoloured once. After any other key, only the word before
    ''' the caret is recoloured and SyntaxKeyUp is raised. Exceptions are swallowed.
    ''' </summary>
    Private Sub cwKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Dim objData As IDataObject
        objData = Clipboard.GetDataObject()
        Dim startposition As Integer
        Try

            '' WHEN PASTING ::: KEY SPECS 
            If m_IsPasting Then
                Try


                    Dim gsp As New Point
                    Dim epprt As New Point
                    Dim lineheight As Integer
                    Dim strt As Integer
                    Dim enp As Integer

                    gsp.X = Me.Left
                    gsp.Y = Me.Top
                    epprt.X = Me.Left
                    epprt.Y = Me.Top + Me.Height

                    '' CANCEL THE PASTE FLAG ............
                    m_IsPasting = False

                    '' UPDATE TO PREVENT LINE FEEDS
                    Me.FreezePainting(Me) = True
                    ' The caret is saved before the whole text is recoloured. Then it is placed at
                    ' the character under the point (Left, Top + Height) and moved back to its
                    ' saved position, with nothing selected in either case. The freeze taken above
                    ' keeps these moves from being drawn.
                    startposition = Me.SelectionStart
                    strt = Me.GetCharIndexFromPosition(gsp)
                    enp = Me.GetCharIndexFromPosition(epprt)
                    Me.ForcedKeyPressNoFreeze()
                    Me.SelectionStart = enp
                    Me.SelectionLength = 0
                    Me.SelectionStart = startposition
                    Me.SelectionLength = 0
                Catch

                Finally
                    Me.FreezePainting(Me) = False
                End Try
            Else

                Dim sp As Integer
                Dim ep As Integer
                Dim botindex As Integer
                Dim lineheight As Integer
                Dim gsp As New Point
                Dim epprt As New Point
                Dim ch As Char

                gsp.X = Me.Left
                gsp.Y = Me.Top
                epprt.X = Me.Left
                epprt.Y = Me.Top + Me.Height


                ' Up and down arrows reparse declarations, except straight after "&" or "(" (the
                ' characters of their key codes, 38 and 40). LastChar is then set to the arrow's key
                ' code.
                If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                    If LastChar <> "&"c And LastChar <> "(" Then
                        ParseCode()
                        ' Recording the arrow key's character in LastChar means a second Up or
                        ' Down in a row does not trigger another parse.
                        LastChar = Chr(e.KeyCode)
                    End If
                End If


                ' Arrow keys and the Control key itself never reformat. A released C is
                ' reformatted only if the previous key released was not Control.
                If (e.KeyCode <> Keys.Down) Then
                    If Not (e.KeyCode = Keys.Left) Then
                        If Not (e.KeyCode = Keys.Right) Then
                            If Not (e.KeyCode = Keys.Up) Then
                                ' Exit Sub inside Try still runs the Finally block, so releasing
                                ' Control alone is still recorded in LastKeyUp.
                                If e.KeyCode = Keys.ControlKey Then Exit Sub
                                If e.KeyCode = Keys.C Then
                                    If LastKeyUp <> Keys.ControlKey Then
                                        ForcedKeyPress(sender, e)
                                        RaiseEvent SyntaxKeyUp(sender, e, PopUpTypesList.PopupListLocations.Bottom)
                                    End If
                                Else
                                    ForcedKeyPress(sender, e)
                                    RaiseEvent SyntaxKeyUp(sender, e, PopUpTypesList.PopupListLocations.Bottom)
                                End If
                            End If
                        End If
                    End If
                End If

            End If

        Catch

        Finally
            ' Runs on every path, so LastKeyUp always holds the key from the previous release.
            ' After Control is released, for example, the next release of C is not recoloured.
            LastKeyUp = e.KeyCode
        End Try
    End Sub


    ''' <summary>
    ''' Counts "(" characters from the start of the caret's line up to, but not including, the
    ''' character just before the caret. For the text "Foo(a, (b" with the caret at 9, ep is 8, the
    ''' line starts at 0, and "Foo(a, (" gives 2.
    ''' </summary>
    Private Function CountOpenParens() As Integer
        Dim cnt As Integer
        Dim ls As String
        Dim sp As Integer
        Dim i As Integer

        Dim ep As Integer
        cnt = 0
        ep = Me.SelectionStart - 1
        sp = Me.RtfJumpLines(Me.Text, 1, ep, Directions.Backward)
        ls = Me.Text.Substring(sp, ep - sp)
        If InStr(ls, "(") Then
            For i = 0 To ls.Length - 1
                Try
                    If (ls(i) = "(") Then
                        cnt += 1
                    End If
                Catch oops As Exception
                    Exit For
                End Try
            Next
        End If

        Return cnt
    End Function

    ''' <summary>
    ''' Recolours only the word that ends at the caret, using the same string and comment rules as
    ''' the full passes. The word is first reset to plain colour, so a word that stopped being a
    ''' keyword loses its colour.
    ''' </summary>
    Public Sub FormatLastWordOnly(ByVal lastChar As Char)
        Dim prevln As Integer
        Dim k As Integer
        Dim inThick As Boolean = False
        Dim ep As Integer
        Dim ls As String
        Dim sp As Integer
        Dim cmcnt As Integer
        Dim lwlen As Integer
        Dim prevNoPaint As Boolean = False

        cmcnt = 0

        Me.GetLastWord(Me.Text, Me.SelectionStart, sp, lwlen)
        Me.FormatText(sp, lwlen, Me.ForeColor, Me.Font)

        Dim TheWord As String = Me.Text.Substring(sp, lwlen)
        ' LastWord is updated even when the word turns out empty or a single space.
        Me.m_LastWord = TheWord

        If lwlen > 0 Then
            If Not (TheWord = " ") Then
                ' Going back one line feed from the word's start gives the start of the word's own
                ' line, or 0 on the first line.
                prevln = Me.RtfJumpLines(Me.Text, 1, sp, Directions.Backward)

                ls = Me.Text.Substring(prevln, sp - prevln)
                ' ls is the line up to the word. s also takes in the word's first character, and
                ' is one character long when the word starts the line.
                Dim s As String = Me.Text.Substring(prevln, IIf(sp - prevln = 0, 1, sp - prevln + 1))
                ' An odd count of quotes before the word means it lies inside an open string
                ' literal. For example, x = "a b gives one quote before b, so b stays plain.
                If InStr(ls, """") <> 0 Then
                    For k = 0 To ls.Length - 1
                        Try
                            If ls(k) = """" Then
                                cmcnt += 1
                            End If
                        Catch oops As Exception
                            Exit For
                        End Try
                    Next

                    If cmcnt Mod 2 > 0 Then
                        inThick = True
                    End If

                End If
                ' Any apostrophe before or at the word's start marks a comment. When there are at
                ' least two quotes and the count is even, CheckForCommentFlag decides whether the
                ' last apostrophe is outside all quoted pairs. With VBComments off, no apostrophe
                ' marks a comment.
                If InStr(s, "'") > 0 Then
                    prevNoPaint = True
                    If cmcnt >= 2 And Not inThick Then
                        prevNoPaint = CheckForCommentFlag(s)
                    End If
                    If Not m_VBComments Then prevNoPaint = False
                End If

                If lwlen <> 0 Then
                    ' The four cases: a plain word goes through the keyword lookup, a comment word
                    ' turns green, and a word inside a string gets the default colour whether or
                    ' not the line has a comment.
                    If Not prevNoPaint Then
                        If Not inThick Then
                            Me.SetWordAttributes(sp, lwlen, TheWord)
                        Else
                            Me.FormatText(sp, lwlen, Me.ForeColor, Me.Font)
                        End If
                    Else
                        If Not inThick Then
                            Me.FormatText(sp, lwlen, Color.Green, Me.Font)
                        Else
                            Me.FormatText(sp, lwlen, Me.ForeColor, Me.Font)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Recolours the whole text: everything is reset to plain colour, then each word found by
    ''' FindWord is classified with the same string and comment rules as FormatLastWordOnly. Words
    ''' inside strings keep the reset colour.
    ''' </summary>
    Public Sub ApplyFormatsToAll(ByVal lastChar As Char)
        Dim prevln As Integer
        Dim k As Integer
        Dim sp As Integer
        Dim newLine As String = Microsoft.VisualBasic.vbCrLf

        Dim inThick As Boolean = False
        Dim done As Boolean = False
        Dim cPOS As Integer
        Dim rsCount As Integer
        Dim s As String
        Dim ep As Integer
        Dim ls As String
        Dim cmcnt As Integer
        Dim txt As String = Me.Text
        cPOS = Me.SelectionStart
        Dim prevNoPaint As Boolean = False
        Me.FormatText(0, Me.Text.Length, Me.ForeColor, Me.Font)
        sp = 0
        While Not done
            inThick = False
            prevNoPaint = False
            cmcnt = 0
            ' FindWord returns the word around sp in ep and rsCount. The next search starts just
            ' past the separator that ends it. For "Dim x": the first call gives ep 0 and rsCount
            ' 3, so sp becomes 4. The second gives ep 4 and rsCount 1, so sp becomes 6 and the
            ' loop ends.
            Me.FindWord(sp, ep, rsCount, txt)

            sp = ep + rsCount + 1

            Dim TheWord As String = txt.Substring(ep, rsCount)
            If rsCount > 0 Then
                If Not (TheWord = " ") Then
                    prevln = Me.RtfJumpLines(txt, 1, ep, Directions.Backward)

                    ls = txt.Substring(prevln, ep - prevln)
                    s = Me.Text.Substring(prevln, IIf(ep - prevln = 0, 1, ep - prevln + 1))
                    If InStr(ls, """") <> 0 Then
                        For k = 0 To ls.Length - 1
                            If ls(k) = """" Then
                                cmcnt += 1
                            End If
                        Next

                        If cmcnt Mod 2 > 0 Then
                            inThick = True
                        End If

                    End If
                    If InStr(s, "'") > 0 Then
                        prevNoPaint = True
                        If cmcnt >= 2 And Not inThick Then
                            prevNoPaint = CheckForCommentFlag(s)
                        End If
                        If Not m_VBComments Then prevNoPaint = False
                    End If

                    If rsCount <> 0 Then
                        If Not prevNoPaint Then
                            If Not inThick Then
                                Me.SetWordAttributes(ep, rsCount, TheWord)
                                ' SetWordAttributes can change the text length, for example when
                                ' "EndIf" becomes "End If". The search position is shifted by the
                                ' difference and the snapshot refreshed, so later words are still
                                ' found at their new positions.
                                If Me.Text.Length <> txt.Length Then
                                    sp += Me.Text.Length - txt.Length
                                    txt = Me.Text
                                End If
                            End If
                        Else
                            If Not inThick Then
                                Me.FormatText(ep, rsCount, Color.Green, Me.Font)
                            End If
                        End If
                    End If
                End If
            End If

            ' The loop ends once the next search position reaches the end of the current snapshot.
            If sp >= txt.Length Then done = True
        End While

    End Sub

    ''' <summary>
    ''' Same rules as ApplyFormatsToAll, limited to the text between two indices. Each index is
    ''' found by going back two line feeds from a corner character: the top-left one and the one
    ''' under the point (Left, Top + Height). Unlike the whole-text pass, it keeps no record of
    ''' length changes from keyword replacement.
    ''' </summary>
    Private Sub _ApplyFormatsToVisibleArea()
        Dim prevln As Integer
        Dim k As Integer
        Dim sp As Integer
        Dim newLine As String = Microsoft.VisualBasic.vbCrLf
        Dim bp As Integer
        Dim inThick As Boolean = False
        Dim done As Boolean = False
        Dim cPOS As Integer
        Dim rsCount As Integer
        Dim s As String
        Dim ep As Integer
        Dim ls As String
        Dim cmcnt As Integer
        Dim txt As String = Me.Text
        Dim i As Integer
        Dim gsp As New Point
        cPOS = Me.SelectionStart
        Dim prevNoPaint As Boolean = False

        gsp.X = 0
        gsp.Y = 0
        i = Me.RtfJumpLines(txt, 2, Me.GetCharIndexFromPosition(gsp), Directions.Backward)
        gsp.X = Me.Left
        gsp.Y = Me.Top + Me.Height

        bp = Me.RtfJumpLines(txt, 2, Me.GetCharIndexFromPosition(gsp), Directions.Backward)
        ' Only the range from i to bp is reset to plain colour before words inside it are
        ' recoloured.
        Me.FormatText(i, bp - i, Me.ForeColor, Me.Font)
        sp = i
        While Not done
            inThick = False
            prevNoPaint = False
            cmcnt = 0
            Me.FindWord(sp, ep, rsCount, txt)

            sp = ep + rsCount + 1

            Dim TheWord As String = txt.Substring(ep, rsCount)
            If rsCount > 0 Then
                If Not (TheWord = " ") Then
                    prevln = Me.RtfJumpLines(txt, 1, ep, Directions.Backward)

                    ls = txt.Substring(prevln, ep - prevln)
                    s = Me.Text.Substring(prevln, IIf(ep - prevln = 0, 1, ep - prevln + 1))
                    If InStr(ls, """") <> 0 Then
                        For k = 0 To ls.Length - 1
                            If ls(k) = """" Then
                                cmcnt += 1
                            End If
                        Next

                        If cmcnt Mod 2 > 0 Then
                            inThick = True
                        End If

                    End If
                    If InStr(s, "'") > 0 Then
                        prevNoPaint = True
                        If cmcnt >= 2 And Not inThick Then
                            prevNoPaint = CheckForCommentFlag(s)
                        End If
                        If Not m_VBComments Then prevNoPaint = False
                    End If


                    If rsCount <> 0 Then
                        If Not prevNoPaint Then
                            If Not inThick Then
                                Me.SetWordAttributes(ep, rsCount, TheWord)
                            End If
                        Else
                            If Not inThick Then
                                Me.FormatText(ep, rsCount, Color.Green, Me.Font)
                            End If
                        End If
                    End If
                End If
            End If

            ' Stops once the next search position reaches the lower bound. The word that crosses
            ' bp is still processed in full.
            If sp >= bp Then done = True

        End While

    End Sub

    ''' <summary>
    ''' ShouldFreeze lets a caller that already holds a freeze run this pass without nesting another
    ''' one. Errors are swallowed.
    ''' </summary>
    Public Sub ApplyFormatsToVisibleArea(ByVal ShouldFreeze As Boolean)
        If ShouldFreeze Then
            Me.FreezePainting(Me) = True

        End If
        Try
            Me._ApplyFormatsToVisibleArea()
        Catch
        Finally
            If ShouldFreeze Then
                Me.FreezePainting(Me) = False
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the last apostrophe in the text lies outside every quoted pair. Opening
    ''' quote positions are written as "i," and closing ones as "i#". Splitting on "#" then gives
    ''' start,end pairs. For a = "b'c" 'd, the last apostrophe is at 10 and the pair is 4,8, so the
    ''' result is True. If the apostrophe sat between 4 and 8, the result would be False.
    ''' </summary>
    Private Function CheckForCommentFlag(ByVal LeftLine As String) As Boolean
        Dim strarray() As String
        Dim start As Integer
        Dim inQuotes As Boolean
        Dim end1 As Integer
        Dim i As Integer
        Dim expArray() As String
        Dim InComment As Boolean
        Dim CommentStart As Integer

        Try

            InComment = False

            Dim sb As New System.Text.StringBuilder
            Dim j As Integer
            j = LeftLine.Length - 1
            For i = j To 0 Step -1
                If LeftLine(i) = "'"c Then
                    CommentStart = i
                    Exit For
                End If

            Next

            inQuotes = False
            For i = 0 To j
                If LeftLine(i) = """"c Then
                    If inQuotes Then
                        sb.Append(CType(i, String) & "#")
                    Else
                        sb.Append(CType(i, String) & ",")
                    End If
                    If inQuotes = True Then inQuotes = False Else inQuotes = True
                End If
            Next

            strarray = sb.ToString.Split("#"c)

            If strarray.GetUpperBound(0) >= 0 Then
                For i = 0 To strarray.GetUpperBound(0)
                    expArray = strarray(i).Split(","c)
                    If expArray.GetUpperBound(0) = 1 Then
                        start = CInt(expArray(0))
                        end1 = CInt(expArray(1))
                        If CommentStart > start And CommentStart < end1 Then InComment = True
                    End If
                Next
            End If

        Catch

        Finally

        End Try
        ' Any exception while pairing quotes falls through to this line with InComment as found so
        ' far.
        If InComment Then Return False Else Return True
    End Function

    ''' <summary>
    ''' Selects the range, applies the colour and font, and restores the caller's selection. An
    ''' empty colour means the control's ForeColor, and Nothing means the control's Font.
    ''' SuspendLayout is always matched by ResumeLayout in Finally.
    ''' </summary>
    Public Sub FormatText(ByVal startPos As Integer, ByVal length As Integer, ByVal textColor As Color, ByVal textFont As Font)
        Dim orgpos As Integer
        Dim orglen As Integer

        Try
            Me.SuspendLayout()

            orgpos = Me.SelectionStart
            orglen = Me.SelectionLength
            Me.Select(startPos, length)
            If Not textColor.IsEmpty Then
                Me.SelectionColor = textColor
            Else
                Me.SelectionColor = Me.ForeColor
            End If
            If textFont IsNot Nothing Then
                Me.SelectionFont = textFont
            Else
                Me.SelectionFont = Me.Font
            End If

            ' Because the caller's selection is put back, formatting passes can run while the user
            ' types without moving the caret.
            Me.Select(orgpos, orglen)
            ' After restoring a caret with nothing selected, the insertion formatting is reset to
            ' the defaults so newly typed text does not inherit the last colour applied.
            If orglen = 0 Then
                Me.SelectionColor = Me.ForeColor
                Me.SelectionFont = Me.Font
            End If
        Catch

        Finally
            Me.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' If the word is in the keyword table, its text is replaced by the entry's Key and coloured
    ''' with the entry's colour and font. Otherwise the control font is reset to the default
    ''' monospace font and the word gets the default colour.
    ''' </summary>
    Public Sub SetWordAttributes(ByVal startPosition As Integer, ByVal length As Integer, ByVal theWord As String)
        Dim fm As FontFamily
        Dim kw As KeyWordFormat = TheKeywords(theWord)
        If Not kw Is Nothing Then
            Dim ts As String
            Dim savestart As Integer
            Dim savelen As Integer

            ts = kw.Key

            savestart = Me.SelectionStart
            savelen = Me.SelectionLength

            ' "EndIf" is written out as "End If", which is one character longer. The saved caret
            ' and selection are therefore moved by one when they lie past the word start, so they
            ' stay at the same place in the text.
            If ts = "EndIf" Then
                ts = "End If"
                If savestart > startPosition Then
                    savestart += 1
                    savelen += 1
                End If
            End If

            Me.SelectionStart = startPosition
            Me.SelectionLength = length
            ' The base font is applied before the replacement text is written, so the inserted
            ' text starts from the control font and not from whatever the range held.
            Me.SelectionFont = Me.Font
            Me.SelectedText = ts



            ' The saved caret is restored before colouring; FormatText then saves and restores it
            ' again around its own selection.
            Me.SelectionStart = savestart
            Me.SelectionLength = savelen

            '' Added in to handle the stick odd case of the EndIf Replacement with two words in the middle
            If ts = "End If" Then length += 1
            Me.FormatText(startPosition, length, kw.Color, kw.Font)
        Else
            fm = FontFamily.GenericMonospace
            Me.Font = New Font(fm, 10, FontStyle.Regular)
            Me.FormatText(startPosition, length, Me.ForeColor, Me.Font)
        End If
    End Sub

    ''' <summary>
    ''' Finds the word that ends at curPos, skipping one line feed and then one separator just
    ''' before it, so the word just finished by typing a space or Enter is found. For "Dim abc" at
    ''' 7, the result is start 4 and length 3. For "Dim " at 4, the space is skipped and the result
    ''' is start 0 and length 3. With curPos 0, the read at curPos - 1 throws, and the callers shown
    ''' here absorb this in their Try blocks.
    ''' </summary>
    Private Sub GetLastWord(ByVal fullString As String, ByVal curPos As Integer, ByRef startPosition As Integer, ByRef length As Integer)
        Dim Done As Boolean
        Dim Accum() As Char
        Dim cnt As Integer

        Done = False
        cnt = 0
        If (curPos > 0) Then
            If (fullString(curPos - 1) = ControlChars.Lf) Then
                curPos = curPos - 1
            End If
        End If
        If Not InStr(New String(Me.Separators), fullString(curPos - 1)) > 0 Then
        Else
            curPos = curPos - 1
        End If

        While Not Done


            ReDim Preserve Accum(cnt)
            curPos -= 1
            If curPos < 0 Then
                Done = True
            Else
                If Not InStr(New String(Me.Separators), fullString(curPos)) > 0 Then
                    Accum(cnt) = fullString(curPos)
                    cnt += 1

                Else
                    Done = True
                End If
            End If
        End While
        ' When the walk reaches the start of the text, curPos ends at -1, so the word starts at 0.
        startPosition = curPos + 1
        length = cnt
    End Sub

    ''' <summary>
    ''' Gives the word that contains searchPosition. The start is one past the last separator before
    ''' searchPosition, or 0 when there is none, because LastIndexOfAny's -1 plus one is 0. The end
    ''' is the next separator at or after searchPosition, or the text end. Length can be 0 when
    ''' searchPosition is itself a separator.
    ''' </summary>
    Public Sub FindWord(ByVal searchPosition As Integer, ByRef position As Integer, ByRef length As Integer, ByVal sText As String)
        Dim wordEnd As Integer

        If searchPosition <> 0 Then
            position = (sText.LastIndexOfAny(Me.wordSeparators, (searchPosition - 1))) + 1
            If position = -1 Then
                position = 0
            End If
        Else
            position = 0
        End If

        If searchPosition <> sText.Length Then
            wordEnd = sText.IndexOfAny(Me.wordSeparators, searchPosition)
            If wordEnd = -1 Then
                wordEnd = sText.Length
            End If
        Else
            wordEnd = sText.Length
        End If

        length = wordEnd - position
    End Sub

    ''' <summary>
    ''' Measures the indentation of the first line with non-blank content within the first 1000
    ''' characters. Tabs count one each. Four or more spaces add spcount / 4, rounded by CInt, which
    ''' rounds halves to even. For example, 2 tabs and 6 spaces give 2 + CInt(1.5) = 4, while 3
    ''' spaces alone give 0.
    ''' </summary>
    Private Function GetTabbedStartingPoint() As Integer
        Dim c As Char
        Dim fl As Boolean = False
        Dim s As String
        Dim sa() As String
        Dim i As Integer
        Dim tabcount As Integer = 0
        Dim spcount As Integer = 0
        If Me.Text.Length >= 1000 Then
            s = Me.Text.Substring(0, 1000)
        Else
            s = Me.Text
        End If
        sa = s.Split(ChrW(10))
        s = ""
        For Each s In sa
            If s.Trim <> "" Then
                For Each c In s
                    If c <> ControlChars.Tab And c <> " " Then
                        fl = True
                        Exit For
                    Else
                        If c = ControlChars.Tab Then tabcount += 1
                        If c = " " Then spcount += 1
                    End If
                Next
                If fl Then Exit For
            End If
        Next
        If spcount >= 4 Then tabcount = CInt(tabcount + Math.Abs(spcount / 4))
        Return tabcount
    End Function

    Private Const WM_HSCROLL As Integer = &H114
    Private Const WM_VSCROLL As Integer = &H115
    Private Const SB_LINEUP As Integer = &H0
    Private Const SB_LINELEFT As Integer = &H0
    Private Const SB_LINEDOWN As Integer = &H1
    Private Const SB_LINERIGHT As Integer = &H1
    Private Const SB_PAGEUP As Integer = &H2
    Private Const SB_PAGELEFT As Integer = &H2
    Private Const SB_PAGEDOWN As Integer = &H3
    Private Const SB_PAGERIGHT As Integer = &H3
    Private Const SB_THUMBPOSITION As Integer = &H4
    Private Const SB_THUMBTRACK As Integer = &H5
    Private Const SB_TOP As Integer = &H6
    Private Const SB_LEFT As Integer = &H6
    Private Const SB_BOTTOM As Integer = &H7
    Private Const SB_RIGHT As Integer = &H7
    Private Const SB_ENDSCROLL As Integer = &H8
    Private Const WM_USER As Integer = &H400
    Private Const THROWAWAYMSG As Integer = &H2111

    Public Enum Directions
        Forward
        Backward
    End Enum

    ''' <summary>
    ''' Backward: scans from startposition toward 0 until NumLines line feeds are counted and
    ''' returns the index after the last one, or 0 if there are too few. In "ab\ncd\nef" from 7, one
    ''' line gives 6 and two lines give 3. Forward: returns the index of the NumLines-th line feed,
    ''' or the text length when the scan runs out.
    ''' </summary>
    Public Function RtfJumpLines(ByVal InText As String, ByVal NumLines As Integer, ByVal startposition As Integer, ByVal Direction As Directions) As Integer
        Dim cnt As Integer = 0
        Dim i As Integer
        Dim span As Integer = InText.Length - 1
        Dim returnValue As Integer
        If Direction = Directions.Backward Then
            For i = startposition To 0 Step -1
                If InText(i) = Chr(10) Then cnt += 1
                If cnt >= NumLines Then Exit For
            Next
            If i < 0 Then
                returnValue = 0
            Else
                returnValue = i + 1
            End If

        Else
            If Direction = Directions.Forward Then
                For i = startposition To span
                    If InText(i) = Chr(10) Then cnt += 1
                    If cnt >= NumLines Then Exit For
                Next

                If i < 0 Then
                    returnValue = 0
                Else
                    returnValue = i

                End If

            Else

            End If

        End If
        Return returnValue
    End Function

    Public Sub BuildVBKeywordList()
        ' Each word is paired with a KeyWordFormat built from a colour; SetWordAttributes later
        ' reads its Key, Color and Font.
        Me.Keywords.Add("New", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Dim", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("As", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("ReDim", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Preserve", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("If", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Then", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Else", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("ElseIf", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("End", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("EndIf", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Do", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("While", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Until", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Loop", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("For", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Next", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Each", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("To", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Erase", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("GoTo", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Exit", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Stop", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("With", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Select", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Case", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Call", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("On", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Error", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Resume", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Try", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Catch", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Finally", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Nothing", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Boolean", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Byte", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Char", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Date", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Decimal", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Double", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Integer", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Long", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Object", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Short", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Single", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("String", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Not", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("And", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Or", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Xor", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("AndAlso", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("OrElse", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Mod", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Like", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Is", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Return", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("True", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("False", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Me", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Sub", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Function", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Declare", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Get", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Set", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Property", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Private", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Protected", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Public", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Shared", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Shadows", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Static", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Class", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Delegate", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Enum", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Module", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Namespace", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Structure", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Me", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("AddHandler", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("RemoveHandler", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Event", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("RaiseEvent", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Inherits", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("MustInherit", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("MustOverride", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("MyBase", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("MyClass", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("NotInheritable", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("NotOverridable", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Overloads", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Overridable", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Overrides", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Option", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Explicit", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Strict", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("Compare", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CBool", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CByte", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CChar", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CDate", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CDbl", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CDec", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CInt", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CLng", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CObj", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CShort", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CSng", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CStr", New KeyWordFormat(Color.Blue))
        Me.Keywords.Add("CType", New KeyWordFormat(Color.Blue))
        ' "System" and "Microsoft" are entered in black, so they go through the keyword path
        ' without standing out from plain text.
        Me.Keywords.Add("System", New KeyWordFormat(Color.Black))
        Me.Keywords.Add("Microsoft", New KeyWordFormat(Color.Black))
    End Sub

    Public Sub BuildSQLKeywordList()
        ' SQL words are entered in upper case in dark blue, with NULL in dark red. This list adds
        ' to whatever the table already holds.
        Me.Keywords.Add("SELECT", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("FROM", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("WHERE", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("GROUP", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("ORDER", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("BY", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("UNION", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("HAVING", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("AND", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("OR", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("NOT", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("IN", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("IS", New KeyWordFormat(Color.DarkBlue))
        Me.Keywords.Add("NULL", New KeyWordFormat(Color.DarkRed))
    End Sub

End Class
End Namespace
