Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Documents
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' Works against a live database. Each test writes its own rows keyed by a random number and
''' removes them again in Finally, so the rows are removed even when an assertion fails.
''' </summary>
Public Class DocumentsSourceTests

    <Fact>
    Public Sub GetInvoiceData_GivesTheSavedSaleOfThePartnerWithItsTotalAndLines()
        Using db As Database = OpenDatabase()
            ' n serves as the ID in every table. Partner, item and sale numbers reuse n and n + 1,
            ' because each lives in a different table or key.
            Dim n As Integer = UniqueNumber()
            Dim partner As Integer = n, otherPartner As Integer = n + 1, item1 As Integer = n, item2 As Integer = n + 1
            Dim sale As Integer = n, otherSale As Integer = n + 1
            ' Both sales get this same invoice number. Only the partner argument can tell them
            ' apart, and that is what the test checks.
            Dim invoice As String = CStr(n)
            ' A fixed date makes the ReceiptsInfo text checkable: it is expected as "15.03.2024".
            Dim day As New Date(2024, 3, 15)
            Try
                db.ExecuteNonQuery("INSERT INTO users (ID, Code, Name, Name2) VALUES (?, ?, ?, ?)", n, "U", "Operator", "Operator")
                db.ExecuteNonQuery("INSERT INTO objects (ID, Code, Name, Name2) VALUES (?, ?, ?, ?)", n, "O", "Shop", "Shop")
                db.ExecuteNonQuery("INSERT INTO partners (ID, Code, Company, Company2) VALUES (?, ?, ?, ?)", partner, "P1", "Buyer Ltd", "Buyer Ltd")
                db.ExecuteNonQuery("INSERT INTO partners (ID, Code, Company, Company2) VALUES (?, ?, ?, ?)", otherPartner, "P2", "Other Ltd", "Other Ltd")
                db.ExecuteNonQuery("INSERT INTO vatgroups (ID, Code, Name, VATValue) VALUES (?, ?, ?, ?)", n, "B", "B", 20)
                db.ExecuteNonQuery("INSERT INTO currencies (ID, Currency) VALUES (?, ?)", n, "BGN")
                db.ExecuteNonQuery("INSERT INTO lots (ID, SerialNo) VALUES (?, ?)", n, " ")
                db.ExecuteNonQuery("INSERT INTO goods (ID, Code, Name, Name2, Measure1, TaxGroup) VALUES (?, ?, ?, ?, ?, ?)", item1, "G1", "Apples", "Apples", "kg", n)
                db.ExecuteNonQuery("INSERT INTO goods (ID, Code, Name, Name2, Measure1, TaxGroup) VALUES (?, ?, ?, ?, ?, ?)", item2, "G2", "Pears", "Pears", "kg", n)
                ' The sale: 2 x (10 + 2 VAT) and 1 x (5 + 1 VAT); another partner's sale under the same invoice number.
                Dim line As String = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceOut, VATOut, CurrencyID, LotID, [Date]) " &
                                     "VALUES (2, ?, ?, ?, ?, ?, ?, -1, ?, ?, ?, ?, ?)"
                ' The parameters fill Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty,
                ' PriceOut, VATOut, CurrencyID, LotID and Date in that order. Sign is fixed at -1
                ' in the statement.
                db.ExecuteNonQuery(line, sale, item1, partner, n, n, 2, 10, 2, n, n, day)
                db.ExecuteNonQuery(line, sale, item2, partner, n, n, 1, 5, 1, n, n, day)
                ' The other partner buys 7 apples. If this row leaked into the result, the total
                ' would be 30 + 7 × 12 = 114 instead of 30.
                db.ExecuteNonQuery(line, otherSale, item1, otherPartner, n, n, 7, 10, 2, n, n, day)
                Dim document As String = "INSERT INTO documents (OperType, Acct, InvoiceNumber, InvoiceDate, DocumentType) VALUES (2, ?, ?, ?, 0)"
                ' The documents rows tie each Acct to the shared invoice number and date.
                db.ExecuteNonQuery(document, sale, invoice, day)
                db.ExecuteNonQuery(document, otherSale, invoice, day)

                Dim config As New Configuration() With {.Country = TCountry.Bulgaria, .ActiveUserID = n}
                ' The partner passed here is the buyer, so the sale under otherSale must not
                ' appear in the result.
                Dim data As DataSet = New DocumentsSource(db, config).GetInvoiceData(TOperType.Sale, invoice, False, partner, False)

                ' Single() fails on zero header rows and on more than one, which shows that
                ' exactly one sale was picked.
                Dim header As DataRow = data.Tables("OperationHeader").Rows.Cast(Of DataRow)().Single()
                Assert.Equal(invoice, CStr(header("InvoiceNo")).Trim())
                Assert.Equal(sale, CInt(header("ReceiptNo")))
                ' The total includes VAT: 2 × (10 + 2) + 1 × (5 + 1) = 24 + 6 = 30, compared to 2
                ' decimal places.
                Assert.Equal(30.0, CDbl(header("Total")), 2)
                ' The sale's Acct comes first, then " / " and the date in day.month.year form.
                Assert.Equal(sale & " / 15.03.2024", CStr(header("ReceiptsInfo")))
                Assert.Equal("Buyer Ltd", CStr(data.Tables("Partner").Rows(0)("Company")))
                Dim lines As DataRow() = data.Tables("OperationDetails").Rows.Cast(Of DataRow)().ToArray()
                ' The lines come back in the order they were inserted, G1 then G2.
                Assert.Equal(New String() {"G1", "G2"}, lines.Select(Function(r) CStr(r("GoodsCode"))).ToArray())
                Assert.Equal(New Double() {2, 1}, lines.Select(Function(r) CDbl(r("Qtty"))).ToArray())
                ' Both goods use VAT group n, so one group row is expected.
                Dim vat As DataRow = data.Tables("VatGroups").Rows.Cast(Of DataRow)().Single()
                ' The VAT per line times its quantity gives 2 × 2 + 1 × 1 = 5.
                Assert.Equal(5.0, CDbl(vat("VATSubTotal")), 2)

                ' The same sale in a currency at the rate 2, with discounts by value: the apples cost 5 in it.
                db.ExecuteNonQuery("UPDATE operations SET CurrencyRate = 2 WHERE OperType = 2 AND Acct = ?", sale)
                ' The config object is changed and a new DocumentsSource is built from it, so this
                ' run sees discounts by value.
                config.DiscountCalculation = Configuration.TDiscountMethod.Value
                data = New DocumentsSource(db, config).GetInvoiceData(TOperType.Sale, invoice, False, partner, False)
                Dim apples As DataRow = data.Tables("OperationDetails").Rows(0)
                ' At the rate 2 the price of 10 becomes 10 / 2 = 5. With no discount on the line,
                ' the discounted price equals it.
                Assert.Equal(5.0, CDbl(apples("CurrencyPrice")), 2)
                Assert.Equal(5.0, CDbl(apples("CurrencyDiscountedPrice")), 2)
            Finally
                ' The documents and operations rows go first, before the goods and partners they
                ' point to.
                db.ExecuteNonQuery("DELETE FROM documents WHERE OperType = 2 AND Acct IN (?, ?)", sale, otherSale)
                db.ExecuteNonQuery("DELETE FROM operations WHERE OperType = 2 AND Acct IN (?, ?)", sale, otherSale)
                db.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?)", item1, item2)
                db.ExecuteNonQuery("DELETE FROM partners WHERE ID IN (?, ?)", partner, otherPartner)
                ' Each remaining table got exactly one row, and its ID is n.
                For Each table As String In New String() {"users", "objects", "vatgroups", "currencies", "lots"}
                    db.ExecuteNonQuery("DELETE FROM " & table & " WHERE ID = ?", n)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GetRevaluationPrintDataSet_PercentageDecreaseLowersThePrice()
        ' No Finally-only setup is shared with the first test. This test inserts just a user, a
        ' VAT group, one good with PriceOut2 = 10 and a store row.
        Using db As Database = OpenDatabase()
            Dim n As Integer = UniqueNumber()
            Try
                db.ExecuteNonQuery("INSERT INTO users (ID, Code, Name, Name2) VALUES (?, ?, ?, ?)", n, "U", "Operator", "Operator")
                db.ExecuteNonQuery("INSERT INTO vatgroups (ID, Code, Name, VATValue) VALUES (?, ?, ?, ?)", n, "B", "B", 20)
                db.ExecuteNonQuery("INSERT INTO goods (ID, Code, Name, Name2, Measure1, TaxGroup, PriceOut2) VALUES (?, ?, ?, ?, ?, ?, ?)", n, "G1", "Apples", "Apples", "kg", n, 10)
                ' The store row gives the good 3 units in object 1. Its Price of 1 differs from
                ' PriceOut2, so the result cannot come from it by accident.
                db.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (1, ?, 3, 1)", n)

                ' 20% off the retail price of 10 gives 8, as the program's own DiscountPercent revaluation does.
                Dim data As DataSet = New DocumentsSource(db, New Configuration() With {.ActiveUserID = n}).GetRevaluationPrintDataSet(
                    "PriceOut2", "PriceOut2", Telbebex.Documents.ArithmeticOperators.aoPercentageDecrease, 20, New TGroupResult(), False, n)

                ' The revalued price appears in OldSelectedPrice: 10 × (1 − 20 / 100) = 8.
                Assert.Equal(8.0, CDbl(data.Tables("ItemPrices").Rows(0)("OldSelectedPrice")), 2)
            Finally
                ' The store row is removed by GoodID before the good itself.
                db.ExecuteNonQuery("DELETE FROM store WHERE GoodID = ?", n)
                ' The deletion order reverses the insertion order, so dependent rows go before the
                ' rows they name.
                For Each table As String In New String() {"goods", "vatgroups", "users"}
                    db.ExecuteNonQuery("DELETE FROM " & table & " WHERE ID = ?", n)
                Next
            End Try
        End Using
    End Sub

End Class
