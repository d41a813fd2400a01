Namespace AldaZo
    ''' <summary>
    ''' Puts the columns of a column layout in another order: a column is moved up or down in the
    ''' list (or dragged there). On OK, ReturnFileStructure holds every column in the new order
    ''' and Status is True; the layout handed in is left as it was.
    ''' </summary>
    Public Class ColumnOrder

        Private m_Fs As CRFs.CRStructure.CRFileStructure
        Private m_Return As CRFs.CRStructure.CRFileStructure
        Private m_Status As Boolean = False

        Public Sub New(ByVal fs As CRFs.CRStructure.CRFileStructure)
            MyBase.New()
            InitializeComponent()
            m_Fs = fs
            If Not m_Fs Is Nothing Then
                For Each item As CRFs.CRStructure.FileStructure In m_Fs
                    lstColumns.Items.Add(New ColumnItem(item))
                Next
            End If
            If lstColumns.Items.Count > 0 Then lstColumns.SelectedIndex = 0
        End Sub

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property ReturnFileStructure() As CRFs.CRStructure.CRFileStructure
            Get
                Return m_Return
            End Get
        End Property

        Private Sub MoveSelected(ByVal offset As Integer)
            Dim i As Integer = lstColumns.SelectedIndex
            If i < 0 Then Exit Sub
            Dim j As Integer = i + offset
            If j < 0 Or j >= lstColumns.Items.Count Then Exit Sub
            Dim item As Object = lstColumns.Items(i)
            lstColumns.Items.RemoveAt(i)
            lstColumns.Items.Insert(j, item)
            lstColumns.SelectedIndex = j
        End Sub

        Private Sub btnUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUp.Click
            MoveSelected(-1)
        End Sub

        Private Sub btnDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDown.Click
            MoveSelected(1)
        End Sub

        Private Sub btnTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTop.Click
            MoveSelected(-lstColumns.SelectedIndex)
        End Sub

        Private Sub btnBottom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBottom.Click
            MoveSelected(lstColumns.Items.Count - 1 - lstColumns.SelectedIndex)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            m_Return = New CRFs.CRStructure.CRFileStructure
            For Each ci As ColumnItem In lstColumns.Items
                m_Return.Add(ci.Column)
            Next
            m_Status = True
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            m_Status = False
            Me.Close()
        End Sub

        ' Drag and drop inside the list moves the dragged column to where it is dropped.
        Private Sub lstColumns_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lstColumns.MouseDown
            If e.Button = MouseButtons.Left AndAlso e.Clicks = 1 AndAlso lstColumns.IndexFromPoint(e.Location) >= 0 Then
                lstColumns.DoDragDrop(lstColumns.IndexFromPoint(e.Location), DragDropEffects.Move)
            End If
        End Sub

        Private Sub lstColumns_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles lstColumns.DragOver
            If e.Data.GetDataPresent(GetType(Integer)) Then e.Effect = DragDropEffects.Move
        End Sub

        Private Sub lstColumns_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles lstColumns.DragDrop
            Dim from As Integer = CInt(e.Data.GetData(GetType(Integer)))
            Dim target As Integer = lstColumns.IndexFromPoint(lstColumns.PointToClient(New Point(e.X, e.Y)))
            If target < 0 Then target = lstColumns.Items.Count - 1
            lstColumns.SelectedIndex = from
            MoveSelected(target - from)
        End Sub

        Private Class ColumnItem
            Public Column As CRFs.CRStructure.FileStructure
            Public Sub New(ByVal c As CRFs.CRStructure.FileStructure)
                Column = c
            End Sub
            Public Overrides Function ToString() As String
                Return Column.AliasColumnName & "  (" & Column.ActualColumnName & ")"
            End Function
        End Class

    End Class
End Namespace
