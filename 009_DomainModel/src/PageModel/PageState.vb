' Carries a product-list page's paging, search, group and sort state across requests by storing
' the object in session under "PageState". The constructor copies the saved fields into a new
' instance, SaveState stores this instance itself, and RemoveState clears the key.
Imports Microsoft.VisualBasic
Imports System.Web

Namespace PageModel
Public Class PageState

    Public Property PageIndex As Integer

    Public ReadOnly Property SearchFilter() As String
        Get
            Return _searchFilter
        End Get
    End Property
    ''' <summary>
    ''' In this filter template, {0} is matched as a substring of SearchByName and {1} must equal
    ''' Code exactly.
    ''' </summary>
    Private ReadOnly _searchFilter As String = "(SearchByName like '%{0}%' OR Code = '{1}')"

    Public Property CustomerSearchText() As String
        Get
            Return _customerSearchText
        End Get
        Set(ByVal value As String)
            _customerSearchText = value
        End Set
    End Property
    Private _customerSearchText As String

    Public Property GroupID As Integer
    Public Property ItemsListTitle As String
    Public Property SortExpression As String
    Public Property SearchMode As Boolean


    Public Sub New()
        If HttpContext.Current.Session("PageState") IsNot Nothing Then
            ' A session value of another type makes TryCast return Nothing, and the next line then
            ' throws.
            Dim savedState As PageModel.PageState = TryCast(HttpContext.Current.Session("PageState"), PageModel.PageState)
            PageIndex = savedState.PageIndex
            CustomerSearchText = savedState.CustomerSearchText
            GroupID = savedState.GroupID
            ItemsListTitle = savedState.ItemsListTitle
            SortExpression = savedState.SortExpression
            SearchMode = savedState.SearchMode
        End If
    End Sub

    Public Sub SaveState()
        HttpContext.Current.Session("PageState") = Me
    End Sub

    Public Sub RemoveState()
        HttpContext.Current.Session("PageState") = Nothing
    End Sub

End Class
End Namespace
