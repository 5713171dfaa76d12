' Loads goods for a store object from the database into a DataView. One loaded instance is kept in
' the application-wide ASP.NET cache, and later instances copy its table instead of querying
' again. Callers set the filter properties and then call ApplyFilters to rebuild RowFilter, or
' call Find to pull one row into the Good value, using the price column chosen by PriceGroup. A
' shared switch can keep each user's copy of the items in session state. The cache entry lives for
' the configured number of minutes, or until ClearProductsDataViewCache removes it.
Imports System.Configuration
Imports System.Web.Caching
Imports System.Web
Imports System.Text.RegularExpressions

Namespace DomainModel

Public Class ProductsDataView
    Inherits DataView

#Region "Fields"
    Private m_searchFilter As String = String.Empty
    Private m_groupFilter As Integer = 0
    Private m_qttyFilter As String = String.Empty
    Private m_goodItem As Telbebex.Common.CommonModule.TGood
    ''' <summary>
    ''' Chooses which PriceOutN column Find reads as the sale price; it stays PriceOut4 unless
    ''' PriceGroup is set before Find.
    ''' </summary>
    Private m_priceGroup As Telbebex.Common.CommonModule.GoodPriceGroup = Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut4
    ''' <summary>
    ''' Group codes to exclude when GroupFilter is 0; ApplyFilters converts each entry to Integer.
    ''' </summary>
    Private m_hiddenGoodGroups As ArrayList = Nothing
    ''' <summary>
    ''' Shared, so setting it affects every instance in the application, not just one.
    ''' </summary>
    Private Shared m_cacheItemsListInSession As Boolean
