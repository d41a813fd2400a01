' Provides a completion popup for a code editor TextArea: a separate Form hosting an owner-drawn
' list of candidate names, placed just below the caret. Typing a period in the editor (or a space,
' when AllowSpaceTrigger is set) runs KeyUp. KeyUp reads the word before the caret with GetWord
' and gets candidates from the CRCorLibMethods object given to SetCorLib or from the TriggerItem
' keywords registered with AddTrigger. It then raises the cancellable Triggered event and lays out
' and shows the popup through ShowList. While the list has focus, KeyPress writes typed characters
' into the editor and reselects the first item that starts with the partial word; delimiters,
' Enter, Tab and double-click write the selected text over that partial word. Redraw of the list
' and form is suspended around layout through the reference-counted FreezePainting property.
Imports System.Runtime.InteropServices
Imports VIS.CodingWindow

Namespace ValteTia

    Public Class PopUpTypesList

        ''' <summary>
        ''' Mutable counter stored in mPaintFrozenHT, one per control. Because it is a class, the
        ''' stored instance is changed in place, so nested FreezePainting(True) calls can be
        ''' balanced by the same number of False calls.
        ''' </summary>
        Private Class PaintFrozenCount
            Public Count As Integer
        End Class

        ''' <summary>
        ''' Raised after a period typed while the list has focus has been written into the editor;
        ''' it passes on the list's own KeyPressEventArgs.
        ''' </summary>
        Public Event PeriodPressed(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ''' <summary>
        ''' Raised once a trigger word has matched and the list has been refilled, before the popup
        ''' is shown; a handler that sets Cancel keeps the popup hidden, although the list still
        ''' holds the new items.
        ''' </summary>
        Public Event Triggered(ByVal sender As Object, ByVal e As TriggeredEventArgs)
        ''' <summary>
        ''' Raised after a bracket or comma typed in the list has been written to the editor; the
        ''' KeyEventArgs carries an Oem key code, not the character.
        ''' </summary>
        Public Event KeyInserted(ByVal sender As Object, ByVal e As KeyEventArgs)
        ''' <summary>
        ''' Raised after list text has been written into the editor, either by InsertListWord or by
        ''' the Tab/double-click commit in _list_KeyUp.
        ''' </summary>
        Public Event SelectionChange(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Pairs a keyword with the items to show when the word before the caret equals it. The
        ''' items go straight into the ImageListBox, which draws images only for TriggerListItem
        ''' objects and falls back to ToString for anything else.
        ''' </summary>
        Public Class TriggerItem

#Region "Properties"

            Private _keyword As String
            Public Property Keyword() As String
                Get
                    Return _keyword
                End Get
                Set(ByVal Value As String)
                    _keyword = Value
                End Set
            End Property

            Private _list As ArrayList
            Public ReadOnly Property List() As ArrayList
                Get
                    Return _list
                End Get
            End Property

#End Region

            ' add a trigger
            Public Sub New()
                _list = New ArrayList
            End Sub

            ''' <summary>
            ''' Copies the array's elements into a new ArrayList, so later changes to the array
            ''' itself do not reach this trigger.
            ''' </summary>
            Public Sub New(ByVal keyword As String, ByRef list As Object())
                _keyword = keyword
                _list = New ArrayList
                _list.AddRange(list)
            End Sub

            ''' <summary>
            ''' Keeps the passed ArrayList itself rather than a copy, so the caller and the trigger
            ''' share it; KeyUp wraps its filtered corlib list through this overload.
            ''' </summary>
            Public Sub New(ByVal keyword As String, ByRef list As ArrayList)
                _keyword = keyword
                _list = list
            End Sub
        End Class

        ''' <summary>
        ''' One row of the popup: the text shown and an index into the list's ImageList, where -1
        ''' means text only.
        ''' </summary>
        Public Class TriggerListItem

#Region "Properties"
            Private _Display As String
            Public Property Display() As String
                Get
                    Return _Display
                End Get
                Set(ByVal Value As String)
                    _Display = Value
                End Set
            End Property

            Private _ImageIndex As Integer
            Public Property ImageIndex() As Integer
                Get
                    Return _ImageIndex
                End Get
                Set(ByVal Value As Integer)
                    _ImageIndex = Value
                End Set
            End Property

            Public Delegate Sub OnAction(ByVal sender As Object, ByVal e As EventArgs)
            Private _Action As OnAction
            Public Property Action() As OnAction
                Get
                    Return _Action
                End Get
                Set(ByVal Value As OnAction)
                    _Action = Value
                End Set
            End Property
#End Region

            Public Sub New(ByVal display As String, ByVal imgindex As Integer)
                Me.Display = display
                Me.ImageIndex = imgindex
            End Sub

        End Class

        ''' <summary>
        ''' Carries the matched trigger to Triggered handlers; Cancel starts as False unless given,
        ''' and KeyUp shows the list only while it stays False.
        ''' </summary>
        Public Class TriggeredEventArgs
            Inherits EventArgs

            Private _trigger As TriggerItem
            Public Property Trigger() As TriggerItem
                Get
                    Return _trigger
                End Get
                Set(ByVal Value As TriggerItem)
                    _trigger = Value
                End Set
            End Property

            Private _cancel As Boolean
            Public Property Cancel() As Boolean
                Get
                    Return _cancel
                End Get
                Set(ByVal Value As Boolean)
                    _cancel = Value
                End Set
            End Property

            Public Sub New()
            End Sub

            Public Sub New(ByVal trigger As TriggerItem)
                Me.New(trigger, False)
            End Sub

            Public Sub New(ByVal trigger As TriggerItem, ByVal cancel As Boolean)
                _trigger = trigger
                _cancel = cancel
            End Sub

        End Class

        ''' <summary>
        ''' ListBox that draws each TriggerListItem as its ImageList image followed by the text of
        ''' its DisplayMember property.
        ''' </summary>
        Private Class ImageListBox
            Inherits ListBox

            Private _imageList As ImageList
            Public Property ImageList() As ImageList
                Get
                    Return _imageList
                End Get
                Set(ByVal Value As ImageList)
                    _imageList = Value
                    ' Rows are made exactly as tall as the images, so each image fills one row.
                    MyBase.ItemHeight = _imageList.ImageSize.Height
                End Set
            End Property

            Private _imageindexmember As String
            Private _imageIndex As Integer
            Public Property ImageIndex() As Integer
                Get
                    Return _imageIndex
                End Get
                Set(ByVal Value As Integer)
                    _imageIndex = Value
                End Set
            End Property

            ''' <summary>
            ''' Empty with no selection; the item's ToString when DisplayMember is empty; otherwise
            ''' the DisplayMember property read by reflection. A plain string item has no such
            ''' property, so GetProperty gives Nothing, GetValue throws, and the Catch returns the
            ''' item itself.
            ''' </summary>
            Public ReadOnly Property SelectedText() As String
                Get
                    If Me.SelectedItem Is Nothing Then
                        Return String.Empty
                    End If


                    If Me.DisplayMember = String.Empty Then
                        Return Me.SelectedItem.ToString()
                    Else
                        Try
                            Return Me.SelectedItem.GetType().GetProperty(Me.DisplayMember).GetValue(Me.SelectedItem, Nothing)
                        Catch ex As Exception
                            Return Me.SelectedItem
                        End Try
                    End If
                End Get
            End Property


            Protected Overrides Sub OnDrawItem(ByVal ea As System.Windows.Forms.DrawItemEventArgs)
                ' Background and focus rectangle are drawn first so the image and text land on top
                ' of them.
                ea.DrawBackground()
                ea.DrawFocusRectangle()

                Dim bounds As Rectangle = ea.Bounds
                Dim br As New SolidBrush(ea.ForeColor)

                'Try to draw the image, if we failed because of a yucky index, draw it without the image
                Try
                    Dim imageSize As Size = Me.ImageList.ImageSize
                    ' DirectCast throws for items that are not TriggerListItem, so string items
                    ' are drawn by the Catch branch without an image.
                    Dim index As Integer = DirectCast(Me.Items(ea.Index), TriggerListItem).ImageIndex
                    ' The text is read through DisplayMember by reflection, so an empty or wrong
                    ' DisplayMember also sends the row to the Catch branch.
                    Dim txt As String = Me.Items(ea.Index).GetType().GetProperty(Me.DisplayMember).GetValue(Items(ea.Index), Nothing)
                    ' ImageIndex -1 means no image, so the text starts at the left edge instead of
                    ' after an image slot.
                    If index <> -1 Then
                        Me.ImageList.Draw(ea.Graphics, bounds.Left, bounds.Top, index)
                        ' The text starts one image width to the right; with 16-pixel images and
                        ' bounds.Left 0 it is drawn at x = 16.
                        ea.Graphics.DrawString(txt, ea.Font, br, bounds.Left + imageSize.Width, bounds.Top)
                    Else
                        ea.Graphics.DrawString(txt, ea.Font, br, bounds.Left, bounds.Top)
                    End If

                Catch ex As Exception
                    'Draw without the image
                    If Not ea.Index = -1 Then
                        ' Any failure above (no ImageList, a non-TriggerListItem item, a missing
                        ' property) ends here and draws the item's ToString with no image.
                        ea.Graphics.DrawString(Me.Items(ea.Index).ToString(), ea.Font, br, bounds.Left, bounds.Top)
                    Else
                        ' ea.Index is -1 when the list is empty, so the control's Text is drawn
                        ' instead of an item.
                        ea.Graphics.DrawString(Me.Text, ea.Font, br, bounds.Left, bounds.Top)
                    End If

                Finally
                    ' The brush is disposed and the base handler still runs even when drawing fell
                    ' into the Catch branch.
                    br.Dispose()
                    MyBase.OnDrawItem(ea)

                End Try
            End Sub


            Public Sub New()
                ' Owner-draw fixed mode is what makes the framework call OnDrawItem for every row,
                ' all with one ItemHeight.
                Me.DrawMode = DrawMode.OwnerDrawFixed
            End Sub


            ''' <summary>
            ''' Builds a copy of an existing ListBox's settings and items, then takes that ListBox's
            ''' place in its parent's Controls; lbo must already have a parent.
            ''' </summary>
            Public Sub New(ByRef lbo As ListBox)
                ColumnWidth = lbo.ColumnWidth
                MultiColumn = lbo.MultiColumn

                Anchor = lbo.Anchor
                BackColor = lbo.BackColor
                BackgroundImage = lbo.BackgroundImage
                CausesValidation = lbo.CausesValidation
                ContextMenu = lbo.ContextMenu
                DataSource = lbo.DataSource
                DisplayMember = lbo.DisplayMember
                Dock = lbo.Dock
                Enabled = lbo.Enabled
                Font = lbo.Font
                ForeColor = lbo.ForeColor
                IntegralHeight = lbo.IntegralHeight

                If lbo.Items.Count > 0 Then
                    Dim itm(lbo.Items.Count) As Object
                    lbo.Items.CopyTo(itm, 0)
                    Me.Items.AddRange(itm)
                End If

                Sorted = lbo.Sorted
                [Text] = lbo.Text
                TabStop = lbo.TabStop
                ValueMember = lbo.ValueMember
                Visible = lbo.Visible
                Location = lbo.Location
                Size = lbo.Size
                TabIndex = lbo.TabIndex

                ' Owner drawing is switched on after the copied settings, so the copy draws
                ' through OnDrawItem whatever the source's DrawMode was.
                Me.DrawMode = DrawMode.OwnerDrawFixed

                Dim myParent As Control
                Me.ItemHeight = lbo.ItemHeight
                myParent = lbo.Parent
                ' The source list is taken out of its parent and this control is added in its
                ' place, keeping the copied Location, Size and TabIndex.
                myParent.Controls.Remove(lbo)
                myParent.Controls.Add(Me)
                _imageIndex = 0

            End Sub

        End Class

#Region "Properties"

        ''' <summary>
        ''' Editor being completed; its KeyUp starts triggering, and all committed text and typed
        ''' characters are written into it.
        ''' </summary>
        Private WithEvents rtf As TextArea
        ''' <summary>
        ''' Top-level popup window that holds _list; its Deactivate event hides the popup.
        ''' </summary>
        Private WithEvents frm As Form
        ''' <summary>
        ''' The visible candidate list; it receives focus while shown, so its KeyPress and KeyUp
        ''' drive typing and committing.
        ''' </summary>
        Private WithEvents _list As New ImageListBox

        ''' <summary>
        ''' Registered TriggerItem objects, consulted by KeyUp only when CustomTriggers is True.
        ''' </summary>
        Private _triggers As ArrayList
        ''' <summary>
        ''' Source of candidate lists and return-type lookups when CustomTriggers is False; it stays
        ''' Nothing until SetCorLib, and the corlib path then shows nothing.
        ''' </summary>
        Private _corlib As PrideTec.CRCorLibMethods

        ''' <summary>
        ''' When True, the custom-trigger path puts a space in front of both the word and the
        ''' keyword before comparing them.
        ''' </summary>
        Private _IncludeLeadingSpace As Boolean = True
        Private _IncludeTrailingSpace As Boolean = False
        ''' <summary>
        ''' Only when True do Tab and double-click write the selection into the editor; otherwise
        ''' they just hide the list.
        ''' </summary>
        Private _AppendSelected As Boolean = False
        Private _BorderStyle As BorderStyle = BorderStyle.FixedSingle
        ''' <summary>  Makes the list appear despite triggering
        ''' </summary>
        ''' <remarks></remarks>
        Private _OverrideShow As Boolean = False
        ''' <summary>
        ''' Adds Space as a trigger key next to the period, and changes where GetWord, GetListWord
        ''' and GetListWordStartingIndex stop scanning.
        ''' </summary>
        Private _AllowSpaceTrigger As Boolean = False
        ''' <summary>
        ''' Chooses the source of candidates: False uses _corlib, True compares the word with the
        ''' registered _triggers keywords.
        ''' </summary>
        Private _CustomTriggers As Boolean = False
        ''' <summary>
        ''' When False, ShowList, KeyUp, InsertListWord and the list's key handlers return at once.
        ''' </summary>
        Private _Enabled As Boolean = True

#End Region

#Region "API"

        ''' <summary>
        ''' Windows message that turns redrawing of a window off (wParam 0) or back on (wParam 1).
        ''' </summary>
        Private Const WM_SETREDRAW As Integer = &HB
        ''' <summary>
        ''' A Declare binds to user32 only on first call, so a missing library shows up as an
        ''' exception at that call.
        ''' </summary>
        Private Declare Function SendMessageWin Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Long) As Long

        ' Where user32 is missing (Mono on Linux) painting is not frozen.
        Private Shared Function SendMessageAPI(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Long) As Long
            ' Only a missing DLL or entry point is caught, returning 0 so painting simply isn't
            ' frozen; every other exception passes through.
            Try : Return SendMessageWin(hWnd, wMsg, wParam, lParam) : Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException : Return 0 : End Try
        End Function

