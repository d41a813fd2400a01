' A dialog form that builds a short piece of Visual Basic comparison code for one column of the
' object passed to its constructor. On load it fills the column list from that object's
' ColumnLayout. Choosing a column looks up its Datatype and shows or hides the date check boxes
' and the ellipsis button. When OK passes validation, GenerateCode writes the Dim lines and an If
' that returns True or False into the fields behind GeneratedDims and GeneratedCode, and sets
' Status to True. A caller reads these properties after the form closes; Cancel leaves Status
' False.
Namespace AldaZo
Public Class VBCodeTemplateWizard

    ''' <summary>
    ''' Read by Init and by both column lookups; Init skips filling the column list when it is
    ''' Nothing.
    ''' </summary>
    Dim m_Object As CRObjectIcon     ' The current Object that has been passed by the Master Text Conv module
    ' Generated code is put here
    Dim m_GeneratedCode As String
    ' The Generated DIM statements are put here
    Dim m_GeneratedDims As String

    ''' <summary>
    ''' Starts False and becomes True only after OK passes validation and GenerateCode has run.
    ''' </summary>
    Dim m_Status As Boolean

    Public Sub New(ByVal obj As CRObjectIcon)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        m_Object = obj
        m_Status = False
        ' The value box is 280 wide when the ellipsis button is hidden and 245 when it is shown,
        ' leaving room for the button.
        Me.btnEllipse.Visible = False
        Me.txtValue.Width = 280

    End Sub

    Private Sub VBCodeTemplateWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Init()

    End Sub

    Private Sub Init()

        ' Clears both outputs so a reopened form reports nothing until OK generates code again.
        m_GeneratedDims = ""
        m_GeneratedCode = ""

        chkTreatAsDateTime.Visible = False
        chkTime.Visible = False
        btnEllipse.Visible = False
        txtValue.Width = 280

        If m_Object Is Nothing = False Then

            ' Get the columns
            Dim col As CRFs.CRStructure.FileStructure
            ' Only the alias names are listed; the two lookups later match the combo text against
            ' these names, ignoring case.
            For Each col In m_Object.ColumnLayout

                cboColumns.Items.Add(col.AliasColumnName)

            Next col

        End If

    End Sub

    Public ReadOnly Property GeneratedCode() As String
        Get
            Return m_GeneratedCode
        End Get
    End Property

    Public ReadOnly Property GeneratedDims() As String
        Get
            Return m_GeneratedDims
        End Get
    End Property

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Each failed check shows a message and returns, so the form stays open and Status keeps
        ' its current value.
        If cboColumns.Text.Trim = "" Then
            MsgBox("Select a column", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If

        If cboOperators.Text.Trim = "" Then
            MsgBox("Select an operator", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If

        If txtValue.Text.Trim = "" Then
            MsgBox("Please enter a value to compare against", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If

        ' Code is generated before Status is set, so a caller that sees True also finds the
        ' generated text filled in.
        GenerateCode()

        m_Status = True
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        m_Status = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' A DATETIME column always shows the time box and ellipsis and hides the treat-as-date box. A
    ''' STRING column shows the treat-as-date box and shows the others only while it is checked. Any
    ''' other type hides all three.
    ''' </summary>
    Private Sub cboColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboColumns.SelectedIndexChanged

        Dim ColumnType As String = GetSelectedColumnType()
        If ColumnType Is Nothing Then ColumnType = ""

        If ColumnType.Trim = "" = False Then

            If ColumnType.ToUpper = "DATETIME" Or ColumnType.ToUpper = "STRING" Then

                If ColumnType.ToUpper = "STRING" Then
                    chkTreatAsDateTime.Visible = True
                    If chkTreatAsDateTime.Checked = True Then
                        chkTime.Visible = True
                        txtValue.Width = 245
                        btnEllipse.Visible = True
                    Else
                        chkTime.Visible = False
                        btnEllipse.Visible = False
                        txtValue.Width = 280
                    End If
                Else
                    chkTime.Visible = True
                    chkTreatAsDateTime.Visible = False
                    txtValue.Width = 245
                    btnEllipse.Visible = True
                End If

            Else

                chkTreatAsDateTime.Visible = False
                chkTime.Visible = False
                btnEllipse.Visible = False
                txtValue.Width = 280

            End If
        Else

            ' An empty type, where no column matches the typed text, hides the button but leaves
            ' both check boxes as they were.
            btnEllipse.Visible = False
            txtValue.Width = 280

        End If

    End Sub

    ''' <summary>
    ''' Returns the Datatype of the first column whose alias matches the combo text ignoring case,
    ''' so typed "amount" matches "Amount"; returns "" when nothing matches.
    ''' </summary>
    Private Function GetSelectedColumnType() As String

        Dim RetType As String = ""
        Dim TestFor As String = cboColumns.Text

        Dim col As CRFs.CRStructure.FileStructure
        For Each col In m_Object.ColumnLayout

            If col.AliasColumnName.ToUpper = TestFor.ToUpper Then
                RetType = col.Datatype
                Exit For
            End If

        Next col

        Return RetType

    End Function

    ''' <summary>
    ''' Builds the object's trimmed alias plus a dot plus the column alias: alias " Orders " and
    ''' column "Total" give "Orders.Total". Returns "" when no column matches.
    ''' </summary>
    Private Function GetSelectedColumnAsCodeVar() As String

        Dim RetType As String = ""
        Dim TestFor As String = cboColumns.Text

        Dim col As CRFs.CRStructure.FileStructure
        For Each col In m_Object.ColumnLayout

            If col.AliasColumnName.ToUpper = TestFor.ToUpper Then
                RetType = m_Object.Alias.Trim + "." + col.AliasColumnName
                Exit For
            End If

        Next col

        Return RetType

    End Function

    Private Sub chkTreatAsDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTreatAsDateTime.CheckedChanged

        ' Re-runs the layout rules so toggling the box shows or hides the time box and ellipsis at
        ' once.
        cboColumns_SelectedIndexChanged(sender, e)

    End Sub

    Private Sub GenerateCode()

        Dim GenCode As String = ""
        Dim GenDims As String = ""
        Dim AliasVar As String
        Dim DateVar As String
        Dim IsDateVarAString As Boolean

        Dim EOL As String = vbCrLf
        Dim Tab As String = vbTab
        Dim Quote As String = """"
        Dim ColumnDatatype As String = ""

        IsDateVarAString = False   ' The date value entered by the user will be an actual DateTime value, not a string
        m_GeneratedDims = ""
        m_GeneratedCode = ""

        ColumnDatatype = GetSelectedColumnType()
        AliasVar = GetSelectedColumnAsCodeVar()

        If ColumnDatatype Is Nothing Then ColumnDatatype = ""
        ' An empty type skips both branches, so both outputs stay the empty strings set above.
        If ColumnDatatype.Trim = "" = False Then

            ' A STRING column takes the date path only while the treat-as-date box is checked.
            If ColumnDatatype.ToUpper = "DATETIME" Or (ColumnDatatype.ToUpper = "STRING" And chkTreatAsDateTime.Checked) Then

                ' The column is DateTime type....
                DateVar = "dt" + cboColumns.Text.Trim
                ' The variable name comes from the combo text, so column "Created" gives
                ' "dtCreated".
                m_GeneratedDims = "Dim " + DateVar + " As DateTime"


                GenCode = ""
                ' A value that parses as a date becomes a quoted literal assigned to a second
                ' generated variable named DateVar. Any other text is inserted unquoted, as an
                ' expression such as one from the date builder.
                If IsDate(txtValue.Text) Then
                    ' The date has been entered by the user.... so we must create a Date var and assign it to the user-entered date &&
                    ' then compare the column's Date value to the Date variable.
                    IsDateVarAString = True
                    m_GeneratedDims = m_GeneratedDims + EOL + "Dim DateVar As DateTime"
                    Quote = """" ' Use quotes when using a date-as-a-string
                Else
                    ' The date will be passed in as a DateTime, not a hard-coded string.
                    IsDateVarAString = False
                    Quote = ""  ' Do NOT use quotes with a DateTime variable
                End If

                ' Start generating code
                ' ---------------------------------------------------------------------
                GenCode = GenCode + "Try" + EOL
                GenCode = GenCode + Tab + "' Change the date's string representation into a DateTime type" + EOL
                ' In the generated code the column value is converted inside Try, and a failed
                ' conversion sets the variable to Nothing.
                GenCode = GenCode + Tab + DateVar + " = " + AliasVar + EOL
                ' Runs when the time box is unchecked, cutting the value to its date part so the
                ' time of day is ignored.
                If chkTime.Checked = True = False Then
                    GenCode = GenCode + Tab + DateVar + " = " + DateVar + ".Date" + EOL
                End If
                GenCode = GenCode + "Catch" + EOL
                GenCode = GenCode + Tab + DateVar + " = Nothing" + EOL
                GenCode = GenCode + "End Try" + EOL

                ' A Nothing date, from a failed conversion, makes the generated code return False
                ' without comparing.
                GenCode = GenCode + "If Not (" + DateVar + " = Nothing) Then" + EOL
                If IsDateVarAString = True Then
                    GenCode = GenCode + Tab + "DateVar = " + Quote + txtValue.Text + Quote + EOL
                    ' With operator ">", this emits "If dtCreated > DateVar Then", comparing
                    ' against the parsed literal.
                    GenCode = GenCode + Tab + "If " + DateVar + " " + cboOperators.Text + " DateVar Then" + EOL
                Else
                    GenCode = GenCode + Tab + "If " + DateVar + " " + cboOperators.Text + " " + Quote + txtValue.Text + Quote + " Then" + EOL
                End If
                GenCode = GenCode + Tab + Tab + "Return True" + EOL
                GenCode = GenCode + Tab + "Else" + EOL
                GenCode = GenCode + Tab + Tab + "Return False" + EOL
                GenCode = GenCode + Tab + "End If" + EOL
                ' ---------------------------------------------------------------------
                GenCode = GenCode + "Else" + EOL
                GenCode = GenCode + Tab + "' If a NULL, or empty, or Invalid date comes through..." + EOL
                GenCode = GenCode + Tab + "Return False  ' Invalid date" + EOL
                GenCode = GenCode + "End If" + EOL

                ' Dims come first, so the caller gets the declarations ahead of the Try block.
                m_GeneratedCode = m_GeneratedDims + EOL + GenCode

            Else

                ' The Column is anything other than a DateTime.
                ' ----------------------------------------------------------------------------------------------------

                m_GeneratedDims = ""

                GenCode = ""
                ' Only STRING values are quoted; other types, such as numbers, are inserted as
                ' typed.
                If ColumnDatatype.ToUpper = "STRING" Then
                    Quote = """"
                Else
                    Quote = ""
                End If

                ' For strings, embedded quotes are doubled, so the text He said "hi" becomes "He
                ' said ""hi""". For a number, operator ">=" and value 10 give "If Orders.Total >=
                ' 10 Then".
                GenCode = GenCode + "If " + AliasVar + " " + cboOperators.Text + " " + _
                                    Quote + CStr(IIf(Quote = "", txtValue.Text, txtValue.Text.Replace("""", """"""))) + Quote + " Then" + EOL
                GenCode = GenCode + Tab + "Return True" + EOL
                GenCode = GenCode + "Else" + EOL
                GenCode = GenCode + Tab + "Return False" + EOL
                GenCode = GenCode + "End If" + EOL

                ' Dims are empty here, so the generated code starts with a blank line.
                m_GeneratedCode = m_GeneratedDims + EOL + GenCode

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the date builder as a modal dialog and copies its DateCalc into the value box only
    ''' when its Status is True, then disposes it.
    ''' </summary>
    Private Sub btnEllipse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEllipse.Click

        Dim dcb As New DateCompareBuilder
        dcb.ShowDialog()
        If dcb.Status = True Then
            txtValue.Text = dcb.DateCalc
        End If
        dcb.Dispose()
        dcb = Nothing

    End Sub
End Class
End Namespace
