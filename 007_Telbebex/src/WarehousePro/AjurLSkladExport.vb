' Collects sales receipts, sales invoices and credit and debit notes from the application database
' and writes them as pipe-delimited text files. Each public Fill method turns a date range or
' document-number range into an SQL filter fragment and passes it to one of two private loaders.
' Each loader runs a totals query and a line-details query and appends the rows to DataTables
' built by the constructor. ExportData then writes the stock tables and, after translating
' payment-type IDs into export codes, the invoice tables, so all Fill calls must come first.
Imports System.IO
Imports System.Text
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Operations
Imports Telbebex.WarehousePro

Namespace WarehousePro
''' <summary>
''' Implements the accounting-export contract for stock receipts and invoices. Only the sale-side
''' and note methods load data; whatever has been loaded stays in the four DataTable fields until
''' ExportData writes it out.
''' </summary>
Public Class AjurLSkladExport

    Implements IAccountingExport

    ''' <summary>
    ''' Written between fields by GenerateSingleFile, with no delimiter after a record's last field,
    ''' so a three-field record reads "a|b|c".
    ''' </summary>
    Private Const FIELDDELIMITER As String = "|"
    ''' <summary>
    ''' Written once at the end of each record, just before the line break, so every output line
    ''' ends in ";".
    ''' </summary>
    Private Const LINEDELIMITER As String = ";"
    ''' <summary>
    ''' Day-first pattern applied to every date the loaders convert from the reader, so a value for
    ''' the fifth of March is produced as "05.03.yyyy".
    ''' </summary>
    Private Const DATEFORMAT As String = "dd.MM.yyyy"
    ''' <summary>
    ''' Goes into the CurrencyType column of the receipt query. The invoice query writes its own
    ''' fixed currency literal and rate 1 instead of this constant.
    ''' </summary>
    Private Const DEFAULTCURRENCY As String = "BGN"

    ''' <summary>
    ''' Fixed file names for the stock totals, stock details, invoice totals and invoice details
    ''' files. GenerateSingleFile opens each one in the application data folder without append, so
    ''' every export replaces the previous files.
    ''' </summary>
    Public Const STOTALFILENAME As String = "STOT.ISD"
    Public Const SDETAILFILENAME As String = "SDET.ISD"
    Public Const RTOTALFILENAME As String = "RTOT.EID"
    Public Const RDETAILFILENAME As String = "RDET.EID"

    ''' <summary>
    ''' Connection used to run every query and to build the payment-type lookup during export. It is
    ''' set once in the constructor.
    ''' </summary>
    Private dbApplication As Database
    ''' <summary>
    ''' Receipt-level rows, one per stock document. This table and the three below are created in
    ''' the constructor, filled by repeated Fill calls and never cleared, so the rows of several
    ''' calls end up in one file.
    ''' </summary>
    Private tableSkladTotal As DataTable
    ''' <summary>
    ''' One row per operation line of a stock document, numbered per document by FillAjurLSkladData.
    ''' </summary>
    Private tableSkladDetails As DataTable
    ''' <summary>
    ''' One row per invoice or note. After ExportData its PaymentType column holds export codes
    ''' instead of database IDs.
    ''' </summary>
    Private tableFacturaTotal As DataTable
    ''' <summary>
    ''' One row per invoice line. DocRowNumber restarts at 1 for each invoice.
    ''' </summary>
    Private tableFacturaDetails As DataTable
    ''' <summary>
    ''' Chooses how the invoice and invoice-line queries treat PriceOut. When True, PriceOut is
    ''' taken to include VAT and the net part is extracted. When False, PriceOut is the net price
    ''' and VATOut is added on top.
    ''' </summary>
    Private isVAT As Boolean


    Public Property ExportFileName As String = String.Empty Implements IAccountingExport.ExportFileName

    ''' <summary>
    ''' Loads sale receipts whose operation date lies in the given range. A date left as Nothing
    ''' (DateTime.MinValue) drops that side of the range, and with both missing only the
    ''' operation-type filter remains.
    ''' </summary>
    Public Sub FillSaleReceiptData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillSaleReceiptData
        Dim additionalSQL = String.Empty

        ' For example, a from-date with dateTo left as Nothing yields From, which produces "AND
        ' o.Date >= 'yyyy-MM-dd'". Dates are written in ISO form so the comparison does not depend
        ' on the server's date settings.
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                additionalSQL = String.Concat("AND o.Date BETWEEN '", dateFrom.ToString("yyyy-MM-dd"), "' AND '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND o.Date >= '", dateFrom.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND o.Date <= '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case Else
                additionalSQL = String.Empty
        End Select

        ' Appended in every case, so even without a date filter the receipt query only sees sale
        ' operations. The leading space keeps it apart from a preceding date clause.
        additionalSQL &= " AND o.OperType = " & TOperType.Sale

        ' Sale maps to transaction type "1" inside the loader, which also sets IsProduction and
        ' IncludeInVATBook for these receipts.
        FillAjurLSkladData(TOperType.Sale, additionalSQL)
    End Sub

    ''' <summary>
    ''' Same as the date overload, but filters on the operation's document number o.Acct. Zero or
    ''' negative bounds count as absent; for example, 100 and 0 produce "AND o.Acct &gt;= 100".
    ''' </summary>
    Public Sub FillSaleReceiptData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData
        Dim additionalSQL = String.Empty

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' String.Concat turns the integers into their decimal text, so the numbers enter
                ' the SQL unquoted and are compared numerically.
                additionalSQL = String.Concat("AND o.Acct BETWEEN ", docNoFrom, " AND ", docNoTo)
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND o.Acct >= ", docNoFrom)
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND o.Acct <= ", docNoTo)
            Case Else
                additionalSQL = String.Empty
        End Select

        additionalSQL &= " AND o.OperType = " & TOperType.Sale

        FillAjurLSkladData(TOperType.Sale, additionalSQL)
    End Sub

    ''' <summary>
    ''' Loads sale invoices by invoice date. The filter is on the documents table (d.InvoiceDate)
    ''' rather than the operation date, because invoices are selected through their document row.
    ''' </summary>
    Public Sub FillSaleInvoiceData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        Dim additionalSQL = String.Empty

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                additionalSQL = String.Concat("AND d.InvoiceDate BETWEEN '", dateFrom.ToString("yyyy-MM-dd"), "' AND '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND d.InvoiceDate >= '", dateFrom.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND d.InvoiceDate <= '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case Else
                additionalSQL = String.Empty
        End Select

        ' Both ordinary sales and service-invoice sales are included. Both are loaded as invoice
        ' type "1", because the loader receives TOperType.Sale.
        additionalSQL &= " AND d.OperType IN (" & TOperType.Sale & "," & TOperType.SaleServiceInvoice & ")"

        ' The operation type passed here picks the invoice type only. The record filter itself is
        ' entirely in additionalSQL.
        FillAjurLFacturaData(TOperType.Sale, additionalSQL)
    End Sub

    ''' <summary>
    ''' Selects sale invoices by number range. InvoiceNumber is cast to float so the range compares
    ''' numbers, not text; for example, a stored '0000000123' compares as 123 and falls inside
    ''' 100..200.
    ''' </summary>
    Public Sub FillSaleInvoiceData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        Dim additionalSQL = String.Empty

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' With both bounds set this yields "AND CAST(d.InvoiceNumber AS float) BETWEEN 100
                ' AND 200". BETWEEN includes both ends.
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) BETWEEN ", docNoFrom, " AND ", docNoTo)
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) >= ", docNoFrom)
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) <= ", docNoTo)
            Case Else
                additionalSQL = String.Empty
        End Select

        additionalSQL &= " AND d.OperType IN (" & TOperType.Sale & "," & TOperType.SaleServiceInvoice & ")"

        FillAjurLFacturaData(TOperType.Sale, additionalSQL)
    End Sub

    ''' <summary>
    ''' Loads credit notes by invoice date, using the same date-filter rules as the sale invoice
    ''' loader.
    ''' </summary>
    Public Sub FillCreditNoteData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
        Dim additionalSQL = String.Empty

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                additionalSQL = String.Concat("AND d.InvoiceDate BETWEEN '", dateFrom.ToString("yyyy-MM-dd"), "' AND '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND d.InvoiceDate >= '", dateFrom.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND d.InvoiceDate <= '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case Else
                additionalSQL = String.Empty
        End Select

        ' Restricts the invoice queries to credit-note documents only.
        additionalSQL &= " AND d.OperType = " & TOperType.CreditNote


        ' CreditNote maps to invoice type "4". In both invoice queries that type prefixes the
        ' amount expressions with a minus sign, so credit notes are exported with negative totals
        ' and quantities.
        FillAjurLFacturaData(TOperType.CreditNote, additionalSQL)
    End Sub

    ''' <summary>
    ''' Credit notes by number range. The number filter is built exactly as for sale invoices, then
    ''' limited to the credit-note operation type.
    ''' </summary>
    Public Sub FillCreditNoteData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
        Dim additionalSQL = String.Empty

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) BETWEEN ", docNoFrom, " AND ", docNoTo)
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) >= ", docNoFrom)
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) <= ", docNoTo)
            Case Else
                additionalSQL = String.Empty
        End Select

        additionalSQL &= " AND d.OperType = " & TOperType.CreditNote

        FillAjurLFacturaData(TOperType.CreditNote, additionalSQL)
    End Sub

    ''' <summary>
    ''' Debit notes by invoice date. They map to invoice type "3", which keeps positive amounts, and
    ''' they carry the referenced invoice number, date and reason like credit notes.
    ''' </summary>
    Public Sub FillDebitNoteData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
        Dim additionalSQL = String.Empty

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                additionalSQL = String.Concat("AND d.InvoiceDate BETWEEN '", dateFrom.ToString("yyyy-MM-dd"), "' AND '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND d.InvoiceDate >= '", dateFrom.ToString("yyyy-MM-dd"), "'")
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND d.InvoiceDate <= '", dateTo.ToString("yyyy-MM-dd"), "'")
            Case Else
                additionalSQL = String.Empty
        End Select

        ' Restricts the invoice queries to debit-note documents only.
        additionalSQL &= " AND d.OperType = " & TOperType.DebitNote

        FillAjurLFacturaData(TOperType.DebitNote, additionalSQL)
    End Sub

    ''' <summary>
    ''' Debit notes by number range, built the same way as the other number-range loaders.
    ''' </summary>
    Public Sub FillDebitNoteData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
        Dim additionalSQL = String.Empty

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) BETWEEN ", docNoFrom, " AND ", docNoTo)
            Case EnumDocFilter.From
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) >= ", docNoFrom)
            Case EnumDocFilter.To
                additionalSQL = String.Concat("AND CAST(d.InvoiceNumber AS float) <= ", docNoTo)
            Case Else
                additionalSQL = String.Empty
        End Select

        additionalSQL &= " AND d.OperType = " & TOperType.DebitNote

        FillAjurLFacturaData(TOperType.DebitNote, additionalSQL)
    End Sub

    ''' <summary>
    ''' Writes the stock files first, then the invoice files. It works from whatever the Fill calls
    ''' have accumulated, and tables that were never filled produce empty files.
    ''' </summary>
    Public Sub ExportData() Implements IAccountingExport.ExportData
        GenerateAjurLSkladFiles()
        GenerateAjurFacturaFiles()
    End Sub

    Public Sub FillPurchaseInvoiceData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
    End Sub

    Public Sub FillPurchaseInvoiceData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

    End Sub

    Public Sub FillPurchaseReceiptData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillPurchaseReceiptData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillReceivedCreditNoteData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedCreditNoteData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

    ''' <summary>
    ''' Конструктор за обект от тип AjurLSkladExport
    ''' </summary>
    ''' <param name="dbApp">Обект от тип Database</param>
    ''' <param name="isVAT">Дали резултата са данъчни суми</param>
    Public Sub New(dbApp As Database, isVAT As Boolean)
        ' Stored before the tables are built. It is read only when the invoice SQL is generated,
        ' so it affects every invoice Fill call made on this instance.
        Me.isVAT = isVAT
        Me.dbApplication = dbApp
        ' The tables must exist before any Fill method runs, because the loaders only append rows
        ' and never create tables.
        InitAjurSkladTables()
        InitAjurFacturaTables()
    End Sub

    ''' <summary>
    ''' Инициализиране на структурите за експорт за Аджур Л Склад
    ''' </summary>
    Private Sub InitAjurSkladTables()
        ' GenerateSingleFile writes columns by index, so the order of these Add calls is the field
        ' order of the stock totals file. Inserting or moving a column shifts every field after
        ' it.
        Me.tableSkladTotal = New DataTable("Total")
        Me.tableSkladTotal.Columns.Add("TransactionType", GetType(Integer))
        Me.tableSkladTotal.Columns.Add("StockReceiptNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("StockReceiptType", GetType(Integer))
        Me.tableSkladTotal.Columns.Add("DocumentType", GetType(Integer))
        Me.tableSkladTotal.Columns.Add("DocumentDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("RegistrationDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("LocationCode", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerCode", GetType(String))
        Me.tableSkladTotal.Columns.Add("DepartmentCode", GetType(String))
        Me.tableSkladTotal.Columns.Add("OuterLocation", GetType(String))
        Me.tableSkladTotal.Columns.Add("Total", GetType(Double))
        Me.tableSkladTotal.Columns.Add("SubTotal", GetType(Double))
        Me.tableSkladTotal.Columns.Add("CurrencyType", GetType(String))
        Me.tableSkladTotal.Columns.Add("CurrencyTotal", GetType(Double))
        Me.tableSkladTotal.Columns.Add("InvoiceNumber", GetType(String))
        Me.tableSkladTotal.Columns.Add("InvoiceDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("InvoiceDueDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("InvoicePlace", GetType(String))
        Me.tableSkladTotal.Columns.Add("InvoicePerson", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerName", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerAddress", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerBulstat", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerVatID", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerMOL", GetType(String))
        Me.tableSkladTotal.Columns.Add("PartnerLicence", GetType(String))
        Me.tableSkladTotal.Columns.Add("ShippingBillNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("ShippingBillDate", GetType(String))
        Me.tableSkladTotal.Columns.Add("DispatchNote", GetType(String))
        Me.tableSkladTotal.Columns.Add("VehicleNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("Note", GetType(String))
        Me.tableSkladTotal.Columns.Add("NoteAccounting", GetType(String))
        Me.tableSkladTotal.Columns.Add("AccountingNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("OrderNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("OrderDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("OrderName", GetType(String))
        Me.tableSkladTotal.Columns.Add("ContractNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("ContractDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("ContractName", GetType(String))
        Me.tableSkladTotal.Columns.Add("Source", GetType(String))
        Me.tableSkladTotal.Columns.Add("SourceName", GetType(String))
        Me.tableSkladTotal.Columns.Add("ClinicPath", GetType(String))
        Me.tableSkladTotal.Columns.Add("ClinicPathName", GetType(String))
        Me.tableSkladTotal.Columns.Add("DeliveryDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("RecipientName", GetType(String))
        Me.tableSkladTotal.Columns.Add("RecipientCardID", GetType(String))
        Me.tableSkladTotal.Columns.Add("RecipientCardIssueDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("RecipientCardIssuedBy", GetType(String))
        Me.tableSkladTotal.Columns.Add("CredentialNo", GetType(String))
        Me.tableSkladTotal.Columns.Add("CredentialDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("IsProduction", GetType(String))
        Me.tableSkladTotal.Columns.Add("Shift", GetType(String))
        Me.tableSkladTotal.Columns.Add("WorkingTeam", GetType(String))
        Me.tableSkladTotal.Columns.Add("ControlCode", GetType(String))
        Me.tableSkladTotal.Columns.Add("ProductionDate", GetType(Date))
        Me.tableSkladTotal.Columns.Add("ControlHour", GetType(String))
        Me.tableSkladTotal.Columns.Add("IncludeInVATBook", GetType(Integer))
        Me.tableSkladTotal.Columns.Add("VATDepartment", GetType(Integer))
        Me.tableSkladTotal.Columns.Add("DocumentType2", GetType(Integer))
        Me.tableSkladTotal.Columns.Add("ItemType", GetType(String))
        Me.tableSkladTotal.Columns.Add("TaxBase", GetType(Double))
        Me.tableSkladTotal.Columns.Add("VATEntireTaxCredit", GetType(Double))
        Me.tableSkladTotal.Columns.Add("TaxBase2", GetType(Double))
        Me.tableSkladTotal.Columns.Add("VATTaxBase2", GetType(Double))
        Me.tableSkladTotal.Columns.Add("TaxBase3", GetType(Double))
        Me.tableSkladTotal.Columns.Add("TaxBase4", GetType(Double))

        ' Column order here fixes the field layout of the stock details file in the same way.
        ' DocRowNumber is filled by a counter in code rather than taken from the query.
        Me.tableSkladDetails = New DataTable("Details")
        Me.tableSkladDetails.Columns.Add("TransactionType", GetType(Integer))
        Me.tableSkladDetails.Columns.Add("StockReceiptNo", GetType(String))
        Me.tableSkladDetails.Columns.Add("StockReceiptType", GetType(Integer))
        Me.tableSkladDetails.Columns.Add("DocumentType", GetType(Integer))
        Me.tableSkladDetails.Columns.Add("DocRowNumber", GetType(Integer))
        Me.tableSkladDetails.Columns.Add("ItemCode", GetType(String))
        Me.tableSkladDetails.Columns.Add("Lot", GetType(String))
        Me.tableSkladDetails.Columns.Add("PurchaseNo", GetType(String))
        Me.tableSkladDetails.Columns.Add("VATValue", GetType(Integer))
        Me.tableSkladDetails.Columns.Add("Measure", GetType(String))
        Me.tableSkladDetails.Columns.Add("Quantity", GetType(Double))
        Me.tableSkladDetails.Columns.Add("QtyAsInStore", GetType(Double))
        Me.tableSkladDetails.Columns.Add("BookPrice", GetType(Double))
        Me.tableSkladDetails.Columns.Add("BookValue", GetType(Double))
        Me.tableSkladDetails.Columns.Add("SalePriceNoVAT", GetType(Double))
        Me.tableSkladDetails.Columns.Add("SaleValueNoVAT", GetType(Double))
        Me.tableSkladDetails.Columns.Add("SaleValueVAT", GetType(Double))
        Me.tableSkladDetails.Columns.Add("PurchasePrice", GetType(Double))
        Me.tableSkladDetails.Columns.Add("CurrencyPrice", GetType(Double))
        Me.tableSkladDetails.Columns.Add("CurrencyValue", GetType(Double))
        Me.tableSkladDetails.Columns.Add("ItemName", GetType(String))
        Me.tableSkladDetails.Columns.Add("LotDate", GetType(Date))
        Me.tableSkladDetails.Columns.Add("PermitNo", GetType(String))
        Me.tableSkladDetails.Columns.Add("LotEndDate", GetType(Date))
        Me.tableSkladDetails.Columns.Add("MeasureAsInStore", GetType(String))
    End Sub

    Private Sub InitAjurFacturaTables()
        ' Field layout of the invoice totals file, written column by column in this order.
        ' PaymentType holds the database payment-type ID until ExportData rewrites it.
        Me.tableFacturaTotal = New DataTable("Total")
        With Me.tableFacturaTotal
            .Columns.Add("InvoiceNo", GetType(String))
            .Columns.Add("DocumentType", GetType(Integer))
            .Columns.Add("InvoiceDate", GetType(Date))
            .Columns.Add("TaxDate", GetType(Date))
            .Columns.Add("Currency", GetType(String))
            .Columns.Add("CurrencyRate", GetType(Double))
            .Columns.Add("InvoiceType", GetType(Integer))
            .Columns.Add("IsExportInvoice", GetType(Integer))
            .Columns.Add("PartnerCode", GetType(String))
            .Columns.Add("PartnerName", GetType(String))
            .Columns.Add("PartnerAddress", GetType(String))
            .Columns.Add("VatID", GetType(String))
            .Columns.Add("Bulstat", GetType(String))
            .Columns.Add("PurchaseType", GetType(Integer))
            .Columns.Add("Reason", GetType(String))
            .Columns.Add("VatIDInternational", GetType(String))
            .Columns.Add("VATValueInternational", GetType(Double))
            .Columns.Add("PartnerMOL", GetType(String))
            .Columns.Add("DistributorCode", GetType(String))
            .Columns.Add("DistributorName", GetType(String))
            .Columns.Add("DistributorAddress", GetType(String))
            .Columns.Add("DistributorVatID", GetType(String))
            .Columns.Add("DistributorBulstat", GetType(String))
            .Columns.Add("InvoicePlace", GetType(String))
            .Columns.Add("ToInvoiceNo", GetType(String))
            .Columns.Add("ToInvoiceDate", GetType(Date))
            .Columns.Add("TaxNoteReason", GetType(String))
            .Columns.Add("PaymentType", GetType(Integer))
            .Columns.Add("EndDate", GetType(Date))
            .Columns.Add("ItemsDeliveryDate", GetType(Date))
            .Columns.Add("RegistrationDate", GetType(Date))
            .Columns.Add("IsForSupermarketChain", GetType(Integer))
            .Columns.Add("ChainSupplierCode", GetType(String))
            .Columns.Add("ChainOrderNo", GetType(String))
            .Columns.Add("ChainStockNumber", GetType(String))
            .Columns.Add("InvoiceCreatedBy", GetType(String))
            .Columns.Add("CurrencyTotalNoVAT", GetType(Double))
            .Columns.Add("CurrencySubTotal", GetType(Double))
            .Columns.Add("CurrencyVATTotal", GetType(Double))
            .Columns.Add("CurrencyPaymentTotal", GetType(Double))
            .Columns.Add("CurrencyExciseTotal", GetType(Double))
            .Columns.Add("CurrencyEcoTaxTotal", GetType(Double))
            .Columns.Add("TotalNoVAT", GetType(Double))
            .Columns.Add("SubTotal", GetType(Double))
            .Columns.Add("VATTotal", GetType(Double))
            .Columns.Add("PaymentTotal", GetType(Double))
            .Columns.Add("ExciseTotal", GetType(Double))
            .Columns.Add("EcoTaxTotal", GetType(Double))
            .Columns.Add("StoreReference", GetType(Integer))
            .Columns.Add("IncludeInVATBook", GetType(Integer))
            .Columns.Add("VATDepartment", GetType(String))
            .Columns.Add("SubTotal20VAT", GetType(Double))
            .Columns.Add("VatAmount20VAT", GetType(Double))
            .Columns.Add("SubTotal7VAT", GetType(Double))
            .Columns.Add("VatAmount7VAT", GetType(Double))
            .Columns.Add("SubTotal0VAT", GetType(Double))
            .Columns.Add("SubTotalVOD", GetType(Double))
            .Columns.Add("SubTotalOther1", GetType(Double))
            .Columns.Add("SubTotalOther2", GetType(Double))
            .Columns.Add("SubTotalOther3", GetType(Double))
            .Columns.Add("SubTotalOther4", GetType(Double))
            .Columns.Add("SubTotalOther5", GetType(Double))
            .Columns.Add("SubTotalOther6", GetType(Double))
            .Columns.Add("SubTotalOther7", GetType(Double))
            .Columns.Add("SubTotalOther8", GetType(Double))
            .Columns.Add("SubTotalOther9", GetType(Double))
            .Columns.Add("ItemType", GetType(String))
            .Columns.Add("IsAdvanceInvoice", GetType(Integer))
            .Columns.Add("InvoiceDescription", GetType(String))
            .Columns.Add("StockReceiverCode", GetType(String))
            .Columns.Add("StockReceiverName", GetType(String))
            .Columns.Add("City", GetType(String))
            .Columns.Add("Country", GetType(String))
            .Columns.Add("Region", GetType(String))
            .Columns.Add("PostalCode", GetType(String))
            .Columns.Add("Address", GetType(String))
            .Columns.Add("ContractNo", GetType(String))
            .Columns.Add("ContractName", GetType(String))
            .Columns.Add("ContractDate", GetType(Date))
            .Columns.Add("OrderNo", GetType(String))
            .Columns.Add("OrderName", GetType(String))
            .Columns.Add("OrderDate", GetType(String))
            .Columns.Add("DispatchNote", GetType(String))
            .Columns.Add("VehicleNo", GetType(String))
            .Columns.Add("ShippingBillNo", GetType(String))
            .Columns.Add("ShippingBillDate", GetType(String))
            .Columns.Add("DeliveryDate", GetType(Date))
            .Columns.Add("UnshipDate", GetType(Date))
            .Columns.Add("UnshipPlace", GetType(String))
            .Columns.Add("StockForwardPlace", GetType(String))
            .Columns.Add("PaymentCondition", GetType(String))
            .Columns.Add("DeliveryCondition", GetType(String))
            .Columns.Add("PackingsCount", GetType(Integer))
            .Columns.Add("NetWeight", GetType(Double))
            .Columns.Add("GrossWeight", GetType(Double))
            .Columns.Add("AdditionalInfo", GetType(String))
            .Columns.Add("CustomsFeeInfo", GetType(String))
            .Columns.Add("OriginDeclaration", GetType(String))
            .Columns.Add("PartnerNameInternational", GetType(String))
            .Columns.Add("DistributorNameInternational", GetType(String))
            .Columns.Add("CreatedByInternational", GetType(String))
            .Columns.Add("PartnerLicence", GetType(String))
        End With

        ' Field layout of the invoice details file. Rows are added in invoice-number order, with
        ' DocRowNumber restarting per invoice.
        Me.tableFacturaDetails = New DataTable("Details")
        With Me.tableFacturaDetails
            .Columns.Add("InvoiceNo", GetType(String))
            .Columns.Add("DocumentType", GetType(Integer))
            .Columns.Add("DocRowNumber", GetType(Integer))
            .Columns.Add("LocationCode", GetType(String))
            .Columns.Add("ItemCode", GetType(String))
            .Columns.Add("ItemLot", GetType(String))
            .Columns.Add("LotDate", GetType(Date))
            .Columns.Add("PermitNo", GetType(String))
            .Columns.Add("LotEndDate", GetType(Date))
            .Columns.Add("ItemName", GetType(String))
            .Columns.Add("Measure", GetType(String))
            .Columns.Add("Quantity", GetType(Double))
            .Columns.Add("AllowanceRatio", GetType(Double))
            .Columns.Add("AllowanceQtty", GetType(Double))
            .Columns.Add("CurrencySalePriceNoVAT", GetType(Double))
            .Columns.Add("CurrencySaleAmountNoVAT", GetType(Double))
            .Columns.Add("Discount", GetType(Double))
            .Columns.Add("CurrencyDiscountedAmount", GetType(Double))
            .Columns.Add("CurrencySubTotal", GetType(Double))
            .Columns.Add("DiscountedAmount", GetType(Double))
            .Columns.Add("SubTotal", GetType(Double))
            .Columns.Add("CurrencyExciseAmount", GetType(Double))
            .Columns.Add("ExciseAmount", GetType(Double))
            .Columns.Add("CurrencyEcoTaxAmount", GetType(Double))
            .Columns.Add("EcoTaxAmount", GetType(Double))
            .Columns.Add("ItemVATValue", GetType(Double))
            .Columns.Add("BookValue", GetType(Double))
            .Columns.Add("StoreQuantity", GetType(Double))
            .Columns.Add("ItemNoForSupermarketChain", GetType(String))
            .Columns.Add("ChainUnitsCount", GetType(Integer))
            .Columns.Add("PackingType", GetType(String))
            .Columns.Add("CurrencyChainPrice", GetType(Double))
            .Columns.Add("ItemNameInternational", GetType(String))
            .Columns.Add("MeasureInternational", GetType(String))
        End With
    End Sub

    ''' <summary>
    ''' Конструира SQL запитване за входни и изходни документи
    ''' </summary>
    Private Sub FillAjurLSkladData(operType As TOperType, ByVal WHEREStatement As String)
        ' Runs the receipt totals query, then the receipt lines query, with the same filter for
        ' both, so every details row belongs to a document that can also appear in the totals
        ' table. Query columns are copied to table columns by matching names.
        Dim sql As String
        Dim trType As String = String.Empty
        Dim rData As IDataReader
        Dim newTotalRow As DataRow
        Dim stockReceiptNo As String = String.Empty
        Dim linesCounter As Integer = 1

        ' Only Delivery and Sale are mapped. Any other operation type leaves trType empty, which
        ' then appears as an empty transaction type in both queries.
        Select Case operType
            Case TOperType.Delivery
                trType = "2"
            Case TOperType.Sale
                trType = "1"
        End Select

        ' Итерация за да се получи Обща информация
        sql = GetReceiptsSQL(trType, WHEREStatement)
        ' The totals query groups operations per document, so each row read here becomes one
        ' totals row.
        rData = dbApplication.ExecuteReader(sql)
        While rData.Read
            newTotalRow = Me.tableSkladTotal.NewRow
            newTotalRow("TransactionType") = rData("TransactionType")
            newTotalRow("StockReceiptNo") = rData("StockReceiptNo")
            newTotalRow("StockReceiptType") = rData("StockReceiptType")
            newTotalRow("DocumentType") = rData("DocumentType")
            ' Values the reader reports as dates are reformatted with DATEFORMAT. Anything else,
            ' such as a null, is copied unchanged.
            If IsDate(rData("DocumentDate")) Then
                newTotalRow("DocumentDate") = CDate(rData("DocumentDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("DocumentDate") = rData("DocumentDate")
            End If
            If IsDate(rData("RegistrationDate")) Then
                newTotalRow("RegistrationDate") = CDate(rData("RegistrationDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("RegistrationDate") = rData("RegistrationDate")
            End If
            newTotalRow("LocationCode") = rData("LocationCode")
            newTotalRow("PartnerCode") = rData("PartnerCode")
            newTotalRow("DepartmentCode") = rData("DepartmentCode")
            newTotalRow("OuterLocation") = rData("OuterLocation")
            newTotalRow("Total") = rData("Total")
            newTotalRow("SubTotal") = rData("SubTotal")
            newTotalRow("CurrencyType") = rData("CurrencyType")
            newTotalRow("CurrencyTotal") = rData("CurrencyTotal")
            newTotalRow("InvoiceNumber") = rData("InvoiceNumber")
            If IsDate(rData("InvoiceDate")) Then
                newTotalRow("InvoiceDate") = CDate(rData("InvoiceDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("InvoiceDate") = rData("InvoiceDate")
            End If
            If IsDate(rData("InvoiceDueDate")) Then
                newTotalRow("InvoiceDueDate") = CDate(rData("InvoiceDueDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("InvoiceDueDate") = rData("InvoiceDueDate")
            End If
            newTotalRow("InvoicePlace") = rData("InvoicePlace")
            newTotalRow("InvoicePerson") = rData("InvoicePerson")
            newTotalRow("PartnerName") = rData("PartnerName")
            newTotalRow("PartnerAddress") = rData("PartnerAddress")
            newTotalRow("PartnerBulstat") = rData("PartnerBulstat")
            newTotalRow("PartnerVatID") = rData("PartnerVatID")
            newTotalRow("PartnerMOL") = rData("PartnerMOL")
            newTotalRow("PartnerLicence") = rData("PartnerLicence")
            newTotalRow("ShippingBillNo") = rData("ShippingBillNo")
            If IsDate(rData("ShippingBillDate")) Then
                newTotalRow("ShippingBillDate") = CDate(rData("ShippingBillDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("ShippingBillDate") = rData("ShippingBillDate")
            End If
            newTotalRow("DispatchNote") = rData("DispatchNote")
            newTotalRow("VehicleNo") = rData("VehicleNo")
            newTotalRow("Note") = rData("Note")
            newTotalRow("NoteAccounting") = rData("NoteAccounting")
            newTotalRow("AccountingNo") = rData("AccountingNo")
            newTotalRow("OrderNo") = rData("OrderNo")
            If IsDate(rData("OrderDate")) Then
                newTotalRow("OrderDate") = CDate(rData("OrderDate")).ToString(DATEFORMAT)
            Else
                ' Unlike DocumentDate above, the optional dates below fall back to DBNull. The
                ' receipt query supplies '' for them, which IsDate rejects, so these columns end
                ' up empty in the file.
                newTotalRow("OrderDate") = DBNull.Value
            End If
            newTotalRow("OrderName") = rData("OrderName")
            newTotalRow("ContractNo") = rData("ContractNo")
            If IsDate(rData("ContractDate")) Then
                newTotalRow("ContractDate") = CDate(rData("ContractDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("ContractDate") = DBNull.Value
            End If
            newTotalRow("ContractName") = rData("ContractName")
            newTotalRow("Source") = rData("Source")
            newTotalRow("SourceName") = rData("SourceName")
            newTotalRow("ClinicPath") = rData("ClinicPath")
            newTotalRow("ClinicPathName") = rData("ClinicPathName")
            If IsDate(rData("DeliveryDate")) Then
                newTotalRow("DeliveryDate") = CDate(rData("DeliveryDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("DeliveryDate") = DBNull.Value
            End If
            newTotalRow("RecipientName") = rData("RecipientName")
            newTotalRow("RecipientCardID") = rData("RecipientCardID")
            If IsDate(rData("RecipientCardIssueDate")) Then
                newTotalRow("RecipientCardIssueDate") = CDate(rData("RecipientCardIssueDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("RecipientCardIssueDate") = DBNull.Value
            End If
            newTotalRow("RecipientCardIssuedBy") = rData("RecipientCardIssuedBy")
            newTotalRow("CredentialNo") = rData("CredentialNo")
            If IsDate(rData("CredentialDate")) Then
                newTotalRow("CredentialDate") = CDate(rData("CredentialDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("CredentialDate") = DBNull.Value
            End If
            newTotalRow("IsProduction") = rData("IsProduction")
            newTotalRow("Shift") = rData("Shift")
            newTotalRow("WorkingTeam") = rData("WorkingTeam")
            newTotalRow("ControlCode") = rData("ControlCode")
            If IsDate(rData("ProductionDate")) Then
                newTotalRow("ProductionDate") = CDate(rData("ProductionDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("ProductionDate") = DBNull.Value
            End If
            newTotalRow("ControlHour") = rData("ControlHour")
            ' A sale receipt counts for the VAT book only when its document has an invoice number.
            ' The query's MIN over d.InvoiceNumber returns null only when all the document's
            ' numbers are null, so any numbered invoice sets "1".
            If newTotalRow("TransactionType").ToString = "1" AndAlso rData("InvoiceNumber") IsNot DBNull.Value Then
                newTotalRow("IncludeInVATBook") = "1"
            Else
                newTotalRow("IncludeInVATBook") = "0"
            End If
            newTotalRow("VATDepartment") = rData("VATDepartment")
            newTotalRow("DocumentType2") = rData("DocumentType2")
            newTotalRow("ItemType") = rData("ItemType")
            newTotalRow("TaxBase") = rData("TaxBase")
            newTotalRow("VATEntireTaxCredit") = rData("VATEntireTaxCredit")
            newTotalRow("TaxBase2") = rData("TaxBase2")
            newTotalRow("VATTaxBase2") = rData("VATTaxBase2")
            ' Values come straight from the reader; the receipt query supplies 0 for all of the
            ' tax base columns.
            newTotalRow("TaxBase3") = rData("VATTaxBase2")
            newTotalRow("TaxBase4") = rData("TaxBase4")
            ' Rows are added in reader order. The receipt query has no ORDER BY, so the file order
            ' follows whatever the database returns.
            Me.tableSkladTotal.Rows.Add(newTotalRow)
        End While
        ' The reader is closed before the details query runs, so only one reader is open on the
        ' connection at a time.
        rData.Close()

        ' Детайли за документ
        sql = GetSkladDetailsSQL(trType, WHEREStatement)
        ' The details query is ordered by its second column (document number), which is what the
        ' line-numbering below relies on.
        rData = Me.dbApplication.ExecuteReader(sql)
        While rData.Read
            newTotalRow = Me.tableSkladDetails.NewRow
            ' Restarts numbering whenever the document number changes. With rows for documents 5,
            ' 5 and 7, DocRowNumber becomes 1, 2 and 1. This only works because rows of one
            ' document arrive together.
            If stockReceiptNo <> CStr(rData("StockReceiptNo")) Then
                linesCounter = 1
                stockReceiptNo = CStr(rData("StockReceiptNo"))
            End If
            newTotalRow("TransactionType") = rData("TransactionType")
            newTotalRow("StockReceiptNo") = rData("StockReceiptNo")
            newTotalRow("StockReceiptType") = rData("StockReceiptType")
            newTotalRow("DocumentType") = rData("DocumentType")
            newTotalRow("DocRowNumber") = linesCounter
            newTotalRow("ItemCode") = rData("ItemCode")
            newTotalRow("Lot") = rData("Lot")
            ' A blank or whitespace-only lot is exported as "1", so every line carries a non-empty
            ' lot.
            If CStr(newTotalRow("Lot")).Trim = String.Empty Then
                newTotalRow("Lot") = "1"
            End If
            newTotalRow("PurchaseNo") = rData("PurchaseNo")
            newTotalRow("VATValue") = rData("VATValue")
            newTotalRow("Measure") = rData("Measure")
            newTotalRow("Quantity") = rData("Quantity")
            newTotalRow("QtyAsInStore") = rData("QtyAsInStore")
            newTotalRow("BookPrice") = rData("BookPrice")
            newTotalRow("BookValue") = rData("BookValue")
            newTotalRow("SalePriceNoVAT") = rData("SalePriceNoVAT")
            newTotalRow("SaleValueNoVAT") = rData("SaleValueNoVAT")
            ' Purchase price is exported only for sale transactions ("1"); other transaction types
            ' leave it empty.
            If rData("TransactionType").ToString = "1" Then
                newTotalRow("PurchasePrice") = rData("PurchasePrice")
            Else
                newTotalRow("PurchasePrice") = DBNull.Value
            End If
            ' Currency price and value, lot dates and lot end dates are not taken from the query
            ' and are always left empty.
            newTotalRow("CurrencyPrice") = DBNull.Value
            newTotalRow("CurrencyValue") = DBNull.Value
            newTotalRow("ItemName") = rData("ItemName")
            newTotalRow("LotDate") = DBNull.Value
            newTotalRow("PermitNo") = rData("PermitNo")
            newTotalRow("LotEndDate") = DBNull.Value
            newTotalRow("MeasureAsInStore") = rData("MeasureAsInStore")
            Me.tableSkladDetails.Rows.Add(newTotalRow)
            ' Incremented after the row is added, so the next line of the same document gets the
            ' following number.
            linesCounter += 1
        End While
        rData.Close()
    End Sub

    ''' <summary>
    ''' Loads invoice-type documents in two passes, mirroring FillAjurLSkladData: the invoice totals
    ''' query and then the invoice lines query, both using the same WHERE fragment. The operation
    ''' type only decides the invoice type code and whether the referenced-invoice columns are
    ''' copied.
    ''' </summary>
    Private Sub FillAjurLFacturaData(operType As TOperType, ByVal WHEREStatement As String)
        Dim sql As String
        Dim invoiceType As String = "1"
        Dim rData As IDataReader
        Dim newTotalRow As DataRow
        Dim stockReceiptNo As String = String.Empty
        Dim linesCounter As Integer = 1

        ' Starts at "1" so sale invoices, and any type not listed, are treated as ordinary
        ' invoices. Debit notes become "3" and credit notes "4"; "4" is the value that makes both
        ' queries negate amounts.
        Select Case operType
            Case TOperType.DebitNote
                invoiceType = "3"
            Case TOperType.CreditNote
                invoiceType = "4"
            Case CType(101, TOperType)
                invoiceType = "1"
        End Select

        ' Итерация за да се получи Обща информация
        sql = GetInvoicesSQL(invoiceType, WHEREStatement)
        ' The invoice query returns one row per invoice, grouped by the invoice and partner
        ' fields.
        rData = dbApplication.ExecuteReader(sql)
        While rData.Read
            newTotalRow = Me.tableFacturaTotal.NewRow
            newTotalRow("InvoiceNo") = rData("InvoiceNo")
            newTotalRow("DocumentType") = rData("DocumentType")
            ' InvoiceDate and TaxDate are copied as the reader returns them, without the
            ' DATEFORMAT conversion used for the other dates.
            newTotalRow("InvoiceDate") = rData("InvoiceDate")
            newTotalRow("TaxDate") = rData("TaxDate")
            newTotalRow("Currency") = rData("Currency")
            newTotalRow("CurrencyRate") = rData("CurrencyRate")
            newTotalRow("InvoiceType") = rData("InvoiceType")
            newTotalRow("IsExportInvoice") = rData("IsExportInvoice")
            newTotalRow("PartnerCode") = rData("PartnerCode")
            newTotalRow("PartnerName") = rData("PartnerName")
            newTotalRow("PartnerAddress") = rData("PartnerAddress")
            newTotalRow("VatID") = rData("VatID")
            newTotalRow("Bulstat") = rData("Bulstat")
            newTotalRow("PurchaseType") = rData("PurchaseType")
            newTotalRow("Reason") = rData("Reason")
            newTotalRow("VatIDInternational") = DBNull.Value
            newTotalRow("VATValueInternational") = DBNull.Value
            newTotalRow("PartnerMOL") = rData("PartnerMOL")
            newTotalRow("DistributorCode") = rData("DistributorCode")
            newTotalRow("DistributorName") = rData("DistributorName")
            newTotalRow("DistributorAddress") = rData("DistributorAddress")
            newTotalRow("DistributorVatID") = rData("DistributorVatID")
            newTotalRow("DistributorBulstat") = rData("DistributorBulstat")
            newTotalRow("InvoicePlace") = rData("InvoicePlace")
            ' Only notes reference another invoice. For ordinary invoices the reference columns
            ' are emptied and the reason set to an empty string, even though the query returns the
            ' document's external invoice fields for every row.
            Select Case operType
                Case TOperType.CreditNote, TOperType.DebitNote
                    newTotalRow("ToInvoiceNo") = rData("ToInvoiceNo")
                    newTotalRow("ToInvoiceDate") = rData("ToInvoiceDate")
                    newTotalRow("TaxNoteReason") = rData("TaxNoteReason")
                Case Else
                    newTotalRow("ToInvoiceNo") = DBNull.Value
                    newTotalRow("ToInvoiceDate") = DBNull.Value
                    newTotalRow("TaxNoteReason") = String.Empty
            End Select
            ' Holds the database payment-type ID at this point. GenerateAjurFacturaFiles later
            ' replaces it with the export code from GetPaymentType, so this column must stay an ID
            ' until then.
            newTotalRow("PaymentType") = rData("PaymentTypeID")
            ' The query returns '' for EndDate, so in practice this column is empty. The two dates
            ' below come from d.InvoiceDate and are reformatted.
            If IsDate(rData("EndDate")) Then
                newTotalRow("EndDate") = CDate(rData("EndDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("EndDate") = DBNull.Value
            End If
            If IsDate(rData("ItemsDeliveryDate")) Then
                newTotalRow("ItemsDeliveryDate") = CDate(rData("ItemsDeliveryDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("ItemsDeliveryDate") = DBNull.Value
            End If
            If IsDate(rData("RegistrationDate")) Then
                newTotalRow("RegistrationDate") = CDate(rData("RegistrationDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("RegistrationDate") = DBNull.Value
            End If
            newTotalRow("IsForSupermarketChain") = rData("IsForSupermarketChain")
            ' Supermarket-chain fields are always written as empty strings rather than nulls; both
            ' produce an empty field in the file.
            newTotalRow("ChainSupplierCode") = String.Empty
            newTotalRow("ChainOrderNo") = String.Empty
            newTotalRow("ChainStockNumber") = String.Empty
            newTotalRow("InvoiceCreatedBy") = rData("InvoiceCreatedBy")
            newTotalRow("CurrencyTotalNoVAT") = rData("CurrencyTotalNoVAT")
            newTotalRow("CurrencySubTotal") = rData("CurrencySubTotal")
            newTotalRow("CurrencyVATTotal") = rData("CurrencyVATTotal")
            newTotalRow("CurrencyPaymentTotal") = rData("CurrencyPaymentTotal")
            newTotalRow("CurrencyExciseTotal") = rData("CurrencyExciseTotal")
            newTotalRow("CurrencyEcoTaxTotal") = rData("CurrencyEcoTaxTotal")
            newTotalRow("TotalNoVAT") = rData("TotalNoVAT")
            newTotalRow("SubTotal") = rData("SubTotal")
            newTotalRow("VATTotal") = rData("VATTotal")
            newTotalRow("PaymentTotal") = rData("PaymentTotal")
            newTotalRow("ExciseTotal") = rData("ExciseTotal")
            newTotalRow("EcoTaxTotal") = rData("EcoTaxTotal")
            newTotalRow("StoreReference") = rData("StoreReference")
            ' Ordinary invoices with a number are always marked "1" for the VAT book. Notes and
            ' unnumbered invoices take the query's IncludeInVATBook, which the invoice SQL sets to
            ' 0.
            If invoiceType = "1" AndAlso rData("InvoiceNo") IsNot DBNull.Value Then
                newTotalRow("IncludeInVATBook") = "1"
            Else
                newTotalRow("IncludeInVATBook") = rData("IncludeInVATBook")
            End If

            newTotalRow("VATDepartment") = rData("VATDepartment")
            ' The VAT breakdown columns are copied as computed by the invoice query, where the
            ' whole net amount and VAT land in the first pair and the other buckets are 0.
            newTotalRow("SubTotal20VAT") = rData("SubTotal20VAT")
            newTotalRow("VatAmount20VAT") = rData("VatAmount20VAT")
            newTotalRow("SubTotal7VAT") = rData("SubTotal7VAT")
            newTotalRow("VatAmount7VAT") = rData("VatAmount7VAT")
            newTotalRow("SubTotal0VAT") = rData("SubTotal0VAT")
            newTotalRow("SubTotalVOD") = rData("SubTotalVOD")
            newTotalRow("SubTotalOther1") = rData("SubTotalOther1")
            newTotalRow("SubTotalOther2") = rData("SubTotalOther2")
            newTotalRow("SubTotalOther3") = rData("SubTotalOther3")
            newTotalRow("SubTotalOther4") = rData("SubTotalOther4")
            newTotalRow("SubTotalOther5") = rData("SubTotalOther5")
            newTotalRow("SubTotalOther6") = rData("SubTotalOther6")
            newTotalRow("SubTotalOther7") = rData("SubTotalOther7")
            newTotalRow("SubTotalOther8") = rData("SubTotalOther8")
            newTotalRow("SubTotalOther9") = rData("SubTotalOther9")
            newTotalRow("ItemType") = rData("ItemType")
            newTotalRow("IsAdvanceInvoice") = rData("IsAdvanceInvoice")
            newTotalRow("InvoiceDescription") = rData("InvoiceDescription")
            newTotalRow("StockReceiverCode") = rData("StockReceiverCode")
            newTotalRow("StockReceiverName") = rData("StockReceiverName")
            newTotalRow("City") = rData("City")
            newTotalRow("Country") = rData("Country")
            newTotalRow("Region") = rData("Region")
            newTotalRow("PostalCode") = rData("PostalCode")
            newTotalRow("Address") = rData("Address")
            newTotalRow("ContractNo") = rData("ContractNo")
            newTotalRow("ContractName") = rData("ContractName")
            If IsDate(rData("ContractDate")) Then
                newTotalRow("ContractDate") = CDate(rData("ContractDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("ContractDate") = DBNull.Value
            End If
            newTotalRow("OrderNo") = rData("OrderNo")
            newTotalRow("OrderName") = rData("OrderName")
            If IsDate(rData("OrderDate")) Then
                newTotalRow("OrderDate") = CDate(rData("OrderDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("OrderDate") = DBNull.Value
            End If
            newTotalRow("DispatchNote") = rData("DispatchNote")
            newTotalRow("VehicleNo") = rData("VehicleNo")
            newTotalRow("ShippingBillNo") = rData("ShippingBillNo")
            If IsDate(rData("ShippingBillDate")) Then
                newTotalRow("ShippingBillDate") = CDate(rData("ShippingBillDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("ShippingBillDate") = DBNull.Value
            End If
            If IsDate(rData("DeliveryDate")) Then
                newTotalRow("DeliveryDate") = CDate(rData("DeliveryDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("DeliveryDate") = DBNull.Value
            End If
            If IsDate(rData("UnshipDate")) Then
                newTotalRow("UnshipDate") = CDate(rData("UnshipDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("UnshipDate") = DBNull.Value
            End If
            newTotalRow("UnshipPlace") = rData("UnshipPlace")
            newTotalRow("StockForwardPlace") = rData("StockForwardPlace")
            newTotalRow("PaymentCondition") = rData("PaymentCondition")
            newTotalRow("DeliveryCondition") = rData("DeliveryCondition")
            ' Packing count and weights are always exported empty, regardless of the zeros the
            ' query returns.
            newTotalRow("PackingsCount") = DBNull.Value
            newTotalRow("NetWeight") = DBNull.Value
            newTotalRow("GrossWeight") = DBNull.Value
            newTotalRow("AdditionalInfo") = rData("AdditionalInfo")
            newTotalRow("CustomsFeeInfo") = rData("CustomsFeeInfo")
            newTotalRow("OriginDeclaration") = rData("OriginDeclaration")
            newTotalRow("PartnerNameInternational") = rData("PartnerNameInternational")
            newTotalRow("DistributorNameInternational") = rData("DistributorNameInternational")
            newTotalRow("CreatedByInternational") = rData("CreatedByInternational")
            newTotalRow("PartnerLicence") = rData("PartnerLicence")
            Me.tableFacturaTotal.Rows.Add(newTotalRow)
        End While
        ' Closed before the details query, so two readers are never open together.
        rData.Close()


        ' Детайли за документ
        sql = GetFacturaDetailsSQL(invoiceType, WHEREStatement)
        ' The details query is ordered by invoice number (ORDER BY 1), so all lines of one invoice
        ' are adjacent.
        rData = Me.dbApplication.ExecuteReader(sql)
        While rData.Read
            newTotalRow = Me.tableFacturaDetails.NewRow
            ' Compares trimmed numbers, so padding differences in InvoiceNo do not restart the
            ' count. Lines of invoices 12, 12 and 13 get 1, 2 and 1.
            If stockReceiptNo.Trim <> rData("InvoiceNo").ToString.Trim Then
                linesCounter = 1
                stockReceiptNo = rData("InvoiceNo").ToString
            End If
            newTotalRow("InvoiceNo") = rData("InvoiceNo")
            newTotalRow("DocumentType") = rData("DocumentType")
            newTotalRow("DocRowNumber") = linesCounter
            newTotalRow("LocationCode") = rData("LocationCode")
            newTotalRow("ItemCode") = rData("ItemCode")
            newTotalRow("ItemLot") = rData("ItemLot")
            If IsDate(rData("LotDate")) Then
                newTotalRow("LotDate") = CDate(rData("LotDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("LotDate") = DBNull.Value
            End If
            newTotalRow("PermitNo") = rData("PermitNo")
            If IsDate(rData("LotEndDate")) Then
                newTotalRow("LotEndDate") = CDate(rData("LotEndDate")).ToString(DATEFORMAT)
            Else
                newTotalRow("LotEndDate") = DBNull.Value
            End If
            newTotalRow("ItemName") = rData("ItemName")
            newTotalRow("Measure") = rData("Measure")
            newTotalRow("Quantity") = rData("Quantity")
            newTotalRow("AllowanceRatio") = rData("AllowanceRatio")
            newTotalRow("AllowanceQtty") = rData("AllowanceQtty")
            newTotalRow("CurrencySalePriceNoVAT") = rData("CurrencySalePriceNoVAT")
            newTotalRow("CurrencySaleAmountNoVAT") = rData("CurrencySaleAmountNoVAT")
            newTotalRow("Discount") = rData("Discount")
            newTotalRow("CurrencyDiscountedAmount") = rData("CurrencyDiscountedAmount")
            newTotalRow("CurrencySubTotal") = rData("CurrencySubTotal")
            newTotalRow("DiscountedAmount") = rData("DiscountedAmount")
            newTotalRow("SubTotal") = rData("SubTotal")
            newTotalRow("CurrencyExciseAmount") = rData("CurrencyExciseAmount")
            newTotalRow("ExciseAmount") = rData("ExciseAmount")
            newTotalRow("CurrencyEcoTaxAmount") = rData("CurrencyEcoTaxAmount")
            newTotalRow("EcoTaxAmount") = rData("EcoTaxAmount")
            ' Per-line VAT and chain fields are exported empty. Only ItemNoForSupermarketChain is
            ' an empty string instead of a null.
            newTotalRow("ItemVATValue") = DBNull.Value
            newTotalRow("BookValue") = rData("BookValue")
            newTotalRow("StoreQuantity") = rData("StoreQuantity")
            newTotalRow("ItemNoForSupermarketChain") = String.Empty
            newTotalRow("ChainUnitsCount") = DBNull.Value
            newTotalRow("PackingType") = DBNull.Value
            newTotalRow("CurrencyChainPrice") = DBNull.Value
            newTotalRow("ItemNameInternational") = rData("ItemNameInternational")
            newTotalRow("MeasureInternational") = rData("MeasureInternational")
            Me.tableFacturaDetails.Rows.Add(newTotalRow)
            linesCounter += 1
        End While
        rData.Close()
    End Sub

    ''' <summary>
    ''' Builds the receipt totals query: one row per document number, date, location and partner,
    ''' with amounts summed over the document's operations. The inner join with documents means
    ''' operations without a matching document row are left out.
    ''' </summary>
    Private Function GetReceiptsSQL(transactionType As String, ByRef WHEREStatement As String) As String
        ' Becomes the IsProduction literal: "1" for sale transactions and "0" for delivery or
        ' anything else.
        Dim additionalSQL As String = "0"
        Select Case transactionType
            Case "1"
                additionalSQL = "1"
            Case "2"
                additionalSQL = "0"
        End Select

        ' Total sums Qtty * PriceOut and SubTotal sums Qtty * (PriceOut - VatOut); for one line of
        ' 2 units at PriceOut 12 and VatOut 2, Total is 24 and SubTotal 20. InvoiceDueDate comes
        ' from the payments rows with the same operation type and document number. The filter
        ' fragment sits inside the WHERE clause, so it must begin with AND.
        Return String.Format("SELECT '{0}' AS TransactionType, o.Acct AS StockReceiptNo, 22 AS StockReceiptType, " &
                             "0 AS DocumentType, o.Date AS DocumentDate, o.Date AS RegistrationDate, " &
                             "obj.Code AS LocationCode, p.Code AS PartnerCode, '' AS DepartmentCode, " &
                             "'' AS OuterLocation, SUM(o.Qtty * o.PriceOut) AS Total, " &
                             "SUM(o.Qtty * (o.PriceOut - o.VatOut)) AS SubTotal, " &
                             "'{1}' AS CurrencyType, SUM(o.Qtty * o.PriceOut) AS CurrencyTotal, " &
                             "MIN(d.InvoiceNumber) AS InvoiceNumber, MIN(d.InvoiceDate) AS InvoiceDate, " &
                             "(SELECT EndDate FROM payments WHERE payments.OperType = o.OperType AND " &
                             "payments.Acct = o.Acct GROUP BY EndDate) AS InvoiceDueDate, '' AS InvoicePlace, " &
                             "'' AS InvoicePerson, p.Company AS PartnerName, p.Address AS PartnerAddress, " &
                             "p.Bulstat AS PartnerBulstat, p.TaxNo AS PartnerVatID, p.MOL AS PartnerMOL, " &
                             "'' AS PartnerLicence, '' AS ShippingBillNo, '' AS ShippingBillDate, " &
                             "'' AS DispatchNote, '' AS VehicleNo, o.Note AS [Note], '' AS NoteAccounting, " &
                             "'' AS AccountingNo, '' AS OrderNo, '' AS OrderDate, '' AS OrderName, " &
                             "'' AS ContractNo, '' AS ContractDate, '' AS ContractName, '' AS [Source], " &
                             "'' AS SourceName, '' AS ClinicPath, '' AS ClinicPathName, '' AS DeliveryDate, " &
                             "'' AS RecipientName, '' AS RecipientCardID, '' AS RecipientCardIssueDate, " &
                             "'' AS RecipientCardIssuedBy, '' AS CredentialNo, '' AS CredentialDate, " &
                             "'{2}' AS IsProduction, '' AS Shift, '' AS WorkingTeam, '' AS ControlCode, " &
                             "'' AS ProductionDate, '' AS ControlHour, '0' AS IncludeInVATBook, " &
                             "0 AS VATDepartment, 5 AS DocumentType2, " &
                             "'' AS ItemType, 0 AS TaxBase, 0 AS VATEntireTaxCredit, 0 AS TaxBase2, " &
                             "0 AS VATTaxBase2, 0 AS TaxBase3, 0 AS TaxBase4 " &
                             "FROM operations o, objects obj, partners p, documents d " &
                             "WHERE o.ObjectID = obj.ID AND o.PartnerID = p.ID {3} AND o.OperType = d.OperType AND o.Acct = d.Acct " &
                             "GROUP BY o.Acct, o.Date, obj.Code, p.Code, p.Company, p.Address, " &
                             "p.Bulstat, p.TaxNo, p.MOL, o.Note, o.OperType", transactionType, DEFAULTCURRENCY, additionalSQL, WHEREStatement)
    End Function

    ''' <summary>
    ''' Builds the receipt lines query: one row per operation joined to its good and VAT group.
    ''' BookValue is Qtty * PriceIn, SaleValueNoVAT is Qtty * PriceOut and SaleValueVAT is Qtty *
    ''' (PriceOut + VATOut). For 2 units at PriceIn 5, PriceOut 10 and VATOut 2, these are 10, 20
    ''' and 24.
    ''' </summary>
    Private Function GetSkladDetailsSQL(transactionType As String, WHEREStatement As String) As String
        ' transactionType is inserted without quotes here, unlike in the totals query, so an empty
        ' type would leave "SELECT  AS TransactionType". The filter fragment is appended after the
        ' join conditions and before ORDER BY 2.
        Return String.Format("SELECT {0} AS TransactionType, o.Acct AS StockReceiptNo, 22 AS StockReceiptType, " &
                             "0 AS DocumentType, g.Code AS ItemCode, o.Lot AS Lot, 0 AS PurchaseNo, " &
                             "vg.VATValue AS VATValue, g.Measure1 AS Measure, o.Qtty AS Quantity, " &
                             "o.Qtty AS QtyAsInStore, o.PriceIn AS BookPrice, (o.Qtty * o.PriceIn) AS BookValue, " &
                             "o.PriceOut AS SalePriceNoVAT, (o.Qtty * o.PriceOut) AS SaleValueNoVAT, " &
                             "(o.Qtty * (o.PriceOut + o.VATOut)) AS SaleValueVAT, " &
                             "g.PriceIn AS PurchasePrice, g.Name AS ItemName, ' ' AS PermitNo, " &
                             "g.Measure1 AS MeasureAsInStore " &
                             "FROM operations o, documents d, goods g, vatgroups vg " &
                             "WHERE o.GoodID = g.ID AND " &
                             "g.TaxGroup = vg.ID AND o.OperType = d.OperType AND o.Acct = d.Acct " &
                             "{1} ORDER BY 2", transactionType, WHEREStatement)
    End Function

    ''' <summary>
    ''' Builds the invoice totals query. An inner subquery collapses operations to one row per
    ''' operation type, document number and partner, with net (Total) and gross (TotalVAT) amounts.
    ''' The outer query joins those rows to documents and partners and groups them per invoice.
    ''' </summary>
    Private Function GetInvoicesSQL(invoiceType As String, ByRef WHEREStatement As String) As String
        Dim discountedAmount As String
        Dim saleAmount As String
        Dim signVariable As String = String.Empty

        ' With isVAT, net is the line's rounded gross scaled by (PriceOut - VATOut) / PriceOut.
        ' For 3 units at PriceOut 1.20 and VATOut 0.20, gross is 3.60 and net 3.00. Zero-price
        ' lines count as 0 to avoid dividing by zero.
        If isVAT Then
            discountedAmount = "SUM(CASE operations.PriceOut WHEN 0 THEN 0 " &
                               "ELSE ROUND(ROUND(operations.Qtty * operations.PriceOut, 2) * " &
                               "(operations.PriceOut - operations.VATOut) / operations.PriceOut, 2) END)"
            saleAmount = "SUM(ROUND(operations.Qtty * operations.PriceOut, 2))"
        Else
            ' Without isVAT, PriceOut is already net. Three units at PriceOut 1.00 and VATOut 0.20
            ' give net 3.00 and gross 3.60, the same totals as the VAT-mode example.
            discountedAmount = "SUM(ROUND(operations.Qtty * operations.PriceOut, 2))"
            saleAmount = "SUM(ROUND(operations.Qtty * (operations.PriceOut + operations.VATOut), 2))"
        End If

        ' Only credit notes get the minus prefix. Debit notes and invoices keep positive sums.
        If invoiceType = "4" Then signVariable = "-"

        ' With the minus prefix, VATTotal becomes "-SUM(TotalVAT) - -SUM(Total)", so 3.60 and 3.00
        ' give -0.60. The space after the middle minus matters, because "--" would start an SQL
        ' comment. Only the prefixed columns change sign; CurrencyTotalNoVAT, CurrencySubTotal,
        ' CurrencyPaymentTotal, TotalNoVAT and SubTotal20VAT stay unsigned. VatID falls back to
        ' Bulstat when the trimmed tax number is empty, using TRIM for Access and LTRIM(RTRIM())
        ' elsewhere.
        Return String.Format("SELECT d.InvoiceNumber AS InvoiceNo, 0 AS DocumentType, d.InvoiceDate AS InvoiceDate, " &
                             "d.TaxDate AS TaxDate, " &
                             "'BGN' AS [Currency], 1 AS CurrencyRate, {0} AS InvoiceType, 0 AS IsExportInvoice, " &
                             "p.Code AS PartnerCode, p.Company AS PartnerName, p.Address AS PartnerAddress, " &
                             CStr(IIf(dbApplication.DatabaseType = Database.DatabaseTypes.MSAccess, "CASE TRIM(p.TaxNo) WHEN '' THEN p.Bulstat ELSE p.TaxNo END AS VatID, ", "CASE LTRIM(RTRIM(p.TaxNo)) WHEN '' THEN p.Bulstat ELSE p.TaxNo END AS VatID, ")) &
                             "p.Bulstat AS Bulstat, 0 AS PurchaseType, '' AS Reason, '' AS VatIDInternational, " &
                             "0 AS VATValueInternational, p.MOL AS PartnerMOL, '' AS DistributorCode, " &
                             "'' AS DistributorName, '' AS DistributorAddress, '' AS DistributorVatID, " &
                             "'' AS DistributorBulstat, d.Place AS InvoicePlace, d.ExternalInvoiceNumber AS ToInvoiceNo, " &
                             "d.ExternalInvoiceDate AS ToInvoiceDate, d.Reason AS TaxNoteReason, d.PaymentType AS PaymentTypeID, " &
                             "'' AS EndDate, d.InvoiceDate AS ItemsDeliveryDate, d.InvoiceDate AS RegistrationDate, " &
                             "0 AS IsForSupermarketChain, '' AS ChainSupplierCode, '' AS ChainOrderNo, " &
                             "'' AS ChainStockNumber, d.Provider AS InvoiceCreatedBy, " &
                             "SUM(o.Total) AS CurrencyTotalNoVAT, SUM(o.Total) AS CurrencySubTotal, " &
                             "{1}SUM(o.TotalVAT) - {1}SUM(o.Total) AS CurrencyVATTotal, SUM(o.Total) AS CurrencyPaymentTotal, " &
                             "0 AS CurrencyExciseTotal, 0 AS CurrencyEcoTaxTotal, SUM(o.Total) AS TotalNoVAT, " &
                             "{1}SUM(o.Total) AS SubTotal, {1}SUM(o.TotalVAT) - {1}SUM(o.Total) AS VATTotal, " &
                             "{1}SUM(o.TotalVAT) AS PaymentTotal, 0 AS ExciseTotal, 0 AS EcoTaxTotal, " &
                             "1 AS StoreReference, 0 AS IncludeInVATBook, '' AS VATDepartment, " &
                             "SUM(o.Total) AS SubTotal20VAT, {1}SUM(o.TotalVAT) - {1}SUM(o.Total) AS VatAmount20VAT, " &
                             "0 AS SubTotal7VAT, 0 AS VatAmount7VAT, 0 AS SubTotal0VAT, 0 AS SubTotalVOD, " &
                             "0 AS SubTotalOther1, 0 AS SubTotalOther2, 0 AS SubTotalOther3, " &
                             "0 AS SubTotalOther4, 0 AS SubTotalOther5, 0 AS SubTotalOther6, " &
                             "0 AS SubTotalOther7, 0 AS SubTotalOther8, 0 AS SubTotalOther9, 'Продажба на стоки' AS ItemType, " &
                             "0 AS IsAdvanceInvoice, d.Description AS InvoiceDescription, '' AS StockReceiverCode, " &
                             "'' AS StockReceiverName, '' AS City, " &
                             "'' AS Country, '' AS Region, '' AS PostalCode, '' AS [Address], " &
                             "'' AS ContractNo, '' AS ContractName, '' AS ContractDate, '' AS OrderNo, " &
                             "'' AS OrderName, '' AS OrderDate, '' AS DispatchNote, '' AS VehicleNo, " &
                             "'' AS ShippingBillNo, '' AS ShippingBillDate, '' AS DeliveryDate, '' AS UnshipDate, " &
                             "'' AS UnshipPlace, '' AS StockForwardPlace, '' AS PaymentCondition, " &
                             "'' AS DeliveryCondition, 0 AS PackingsCount, 0 AS NetWeight, " &
                             "0 AS GrossWeight, '' AS AdditionalInfo, '' AS CustomsFeeInfo, '' AS OriginDeclaration, " &
                             "'' AS PartnerNameInternational, '' AS DistributorNameInternational, " &
                             "'' AS CreatedByInternational, '' AS PartnerLicence " &
                             "FROM documents d, (SELECT {2} AS Total, {3} AS TotalVAT, SUM(operations.Qtty * operations.VatOut) AS VATTotal, " &
                             "operations.OperType AS OperType, MIN(operations.Acct) AS Acct, operations.PartnerID AS PartnerID FROM operations GROUP BY OperType, Acct, PartnerID) o, " &
                             "partners p WHERE d.OperType = o.OperType AND d.Acct = o.Acct AND p.ID = o.PartnerID {4} " &
                             "GROUP BY d.InvoiceNumber, d.InvoiceDate, d.TaxDate, d.Description, p.Code, p.Company, " &
                             "p.Address, p.TaxNo, p.Bulstat, p.MOL, d.Place, " &
                             "d.ExternalInvoiceNumber, d.ExternalInvoiceDate, d.Reason, " &
                             "d.PaymentType, d.Provider", invoiceType, signVariable, discountedAmount, saleAmount, WHEREStatement)
    End Function

    ''' <summary>
    ''' Builds the invoice lines query: one row per operation of each selected document, with the
    ''' item, location and signed amounts. Rows are ordered by invoice number for the line-numbering
    ''' in FillAjurLFacturaData.
    ''' </summary>
    Private Function GetFacturaDetailsSQL(invoiceType As String, WHEREStatement As String) As String
        Dim salePriceNoVAT As String
        Dim saleAmountNoVAT As String
        Dim signVariable As String

        ' The unit price is restored to its value before discount by dividing by (1 -
        ' Discount/100). For example, with isVAT, PriceOut 10.80, VatOut 1.80 and Discount 10, the
        ' result is 9.00 / 0.9 = 10.00. A 100 percent discount yields 0 instead of dividing by
        ' zero. The 100.0 literal keeps the division from truncating when Discount is an integer
        ' column.
        If isVAT Then
            salePriceNoVAT = "CASE o.Discount WHEN 100 THEN 0 ELSE (o.PriceOut - o.VatOut) / (1 - (o.Discount / 100.0)) END"
            ' The line amount after discount: with isVAT the rounded gross scaled to its net
            ' share, otherwise simply Qtty * PriceOut. Zero-price lines yield 0.
            saleAmountNoVAT = "CASE o.PriceOut WHEN 0 THEN 0 " &
                                 "ELSE ROUND(o.Qtty * o.PriceOut, 2) * " &
                                 "(o.PriceOut - o.VATOut) / o.PriceOut END"
        Else
            salePriceNoVAT = "CASE o.Discount WHEN 100 THEN 0 ELSE o.PriceOut / (1 - (o.Discount / 100.0)) END"
            saleAmountNoVAT = "o.Qtty * o.PriceOut"
        End If

        ' Credit notes negate quantity and all line amounts. The unit price column stays positive,
        ' so a returned line reads as a negative quantity at a positive price.
        If invoiceType = "4" Then
            signVariable = "-"
        Else
            signVariable = String.Empty
        End If

        ' AppendLine adds a line break after each select item. Because each item already ends with
        ' a comma and space, the breaks only separate tokens and do not change the query's
        ' meaning.
        Dim sqlBuilder As New StringBuilder("SELECT ")
        sqlBuilder.AppendLine("d.InvoiceNumber AS InvoiceNo, ")
        sqlBuilder.AppendLine("0 AS DocumentType, ")
        sqlBuilder.AppendLine("obj.Code AS LocationCode, ")
        sqlBuilder.AppendLine("g.Code AS ItemCode, ")
        sqlBuilder.AppendLine("'1' AS ItemLot, ")
        sqlBuilder.AppendLine("'' AS LotDate, ")
        sqlBuilder.AppendLine("'' AS PermitNo, ")
        sqlBuilder.AppendLine("'' AS LotEndDate, ")
        sqlBuilder.AppendLine("g.Name AS ItemName, ")
        sqlBuilder.AppendLine("g.Measure1 AS Measure, ")
        sqlBuilder.AppendFormat("{0}o.Qtty AS Quantity, ", signVariable).AppendLine()
        sqlBuilder.AppendLine("0 AS AllowanceRatio, ")
        sqlBuilder.AppendLine("0 AS AllowanceQtty, ")
        sqlBuilder.AppendFormat("ROUND({0}, 7) AS CurrencySalePriceNoVAT, ", salePriceNoVAT).AppendLine()
        ' The pre-discount amount is signed quantity times the restored price, rounded to cents; 2
        ' units at 10.00 give 20.00, or -20.00 on a credit note.
        sqlBuilder.AppendFormat("ROUND({0}o.Qtty * {1}, 2) AS CurrencySaleAmountNoVAT, ", signVariable, salePriceNoVAT).AppendLine()
        sqlBuilder.AppendLine("o.Discount AS Discount, ")
        ' All four after-discount columns carry the same signed value, rounded to two places.
        sqlBuilder.AppendFormat("{0}ROUND({1}, 2) AS CurrencyDiscountedAmount, ", signVariable, saleAmountNoVAT).AppendLine()
        sqlBuilder.AppendFormat("{0}ROUND({1}, 2) AS CurrencySubTotal, ", signVariable, saleAmountNoVAT).AppendLine()
        sqlBuilder.AppendFormat("{0}ROUND({1}, 2) AS DiscountedAmount, ", signVariable, saleAmountNoVAT).AppendLine()
        sqlBuilder.AppendFormat("{0}ROUND({1}, 2) AS SubTotal, ", signVariable, saleAmountNoVAT).AppendLine()
        sqlBuilder.AppendLine("0 AS CurrencyExciseAmount, ")
        sqlBuilder.AppendLine("0 AS ExciseAmount, ")
        sqlBuilder.AppendLine("0 AS CurrencyEcoTaxAmount, ")
        sqlBuilder.AppendLine("0 AS EcoTaxAmount, ")
        sqlBuilder.AppendLine("0 AS ItemVATValue, ")
        ' Book value at purchase price, never negated, so credit-note lines keep a positive book
        ' value.
        sqlBuilder.AppendLine("ROUND(o.Qtty * o.PriceIn, 2) AS BookValue, ")
        sqlBuilder.AppendLine("0 AS StoreQuantity, ")
        sqlBuilder.AppendLine("'' AS ItemNoForSupermarketChain, ")
        sqlBuilder.AppendLine("0 AS ChainUnitsCount, ")
        sqlBuilder.AppendLine("0 AS PackingType, ")
        sqlBuilder.AppendLine("0 AS CurrencyChainPrice, ")
        sqlBuilder.AppendLine("'' AS ItemNameInternational, ")
        sqlBuilder.AppendLine("'' AS MeasureInternational ")
        ' The caller's fragment is placed after the join conditions and must start with AND. It
        ' uses d.InvoiceDate or d.InvoiceNumber, both available through the documents alias here.
        sqlBuilder.AppendFormat("FROM documents d, operations o, goods g, objects obj WHERE o.ObjecTID = obj.ID AND d.OperType = o.OperType AND d.Acct = o.Acct AND o.GoodID = g.ID {0} " &
                                "ORDER BY 1", WHEREStatement)
        Return sqlBuilder.ToString
    End Function

    ''' <summary>
    ''' Връща типа плащане в Аджур Ф
    ''' </summary>
    Private Function GetPaymentType(paymentType As TPaymentType) As Integer
        ' Maps the application's payment methods to export codes: none to 0, cash to 1, check and
        ' payment order to 2, card to 3. Any other method is also exported as 2.
        Select Case paymentType
            Case TPaymentType.None
                Return 0
            Case TPaymentType.Cash
                Return 1
            Case TPaymentType.Check, TPaymentType.PaymentOrder
                Return 2
            Case TPaymentType.Card
                Return 3
            Case Else
                Return 2
        End Select
    End Function

    ''' <summary>
    ''' An unset Date equals DateTime.MinValue, which is what the comparisons with Nothing detect.
    ''' Either bound may be missing, and with both missing no date filter is applied.
    ''' </summary>
    Private Function GetDateFilterState(docDateFrom As Date, docDateTo As Date) As EnumDocFilter
        If docDateFrom <> Nothing AndAlso docDateTo <> Nothing Then
            Return EnumDocFilter.Both
        ElseIf docDateFrom <> Nothing Then
            Return EnumDocFilter.From
        ElseIf docDateTo <> Nothing Then
            Return EnumDocFilter.To
        End If
        Return EnumDocFilter.None
    End Function

    ''' <summary>
    ''' Document numbers count as given only when greater than zero; for example, 0 and 50 yield To,
    ''' meaning "number &lt;= 50".
    ''' </summary>
    Private Function GetDocumentsFilterState(docNoFrom As Integer, docNoTo As Integer) As EnumDocFilter
        If docNoFrom > 0 AndAlso docNoTo > 0 Then
            Return EnumDocFilter.Both
        ElseIf docNoFrom > 0 Then
            Return EnumDocFilter.From
        ElseIf docNoTo > 0 Then
            Return EnumDocFilter.To
        End If
        Return EnumDocFilter.None
    End Function

    ''' <summary>
    ''' Writes the totals file before the details file. Both come from whatever the receipt Fill
    ''' calls left in the tables.
    ''' </summary>
    Private Sub GenerateAjurLSkladFiles()
        GenerateSingleFile(tableSkladTotal, STOTALFILENAME)
        GenerateSingleFile(tableSkladDetails, SDETAILFILENAME)
    End Sub

    Private Sub GenerateAjurFacturaFiles()
        Dim paymentTypesTable As DataTable
        ' Loads the payment-type table once per export, so each invoice row can look up its
        ' payment method by ID.
        Dim paymentTypes As New PaymentTypes(dbApplication, dbApplication)

        paymentTypesTable = paymentTypes.GetAvailablePaymentTypes(True)

        ' Rewrites PaymentType in place from the database ID to the export code, by finding the
        ' row whose ID matches and passing its PaymentMethod to GetPaymentType. After this loop
        ' the column no longer holds IDs, so a second ExportData call on the same object would
        ' look the codes up as IDs.
        For Each facturaRow As DataRow In tableFacturaTotal.Rows
            facturaRow("PaymentType") = GetPaymentType(paymentTypesTable.
                Select("ID=" & CInt(facturaRow("PaymentType"))).
                FirstOrDefault()("PaymentMethod"))
        Next

        ' Written only after the loop above, so the file carries the export codes rather than the
        ' database IDs.
        GenerateSingleFile(tableFacturaTotal, RTOTALFILENAME)
        GenerateSingleFile(tableFacturaDetails, RDETAILFILENAME)
    End Sub

    ''' <summary>
    ''' Serializes one DataTable as text. Each row becomes a line of field values in column order,
    ''' separated by FIELDDELIMITER and closed by LINEDELIMITER. Values are not escaped, so a value
    ''' that contains "|" or ";" shifts the fields that follow it.
    ''' </summary>
    Private Sub GenerateSingleFile(ByRef table As DataTable, fileName As String)
        ' Code page 1251 is the Windows Cyrillic code page, so Cyrillic partner and item names are
        ' written as single bytes in that encoding.
        Dim codePageEncoding As Encoding = Encoding.GetEncoding(1251)
        ' Append is False, so an existing file of the same name in the application data folder is
        ' replaced.
        Dim file As New StreamWriter(Path.Combine(GetApplicationDataPath(), fileName), False, codePageEncoding)
        Dim recordValue As String

        For Each row As DataRow In table.Rows
            For i As Integer = 0 To table.Columns.Count - 1
                ' Null fields become empty text, so a missing value still takes its position
                ' between delimiters.
                If row(i) Is DBNull.Value Then
                    recordValue = String.Empty
                Else
                    ' Non-null values are converted with CStr, so numbers and dates take the
                    ' current culture's default text form.
                    recordValue = CStr(row(i))
                End If

                ' No delimiter after the last column. A row holding "A", null and "5" is written
                ' as "A||5" before the line delimiter.
                If i = table.Columns.Count - 1 Then
                    file.Write(recordValue)
                Else
                    file.Write(recordValue & FIELDDELIMITER)
                End If
            Next
            ' Adds ";" and then a line break, so a table with no rows produces an empty file.
            file.WriteLine(LINEDELIMITER)
        Next

        ' Closing flushes the buffered text to disk. Until then the file may be incomplete.
        file.Close()
    End Sub

End Class
End Namespace
