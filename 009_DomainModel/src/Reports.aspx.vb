#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telbebex.CommonWebModule
Imports DomainModel
Imports Telbebex.DataAccess
Imports Telbebex.Common
#End Region

Partial Class Store_Admin_Reports
    Inherits PageBase

    Private Sub BindCustomers(Optional ByVal customerName As String = Nothing)


        ' The list is built from the user's database on every call, so each bind reflects the
        ' current data rather than a stored copy.
        Dim customers As New ECommerceCustomersList(Me.m_usrData.userDatabase)

        ' A null or empty name skips ApplyFilter, so the grid shows every customer; this is how
        ' btnAllCustomers_Click gets the full list by passing nothing.
        If Not String.IsNullOrEmpty(customerName) Then

            customers.ApplyFilter(customerName)

        End If

        gvCustomers.DataSource = customers.DefaultView
        gvCustomers.DataBind()
    End Sub

    Private Sub AddInvoiceColumns()
        '' Company
        Dim boundField As New BoundField()

        With boundField
            .DataField = "Company"
            .SortExpression = "Company"
            .HeaderText = m_locator.GetString("strCompany")
            .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        End With

        ' Columns are inserted one after another at positions 4 to 8, so each new column lands
        ' right after the one added before it; the columns that were already at index 4 or later
        ' move right by five.
        gvOrders.Columns.Insert(4, boundField)

        '' VatNumber:
        boundField = New BoundField()

        With boundField
            .DataField = "VatNumber"
            .SortExpression = "VatNumber"
            .HeaderText = m_locator.GetString("strVatNumber")
            .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        End With

        gvOrders.Columns.Insert(5, boundField)

        '' Bulstat:
        boundField = New BoundField()

        With boundField
            .DataField = "Bulstat"
            .SortExpression = "Bulstat"
            .HeaderText = m_locator.GetString("Bulstat")
            .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        End With

        gvOrders.Columns.Insert(6, boundField)

        '' MOL:
        boundField = New BoundField()

        With boundField
            .DataField = "MOL"
            .SortExpression = "MOL"
            .HeaderText = m_locator.GetString("MOL")
            .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        End With

        gvOrders.Columns.Insert(7, boundField)

        '' Address:
        boundField = New BoundField()

        With boundField
            .DataField = "CompanyAddress"
            .SortExpression = "CompanyAddress"
            .HeaderText = m_locator.GetString("Address")
            .HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        End With

        gvOrders.Columns.Insert(8, boundField)

    End Sub

    Private Sub BindOrders(Optional ByVal sortExpr As String = "", Optional ByVal filter As String = Nothing)

        Dim orders As ECommerceOrdersList

        ' When no filter is given, the always-true condition " 1=1 " is passed so the list still
        ' gets a condition but no orders are excluded.
        If String.IsNullOrEmpty(filter) Then
            orders = New ECommerceOrdersList(m_usrData, " 1=1 ")
        Else
            orders = New ECommerceOrdersList(m_usrData, filter)
        End If


        ' An empty sort expression leaves the view in its default order; otherwise the direction
        ' comes from Session("SortDirection"), which gvOrders_Sorting toggles. Anything other than
        ' exactly " DESC", including a missing session value, sorts ascending.
        If sortExpr <> "" Then
            If CStr(Session("SortDirection")) = " DESC" Then
                orders.DefaultView.Sort = sortExpr + " DESC"
            Else
                orders.DefaultView.Sort = sortExpr + " ASC"
            End If
        End If

        gvOrders.DataSource = orders.DefaultView
        gvOrders.DataBind()

        '' Total
        If gvOrders.Rows.Count > 0 Then

            If m_usrData.userConfiguration.VATRegistration Then
                ' The second-to-last footer cell holds the label and the last one holds the
                ' amount; the label's resource key depends on whether the store is VAT-registered.
                gvOrders.FooterRow.Cells(gvOrders.FooterRow.Cells.Count - 2).Text = m_locator.GetString("Total") + ": "
            Else
                gvOrders.FooterRow.Cells(gvOrders.FooterRow.Cells.Count - 2).Text = m_locator.GetString("strTotal")
            End If

            ' The sum runs over the view's underlying table with no row filter, so it totals
            ' FinalPrice for every loaded order, not just the rows on the current grid page.
            Dim total As String = Format(CDbl(orders.DefaultView.Table.Compute("Sum(FinalPrice)", "")), m_usrData.userConfiguration.StringFormatPrice)
            gvOrders.FooterRow.Cells(gvOrders.FooterRow.Cells.Count - 1).Text = total
            gvOrders.FooterRow.Cells(gvOrders.FooterRow.Cells.Count - 1).HorizontalAlign = HorizontalAlign.Right
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '' hide delete button for workers
        If CInt(Session("UserLevel")) = UserLevel.User Then
            ' Runs on every request, postbacks included, so plain users never get the delete
            ' command on the orders grid.
            CType(gvOrders.Columns(0), CommandField).ShowDeleteButton = False
        End If


        If Not IsPostBack Then

            ' The command texts are image tags built from the page theme, with localized alt and
            ' title text; they are set only on the first request.
            With CType(gvOrders.Columns(0), CommandField)
                .SelectText = "<img src='../../App_Themes/" & Me.Page.Theme & "/review.gif' alt='" + m_locator.GetString("strCustomerInfo") + "' title='" + m_locator.GetString("strCustomerInfo") + "' border='0' />"
                .DeleteText = "<img src='../../App_Themes/" & Me.Page.Theme & "/Delete.gif' alt='" + m_locator.GetString("Delete") + "' title='" + m_locator.GetString("Delete") + "' border='0' />"
                .EditText = "<img src='../../App_Themes/" & Me.Page.Theme & "/Edit.gif' alt='" + m_locator.GetString("strInvoiceInfo") + "' title='" + m_locator.GetString("strInvoiceInfo") + "' border='0' />"
            End With

            ' Clearing the stored filter makes later paging and sorting start from the full order
            ' list.
            Session("filter") = ""


            BindOrders(CStr(Session("SortExpression")))
            BindCustomers(tbSearchCustomer.Text)

            lblSearchOrder.Text = m_locator.GetString("strOrderCode") + " | " + m_locator.GetString("strCustomer") + " | " + m_locator.GetString("Good")

            '' add currency after PriceRate
            If gvOrders.Rows.Count > 0 Then
                ' The currency is appended to the total only on the first request; the rebinds
                ' made by later handlers write the total without it.
                Dim currency As String = m_configuration.Currency

                Dim index As Int16 = CShort(gvOrders.FooterRow.Cells.Count - 1)
                gvOrders.FooterRow.Cells(index).Text = gvOrders.FooterRow.Cells(index).Text + " " + currency
            End If

        End If
        ' Paging is switched back on after every load; gvCustomers_SelectedIndexChanged runs later
        ' in the same request and can turn it off again for that response.
        gvOrders.AllowPaging = True
    End Sub

    Protected Sub gvOrders_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvOrders.PageIndexChanging
        gvOrders.PageIndex = e.NewPageIndex

        ' The stored filter is reused so moving to another page keeps the current search or
        ' customer selection.
        If String.IsNullOrEmpty(CStr(Session("filter"))) Then
            BindOrders(CStr(Session("SortExpression")))
        Else
            BindOrders(CStr(Session("SortExpression")), CStr((Session("filter"))))
        End If

    End Sub

    Protected Sub gvCustomers_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvCustomers.PageIndexChanging

        gvCustomers.PageIndex = e.NewPageIndex
        ' The customer filter saved by btnSearchCustomer_Click is reused; after
        ' btnAllCustomers_Click it is Nothing, which shows all customers.
        BindCustomers(CStr(Session("customersFilter")))
    End Sub

    Protected Sub gvOrders_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles gvOrders.SelectedIndexChanging

        Dim customer As New ECommerceCustomer(Me.m_usrData.userDatabase)

        ' The second data key of the chosen order row is used as the customer ID, so the customers
        ' grid shows just that one customer.
        gvCustomers.DataSource = customer.GetCustomerDataByID(CInt(gvOrders.DataKeys(e.NewSelectedIndex).Values(1)))
        gvCustomers.DataBind()

        ' The customers panel is refreshed explicitly because this event fires from the orders
        ' grid.
        UpdatePanelCustomers.Update()
    End Sub

    Protected Sub gvCustomers_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvCustomers.RowDataBound
        Dim customer As New ECommerceCustomer(Me.m_usrData.userDatabase)
        If e.Row.RowType = DataControlRowType.DataRow Then
            '' Disable customer delete if it has any orders
            Dim ordersCount As Integer = customer.GetOrdersCount(CInt(e.Row.DataItem("ID")))

            If ordersCount > 0 Then
                ' Clearing the text of the first cell removes its delete command, so customers
                ' with orders cannot be deleted from the grid.
                e.Row.Cells(0).Text = ""
            End If
            ' The partners drop-down sits in the last cell; its items come from LoadPartners, and
            ' here it is preselected with the customer's current PartnerID.
            Dim cmbPartners As DropDownList = CType(e.Row.Cells(e.Row.Cells.Count - 1).FindControl("cmbPartners"), DropDownList)
            cmbPartners.SelectedValue = CStr(e.Row.DataItem("PartnerID"))

        End If
    End Sub

    Protected Sub gvOrders_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvOrders.RowDeleting

        Dim order As New ECommerceOrder(Me.m_usrData.userDatabase, Me.m_usrData.userDatabase, Me.m_usrData.userConfiguration)
        order.DeleteOrder(CInt(gvOrders.DataKeys(e.RowIndex).Value))

        ' Both grids are rebound because deleting an order can bring a customer's order count to
        ' zero, which brings back its delete command in gvCustomers_RowDeleting's grid.
        BindOrders(CStr(Session("SortExpression")), CStr((Session("filter"))))
        BindCustomers(CStr(Session("customersFilter")))

        UpdatePanelCustomers.Update()
    End Sub

    Protected Sub gvCustomers_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvCustomers.RowDeleting

        Dim customer As New ECommerceCustomer(Me.m_usrData.userDatabase)
        customer.DeleteCustomer(CInt(gvCustomers.DataKeys(e.RowIndex).Value))

        BindCustomers(CStr(Session("customersFilter")))

    End Sub

    Protected Sub gvCustomers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvCustomers.SelectedIndexChanged
        ' Paging is turned off so all of the selected customer's orders show on one page.
        gvOrders.AllowPaging = False

        BindOrders(CStr(Session("SortExpression")), CStr(" CustomerID = " & gvCustomers.SelectedValue))
        ' The same CustomerID condition is stored as the order filter, so paging, sorting and
        ' deleting keep showing only this customer's orders.
        Session("filter") = " CustomerID = " & gvCustomers.SelectedValue
        tbSearchOrder.Text = ""

        UpdatePanelOrders.Update()

        BindCustomers(CStr(Session("customersFilter")))
    End Sub

    Protected Sub gvOrders_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles gvOrders.Sorting

        ' Every sort click flips the direction. Starting with no stored value, the first click
        ' stores " DESC" and BindOrders sorts descending; the second click stores " ASC".
        If CStr(Session("SortDirection")) = " DESC" Then
            Session("SortDirection") = " ASC"
        Else
            Session("SortDirection") = " DESC"
        End If

        BindOrders(e.SortExpression, CStr((Session("filter"))))

        ' The sort expression is saved after binding, so later rebinds reuse the column the user
        ' sorted last.
        Session("SortExpression") = e.SortExpression

    End Sub

    Protected Sub btnSearchOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchOrder.Click

        Dim searchText As String = QualifySQL(tbSearchOrder.Text.Trim())

        Dim filter As String = ""
        Dim orderCode As Long

        ' Text that parses as a whole number is treated as an order code and matched exactly, for
        ' example "1024" gives OrderCode = '1024'; other text, such as "abc", matches names that
        ' begin with it in either the Names column or g.Name.
        If Long.TryParse(searchText, orderCode) Then
            filter = " OrderCode = '" + searchText + "'"
        Else
            filter = " Names like '" + searchText + "%' OR g.Name like '" + searchText + "%'"
        End If

        BindOrders(CStr(Session("SortExpression")), filter)

        ' The filter is stored so paging, sorting and deleting keep the search results.
        Session("filter") = filter

    End Sub

    Protected Sub btnSearchCustomer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchCustomer.Click

        Dim customerName As String = QualifySQL(tbSearchCustomer.Text.Trim())


        ' The name is stored before binding so paging and deleting reuse the same customer search.
        Session("customersFilter") = customerName

        BindCustomers(customerName)

    End Sub

    Protected Sub btnAllCustomers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAllCustomers.Click

        tbSearchCustomer.Text = ""

        Session("customersFilter") = Nothing

        BindCustomers()

    End Sub

    Protected Sub btnAllOrders_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAllOrders.Click
        tbSearchOrder.Text = ""
        Session("filter") = ""

        ' With no arguments the orders are bound unsorted and unfiltered, whatever sort was stored
        ' before.
        BindOrders()
    End Sub

    Protected Sub gvOrders_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvOrders.RowEditing
        Dim order As New ECommerceOrder(Me.m_usrData.userDatabase, Me.m_usrData.userDatabase, Me.m_usrData.userConfiguration)
        ' The order is looked up by the "ID" data key of the row whose edit button was clicked;
        ' the grid never enters edit mode in this handler, it only fills and shows the invoice
        ' details panel.
        Dim orderDetails As DomainModel.InvoiceDetails = order.GetInvoiceDetails(CInt(gvOrders.DataKeys(e.NewEditIndex).Values("ID")))

        InvoiceDetails.Visible = True

        lblCompany.Text = orderDetails.CustomerName
        lblVatNumber.Text = orderDetails.VatNumber
        lblBulstat.Text = orderDetails.Bulstat
        lblMOL.Text = orderDetails.MOL
        lblAddress.Text = orderDetails.Address
        lblDeliveryAddress.Text = orderDetails.DeliveryAddress

        lblInvCompany.Text = m_locator.GetString("strCompany") + ": "
        lblInvBulstat.Text = m_locator.GetString("Bulstat") + ": "
        lblInvVatNumber.Text = m_locator.GetString("strVatNumber") + ": "
        lblInvMOL.Text = m_locator.GetString("MOL") + ": "
        lblInvAddress.Text = m_locator.GetString("Address") + ": "
        lblInvDeliveryAddress.Text = m_locator.GetString("strDeliveryAddress") + ": "
    End Sub

    Protected Sub LoadPartners(ByVal sender As Object, ByVal e As EventArgs)

        Dim customer As New ECommerceCustomer(Me.m_usrData.userDatabase)

        ' The partner list is shared between requests through the application cache, so each
        ' drop-down in the customers grid reuses one DataView instead of querying the database
        ' again.
        Dim dv As DataView = TryCast(Cache("cmbPartnersDataSource"), DataView)

        If dv Is Nothing Then

            Dim delaySeconds As Long = 0
            ' If the setting is missing or not a whole number, TryParse leaves the value at 0.
            Int64.TryParse(System.Configuration.ConfigurationManager.AppSettings("CacheExpiredInMinutes"), delaySeconds)

            dv = customer.GetAllPartners()

            ' The entry gets an absolute expiry that many minutes from now, and TimeSpan.Zero
            ' turns off sliding expiration.
            Cache.Insert("cmbPartnersDataSource", dv, Nothing, System.DateTime.Now.AddMinutes(delaySeconds), System.TimeSpan.Zero)
        End If

        ' Only the data source and fields are set here; the drop-down is not bound in this method.
        With CType(sender, DropDownList)
            .DataSource = dv
            .DataValueField = "ID"
            .DataTextField = "Company"
        End With

    End Sub

    Protected Sub SavePartnerSettings(ByVal sender As Object, ByVal e As EventArgs)

        Dim result As Byte = 0
        Dim btn As LinkButton = CType(sender, LinkButton)
        ' The drop-down is found through the button's parent, so it must sit in the same container
        ' as the button, and the button's CommandArgument must hold the customer ID.
        Dim cmbPartners As DropDownList = CType(btn.Parent.FindControl("cmbPartners"), DropDownList)

        Dim customer As New ECommerceCustomer(Me.m_usrData.userDatabase)

        Try
            ' Only a return value of 1 counts as success. Any exception is logged with the page
            ' path and treated as a failure, so the user still sees a message instead of an error
            ' page.
            result = CByte(customer.AddPartnerRelationship(CInt(cmbPartners.SelectedValue), CInt(btn.CommandArgument)))
        Catch ex As Exception
            ErrorReport.LogErrorEx(ex, Me.Request.PhysicalPath + ":SavePartnerSettings()")
            result = 0
        End Try

        messageBox.Visible = True
        If (result = 1) Then
            messageBox.Mode = Controls_MessageBox.MessageMode.Message
            messageBox.Text = Resources.Dictionary.strAlertStoreConfigSuccessful
        Else
            messageBox.Mode = Controls_MessageBox.MessageMode.Alert
            messageBox.Text = Resources.Dictionary.strAlertUserProfileUpdateFailed
        End If
    End Sub
End Class
