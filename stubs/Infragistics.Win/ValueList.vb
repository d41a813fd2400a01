' Stand-in (not the vendor's code): value lists of Infragistics.Win, written from the project's
' calls. A value list holds the choices of a drop-down (a grid column's list or a combo editor's
' items); each item has a data value, the text shown for it, a tag and an appearance.
Namespace Infragistics.Win

    Public Class ValueListItem
        Private m_Appearance As Appearance
        Private m_DisplayText As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal dataValue As Object)
            Me.DataValue = dataValue
        End Sub

        Public Sub New(ByVal dataValue As Object, ByVal displayText As String)
            Me.DataValue = dataValue
            Me.DisplayText = displayText
        End Sub

        Public Property DataValue As Object
        Public Property Tag As Object

        ''' <summary>The text shown; the data value's text where none is set.</summary>
        Public Property DisplayText As String
            Get
                If m_DisplayText IsNot Nothing Then Return m_DisplayText
                If DataValue Is Nothing OrElse TypeOf DataValue Is DBNull Then Return ""
                Return DataValue.ToString()
            End Get
            Set(ByVal value As String)
                m_DisplayText = value
            End Set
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

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    Public Class ValueListItemsCollection
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of ValueListItem)

        ''' <summary>Raised when items are added, removed or cleared.</summary>
        Public Event Changed As EventHandler

        Public Function Add(ByVal item As ValueListItem) As ValueListItem
            m_Items.Add(item)
            RaiseEvent Changed(Me, EventArgs.Empty)
            Return item
        End Function

        Public Function Add(ByVal dataValue As Object) As ValueListItem
            If TypeOf dataValue Is ValueListItem Then Return Add(CType(dataValue, ValueListItem))
            Return Add(New ValueListItem(dataValue))
        End Function

        Public Function Add(ByVal dataValue As Object, ByVal displayText As String) As ValueListItem
            Return Add(New ValueListItem(dataValue, displayText))
        End Function

        Public Sub AddRange(ByVal items() As ValueListItem)
            m_Items.AddRange(items)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Remove(ByVal item As ValueListItem)
            m_Items.Remove(item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Clear()
            m_Items.Clear()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ValueListItem
            Get
                Return m_Items(index)
            End Get
        End Property

        Public Function IndexOf(ByVal item As ValueListItem) As Integer
            Return m_Items.IndexOf(item)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    Public Class ValueList
        Private ReadOnly m_Items As New ValueListItemsCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Key As String
        Public Property Tag As Object

        Public ReadOnly Property ValueListItems As ValueListItemsCollection
            Get
                Return m_Items
            End Get
        End Property

        ''' <summary>The item whose data value equals value (Nothing when none does).</summary>
        Public Function FindByDataValue(ByVal value As Object) As ValueListItem
            For Each it As ValueListItem In m_Items
                If Object.Equals(it.DataValue, value) Then Return it
                If it.DataValue IsNot Nothing AndAlso value IsNot Nothing AndAlso it.DataValue.ToString() = value.ToString() Then Return it
            Next
            Return Nothing
        End Function

        ''' <summary>The item whose display text equals text (Nothing when none does).</summary>
        Public Function FindByDisplayText(ByVal text As String) As ValueListItem
            For Each it As ValueListItem In m_Items
                If String.Equals(it.DisplayText, text, StringComparison.CurrentCultureIgnoreCase) Then Return it
            Next
            Return Nothing
        End Function
    End Class

    Public Class ValueListsCollection
        Implements IEnumerable

        Private ReadOnly m_Lists As New List(Of ValueList)

        ''' <summary>Adds a value list under key; a key already there gives back the list it names.</summary>
        Public Function Add(ByVal key As String) As ValueList
            Dim existing As ValueList = Find(key)
            If existing IsNot Nothing Then Return existing
            Dim vl As New ValueList(key)
            m_Lists.Add(vl)
            Return vl
        End Function

        Public Function Exists(ByVal key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function

        Private Function Find(ByVal key As String) As ValueList
            For Each vl As ValueList In m_Lists
                If String.Equals(vl.Key, key, StringComparison.OrdinalIgnoreCase) Then Return vl
            Next
            Return Nothing
        End Function

        Default Public ReadOnly Property Item(ByVal key As String) As ValueList
            Get
                Dim vl As ValueList = Find(key)
                If vl Is Nothing Then Throw New KeyNotFoundException("Key not found: " & key)
                Return vl
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ValueList
            Get
                Return m_Lists(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Lists.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Lists.GetEnumerator()
        End Function
    End Class

End Namespace
