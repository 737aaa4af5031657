' Extends BindingList so that a bound view can sort and search by a property. ApplySortCore sorts
' the wrapped List in place with Compare, which negates OnComparison's result for descending
' order, and then raises a Reset change so bound views redraw. ResetSort sorts with a caller's
' comparison instead and leaves the list reported as unsorted. FindCore searches linearly by a
' property's value.
Imports System.ComponentModel

Public Class SortableBindingList(Of T As Class)
    Inherits BindingList(Of T)

    ''' <summary>
    ''' The Core properties report this state, and OnComparison reads _sortProperty.
    ''' </summary>
    Private _isSorted As Boolean
    Private _sortDirection As ListSortDirection
    Private _sortProperty As PropertyDescriptor

    Protected Overloads Overrides Function FindCore([property] As PropertyDescriptor, key As Object) As Integer

        For i As Integer = 0 To Count - 1
            Dim item As T = Me(i)
            ' Object.Equals accepts Nothing on either side. The first matching index wins, and -1
            ' means no match.
            If Object.Equals([property].GetValue(item), key) Then
                Return i
            End If
        Next
        Return -1

    End Function

    Public Sub New()
        _sortDirection = ListSortDirection.Ascending
    End Sub

    Public Sub New(list As IList(Of T))
        MyBase.New(list)
        _sortDirection = ListSortDirection.Ascending
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore() As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
        Get
            Return _sortProperty
        End Get
    End Property

    Protected Overrides Sub RemoveSortCore()
        _isSorted = False
        ' Restores the base class defaults for direction and property.
        _sortDirection = MyBase.SortDirectionCore
        _sortProperty = MyBase.SortPropertyCore
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        _sortProperty = prop
        _sortDirection = direction

        ' Only a wrapped List(Of T) can be sorted in place. Otherwise nothing is sorted, although
        ' the property and direction have already been stored.
        Dim list As List(Of T) = TryCast(Me.Items, List(Of T))
        If list Is Nothing Then
            Return
        End If

        list.Sort(AddressOf Compare)

        _isSorted = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides ReadOnly Property SupportsSearchingCore() As Boolean
        Get
            Return True
        End Get
    End Property


    Public Sub ResetSort(comparer As Comparison(Of T))
        _sortProperty = Nothing
        _sortDirection = ListSortDirection.Ascending

        Dim list As List(Of T) = TryCast(Me.Items, List(Of T))
        If list Is Nothing Then
            Return
        End If

        ' comparer is used as given, because _sortDirection was reset and Compare is not involved.
        list.Sort(comparer)
        _isSorted = False

        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub


    Private Function Compare(lhs As T, rhs As T) As Integer

        Dim result As Integer = OnComparison(lhs, rhs)
        If _sortDirection = ListSortDirection.Descending Then
            result = -result
        End If
        Return result

    End Function

    ''' <summary>
    ''' Nothing, for either the item or its property value, sorts before any value. IComparable
    ''' values compare themselves, and other values fall back to equality and then string order.
    ''' Example: Nothing, 3, 1 sorted ascending gives Nothing, 1, 3.
    ''' </summary>
    Private Function OnComparison(lhs As T, rhs As T) As Integer

        Try

            Dim lhsValue As Object = If(lhs Is Nothing, Nothing, _sortProperty.GetValue(lhs))
            Dim rhsValue As Object = If(rhs Is Nothing, Nothing, _sortProperty.GetValue(rhs))
            If lhsValue Is Nothing Then
                Return If(rhsValue Is Nothing, 0, -1)
            End If
            If rhsValue Is Nothing Then
                Return 1
            'first has value, second doesn't
            End If

            If TypeOf lhsValue Is IComparable Then
                Return DirectCast(lhsValue, IComparable).CompareTo(rhsValue)
            End If

            If lhsValue.Equals(rhsValue) Then
                Return 0
            'both are the same
            End If

            Return lhsValue.ToString().CompareTo(rhsValue.ToString())

        Catch

            ' Any failure, such as CompareTo given a value of another type, counts as equal
            ' instead of stopping the sort.
            Return 0

        End Try

    End Function


End Class
