Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports Xunit

''' <summary>
''' The touch-screen POS (TouchScreenNewForm) as a cashier works it, an MDI child of a window that
''' answers the main window's delegates, and the refund receipt that the operation forms print. The
''' fiscal printer of the device manager back end and the scale are the stand-ins of
''' stubs/HardwareWrapper (journal in TELBEBEX_DEVICES_DIR, weight TELBEBEX_SCALE_WEIGHT); the smart
''' printer is the stand-in of stubs/SmartPrinter.
''' </summary>
Public Class TouchScreenTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own temporary
    ''' folder. That folder receives the device journal, through TELBEBEX_DEVICES_DIR, and the
    ''' serialized state. Dispose deletes it recursively at the end.
    ''' </summary>
    Private ReadOnly m_Folder As String = TestData.NewFolder()
    ''' <summary>
    ''' Suffix for the codes and names of the rows this class writes: user "U" &amp; key, shop "O"
    ''' &amp; key, goods "G1-"/"G2-" &amp; key, group "Deli " &amp; key and VAT group "VAT " &amp;
    ''' key. Dispose finds each row again by these.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' Opening the database through TestData also empties the licence's block data first. The
    ''' connection is disposed last in Dispose, after every delete that needs it.
    ''' </summary>
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_UserID As Integer
    ''' <summary>
    ''' The shop that the POS books every sale against. Dispose finds the saved documents, payments
    ''' and stock through this ID, because the POS picks the document numbers itself.
    ''' </summary>
    Private ReadOnly m_ObjectID As Integer
    ''' <summary>
    ''' The MDI parent that the POS forms open in. Its title receives whatever the code passes to
    ''' SetMDIObject.
    ''' </summary>
    Private ReadOnly m_Host As New Form With {.IsMdiContainer = True, .Size = New Drawing.Size(1280, 1024)}
    ''' <summary>
    ''' Text of each message box the timer closed. The tests assert it is empty, so any message box
    ''' raised during a test fails the test and shows its words.
    ''' </summary>
    Private ReadOnly m_Messages As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, and only while a message loop runs. That
    ''' includes Application.DoEvents and the loop of a dialog shown modally, so it can close a box
    ''' that is blocking the test.
    ''' </summary>
    Private ReadOnly m_MessageCloser As New Timer() With {.Interval = 50}

    Public Sub New()
        ' These variables are process-wide and are read by the device layer. They are set before
        ' any form opens and cleared in Dispose.
        Environment.SetEnvironmentVariable("TELBEBEX_DEVICES_DIR", m_Folder)
        ' The same serial is expected back as the ECRID of the saved fiscal receipt.
        Environment.SetEnvironmentVariable("TELBEBEX_FP_SERIAL", "ST771100")
        ' The weight the scale reports for a weighed good. For cheese at 12.00 this gives 0.750 x
        ' 12.00 = 9.00, and with bread at 1.50 the total is 10.50.
        Environment.SetEnvironmentVariable("TELBEBEX_SCALE_WEIGHT", "0.750")
        ' Files the code serializes land in the test folder, which Dispose deletes.
        Serialization.SerializationFolder = m_Folder
        m_UserID = TestData.AddUser(m_Database, m_Key)
        ' The shop code "O" & key matches the delete in TestData.Remove, so the shop row is
        ' removed there.
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name) VALUES (?, ?)", "O" & m_Key, "Shop " & m_Key)
        ' The new row's ID is read back by its code, as the largest matching ID.
        m_ObjectID = CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM objects WHERE Code = ?", "O" & m_Key))
        ' The UserSecurity singleton is pointed at this database, with the test user as the active
        ' user.
        Security.UserSecurity.Security.Database = m_Database
        Security.UserSecurity.Security.ActiveUserID = m_UserID

        ' Delegates the main window normally answers. They are no-ops here, except SetMDIObject,
        ' which writes to the host's title.
        Delegates.SetMDIStatus = Sub(text As String)
                                 End Sub
        Delegates.SetMDIPercent = Sub(percent As Double)
                                  End Sub
        Delegates.SetMDIObject = Sub(name As String) m_Host.Text = name
        Delegates.ShowTouchScreen = Sub(show As Boolean)
                                    End Sub
        Delegates.ToolBarVisibility = Sub()
                                      End Sub
        ' The MDI container is shown before any child is given to it and before the timer starts.
        m_Host.Show()
        ' A message box is read and closed, as the cashier would.
        AddHandler m_MessageCloser.Tick,
            Sub(sender As Object, e As EventArgs)
                ' ToList takes a snapshot because Close changes Application.OpenForms, and
                ' changing a collection while enumerating it throws. Only visible boxes are read.
                For Each box As MessageForm In Application.OpenForms.OfType(Of MessageForm)().Where(Function(f) f.Visible).ToList()
                    ' Joins the Text of the box's direct child controls only, because Controls is
                    ' not searched recursively.
                    m_Messages.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                    box.Close()
                Next
            End Sub
        m_MessageCloser.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Try/Finally ensures the database cleanup runs even if disposing the forms throws. The
        ' timer is disposed first so it stops ticking while the host and its children go away.
        Try
            m_MessageCloser.Dispose()
            m_Host.Dispose()
        Finally
            ' One row per document (OperType, Acct) saved at the test shop. Payments and receipts
            ' are then deleted through the same pair.
            For Each document As DataRow In m_Database.ExecuteDataset("SELECT DISTINCT OperType, Acct FROM operations WHERE ObjectID = ?", m_ObjectID).Tables(0).Rows
                ' Receipts are matched by OperType and Acct alone, because their query has no
                ' ObjectID.
                m_Database.ExecuteNonQuery("DELETE FROM ecrreceipts WHERE OperType = ? AND Acct = ?", document("OperType"), document("Acct"))
                ' The number the sale took stays taken in nextacct until a later save; it is given back.
                If CInt(document("OperType")) = TOperType.Sale Then m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", "S" & CStr(document("Acct")))
                ' Within each document, payments are deleted before operations.
                For Each table As String In {"payments", "operations"}
                    m_Database.ExecuteNonQuery("DELETE FROM " & table & " WHERE OperType = ? AND Acct = ? AND ObjectID = ?", document("OperType"), document("Acct"), m_ObjectID)
                Next
            Next
            ' The stock rows AddGoods gave the shop.
            m_Database.ExecuteNonQuery("DELETE FROM store WHERE ObjectID = ?", m_ObjectID)
            m_Database.ExecuteNonQuery("DELETE FROM goods WHERE Code IN (?, ?)", "G1-" & m_Key, "G2-" & m_Key)
            m_Database.ExecuteNonQuery("DELETE FROM goodsgroups WHERE Name = ?", "Deli " & m_Key)
            ' Remove deletes the VAT group ("VAT " & key), the shop ("O" & key) and the user ("U"
            ' & key), among others.
            TestData.Remove(m_Database, m_Key)
            m_Database.Dispose()
            ' Environment variables live for the whole process, so they are cleared to keep them
            ' from reaching later tests.
            For Each name As String In {"TELBEBEX_DEVICES_DIR", "TELBEBEX_FP_SERIAL", "TELBEBEX_SCALE_WEIGHT"}
                Environment.SetEnvironmentVariable(name, Nothing)
            Next
            ' True deletes the folder with its contents, including the journal file.
            Directory.Delete(m_Folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' A goods group of its own (a code of three characters, as the POS lists groups) with bread by
    ''' the piece at 1.50 and cheese by the kilogram at 12.00, its barcode marked "w" for the scale;
    ''' 20% VAT, prices with VAT; a hundred of each in the shop.
    ''' </summary>
    Private Sub AddGoods()
        ' VAT group code "B" at 20% is what the journal lines "VAT B 20%" assert.
        m_Database.ExecuteNonQuery("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "B", "VAT " & m_Key, 20)
        Dim vatGroup As Integer = CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM vatgroups WHERE Name = ?", "VAT " & m_Key))
        ' The group code is "Z" plus the key modulo 100 in two digits; for example, key 123456789
        ' gives "Z89". The code can repeat across runs, so the group is looked up by its name,
        ' which carries the whole key.
        m_Database.ExecuteNonQuery("INSERT INTO goodsgroups (Code, Name) VALUES (?, ?)", "Z" & (m_Key Mod 100).ToString("00"), "Deli " & m_Key)
        Dim groupID As Integer = CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM goodsgroups WHERE Name = ?", "Deli " & m_Key))
        ' Each good is: code, name, barcode, measure, price. Measures come from the resource
        ' dictionary so they equal the program's own strings for pieces and kilograms. Only cheese
        ' has a barcode, beginning with "w".
        For Each good As Object() In {New Object() {"G1-" & m_Key, "Bread " & m_Key, "", Resources.Dictionary.GetResource("strMeasureNumber"), 1.5},
                                      New Object() {"G2-" & m_Key, "Cheese " & m_Key, "w" & m_Key, Resources.Dictionary.GetResource("strMeasureKg"), 12.0}}
            ' Name and Name2 get the same name, and PriceOut1 and PriceOut2 the same price, so
            ' whichever of the pair the POS reads, the value is the same.
            m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, Barcode1, Measure1, PriceOut1, PriceOut2, TaxGroup, GroupID) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                       good(0), good(1), good(1), good(2), good(3), good(4), good(4), vatGroup, groupID)
            ' INSERT ... SELECT finds the good just added by its code and gives the shop 100 of
            ' it.
            m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty) SELECT ?, ID, 100 FROM goods WHERE Code = ?", m_ObjectID, good(0))
        Next
    End Sub

    ''' <summary>
    ''' Opens the POS on the shop, with the settings a former session left: the shop, and documents
    ''' saved without printing them (the fiscal receipt is printed all the same).
    ''' </summary>
    Private Function OpenTouchScreen(ByVal config As Configuration) As TouchScreenNewForm
        Dim state As New ElementStatePersistency
        ' FolderIndex is shared static state. The POS settings are written under index "1", and
        ' the previous index is restored afterwards.
        Dim folderIndex As String = ElementStatePersistency.FolderIndex
        ElementStatePersistency.FolderIndex = "1"
        state.WriteState("TouchScreen", "ObjectID", m_ObjectID)
        ' Never means documents are saved without a printing step.
        state.WriteState("TouchScreen", "PrintAction", Configuration.TStandartPrint.Never)
        state.Save("TouchScreenNew_XML.dat")
        ElementStatePersistency.FolderIndex = folderIndex

        ' The same database is passed for both of Sale's database arguments. MdiParent is set
        ' before Show so the form opens inside the host.
        Dim form As New TouchScreenNewForm(New Sale(m_Database, m_Database, config, TOperType.TouchScreenSales)) With {.MdiParent = m_Host}
        form.Show()
        ' Lets the form finish loading and laying out its panels before the test looks for their
        ' buttons.
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' A touch on a button: the POS takes the focus off its buttons, so they can't be selected and
    ''' PerformClick passes them by; the touch clicks them as the mouse does.
    ''' </summary>
    Private Shared Sub Tap(ByVal button As Control)
        ' Control.OnClick is protected, so reflection invokes it. This raises Click whatever
        ' CanSelect says. DoEvents then runs the follow-on messages and lets the timer close any
        ' box.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Searches all nested controls; index 0 throws if none matches and takes the first if
        ' several do.
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>The button of a group or of a good on its panel, by the name of the row it shows.</summary>
    Private Shared Function NomenclatureButton(Of T As ButtonBase)(ByVal form As Form, ByVal panel As String, ByVal name As String) As T
        ' Only visible buttons count, since the panel pages its rows. The row's Name is compared
        ' with surrounding spaces trimmed, and First throws if nothing matches.
        Return Find(Of Control)(form, panel).Controls.OfType(Of T)().First(
            Function(b) b.Visible AndAlso TypeOf b.Tag Is DataRowView AndAlso CStr(DirectCast(b.Tag, DataRowView)("Name")).Trim() = name)
    End Function

    ''' <summary>Types an amount against a payment type (paymenttypes.ID) in the payment grid.</summary>
    Private Shared Sub Pay(ByVal payments As DataGridView, ByVal paymentTypeID As Integer, ByVal amount As Double)
        ' The row is chosen by PaymentTypeID. With the journal asserts, type 1 prints as Cash and
        ' 3 as Card.
        payments.CurrentCell = payments.Rows.Cast(Of DataGridViewRow)().First(Function(r) CInt(r.Cells("PaymentTypeID").Value) = paymentTypeID).Cells("PaidAmount")
        ' True selects the cell's text, so the typed amount replaces it. EndEdit then commits it
        ' through the grid's usual editing path.
        payments.BeginEdit(True)
        payments.EditingControl.Text = amount.ToString()
        payments.EndEdit()
    End Sub

    <Fact>
    Public Sub Sale_OfABreadAndWeighedCheese_PaidPartInCashPartByCard_IsPrintedOnTheConfiguredFiscalPrinter()
        AddGoods()
        ' Prices include VAT, and receipts go to the fiscal printer through the device manager.
        Dim config As New Configuration() With {.ActiveUserID = m_UserID, .Country = TCountry.Bulgaria, .VATPrice = True, .PrintToFP = True,
                                                .FPPrintSource = Configuration.TPrintReceiptSource.PrintToDeviceManager}
        Dim form As TouchScreenNewForm = OpenTouchScreen(config)

        ' The cashier pages down the groups to the shop's group.
        While Not Find(Of Control)(form, "pnlGoodsGroups").Controls.OfType(Of RadioButton)().Any(Function(b) b.Visible AndAlso b.Text.Trim() = "Deli " & m_Key)
            ' Pages down until the test's group button is visible on the groups panel.
            Tap(Find(Of Button)(form, "btnGroupsPageDown"))
        End While
        NomenclatureButton(Of RadioButton)(form, "pnlGoodsGroups", "Deli " & m_Key).PerformClick()
        ' One bread at 1.50; the cheese that follows is weighed by the scale at 0.750.
        NomenclatureButton(Of Button)(form, "pnlGoods", "Bread " & m_Key).PerformClick()
        NomenclatureButton(Of Button)(form, "pnlGoods", "Cheese " & m_Key).PerformClick()
        ' Combined payment lets one sale be split across payment types in the grid.
        Find(Of Button)(form, "btnPaymentCombined").PerformClick()
        ' The payment grid takes the place of the sale's lines.
        Dim payments As DataGridView = Find(Of DataGridView)(form, "dgView")
        ' 5.00 cash plus 5.50 card equals the 10.50 total exactly.
        Pay(payments, 1, 5.0)
        Pay(payments, 3, 5.5)
        Tap(Find(Of Button)(form, "btnOKOperation"))

        ' No message box appeared during the sale.
        Assert.Empty(m_Messages)
        Dim journal As String = File.ReadAllText(Path.Combine(m_Folder, "fiscal-printer.txt"))
        ' Number 1, because each test writes its journal into a fresh folder.
        Assert.Contains("RECEIPT No 1 | ", journal)
        Assert.Contains("TYPE Fiscal", journal)
        Assert.Contains("ITEM Bread " & m_Key & " | 1.000 x 1.50 = 1.50 | VAT B 20%", journal)
        Assert.Contains("ITEM Cheese " & m_Key & " | 0.750 x 12.00 = 9.00 | VAT B 20%", journal)
        Assert.Contains("TOTAL 10.50", journal)
        Assert.Contains("PAID Cash 5.00", journal)
        Assert.Contains("PAID Card 5.50", journal)

        ' The sale is saved with its lines, its receipt and its two payments.
        Dim acct As Integer = CInt(m_Database.ExecuteScalar("SELECT MAX(Acct) FROM operations WHERE OperType = ? AND ObjectID = ?", CInt(TOperType.Sale), m_ObjectID))
        ' Ordered by quantity, descending: the bread's 1 piece, then the cheese's 0.75 kg.
        Assert.Equal({1.0, 0.75}, m_Database.ExecuteDataset("SELECT Qtty FROM operations WHERE OperType = ? AND Acct = ? AND ObjectID = ? ORDER BY Qtty DESC",
                                                            CInt(TOperType.Sale), acct, m_ObjectID).
                                   Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r(0))).ToArray())
        Dim receipt As DataRow = m_Database.ExecuteDataset("SELECT ReceiptID, ECRID, ReceiptType, Total FROM ecrreceipts WHERE OperType = ? AND Acct = ?",
                                                           CInt(TOperType.Sale), acct).Tables(0).Rows(0)
        ' ReceiptID 1 and an ECRID equal to TELBEBEX_FP_SERIAL tie the row to the journal's
        ' receipt. The total is compared to 6 decimal places.
        Assert.Equal(1, CInt(receipt("ReceiptID")))
        Assert.Equal("ST771100", CStr(receipt("ECRID")))
        Assert.Equal(CInt(DeviceManagerSettings.CommonEnums.ReceiptTypes.Fiscal), CInt(receipt("ReceiptType")))
        Assert.Equal(10.5, CDbl(receipt("Total")), 6)
        ' Mode 1 payments ordered by Type: cash (1) with 5.0, then card (3) with 5.5.
        Assert.Equal({5.0, 5.5}, m_Database.ExecuteDataset("SELECT Qtty FROM payments WHERE OperType = ? AND Acct = ? AND ObjectID = ? AND Mode = 1 ORDER BY Type",
                                                           CInt(TOperType.Sale), acct, m_ObjectID).
                                   Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r(0))).ToArray())
    End Sub

    <Fact>
    Public Sub FourSales_OnTheSmartPrinter_EachPostItsReceipt()
        AddGoods()
        ' The server's Address is passed into the configuration, and the server is disposed when
        ' the Using block ends.
        Using server As New SmartPrinterTests.SmartPrinterServer()
            Dim config As New Configuration() With {.ActiveUserID = m_UserID, .Country = TCountry.Bulgaria, .VATPrice = True, .PrintToFP = True,
                                                    .FPPrintSource = Configuration.TPrintReceiptSource.PrintToSmartPrinter,
                                                    .SmartPrinterAddress = server.Address}
            Dim form As TouchScreenNewForm = OpenTouchScreen(config)
            While Not Find(Of Control)(form, "pnlGoodsGroups").Controls.OfType(Of RadioButton)().Any(Function(b) b.Visible AndAlso b.Text.Trim() = "Deli " & m_Key)
                Tap(Find(Of Button)(form, "btnGroupsPageDown"))
            End While
            ' Four sales, each of one bread paid exactly with 1.50 cash. After each one, the next
            ' six-digit file must exist, from 000001.xml to 000004.xml, so every sale posts before
            ' the next begins.
            For sale As Integer = 1 To 4
                NomenclatureButton(Of RadioButton)(form, "pnlGoodsGroups", "Deli " & m_Key).PerformClick()
                NomenclatureButton(Of Button)(form, "pnlGoods", "Bread " & m_Key).PerformClick()
                Find(Of Button)(form, "btnPaymentCombined").PerformClick()
                Pay(Find(Of DataGridView)(form, "dgView"), 1, 1.5)
                Tap(Find(Of Button)(form, "btnOKOperation"))
                Assert.True(File.Exists(Path.Combine(server.Folder, sale.ToString("000000") & ".xml")), "Receipt " & sale & " was not posted.")
            Next
            ' Checked once, after all four sales.
            Assert.Empty(m_Messages)
        End Using
    End Sub

    <Fact>
    Public Sub UserButton_WithAnotherCashiersPassword_SwitchesTheCashier()
        ' The second cashier uses key + 1, so its code is "U" & (key + 1). The Finally block
        ' removes it with the same key.
        Dim otherUserID As Integer = TestData.AddUser(m_Database, m_Key + 1)
        Try
            ' The password is stored in the form Users.EncryptText gives for the plain text typed
            ' below.
            m_Database.ExecuteNonQuery("UPDATE users SET Password = ? WHERE ID = ?", Nomenclatures.Users.EncryptText("p" & m_Key), otherUserID)
            Using main As MainForm = TestData.OpenMainWindow(m_UserID)
                ' Menu texts include their & mnemonics and must match exactly.
                Dim documents As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents")
                documents.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Touch-screen &POS").PerformClick()
                ' Assert.Single fails unless exactly one POS form is a child of the main window.
                Dim form As TouchScreenNewForm = Assert.Single(main.MdiChildren.OfType(Of TouchScreenNewForm)())
                ' User focuses the password box (its Enter ended the POS), the password, OK.
                Tap(Find(Of Control)(form, "btnUser"))
                ' The other cashier's password, typed in plain text.
                Find(Of TextBox)(form, "tbPassword").Text = "p" & m_Key
                Tap(Find(Of Control)(form, "btnOKOperation"))

                ' A successful switch shows up as the main window's active user.
                Assert.Equal(otherUserID, main.Config.ActiveUserID)
            End Using
        Finally
            TestData.Remove(m_Database, m_Key + 1)
        End Try
    End Sub

    <Fact>
    Public Sub Refund_OfASale_GoesToTheSmartPrinterWithTheReceiptItReverses()
        ' A key of its own, so the sale's rows are kept apart from the class's m_Key rows.
        Dim key As Integer = TestData.UniqueNumber()
        ' Declared outside Try so Finally can reach it. It stays Nothing if the test fails before
        ' the refund is built.
        Dim refund As Refund = Nothing
        Using server As New SmartPrinterTests.SmartPrinterServer()
            Try
                ' A sale under document number key: 2 x 1.50 bread plus 1 x 4.20 cheese, total
                ' 7.20.
                TestData.AddSale(m_Database, key, m_UserID)
                Dim config As New Configuration() With {.ActiveUserID = m_UserID, .Country = TCountry.Bulgaria, .VATPrice = True, .PrintToFP = True,
                                                        .FPPrintSource = Configuration.TPrintReceiptSource.PrintToSmartPrinter,
                                                        .SmartPrinterAddress = server.Address}
                ' The refund of the whole sale, saved and paid back as the refund form does it (OperationsForm.SaveOperation).
                refund = New Refund(m_Database, m_Database, config)
                ' Loads the whole sale saved under number key.
                refund.LoadOperationFromDatabase(TOperType.Sale, {key})
                ' The payment is set up with the number GetSupposedNextAcct returns, before Save
                ' runs.
                refund.InitPayment(True, refund.GetSupposedNextAcct())
                refund.InitReceiptData()
                refund.AddPaymentInfoToCashReceipt()
                refund.Save(False)
                ' The receipt it reverses, as the cashier enters it in RefundParametersForm.
                Dim parameters As New RefundParameters With {.FMID = "50001234", .ReceiptID = "000042", .ReceiptDate = New Date(2026, 12, 1, 10, 30, 0),
                                                             .UniqueSaleNumber = "DT123456-0001-0000042", .Reason = TRefundReason.Refund}
                Dim ecrData As ECRReceipt = refund.GetECRReceiptDataFromOperation(parameters)
                ' The first source document carries the refund's own number and the unique sale
                ' number from the parameters.
                ecrData.SourceDocs(0).Acct = refund.DocNumber
                ecrData.SourceDocs(0).UniqueSerialNumber = parameters.UniqueSaleNumber
                ' Commits the database's open transaction before printing.
                m_Database.CommitTransaction()
                ' OperationsForm.PrintCashReceipt: the operation's receipt (a Friend member) to the configured printer.
                Dim receipt As CashReceipt = DirectCast(GetType(Refund).GetProperty("CashReceipt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(refund), CashReceipt)
                Assert.True(New PrintToSmartPrinter(m_Database, config).PrintReceipt(receipt, ecrData))

                ' The first receipt the server received, read as UTF-8.
                Dim sent As XElement = XDocument.Parse(File.ReadAllText(Path.Combine(server.Folder, "000001.xml"), Text.Encoding.UTF8)).Root
                Assert.Equal(CInt(TOperType.Refund).ToString(), sent.Element("Opertype").Value)
                Assert.Equal(refund.DocNumber.ToString(), sent.Element("Acct").Value)
                Dim items = sent.Element("Items").Elements("Item").ToList()
                Assert.Equal({"Bread", "Cheese"}, items.Select(Function(item) item.Element("Name").Value).ToArray())
                ' Quantities 2 and 1 give the total 2 x 1.50 + 1 x 4.20 = 7.20, all paid back in
                ' cash.
                Assert.Equal({2D, 1D}, items.Select(Function(item) CDec(item.Element("Quantity"))).ToArray())
                Assert.Equal(7.2D, CDec(sent.Element("Total")))
                Assert.Equal(7.2D, CDec(sent.Element("Payment").Element("Cash")))
                Dim script As XElement = sent.Element("ScriptInfo")
                ' ScriptInfo carries the reversed receipt's details exactly as given in the
                ' parameters.
                Assert.Equal("50001234", script.Element("RefundFMID").Value)
                Assert.Equal(CInt(TRefundReason.Refund).ToString(), script.Element("RefundReason").Value)
                Assert.Equal("000042", script.Element("ReceiptID").Value)
                Assert.Equal(New Date(2026, 12, 1, 10, 30, 0), CDate(script.Element("ReceiptDate")))
                Assert.Equal("DT123456-0001-0000042", script.Element("UniqueSaleNumber").Value)

                ' The printer's answer is recorded with the refund as a reversal receipt.
                Dim row As DataRow = m_Database.ExecuteDataset("SELECT ECRID, ReceiptType, Total FROM ecrreceipts WHERE OperType = ? AND Acct = ?",
                                                               CInt(TOperType.Refund), refund.DocNumber).Tables(0).Rows(0)
                ' This ECRID comes from the server's answer.
                Assert.Equal("SP123456", CStr(row("ECRID")))
                Assert.Equal(CInt(DeviceManagerSettings.CommonEnums.ReceiptTypes.Refund), CInt(row("ReceiptType")))
                ' Compared to 6 decimal places.
                Assert.Equal(7.2, CDbl(row("Total")), 6)
            Finally
                ' Cleanup runs only if the refund received a number, which happens when it is
                ' saved.
                If refund IsNot Nothing AndAlso refund.DocNumber > 0 Then
                    For Each table As String In {"payments", "ecrreceipts", "operations"}
                        m_Database.ExecuteNonQuery("DELETE FROM " & table & " WHERE OperType = ? AND Acct = ?", CInt(TOperType.Refund), refund.DocNumber)
                    Next
                    ' Frees the "Rf" & number entry in nextacct that the saved refund took.
                    m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", "Rf" & refund.DocNumber)
                End If
                ' Deletes the sale and its partner, location, goods and VAT group.
                TestData.Remove(m_Database, key)
            End Try
        End Using
    End Sub

End Class
