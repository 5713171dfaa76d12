Imports System.ComponentModel

''' <summary>
''' A binding list that a DataGridView can sort by clicking a column header: the items are ordered
''' by the value of the clicked property, ascending or descending.
''' </summary>
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    Private m_isSorted As Boolean
    Private m_sortProperty As PropertyDescriptor
    Private m_sortDirection As ListSortDirection

    Public Sub New(ByVal items As IList(Of T))
        ' The items are copied into a new List(Of T). Sorting therefore never reorders the
        ' caller's list, and Items is a List(Of T) for the cast in ApplySortCore.
        MyBase.New(New List(Of T)(items))
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return m_isSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return m_sortProperty
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return m_sortDirection
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
        Dim list As List(Of T) = CType(Items, List(Of T))
        list.Sort(Function(a, b)
                      ' Comparer.Default compares through IComparable and puts a null before any
                      ' other value. It throws when the values cannot be compared. Descending
                      ' order just negates the result.
                      Dim result As Integer = Comparer.Default.Compare(prop.GetValue(a), prop.GetValue(b))
                      Return If(direction = ListSortDirection.Ascending, result, -result)
                  End Function)
        m_sortProperty = prop
        m_sortDirection = direction
        m_isSorted = True
        ' Reset makes a bound grid re-read the whole list after the in-place sort.
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    ''' <summary>
    ''' Clears only the sort state; the items keep their sorted order.
    ''' </summary>
    Protected Overrides Sub RemoveSortCore()
        m_isSorted = False
        m_sortProperty = Nothing
    End Sub
End Class
