' Sort state lives in the three fields, which the Core property overrides report back to
' BindingList and the bound grid. ApplySortCore reorders the wrapped list in place and records
' that state. RemoveSortCore only clears the state and leaves the items in their sorted order.
Imports System.ComponentModel

''' <summary>
''' A BindingList that a bound DataGridView can sort by clicking a column header: ApplySort orders
''' the items by the property's values (IComparable, else their text) and the list raises Reset.
''' </summary>
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    Private _isSorted As Boolean
    Private _sortDirection As ListSortDirection = ListSortDirection.Ascending
    Private _sortProperty As PropertyDescriptor

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal list As IList(Of T))
        MyBase.New(list)
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _sortProperty
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
        ' Me.Items is the list passed to the constructor. When that list is not a List(Of T), such
        ' as an array, the method returns here, so nothing is sorted and no state is recorded.
        Dim items As List(Of T) = TryCast(Me.Items, List(Of T))
        If items Is Nothing Then Exit Sub
        _sortProperty = prop
        _sortDirection = direction
        ' The sort raises no per-item change events, so the single Reset afterwards makes bound
        ' controls reread every row.
        items.Sort(Function(x As T, y As T) As Integer
                       Dim r As Integer = CompareValues(prop.GetValue(x), prop.GetValue(y))
                       ' Negating the result also moves Nothing values, which CompareValues ranks
                       ' lowest, to the end.
                       Return If(direction = ListSortDirection.Descending, -r, r)
                   End Function)
        _isSorted = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub RemoveSortCore()
        _isSorted = False
        _sortProperty = Nothing
        _sortDirection = ListSortDirection.Ascending
    End Sub

    Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
        If a Is Nothing AndAlso b Is Nothing Then Return 0
        If a Is Nothing Then Return -1
        If b Is Nothing Then Return 1
        ' Values of different types, or values that are not IComparable, are compared by their
        ' text. For example, 10 against "9" compares "10" with "9", so 10 sorts first.
        If TypeOf a Is IComparable AndAlso a.GetType() Is b.GetType() Then
            Return DirectCast(a, IComparable).CompareTo(b)
        End If
        Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
    End Function
End Class