#End Region

#Region "Manage Properties"

        ''' <summary>
        ''' While True, KeyUp returns before checking for any trigger, so typing never opens the
        ''' popup.
        ''' </summary>
        Public Property OverrideShow() As Boolean
            Get
                Return Me._OverrideShow
            End Get
            Set(ByVal Value As Boolean)
                Me._OverrideShow = Value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return Me._Enabled
            End Get
            Set(ByVal value As Boolean)
                Me._Enabled = value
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
        ''' Assigning an ImageList also resets the list's row height to the image height.
        ''' </summary>
        Public Property ImageList() As ImageList
            Get
                Return _list.ImageList
            End Get
            Set(ByVal Value As ImageList)
                _list.ImageList = Value
            End Set
        End Property

        Public Property ImageIndex() As Integer
            Get
                Return _list.ImageIndex
            End Get
            Set(ByVal Value As Integer)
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

        ''' <summary>
        ''' ShowList sets the list to an 8-point generic sans-serif font on white every time it lays
        ''' out the popup, so values set through Font and BackColor last only until the next popup.
        ''' </summary>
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

#Region "Triggers"

        ''' <summary>
        ''' Duplicate keywords are allowed; each matching entry refills and shows the list in turn,
        ''' so the list ends up holding the items of the last match.
        ''' </summary>
        Public Sub AddTrigger(ByVal trigger As TriggerItem)
            _triggers.Add(trigger)
        End Sub

        Public Sub RemoveTrigger(ByVal trigger As TriggerItem)
            ' TriggerItem doesn't override Equals, so this removes the first entry that is the
            ' same instance.
            _triggers.Remove(trigger)
        End Sub

