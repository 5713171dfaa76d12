' Code-behind for a storefront page that lists goods from a filtered data view and lets the
' visitor browse by group, search, sort, page, add items to a cart, log in or out, and ask for a
' password email. Page_Init creates the group model, page state and customer objects that every
' later handler reads. On a first request only, Page_Load copies group, page index and search text
' from the page state into the view's filters, then binds the list and builds the menu. Sort, page
' and search handlers reapply the group or search filter, chosen by SearchMode, before calling
' LoadItems. Page_PreRender saves the page state last.
Imports System.Web.UI
Imports System.Data
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports DomainModel
Imports Controls
Imports Navigation
Imports System.Web
Imports Tools
Imports Telbebex.Common
Imports System.Collections.Generic

Partial Class Store
    Inherits PageProductsNomenclature
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Built fresh in Page_Init; LoadItems treats a CustomerID above zero as logged in, while
    ''' Page_PreRender treats any nonzero ID that way.
    ''' </summary>
    Protected customer As DomainModel.ECommerceCustomer
    Private Const PAGE_INDEX As String = "gvGoodsPageIndex"

    Private SEARCH_STRING_KEY As String = "strSearch"
    Private QttyIndex As Short = 2
    ''' <summary>
    ''' Holds group, search text, sort expression, page index and title across requests; a new
    ''' instance each request, persisted by SaveState in Page_PreRender.
    ''' </summary>
    Private pageStateInfo As PageModel.PageState
    Private groupsModel As DomainModel.ECommerceGoodGroups

    ''' <summary>
    ''' Applies the current filters, picks the price column and sort, then binds the list; callers
    ''' must set GroupFilter or SearchFilter first, because only ApplyFilters here makes them take
    ''' effect.
    ''' </summary>
    Private Sub LoadItems(Optional ByVal sortExpression As String = "", _
                          Optional ByVal sortDirection As String = "")
        Dim searchFields As String = ""

        ' An absent or empty setting leaves the view's existing quantity filter as it is.
        If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("QttyFilter")) Then
            m_dvGoods.QttyFilter = ConfigurationManager.AppSettings("QttyFilter")
        End If

        m_dvGoods.ApplyFilters()

        ' A logged-in customer sees prices from their own price group; anyone else sees the group
        ' from site configuration.
        If customer.CustomerID > 0 Then
            'The customer has logged in
            ctrlItemsList.PriceGroupColumn = ProductsDataView.GetPriceColumnByPriceGroup(customer.PriceGroup)
        Else
            ctrlItemsList.PriceGroupColumn = ProductsDataView.GetPriceColumnByPriceGroup(m_configuration.PriceGroup)
        End If

        If sortExpression <> "" Then
            ' "Price" is a logical name, so it is swapped for the real price column; sorting
            ' "Price" with "DESC" becomes that column name, a space and DESC, whereas an empty
            ' direction leaves a trailing space.
            If sortExpression = "Price" Then
                sortExpression = ctrlItemsList.PriceGroupColumn
            End If
            sortExpression = sortExpression + " " + sortDirection
            m_dvGoods.Sort = sortExpression
        Else
            ' With no sort requested, the order comes from the DefaultItemsSortColumn app setting.
            m_dvGoods.Sort = ConfigurationManager.AppSettings("DefaultItemsSortColumn")
        End If

        ctrlItemsList.Currency = m_currency
        ctrlItemsList.DataSource = m_dvGoods
        ctrlItemsList.DataBind()


    End Sub

    ''' <summary>
    ''' Moves the view to the customer's price group, then for each cart item finds it in the view
    ''' and copies that row's PriceOut; called after login so cart prices match the new group.
    ''' </summary>
    Private Sub RecalcPricesInShoppingCart()
        m_dvGoods.PriceGroup = customer.PriceGroup

        ' Reads m_dvGoods.Good after each Find, so the order Find then Good must be kept.
        For Each cartItem As Product In ShoppingCartCtrl.ShoppingCart.Items
            m_dvGoods.Find(cartItem.ID)
            cartItem.PriceOut = m_dvGoods.Good.PriceOut
        Next
    End Sub

    ''' <summary>
    ''' Builds the group menu from rows sorted by Name, skipping rows with Code "-1" and groups in
    ''' the hidden list; each link carries ?groupid=ID, which Page_Load reads on the next first
    ''' request.
    ''' </summary>
    Private Sub InitVerticalMenu()
        ' Prepare Menu data
        Dim menuItems As New List(Of IMenuDatasourceItem)
        Dim menuControl As New Navigation.DynamicMenu

        ' Sorting DefaultView changes the shared view's order for any later reader of it.
        groupsModel.GoodsGroups.DefaultView.Sort = "Name"

        For Each row As DataRowView In groupsModel.GoodsGroups.DefaultView()
            If row("Code").ToString() <> "-1" Then
                ' Add menu item
                Dim item As New PageModel.MenuDatasourceItem()
                With item
                    .ItemID = CInt(row("ID"))
                    .ParentId = groupsModel.GetGroupParentID(CStr(row("Code")))
                    .Text = CStr(row("Name"))
                    .Url = "?groupid=" + row("ID").ToString()
                    .ItemImagePath = "images/menuItemsSample.png"
                End With
                ' The hidden list is compared against the ID as a string.
                If Not groupsModel.HiddenGoodsGroupsList.Contains(item.ItemID.ToString) Then
                    menuItems.Add(item)
                End If
            End If
        Next

        menuControl.DataSource = menuItems
        menuControl.DataBind()
        ' The menu's script loader goes before its markup in the same literal text.
        panelVerticalMenu.Text = menuControl.JavaScriptLoader + menuControl.Render

    End Sub

    ''' <summary>
    ''' Leaves search mode for a group: clears search text, resets the page index on both the grid
    ''' and the saved state, and sets the title to the group name.
    ''' </summary>
    Private Sub SelectedGroupChanged(ByVal groupID As Integer)
        m_dvGoods.SearchFilter = ""
        m_dvGoods.GroupFilter = groupID
        pageStateInfo.GroupID = groupID
        pageStateInfo.CustomerSearchText = Nothing
        ctrlItemsList.PageIndex = 0
        pageStateInfo.PageIndex = 0
        m_dvGoods.ApplyFilters()

        pageStateInfo.ItemsListTitle = groupsModel.GetGroupName(groupID, "")
    End Sub

    ''' <summary>
    ''' Runs before Page_Load and every event handler, which all read these objects.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        groupsModel = New DomainModel.ECommerceGoodGroups(m_usrData.userDatabase)
        pageStateInfo = New PageModel.PageState

        customer = New DomainModel.ECommerceCustomer(True, m_usrData.userDatabase)

        ' VAT settings are copied onto the cart on every request, postbacks included.
        ShoppingCartCtrl.ShoppingCart.VATRegistration = m_usrData.userConfiguration.VATRegistration
        ShoppingCartCtrl.ShoppingCart.VATPrice = m_usrData.userConfiguration.VATPrice
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intGroupID As Integer = 0

        ctrlItemsList.AddToCartButtonPic = "~/App_Themes/" + Page.Theme + "/add_to_cart.gif"

        ' Set on every request, so hidden groups stay excluded after postbacks too.
        m_dvGoods.HiddenGoodGroups = groupsModel.HiddenGoodsGroupsList
        ctrlItemsList.PageSize = m_configuration.PageSize

        ' State is restored only on the first load; on postbacks the event handlers reapply
        ' filters themselves.
        If IsPostBack = False Then
            If Not (Request("usernotlogged") Is Nothing) Then
                myMsgDlg.Visible = True
                myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
                myMsgDlg.Text = Resources.Dictionary.strAlertProvideUsernameAndPassword
            End If


            ' A non-numeric groupid fails TryParse and is ignored.
            If Not (Request.QueryString("groupid") Is Nothing) AndAlso Integer.TryParse(Request.QueryString("groupid"), intGroupID) Then
                SelectedGroupChanged(intGroupID)
                pageStateInfo.SearchMode = False
            End If

            ' With no group and no active search, the configured default group is shown.
            If (pageStateInfo.GroupID = 0) AndAlso Not pageStateInfo.SearchMode Then
                pageStateInfo.GroupID = m_configuration.DefaultGroupID
            End If

            ' Either key resets search, page index, title and group; logout sends setdefaults=1.
            If Not (Request.QueryString("setdefaults") Is Nothing) Or Not (Request.QueryString("admin_preview") Is Nothing) Then

                m_dvGoods.SearchFilter = ""

                pageStateInfo.CustomerSearchText = Nothing
                pageStateInfo.PageIndex = 0
                pageStateInfo.GroupID = m_configuration.DefaultGroupID

                pageStateInfo.ItemsListTitle = Nothing
                pageStateInfo.SearchMode = False
            End If

            ctrlItemsList.PageIndex = pageStateInfo.PageIndex

            m_dvGoods.GroupFilter = pageStateInfo.GroupID

            ' SearchFilter is a format string whose two placeholders both get the same saved
            ' search text.
            If Not String.IsNullOrEmpty(pageStateInfo.CustomerSearchText) Then
                m_dvGoods.SearchFilter = String.Format(pageStateInfo.SearchFilter, pageStateInfo.CustomerSearchText, pageStateInfo.CustomerSearchText)
                tbSearchGood.Text = pageStateInfo.CustomerSearchText
            End If

            LoadItems()

            InitVerticalMenu()
        End If

        StandartBanner.LoadBanners(m_usrData.userDatabase)
        BigBanner.LoadBanners(m_usrData.userDatabase)


    End Sub

    ''' <summary>
    ''' Direction toggles only on repeat clicks: Name, then Name again gives ASC then DESC, a third
    ''' click gives ASC, and any other column resets to ASC.
    ''' </summary>
    Protected Sub gvGoods_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles ctrlItemsList.Sorting
        pageStateInfo.SortExpression = e.SortExpression

        If Not pageStateInfo.SearchMode Then
            m_dvGoods.GroupFilter = pageStateInfo.GroupID
        Else
            m_dvGoods.GroupFilter = 0
            m_dvGoods.SearchFilter = String.Format(pageStateInfo.SearchFilter, pageStateInfo.CustomerSearchText, pageStateInfo.CustomerSearchText)
        End If


        ' Sort column and direction live in Session, not in the page state.
        If (Not IsNothing(Session("Sort"))) Then
            'Check if the last sorting is the same header to change the sort direction
            If (Session("Sort").ToString.Trim = e.SortExpression AndAlso Not IsNothing(Session("SortDirection")) _
                AndAlso Session("SortDirection").ToString.Trim = "ASC") Then
                Session("SortDirection") = "DESC"
            Else
                Session("SortDirection") = "ASC"
            End If
        Else
            Session("SortDirection") = "ASC"
        End If

        Session("Sort") = e.SortExpression

        LoadItems(e.SortExpression, Session("SortDirection").ToString)

    End Sub

    ''' <summary>
    ''' Stores the new index in both the grid and the page state, so a later first-load restore
    ''' returns to this page.
    ''' </summary>
    Protected Sub gvGoods_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles ctrlItemsList.PageIndexChanging
        ctrlItemsList.PageIndex = e.NewPageIndex
        pageStateInfo.PageIndex = ctrlItemsList.PageIndex

        If Not pageStateInfo.SearchMode Then
            m_dvGoods.GroupFilter = pageStateInfo.GroupID
        Else
            m_dvGoods.GroupFilter = 0
            m_dvGoods.SearchFilter = String.Format(pageStateInfo.SearchFilter, pageStateInfo.CustomerSearchText, pageStateInfo.CustomerSearchText)
        End If

        ' Convert.ToString turns a missing session value into an empty direction.
        LoadItems(pageStateInfo.SortExpression, Convert.ToString(Session("SortDirection")))
    End Sub

    ''' <summary>
    ''' Builds a cart product from the row matching the clicked item, taking quantity from the list
    ''' control.
    ''' </summary>
    Protected Sub AddToCart() Handles ctrlItemsList.AddToTheCart
        Dim good, item2 As New TGood

        m_dvGoods.Find(ctrlItemsList.ItemID)

        ' good is replaced by the view's current Good, so the New TGood instance is discarded; the
        ' fields below are then set on that row object.
        good = m_dvGoods.Good
        good.ID = ctrlItemsList.ItemID
        good.Ratio = m_dvGoods.Good.Ratio
        good.Name = m_dvGoods.Good.Name
        good.PriceOut = m_dvGoods.Good.PriceOut
        good.Qtty = ctrlItemsList.ItemQuantity

        Dim newProduct As New Product(good)

        ShoppingCartCtrl.ShoppingCart.AddItem(newProduct)

        ' Refreshes only the cart's update panel.
        UpdatePanelShoppingCart.Update()
    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreInit
        ClientTarget = "uplevel"
    End Sub


    ''' <summary>
    ''' On success the customer is saved, items reload with the customer's price column, and cart
    ''' prices are recalculated; on failure an alert is shown.
    ''' </summary>
    Protected Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        If (customer.Load(tbUsername.Text, tbPassword.Text)) Then
            customer.SaveState()
            m_dvGoods.GroupFilter = pageStateInfo.GroupID
            LoadItems()
            RecalcPricesInShoppingCart()
        Else
            ' Show error
            myMsgDlg.Visible = True
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = Resources.Dictionary.invalidUser
        End If
    End Sub

    Protected Sub btnLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        customer.LogOut()

        ' setdefaults is the key that Page_Load checks to reset group and search state.
        Server.Transfer("Default.aspx?setdefaults=1")
    End Sub

    Protected Sub btnForgottenPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnForgottenPassword.Click
        tabForgottenPassword.Visible = True
    End Sub

    Protected Sub btnForgottenPasswordCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnForgottenPasswordCancel.Click
        tabForgottenPassword.Visible = False
    End Sub

    ''' <summary>
    ''' Sends credentials for the entered address through the site's SMTP settings and maps the
    ''' result to a message; a status outside these three cases leaves the dialog's mode and text as
    ''' they were.
    ''' </summary>
    Protected Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        myMsgDlgForgottenPassword.Visible = True

        Dim emailConfig As New EmailConfiguration

        With emailConfig
            .SmtpHost = m_configuration.SmtpHost
            .SmtpPort = m_configuration.SmtpPort
            .SmtpUser = m_configuration.SmtpUser
            .SmtpPassword = m_configuration.SmtpPassword
            .SmtpSender = m_configuration.SmtpSender
            .Recipients = tbEmail.Text
        End With

        Select Case customer.PasswordRetrieval(emailConfig)
            Case PasswordRetrievalStatus.EmailError
                ' Error during sending email
                myMsgDlgForgottenPassword.Mode = Controls_MessageBox.MessageMode.Alert
                myMsgDlgForgottenPassword.Text = Resources.Dictionary.strAlertForgottenPasswordSendError
            Case PasswordRetrievalStatus.NonExistingEmail
                ' Email is not registered within the system
                myMsgDlgForgottenPassword.Mode = Controls_MessageBox.MessageMode.Alert
                myMsgDlgForgottenPassword.Text = Resources.Dictionary.strAlertEmailNotExists
            Case PasswordRetrievalStatus.Success
                ' Credentials are send to the registered user
                myMsgDlgForgottenPassword.Mode = Controls_MessageBox.MessageMode.Message
                myMsgDlgForgottenPassword.Text = Resources.Dictionary.strAlertCredSend
        End Select
    End Sub

    Sub GroupButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Spaces are removed before QualifySQL, so "red apple" is searched as "redapple"; GroupFilter
    ''' 0 searches across all groups.
    ''' </summary>
    Protected Sub ButtonSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
        Dim searchText As String = ""

        searchText = QualifySQL(tbSearchGood.Text.Replace(" ", ""))

        m_dvGoods.SearchFilter = String.Format(pageStateInfo.SearchFilter, searchText, searchText)
        m_dvGoods.GroupFilter = 0

        pageStateInfo.CustomerSearchText = searchText
        pageStateInfo.SearchMode = True

        LoadItems(pageStateInfo.SortExpression, Convert.ToString(Session("SortDirection")))

        ' GroupID is zeroed after loading, so Page_PreRender looks up child groups of 0 if the
        ' search finds nothing.
        pageStateInfo.GroupID = 0

        pageStateInfo.ItemsListTitle = m_locator.GetString("Search")

        UpdatePanelGoods.Update()
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' An empty view shows child groups of the current group as links when there are any,
        ' otherwise the no-results message.
        If m_dvGoods.Count = 0 Then
            ' No results to display
            Dim childGroups As List(Of ECommerceGoodGroups.TGroup)

            ' Check for child groups
            childGroups = groupsModel.GetChildGoodGroupsById(m_usrData.userDatabase, pageStateInfo.GroupID)

            If (childGroups.Count = 0) Then
                messageBox.Visible = True
                messageBox.Text = Resources.Dictionary.NoResults

            Else
                ' Render child goods groups
                PanelChildGoodGroups.Visible = True
                PanelChildGoodGroups.Text = groupsModel.RenderChildGoodGroupsById(childGroups)
            End If
        End If

        ' The customer section

        ' Set the visibility of the panels
        If customer.CustomerID <> 0 Then
            loginPanel.Visible = False
            loggedInPanel.Visible = True
            lblLoginName.Text = customer.Username
        Else
            loginPanel.Visible = True
            loggedInPanel.Visible = False
        End If

        ' Restore the page state
        If pageStateInfo.ItemsListTitle IsNot Nothing Then
            ' A stored title such as the search caption wins; otherwise the current group's name
            ' is shown.
            lblCategory.InnerText = pageStateInfo.ItemsListTitle
        Else
            lblCategory.InnerText = groupsModel.GetGroupName(pageStateInfo.GroupID, "")
        End If

        ' Saved last, so changes from every handler in this request carry over to the next one.
        pageStateInfo.SaveState()
    End Sub

End Class
