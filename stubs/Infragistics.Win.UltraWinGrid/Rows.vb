' Stand-in (not the vendor's code): the grid's rows and cells, written from the project's calls.
' A data row wraps one item of the bound list (a DataRowView for a DataTable); its cells read and
' write that item's values, so edits go back to the data source. A group-by row holds the rows
' that share one value of a group-by column.
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridRow
        Private m_Cells As CellsCollection
        Private m_Appearance As Appearance

        Friend Sub New(ByVal grid As UltraGrid, ByVal band As UltraGridBand, ByVal listObject As Object)
            Me.Grid = grid
            Me.Band = band
            m_ListObject = listObject
        End Sub

        Friend ReadOnly Property Grid As UltraGrid
        Public ReadOnly Property Band As UltraGridBand
        Private m_ListObject As Object

        ''' <summary>The bound item (a DataRowView for a DataTable).</summary>
        Public Property ListObject As Object
            Get
                Return m_ListObject
            End Get
            Friend Set(ByVal value As Object)
                m_ListObject = value
            End Set
        End Property
        Friend Property ParentCollection As RowsCollection
        Public Property Tag As Object
        Public Property Hidden As Boolean

        Public Overridable ReadOnly Property IsGroupByRow As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property Appearance As Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Appearance)
                m_Appearance = value
            End Set
        End Property

        Friend ReadOnly Property HasAppearance As Boolean
            Get
                Return m_Appearance IsNot Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property Cells As CellsCollection
            Get
                If m_Cells Is Nothing Then m_Cells = New CellsCollection(Me)
                Return m_Cells
            End Get
        End Property

        Friend ReadOnly Property CellsCreated As Boolean
            Get
                Return m_Cells IsNot Nothing
            End Get
        End Property

        ''' <summary>The position among its sibling rows.</summary>
        Public ReadOnly Property Index As Integer
            Get
                If ParentCollection Is Nothing Then Return -1
                Return ParentCollection.IndexOf(Me)
            End Get
        End Property

        ''' <summary>The group-by row this row belongs to (Nothing at the top level).</summary>
        Public Property ParentRow As UltraGridRow

        Public Overridable Property Expanded As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return Grid IsNot Nothing AndAlso Grid.IsRowSelected(Me)
            End Get
            Set(ByVal value As Boolean)
                If Grid IsNot Nothing Then Grid.SelectRow(Me, value)
            End Set
        End Property

        Public Property Activated As Boolean
            Get
                Return Grid IsNot Nothing AndAlso Grid.ActiveRow Is Me
            End Get
            Set(ByVal value As Boolean)
                If Grid Is Nothing Then Return
                If value Then
                    Grid.ActiveRow = Me
                ElseIf Grid.ActiveRow Is Me Then
                    Grid.ActiveRow = Nothing
                End If
            End Set
        End Property

        Public Property Height As Integer
            Get
                If Grid Is Nothing Then Return 0
                Return Grid.GetRowHeight(Me)
            End Get
            Set(ByVal value As Integer)
                If Grid IsNot Nothing Then Grid.SetRowHeight(Me, value)
            End Set
        End Property

        Public Function HasNextSibling() As Boolean
            Return HasNextSibling(False)
        End Function

        Public Function HasNextSibling(ByVal spanBands As Boolean) As Boolean
            Return ParentCollection IsNot Nothing AndAlso Index < ParentCollection.Count - 1
        End Function

        Public Function HasPrevSibling() As Boolean
            Return HasPrevSibling(False)
        End Function

        Public Function HasPrevSibling(ByVal spanBands As Boolean) As Boolean
            Return ParentCollection IsNot Nothing AndAlso Index > 0
        End Function

        Public Function GetSibling(ByVal sibling As SiblingRow) As UltraGridRow
            If ParentCollection Is Nothing OrElse ParentCollection.Count = 0 Then Return Nothing
            Dim i As Integer = Index
            Select Case sibling
                Case SiblingRow.First : Return ParentCollection(0)
                Case SiblingRow.Last : Return ParentCollection(ParentCollection.Count - 1)
                Case SiblingRow.Next : If i + 1 < ParentCollection.Count Then Return ParentCollection(i + 1)
                Case SiblingRow.Previous : If i > 0 Then Return ParentCollection(i - 1)
            End Select
            Return Nothing
        End Function

        Public Function GetCellValue(ByVal column As UltraGridColumn) As Object
            Return Cells(column).Value
        End Function

        Public Function GetCellValue(ByVal key As String) As Object
            Return Cells(key).Value
        End Function

        ''' <summary>Deletes the row from the data source (asking first when displayPrompt is True).</summary>
        Public Function Delete(ByVal displayPrompt As Boolean) As Boolean
            If Grid Is Nothing Then Return False
            Return Grid.DeleteRows(New UltraGridRow() {Me}, displayPrompt)
        End Function

        Public Function Delete() As Boolean
            Return Delete(True)
        End Function

        ''' <summary>Reads a column's value from the bound item.</summary>
        Friend Function ReadValue(ByVal column As UltraGridColumn) As Object
            If ListObject Is Nothing OrElse column Is Nothing Then Return Nothing
            Dim drv As DataRowView = TryCast(ListObject, DataRowView)
            If drv IsNot Nothing Then
                If drv.Row.RowState = DataRowState.Detached AndAlso Not drv.IsNew Then Return Nothing
                If drv.Row.RowState = DataRowState.Deleted Then Return Nothing
                If drv.DataView.Table.Columns.Contains(column.Key) Then Return drv(column.Key)
            End If
            If column.Descriptor IsNot Nothing Then Return column.Descriptor.GetValue(ListObject)
            Return Nothing
        End Function

        ''' <summary>Writes a column's value to the bound item.</summary>
        Friend Sub WriteValue(ByVal column As UltraGridColumn, ByVal value As Object)
            If ListObject Is Nothing OrElse column Is Nothing Then Return
            Dim drv As DataRowView = TryCast(ListObject, DataRowView)
            If drv IsNot Nothing AndAlso drv.DataView.Table.Columns.Contains(column.Key) Then
                Dim dc As DataColumn = drv.DataView.Table.Columns(column.Key)
                drv.Row(dc) = ConvertValue(value, dc.DataType)
                Return
            End If
            If column.Descriptor IsNot Nothing AndAlso Not column.Descriptor.IsReadOnly Then
                column.Descriptor.SetValue(ListObject, ConvertValue(value, column.Descriptor.PropertyType, False))
            End If
        End Sub

        Friend Shared Function ConvertValue(ByVal value As Object, ByVal target As Type, Optional ByVal toDbNull As Boolean = True) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return If(toDbNull, CObj(DBNull.Value), Nothing)
            If target Is Nothing OrElse target Is GetType(Object) OrElse target.IsInstanceOfType(value) Then Return value
            Dim t As Type = If(Nullable.GetUnderlyingType(target), target)
            If TypeOf value Is String AndAlso CStr(value) = "" AndAlso t IsNot GetType(String) Then
                Return If(toDbNull, CObj(DBNull.Value), Nothing)
            End If
            Try
                If t.IsEnum Then Return [Enum].Parse(t, value.ToString())
                Return Convert.ChangeType(value, t, Globalization.CultureInfo.CurrentCulture)
            Catch ex As Exception
                Dim conv As TypeConverter = TypeDescriptor.GetConverter(t)
                If conv IsNot Nothing AndAlso conv.CanConvertFrom(value.GetType()) Then Return conv.ConvertFrom(value)
                Throw
            End Try
        End Function
    End Class

    ''' <summary>A row that stands for one value of a group-by column and holds the rows with it.</summary>
    Public Class UltraGridGroupByRow
        Inherits UltraGridRow

        Private ReadOnly m_Rows As RowsCollection
        Private m_Expanded As Boolean
        Private m_Description As String

        Friend Sub New(ByVal grid As UltraGrid, ByVal band As UltraGridBand, ByVal column As UltraGridColumn, ByVal value As Object, ByVal rows As List(Of UltraGridRow))
            MyBase.New(grid, band, Nothing)
            Me.Column = column
            Me.Value = value
            m_Rows = New RowsCollection(rows)
            For Each r As UltraGridRow In rows
                r.ParentCollection = m_Rows
                r.ParentRow = Me
            Next
        End Sub

        Public Overrides ReadOnly Property IsGroupByRow As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>The group-by column.</summary>
        Public ReadOnly Property Column As UltraGridColumn
        ''' <summary>The value the rows of this group share.</summary>
        Public ReadOnly Property Value As Object

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return m_Rows
            End Get
        End Property

        ''' <summary>The text shown on the group row.</summary>
        Public Property Description As String
            Get
                If m_Description IsNot Nothing Then Return m_Description
                Dim v As String = If(Value Is Nothing OrElse TypeOf Value Is DBNull, "(null)", Value.ToString())
                Return Column.Header.Caption & ": " & v & " (" & m_Rows.Count & If(m_Rows.Count = 1, " item)", " items)")
            End Get
            Set(ByVal value As String)
                m_Description = value
                If Grid IsNot Nothing Then Grid.Invalidate()
            End Set
        End Property

        Public Overrides Property Expanded As Boolean
            Get
                Return m_Expanded
            End Get
            Set(ByVal value As Boolean)
                If m_Expanded = value Then Return
                m_Expanded = value
                If Grid IsNot Nothing Then Grid.RefreshDisplayRows()
            End Set
        End Property

        Friend Sub SetExpandedQuietly(ByVal value As Boolean)
            m_Expanded = value
        End Sub

        Public Overrides ReadOnly Property Cells As CellsCollection
            Get
                Return CellsCollection.Empty(Me)
            End Get
        End Property
    End Class

    Public Class RowsCollection
        Implements IEnumerable

        Private ReadOnly m_Rows As List(Of UltraGridRow)

        Friend Sub New(ByVal rows As List(Of UltraGridRow))
            m_Rows = rows
        End Sub

        Friend ReadOnly Property List As List(Of UltraGridRow)
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
            Get
                Return m_Rows(index)
            End Get
        End Property

        Public Function IndexOf(ByVal row As UltraGridRow) As Integer
            Return m_Rows.IndexOf(row)
        End Function

        ''' <summary>Expands every group-by row (and the groups inside when recursive).</summary>
        Public Sub ExpandAll(ByVal recursive As Boolean)
            SetExpanded(True, True)
        End Sub

        Public Sub CollapseAll(ByVal recursive As Boolean)
            SetExpanded(False, True)
        End Sub

        Private Sub SetExpanded(ByVal value As Boolean, ByVal recursive As Boolean)
            Dim grid As UltraGrid = Nothing
            For Each r As UltraGridRow In m_Rows
                Dim g As UltraGridGroupByRow = TryCast(r, UltraGridGroupByRow)
                If g Is Nothing Then Continue For
                g.SetExpandedQuietly(value)
                If recursive Then g.Rows.SetExpanded(value, True)
                grid = g.Grid
            Next
            If grid IsNot Nothing Then grid.RefreshDisplayRows()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Rows.GetEnumerator()
        End Function
    End Class

    Public Class UltraGridCell
        Private m_Appearance As Appearance

        Friend Sub New(ByVal row As UltraGridRow, ByVal column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn
        Public Property Tag As Object

        Public ReadOnly Property Band As UltraGridBand
            Get
                Return Column.Band
            End Get
        End Property

        Public Property Appearance As Appearance
            Get
                If m_Appearance Is Nothing Then m_Appearance = New Appearance()
                Return m_Appearance
            End Get
            Set(ByVal value As Appearance)
                m_Appearance = value
                If Row.Grid IsNot Nothing Then Row.Grid.Invalidate()
            End Set
        End Property

        Friend ReadOnly Property HasAppearance As Boolean
            Get
                Return m_Appearance IsNot Nothing
            End Get
        End Property

        ''' <summary>The bound value; setting it writes the data source and raises the update events.</summary>
        Public Property Value As Object
            Get
                Return Row.ReadValue(Column)
            End Get
            Set(ByVal value As Object)
                If Row.Grid IsNot Nothing Then
                    Row.Grid.UpdateCell(Me, value)
                Else
                    Row.WriteValue(Column, value)
                End If
            End Set
        End Property

        ''' <summary>The text shown (the editor's text while the cell is being edited).</summary>
        Public ReadOnly Property Text As String
            Get
                If Row.Grid IsNot Nothing Then
                    Dim t As String = Row.Grid.GetEditorText(Me)
                    If t IsNot Nothing Then Return t
                    Return Row.Grid.GetDisplayText(Me)
                End If
                Dim v As Object = Value
                Return If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString())
            End Get
        End Property

        ' The editor's text box while the cell is being edited, else Nothing.
        Private Function EditorTextBox() As TextBoxBase
            Return If(Row.Grid Is Nothing, Nothing, Row.Grid.GetEditorTextBox(Me))
        End Function

        Public Property SelStart As Integer
            Get
                Dim tb As TextBoxBase = EditorTextBox()
                Return If(tb Is Nothing, 0, tb.SelectionStart)
            End Get
            Set(ByVal value As Integer)
                Dim tb As TextBoxBase = EditorTextBox()
                If tb IsNot Nothing Then tb.SelectionStart = value
            End Set
        End Property

        ''' <summary>The length of the selected text while the cell is being edited (0 otherwise).</summary>
        Public Property SelLength As Integer
            Get
                Dim tb As TextBoxBase = EditorTextBox()
                Return If(tb Is Nothing, 0, tb.SelectionLength)
            End Get
            Set(ByVal value As Integer)
                Dim tb As TextBoxBase = EditorTextBox()
                If tb IsNot Nothing Then tb.SelectionLength = value
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return Row.Grid IsNot Nothing AndAlso Row.Grid.IsCellSelected(Me)
            End Get
            Set(ByVal value As Boolean)
                If Row.Grid IsNot Nothing Then Row.Grid.SelectCell(Me, value)
            End Set
        End Property

        Public Property Activated As Boolean
            Get
                Return Row.Grid IsNot Nothing AndAlso Row.Grid.ActiveCell Is Me
            End Get
            Set(ByVal value As Boolean)
                If Row.Grid Is Nothing Then Return
                If value Then
                    Row.Grid.ActiveCell = Me
                ElseIf Row.Grid.ActiveCell Is Me Then
                    Row.Grid.ActiveCell = Nothing
                End If
            End Set
        End Property

        Public ReadOnly Property IsInEditMode As Boolean
            Get
                Return Row.Grid IsNot Nothing AndAlso Row.Grid.GetEditorText(Me) IsNot Nothing
            End Get
        End Property
    End Class

    Public Class CellsCollection
        Implements IEnumerable

        Private ReadOnly m_Row As UltraGridRow
        Private ReadOnly m_Cells As New List(Of UltraGridCell)

        Friend Sub New(ByVal row As UltraGridRow)
            m_Row = row
            If row.Band IsNot Nothing AndAlso Not row.IsGroupByRow Then
                For Each c As UltraGridColumn In row.Band.Columns.List
                    m_Cells.Add(New UltraGridCell(row, c))
                Next
            End If
        End Sub

        Friend Shared Function Empty(ByVal row As UltraGridRow) As CellsCollection
            Return New CellsCollection(row)
        End Function

        ''' <summary>Adds cells for columns the band gained after the row was made.</summary>
        Private Sub Sync()
            If m_Row.IsGroupByRow OrElse m_Row.Band Is Nothing Then Return
            If m_Cells.Count = m_Row.Band.Columns.Count Then Return
            For Each c As UltraGridColumn In m_Row.Band.Columns.List
                If Not m_Cells.Exists(Function(x) x.Column Is c) Then m_Cells.Add(New UltraGridCell(m_Row, c))
            Next
            m_Cells.RemoveAll(Function(x) Not m_Row.Band.Columns.List.Contains(x.Column))
            m_Cells.Sort(Function(a, b) a.Column.Index.CompareTo(b.Column.Index))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Sync()
                Return m_Cells.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                Sync()
                Return m_Cells(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridCell
            Get
                Sync()
                For Each c As UltraGridCell In m_Cells
                    If String.Equals(c.Column.Key, key, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                Throw New KeyNotFoundException("Key not found: " & key)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal column As UltraGridColumn) As UltraGridCell
            Get
                Sync()
                For Each c As UltraGridCell In m_Cells
                    If c.Column Is column Then Return c
                Next
                Throw New KeyNotFoundException("Column not in this band: " & If(column Is Nothing, "", column.Key))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Sync()
            Return m_Cells.GetEnumerator()
        End Function
    End Class

    Public Class SelectedCellsCollection
        Implements IEnumerable

        Private ReadOnly m_Cells As List(Of UltraGridCell)

        Friend Sub New(ByVal cells As List(Of UltraGridCell))
            m_Cells = cells
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Cells.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                Return m_Cells(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Cells.GetEnumerator()
        End Function
    End Class

    Public Class SelectedRowsCollection
        Implements IEnumerable

        Private ReadOnly m_Rows As List(Of UltraGridRow)

        Friend Sub New(ByVal rows As List(Of UltraGridRow))
            m_Rows = rows
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
            Get
                Return m_Rows(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Rows.GetEnumerator()
        End Function
    End Class

    ''' <summary>What is selected in a grid.</summary>
    Public Class Selected
        Private ReadOnly m_Grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_Grid = grid
        End Sub

        Public ReadOnly Property Cells As SelectedCellsCollection
            Get
                Return New SelectedCellsCollection(m_Grid.GetSelectedCells())
            End Get
        End Property

        Public ReadOnly Property Rows As SelectedRowsCollection
            Get
                Return New SelectedRowsCollection(m_Grid.GetSelectedRows())
            End Get
        End Property
    End Class

End Namespace
