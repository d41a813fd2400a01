' Stand-in (not the vendor's code): the grid's layout objects (layout, override settings, bands,
' columns, headers, scroll regions), written from the project's calls. Settings are read by the
' UltraGrid when it lays out its DataGridView; a change made after binding is applied at once.
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>Settings that apply to a whole layout or to one band (band settings win).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class UltraGridOverride
        Public Property CellAppearance As New Appearance()
        Public Property HeaderAppearance As New Appearance()
        Public Property ActiveCellAppearance As New Appearance()
        Public Property ActiveRowAppearance As New Appearance()
        Public Property SelectedCellAppearance As New Appearance()
        Public Property SelectedRowAppearance As New Appearance()
        Public Property RowAppearance As New Appearance()
        Public Property CardAreaAppearance As New Appearance()
        Public Property GroupByRowAppearance As New Appearance()
        Public Property TemplateAddRowAppearance As New Appearance()
        Public Property AllowAddNew As AllowAddNew = AllowAddNew.Default
        Public Property AllowDelete As DefaultableBoolean = DefaultableBoolean.Default
        Public Property AllowUpdate As DefaultableBoolean = DefaultableBoolean.Default
        Public Property AllowGroupBy As DefaultableBoolean = DefaultableBoolean.Default
        Public Property AllowRowFiltering As DefaultableBoolean = DefaultableBoolean.Default
        Public Property AllowRowSummaries As AllowRowSummaries = AllowRowSummaries.Default
        Public Property AllowColMoving As AllowColMoving = AllowColMoving.Default
        Public Property AllowColSizing As AllowColSizing = AllowColSizing.Default
        Public Property AllowColSwapping As AllowColSwapping = AllowColSwapping.Default
        Public Property CellClickAction As CellClickAction = CellClickAction.Default
        Public Property CellDisplayStyle As CellDisplayStyle = CellDisplayStyle.Default
        Public Property CellMultiLine As DefaultableBoolean = DefaultableBoolean.Default
        Public Property CellPadding As Integer = -1
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode = ColumnAutoSizeMode.Default
        Public Property ColumnSizingArea As ColumnSizingArea = ColumnSizingArea.Default
        Public Property DefaultRowHeight As Integer = -1
        Public Property HeaderClickAction As HeaderClickAction = HeaderClickAction.Default
        Public Property HeaderStyle As HeaderStyle = HeaderStyle.Default
        Public Property RowSelectorStyle As HeaderStyle = HeaderStyle.Default
        Public Property NullText As String = Nothing
        Public Property RowSelectors As DefaultableBoolean = DefaultableBoolean.Default
        Public Property RowSizing As RowSizing = RowSizing.Default
        Public Property RowSizingArea As RowSizingArea = RowSizingArea.Default
        Public Property RowSizingAutoMaxLines As Integer = 0
        Public Property SelectTypeCell As SelectType = SelectType.Default
        Public Property SelectTypeCol As SelectType = SelectType.Default
        Public Property SelectTypeRow As SelectType = SelectType.Default
        Public Property BorderStyleCell As UIElementBorderStyle = UIElementBorderStyle.Default
        Public Property BorderStyleRow As UIElementBorderStyle = UIElementBorderStyle.Default
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class GroupByBox
        Public Property Hidden As Boolean
        Public Property Prompt As String = "Drag a column header here to group by that column."
        Public Property Appearance As New Appearance()
        Public Property BandLabelAppearance As New Appearance()
        Public Property PromptAppearance As New Appearance()
        Public Property BorderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class AddNewBox
        Public Property Hidden As Boolean = True
        Public Property Prompt As String = "Add..."
    End Class

    ''' <summary>A vertical scroll region; the stand-in has exactly one.</summary>
    Public Class RowScrollRegion
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A horizontal scroll region; the stand-in has exactly one.</summary>
    Public Class ColScrollRegion
        Private ReadOnly m_Layout As UltraGridLayout

        Friend Sub New(ByVal layout As UltraGridLayout)
            m_Layout = layout
        End Sub

        ''' <summary>The width the cells can use: the grid's client width less row selectors and a vertical scroll bar.</summary>
        Public Function GetClientWidth(ByVal rowScrollRegion As RowScrollRegion) As Integer
            Dim g As UltraGrid = m_Layout.Grid
            If g Is Nothing Then Return 0
            Return g.GetCellAreaWidth()
        End Function
    End Class

    Public Class ColScrollRegionsCollection
        Private ReadOnly m_Region As ColScrollRegion

        Friend Sub New(ByVal layout As UltraGridLayout)
            m_Region = New ColScrollRegion(layout)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ColScrollRegion
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException("index")
                Return m_Region
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    Public Class RowScrollRegionsCollection
        Private ReadOnly m_Region As New RowScrollRegion()

        Default Public ReadOnly Property Item(ByVal index As Integer) As RowScrollRegion
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException("index")
                Return m_Region
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    ''' <summary>The whole display layout of a grid.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class UltraGridLayout
        Private m_Override As New UltraGridOverride()
        Private ReadOnly m_Bands As BandsCollection
        Private ReadOnly m_ValueLists As New ValueListsCollection()
        Private ReadOnly m_ColRegions As ColScrollRegionsCollection
        Private ReadOnly m_RowRegions As New RowScrollRegionsCollection()
        Private m_ViewStyleBand As ViewStyleBand = ViewStyleBand.Vertical
        Private m_AutoFitStyle As AutoFitStyle = AutoFitStyle.None
        Private m_Scrollbars As Scrollbars = Scrollbars.Default
        Private m_BorderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
        Private m_Appearance As New Appearance()

        Friend Sub New(ByVal grid As UltraGrid)
            Me.Grid = grid
            m_Bands = New BandsCollection(Me)
            m_ColRegions = New ColScrollRegionsCollection(Me)
        End Sub

        <Browsable(False)>
        Public ReadOnly Property Grid As UltraGrid

        Public Property Appearance As Appearance
            Get
                Return m_Appearance
            End Get
            Set(ByVal value As Appearance)
                m_Appearance = If(value, New Appearance())
                Changed()
            End Set
        End Property

        Public Property Override As UltraGridOverride
            Get
                Return m_Override
            End Get
            Set(ByVal value As UltraGridOverride)
                m_Override = If(value, New UltraGridOverride())
                Changed()
            End Set
        End Property

        Public ReadOnly Property Bands As BandsCollection
            Get
                Return m_Bands
            End Get
        End Property

        ''' <summary>Designer code adds its preset bands here (the first becomes band 0).</summary>
        Public ReadOnly Property BandsSerializer As BandsSerializer
            Get
                Return New BandsSerializer(m_Bands)
            End Get
        End Property

        Public ReadOnly Property ValueLists As ValueListsCollection
            Get
                Return m_ValueLists
            End Get
        End Property

        Public ReadOnly Property ColScrollRegions As ColScrollRegionsCollection
            Get
                Return m_ColRegions
            End Get
        End Property

        Public ReadOnly Property RowScrollRegions As RowScrollRegionsCollection
            Get
                Return m_RowRegions
            End Get
        End Property

        Public ReadOnly Property GroupByBox As New GroupByBox()
        Public ReadOnly Property AddNewBox As New AddNewBox()
        Public Property CaptionAppearance As New Appearance()
        Public Property CaptionVisible As DefaultableBoolean = DefaultableBoolean.Default
        Public Property MaxColScrollRegions As Integer = 1
        Public Property MaxRowScrollRegions As Integer = 1
        Public Property ScrollBounds As ScrollBounds = ScrollBounds.ScrollToLastItem
        Public Property ScrollStyle As ScrollStyle = ScrollStyle.Deferred
        Public Property ViewStyle As ViewStyle = ViewStyle.MultiBand

        Public Property ViewStyleBand As ViewStyleBand
            Get
                Return m_ViewStyleBand
            End Get
            Set(ByVal value As ViewStyleBand)
                If m_ViewStyleBand = value Then Return
                m_ViewStyleBand = value
                If Grid IsNot Nothing Then Grid.RebuildRows()
            End Set
        End Property

        Public Property AutoFitStyle As AutoFitStyle
            Get
                Return m_AutoFitStyle
            End Get
            Set(ByVal value As AutoFitStyle)
                m_AutoFitStyle = value
                Changed()
            End Set
        End Property

        Public Property Scrollbars As Scrollbars
            Get
                Return m_Scrollbars
            End Get
            Set(ByVal value As Scrollbars)
                m_Scrollbars = value
                Changed()
            End Set
        End Property

        Public Property BorderStyle As UIElementBorderStyle
            Get
                Return m_BorderStyle
            End Get
            Set(ByVal value As UIElementBorderStyle)
                m_BorderStyle = value
                Changed()
            End Set
        End Property

        ''' <summary>The grid's main element; ElementFromPoint finds the cell, header or row under a point.</summary>
        <Browsable(False)>
        Public ReadOnly Property UIElement As UIElement
            Get
                Return New GridUIElement(Grid)
            End Get
        End Property

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.ApplyLayout()
        End Sub
    End Class

    ''' <summary>The element of a whole grid: hit-tests the DataGridView.</summary>
    Friend Class GridUIElement
        Inherits UIElement

        Private ReadOnly m_Grid As UltraGrid

        Public Sub New(ByVal grid As UltraGrid)
            MyBase.New(Nothing, If(grid Is Nothing, Rectangle.Empty, grid.ClientRectangle), grid)
            m_Grid = grid
            Me.Control = grid
        End Sub

        Public Overrides Function ElementFromPoint(ByVal point As Point) As UIElement
            If m_Grid Is Nothing Then Return Nothing
            Return m_Grid.ElementAt(point, Me)
        End Function
    End Class

    Public Class BandsSerializer
        Private ReadOnly m_Bands As BandsCollection

        Friend Sub New(ByVal bands As BandsCollection)
            m_Bands = bands
        End Sub

        Public Sub Add(ByVal band As UltraGridBand)
            m_Bands.AddBand(band)
        End Sub
    End Class

    Public Class BandsCollection
        Implements IEnumerable

        Private ReadOnly m_Layout As UltraGridLayout
        Private ReadOnly m_Bands As New List(Of UltraGridBand)

        Friend Sub New(ByVal layout As UltraGridLayout)
            m_Layout = layout
        End Sub

        Friend Sub AddBand(ByVal band As UltraGridBand)
            ' A band made on first use (before designer code added its preset band) gives way to it.
            If m_Bands.Count = 1 AndAlso m_Bands(0).AutoCreated AndAlso m_Bands(0).Columns.Count = 0 Then m_Bands.Clear()
            band.Layout = m_Layout
            m_Bands.Add(band)
        End Sub

        ''' <summary>Band 0 (made on first use when nothing is bound yet).</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
            Get
                If index = 0 AndAlso m_Bands.Count = 0 Then
                    Dim b As New UltraGridBand("", -1)
                    b.AutoCreated = True
                    AddBand(b)
                End If
                Return m_Bands(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridBand
            Get
                For Each b As UltraGridBand In m_Bands
                    If String.Equals(b.Key, key, StringComparison.OrdinalIgnoreCase) Then Return b
                Next
                Throw New KeyNotFoundException("Key not found: " & key)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Bands.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Bands.GetEnumerator()
        End Function
    End Class

    Public Class UltraGridBand
        Private ReadOnly m_Columns As ColumnsCollection
        Private ReadOnly m_Sorted As SortedColumnsCollection
        Private m_Override As New UltraGridOverride()
        Private m_ColHeaderLines As Integer = 1

        Public Sub New(ByVal key As String, ByVal parentIndex As Integer)
            Me.Key = key
            Me.ParentIndex = parentIndex
            m_Columns = New ColumnsCollection(Me)
            m_Sorted = New SortedColumnsCollection(Me)
        End Sub

        Public Property Key As String
        Public ReadOnly Property ParentIndex As Integer
        Friend Property Layout As UltraGridLayout
        Friend Property AutoCreated As Boolean

        Public Property Override As UltraGridOverride
            Get
                Return m_Override
            End Get
            Set(ByVal value As UltraGridOverride)
                m_Override = If(value, New UltraGridOverride())
                If Layout IsNot Nothing Then Layout.Changed()
            End Set
        End Property

        Public ReadOnly Property Columns As ColumnsCollection
            Get
                Return m_Columns
            End Get
        End Property

        ''' <summary>The columns the rows are sorted (and possibly grouped) by.</summary>
        Public ReadOnly Property SortedColumns As SortedColumnsCollection
            Get
                Return m_Sorted
            End Get
        End Property

        Public Property ColHeaderLines As Integer
            Get
                Return m_ColHeaderLines
            End Get
            Set(ByVal value As Integer)
                m_ColHeaderLines = Math.Max(1, value)
                If Layout IsNot Nothing Then Layout.Changed()
            End Set
        End Property

        Friend ReadOnly Property Grid As UltraGrid
            Get
                If Layout Is Nothing Then Return Nothing
                Return Layout.Grid
            End Get
        End Property
    End Class

    ''' <summary>The sort (and group-by) columns of a band.</summary>
    Public Class SortedColumnsCollection
        Implements IEnumerable

        Private ReadOnly m_Band As UltraGridBand
        Private ReadOnly m_Columns As New List(Of UltraGridColumn)

        Friend Sub New(ByVal band As UltraGridBand)
            m_Band = band
        End Sub

        Public Function Add(ByVal key As String, ByVal descending As Boolean, ByVal groupBy As Boolean) As UltraGridColumn
            Return Add(m_Band.Columns(key), descending, groupBy)
        End Function

        Public Function Add(ByVal key As String, ByVal descending As Boolean) As UltraGridColumn
            Return Add(key, descending, False)
        End Function

        Public Function Add(ByVal column As UltraGridColumn, ByVal descending As Boolean, ByVal groupBy As Boolean) As UltraGridColumn
            m_Columns.Remove(column)
            column.SortDescending = descending
            column.IsGroupByColumn = groupBy
            If groupBy Then
                ' Group-by columns come first, in the order they were added.
                Dim at As Integer = 0
                While at < m_Columns.Count AndAlso m_Columns(at).IsGroupByColumn
                    at += 1
                End While
                m_Columns.Insert(at, column)
            Else
                m_Columns.Add(column)
            End If
            If m_Band.Grid IsNot Nothing Then m_Band.Grid.RebuildRows()
            Return column
        End Function

        Public Sub Clear()
            For Each c As UltraGridColumn In m_Columns
                c.IsGroupByColumn = False
            Next
            m_Columns.Clear()
            If m_Band.Grid IsNot Nothing Then m_Band.Grid.RebuildRows()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
            Get
                Return m_Columns(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Columns.GetEnumerator()
        End Function
    End Class

    Public Class ColumnEnumerator
        Implements IEnumerator

        Private ReadOnly m_List As List(Of UltraGridColumn)
        Private m_Index As Integer = -1

        Friend Sub New(ByVal list As List(Of UltraGridColumn))
            m_List = New List(Of UltraGridColumn)(list)
        End Sub

        Public ReadOnly Property Current As UltraGridColumn
            Get
                Return m_List(m_Index)
            End Get
        End Property

        Private ReadOnly Property CurrentObject As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            m_Index += 1
            Return m_Index < m_List.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_Index = -1
        End Sub
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable

        Private ReadOnly m_Band As UltraGridBand
        Private ReadOnly m_Columns As New List(Of UltraGridColumn)

        Friend Sub New(ByVal band As UltraGridBand)
            m_Band = band
        End Sub

        Friend ReadOnly Property List As List(Of UltraGridColumn)
            Get
                Return m_Columns
            End Get
        End Property

        Public Function Add(ByVal key As String) As UltraGridColumn
            Dim c As New UltraGridColumn(key)
            Friend_Add(c)
            Return c
        End Function

        Friend Sub Friend_Add(ByVal c As UltraGridColumn)
            c.Band = m_Band
            m_Columns.Add(c)
        End Sub

        Public Function Exists(ByVal key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function

        Friend Function Find(ByVal key As String) As UltraGridColumn
            For Each c As UltraGridColumn In m_Columns
                If String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridColumn
            Get
                Dim c As UltraGridColumn = Find(key)
                If c Is Nothing Then Throw New KeyNotFoundException("Key not found: " & key)
                Return c
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
            Get
                Return m_Columns(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Columns.Count
            End Get
        End Property

        Public Function GetEnumerator() As ColumnEnumerator
            Return New ColumnEnumerator(m_Columns)
        End Function

        Private Function GetEnumeratorObject() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnHeader
        Private ReadOnly m_Column As UltraGridColumn
        Private m_Caption As String
        Private m_Appearance As New Appearance()

        Friend Sub New(ByVal column As UltraGridColumn)
            m_Column = column
        End Sub

        Public ReadOnly Property Column As UltraGridColumn
            Get
                Return m_Column
            End Get
        End Property

        ''' <summary>The header text; the column key where none is set.</summary>
        Public Property Caption As String
            Get
                Return If(m_Caption, m_Column.Key)
            End Get
            Set(ByVal value As String)
                m_Caption = value
                m_Column.Changed()
            End Set
        End Property

        Public Property Appearance As Appearance
            Get
                Return m_Appearance
            End Get
            Set(ByVal value As Appearance)
                m_Appearance = If(value, New Appearance())
                m_Column.Changed()
            End Set
        End Property

        Public Property ToolTipText As String
    End Class

    Public Class UltraGridColumn
        Private ReadOnly m_Header As ColumnHeader
        Private m_CellAppearance As New Appearance()
        Private m_Width As Integer = 100
        Private m_Hidden As Boolean
        Private m_Style As ColumnStyle = ColumnStyle.Default
        Private m_Activation As Activation = Activation.AllowEdit
        Private m_ValueList As ValueList
        Private m_CellMultiLine As DefaultableBoolean = DefaultableBoolean.Default

        Public Sub New(ByVal key As String)
            Me.Key = key
            m_Header = New ColumnHeader(Me)
        End Sub

        Public Property Key As String
        Public Property DataType As Type = GetType(String)
        Public Property Tag As Object
        Public Property VertScrollBar As Boolean
        Public Property Nullable As Boolean = True
        Friend Property Band As UltraGridBand
        Friend Property Descriptor As PropertyDescriptor
        Friend Property SortDescending As Boolean
        Friend Property IsGroupByColumn As Boolean
        Friend Property GridColumn As DataGridViewColumn

        Public ReadOnly Property Header As ColumnHeader
            Get
                Return m_Header
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If Band Is Nothing Then Return -1
                Return Band.Columns.List.IndexOf(Me)
            End Get
        End Property

        Public Property CellAppearance As Appearance
            Get
                Return m_CellAppearance
            End Get
            Set(ByVal value As Appearance)
                m_CellAppearance = If(value, New Appearance())
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                If GridColumn IsNot Nothing AndAlso GridColumn.DataGridView IsNot Nothing Then Return GridColumn.Width
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = Math.Max(2, value)
                If GridColumn IsNot Nothing Then GridColumn.Width = m_Width
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return m_Hidden
            End Get
            Set(ByVal value As Boolean)
                m_Hidden = value
                Changed()
            End Set
        End Property

        Public Property Style As ColumnStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As ColumnStyle)
                m_Style = value
                Changed()
            End Set
        End Property

        Public Property CellActivation As Activation
            Get
                Return m_Activation
            End Get
            Set(ByVal value As Activation)
                m_Activation = value
                Changed()
            End Set
        End Property

        Public Property ValueList As ValueList
            Get
                Return m_ValueList
            End Get
            Set(ByVal value As ValueList)
                m_ValueList = value
                Changed()
            End Set
        End Property

        Public Property CellMultiLine As DefaultableBoolean
            Get
                Return m_CellMultiLine
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_CellMultiLine = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            If Band IsNot Nothing AndAlso Band.Grid IsNot Nothing Then Band.Grid.ApplyColumn(Me)
        End Sub

        Public Overrides Function ToString() As String
            Return Key
        End Function
    End Class

End Namespace
