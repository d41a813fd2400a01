Namespace AldaZo
    ''' <summary>
    ''' Lists the other objects of the job that have a column layout; on OK, Status is True and
    ''' SelectedColumnLayout holds a copy of the chosen object's layout.
    ''' </summary>
    Public Class DocumentsObjectList

        Private m_Status As Boolean = False
        Private m_SelectedColumnLayout As CRFs.CRStructure.CRFileStructure = Nothing

        Public Sub New(ByVal Doc As XDocument, ByVal CurrentObject As CRObjectIcon)
            MyBase.New()
            InitializeComponent()
            lvObjects.Columns.Add("Object", 160)
            lvObjects.Columns.Add("Type", 90)
            lvObjects.Columns.Add("Columns", 60)
            If Not Doc Is Nothing AndAlso Not Doc.CRObjectArray Is Nothing Then
                For Each ob As CRObjectIcon In Doc.CRObjectArray
                    If ob Is CurrentObject Then Continue For
                    Dim fs As CRFs.CRStructure.CRFileStructure = Nothing
                    Try
                        fs = ob.ColumnLayout
                    Catch ex As Exception
                        fs = Nothing
                    End Try
                    If fs Is Nothing OrElse fs.Count = 0 Then Continue For
                    Dim li As New ListViewItem(ob.Alias)
                    li.SubItems.Add(ob.DataType.ToString)
                    li.SubItems.Add(fs.Count.ToString)
                    li.Tag = fs
                    lvObjects.Items.Add(li)
                Next
            End If
            If lvObjects.Items.Count > 0 Then lvObjects.Items(0).Selected = True
        End Sub

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property SelectedColumnLayout() As CRFs.CRStructure.CRFileStructure
            Get
                Return m_SelectedColumnLayout
            End Get
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If lvObjects.SelectedItems.Count = 0 Then
                MsgBox("Please select an object", MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            ' A copy, so the columns taken can be changed without changing the other object.
            m_SelectedColumnLayout = CType(lvObjects.SelectedItems(0).Tag, CRFs.CRStructure.CRFileStructure).Clone
            m_Status = True
            Me.Close()
        End Sub

        Private Sub lvObjects_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvObjects.DoubleClick
            btnOK.PerformClick()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            m_Status = False
            Me.Close()
        End Sub

    End Class
End Namespace
