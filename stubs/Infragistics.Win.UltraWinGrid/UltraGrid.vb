' Stand-in (not the vendor's code): the UltraGrid control, written from the project's calls. It
' is a DataGridView in virtual mode over the bound list (a DataTable, DataSet member or list):
' the band's columns come from the list's properties, each row wraps one list item, edits write
' back to the item and raise BeforeCellUpdate/AfterCellUpdate, PerformAction moves the active
' cell and row, and in OutlookGroupBy view the rows are grouped under group-by rows by the value
' of the group-by columns.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits DataGridView

        Private ReadOnly m_Layout As UltraGridLayout
        Private m_DataSource As Object
        Private m_DataMember As String = ""
        Private m_List As IList
        Private m_BindingList As IBindingList
        Private m_DataRows As New List(Of UltraGridRow)
        Private ReadOnly m_RowByItem As New Dictionary(Of Object, UltraGridRow)(New IdentityComparer())
        Private m_TopRows As New RowsCollection(New List(Of UltraGridRow))
        Private m_Display As New List(Of UltraGridRow)
        Private m_ActiveRow As UltraGridRow
        Private m_ActiveCell As UltraGridCell
        Private m_Syncing As Integer
        Private m_LayingOut As Boolean
        Private m_InKeyDown As Boolean
        Private m_UpdateDepth As Integer
        Private ReadOnly m_Updating As New List(Of UltraGridCell)
        Private ReadOnly m_Fonts As New Dictionary(Of String, Font)
        Private ReadOnly m_WatchedLists As New List(Of ValueListItemsCollection)
        Private ReadOnly m_Tracker As UIElementTracker

        Public Event InitializeLayout As InitializeLayoutEventHandler
        Public Event InitializeRow As InitializeRowEventHandler
        Public Event InitializeGroupByRow As InitializeGroupByRowEventHandler
        Public Event BeforeCellUpdate As BeforeCellUpdateEventHandler
        Public Event AfterCellUpdate As CellEventHandler
        Public Event ClickCellButton As CellEventHandler
        Public Event AfterRowActivate As EventHandler
        Public Event AfterCellActivate As EventHandler
        Public Event DoubleClickRow As DoubleClickRowEventHandler
        Public Event AfterRowsDeleted As EventHandler
        Public Event MouseEnterElement As UIElementEventHandler
        Public Event MouseLeaveElement As UIElementEventHandler

        Public Sub New()
            MyBase.New()
            m_Layout = New UltraGridLayout(Me)
            m_Tracker = New UIElementTracker(Sub(e) RaiseEvent MouseEnterElement(Me, e), Sub(e) RaiseEvent MouseLeaveElement(Me, e))
            Me.VirtualMode = True
            Me.AllowUserToAddRows = False
            Me.AutoGenerateColumns = False
            Me.BackgroundColor = SystemColors.Window
            Me.RowHeadersWidth = 24
            Me.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            ApplyLayout()
        End Sub

        Public Property UseOsThemes As DefaultableBoolean = DefaultableBoolean.Default

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property DisplayLayout As UltraGridLayout
            Get
                Return m_Layout
            End Get
        End Property

        ''' <summary>The top-level rows (the group-by rows in OutlookGroupBy view).</summary>
        <Browsable(False)>
        Public Shadows ReadOnly Property Rows As RowsCollection
            Get
                Return m_TopRows
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Selected As Selected
            Get
                Return New Selected(Me)
            End Get
        End Property

#Region " Binding "

        Public Shadows Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                m_DataSource = value
                Bind()
            End Set
        End Property

        Public Shadows Property DataMember As String
            Get
                Return m_DataMember
            End Get
            Set(ByVal value As String)
                m_DataMember = If(value, "")
                If m_DataSource IsNot Nothing Then Bind()
            End Set
        End Property

        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            m_DataSource = dataSource
            m_DataMember = If(dataMember, "")
            Bind()
        End Sub

        Public Sub DataBind()
            Bind()
        End Sub

        Private Sub Bind()
            If m_BindingList IsNot Nothing Then RemoveHandler m_BindingList.ListChanged, AddressOf OnListChanged
            m_BindingList = Nothing
            m_List = Nothing
            If IsCurrentCellInEditMode Then CancelEdit()
            SetActiveCore(Nothing, Nothing, False, False)
            m_DataRows = New List(Of UltraGridRow)
            m_RowByItem.Clear()
            Dim band As UltraGridBand = m_Layout.Bands(0)

            If m_DataSource IsNot Nothing Then
                m_List = ResolveList(m_DataSource, m_DataMember)
                m_BindingList = TryCast(m_List, IBindingList)
                If m_BindingList IsNot Nothing Then AddHandler m_BindingList.ListChanged, AddressOf OnListChanged
                Dim props As PropertyDescriptorCollection = ItemProperties(m_List)
                Dim keep As New List(Of UltraGridColumn)
                For Each pd As PropertyDescriptor In props
                    If GetType(IList).IsAssignableFrom(pd.PropertyType) AndAlso pd.PropertyType IsNot GetType(Byte()) Then Continue For
                    Dim col As UltraGridColumn = band.Columns.Find(pd.Name)
                    If col Is Nothing Then
                        col = New UltraGridColumn(pd.Name)
                        col.Band = band
                    End If
                    col.Descriptor = pd
                    col.DataType = If(Nullable.GetUnderlyingType(pd.PropertyType), pd.PropertyType)
                    keep.Add(col)
                Next
                band.Columns.List.Clear()
                band.Columns.List.AddRange(keep)
            Else
                band.Columns.List.Clear()
            End If

            m_LayingOut = True
            Try
                If m_DataSource IsNot Nothing Then RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(m_Layout))
            Finally
                m_LayingOut = False
            End Try
            BuildGridColumns()
            ApplyLayout()
            SyncRows()
        End Sub

        ''' <summary>The list a data source and member stand for (a DataTable's default view, a DataSet table's view, a list).</summary>
        Private Shared Function ResolveList(ByVal source As Object, ByVal member As String) As IList
            Dim ds As DataSet = TryCast(source, DataSet)
            If ds IsNot Nothing Then
                If String.IsNullOrEmpty(member) Then
                    If ds.Tables.Count = 0 Then Return Nothing
                    Return ds.Tables(0).DefaultView
                End If
                Dim tableName As String = member.Split("."c)(0)
                Return ds.Tables(tableName).DefaultView
            End If
            Dim dt As DataTable = TryCast(source, DataTable)
            If dt IsNot Nothing Then Return dt.DefaultView
            Dim src As IListSource = TryCast(source, IListSource)
            Dim list As IList = If(src IsNot Nothing, src.GetList(), TryCast(source, IList))
            If list Is Nothing AndAlso source IsNot Nothing Then list = New Object() {source}
            If Not String.IsNullOrEmpty(member) AndAlso list IsNot Nothing AndAlso list.Count > 0 Then
                Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(list(0)).Find(member, True)
                If pd IsNot Nothing Then Return ResolveList(pd.GetValue(list(0)), "")
            End If
            Return list
        End Function

        ''' <summary>The properties (columns) of a list's items.</summary>
        Private Shared Function ItemProperties(ByVal list As IList) As PropertyDescriptorCollection
            If list Is Nothing Then Return New PropertyDescriptorCollection(Nothing)
            Dim typed As ITypedList = TryCast(list, ITypedList)
            If typed IsNot Nothing Then Return typed.GetItemProperties(Nothing)
            Dim itemType As Type = Nothing
            For Each pi As Reflection.PropertyInfo In list.GetType().GetProperties()
                If pi.Name = "Item" AndAlso pi.GetIndexParameters().Length = 1 AndAlso pi.PropertyType IsNot GetType(Object) Then itemType = pi.PropertyType
            Next
            If itemType IsNot Nothing Then Return TypeDescriptor.GetProperties(itemType)
            If list.Count > 0 AndAlso list(0) IsNot Nothing Then Return TypeDescriptor.GetProperties(list(0))
            Return New PropertyDescriptorCollection(Nothing)
        End Function

        Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            If IsHandleCreated AndAlso InvokeRequired Then
                BeginInvoke(New Action(Of Object, ListChangedEventArgs)(AddressOf OnListChanged), sender, e)
                Return
            End If
            If sender IsNot m_BindingList Then Return
            Select Case e.ListChangedType
                Case ListChangedType.ItemChanged
                    If e.NewIndex >= 0 AndAlso e.NewIndex < m_List.Count Then
                        Dim r As UltraGridRow = Nothing
                        If m_RowByItem.TryGetValue(ItemKey(m_List(e.NewIndex)), r) Then
                            RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(r, True))
                            InvalidateGridRow(r)
                            Return
                        End If
                    End If
                    SyncRows()
                Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorChanged, ListChangedType.PropertyDescriptorDeleted
                    Bind()
                Case Else
                    SyncRows()
            End Select
        End Sub

        Private Shared Function ItemKey(ByVal item As Object) As Object
            Dim drv As DataRowView = TryCast(item, DataRowView)
            If drv IsNot Nothing Then Return drv.Row
            Return item
        End Function

        ''' <summary>Matches the rows to the list's items: new items get rows (and InitializeRow), gone items lose theirs.</summary>
        Private Sub SyncRows()
            Dim band As UltraGridBand = m_Layout.Bands(0)
            Dim newRows As New List(Of UltraGridRow)
            Dim fresh As New List(Of UltraGridRow)
            Dim seen As New Dictionary(Of Object, UltraGridRow)(New IdentityComparer())
            If m_List IsNot Nothing Then
                For i As Integer = 0 To m_List.Count - 1
                    Dim item As Object = m_List(i)
                    Dim key As Object = ItemKey(item)
                    Dim r As UltraGridRow = Nothing
                    If Not m_RowByItem.TryGetValue(key, r) Then
                        r = New UltraGridRow(Me, band, item)
                        fresh.Add(r)
                    ElseIf r.ListObject IsNot item Then
                        r.ListObject = item
                    End If
                    If Not seen.ContainsKey(key) Then seen.Add(key, r)
                    newRows.Add(r)
                Next
            End If
            m_RowByItem.Clear()
            For Each kv As KeyValuePair(Of Object, UltraGridRow) In seen
                m_RowByItem.Add(kv.Key, kv.Value)
            Next
            m_DataRows = newRows
            For Each r As UltraGridRow In fresh
                r.ParentCollection = Nothing
            Next
            RebuildRowsCore(fresh)
        End Sub

        Friend Sub RebuildRows()
            RebuildRowsCore(Nothing)
        End Sub

        ''' <summary>Sorts the rows, makes the group-by rows and refreshes what the DataGridView shows.</summary>
        Private Sub RebuildRowsCore(ByVal fresh As List(Of UltraGridRow))
            Dim band As UltraGridBand = m_Layout.Bands(0)
            Dim ordered As New List(Of UltraGridRow)(m_DataRows)
            Dim sortCols As New List(Of UltraGridColumn)
            For Each c As UltraGridColumn In band.SortedColumns
                sortCols.Add(c)
            Next
            If sortCols.Count > 0 Then ordered = StableSort(ordered, sortCols)

            Dim groupCols As New List(Of UltraGridColumn)
            If m_Layout.ViewStyleBand = ViewStyleBand.OutlookGroupBy Then
                For Each c As UltraGridColumn In sortCols
                    If c.IsGroupByColumn Then groupCols.Add(c)
                Next
            End If

            Dim oldExpanded As New Dictionary(Of String, Boolean)
            CollectExpanded(m_TopRows, "", oldExpanded)

            Dim newGroups As New List(Of UltraGridGroupByRow)
            Dim top As List(Of UltraGridRow)
            If groupCols.Count > 0 Then
                top = BuildGroups(ordered, groupCols, 0, "", oldExpanded, newGroups)
            Else
                top = ordered
                For Each r As UltraGridRow In top
                    r.ParentRow = Nothing
                Next
            End If
            m_TopRows = New RowsCollection(top)
            For Each r As UltraGridRow In top
                r.ParentCollection = m_TopRows
            Next

            If fresh IsNot Nothing Then
                For Each r As UltraGridRow In fresh
                    RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(r, False))
                Next
            End If
            For Each g As UltraGridGroupByRow In newGroups
                RaiseEvent InitializeGroupByRow(Me, New InitializeGroupByRowEventArgs(g, False))
            Next

            If m_ActiveRow IsNot Nothing AndAlso Not m_DataRows.Contains(m_ActiveRow) AndAlso Not IsInTree(m_ActiveRow) Then
                SetActiveCore(Nothing, Nothing, False, True)
            End If
            RefreshDisplayRows()
        End Sub

        Private Function IsInTree(ByVal row As UltraGridRow) As Boolean
            Dim r As UltraGridRow = row
            While r IsNot Nothing AndAlso r.ParentRow IsNot Nothing
                r = r.ParentRow
            End While
            Return r IsNot Nothing AndAlso m_TopRows.List.Contains(r)
        End Function

        Private Shared Sub CollectExpanded(ByVal rows As RowsCollection, ByVal path As String, ByVal into As Dictionary(Of String, Boolean))
            For Each r As UltraGridRow In rows
                Dim g As UltraGridGroupByRow = TryCast(r, UltraGridGroupByRow)
                If g Is Nothing Then Continue For
                Dim p As String = path & "/" & g.Column.Key & "=" & Convert.ToString(g.Value)
                into(p) = g.Expanded
                CollectExpanded(g.Rows, p, into)
            Next
        End Sub

        Private Function BuildGroups(ByVal rows As List(Of UltraGridRow), ByVal groupCols As List(Of UltraGridColumn), ByVal level As Integer,
                                     ByVal path As String, ByVal oldExpanded As Dictionary(Of String, Boolean), ByVal newGroups As List(Of UltraGridGroupByRow)) As List(Of UltraGridRow)
            If level >= groupCols.Count Then Return rows
            Dim col As UltraGridColumn = groupCols(level)
            Dim result As New List(Of UltraGridRow)
            Dim order As New List(Of Object)
            Dim members As New Dictionary(Of String, List(Of UltraGridRow))
            Dim values As New Dictionary(Of String, Object)
            For Each r As UltraGridRow In rows
                Dim v As Object = r.ReadValue(col)
                Dim k As String = If(v Is Nothing OrElse TypeOf v Is DBNull, vbNullChar, v.ToString())
                If Not members.ContainsKey(k) Then
                    members.Add(k, New List(Of UltraGridRow))
                    values.Add(k, v)
                    order.Add(k)
                End If
                members(k).Add(r)
            Next
            For Each k As String In order
                Dim p As String = path & "/" & col.Key & "=" & Convert.ToString(values(k))
                Dim children As List(Of UltraGridRow) = BuildGroups(members(k), groupCols, level + 1, p, oldExpanded, newGroups)
                Dim g As New UltraGridGroupByRow(Me, col.Band, col, values(k), children)
                Dim wasExpanded As Boolean
                If oldExpanded.TryGetValue(p, wasExpanded) Then
                    g.SetExpandedQuietly(wasExpanded)
                Else
                    newGroups.Add(g)
                End If
                result.Add(g)
            Next
            Return result
        End Function

        Private Shared Function StableSort(ByVal rows As List(Of UltraGridRow), ByVal cols As List(Of UltraGridColumn)) As List(Of UltraGridRow)
            Dim indexed As New List(Of KeyValuePair(Of Integer, UltraGridRow))
            For i As Integer = 0 To rows.Count - 1
                indexed.Add(New KeyValuePair(Of Integer, UltraGridRow)(i, rows(i)))
            Next
            indexed.Sort(Function(a, b)
                             For Each c As UltraGridColumn In cols
                                 Dim r As Integer = CompareValues(a.Value.ReadValue(c), b.Value.ReadValue(c))
                                 If r <> 0 Then Return If(c.SortDescending, -r, r)
                             Next
                             Return a.Key.CompareTo(b.Key)
                         End Function)
            Return indexed.ConvertAll(Function(kv) kv.Value)
        End Function

        Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            Dim aNull As Boolean = a Is Nothing OrElse TypeOf a Is DBNull
            Dim bNull As Boolean = b Is Nothing OrElse TypeOf b Is DBNull
            If aNull AndAlso bNull Then Return 0
            If aNull Then Return -1
            If bNull Then Return 1
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return CType(a, IComparable).CompareTo(b)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function

        ''' <summary>Shows the visible rows (expanded groups' rows included) in the DataGridView.</summary>
        Friend Sub RefreshDisplayRows()
            Dim list As New List(Of UltraGridRow)
            AddVisible(m_TopRows, list)
            m_Display = list
            m_Syncing += 1
            Try
                If MyBase.Columns.Count = 0 Then
                    MyBase.RowCount = 0
                Else
                    If MyBase.RowCount <> list.Count Then
                        If list.Count = 0 Then
                            MyBase.Rows.Clear()
                        Else
                            MyBase.RowCount = list.Count
                        End If
                    End If
                End If
                If m_ActiveRow IsNot Nothing AndAlso m_Display.Contains(m_ActiveRow) Then
                    MoveCurrentCell(m_ActiveRow, m_ActiveCell)
                End If
            Catch ex As InvalidOperationException
            Finally
                m_Syncing -= 1
            End Try
            Invalidate()
        End Sub

        Private Shared Sub AddVisible(ByVal rows As RowsCollection, ByVal into As List(Of UltraGridRow))
            For Each r As UltraGridRow In rows
                If r.Hidden Then Continue For
                into.Add(r)
                Dim g As UltraGridGroupByRow = TryCast(r, UltraGridGroupByRow)
                If g IsNot Nothing AndAlso g.Expanded Then AddVisible(g.Rows, into)
            Next
        End Sub

        Public Overrides Sub Refresh()
            If m_List IsNot Nothing AndAlso m_BindingList Is Nothing Then SyncRows()
            MyBase.Refresh()
        End Sub

#End Region

#Region " Columns and layout "

        ''' <summary>The band settings win over the layout's where they are set.</summary>
        Private Function Eff(Of T)(ByVal getter As Func(Of UltraGridOverride, T), ByVal isDefault As Func(Of T, Boolean)) As T
            If m_Layout.Bands.Count > 0 Then
                Dim v As T = getter(m_Layout.Bands(0).Override)
                If Not isDefault(v) Then Return v
            End If
            Return getter(m_Layout.Override)
        End Function

        Private Function EffBool(ByVal getter As Func(Of UltraGridOverride, DefaultableBoolean)) As DefaultableBoolean
            Return Eff(getter, Function(v) v = DefaultableBoolean.Default)
        End Function

        Private Sub BuildGridColumns()
            m_Syncing += 1
            Try
                MyBase.Rows.Clear()
                MyBase.Columns.Clear()
                For Each col As UltraGridColumn In m_Layout.Bands(0).Columns.List
                    Dim gc As DataGridViewColumn = CreateGridColumn(col)
                    MyBase.Columns.Add(gc)
                    ApplyColumnProps(col, gc)
                Next
            Finally
                m_Syncing -= 1
            End Try
        End Sub

        Private Function NeededColumnType(ByVal col As UltraGridColumn) As Type
            Select Case col.Style
                Case ColumnStyle.CheckBox : Return GetType(DataGridViewCheckBoxColumn)
                Case ColumnStyle.EditButton, ColumnStyle.Button : Return GetType(DataGridViewButtonColumn)
                Case ColumnStyle.DropDown, ColumnStyle.DropDownList, ColumnStyle.DropDownValidate
                    If col.ValueList IsNot Nothing Then Return GetType(DataGridViewComboBoxColumn)
            End Select
            If col.ValueList IsNot Nothing Then Return GetType(DataGridViewComboBoxColumn)
            If col.Style = ColumnStyle.Default AndAlso col.DataType Is GetType(Boolean) Then Return GetType(DataGridViewCheckBoxColumn)
            If col.DataType IsNot Nothing AndAlso (GetType(Image).IsAssignableFrom(col.DataType) OrElse GetType(Icon).IsAssignableFrom(col.DataType)) Then Return GetType(DataGridViewImageColumn)
            Return GetType(DataGridViewTextBoxColumn)
        End Function

        Private Function CreateGridColumn(ByVal col As UltraGridColumn) As DataGridViewColumn
            Dim gc As DataGridViewColumn = CType(Activator.CreateInstance(NeededColumnType(col)), DataGridViewColumn)
            gc.Name = col.Key
            gc.Tag = col
            gc.SortMode = DataGridViewColumnSortMode.Programmatic
            gc.Width = col.Width
            Dim bc As DataGridViewButtonColumn = TryCast(gc, DataGridViewButtonColumn)
            If bc IsNot Nothing Then bc.UseColumnTextForButtonValue = False
            col.GridColumn = gc
            Return gc
        End Function

        Private Sub ApplyColumnProps(ByVal col As UltraGridColumn, ByVal gc As DataGridViewColumn)
            gc.HeaderText = col.Header.Caption
            gc.Visible = Not col.Hidden
            gc.ReadOnly = col.CellActivation <> Activation.AllowEdit OrElse (col.Descriptor IsNot Nothing AndAlso col.Descriptor.IsReadOnly)
            If col.CellMultiLine = DefaultableBoolean.True Then gc.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            gc.DefaultCellStyle.ForeColor = If(col.CellActivation = Activation.Disabled, SystemColors.GrayText, Color.Empty)
            If Not col.Header.Appearance.BackColor.IsEmpty OrElse Not col.Header.Appearance.ForeColor.IsEmpty Then
                Me.EnableHeadersVisualStyles = False
                gc.HeaderCell.Style.BackColor = col.Header.Appearance.BackColor
                gc.HeaderCell.Style.ForeColor = col.Header.Appearance.ForeColor
            End If
            Dim cb As DataGridViewComboBoxColumn = TryCast(gc, DataGridViewComboBoxColumn)
            If cb IsNot Nothing AndAlso col.ValueList IsNot Nothing Then
                Dim items As New List(Of ValueListItem)
                For Each it As ValueListItem In col.ValueList.ValueListItems
                    items.Add(it)
                Next
                cb.DataSource = Nothing
                cb.ValueMember = "DataValue"
                cb.DisplayMember = "DisplayText"
                cb.DataSource = items
                cb.DisplayStyleForCurrentCellOnly = True
                WatchValueList(col.ValueList.ValueListItems)
            End If
        End Sub

        Private Sub WatchValueList(ByVal items As ValueListItemsCollection)
            If m_WatchedLists.Contains(items) Then Return
            m_WatchedLists.Add(items)
            AddHandler items.Changed, Sub(s, e)
                                          For Each c As UltraGridColumn In m_Layout.Bands(0).Columns.List
                                              If c.ValueList IsNot Nothing AndAlso c.ValueList.ValueListItems Is s Then ApplyColumn(c)
                                          Next
                                      End Sub
        End Sub

        ''' <summary>Applies a column's changed settings to its DataGridView column.</summary>
        Friend Sub ApplyColumn(ByVal col As UltraGridColumn)
            If m_LayingOut OrElse col.GridColumn Is Nothing OrElse col.GridColumn.DataGridView IsNot Me Then Return
            Dim gc As DataGridViewColumn = col.GridColumn
            m_Syncing += 1
            Try
                If gc.GetType() IsNot NeededColumnType(col) Then
                    Dim at As Integer = gc.Index
                    Dim width As Integer = gc.Width
                    If IsCurrentCellInEditMode Then CancelEdit()
                    MyBase.Columns.RemoveAt(at)
                    gc = CreateGridColumn(col)
                    gc.Width = width
                    MyBase.Columns.Insert(at, gc)
                End If
                ApplyColumnProps(col, gc)
            Finally
                m_Syncing -= 1
            End Try
            Invalidate()
        End Sub

        ''' <summary>Applies the layout and override settings to the DataGridView.</summary>
        Friend Sub ApplyLayout()
            If m_Layout Is Nothing Then Return
            Dim allowUpdate As DefaultableBoolean = EffBool(Function(o) o.AllowUpdate)
            Dim allowDelete As DefaultableBoolean = EffBool(Function(o) o.AllowDelete)
            Dim rowSelectors As DefaultableBoolean = EffBool(Function(o) o.RowSelectors)
            Dim multiLine As DefaultableBoolean = EffBool(Function(o) o.CellMultiLine)
            Dim clickAction As CellClickAction = Eff(Function(o) o.CellClickAction, Function(v) v = CellClickAction.Default)
            Dim selCell As SelectType = Eff(Function(o) o.SelectTypeCell, Function(v) v = SelectType.Default)
            Dim selRow As SelectType = Eff(Function(o) o.SelectTypeRow, Function(v) v = SelectType.Default)
            Dim colSizing As AllowColSizing = Eff(Function(o) o.AllowColSizing, Function(v) v = AllowColSizing.Default)
            Dim colMoving As AllowColMoving = Eff(Function(o) o.AllowColMoving, Function(v) v = AllowColMoving.Default)
            Dim rowSizing As RowSizing = Eff(Function(o) o.RowSizing, Function(v) v = RowSizing.Default)
            Dim rowHeight As Integer = Eff(Function(o) o.DefaultRowHeight, Function(v) v <= 0)
            Dim nullText As String = Eff(Function(o) o.NullText, Function(v) v Is Nothing)

            Me.ReadOnly = (allowUpdate = DefaultableBoolean.False)
            Me.AllowUserToDeleteRows = (allowDelete <> DefaultableBoolean.False) AndAlso Not Me.ReadOnly
            Me.RowHeadersVisible = (rowSelectors <> DefaultableBoolean.False)
            Me.AllowUserToResizeColumns = (colSizing <> AllowColSizing.None)
            Me.AllowUserToOrderColumns = (colMoving = AllowColMoving.WithinBand OrElse colMoving = AllowColMoving.WithinGroup)
            Me.AllowUserToResizeRows = (rowSizing = RowSizing.Free OrElse rowSizing = RowSizing.AutoFree)
            Try
                Me.SelectionMode = If(clickAction = CellClickAction.RowSelect, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.RowHeaderSelect)
            Catch ex As InvalidOperationException
            End Try
            Me.MultiSelect = Not (selCell = SelectType.Single OrElse selCell = SelectType.None) OrElse selRow = SelectType.Extended
            Me.EditMode = If(clickAction = CellClickAction.Edit OrElse clickAction = CellClickAction.EditAndSelectText,
                             DataGridViewEditMode.EditOnEnter, DataGridViewEditMode.EditOnKeystrokeOrF2)
            Me.DefaultCellStyle.WrapMode = If(multiLine = DefaultableBoolean.True, DataGridViewTriState.True, DataGridViewTriState.False)
            Me.DefaultCellStyle.NullValue = If(nullText, "")
            If rowHeight > 0 Then Me.RowTemplate.Height = rowHeight
            Me.AutoSizeRowsMode = If(rowSizing = RowSizing.AutoFree OrElse rowSizing = RowSizing.AutoFixed,
                                     DataGridViewAutoSizeRowsMode.DisplayedCells, DataGridViewAutoSizeRowsMode.None)

            Select Case m_Layout.Scrollbars
                Case Scrollbars.None : Me.ScrollBars = System.Windows.Forms.ScrollBars.None
                Case Scrollbars.Horizontal : Me.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
                Case Scrollbars.Vertical : Me.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
                Case Else : Me.ScrollBars = System.Windows.Forms.ScrollBars.Both
            End Select
            Select Case m_Layout.BorderStyle
                Case UIElementBorderStyle.None : MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
                Case UIElementBorderStyle.Inset, UIElementBorderStyle.InsetSoft : MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                Case Else : MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            End Select
            Me.AutoSizeColumnsMode = If(m_Layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns,
                                        DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            If Not m_Layout.Appearance.BackColor.IsEmpty Then Me.BackgroundColor = m_Layout.Appearance.BackColor

            Dim header As New Appearance()
            m_Layout.Override.HeaderAppearance.MergeInto(header)
            If m_Layout.Bands.Count > 0 Then m_Layout.Bands(0).Override.HeaderAppearance.MergeInto(header)
            If Not header.BackColor.IsEmpty OrElse Not header.ForeColor.IsEmpty Then
                Me.EnableHeadersVisualStyles = False
                If Not header.BackColor.IsEmpty Then Me.ColumnHeadersDefaultCellStyle.BackColor = header.BackColor
                If Not header.ForeColor.IsEmpty Then Me.ColumnHeadersDefaultCellStyle.ForeColor = header.ForeColor
            End If
            If m_Layout.Bands.Count > 0 AndAlso m_Layout.Bands(0).ColHeaderLines > 1 Then
                Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                Me.ColumnHeadersHeight = Me.Font.Height * m_Layout.Bands(0).ColHeaderLines + 8
                Me.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            End If
            If m_Layout.AutoFitStyle = AutoFitStyle.ExtendLastColumn Then
                Dim vis As List(Of DataGridViewColumn) = VisibleGridColumns()
                If vis.Count > 0 Then vis(vis.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
            Invalidate()
        End Sub

        ''' <summary>The width the cells can use (client width less row selectors and a vertical scroll bar).</summary>
        Friend Function GetCellAreaWidth() As Integer
            Dim w As Integer = Me.ClientSize.Width
            If Me.RowHeadersVisible Then w -= Me.RowHeadersWidth
            If Me.VerticalScrollBar IsNot Nothing AndAlso Me.VerticalScrollBar.Visible Then w -= Me.VerticalScrollBar.Width
            If MyBase.BorderStyle <> System.Windows.Forms.BorderStyle.None Then w -= 2
            Return Math.Max(0, w)
        End Function

#End Region

#Region " Virtual mode: values, edits, drawing "

        Private Function DisplayRow(ByVal index As Integer) As UltraGridRow
            If index < 0 OrElse index >= m_Display.Count Then Return Nothing
            Return m_Display(index)
        End Function

        Private Function ColumnAt(ByVal index As Integer) As UltraGridColumn
            If index < 0 OrElse index >= MyBase.Columns.Count Then Return Nothing
            Return TryCast(MyBase.Columns(index).Tag, UltraGridColumn)
        End Function

        Private Function CellAt(ByVal rowIndex As Integer, ByVal colIndex As Integer) As UltraGridCell
            Dim r As UltraGridRow = DisplayRow(rowIndex)
            Dim c As UltraGridColumn = ColumnAt(colIndex)
            If r Is Nothing OrElse c Is Nothing OrElse r.IsGroupByRow Then Return Nothing
            Return r.Cells(c)
        End Function

        Protected Overrides Sub OnCellValueNeeded(ByVal e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValueNeeded(e)
            Dim r As UltraGridRow = DisplayRow(e.RowIndex)
            Dim c As UltraGridColumn = ColumnAt(e.ColumnIndex)
            If r Is Nothing OrElse c Is Nothing OrElse r.IsGroupByRow Then
                e.Value = Nothing
                Return
            End If
            Dim v As Object = r.ReadValue(c)
            If TypeOf MyBase.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                Dim b As Boolean = False
                If v IsNot Nothing AndAlso TypeOf v IsNot DBNull Then Boolean.TryParse(v.ToString(), b)
                If TypeOf v Is Boolean Then b = CBool(v)
                v = b
            End If
            e.Value = v
        End Sub

        Protected Overrides Sub OnCellValuePushed(ByVal e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValuePushed(e)
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            If SameValue(cell.Value, e.Value) Then Return
            Try
                UpdateCell(cell, e.Value)
            Catch ex As Exception
                MessageBox.Show(Me, "Unable to update the data value: " & ex.Message, "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            InvalidateCell(e.ColumnIndex, e.RowIndex)
        End Sub

        Private Shared Function SameValue(ByVal oldValue As Object, ByVal newValue As Object) As Boolean
            Dim oldNull As Boolean = oldValue Is Nothing OrElse TypeOf oldValue Is DBNull
            Dim newNull As Boolean = newValue Is Nothing OrElse TypeOf newValue Is DBNull OrElse (TypeOf newValue Is String AndAlso CStr(newValue) = "" AndAlso TypeOf oldValue IsNot String)
            If oldNull OrElse newNull Then Return oldNull AndAlso newNull
            Return Object.Equals(oldValue, newValue) OrElse oldValue.ToString() = newValue.ToString()
        End Function

        ''' <summary>Writes a cell's value to the data source, raising BeforeCellUpdate (which may cancel) and AfterCellUpdate.</summary>
        Friend Sub UpdateCell(ByVal cell As UltraGridCell, ByVal value As Object)
            If m_Updating.Contains(cell) Then
                cell.Row.WriteValue(cell.Column, value)
                Return
            End If
            m_Updating.Add(cell)
            Try
                Dim before As New BeforeCellUpdateEventArgs(cell, value)
                RaiseEvent BeforeCellUpdate(Me, before)
                If before.Cancel Then Return
                cell.Row.WriteValue(cell.Column, value)
                RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
            Finally
                m_Updating.Remove(cell)
            End Try
            InvalidateGridRow(cell.Row)
        End Sub

        Private Sub InvalidateGridRow(ByVal row As UltraGridRow)
            Dim i As Integer = m_Display.IndexOf(row)
            If i >= 0 AndAlso i < MyBase.RowCount Then InvalidateRow(i)
        End Sub

        Friend Function GetEditorText(ByVal cell As UltraGridCell) As String
            If Not IsCurrentCellInEditMode OrElse m_ActiveCell IsNot cell OrElse EditingControl Is Nothing Then Return Nothing
            Return EditingControl.Text
        End Function

        Friend Function GetEditorTextBox(ByVal cell As UltraGridCell) As TextBoxBase
            If Not IsCurrentCellInEditMode OrElse m_ActiveCell IsNot cell Then Return Nothing
            Return TryCast(EditingControl, TextBoxBase)
        End Function

        ''' <summary>The text a cell shows: a value list's display text, or the value as text.</summary>
        Friend Function GetDisplayText(ByVal cell As UltraGridCell) As String
            Dim v As Object = cell.Value
            If cell.Column.ValueList IsNot Nothing Then
                Dim it As ValueListItem = cell.Column.ValueList.FindByDataValue(v)
                If it IsNot Nothing Then Return it.DisplayText
            End If
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Return Convert.ToString(v)
        End Function

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            Dim r As UltraGridRow = DisplayRow(e.RowIndex)
            Dim c As UltraGridColumn = ColumnAt(e.ColumnIndex)
            If r Is Nothing OrElse c Is Nothing OrElse r.IsGroupByRow Then Return
            Dim app As New Appearance()
            m_Layout.Override.RowAppearance.MergeInto(app)
            m_Layout.Bands(0).Override.RowAppearance.MergeInto(app)
            m_Layout.Override.CellAppearance.MergeInto(app)
            m_Layout.Bands(0).Override.CellAppearance.MergeInto(app)
            If r.HasAppearance Then r.Appearance.MergeInto(app)
            c.CellAppearance.MergeInto(app)
            Dim cell As UltraGridCell = r.Cells(c)
            If cell.HasAppearance Then cell.Appearance.MergeInto(app)
            If Not app.BackColor.IsEmpty Then e.CellStyle.BackColor = app.BackColor
            If Not app.ForeColor.IsEmpty Then e.CellStyle.ForeColor = app.ForeColor
            If app.FontData.ShouldApply Then e.CellStyle.Font = CachedFont(app.FontData, If(e.CellStyle.Font, Me.Font))
            If app.TextHAlign <> HAlign.Default OrElse app.TextVAlign <> VAlign.Default Then
                e.CellStyle.Alignment = CType(CInt(app.GetContentAlignment(ContentAlignment.MiddleLeft)), DataGridViewContentAlignment)
            End If
            If TypeOf e.Value Is Icon Then
                e.Value = CType(e.Value, Icon).ToBitmap()
                e.FormattingApplied = True
            End If
        End Sub

        Private Function CachedFont(ByVal fd As FontData, ByVal baseFont As Font) As Font
            Dim key As String = String.Join("|", baseFont.Name, baseFont.SizeInPoints, baseFont.Style, fd.Bold, fd.Italic, fd.Underline, fd.Strikeout, fd.Name, fd.SizeInPoints)
            Dim f As Font = Nothing
            If Not m_Fonts.TryGetValue(key, f) Then
                f = fd.CreateFont(baseFont)
                m_Fonts.Add(key, f)
            End If
            Return f
        End Function

        Protected Overrides Sub OnRowPrePaint(ByVal e As DataGridViewRowPrePaintEventArgs)
            Dim g As UltraGridGroupByRow = TryCast(DisplayRow(e.RowIndex), UltraGridGroupByRow)
            If g Is Nothing Then
                MyBase.OnRowPrePaint(e)
                Return
            End If
            e.Handled = True
            Dim bounds As Rectangle = e.RowBounds
            Dim app As New Appearance()
            app.BackColor = SystemColors.Control
            m_Layout.Override.GroupByRowAppearance.MergeInto(app)
            m_Layout.Bands(0).Override.GroupByRowAppearance.MergeInto(app)
            app.DrawBackground(e.Graphics, bounds)
            Dim level As Integer = 0
            Dim p As UltraGridRow = g.ParentRow
            While p IsNot Nothing
                level += 1
                p = p.ParentRow
            End While
            Dim x As Integer = bounds.Left + If(RowHeadersVisible, RowHeadersWidth, 0) - HorizontalScrollingOffset + 4 + level * 16
            Dim box As New Rectangle(x, bounds.Top + (bounds.Height - 9) \ 2, 8, 8)
            e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, box)
            e.Graphics.DrawLine(SystemPens.ControlText, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4)
            If Not g.Expanded Then e.Graphics.DrawLine(SystemPens.ControlText, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
            Dim textRect As New Rectangle(box.Right + 6, bounds.Top, Math.Max(0, bounds.Right - box.Right - 6), bounds.Height)
            TextRenderer.DrawText(e.Graphics, g.Description, Me.Font, textRect,
                                  If(app.ForeColor.IsEmpty, SystemColors.ControlText, app.ForeColor),
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            Using pen As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawLine(pen, bounds.Left, bounds.Bottom - 1, bounds.Right, bounds.Bottom - 1)
            End Using
        End Sub

        Protected Overrides Sub OnCellMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseClick(e)
            Dim g As UltraGridGroupByRow = TryCast(DisplayRow(e.RowIndex), UltraGridGroupByRow)
            If g IsNot Nothing AndAlso e.Button = MouseButtons.Left Then g.Expanded = Not g.Expanded
        End Sub

        Protected Overrides Sub OnCellDoubleClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(e)
            Dim r As UltraGridRow = DisplayRow(e.RowIndex)
            If r IsNot Nothing AndAlso Not r.IsGroupByRow Then RaiseEvent DoubleClickRow(Me, New DoubleClickRowEventArgs(r))
        End Sub

        ''' <summary>Edits start only where the layout and the column allow updates (settings may change after binding).</summary>
        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing OrElse cell.Column.CellActivation <> Activation.AllowEdit OrElse
               EffBool(Function(o) o.AllowUpdate) = DefaultableBoolean.False Then
                e.Cancel = True
                Return
            End If
            MyBase.OnCellBeginEdit(e)
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            ApplyLayout()
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            ApplyLayout()
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellContentClick(e)
            If e.ColumnIndex >= 0 AndAlso TypeOf MyBase.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
                Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
                If cell IsNot Nothing Then RaiseEvent ClickCellButton(Me, New CellEventArgs(cell))
            End If
        End Sub

        Protected Overrides Sub OnCurrentCellDirtyStateChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellDirtyStateChanged(e)
            If IsCurrentCellDirty AndAlso CurrentCell IsNot Nothing AndAlso
               (TypeOf CurrentCell Is DataGridViewCheckBoxCell OrElse TypeOf CurrentCell Is DataGridViewComboBoxCell) Then
                CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End Sub

        Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
            MyBase.OnDataError(False, e)
        End Sub

        Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            ' The column's cells share one drop-down: it shows this cell's value, not the one last chosen.
            Dim cbx As ComboBox = TryCast(e.Control, ComboBox)
            If cbx IsNot Nothing AndAlso CurrentCell IsNot Nothing Then cbx.SelectedIndex = cbx.FindStringExact(Convert.ToString(CurrentCell.FormattedValue))
            Dim tb As TextBox = TryCast(e.Control, TextBox)
            Dim c As UltraGridColumn = If(CurrentCell Is Nothing, Nothing, ColumnAt(CurrentCell.ColumnIndex))
            If tb IsNot Nothing AndAlso c IsNot Nothing Then
                Dim multi As Boolean = c.CellMultiLine = DefaultableBoolean.True OrElse EffBool(Function(o) o.CellMultiLine) = DefaultableBoolean.True
                tb.Multiline = multi
                If multi Then tb.ScrollBars = If(c.VertScrollBar, System.Windows.Forms.ScrollBars.Vertical, System.Windows.Forms.ScrollBars.None)
            End If
        End Sub

        Protected Overrides Sub OnUserDeletingRow(ByVal e As DataGridViewRowCancelEventArgs)
            MyBase.OnUserDeletingRow(e)
            If e.Cancel Then Return
            e.Cancel = True
            Dim rows As List(Of UltraGridRow) = GetSelectedRows()
            Dim r As UltraGridRow = DisplayRow(e.Row.Index)
            If r IsNot Nothing AndAlso Not rows.Contains(r) Then rows.Add(r)
            rows.RemoveAll(Function(x) x.IsGroupByRow)
            If rows.Count > 0 Then BeginInvoke(New Action(Sub() DeleteRows(rows.ToArray(), True)))
        End Sub

        ''' <summary>Deletes rows from the data source and raises AfterRowsDeleted.</summary>
        Friend Function DeleteRows(ByVal rows() As UltraGridRow, ByVal displayPrompt As Boolean) As Boolean
            If rows Is Nothing OrElse rows.Length = 0 Then Return False
            If displayPrompt Then
                Dim answer As DialogResult = MessageBox.Show(Me, "You have selected " & rows.Length & " row(s) for deletion." & vbCrLf &
                                                             "Choose Yes to delete the row(s) or No to exit.", "Delete Rows",
                                                             MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer <> DialogResult.Yes Then Return False
            End If
            If IsCurrentCellInEditMode Then CancelEdit()
            For Each r As UltraGridRow In rows
                Dim drv As DataRowView = TryCast(r.ListObject, DataRowView)
                If drv IsNot Nothing Then
                    drv.Delete()
                ElseIf m_List IsNot Nothing AndAlso Not m_List.IsFixedSize AndAlso Not m_List.IsReadOnly Then
                    m_List.Remove(r.ListObject)
                End If
            Next
            If m_BindingList Is Nothing Then SyncRows()
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
            Return True
        End Function

        Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseClick(e)
            Dim c As UltraGridColumn = ColumnAt(e.ColumnIndex)
            If c Is Nothing Then Return
            Dim action As HeaderClickAction = Eff(Function(o) o.HeaderClickAction, Function(v) v = HeaderClickAction.Default)
            If action <> HeaderClickAction.SortSingle AndAlso action <> HeaderClickAction.SortMulti Then Return
            Dim sorted As SortedColumnsCollection = m_Layout.Bands(0).SortedColumns
            Dim descending As Boolean = False
            For Each s As UltraGridColumn In sorted
                If s Is c Then descending = Not c.SortDescending
            Next
            If action = HeaderClickAction.SortSingle OrElse (ModifierKeys And Keys.Control) = 0 Then
                Dim keepGroups As New List(Of UltraGridColumn)
                For Each s As UltraGridColumn In sorted
                    If s.IsGroupByColumn AndAlso s IsNot c Then keepGroups.Add(s)
                Next
                sorted.Clear()
                For Each s As UltraGridColumn In keepGroups
                    sorted.Add(s, s.SortDescending, True)
                Next
            End If
            sorted.Add(c, descending, c.IsGroupByColumn)
            For Each gc As DataGridViewColumn In MyBase.Columns
                gc.HeaderCell.SortGlyphDirection = SortOrder.None
            Next
            MyBase.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = If(descending, SortOrder.Descending, SortOrder.Ascending)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If m_UpdateDepth > 0 Then Return
            MyBase.OnPaint(e)
        End Sub

#End Region

#Region " Activation and navigation "

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ActiveRow As UltraGridRow
            Get
                Return m_ActiveRow
            End Get
            Set(ByVal value As UltraGridRow)
                Dim cell As UltraGridCell = Nothing
                If value IsNot Nothing AndAlso m_ActiveCell IsNot Nothing AndAlso m_ActiveCell.Row Is value Then cell = m_ActiveCell
                SetActiveCore(value, cell, True, True)
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ActiveCell As UltraGridCell
            Get
                Return m_ActiveCell
            End Get
            Set(ByVal value As UltraGridCell)
                If value Is Nothing Then
                    SetActiveCore(m_ActiveRow, Nothing, True, True)
                Else
                    SetActiveCore(value.Row, value, True, True)
                End If
            End Set
        End Property

        Private Sub SetActiveCore(ByVal row As UltraGridRow, ByVal cell As UltraGridCell, ByVal moveCurrent As Boolean, ByVal raiseEvents As Boolean)
            Dim rowChanged As Boolean = row IsNot m_ActiveRow
            Dim cellChanged As Boolean = cell IsNot m_ActiveCell
            If (rowChanged OrElse cellChanged) AndAlso IsCurrentCellInEditMode AndAlso moveCurrent Then EndEdit()
            m_ActiveRow = row
            m_ActiveCell = cell
            If moveCurrent Then
                If row IsNot Nothing Then EnsureVisible(row)
                MoveCurrentCell(row, cell)
            End If
            If Not raiseEvents Then Return
            If rowChanged Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
            If cellChanged AndAlso cell IsNot Nothing Then RaiseEvent AfterCellActivate(Me, EventArgs.Empty)
        End Sub

        Private Sub EnsureVisible(ByVal row As UltraGridRow)
            Dim p As UltraGridGroupByRow = TryCast(row.ParentRow, UltraGridGroupByRow)
            Dim changed As Boolean = False
            While p IsNot Nothing
                If Not p.Expanded Then
                    p.SetExpandedQuietly(True)
                    changed = True
                End If
                p = TryCast(p.ParentRow, UltraGridGroupByRow)
            End While
            If changed Then RefreshDisplayRows()
        End Sub

        ''' <summary>Moves the DataGridView's current cell to the row (and cell) without raising activation events.</summary>
        Private Sub MoveCurrentCell(ByVal row As UltraGridRow, ByVal cell As UltraGridCell)
            m_Syncing += 1
            Try
                If row Is Nothing Then
                    If CurrentCell IsNot Nothing Then CurrentCell = Nothing
                    Return
                End If
                Dim ri As Integer = m_Display.IndexOf(row)
                If ri < 0 OrElse ri >= MyBase.RowCount Then Return
                Dim ci As Integer = -1
                If cell IsNot Nothing AndAlso cell.Column.GridColumn IsNot Nothing AndAlso cell.Column.GridColumn.DataGridView Is Me AndAlso cell.Column.GridColumn.Visible Then
                    ci = cell.Column.GridColumn.Index
                ElseIf CurrentCell IsNot Nothing AndAlso MyBase.Columns(CurrentCell.ColumnIndex).Visible Then
                    ci = CurrentCell.ColumnIndex
                Else
                    Dim vis As List(Of DataGridViewColumn) = VisibleGridColumns()
                    If vis.Count > 0 Then ci = vis(0).Index
                End If
                If ci < 0 Then Return
                If CurrentCell Is Nothing OrElse CurrentCell.RowIndex <> ri OrElse CurrentCell.ColumnIndex <> ci Then
                    CurrentCell = MyBase.Rows(ri).Cells(ci)
                End If
            Catch ex As InvalidOperationException
            Finally
                m_Syncing -= 1
            End Try
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If m_Syncing > 0 Then Return
            If CurrentCell Is Nothing Then Return
            Dim r As UltraGridRow = DisplayRow(CurrentCell.RowIndex)
            If r Is Nothing Then Return
            Dim c As UltraGridColumn = ColumnAt(CurrentCell.ColumnIndex)
            If r.IsGroupByRow OrElse c Is Nothing Then
                SetActiveCore(r, Nothing, False, True)
            Else
                SetActiveCore(r, r.Cells(c), False, True)
            End If
        End Sub

        ''' <summary>The visible DataGridView columns in display order.</summary>
        Private Function VisibleGridColumns() As List(Of DataGridViewColumn)
            Dim list As New List(Of DataGridViewColumn)
            For Each gc As DataGridViewColumn In MyBase.Columns
                If gc.Visible Then list.Add(gc)
            Next
            list.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Return list
        End Function

        Private Function CanActivate(ByVal c As UltraGridColumn) As Boolean
            Return c IsNot Nothing AndAlso Not c.Hidden AndAlso c.CellActivation <> Activation.Disabled
        End Function

        Private Function OrderedColumns() As List(Of UltraGridColumn)
            Dim list As New List(Of UltraGridColumn)
            For Each gc As DataGridViewColumn In VisibleGridColumns()
                Dim c As UltraGridColumn = TryCast(gc.Tag, UltraGridColumn)
                If CanActivate(c) Then list.Add(c)
            Next
            Return list
        End Function

        Private Function NeighbourRow(ByVal row As UltraGridRow, ByVal delta As Integer) As UltraGridRow
            If m_Display.Count = 0 Then Return Nothing
            If row Is Nothing Then Return If(delta > 0, m_Display(0), m_Display(m_Display.Count - 1))
            Dim i As Integer = m_Display.IndexOf(row) + delta
            If i < 0 OrElse i >= m_Display.Count Then Return Nothing
            Return m_Display(i)
        End Function

        Private Function FirstDataRow(ByVal fromEnd As Boolean) As UltraGridRow
            If m_Display.Count = 0 Then Return Nothing
            If Not fromEnd Then
                For Each r As UltraGridRow In m_Display
                    If Not r.IsGroupByRow Then Return r
                Next
            Else
                For i As Integer = m_Display.Count - 1 To 0 Step -1
                    If Not m_Display(i).IsGroupByRow Then Return m_Display(i)
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>Activates a row, keeping the active cell's column when a cell was active.</summary>
        Private Function GoToRow(ByVal target As UltraGridRow, ByVal keepColumn As UltraGridColumn) As Boolean
            If target Is Nothing Then Return False
            If target.IsGroupByRow OrElse keepColumn Is Nothing Then
                SetActiveCore(target, Nothing, True, True)
            Else
                SetActiveCore(target, target.Cells(keepColumn), True, True)
            End If
            Return True
        End Function

        Private Function GoToCell(ByVal row As UltraGridRow, ByVal col As UltraGridColumn) As Boolean
            If row Is Nothing OrElse col Is Nothing OrElse row.IsGroupByRow Then Return False
            SetActiveCore(row, row.Cells(col), True, True)
            Return True
        End Function

        Private Function StepCell(ByVal forward As Boolean, ByVal wrapRows As Boolean) As Boolean
            Dim cols As List(Of UltraGridColumn) = OrderedColumns()
            If cols.Count = 0 Then Return False
            Dim row As UltraGridRow = m_ActiveRow
            If row Is Nothing Then
                row = FirstDataRow(Not forward)
                Return GoToCell(row, If(forward, cols(0), cols(cols.Count - 1)))
            End If
            If m_ActiveCell Is Nothing OrElse row.IsGroupByRow Then
                If row.IsGroupByRow Then
                    row = NeighbourRow(row, If(forward, 1, -1))
                    While row IsNot Nothing AndAlso row.IsGroupByRow
                        row = NeighbourRow(row, If(forward, 1, -1))
                    End While
                End If
                Return GoToCell(row, If(forward, cols(0), cols(cols.Count - 1)))
            End If
            Dim i As Integer = cols.IndexOf(m_ActiveCell.Column) + If(forward, 1, -1)
            If i >= 0 AndAlso i < cols.Count Then Return GoToCell(row, cols(i))
            If Not wrapRows Then Return False
            Dim nextRow As UltraGridRow = NeighbourRow(row, If(forward, 1, -1))
            While nextRow IsNot Nothing AndAlso nextRow.IsGroupByRow
                nextRow = NeighbourRow(nextRow, If(forward, 1, -1))
            End While
            If nextRow Is Nothing Then Return False
            Return GoToCell(nextRow, If(forward, cols(0), cols(cols.Count - 1)))
        End Function

        Public Function PerformAction(ByVal action As UltraGridAction) As Boolean
            Return PerformAction(action, False, False)
        End Function

        ''' <summary>Carries out a keyboard-style action on the active row and cell; False when it cannot.</summary>
        Public Function PerformAction(ByVal action As UltraGridAction, ByVal shift As Boolean, ByVal control As Boolean) As Boolean
            Dim keepCol As UltraGridColumn = If(m_ActiveCell Is Nothing, Nothing, m_ActiveCell.Column)
            Select Case action
                Case UltraGridAction.ExitEditMode, UltraGridAction.EditCellEnd
                    If IsCurrentCellInEditMode Then Return EndEdit()
                    Return True
                Case UltraGridAction.EnterEditMode, UltraGridAction.EditCellBegin
                    If m_ActiveCell Is Nothing OrElse Me.ReadOnly OrElse m_ActiveCell.Column.CellActivation <> Activation.AllowEdit Then Return False
                    MoveCurrentCell(m_ActiveRow, m_ActiveCell)
                    If CurrentCell Is Nothing Then Return False
                    Return BeginEdit(True)
                Case UltraGridAction.DeactivateCell
                    If IsCurrentCellInEditMode Then EndEdit()
                    SetActiveCore(m_ActiveRow, Nothing, False, True)
                    Return True
                Case UltraGridAction.AboveCell, UltraGridAction.AboveRow, UltraGridAction.PrevRow
                    Return GoToRow(NeighbourRow(m_ActiveRow, -1), keepCol)
                Case UltraGridAction.BelowCell, UltraGridAction.BelowRow, UltraGridAction.NextRow
                    Return GoToRow(NeighbourRow(m_ActiveRow, 1), keepCol)
                Case UltraGridAction.NextCell, UltraGridAction.NextCellByTab, UltraGridAction.CommitRowAndActivateCellRight
                    If IsCurrentCellInEditMode Then EndEdit()
                    Return StepCell(True, True)
                Case UltraGridAction.PrevCell, UltraGridAction.PrevCellByTab, UltraGridAction.CommitRowAndActivateCellLeft
                    If IsCurrentCellInEditMode Then EndEdit()
                    Return StepCell(False, True)
                Case UltraGridAction.FirstCellInRow, UltraGridAction.LastCellInRow
                    Dim cols As List(Of UltraGridColumn) = OrderedColumns()
                    If cols.Count = 0 OrElse m_ActiveRow Is Nothing Then Return False
                    Return GoToCell(m_ActiveRow, If(action = UltraGridAction.FirstCellInRow, cols(0), cols(cols.Count - 1)))
                Case UltraGridAction.FirstCellInBand, UltraGridAction.FirstCellInGrid
                    Dim cols As List(Of UltraGridColumn) = OrderedColumns()
                    If cols.Count = 0 Then Return False
                    Return GoToCell(FirstDataRow(False), cols(0))
                Case UltraGridAction.LastCellInBand, UltraGridAction.LastCellInGrid
                    Dim cols As List(Of UltraGridColumn) = OrderedColumns()
                    If cols.Count = 0 Then Return False
                    Return GoToCell(FirstDataRow(True), cols(cols.Count - 1))
                Case UltraGridAction.FirstRowInBand, UltraGridAction.FirstRowInGrid, UltraGridAction.ActivateFirstRow
                    If m_Display.Count = 0 Then Return False
                    Return GoToRow(m_Display(0), keepCol)
                Case UltraGridAction.LastRowInBand, UltraGridAction.LastRowInGrid, UltraGridAction.ActivateLastRow
                    If m_Display.Count = 0 Then Return False
                    Return GoToRow(m_Display(m_Display.Count - 1), keepCol)
                Case UltraGridAction.FirstColumnInGrid
                    Dim vis As List(Of DataGridViewColumn) = VisibleGridColumns()
                    If vis.Count = 0 Then Return False
                    Try
                        FirstDisplayedScrollingColumnIndex = vis(0).Index
                    Catch ex As InvalidOperationException
                    End Try
                    Return True
                Case UltraGridAction.ScrollTop, UltraGridAction.ScrollBottom
                    If MyBase.RowCount = 0 Then Return False
                    Dim i As Integer = If(m_ActiveRow Is Nothing, -1, m_Display.IndexOf(m_ActiveRow))
                    If i < 0 Then i = If(action = UltraGridAction.ScrollTop, 0, MyBase.RowCount - 1)
                    Try
                        FirstDisplayedScrollingRowIndex = i
                    Catch ex As InvalidOperationException
                    End Try
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' While a cell is edited the DataGridView handles navigation keys itself; they are first
        ''' raised as the grid's KeyDown so that handlers which mark them handled take over.
        ''' </summary>
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            ' A KeyDown handler that marked the key handled has done the grid's work for it.
            If m_InKeyDown AndAlso e.Handled Then Return True
            If Not m_InKeyDown AndAlso IsCurrentCellInEditMode Then
                OnKeyDown(e)
                Return True
            End If
            Dim g As UltraGridGroupByRow = TryCast(m_ActiveRow, UltraGridGroupByRow)
            If g IsNot Nothing Then
                Select Case e.KeyCode
                    Case Keys.Right, Keys.Add
                        g.Expanded = True
                        Return True
                    Case Keys.Left, Keys.Subtract
                        g.Expanded = False
                        Return True
                End Select
            End If
            Return MyBase.ProcessDataGridViewKey(e)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim was As Boolean = m_InKeyDown
            m_InKeyDown = True
            Try
                MyBase.OnKeyDown(e)
            Finally
                m_InKeyDown = was
            End Try
        End Sub

#End Region

#Region " Selection, sizes, elements "

        Friend Function IsRowSelected(ByVal row As UltraGridRow) As Boolean
            Dim i As Integer = m_Display.IndexOf(row)
            Return i >= 0 AndAlso i < MyBase.RowCount AndAlso MyBase.Rows(i).Selected
        End Function

        Friend Sub SelectRow(ByVal row As UltraGridRow, ByVal value As Boolean)
            Dim i As Integer = m_Display.IndexOf(row)
            If i >= 0 AndAlso i < MyBase.RowCount Then MyBase.Rows(i).Selected = value
        End Sub

        Friend Function IsCellSelected(ByVal cell As UltraGridCell) As Boolean
            Dim i As Integer = m_Display.IndexOf(cell.Row)
            If i < 0 OrElse i >= MyBase.RowCount OrElse cell.Column.GridColumn Is Nothing OrElse cell.Column.GridColumn.DataGridView IsNot Me Then Return False
            Return MyBase.Rows(i).Cells(cell.Column.GridColumn.Index).Selected
        End Function

        Friend Sub SelectCell(ByVal cell As UltraGridCell, ByVal value As Boolean)
            Dim i As Integer = m_Display.IndexOf(cell.Row)
            If i < 0 OrElse i >= MyBase.RowCount OrElse cell.Column.GridColumn Is Nothing OrElse cell.Column.GridColumn.DataGridView IsNot Me Then Return
            MyBase.Rows(i).Cells(cell.Column.GridColumn.Index).Selected = value
        End Sub

        Friend Function GetSelectedCells() As List(Of UltraGridCell)
            Dim list As New List(Of UltraGridCell)
            For Each c As DataGridViewCell In MyBase.SelectedCells
                Dim cell As UltraGridCell = CellAt(c.RowIndex, c.ColumnIndex)
                If cell IsNot Nothing Then list.Add(cell)
            Next
            list.Sort(Function(a, b)
                          Dim r As Integer = m_Display.IndexOf(a.Row).CompareTo(m_Display.IndexOf(b.Row))
                          If r <> 0 Then Return r
                          Return a.Column.Index.CompareTo(b.Column.Index)
                      End Function)
            Return list
        End Function

        Friend Function GetSelectedRows() As List(Of UltraGridRow)
            Dim list As New List(Of UltraGridRow)
            For Each r As DataGridViewRow In MyBase.SelectedRows
                Dim row As UltraGridRow = DisplayRow(r.Index)
                If row IsNot Nothing Then list.Add(row)
            Next
            list.Sort(Function(a, b) m_Display.IndexOf(a).CompareTo(m_Display.IndexOf(b)))
            Return list
        End Function

        Friend Function GetRowHeight(ByVal row As UltraGridRow) As Integer
            Dim i As Integer = m_Display.IndexOf(row)
            If i >= 0 AndAlso i < MyBase.RowCount Then Return MyBase.Rows(i).Height
            Return RowTemplate.Height
        End Function

        Friend Sub SetRowHeight(ByVal row As UltraGridRow, ByVal value As Integer)
            Dim i As Integer = m_Display.IndexOf(row)
            If i >= 0 AndAlso i < MyBase.RowCount Then MyBase.Rows(i).Height = Math.Max(2, value)
        End Sub

        ''' <summary>The element under a client point: a cell (with its row and column), a header or a row.</summary>
        Friend Function ElementAt(ByVal pt As Point, ByVal parent As UIElement) As UIElement
            Dim hit As HitTestInfo = HitTest(pt.X, pt.Y)
            Select Case hit.Type
                Case DataGridViewHitTestType.Cell
                    Dim r As UltraGridRow = DisplayRow(hit.RowIndex)
                    Dim rect As Rectangle = GetCellDisplayRectangle(hit.ColumnIndex, hit.RowIndex, False)
                    If r Is Nothing Then Return parent
                    If r.IsGroupByRow Then Return New UIElement(parent, rect, r)
                    Dim cell As UltraGridCell = CellAt(hit.RowIndex, hit.ColumnIndex)
                    Return New UIElement(parent, rect, cell, r, cell.Column)
                Case DataGridViewHitTestType.ColumnHeader
                    Dim c As UltraGridColumn = ColumnAt(hit.ColumnIndex)
                    If c Is Nothing Then Return parent
                    Return New UIElement(parent, GetCellDisplayRectangle(hit.ColumnIndex, -1, False), c.Header, c)
                Case DataGridViewHitTestType.RowHeader
                    Dim r As UltraGridRow = DisplayRow(hit.RowIndex)
                    If r Is Nothing Then Return parent
                    Return New UIElement(parent, GetRowDisplayRectangle(hit.RowIndex, False), r)
            End Select
            Return parent
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim root As New GridUIElement(Me)
            Dim el As UIElement = ElementAt(e.Location, root)
            m_Tracker.Track(If(el Is root, Nothing, el))
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            m_Tracker.Track(Nothing)
        End Sub

        Public Sub BeginUpdate()
            m_UpdateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If m_UpdateDepth > 0 Then m_UpdateDepth -= 1
            If m_UpdateDepth = 0 Then Invalidate()
        End Sub

#End Region

#Region " Printing "

        ''' <summary>Shows a print preview of the visible columns and rows.</summary>
        Public Sub PrintPreview()
            Using doc As PrintDocument = CreatePrintDocument()
                Using dlg As New PrintPreviewDialog()
                    dlg.Document = doc
                    dlg.ShowDialog(Me.FindForm())
                End Using
            End Using
        End Sub

        Public Sub Print()
            Using doc As PrintDocument = CreatePrintDocument()
                doc.Print()
            End Using
        End Sub

        Private Function CreatePrintDocument() As PrintDocument
            Dim doc As New PrintDocument()
            doc.DocumentName = If(String.IsNullOrEmpty(Me.Text), Me.Name, Me.Text)
            Dim nextRow As Integer = 0
            AddHandler doc.BeginPrint, Sub(s, e) nextRow = 0
            AddHandler doc.PrintPage,
                Sub(s, e)
                    Dim cols As List(Of DataGridViewColumn) = VisibleGridColumns()
                    Dim area As Rectangle = e.MarginBounds
                    Dim lineH As Integer = CInt(Me.Font.GetHeight(e.Graphics)) + 4
                    Dim y As Integer = area.Top
                    Dim x As Integer = area.Left
                    Using bold As New Font(Me.Font, FontStyle.Bold)
                        For Each c As DataGridViewColumn In cols
                            e.Graphics.DrawString(c.HeaderText, bold, Brushes.Black, New RectangleF(x, y, c.Width, lineH))
                            x += c.Width
                        Next
                    End Using
                    y += lineH
                    While nextRow < m_Display.Count AndAlso y + lineH <= area.Bottom
                        Dim r As UltraGridRow = m_Display(nextRow)
                        x = area.Left
                        Dim g As UltraGridGroupByRow = TryCast(r, UltraGridGroupByRow)
                        If g IsNot Nothing Then
                            e.Graphics.DrawString(g.Description, Me.Font, Brushes.Black, New RectangleF(x, y, area.Width, lineH))
                        Else
                            For Each c As DataGridViewColumn In cols
                                Dim uc As UltraGridColumn = TryCast(c.Tag, UltraGridColumn)
                                Dim t As String = If(uc Is Nothing, "", GetDisplayText(r.Cells(uc)))
                                e.Graphics.DrawString(t, Me.Font, Brushes.Black, New RectangleF(x, y, c.Width, lineH))
                                x += c.Width
                            Next
                        End If
                        y += lineH
                        nextRow += 1
                    End While
                    e.HasMorePages = nextRow < m_Display.Count
                End Sub
            Return doc
        End Function

#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If m_BindingList IsNot Nothing Then RemoveHandler m_BindingList.ListChanged, AddressOf OnListChanged
                For Each f As Font In m_Fonts.Values
                    f.Dispose()
                Next
                m_Fonts.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Class IdentityComparer
            Implements IEqualityComparer(Of Object)

            Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return Object.ReferenceEquals(x, y)
            End Function

            Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
            End Function
        End Class
    End Class

End Namespace
