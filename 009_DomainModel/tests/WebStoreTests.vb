Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Requests through the running store: the install page leads to the store, which lists a group's
''' goods, opens a product card, fills the cart, takes an order that is mailed and listed in the
''' reports, and answers an empty registration with the page's own messages; saved banners rotate (for
''' visitors at once too, while visitors one after another leave no connection open), gallery pictures
''' are uploaded, shown and deleted, the delivery calculator prices an order, and the store's master
''' links the content pages.
''' </summary>
Public Class WebStoreTests
    Implements IClassFixture(Of WebStore)

    ''' <summary>
    ''' The one WebStore xUnit makes for this class: all tests here share its host, database and
    ''' RunTag, so each tags or clears what it adds.
    ''' </summary>
    Private ReadOnly m_store As WebStore

    Public Sub New(ByVal store As WebStore)
        m_store = store
    End Sub

    ''' <summary>
    ''' A customer of the store made for the test, signed in on the group's page with two pieces of its good in the
    ''' cart (the store's own cache page first, so that the new group shows at once).
    ''' </summary>
    Private Function CustomerWithCart(ByVal name As String, ByVal address As String, ByVal username As String, ByVal group As Integer) As Visit
        ' Customers are made through the store's own ECommerceCustomer, with the username as the
        ' e-mail's local part and secret as the password signed in with below.
        Dim customer As New DomainModel.ECommerceCustomer(m_store.Db)
        customer.CreateCustomer(New Object() {name, address, "1000", "555", username & "@example.com",
                                              DBNull.Value, DBNull.Value, DBNull.Value, CInt(UserType.Person), 1, username, "secret"})
        Dim visit As New Visit(m_store.BaseUrl)
        visit.Get("/ClearCache.aspx")
        visit.Get("/Store/Default.aspx?groupid=" & group)
        ' The sign-in box's generated name is read from the page; the password box and button
        ' share its prefix, so Replace derives their names.
        Dim login As String = visit.FieldName("tbUsername")
        ' A postback as the page's script would send it: __EVENTTARGET names the sign-in button.
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {login, username}, {login.Replace("tbUsername", "tbPassword"), "secret"},
                   {"__EVENTTARGET", login.Replace("tbUsername", "btnLogin")}, {"__EVENTARGUMENT", ""}})
        ' The first add-to-cart button on the page; each caller's group holds one good, so it is
        ' that good's.
        Dim button As String = visit.FieldName("btnAddToCart")
        ' Image buttons post their click point as name.x and name.y; the quantity box beside the
        ' button gets 2.
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {button & ".x", "1"}, {button & ".y", "1"}, {button.Replace("btnAddToCart", "tbQtty"), "2"}})
        Return visit
    End Function

    ''' <summary>A warehouse user of the level, named name and the run's tag, added and signed in at the administrators' sign-in.</summary>
    Private Function SignedInAdmin(ByVal name As String, ByVal level As Integer) As Visit
        ' The password is stored through Crypto.EncryptText, and the sign-in below posts it plain.
        m_store.Db.ExecuteNonQuery("INSERT INTO users (Name, Password, UserLevel) VALUES (?, ?, ?)",
                                   name & " " & m_store.RunTag, Telbebex.Common.Crypto.EncryptText("pass"), level)
        Dim admin As New Visit(m_store.BaseUrl)
        ' The GET gives Post the page's hidden fields to send back.
        admin.Get("/Store/Admin/Login.aspx")
        admin.Post("/Store/Admin/Login.aspx", New Dictionary(Of String, String) From {
                   {"tbUser", name & " " & m_store.RunTag}, {"tbPassword", "pass"}, {"btnLogin", "Sign in"}})
        Return admin
    End Function

    <Fact>
    Public Sub StoreIsInstalledListsAGroupOpensAGoodAndFillsTheCart()
        Dim group As Integer = m_store.AddGroup("Web")
        Dim id As Integer = m_store.AddGood("Teapot", group, 12.5, 4)
        Dim name As String = "Teapot " & m_store.RunTag
        Dim visit As New Visit(m_store.BaseUrl)

        visit.Get("/Default.aspx")
        ' Visit does not follow redirects, so the 302 and its target are checked directly.
        Assert.Equal(HttpStatusCode.Found, visit.Status)
        Assert.Equal("/Store/Default.aspx", visit.Location)

        visit.Get("/ClearCache.aspx") ' the groups another test's requests left in the store's cache
        visit.Get("/Store/Default.aspx?groupid=" & group)
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains(name, visit.Html)
        ' 12.50 is PriceOut2 with two decimals, shown to a visitor not signed in.
        Assert.Contains("12.50", visit.Html)

        ' Two of it into the cart: the store's prices are without VAT, so the total adds 20%.
        Dim button As String = visit.FieldName("btnAddToCart")
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {button & ".x", "1"}, {button & ".y", "1"}, {button.Replace("btnAddToCart", "tbQtty"), "2"}})
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        ' Two at 12.50 are 25.00; 25.00 × 1.2 = 30.00.
        Assert.Contains("Total: 30.00", visit.Html)

        visit.Get("/Store/GoodProfile.aspx?ID=" & id)
        Assert.Contains(name, visit.Html)
        Assert.Contains("12.50", visit.Html)
    End Sub

    <Fact>
    Public Sub GoodsSortedDescendingStayDescendingInASearchAndOnItsNextPage()
        Dim group As Integer = m_store.AddGroup("Shelf")
        Dim prefix As String = "Shelf" & m_store.RunTag
        ' Eleven goods, prefix plus A to K (ChrW 65 to 75): one more than a page holds, so one
        ' spills onto page 2.
        For i As Integer = 0 To 10
            m_store.AddGood(prefix & ChrW(65 + i), group, 3, 5)
        Next
        ' The grid's full generated name, the postback target of its sort and page events.
        Dim grid As String = "ctl00$ContentPlaceHolder1$ctrlItemsList$gvItems"
        Dim visit As New Visit(m_store.BaseUrl)
        visit.Get("/ClearCache.aspx")
        visit.Get("/Store/Default.aspx?groupid=" & group)
        ' The name's header twice sorts descending; the search and its second page (10 goods a page) keep it.
        For i As Integer = 1 To 2
            ' The first sort is ascending, the second descending.
            visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {{"__EVENTTARGET", grid}, {"__EVENTARGUMENT", "Sort$Name"}})
        Next
        Dim search As String = visit.FieldName("btnSearch")
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("tbSearchGood"), prefix}, {search & ".x", "1"}, {search & ".y", "1"}})
        ' Descending, page 1 holds K down to B; (?s) lets .* span lines, and A, the eleventh, is
        ' not there.
        Assert.Matches("(?s)" & prefix & "K .*" & prefix & "B ", visit.Html)
        Assert.DoesNotContain(prefix & "A ", visit.Html)
        ' Page$2 moves the searched list to its second page, where only A remains.
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {{"__EVENTTARGET", grid}, {"__EVENTARGUMENT", "Page$2"}})
        Assert.Contains(prefix & "A ", visit.Html)
        Assert.DoesNotContain(prefix & "K ", visit.Html)
    End Sub

    <Fact>
    Public Sub EmptyRegistrationGetsThePagesOwnMessages()
        Dim visit As New Visit(m_store.BaseUrl)
        visit.Get("/Store/Register.aspx")
        Assert.Equal(HttpStatusCode.OK, visit.Status)

        ' Nothing is filled in, so the page must answer with its own validation texts rather than
        ' an error page.
        visit.Post("/Store/Register.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$btnRegister$mainButton"}, {"__EVENTARGUMENT", ""}})
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains("Fill in the company.", visit.Html)
        Assert.Contains("The code from the image is wrong.", visit.Html)
    End Sub

    <Fact>
    Public Sub SignedInCustomersProfileFormLeavesThePasswordOut()
        Dim group As Integer = m_store.AddGroup("Profile")
        m_store.AddGood("Mug", group, 3, 5)
        Dim visit As Visit = CustomerWithCart("Profile Buyer", "6 Main St", "p" & m_store.RunTag, group)

        visit.Get("/Store/Register.aspx")
        Assert.Contains("Profile Buyer", visit.Html)
        ' The password secret must appear nowhere in the page, not even as a field's value.
        Assert.DoesNotContain("secret", visit.Html)
    End Sub

    <Fact>
    Public Sub OrderPlacedOnTheOrderPageIsMailedAndReadInTheReports()
        Dim group As Integer = m_store.AddGroup("Checkout")
        m_store.AddGood("Kettle", group, 11, 5)
        Dim good As String = "Kettle " & m_store.RunTag
        Dim username As String = "w" & m_store.RunTag
        Dim visit As Visit = CustomerWithCart("Web Buyer " & m_store.RunTag, "4 Main St", username, group)

        visit.Get("/Store/order.aspx")
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains("Web Buyer " & m_store.RunTag, visit.Html)
        Assert.Contains(good, visit.Html)
        ' The form's bot check takes an answer sooner than two seconds for a bot's.
        Threading.Thread.Sleep(2500)
        visit.Post("/Store/order.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$btnOrder$mainButton"}, {"__EVENTARGUMENT", ""}})
        ' The order code is read from the confirmation text; an empty match means no order was
        ' taken.
        Dim code As String = Regex.Match(visit.Html, "Your order code is (\d+)\.").Groups(1).Value
        Assert.NotEqual("", code)
        ' The host writes every mail into smtp.log in RunFolder; a message to the customer's
        ' address shows the order was mailed.
        Assert.Contains("To: " & username & "@example.com", File.ReadAllText(Path.Combine(m_store.RunFolder, "smtp.log")))

        ' A warehouse user of level 0 signs in and is led to the reports, which list the order.
        Dim admin As Visit = SignedInAdmin("Clerk", 0)
        ' A level 0 user is sent to the reports; level 1 users go to the galleries page, as the
        ' picture tests check.
        Assert.Equal(HttpStatusCode.Found, admin.Status)
        Assert.Equal("/Store/Admin/Reports.aspx", admin.Location)
        admin.Get("/Store/Admin/Reports.aspx")
        Assert.Equal(HttpStatusCode.OK, admin.Status)
        ' One table row: the order's code, a cell of any text, the buyer, then the good's tagged
        ' name.
        Assert.Matches("<td>" & code & "</td><td>[^<]*</td><td>Web Buyer " & m_store.RunTag & "</td><td>" & good & "</td>", admin.Html)
    End Sub

    <Fact>
    Public Sub OrdersSortedInTheReportsKeepTheirOrderWhenListedAgain()
        Dim good As Integer = m_store.AddGood("Globe", m_store.AddGroup("Sorted"), 4, 5)
        Dim buyer As String = "Sort Buyer " & m_store.RunTag
        Dim customer As New DomainModel.ECommerceCustomer(m_store.Db)
        customer.CreateCustomer(New Object() {buyer, "9 Main St", "1000", "555", "r" & m_store.RunTag & "@example.com",
                                              DBNull.Value, DBNull.Value, DBNull.Value, CInt(UserType.Person), 1, "r" & m_store.RunTag, "secret"})
        ' The customer's ID is found by its tagged username, so the two orders below belong to it.
        Dim customerID As Integer = CInt(m_store.Db.ExecuteScalar("SELECT ID FROM StoreCustomers WHERE Username = ?", "r" & m_store.RunTag))
        For Each code As String In {"R" & m_store.RunTag & "1", "R" & m_store.RunTag & "2"}
            ' Two orders written straight into StoreOrders, with codes ending in 1 and 2.
            m_store.Db.ExecuteNonQuery("INSERT INTO StoreOrders (CustomerID, GoodID, Qtty, Measure, OrderRealTime, OrderCode, Price) VALUES (?, ?, 1, 'pcs', ?, ?, 4)",
                                       customerID, good, Date.Now, code)
        Next
        Dim admin As Visit = SignedInAdmin("Sorter", 0)
        admin.Get("/Store/Admin/Reports.aspx")
        Dim searchOrders As New Dictionary(Of String, String) From {
            {admin.FieldName("tbSearchOrder"), buyer}, {admin.FieldName("btnSearchOrder"), "Search"}}
        admin.Post("/Store/Admin/Reports.aspx", searchOrders)

        ' The order's header sorts descending, and the search listed again keeps that.
        admin.Post("/Store/Admin/Reports.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$gvOrders"}, {"__EVENTARGUMENT", "Sort$OrderCode"}})
        ' Sorted descending, code 2 comes before code 1; the < after each ends its cell.
        Assert.Matches("(?s)R" & m_store.RunTag & "2<.*R" & m_store.RunTag & "1<", admin.Html)
        ' Searching again rebuilds the list, which must keep the sort chosen before.
        admin.Post("/Store/Admin/Reports.aspx", searchOrders)
        Assert.Matches("(?s)R" & m_store.RunTag & "2<.*R" & m_store.RunTag & "1<", admin.Html)
    End Sub

    <Fact>
    Public Sub EPayFormSendsTheTotalAsShownWithTwoDecimals()
        Dim group As Integer = m_store.AddGroup("Lamps")
        m_store.AddGood("Lamp", group, 9.99, 5)
        ' The current KIN is kept so finally can put it back.
        Dim kin As Object = m_store.Db.ExecuteScalar("SELECT KIN FROM StoreConfigurations")
        m_store.Db.ExecuteNonQuery("UPDATE StoreConfigurations SET KIN = ?", "K" & m_store.RunTag)
        Try
            Dim visit As Visit = CustomerWithCart("Lamp Buyer", "8 Main St", "e" & m_store.RunTag, group)
            visit.Get("/Store/order.aspx")
            ' The same wait as the other order test, past the form's bot check.
            Threading.Thread.Sleep(2500)
            visit.Post("/Store/order.aspx", New Dictionary(Of String, String) From {
                       {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$btnOrder$mainButton"}, {"__EVENTARGUMENT", ""}})

            ' Two at the customer's 10.99 with 20% VAT come to 26.376: shown and sent as 26.38.
            visit.Get("/Store/ePay.aspx")
            Assert.Contains("<b>26.38 ", visit.Html)
            ' The form's TOTAL field carries the same rounded total the page shows.
            Assert.Contains("name=TOTAL value=""26.38""", visit.Html)
        Finally
            ' Restored even when an assert fails; the host's cache is then emptied so no page
            ' keeps the changed KIN.
            m_store.Db.ExecuteNonQuery("UPDATE StoreConfigurations SET KIN = ?", kin)
            Call New Visit(m_store.BaseUrl).Get("/ClearCache.aspx")
        End Try
    End Sub

    ''' <summary>A standard banner at position 1 and a large one, saved for the test (tagged with its RunTag); their IDs.</summary>
    Private Function SaveBanners(ByVal banners As PageModel.Banners) As Integer()
        Dim tag As String = m_store.RunTag
        Dim standard As New PageModel.Banner With {.Url = "http://example.com/left" & tag, .ImageUrl = "~/Store/images/banners/left" & tag & ".png",
                                                   .Description = "Left " & tag, .Impressions = 1, .Company = "Shop", .ContactPerson = "Ann",
                                                   .Telephone = "555", .Address = "Street", .Email = "ann@example.com",
                                                   .ExpiredDate = Date.Now.AddDays(10), .Position = 1, .Keyword = Nothing}
        ' The large banner starts from the standard one's values and changes only its link,
        ' picture, description and keyword.
        Dim large As PageModel.Banner = standard
        large.Url = "http://example.com/large" & tag
        large.ImageUrl = "~/Store/images/banners/large" & tag & ".png"
        large.Description = "Large " & tag
        large.Keyword = "1"
        ' CreateBanner answers whether it saved; both must be saved for the IDs below.
        Assert.True(banners.CreateBanner(m_store.Db, standard))
        Assert.True(banners.CreateBanner(m_store.Db, large))
        ' IDs are read back by ClientUrl, which the tag makes unique to this run.
        Return New Integer() {CInt(m_store.Db.ExecuteScalar("SELECT ID FROM StoreBanners WHERE ClientUrl = ?", standard.Url)),
                              CInt(m_store.Db.ExecuteScalar("SELECT ID FROM StoreBanners WHERE ClientUrl = ?", large.Url))}
    End Function

    <Fact>
    Public Sub SavedBannersRotateInTheLeftColumnAndTheLargePanel()
        ' A fresh request in the tests' process, since the store's classes keep state in the
        ' request's cache and session.
        m_store.NewRequest()
        Dim tag As String = m_store.RunTag
        Dim banners As New PageModel.Banners(m_store.Db)
        Dim ids As Integer() = SaveBanners(banners)
        Dim standardID As Integer = ids(0)
        Dim largeID As Integer = ids(1)
        Try
            Dim visit As New Visit(m_store.BaseUrl)
            ' The host's cache is emptied so the new banners are read from the database.
            visit.Get("/ClearCache.aspx")
            visit.Get("/Store/Default.aspx")
            Assert.Equal(HttpStatusCode.OK, visit.Status)
            ' Each shows its picture, linked through the clicks counter: the large one in the large
            ' panel, the other one in the left column at its position.
            Assert.Matches("class=""largeBanner"">\s*<a [^>]*href=""/Store/Admin/ClicksCounter\.aspx\?bannerid=" & largeID & "&amp;[^""]*"" target=""_blank"">" &
                           "<img src=""/Store/images/banners/large" & tag & "\.png"" alt=""Large " & tag & """", visit.Html)
            Assert.Matches("<div class=""banner"">\s*<a [^>]*href=""/Store/Admin/ClicksCounter\.aspx\?bannerid=" & standardID & "&amp;[^""]*"" target=""_blank"">" &
                           "<img src=""/Store/images/banners/left" & tag & "\.png"" alt=""Left " & tag & """", visit.Html)
        Finally
            ' Deleted in finally so other tests' pages never show them.
            banners.DeleteBanner(m_store.Db, standardID)
            banners.DeleteBanner(m_store.Db, largeID)
        End Try
    End Sub

    <Fact>
    Public Sub BannersSavedAfterOneThatFailedShowToVisitors()
        m_store.NewRequest()
        Dim banners As New PageModel.Banners(m_store.Db)
        ' An advertiser's address longer than its column's 255 characters: that banner is not saved.
        Assert.False(banners.CreateBanner(m_store.Db, New PageModel.Banner With {
                     .Url = "http://example.com/?ref=" & New String("a"c, 300), .ImageUrl = "~/Store/images/banners/long.png",
                     .Description = "Long", .Impressions = 1, .Company = "Shop", .ContactPerson = "Ann", .Telephone = "555",
                     .Address = "Street", .Email = "ann@example.com", .ExpiredDate = Date.Now.AddDays(10), .Position = 1}))
        ' The saves after the failed one must still succeed.
        Dim ids As Integer() = SaveBanners(banners)
        Try
            Dim visit As New Visit(m_store.BaseUrl)
            visit.Get("/ClearCache.aspx")
            visit.Get("/Store/Default.aspx")
            Assert.Contains("/Store/images/banners/left" & m_store.RunTag & ".png", visit.Html)
        Finally
            banners.DeleteBanner(m_store.Db, ids(0))
            banners.DeleteBanner(m_store.Db, ids(1))
        End Try
    End Sub

    <Fact>
    Public Sub VisitorsAtOnceGetTheirBannersAndVisitorsOneAfterAnotherLeaveNoConnectionOpen()
        m_store.NewRequest()
        Dim banners As New PageModel.Banners(m_store.Db)
        Dim ids As Integer() = SaveBanners(banners)
        ' Counts the connections open on the tests' database, the tests' own included.
        Dim connections As String = "SELECT COUNT(*) FROM information_schema.PROCESSLIST WHERE DB = DATABASE()"
        Try
            ' Emptied once before the visitors, not once each, so they all meet the same cache.
            Call New Visit(m_store.BaseUrl).Get("/ClearCache.aspx")
            ' Lets the twenty threads' requests to the one host run at once instead of queuing
            ' behind the default per-host limit.
            ServicePointManager.DefaultConnectionLimit = 20
            Dim pages(19) As String
            ' Twenty threads, each a new Visit with its own cookies; each writes only its own slot
            ' of pages, so no lock is needed.
            Dim visitors As List(Of Threading.Thread) = Enumerable.Range(0, 20).Select(
                Function(i) New Threading.Thread(Sub() pages(i) = New Visit(m_store.BaseUrl).Get("/Store/Default.aspx"))).ToList()
            visitors.ForEach(Sub(visitor) visitor.Start())
            ' Join waits for every page before any is checked.
            visitors.ForEach(Sub(visitor) visitor.Join())
            Assert.All(pages, Sub(page) Assert.Contains("/Store/images/banners/left" & m_store.RunTag & ".png", page))
            Assert.All(pages, Sub(page) Assert.Contains("/Store/images/banners/large" & m_store.RunTag & ".png", page))

            ' Each visitor one after another has a session of its own; the store's connections go back to its pool.
            Dim before As Long = CLng(m_store.Db.ExecuteScalar(connections))
            ' Thirty new visitors in a row, each starting a session; if connections were not
            ' returned, the count would grow with them.
            For i As Integer = 1 To 30
                Call New Visit(m_store.BaseUrl).Get("/Store/Default.aspx")
            Next
            ' Allows up to 5 more than before for connections the pool keeps open.
            Assert.InRange(CLng(m_store.Db.ExecuteScalar(connections)), 0, before + 5)
        Finally
            banners.DeleteBanner(m_store.Db, ids(0))
            banners.DeleteBanner(m_store.Db, ids(1))
        End Try
    End Sub

    <Fact>
    Public Sub PictureUploadedInTheGalleriesShowsOnTheCardAndIsDeleted()
        ' A good in a group of its own, tagged so the galleries search finds only it.
        Dim id As Integer = m_store.AddGood("Vase", m_store.AddGroup("Gallery"), 9, 1)
        Call New Visit(m_store.BaseUrl).Get("/ClearCache.aspx") ' the goods another test's requests left in the store's cache
        ' A level 1 user lands on the galleries page, not the reports.
        Dim admin As Visit = SignedInAdmin("Editor", 1)
        Assert.Equal("/Store/Admin/Default.aspx", admin.Location)

        ' The galleries page: the good is searched for by its name and chosen, then a picture is uploaded.
        admin.Get("/Store/Admin/Default.aspx")
        ' Searched by its tagged name; Select$0 then picks the first row, the only one.
        admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {
                   {admin.FieldName("tbSearch"), "Vase " & m_store.RunTag}, {admin.FieldName("btnSearch"), "Search"}})
        admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$gvGoods"}, {"__EVENTARGUMENT", "Select$0"}})
        ' A blank 40 by 30 PNG made in memory; that size is checked in the page's img tag.
        Dim picture As New MemoryStream()
        Using bitmap As New Drawing.Bitmap(40, 30)
            bitmap.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Sent as multipart with the upload button's field set, so the postback runs its click.
        admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {{admin.FieldName("btnUploadImage"), "Upload"}},
                   admin.FieldName("imageUpload"), "vase.png", "image/png", picture.ToArray())
        Assert.Equal(HttpStatusCode.OK, admin.Status)
        ' The stored file's name is taken from the preview img under ../images/<id>/; an empty
        ' match fails the next assert.
        Dim file As String = Regex.Match(admin.Html, "<img src='\.\./images/" & id & "/([^']+\.png)' width='40' height='30'").Groups(1).Value
        Assert.NotEqual("", file)

        ' It lies in the site's Store/images/<id>/ and shows in the good's card.
        Dim visit As New Visit(m_store.BaseUrl)
        ' Fetched by a visitor who is not signed in: the file is served from the site's folder.
        visit.Get("/Store/images/" & id & "/" & file)
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        visit.Get("/Store/GoodProfile.aspx?ID=" & id)
        Assert.Contains("src='./images/" & id & "/" & file & "'", visit.Html)

        ' dlPreview$ctl00 is the first item of the preview list, here the only picture.
        admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$dlPreview$ctl00$btnDelete"}, {"__EVENTARGUMENT", ""}})
        Assert.DoesNotContain(file, admin.Html)
        visit.Get("/Store/images/" & id & "/" & file)
        ' After deleting, the file itself is gone: NotFound, read through Send's WebException
        ' path.
        Assert.Equal(HttpStatusCode.NotFound, visit.Status)
    End Sub

    <Fact>
    Public Sub TenPicturesReorderedInTheGalleriesSortByTheirPositions()
        Dim id As Integer = m_store.AddGood("Jug", m_store.AddGroup("Reorder"), 9, 1)
        Call New Visit(m_store.BaseUrl).Get("/ClearCache.aspx") ' the goods another test's requests left in the store's cache
        Dim admin As Visit = SignedInAdmin("Sorter", 1)
        admin.Get("/Store/Admin/Default.aspx")
        admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {
                   {admin.FieldName("tbSearch"), "Jug " & m_store.RunTag}, {admin.FieldName("btnSearch"), "Search"}})
        admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$gvGoods"}, {"__EVENTARGUMENT", "Select$0"}})
        Dim picture As New MemoryStream()
        Using bitmap As New Drawing.Bitmap(40, 30)
            bitmap.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Ten uploads of the same picture; each must show as a file of its own.
        For i As Integer = 1 To 10
            admin.Post("/Store/Admin/Default.aspx", New Dictionary(Of String, String) From {{admin.FieldName("btnUploadImage"), "Upload"}},
                       admin.FieldName("imageUpload"), "jug.png", "image/png", picture.ToArray())
        Next
        ' Matches each preview's img; group 1 is the file name from the underscore on.
        Dim shown As String = "<img src='\.\./images/" & id & "/\d+(_\d+)\.png'"
        ' Suffixes in the order the page lists the pictures before reordering.
        Dim listed As List(Of String) = (From m As Match In Regex.Matches(admin.Html, shown) Select m.Groups(1).Value).ToList()
        Assert.Equal(10, listed.Count)

        ' The pictures as listed take positions 1 to 10; their names then sort in that order.
        Dim positions As New Dictionary(Of String, String) From {{admin.FieldName("btnReorder"), "Save order"}}
        ' Every position list on the page, in document order, the order of listed.
        Dim lists As MatchCollection = Regex.Matches(admin.Html, "name=""([^""]*\$cmbPosition)""")
        For i As Integer = 0 To lists.Count - 1
            ' The i-th list gets position i+1, so the pictures are saved in the order just listed.
            positions(WebUtility.HtmlDecode(lists(i).Groups(1).Value)) = CStr(i + 1)
        Next
        admin.Post("/Store/Admin/Default.aspx", positions)
        Dim names As List(Of String) = (From m As Match In Regex.Matches(admin.Html, shown) Select m.Value).ToList()
        ' The saved names must sort by position: sorted ordinally, their suffixes must come out in
        ' the listed order.
        names.Sort(StringComparer.Ordinal)
        Assert.Equal(listed, From name As String In names Select Regex.Match(name, shown).Groups(1).Value)
    End Sub

    <Fact>
    Public Sub ConfigUploadRefusesAFileNotNamedAppConfig()
        Dim admin As Visit = SignedInAdmin("Keeper", 1)
        admin.Get("/Store/Admin/ConfigUpload.aspx")
        ' A file named notes.xml goes into the upload field; the page must answer with its refusal
        ' text, not an error.
        admin.Post("/Store/Admin/ConfigUpload.aspx", New Dictionary(Of String, String) From {{admin.FieldName("btnUpload"), "Upload"}},
                   admin.FieldName("upl"), "notes.xml", "application/xml", Text.Encoding.UTF8.GetBytes("<notes />"))
        Assert.Equal(HttpStatusCode.OK, admin.Status)
        Assert.Contains("The file is not accepted.", admin.Html)
    End Sub

    <Fact>
    Public Sub DeliveryCalculatorListsTheCouriersPlacesAndPutsItsPriceOnTheOrder()
        Dim group As Integer = m_store.AddGroup("Parcel")
        m_store.AddGood("Parcel", group, 10, 5)
        Dim username As String = "d" & m_store.RunTag
        ' Two pieces of a good of ratio 0.5: 1 kg in the cart.
        Dim visit As Visit = CustomerWithCart("Parcel Buyer", "5 Main St", username, group)

        ' The order page hands the cart's weight to the calculator, which lists the courier's places
        ' after its own Sofia entry, and its services.
        visit.Get("/Store/order.aspx")
        ' Reached right after the order page, which hands over the cart's weight.
        visit.Get("/Store/DeliveryCalculator.aspx")
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains("<option value=""68134"">гр. софия</option>", visit.Html)
        Assert.Contains("<option value=""56784"">гр. пловдив</option>", visit.Html)
        Assert.Contains("value=""2"">стандарт 24 часа</option>", visit.Html)

        ' The standard service to Plovdiv: 4.80 and 0.60 a kilogram.
        Dim submit As String = Regex.Match(visit.Html, "__doPostBack\(&#39;([^&]*Submit\$mainButton)&#39;").Groups(1).Value
        ' Receiver, service and weight fields are found by their name endings; service 2 is the
        ' standard one listed above.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), "2"}, {visit.FieldName("$WEIGHT"), "1"},
                   {"__EVENTTARGET", submit}, {"__EVENTARGUMENT", ""}})
        ' 4.80 plus 0.60 for the cart's 1 kg makes 5.40.
        Assert.Contains("Price: 5.40 лв.", visit.Html)

        ' The back button's name comes from the submit's, with Submit replaced by btnBack.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", submit.Replace("Submit", "btnBack")}, {"__EVENTARGUMENT", ""}})
        ' Back redirects to the order page, which then shows the price.
        Assert.Equal("/Store/order.aspx", visit.Location)
        visit.Get("/Store/order.aspx")
        Assert.Contains("Delivery: 5.40 BGN", visit.Html)
    End Sub

    <Fact>
    Public Sub DeliveryCalculatorPricesTheCityServiceByTheWeightsBand()
        Dim group As Integer = m_store.AddGroup("Bundle")
        Dim id As Integer = m_store.AddGood("Bundle", group, 10, 5)
        ' Ratio 3 makes each piece 3 kg, replacing AddGood's 0.5.
        m_store.Db.ExecuteNonQuery("UPDATE goods SET Ratio = 3 WHERE ID = ?", id)
        ' Two pieces of 3 kg: 6 kg in the cart.
        Dim visit As Visit = CustomerWithCart("Bundle Buyer", "9 Main St", "b" & m_store.RunTag, group)
        visit.Get("/Store/order.aspx")
        visit.Get("/Store/DeliveryCalculator.aspx")
        Dim submit As String = Regex.Match(visit.Html, "__doPostBack\(&#39;([^&]*Submit\$mainButton)&#39;").Groups(1).Value

        ' The city service lists weight bands; 6 kg falls in the 6 - 20 kg band: 3.50 and 0.30 a kilogram of 20.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), "9"},
                   {"__EVENTTARGET", visit.FieldName("$SERVICE")}, {"__EVENTARGUMENT", ""}})
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), "9"},
                   {"__EVENTTARGET", submit}, {"__EVENTARGUMENT", ""}})
        ' 3.50 plus 0.30 × 20 kg makes 9.50: the band's upper weight is priced, not the cart's 6
        ' kg.
        Assert.Contains("Price: 9.50 лв.", visit.Html)
    End Sub

    <Fact>
    Public Sub DeliveryCalculatorListsKilogramsAgainAfterTheCityService()
        Dim group As Integer = m_store.AddGroup("Sack")
        Dim id As Integer = m_store.AddGood("Sack", group, 10, 5)
        m_store.Db.ExecuteNonQuery("UPDATE goods SET Ratio = 3 WHERE ID = ?", id)
        Dim visit As Visit = CustomerWithCart("Sack Buyer", "11 Main St", "s" & m_store.RunTag, group)
        visit.Get("/Store/order.aspx")
        visit.Get("/Store/DeliveryCalculator.aspx")
        Dim submit As String = Regex.Match(visit.Html, "__doPostBack\(&#39;([^&]*Submit\$mainButton)&#39;").Groups(1).Value

        ' The city service's bands, then the standard service again: its 6 kg, not the band's 20, costs 4.80 and 0.60 a kilogram.
        For Each service As String In {"9", "2"}
            ' Service 9 loads the bands, then 2 returns to the standard service, each by its own
            ' postback.
            visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                       {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), service},
                       {"__EVENTTARGET", visit.FieldName("$SERVICE")}, {"__EVENTARGUMENT", ""}})
        Next
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), "2"},
                   {"__EVENTTARGET", submit}, {"__EVENTARGUMENT", ""}})
        ' 4.80 plus 0.60 × 6 makes 8.40; with the band's 20 kg it would be 16.80.
        Assert.Contains("Price: 8.40 лв.", visit.Html)
    End Sub

    <Fact>
    Public Sub DeliveryCalculatorLeavesThePalletsOfTheCargoServiceOffTheStandardOne()
        Dim group As Integer = m_store.AddGroup("Drum")
        Dim id As Integer = m_store.AddGood("Drum", group, 10, 5)
        m_store.Db.ExecuteNonQuery("UPDATE goods SET Ratio = 3 WHERE ID = ?", id)
        Dim visit As Visit = CustomerWithCart("Drum Buyer", "13 Main St", "m" & m_store.RunTag, group)
        visit.Get("/Store/order.aspx")
        visit.Get("/Store/DeliveryCalculator.aspx")
        Dim submit As String = Regex.Match(visit.Html, "__doPostBack\(&#39;([^&]*Submit\$mainButton)&#39;").Groups(1).Value
        ' The service list's name is read once; the pallets box's name is read only after cargo is
        ' chosen.
        Dim service As String = visit.FieldName("$SERVICE")

        ' Cargo with pallets, then the standard service: its 6 kg, without pallets, costs 4.80 and 0.60 a kilogram.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {service, "4"}, {"__EVENTTARGET", service}, {"__EVENTARGUMENT", ""}})
        ' The pallets checkbox is on the page once cargo is chosen; checking it posts back too.
        Dim pallets As String = visit.FieldName("$chkPAL")
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {service, "4"}, {pallets, "on"}, {"__EVENTTARGET", pallets}, {"__EVENTARGUMENT", ""}})
        ' Switches to the standard service while pallets is still on.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {service, "2"}, {pallets, "on"}, {"__EVENTTARGET", service}, {"__EVENTARGUMENT", ""}})
        ' The submit leaves the checkbox out, since Post never scrapes checkboxes.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {service, "2"}, {"__EVENTTARGET", submit}, {"__EVENTARGUMENT", ""}})
        ' The same 8.40 as 6 kg without pallets: nothing from the cargo choice is added.
        Assert.Contains("Price: 8.40 лв.", visit.Html)
    End Sub

    <Fact>
    Public Sub DeliveryCalculatorPricesTheWeightAndValueTheUserChose()
        Dim group As Integer = m_store.AddGroup("Box")
        m_store.AddGood("Box", group, 10, 5)
        Dim visit As Visit = CustomerWithCart("Box Buyer", "15 Main St", "x" & m_store.RunTag, group)
        visit.Get("/Store/order.aspx")
        visit.Get("/Store/DeliveryCalculator.aspx")
        Dim submit As String = Regex.Match(visit.Html, "__doPostBack\(&#39;([^&]*Submit\$mainButton)&#39;").Groups(1).Value

        ' The cart's 1 kg and value are only offered: 3 kg insured for 100 cost 4.80, 0.60 a kilogram and 1% of the value.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), "2"}, {visit.FieldName("$WEIGHT"), "3"},
                   {visit.FieldName("$chkINS"), "on"}, {visit.FieldName("$VAL"), "100"}, {"__EVENTTARGET", submit}, {"__EVENTARGUMENT", ""}})
        ' 4.80 + 0.60 × 3 + 1% of 100 = 4.80 + 1.80 + 1.00 = 7.60.
        Assert.Contains("Price: 7.60 лв.", visit.Html)
    End Sub

    <Fact>
    Public Sub DeliveryPriceStaysInTheOrdersTotalAndGoesIntoItsMail()
        Dim group As Integer = m_store.AddGroup("Crates")
        m_store.AddGood("Crate", group, 10, 5)
        Dim buyer As String = "Crate Buyer " & m_store.RunTag
        Dim visit As Visit = CustomerWithCart(buyer, "7 Main St", "c" & m_store.RunTag, group)
        visit.Get("/Store/order.aspx")
        visit.Get("/Store/DeliveryCalculator.aspx")
        Dim submit As String = Regex.Match(visit.Html, "__doPostBack\(&#39;([^&]*Submit\$mainButton)&#39;").Groups(1).Value
        ' The same standard 1 kg calculation as before, 5.40, then back to the order page.
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {visit.FieldName("$RCPT"), "56784"}, {visit.FieldName("$SERVICE"), "2"}, {visit.FieldName("$WEIGHT"), "1"},
                   {"__EVENTTARGET", submit}, {"__EVENTARGUMENT", ""}})
        visit.Post("/Store/DeliveryCalculator.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", submit.Replace("Submit", "btnBack")}, {"__EVENTARGUMENT", ""}})

        ' The order page shown again still shows the 5.40 delivery and adds it to the cart's 26.40.
        visit.Get("/Store/order.aspx")
        visit.Get("/Store/order.aspx")
        Assert.Contains("Delivery: 5.40 BGN", visit.Html)
        ' 26.40 is two at the customer's 11 (AddGood's PriceOut1, one above PriceOut2) with 20%
        ' VAT; plus 5.40 makes 31.80.
        Assert.Contains("Total: 31.80", visit.Html)

        Threading.Thread.Sleep(2500)
        visit.Post("/Store/order.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$btnOrder$mainButton"}, {"__EVENTARGUMENT", ""}})
        Dim code As String = Regex.Match(visit.Html, "Your order code is (\d+)\.").Groups(1).Value
        Assert.NotEqual("", code)
        ' The lazy .*? stops at the first END MESSAGE after this order's code, so only this
        ' order's mail is read from a log that holds others.
        Dim mail As String = Regex.Match(File.ReadAllText(Path.Combine(m_store.RunFolder, "smtp.log")),
                                         "(?s)Order: " & code & ".*?END MESSAGE").Value
        Assert.Contains(buyer, mail)
        Assert.Contains("Delivery: 5.40 BGN", mail)
    End Sub

    <Fact>
    Public Sub StoresMasterLinksTheContentPagesByPosition()
        m_store.NewRequest()
        ' A content page at position 1, tagged so its menu text is unique.
        Dim page As New DomainModel.ECommercePage() With {.MenuText = "Tea guide " & m_store.RunTag, .PageHtml = "<p>Steep it.</p>", .Position = 1}
        Assert.True(page.SubmitNewPage(m_store.Db))
        ' The highest ID in StorePages; the tests run one at a time, so no other insert comes
        ' between.
        page.ID = CInt(m_store.Db.ExecuteScalar("SELECT MAX(ID) FROM StorePages"))
        Try
            Dim visit As New Visit(m_store.BaseUrl)
            visit.Get("/ClearCache.aspx")
            ' A page of the store's master, which carries the content links.
            visit.Get("/Store/Register.aspx")
            ' Position 1 comes before the Feedback page (Position 3); each links to ViewPage.aspx.
            Dim link As String = "<a href=""/Store/ViewPage.aspx?pid=" & page.ID & """>Tea guide " & m_store.RunTag & "</a>"
            Assert.Contains(link, visit.Html)
            ' The new page's link must come before the Feedback link.
            Assert.Matches("(?s)" & Regex.Escape(link) & ".*<a href=""/Store/ViewPage\.aspx\?pid=\d+"">Feedback</a>", visit.Html)

            visit.Get("/Store/ViewPage.aspx?pid=" & page.ID)
            Assert.Contains("<p>Steep it.</p>", visit.Html)
        Finally
            ' Deleted even when an assert fails.
            page.DeletePage(m_store.Db)
        End Try
    End Sub

    <Fact>
    Public Sub StaffMailFailsWhenAnEarlierAddressOfTheListFails()
        m_store.NewRequest()
        ' The same SMTP port WebStore gives run.sh as STORE_SMTP_PORT.
        Dim mail As New Tools.EmailConfiguration With {
            .SmtpHost = "127.0.0.1", .SmtpPort = CInt(StoreDatabase.Setting("STORE_TEST_SMTP_PORT", "2526")),
            .SmtpSender = "store@localhost", .SmtpSubject = "Feedback", .Message = "Hello",
            .Recipients = "orders,orders@localhost"}
        ' The first recipient, orders, has no domain; its failure must make SendAdminEmail answer
        ' False even though another address follows.
        Assert.False(New Tools.Mailer().SendAdminEmail(mail))
    End Sub

End Class
