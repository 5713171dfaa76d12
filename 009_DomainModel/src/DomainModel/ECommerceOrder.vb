' Extends the base order with a product list, currency details and two switches that shape how the
' order is built and stored. InitOrder turns each product into an operation row for the base
' class, and CurrencyInformation must already have a non-zero CurrencyID. SaveEcommerceOrder
' writes one StoreOrders row per product in a single transaction. Products must be assigned before
' InitOrder, SaveEcommerceOrder or the second branch of GetOrderCode, because each of them reads
' it.
Namespace DomainModel
Public Class ECommerceOrder
    Inherits Telbebex.Operations.Order

    Private _currencyInfo As New CurrencyInfo

    Public Property Products() As List(Of Product)
        Get
            Return _products
        End Get
        Set(ByVal value As List(Of Product))
            _products = value
        End Set
    End Property
    Private _products As List(Of Product)

    Public Property CurrencyInformation() As CurrencyInfo
        Get
            Return _currencyInfo
        End Get
        Set(ByVal value As CurrencyInfo)
            _currencyInfo = value
        End Set
    End Property

    ''' <summary>
    ''' When True, InitOrder gives every row lot ID 1 and lot text "NA".
    ''' </summary>
    Public Property Lot() As Boolean = False

    Public Property SaveOrdersInMainDB() As Boolean
        Get
            Return _saveOrdersInMainDB
        End Get
        Set(ByVal value As Boolean)
            _saveOrdersInMainDB = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True, which makes GetOrderCode use the base class's next account number.
    ''' </summary>
    Private _saveOrdersInMainDB As Boolean = True


    Public Sub New(ByVal db As Telbebex.Data.Database, ByVal dbRepl As Telbebex.Data.Database, ByVal currentConfig As Telbebex.Setup.Configuration)
        MyBase.New(db, dbRepl, currentConfig)
    End Sub


    Public Function GetOrderCode() As String
        If SaveOrdersInMainDB Then
            Return CStr(GetSupposedNextAcct())
        Else
            ' Joins three parts: the StoreOrders row count, the ID of the last product's good and
            ' a random number from 1 to 99. For example, 42 rows, good 17 and a draw of 5 give
            ' "42175". Taking the ticks modulo Integer.MaxValue makes the seed fit CInt.
            Return CStr(DatabaseApplication.ExecuteScalar("SELECT COUNT(*) FROM StoreOrders")) & Products(Products.Count - 1).Good.ID & (New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))).Next(1, 100)
        End If
    End Function

    Public Function SaveEcommerceOrder(ByVal orderInfo As EcommerceOrderData) As Boolean
        Dim success As Boolean = True

        Try
            DatabaseApplication.BeginTransaction()


            For Each item As DomainModel.Product In Products

                ' All rows share the customer, time, address, comment and order code from
                ' orderInfo; only the product fields differ.
                DatabaseApplication.ExecuteNonQuery("INSERT INTO StoreOrders (CustomerID, GoodID, Qtty, Measure, OrderRealTime, DeliveryAddress,  Comment, Price, OrderCode) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?) ", orderInfo.CustomerID, item.ID, item.Qtty, item.Measure, orderInfo.OrderRealTime, orderInfo.DeliveryAddress, orderInfo.OrderComment, item.PriceOut, orderInfo.OrderCode)

            Next

            DatabaseApplication.CommitTransaction()
        Catch ex As Exception
            ' Any failure is logged, the result is set to False and a rollback is tried. A failed
            ' rollback is logged but not rethrown, so the caller only sees the Boolean.
            ErrorReport.LogErrorEx(ex, "ECommerceOrder:SaveEcommerceOrder()")
            success = False
            Try
                DatabaseApplication.RollbackTransaction()
            Catch rbEx As Exception
                ErrorReport.LogErrorEx(rbEx, "ECommerceOrder:SaveEcommerceOrder()")
            End Try
        End Try
        Return success
    End Function

    Public Sub InitOrder()
        Dim ordData As New Telbebex.Operations.OperationData

        For Each prd As DomainModel.Product In Products
            ordData = New Telbebex.Operations.OperationData

            ordData.GoodID = prd.Good.ID
            ordData.Code = prd.Code
            ordData.Name = prd.Name
            ordData.Barcode1 = prd.Barcode
            ordData.Catalog1 = prd.Catalog
            ordData.VATValue = prd.VATValue
            ' A zero ratio is stored as 1; other values pass through unchanged.
            If prd.Ratio = 0 Then ordData.Ratio = 1 Else ordData.Ratio = prd.Ratio
            ordData.Measure = prd.Measure
            ordData.Quantity = prd.Qtty
            ordData.PriceIn = prd.PriceIn
            ordData.PriceOut = prd.PriceOut
            ordData.Discount = 0
            ' The check sits inside the loop, so an empty product list never throws; otherwise the
            ' exception comes before any row is added.
            If CurrencyInformation.CurrencyID = 0 Then
                Throw New ECommerceProExceptions.CurrencyInitializationException
            End If
            ordData.Currency = CurrencyInformation.CurrencyName
            ordData.CurrencyID = CurrencyInformation.CurrencyID
            ordData.CurrencyRate = CurrencyInformation.CurrencyRate
            ordData.IsRecipe = prd.Good.IsRecipe
            ordData.FixedPrice = prd.Good.PriceOut2
            ' Only Standard goods get IsFixedPrice False; every other type is fixed-price at the
            ' good's PriceOut2.
            If prd.Good.Type = Telbebex.Common.CommonModule.GoodType.Standard Then
                ordData.IsFixedPrice = False
            Else
                ordData.IsFixedPrice = True
            End If

            If Lot = True Then
                ordData.LotID = 1
                ordData.Lot = "NA"
            End If

            AddOperationRow(ordData)
        Next

    End Sub

    Public Function DeleteOrder(ByVal orderID As Integer) As Integer
        Return DatabaseApplication.ExecuteNonQuery("DELETE FROM StoreOrders WHERE ID = ?", orderID)
    End Function

    Public Function GetInvoiceDetails(ByVal orderID As Integer) As InvoiceDetails
        Dim ds = DatabaseApplication.ExecuteDataset("SELECT * FROM StoreOrders INNER JOIN StoreCustomers ON CustomerID = StoreCustomers.ID WHERE StoreOrders.ID = ? ", orderID)

        Dim invoice As New InvoiceDetails
        ' Only the first joined row is read. If the order is missing, or its customer is missing
        ' from StoreCustomers, there is no row and Rows(0) throws.
        invoice.CustomerName = ds.Tables(0).Rows(0).Item("Names").ToString
        invoice.Bulstat = ds.Tables(0).Rows(0).Item("Bulstat").ToString
        invoice.VatNumber = ds.Tables(0).Rows(0).Item("VatNumber").ToString
        invoice.MOL = ds.Tables(0).Rows(0).Item("MOL").ToString
        invoice.Address = ds.Tables(0).Rows(0).Item("Address").ToString
        invoice.DeliveryAddress = ds.Tables(0).Rows(0).Item("DeliveryAddress").ToString
        Return invoice
    End Function

End Class
End Namespace
