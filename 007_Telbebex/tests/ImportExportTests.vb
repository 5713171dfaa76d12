Imports System.IO
Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports Xunit

''' <summary>
''' The exchange windows, driven through their controls as the user drives them: the operations of one warehouse
''' exported to the transfer file and imported into a second warehouse (a database of its own), an items list
''' imported from a workbook, and the auto request of a good under its minimum. The second warehouse is the
''' database TELBEBEX_DB2_NAME (telbebex2), made here with the schema when it is not there.
''' </summary>
Public Class ImportExportTests
    Implements IDisposable

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Database = TestData.OpenDatabase()
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_Folder As String = TestData.NewFolder()
    Private m_Second As Database
    Private ReadOnly m_Culture As Globalization.CultureInfo = ExchangeWindows.Begin(m_Database)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each db As Database In {m_Database, m_Second}
            If db Is Nothing Then Continue For
            For Each document As DataRow In db.ExecuteDataset("SELECT DISTINCT o.OperType, o.Acct FROM operations o, goods g WHERE o.GoodID = g.ID AND g.Code LIKE ?", "%-" & m_Key).Tables(0).Rows
                db.ExecuteNonQuery("DELETE FROM payments WHERE OperType = ? AND Acct = ?", document("OperType"), document("Acct"))
                db.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct IN (?, ?, ?, ?, ?)", "D" & CStr(document("Acct")), "R" & CStr(document("Acct")),
                                   "S" & CStr(document("Acct")), "T" & CStr(document("Acct")), "SCN" & CStr(document("Acct")))
                db.ExecuteNonQuery("DELETE FROM documents WHERE OperType = ? AND Acct = ?", document("OperType"), document("Acct"))
                db.ExecuteNonQuery("DELETE FROM operations WHERE OperType = ? AND Acct = ?", document("OperType"), document("Acct"))
            Next
            db.ExecuteNonQuery("DELETE FROM store WHERE GoodID IN (SELECT ID FROM goods WHERE Code LIKE ?)", "%-" & m_Key)
            db.ExecuteNonQuery("DELETE FROM goods WHERE Code LIKE ?", "%-" & m_Key)
            db.ExecuteNonQuery("DELETE FROM partners WHERE Code = ?", "P-" & m_Key)
            db.ExecuteNonQuery("DELETE FROM objects WHERE Code = ?", "O-" & m_Key)
            db.ExecuteNonQuery("DELETE FROM users WHERE Code = ?", "U-" & m_Key)
        Next
        If m_Second IsNot Nothing Then
            ' The payment types of the first warehouse that the import brought over.
            m_Second.ExecuteNonQuery("DELETE FROM paymenttypes WHERE ID > 4")
            m_Second.Dispose()
        End If
        m_Database.Dispose()
        Directory.Delete(m_Folder, True)
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
    End Sub

    ''' <summary>A location, partner and user of the key (codes O-, P-, U-key); their IDs.</summary>
    Private Function AddNomenclatures(ByVal db As Database) As Integer()
        db.ExecuteNonQuery("INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "O-" & m_Key, "Store " & m_Key, "Store " & m_Key)
        db.ExecuteNonQuery("INSERT INTO partners (Code, Company, Bulstat) VALUES (?, ?, ?)", "P-" & m_Key, "Supplier " & m_Key, "B" & m_Key)
        db.ExecuteNonQuery("INSERT INTO users (Code, Name, Name2) VALUES (?, ?, ?)", "U-" & m_Key, "Storekeeper " & m_Key, "Storekeeper " & m_Key)
        Return {CInt(db.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O-" & m_Key)),
                CInt(db.ExecuteScalar("SELECT ID FROM partners WHERE Code = ?", "P-" & m_Key)),
                CInt(db.ExecuteScalar("SELECT ID FROM users WHERE Code = ?", "U-" & m_Key))}
    End Function

    Private Function AddGood(ByVal db As Database, ByVal code As String, ByVal name As String, ByVal priceIn As Double,
                             Optional ByVal minQtty As Double = 0, Optional ByVal normalQtty As Double = 0) As Integer
        db.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, Measure1, PriceIn, PriceOut2, MinQtty, NormalQtty, TaxGroup) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                           code & "-" & m_Key, name, name, "pcs", priceIn, priceIn * 2, minQtty, normalQtty, 1)
        Return CInt(db.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", code & "-" & m_Key))
    End Function

    ''' <summary>Runs the message loop until the window has closed; on failure the messages it showed are named.</summary>
    Private Sub WaitClosed(ByVal form As Form)
        Dim deadline As Date = Date.Now.AddSeconds(60)
        While Not (form.IsDisposed OrElse Not form.Visible)
            Assert.True(Date.Now < deadline, "The window did not close. Messages: " & String.Join(" | ", m_Messages))
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Chooses a page of the exchange window in its tree (the node whose image is the page's: 0 import, 1 export).</summary>
    Private Shared Sub ShowPage(ByVal form As Form, ByVal page As Integer)
        Dim tree As TreeView = Part(Of TreeView)(form, "TabItemsTree")
        tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().First(Function(node) node.ImageIndex = page)
    End Sub

    Private Shared Function Part(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return DocumentsTestData.Find(Of T)(form, name)
    End Function

    <Fact>
    Public Sub DeliveryExportedFromOneWarehouse_IsImportedIntoAnother()
        ' The first warehouse: a delivery (number key) of 10 x nails at 2.00 and 4 x screws at 3.00, paid.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim nails As Integer = AddGood(m_Database, "N", "Nails", 2)
        Dim screws As Integer = AddGood(m_Database, "S", "Screws", 3)
        Dim line As String = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, " &
                             "CurrencyID, LotID, [Date], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        m_Database.ExecuteNonQuery(line, CInt(TOperType.Delivery), m_Key, nails, ids(1), ids(0), ids(2), 10, 1, 2, 4, 0.4, 0.8, 1, 1, Today, ids(2), Now)
        m_Database.ExecuteNonQuery(line, CInt(TOperType.Delivery), m_Key, screws, ids(1), ids(0), ids(2), 4, 1, 3, 6, 0.6, 1.2, 1, 1, Today, ids(2), Now)
        m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, [Date], UserID, ObjectID, Type, EndDate, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", m_Key, CInt(TOperType.Delivery), ids(1), 32, 1, -1, Today, ids(2), ids(0), 1, Today, Now)
        Dim config As New Configuration() With {.ActiveUserID = ids(2), .Country = TCountry.Bulgaria}

        ' Export: the deliveries of number key to key, OK.
        Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
            Using form As New ImportExportOperations(m_Database, config, "Tester")
                form.Show()
                ShowPage(form, 1)
                Part(Of ComboBox)(form, "cmbDeliveryDocorDate").SelectedIndex = 0
                Part(Of TextBox)(form, "tbDeliveryFrom").Text = CStr(m_Key)
                Part(Of TextBox)(form, "tbDeliveryTo").Text = CStr(m_Key)
                Part(Of Button)(form, "btnOKtbpExport1").PerformClick()
                WaitClosed(form)
            End Using
        End Using
        Assert.Contains(m_Messages, Function(text) text.Contains("transfer.log"))

        ' Import into the second warehouse, which has none of the goods, the partner, the location or the user.
        m_Second = SecondDatabase.Open()
        Dim secondConfig As New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria}
        m_Messages.Clear()
        Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
            Using form As New ImportExportOperations(m_Second, secondConfig, "Tester")
                form.Show()
                ShowPage(form, 0)
                Assert.Contains("transfer.log", Part(Of TextBox)(form, "tbDescription").Text)
                Part(Of Button)(form, "btnOKtbpImport1").PerformClick()
                WaitClosed(form)
            End Using
        End Using

        Dim imported As DataTable = m_Second.ExecuteDataset("SELECT o.OperType, o.Acct, o.Qtty, o.Sign, o.PriceIn, g.Code, p.Code AS PartnerCode, ob.Code AS ObjectCode, o.ObjectID, o.GoodID " &
                                                            "FROM ((operations o LEFT JOIN goods g ON o.GoodID = g.ID) LEFT JOIN partners p ON o.PartnerID = p.ID) " &
                                                            "LEFT JOIN objects ob ON o.ObjectID = ob.ID WHERE g.Code LIKE ? ORDER BY g.Code", "%-" & m_Key).Tables(0)
        Assert.Equal(2, imported.Rows.Count)
        Dim nailsRow As DataRow = imported.Rows(0)
        Assert.Equal({"N-" & m_Key, "P-" & m_Key, "O-" & m_Key}, {nailsRow("Code"), nailsRow("PartnerCode"), nailsRow("ObjectCode")})
        Assert.Equal(CInt(TOperType.Delivery), CInt(nailsRow("OperType")))
        Assert.Equal(10.0, CDbl(nailsRow("Qtty")))
        Assert.Equal(4.0, CDbl(imported.Rows(1)("Qtty")))
        ' One document, under a number of the second warehouse; the goods are in its store.
        Assert.Equal(nailsRow("Acct"), imported.Rows(1)("Acct"))
        Assert.Equal(10.0, CDbl(m_Second.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?", nailsRow("ObjectID"), nailsRow("GoodID"))))
        ' Its payment, to the partner of the second warehouse.
        Dim payment As DataRow = m_Second.ExecuteDataset("SELECT pay.Qtty, p.Code FROM payments pay LEFT JOIN partners p ON pay.PartnerID = p.ID WHERE pay.OperType = ? AND pay.Acct = ?",
                                                         CInt(TOperType.Delivery), nailsRow("Acct")).Tables(0).Rows(0)
        Assert.Equal(32.0, CDbl(payment("Qtty")))
        Assert.Equal("P-" & m_Key, payment("Code"))
    End Sub

    ''' <summary>
    ''' Exports from the first warehouse on the page (its boxes filled by fill, then the button) and imports the file into
    ''' the second, both in a data folder of the test's own; the text of the exported file.
    ''' </summary>
    Private Function ExportAndImport(ByVal page As Integer, ByVal button As String, ByVal fileName As String, ByVal fill As Action(Of Form)) As String
        Dim configHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Folder)
        Try
            Dim text As String = Nothing
            For Each db As Database In {m_Database, m_Second}
                Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
                    Using form As New ImportExportOperations(db, New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria}, "Tester")
                        form.Show()
                        ShowPage(form, If(db Is m_Database, page, 0))
                        If db Is m_Database Then fill(form)
                        Part(Of Button)(form, If(db Is m_Database, button, "btnOKtbpImport1")).PerformClick()
                        WaitClosed(form)
                    End Using
                End Using
                If db Is m_Database Then text = File.ReadAllText(Path.Combine(GetApplicationDataPath(), fileName))
            Next
            Return text
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", configHome)
        End Try
    End Function

    <Fact>
    Public Sub SaleInvoiceNotMovingTheStock_ExportedAndImportedIntoAnother_TakesTheGoodsFromItsStore()
        ' The first warehouse: invoice number key of a sale of 3 x nails whose row does not move the stock (sign 0), by
        ' an operator who has a password. The second has 5 nails in its store.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim nails As Integer = AddGood(m_Database, "N", "Nails", 2)
        m_Database.ExecuteNonQuery("UPDATE users SET Password = ? WHERE ID = ?", "pw-" & m_Key, ids(2))
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, " &
                                   "CurrencyID, LotID, [Date], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   CInt(TOperType.Sale), m_Key, nails, ids(1), ids(0), ids(2), 3, 0, 2, 4, 0.4, 0.8, 1, 1, Today, ids(2), Now)
        m_Database.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber, InvoiceDate, DocumentType, PaymentType, TaxDate, Place) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                   m_Key, CInt(TOperType.Sale), CStr(m_Key), Today, 1, 1, Today, "Sofia")
        m_Second = SecondDatabase.Open()
        Dim second As Integer() = AddNomenclatures(m_Second)
        Dim secondNails As Integer = AddGood(m_Second, "N", "Nails", 2)
        m_Second.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", second(0), secondNails, 5, 2)

        ' The invoices page: sale invoices from number key to key, OK; then Import in the second.
        Dim exported As String = ExportAndImport(3, "btnOKtbpExportInvoices1", "transferInvoices.log",
            Sub(form)
                Part(Of ComboBox)(form, "cmbSaleInvoiceDocOrDate").SelectedIndex = 0
                Part(Of TextBox)(form, "tbSaleInvoiceFrom").Text = CStr(m_Key)
                Part(Of TextBox)(form, "tbSaleInvoiceTo").Text = CStr(m_Key)
            End Sub)

        ' The file does not carry the operator's password; the sale took the 3 nails from the second's store.
        Assert.Contains("Storekeeper " & m_Key, exported)
        Assert.DoesNotContain("pw-" & m_Key, exported)
        Assert.Equal(2.0, CDbl(m_Second.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?", second(0), secondNails)))
    End Sub

    <Fact>
    Public Sub TransferReceivedWithoutItsSendingSide_IsImportedIntoAnotherOnce()
        ' The first warehouse: the receiving side (type 8) of transfer number key, 6 x nails, without its sending side.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim nails As Integer = AddGood(m_Database, "N", "Nails", 2)
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, " &
                                   "CurrencyID, LotID, [Date], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   CInt(TOperType.TransferOut), m_Key, nails, ids(1), ids(0), ids(2), 6, 1, 2, 4, 1, 1, Today, ids(2), Now)
        m_Second = SecondDatabase.Open()

        ' The transfers of number key to key, OK; then Import in the second.
        ExportAndImport(1, "btnOKtbpExport1", "transfer.log",
            Sub(form)
                Part(Of ComboBox)(form, "cmbTransferDocorDate").SelectedIndex = 0
                Part(Of TextBox)(form, "tbTransferFrom").Text = CStr(m_Key)
                Part(Of TextBox)(form, "tbTransferTo").Text = CStr(m_Key)
            End Sub)

        ' The row came over once.
        Assert.Equal(1L, CLng(m_Second.ExecuteScalar("SELECT COUNT(*) FROM operations o, goods g WHERE o.GoodID = g.ID AND g.Code = ?", "N-" & m_Key)))
    End Sub

    <Fact>
    Public Sub PriceBoxesSavedCheckedByAnotherUser_StayClearedForAUserOfLevel0()
        ' A user of level 1 checks both price boxes of the import and closes the window, which keeps them; then the
        ' same user is set to level 0 and opens it again.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim config As New Configuration() With {.ActiveUserID = ids(2), .Country = TCountry.Bulgaria}
        Try
            For Each level As Integer In {1, 0}
                m_Database.ExecuteNonQuery("UPDATE users SET UserLevel = ? WHERE ID = ?", level, ids(2))
                Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
                    Using form As New ImportExportOperations(m_Database, config, "Tester")
                        form.Show()
                        If level = 1 Then
                            Part(Of CheckBox)(form, "chbCopyPriceIn").Checked = True
                            Part(Of CheckBox)(form, "chbCopyPriceOut").Checked = True
                            form.Close()
                        Else
                            Assert.False(Part(Of CheckBox)(form, "chbCopyPriceIn").Checked)
                            Assert.False(Part(Of CheckBox)(form, "chbCopyPriceOut").Checked)
                        End If
                    End Using
                End Using
            Next
        Finally
            ' The kept boxes would else be checked in the next window of another test.
            Telbebex.Common.Serialization.Delete("tbpImport.dat")
        End Try
    End Sub

    ''' <summary>Types the file's name in the next file window (Mono's open or save window) and confirms it, as the user does.</summary>
    Private Shared Function ChooseFile(ByVal fileName As String) As Timer
        Dim timer As New Timer() With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim window As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                If window Is Nothing Then Return
                timer.Stop()
                Dim parts As Control() = Descendants(window).ToArray()
                parts.OfType(Of ComboBox)().First(Function(box) box.GetType() Is GetType(ComboBox) AndAlso box.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                parts.OfType(Of Button)().First(Function(button) button.Text = "Save" OrElse button.Text = "Open").PerformClick()
            End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(Descendants(child)))
    End Function

    <Fact>
    Public Sub AuditorFile_ExportedAndImportedIntoAnother_MovesTheStockOfTheGoodItNames()
        ' Both warehouses have the cake as the goods editor makes it (no second name); the second has 5 of it.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        m_Second = SecondDatabase.Open()
        Dim second As Integer() = AddNomenclatures(m_Second)
        Dim cake As Integer = AddGood(m_Database, "C", "Cake " & m_Key, 2)
        Dim secondCake As Integer = AddGood(m_Second, "C", "Cake " & m_Key, 2)
        m_Database.ExecuteNonQuery("UPDATE goods SET Name2 = '' WHERE ID = ?", cake)
        m_Second.ExecuteNonQuery("UPDATE goods SET Name2 = '' WHERE ID = ?", secondCake)
        m_Second.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", second(0), secondCake, 5, 2)
        ' The first sold 3 cakes to the partner today.
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATOut, CurrencyID, LotID, [Date], UserID, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", CInt(TOperType.Sale), m_Key, cake, ids(1), ids(0), ids(2), 3, -1, 2, 4, 0.8, 1, 1, Today, ids(2), Now)
        Dim file As String = Path.Combine(m_Folder, "auditor.xml")

        ' The auditor page: the first warehouse's location and today, Export, the file; the second's partner, location
        ' and operator, Import, the file, Yes.
        For Each db As Database In {m_Database, m_Second}
            Using answers As Timer = DocumentsTestData.Answer("Yes", m_Messages), chooser As Timer = ChooseFile(file)
                Using form As New ImportExportOperations(db, New Configuration() With {.ActiveUserID = ids(2), .Country = TCountry.Bulgaria}, "Tester")
                    form.Show()
                    ShowPage(form, 5)
                    If db Is m_Database Then
                        Part(Of TextBox)(form, "tbAuditorExportObject").Text = "Store " & m_Key
                        Part(Of TextBox)(form, "tbAuditorExportDateFrom").Text = Today.ToString("d")
                        Part(Of TextBox)(form, "tbAuditorExportDateTo").Text = Today.ToString("d")
                        Part(Of Button)(form, "btnAuditorExport").PerformClick()
                    Else
                        Part(Of TextBox)(form, "tbAuditorImportPartner").Text = "Supplier " & m_Key
                        Part(Of TextBox)(form, "tbAuditorImportObject").Text = "Store " & m_Key
                        Part(Of TextBox)(form, "tbAuditorImportOperator").Text = "Storekeeper " & m_Key
                        Part(Of Button)(form, "btnAuditorImport").PerformClick()
                    End If
                End Using
            End Using
        Next

        ' The sale of the second warehouse is of its cake, which has left its store; no good was made.
        Dim line As DataRow = Assert.Single(m_Second.ExecuteDataset("SELECT GoodID, Qtty FROM operations WHERE OperType = ? AND ObjectID = ?", CInt(TOperType.Sale), second(0)).Tables(0).Rows.Cast(Of DataRow)())
        Assert.Equal({secondCake, 3}, {CInt(line("GoodID")), CInt(line("Qtty"))})
        Assert.Equal(2.0, CDbl(m_Second.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = ? AND GoodID = ?", second(0), secondCake)))
        Assert.Equal(0L, CLng(m_Second.ExecuteScalar("SELECT COUNT(*) FROM goods WHERE ID > ?", secondCake)))
    End Sub

    <Fact>
    Public Sub AuditorFile_OfADiscountedLineOfSeveralUnits_HasTheDiscountOfAllOfThem()
        ' 3 cakes sold today at 4.00 after 20% off, so 1.00 off each.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim cake As Integer = AddGood(m_Database, "C", "Cake " & m_Key, 2)
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATOut, Discount, CurrencyID, LotID, [Date], UserID, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", CInt(TOperType.Sale), m_Key, cake, ids(1), ids(0), ids(2), 3, -1, 2, 4, 0.8, 20, 1, 1, Today, ids(2), Now)

        Dim order As System.Xml.Linq.XElement = AuditorOrder(New Configuration() With {.ActiveUserID = ids(2), .Country = TCountry.Bulgaria})
        Assert.Equal("3.00", order.Element("ord_disc").Value)
    End Sub

    <Fact>
    Public Sub AuditorFile_OfPricesWithoutVAT_HasTheVATOfTheOrder()
        ' 3 cakes sold today at 4.00 and 0.80 VAT each, the prices kept without VAT.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim cake As Integer = AddGood(m_Database, "C", "Cake " & m_Key, 2)
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATOut, CurrencyID, LotID, [Date], UserID, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", CInt(TOperType.Sale), m_Key, cake, ids(1), ids(0), ids(2), 3, -1, 2, 4, 0.8, 1, 1, Today, ids(2), Now)

        Dim order As System.Xml.Linq.XElement = AuditorOrder(New Configuration() With {.ActiveUserID = ids(2), .Country = TCountry.Bulgaria, .VATPrice = False})
        Assert.Equal({"2.40", "14.40"}, {order.Element("ord_vat").Value, order.Element("ord_total2").Value})
    End Sub

    ''' <summary>The one order of the auditor file that the export window writes for today and the store of the test.</summary>
    Private Function AuditorOrder(ByVal config As Configuration) As System.Xml.Linq.XElement
        Dim file As String = Path.Combine(m_Folder, "auditor.xml")
        Using answers As Timer = DocumentsTestData.Answer("Yes", m_Messages), chooser As Timer = ChooseFile(file)
            Using form As New ImportExportOperations(m_Database, config, "Tester")
                form.Show()
                ShowPage(form, 5)
                Part(Of TextBox)(form, "tbAuditorExportObject").Text = "Store " & m_Key
                Part(Of TextBox)(form, "tbAuditorExportDateFrom").Text = Today.ToString("d")
                Part(Of TextBox)(form, "tbAuditorExportDateTo").Text = Today.ToString("d")
                Part(Of Button)(form, "btnAuditorExport").PerformClick()
            End Using
        End Using
        Return Assert.Single(System.Xml.Linq.XDocument.Load(file).Root.Element("order").Elements("orderenum"))
    End Function

    <Fact>
    Public Sub SaleMadeOnMWPLight_IsImportedOnItsDayWithItsAmountDueAndItsPayment()
        ' A sale made on the device at 14:32:10: 2 x nails at 3.00 and 0.60 VAT, paid 7.20, in a transfer file of the
        ' exchange folder (the application data folder, here the test's own).
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim nails As Integer = AddGood(m_Database, "N", "Nails", 2)
        Dim data As New DataSet("MWPLight")
        Dim operations As DataTable = data.Tables.Add("operations")
        For Each column As String In {"OperType", "Acct", "GoodID", "PartnerID", "ObjectID", "OperatorID", "Qtty", "PriceIn", "PriceOut", "VATOut", "Date"}
            operations.Columns.Add(column, If(column = "Date", GetType(Date), GetType(Double)))
        Next
        Dim made As Date = Today.Add(New TimeSpan(14, 32, 10))
        operations.Rows.Add(CInt(TOperType.Sale), 1, nails, ids(1), ids(0), ids(2), 2, 2, 3, 0.6, made)
        Dim payments As DataTable = data.Tables.Add("payments")
        For Each column As String In {"OperType", "Acct", "Qtty", "Type", "Date"}
            payments.Columns.Add(column, If(column = "Date", GetType(Date), GetType(Double)))
        Next
        payments.Rows.Add(CInt(TOperType.Sale), 1, 7.2, 1, made)
        Dim config As New Configuration() With {.ActiveUserID = ids(2), .Country = TCountry.Bulgaria, .VATPrice = False}

        Dim configHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Folder)
        Try
            data.WriteXml(Path.Combine(GetApplicationDataPath(), "Transfer_" & m_Key & ".imp"), XmlWriteMode.WriteSchema)
            Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
                Using form As New ImportExportOperations(m_Database, config, "Tester")
                    form.Show()
                    ShowPage(form, 4)
                    Part(Of Button)(form, "btnImportFromMWPLight").PerformClick()
                    DocumentsTestData.WaitUntil(Function() m_Messages.Count > 0)
                End Using
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", configHome)
        End Try

        ' The sale is saved as the program saves its own: on its day (as the auditor export and Delete period take a day),
        ' the amount due (Mode -1) and the payment (Mode 1), so the partner owes nothing; the nails have left the store.
        Dim acct As Object = m_Database.ExecuteScalar("SELECT Acct FROM operations WHERE OperType = ? AND GoodID = ?", CInt(TOperType.Sale), nails)
        Assert.True(acct IsNot Nothing, "No sale was imported. Messages: " & String.Join(" | ", m_Messages))
        Assert.Equal(Today, CDate(m_Database.ExecuteScalar("SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.Sale), acct)))
        Dim rows As DataTable = m_Database.ExecuteDataset("SELECT Mode, Qtty, PartnerID, [Date] FROM payments WHERE OperType = ? AND Acct = ? ORDER BY Mode", CInt(TOperType.Sale), acct).Tables(0)
        Assert.Equal({Today, Today}, rows.Rows.Cast(Of DataRow)().Select(Function(row) CDate(row("Date"))))
        Assert.Equal({-1, 1}, rows.Rows.Cast(Of DataRow)().Select(Function(row) CInt(row("Mode"))))
        Assert.Equal({7.2, 7.2}, rows.Rows.Cast(Of DataRow)().Select(Function(row) CDbl(row("Qtty"))))
        Assert.Equal(0.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty * Mode) FROM payments WHERE PartnerID = ?", ids(1))))
        Assert.Equal(-2.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?", ids(0), nails)))
    End Sub

    ''' <summary>The item list's parameter rows of code (4), name (5), measure (13), purchase price (16) and retail price (18), in columns A to E.</summary>
    Private Shared ReadOnly ItemColumns As String()() = {({"4", "A"}), ({"5", "B"}), ({"13", "C"}), ({"16", "D"}), ({"18", "E"})}

    ''' <summary>
    ''' Imports the rows, written from row 2 of the sheet named as the list, in the mode (Add unless said): the parameters as the user
    ''' types them, first and last row, then each parameter row's column.
    ''' </summary>
    Private Sub ImportList(ByVal list As String, ByVal rows As Object()(), ByVal columns As String()(), ByVal config As Configuration, Optional ByVal mode As Integer = 0)
        Dim workbook As String = Path.Combine(m_Folder, list & ".xls")
        Dim book As xlsgen.IXlsWorkbook = New xlsgen.CoXlsEngine().[New](workbook)
        Dim sheet As xlsgen.IXlsWorksheet = book.AddWorksheet(list)
        For r As Integer = 0 To rows.Length - 1
            For c As Integer = 0 To rows(r).Length - 1
                If TypeOf rows(r)(c) Is Double Then sheet.Float(r + 2, c + 1) = CDbl(rows(r)(c)) Else sheet.Label(r + 2, c + 1) = CStr(rows(r)(c))
            Next
        Next
        book.Close()
        ' Not to open the file of the entries not imported.
        Using messages As Timer = DocumentsTestData.Answer("No", m_Messages)
            Using form As New ImportListsForm(m_Database, config)
                form.Show()
                Part(Of TextBox)(form, "tbImportFile").Text = workbook
                Part(Of RadioButton)(form, "rdb" & list).Checked = True
                Part(Of ComboBox)(form, "cmbImportMode").SelectedIndex = mode
                Part(Of Button)(form, "btnNext").PerformClick()
                Dim parameters As DataGridView = Part(Of DataGridView)(form, "dgParams")
                Assert.Equal(list, CStr(parameters.Rows(0).Cells("Value").Value))
                For Each value As String() In {({"1", "2"}), ({"2", CStr(rows.Length + 1)})}.Concat(columns)
                    parameters.Rows(CInt(value(0))).Cells("Value").Value = value(1)
                Next
                Part(Of Button)(form, "btnNext").PerformClick()
                Part(Of Button)(form, "btnFinish").PerformClick()
                WaitClosed(form)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MelsatixSettings_TypedIn_AreSavedWithTheSaveButton()
        Dim config As New Configuration() With {.ActiveUserID = 1}
        Using form As New Operations.MelsatixSettingsForm(m_Database, config)
            form.Show()
            Part(Of TextBox)(form, "tbEmail").Text = "shop" & m_Key & "@example.com"
            Part(Of TextBox)(form, "tbPassword").Text = "secret"
            Part(Of Button)(form, "btnSave").PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        Assert.Equal("shop" & m_Key & "@example.com", config.MelsatixEmail)
        Assert.Equal("secret", config.MelsatixPassword)
    End Sub

    <Fact>
    Public Sub ItemsListOfTwoRows_IsImportedFromAWorkbook()
        ' A workbook of two items: code, name, measure, purchase and retail price (columns A to E, from row 2).
        ImportList("Items", {New Object() {"W1-" & m_Key, "Washer " & m_Key, "pcs", 0.5, 1.2},
                             New Object() {"W2-" & m_Key, "Bolt " & m_Key, "kg", 7.25, 11.0}},
                   ItemColumns, New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria})

        Dim items As DataTable = m_Database.ExecuteDataset("SELECT Code, Name, Measure1, PriceIn, PriceOut2 FROM goods WHERE Code LIKE ? ORDER BY Code", "W_-" & m_Key).Tables(0)
        Assert.Equal(2, items.Rows.Count)
        Assert.Equal({"W1-" & m_Key, "Washer " & m_Key, "pcs"}, {items.Rows(0)("Code"), items.Rows(0)("Name"), items.Rows(0)("Measure1")})
        Assert.Equal({0.5, 1.2}, {CDbl(items.Rows(0)("PriceIn")), CDbl(items.Rows(0)("PriceOut2"))})
        Assert.Equal({"W2-" & m_Key, "Bolt " & m_Key, "kg"}, {items.Rows(1)("Code"), items.Rows(1)("Name"), items.Rows(1)("Measure1")})
        Assert.Equal({7.25, 11.0}, {CDbl(items.Rows(1)("PriceIn")), CDbl(items.Rows(1)("PriceOut2"))})
    End Sub

    <Fact>
    Public Sub ItemsList_WithAdvancedLogging_UpdatesAGoodThatHasNoBarcode()
        ' A good stored with no barcode (NULL, and a description as the goods editor writes one) is matched by code and
        ' name; its purchase price becomes 0.8.
        Dim good As Integer = AddGood(m_Database, "W1", "Washer " & m_Key, 0.5)
        m_Database.ExecuteNonQuery("UPDATE goods SET Barcode1 = NULL, Description = '' WHERE ID = ?", good)
        ImportList("Items", {New Object() {"W1-" & m_Key, "Washer " & m_Key, "pcs", 0.8, 1.5}}, ItemColumns,
                   New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria, .MustLogAdvancedData = True})
        Assert.Equal(0.8, CDbl(m_Database.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", good)))
    End Sub

    <Fact>
    Public Sub ItemsList_WhoseSecondGoodATriggerRefuses_LeavesNoGood()
        ' A trigger of the database refuses the second good; the first must not stay in an open transaction.
        Dim trigger As String = "refuse_" & m_Key
        m_Database.ExecuteNonQuery("CREATE TRIGGER " & trigger & " BEFORE INSERT ON goods FOR EACH ROW " &
                                   "IF NEW.Code = 'W2-" & m_Key & "' THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Refused'; END IF")
        Try
            ImportList("Items", {New Object() {"W1-" & m_Key, "Washer " & m_Key, "pcs", 0.5, 1.2}, New Object() {"W2-" & m_Key, "Bolt " & m_Key, "kg", 7.25, 11.0}},
                       ItemColumns, New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria})
            Assert.Contains(m_Messages, Function(message) message.Contains("Refused"))
            Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM goods WHERE Code LIKE ?", "W_-" & m_Key)))
        Finally
            m_Database.ExecuteNonQuery("DROP TRIGGER IF EXISTS " & trigger)
        End Try
    End Sub

    <Fact>
    Public Sub PartnersListInBulgaria_StoresTheVATNumberAndBankOfTheirOwnColumns()
        ' One partner: code, company, identity number, VAT number and bank (columns A to E, row 2), mapped to the
        ' parameter rows 4, 5, 12, 13 and 14 as AddPartnersParameters lists them outside Kazakhstan.
        ImportList("Partners", {New Object() {"P-" & m_Key, "Partner " & m_Key, "E" & m_Key, "BG" & m_Key, "Bank " & m_Key}},
                   {({"4", "A"}), ({"5", "B"}), ({"12", "C"}), ({"13", "D"}), ({"14", "E"})}, New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria})
        Dim partner As DataRow = m_Database.ExecuteDataset("SELECT Bulstat, TaxNo, BankName FROM partners WHERE Code = ?", "P-" & m_Key).Tables(0).Rows(0)
        Assert.Equal({"E" & m_Key, "BG" & m_Key, "Bank " & m_Key}, {partner("Bulstat"), partner("TaxNo"), partner("BankName")})
    End Sub

    <Fact>
    Public Sub PartnersList_InTheModeLeavingTheExistingOnes_AddsNoSecondPartnerOfTheCode()
        ' The partner of code P-key is there; the list names it by its code and company.
        AddNomenclatures(m_Database)
        ImportList("Partners", {New Object() {"P-" & m_Key, "Supplier " & m_Key}}, {({"4", "A"}), ({"5", "B"})},
                   New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria}, 2)
        Assert.Equal(1, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM partners WHERE Code = ?", "P-" & m_Key)))
    End Sub

    <Fact>
    Public Sub DeliveryFromAWorkbook_WithNewItems_MakesTheGoodsAndOpensTheDocument()
        ' A workbook of three goods this warehouse has not got: code, name, quantity and purchase price (rows 2 to 4).
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim workbook As String = Path.Combine(m_Folder, "delivery.xls")
        Dim book As xlsgen.IXlsWorkbook = New xlsgen.CoXlsEngine().[New](workbook)
        Dim sheet As xlsgen.IXlsWorksheet = book.AddWorksheet("Delivery")
        For r As Integer = 1 To 3
            sheet.Label(r + 1, 1) = "X" & r & "-" & m_Key
            sheet.Label(r + 1, 2) = "Hinge " & r & " " & m_Key
            sheet.Float(r + 1, 3) = r * 10
            sheet.Float(r + 1, 4) = r + 0.5
        Next
        book.Close()
        Dim config As Configuration = TestData.MainWindowConfig(1)

        Using main As New MainForm(config)
            Assert.True(main.OpenDatabases())
            ' The user picks the workbook, the delivery and the partner, asks for new items and a preview, and maps
            ' rows 2 to 4 and the columns A to D on the parameters page.
            Using dialog As Timer = DocumentsTestData.WhenShown(Of ImportFromExcelForm)(
                Sub(form)
                    Part(Of TextBox)(form, "tbImportFile").Text = workbook
                    Part(Of ComboBox)(form, "cmbOperation").SelectedValue = CInt(TOperType.Delivery)
                    Part(Of ComboBox)(form, "cmbObject").SelectedValue = ids(0)
                    Dim partner As TextBox = Part(Of TextBox)(form, "tbPartners")
                    partner.Text = "Supplier " & m_Key
                    GetType(Control).GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(partner, {New PreviewKeyDownEventArgs(Keys.Enter)})
                    Part(Of CheckBox)(form, "chbAddNewItems").Checked = True
                    Part(Of CheckBox)(form, "chbPreview").Checked = True
                    Part(Of Button)(form, "btnNext").PerformClick()
                    Dim parameters As DataTable = CType(Part(Of DataGridView)(form, "dgParams").DataSource, DataTable)
                    Dim values As New Dictionary(Of String, String) From {{"strFirstRow", "2"}, {"strLastRow", "4"}, {"strColumnNameItemCode", "A"},
                        {"strColumnNameItem", "B"}, {"strHeaderQtty", "C"}, {"strDeliveryPrice", "D"}}
                    For Each value As KeyValuePair(Of String, String) In values
                        parameters.Select("Param = '" & Resources.Dictionary.GetResource(value.Key) & "'")(0)("Value") = value.Value
                    Next
                    Part(Of Button)(form, "btnNext").PerformClick()
                    Part(Of Button)(form, "btnNext").PerformClick()
                    Part(Of Button)(form, "btnFinish").PerformClick()
                End Sub, m_Messages)
                Dim exchange As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "E&xchange")
                exchange.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Import from &Excel").PerformClick()
            End Using

            ' The three goods are made, at their purchase prices, and the delivery opens with them.
            Dim goods As DataTable = m_Database.ExecuteDataset("SELECT ID, Name, PriceIn FROM goods WHERE Code LIKE ? ORDER BY Code", "X_-" & m_Key).Tables(0)
            Assert.Equal(3, goods.Rows.Count)
            Assert.Equal({1.5, 2.5, 3.5}, goods.Rows.Cast(Of DataRow)().Select(Function(good) CDbl(good("PriceIn"))))
            Dim document As Operations.OperationsForm = Assert.Single(main.MdiChildren.OfType(Of Operations.OperationsForm)())
            Assert.Equal(CInt(TOperType.Delivery), CInt(document.Operation.OperType))
            For r As Integer = 1 To 3
                Dim row As DataRow = Assert.Single(document.Operation.OperationTable.Select("GoodID = " & CInt(goods.Rows(r - 1)("ID"))))
                Assert.Equal(r * 10.0, CDbl(row("Quantity")))
            Next
            Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
                document.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExcelImportInRomania_OffersTheReceivedCreditNoteBySum_ToAnOperatorAllowedIt()
        ' No right of the operator is denied, so the received credit note by sum is among the documents to import.
        Dim config As Configuration = TestData.MainWindowConfig(1)
        config.Country = TCountry.Romania
        Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
            Using form As New ImportFromExcelForm(m_Database, config)
                form.Show()
                Dim operations As DataTable = CType(Part(Of ComboBox)(form, "cmbOperation").DataSource, DataTable)
                Assert.Single(operations.Select("OperType = " & CInt(TOperType.ReceivedCreditNote) & " AND IsAdvanced = True"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExcelImportInRomania_OfAReceivedCreditNoteBySum_LeavesTheStock()
        ' 10 nails in the location; a workbook of the nails' code and 3 (row 2, columns A and B).
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim nails As Integer = AddGood(m_Database, "N", "Nails " & m_Key, 2)
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", ids(0), nails, 10, 2)
        Dim workbook As String = Path.Combine(m_Folder, "note.xls")
        Dim book As xlsgen.IXlsWorkbook = New xlsgen.CoXlsEngine().[New](workbook)
        Dim sheet As xlsgen.IXlsWorksheet = book.AddWorksheet("Note")
        sheet.Label(2, 1) = "N-" & m_Key
        sheet.Float(2, 2) = 3
        book.Close()

        Using main As New MainForm(TestData.MainWindowConfig(1))
            Assert.True(main.OpenDatabases())
            main.Config.Country = TCountry.Romania
            ' The user picks the workbook, the received credit note by sum, the location and the partner, and maps the
            ' row and the columns; the note opens with the row and is saved.
            Using dialog As Timer = DocumentsTestData.WhenShown(Of ImportFromExcelForm)(
                Sub(form)
                    Part(Of TextBox)(form, "tbImportFile").Text = workbook
                    Dim operation As ComboBox = Part(Of ComboBox)(form, "cmbOperation")
                    Dim operations As DataTable = CType(operation.DataSource, DataTable)
                    operation.SelectedIndex = operations.Rows.IndexOf(operations.Select("OperType = " & CInt(TOperType.ReceivedCreditNote) & " AND IsAdvanced = True")(0))
                    Part(Of ComboBox)(form, "cmbObject").SelectedValue = ids(0)
                    Dim partner As TextBox = Part(Of TextBox)(form, "tbPartners")
                    partner.Text = "Supplier " & m_Key
                    GetType(Control).GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(partner, {New PreviewKeyDownEventArgs(Keys.Enter)})
                    Part(Of Button)(form, "btnNext").PerformClick()
                    Dim parameters As DataTable = CType(Part(Of DataGridView)(form, "dgParams").DataSource, DataTable)
                    For Each value As KeyValuePair(Of String, String) In New Dictionary(Of String, String) From {{"strFirstRow", "2"}, {"strLastRow", "2"}, {"strColumnNameItemCode", "A"}, {"strHeaderQtty", "B"}}
                        parameters.Select("Param = '" & Resources.Dictionary.GetResource(value.Key) & "'")(0)("Value") = value.Value
                    Next
                    Part(Of Button)(form, "btnNext").PerformClick()
                    Part(Of Button)(form, "btnFinish").PerformClick()
                End Sub, m_Messages)
                Dim exchange As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "E&xchange")
                exchange.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Import from &Excel").PerformClick()
            End Using
            Dim document As Operations.OperationsForm = Assert.Single(main.MdiChildren.OfType(Of Operations.OperationsForm)())
            Assert.True(document.Operation.Validate(), document.Operation.InvalidData.Message)
            document.Operation.InitPayment(True, document.Operation.GetSupposedNextAcct())
            Assert.True(document.Operation.Save())
            Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
                document.Close()
            End Using
        End Using

        ' A note by sum credits the sum only: its row moves no stock, and the 10 nails stay.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT Sign FROM operations WHERE OperType = ? AND GoodID = ?", CInt(TOperType.ReceivedCreditNote), nails)))
        Assert.Equal(10.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE GoodID = ?", nails)))
    End Sub

    <Fact>
    Public Sub AutoRequest_ListsTheGoodUnderItsMinimum_ForWhatIsMissing()
        ' In the location: 4 of a good with minimum 10 (6 missing), 12 of one with minimum 10.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim flour As Integer = AddGood(m_Database, "F", "Flour", 1, 10, 20)
        Dim sugar As Integer = AddGood(m_Database, "S", "Sugar", 1, 10, 20)
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?), (?, ?, ?, ?)", ids(0), flour, 4, 1, ids(0), sugar, 12, 1)
        Dim config As New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria}

        Using messages As Timer = DocumentsTestData.CloseMessages(m_Messages)
            Using form As New AutoRequestForm(m_Database, config)
                form.Show()
                Part(Of ComboBox)(form, "cmbObject").SelectedValue = ids(0)
                Part(Of ComboBox)(form, "cmbCriteria").SelectedIndex = 0
                Part(Of Button)(form, "btnOK").PerformClick()
                Assert.Equal(DialogResult.OK, form.DialogResult)

                Dim rows As DataRow() = form.ImportTable.Select("Code LIKE '%-" & m_Key & "'")
                Dim row As DataRow = Assert.Single(rows)
                Assert.Equal(flour, CInt(row("ID")))
                Assert.Equal(6.0, CDbl(row("Quantity")))
                Assert.Equal(ids(0), CInt(row("ObjectID")))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoRequest_FromTheMainWindow_OpensANewRequestWithTheRows()
        ' In the location: 4 of a good with minimum 10, so 6 are missing.
        Dim ids As Integer() = AddNomenclatures(m_Database)
        Dim flour As Integer = AddGood(m_Database, "F", "Flour", 1, 10, 20)
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", ids(0), flour, 4, 1)

        Using main As MainForm = TestData.OpenMainWindow(1)
            ' The dialog is modal: the user chooses the location and the request in it and confirms.
            Using dialog As Timer = DocumentsTestData.WhenShown(Of AutoRequestForm)(
                Sub(form)
                    Part(Of ComboBox)(form, "cmbOperation").SelectedValue = CInt(TOperType.Request)
                    Part(Of ComboBox)(form, "cmbObject").SelectedValue = ids(0)
                    Part(Of ComboBox)(form, "cmbCriteria").SelectedIndex = 0
                    Part(Of Button)(form, "btnOK").PerformClick()
                End Sub, m_Messages)
                Dim exchange As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "E&xchange")
                exchange.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Auto &request").PerformClick()
            End Using

            Dim document As Operations.RequestForm = Assert.Single(main.MdiChildren.OfType(Of Operations.RequestForm)())
            Assert.Equal(TOperationState.Import, document.Operation.OperState)
            Dim row As DataRow = Assert.Single(document.Operation.OperationTable.Select("GoodID = " & flour))
            Assert.Equal(6.0, CDbl(row("Quantity")))
            ' Saved, it is dated as the program's own documents are: the day, without the time.
            Using DocumentsTestData.Answer("No", m_Messages)
                Part(Of Button)(document, "btnSave").PerformClick()
                document.Close()
            End Using
            Assert.Equal(Today, CDate(m_Database.ExecuteScalar("SELECT [Date] FROM operations WHERE GoodID = ?", flour)))
        End Using
    End Sub

End Class

''' <summary>
''' The deletion of a period (DeletePeriodForm over Operations_DBL.DeletePeriod) works on the whole database (its
''' document numbers too), so it runs alone, after the tests that run side by side.
''' </summary>
<CollectionDefinition("Whole database", DisableParallelization:=True)>
Public Class WholeDatabaseCollection
End Class

<Collection("Whole database")>
Public Class DeletePeriodTests
    Implements IDisposable

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Database = TestData.OpenDatabase()
    Private ReadOnly m_Messages As New List(Of String)
    ' A day of its own, long ago: everything up to it is deleted.
    Private ReadOnly m_Day As Date = New Date(1975, 1, 1).AddDays(m_Key Mod 1000)
    Private m_ObjectID, m_GoodID As Integer
    Private ReadOnly m_Culture As Globalization.CultureInfo = ExchangeWindows.Begin(m_Database)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each document As DataRow In m_Database.ExecuteDataset("SELECT DISTINCT OperType, Acct FROM operations WHERE ObjectID = ?", m_ObjectID).Tables(0).Rows
            m_Database.ExecuteNonQuery("DELETE FROM payments WHERE OperType = ? AND Acct = ?", document("OperType"), document("Acct"))
        Next
        m_Database.ExecuteNonQuery("DELETE FROM operations WHERE ObjectID = ?", m_ObjectID)
        m_Database.ExecuteNonQuery("DELETE FROM store WHERE ObjectID = ?", m_ObjectID)
        m_Database.ExecuteNonQuery("DELETE FROM goods WHERE ID = ?", m_GoodID)
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE ID = ?", m_ObjectID)
        m_Database.ExecuteNonQuery("DELETE FROM partners WHERE Code = ?", "P-" & m_Key)
        m_Database.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
    End Sub

    ''' <summary>Runs the message loop until the condition holds; on failure the messages shown are named.</summary>
    Private Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(60)
        While Not condition()
            Assert.True(Date.Now < deadline, "The deletion did not end. Messages: " & String.Join(" | ", m_Messages))
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
    End Sub

    <Fact>
    Public Sub DeletedPeriod_LeavesTheStockItHad()
        ' A location with 10 delivered and 3 sold (both paid) before the day, and 2 sold after it.
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name) VALUES (?, ?)", "O-" & m_Key, "Depot " & m_Key)
        m_ObjectID = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O-" & m_Key))
        m_Database.ExecuteNonQuery("INSERT INTO partners (Code, Company) VALUES (?, ?)", "P-" & m_Key, "Partner " & m_Key)
        Dim partner As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM partners WHERE Code = ?", "P-" & m_Key))
        m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, PriceIn, PriceOut2, TaxGroup) VALUES (?, ?, ?, ?, ?)", "T-" & m_Key, "Tiles", 5, 8, 1)
        m_GoodID = CInt(m_Database.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", "T-" & m_Key))
        Dim documents As Object()() = {New Object() {TOperType.Delivery, 10, 1, m_Day.AddDays(-10)},
                                       New Object() {TOperType.Sale, 3, -1, m_Day.AddDays(-5)},
                                       New Object() {TOperType.Sale, 2, -1, m_Day.AddDays(5)}}
        For i As Integer = 0 To documents.Length - 1
            Dim document As Object() = documents(i)
            m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, CurrencyID, LotID, [Date], UserID, UserRealTime) " &
                                       "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                       CInt(document(0)), m_Key + i, m_GoodID, partner, m_ObjectID, 1, document(1), document(2), 5, 8, 1, 1, document(3), 1, document(3))
            For Each mode As Integer In {-1, 1}
                m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, [Date], UserID, ObjectID, Type, EndDate, UserRealTime) " &
                                           "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", m_Key + i, CInt(document(0)), partner, CInt(document(1)) * 8, mode, 1, document(3), 1, m_ObjectID, 1, document(3), document(3))
            Next
        Next
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", m_ObjectID, m_GoodID, 5, 5)
        Dim config As New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria}

        ' The confirmation is answered Yes.
        Using answer As New Timer() With {.Interval = 50}
            AddHandler answer.Tick, Sub(sender As Object, e As EventArgs)
                                        For Each box As MessageForm In Application.OpenForms.OfType(Of MessageForm)().Where(Function(f) f.Visible).ToList()
                                            m_Messages.Add(box.Text)
                                            DocumentsTestData.Find(Of Button)(box, "btnYes").PerformClick()
                                        Next
                                    End Sub
            answer.Start()
            Using form As New DeletePeriodForm(m_Database, config)
                form.Show()
                Dim dateBox As TextBox = DocumentsTestData.Find(Of TextBox)(form, "tbDate")
                dateBox.Text = m_Day.ToString("d")
                dateBox.Tag = m_Day.ToShortDateString()
                DocumentsTestData.Find(Of Button)(form, "btnOK").PerformClick()
                ' The deletion runs in the window's worker; its work is done when the revision is in the database (seen
                ' from a connection of its own, so only once committed).
                Using observer As Database = TestData.OpenDatabase()
                    WaitFor(Function() CInt(observer.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE ObjectID = ? AND OperType = ?",
                                                                    m_ObjectID, CInt(TOperType.Revision))) > 0)
                End Using
            End Using
        End Using

        ' The documents up to the day are gone; what they left in the location (7) stands as a revision of the day.
        Dim rows As DataTable = m_Database.ExecuteDataset("SELECT OperType, Qtty, Sign, [Date] FROM operations WHERE ObjectID = ? ORDER BY [Date]", m_ObjectID).Tables(0)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal({CInt(TOperType.Revision), 7.0, 1}, {CInt(rows.Rows(0)("OperType")), CDbl(rows.Rows(0)("Qtty")), CInt(rows.Rows(0)("Sign"))})
        Assert.Equal(m_Day, CDate(rows.Rows(0)("Date")).Date)
        Assert.Equal(CInt(TOperType.Sale), CInt(rows.Rows(1)("OperType")))
        ' The stock of the location is what it was.
        Assert.Equal(5.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty * Sign) FROM operations WHERE ObjectID = ?", m_ObjectID)))
        Assert.Equal(5.0, CDbl(m_Database.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = ? AND GoodID = ?", m_ObjectID, m_GoodID)))
    End Sub

    <Fact>
    Public Sub DeletedPeriod_WithLots_KeepsTheStockOfRowsThatMeetInOneLot()
        ' With lots, a delivery of 10 without a purchase price and one of 4 at price 0 fall on the same lot (price 0).
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name) VALUES (?, ?)", "O-" & m_Key, "Depot " & m_Key)
        m_ObjectID = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O-" & m_Key))
        m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, PriceIn, PriceOut2, TaxGroup) VALUES (?, ?, ?, ?, ?)", "T-" & m_Key, "Tiles", 5, 8, 1)
        m_GoodID = CInt(m_Database.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", "T-" & m_Key))
        For Each delivery As Object() In {New Object() {10, DBNull.Value}, New Object() {4, 0}}
            m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, CurrencyID, Lot, LotID, [Date], UserID, UserRealTime) " &
                                       "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                       CInt(TOperType.Delivery), m_Key + CInt(delivery(0)), m_GoodID, 1, m_ObjectID, 1, delivery(0), 1, delivery(1), 8, 1, " ", 1, m_Day.AddDays(-5), 1, m_Day.AddDays(-5))
        Next
        Dim config As New Configuration() With {.ActiveUserID = 1, .Country = TCountry.Bulgaria, .Lot = True}

        Operations.DBLayer.Operations_DBL.DeletePeriod(New System.ComponentModel.BackgroundWorker() With {.WorkerReportsProgress = True}, m_Database, config, m_Day, True, False)

        ' The 14 of the location stand as a revision of the day.
        Assert.Equal(14.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty * Sign) FROM operations WHERE ObjectID = ?", m_ObjectID)))
    End Sub

