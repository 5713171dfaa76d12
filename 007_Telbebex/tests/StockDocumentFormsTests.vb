Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports Xunit

''' <summary>
''' The stock document windows as the main window opens them from its Documents menu, filled and saved as the user
''' does it (header fields, a good's name and its quantity typed in the grid, F9), behind the security key check.
''' </summary>
Public Class StockDocumentFormsTests
    Implements IDisposable

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>The key in letters (a for 0 ... j for 9), for names that the goods search does not take for codes.</summary>
    Private ReadOnly m_Letters As String = String.Concat(CStr(m_Key).Select(Function(c) ChrW(AscW(c) + 49)))
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_LocationID As Integer
    Private ReadOnly m_PartnerID As Integer
    Private ReadOnly m_Goods As New List(Of Integer)
    Private ReadOnly m_Main As MainForm
    Private ReadOnly m_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
        m_UserID = TestData.AddUser(m_Database, m_Key)
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "O" & m_Key, "Shop" & m_Key, "Shop" & m_Key)
        m_LocationID = CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM objects WHERE Code = ?", "O" & m_Key))
        m_Database.ExecuteNonQuery("INSERT INTO partners (Code, Company, Company2) VALUES (?, ?, ?)", "P" & m_Key, "Client" & m_Key, "Client" & m_Key)
        m_PartnerID = CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM partners WHERE Code = ?", "P" & m_Key))
        For Each good As Object() In {New Object() {"A", "Apple", 1.0, 1.5}, New Object() {"B", "Pear", 2.0, 3.0}}
            m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, Measure1, PriceIn, PriceOut2, TaxGroup) VALUES (?, ?, ?, ?, ?, ?, ?)",
                                       good(0) & CStr(m_Key), good(1) & m_Letters, good(1) & m_Letters, "pcs", good(2), good(3), 1)
            m_Goods.Add(CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM goods WHERE Code = ?", good(0) & CStr(m_Key))))
            m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", m_LocationID, m_Goods.Last(), 10, good(2))
        Next
        m_Main = TestData.OpenMainWindow(m_UserID)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using Answer("Yes")
            m_Main.Dispose()
        End Using
        For Each document As DataRow In m_Database.ExecuteDataset("SELECT DISTINCT OperType, Acct FROM operations WHERE ObjectID = ? OR PartnerID = ?", m_LocationID, m_PartnerID).Tables(0).Rows
            m_Database.ExecuteNonQuery("DELETE FROM payments WHERE OperType = ? AND Acct = ?", document("OperType"), document("Acct"))
            ' The numbers the documents took (write-off, consignment, its return, delivery, input control, warranty card, sale,
            ' order, advanced purchase).
            For Each prefix As String In {"WO", "CG", "CR", "D", "IC", "G", "S", "OR", "AD"}
                m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", prefix & CStr(document("Acct")))
            Next
        Next
        m_Database.ExecuteNonQuery("DELETE FROM operations WHERE ObjectID = ? OR PartnerID = ?", m_LocationID, m_PartnerID)
        m_Database.ExecuteNonQuery("DELETE FROM pricerules WHERE Name = ?", "Rule " & m_Key)
        ' The goods and those of their names that the RS.GE download added.
        m_Database.ExecuteNonQuery("DELETE FROM store WHERE GoodID IN (SELECT ID FROM goods WHERE Name IN (?, ?) OR ID IN (?, ?))", "Apple" & m_Letters, "Pear" & m_Letters, m_Goods(0), m_Goods(1))
        m_Database.ExecuteNonQuery("DELETE FROM goods WHERE Name IN (?, ?) OR ID IN (?, ?)", "Apple" & m_Letters, "Pear" & m_Letters, m_Goods(0), m_Goods(1))
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE ID = ?", m_LocationID)
        m_Database.ExecuteNonQuery("DELETE FROM partners WHERE ID = ?", m_PartnerID)
        m_Database.ExecuteNonQuery("DELETE FROM users WHERE ID = ?", m_UserID)
        m_Database.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
    End Sub

    ''' <summary>Opens the document of the Documents menu entry; its window.</summary>
    Private Function Open(Of T As OperationsForm)(ByVal caption As String) As T
        Dim documents As ToolStripMenuItem = m_Main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents")
        documents.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = caption).PerformClick()
        Application.DoEvents()
        Return Assert.Single(m_Main.MdiChildren.OfType(Of T)())
    End Function

    ''' <summary>A key pressed in the control, as the control raises it.</summary>
    Private Shared Sub Press(ByVal control As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {New KeyEventArgs(key)})
        Application.DoEvents()
    End Sub

    ''' <summary>Types text into the cell of the column in the current row of the grid and presses Enter (or the key given).</summary>
    Private Shared Sub Type(ByVal grid As MIDataGridView, ByVal column As String, ByVal text As String, Optional ByVal key As Keys = Keys.Enter)
        grid.CurrentCell = grid.CurrentRow.Cells(column)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.ProcessDgvDialogKey(key)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Fills the header and two lines (apple 1, pear 2) as the user types them: the location and operator, then the
    ''' partner and Enter, which loads the goods of the location and moves on to the grid.
    ''' </summary>
    Private Sub Fill(ByVal form As OperationsForm, Optional ByVal lines As Boolean = True)
        For Each field As String() In {New String() {"tbPartner", "Client" & m_Key}, New String() {"tbObject", "Shop" & m_Key}, New String() {"tbOperator", "Cashier " & m_Key}}
            Dim box As TextBox = DocumentsTestData.Find(Of TextBox)(form, field(0))
            box.Select()
            box.Text = field(1)
            Press(box, Keys.Enter)
        Next
        Dim grid As MIDataGridView = DocumentsTestData.Find(Of MIDataGridView)(form, "dgView")
        Assert.False(grid.ReadOnly, "The header was not taken. Messages: " & String.Join(" | ", m_Messages))
        For Each line As Object() In If(lines, {New Object() {m_Goods(0), 1.0}, New Object() {m_Goods(1), 2.0}}, {})
            form.Operation.AddOperationRow(New OperationData With {.GoodID = CInt(line(0)), .Name = "Good", .Measure = "pcs", .Quantity = CDbl(line(1)), .StoreQuantity = 10, .PriceIn = 1, .PriceOut = 2, .VATValue = 0.2})
        Next
    End Sub

    ''' <summary>Answers every question the program asks with the button of that text, keeping the question; OKs a payment.</summary>
    Private Function Answer(ByVal button As String) As Timer
        Dim timer As Timer = DocumentsTestData.Answer(button, m_Messages)
        AddHandler timer.Tick,
            Sub(sender As Object, e As EventArgs)
                ' A sale's payment is taken as the window offers it.
                Application.OpenForms.OfType(Of PaymentsEditForm)().Where(Function(f) f.Visible).ToList().ForEach(Sub(f) DocumentsTestData.Find(Of Button)(f, "btnOK").PerformClick())
            End Sub
        Return timer
    End Function

    ''' <summary>F9 pressed while the quantity of the last line is being edited, where the user is (the print question is closed).</summary>
    Private Sub SaveWithF9(ByVal form As OperationsForm)
        Dim grid As MIDataGridView = DocumentsTestData.Find(Of MIDataGridView)(form, "dgView")
        grid.Select()
        grid.CurrentCell = grid.Rows(grid.Rows.Count - 1).Cells("Quantity")
        grid.BeginEdit(True)
        Assert.True(grid.IsCurrentCellInEditMode)
        Using Answer("No")
            Dim args As Object() = {New Message(), Keys.F9}
            Assert.True(CBool(GetType(OperationsForm).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, args)))
        End Using
    End Sub

    <Fact>
    Public Sub WriteOff_Saved_ClosesAndTheProgramStays()
        Dim form As WriteOffForm = Open(Of WriteOffForm)("Write-off")
        Using Answer("Yes")
            form.Close()
        End Using
        Assert.True(form.IsDisposed)
        form = Open(Of WriteOffForm)("Write-off")
        Fill(form)
        SaveWithF9(form)
        Assert.True(8.0 = CDbl(m_Database.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = ? AND GoodID = ?", m_LocationID, m_Goods(1))), String.Join(" | ", m_Messages))
        Using Answer("Yes")
            form.Close()
        End Using
        Assert.True(form.IsDisposed)
    End Sub

    ''' <summary>The stock of the good in the location.</summary>
    Private Function StoreQtty(ByVal goodID As Integer) As Double
        Return CDbl(m_Database.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = ? AND GoodID = ?", m_LocationID, goodID))
    End Function

    ''' <summary>Goes to the last open consignment with the window's navigation (Last), as the user does; the window's document.</summary>
    Private Function LastConsignment(Of T As ConsignationBase)(ByVal form As OperationsForm) As T
        Dim last As Button = DocumentsTestData.Find(Of Button)(form, "btnDocLast")
        Assert.True(last.Visible)
        last.PerformClick()
        Application.DoEvents()
        Return CType(form.Operation, T)
    End Function

    <Fact>
    Public Sub ConsignationSale_AndReturn_LoadTheConsignmentWithTheNavigation()
        ' A consignment of 3 apples and 2 pears to the partner, as the Consignment window saves it.
        Dim consign As New Consign(m_Main.DatabaseApplication, m_Main.DatabaseReplication, m_Main.Config, False) With
            {.PartnerID = m_PartnerID, .ObjectID = m_LocationID, .OperatorID = m_UserID, .DocDate = Date.Today}
        For Each line As Object() In {New Object() {m_Goods(0), 3.0}, New Object() {m_Goods(1), 2.0}}
            consign.AddOperationRow(New OperationData With {.GoodID = CInt(line(0)), .Name = "Good", .Measure = "pcs", .Quantity = CDbl(line(1)), .StoreQuantity = 10, .PriceIn = 1, .PriceOut = 1.5, .VATValue = 0.2})
        Next
        Assert.True(consign.Validate())
        Assert.True(consign.Save())

        ' The sale window loads the consignment with its partner and lines, for the quantities sold.
        Dim saleForm As ConsignationSaleForm = Open(Of ConsignationSaleForm)("Consignation sale")
        Dim sale As ConsignationSale = LastConsignment(Of ConsignationSale)(saleForm)
        Assert.Equal(consign.DocNumber, sale.ConsignationDocNumber)
        Assert.Equal(m_PartnerID, sale.PartnerID)
        Assert.Equal("Client" & m_Key, DocumentsTestData.Find(Of TextBox)(saleForm, "tbPartner").Text)
        Assert.Equal(2, sale.OperationTable.Rows.Count)
        ' The quantities sold can be typed.
        Assert.False(DocumentsTestData.Find(Of MIDataGridView)(saleForm, "dgView").ReadOnly)
        Using Answer("Yes")
            saleForm.Close()
        End Using

        ' The return window loads it too: 1 apple and 2 pears come back, saved with F9.
        Dim returnForm As ConsignationReturnForm = Open(Of ConsignationReturnForm)("Consignation return")
        Dim giveBack As ConsignationReturn = LastConsignment(Of ConsignationReturn)(returnForm)
        Assert.Equal(consign.DocNumber, giveBack.ConsignationDocNumber)
        Assert.Equal(m_PartnerID, giveBack.PartnerID)
        giveBack.OperationTable.Rows(0)("Quantity") = 1
        giveBack.OperationTable.Rows(1)("Quantity") = 2
        SaveWithF9(returnForm)
        Assert.True(8.0 = StoreQtty(m_Goods(0)), String.Join(" | ", m_Messages))
        Assert.Equal(10.0, StoreQtty(m_Goods(1)), 6)
        Using Answer("Yes")
            returnForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub InboundControl_OfASavedDelivery_OpensWithItsLines_AndSavesThem()
        ' A delivery of 4 apples and 6 pears with inbound control asked for, saved as the delivery window saves it.
        Dim delivery As New Delivery(m_Main.DatabaseApplication, m_Main.DatabaseReplication, m_Main.Config) With
            {.PartnerID = m_PartnerID, .ObjectID = m_LocationID, .OperatorID = m_UserID, .DocDate = Date.Today, .InboundControl = True}
        For Each line As Object() In {New Object() {m_Goods(0), 4.0}, New Object() {m_Goods(1), 6.0}}
            delivery.AddOperationRow(New OperationData With {.GoodID = CInt(line(0)), .Name = "Good", .Measure = "pcs", .Quantity = CDbl(line(1)), .PriceIn = 1, .VATValue = 0.2})
        Next
        Assert.True(delivery.Validate())
        delivery.InitPayment(True, delivery.GetSupposedNextAcct())
        Assert.True(delivery.Save())

        ' After the save the delivery window asks the main window for the input control of the delivery.
        Using Answer("No")
            delivery.OpenInboundControl()
            Application.DoEvents()
        End Using
        Dim form As InputControlForm = Assert.Single(m_Main.MdiChildren.OfType(Of InputControlForm)())
        Assert.True(form.Visible, String.Join(" | ", m_Messages))
        Assert.Equal(New Integer() {m_Goods(0), m_Goods(1)}, form.Operation.OperationTable.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("GoodID"))).Where(Function(id) id > 0).ToArray())

        SaveWithF9(form)
        Dim saved As DataTable = m_Database.ExecuteDataset("SELECT GoodID, Qtty FROM operations WHERE OperType = ? AND ObjectID = ? ORDER BY GoodID", CInt(TOperType.InputControl), m_LocationID).Tables(0)
        Assert.True(2 = saved.Rows.Count, String.Join(" | ", m_Messages))
        Assert.Equal(4.0, CDbl(saved.Rows(0)("Qtty")), 6)
        Assert.Equal(6.0, CDbl(saved.Rows(1)("Qtty")), 6)
        ' The cleared window takes the next document: a key pressed in its grid finds the grid's current row.
        Press(DocumentsTestData.Find(Of MIDataGridView)(form, "dgView"), Keys.Down)
        Using Answer("Yes")
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Warranty_OfTwoGoodsTyped_IsSavedWithItsPeriod()
        ' Each line as the user fills it: the code (Enter picks the good in the goods list), then quantity, serial
        ' number and period; Enter after line 1 starts line 2.
        Dim form As WarrantyForm = Open(Of WarrantyForm)("Warranty")
        Fill(form, False)
        Dim grid As MIDataGridView = DocumentsTestData.Find(Of MIDataGridView)(form, "dgView")
        Using pick As New Timer() With {.Interval = 50, .Enabled = True}
            AddHandler pick.Tick, Sub() Application.OpenForms.OfType(Of Nomenclatures.GoodsForm)().ToList().ForEach(Sub(f) DocumentsTestData.Find(Of Button)(f, "btnOK").PerformClick())
            For Each good As String In {"A", "B"}
                Type(grid, "Name", good & m_Key)
                Type(grid, "Quantity", "1", Keys.Tab)
                Type(grid, "SerialNo", "SN" & good, Keys.Tab)
                Type(grid, "Period", "24 months", If(good = "A", Keys.Enter, Keys.Tab))
            Next
        End Using
        SaveWithF9(form)
        Assert.Equal(New Object() {"24 months", "24 months"}, m_Database.ExecuteDataset("SELECT Note FROM operations WHERE OperType = ? AND ObjectID = ? ORDER BY GoodID", CInt(TOperType.WarrantyCard), m_LocationID).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r(0)).ToArray())
    End Sub

    <Fact>
    Public Sub Sale_CtrlFInAQuantity_TakesTheScaleWeight()
        ' Ctrl+F in the quantity of line 2 being typed: the weight on the scale (its stand-in) becomes the quantity.
        Environment.SetEnvironmentVariable("TELBEBEX_SCALE_WEIGHT", "1.234")
        Dim form As SaleForm = Open(Of SaleForm)("Sale")
        Fill(form)
        Dim grid As MIDataGridView = DocumentsTestData.Find(Of MIDataGridView)(form, "dgView")
        grid.CurrentCell = grid.Rows(1).Cells("Quantity")
        Type(grid, "Quantity", "3", Keys.Control Or Keys.F)
        Assert.Equal(1.234, CDbl(form.Operation.OperationTable.Rows(1)("Quantity")), 3)
    End Sub

    <Fact>
    Public Sub Sale_WhosePriceRuleCreatesAnOrder_OpensTheOrderWithTheRulesGood_AndItSaves()
        ' With price rules on (configkey33), a rule on the apple sold makes an order of 5 pears at their own price (priceout,
        ' the good's PriceOut2) and 2 apples at 4 (createglobaloperation).
        m_Database.ExecuteNonQuery("INSERT INTO pricerules (Name, Formula, Enabled, Priority) VALUES (?, ?, ?, ?)", "Rule " & m_Key,
                                   String.Format("IF (good={0}) THEN createglobaloperation {1};{2};5;priceout|{1};{0};2;4", m_Goods(0), CInt(TOperType.Order), m_Goods(1)), -1, 1)
        m_Main.Config.PriceRulesActive = True
        Dim sale As SaleForm = Open(Of SaleForm)("Sale")
        Fill(sale)
        SaveWithF9(sale)
        Assert.True(9.0 = StoreQtty(m_Goods(0)), String.Join(" | ", m_Messages))
        ' The main window opened the order with the rule's goods, to be saved.
        Dim order As OrderForm = Assert.Single(m_Main.MdiChildren.OfType(Of OrderForm)())
        Assert.Equal(New Integer() {m_Goods(1), m_Goods(0)}, order.Operation.OperationTable.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("GoodID"))).Where(Function(id) id > 0).ToArray())
        SaveWithF9(order)
        Dim saved As DataTable = m_Database.ExecuteDataset("SELECT Qtty, PriceOut FROM operations WHERE OperType = ? AND ObjectID = ? ORDER BY GoodID DESC", CInt(TOperType.Order), m_LocationID).Tables(0)
        Assert.True(2 = saved.Rows.Count, String.Join(" | ", m_Messages))
        Assert.Equal({5.0, 3.0, 2.0, 4.0}, {CDbl(saved.Rows(0)("Qtty")), CDbl(saved.Rows(0)("PriceOut")), CDbl(saved.Rows(1)("Qtty")), CDbl(saved.Rows(1)("PriceOut"))})
    End Sub

    <Fact>
    Public Sub SaleUploadedToRSGE_IsDownloadedAsAnAdvancedPurchaseThatAddsItsGoods_AndItSaves()
        ' Goods made in the Goods screen (no second name, no barcode), sold in Georgia to the partner, the buyer (its TIN).
        m_Database.ExecuteNonQuery("UPDATE goods SET Name2 = '' WHERE ID IN (?, ?)", m_Goods(0), m_Goods(1))
        m_Database.ExecuteNonQuery("UPDATE partners SET Bulstat = ? WHERE ID = ?", "204378869", m_PartnerID)
        m_Main.Config.Country = TCountry.Georgia
        Using services As New ExchangeServicesFixture()
            ' The sale with Options > Data exchange RS.GE: saved, it opens the RS.GE window, where the seller uploads it.
            Dim sale As SaleForm = Open(Of SaleForm)("Sale")
            Dim options As ContextMenu = CType(GetType(OperationsForm).GetProperty("mnuOptionsContext", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(sale), ContextMenu)
            options.MenuItems("RSGE").PerformClick()
            Fill(sale)
            Using upload As New Timer() With {.Interval = 50, .Enabled = True}
                AddHandler upload.Tick, Sub()
                                            Dim exchange As ServiceRSGE.DataExchangeRSGEForm = Application.OpenForms.OfType(Of ServiceRSGE.DataExchangeRSGEForm)().FirstOrDefault(Function(f) f.Visible)
                                            If exchange IsNot Nothing Then upload.Stop() : UploadSale(exchange)
                                        End Sub
                SaveWithF9(sale)
            End Using
            Assert.False(m_Messages.Any(Function(message) message.Contains("Exception")), String.Join(" | ", m_Messages))
            ' The buyer's side (this database, where the partner is the seller and the seller's goods have other names):
            ' the download page takes the waybill in, adding its goods (Yes), to the purchase saved.
            m_Database.ExecuteNonQuery("UPDATE partners SET Bulstat = ? WHERE ID = ?", "206322102", m_PartnerID)
            m_Database.ExecuteNonQuery("UPDATE goods SET Name = Code WHERE ID IN (?, ?)", m_Goods(0), m_Goods(1))
            Dim goods As Integer() = DownloadPurchase()
            Assert.Equal({"Apple" & m_Letters, "Pear" & m_Letters}, goods.Select(Function(id) CStr(m_Database.ExecuteScalar("SELECT Name FROM goods WHERE ID = ? AND ID NOT IN (?, ?)", id, m_Goods(0), m_Goods(1)))))
            Assert.True(2.0 = CDbl(m_Database.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = 1 AND GoodID = ?", goods(1))), String.Join(" | ", m_Messages))
            ' Taken in again, its goods (no barcodes) are those added, found by name: no question, no good added.
            Dim count As Object = m_Database.ExecuteScalar("SELECT COUNT(*) FROM goods")
            m_Messages.Clear()
            Assert.Equal(goods, DownloadPurchase())
            Assert.Equal(count, m_Database.ExecuteScalar("SELECT COUNT(*) FROM goods"))
            Assert.DoesNotContain(m_Messages, Function(message) message.Contains(Telbebex.Resources.Dictionary.GetResource("strAddNewGoodsQuestion")))
            IO.File.Delete("ServiceUserRSGE.xml")
        End Using
    End Sub

    <Fact>
    Public Sub RSGEServiceUser_IsKeptWithItsPasswordEncrypted_AndReadBack()
        ' The service user that the RS.GE settings keep between runs, in ServiceUserRSGE.xml of the working folder.
        Dim type As Type = GetType(MainForm).Assembly.GetType("Telbebex.SerializableUser")
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim user As Object = Activator.CreateInstance(type, True)
        type.GetProperty("Password", flags).SetValue(user, "s-pass")
        type.GetMethod("Serialize", flags).Invoke(user, Nothing)
        Try
            Assert.DoesNotContain("s-pass", IO.File.ReadAllText("ServiceUserRSGE.xml"))
            Assert.Equal("s-pass", type.GetProperty("Password", flags).GetValue(Activator.CreateInstance(type, True)))
        Finally
            IO.File.Delete("ServiceUserRSGE.xml")
        End Try
    End Sub

    <Fact>
    Public Sub RSGEUploadParticipants_OfASaleToAPartnerWithoutTIN_AreReadAsEmpty()
        m_Database.ExecuteNonQuery("UPDATE partners SET Bulstat = NULL WHERE ID = ?", m_PartnerID)
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceOut, [Date], UserID) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   CInt(TOperType.Sale), m_Key, m_Goods(0), m_PartnerID, m_LocationID, m_UserID, 1, -1, 1.5, Today, m_UserID)
        Dim helper As Type = GetType(MainForm).Assembly.GetType("Telbebex.Operations.ServiceRSGE.Helpers.DatabaseHelper")
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        helper.GetMethod("Initialize", flags).Invoke(Nothing, {m_Database})
        Dim participants As Tuple(Of String, String) = CType(helper.GetMethod("LoadOperationParticipant", flags).Invoke(Nothing, {m_Key}), Tuple(Of String, String))
        Assert.Equal(String.Empty, participants.Item1)
    End Sub

    <Fact>
    Public Sub RSGEVATGroup_OfAGoodWithABackslashInItsName_IsItsGroup()
        m_Database.ExecuteNonQuery("UPDATE goods SET Name = ?, TaxGroup = 2 WHERE ID = ?", "Pipe 1\2 " & m_Letters, m_Goods(0))
        Dim helper As Type = GetType(MainForm).Assembly.GetType("Telbebex.Operations.ServiceRSGE.Helpers.DatabaseHelper")
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        helper.GetMethod("Initialize", flags).Invoke(Nothing, {m_Database})
        Assert.Equal(2, CInt(helper.GetMethod("GetGoodVatGroup", flags).Invoke(Nothing, {"Pipe 1\2 " & m_Letters})))
    End Sub

    ''' <summary>
    ''' The buyer's download in the RS.GE window (questions answered Yes): the main window opens the advanced purchase
    ''' from the seller with both goods, saved and closed. Its goods.
    ''' </summary>
    Private Function DownloadPurchase() As Integer()
        Using answers As Timer = Answer("Yes"), exchange As New ServiceRSGE.DataExchangeRSGEForm(m_Main.DatabaseApplication)
            exchange.Show()
            SignIn(exchange, "buyer:204378869", "b-pass")
            DocumentsTestData.WaitUntil(Function() DocumentsTestData.Find(Of DataGridView)(exchange, "dgvWaybills").Rows.Count = 1)
            DocumentsTestData.Find(Of Button)(exchange, "btnDownload").PerformClick()
        End Using
        Dim purchase As AdvancedPurchaseForm = Assert.Single(m_Main.MdiChildren.OfType(Of AdvancedPurchaseForm)())
        Assert.Equal(m_PartnerID, purchase.Operation.PartnerID)
        Dim goods As Integer() = purchase.Operation.OperationTable.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("GoodID"))).Where(Function(id) id > 0).ToArray()
        Assert.True(2 = goods.Length, String.Join(" | ", m_Messages))
        SaveWithF9(purchase)
        purchase.Close()
        Return goods
    End Function

    ''' <summary>Signs in on the RS.GE window's settings page and goes back to the page shown before.</summary>
    Private Shared Sub SignIn(ByVal exchange As Form, ByVal user As String, ByVal password As String)
        DocumentsTestData.Find(Of Button)(exchange, "btnSettings").PerformClick()
        DocumentsTestData.Find(Of TextBox)(exchange, "tbUserName").Text = user
        DocumentsTestData.Find(Of MaskedTextBox)(exchange, "tbPassword").Text = password
        DocumentsTestData.Find(Of Button)(exchange, "btnInitialize").PerformClick()
        DocumentsTestData.Find(Of Button)(exchange, "btnSettings").PerformClick()
    End Sub

    ''' <summary>
    ''' The seller's upload in the RS.GE window: signed in, on the upload page the user looks at the sale's goods
    ''' (double-click), goes back to the sales (Escape), picks the sale (click) and uploads it as a transport waybill.
    ''' </summary>
    Private Sub UploadSale(ByVal exchange As ServiceRSGE.DataExchangeRSGEForm)
        Try
            SignIn(exchange, "seller:206322102", "s-pass")
            DocumentsTestData.Find(Of Button)(exchange, "btnSwitch").PerformClick()
            Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(exchange, "dataGridView")
            Dim acct As Integer = CInt(m_Database.ExecuteScalar("SELECT MAX(Acct) FROM operations WHERE OperType = ? AND ObjectID = ?", CInt(TOperType.Sale), m_LocationID))
            Dim row As Integer = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CInt(r.Cells("WaybillNumber").Value) = acct).Index
            Dim raise As Action(Of String) = Sub(handler) GetType(DataGridView).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(1, row)})
            raise("OnCellClick")
            raise("OnCellDoubleClick")
            Press(grid, Keys.Escape)
            raise("OnCellClick")
            DocumentsTestData.Find(Of ComboBox)(exchange, "cmbType").SelectedIndex = 1
            DocumentsTestData.Find(Of Button)(exchange, "btnUpload").PerformClick()
            Dim status As Control = DocumentsTestData.Find(Of Panel)(exchange, "pnlStatus").Controls("lblStatus")
            DocumentsTestData.WaitUntil(Function() status.Text.StartsWith(Telbebex.Resources.Dictionary.GetResource("strSuccessfullyUploaded")))
        Catch ex As Exception
            m_Messages.Add(ex.ToString())
        End Try
        exchange.Close()
    End Sub

End Class
