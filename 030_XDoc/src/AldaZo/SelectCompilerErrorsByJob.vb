' Shows a dialog listing each job from a set of compilation results with its status and error
' count, and opens the error details for a job on double-click. The constructor keeps the results
' collection, the Load handler sets up and fills the list from it, and the double-click handler
' looks that same collection up again by the job name shown in the row. Rows are rebuilt only on
' Load.
Imports PelreTo.PririRia
Namespace AldaZo
Public Class SelectCompilerErrorsByJob
    Private cRetObjs As CompilationReturnObjects
    Public Sub New(ByVal retObjs As CompilationReturnObjects)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Kept for both BuildListView and the double-click lookup.
        cRetObjs = retObjs
        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " ListView "
    Private Sub SelectCompilerErrorsByJob_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupListView()
        BuildListView()
    End Sub
    Private Sub SetupListView()
        ' Details view is needed for the three columns to show.
        Me.JobsList.View = View.Details
        Me.JobsList.LabelEdit = False
        Me.JobsList.AllowColumnReorder = False
        Me.JobsList.CheckBoxes = False
        Me.JobsList.FullRowSelect = True
        Me.JobsList.GridLines = False
        Me.JobsList.Sorting = SortOrder.None
    End Sub
    Private Sub BuildListView()
        'Clear the controls
        Me.JobsList.Clear()
        Me.JobsList.Columns.Clear()

        Dim ch As System.Windows.Forms.ColumnHeader
        Dim li As System.Windows.Forms.ListViewItem

        ch = New System.Windows.Forms.ColumnHeader
        ch.Text = "Job"
        ch.Width = 250
        ch.TextAlign = HorizontalAlignment.Left
        Me.JobsList.Columns.Add(ch)

        ch = New System.Windows.Forms.ColumnHeader
        ch.Text = "Status"
        ch.Width = 100
        ch.TextAlign = HorizontalAlignment.Left
        Me.JobsList.Columns.Add(ch)

        ch = New System.Windows.Forms.ColumnHeader
        ch.Text = "Errors"
        ch.Width = 70
        ch.TextAlign = HorizontalAlignment.Right
        Me.JobsList.Columns.Add(ch)


        Dim fRetObj As CompilationReturnObject
        ' Null entries in the collection are skipped and get no row.
        For Each fRetObj In cRetObjs
            If Not fRetObj Is Nothing Then
                li = New ListViewItem(fRetObj.JobName, 0)
                ' Without this, the item's own style would override the coloured Status subitem.
                li.UseItemStyleForSubItems = False
                ' A job with errors shows "Failed" in red; otherwise "Success" in black.
                If fRetObj.CompileErrors.HasErrors = True Then
                    li.SubItems.Add("Failed", Color.Red, Color.White, Me.JobsList.Font)
                Else
                    li.SubItems.Add("Success", Color.Black, Color.White, Me.JobsList.Font)

                End If
                li.SubItems.Add(CType(fRetObj.CompileErrors.ErrorCount, String))
                Me.JobsList.Items.Add(li)
            End If
        Next
    End Sub
#End Region

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    Private Sub JobsList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles JobsList.DoubleClick
        If Me.JobsList.Items.Count > 0 Then
            If Me.JobsList.SelectedItems.Count > 0 Then
                If Not Me.JobsList.SelectedItems.Item(0) Is Nothing Then
                    Dim sJobName As String
                    ' The row's first-column text is the job name, which ItemData uses to find the
                    ' result, so two jobs with the same name would resolve to one entry.
                    sJobName = Me.JobsList.SelectedItems.Item(0).Text
                    Dim cRetObj As CompilationReturnObject
                    cRetObj = Me.cRetObjs.ItemData(sJobName)
                    If Not cRetObj Is Nothing Then
                        Dim frmViewError As CompilerErrors
                        frmViewError = New CompilerErrors
                        frmViewError.ErrorsDataSource = cRetObj.CompileErrors
                        frmViewError.Output = cRetObj.Output
                        ' Source code is passed only when compilation failed; a successful job
                        ' shows a fixed message instead.
                        If cRetObj.CompileErrors.HasErrors Then
                            frmViewError.Code = cRetObj.TheCode
                        Else
                            frmViewError.Code = "Compilation successful..."
                        End If
                        ' A form shown with ShowDialog is not disposed when it closes, hence the
                        ' explicit Dispose after it returns.
                        frmViewError.ShowDialog()
                        frmViewError.Dispose()
                    End If
                End If
            End If
        End If
    End Sub
End Class
End Namespace
