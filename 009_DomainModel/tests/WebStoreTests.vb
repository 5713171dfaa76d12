Imports System.Net

''' <summary>
''' Requests through the running store: the install page leads to the store, which lists a group's
''' goods, opens a product card, fills the cart, and answers an empty registration with the page's
''' own messages.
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

End Class
