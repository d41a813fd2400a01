' Shows a table of validation results in a read-only Infragistics grid. On Load the form is sized
' to 80% of the primary screen and help is pointed at a CHM file in the application directory. A
' caller supplies the rows through SetDataTable. Binding them fires the grid's InitializeLayout,
' which styles four columns that it looks up by name. The Help button opens a fixed topic, using a
' lazily created hidden form as the help window's parent, and that form is disposed when this one
' closes.
Imports Infragistics.Win.UltraWinGrid

Namespace AldaZo
Public Class ValidationForm

    ''' <summary>
    ''' Set on Load to the application base directory, always ending in a backslash. btnHelp_Click
    ''' builds the CHM path from it.
    ''' </summary>
    Private HelpPath As String
    ''' <summary>
    ''' Parent window for the help viewer. It is created on first use, replaced if disposed, and
    ''' released in FormClosed.
    ''' </summary>
    Private helpForm As Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ValidationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Example on a 1920x1080 screen: the form is 1536x864, Left = (1920-1536)/2 = 192 and Top
        ' = (1080-864)/4 = 54. The form is centred horizontally and sits above the vertical
        ' centre.
        Dim xScreenWidth, yScreenHeight As Short
        xScreenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        yScreenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

        Me.Width = xScreenWidth * 0.8
        Me.Height = yScreenHeight * 0.8

        Me.Left = (xScreenWidth - Me.Width) / 2
        Me.Top = (yScreenHeight - Me.Height) / 4

        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory

        ' The separator is added only when it is missing, so "C:\App" and "C:\App\" both lead to
        ' "C:\App\VISHelp.chm".
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

    End Sub

    ''' <summary>
    ''' The table must contain ObjectName, ObjectType, WarningType and Comments columns, because
    ''' InitializeLayout looks each of them up by key.
    ''' </summary>
    Public Sub SetDataTable(ByVal Dt As System.Data.DataTable)
        UltraGrid1.DataSource = Dt
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Disposes the hidden help parent so it does not outlive this form. Clearing the field lets a
    ''' reopened form create a new one.
    ''' </summary>
    Private Sub ValidationForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If helpForm IsNot Nothing Then
            helpForm.Dispose()
            helpForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every column gets the same grey gradient header and NoEdit activation, which makes the grid
    ''' read-only. Widths total 900 pixels. Comments is multi-line with its own scrollbar so long
    ''' text stays readable, while the other columns trim at word boundaries and align to the top.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        e.Layout.Bands(0).Columns("ObjectName").Header.Caption = "Object Name"
        e.Layout.Bands(0).Columns("ObjectName").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("ObjectName").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("ObjectName").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        e.Layout.Bands(0).Columns("ObjectName").CellActivation = Activation.NoEdit
        e.Layout.Bands(0).Columns("ObjectName").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("ObjectName").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
        e.Layout.Bands(0).Columns("ObjectName").Width = 150

        e.Layout.Bands(0).Columns("ObjectType").Header.Caption = "Object Type"
        e.Layout.Bands(0).Columns("ObjectType").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("ObjectType").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("ObjectType").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        e.Layout.Bands(0).Columns("ObjectType").CellActivation = Activation.NoEdit
        e.Layout.Bands(0).Columns("ObjectType").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("ObjectType").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
        e.Layout.Bands(0).Columns("ObjectType").Width = 80

        e.Layout.Bands(0).Columns("WarningType").Header.Caption = "Type"
        e.Layout.Bands(0).Columns("WarningType").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("WarningType").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("WarningType").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        e.Layout.Bands(0).Columns("WarningType").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
        e.Layout.Bands(0).Columns("WarningType").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
        e.Layout.Bands(0).Columns("WarningType").CellActivation = Activation.NoEdit
        e.Layout.Bands(0).Columns("WarningType").Width = 70

        e.Layout.Bands(0).Columns("Comments").Header.Caption = "Comments"
        e.Layout.Bands(0).Columns("Comments").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
        e.Layout.Bands(0).Columns("Comments").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
        e.Layout.Bands(0).Columns("Comments").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        e.Layout.Bands(0).Columns("Comments").CellMultiLine = Infragistics.Win.DefaultableBoolean.True
        e.Layout.Bands(0).Columns("Comments").VertScrollBar = True
        e.Layout.Bands(0).Columns("Comments").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Top
        e.Layout.Bands(0).Columns("Comments").CellActivation = Activation.NoEdit
        e.Layout.Bands(0).Columns("Comments").Width = 600
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The IsDisposed check makes the button replace a parent that was disposed elsewhere
            ' instead of reusing it.
            If helpForm Is Nothing OrElse helpForm.IsDisposed Then
                helpForm = New Form
                helpForm.CreateControl()
            End If
            helpForm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            ' Opens the CHM at the "Compiling_jobs.htm" topic. Any exception here is caught and
            ' ignored, so on failure the button simply does nothing.
            Windows.Forms.Help.ShowHelp(helpForm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Compiling_jobs.htm")
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
