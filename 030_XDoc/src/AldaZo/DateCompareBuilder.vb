' Builds a relative date expression string from a Plus or Minus choice, a number and a time unit.
' OK writes the expression to DateCalc, sets Status to True and closes the form. Cancel sets
' Status to False and closes it. Callers should check Status before reading DateCalc.
Namespace AldaZo
Public Class DateCompareBuilder

	''' <summary>
	''' Stays False unless OK finishes building an expression, so a form closed any other way
	''' reports no result.
	''' </summary>
	Private m_Status As Boolean
	Private m_DateCalc As String

	Private Sub DateCompareBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		m_Status = False
		m_DateCalc = ""
		cboPlusMinus.SelectedIndex = 0
		cboIncrement.SelectedIndex = 0
	End Sub

	Public ReadOnly Property Status() As Boolean
		Get
			Return m_Status
		End Get
	End Property

	Public ReadOnly Property DateCalc() As String
		Get
			Return m_DateCalc
		End Get
	End Property

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

		Dim dtPost As String
		Dim dt As DateTime = Nothing
		Dim PMval As String

		If cboPlusMinus.Text = "Plus" Then
			PMval = ""
		Else
			PMval = "-"
		End If

		' For Minus, 3 and Months, the result is "Now.Date.AddMonths(-3)". With Strip out Time,
		' Now.Date starts at midnight, so hours, minutes and seconds count from midnight; without it,
		' they count from Now.
		If txtNumber.Text.Trim = "" Then
			' An empty number keeps the dialog open, leaving Status and DateCalc unchanged.
			txtNumber.Focus()
			Exit Sub
		End If
		dtPost = If(chkTime.Checked, "Now.Date.", "Now.")
		' The Case numbers must follow the unit list order, 0 for days through 5 for seconds. Any
		' other index leaves only the base, for example "Now.".
		Select Case cboIncrement.SelectedIndex
			Case 0
				dtPost &= "AddDays(" & PMval & txtNumber.Text.ToString.Trim & ")"
			Case 1
				dtPost &= "AddMonths(" & PMval & txtNumber.Text.ToString.Trim & ")"
			Case 2
				dtPost &= "AddYears(" & PMval & txtNumber.Text.ToString.Trim & ")"
			Case 3
				dtPost &= "AddHours(" & PMval & txtNumber.Text.ToString.Trim & ")"
			Case 4
				dtPost &= "AddMinutes(" & PMval & txtNumber.Text.ToString.Trim & ")"
			Case 5
				dtPost &= "AddSeconds(" & PMval & txtNumber.Text.ToString.Trim & ")"
		End Select

		m_DateCalc = dtPost
		m_Status = True
		Me.Close()

	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

		m_Status = False
		Me.Close()

	End Sub

	Private Sub txtNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumber.KeyPress

		' Only digits and Backspace get through; text pasted into the box is not filtered here.
		If Not IsNumeric(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
			e.Handled = True
		End If

	End Sub

End Class
End Namespace
