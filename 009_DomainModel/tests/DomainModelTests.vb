Imports System.Web
Imports DomainModel
Imports PageModel
Imports Telbebex.Common.CommonModule

''' <summary>
''' The store's domain classes through their own code against the warehouse database: the goods
''' list (search, groups), hiding a group, the cart's totals, customers, banners, pages and orders.
''' </summary>
Public Class DomainModelTests
    Implements IClassFixture(Of StoreDatabase)

    ''' <summary>
    ''' xUnit creates this fixture once and passes it to every test of the class, but builds a new
    ''' instance of the class for each test. The database and RunTag are therefore shared, and each
    ''' test picks out its own rows by names ending in RunTag.
    ''' </summary>
    Private ReadOnly m_store As StoreDatabase

    Public Sub New(ByVal store As StoreDatabase)
        m_store = store
        ' This runs before every test, because each test gets its own instance of the class.
        m_store.NewRequest()
    End Sub

    ''' <summary>
    ''' Builds a fresh goods list on every call, loaded from the database with 1 as Load's second
    ''' argument. A list read after a change therefore shows what the database holds at that point.
    ''' </summary>
    Private Function LoadGoods() As ProductsDataView
        Dim view As New ProductsDataView()
        view.Load(m_store.Db, 1)
        Return view
    End Function

    ''' <summary>
    ''' Returns the Name column in the view's current order. The first test compares it as a whole
    ''' array, so the order counts there.
    ''' </summary>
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
        ' AddGood takes the name, the group, the price and the quantity, as the later asserts on
        ' price and stock show. Black Tea has no stock, yet the search still expects it.
        m_store.AddGood("Green Tea", tea, 2, 5)
        m_store.AddGood("Black Tea", tea, 3, 0)
        m_store.AddGood("Tea Cup", cups, 4, 1)
        m_store.AddGood("Mug", cups, 4, 1)

        ' The store's search: spaces dropped, then matched inside the name or equal to the code.
        Dim view As ProductsDataView = LoadGoods()
        ' With the spaces removed, the text is "Tea" followed by the tag. "Green Tea <tag>" and
        ' "Black Tea <tag>" match once their spaces are ignored too. "Tea Cup <tag>" becomes
        ' "TeaCup<tag>" and does not match, and Mug matches in neither form. The text fills both
        ' placeholders of the filter, the name one and the code one.
        Dim text As String = QualifySQL(("Tea " & m_store.RunTag).Replace(" ", ""))
        view.SearchFilter = String.Format(New PageState().SearchFilter, text, text)
        view.GroupFilter = 0
        view.ApplyFilters()
        ' The assert fixes the order as well as the members: Black Tea must come before Green Tea.
        Assert.Equal(New String() {"Black Tea " & m_store.RunTag, "Green Tea " & m_store.RunTag}, Names(view).ToArray())

        ' A group alone lists its goods with their stock.
        view.SearchFilter = ""
        ' An empty search with a group filter lists just that group: Tea Cup and Mug, each with
        ' stock 1, so the summed stock is 2.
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
        ' The goods list is read with the PriceOut2 price group. Find then fills view.Good, and
        ' its PriceOut is expected to be the 12.5 that was passed to AddGood.
        view.PriceGroup = GoodPriceGroup.PriceOut2
        view.Find(id)

        Assert.Equal("Kettle " & m_store.RunTag, view.Good.Name)
        Assert.Equal(12.5, view.Good.PriceOut)
        ' VAT arrives as the fraction 0.2, not as a percentage, and is compared to six decimal
        ' places.
        Assert.Equal(0.2, view.Good.VATValue, 6)
        Assert.Equal(3.0, view.Good.Qtty)
    End Sub

    <Fact>
    Public Sub HidingAGroupTakesItsGoodsOutOfTheStoreUntilItIsShownAgain()
        Dim group As Integer = m_store.AddGroup("Hidden")
        m_store.AddGood("Secret", group, 1, 1)
        Dim name As String = "Secret " & m_store.RunTag

        Dim groups As New ECommerceGoodGroups(m_store.Db)
        ' HideGroup takes the group ID as a string. The check then builds a second
        ' ECommerceGoodGroups, so the hidden list is read back from the database rather than from
        ' the first object.
        groups.HideGroup(m_store.Db, CStr(group))
        Assert.Contains(CStr(group), New ECommerceGoodGroups(m_store.Db).HiddenGoodsGroupsList.ToArray())
        ' A freshly loaded goods list leaves out the good of the hidden group.
        Assert.DoesNotContain(name, Names(LoadGoods()))

        ' ShowGroup reverses both effects: the ID leaves the hidden list, and the good returns to
        ' a new goods list.
        groups.ShowGroup(m_store.Db, CStr(group))
        Assert.DoesNotContain(CStr(group), New ECommerceGoodGroups(m_store.Db).HiddenGoodsGroupsList.ToArray())
        Assert.Contains(name, Names(LoadGoods()))
    End Sub

    <Fact>
    Public Sub GroupTreeGivesParentsAndDirectChildren()
        Dim parent As Integer = m_store.AddGroup("Parent")
        ' The child is added under the parent's code. The parent is then looked up by the child's
        ' code, but the children are looked up by the parent's ID.
        Dim child As Integer = m_store.AddGroup("Child", m_store.GroupCode(parent))
        m_store.NewRequest()

        Dim groups As New ECommerceGoodGroups(m_store.Db)
        Assert.Equal(parent, groups.GetGroupParentID(m_store.GroupCode(child)))
        Dim children As List(Of ECommerceGoodGroups.TGroup) = groups.GetChildGoodGroupsById(m_store.Db, parent)
        Assert.Single(children)
        Assert.Equal(child, children(0).ID)
    End Sub

    ''' <summary>
    ''' Builds a cart product directly, without the database, with VAT 0.2. Ratio is the factor the
    ''' cart's weight multiplies each quantity by.
    ''' </summary>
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

        ' Adding good 1 a second time merges into its existing row, leaving 2 items with good 1 at
        ' quantity 3.
        Assert.Equal(2, cart.Items.Count)
        Assert.Equal(3.0, cart.FindProduct(1).Qtty)
        ' Without VAT registration the total is 3 × 10 + 1 × 5 = 35.
        Assert.Equal(35D, cart.ComputeTotalValue())
        ' The weight sums quantity times ratio: 3 × 0.5 + 1 × 1 = 2.5.
        Assert.Equal(2.5D, cart.ComputeWeight())

        cart.VATRegistration = True
        ' A VAT-registered store whose prices exclude VAT adds 20%: 35 × 1.2 = 42.
        Assert.Equal(42D, cart.ComputeTotalValue())
        cart.VATPrice = True
        ' When the prices already include VAT, nothing is added, so the total is 35 again.
        Assert.Equal(35D, cart.ComputeTotalValue())

        cart.SetQtty(2, 4)
        cart.RemoveItem(1)
        ' Only good 2 remains, now at quantity 4, with VAT-inclusive prices: 4 × 5 = 20.
        Assert.Equal(20D, cart.ComputeTotalValue())
    End Sub

    <Fact>
    Public Sub CustomerRegistersLogsInAndATakenUsernameOrEmailIsRefused()
        Dim customer As New ECommerceCustomer(m_store.Db)
        Dim username As String = "u" & m_store.RunTag
        ' CheckForDuplicateUsername returns True while the name is free and False once it is
        ' taken, as the asserts before and after creation show. CheckForDuplicateEmail works the
        ' same way.
        Assert.True(customer.CheckForDuplicateUsername(username))

        ' The fields go by position: customer name, address, a code, telephone, e-mail, three
        ' empty fields, user type, partner ID 1, username and password. Load later reads the name,
        ' the partner and the type back from these.
        Assert.True(customer.CreateCustomer(New Object() {"Ivan Petrov", "1 Main St", "1000", "555", username & "@example.com",
                                                          DBNull.Value, DBNull.Value, DBNull.Value, CInt(UserType.Person), 1, username, "secret"}))

        Assert.False(customer.CheckForDuplicateUsername(username))
        Assert.False(customer.CheckForDuplicateEmail(username & "@example.com"))
        ' A wrong password fails to load even though the username exists.
        Assert.False(New ECommerceCustomer(m_store.Db).Load(username, "wrong"))

        Dim loggedIn As New ECommerceCustomer(m_store.Db)
        Assert.True(loggedIn.Load(username, "secret"))
        Assert.True(loggedIn.CustomerID > 0)
        Assert.Equal("Ivan Petrov", loggedIn.CustomerName)
        Assert.Equal(1, loggedIn.PartnerID)
        Assert.Equal(UserType.Person, loggedIn.UserType)

        ' The session keeps the logged-in customer for the next page.
        loggedIn.SaveState()
        ' A customer built with True reads back the customer that SaveState stored, with no name
        ' or password given.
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
        ' Position 7 with no keyword places the banner in the view indexed by 7 and not among the
        ' large banners.
        Dim row As DataRowView = FindBanner(shown(7), banner.Url)
        Assert.NotNull(row)
        Assert.Null(FindBanner(shown.GetLargeBanners, banner.Url))
        ' NavigateUrl sends clicks through the click counter with the banner's ID, while ClientUrl
        ' keeps the target URL that FindBanner searches on.
        Assert.Contains("ClicksCounter.aspx?bannerid=" & CStr(row("ID")), CStr(row("NavigateUrl")))

        ' SaveBanner needs the ID that the database gave the banner, which is read from the shown
        ' row.
        banner.BannerID = CInt(row("ID"))
        banner.Description = "Summer sale"
        banner.Keyword = "1"
        ' Giving the banner a keyword moves it out of position 7 and into the large banners, where
        ' its description becomes the AlternateText.
        Assert.True(shown.SaveBanner(m_store.Db, banner))
        ' Each check builds a fresh Banners, so it reads what the database holds after the save.
        Dim edited As New Banners(m_store.Db)
        Assert.Null(FindBanner(edited(7), banner.Url))
        Assert.Equal("Summer sale", CStr(FindBanner(edited.GetLargeBanners, banner.Url)("AlternateText")))

        ' A date that has already passed drops the banner from the large banners at the next read.
        banner.ExpiredDate = Date.Now.AddDays(-1)
        shown.SaveBanner(m_store.Db, banner)
        Assert.Null(FindBanner(New Banners(m_store.Db).GetLargeBanners, banner.Url))
    End Sub

    <Fact>
    Public Sub BannersWithoutADatabaseAreReadFromTheSessionsAfterACreation()
        Dim user As New UserData() ' the session's, which finds no settings file outside the site
        user.userDatabase = m_store.Db
        Dim banner As New Banner With {.Url = "http://example.org/" & m_store.RunTag, .ImageUrl = "~/Store/images/banners/c.jpg",
                                       .Description = "Autumn sale", .Impressions = 1, .Company = "Shop", .ContactPerson = "Ann",
                                       .Telephone = "555", .Address = "Street", .Email = "ann@example.com",
                                       .ExpiredDate = Date.Now.AddDays(10), .Position = 8, .Keyword = Nothing}
        Assert.True(New Banners(m_store.Db).CreateBanner(m_store.Db, banner))

        ' A Banners built without a database argument still finds, at position 8, the banner that
        ' was created through the database.
        Dim read As New Banners()
        Assert.NotNull(FindBanner(read(8), banner.Url))
    End Sub

    ''' <summary>
    ''' Searches the rows one by one by ClientUrl and returns Nothing when none matches; the asserts
    ''' use Nothing to mean "not shown".
    ''' </summary>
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

        ' SubmitNewPage returns only success, not the new ID, so the page is found in the full
        ' list by its tagged menu text.
        Dim listed As ECommercePage = ECommercePage.PagesRepository(m_store.Db).Find(Function(p) p.MenuText = page.MenuText)
        Assert.NotNull(listed)
        Assert.Equal(99, listed.Position)

        listed.PageHtml = "<p>We sell tea.</p>"
        ' The page's HTML and its menu link (text and position) are saved by separate calls, and
        ' the re-read checks both.
        Assert.True(listed.SavePageHtml(m_store.Db))
        listed.MenuText = "About us " & m_store.RunTag
        listed.Position = 1
        Assert.True(listed.SavePageLink(m_store.Db))

        ' The page is read back by its ID, passed as a string.
        Dim reread As New ECommercePage(m_store.Db, CStr(listed.ID))
        Assert.Equal("<p>We sell tea.</p>", reread.PageHtml)
        Assert.Equal("About us " & m_store.RunTag, reread.MenuText)
        Assert.Equal(1, reread.Position)

        Assert.True(reread.DeletePage(m_store.Db))
        ' After the deletion, no page in the list has that ID.
        Assert.Null(ECommercePage.PagesRepository(m_store.Db).Find(Function(p) p.ID = listed.ID))
    End Sub

    ''' <summary>A good in the cart as the store puts it there: found in the goods list, with a quantity.</summary>
    Private Function CartProduct(ByVal id As Integer, ByVal qtty As Double) As Product
        ' Unlike NewProduct, this takes the good as the goods list gives it, with its stored
        ' price, ratio and measure. Only Qtty is replaced, because Find fills it with the stock
        ' and the cart needs its own quantity.
        Dim view As ProductsDataView = LoadGoods()
        view.PriceGroup = GoodPriceGroup.PriceOut2
        view.Find(id)
        Dim good As TGood = view.Good
        good.Qtty = qtty
        Return New Product(good)
    End Function

    <Fact>
    Public Sub OrderIsSavedIntoStoreOrdersAndAsAWarehouseOrder()
        Dim group As Integer = m_store.AddGroup("Order")
        Dim kettle As Integer = m_store.AddGood("Kettle", group, 11, 5)
        Dim cup As Integer = m_store.AddGood("Cup", group, 3.5, 5)
        Dim customer As New ECommerceCustomer(m_store.Db)
        Dim username As String = "o" & m_store.RunTag
        customer.CreateCustomer(New Object() {"Olga Buyer", "2 Main St", "1000", "555", username & "@example.com",
                                              DBNull.Value, DBNull.Value, DBNull.Value, CInt(UserType.Person), 1, username, "secret"})
        Assert.True(customer.Load(username, "secret"))

        ' The checkout's steps (order.aspx): rows from the cart, the code, the warehouse order, the store's rows.
        Dim order As New ECommerceOrder(m_store.Db, m_store.Db, New Telbebex.Setup.Configuration())
        order.Products = New List(Of Product) From {CartProduct(kettle, 2), CartProduct(cup, 4)}
        order.PartnerID = customer.PartnerID
        order.ObjectID = 1
        order.OperatorID = 1
        ' Without a currency the order takes no rows.
        Assert.Throws(Of ECommerceProExceptions.CurrencyInitializationException)(Sub() order.InitOrder())
        Dim currency As New ECommerceCurrency()
        currency.Load(m_store.Db, "BGN")
        order.CurrencyInformation = currency.CurrencyInformation
        order.InitOrder()
        ' The code is taken after InitOrder and before Save. The warehouse query later converts it
        ' with CInt into the integer Acct column.
        Dim code As String = order.GetOrderCode()
        Assert.True(order.Validate())
        ' Save writes the warehouse order, and SaveEcommerceOrder writes the store's rows under
        ' the same code.
        Assert.True(order.Save())
        Assert.True(order.SaveEcommerceOrder(New EcommerceOrderData With {.CustomerID = customer.CustomerID, .OrderRealTime = Date.Now,
                                                                          .DeliveryAddress = "3 Side St", .OrderComment = "ring", .OrderCode = code}))

        ' The warehouse holds an order numbered with the code, at the customer's partner; the goods'
        ' ratio (0.5) turns 2 pieces at 11 into 1 unit at 22.
        Dim warehouse As DataTable = m_store.Db.ExecuteDataset(
            "SELECT GoodID, Qtty, PriceOut, PartnerID FROM operations WHERE OperType = ? AND Acct = ? ORDER BY GoodID",
            CInt(TOperType.Order), CInt(code)).Tables(0)
        Assert.Equal(2, warehouse.Rows.Count)
        Assert.Equal(kettle, CInt(warehouse.Rows(0)("GoodID")))
        ' The test compares Qtty × PriceOut rather than each value, because the ratio 0.5 changes
        ' both: 2 pieces at 11 become 1 unit at 22, a total of 22. The cup's 4 × 3.5 = 14 holds
        ' however its ratio divides it.
        Assert.Equal(22.0, CDbl(warehouse.Rows(0)("Qtty")) * CDbl(warehouse.Rows(0)("PriceOut")), 6)
        Assert.Equal(14.0, CDbl(warehouse.Rows(1)("Qtty")) * CDbl(warehouse.Rows(1)("PriceOut")), 6)
        ' The warehouse order carries partner 1, the partner the customer was created with.
        Assert.Equal(1, CInt(warehouse.Rows(0)("PartnerID")))

        Dim stored As DataTable = m_store.Db.ExecuteDataset(
            "SELECT GoodID, Qtty, Price, DeliveryAddress FROM StoreOrders WHERE OrderCode = ? AND CustomerID = ? ORDER BY GoodID",
            code, customer.CustomerID).Tables(0)
        Assert.Equal(2, stored.Rows.Count)
        Assert.Equal(kettle, CInt(stored.Rows(0)("GoodID")))
        ' StoreOrders keeps the cart's pieces and the piece price as given: 2 at 11, with no ratio
        ' applied.
        Assert.Equal(2.0, CDbl(stored.Rows(0)("Qtty")))
        Assert.Equal(11.0, CDbl(stored.Rows(0)("Price")))
        Assert.Equal(4.0, CDbl(stored.Rows(1)("Qtty")))
        ' Each stored row carries the delivery address from the order data, the cup's row
        ' included.
        Assert.Equal("3 Side St", CStr(stored.Rows(1)("DeliveryAddress")))
    End Sub

    <Fact>
    Public Sub OrderWhoseLaterRowFailsLeavesNoRowsInStoreOrders()
        Dim kettle As Integer = m_store.AddGood("Kettle", m_store.AddGroup("Failed"), 11, 5)
        Dim order As New ECommerceOrder(m_store.Db, m_store.Db, New Telbebex.Setup.Configuration())
        ' The second good has no measure, which StoreOrders does not take.
        order.Products = New List(Of Product) From {CartProduct(kettle, 1), NewProduct(kettle, 11, 1, 1)}
        ' The "F" prefix keeps this code apart from the numeric codes that GetOrderCode gives.
        Dim code As String = "F" & m_store.RunTag

        Assert.False(order.SaveEcommerceOrder(New EcommerceOrderData With {.CustomerID = 1, .OrderRealTime = Date.Now, .OrderCode = code}))
        ' No rows under the code shows that the valid first row was not kept either. CLng lets the
        ' count compare whatever integer type the provider returns.
        Assert.Equal(0L, CLng(m_store.Db.ExecuteScalar("SELECT COUNT(*) FROM StoreOrders WHERE OrderCode = ?", code)))
    End Sub

End Class
