Imports System.Web
Imports DomainModel
Imports PageModel
Imports Telbebex.Common.CommonModule

''' <summary>
''' The store's domain classes through their own code against the warehouse database: the goods
''' list (search, groups), hiding a group, the cart's totals, customers, banners and pages.
''' </summary>
Public Class DomainModelTests
    Implements IClassFixture(Of StoreDatabase)

    Private ReadOnly m_store As StoreDatabase

    Public Sub New(ByVal store As StoreDatabase)
        m_store = store
        m_store.NewRequest()
    End Sub

    Private Function LoadGoods() As ProductsDataView
        Dim view As New ProductsDataView()
        view.Load(m_store.Db, 1)
        Return view
    End Function

    Private Shared Function Names(ByVal view As ProductsDataView) As List(Of String)
        Dim result As New List(Of String)
        For Each row As DataRowView In view
            result.Add(CStr(row("Name")))
        Next
        Return result
    End Function

    <Fact>
    Public Sub GoodsListSearchesByNameWithoutSpacesOrByCodeAcrossGroups()
        Dim tea As Integer = m_store.AddGroup("Tea")
        Dim cups As Integer = m_store.AddGroup("Cups")
        m_store.AddGood("Green Tea", tea, 2, 5)
        m_store.AddGood("Black Tea", tea, 3, 0)
        m_store.AddGood("Tea Cup", cups, 4, 1)
        m_store.AddGood("Mug", cups, 4, 1)

        ' The store's search: spaces dropped, then matched inside the name or equal to the code.
        Dim view As ProductsDataView = LoadGoods()
        Dim text As String = QualifySQL(("Tea " & m_store.RunTag).Replace(" ", ""))
        view.SearchFilter = String.Format(New PageState().SearchFilter, text, text)
        view.GroupFilter = 0
        view.ApplyFilters()
        Assert.Equal(New String() {"Black Tea " & m_store.RunTag, "Green Tea " & m_store.RunTag}, Names(view).ToArray())

        ' A group alone lists its goods with their stock.
        view.SearchFilter = ""
        view.GroupFilter = cups
        view.ApplyFilters()
        Assert.Equal(2, view.Count)
        Dim stock As Double = 0
        For Each row As DataRowView In view
            stock += CDbl(row("Qtty"))
        Next
        Assert.Equal(2.0, stock)
    End Sub

    <Fact>
    Public Sub FindReadsTheGoodWithThePriceOfThePriceGroupAndVatAsFraction()
        Dim group As Integer = m_store.AddGroup("Find")
        Dim id As Integer = m_store.AddGood("Kettle", group, 12.5, 3)

        Dim view As ProductsDataView = LoadGoods()
        view.PriceGroup = GoodPriceGroup.PriceOut2
        view.Find(id)

        Assert.Equal("Kettle " & m_store.RunTag, view.Good.Name)
        Assert.Equal(12.5, view.Good.PriceOut)
        Assert.Equal(0.2, view.Good.VATValue, 6)
        Assert.Equal(3.0, view.Good.Qtty)
    End Sub

    <Fact>
    Public Sub HidingAGroupTakesItsGoodsOutOfTheStoreUntilItIsShownAgain()
        Dim group As Integer = m_store.AddGroup("Hidden")
        m_store.AddGood("Secret", group, 1, 1)
        Dim name As String = "Secret " & m_store.RunTag

        Dim groups As New ECommerceGoodGroups(m_store.Db)
        groups.HideGroup(m_store.Db, CStr(group))
        Assert.Contains(CStr(group), New ECommerceGoodGroups(m_store.Db).HiddenGoodsGroupsList.ToArray())
        Assert.DoesNotContain(name, Names(LoadGoods()))

        groups.ShowGroup(m_store.Db, CStr(group))
        Assert.DoesNotContain(CStr(group), New ECommerceGoodGroups(m_store.Db).HiddenGoodsGroupsList.ToArray())
        Assert.Contains(name, Names(LoadGoods()))
    End Sub

    <Fact>
    Public Sub GroupTreeGivesParentsAndDirectChildren()
        Dim parent As Integer = m_store.AddGroup("Parent")
        Dim child As Integer = m_store.AddGroup("Child", m_store.GroupCode(parent))
        m_store.NewRequest()

        Dim groups As New ECommerceGoodGroups(m_store.Db)
        Assert.Equal(parent, groups.GetGroupParentID(m_store.GroupCode(child)))
        Dim children As List(Of ECommerceGoodGroups.TGroup) = groups.GetChildGoodGroupsById(m_store.Db, parent)
        Assert.Single(children)
        Assert.Equal(child, children(0).ID)
    End Sub

    Private Shared Function NewProduct(ByVal id As Integer, ByVal price As Double, ByVal qtty As Double, ByVal ratio As Double) As Product
        Dim good As New TGood
        good.ID = id
        good.Name = "Good " & id
        good.PriceOut = price
        good.Qtty = qtty
        good.VATValue = 0.2
        good.Ratio = ratio
        Return New Product(good)
    End Function

    <Fact>
    Public Sub CartAddsQuantitiesOfTheSameGoodAndTotalsWithVatOnlyForPricesWithoutIt()
        Dim cart As New ShoppingCart()
        cart.AddItem(NewProduct(1, 10, 2, 0.5))
        cart.AddItem(NewProduct(2, 5, 1, 1))
        cart.AddItem(NewProduct(1, 10, 1, 0.5))

        Assert.Equal(2, cart.Items.Count)
        Assert.Equal(3.0, cart.FindProduct(1).Qtty)
        Assert.Equal(35D, cart.ComputeTotalValue())
        Assert.Equal(2.5D, cart.ComputeWeight())

        cart.VATRegistration = True
        Assert.Equal(42D, cart.ComputeTotalValue())
        cart.VATPrice = True
        Assert.Equal(35D, cart.ComputeTotalValue())

        cart.SetQtty(2, 4)
        cart.RemoveItem(1)
        Assert.Equal(20D, cart.ComputeTotalValue())
    End Sub

    <Fact>
    Public Sub CustomerRegistersLogsInAndATakenUsernameOrEmailIsRefused()
        Dim customer As New ECommerceCustomer(m_store.Db)
        Dim username As String = "u" & m_store.RunTag
        Assert.True(customer.CheckForDuplicateUsername(username))

        Assert.True(customer.CreateCustomer(New Object() {"Ivan Petrov", "1 Main St", "1000", "555", username & "@example.com",
                                                          DBNull.Value, DBNull.Value, DBNull.Value, CInt(UserType.Person), 1, username, "secret"}))

        Assert.False(customer.CheckForDuplicateUsername(username))
        Assert.False(customer.CheckForDuplicateEmail(username & "@example.com"))
        Assert.False(New ECommerceCustomer(m_store.Db).Load(username, "wrong"))

        Dim loggedIn As New ECommerceCustomer(m_store.Db)
        Assert.True(loggedIn.Load(username, "secret"))
        Assert.True(loggedIn.CustomerID > 0)
        Assert.Equal("Ivan Petrov", loggedIn.CustomerName)
        Assert.Equal(1, loggedIn.PartnerID)
        Assert.Equal(UserType.Person, loggedIn.UserType)

        ' The session keeps the logged-in customer for the next page.
        loggedIn.SaveState()
        Assert.Equal(loggedIn.CustomerID, New ECommerceCustomer(True, m_store.Db).CustomerID)
    End Sub

    <Fact>
    Public Sub BannerIsShownAtItsPositionUntilItExpiresAndIsEdited()
        Dim banners As New Banners(m_store.Db)
        Dim banner As New Banner With {.Url = "http://example.com/" & m_store.RunTag, .ImageUrl = "~/Store/images/banners/b.jpg",
                                       .Description = "Spring sale", .Impressions = 1, .Company = "Shop", .ContactPerson = "Ann",
                                       .Telephone = "555", .Address = "Street", .Email = "ann@example.com",
                                       .ExpiredDate = Date.Now.AddDays(10), .Position = 7, .Keyword = Nothing}
        Assert.True(banners.CreateBanner(m_store.Db, banner))

        Dim shown As New Banners(m_store.Db)
        Dim row As DataRowView = FindBanner(shown(7), banner.Url)
        Assert.NotNull(row)
        Assert.Null(FindBanner(shown.GetLargeBanners, banner.Url))
        Assert.Contains("ClicksCounter.aspx?bannerid=" & CStr(row("ID")), CStr(row("NavigateUrl")))

        banner.BannerID = CInt(row("ID"))
        banner.Description = "Summer sale"
        banner.Keyword = "1"
        Assert.True(shown.SaveBanner(m_store.Db, banner))
        Dim edited As New Banners(m_store.Db)
        Assert.Null(FindBanner(edited(7), banner.Url))
        Assert.Equal("Summer sale", CStr(FindBanner(edited.GetLargeBanners, banner.Url)("AlternateText")))

        banner.ExpiredDate = Date.Now.AddDays(-1)
        shown.SaveBanner(m_store.Db, banner)
        Assert.Null(FindBanner(New Banners(m_store.Db).GetLargeBanners, banner.Url))
    End Sub

    Private Shared Function FindBanner(ByVal view As DataView, ByVal url As String) As DataRowView
        For Each row As DataRowView In view
            If CStr(row("ClientUrl")) = url Then Return row
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub PageIsAddedEditedAndListedByPosition()
        Dim page As New ECommercePage() With {.MenuText = "About " & m_store.RunTag, .PageHtml = "&nbsp;", .Position = 99}
        Assert.True(page.SubmitNewPage(m_store.Db))

        Dim listed As ECommercePage = ECommercePage.PagesRepository(m_store.Db).Find(Function(p) p.MenuText = page.MenuText)
        Assert.NotNull(listed)
        Assert.Equal(99, listed.Position)

        listed.PageHtml = "<p>We sell tea.</p>"
        Assert.True(listed.SavePageHtml(m_store.Db))
        listed.MenuText = "About us " & m_store.RunTag
        listed.Position = 1
        Assert.True(listed.SavePageLink(m_store.Db))

        Dim reread As New ECommercePage(m_store.Db, CStr(listed.ID))
        Assert.Equal("<p>We sell tea.</p>", reread.PageHtml)
        Assert.Equal("About us " & m_store.RunTag, reread.MenuText)
        Assert.Equal(1, reread.Position)

        Assert.True(reread.DeletePage(m_store.Db))
        Assert.Null(ECommercePage.PagesRepository(m_store.Db).Find(Function(p) p.ID = listed.ID))
    End Sub

End Class
