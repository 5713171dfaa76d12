Imports System.Windows.Forms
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

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_Form As DocumentsManagerForm

    Public Sub New()
        DocumentsTestData.AddNomenclatures(m_Database, m_Key)
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key, Date.Today.AddDays(-1))
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 1, Date.Today)
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 2, Date.Today.AddDays(-10))
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key + 3, Date.Today, TOperType.Delivery)
        Dim config As Configuration = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Never)
        m_Form = New DocumentsManagerForm(m_Database, m_Database, config)
        m_Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Close()
        DocumentsTestData.Remove(m_Database, m_Key, m_Key, m_Key + 1, m_Key + 2, m_Key + 3)
        m_Database.Dispose()
    End Sub

    ''' <summary>Searches with the filter panel (btnFilterOk) and gives the numbers of this test's documents listed.</summary>
    Private Function Search() As List(Of Integer)
        Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvOperations")
        Dim panel As Control = DocumentsTestData.Find(Of Control)(m_Form, "filterPanel")
        grid.DataSource = Nothing
        DocumentsTestData.Find(Of Button)(m_Form, "btnFilterOk").PerformClick()
        DocumentsTestData.WaitUntil(Function() grid.DataSource IsNot Nothing AndAlso panel.Enabled)
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("Acct").Value)).
            Where(Function(acct) acct >= m_Key AndAlso acct <= m_Key + 3).OrderBy(Function(acct) acct).ToList()
    End Function

    Private Sub ChoosePeriod(ByVal fromDate As Date, ByVal toDate As Date)
        Dim period As MIDateFilter = DocumentsTestData.Find(Of MIDateFilter)(m_Form, "dateFilter")
        period.DateRangeSelectedIndex = TFilterByDateOption.ByChoosenRange
        period.DateFrom = fromDate
        period.DateTo = toDate
    End Sub

    <Fact>
    Public Sub Filter_ListsTheSalesOfThePeriodOnly()
        ' The first type of the list is the sale.
        DocumentsTestData.Find(Of ComboBox)(m_Form, "cmbOperType").SelectedIndex = 0

        ChoosePeriod(Date.Today.AddDays(-1), Date.Today)
        Assert.Equal(New Integer() {m_Key, m_Key + 1}, Search())

        ChoosePeriod(Date.Today, Date.Today)
        Assert.Equal(New Integer() {m_Key + 1}, Search())

        ' All dates: the sale of ten days ago too, never the delivery.
        DocumentsTestData.Find(Of MIDateFilter)(m_Form, "dateFilter").DateRangeSelectedIndex = TFilterByDateOption.AllDates
        Assert.Equal(New Integer() {m_Key, m_Key + 1, m_Key + 2}, Search())
        Assert.Empty(m_Messages)
    End Sub

    <Fact>
    Public Sub Invoice_TurnsTheChosenSaleIntoAnInvoice()
        Dim number As String = m_Key.ToString("0000000000")
        DocumentsTestData.Find(Of ComboBox)(m_Form, "cmbOperType").SelectedIndex = 0
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberFrom").Text = CStr(m_Key + 1)
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberTo").Text = CStr(m_Key + 1)
        Assert.Equal(New Integer() {m_Key + 1}, Search())

        Dim invoice As Button = DocumentsTestData.Find(Of Button)(m_Form, "btnInvoice")
        Assert.True(invoice.Enabled)
        Using DocumentsTestData.WhenShown(Of TaxDocumentForm)(Sub(form) DocumentsTestData.IssueTaxDocument(form, number), m_Messages)
            invoice.PerformClick()
        End Using

        Dim saved As DataRow = m_Database.ExecuteDataset("SELECT InvoiceNumber, DocumentType FROM documents WHERE OperType = ? AND Acct = ?",
                                                         CInt(TOperType.Sale), m_Key + 1).Tables(0).Rows.Cast(Of DataRow)().Single()
        Assert.Equal(number, CStr(saved("InvoiceNumber")))
        Assert.Equal(CInt(TDocumentType.Invoice), CInt(saved("DocumentType")))
        Assert.Empty(m_Messages)

        ' The list shows the sale with its invoice now.
        Search()
        Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvOperations")
        Assert.Equal(number, CStr(grid.Rows(0).Cells("InvoiceNumber").Value))
    End Sub

    <Fact>
    Public Sub Pick_ShowsTheListsTextAndThePickedDocumentsItems()
        DocumentsTestData.Find(Of ComboBox)(m_Form, "cmbOperType").SelectedIndex = 0
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberFrom").Text = CStr(m_Key)
        DocumentsTestData.Find(Of TextBox)(m_Form, "tbDocNumberTo").Text = CStr(m_Key + 1)
        Assert.Equal(New Integer() {m_Key, m_Key + 1}, Search())

        ' The period list stands above the two date boxes, each on a line of its own.
        Dim period As MIDateFilter = DocumentsTestData.Find(Of MIDateFilter)(m_Form, "dateFilter")
        Assert.True(period.MyCmbPeriod.Bottom <= period.DateFrom_Object.Top AndAlso period.DateFrom_Object.Bottom <= period.DateTo_Object.Top)

        Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvOperations")
        grid.CurrentCell = grid.Rows(1).Cells("PartnerName")
        Dim items As DataGridView = DocumentsTestData.Find(Of DataGridView)(m_Form, "dgvItems")
        Assert.Equal(New String() {"Apples", "Pears"}, items.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("GoodName").Value)).OrderBy(Function(n) n).ToArray())
        Assert.True(TextDrawn(grid, 0, "PartnerName"), "The partner of the list is not drawn.")
        Assert.True(TextDrawn(items, 0, "GoodName"), "The item of the picked document is not drawn.")
    End Sub

    ''' <summary>Whether the grid draws something in the cell besides its background (its text).</summary>
    Private Shared Function TextDrawn(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As String) As Boolean
        Using picture As New Drawing.Bitmap(grid.Width, grid.Height)
            grid.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, grid.Width, grid.Height))
            Dim cell As Drawing.Rectangle = grid.GetCellDisplayRectangle(grid.Columns(column).Index, row, True)
            cell.Inflate(-2, -2)
            Dim colours As New HashSet(Of Integer)
            For x As Integer = cell.Left To cell.Right - 1
                For y As Integer = cell.Top To cell.Bottom - 1
                    colours.Add(picture.GetPixel(x, y).ToArgb())
                Next
            Next
            Return colours.Count > 1
        End Using
    End Function

End Class
