' A user control that shows the session's shopping cart in a GridView and lets the user edit
' quantities or remove items. OnInit takes the cart from the session, or creates and stores one
' there, before anything else touches it. The grid's edit, cancel, update and delete handlers act
' on that cart and reset the edit index. PreRender then rebinds the grid to the cart's products
' table, so the page shows the state left by those handlers. PrintProductsList gives a plain-text
' summary of the same cart.
Imports DomainModel.ShoppingCart

Partial Class Controls_ShoppingCart
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Set in OnInit from Session("Cart"); every other member reads the cart through this field or
    ''' the ShoppingCart property.
    ''' </summary>
    Protected shoppingCartModel As DomainModel.ShoppingCart

    ''' <summary>
    ''' Cell index where RowUpdating looks for the quantity text box; if the grid columns are
    ''' reordered, the cast there fails or reads the wrong cell.
    ''' </summary>
    Private QttyIndex As Int16 = 4 'L'indice della colonna relativa alla quantità
    Protected _currency As String = ""
    Protected _showBuyButton As Boolean = True
    ''' <summary>
    ''' Format pattern for prices and the total in PrintProductsList; a price of 3.5 prints as
    ''' "3.50".
    ''' </summary>
    Private _priceFormat As String = "0.00"
    Private _enabled As Boolean = True
    Protected _fullMode As Boolean = True

#Region "Protected Properties"
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
#End Region


#Region "Public Properties"

    Public Property ShowBuyButton() As Boolean

        Get
            Return _showBuyButton
        End Get
        Set(ByVal value As Boolean)
            _showBuyButton = value
        End Set
    End Property

    Public Property FullMode() As Boolean

        Get
            Return _fullMode
        End Get
        Set(ByVal value As Boolean)
            _fullMode = value
        End Set
    End Property

    Public ReadOnly Property ShoppingCart() As DomainModel.ShoppingCart
        Get
            Return shoppingCartModel
        End Get
    End Property
    Public Property Currency() As String
        Get
            Return _currency
        End Get
        Set(ByVal value As String)
            _currency = value
        End Set
    End Property
    ''' <summary>
    ''' Numero di caratteri massimi del nome che deve essere visualizzato
    ''' </summary>
    ''' <value></value>
    Public Property MaxProductNameLength() As Integer
        Get
            ' Goes through a Shared member of the cart type, so setting it on one control changes
            ' it for every cart.
            Return DomainModel.ShoppingCart.MaxProductNameLength
        End Get
        Set(ByVal value As Integer)
            DomainModel.ShoppingCart.MaxProductNameLength = value
        End Set
    End Property
    Public Property PriceFormat() As String
        Get
            Return _priceFormat
        End Get
        Set(ByVal value As String)
            _priceFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Applied only to the grid in PreRender; the buy button follows the item count instead.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
        End Set
    End Property

#End Region

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        ' The first request of a session creates an empty cart and stores it, and later requests
        ' reuse the stored one.
        If Session("Cart") Is Nothing Then
            shoppingCartModel = New DomainModel.ShoppingCart
            Session("Cart") = shoppingCartModel
        Else
            shoppingCartModel = CType(Session("Cart"), DomainModel.ShoppingCart)
        End If

        ' Runs after the cart is assigned, so handlers of the Init event already find it set.
        MyBase.OnInit(e)
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Writes one line per product (name, quantity, measure, then price and currency), joined by
    ''' separator, then a blank line and the total; with separator "; " a line reads like "Milk; 2;
    ''' l; 1.50 EUR".
    ''' </summary>
    Public Function PrintProductsList(ByVal separator As String) As String
        Dim strProductsList As String = ""

        For Each product As DomainModel.Product In Me.ShoppingCart.Items
            strProductsList += product.Name & separator
            strProductsList += product.Qtty & separator
            strProductsList += product.Measure & separator
            strProductsList += Format(product.PriceOut, PriceFormat) & " " & Currency & System.Environment.NewLine
        Next

        strProductsList += Environment.NewLine & Resources.Dictionary.strTotal & Format(Me.ShoppingCart.ComputeTotalValue, PriceFormat) & " " & Currency
        Return strProductsList
    End Function

#End Region

#Region "GridView events"

    Protected Sub gvCart_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvCartItems.RowCancelingEdit
        ' Leaves edit mode; the grid is rebound in PreRender, not here.
        gvCartItems.EditIndex = -1
    End Sub

    Protected Sub gvCart_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvCartItems.RowEditing
        gvCartItems.EditIndex = e.NewEditIndex
    End Sub

    Protected Sub gvCart_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvCartItems.RowDeleting
        ' DataKeys at the row index gives the product id that the cart uses to find the item.
        Dim ProductId As Integer = gvCartItems.DataKeys(e.RowIndex).Value
        Me.ShoppingCart.RemoveItem(ProductId)
    End Sub

    Protected Sub gvCart_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles gvCartItems.RowUpdating
        Dim ProductId As Integer = gvCartItems.DataKeys(e.RowIndex).Value
        Dim product As DomainModel.Product = Me.ShoppingCart.FindProduct(ProductId)

        Dim row As GridViewRow = gvCartItems.Rows(e.RowIndex)
        Dim qtyTextBox As TextBox = CType(row.Cells(QttyIndex).Controls(0), TextBox)
        Dim qttyText As String = qtyTextBox.Text

        Dim qtty As Double 'Quantità richiesta
        ' Only parseable, positive, finite values are applied; "0", "-1" or "abc" keep the old
        ' quantity. Parsing uses the current culture, so the decimal separator depends on it.
        If Double.TryParse(qttyText, qtty) AndAlso qtty > 0 AndAlso Not Double.IsInfinity(qtty) Then
            product.Qtty = qtty
        End If

        ' Edit mode ends whether or not the new quantity was accepted.
        gvCartItems.EditIndex = -1
    End Sub
#End Region

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        ' Bound on every request after the event handlers have run, so edits and removals already
        ' show.
        gvCartItems.DataSource = shoppingCartModel.ProductsTable

        ' An empty cart disables the buy button.
        If shoppingCartModel.Items.Count = 0 Then
            btnBuy.Enabled = False
        Else
            btnBuy.Enabled = True
        End If

        gvCartItems.Enabled = Enabled

        ' Binds the whole control, including the grid and any binding expressions in its markup.
        Me.DataBind()

    End Sub

End Class
