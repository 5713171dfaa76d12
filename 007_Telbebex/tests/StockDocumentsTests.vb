Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The stock documents on the warehouse database (MariaDB), through the model classes as their forms drive them:
''' the header (partner, location, operator), rows of two goods (bread and cheese, 10 and 5 in stock), Validate, the
''' payment, Save; then opened again by number as the documents manager opens it, and the store looked at.
''' </summary>
Public Class StockDocumentsTests
    Implements IDisposable

    ''' <summary>
    ''' Each xUnit test runs on a fresh instance, so this number is drawn once per test. It is
    ''' appended to every code the fixture writes (P, O, Q, B, C and R), so the rows of one test
    ''' never meet another's, and Dispose can find them again.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' A connection of this instance alone; every document below gets it twice in its constructor,
    ''' and Dispose closes it after the last delete.
    ''' </summary>
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    ''' <summary>
    ''' Carries only the active user, the operator the fixture adds; every document constructor
    ''' takes it, and DefaultQtty is read from it in the consignation test.
    ''' </summary>
    Private ReadOnly m_Config As Configuration
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_PartnerID As Integer
    Private ReadOnly m_LocationID As Integer
    Private ReadOnly m_SecondLocationID As Integer
    Private ReadOnly m_BreadID As Integer
    Private ReadOnly m_CheeseID As Integer
    ''' <summary>The numbers the documents of the test took, as nextacct holds them (prefix and number).</summary>
    Private ReadOnly m_Numbers As New List(Of String)

    ''' <summary>
    ''' The user comes first because the configuration needs its ID. The partner and both locations
    ''' come before the goods because AddGood writes a store row at each location. Stock at the
    ''' start: bread 10 and cheese 5 at the first location, 0 of both at the second.
    ''' </summary>
    Public Sub New()
        m_UserID = TestData.AddUser(m_Database, m_Key)
        m_Config = New Configuration() With {.ActiveUserID = m_UserID}
        m_PartnerID = Insert("partners", "INSERT INTO partners (Code, Company, Company2) VALUES (?, ?, ?)", "P" & m_Key, "Client " & m_Key, "Client " & m_Key)
        m_LocationID = Insert("objects", "INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "O" & m_Key, "Shop " & m_Key, "Shop " & m_Key)
        m_SecondLocationID = Insert("objects", "INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "Q" & m_Key, "Store " & m_Key, "Store " & m_Key)
        m_BreadID = AddGood("B", "Bread", 1.0, 1.5, 10)
        m_CheeseID = AddGood("C", "Cheese", 3.0, 4.2, 5)
    End Sub

    ''' <summary>
    ''' Runs the insert, then reads back the newest ID whose Code equals the first value. The first
    ''' value must therefore be the Code column; MAX keeps the read on one row even if the code were
    ''' repeated.
    ''' </summary>
    Private Function Insert(ByVal table As String, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        m_Database.ExecuteNonQuery(sql, values)
        Return CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM " & table & " WHERE Code = ?", values(0)))
    End Function

    ''' <summary>A good of its own at the purchase and sale price, with qtty in the first location and none in the second.</summary>
    Private Function AddGood(ByVal prefix As String, ByVal name As String, ByVal priceIn As Double, ByVal priceOut As Double, ByVal qtty As Double) As Integer
        ' The purchase price goes to PriceIn and the sale price to PriceOut2, with "pcs" as the
        ' measure; Fill uses the same prices and measure for its rows.
        Dim id As Integer = Insert("goods", "INSERT INTO goods (Code, Name, Name2, Measure1, PriceIn, PriceOut2) VALUES (?, ?, ?, ?, ?, ?)",
                                   prefix & m_Key, name, name, "pcs", priceIn, priceOut)
        ' One statement writes both store rows, each at the purchase price: qtty at the first
        ' location and 0 at the second. The second location thus starts with a row for each good
        ' rather than none.
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?), (?, ?, 0, ?)", m_LocationID, id, qtty, priceIn, m_SecondLocationID, id, priceIn)
        Return id
    End Function

    ''' <summary>
    ''' Deletes in an order where rows that refer to the goods, locations, partner and user go
    ''' before those rows themselves. The connection is closed last, after every delete.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passed whole as the ParamArray, this array fills both placeholders of each "IN (?, ?)"
        ' below.
        Dim goods As Object() = {m_BreadID, m_CheeseID}
        ' The partner is this test's own, so every payment booked by a sale or consignation sale
        ' goes with it.
        m_Database.ExecuteNonQuery("DELETE FROM payments WHERE PartnerID = ?", m_PartnerID)
        ' Numbers are kept per prefix, so "S12" and "T12" are different entries.
        For Each number As String In m_Numbers
            m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", number)
        Next
        ' The test's documents are found through their two goods, whatever their kind.
        m_Database.ExecuteNonQuery("DELETE FROM operations WHERE GoodID IN (?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM store WHERE GoodID IN (?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?)", goods)
        ' Also removes the third location with code "R" that the edited-transfer and edited-source
        ' tests add; when no test added it, this part matches nothing.
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE ID IN (?, ?) OR Code = ?", m_LocationID, m_SecondLocationID, "R" & m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM partners WHERE ID = ?", m_PartnerID)
        m_Database.ExecuteNonQuery("DELETE FROM users WHERE ID = ?", m_UserID)
        m_Database.Dispose()
    End Sub

    ''' <summary>Fills the header and the two rows as the form does from its fields and the goods chosen.</summary>
    ''' <param name="rowData">The row data of the document's kind (input control, warranty), plain by default.</param>
    Private Function Fill(Of T As Operations.operations)(ByVal document As T, ByVal breadQtty As Double, ByVal cheeseQtty As Double,
                                                         Optional ByVal rowData As Func(Of OperationData) = Nothing) As T
        ' The header is the partner, the first location, the fixture's user as operator and
        ' today's date; each kind's own fields, such as ObjectToID, are set by the caller after
        ' Fill.
        document.PartnerID = m_PartnerID
        document.ObjectID = m_LocationID
        document.OperatorID = m_UserID
        document.DocDate = Date.Today
        ' Bread goes first and cheese second, so row 0 is bread and row 1 is cheese in every
        ' assertion below. The prices 1.00/1.50 and 3.00/4.20 are those AddGood stored.
        For Each good As Object() In {New Object() {m_BreadID, "Bread", breadQtty, 1.0, 1.5}, New Object() {m_CheeseID, "Cheese", cheeseQtty, 3.0, 4.2}}
            ' The factory is called once per row, so each row gets its own OperationData, or its
            ' own subclass such as WarrantyOperationData with the kind's extra fields.
            Dim data As OperationData = If(rowData Is Nothing, New OperationData, rowData())
            data.GoodID = CInt(good(0))
            data.Name = CStr(good(1))
            data.Measure = "pcs"
            data.Quantity = CDbl(good(2))
            data.PriceIn = CDbl(good(3))
            data.PriceOut = CDbl(good(4))
            ' A 20% VAT on every row; the sale and consignation payment sums below are built from
            ' it.
            data.VATValue = 0.2
            document.AddOperationRow(data)
        Next
        ' Returned as the caller's own type T, so a test can write Dim sale As Sale = Fill(New
        ' Sale(...), ...).
        Return document
    End Function

    ''' <summary>Validates and saves as the form's Save does (the payment of the whole sum, when the document has one).</summary>
    Private Sub Save(ByVal document As Operations.operations, ByVal numberPrefix As String)
        ' The message of InvalidData becomes the assertion's text, so a refused document shows the
        ' reason.
        Assert.True(document.Validate(), document.InvalidData.Message)
        If document.Options.HasPayment Then
            ' Only kinds whose options have a payment get one: True books the whole sum, under the
            ' number GetSupposedNextAcct foresees. A sale of 2 bread and 1 cheese thus pays 8.64.
            document.InitPayment(True, document.GetSupposedNextAcct())
        End If
        Assert.True(document.Save())
        ' A number above zero shows that Save gave the document its number; it is recorded at once
        ' for Dispose.
        Assert.True(document.DocNumber > 0)
        m_Numbers.Add(numberPrefix & document.DocNumber)
    End Sub

    ''' <summary>Opens a saved document as the documents manager does for editing.</summary>
    Private Function Load(Of T As Operations.operations)(ByVal document As T, ByVal number As Integer) As T
        ' Loads by number into a fresh object, then checks that the location and the operator came
        ' back. The partner is left to the callers, since a revision sets none.
        document.LoadOperationFromDatabase(number)
        Assert.Equal(m_LocationID, document.ObjectID)
        Assert.Equal(m_UserID, document.OperatorID)
        Return document
    End Function

    Private Function StoreQtty(ByVal locationID As Integer, ByVal goodID As Integer) As Double
        ' Several store rows of one good and location are added together. With no row at all, SUM
        ' gives NULL, which is read as 0.
        Dim qtty As Object = m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?", locationID, goodID)
        Return If(IsDBNull(qtty), 0.0, CDbl(qtty))
    End Function

    ''' <summary>The rows of the document: (GoodID, Quantity) in order.</summary>
    Private Shared Function Rows(ByVal document As Operations.operations) As Object()
        ' Rows whose GoodID isn't above zero are skipped. Each kept row becomes a pair of
        ' (Integer, Double), so expected pairs must be written as doubles (2.0, not 2) for xUnit's
        ' element-by-element comparison to match.
        Return document.OperationTable.Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("GoodID")) > 0).
            Select(Function(r) CObj(New Object() {CInt(r("GoodID")), CDbl(r("Quantity"))})).ToArray()
    End Function

    ''' <summary>
    ''' Saves a document of 2 bread and 1 cheese, looks at the stock it leaves in the location and opens it again:
    ''' the partner and the rows come back.
    ''' </summary>
    Private Function SavedAndLoaded(Of T As Operations.operations)(ByVal create As Func(Of T), ByVal numberPrefix As String,
                                                                   ByVal breadStock As Double, ByVal cheeseStock As Double,
                                                                   Optional ByVal rowData As Func(Of OperationData) = Nothing) As T
        ' Always 2 bread and 1 cheese. The expected stock tells the kind's direction: 8 and 4 for
        ' goods going out, 10 and 5 for none moved, 12 and 6 for goods coming in.
        Dim document As T = Fill(create(), 2, 1, rowData)
        Save(document, numberPrefix)
        Assert.Equal(breadStock, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(cheeseStock, StoreQtty(m_LocationID, m_CheeseID), 6)
        ' create is called again, so the check reads the database rather than the object that was
        ' saved.
        Dim loaded As T = Load(create(), document.DocNumber)
        Assert.Equal(m_PartnerID, loaded.PartnerID)
        Assert.Equal(New Object() {New Object() {m_BreadID, 2.0}, New Object() {m_CheeseID, 1.0}}, Rows(loaded))
        Return loaded
    End Function

    <Fact>
    Public Sub Sale_OfTwoGoods_SavedAndLoaded_TakesTheStockOutAndBooksThePayment()
        ' Two bread and one cheese out of 10 and 5 leave 8 and 4.
        Dim sale As Sale = Fill(New Sale(m_Database, m_Database, m_Config, TOperType.Sale), 2, 1)
        Save(sale, "S")

        Assert.Equal(8.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(4.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Dim loaded As Sale = Load(New Sale(m_Database, m_Database, m_Config, TOperType.Sale), sale.DocNumber)
        Assert.Equal(m_PartnerID, loaded.PartnerID)
        Assert.Equal(New Object() {New Object() {m_BreadID, 2.0}, New Object() {m_CheeseID, 1.0}}, Rows(loaded))
        ' The debt (mode -1) and its payment (mode 1): 2 x 1.50 + 4.20 and 20% VAT.
        Dim payments As DataTable = m_Database.ExecuteDataset("SELECT Mode, Qtty FROM payments WHERE OperType = ? AND Acct = ? ORDER BY Mode", CInt(TOperType.Sale), sale.DocNumber).Tables(0)
        ' Ordered by Mode, row 0 is the debt (-1) and row 1 the payment (1). Both are the whole
        ' 8.64, since Save paid the whole sum.
        Assert.Equal(2, payments.Rows.Count)
        Assert.Equal(8.64, CDbl(payments.Rows(0)("Qtty")), 6)
        Assert.Equal(8.64, CDbl(payments.Rows(1)("Qtty")), 6)
    End Sub

    <Fact>
    Public Sub Delivery_OfTwoGoods_SavedAndLoaded_PutsTheStockIn()
        ' Six bread and four cheese come in: 10 + 6 = 16 and 5 + 4 = 9.
        Dim delivery As Delivery = Fill(New Delivery(m_Database, m_Database, m_Config), 6, 4)
        Save(delivery, "D")

        Assert.Equal(16.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(9.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Dim loaded As Delivery = Load(New Delivery(m_Database, m_Database, m_Config), delivery.DocNumber)
        Assert.Equal(m_PartnerID, loaded.PartnerID)
        Assert.Equal(New Object() {New Object() {m_BreadID, 6.0}, New Object() {m_CheeseID, 4.0}}, Rows(loaded))
    End Sub

    <Fact>
    Public Sub Transfer_OfTwoGoods_SavedAndLoaded_MovesTheStockToTheOtherLocation()
        Dim transfer As Transfer = Fill(New Transfer(m_Database, m_Database, m_Config), 3, 2)
        ' The destination is set after Fill and before Save; Load keeps it, as the assertion after
        ' the load shows.
        transfer.ObjectToID = m_SecondLocationID
        Save(transfer, "T")

        ' Three bread and two cheese leave the first location (7 and 3) and reach the second (3
        ' and 2).
        Assert.Equal(7.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(3.0, StoreQtty(m_SecondLocationID, m_BreadID), 6)
        Assert.Equal(3.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Assert.Equal(2.0, StoreQtty(m_SecondLocationID, m_CheeseID), 6)
        Dim loaded As Transfer = Load(New Transfer(m_Database, m_Database, m_Config), transfer.DocNumber)
        Assert.Equal(m_SecondLocationID, loaded.ObjectToID)
        Assert.Equal(New Object() {New Object() {m_BreadID, 3.0}, New Object() {m_CheeseID, 2.0}}, Rows(loaded))
        ' Each line shows its own good's stock in the source and in the destination.
        Assert.Equal({7.0, 3.0}, loaded.OperationTable.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("StoreQuantity"))).ToArray())
        Assert.Equal({3.0, 2.0}, loaded.OperationTable.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("StoreQuantityTo_Transfer"))).ToArray())
    End Sub

    <Fact>
    Public Sub Transfer_EditedToAnotherDestination_TakesTheStockBackFromTheFirstDestination()
        Dim transfer As Transfer = Fill(New Transfer(m_Database, m_Database, m_Config), 3, 2)
        transfer.ObjectToID = m_SecondLocationID
        Save(transfer, "T")
        ' The depot starts with no stock; its store rows are written at 0, at the goods' purchase
        ' prices.
        Dim thirdLocationID As Integer = Insert("objects", "INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "R" & m_Key, "Depot " & m_Key, "Depot " & m_Key)
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, 0, 1), (?, ?, 0, 3)", thirdLocationID, m_BreadID, thirdLocationID, m_CheeseID)

        ' Opened again for editing: another destination, 4 bread instead of 3, the cheese line as it was.
        Dim edited As Transfer = Load(New Transfer(m_Database, m_Database, m_Config), transfer.DocNumber)
        edited.ObjectToID = thirdLocationID
        ' Row 0 is bread; only its quantity changes, while cheese stays at 2.
        edited.OperationTable.Rows(0)("Quantity") = 4.0
        Save(edited, "T")

        ' The first location is reckoned from its 10 and 5 again with the new quantities (10 - 4 =
        ' 6, 5 - 2 = 3). The old destination goes back to 0, and the depot gets 4 and 2.
        Assert.Equal(6.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(3.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Assert.Equal(0.0, StoreQtty(m_SecondLocationID, m_BreadID), 6)
        Assert.Equal(0.0, StoreQtty(m_SecondLocationID, m_CheeseID), 6)
        Assert.Equal(4.0, StoreQtty(thirdLocationID, m_BreadID), 6)
        Assert.Equal(2.0, StoreQtty(thirdLocationID, m_CheeseID), 6)
    End Sub

    <Fact>
    Public Sub Transfer_EditedToAnotherSource_LeavesTheDestination()
        Dim transfer As Transfer = Fill(New Transfer(m_Database, m_Database, m_Config), 3, 2)
        transfer.ObjectToID = m_SecondLocationID
        Save(transfer, "T")
        Dim thirdLocationID As Integer = Insert("objects", "INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "R" & m_Key, "Depot " & m_Key, "Depot " & m_Key)
        ' The depot is given 5 of each, so it can hand out the 3 bread and 2 cheese.
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, 5, 1), (?, ?, 5, 3)", thirdLocationID, m_BreadID, thirdLocationID, m_CheeseID)

        ' Opened again for editing, only the source is changed: its rows stay as they were.
        Dim edited As Transfer = Load(New Transfer(m_Database, m_Database, m_Config), transfer.DocNumber)
        ' Only the source changes; the destination and both rows stay.
        edited.ObjectID = thirdLocationID
        Save(edited, "T")

        ' The first location gets its 3 bread back (10). The depot gives them: 5 - 3 = 2. The
        ' destination keeps its 3 and 2.
        Assert.Equal(10.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(2.0, StoreQtty(thirdLocationID, m_BreadID), 6)
        Assert.Equal(3.0, StoreQtty(m_SecondLocationID, m_BreadID), 6)
        Assert.Equal(2.0, StoreQtty(m_SecondLocationID, m_CheeseID), 6)
    End Sub

    <Fact>
    Public Sub Transfer_LinesReadInTheAddState_TakeTheSourceStock()
        Dim transfer As Transfer = Fill(New Transfer(m_Database, m_Database, m_Config), 3, 2)
        transfer.ObjectToID = m_SecondLocationID
        Save(transfer, "T")

        ' A new, unsaved transfer reads the lines of the saved one through the non-public
        ' GetDataForOperation(TOperType, Integer), reached by reflection. If that signature
        ' changes, GetMethod returns Nothing and Invoke throws.
        Dim added As New Transfer(m_Database, m_Database, m_Config) With {.OperState = TOperationState.New}
        Dim read As Reflection.MethodInfo = GetType(Transfer).GetMethod("GetDataForOperation", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance,
                                                                         Nothing, {GetType(TOperType), GetType(Integer)}, Nothing)
        Dim lines As ArrayList = CType(read.Invoke(added, {TOperType.Transfer, transfer.DocNumber}), ArrayList)
        ' 7 and 3 are the stock left at the source (10 - 3, 5 - 2); the destination's 3 and 2
        ' differ, so they can't pass here.
        Assert.Equal({7.0, 3.0}, lines.Cast(Of OperationData)().Select(Function(l) l.StoreQuantity).ToArray())
    End Sub

    <Fact>
    Public Sub Waste_OfTwoGoods_SavedAndLoaded_TakesTheStockOut()
        ' One bread and two cheese out: 9 and 3.
        Dim waste As Waste = Fill(New Waste(m_Database, m_Database, m_Config), 1, 2)
        Save(waste, "WA")

        Assert.Equal(9.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(3.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Dim loaded As Waste = Load(New Waste(m_Database, m_Database, m_Config), waste.DocNumber)
        Assert.Equal(New Object() {New Object() {m_BreadID, 1.0}, New Object() {m_CheeseID, 2.0}}, Rows(loaded))
    End Sub

    <Fact>
    Public Sub Revision_OfTwoGoods_SavedAndLoaded_SetsTheStockToTheCount()
        ' Counted: 7 bread (10 in stock) and 6 cheese (5 in stock); the form shows the stock beside each count.
        Dim revision As New Revision(m_Database, m_Database, m_Config)
        ' Fill isn't used: a revision has no partner, and its rows carry the stock beside the
        ' count instead of a sale price.
        revision.ObjectID = m_LocationID
        revision.OperatorID = m_UserID
        revision.DocDate = Date.Today
        revision.AddOperationRow(New OperationData With {.GoodID = m_BreadID, .Name = "Bread", .Measure = "pcs", .Quantity = 7, .StoreQuantity = 10, .PriceIn = 1.0, .VATValue = 0.2})
        revision.AddOperationRow(New OperationData With {.GoodID = m_CheeseID, .Name = "Cheese", .Measure = "pcs", .Quantity = 6, .StoreQuantity = 5, .PriceIn = 3.0, .VATValue = 0.2})
        Save(revision, "Rev")

        ' The store takes the counts as they are, whatever was there before: 7 and 6.
        Assert.Equal(7.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(6.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        ' The document keeps the differences.
        Dim loaded As Revision = Load(New Revision(m_Database, m_Database, m_Config), revision.DocNumber)
        ' 7 - 10 = -3 and 6 - 5 = 1.
        Assert.Equal(New Object() {New Object() {m_BreadID, -3.0}, New Object() {m_CheeseID, 1.0}}, Rows(loaded))
    End Sub

    <Fact>
    Public Sub Order_OfTwoGoods_SavedAndLoaded_LeavesTheStock()
        ' Twenty bread is more than the 10 in stock; Validate still passes (Save asserts it), and
        ' nothing moves.
        Dim order As Order = Fill(New Order(m_Database, m_Database, m_Config), 20, 1)
        Save(order, "OR")

        Assert.Equal(10.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(5.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Dim loaded As Order = Load(New Order(m_Database, m_Database, m_Config), order.DocNumber)
        Assert.Equal(m_PartnerID, loaded.PartnerID)
        Assert.Equal(New Object() {New Object() {m_BreadID, 20.0}, New Object() {m_CheeseID, 1.0}}, Rows(loaded))
    End Sub

    <Fact>
    Public Sub WriteOff_TakesTheStockOut()
        SavedAndLoaded(Function() New WriteOff(m_Database, m_Database, m_Config), "WO", 8, 4)
    End Sub

    <Fact>
    Public Sub Offer_ProformaInvoice_Request_AndWarranty_LeaveTheStock()
        ' The four kinds run one after another on the same stock; since none of them moves
        ' anything, each finds 10 and 5.
        SavedAndLoaded(Function() New Offer(m_Database, m_Database, m_Config), "OF", 10, 5)
        SavedAndLoaded(Function() New ProformInvoice(m_Database, m_Database, m_Config), "P", 10, 5)
        SavedAndLoaded(Function() New Request(m_Database, m_Database, m_Config), "R", 10, 5)
        SavedAndLoaded(Function() New Warranty(m_Database, m_Database, m_Config), "G", 10, 5, Function() New WarrantyOperationData With {.Period = "24", .SerialNo = "SN1"})
    End Sub

    <Fact>
    Public Sub DebitNote_TakesTheStockOut_AndCreditNote_PutsItBack()
        ' The debit note takes 2 and 1 out (8 and 4). The credit note that follows puts them back
        ' from there, which is why its expected values are 10 and 5.
        SavedAndLoaded(Function() New DebitNote(m_Database, m_Database, m_Config, False), "DN", 8, 4)
        SavedAndLoaded(Function() New CreditNote(m_Database, m_Database, m_Config, False), "CN", 10, 5)
    End Sub

    <Fact>
    Public Sub AdvancedCreditNote_PutsTheStockBack()
        ' Goods come in: 10 + 2 = 12 and 5 + 1 = 6.
        SavedAndLoaded(Function() New AdvancedCreditNote(m_Database, m_Database, m_Config, False), "ACN", 12, 6)
    End Sub

    <Fact>
    Public Sub ReceivedDebitNote_PutsTheStockIn_AndReceivedCreditNote_TakesItOut()
        SavedAndLoaded(Function() New ReceiveDebitNote(m_Database, m_Database, m_Config), "SDN", 12, 6)
        ' It follows the received debit note (12 and 6) and takes 2 and 1 out again: 10 and 5.
        SavedAndLoaded(Function() New ReceiveCreditNote(m_Database, m_Database, m_Config), "SCN", 10, 5)
    End Sub

    <Fact>
    Public Sub TradeShop_TakesTheStockOut()
        SavedAndLoaded(Function() New TradeShop(m_Database, m_Database, m_Config), "TS", 8, 4)
    End Sub

    <Fact>
    Public Sub AdvancedRefund_OfAnAdvancedSale_GivesTheStockBack()
        ' The sale takes 2 and 1 out; it comes back loaded, so its DocNumber is the saved one.
        Dim sale As AdvancedSale = SavedAndLoaded(Function() New AdvancedSale(m_Database, m_Database, m_Config), "AS", 8, 4)

        ' As the documents manager opens a refund made from the sale.
        Dim refund As New AdvancedRefund(m_Database, m_Database, m_Config) With {.TransformationSourceNumber = New Integer() {sale.DocNumber}}
        ' The refund is built from the sale's rows, with the source number set beforehand, as the
        ' assertion on its rows shows.
        refund.LoadOperationFromDatabase(TOperType.AdvancedSale, New Integer() {sale.DocNumber})
        Assert.Equal(New Object() {New Object() {m_BreadID, 2.0}, New Object() {m_CheeseID, 1.0}}, Rows(refund))
        Save(refund, "AR")

        Assert.Equal(10.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(5.0, StoreQtty(m_LocationID, m_CheeseID), 6)
    End Sub

    <Fact>
    Public Sub AdvancedSale_Refund_AndCreditNote_TakeAPartnerWithoutNote2()
        ' Only Note2 is cleared; nothing is saved in this test. The assertions show that assigning
        ' this partner leaves PartnerID set on each of the three kinds.
        m_Database.ExecuteNonQuery("UPDATE partners SET Note2 = NULL WHERE ID = ?", m_PartnerID)
        Dim sale As AdvancedSale = Fill(New AdvancedSale(m_Database, m_Database, m_Config), 2, 1)
        Dim refund As New AdvancedRefund(m_Database, m_Database, m_Config) With {.PartnerID = m_PartnerID}
        Dim creditNote As New AdvancedCreditNote(m_Database, m_Database, m_Config, False) With {.PartnerID = m_PartnerID}
        Assert.Equal(m_PartnerID, sale.PartnerID)
        Assert.Equal(m_PartnerID, refund.PartnerID)
        Assert.Equal(m_PartnerID, creditNote.PartnerID)
    End Sub

    <Fact>
    Public Sub AdvancedPurchase_PutsTheStockIn()
        SavedAndLoaded(Function() New AdvancedPurchase(m_Database, m_Database, m_Config), "AD", 12, 6)
    End Sub

    <Fact>
    Public Sub ConsignationSale_AndReturn_SettleTheConsignment()
        ' Three bread and two cheese go out on consignment; the bread falls to 7.
        Dim consign As Consign = Fill(New Consign(m_Database, m_Database, m_Config, False), 3, 2)
        Save(consign, "CG")
        Assert.Equal(7.0, StoreQtty(m_LocationID, m_BreadID), 6)

        ' The partner pays for 2 bread, as the consignation sale form loads the consignment and takes the quantities sold.
        Dim sale As New ConsignationSale(m_Database, m_Database, m_Config, False) With {.ConsignationDocNumber = consign.DocNumber}
        sale.LoadConsignation(consign.DocNumber)
        ' Each loaded row starts at the configuration's default quantity; the quantities sold are
        ' then set by hand.
        Assert.Equal(New Object() {New Object() {m_BreadID, m_Config.DefaultQtty}, New Object() {m_CheeseID, m_Config.DefaultQtty}}, Rows(sale))
        sale.OperationTable.Rows(0)("Quantity") = 2
        sale.OperationTable.Rows(1)("Quantity") = 0
        Save(sale, "S")
        ' The sale moves no stock: the bread left with the consignment already.
        Assert.Equal(7.0, StoreQtty(m_LocationID, m_BreadID), 6)
        ' The debt of the 2 bread sold: 2 x 1.50 and 20% VAT.
        Assert.Equal(3.6, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE OperType = ? AND Acct = ? AND Mode = -1", CInt(TOperType.ConsignationAccounting), sale.DocNumber)), 6)

        ' The rest comes back: 1 bread and 2 cheese.
        Dim giveBack As New ConsignationReturn(m_Database, m_Database, m_Config, False) With {.ConsignationDocNumber = consign.DocNumber}
        giveBack.LoadConsignation(consign.DocNumber)
        Assert.Equal(New Object() {New Object() {m_BreadID, m_Config.DefaultQtty}, New Object() {m_CheeseID, m_Config.DefaultQtty}}, Rows(giveBack))
        giveBack.OperationTable.Rows(0)("Quantity") = 1
        giveBack.OperationTable.Rows(1)("Quantity") = 2
        Save(giveBack, "CR")
        ' The returns come back to the location: 7 + 1 = 8 bread and 3 + 2 = 5 cheese.
        Assert.Equal(8.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(5.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        ' 2 sold and 1 returned cover the 3 bread; 0 sold and 2 returned cover the 2 cheese, so
        ' the consignment is closed.
        Assert.True(sale.IsConsignationClosed(consign.DocNumber))
    End Sub

    <Fact>
    Public Sub Consign_EditedToAnotherLocation_GivesTheStockBackToTheFirst()
        Dim consign As Consign = Fill(New Consign(m_Database, m_Database, m_Config, False), 3, 2)
        Save(consign, "CG")
        ' Gives the second location 5 of each, so the consignment can be taken from there.
        m_Database.ExecuteNonQuery("UPDATE store SET Qtty = 5 WHERE ObjectID = ?", m_SecondLocationID)

        ' Opened again for editing, only the location is changed: its rows stay as they were.
        Dim edited As Consign = Load(New Consign(m_Database, m_Database, m_Config, False), consign.DocNumber)
        edited.ObjectID = m_SecondLocationID
        Save(edited, "CG")

        ' The first location gets its 3 and 2 back; the second gives them: 5 - 3 = 2 and 5 - 2 =
        ' 3.
        Assert.Equal(10.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(5.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Assert.Equal(2.0, StoreQtty(m_SecondLocationID, m_BreadID), 6)
        Assert.Equal(3.0, StoreQtty(m_SecondLocationID, m_CheeseID), 6)
    End Sub

    <Fact>
    Public Sub ImportProcessing_SpreadsTheCostsOverThePurchasePrices()
        Dim transfer As Transfer = Fill(New Transfer(m_Database, m_Database, m_Config), 2, 1)
        transfer.ObjectToID = m_SecondLocationID
        Save(transfer, "T")

        ' 3.00 of import costs spread by quantity over the lines of the transfer (both of its sides).
        Dim processing As New Operations.ImportProcessing(m_Database, m_Database, m_Config)
        processing.LoadOperationFromDatabase(TOperType.Transfer, New Integer() {transfer.DocNumber})
        ' 3.00 over 3 units is 1.00 a unit: 2.00 for the 2 bread and 1.00 for the cheese. The sum
        ' of quantity times price checks the whole 3.00 was spread.
        processing.CalculateExpensesByQtty(3.0)
        Assert.Equal(3.0, processing.OperationTable.Rows.Cast(Of DataRow)().Sum(Function(r) CDbl(r("Quantity")) * CDbl(r("PriceIn"))), 6)
        ' Recorded under "SDN", the prefix the received debit note also uses.
        Save(processing, "SDN")

        ' The average purchase price of the stock (10 bread at 1.00) takes the 2.00 of the bread: 1.20; the stock stays.
        Assert.Equal(1.2, CDbl(m_Database.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", m_BreadID)), 6)
        ' Cheese works the same way: 5 at 3.00 is 15.00, plus 1.00, is 16.00 over 5 = 3.20.
        Assert.Equal(3.2, CDbl(m_Database.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", m_CheeseID)), 6)
        ' The processing moves no stock: the transfer's 8 and 2 stay.
        Assert.Equal(8.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(2.0, StoreQtty(m_SecondLocationID, m_BreadID), 6)
    End Sub

    <Fact>
    Public Sub InputControl_LeavesTheStock()
        SavedAndLoaded(Function() New InputControl(m_Database, m_Database, m_Config), "IC", 10, 5, Function() New InputControlOperationData With {.DocType = "Checked"})
    End Sub

    <Fact>
    Public Sub InputControl_OfALotWithNoLocation_IsLoaded()
        ' A lot with a serial number and no location (the column left NULL).
        m_Database.ExecuteNonQuery("INSERT INTO lots (SerialNo, Location) VALUES (?, NULL)", "L" & m_Key)
        ' The lot's ID is read back by its serial number, which carries the test's key.
        Dim lot As Integer = CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM lots WHERE SerialNo = ?", "L" & m_Key))
        ' Dispose doesn't delete lots, so Finally removes the lot even when an assertion fails.
        Try
            Dim loaded As InputControl = SavedAndLoaded(Function() New InputControl(m_Database, m_Database, m_Config), "IC", 10, 5,
                                                        Function() New InputControlOperationData With {.DocType = "Checked", .LotID = lot})
            ' Row 0 is bread. CStr of a DBNull throws, so this also shows the NULL column was
            ' loaded as "".
            Assert.Equal("", CStr(loaded.OperationTable.Rows(0)("Location")))
        Finally
            m_Database.ExecuteNonQuery("DELETE FROM lots WHERE ID = ?", lot)
        End Try
    End Sub

    <Fact>
    Public Sub ZeroQuantity_OrTooLittleStock_IsRefusedAndMovesNothing()
        ' Bread at 0 is refused, and InvalidData points at the Quantity column of row 0.
        Dim zero As Sale = Fill(New Sale(m_Database, m_Database, m_Config, TOperType.Sale), 0, 1)
        Assert.False(zero.Validate())
        Assert.Equal("Quantity", zero.InvalidData.ColumnName)
        Assert.Equal(0, zero.InvalidData.RowIndex)

        ' Six cheese against the 5 in stock is refused for a waste, at row 1, the cheese. An
        ' order, by contrast, accepted 20 bread.
        Dim tooMuch As Waste = Fill(New Waste(m_Database, m_Database, m_Config), 1, 6)
        Assert.False(tooMuch.Validate())
        Assert.Equal(1, tooMuch.InvalidData.RowIndex)

        ' Nothing was saved, so the store keeps its 10 and no operation row exists for the two
        ' goods.
        Assert.Equal(10.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE GoodID IN (?, ?)", m_BreadID, m_CheeseID)))
    End Sub

    <Fact>
    Public Sub DocumentNumbers_AreTakenOnce()
        Dim first As Sale = Fill(New Sale(m_Database, m_Database, m_Config, TOperType.Sale), 1, 1)
        Save(first, "S")
        Dim second As Sale = Fill(New Sale(m_Database, m_Database, m_Config, TOperType.Sale), 1, 1)
        ' Asked before the second save, the foreseen number already lies past the first one taken.
        Assert.True(second.GetSupposedNextAcct() > first.DocNumber)
        Save(second, "S")

        Assert.True(second.DocNumber > first.DocNumber)
        ' Each number is held in nextacct under the sale's prefix, so no other session takes it.
        Assert.Equal(1, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM nextacct WHERE NextAcct = ?", "S" & first.DocNumber)))
        Assert.Equal(1, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM nextacct WHERE NextAcct = ?", "S" & second.DocNumber)))
    End Sub

    <Fact>
    Public Sub DeletedDocument_GivesItsStockBack()
        Dim sale As Sale = Fill(New Sale(m_Database, m_Database, m_Config, TOperType.Sale), 4, 2)
        Save(sale, "S")
        Assert.Equal(6.0, StoreQtty(m_LocationID, m_BreadID), 6)

        ' A fresh Sale deletes by number, as the documents manager would, without the object that
        ' saved it.
        Assert.True(New Sale(m_Database, m_Database, m_Config, TOperType.Sale).DeleteOperation(sale.DocNumber))

        Assert.Equal(10.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(5.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        ' Rows of the sale with Qtty 0 may remain; the check only excludes rows still holding a
        ' quantity.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE OperType = ? AND Acct = ? AND Qtty <> 0", CInt(TOperType.Sale), sale.DocNumber)))
    End Sub

End Class
