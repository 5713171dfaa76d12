Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The tax document (invoice) of a saved sale, issued in its window as the sale window issues it;
''' the report engine stand-in writes what the print center prints to a folder of the test.
''' </summary>
<Collection("Documents")>
Public Class TaxDocumentTests
    Implements IDisposable

    ''' <summary>
    ''' Drawn once per test instance; each test below passes it to DocumentsTestData as the document
    ''' number, the partner ID and the payment type ID.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    ''' <summary>
    ''' Fresh folders for each test: one receives the print files, the other serves as the settings
    ''' home.
    ''' </summary>
    Private ReadOnly m_Output As String = TestData.NewFolder()
    Private ReadOnly m_Settings As String = TestData.NewFolder()
    Private ReadOnly m_Messages As New List(Of String)

    Public Sub New()
        ' Both variables are process-wide. The class shares the "Documents" collection, so xUnit
        ' doesn't run its tests alongside the other tests of that collection.
        Environment.SetEnvironmentVariable("CRYSTAL_REPORTS_OUTPUT", m_Output)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Settings)
        DocumentsTestData.AddNomenclatures(m_Database, m_Key)
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key, Date.Today)
    End Sub

    ''' <summary>
    ''' Setting a variable to Nothing removes it. Both folders are deleted with their contents.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        DocumentsTestData.Remove(m_Database, m_Key, m_Key)
        m_Database.Dispose()
        Environment.SetEnvironmentVariable("CRYSTAL_REPORTS_OUTPUT", Nothing)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
        Directory.Delete(m_Output, True)
        Directory.Delete(m_Settings, True)
    End Sub

    Private Shared Function Number(ByVal element As XElement) As Double
        ' Invariant culture, since the print files write numbers with a dot; under a comma culture
        ' such as bg-BG, plain Double.Parse would misread them.
        Return Double.Parse(element.Value, CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub Invoice_OfASavedSale_IsSavedAndPrintedWithItsTotalAndVAT()
        ' The key as ten digits with leading zeros.
        Dim invoiceNumber As String = m_Key.ToString("0000000000")
        ' Note2 of the buyer is empty (NULL), as a partner saved without it.
        m_Database.ExecuteNonQuery("UPDATE partners SET Note2 = NULL WHERE ID = ?", m_Key)
        ' Ever prints on issue, so a print file is expected; the next test uses Never and expects
        ' none.
        Dim config As Configuration = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Ever)
        Dim document As New TaxDocument(m_Database, m_Database, config, TOperType.Sale)
        document.Details = New TaxDocument.DocumentDetails With {.Acct = m_Key, .OperType = TOperType.Sale, .PartnerID = m_Key,
                                                                  .PaymentTypeID = m_Key, .Type = TDocumentType.Invoice}

        Using DocumentsTestData.CloseMessages(m_Messages)
            Dim form As New TaxDocumentForm(document)
            form.Show()
            ' The window shows the buyer and the total with VAT of the sale.
            Assert.Equal("Buyer " & m_Key, DocumentsTestData.Find(Of Label)(form, "lblPartner").Text)
            ' StartsWith, so anything shown after the amount doesn't matter. 30.00 includes the
            ' 5.00 of VAT checked in the print.
            Assert.StartsWith("30.00", DocumentsTestData.Find(Of Label)(form, "lblTotalSum").Text)
            DocumentsTestData.IssueTaxDocument(form, invoiceNumber)
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        ' Empty means no message was collected while the window was open.
        Assert.Empty(m_Messages)

        Dim saved As DataRow = m_Database.ExecuteDataset("SELECT InvoiceNumber, DocumentType FROM documents WHERE OperType = ? AND Acct = ?",
                                                         CInt(TOperType.Sale), m_Key).Tables(0).Rows.Cast(Of DataRow)().Single()
        Assert.Equal(invoiceNumber, CStr(saved("InvoiceNumber")))
        Assert.Equal(CInt(TDocumentType.Invoice), CInt(saved("DocumentType")))

        ' The original is printed first; its data: the invoice, the total with VAT and the VAT.
        Dim original As XElement = XElement.Load(Directory.GetFiles(m_Output, "*-print-*.xml").OrderBy(Function(f) f).First())
        Assert.EndsWith("InvoiceClassic.rpt", original.@File)
        Dim data As XElement = original.Element("Data")
        Dim header As XElement = data.Descendants("OperationHeader").Single()
        Assert.Equal(invoiceNumber, header.Element("InvoiceNo").Value.Trim())
        Assert.Equal(30.0, Number(header.Element("Total")), 2)
        Assert.Equal(5.0, Number(data.Descendants("VatGroups").Single().Element("VATSubTotal")), 2)
    End Sub

    <Fact>
    Public Sub ReceivedDebitNote_SavedUnderNeverPrint_IsNotPrinted()
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key, Date.Today, TOperType.ReceivedDebitNote)
        Dim config As Configuration = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Never)
        Using DocumentsTestData.CloseMessages(m_Messages)
            Dim form As New InvoiceDeliveryForm(m_Database, TOperType.ReceivedDebitNote, m_Key, m_Key, config)
            form.Show()
            ' The number 17 is typed into the field before issuing, as a user would.
            DocumentsTestData.Find(Of TextBox)(form, "tbToInvoiceNo").Text = "17"
            DocumentsTestData.IssueTaxDocument(form, CStr(m_Key))
        End Using
        Assert.Equal(1, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM documents WHERE OperType = ? AND Acct = ?", CInt(TOperType.ReceivedDebitNote), m_Key)))
        ' Under Never the document is still saved, but no print file is written.
        Assert.Empty(Directory.GetFiles(m_Output, "*-print-*.xml"))
    End Sub

    <Fact>
    Public Sub CustomInvoiceData_UnderACommaCulture_GivesThePaidAmount()
        Dim invoiceNumber As String = m_Key.ToString("0000000000")
        ' A documents row links the invoice number to the sale, so GetInvoiceData can find it.
        m_Database.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber) VALUES (?, ?, ?)", m_Key, CInt(TOperType.Sale), invoiceNumber)
        m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, Type) VALUES (?, ?, ?, ?, ?, ?, ?)",
                                   m_Key, CInt(TOperType.Sale), m_Key, 12.5, 1, -1, m_Key)
        Dim culture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' bg-BG writes decimals with a comma; the paid amount must still come back as 12.50.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("bg-BG")
        Try
            Dim config As Configuration = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Never)
            Dim data As DataSet = New WarehousePro.PrintCustomDocuments(m_Database, config).GetInvoiceData(TOperType.Sale, invoiceNumber)
            Assert.Equal(12.5, CDbl(data.Tables("Payment").Rows(0)("PaidAmount")), 2)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            m_Database.ExecuteNonQuery("DELETE FROM payments WHERE Acct = ? AND PartnerID = ?", m_Key, m_Key)
        End Try
    End Sub

    <Fact>
    Public Sub CustomInvoiceData_DiscountByValue_GivesTheCurrencyPriceAtTheRate()
        Dim invoiceNumber As String = m_Key.ToString("0000000000")
        m_Database.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber) VALUES (?, ?, ?)", m_Key, CInt(TOperType.Sale), invoiceNumber)
        ' Rate 2 applies to this sale's operations only.
        m_Database.ExecuteNonQuery("UPDATE operations SET CurrencyRate = 2 WHERE Acct = ? AND PartnerID = ?", m_Key, m_Key)
        Dim config As Configuration = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Never)
        config.DiscountCalculation = Configuration.TDiscountMethod.Value
        Dim data As DataSet = New WarehousePro.PrintCustomDocuments(m_Database, config).GetInvoiceData(TOperType.Sale, invoiceNumber)
        ' The apples, 10 a kilogram, at the rate 2.
        Assert.Equal(5.0, CDbl(data.Tables("OperationDetails").Select("Qtty = 2").Single()("CurrencyPrice")), 2)
    End Sub

End Class
