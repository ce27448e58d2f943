Imports System.ComponentModel

Namespace Wellalor.RevitAddin.Tables
    ''' <summary>
    ''' Binding list that a bound grid can sort by one of the items' properties.
    ''' </summary>
    Public Class SortedBindingList(Of T)
        Inherits BindingList(Of T)

        ''' <summary>
        ''' This sort state is reported to a bound grid through the Core properties below. Only
        ''' ApplySortCore sets it.
        ''' </summary>
        Private _isSorted As Boolean
        Private _sortDirection As ListSortDirection
        Private _sortProperty As PropertyDescriptor

        Public Sub New(items As IEnumerable(Of T))
            ' ToList hands the base class a new list, so later changes to the source sequence are
            ' not seen here, and changes here do not reach it.
            MyBase.New(items.ToList())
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

        Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
            ' Keys are compared with Comparer(Of Object).Default, which needs values implementing
            ' IComparable; Nothing sorts before any value. OrderBy is stable, so rows with equal
            ' keys keep their previous order.
            Dim keyOf As Func(Of T, Object) = Function(item) prop.GetValue(item)
            Dim sorted As List(Of T) = If(direction = ListSortDirection.Ascending,
                                          Items.OrderBy(keyOf, Comparer(Of Object).Default),
                                          Items.OrderByDescending(keyOf, Comparer(Of Object).Default)).ToList()
            ' Items is the list the BindingList wraps, so the refill raises no per-item events.
            ' The Reset below makes bound controls reread every row.
            Items.Clear()
            For Each item As T In sorted
                Items.Add(item)
            Next
            _sortProperty = prop
            _sortDirection = direction
            _isSorted = True
            OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
        End Sub

        Protected Overrides Sub RemoveSortCore()
            ' Only the flags are cleared. The items stay in their last sorted order.
            _isSorted = False
            _sortProperty = Nothing
        End Sub
    End Class
End Namespace