End Class

''' <summary>The exchange windows as the program starts them.</summary>
Friend Module ExchangeWindows

    ''' <summary>
    ''' The program's culture (Program sets it at start: the windows write dates and numbers with it), the user
    ''' rights over the database and the main window's status delegates; the culture the thread had.
    ''' </summary>
    Public Function Begin(ByVal db As Database) As Globalization.CultureInfo
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
        Security.UserSecurity.Security.Database = db
        Common.Delegates.SetMDIStatus = Sub(text As String)
                                        End Sub
        Common.Delegates.SetMDIPercent = Sub(percent As Integer)
                                         End Sub
        Return culture
    End Function

End Module

''' <summary>
''' The second warehouse of the import test: the database TELBEBEX_DB2_NAME (telbebex2) on the server of the first,
''' made and given the schema (010_TelbebexCommon/src/Data/warehouse.sql, which can be run again) when needed.
''' </summary>
Friend Module SecondDatabase

    Public Function Open() As Database
        Dim host As String = TestData.Setting("TELBEBEX_DB_HOST", "127.0.0.1")
        Dim user As String = TestData.Setting("TELBEBEX_DB_USER", "telbebex")
        Dim password As String = TestData.Setting("TELBEBEX_DB_PASSWORD", "telbebex")
        Dim name As String = TestData.Setting("TELBEBEX_DB2_NAME", "telbebex2")
        Using connection As New MySqlConnector.MySqlConnection(String.Format("Server={0};User ID={1};Password={2}", host, user, password))
            connection.Open()
            Using command As New MySqlConnector.MySqlCommand("CREATE DATABASE IF NOT EXISTS `" & name & "` CHARACTER SET utf8mb4", connection)
                command.ExecuteNonQuery()
            End Using
            connection.ChangeDatabase(name)
            Using command As New MySqlConnector.MySqlCommand(File.ReadAllText(Schema()), connection)
                command.ExecuteNonQuery()
            End Using
        End Using
        Return New Database(host, user, password, name, Database.DatabaseTypes.MySQL)
    End Function

    ''' <summary>The schema of the repository this test file stands in (its folder is known when it is compiled).</summary>
    Private Function Schema(<Runtime.CompilerServices.CallerFilePath> Optional ByVal sourceFile As String = "") As String
        Dim folder As DirectoryInfo = New FileInfo(sourceFile).Directory
        While folder IsNot Nothing
            Dim file As String = Path.Combine(folder.FullName, "010_TelbebexCommon", "src", "Data", "warehouse.sql")
            If IO.File.Exists(file) Then Return file
            folder = folder.Parent
        End While
        Throw New FileNotFoundException("warehouse.sql")
    End Function

End Module
