Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The documents manager over sales of a partner of its own: yesterday's (number key), today's
''' (key + 1), one of ten days ago (key + 2) and today's delivery (key + 3).
''' </summary>
<Collection("Documents")>
Public Class DocumentsManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Unique number that keys every row this test writes: the ID of each nomenclature, the IDs key
    ''' and key + 1 of the two goods, and the base of the four document numbers key to key + 3.
    ''' Search keeps only rows numbered in that range, so other data in the shared database never
    ''' reaches an assertion.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so every test gets its own connection,
    ''' nomenclatures, documents and form, and Dispose tears them down afterwards.
    ''' </summary>
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    ''' <summary>
    ''' Texts of the message boxes closed by the WhenShown, CloseMessages and Answer timers; most
    ''' tests assert it stays empty to show no message appeared.
    ''' </summary>
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_Form As DocumentsManagerForm

    ''' <summary>
    ''' Order matters: the nomenclatures come first because each document line refers to the goods,
    ''' partner, object, user, currency and lot with IDs key and key + 1.
    ''' </summary>
    Public Sub New()
        DocumentsTestData.AddNomenclatures(m_Database, m_Key)
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key, Date.Today.AddDays(-1))
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 1, Date.Today)
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 2, Date.Today.AddDays(-10))
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 3, Date.Today, TOperType.Delivery)
        ' Besides building the configuration, NewConfig points user security at this database and
        ' user key and replaces the MDI status delegate, so it runs before the form is built;
        ' Never keeps standard printing from starting on its own.
        Dim config As Configuration = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Never)
        m_Form = New DocumentsManagerForm(m_Database, m_Database, config)
        ' Showing the form creates its controls, so clicks and the data binding that Search waits
        ' for take place.
        m_Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form closes first; Remove then deletes the documents, their tax document numbers,
        ' the operations and the nomenclatures while the connection is still open. Tests that add
        ' number key + 4 remove it themselves.
        m_Form.Close()
        DocumentsTestData.Remove(m_Database, m_Key, m_Key, m_Key + 1, m_Key + 2, m_Key + 3)
        m_Database.Dispose()
    End Sub

    ''' <summary>Searches with the filter panel (btnFilterOk) and gives the numbers of this test's documents listed.</summary>
    Private Function Search() As List(Of Integer)
        Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvOperations")
        Dim panel As Control = DocumentsTestData.Find(Of Control)(m_Form, "filterPanel")
        ' Clearing the source gives WaitUntil something to wait for: without it the previous
        ' result would satisfy the condition at once, before the new search has finished.
        grid.DataSource = Nothing
        DocumentsTestData.Find(Of Button)(m_Form, "btnFilterOk").PerformClick()
        ' WaitUntil pumps the message loop until the grid is bound again and the filter panel is
        ' enabled, and fails after thirty seconds.
        DocumentsTestData.WaitUntil(Function() grid.DataSource IsNot Nothing AndAlso panel.Enabled)
        ' Rows from other data are dropped and the rest sorted. For example, with key 5000 and
        ' grid numbers 5001, 17, 5000 the result is {5000, 5001}, whatever order the grid shows.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("Acct").Value)).
            Where(Function(acct) acct >= m_Key AndAlso acct <= m_Key + 3).OrderBy(Function(acct) acct).ToList()
    End Function

    ''' <summary>
    ''' Picks the chosen-range option and then both dates; nothing is listed until the next Search.
    ''' </summary>
    Private Sub ChoosePeriod(ByVal fromDate As Date, ByVal toDate As Date)
        Dim period As MIDateFilter = DocumentsTestData.Find(Of MIDateFilter)(m_Form, "dateFilter")
        period.DateRangeSelectedIndex = TFilterByDateOption.ByChosenRange
        period.DateFrom = fromDate
        period.DateTo = toDate
    End Sub

    <Fact>
    Public Sub Filter_ListsTheSalesOfThePeriodOnly()
        ' The first type of the list is the sale.
        DocumentsTestData.Find(Of ComboBox)(m_Form, "cmbOperType").SelectedIndex = 0

        ' Yesterday to today: key and key + 1. Key + 2 is ten days old, and the delivery key + 3
        ' falls outside the sale type.
        ChoosePeriod(Date.Today.AddDays(-1), Date.Today)
        Assert.Equal(New Integer() {m_Key, m_Key + 1}, Search())

        ChoosePeriod(Date.Today, Date.Today)
        ' Today alone leaves only key + 1.
        Assert.Equal(New Integer() {m_Key + 1}, Search())

        ' All dates: the sale of ten days ago too, never the delivery.
        DocumentsTestData.Find(Of MIDateFilter)(m_Form, "dateFilter").DateRangeSelectedIndex = TFilterByDateOption.AllDates
        ' The type filter from combobox index 0 still applies, so lifting the dates adds key + 2
        ' but not the delivery.
        Assert.Equal(New Integer() {m_Key, m_Key + 1, m_Key + 2}, Search())
        Assert.Empty(m_Messages)
    End Sub

    <Fact>
    Public Sub Invoice_TurnsTheChosenSaleIntoAnInvoice()
        ' The tax document number is the key padded to ten digits; key 4711 gives "0000004711".
        Dim number As String = m_Key.ToString("0000000000")
        DocumentsTestData.Find(Of ComboBox)(m_Form, "cmbOperType").SelectedIndex = 0
        ' Equal bounds, key + 1 to key + 1, narrow the list to today's sale.
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberFrom").Text = CStr(m_Key + 1)
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberTo").Text = CStr(m_Key + 1)
        Assert.Equal(New Integer() {m_Key + 1}, Search())

        Dim invoice As Button = DocumentsTestData.Find(Of Button)(m_Form, "btnInvoice")
        Assert.True(invoice.Enabled)
        ' Clicking opens the tax document dialog, and PerformClick only returns once it closes.
        ' The timer ticks inside the dialog's message loop, fills in the number and confirms;
        ' leaving Using disposes the timer.
        Using DocumentsTestData.WhenShown(Of TaxDocumentForm)(Sub(form) DocumentsTestData.IssueTaxDocument(form, number), m_Messages)
            invoice.PerformClick()
        End Using

        ' Single also checks that exactly one documents row exists for the sale numbered key + 1.
        Dim saved As DataRow = m_Database.ExecuteDataset("SELECT InvoiceNumber, DocumentType FROM documents WHERE OperType = ? AND Acct = ?",
                                                         CInt(TOperType.Sale), m_Key + 1).Tables(0).Rows.Cast(Of DataRow)().Single()
        Assert.Equal(number, CStr(saved("InvoiceNumber")))
        Assert.Equal(CInt(TDocumentType.Invoice), CInt(saved("DocumentType")))
        Assert.Empty(m_Messages)

        ' The list shows the sale with its invoice now.
        Search()
        Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvOperations")
        ' The number range still limits the list to key + 1, so row 0 is that sale.
        Assert.Equal(number, CStr(grid.Rows(0).Cells("InvoiceNumber").Value))
    End Sub

    <Fact>
    Public Sub Pick_ShowsTheListsTextAndThePickedDocumentsItems()
        DocumentsTestData.Find(Of ComboBox)(m_Form, "cmbOperType").SelectedIndex = 0
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberFrom").Text = CStr(m_Key)
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberTo").Text = CStr(m_Key + 1)
        ' The range key to key + 1 lists yesterday's and today's sales.
        Assert.Equal(New Integer() {m_Key, m_Key + 1}, Search())

        ' The period list stands above the two date boxes, each on a line of its own.
        Dim period As MIDateFilter = DocumentsTestData.Find(Of MIDateFilter)(m_Form, "dateFilter")
        ' Bottoms above tops: the period list ends before the From box begins, and From ends
        ' before To begins.
        Assert.True(period.MyCmbPeriod.Bottom <= period.DateFrom_Object.Top AndAlso period.DateFrom_Object.Bottom <= period.DateTo_Object.Top)

        Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvOperations")
        ' Moving the current row picks the second listed document, and dgvItems shows its lines.
        ' Both documents hold the same two goods, so the sorted names are Apples and Pears
        ' whichever sale it is.
        grid.CurrentCell = grid.Rows(1).Cells("PartnerName")
        Dim items As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvItems")
        Assert.Equal(New String() {"Apples", "Pears"}, items.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("GoodName").Value)).OrderBy(Function(n) n).ToArray())
        ' TextDrawn compares pixel colours, so it fails if the cell paints only its background.
        Assert.True(TextDrawn(grid, 0, "PartnerName"), "The partner of the list is not drawn.")
        Assert.True(TextDrawn(items, 0, "GoodName"), "The item of the picked document is not drawn.")
    End Sub

    <Fact>
    Public Sub SortMergedOperations_PutsTheNumbersInAscendingOrder()
        Dim accts As New ArrayList From {m_Key + 2, m_Key, m_Key + 1}
        ' SortMergedOperationsHelper is used as the IComparer for ArrayList.Sort on boxed integers
        ' given out of order.
        accts.Sort(New SortMergedOperationsHelper())
        ' ArrayList.ToArray returns Object(), so the expected values are boxed the same way.
        Assert.Equal(New Object() {m_Key, m_Key + 1, m_Key + 2}, accts.ToArray())
    End Sub

    <Fact>
    Public Sub QuickTransformation_FromTheMainWindow_OpensTheOrderAsANewOffer()
        ' An order of the same two goods, numbered key + 4; Dispose does not remove it, so the
        ' removal at the end of this test does.
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 4, Date.Today, TOperType.Order)
        Using main As MainForm = TestData.OpenMainWindow(m_Key)
            ' The dialog is modal: the user chooses the order, the offer and the number, and confirms.
            Using dialog As Timer = DocumentsTestData.WhenShown(Of QuickTransformationForm)(
                Sub(form)
                    ' Runs inside the modal dialog's loop: source type, target type, number, then
                    ' OK.
                    Choose(DocumentsTestData.Find(Of ComboBox)(form, "cmbTransformFrom"), TOperType.Order)
                    Choose(DocumentsTestData.Find(Of ComboBox)(form, "cmbTransformTo"), TOperType.Offer)
                    DocumentsTestData.Find(Of TextBox)(form, "tbNumber").Text = CStr(m_Key + 4)
                    DocumentsTestData.Find(Of Button)(form, "btnOK").PerformClick()
                End Sub, m_Messages)
                ' The menu is found by its caption, & accelerator marker included.
                Dim documents As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents")
                documents.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "&Quick transformation").PerformClick()
                ' The click returns once the dialog closes; DoEvents lets the opening of the new
                ' window finish while the timer is still alive.
                Application.DoEvents()
            End Using
            Assert.Empty(m_Messages)

            ' A new offer of the order's goods, to be saved.
            Dim offer As OperationsForm = Assert.Single(main.MdiChildren.OfType(Of OperationsForm)())
            ' The offer is new, in the transformation state, not yet saved.
            Assert.Equal(TOperType.Offer, offer.Operation.OperType)
            Assert.Equal(TOperationState.Transformation, offer.Operation.OperState)
            ' "GoodID > 0" skips blank lines, leaving the goods key and key + 1 copied from the
            ' order.
            Assert.Equal(New Integer() {m_Key, m_Key + 1}, offer.Operation.OperationTable.Select("GoodID > 0").Select(Function(r) CInt(r("GoodID"))).OrderBy(Function(id) id).ToArray())
            Dim lines As DataGridView = DocumentsTestData.Find(Of DataGridView)(offer, "dgView")
            ' Counts only rows bound to a DataRowView with a positive GoodID, so empty entry rows
            ' are not counted.
            Assert.Equal(2, lines.Rows.Cast(Of DataGridViewRow)().Count(Function(r) TypeOf r.DataBoundItem Is DataRowView AndAlso CInt(DirectCast(r.DataBoundItem, DataRowView)("GoodID")) > 0))
            ' Closing asks whether to leave the unsaved document: Yes.
            Using answer As Timer = DocumentsTestData.WhenShown(Of MessageForm)(
                Sub(box) box.Controls.OfType(Of Button)().First(Function(button) button.Text = "Yes").PerformClick(), m_Messages)
                ' Closing asks whether to leave the unsaved offer; the timer clicks Yes.
                offer.Close()
            End Using
            Assert.Empty(main.MdiChildren.OfType(Of OperationsForm)())
        End Using
        DocumentsTestData.Remove(m_Database, m_Key, m_Key + 4)
    End Sub

    <Fact>
    Public Sub QuickSearch_FromTheMainWindow_EditOpensTheFoundSale()
        Using main As MainForm = TestData.OpenMainWindow(m_Key)
            Dim documents As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents")
            ' Find with False searches only the direct items of the Documents menu, by control
            ' name rather than caption.
            documents.DropDownItems.Find("mnuOpenDocQuickSearch", False).Single().PerformClick()
            Dim search As QuickSearchForm = Assert.Single(main.MdiChildren.OfType(Of QuickSearchForm)())
            ' The number of today's sale, then its type: the search finds it.
            DocumentsTestData.Find(Of TextBox)(search, "tbNumber").Text = CStr(m_Key + 1)
            ' Choosing the type after entering the number is what runs the search; Edit is enabled
            ' only once a document has been found.
            Choose(DocumentsTestData.Find(Of ComboBox)(search, "cmbOperType"), TOperType.Sale)
            Dim edit As Button = DocumentsTestData.Find(Of Button)(search, "btnEdit")
            Assert.True(edit.Enabled)
            ' Any message box raised while the sale opens is closed and its text recorded;
            ' DoEvents lets the opening complete first.
            Using DocumentsTestData.CloseMessages(m_Messages)
                edit.PerformClick()
                Application.DoEvents()
            End Using
            Assert.Empty(m_Messages)

            Dim sale As OperationsForm = Assert.Single(main.MdiChildren.OfType(Of OperationsForm)())
            Assert.Equal(TOperType.Sale, sale.Operation.OperType)
            Assert.Equal(TOperationState.Edit, sale.Operation.OperState)
            Assert.Equal(m_Key + 1, sale.Operation.DocNumber)
            ' The timer clicks Yes on the leave-unsaved question.
            Using answer As Timer = DocumentsTestData.WhenShown(Of MessageForm)(
                Sub(box) box.Controls.OfType(Of Button)().First(Function(button) button.Text = "Yes").PerformClick(), m_Messages)
                sale.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub QuickSearch_TextMatchingNoReceipt_AfterAFoundSale_FindsNothing()
        Using main As MainForm = TestData.OpenMainWindow(m_Key)
            main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents").
                DropDownItems.Find("mnuOpenDocQuickSearch", False).Single().PerformClick()
            Dim search As QuickSearchForm = Assert.Single(main.MdiChildren.OfType(Of QuickSearchForm)())
            Dim number As TextBox = DocumentsTestData.Find(Of TextBox)(search, "tbNumber")
            Dim types As ComboBox = DocumentsTestData.Find(Of ComboBox)(search, "cmbOperType")
            Dim edit As Button = DocumentsTestData.Find(Of Button)(search, "btnEdit")
            ' Today's sale is found by its number.
            number.Text = CStr(m_Key + 1)
            Choose(types, TOperType.Sale)
            Assert.True(edit.Enabled)
            ' Then a receipt text that no receipt has, searched among the sales: nothing is found.
            number.Text = String.Empty
            Choose(types, TOperType.Delivery)
            number.Text = "No receipt " & m_Key
            Using DocumentsTestData.CloseMessages(m_Messages)
                ' That search finds nothing and shows one message box, which the timer closes and
                ' records.
                Choose(types, TOperType.Sale)
            End Using
            ' The earlier find enabled Edit; the failed search must disable it again.
            Assert.False(edit.Enabled)
            Assert.Single(m_Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintSettings_SaleSetToChoose_PrintingTheSaleAsksWhichDocuments()
        Using main As MainForm = TestData.OpenMainWindow(m_Key)
            ' The settings file path comes from a PrintCenter built on the main window's
            ' application and configuration.
            Dim configFile As String = New Documents.PrintCenter(main.DatabaseApplication, main.Config).ConfigFileName
            ' Previous content, or Nothing when there was no file; the Finally block writes it
            ' back or deletes the file again.
            Dim kept As String = If(IO.File.Exists(configFile), IO.File.ReadAllText(configFile), Nothing)
            ' The program's own default settings: the sale's document printed automatically.
            IO.File.Delete(configFile)
            Try
                main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&File").
                    DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "&Print settings").PerformClick()
                Dim settings As Documents.PrintController = Assert.Single(main.MdiChildren.OfType(Of Documents.PrintController)())
                Dim operations As DataGridView = DocumentsTestData.Find(Of DataGridView)(settings, "dgOperations")
                ' Selects the operation row whose key is "Sale", which fills dgDocuments with that
                ' operation's documents.
                operations.CurrentCell = operations.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("clnKey").Value) = "Sale").Cells("clnOperationName")
                ' The sale's document: its Mode shows its name and drops down its list; the user picks the users' choice.
                Dim list As DataGridView = DocumentsTestData.Find(Of DataGridView)(settings, "dgDocuments")
                list.CurrentCell = list.Rows(0).Cells("clnAction")
                Assert.Equal(Resources.Dictionary.GetResource("strAutoPrint"), CStr(list.CurrentCell.FormattedValue))
                ' BeginEdit(True) creates the combobox editing control; the user's-choice entry is
                ' picked by its exact resource text, and EndEdit commits it.
                list.BeginEdit(True)
                Dim mode As ComboBox = CType(list.EditingControl, ComboBox)
                mode.SelectedIndex = mode.FindStringExact(Resources.Dictionary.GetResource("strUsersChoise"))
                list.EndEdit()
                ' The cell stores the numeric value of the Choose action as text, not the caption
                ' it displays.
                Assert.Equal(CStr(CInt(Documents.PrintCenter.TDocumentAction.Choose)), CStr(list.CurrentCell.Value))
                DocumentsTestData.Find(Of Button)(settings, "btnSave").PerformClick()

                ' Printing the sale (Quick search's Print) asks which documents to print.
                main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents").
                    DropDownItems.Find("mnuOpenDocQuickSearch", False).Single().PerformClick()
                Dim search As QuickSearchForm = Assert.Single(main.MdiChildren.OfType(Of QuickSearchForm)())
                DocumentsTestData.Find(Of TextBox)(search, "tbNumber").Text = CStr(m_Key + 1)
                Choose(DocumentsTestData.Find(Of ComboBox)(search, "cmbOperType"), TOperType.Sale)
                ' Set by the timer when the choose-documents dialog appears; Cancel then closes it
                ' without printing.
                Dim asked As Boolean = False
                Using DocumentsTestData.WhenShown(Of Documents.ChooseDocumentForm)(
                    Sub(form)
                        asked = True
                        DocumentsTestData.Find(Of Button)(form, "btnCancel").PerformClick()
                    End Sub, m_Messages)
                    DocumentsTestData.Find(Of Button)(search, "btnPrint").PerformClick()
                End Using
                Assert.True(asked, "Printing the sale did not ask which documents to print.")
                Assert.Empty(m_Messages)
            Finally
                If kept Is Nothing Then IO.File.Delete(configFile) Else IO.File.WriteAllText(configFile, kept)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PrintSettings_TheLastFourOperations_ShowTheirPrinter_AlsoInASettingsFileWrittenWithout()
        ' Keys of the operation rows in dgOperations whose printer is checked.
        Dim lastFour As String() = {"ConsigGivingBySupplier", "ConsigReturnBySupplier", "ReceivedDebitNote", "ReceivedCreditNote"}
        Using main As MainForm = TestData.OpenMainWindow(m_Key)
            Dim configFile As String = New Documents.PrintCenter(main.DatabaseApplication, main.Config).ConfigFileName
            Dim kept As String = If(IO.File.Exists(configFile), IO.File.ReadAllText(configFile), Nothing)
            IO.File.Delete(configFile)
            Try
                ' The first opening writes the settings file; then the same file as it was written without their printer rows.
                For Each written As Boolean In {False, True}
                    If written Then
                        Dim file As XDocument = XDocument.Load(configFile)
                        ' Removes the Printer element of each Document whose EntryID is 32 or
                        ' more.
                        file.Root.Elements("Document").Where(Function(d) CInt(d.Element("EntryID")) >= 32).Elements("Printer").Remove()
                        file.Save(configFile)
                    End If
                    main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&File").
                        DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "&Print settings").PerformClick()
                    Dim settings As Documents.PrintController = Assert.Single(main.MdiChildren.OfType(Of Documents.PrintController)())
                    Dim operations As DataGridView = DocumentsTestData.Find(Of DataGridView)(settings, "dgOperations")
                    Dim printers As DataGridView = DocumentsTestData.Find(Of DataGridView)(settings, "dgPrinters")
                    For Each key As String In lastFour
                        operations.CurrentCell = operations.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("clnKey").Value) = key).Cells("clnOperationName")
                        ' Printer name "0" must appear in the first printer row of each of the
                        ' four operations, in both passes.
                        Assert.Equal("0", CStr(printers.Rows(0).Cells("clnPrinterName").Value))
                    Next
                    ' Received credit note, the last one chosen: two copies on the default printer, Save.
                    printers.CurrentCell = printers.Rows(0).Cells("clnCopies")
                    printers.BeginEdit(True)
                    printers.EditingControl.Text = "2"
                    printers.EndEdit()
                    DocumentsTestData.Find(Of Button)(settings, "btnSave").PerformClick()
                    ' Reads back the Document with EntryID 35 and expects printer path "0" with
                    ' two copies.
                    Dim saved As XElement = XDocument.Load(configFile).Root.Elements("Document").Single(Function(d) CInt(d.Element("EntryID")) = 35)
                    Assert.Equal({"0", "2"}, {CStr(saved.Element("Printer").Element("Path")), CStr(saved.Element("Printer").Element("Copies"))})
                Next
            Finally
                If kept Is Nothing Then IO.File.Delete(configFile) Else IO.File.WriteAllText(configFile, kept)
            End Try
        End Using
    End Sub

    Private Shared Sub Choose(ByVal list As ComboBox, ByVal operType As TOperType)
        ' Selects the item whose value equals the enum's integer; First throws if the list has no
        ' such type.
        list.SelectedItem = list.Items.Cast(Of Common.ComboItem)().First(Function(item) CInt(item.Value) = CInt(operType))
    End Sub

    ''' <summary>Whether the grid draws something in the cell besides its background (its text).</summary>
    Private Shared Function TextDrawn(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As String) As Boolean
        Using picture As New Drawing.Bitmap(grid.Width, grid.Height)
            ' Renders the whole grid into the bitmap, so cell rectangles map directly onto pixel
            ' coordinates.
            grid.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, grid.Width, grid.Height))
            Dim cell As Drawing.Rectangle = grid.GetCellDisplayRectangle(grid.Columns(column).Index, row, True)
            ' Shrinking by two pixels on each side skips borders and grid lines; a 100 x 22 cell
            ' becomes 96 x 18.
            cell.Inflate(-2, -2)
            Dim colours As New HashSet(Of Integer)
            For x As Integer = cell.Left To cell.Right - 1
                For y As Integer = cell.Top To cell.Bottom - 1
                    colours.Add(picture.GetPixel(x, y).ToArgb())
                Next
            Next
            ' A cell painted only with its background gives a single colour; a cell scrolled out
            ' of view gives an empty rectangle, no pixels and therefore False.
            Return colours.Count > 1
        End Using
    End Function

End Class