#End Region

        ''' <summary>
        ''' Returns the internal list as Object, because its class is private to PopUpTypesList.
        ''' </summary>
        Public ReadOnly Property ListBox() As Object
            Get
                Return Me._list
            End Get
        End Property

        Public Sub SetCorLib(ByRef cl As PrideTec.CRCorLibMethods)
            _corlib = cl
        End Sub

        Public Enum PopupListLocations
            Top
            Bottom
        End Enum

        ''' <summary>
        ''' Freezes redraw of the list and the form, lays out and shows the popup, then unfreezes
        ''' both in Finally, even when layout throws; the exception itself is discarded.
        ''' </summary>
        Public Sub ShowList(ByVal loc As PopupListLocations)
            Dim lcn As New Point

            If Me._Enabled = False Then Exit Sub

            ' Sorting is switched on before layout, so the items appear sorted alphabetically no
            ' matter what order the trigger list supplied them in.
            _list.Sorted = True

            ' FreezePainting only counts controls that have a handle and are visible, so the first
            ' showing of a popup that is still hidden is not frozen at all.
            Me.FreezePainting(Me._list) = True
            Me.FreezePainting(Me.frm) = True

            Try
                ShowList(loc, True)

            Catch ex As Exception

            Finally
                Me.FreezePainting(Me._list) = False
                Me.FreezePainting(Me.frm) = False


            End Try

        End Sub

        ''' <summary>
        ''' Measures every item's text to find the widest and tallest, sizes the form to fit about
        ''' 11 image rows at most, and places it one text line below the caret in screen
        ''' coordinates. Focus then moves to the list.
        ''' </summary>
        Private Sub ShowList(ByVal loc As PopupListLocations, ByVal Show As Boolean)
            Dim lcn As New Point

            ' Sum of three system border widths; it pads the form height and is taken off the list
            ' width so the list fits inside the form.
            Dim BorderXAdjust As Integer = (SystemInformation.FixedFrameBorderSize.Width + SystemInformation.BorderSize.Width + SystemInformation.Border3DSize.Width)

            If Me._Enabled = False Then Exit Sub

            Dim gr As Graphics = _list.CreateGraphics
            Dim fam As FontFamily = System.Drawing.FontFamily.GenericSansSerif
            Dim fon As New Drawing.Font(fam, 8, FontStyle.Regular)
            _list.Font = fon
            _list.BackColor = Color.White

            ' check list box size
            If _list.Items.Count > 0 Then
                ' The first item is preselected so Enter or Tab has something to commit right
                ' away.
                _list.SelectedIndex = 0
            End If

            Dim maxHeight As Integer = 0
            Dim lines As Integer
            Dim maxWidth As Integer = 0
            Dim itm As String
            Dim loopTo As Integer

            For loopTo = 0 To _list.Items.Count - 1
                ' Items without the DisplayMember property, such as plain strings, are measured by
                ' their own value.
                If _list.Items(loopTo).GetType().GetProperty(_list.DisplayMember) Is Nothing Then
                    itm = _list.Items(loopTo)  'We have no property called DisplayMember, so we want to use strings
                Else
                    itm = _list.Items(loopTo).GetType().GetProperty(_list.DisplayMember).GetValue(_list.Items(loopTo), Nothing)
                End If

                Dim newSize As SizeF = gr.MeasureString(itm, fon)
                ' Measured sizes are Single; they are rounded to whole pixels when stored in the
                ' Integer maxima.
                If newSize.Width > maxWidth Then maxWidth = newSize.Width
                If newSize.Height > maxHeight Then maxHeight = newSize.Height
            Next
            gr.Dispose()

            Me.frm.MinimumSize = New Size(New Point(1, 1))

            If Not IsNothing(_list.ImageList) Then
                ' Height is capped at 11 image rows; with 16-pixel images and 25 items the form is
                ' 176 pixels plus borders tall, and the rest scrolls.
                If _list.Items.Count > 10 Then
                    lines = _list.ImageList.ImageSize.Height * 11
                Else
                    lines = _list.ImageList.ImageSize.Height * _list.Items.Count
                End If

                _list.ItemHeight = _list.ImageList.ImageSize.Height
                Me.frm.MinimumSize = New Size(16, 16)
                ' Width is the widest text, plus one image width for the icon column, plus the
                ' scroll bar; for example, 120 + 16 + 17 = 153.
                Me.frm.Size = New Size(maxWidth + _list.ImageList.ImageSize.Width + SystemInformation.VerticalScrollBarWidth, lines + BorderXAdjust)

            Else
                ' Without images, rows take the tallest measured text height and one extra row is
                ' allowed; 4 items of 13 pixels give 13 × 5 = 65.
                _list.ItemHeight = maxHeight
                lines = maxHeight * (_list.Items.Count + 1)
                Me.frm.Size = New Size(maxWidth + SystemInformation.VerticalScrollBarWidth, lines + BorderXAdjust)

            End If

            Me.frm.Select()

            ' Caret position is column in X and line in Y; GetDrawingXPos turns the column into a
            ' pixel offset on that line.
            Dim loc1 As Point = rtf.Caret.Position

            Dim xpos As Integer = rtf.TextView.GetDrawingXPos(loc1.Y, loc1.X)
            Dim widthOffset As Integer
            ' When the horizontal ruler is shown, one more line height is added to the vertical
            ' offset.
            If rtf.TextEditorProperties.ShowHorizontalRuler Then
                widthOffset = rtf.TextView.FontHeight
            Else
                widthOffset = 0
            End If
            lcn = New Point(CType(rtf.TextView.DrawingPosition.X, Integer) + xpos, CType(rtf.TextView.DrawingPosition.Y, Integer) + CType(rtf.Document.GetVisibleLine(loc1.Y) * rtf.TextView.FontHeight, Integer) - rtf.TextView.TextArea.VirtualTop.Y + rtf.TextView.FontHeight + widthOffset)

            ' show list
            Dim lcn2 As Point = lcn
            ' The form is top-level, so the editor's client point is converted to screen
            ' coordinates.
            Me.frm.Location = rtf.PointToScreen(lcn2)
            Me.frm.Visible = True

            ' size list
            Me._list.Size = New Size(New System.Drawing.Point(Me.frm.Size.Width - BorderXAdjust, Me.frm.Size.Height))
            Me._list.Visible = True
            Me._list.BringToFront()
            ' Focus moves to the list so the following keys reach its KeyPress and KeyUp handlers
            ' instead of the editor.
            Me._list.Select()

        End Sub

        Public Sub HideList()
            _list.Visible = False
            Me.frm.Visible = False
        End Sub

        ''' <summary>
        ''' Runs on every key release in the editor; only a period, or Space when AllowSpaceTrigger
        ''' is on, goes any further.
        ''' </summary>
        Private Sub KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles rtf.KeyUp
            Dim word As String
            Dim a As ArrayList, b As ArrayList, show As Boolean
            Dim loc As PopupListLocations
            Dim sReturnType As String
            Dim sKeyword As String
            Dim lstItem As TriggerListItem
            Dim ar As New ArrayList

            If Me._Enabled = False Then Exit Sub

            loc = PopupListLocations.Bottom 'set this to a default location

            If Me._OverrideShow = True Then Exit Sub

            ' check for trigger
            If Me._AllowSpaceTrigger = False Then
                If e.KeyCode <> Keys.OemPeriod Then Exit Sub
                ' The caret is just past the typed period; GetWord first steps back from
                ' Caret.Offset - 1, so it reads from the character before the period.
                word = GetWord(rtf.MotherTextEditorControl.Text, rtf.Caret.Offset - 1)

            Else

                If e.KeyCode <> Keys.OemPeriod And e.KeyCode <> Keys.Space Then Exit Sub

                If e.KeyCode = Keys.OemPeriod Then
                    'here I want to set the AllowSpace to false,
                    'run the code (which changes the selection startoffset), and set it back to what it was
                    Me._AllowSpaceTrigger = False
                End If

                ' With Space as the trigger, the word stops only at '(', tab or line feed, so it
                ' can span earlier spaces; with a period, spaces end it because the flag was
                ' cleared above.
                word = GetWord(rtf.MotherTextEditorControl.Text, rtf.Caret.Offset - 1)
                Me._AllowSpaceTrigger = True

            End If
            If Not _CustomTriggers Then
                ' Without SetCorLib, a stays Nothing and this path shows nothing.
                If _corlib IsNot Nothing Then a = _corlib.GetTriggerList(word)

                'Determine whether the triggers are ok
                'first, check if it is NULL
                If Not a Is Nothing AndAlso a.Count > 0 Then
                    'no triggers are ok by default
                    show = True

                    'first check if the only trigger is CType, in which case we want to...
                    If a.Count = 1 Then
                        ' When the only candidate is CType, the type of the dotted expression is
                        ' worked out and that type's members are used instead, if the lookup finds
                        ' any.
                        If DirectCast(a(0), TriggerListItem).Display = "CType" Then
                            sReturnType = RecursiveParseReturnType(word)
                            If _corlib IsNot Nothing Then b = _corlib.GetTriggerList(sReturnType)

                            'first, check if it is NULL
                            If Not b Is Nothing Then If b.Count > 0 Then a = b
                        End If

                    End If


                    If a.Count = 2 Then
                        ' A constructor plus one blank entry counts as nothing worth showing.
                        If DirectCast(a(0), TriggerListItem).Display = ".ctor" And DirectCast(a(1), TriggerListItem).Display.Trim() = "" Then show = False


                    Else

                        ' Constructors and entries with a blank or missing display text are
                        ' gathered in ar and removed after the loop, because an ArrayList cannot
                        ' be changed while For Each is enumerating it.
                        For Each lstItem In a
                            If lstItem.Display = ".ctor" Then
                                ar.Add(lstItem)
                            End If

                            If lstItem.Display IsNot Nothing Then
                                If lstItem.Display.Trim() = "" Then
                                    ' These are throwing Namespace false positives
                                    ar.Add(lstItem)
                                End If
                            Else
                                'NOT SURE HOW/IF THIS WILL AFFECT ANYTHING ELSE
                                ar.Add(lstItem)
                            End If

                            If _corlib IsNot Nothing Then
                                If Not _corlib.Namespaces Is Nothing Then
                                    ' An entry whose word.name pair is a known namespace gets
                                    ' image index 11.
                                    If Not _corlib.Namespaces.Item(word & "." & lstItem.Display) Is Nothing Then
                                        lstItem.ImageIndex = 11
                                    End If
                                End If
                            End If
                        Next
                        If ar.Count > 0 Then
                            For Each lstItem In ar
                                a.Remove(lstItem)
                            Next
                        End If

                        ar = Nothing
                    End If


                    If show = True Then
                        ' a is typed ArrayList, so the overload that keeps the list itself is
                        ' chosen.
                        Dim tmp As New TriggerItem(word, a)

                        _list.Items.Clear()
                        _list.Items.AddRange(tmp.List.ToArray)

                        Dim e2 As New TriggeredEventArgs(tmp)
                        RaiseEvent Triggered(Me, e2)

                        If e2.Cancel = False Then
                            ShowList(loc)
                        End If
                    End If
                End If
            End If

            ' Custom path, independent of the corlib path: the word and each keyword get the same
            ' space padding and are compared exactly, case included.
            If Me._CustomTriggers = True Then
                If Me._IncludeLeadingSpace = True Then word = " " & word

                For Each tmp As TriggerItem In Me._triggers
                    sKeyword = tmp.Keyword

                    If Me._IncludeTrailingSpace = True Then sKeyword = sKeyword & " "
                    ' Example: keyword "Dim", text "x Dim.": the word becomes " Dim", the text (6
                    ' chars) is longer than the keyword (3), so the keyword also becomes " Dim"
                    ' and the two match.
                    If Me._IncludeLeadingSpace = True AndAlso rtf.MotherTextEditorControl.Text.Length > sKeyword.Length Then sKeyword = " " & sKeyword

                    If word = sKeyword Then
                        _list.Items.Clear()
                        _list.Items.AddRange(tmp.List.ToArray)

                        Dim e3 As New TriggeredEventArgs(tmp) : RaiseEvent Triggered(Me, e3)

                        If e3.Cancel = False Then
                            ShowList(loc)
                        End If
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Works out the type of a dotted expression. It searches from the second-to-last segment
        ''' leftward for one that _corlib knows as a class, then chains method return types through
        ''' the segments after it. For "Foo.Bar", when Foo is a known class, the result is the
        ''' return type of Bar on Foo's type. If that gives nothing, it retries by treating each
        ''' adjacent pair of segments as a qualified class name. Any exception gives an empty
        ''' string.
        ''' </summary>
        Private Function RecursiveParseReturnType(ByVal testString As String) As String
            Dim rtype As String
            Dim rtems() As String
            Dim i As Integer
            Dim tinput As String
            Dim startert As Integer

            Try
                If Me._corlib Is Nothing Then Return ""

                rtems = testString.Split("."c)

                For i = rtems.GetUpperBound(0) - 1 To 0 Step -1
                    rtype = CStr(Me._corlib.TheMethods.GetReturnTypeByClass(rtems(i)))
                    If rtype.Trim.Length > 0 Then
                        startert = i
                        Exit For
                    End If
                Next

                For i = startert + 1 To rtems.GetUpperBound(0)
                    tinput = rtype
                    rtype = CStr(Me._corlib.TheMethods.GetReturnTypeByClassMethod(tinput, rtems(i)))
                Next

                If rtype = "" Then
                    'redo this, assuming there is a namespace sequence at the front
                    For i = rtems.GetUpperBound(0) - 1 To 0 Step -1
                        ' Each segment is paired with the one before it, so "System" and "IO" are
                        ' looked up as "System.IO".
                        If i > 0 Then rtype = CStr(Me._corlib.TheMethods.GetReturnTypeByClass(rtems(i - 1) & "." & rtems(i)))
                        If rtype.Trim.Length > 0 Then
                            startert = i
                            Exit For
                        End If
                    Next

                    For i = startert + 1 To rtems.GetUpperBound(0)
                        tinput = rtype
                        rtype = CStr(Me._corlib.TheMethods.GetReturnTypeByClassMethod(tinput, rtems(i)))
                    Next

                End If


            Catch ex As Exception
                rtype = ""
            End Try

            Return rtype
        End Function

        ''' <summary>
        ''' Writes the selected item over the partial word typed since the last period (or space,
        ''' with AllowSpaceTrigger), for KeyPress before it inserts the delimiter. With no selection
        ''' it inserts a new line instead.
        ''' </summary>
        Private Sub InsertListWord()
            If Me._Enabled = False Then Exit Sub

            If Me._list.SelectedItem Is Nothing Then
                rtf.InsertString(vbNewLine)
                Exit Sub
            End If

            Dim word As String = ""


            ' Uppercasing doesn't affect the scan, which only looks for '.' and space; the result
            ' here is only tested for being blank.
            word = GetListWord(rtf.MotherTextEditorControl.Text.ToUpper, rtf.Caret.Offset)
            ' Nothing typed after the period yet, so the selection is simply inserted at the
            ' caret.
            If word.Trim = "" Then
                rtf.BeginUpdate()
                rtf.InsertString(_list.SelectedText)
                rtf.EndUpdate()
            Else
                If _list.SelectedIndex >= 0 Then


                    ' replace word
                    Dim selTxt As String

                    selTxt = _list.SelectedText
                    Dim selStart As Integer = rtf.Caret.Offset
                    Dim startPoint As Integer = GetListWordStartingIndex(rtf.MotherTextEditorControl.Text.ToUpper, rtf.Caret.Offset)
                    ' Distance the caret still has to move right once the partial word is
                    ' replaced; replacing "wri" (3 chars) with "WriteLine" (9) gives 6.
                    Dim setOffset As Integer = selTxt.Length - (selStart - startPoint)
                    Dim seti As Integer

                    Try
                        rtf.BeginUpdate()

                        ' The replaced range runs from the start of the partial word up to the
                        ' caret.
                        rtf.Document.Replace(startPoint, selStart - startPoint, selTxt)

                        'This needs to place the SelectionStart at the last char position of the word
                        For seti = 0 To setOffset - 1
                            rtf.ExecuteDialogKey(Keys.Right)
                        Next seti

                    Catch ex As Exception
                        seti = 0
                    Finally
                        ' EndUpdate is in Finally so it always pairs with BeginUpdate, even when
                        ' replacing or moving the caret throws.
                        rtf.EndUpdate()

                    End Try


                End If
            End If
            RaiseEvent SelectionChange(Me, EventArgs.Empty)

        End Sub

        ''' <summary>
        ''' Handles characters typed while the list has focus. Delimiters commit the selection
        ''' through InsertListWord and then write the delimiter itself into the editor; any other
        ''' character is passed to the editor, and the selection follows the growing partial word.
        ''' </summary>
        Private Sub KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _list.KeyPress
            If Me._Enabled = False Then Exit Sub

            Dim word As String

            Select Case e.KeyChar
                Case " "c
                    Me.HideList()
                    InsertListWord()
                    rtf.BeginUpdate()
                    rtf.InsertChar(" "c)
                    rtf.EndUpdate()

                Case "."c
                    Me.HideList()
                    InsertListWord()
                    rtf.BeginUpdate()

                    rtf.InsertChar("."c)
                    rtf.EndUpdate()
                    RaiseEvent PeriodPressed(Me, e)

                ' ChrW(Keys.OemPeriod) is a different character from '.', so that key code gets
                ' its own case, with the same result.
                Case ChrW(Keys.OemPeriod)
                    Me.HideList()
                    InsertListWord()
                    rtf.BeginUpdate()

                    rtf.InsertChar("."c)
                    rtf.EndUpdate()
                    RaiseEvent PeriodPressed(Me, e)


                Case "("c
                    Me.HideList()
                    InsertListWord()
                    rtf.BeginUpdate()

                    rtf.InsertChar("("c)
                    rtf.EndUpdate()

                    RaiseEvent KeyInserted(Me, New KeyEventArgs(Keys.OemOpenBrackets))

                ' Unlike the other delimiters, ')' is written before the list is hidden.
                Case ")"c
                    InsertListWord()
                    rtf.BeginUpdate()

                    rtf.InsertChar(")"c)
                    rtf.EndUpdate()

                    Me.HideList()
                    RaiseEvent KeyInserted(Me, New KeyEventArgs(Keys.OemCloseBrackets))

                ' Same as the ',' case below, for the character made from the Oemcomma key code.
                Case ChrW(Keys.Oemcomma)
                    Me.HideList()
                    InsertListWord()
                    rtf.BeginUpdate()

                    rtf.InsertChar(","c)
                    rtf.EndUpdate()

                    RaiseEvent KeyInserted(Me, New KeyEventArgs(Keys.Oemcomma))

                Case ","c
                    Me.HideList()
                    InsertListWord()
                    rtf.BeginUpdate()

                    rtf.InsertChar(","c)
                    rtf.EndUpdate()

                    RaiseEvent KeyInserted(Me, New KeyEventArgs(Keys.Oemcomma))

                ' Enter commits only while the popup is visible; InsertListWord writes a new line
                ' when nothing is selected.
                Case ChrW(Keys.Enter)
                    If Me.frm.Visible = True Then
                        Me.HideList()
                        InsertListWord()
                    End If

                Case ChrW(Keys.Back)
                    Me.HideList()
                    ' Backspace closes the popup and runs the editor's own backspace action on the
                    ' text area.
                    Dim backspc As New VIS.CodingWindow.Actions.Backspace
                    backspc.Execute(rtf)

                Case ChrW(Keys.Escape)
                    Me.HideList()

                Case Else

                    Try
                        rtf.BeginUpdate()
                        rtf.InsertChar(e.KeyChar)
                        rtf.EndUpdate()

                        ' Re-reads the partial word after the last period; after "Console.wr",
                        ' "WR" selects the first sorted item starting with it.
                        word = GetListWord(rtf.MotherTextEditorControl.Text.ToUpper, rtf.Caret.Offset)
                        _list.SelectedIndex = FindListItem(_list, word)
                    Catch ex As Exception

                    End Try
                    ' Marked handled so the ListBox does not also use the character for its own
                    ' type-ahead selection.
                    e.Handled = True
            End Select

        End Sub

        ''' <summary>
        ''' Scans backward from the character before curPos, collecting characters until a stop
        ''' character or the start of the text, then reverses them. The stops are space, '(', tab
        ''' and line feed, and space is not a stop while AllowSpaceTrigger is True. Periods are
        ''' kept, so for "x System.IO." called with curPos 11 (the period) the result is
        ''' "System.IO".
        ''' </summary>
        Private Function GetWord(ByVal fullString As String, ByVal curPos As Integer) As String
            Dim i As Integer
            Dim chs() As Char
            Dim word As String = ""
            Dim max As Integer
            Dim bDone As Boolean

            bDone = False
            i = 0


            While Not bDone
                ReDim Preserve chs(i)

                curPos -= 1
                If curPos < 0 Then
                    bDone = True
                Else


                    If Me._AllowSpaceTrigger = False Then
                        'don't tigger until a space is detected
                        If fullString.Chars(curPos) = " "c Or fullString.Chars(curPos) = "(" Or fullString.Chars(curPos) = ChrW(Keys.Tab) Or fullString.Chars(curPos) = ControlChars.Lf Then
                            bDone = True
                        Else
                            chs(i) = fullString.Chars(curPos)
                            i += 1
                        End If

                    Else
                        'look for braces and spaces
                        If fullString.Chars(curPos) = "(" Or fullString.Chars(curPos) = ChrW(Keys.Tab) Or fullString.Chars(curPos) = ControlChars.Lf Then
                            bDone = True
                        Else
                            chs(i) = fullString.Chars(curPos)
                            i += 1
                        End If

                    End If
                End If

            End While

            ' The last ReDim always leaves one unused slot at the end, so max stops one short of
            ' the upper bound; characters were collected right to left, so reading backward
            ' restores their order.
            max = chs.GetUpperBound(0) - 1

            For i = max To 0 Step -1
                If Not IsNothing(chs(i)) Then word &= chs(i)
            Next

            Return word
        End Function

        ''' <summary>
        ''' Same backward scan as GetWord, but it stops at '.' (and at space with
        ''' AllowSpaceTrigger), so it returns what has been typed since the last period. curPos is
        ''' the caret itself, so the first character read is the one just before it.
        ''' </summary>
        Private Function GetListWord(ByVal fullString As String, ByVal curPos As Integer) As String
            Dim i As Integer
            Dim chs() As Char
            Dim word As String = ""
            Dim max As Integer
            Dim bDone As Boolean

            bDone = False
            i = 0

            While Not bDone
                ReDim Preserve chs(i)

                curPos -= 1
                If curPos < 0 Then
                    bDone = True
                Else

                    If Me._AllowSpaceTrigger Then
                        If fullString.Chars(curPos) = "." Or fullString.Chars(curPos) = " " Then
                            bDone = True
                        Else
                            chs(i) = fullString.Chars(curPos)
                            i += 1
                        End If

                    Else
                        If fullString.Chars(curPos) = "." Then
                            bDone = True
                        Else
                            chs(i) = fullString.Chars(curPos)
                            i += 1
                        End If

                    End If
                End If

            End While

            max = chs.GetUpperBound(0) - 1

            For i = max To 0 Step -1
                If Not IsNothing(chs(i)) Then word &= chs(i)

            Next

            Return word
        End Function

        ''' <summary>
        ''' Repeats GetListWord's scan but returns the offset just after the stopping character,
        ''' which is where the partial word starts. For "Console.wr" with the caret at 10, the scan
        ''' stops at the period at 7 and returns 8; with no stop it ends at -1 and returns 0.
        ''' </summary>
        Private Function GetListWordStartingIndex(ByVal fullString As String, ByVal curPos As Integer) As Integer
            Dim i As Integer
            Dim chs() As Char
            Dim bDone As Boolean

            bDone = False
            i = 0

            While Not bDone
                ReDim Preserve chs(i)

                curPos -= 1
                If curPos < 0 Then
                    bDone = True
                Else

                    If Me._AllowSpaceTrigger Then
                        If fullString.Chars(curPos) = "." Or fullString.Chars(curPos) = " " Then
                            bDone = True
                        Else
                            chs(i) = fullString.Chars(curPos)
                            i += 1
                        End If

                    Else
                        If fullString.Chars(curPos) = "." Then
                            bDone = True
                        Else
                            chs(i) = fullString.Chars(curPos)
                            i += 1
                        End If

                    End If
                End If

            End While


            Return curPos + 1
        End Function

        ''' <summary>
        ''' Leaving the list or deactivating the popup form closes the popup without inserting
        ''' anything.
        ''' </summary>
        Private Sub Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _list.Leave, frm.Deactivate
            Me.HideList()
        End Sub

        ''' <summary>
        ''' Double-click reuses the Tab commit path by passing in a made-up Tab key.
        ''' </summary>
        Private Sub DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _list.DoubleClick
            _list_KeyUp(sender, New KeyEventArgs(Keys.Tab))

        End Sub


        ''' <summary>
        ''' Tab commit. With no selection, the editor's own Tab action runs and no event is raised.
        ''' With AppendSelected, the partial word is replaced or the selection is inserted at the
        ''' caret. SelectionChange is raised on every Tab that had a selection.
        ''' </summary>
        Private Sub _list_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _list.KeyUp
            If Me._Enabled = False Then Exit Sub

            Dim tab As New VIS.CodingWindow.Actions.Tab
            Dim l As Integer
            Dim SelText As String


            If e.KeyCode = Keys.Tab Then
                Me.HideList()

                If Me._list.SelectedItem Is Nothing = True Then
                    tab.Execute(rtf)
                    Exit Sub

                ElseIf _AppendSelected Then

                    Dim word As String = ""

                    word = GetListWord(rtf.MotherTextEditorControl.Text.ToUpper, rtf.Caret.Offset)
                    If Not word.Trim = "" Then
                        Dim selStart As Integer = rtf.Caret.Offset
                        Dim startPoint As Integer = GetListWordStartingIndex(rtf.MotherTextEditorControl.Text.ToUpper, rtf.Caret.Offset)

                        '# # # # # # # # # # # # # # # # # # # # # # # #
                        ' replace word
                        '# # # # # # # # # # # # # # # # # # # # # # # #
                        SelText = _list.SelectedText
                        ' Example: partial "con" (3 chars) and selection "Console" (7) move the
                        ' caret 4 places right after the replace.
                        l = SelText.Length - (selStart - startPoint)

                        Dim seti As Integer

                        Try

                            rtf.BeginUpdate()
                            rtf.Document.Replace(startPoint, selStart - startPoint, SelText)

                            For seti = 0 To l - 1
                                rtf.ExecuteDialogKey(Keys.Right)
                            Next seti

                        Catch ex As Exception
                            seti = 0
                        Finally
                            rtf.EndUpdate()

                        End Try


                    Else
                        '# # # # # # # # # # # # # # # # # # # #
                        ' Insert Word
                        '# # # # # # # # # # # # # # # # # # # #

                        Dim ii As Integer

                        Try
                            SelText = _list.SelectedText
                            l = SelText.Length()

                            rtf.BeginUpdate()
                            ' Inserted at the caret, which is then moved right by the full length
                            ' of the text.
                            rtf.Document.Insert(rtf.Caret.Offset, _list.SelectedText)

                            'This needs to place the SelectionStart at the last char position of the word
                            For ii = 0 To l - 1
                                rtf.ExecuteDialogKey(Keys.Right)
                            Next ii

                        Catch ex As Exception
                            ii = 0
                        Finally
                            rtf.EndUpdate()

                        End Try


                    End If

                End If

                RaiseEvent SelectionChange(Me, EventArgs.Empty)
            End If

        End Sub

        ''' <summary>
        ''' Returns the index of the first item whose display text starts with SearchText, comparing
        ''' in uppercase; items that are not TriggerListItem are compared as strings. SearchText is
        ''' used as a Like pattern, so '?', '#', '*' and '[' in it act as pattern characters. When
        ''' nothing matches, 0 is returned and the top item gets selected.
        ''' </summary>
        Private Function FindListItem(ByVal LstBox As ListBox, ByVal SearchText As String) As Integer
            Dim ListCount, ir As Integer, holdit As String
            ListCount = 0

            For ir = 0 To LstBox.Items.Count - 1
                Try

                    If CType(LstBox.Items(ir), TriggerListItem).Display.ToUpper Like (SearchText.ToUpper & "*") Then
                        ListCount = ir
                        Exit For
                    End If

                Catch ex As Exception
                    holdit = CType(LstBox.Items(ir), String)
                    If holdit.ToUpper Like (SearchText.ToUpper & "*") Then
                        ListCount = ir
                        Exit For
                    End If

                End Try


            Next
            FindListItem = ListCount
        End Function

#Region "Constructors"
        ''' <summary>
        ''' Attaches to the editor and builds the hidden popup: a form kept out of the taskbar and
        ''' without a control box, holding a borderless list at its origin.
        ''' </summary>
        Public Sub New(ByRef rtf As TextArea)
            MyBase.New()

            ' Assigning the WithEvents field connects the editor's KeyUp to this object's KeyUp
            ' handler.
            Me.rtf = rtf

            _triggers = New ArrayList

            With _list
                .Size = New Size(New System.Drawing.Point(0, 0))
                .Location = New System.Drawing.Point(0, 0)
                .BackColor = Color.White
                .BorderStyle = BorderStyle.None

            End With

            ' Assigning frm connects its Deactivate event, so the popup closes when another window
            ' becomes active.
            frm = New Form
            With frm
                .ShowInTaskbar = False
                .KeyPreview = True
                .ControlBox = False
                .BackColor = System.Drawing.Color.White
                .AutoScroll = False
                .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
                .Size = New Size(New System.Drawing.Point(0, 0))

            End With
            frm.Controls.Add(_list)

        End Sub

#End Region


#Region "Freeze Painting Drawing"
        ''' <summary>
        ''' Reference-counted suspension of redrawing, keyed by the control's hash code. Setting
        ''' True turns drawing off on the first freeze and counts each further freeze; setting False
        ''' counts down, and at zero turns drawing back on, repaints and forgets the control. Get
        ''' reports whether the count is above zero.
        ''' </summary>
        Default Public Property FreezePainting(ByVal vControl As Control) As Boolean
            Get
                If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                    Return False
                Else
                    Return CType(mPaintFrozenHT.Item(vControl.GetHashCode), PaintFrozenCount).Count > 0
                End If
            End Get
            Set(ByVal Value As Boolean)
                Dim vPaintFrozen As PaintFrozenCount

                If Not mPaintFrozenHT.ContainsKey(vControl.GetHashCode) Then
                    mPaintFrozenHT.Item(vControl.GetHashCode) = New PaintFrozenCount
                End If

                vPaintFrozen = CType(mPaintFrozenHT.Item(vControl.GetHashCode), PaintFrozenCount)


                ' Freeze requests on a control without a handle, or one that is hidden, are
                ' ignored and not counted.
                If (Value = True) And (vControl.IsHandleCreated = True) And (vControl.Visible = True) Then
                    If vPaintFrozen.Count = 0 Then
                        SendMessageAPI(vControl.Handle.ToInt32, WM_SETREDRAW, 0, 0)
                    End If

                    vPaintFrozen.Count += 1

                End If


                If Value = False Then


                    ' An unfreeze with nothing counted does nothing, which keeps it balanced with
                    ' ignored freezes.
                    If vPaintFrozen.Count = 0 Then
                        Exit Property
                    End If

                    vPaintFrozen.Count -= 1

                    If vPaintFrozen.Count = 0 Then
                        'Call this just to make sure the frame isn't frozen
                        SendMessageAPI(vControl.Handle.ToInt32, WM_SETREDRAW, 1, 0)

                        ' Invalidate(True) also repaints child controls, since nothing was drawn
                        ' while frozen.
                        vControl.Invalidate(True)
                        mPaintFrozenHT.Remove(vControl.GetHashCode)
                    End If

                End If

            End Set
        End Property

        ''' <summary>
        ''' Maps each control's hash code to its PaintFrozenCount; an entry is removed when its
        ''' count returns to zero.
        ''' </summary>
        Private mPaintFrozenHT As New Hashtable
#End Region


    End Class


End Namespace
