' A Windows Forms dialog that builds an Element from user input. The caller can prefill it with
' LoadElement or UpdateIDAndPosition, show it, and read newElement after OK. OK is enabled only
' while both ID and Name hold non-blank text, and the integer textboxes are checked when they lose
' focus. btnOK_Click converts the fields, turning blank numbers into 0, constructs a new Element
' and sets DialogResult to OK. Cancel sets DialogResult to Cancel and leaves newElement as it was.
Imports EvmeLio.PelroDor.EvmeLio
Namespace AldaZo
Public Class frmElement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigned only in btnOK_Click, so after Cancel it keeps its previous value, which is Nothing
    ''' on a fresh form.
    ''' </summary>
    Public newElement As Element

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim StartSegment As String
        Dim Name As String
        Dim ID As String
        Dim ColumnName As String
        Dim DataType As String
        Dim Position As Integer
        Dim LineNumber As Integer
        Dim Size As Integer

        Name = Me.txtName.Text
        ID = Me.txtID.Text
        ColumnName = txtColumnName.Text
        DataType = Me.cbDataType.SelectedItem

        ' Blank becomes 0, and non-blank text is implicitly converted to Integer.
        ' IntegerTextbox_Validating screens that text when the box loses focus.
        If Me.txtPosition.Text.Trim.Length = 0 Then
            Position = 0
        Else
            Position = Me.txtPosition.Text
        End If

        ' A blank column name is stored as Nothing rather than an empty string.
        If ColumnName.Trim.Length = 0 Then
            ColumnName = Nothing
        End If

        If Me.txtLineNumber.Text.Trim.Length = 0 Then
            LineNumber = 0
        Else
            LineNumber = Me.txtLineNumber.Text
        End If

        If Me.txtSize.Text.Trim.Length = 0 Then
            Size = 0
        Else
            Size = Me.txtSize.Text
        End If

        ' Segment text is kept only when clearing is enabled; otherwise it is empty even if the
        ' textbox has text.
        If Me.chkClearValue.Checked = True Then
            StartSegment = txtClearOnSegment.Text
        Else
            StartSegment = ""
        End If

        ' The conditional-output settings are not constructor arguments, so they are assigned on
        ' the new instance afterwards.
        newElement = New Element(Name, ID, Position, ColumnName, LineNumber, DataType, Size, chkWriteFlag.Checked, chkClearValue.Checked, StartSegment)

        newElement.OutputIfFlag = chkOutputIfFlag.Checked
        If txtIfPosition.Text.Trim.Length = 0 Then
            newElement.IfPosition = 0
        Else
            newElement.IfPosition = CInt(txtIfPosition.Text)
        End If
        newElement.IfEquals = txtIfEquals.Text

        Me.DialogResult = DialogResult.OK

    End Sub

    Public Sub UpdateIDAndPosition(ByVal ID As String, ByVal Position As String)
        Me.txtID.Text = ID
        txtPosition.Text = Position
    End Sub

    ''' <summary>
    ''' Examples: "12" passes, "1.5" fails on the dot, "3000000000" exceeds Integer.MaxValue, "abc"
    ''' fails IsNumeric, and blank passes (it becomes 0 later). Setting e.Cancel keeps focus in the
    ''' box.
    ''' </summary>
    Private Sub IntegerTextbox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLineNumber.Validating, txtSize.Validating, txtPosition.Validating, txtIfPosition.Validating
        Dim txtbox As TextBox
        txtbox = sender

        If txtbox.Text.Trim.Length > 0 Then
            If IsNumeric(txtbox.Text) Then
                If InStr(txtbox.Text, ".") = 0 AndAlso CDbl(txtbox.Text) >= Integer.MinValue AndAlso CDbl(txtbox.Text) <= Integer.MaxValue Then
                    e.Cancel = False
                Else
                    MsgBox("Must be an integer value.")
                    e.Cancel = True
                End If
            Else
                MsgBox("Must be an integer value.")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub txtID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtID.TextChanged
        CheckEnableOK()
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        CheckEnableOK()
    End Sub

    Private Sub CheckEnableOK()
        ' Both trimmed lengths must be positive, so an ID or Name of only spaces keeps OK
        ' disabled.
        If Me.txtID.Text.Trim.Length > 0 And Me.txtName.Text.Trim.Length > 0 Then
            Me.btnOK.Enabled = True
        Else
            Me.btnOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls from LoadElement don't duplicate items, and index 0
    ''' makes "String" the default.
    ''' </summary>
    Private Sub PopulateDataTypes()
        With Me.cbDataType
            .Items.Clear()
            .Items.Add("String")
            .Items.Add("Integer")
            .Items.Add("Long")
            .Items.Add("Decimal")
            .Items.Add("Double")
            .Items.Add("DateTime")
            .SelectedIndex = 0
        End With
    End Sub

    Private Sub frmElement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtID.Focus()
        ' Skipped when LoadElement already filled the list, so the loaded data type is not reset
        ' to "String".
        If cbDataType.Items.Count = 0 Then
            PopulateDataTypes()
        End If
    End Sub

    Public Sub LoadElement(ByVal element As Element)
        PopulateDataTypes()
        txtID.Text = element.elementID
        txtName.Text = element.name
        txtPosition.Text = element.position.ToString
        txtColumnName.Text = element.mappedColumnName
        ' The data type is chosen by matching text against the list populated at the start of this
        ' method.
        cbDataType.Text = element.dataType
        txtSize.Text = element.size.ToString
        txtLineNumber.Text = element.lineNumber.ToString
        chkWriteFlag.Checked = element.writeflag

        chkClearValue.Checked = element.clearvalue
        txtClearOnSegment.Text = element.clearonsegment
        chkOutputIfFlag.Checked = element.OutputIfFlag
        ' An IfPosition of 0 shows as "0", not blank.
        txtIfPosition.Text = CStr(element.IfPosition)
        txtIfEquals.Text = element.IfEquals
    End Sub

    ''' <summary>
    ''' Only enables or disables the inputs; btnOK_Click still reads txtIfPosition and txtIfEquals
    ''' either way.
    ''' </summary>
    Private Sub chkOutputIfFlag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOutputIfFlag.CheckedChanged
        If chkOutputIfFlag.Checked = True Then
            lblLinePosition.Enabled = True
            txtIfPosition.Enabled = True
            lblEquals.Enabled = True
            txtIfEquals.Enabled = True
        Else
            lblLinePosition.Enabled = False
            txtIfPosition.Enabled = False
            lblEquals.Enabled = False
            txtIfEquals.Enabled = False
        End If
    End Sub
End Class
End Namespace
