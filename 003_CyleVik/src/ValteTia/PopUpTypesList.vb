' Provides a code-completion popup for a WelroVel editor. On each SyntaxKeyUp from the editor,
' KeyUp reads the word before the caret and gets candidate items, either from the _corlib lookup
' or from the registered custom triggers. It fills an owner-drawn ImageListBox hosted on its own
' form and raises Triggered, which handlers can cancel. If not cancelled, it sizes the form and
' places it above or below the caret. Once the list has focus, KeyPress, Tab and double-click
' write the chosen item and any punctuation back into the editor, replacing the partial word typed
' since the last period. During layout, drawing is suspended through FreezePainting, a
' per-control, reference-counted WM_SETREDRAW freeze.
Imports System.Drawing
Namespace ValteTia
Public Class PopUpTypesList
#Region "Members"
	''' <summary>
	''' The editor whose SyntaxKeyUp drives KeyUp, and the target of every insertion and deletion
	''' made from the list.
	''' </summary>
	Private WithEvents rtf As WelroVel
    ''' <summary>
    ''' Host form that carries the list over the editor; its Deactivate event hides the popup
    ''' through Leave.
    ''' </summary>
    Private WithEvents frm As Form
    ''' <summary>
    ''' Owner-drawn list of candidates; its KeyPress, KeyUp, Leave and DoubleClick events are
    ''' handled below.
    ''' </summary>
    Private WithEvents _list As New ImageListBox
    ''' <summary>
    ''' TriggerItem entries matched against the typed word, but only when CustomTriggers is True.
    ''' </summary>
    Private _triggers As ArrayList
    ''' <summary>
    ''' Source of trigger lists and namespace lookups for the non-custom path; KeyUp reads it
    ''' without a null check, so SetCorLib must run before that path is used.
    ''' </summary>
    Private _corlib As VISEditor.PrideTec.CRCorLibMethods
    ''' <summary>
    ''' When True, custom-trigger matching prefixes a space to both the keyword and the typed word.
    ''' </summary>
    Private _IncludeLeadingSpace As Boolean = True
    Private _IncludeTrailingSpace As Boolean = False
    ''' <summary>
    ''' Gates whether Tab and double-click write the selected item into the editor.
    ''' </summary>
    Private _AppendSelected As Boolean = False
    Private _BorderStyle As BorderStyle = BorderStyle.FixedSingle
    ''' <summary>
    ''' When True, KeyUp skips all automatic triggering.
    ''' </summary>
    Private _OverrideShow As Boolean = False
    ''' <summary>
    ''' Lets Space as well as Period trigger the list, and changes which characters end a word in
    ''' GetWord, GetListWord and GetListWordStartingIndex.
    ''' </summary>
    Private _AllowSpaceTrigger As Boolean = False
    Private _CustomTriggers As Boolean = False


    ' Painting Related Members
    Private Const WM_SETREDRAW As Int32 = 11
    ''' <summary>
    ''' ANSI SendMessage import, used only to send WM_SETREDRAW: a wParam of 0 stops redrawing and 1
    ''' resumes it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="SendMessageA", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
  Private Shared Function SendMessageAPI(ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Maps a control's GetHashCode to its PaintFrozenCount so nested freezes on the same control
    ''' are counted, not repeated.
    ''' </summary>
    Private mPaintFrozenHT As New Hashtable

#End Region
#Region "Events"
  ''' <summary>
  ''' Raised after a bracket, comma or ordinary typed character has been written into the editor
  ''' from the list.
  ''' </summary>
  Public Event KeyInserted As KeyInsertedEventHandler
  Public Event PeriodPressed As PeriodPressedEventHandler
  Public Event SelectionChange As SelectionChangeEventHandler
  Public Event Triggered As TriggeredEventHandler
  Public Delegate Sub SelectionChangeEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
  Public Delegate Sub KeyInsertedEventHandler(ByVal sender As Object, ByVal e As KeyPressEventArgs)
  Public Delegate Sub PeriodPressedEventHandler(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    ''' <summary>
    ''' Handlers receive the matched TriggerItem and can set Cancel to stop the list from being
    ''' shown.
    ''' </summary>
    Public Delegate Sub TriggeredEventHandler(ByVal sender As Object, ByVal e As VISEditor.ValteTia.PopUpTypesList.TriggeredEventArgs)

#End Region
#Region "Constructor"
    ''' <summary>
    ''' Sets up the list at zero size inside a zero-sized form; ShowList works out real sizes from
    ''' the items each time the list is shown.
    ''' </summary>
    Public Sub New(ByRef rtf As WelroVel)
        Me.rtf = rtf
        _triggers = New ArrayList
        _list.Size = New Size(0, 0)
        _list.Location = New Point(0, 0)
        _list.BackColor = Color.White
        _list.BorderStyle = System.Windows.Forms.BorderStyle.None
        frm = New Form
        frm.ShowInTaskbar = False
        frm.KeyPreview = True
        frm.ControlBox = False
        frm.BackColor = Color.White
        frm.AutoScroll = False
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.Size = New Size(0, 0)
        ' Only the list is placed on the form, so the form's size is what determines the visible
        ' area.
        frm.Controls.Add(_list)
    End Sub
#End Region
#Region "Properties"

    Public Property OverrideShow() As Boolean
        Get
            Return _OverrideShow
        End Get
        Set(ByVal Value As Boolean)
            _OverrideShow = Value
        End Set
    End Property
    Public Property IncludeLeadingSpace() As Boolean
        Get

            Return _IncludeLeadingSpace
        End Get
        Set(ByVal Value As Boolean)
            _IncludeLeadingSpace = Value
        End Set
    End Property
    Public Property AllowSpaceTrigger() As Boolean
        Get
            Return _AllowSpaceTrigger
        End Get
        Set(ByVal Value As Boolean)
            _AllowSpaceTrigger = Value
        End Set
    End Property

    Public Property CustomTriggers() As Boolean
        Get
            Return _CustomTriggers
        End Get
        Set(ByVal Value As Boolean)
            _CustomTriggers = Value
        End Set
    End Property
    Public Property IncludeTrailingSpace() As Boolean
        Get
            Return _IncludeTrailingSpace
        End Get
        Set(ByVal Value As Boolean)
            _IncludeTrailingSpace = Value
        End Set
    End Property
    Public Property AppendSelected() As Boolean
        Get
            Return _AppendSelected
        End Get
        Set(ByVal Value As Boolean)
            _AppendSelected = Value
        End Set
    End Property
    Public Property BorderStyle() As BorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            _BorderStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also sets the inner list's ItemHeight to the image height, as done in the
    ''' ImageListBox setter.
    ''' </summary>
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return _list.ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _list.ImageList = Value
        End Set

    End Property

    Public Property ImageIndex() As Int32
        Get
            Return _list.ImageIndex
        End Get
        Set(ByVal Value As Int32)
            _list.ImageIndex = Value
        End Set
    End Property
    Public Property DisplayMember() As String
        Get
            Return _list.DisplayMember
        End Get
        Set(ByVal Value As String)
            _list.DisplayMember = Value
        End Set
    End Property
    Public Property ValueMember() As String
        Get
            Return _list.ValueMember
        End Get
        Set(ByVal Value As String)
            _list.ValueMember = Value
        End Set
    End Property
    Public Property Font() As System.Drawing.Font
        Get
            Return _list.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _list.Font = Value
        End Set
    End Property
    Public Property BackColor() As System.Drawing.Color
        Get
            Return _list.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _list.BackColor = Value
        End Set
    End Property

#End Region

#Region "Functions"
    Public Sub AddTrigger(ByVal trigger As VISEditor.ValteTia.PopUpTypesList.TriggerItem)
        _triggers.Add(trigger)
    End Sub

    Public Sub RemoveTrigger(ByVal trigger As VISEditor.ValteTia.PopUpTypesList.TriggerItem)
        _triggers.Remove(trigger)
    End Sub
    ''' <summary>
    ''' Exposes the inner ImageListBox, typed as Object.
    ''' </summary>
    Public ReadOnly Property ListBox() As Object
        Get
            Return _list
        End Get

    End Property
    Public Sub SetCorLib(ByRef cl As VISEditor.PrideTec.CRCorLibMethods)
        _corlib = cl
    End Sub

    ''' <summary>
    ''' Top places the popup above the caret line and Bottom places it one editor font height below.
    ''' </summary>
    Enum PopupListLocations
        Top
        Bottom
    End Enum
    ''' <summary>
    ''' Turns on sorting, freezes drawing, lays out and shows the list, then unfreezes in Finally.
    ''' Exceptions from the layout are swallowed. A freeze is counted only for a control whose
    ''' handle exists and which is visible, so when the form is hidden both freeze calls do nothing
    ''' and the unfreeze calls exit at a count of 0.
    ''' </summary>
    Public Sub ShowList(ByVal loc As PopupListLocations)
        Dim pt As New Point
        _list.Sorted = True
        Me.FreezePainting(_list) = True
        Me.FreezePainting(frm) = True
        Try
            ShowList(loc, True)
        Catch ex As Exception

        Finally
            Me.FreezePainting(_list) = False
            Me.FreezePainting(frm) = False
        End Try


    End Sub
    ''' <summary>
    ''' Sizes the form to the widest and tallest measured item text, selects the first item, and
    ''' moves the form to the caret position given by the editor.
    ''' </summary>
    Private Sub ShowList(ByVal loc As PopupListLocations, ByVal Show As Boolean)
        ' Total horizontal frame allowance; it is added to the form height and taken off the list
        ' width.
        Dim totBorder As Int32 = (SystemInformation.FixedFrameBorderSize.Width + _
                                      SystemInformation.BorderSize.Width + _
                                      SystemInformation.Border3DSize.Width)
        ' Used only to measure item text; it is disposed once the measuring loop ends.
        Dim g As Graphics = _list.CreateGraphics
        Dim fam As FontFamily = System.Drawing.FontFamily.GenericSansSerif
        ' Font and BackColor on the list are reset here on every show, replacing any values given
        ' through the matching properties.
        Dim fnt As New Font(fam, 8, FontStyle.Regular)
        Dim idx As Int32
        Dim ht, maxht, maxwd As Int32
        Dim display As String
        Dim pt As New Point
        Dim textSize As SizeF
        With _list
            .Font = fnt
            .BackColor = Color.White
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
            maxwd = 0
            For idx = 0 To .Items.Count - 1

                ' If items have no property named by DisplayMember, they are treated as strings;
                ' otherwise that property's value is read by reflection.
                If .Items(idx).GetType() _
                .GetProperty(.DisplayMember) Is Nothing Then
                    display = CType(.Items(idx), String)
                Else
                    display = CType(.Items(idx).GetType() _
                          .GetProperty(.DisplayMember) _
                          .GetValue(.Items(idx), Nothing), String)
                End If
                textSize = g.MeasureString(display, fnt)
                ' maxwd and maxht start at 0, so each item can only grow the measured maximums.
                ' The Single width and height are converted to Int32 on assignment.
                If textSize.Width > maxwd Then maxwd = textSize.Width
                If textSize.Height > maxht Then maxht = textSize.Height
            Next
            g.Dispose()
            frm.MinimumSize = New Size(1, 1)
            If Not IsNothing(.ImageList) Then
                'Modify to show more Items. Height seems to be fared behind.
                'This seems to be a bug as the minumum item height cannot fall behind
                'a set amount even when an ItemHeight is set at runtime.
                '==========================================================
                If .Items.Count > 10 Then
                    ' The height is capped at 11 rows: with 16-pixel images, 25 items give 16 * 11
                    ' = 176 pixels, and 4 items give 64.
                    ht = _list.ImageList.ImageSize.Height * 11
                Else
                    ht = _list.ImageList.ImageSize.Height * .Items.Count
                End If
                ' Rows are made exactly as tall as an image, so each icon fills its row.
                .ItemHeight = _list.ImageList.ImageSize.Height
                frm.MinimumSize = New Size(16, 16)
                ' Width is the widest text, plus the image width for the icon drawn at the left of
                ' each row, plus room for a vertical scroll bar.
                frm.Size = New Size( _
                                 maxwd _
                                 + _list.ImageList.ImageSize.Width _
                                 + SystemInformation.VerticalScrollBarWidth, _
                                 ht + totBorder)
            Else
                .ItemHeight = maxht
                ' Without images there is one spare row: 5 items 14 pixels tall give 14 * 6 = 84.
                ht = maxht * (.Items.Count + 1)
                frm.Size = New Size( _
                                maxwd + SystemInformation.VerticalScrollBarWidth, _
                                ht + totBorder)
            End If
            frm.Select()
            If loc = PopupListLocations.Top Then
                ' Converts the caret's client position in the editor to screen coordinates,
                ' because the popup is a separate top-level form. Moving up by the list height
                ' puts the bottom of the list at the caret line.
                pt = rtf.PointToScreen(rtf.GetPositionFromCharIndex(rtf.SelectionStart))
                pt.Y -= ht
            Else
                pt = rtf.PointToScreen(rtf.GetPositionFromCharIndex(rtf.SelectionStart))
                pt.Y += rtf.Font.Height

            End If
            frm.Location = pt
            frm.Visible = True
            ' The list is narrower than the form by the border allowance, but keeps the form's
            ' full height.
            .Size = New Size(frm.Size.Width - totBorder, frm.Size.Height)
            .Visible = True
            .BringToFront()
            ' Gives the list focus so the following keystrokes reach KeyPress and _list_KeyUp
            ' rather than the editor.
            .Select()

        End With
    End Sub

    ''' <summary>
    ''' Hides the list and the form; it is called from the Leave handler as well as before most
    ''' insertions.
    ''' </summary>
    Public Sub HideList()
        _list.Visible = False
        frm.Visible = False
    End Sub

    ''' <summary>
    ''' Handles key-up in the editor. It finds the word before the caret, looks up its candidates,
    ''' fills the list, raises Triggered and shows the list unless a handler cancels. The loc
    ''' argument comes from the SyntaxKeyUp event and picks the popup position.
    ''' </summary>
    Private Sub KeyUp(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.KeyEventArgs, _
     ByVal loc As PopupListLocations) Handles rtf.SyntaxKeyUp


        Dim lst As ArrayList
        Dim corlist As ArrayList
        Dim ctrlList As New ArrayList
        Dim validWord As Boolean
        If Not _OverrideShow Then
            Dim word As String
            If Not _AllowSpaceTrigger Then
                ' Without space triggering, only the Period key starts a lookup.
                If Not e.KeyCode = Keys.OemPeriod Then Exit Sub
                ' SelectionStart - 1 skips the period just typed, since GetWord steps back once
                ' more before reading. For "abc." with the caret at 4, it reads indexes 2, 1 and 0
                ' and returns "abc".
                word = GetWord(rtf.Text, rtf.SelectionStart - 1)
            Else
                If Not e.KeyCode = Keys.OemPeriod And Not e.KeyCode = Keys.Space Then Exit Sub
                If e.KeyCode = Keys.OemPeriod Then
                    ' On a period the flag is briefly cleared so GetWord also stops at spaces,
                    ' giving a single token. It is then set back to True, its value on entry to
                    ' this branch.
                    _AllowSpaceTrigger = False
                End If
                word = GetWord(rtf.Text, rtf.SelectionStart - 1)
                _AllowSpaceTrigger = True
            End If


            If Not _CustomTriggers Then
                ' A Nothing or empty result shows nothing.
                lst = _corlib.GetTriggerList(word)

                If Not lst Is Nothing Then
                    If lst.Count > 0 Then
                        validWord = True
                        If lst.Count = 2 Then
                            ' A two-entry list holding only ".ctor" and a blank entry is treated
                            ' as having no members, so no popup appears.
                            If CType(lst(0), VISEditor.ValteTia.PopUpTypesList.TriggerListItem).Display = ".ctor" And CType(lst(1), VISEditor.ValteTia.PopUpTypesList.TriggerListItem).Display.Trim = "" Then
                                validWord = False
                            End If
                        Else
                            'Needed to add a removal of the namespace so you
                            'can access methods without the namespace.
                            '----------------------------------------------
                            Dim trig As VISEditor.ValteTia.PopUpTypesList.TriggerListItem
                            ' Constructors and blank or Nothing entries are collected first and
                            ' removed after the loop, because the ArrayList cannot change while
                            ' For Each is enumerating it.
                            For Each trig In lst
                                If trig.Display = ".ctor" Then ctrlList.Add(trig)
                                'Remove blank column
                                If Not trig.Display Is Nothing AndAlso trig.Display.Trim = "" Then
                                    ctrlList.Add(trig)
                                ElseIf trig.Display Is Nothing Then
                                    ctrlList.Add(trig)
                                End If
                                'Remove namespace if it happens to be there even though the word
                                'was expected to be concatenated.
                                If Not _corlib.Namespaces Is Nothing Then
                                    If Not _corlib.Namespaces(word & "." & trig.Display) Is Nothing Then
                                        ' An entry whose name, joined to the word with a period,
                                        ' is a known namespace gets image 11, so it is drawn with
                                        ' a different icon from the other members.
                                        trig.ImageIndex = 11
                                    End If
                                End If
                            Next
                            If ctrlList.Count > 0 Then
                                For Each trig In ctrlList
                                    lst.Remove(trig)
                                Next
                            End If
                            ctrlList = Nothing
                        End If
                        If validWord Then
                            ' The TriggerItem wraps lst directly; its List is copied into the list
                            ' box with ToArray.
                            Dim itm As New VISEditor.ValteTia.PopUpTypesList.TriggerItem(word, lst)
                            _list.Items.Clear()
                            _list.Items.AddRange(itm.List.ToArray)
                            Dim e1 As New VISEditor.ValteTia.PopUpTypesList.TriggeredEventArgs(itm)
                            RaiseEvent Triggered(Me, e1)
                            ' A handler that sets Cancel stops the list from being shown, but the
                            ' list box has already been refilled.
                            If Not e1.Cancel Then
                                ShowList(loc)
                            End If
                        End If
                    End If

                End If

            End If
            ' Checked separately from the core-library branch, so each matching trigger refills
            ' the list and may show it again.
            If _CustomTriggers Then
                For Each itm As VISEditor.ValteTia.PopUpTypesList.TriggerItem In _triggers
                    Dim trig As String
                    trig = itm.Keyword
                    If _IncludeTrailingSpace Then trig += " "
                    If _IncludeLeadingSpace Then
                        ' The leading space is added to the keyword only when the editor text is
                        ' longer than the keyword, while cmpWord always gets it when the flag is
                        ' on. With keyword "Dim" and more than 3 characters of text, both sides
                        ' become " Dim".
                        If rtf.Text.Length > trig.Length Then
                            trig = " " & trig
                        End If
                    End If
                    Dim cmpWord As String = word
                    If _IncludeLeadingSpace Then
                        cmpWord = " " & word
                    End If
                    ' An exact, case-sensitive match against the word found by GetWord.
                    If cmpWord = trig Then
                        _list.Items.Clear()
                        _list.Items.AddRange(itm.List.ToArray)
                        Dim e1 As New VISEditor.ValteTia.PopUpTypesList.TriggeredEventArgs(itm)
                        RaiseEvent Triggered(Me, e1)
                        If Not e1.Cancel Then
                            ShowList(loc)
                        End If
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the selected item into the editor. Text typed since the last period (or space, when
    ''' space triggering is on) is replaced; otherwise the item is inserted at the caret. With no
    ''' selection it inserts a line break.
    ''' </summary>
    Private Sub InsertListWord()
        If Me._list.SelectedItem Is Nothing Then
            rtf.SelectedText = vbCrLf
            Exit Sub
        End If
        Dim strList As String
        strList = ""
        ' The text is upper-cased only so the scan for the boundary can run on it; positions match
        ' the original text because only letter case changes.
        strList = GetListWord(rtf.Text.ToUpper, rtf.SelectionStart)

        'if possible word then insert list word
        If strList.Trim <> "" Then
            If _list.SelectedIndex >= 0 Then

                Dim SelText As String = _list.SelectedText
                Dim selChars As Int32 = rtf.SelectionStart
                ' For "System.Con" with the caret at 10, the scan stops at the period at 6 and
                ' returns 7. Characters 7 to 9 ("Con") are then replaced with the selected text,
                ' such as "Console".
                Dim StartIdx As Int32 = GetListWordStartingIndex(rtf.Text.ToUpper, rtf.SelectionStart)
                rtf.SelectionStart = StartIdx
                rtf.SelectionLength = selChars - StartIdx
                rtf.SelectedText = SelText

            End If
        Else
            ' With nothing typed after the boundary, the item is inserted at the caret.
            rtf.SelectedText = _list.SelectedText
        End If
        ' Raised in every case past the no-selection check.
        RaiseEvent SelectionChange(Me, EventArgs.Empty)

    End Sub
    ''' <summary>
    ''' Handles characters typed while the list has focus. Punctuation and Enter complete the
    ''' current item; Backspace and Escape edit the editor directly; any other character is typed
    ''' into the editor and the list selection follows the partial word.
    ''' </summary>
    Private Sub KeyPress(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _list.KeyPress

        Select Case AscW(e.KeyChar)
            Case 32 ' space = insert keyword & space

                HideList()
                InsertListWord()
                rtf.SelectedText = " "
            Case 46  ' insert keyword & period
                HideList()
                InsertListWord()
                rtf.SelectedText = "."
                RaiseEvent PeriodPressed(Me, e)
            Case 190 ' It seems Peirod on num keypad returns a 190. Bug?



                HideList()
                InsertListWord()
                rtf.SelectedText = "."
                RaiseEvent PeriodPressed(Me, e)
            Case 40 ' (
                HideList()
                InsertListWord()
                rtf.SelectedText = "("
                RaiseEvent KeyInserted(Me, e)
            ' Unlike the other punctuation keys, ")" completes and inserts before the list is
            ' hidden.
            Case 41  ')
                InsertListWord()
                rtf.SelectedText = ")"
                HideList()
                RaiseEvent KeyInserted(Me, e)
            ' 188 is handled the same way as 44, the character code for a comma.
            Case 188 ',

                HideList()
                InsertListWord()
                rtf.SelectedText = ","
                RaiseEvent KeyInserted(Me, e)
            Case 44 ',
                HideList()
                InsertListWord()
                rtf.SelectedText = ","
                RaiseEvent KeyInserted(Me, e)
            ' Enter completes only while the popup form is visible, and adds no character.
            Case 13
                If frm.Visible Then
                    HideList()
                    InsertListWord()
                End If
            ' Backspace hides the list and removes the current selection; with no selection, it
            ' selects and removes the one character before the caret.
            Case 8
                HideList()
                If rtf.SelectionStart > 0 Then
                    If rtf.SelectionLength = 0 Then
                        rtf.SelectionStart = rtf.SelectionStart - 1
                        rtf.SelectionLength = 1
                    End If
                    rtf.SelectedText = String.Empty

                End If
            ' Escape removes the current selection if the caret is not at the start; an empty
            ' selection leaves the text unchanged.
            Case 27 'ESC
                HideList()
                If rtf.SelectionStart > 0 Then
                    rtf.SelectedText = String.Empty

                End If
            Case Else
                Try
                    ' Resetting the start and setting the length to 0 collapses any selection, so
                    ' the typed character is inserted rather than replacing text.
                    rtf.SelectionStart = rtf.SelectionStart
                    rtf.SelectionLength = 0
                    rtf.SelectedText = e.KeyChar
                    RaiseEvent KeyInserted(Me, e)
                    Dim strList As String
                    strList = GetListWord(rtf.Text.ToUpper, rtf.SelectionStart)
                    ' Moves the highlight to the first item starting with the partial word typed
                    ' since the last boundary. FindListItem returns 0 when nothing matches.
                    _list.SelectedIndex = FindListItem(_list, strList)

                Catch ex As Exception

                End Try
                ' Marks the key as handled so the list box does not also apply it to its own
                ' selection.
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Scans back from just before curPos and returns the characters up to the previous space, "(",
    ''' tab or line feed, or up to the start of the text. When space triggering is on, spaces are
    ''' kept and do not end the word.
    ''' </summary>
    Private Function GetWord(ByVal fullString As String, ByVal curPos As Int32) As String
        Dim strRtf As String = ""
        Dim charArray() As Char
        Dim Idx As Int32
        Dim finderActive As Boolean = False
        Dim bufferLen As Int32 = 0
        While Not finderActive
            ' The buffer grows by one slot on each pass, including the pass that stops the scan,
            ' so it ends with one unused slot at its upper bound.
            ReDim Preserve charArray(bufferLen)
            ' Decrementing before reading means the character at curPos itself is never read.
            curPos -= 1
            If curPos < 0 Then
                finderActive = True
            Else
                If Me._AllowSpaceTrigger Then
                    If CStr(fullString.Chars(curPos)) = "(" _
                    Or fullString.Chars(curPos) = ControlChars.Tab _
                    Or fullString.Chars(curPos) = ControlChars.Lf _
                    Then
                        finderActive = True
                    Else
                        charArray(bufferLen) = fullString(curPos)
                        bufferLen += 1
                    End If
                Else
                    If fullString.Chars(curPos) = " "c _
                    Or CStr(fullString.Chars(curPos)) = "(" _
                    Or fullString.Chars(curPos) = ControlChars.Tab _
                    Or fullString.Chars(curPos) = ControlChars.Lf _
                    Then
                        finderActive = True
                    Else
                        charArray(bufferLen) = fullString(curPos)
                        bufferLen += 1
                    End If
                End If
            End If
        End While
        ' Characters were collected right to left, so they are read back from upper bound - 1,
        ' which skips the unused last slot. For "abc", the buffer "c","b","a" plus one unused slot
        ' gives "abc".
        For Idx = charArray.GetUpperBound(0) - 1 To 0 Step -1
            If Not IsNothing(charArray(Idx)) Then
                strRtf += CStr(charArray(Idx))
            End If
        Next
        Return strRtf
    End Function

    ''' <summary>
    ''' Same backward scan as GetWord, but it stops only at a period, or at a period or space when
    ''' space triggering is on. The result is the partial name used to find or replace a list item.
    ''' </summary>
    Private Function GetListWord(ByVal fullString As String, ByVal curPos As Int32) As String
        Dim strRtf As String = ""
        Dim charArray() As Char
        Dim Idx As Int32
        Dim finderActive As Boolean = False
        Dim bufferLen As Int32 = 0
        While Not finderActive
            ReDim Preserve charArray(bufferLen)
            curPos -= 1
            If curPos < 0 Then
                finderActive = True
            Else
                If Me._AllowSpaceTrigger Then
                    If CStr(fullString.Chars(curPos)) = "." Or CStr(fullString.Chars(curPos)) = " " Then
                        finderActive = True
                    Else
                        charArray(bufferLen) = fullString(curPos)
                        bufferLen += 1
                    End If
                Else
                    If CStr(fullString.Chars(curPos)) = "." Then
                        finderActive = True
                    Else
                        charArray(bufferLen) = fullString(curPos)
                        bufferLen += 1
                    End If
                End If
            End If
        End While
        For Idx = charArray.GetUpperBound(0) - 1 To 0 Step -1
            If Not IsNothing(charArray(Idx)) Then
                strRtf += CStr(charArray(Idx))
            End If
        Next
        Return strRtf
    End Function

    ''' <summary>
    ''' Same scan as GetListWord, but returns where the word starts, not the word itself.
    ''' </summary>
    Private Function GetListWordStartingIndex(ByVal fullString As String, ByVal curPos As Int32) As Int32
        'Returns the starting index where the word starts. Used for replacing same words.
        '===============================================================================
        Dim charArray() As Char
        Dim finderActive As Boolean = False
        Dim bufferLen As Int32 = 0
        While Not finderActive
            ReDim Preserve charArray(bufferLen)
            curPos -= 1
            If curPos < 0 Then
                finderActive = True
            Else
                If Me._AllowSpaceTrigger Then
                    If CStr(fullString.Chars(curPos)) = "." Or CStr(fullString.Chars(curPos)) = " " Then
                        finderActive = True
                    Else
                        charArray(bufferLen) = fullString(curPos)
                        bufferLen += 1
                    End If
                Else
                    If CStr(fullString.Chars(curPos)) = "." Then
                        finderActive = True
                    Else
                        charArray(bufferLen) = fullString(curPos)
                        bufferLen += 1
                    End If
                End If
            End If
        End While
        ' curPos is at the boundary character, or at -1 when the start of the text was reached, so
        ' one past it is the first character of the word: 7 after a period at 6, or 0 with no
        ' boundary.
        Return curPos + 1

    End Function

    ''' <summary>
    ''' The popup closes when its form loses activation or the list loses focus.
    ''' </summary>
    Private Sub Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles frm.Deactivate, _list.Leave
        HideList()
    End Sub

    ''' <summary>
    ''' Hides the list after raising SelectionChange; text is written only when AppendSelected is
    ''' set, and then at the caret, without replacing the partial word.
    ''' </summary>
    Private Sub DoubleClick(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles _list.DoubleClick
        If _AppendSelected Then
            rtf.SelectedText = _list.SelectedText
        End If
        RaiseEvent SelectionChange(Me, EventArgs.Empty)
        HideList()
    End Sub

    ''' <summary>
    ''' Tab completes the selected item the same way as InsertListWord, but only when AppendSelected
    ''' is set; otherwise it just hides the list and raises SelectionChange.
    ''' </summary>
    Private Sub _list_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _list.KeyUp
        If e.KeyCode = Keys.Tab Then
            HideList()
            If Me._list.SelectedItem Is Nothing Then
                ' With no selection, the tab is appended at the end of the editor text, not at the
                ' caret.
                rtf.AppendText(vbTab)
                Exit Sub
            End If
            If _AppendSelected Then
                Dim strList As String
                strList = ""
                strList = GetListWord(rtf.Text.ToUpper, rtf.SelectionStart)

                If strList.Trim <> "" Then
                    Dim selChars As Int32 = rtf.SelectionStart
                    Dim StartIdx As Int32 = GetListWordStartingIndex(rtf.Text.ToUpper, rtf.SelectionStart)
                    rtf.SelectionStart = StartIdx
                    rtf.SelectionLength = selChars - StartIdx
                    rtf.SelectedText = _list.SelectedText


                Else
                    rtf.SelectedText = _list.SelectedText

                End If

            End If
            RaiseEvent SelectionChange(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the first item whose text starts with SearchText, ignoring case, or 0
    ''' when no item matches. With sorted items "Clear" and "Console", "con" gives 1.
    ''' </summary>
    Private Function FindListItem(ByVal LstBox As System.Windows.Forms.ListBox, _
    ByVal SearchText As String) As Int32

        Dim idxMatch, idx As Int32

        idxMatch = 0
        Dim itmText As String
        For idx = 0 To (LstBox.Items.Count - 1)
            Try
                ' Like with a trailing "*" acts as a starts-with test on the upper-cased display
                ' text of a TriggerListItem.
                If CType(LstBox.Items(idx), VISEditor.ValteTia.PopUpTypesList.TriggerListItem).Display.ToUpper Like SearchText.ToUpper & "*" Then
                    idxMatch = idx
                    Exit For
                End If
            Catch ex As Exception
                ' An item that cannot be cast to TriggerListItem throws, and is then compared as a
                ' plain string.
                itmText = CType(LstBox.Items(idx), String)
                If itmText.ToUpper Like SearchText.ToUpper & "*" Then
                    idxMatch = idx
                    Exit For
                End If
            End Try
        Next idx
        Return idxMatch
    End Function


    ''' <summary>
    ''' Default indexed property: True freezes drawing of the given control and False releases one
    ''' freeze. Nested freezes are counted, so only the first freeze and the last release send
    ''' WM_SETREDRAW.
    ''' </summary>
    Default Public Property FreezePainting(ByVal vControl As Control) As Boolean
        Get
            ' if the hash table doesn't contain the control then false is returned (the control is not frozen)
            If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then Return False

            ' otherwise frozen is true if the count for this control is >0
            Return CType(mPaintFrozenHT(vControl.GetHashCode), PaintFrozenCount).Count > 0
        End Get
        Set(ByVal Value As Boolean)
            ' An entry is created even for a call that ends up counting nothing, such as freezing
            ' a hidden control; the entry is removed only when a release brings the count to 0.
            If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                mPaintFrozenHT(vControl.GetHashCode) = New PaintFrozenCount
            End If

            ' PaintFrozenCount is a class, so this is the stored object and changes to Count
            ' persist in the table.
            Dim vCount As PaintFrozenCount = CType(mPaintFrozenHT(vControl.GetHashCode), PaintFrozenCount)

            ' Value is True=Freeze; False=Unfreeze
            If Value = True And vControl.IsHandleCreated And vControl.Visible Then
                ' if the count is 0 then do a freeze
                If vCount.Count = 0 Then
                    ' Only the first freeze stops redrawing; later freezes just raise the count.
                    SendMessageAPI(vControl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
                End If
                vCount.Count += 1
            End If
            'If Unfreeze
            If Value = False Then

                'if the count is already 0 then nothing to do (this shouldn't happen, this would mean someone unfroze more times than froze)
                If vCount.Count = 0 Then
                    Exit Property
                End If

                'reduce count
                vCount.Count -= 1

                'if count is at unfrozen state then unfreeze
                If vCount.Count = 0 Then
                    ' When the last freeze is released, redrawing resumes and the control and its
                    ' children are invalidated so they repaint.
                    SendMessageAPI(vControl.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
                    vControl.Invalidate(True)
                    ' Dropping the entry lets a later freeze start again from a new count of 0.
                    mPaintFrozenHT.Remove(vControl.GetHashCode())
                End If
            End If
        End Set
    End Property


#End Region

#Region "Structures"
  ' Left out of the build: Methods fills the list with the same classes of VISEditor.ValteTia.PopUpTypesList (named in full below).
#If False Then
  Public Class TriggerItem
    Private _keyword As String
    Private _list As ArrayList

    Public Property Keyword() As String
      Get
        Return _keyword
      End Get
      Set(ByVal Value As String)
        _keyword = Value
      End Set
    End Property

    Public ReadOnly Property List() As ArrayList
      Get
        Return _list
      End Get
    End Property

    Public Sub New()
      _list = New ArrayList
    End Sub

    Public Sub New(ByVal keyword As String, ByRef list() As Object)
      _keyword = keyword
      _list = New ArrayList
      _list.AddRange(list)
    End Sub

        Public Sub New(ByVal keyword As String, ByRef list As ArrayList)
            _keyword = keyword
            _list = list
        End Sub

  End Class

  Public Class TriggerListItem
    Public Delegate Sub OnAction(ByVal sender As Object, ByVal e As EventArgs)

        Private _Display As String
        Private _ImageIndex As Int32
        Private _Action As OnAction

        Public Property Display() As String
            Get
                Return _Display
            End Get
            Set(ByVal Value As String)
                _Display = Value
            End Set
        End Property

        Public Property ImageIndex() As Int32
            Get
                Return _ImageIndex
            End Get
            Set(ByVal Value As Int32)
                _ImageIndex = Value
            End Set
        End Property

        Public Property Action() As OnAction
            Get
                Return _Action
            End Get
            Set(ByVal Value As OnAction)
                _Action = Value
            End Set
        End Property
    Public Sub New(ByVal display As String, _
     ByVal imgindex As Int32)
      Me.Display = display
      Me.ImageIndex = imgindex
    End Sub

  End Class

    Public Class TriggeredEventArgs
        Inherits EventArgs
        Private _trigger As TriggerItem
        Private _cancel As Boolean

        Public Property Trigger() As TriggerItem
            Get

                Return _trigger
            End Get
            Set(ByVal Value As TriggerItem)
                _trigger = Value
            End Set
        End Property
        Public Property Cancel() As Boolean
            Get
                Return _cancel
            End Get
            Set(ByVal Value As Boolean)
                _cancel = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal trigger As TriggerItem)
            Me.New(trigger, False)
        End Sub
        Public Sub New(ByVal trigger As TriggerItem, ByVal cancel As Boolean)
            _trigger = trigger
            _cancel = cancel
        End Sub

    End Class

#End If
#End Region
#Region "Classes"
  ''' <summary>
  ''' ListBox drawn by its owner, with an optional icon from ImageList before each item's text.
  ''' </summary>
  Private Class ImageListBox
    Inherits ListBox

    Private _imageList As ImageList
    Private _imageindexmember As String
    Private _imageIndex As Integer
    Public Property ImageList() As System.Windows.Forms.ImageList
      Get
        Return _imageList
      End Get
      Set(ByVal Value As System.Windows.Forms.ImageList)
        _imageList = Value
        ' Keeps rows at least as tall as the images.
        Me.ItemHeight = _imageList.ImageSize.Height 'just to be sure
      End Set
    End Property

    Public Property ImageIndex() As Int32
      Get
        Return _imageIndex
      End Get
      Set(ByVal Value As Int32)
        _imageIndex = Value
      End Set
    End Property
    ''' <summary>
    ''' Text of the selected item: ToString when DisplayMember is empty, otherwise the value of that
    ''' property read by reflection, falling back to a string cast if reflection fails.
    ''' </summary>
    Public ReadOnly Property SelectedText() As String
      Get
        If SelectedItem Is Nothing Then
          Return String.Empty
        Else
          If Me.DisplayMember = String.Empty Then
            Return SelectedItem.ToString()
          Else
            Try
              Return CType(SelectedItem.GetType() _
                 .GetProperty(Me.DisplayMember).GetValue(SelectedItem, Nothing), String)
            Catch ex As Exception
              Return CType(SelectedItem, String)
            End Try
          End If
        End If
      End Get
    End Property

    ''' <summary>
    ''' Draws the background and focus rectangle, then an icon and the text of a TriggerListItem.
    ''' Any exception, such as no image list, no item at the index or an item of another type, falls
    ''' back to drawing plain text.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal ea As System.Windows.Forms.DrawItemEventArgs)
      Dim rect As System.Drawing.Rectangle
      ea.DrawBackground()
      ea.DrawFocusRectangle()

      rect = ea.Bounds
      Dim br As New System.Drawing.SolidBrush(ea.ForeColor)
      Try
        Dim size As Size = ImageList.ImageSize
        ' ImageIndex is read from each item, not from the list's own ImageIndex property.
        Dim ImGrIdx As Int32 = CType(Me.Items(ea.Index), VISEditor.ValteTia.PopUpTypesList.TriggerListItem).ImageIndex
        Dim dis As String
        dis = CType(Me.Items(ea.Index).GetType() _
         .GetProperty(Me.DisplayMember).GetValue(Me.Items(ea.Index), Nothing), String)
        ' An image index of -1 draws the text flush left with no gap for an icon.
        If ImGrIdx <> -1 Then
          ImageList.Draw(ea.Graphics, _
           rect.Left, rect.Top, ImGrIdx)

          ' Text starts one image width to the right so it sits beside the icon.
          ea.Graphics.DrawString(dis, _
           ea.Font, br, _
           rect.Left + size.Width, rect.Top)
        Else
          ea.Graphics.DrawString(dis, _
           ea.Font, br, _
           rect.Left, rect.Top)
        End If
      Catch ex As Exception
        ' An index of -1 means there is no item to draw, so the control's Text is drawn instead.
        If ea.Index <> -1 Then
          ea.Graphics.DrawString(Me.Items(ea.Index).ToString, _
           ea.Font, br, _
           rect.Left, rect.Top)
        Else
          ea.Graphics.DrawString(Text, _
          ea.Font, br, _
          rect.Left, rect.Top)
        End If
      Finally
        br.Dispose()
        ' The base OnDrawItem runs after the custom drawing, so DrawItem handlers still receive
        ' the event.
        MyBase.OnDrawItem(ea)
      End Try
    End Sub

    ''' <summary>
    ''' OwnerDrawFixed makes OnDrawItem draw every row at a fixed ItemHeight.
    ''' </summary>
    Public Sub New()
      Me.DrawMode = DrawMode.OwnerDrawFixed
    End Sub
    ''' <summary>
    ''' Copies the settings and items of an existing ListBox and takes its place in the parent's
    ''' Controls collection. lbo must already have a parent.
    ''' </summary>
    Public Sub New(ByRef lbo As ListBox)
      Me.ColumnWidth = lbo.ColumnWidth
      Me.MultiColumn = lbo.MultiColumn
      Me.Anchor = lbo.Anchor
      Me.BackColor = lbo.BackColor
      Me.BackgroundImage = lbo.BackgroundImage
      Me.CausesValidation = lbo.CausesValidation
      Me.ContextMenu = lbo.ContextMenu
      Me.DataSource = lbo.DataSource
      Me.DisplayMember = lbo.DisplayMember
      Me.Dock = lbo.Dock
      Me.Enabled = lbo.Enabled
      Me.Font = lbo.Font
      Me.ForeColor = lbo.ForeColor
      Me.IntegralHeight = lbo.IntegralHeight
      If lbo.Items.Count > 0 Then 'otherwise a reset will occur
        Dim itemArray(lbo.Items.Count - 1) As Object
        lbo.Items.CopyTo(itemArray, 0)
        Me.Items.AddRange(itemArray)
      End If
      ' Sorted is set after the items are added, so copied items are sorted if lbo was sorted.
      Me.Sorted = lbo.Sorted
      Me.Text = lbo.Text
      Me.TabStop = lbo.TabStop
      Me.ValueMember = lbo.ValueMember
      Me.Visible = lbo.Visible
      Me.Location = lbo.Location
      Me.Size = lbo.Size
      Me.TabIndex = lbo.TabIndex
      Me.DrawMode = DrawMode.OwnerDrawFixed
      Me.ItemHeight = lbo.ItemHeight
      ' Removing lbo and adding this list puts it at the end of the parent's control order.
      With lbo.Parent
        .Controls.Remove(lbo)
        .Controls.Add(Me)
      End With
      _imageIndex = 0
    End Sub

  End Class
#End Region
  ''' <summary>
  ''' Nested freeze count for one control, held by reference in mPaintFrozenHT.
  ''' </summary>
  Private Class PaintFrozenCount
    Public Count As Int32
  End Class

End Class
End Namespace
