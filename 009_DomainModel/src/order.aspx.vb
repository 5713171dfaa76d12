' Renders the checkout page for a logged-in customer, shows their contact and invoice details from
' an ECommerceCustomer, and turns the shopping cart into a saved order when the order button is
' clicked. Page_Init wires the custom buttons and passes VAT settings to the cart, and Page_Load
' redirects users with no customer and fills the labels only on first load. Page_PreRender
' recomputes the cart weight and keeps the session delivery price only while that weight is
' unchanged. The order click runs a fixed chain: bot check, customer and empty-cart checks,
' InitOrder, validation, Save, SaveEcommerceOrder, notification mails and, optionally, payment
' data for the e-payment step. State shared across requests lives in Session under the keys
' DeliveryPrice, CalculatedWeight, DeliveryCalculationDetails and KIN.
Imports System.Configuration
Imports System.Configuration.ConfigurationManager
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telbebex.CommonTools


Imports Telbebex.Common.Common.Data

Imports Telbebex.Operations

Imports DomainModel

Imports System.Data
Imports MySql.Data.MySqlClient
Imports Telbebex.CommonTools.Tools
Imports Telbebex.Common
Imports System.Collections.Generic

''' <summary>
''' The page needs session state, because the delivery price, the cart weight, the calculation
''' details and KIN are all kept in Session between requests.
''' </summary>
Public Class Store_order
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents imgHeader As Global.System.Web.UI.WebControls.Image
    Protected WithEvents myMsgDlg As Global.Controls_MessageBox
    Protected WithEvents lblPostcodeTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPostcode As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAddressTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAddress As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNamesTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNames As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPhoneTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPhone As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmailTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmail As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVatNumberTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVatNumber As Global.System.Web.UI.WebControls.Label
    Protected WithEvents trVatNumber As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblBulstatTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblBulstat As Global.System.Web.UI.WebControls.Label
    Protected WithEvents trBulstat As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblMOLTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMOL As Global.System.Web.UI.WebControls.Label
    Protected WithEvents trMOL As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblDeliveryAddress As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbDeliveryAddress As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblComment As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbComment As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ctrlCaptcha As Global.Controls_Captcha
    Protected WithEvents ctrlCaptchaMessageBox As Global.Controls_MessageBox
    Protected WithEvents tabForm As Global.System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents imgFooter As Global.System.Web.UI.WebControls.Image
    Protected WithEvents btnOrder As Global.Controls_Button
    Protected WithEvents btnCancel As Global.Controls_Button
    Protected WithEvents trOrderStep As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents OrderNoBot As Global.AjaxControlToolkit.NoBot
    Protected WithEvents btnePay As Global.Controls_Button
    Protected WithEvents btnPaymentTypes As Global.Controls_Button
    Protected WithEvents btnHomePage As Global.Controls_Button
    Protected WithEvents trPaymentStepFinalized As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents imgOrderTop As Global.System.Web.UI.WebControls.Image
    Protected WithEvents ShoppingCartCtrl As Global.Controls_ShoppingCart
    Protected WithEvents lblDeliveryNote As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDeliveryPrice As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotalPrice As Global.System.Web.UI.WebControls.Label
    Protected WithEvents imgOrderBottom As Global.System.Web.UI.WebControls.Image

    ''' <summary>
    ''' Reloaded on every Load, so the click handlers see the customer for the current request; a
    ''' CustomerID of 0 is treated as no logged-in customer.
    ''' </summary>
    Protected customer As ECommerceCustomer
    ''' <summary>
    ''' Assigned only inside btnOrder_Click, so InitOrder must not run before that assignment.
    ''' </summary>
    Private order As ECommerceOrder
    ''' <summary>
    ''' Set from order.GetOrderCode after InitOrder; later used in the mail body, the result
    ''' messages, orderData and paymentData.
    ''' </summary>
    Private _orderCode As String
    ''' <summary>
    ''' Recomputed in Page_PreRender on each request; a value of zero means no delivery or total
    ''' price is shown.
    ''' </summary>
    Private deliveryPrice As Decimal

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Fills the order from the cart, a note, configuration IDs and the loaded currency, then calls
    ''' order.InitOrder; exceptions from currency loading or initialisation are caught by
    ''' btnOrder_Click.
    ''' </summary>
    Private Sub InitOrder()
        Dim cur As New ECommerceCurrency
        ' The note is the OrderNote app setting followed by the names, the delivery address as
        ' edited and the phone, separated by semicolons.
        Dim Note As String = ConfigurationManager.AppSettings("OrderNote") & ": " & _
            lblNames.Text & "; " & tbDeliveryAddress.Text & "; " & lblPhone.Text

        cur.Load(m_usrData.userDatabase, m_configuration.Currency)

        order.Products = ShoppingCartCtrl.ShoppingCart.Items
        ' The note is cut to its first 255 characters, so a 300-character note loses its last 45.
        If Note.Length > 255 Then
            Note = Note.Substring(0, 255)
        End If

        order.DocNote = Note
        order.PartnerID = customer.PartnerID
        order.ObjectID = m_configuration.ObjectID
        order.OperatorID = m_configuration.OperatorID
        order.Lot = m_usrData.userConfiguration.Lot
        ' Text such as True or False converts directly; text that converts neither as a boolean
        ' nor as a number throws InvalidCastException, which btnOrder_Click reports as a save
        ' error.
        order.SaveOrdersInMainDB = CType(System.Configuration.ConfigurationManager.AppSettings("saveOrdersInMainDB"), Boolean)
        order.CurrencyInformation = cur.CurrencyInformation
        order.InitOrder()
    End Sub

    ''' <summary>
    ''' Builds the plain-text mail body: order code, customer block, invoice block, product list
    ''' between two rules, then a delivery line. It reads the labels, which keep their Page_Load
    ''' values across postbacks. For a Person customer the invoice values were never set, so those
    ''' lines end empty.
    ''' </summary>
    Private Function FormatCustomerEmailNotification() As String

        Dim content As String = ""
        Dim separator As String = "     "

        ' _orderCode must already be set, so this runs only after InitOrder and GetOrderCode.
        content = m_locator.GetString("Order") & ": " & _orderCode & _
            Environment.NewLine & Environment.NewLine

        'customer info data
        content += m_locator.GetString("strCustomerInfo") & _
            Environment.NewLine

        content += m_locator.GetString("strPostCode") & ": " & _
            lblPostcode.Text & Environment.NewLine

        ' The delivery address in the text box is used, not the stored customer address, so the
        ' customer's edits appear in the mail.
        content += m_locator.GetString("Address") & ": " & _
           tbDeliveryAddress.Text & Environment.NewLine

        content += m_locator.GetString("strNames") & ": " & _
            lblNames.Text & Environment.NewLine

        content += m_locator.GetString("Telephone") & ": " & _
            lblPhone.Text & Environment.NewLine

        content += m_locator.GetString("Email") & ": " & _
            lblEmail.Text & Environment.NewLine & Environment.NewLine

        'invoice info data
        content += m_locator.GetString("strInvoiceInfo") & _
            Environment.NewLine

        content += m_locator.GetString("VAT") & " " & m_locator.GetString("Number") & ": " & _
            lblVatNumber.Text & Environment.NewLine

        content += m_locator.GetString("Bulstat") & ": " & _
           lblBulstat.Text & Environment.NewLine

        content += m_locator.GetString("MOL") & ": " & _
           lblMOL.Text & Environment.NewLine

        content += "________________________________________________________________________________________" _
            & Environment.NewLine

        ' Five spaces are passed as the column separator for the product lines.
        content += ShoppingCartCtrl.PrintProductsList(separator)

        content += Environment.NewLine & "________________________________________________________________________________________" _
            & Environment.NewLine

        ' A missing DeliveryPrice converts to 0, which selects the delivery note; a price of 5.5
        ' prints as 5.50 followed by the configured currency.
        Dim sessionDeliveryPrice As Decimal = Convert.ToDecimal(Session("DeliveryPrice"))
        If (sessionDeliveryPrice = 0) Then
            content += m_configuration.DeliveryNote
        Else
            content += Resources.Dictionary.strDeliveryPrice & " " & Format(sessionDeliveryPrice, "0.00") & " " & m_configuration.Currency
        End If

        Return content
    End Function


    ''' <summary>
    ''' Handlers are attached to each button's inner link button on every request, during Init, so
    ''' they exist before postback events are raised.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        AddHandler Me.btnOrder.customLinkButton.Click, AddressOf btnOrder_Click
        AddHandler Me.btnCancel.customLinkButton.Click, AddressOf btnCancel_Click
        AddHandler Me.btnePay.customLinkButton.Click, AddressOf btnEPay_Click
        AddHandler Me.btnPaymentTypes.customLinkButton.Click, AddressOf btnPaymentTypes_Click
        AddHandler Me.btnHomePage.customLinkButton.Click, AddressOf btnHomePage_Click

        ' VAT settings reach the cart before any total or weight is computed later in the request.
        ShoppingCartCtrl.ShoppingCart.VATRegistration = m_usrData.userConfiguration.VATRegistration
        ShoppingCartCtrl.ShoppingCart.VATPrice = m_usrData.userConfiguration.VATPrice
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Because Redirect is called with False, the request does not end there and postback
        ' handlers still run; btnOrder_Click checks CustomerID again before saving.
        customer = New ECommerceCustomer(True, m_usrData.userDatabase)

        If (customer.CustomerID = 0) Then
            Response.Redirect("Default.aspx?usernotlogged=1", False)
            Return
        Else
            lblDeliveryNote.Text = m_configuration.DeliveryNote

            ' KIN is copied to Session on every load; btnOrder_Click later requires it to be
            ' non-empty before preparing payment data.
            Session("KIN") = m_configuration.KIN

            'validate the current session data
            If (customer.CustomerID = 0) Then
                Response.Redirect("Register.aspx", False)
                Return
            End If

            ' Filling only on first load keeps the user's edits to the delivery address across
            ' postbacks.
            If (Not IsPostBack) Then
                tbDeliveryAddress.Text = customer.Address

                lblAddress.Text = customer.Address
                lblNames.Text = customer.CustomerName
                lblPostcode.Text = customer.PostCode
                lblPhone.Text = customer.Phone
                lblEmail.Text = customer.Email

                ' Person customers get no invoice fields; other customers see VAT number, Bulstat
                ' and MOL, and the name and address titles switch to company wording.
                If customer.UserType = UserType.Person Then
                    lblVatNumber.Visible = False
                    lblBulstat.Visible = False
                    lblMOL.Visible = False
                    lblVatNumberTitle.Visible = False
                    lblBulstatTitle.Visible = False
                    lblMOLTitle.Visible = False
                Else
                    lblVatNumber.Text = customer.VatNumber
                    lblBulstat.Text = customer.Bulstat
                    lblMOL.Text = customer.MOL
                    lblNamesTitle.Text = m_locator.GetString("strCompany")
                    lblAddressTitle.Text = m_locator.GetString("strCompanyAddress")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each failing step shows an alert and returns, so later steps run only when every earlier one
    ''' succeeded.
    ''' </summary>
    Protected Sub btnOrder_Click(sender As Object, e As EventArgs)
        Dim paymentData As New PaymentData(False)
        Dim mailSender As New Mailer

        ' A failed bot check hides the form and the order step, leaving only the alert.
        If Not OrderNoBot.IsValid Then
            myMsgDlg.Visible = True
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strAlertOrderProcessing")
            tabForm.Visible = False
            trOrderStep.Visible = False
            Return
        End If

        If (customer.CustomerID = 0) Then
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strAlertSessionExpired")
            Return
        End If

        If ShoppingCartCtrl.ShoppingCart.Items.Count = 0 Then
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strAlertCartIsEmpty")
            Return
        End If

        ' The same user database is passed for both database arguments.
        order = New ECommerceOrder(m_usrData.userDatabase, _
                              m_usrData.userDatabase, _
                              m_usrData.userConfiguration)
        ' Both catch blocks log the exception and show the same save error.
        Try
            Me.InitOrder()
            _orderCode = order.GetOrderCode
        Catch ex As ECommerceProExceptions.CurrencyInitializationException
            ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strSaveOrderError")
            Return
        Catch ex As Exception
            ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strSaveOrderError")
            Return
        End Try

        ' A failed validation is logged as a new exception, since no exception was thrown.
        If Not order.Validate Then
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strSaveOrderError")
            ErrorReport.LogErrorEx(New Exception("Operation validation failed!"), Page.Request.PhysicalPath)
            Return
        End If

        Dim success As Boolean

        ' Any exception from Save, concurrency ones included, is logged and treated as a failed
        ' save.
        Try
            success = order.Save
        Catch ex As Telbebex.ConcurrencyException
            ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
            success = False
        Catch ex As Exception
            ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
            success = False
        End Try

        If Not success Then
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strSaveOrderError")
            Return
        End If

        'save e-commerce order
        Dim orderData As New EcommerceOrderData
        orderData.OrderRealTime = DateTime.Now
        orderData.CustomerID = customer.CustomerID
        orderData.DeliveryAddress = tbDeliveryAddress.Text
        orderData.OrderComment = tbComment.Text
        orderData.OrderCode = _orderCode

        ' This runs after the order has been saved, so its failure shows the incomplete-save
        ' message rather than the general save error.
        If Not order.SaveEcommerceOrder(orderData) Then
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strSaveOrderIncompleteError")
            Return
        Else
            ShoppingCartCtrl.Currency = m_configuration.Currency

            'send order email
            mailSender = New Mailer

            Dim email As New EmailConfiguration
            email.SmtpHost = m_configuration.SmtpHost
            email.SmtpPort = m_configuration.SmtpPort
            email.SmtpUser = m_configuration.SmtpUser
            email.SmtpPassword = m_configuration.SmtpPassword
            email.SmtpSender = m_configuration.SmtpSender
            email.SmtpSubject = m_configuration.SmtpSubject

            ' The customer is set as the first recipient, and the body built below serves both
            ' mails.
            email.Recipients = lblEmail.Text
            email.Message = FormatCustomerEmailNotification()
            Dim check As Boolean

            ' One setting controls both mails. The same EmailConfiguration is reused, and
            ' Recipients is swapped between the staff list and the customer. Both send results
            ' are kept in check. When mailing is off, check is True and the success
            ' message is shown.
            If CType(ConfigurationManager.AppSettings("sendCustomerEmailOrder"), Boolean) Then
                email.Recipients = m_configuration.MailsList
                check = mailSender.SendAdminEmail(email)
                email.Recipients = lblEmail.Text
                check = mailSender.SendCustomerEmail(email) And check
            Else
                check = True
            End If

            If (check) Then
                myMsgDlg.Mode = Controls_MessageBox.MessageMode.Message
                myMsgDlg.Text = String.Format(m_locator.GetString("strSendOrderSuccessful"), _orderCode)
            Else
                myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
                myMsgDlg.Text = String.Format(m_locator.GetString("sendOrderEmailFailed"), _orderCode)
            End If

            ' The form is replaced by the finalized step once the order is stored, whether or not
            ' the mails were sent.
            tabForm.Visible = False
            trOrderStep.Visible = False
            trPaymentStepFinalized.Visible = True

            ' Payment data is prepared only when the Demo setting is 0 and KIN is non-empty;
            ' otherwise no payment button is shown.
            If ConfigurationManager.AppSettings("Demo").ToString() = "0" AndAlso _
                Not String.IsNullOrEmpty(CType(Session("KIN"), String)) Then

                'Populate the object
                paymentData.Total = CType(ShoppingCartCtrl.ShoppingCart.ComputeTotalValue, Double)
                paymentData.OrderCode = _orderCode
                paymentData.KIN = Session("KIN").ToString()
                paymentData.Currency = m_configuration.Currency
                ' The payment data is stored through SaveState before the payment button is
                ' offered.
                paymentData.SaveState()

                'show Payment button
                Me.btnePay.Visible = True
            End If

            ' The cart is disabled so its contents cannot change after the order has been placed.
            ShoppingCartCtrl.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Cancel drops the delivery price but leaves the cart items in place.
    ''' </summary>
    Protected Sub btnCancel_Click(sender As Object, e As EventArgs)
        Session.Remove("DeliveryPrice")
        Response.Redirect("Default.aspx?setdefaults=1", False)
    End Sub

    ''' <summary>
    ''' This and the next two handlers clear the cart before leaving the page.
    ''' </summary>
    Protected Sub btnPaymentTypes_Click(sender As Object, e As EventArgs)
        ShoppingCartCtrl.ShoppingCart.Clear()
        Response.Redirect("ViewPage.aspx?pid=1", False)
    End Sub

    Protected Sub btnEPay_Click(sender As Object, e As EventArgs)
        ShoppingCartCtrl.ShoppingCart.Clear()
        Response.Redirect("ePay.aspx", False)
    End Sub

    Protected Sub btnHomePage_Click(sender As Object, e As EventArgs)
        ShoppingCartCtrl.ShoppingCart.Clear()
        Response.Redirect("Default.aspx?setdefaults=1", False)
    End Sub

    ''' <summary>
    ''' PreRender runs after the click handlers, so these prices reflect the cart as it stands at
    ''' the end of the request.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        imgHeader.ImageUrl = "~/App_Themes/" & Theme & "/BuyMenu_Top.jpg"
        imgFooter.ImageUrl = "~/App_Themes/" & Theme & "/BuyMenu_Bottom.jpg"
        imgOrderTop.ImageUrl = "~/App_Themes/" & Theme & "/SmallPanel_Top.jpg"
        imgOrderBottom.ImageUrl = "~/App_Themes/" & Theme & "/SmallPanel_Bottom.jpg"

        'Create the calculation details object
        Dim details As New DeliveryCalculationDetails

        'Set the details
        details.CalculatedWeight = CType(ShoppingCartCtrl.ShoppingCart.ComputeWeight, Double)
        details.CalculatedPrice = ShoppingCartCtrl.ShoppingCart.ComputeTotalValue
        details.Currency = m_configuration.Currency

        'Set the session 
        If (Session("DeliveryCalculationDetails") Is Nothing) Then
            Session.Add("CalculatedWeight", details.CalculatedWeight)
            deliveryPrice = Convert.ToDecimal(Session("DeliveryPrice"))
        Else
            ' The stored weight is compared with the current cart weight. If it differs, the
            ' delivery price is dropped and the current weight is stored, so no delivery price is
            ' shown until a new one is calculated.
            If CType(Session("CalculatedWeight"), Double) <> details.CalculatedWeight Then
                Session.Remove("DeliveryPrice")
                Session.Remove("DeliveryCalculationDetails")
                Session("CalculatedWeight") = details.CalculatedWeight
                ' Nothing sets the Decimal to 0, so the price labels below stay empty. For
                ' example, a stored weight of 2.0 and a cart now weighing 2.5 take this path.
                deliveryPrice = Nothing
                lblDeliveryPrice.Text = ""
                lblTotalPrice.Text = ""
            Else
                deliveryPrice = Convert.ToDecimal(Session("DeliveryPrice"))
            End If
        End If

        ' For a delivery price of 5 and a cart value of 20, the total label reads 25.00, with no
        ' currency appended.
        If deliveryPrice > 0 Then
            lblDeliveryPrice.Text = Resources.Dictionary.strDeliveryPrice & " " + Format(deliveryPrice, "0.00") & " " & m_configuration.Currency
            lblTotalPrice.Text = Resources.Dictionary.strTotal & Format(Decimal.Add(deliveryPrice, details.CalculatedPrice), "0.00")
        End If

        'Save the details 
        Session("DeliveryCalculationDetails") = details

        Me.DataBind()
    End Sub
End Class
