Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Requests through the running store: the install page leads to the store, which lists a group's
''' goods, opens a product card, fills the cart, takes an order that is mailed and listed in the
''' reports, and answers an empty registration with the page's own messages.
''' </summary>
Public Class WebStoreTests
    Implements IClassFixture(Of WebStore)

    Private ReadOnly m_store As WebStore

    Public Sub New(ByVal store As WebStore)
        m_store = store
    End Sub

    <Fact>
    Public Sub StoreIsInstalledListsAGroupOpensAGoodAndFillsTheCart()
        Dim group As Integer = m_store.AddGroup("Web")
        Dim id As Integer = m_store.AddGood("Teapot", group, 12.5, 4)
        Dim name As String = "Teapot " & m_store.RunTag
        Dim visit As New Visit(m_store.BaseUrl)

        visit.Get("/Default.aspx")
        Assert.Equal(HttpStatusCode.Found, visit.Status)
        Assert.Equal("/Store/Default.aspx", visit.Location)

        visit.Get("/ClearCache.aspx") ' the groups another test's requests left in the store's cache
        visit.Get("/Store/Default.aspx?groupid=" & group)
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains(name, visit.Html)
        Assert.Contains("12.50", visit.Html)

        ' Two of it into the cart: the store's prices are without VAT, so the total adds 20%.
        Dim button As String = visit.FieldName("btnAddToCart")
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {button & ".x", "1"}, {button & ".y", "1"}, {button.Replace("btnAddToCart", "tbQtty"), "2"}})
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains("Total: 30.00", visit.Html)

        visit.Get("/Store/GoodProfile.aspx?ID=" & id)
        Assert.Contains(name, visit.Html)
        Assert.Contains("12.50", visit.Html)
    End Sub

    <Fact>
    Public Sub EmptyRegistrationGetsThePagesOwnMessages()
        Dim visit As New Visit(m_store.BaseUrl)
        visit.Get("/Store/Register.aspx")
        Assert.Equal(HttpStatusCode.OK, visit.Status)

        visit.Post("/Store/Register.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$btnRegister$mainButton"}, {"__EVENTARGUMENT", ""}})
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains("Fill in the company.", visit.Html)
        Assert.Contains("The code from the image is wrong.", visit.Html)
    End Sub

    <Fact>
    Public Sub OrderPlacedOnTheOrderPageIsMailedAndReadInTheReports()
        Dim group As Integer = m_store.AddGroup("Checkout")
        m_store.AddGood("Kettle", group, 11, 5)
        Dim good As String = "Kettle " & m_store.RunTag
        Dim username As String = "w" & m_store.RunTag
        Dim customer As New DomainModel.ECommerceCustomer(m_store.Db)
        customer.CreateCustomer(New Object() {"Web Buyer " & m_store.RunTag, "4 Main St", "1000", "555", username & "@example.com",
                                              DBNull.Value, DBNull.Value, DBNull.Value, CInt(UserType.Person), 1, username, "secret"})
        Dim visit As New Visit(m_store.BaseUrl)

        ' The store's own cache page, so that the new group shows at once; then sign in and fill the cart.
        visit.Get("/ClearCache.aspx")
        visit.Get("/Store/Default.aspx?groupid=" & group)
        Dim login As String = visit.FieldName("tbUsername")
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {login, username}, {login.Replace("tbUsername", "tbPassword"), "secret"},
                   {"__EVENTTARGET", login.Replace("tbUsername", "btnLogin")}, {"__EVENTARGUMENT", ""}})
        Dim button As String = visit.FieldName("btnAddToCart")
        visit.Post("/Store/Default.aspx", New Dictionary(Of String, String) From {
                   {button & ".x", "1"}, {button & ".y", "1"}, {button.Replace("btnAddToCart", "tbQtty"), "2"}})

        visit.Get("/Store/order.aspx")
        Assert.Equal(HttpStatusCode.OK, visit.Status)
        Assert.Contains("Web Buyer " & m_store.RunTag, visit.Html)
        Assert.Contains(good, visit.Html)
        ' The form's bot check takes an answer sooner than two seconds for a bot's.
        Threading.Thread.Sleep(2500)
        visit.Post("/Store/order.aspx", New Dictionary(Of String, String) From {
                   {"__EVENTTARGET", "ctl00$ContentPlaceHolder1$btnOrder$mainButton"}, {"__EVENTARGUMENT", ""}})
        Dim code As String = Regex.Match(visit.Html, "Your order code is (\d+)\.").Groups(1).Value
        Assert.NotEqual("", code)
        Assert.Contains("To: " & username & "@example.com", File.ReadAllText(Path.Combine(m_store.RunFolder, "smtp.log")))

        ' A warehouse user of level 0 signs in and is led to the reports, which list the order.
        m_store.Db.ExecuteNonQuery("INSERT INTO users (Name, Password, UserLevel) VALUES (?, ?, 0)",
                                   "Clerk " & m_store.RunTag, Telbebex.Common.Crypto.EncryptText("pass"))
        Dim admin As New Visit(m_store.BaseUrl)
        admin.Get("/Store/Admin/Login.aspx")
        admin.Post("/Store/Admin/Login.aspx", New Dictionary(Of String, String) From {
                   {"tbUser", "Clerk " & m_store.RunTag}, {"tbPassword", "pass"}, {"btnLogin", "Sign in"}})
        Assert.Equal(HttpStatusCode.Found, admin.Status)
        Assert.Equal("/Store/Admin/Reports.aspx", admin.Location)
        admin.Get("/Store/Admin/Reports.aspx")
        Assert.Equal(HttpStatusCode.OK, admin.Status)
        Assert.Matches("<td>" & code & "</td><td>[^<]*</td><td>Web Buyer " & m_store.RunTag & "</td><td>" & good & "</td>", admin.Html)
    End Sub

End Class
