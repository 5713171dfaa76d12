' Holds the products a customer has chosen and merges repeated additions of the same good by ID.
' Totals and weight are computed from the wrapped TGood values. ProductsTable builds a fresh
' display table each time it is read, trimming long names to the shared MaxProductNameLength.
' ComputeTotalValue adds VAT on top only when VATRegistration is on and VATPrice is off, using
' VATValue as a fraction.
Imports Telbebex.Common.CommonModule

Namespace DomainModel
Public Class ShoppingCart
    Public Sub New()
    End Sub

    Private _items As New List(Of Product)
    Public Property Items() As List(Of Product)
        Get
            Return _items
        End Get
        Set(ByVal value As List(Of Product))
            _items = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by every cart; the default Int32.MaxValue means names are never cut.
    ''' </summary>
    Private Shared _maxProductNameLength As Integer = Int32.MaxValue
    Public Shared Property MaxProductNameLength() As Integer
        Get
            Return ShoppingCart._maxProductNameLength
        End Get
        Set(ByVal value As Integer)
            ShoppingCart._maxProductNameLength = value
        End Set
    End Property

    Private _VATRegistration As Boolean = False
    Public Property VATRegistration() As Boolean
        Get
            Return _VATRegistration
        End Get
        Set(ByVal value As Boolean)
            _VATRegistration = value
        End Set
    End Property

    Private _VATPrice As Boolean = False
    Public Property VATPrice() As Boolean
        Get
            Return _VATPrice
        End Get
        Set(ByVal value As Boolean)
            _VATPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Built anew on each read, so changes made to the returned table do not reach the cart.
    ''' </summary>
    Public ReadOnly Property ProductsTable() As DataTable
        Get
            Dim dtProducts As New DataTable
            Dim pIDcol As New DataColumn("ProductID", GetType(String))
            Dim pNamecol As New DataColumn("ProductName", GetType(String))
            Dim pQttycol As New DataColumn("ProductQtty", GetType(Double))
            Dim pPricecol As New DataColumn("ProductPrice", GetType(Decimal))
            Dim pMeasurecol As New DataColumn("ProductMeasure", GetType(String))

            dtProducts.Columns.Add(pIDcol)
            dtProducts.Columns.Add(pNamecol)
            dtProducts.Columns.Add(pQttycol)
            dtProducts.Columns.Add(pPricecol)
            dtProducts.Columns.Add(pMeasurecol)

            For Each p As Product In _items
                'load the data in the Table
                Dim row As DataRow = dtProducts.NewRow()
                row("ProductID") = p.Good.ID
                ' Example: with a limit of 9, "Green tea leaves" becomes "Green tea ... ".
                If p.Good.Name.Length > MaxProductNameLength Then
                    row("ProductName") = p.Good.Name.Substring(0, MaxProductNameLength) & " ... "
                Else
                    row("ProductName") = p.Good.Name
                End If
                row("ProductQtty") = p.Good.Qtty
                row("ProductPrice") = p.Good.PriceOut
                row("ProductMeasure") = p.Good.Measure1

                dtProducts.Rows.Add(row)
            Next

            Return dtProducts
        End Get
    End Property

    ''' <summary>
    ''' Example: price 10, quantity 3 and VATValue 0.2 give 30 + 6 = 36 when VAT is added, otherwise
    ''' 30. Each item is computed in Double and converted to Decimal before it is summed.
    ''' </summary>
    Public Function ComputeTotalValue() As Decimal
        Dim Value As Decimal
        For Each p As Product In Me.Items
            If VATRegistration And Not VATPrice Then
                Value += CType(p.Good.PriceOut * p.Good.Qtty + (p.Good.PriceOut * p.Good.Qtty * p.Good.VATValue), Decimal)
            Else
                Value += CType(p.Good.PriceOut * p.Good.Qtty, Decimal)
            End If
        Next
        Return Value
    End Function

    ''' <summary>
    ''' A product whose ID is already in the cart is not added again: its quantity is added to the
    ''' existing entry and the passed instance is not kept.
    ''' </summary>
    Public Sub AddItem(ByVal product As Product)
        Dim existingItem As Product = FindProduct(product.ID)
        If existingItem Is Nothing Then
            _items.Add(product)
        Else
            'Change Qtty of existing Item instead of adding new one
            existingItem.Qtty += product.Good.Qtty
        End If
    End Sub

    Public Sub Clear()
        Items.Clear()
    End Sub

    Public Sub RemoveItem(ByVal product As Product)
        Items.Remove(product)
    End Sub

    ''' <summary>
    ''' For an ID not in the cart, FindProduct returns Nothing, and removing Nothing from the list
    ''' leaves it unchanged.
    ''' </summary>
    Public Sub RemoveItem(ByVal productID As Integer)
        Items.Remove(FindProduct(productID))
    End Sub

    ''' <summary>
    ''' The ID must be in the cart, since the result of FindProduct is used without a check; the
    ''' quantity is a whole number here.
    ''' </summary>
    Public Sub SetQtty(ByVal productID As Integer, ByVal SetValue As Integer)
        FindProduct(productID).Qtty = SetValue
    End Sub


    ''' <summary>
    ''' Linear search by ID that returns the first match, or Nothing when no product matches.
    ''' </summary>
    Public Function FindProduct(ByVal productID As Integer) As Product
        For Each p As Product In _items
            Dim g As TGood = p.Good
            If g.ID = productID Then
                Return p
            End If
        Next
        Return Nothing
    End Function

    'Return product ratio * qtty of the product
    Public Function ComputeWeight() As Decimal
        ' Example: ratio 0.5 with quantity 4 plus ratio 1.2 with quantity 1 give 2 + 1.2 = 3.2.
        Dim Weight As Decimal = 0
        For Each p As Product In Items
            Weight += CType(p.Good.Ratio * p.Good.Qtty, Decimal)
        Next
        Return Weight
    End Function
End Class
End Namespace