#End Region

    ''' <summary>
    ''' Only a call made while the cache entry is missing or expired reaches the database, and that
    ''' instance itself becomes the cached object. Later calls copy its table through
    ''' Load(DataTable). Requires a current HTTP context.
    ''' </summary>
    Public Sub New(ByVal db As Telbebex.Data.Database, Optional ByVal objectID As Int64 = -1)
        'if there is no data source then load it
        Dim cachedProductsView As ProductsDataView = TryCast(HttpContext.Current.Cache("ProductsDataView"), ProductsDataView)
        If cachedProductsView Is Nothing Then

            'read the amount of time the objects will be kept in cache
            Dim cacheExpirationTimePeriod As Long = 0
            ' TryParse fails both when the key is absent and when its value is not a whole number,
            ' and either case throws before any data is loaded.
            If Not Long.TryParse(ConfigurationManager.AppSettings("CacheExpiredInMinutes"), cacheExpirationTimePeriod) Then
                Throw New ECommerceProExceptions.WebConfigKeyMissing("'CacheExpiredInMinutes' config key is missing!")
            End If

            'load the data 
            Load(db, objectID)
            'insert persisted (permanent) item into cache
            HttpContext.Current.Cache.Insert("ProductsDataView", Me, Nothing, DateTime.Now.AddMinutes(cacheExpirationTimePeriod), TimeSpan.Zero)
        Else
            'load the datasource from cache
            Me.Load(cachedProductsView.Table)
        End If
    End Sub


    ''' <summary>
    ''' Builds an empty view with no table; call one of the Load overloads before filtering or
    ''' searching.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Properties"
    Public Property SearchFilter() As String
        Get
            Return m_searchFilter
        End Get
        Set(ByVal value As String)
            m_searchFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Load(db) uses this only as a column name of Goods, and anything that is not a plain
    ''' identifier falls back to Name.
    ''' </summary>
    Private m_orderBy As String = "Name"

    Public Property OrderBy() As String
        Get
            Return m_orderBy
        End Get

        Set(ByVal Value As String)
            m_orderBy = Value
        End Set
    End Property


    ''' <summary>
    ''' Only a case-insensitive DESC gives a descending sort in Load(db); any other value sorts
    ''' ascending.
    ''' </summary>
    Private m_order As String = "ASC"

    Public Property Order() As String
        Get
            Return m_order
        End Get

        Set(ByVal Value As String)
            m_order = Value
        End Set
    End Property

    Public Property GroupFilter() As Integer
        Get
            Return m_groupFilter
        End Get
        Set(ByVal value As Integer)
            m_groupFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Like SearchFilter, this is a raw RowFilter expression that ApplyFilters joins in unchanged,
    ''' so it must already be valid filter syntax.
    ''' </summary>
    Public Property QttyFilter() As String
        Get
            Return m_qttyFilter
        End Get
        Set(ByVal value As String)
            m_qttyFilter = value
        End Set
    End Property

    Public ReadOnly Property Good() As Telbebex.Common.CommonModule.TGood
        Get
            Return m_goodItem
        End Get

    End Property

    Public WriteOnly Property PriceGroup() As Telbebex.Common.CommonModule.GoodPriceGroup
        Set(ByVal value As Telbebex.Common.CommonModule.GoodPriceGroup)
            m_priceGroup = value
        End Set
    End Property

    Public Property HiddenGoodGroups() As ArrayList
        Get
            Return m_hiddenGoodGroups
        End Get
        Set(ByVal value As ArrayList)
            m_hiddenGoodGroups = value
        End Set
    End Property

    Public Shared Property CacheItemsListInSession() As Boolean
        Get
            Return m_cacheItemsListInSession
        End Get
        Set(ByVal value As Boolean)
            m_cacheItemsListInSession = value
        End Set
    End Property

    ''' <summary>
    ''' Clone copies only the columns and constraints, then ImportRow copies each row, so this view
    ''' gets its own table and edits to it leave the source table untouched.
    ''' </summary>
    Private Sub CopyItemsList(ByRef dt As DataTable)
        'copy the unchanged items list
        Me.Table = dt.Clone()

        For Each dr As DataRow In dt.Rows
            Table.ImportRow(dr)
        Next
    End Sub


    ''' <summary>
    ''' Clear DataView Cache
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearProductsDataViewCache()
        ' Removes only the shared cache entry, so the next New(db) reloads from the database;
        ' tables already kept in a session are not touched.
        If HttpContext.Current.Cache("ProductsDataView") IsNot Nothing Then
            HttpContext.Current.Cache.Remove("ProductsDataView")
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Creates filter string and sets it as RowFilter in DataView
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ApplyFilters()
        ' Collects each active condition and joins them with AND, and with no conditions the
        ' filter is an empty string, so every row shows. Example: SearchFilter "Name LIKE
        ' '%tea%'", GroupFilter 7 and QttyFilter "Qtty > 0" give "Name LIKE '%tea%' AND GroupID =
        ' 7 AND Qtty > 0".
        Dim filters As New ArrayList

        If m_searchFilter <> String.Empty Then
            filters.Add(m_searchFilter)
        End If

        ' 0 means all groups except the hidden ones, 1 means goods with no group (stored as
        ' GroupID -1), and any other value selects that exact group.
        Select Case GroupFilter
            Case 0
                If m_hiddenGoodGroups IsNot Nothing Then
                    For Each groupCode As Integer In m_hiddenGoodGroups
                        filters.Add("GroupID <> " & groupCode)
                    Next
                End If
            Case 1
                'All goods which does not have any group
                filters.Add("GroupID = -1")
            Case Else
                filters.Add("GroupID = " & m_groupFilter.ToString)
        End Select

        If m_qttyFilter <> String.Empty Then
            filters.Add(m_qttyFilter)
        End If

        Me.RowFilter = String.Join(" AND ", DirectCast(filters.ToArray(GetType(String)), String()))
    End Sub

    ''' <summary>
    ''' Replaces any filter set by ApplyFilters with a match on ID and copies the first matching row
    ''' into the Good value, so the id must exist in the table. Call ApplyFilters again afterwards
    ''' to restore the list filters.
    ''' </summary>
    Public Sub Find(ByVal id As Int64)
        Me.RowFilter = " ID = " & id
        m_goodItem.ID = Me(0)("ID")
        m_goodItem.Name = Me(0)("Name")
        m_goodItem.Code = Me(0)("Code")
        m_goodItem.BarCode1 = Me(0)("BarCode1")
        m_goodItem.Catalog1 = Me(0)("Catalog1")
        m_goodItem.Description = Me(0)("Description")
        m_goodItem.Qtty = Me(0)("Qtty")
        m_goodItem.Measure1 = Me(0)("Measure1")
        m_goodItem.Ratio = Me(0)("Ratio")
        m_goodItem.PriceIn = Me(0)("PriceIn")
        ' The sale price comes from the column picked by PriceGroup, which is PriceOut4 by
        ' default.
        m_goodItem.PriceOut = Me(0)(GetPriceColumnByPriceGroup(m_priceGroup))
        ' The stored VAT is a percentage, and dividing by 100 turns 20 into 0.2 for
        ' ShoppingCart.ComputeTotalValue.
        m_goodItem.VATValue = CDbl(Me(0)("VATValue") / 100)
        m_goodItem.IsRecipe = Me(0)("IsRecipe")

    End Sub


    ''' <summary>
    ''' Sums Store.Qtty per good for the given object, giving 0 when the good has no stock rows. The
    ''' query drops goods with Deleted = -1 and, through the LEFT JOIN with IS NULL, goods whose
    ''' group appears in StoreHiddenGoodGroups. SearchByName holds the name with spaces removed. Set
    ''' OrderBy and Order before calling. The default objectID here differs from the constructor's
    ''' -1, but the constructor always passes its own value.
    ''' </summary>
    Public Sub Load(ByVal db As Telbebex.Data.Database, Optional ByVal objectID As Int64 = 1)

        'only a plain column name and a known direction may go into the ORDER BY clause
        Dim orderColumn As String = Me.OrderBy
        If orderColumn Is Nothing OrElse Not Regex.IsMatch(orderColumn, "^[A-Za-z_][A-Za-z0-9_]*$") Then
            orderColumn = "Name"
        End If
        Dim orderDirection As String = "ASC"
        If String.Equals(Me.Order, "DESC", StringComparison.OrdinalIgnoreCase) Then
            orderDirection = "DESC"
        End If

        'selects all goods from goods table
        Dim sql As String = "SELECT *, Goods.ID AS GoodItemID, Replace(Goods.Name, ' ', '') AS SearchByName, " & _
    "ISNULL((SELECT SUM(Qtty) FROM Store WHERE ObjectID = " & objectID & " AND GoodID = Goods.ID),0) as Qtty " & _
    "FROM Goods INNER JOIN VATGroups ON VATGroups.ID = Goods.TaxGroup " & _
    " LEFT JOIN StoreHiddenGoodGroups ON Goods.GroupID = StoreHiddenGoodGroups.GroupCode " & _
    " WHERE Deleted <> -1 AND StoreHiddenGoodGroups.GroupCode Is NULL Order By  goods." & orderColumn & " " & orderDirection

        ' Only the first result table is used.
        Dim ds As DataSet = db.ExecuteDataset(sql)
        Table = ds.Tables(0)
    End Sub

    ''' <summary>
    ''' With session caching on, the first call in a user's session copies the given table and
    ''' stores the copy. Later calls in that session reuse that copy even after the application
    ''' cache entry is refreshed.
    ''' </summary>
    Public Sub Load(ByRef dt As DataTable)
        'load the items from cache
        If CacheItemsListInSession Then
            Table = TryCast(HttpContext.Current.Session("eCommerceProItemsList"), DataTable)
            If Table Is Nothing Then
                CopyItemsList(dt)
                HttpContext.Current.Session("eCommerceProItemsList") = Table
            End If
        Else
            CopyItemsList(dt)
        End If
    End Sub

    ''' <summary>
    ''' Maps a price group to its column name in the loaded table; any value outside PriceOut1 to
    ''' PriceOut10 falls back to PriceOut2.
    ''' </summary>
    Public Shared Function GetPriceColumnByPriceGroup(ByVal priceGroup As Telbebex.Common.CommonModule.GoodPriceGroup) As String
        Select Case priceGroup
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut1
                Return "PriceOut1"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut2
                Return "PriceOut2"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut3
                Return "PriceOut3"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut4
                Return "PriceOut4"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut5
                Return "PriceOut5"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut6
                Return "PriceOut6"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut7
                Return "PriceOut7"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut8
                Return "PriceOut8"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut9
                Return "PriceOut9"
            Case Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut10
                Return "PriceOut10"
            Case Else
                Return "PriceOut2"
        End Select
    End Function

End Class

End Namespace
