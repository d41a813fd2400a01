' Shows a borderless popup form just below the caret of a WelroVel editor, listing one method
' signature at a time from the ShowMethods list with an "n of m" counter and its return type. The
' parameterless ShowList finds the caret's screen point and resets the index, and ShowList(pt)
' builds the text, sizes the form and keeps it inside the primary screen width. While the popup is
' open, Up and Down cycle through the list and redraw it at the same point. Typed keys are written
' into the editor, and some of them close the popup. The label's Paint handler draws the signature
' in gradient and colour. Set ShowMethods before calling ShowList, because the Up/Down bounds come
' from the count taken there.
#Region "Imports..."
Imports System.Drawing.Drawing2D
Imports VISEditor.PrideTec
#End Region

Namespace ValteTia
    Public Class PopUpText


        ''' <summary>
        ''' Builds the form and its label once; later calls only resize, move, show or hide them.
        ''' The popup starts hidden.
        ''' </summary>
        Sub New(ByRef rtf As WelroVel)
            Me.rtf = rtf
            frm = New Form
            ' KeyPreview lets the form's KeyUp and KeyPress handlers see keys before the label
            ' does.
            frm.KeyPreview = True
            frm.ShowInTaskbar = False
            frm.Controls.Add(_text)
            _text.Location = New Point(0, 0)
            _text.BackColor = Color.LightGoldenrodYellow
            _text.BorderStyle = BorderStyle.FixedSingle
            _text.Dock = DockStyle.Fill
            IsHidden = True
            PeriodPressed = False
        End Sub

        ''' <summary>
        ''' WithEvents is needed on these three fields for the Handles clauses further down.
        ''' </summary>
        Private WithEvents rtf As WelroVel
        Private WithEvents frm As Windows.Forms.Form
        Private WithEvents _text As New Windows.Forms.Label

        Public Event KeyInserted(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Public IsHidden As Boolean

        Public Property Text() As String
            Set(ByVal Value As String)
                _text.Text = Value
            End Set
            Get
                Return _text.Text
            End Get
        End Property

        ''' <summary>
        ''' Items are cast to Method when read. m_CurrentPoint keeps the last show position so
        ''' Up/Down can redraw in place.
        ''' </summary>
        Private m_CurrentMethods As ArrayList
        Private m_CurrentPoint As Point
        Private m_TipFont As Font

        ''' <summary>
        ''' Assigning a new list does not reset the index or the last index; call the parameterless
        ''' ShowList afterwards.
        ''' </summary>
        Public Property ShowMethods() As ArrayList
            Get
                Return m_CurrentMethods
            End Get
            Set(ByVal Value As ArrayList)
                m_CurrentMethods = Value
            End Set
        End Property

        Public Sub ShowList()
            Dim pt As New Point
            ' The caret's character index is converted to a client point and then to a screen
            ' point. Adding the font height places the popup one text line below the caret.
            pt = rtf.PointToScreen(rtf.GetPositionFromCharIndex(rtf.SelectionStart))
            pt.Y += rtf.Font.Height
            ' r is the selected entry and t is the last valid index. With three methods, t is 2
            ' and the counter reads "1 of 3".
            r = 0
            If m_CurrentMethods Is Nothing Then
                t = 0
            Else
                t = m_CurrentMethods.Count - 1
            End If
            ShowList(pt)

        End Sub

        Public Sub ShowList(ByVal pt As Point)
            m_CurrentPoint = pt
            Dim ff As FontFamily
            Dim f As Font

            ff = FontFamily.GenericSansSerif
            ' The tip font is created on first use and reused after that.
            If m_TipFont Is Nothing Then m_TipFont = New Font(ff, 8, FontStyle.Regular)
            f = m_TipFont
            _text.Font = f
            _text.Text = BuildString()
            ' Empty text means there are no methods, so the form is never shown and IsHidden keeps
            ' its earlier value.
            If (_text.Text = "") Then Exit Sub
            Dim sz As SizeF
            sz = CalcTipSize()
            ' The form is sized from the measured text plus 5 px of height and 20 px of width.
            frm.Height = CInt(sz.Height) + 5
            frm.Width = CInt(sz.Width) + 20
            frm.FormBorderStyle = FormBorderStyle.None
            frm.TransparencyKey = frm.BackColor
            frm.Visible = True
            _text.Visible = True
            frm.Location = pt
            Dim localScreenWidth As Integer
            Dim localScreenLeft As Integer
            Try
                localScreenWidth = Screen.PrimaryScreen.Bounds.Width
                ' Pulls the form left when it would pass the right edge. For example, with a width
                ' of 1920, Left 1800 and Width 300, the overflow is 180, so Left becomes 1620.
                ' Only the primary screen's width is used.
                If frm.Left + frm.Width > localScreenWidth Then
                    localScreenLeft = frm.Left + frm.Width - localScreenWidth
                    frm.Left = frm.Left - localScreenLeft
                End If
            Catch ex As Exception
                ' If reading the screen fails, the popup stays at the unadjusted point.
                frm.Location = pt
            End Try

            IsHidden = False
        End Sub

        ''' <summary>
        ''' Produces text such as "1 of 2: Foo(a As Int32,b As String)", then CRLF and a " Returns:"
        ''' line. With no methods it returns an empty string, which ShowList treats as nothing to
        ''' show.
        ''' </summary>
        Private Function BuildString() As String
            Dim rt As String = vbCrLf
            If m_CurrentMethods Is Nothing Then Return ""
            If m_CurrentMethods.Count = 0 Then Return ""
            ' r must lie in 0..Count-1; ShowList and KeyUp keep it there while the list is
            ' unchanged.
            Dim p As Method = CType(m_CurrentMethods.Item(r), Method)
            Dim m As String = p.Name
            Dim RetStr As String = ""
            RetStr += (r + 1) & " of " & t + 1 & ": "
            RetStr += m & "("
            Dim bParams As Boolean = False
            If Not p.pParams Is Nothing Then
                Dim pr As LanriVia
                For Each pr In p.pParams
                    bParams = True
                    RetStr += pr.Name & " As " & pr.ParameterType & ","
                Next
                If bParams Then
                    ' Drops the comma after the last parameter; with no parameters, nothing is cut
                    ' and the text reads "Foo()".
                    RetStr = RetStr.Substring(0, RetStr.Length - 1)
                End If
            End If
            RetStr += ")" & rt
            ' For constructors, the return line names the class instead of a return type.
            If p.IsConstructor Then
                RetStr += " Returns: Instance of " & p.asmClass & rt
            Else
                RetStr += " Returns: " & p.ReturnType & rt
            End If
            Return RetStr
        End Function

        ''' <summary>
        ''' Measures the label's current text in its own font. Using disposes the Graphics created
        ''' for measuring.
        ''' </summary>
        Private Function CalcTipSize() As System.Drawing.SizeF
            Using g As Graphics = _text.CreateGraphics
                Dim size As SizeF
                size = g.MeasureString(_text.Text, _text.Font)
                Return size
            End Using
        End Function

        ''' <summary>
        ''' Measures any string in the label font; the paint handler uses it to move the x position
        ''' along.
        ''' </summary>
        Private Function CalcStringSize(ByVal str As String) As System.Drawing.SizeF
            Using g As Graphics = _text.CreateGraphics
                Dim size As SizeF
                size = g.MeasureString(str, _text.Font)
                Return size
            End Using
        End Function

        Public Sub HideList()
            _text.Visible = False
            frm.Visible = False
            IsHidden = True
        End Sub

        Public Sub UnHide()
            _text.Visible = True
            frm.Visible = True
            IsHidden = False
        End Sub

        ''' <summary>
        ''' Closes the popup when the form loses activation or the label loses focus.
        ''' </summary>
        Private Sub Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles frm.Deactivate, _text.Leave
            HideList()
        End Sub

        Private Sub DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _text.DoubleClick
            HideList()
        End Sub

        ''' <summary>
        ''' Focus is only moved while the popup is visible, so a hidden popup never takes focus.
        ''' </summary>
        Public Sub Focus()
            If frm.Visible Then
                frm.Focus()
                _text.Focus()
            End If
        End Sub

        Public PeriodPressed As Boolean
        Private r As Integer
        Private t As Integer

        Private Sub KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles frm.KeyUp
            Select Case e.KeyCode
                Case Keys.Up
                    ' Up wraps from the first entry to the last, and Down wraps from the last to
                    ' the first. With t = 2, Up at r = 0 gives r = 2.
                    If r <= 0 Then
                        r = t
                    Else
                        r -= 1
                    End If
                    ' Redraws at the stored point so the popup does not move while cycling.
                    ShowList(m_CurrentPoint)
                    Exit Sub
                Case Keys.Down
                    If r >= t Then
                        r = 0
                    Else
                        r += 1
                    End If
                    ShowList(m_CurrentPoint)
                    Exit Sub
            End Select
        End Sub

        Private Sub KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles frm.KeyPress
            ' Keys reaching a hidden popup are ignored.
            If IsHidden Then Exit Sub
            Select Case e.KeyChar
                ' Enter, as CR or LF, closes the popup and writes a CR into the editor. Handled
                ' suppresses the key's default processing.
                Case ChrW(13)
                    HideList()
                    rtf.SelectedText = vbCr
                    e.Handled = True
                Case ChrW(10)
                    HideList()
                    rtf.SelectedText = vbCr
                    e.Handled = True
                ' Backspace selects the character before the caret and deletes it. Deleting "("
                ' also closes the popup, because that call's argument list has been removed.
                Case ChrW(8)
                    If rtf.SelectionStart > 0 Then
                        rtf.SelectionStart -= 1
                        rtf.SelectionLength = 1
                        If rtf.SelectedText = "(" Then
                            HideList()
                            rtf.SelectedText = String.Empty
                        Else
                            rtf.SelectedText = String.Empty
                        End If
                    End If
                Case ChrW(27)
                    HideList()
                    e.Handled = True
                ' A closing parenthesis ends the call, so the popup closes and the character is
                ' written to the editor.
                Case ")"
                    HideList()
                    rtf.SelectionStart = rtf.SelectionStart
                    rtf.SelectionLength = 0
                    rtf.SelectedText = e.KeyChar
                    e.Handled = True
                Case Else
                    ' A period closes this popup, but it is still inserted and KeyInserted is
                    ' still raised, so a listener can react to the new member access.
                    If e.KeyChar = "." Then HideList()
                    rtf.SelectionStart = rtf.SelectionStart
                    rtf.SelectionLength = 0
                    rtf.SelectedText = e.KeyChar
                    ' Raised only after the character is already in the editor.
                    RaiseEvent KeyInserted(Me, e)
                    e.Handled = True
            End Select
        End Sub

        ''' <summary>
        ''' Paints over the label: a vertical gradient first, then pieces of text drawn left to
        ''' right, with curLoc as the running x offset.
        ''' </summary>
        Private Sub LabelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _text.Paint
            Dim paintBuffer As Graphics = e.Graphics
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim rect As Drawing.Rectangle = New Drawing.Rectangle(0, 0, _text.Width, _text.Height)

            Using lgb As New Drawing2D.LinearGradientBrush(rect, Color.LightGoldenrodYellow, Color.White, LinearGradientMode.Vertical)
                paintBuffer.FillRectangle(lgb, rect)
            End Using

            Dim m As String
            Dim curLoc As Integer
            Dim strSz As SizeF
            Dim selMethod As Method

            Dim retLine As String = vbCrLf
            Dim pr As LanriVia
            Dim bParams As Boolean


            Try
                ' All exceptions are swallowed. For example, an empty list fails here and leaves
                ' only the gradient on screen.
                selMethod = CType(m_CurrentMethods.Item(r), Method)
                If selMethod Is Nothing Then Exit Sub
                m = selMethod.Name
                curLoc = 0
                ' The counter is drawn in gray, the name in blue, and the brackets and parameters
                ' in black.
                Dim str As String = CStr(r + 1) & " of " & CStr(t + 1) & ": "
                strSz = CalcStringSize(str)
                e.Graphics.DrawString(str, _text.Font, Brushes.Gray, curLoc, 0)
                curLoc += CInt(strSz.Width)

                str = m
                strSz = CalcStringSize(str)
                e.Graphics.DrawString(str, _text.Font, Brushes.Blue, curLoc, 0)
                curLoc += CInt(strSz.Width)
                str = "("
                strSz = CalcStringSize(str)
                e.Graphics.DrawString(str, _text.Font, Brushes.Black, curLoc, 0)
                curLoc += CInt(strSz.Width)

                bParams = False
                str = ""
                If Not selMethod.pParams Is Nothing Then
                    For Each pr In selMethod.pParams
                        bParams = True
                        ' Paint spacing differs from BuildString: " a As T , b As U". The final
                        ' comma is trimmed below.
                        str += " " & pr.Name & " As " & pr.ParameterType & " ,"
                    Next
                    If bParams Then
                        str = str.Substring(0, str.Length - 1)
                    End If
                End If
                str += ")" & retLine
                strSz = CalcStringSize(str)
                e.Graphics.DrawString(str, _text.Font, Brushes.Black, curLoc, 0)
                curLoc += CInt(strSz.Width)

                ' The second line restarts at x = 0, and the height of "Returns: " serves as its y
                ' offset.
                curLoc = 0
                str = "Returns: "
                strSz = CalcStringSize(str)
                e.Graphics.DrawString(str, _text.Font, Brushes.Blue, curLoc, strSz.Height)
                curLoc += CInt(strSz.Width)

                If selMethod.IsConstructor Then
                    str = "Instance of " & selMethod.asmClass & retLine
                    strSz = CalcStringSize(str)
                    e.Graphics.DrawString(str, _text.Font, Brushes.Black, curLoc, strSz.Height)
                    curLoc += CInt(strSz.Width)
                Else
                    str = selMethod.ReturnType & retLine
                    strSz = CalcStringSize(str)
                    e.Graphics.DrawString(str, _text.Font, Brushes.Black, curLoc, strSz.Height)
                    curLoc += CInt(strSz.Width)
                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

End Namespace
