' Shows a borderless tooltip form just below the caret of a code editor text area, listing one
' method signature at a time with its parameters and return type. The parameterless ShowList works
' out a screen point from the caret's line and resets the index range, then ShowList(Point) builds
' the text, sizes and places the form, and LabelPaint draws the same content in colours. The
' fields r (shown index) and t (last index) are shared by BuildString, LabelPaint and KeyUp, which
' moves through the list with wraparound. While the tip is shown, key presses reach the form and
' are passed on to the text area, so typing continues; some of those keys also hide the tip.
Imports System
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ValteTia

	public class PopUpText

		''' <summary>
		''' KeyPreview lets the form's KeyUp and KeyPress handlers see keys before the focused label
		''' does.
		''' </summary>
		Private WithEvents frm As Form

		''' <summary>
		''' Raised from KeyPress for characters that have no case of their own, after the character
		''' has been put into the text area; a period counts too.
		''' </summary>
		Public Event KeyInserted(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		Private WithEvents _text As New Label
		Private WithEvents rtf As VIS.CodingWindow.TextArea

		Public IsHidden As Boolean
		Private m_CurrentMethods As ArrayList
		Private m_CurrentPoint As Point
		''' <summary>
		''' r is the index of the method on show and t is the last valid index (Count - 1); both are
		''' set only by the parameterless ShowList.
		''' </summary>
		Private r As Integer
		Private t As Integer
		Public PeriodPressed As Boolean

		Private _Enabled As Boolean = True
		Private m_TipFont As Font

		''' <summary>
		''' The form is created but not shown, so IsHidden starts as True.
		''' </summary>
		Public Sub New(ByRef rtf As VIS.CodingWindow.TextArea)
			Me.rtf = rtf
			frm = New Form()
			frm.KeyPreview = True
			frm.ShowInTaskbar = False
			frm.Controls.Add(_text)
			_text.Location = New System.Drawing.Point(0, 0)
			_text.BackColor = Color.LightGoldenrodYellow
			_text.BorderStyle = BorderStyle.FixedSingle
			_text.Dock = DockStyle.Fill
			IsHidden = True
			PeriodPressed = False
		End Sub


		Public Property Text() As String
			Get
				Return _text.Text
			End Get
			Set(ByVal Value As String)
				_text.Text = Value
			End Set
		End Property


		Public Property Enabled() As Boolean
			Get
				Return _Enabled
			End Get
			Set(ByVal Value As Boolean)
				_Enabled = Value
			End Set
		End Property

		''' <summary>
		''' Entries are cast to Method when drawn; set this before the parameterless ShowList so
		''' that t matches the new count.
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
			If _Enabled = False Then
				Return
			End If

			Dim ret As New Point
			Dim pt As Point

			pt = rtf.Caret.Position

			' Gets the pixel x of the caret column inside the text view; the y comes from the
			' visible line, so folded lines are skipped.
			Dim xpos As Integer = rtf.TextView.GetDrawingXPos(pt.Y, pt.X)

			Dim ruler As Integer
			If rtf.TextEditorProperties.ShowHorizontalRuler Then
				ruler = rtf.TextView.FontHeight
			Else
				ruler = 0
			End If

			Dim pos As New Point((rtf.TextView.DrawingPosition.X + xpos), _
								 (rtf.TextView.DrawingPosition.Y + (rtf.Document.GetVisibleLine(pt.Y) * rtf.TextView.FontHeight) - rtf.TextView.TextArea.VirtualTop.Y + rtf.TextView.FontHeight + ruler))
			ret = pos

			ret = rtf.PointToScreen(ret)
			' After conversion to screen coordinates, the point is moved down by a further line of
			' the control's font.
			ret.Y += rtf.Font.Height

			r = 0
			If m_CurrentMethods Is Nothing Then
				' With no list, t is 0, but BuildString returns "" and nothing is shown.
				t = 0
			Else
				t = m_CurrentMethods.Count - 1
			End If

			Me.ShowList(ret)

		End Sub

		Public Sub ShowList(ByVal pt As Point)

			If _Enabled = False Then
				Return
			End If

			' Kept so that KeyUp can redraw at the same spot when the selection changes.
			m_CurrentPoint = pt
			Dim xChange As Integer
			If m_TipFont Is Nothing Then
				m_TipFont = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
			End If
			_text.Font = m_TipFont
			_text.Text = BuildString()
			' An empty string means there are no methods; the form is left as it was, not hidden.
			If _text.Text = "" Then
				Return
			End If

			Dim size As SizeF = CalcTipSize()

			frm.Height = CInt(size.Height) + 5
			frm.Width = CInt(size.Width) + 20

			frm.FormBorderStyle = FormBorderStyle.None

			' Making the back colour transparent means any part of the form that the docked label
			' does not cover shows through.
			frm.TransparencyKey = frm.BackColor

			frm.Visible = True
			_text.Visible = True

			'make sure tip is in screen
			'NOTE : using primary wil fail if is more then 1 screen
			frm.Location = pt
			Dim iWidth As Integer
			Try

				iWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width

				' Moves the form left by its overflow; e.g. screen width 1920, Left 1800, Width
				' 200 gives xChange 80 and Left 1720. Only the primary screen's width is checked.
				If frm.Left + frm.Width > iWidth Then
					xChange = frm.Left + frm.Width - iWidth
					frm.Left = frm.Left - xChange
				End If
			Catch ex As Exception
				frm.Location = pt
			End Try

			IsHidden = False
		End Sub

		Private Function BuildString() As String
			Dim retStr As String

			Dim NewLine As String = Chr(13) & Chr(10)

			If m_CurrentMethods Is Nothing Then
				Return ""
			End If
			If m_CurrentMethods.Count = 0 Then
				Return ""
			End If
			' r must be within the list; an entry that is not a Method makes the cast throw.
			Dim Meth As VISEditor.PrideTec.Method = CType(m_CurrentMethods.Item(r), VISEditor.PrideTec.Method)
			Dim name As String = Meth.Name

			Dim prefix As String = ""
			' E.g. r = 0 and t = 2 gives "1 of 3: ".
			prefix = (r + 1).ToString() & " of " & (t + 1).ToString() & ": "
			retStr = prefix & name & "("

			'get params
			Dim Param As VISEditor.PrideTec.LanriVia
			Dim pCount As Boolean = False
			If Not Meth.pParams Is Nothing Then
				For Each Param In Meth.pParams
					pCount = True
					retStr &= Param.Name & " As " & Param.ParameterType & ","
				Next

				If (pCount = True) Then
					' Removes the trailing comma left after the last parameter.
					retStr = retStr.Substring(0, retStr.Length - 1)
				End If
			End If

			retStr &= ")" & NewLine

			If (Meth.IsConstructor) Then
				retStr &= " Returns: Instance of " + Meth.asmClass & NewLine
			Else
				retStr &= " Returns: " & Meth.ReturnType & NewLine
			End If

			Return retStr
		End Function

		Private Function CalcTipSize() As SizeF
			Using g As Graphics = _text.CreateGraphics()
				Dim MySize As SizeF = g.MeasureString(_text.Text, _text.Font)
				Return MySize
			End Using
		End Function

		Private Function CalcStringSize(ByVal str As String) As SizeF
			Using g As Graphics = _text.CreateGraphics()
				Dim MySize As SizeF = g.MeasureString(str, _text.Font)
				Return MySize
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
		''' Deactivate fires when focus goes to another window, so clicking back into the editor
		''' closes the tip.
		''' </summary>
		Private Sub Leave(ByVal sender As Object, ByVal e As EventArgs) Handles frm.Deactivate, _text.Leave
			Me.HideList()
		End Sub


		Private Sub DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _text.DoubleClick
			Me.HideList()
		End Sub

		Public Sub Focus()
			If frm.Visible = True Then
				frm.Focus()
				_text.Focus()
			End If
		End Sub

		''' <summary>
		''' Up on the first entry wraps to the last and Down on the last wraps to the first; each
		''' move rebuilds, resizes and re-shows the form at the stored point.
		''' </summary>
		Private Sub KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles frm.KeyUp

			If _Enabled = False Then
				Return
			End If

			If e.KeyCode = Keys.Up Then
				If r <= 0 Then
					r = t
				Else
					r -= 1
				End If
				Me.ShowList(m_CurrentPoint)
			End If

			If e.KeyCode = Keys.Down Then
				If r >= t Then
					r = 0
				Else
					r += 1
				End If
				Me.ShowList(m_CurrentPoint)
			End If

			If e.KeyCode = Keys.Escape Then
				Me.HideList()
			End If
		End Sub

		Private Sub KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles frm.KeyPress
			If IsHidden Then Return

			If _Enabled = False Then
				Return
			End If

			' Enter (13) and line feed (10) hide the tip and insert a CR; 8 runs the editor's
			' Backspace action without hiding or marking the key handled; 27 only hides; 41 ")"
			' hides and then inserts itself.
			Select Case (AscW(e.KeyChar))
				Case 13
					Me.HideList()
					Me.rtf.BeginUpdate()
					Me.rtf.InsertChar(ControlChars.Cr)
					Me.rtf.EndUpdate()
					e.Handled = True
					Exit Select
				Case 10
					Me.HideList()
					Me.rtf.BeginUpdate()
					Me.rtf.InsertChar(ControlChars.Cr)
					Me.rtf.EndUpdate()
					e.Handled = True
					Exit Select
				Case 8
					Dim b As New VIS.CodingWindow.Actions.Backspace
					b.Execute(Me.rtf)

					Exit Select
				Case 27
					Me.HideList()
					e.Handled = True
					Exit Select
				Case 41
					Me.HideList()
					Me.rtf.BeginUpdate()
					Me.rtf.InsertChar(e.KeyChar)
					Me.rtf.EndUpdate()
					e.Handled = True
					Exit Select
				Case Else
					'.
					If e.KeyChar = "." Then
						Me.HideList()
					End If
					Me.rtf.BeginUpdate()
					Me.rtf.InsertChar(e.KeyChar)
					Me.rtf.EndUpdate()
					RaiseEvent KeyInserted(Me, e)
					e.Handled = True
					Exit Select

			End Select

		End Sub

		''' <summary>
		''' The gradient is filled over the label's own painted text, so the string from BuildString
		''' is used only for sizing, and the visible text is drawn here in segments.
		''' </summary>
		Private Sub LabelPaint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _text.Paint
			Dim g As Graphics = e.Graphics

			g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

			Dim rect As Rectangle = New Rectangle(0, 0, _text.Width, _text.Height)
			Dim b As LinearGradientBrush = New LinearGradientBrush(rect, Color.LightGoldenrodYellow, Color.White, LinearGradientMode.Vertical)
			g.FillRectangle(b, rect)
			b.Dispose()

			Dim NewLine As String = Chr(13) & Chr(10)

			Dim str As String
			Try
				Dim Meth As VISEditor.PrideTec.Method
				' Any exception here, such as a null list or a bad index, is swallowed, leaving
				' only the gradient.
				Meth = CType(m_CurrentMethods.Item(r), VISEditor.PrideTec.Method)
				If Meth Is Nothing Then
					Return
				End If
				Dim name As String = Meth.Name

				Dim x As Integer = 0
				Dim s As SizeF

				str = CStr(r + 1) & " of " & CStr(t + 1) & ": "

				s = CalcStringSize(str)

				e.Graphics.DrawString(str, _text.Font, Brushes.Gray, x, 0)
				' x moves right by each measured width so that the grey counter, the blue name and
				' the black bracket sit side by side.
				x += CInt(s.Width)

				str = name
				s = CalcStringSize(str)

				e.Graphics.DrawString(str, _text.Font, Brushes.Blue, x, 0)
				x += CInt(s.Width)

				str = "("
				s = CalcStringSize(str)
				e.Graphics.DrawString(str, _text.Font, Brushes.Black, x, 0)
				x += CInt(s.Width)

				'get params
				Dim Param As VISEditor.PrideTec.LanriVia
				Dim pCount As Boolean = False
				Dim params As String = ""
				If Not Meth.pParams Is Nothing Then
					For Each Param In Meth.pParams
						pCount = True
						' These parameters get a leading space and a " ," separator, unlike
						' BuildString, so the drawn line can be wider than the measured size.
						params &= " " & Param.Name & " As " & Param.ParameterType & " ,"
					Next

					If (pCount = True) Then
						params = params.Substring(0, params.Length - 1)
					End If
				End If
				params &= ")" & NewLine

				str = params
				s = CalcStringSize(str)
				e.Graphics.DrawString(str, _text.Font, Brushes.Black, x, 0)
				x += CInt(s.Width)

				' The second row starts again at x = 0 and is drawn at a y equal to the measured
				' height of "Returns: ".
				x = 0
				str = "Returns: "
				s = CalcStringSize(str)

				e.Graphics.DrawString(str, _text.Font, Brushes.Blue, x, s.Height)
				x += CInt(s.Width)

				If Meth.IsConstructor Then
					str = "Instance of " + Meth.asmClass & NewLine
					s = CalcStringSize(str)
					e.Graphics.DrawString(str, _text.Font, Brushes.Black, x, s.Height)
					x += CInt(s.Width)
				Else
					str = Meth.ReturnType & NewLine
					s = CalcStringSize(str)
					e.Graphics.DrawString(str, _text.Font, Brushes.Black, x, s.Height)
					x += CInt(s.Width)
				End If
			Catch ex As Exception
			End Try

		End Sub

	End Class
End Namespace
