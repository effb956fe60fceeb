' Stand-in for Equin's BindingListView library, written from the program's own calls because the package registry
' here does not serve it. A working view over a list: it filters (a predicate) and sorts (a comparer, a sort
' string such as "Name ASC, Code DESC", or a BindingSource/DataGridView sort) without changing the list's order,
' and hands each visible item out wrapped in an ObjectView(Of T). Adding and removing through the view changes
' the list underneath. Binding (BindingSource, DataGridView, ComboBox) sees the properties of T.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Equin.ApplicationFramework

    ''' <summary>One item of a BindingListView: the wrapped object.</summary>
    Public Class ObjectView(Of T)
        ''' <summary>
        ''' Unlike the library's ObjectView, which also implements IEditableObject and
        ''' INotifyPropertyChanged, this stub only holds the object, so an edit made through a bound
        ''' grid goes straight to the object and cannot be cancelled.
        ''' </summary>
        Private ReadOnly objectValue As T

        Public Sub New(obj As T)
            objectValue = obj
        End Sub

        Public ReadOnly Property [Object] As T
            Get
                Return objectValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return If(objectValue Is Nothing, String.Empty, objectValue.ToString())
        End Function
    End Class

    ''' <summary>A filtered, sorted view over a list of T.</summary>
    Public Class BindingListView(Of T)
        Implements IBindingListView, ITypedList

        Private ReadOnly source As IList(Of T)
        Private ReadOnly views As New List(Of ObjectView(Of T))
        ' One ObjectView per object, so Current and Position stay on the same item across refreshes.
        Private ReadOnly wrappers As New Dictionary(Of Object, ObjectView(Of T))(New ReferenceComparer())
        Private filterValue As Predicate(Of T)
        Private comparerValue As IComparer(Of T)
        Private sortDescriptions As ListSortDescriptionCollection
        Private sortText As String = String.Empty
        Private itemProperties As PropertyDescriptorCollection

        Public Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged

        Public Sub New(list As IList(Of T))
            source = If(list, New List(Of T)())
            Refresh()
        End Sub

#Region "Filter and sort"
        ''' <summary>Shows only the items for which filter is True.</summary>
        Public Sub ApplyFilter(filter As Predicate(Of T))
            filterValue = filter
            Refresh()
        End Sub

        ''' <summary>Shows every item again.</summary>
        Public Sub RemoveFilter() Implements IBindingListView.RemoveFilter
            filterValue = Nothing
            Refresh()
        End Sub

        ''' <summary>Sorts the view with comparer.</summary>
        Public Sub ApplySort(comparer As IComparer(Of T))
            comparerValue = comparer
            sortDescriptions = Nothing
            sortText = String.Empty
            Refresh()
        End Sub

        ''' <summary>Sorts by property names, e.g. "Name ASC, ICAO_Code DESC" (ASC when omitted); empty removes the sort.</summary>
        Public Property Sort As String
            Get
                Return sortText
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    RemoveSort()
                    Return
                End If
                Dim props = GetItemProperties(Nothing)
                Dim list As New List(Of ListSortDescription)
                For Each part In value.Split(","c)
                    Dim words = part.Trim().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If words.Length = 0 Then Continue For
                    Dim name = words(0).Trim("["c, "]"c)
                    Dim prop = props.Find(name, True)
                    If prop Is Nothing Then Throw New ArgumentException("No property '" & name & "' on " & GetType(T).Name & ".")
                    Dim dir = If(words.Length > 1 AndAlso words(1).Equals("DESC", StringComparison.OrdinalIgnoreCase), ListSortDirection.Descending, ListSortDirection.Ascending)
                    list.Add(New ListSortDescription(prop, dir))
                Next
                ApplySort(New ListSortDescriptionCollection(list.ToArray()))
                sortText = value
            End Set
        End Property

        Public Sub ApplySort(sorts As ListSortDescriptionCollection) Implements IBindingListView.ApplySort
            sortDescriptions = sorts
            comparerValue = Nothing
            sortText = String.Join(", ", sorts.Cast(Of ListSortDescription)().Select(Function(s) s.PropertyDescriptor.Name & If(s.SortDirection = ListSortDirection.Descending, " DESC", " ASC")))
            Refresh()
        End Sub

        Public Sub ApplySort([property] As PropertyDescriptor, direction As ListSortDirection) Implements IBindingList.ApplySort
            ApplySort(New ListSortDescriptionCollection({New ListSortDescription([property], direction)}))
        End Sub

        Public Sub RemoveSort() Implements IBindingList.RemoveSort
            comparerValue = Nothing
            sortDescriptions = Nothing
            sortText = String.Empty
            Refresh()
        End Sub

        ''' <summary>Rebuilds the visible items from the list, then tells the binding to reread them.</summary>
        Public Sub Refresh()
            Dim items As New List(Of T)
            For Each entry As T In source
                If filterValue Is Nothing OrElse Passes(entry) Then items.Add(entry)
            Next
            If comparerValue IsNot Nothing Then
                items = items.OrderBy(Function(x) x, comparerValue).ToList()
            ElseIf sortDescriptions IsNot Nothing AndAlso sortDescriptions.Count > 0 Then
                items = items.OrderBy(Function(x) x, New DescriptionComparer(sortDescriptions)).ToList()
            End If
            views.Clear()
            Dim keep As New HashSet(Of Object)(New ReferenceComparer())
            For Each entry As T In items
                Dim v As ObjectView(Of T) = Nothing
                If entry Is Nothing OrElse Not wrappers.TryGetValue(entry, v) Then
                    v = New ObjectView(Of T)(entry)
                    If entry IsNot Nothing Then wrappers(entry) = v
                End If
                views.Add(v)
                If entry IsNot Nothing Then keep.Add(entry)
            Next
            For Each k In wrappers.Keys.Where(Function(o) Not keep.Contains(o)).ToList()
                wrappers.Remove(k)
            Next
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, -1))
        End Sub

        ''' <summary>An item whose filter test throws is left out.</summary>
        Private Function Passes(item As T) As Boolean
            Try
                Return filterValue(item)
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region

#Region "Items"
        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return views.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ObjectView(Of T)
            Get
                Return views(index)
            End Get
        End Property

        ''' <summary>The list under the view.</summary>
        Public ReadOnly Property DataSource As IList(Of T)
            Get
                Return source
            End Get
        End Property

        Private Property IList_Item(index As Integer) As Object Implements IList.Item
            Get
                Return views(index)
            End Get
            Set(value As Object)
                Dim obj = Unwrap(value)
                Dim at = source.IndexOf(views(index).Object)
                If at >= 0 Then source(at) = obj Else source.Add(obj)
                Refresh()
            End Set
        End Property

        Private Function Unwrap(value As Object) As T
            If TypeOf value Is ObjectView(Of T) Then Return DirectCast(value, ObjectView(Of T)).Object
            Return CType(value, T)
        End Function

        ''' <summary>Index of an ObjectView or of a plain T in the view; -1 when not shown.</summary>
        Public Function IndexOf(value As Object) As Integer Implements IList.IndexOf
            If TypeOf value Is ObjectView(Of T) Then Return views.IndexOf(DirectCast(value, ObjectView(Of T)))
            If value Is Nothing OrElse Not TypeOf value Is T Then Return -1
            For i As Integer = 0 To views.Count - 1
                If Object.Equals(views(i).Object, value) Then Return i
            Next
            Return -1
        End Function

        Public Function Contains(value As Object) As Boolean Implements IList.Contains
            Return IndexOf(value) >= 0
        End Function

        ''' <summary>Adds the object (or the ObjectView's object) to the end of the list.</summary>
        Public Function Add(value As Object) As Integer Implements IList.Add
            Dim obj = Unwrap(value)
            source.Add(obj)
            Refresh()
            Return IndexOf(obj)
        End Function

        ''' <summary>Inserts into the list just before the item shown at index (or at the end).</summary>
        Public Sub Insert(index As Integer, value As Object) Implements IList.Insert
            Dim obj = Unwrap(value)
            Dim at As Integer = If(index >= 0 AndAlso index < views.Count, source.IndexOf(views(index).Object), -1)
            If at >= 0 Then source.Insert(at, obj) Else source.Add(obj)
            Refresh()
        End Sub

        ''' <summary>Removes the object (or the ObjectView's object) from the list.</summary>
        Public Sub Remove(value As Object) Implements IList.Remove
            If value Is Nothing Then Return
            source.Remove(Unwrap(value))
            Refresh()
        End Sub

        Public Sub RemoveAt(index As Integer) Implements IList.RemoveAt
            source.Remove(views(index).Object)
            Refresh()
        End Sub

        Public Sub Clear() Implements IList.Clear
            source.Clear()
            Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return views.ToList().GetEnumerator()
        End Function

        Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
            DirectCast(views, ICollection).CopyTo(array, index)
        End Sub

        Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property
#End Region

#Region "Binding interfaces"
        Public ReadOnly Property AllowNew As Boolean Implements IBindingList.AllowNew
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property AllowEdit As Boolean Implements IBindingList.AllowEdit
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property AllowRemove As Boolean Implements IBindingList.AllowRemove
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsChangeNotification As Boolean Implements IBindingList.SupportsChangeNotification
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsSearching As Boolean Implements IBindingList.SupportsSearching
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsSorting As Boolean Implements IBindingList.SupportsSorting
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsAdvancedSorting As Boolean Implements IBindingListView.SupportsAdvancedSorting
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFiltering As Boolean Implements IBindingListView.SupportsFiltering
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property IsSorted As Boolean Implements IBindingList.IsSorted
            Get
                Return comparerValue IsNot Nothing OrElse (sortDescriptions IsNot Nothing AndAlso sortDescriptions.Count > 0)
            End Get
        End Property

        Public ReadOnly Property SortProperty As PropertyDescriptor Implements IBindingList.SortProperty
            Get
                If sortDescriptions Is Nothing OrElse sortDescriptions.Count = 0 Then Return Nothing
                Return sortDescriptions(0).PropertyDescriptor
            End Get
        End Property

        Public ReadOnly Property SortDirection As ListSortDirection Implements IBindingList.SortDirection
            Get
                If sortDescriptions Is Nothing OrElse sortDescriptions.Count = 0 Then Return ListSortDirection.Ascending
                Return sortDescriptions(0).SortDirection
            End Get
        End Property

        Public ReadOnly Property SortDescriptionsCollection As ListSortDescriptionCollection Implements IBindingListView.SortDescriptions
            Get
                Return sortDescriptions
            End Get
        End Property

        ''' <summary>Filtering is by predicate (ApplyFilter); a filter string can only be cleared.</summary>
        Public Property Filter As String Implements IBindingListView.Filter
            Get
                Return Nothing
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then Throw New NotSupportedException("Use ApplyFilter with a predicate.")
                RemoveFilter()
            End Set
        End Property

        Public Function AddNew() As Object Implements IBindingList.AddNew
            Throw New NotSupportedException()
        End Function

        Public Sub AddIndex([property] As PropertyDescriptor) Implements IBindingList.AddIndex
        End Sub

        Public Sub RemoveIndex([property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
        End Sub

        Public Function Find([property] As PropertyDescriptor, key As Object) As Integer Implements IBindingList.Find
            For i As Integer = 0 To views.Count - 1
                If Object.Equals([property].GetValue(views(i).Object), key) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The properties of T, read through each ObjectView.</summary>
        Public Function GetItemProperties(listAccessors As PropertyDescriptor()) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties
            If listAccessors IsNot Nothing AndAlso listAccessors.Length > 0 Then
                Return TypeDescriptor.GetProperties(listAccessors(listAccessors.Length - 1).PropertyType)
            End If
            If itemProperties Is Nothing Then
                Dim props As New List(Of PropertyDescriptor)
                For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(T))
                    props.Add(New ViewPropertyDescriptor(p))
                Next
                itemProperties = New PropertyDescriptorCollection(props.ToArray(), True)
            End If
            Return itemProperties
        End Function

        Public Function GetListName(listAccessors As PropertyDescriptor()) As String Implements ITypedList.GetListName
            Return GetType(T).Name
        End Function
#End Region

#Region "Helpers"
        ''' <summary>A property of T that also reads and writes through an ObjectView(Of T).</summary>
        Private Class ViewPropertyDescriptor
            Inherits PropertyDescriptor
            Private ReadOnly inner As PropertyDescriptor

            Public Sub New(inner As PropertyDescriptor)
                MyBase.New(inner)
                Me.inner = inner
            End Sub

            Private Shared Function Target(component As Object) As Object
                If TypeOf component Is ObjectView(Of T) Then Return DirectCast(component, ObjectView(Of T)).Object
                Return component
            End Function

            Public Overrides ReadOnly Property ComponentType As Type
                Get
                    Return GetType(ObjectView(Of T))
                End Get
            End Property

            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return inner.IsReadOnly
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType As Type
                Get
                    Return inner.PropertyType
                End Get
            End Property

            Public Overrides Function CanResetValue(component As Object) As Boolean
                Return inner.CanResetValue(Target(component))
            End Function

            Public Overrides Function GetValue(component As Object) As Object
                Dim t = Target(component)
                If t Is Nothing Then Return Nothing
                Return inner.GetValue(t)
            End Function

            Public Overrides Sub ResetValue(component As Object)
                inner.ResetValue(Target(component))
            End Sub

            Public Overrides Sub SetValue(component As Object, value As Object)
                inner.SetValue(Target(component), value)
            End Sub

            Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
                Return inner.ShouldSerializeValue(Target(component))
            End Function
        End Class

        ''' <summary>Compares by each sort description in turn (Nothing sorts first).</summary>
        Private Class DescriptionComparer
            Implements IComparer(Of T)
            Private ReadOnly sorts As ListSortDescriptionCollection

            Public Sub New(sorts As ListSortDescriptionCollection)
                Me.sorts = sorts
            End Sub

            Public Function Compare(x As T, y As T) As Integer Implements IComparer(Of T).Compare
                For Each s As ListSortDescription In sorts
                    Dim a = s.PropertyDescriptor.GetValue(x)
                    Dim b = s.PropertyDescriptor.GetValue(y)
                    Dim r As Integer
                    If a Is Nothing AndAlso b Is Nothing Then
                        r = 0
                    ElseIf a Is Nothing Then
                        r = -1
                    ElseIf b Is Nothing Then
                        r = 1
                    ElseIf TypeOf a Is IComparable Then
                        r = DirectCast(a, IComparable).CompareTo(b)
                    Else
                        r = String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
                    End If
                    If s.SortDirection = ListSortDirection.Descending Then r = -r
                    If r <> 0 Then Return r
                Next
                Return 0
            End Function
        End Class

        Private Class ReferenceComparer
            Implements IEqualityComparer(Of Object)

            Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return Object.ReferenceEquals(x, y)
            End Function

            Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return RuntimeHelpers.GetHashCode(obj)
            End Function
        End Class
#End Region

    End Class

End Namespace
