' Turns sales invoices, credit notes and debit notes, plus optionally their payments, into
' pipe-delimited text files. Each public Fill method turns a date range or a document-number range
' into a positional SQL filter. FillHeaderData then adds one header row per invoice number and
' FillDetailsData adds one row per operation line, each into its own shared DataTable. When the
' constructor enables payments, the date-range Fill methods for invoices and credit notes also
' load a third, payments table. Rows build up across Fill calls, so several document types can be
' gathered before one ExportData call. ExportData writes each header followed by its detail lines
' into the file for its document type, then writes the payments file.
Imports System.Data
Imports System.IO
Imports System.Text

Namespace WarehousePro
    ''' <summary>
    ''' The three DataTables are created on first use and never cleared. Every Fill call therefore
    ''' adds to what earlier calls loaded, and a single ExportData call writes all of it.
    ''' </summary>
    Public Class ExportToBN_v3
        Implements IAccountingExport

        ''' <summary>
        ''' Source of every reader used by the Fill methods; all queries pass "?" placeholders with
        ''' an ordered parameter array.
        ''' </summary>
        Private dbApplication As Telbebex.Data.Database
        ''' <summary>
        ''' One row per invoice number, with the "H" marker. Its column order is the field order of
        ''' every header line written to the files.
        ''' </summary>
        Private tableHeaderData As DataTable
        ''' <summary>
        ''' One row per operation line, with the "D" marker. ExportData matches these rows to
        ''' headers by InvoiceNo.
        ''' </summary>
        Private tableDetailsData As DataTable
        ''' <summary>
        ''' Separates fields within a line. It is written between fields only, so a line never ends
        ''' with it.
        ''' </summary>
        Private Const fieldSplitter As String = "|"

        ''' <summary>
        ''' Gives eight digits, year then month then day, with no separators.
        ''' </summary>
        Private Const DATEFORMAT As String = "yyyyMMdd"
        ''' <summary>
        ''' Quantities always get three decimals, for example 2 becomes 2.000; the decimal separator
        ''' follows the current culture.
        ''' </summary>
        Private Const QTYFORMAT As String = "0.000"
        ''' <summary>
        ''' Prices and amounts always get four decimals, for example 180 becomes 180.0000.
        ''' </summary>
        Private Const PRICEANDAMOUNTFORMAT As String = "0.0000"

        ''' <summary>
        ''' Set once in the constructor; it decides whether tablePayments exists and whether the
        ''' fill and export steps touch it.
        ''' </summary>
        Private exportPayments As Boolean
        ''' <summary>
        ''' Output names are relative paths, so the files land in the process's current directory
        ''' unless a caller sets a full path before ExportData.
        ''' </summary>
        Private _salesFileName As String = "PRODAJBI.TXT"
        Private _debitNotesFileName As String = "DEBITNOTES.TXT"
        Private _creditNotesFileName As String = "CREDITNOTES.TXT"
        Private _paymentsFileName As String = "PAYMENTS.TXT"
        Private fileName As String
        ''' <summary>
        ''' Exists only when the constructor received True for payments; both payment fill methods
        ''' add rows to it.
        ''' </summary>
        Private tablePayments As DataTable

        ''' <summary>
        ''' The payments table has to be created here, because FillPaymentsData and
        ''' FillCreditNotesPaymentData add rows without checking that it exists.
        ''' </summary>
        Public Sub New(dbApp As Telbebex.Data.Database, expPaym As Boolean)
            dbApplication = dbApp
            ExportFileName = String.Empty
            exportPayments = expPaym

            If expPaym Then
                InitPaymentsTable()
            End If
        End Sub

        Public Property ExportFileName() As String Implements IAccountingExport.ExportFileName
            Get
                Return fileName
            End Get
            Set(ByVal value As String)
                fileName = value
            End Set
        End Property

#Region "Export file names"
        Public Property SalesFileName As String
            Get
                Return _salesFileName
            End Get
            Set(value As String)
                _salesFileName = value
            End Set
        End Property

        Public Property DebitNotesFileName As String
            Get
                Return _debitNotesFileName
            End Get
            Set(value As String)
                _debitNotesFileName = value
            End Set
        End Property

        Public Property CreditNotesFileName As String
            Get
                Return _creditNotesFileName
            End Get
            Set(value As String)
                _creditNotesFileName = value
            End Set
        End Property

        Public Property PaymentsFileName As String
            Get
                Return _paymentsFileName
            End Get
            Set(value As String)
                _paymentsFileName = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Loads invoices of operation types 2 and 16 dated within the range. Date.MinValue for
        ''' either bound leaves that side open.
        ''' </summary>
        Public Sub FillSaleInvoiceData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            Dim filterDoc As String
            Dim parameters As Object()

            ' Picks the filter text and the parameter array together. The "?" placeholders are
            ' positional, so the two operation types must come first, followed by the dates in the
            ' order the filter uses them.
            Select Case GetDateFilterState(dateFrom, dateTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND d.InvoiceDate BETWEEN ? AND ?"
                    ' With both bounds set, the array reads type, type, from, to, matching the two
                    ' IN placeholders and then BETWEEN.
                    parameters = New Object() {2, 16, dateFrom, dateTo}
                Case EnumDocFilter.From
                    filterDoc = " AND d.InvoiceDate >= ?"
                    parameters = New Object() {2, 16, dateFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND d.InvoiceDate <= ?"
                    parameters = New Object() {2, 16, dateTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {2, 16}
            End Select

            ' The header query has no WHERE of its own, so it gets " WHERE". The details query
            ' already joins its tables in a WHERE clause, so it gets " AND". Both receive the same
            ' parameter array.
            Dim whereStatement As String = " WHERE d.OperType IN (?, ?)" & filterDoc
            FillHeaderData("1", whereStatement, parameters)

            whereStatement = " AND d.OperType IN (?, ?)" & filterDoc
            FillDetailsData(False, whereStatement, parameters)

            ' Only this date-range overload loads payments, and it uses the same date bounds,
            ' which are applied to the payment date.
            If exportPayments Then
                FillPaymentsData(dateFrom, dateTo)
            End If
        End Sub

        ''' <summary>
        ''' Works like the date overload but filters on the invoice number cast to float. The
        ''' comparison is numeric: "0000120" counts as 120 and falls inside a range of 100 to 150.
        ''' </summary>
        Public Sub FillSaleInvoiceData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
                Case EnumDocFilter.Both
                    filterDoc = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    parameters = New Object() {2, 16, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    filterDoc = "AND CAST(d.InvoiceNumber AS float) >= ?"
                    parameters = New Object() {2, 16, docNoFrom}
                Case EnumDocFilter.To
                    filterDoc = "AND CAST(d.InvoiceNumber AS float) <= ?"
                    parameters = New Object() {2, 16, docNoTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {2, 16}
            End Select

            Dim whereStatement As String = " WHERE d.OperType IN (?, ?)" & filterDoc
            FillHeaderData("1", whereStatement, parameters)

            whereStatement = " AND d.OperType IN (?, ?)" & filterDoc
            FillDetailsData(False, whereStatement, parameters)
        End Sub

        ''' <summary>
        ''' Loads documents of operation type 27 as header type "2". FillHeaderData negates their
        ''' header SubTotal.
        ''' </summary>
        Public Sub FillCreditNoteData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDateFilterState(dateFrom, dateTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND d.InvoiceDate BETWEEN ? AND ?"
                    parameters = New Object() {27, dateFrom, dateTo}
                Case EnumDocFilter.From
                    filterDoc = " AND d.InvoiceDate >= ?"
                    parameters = New Object() {27, dateFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND d.InvoiceDate <= ?"
                    parameters = New Object() {27, dateTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {27}
            End Select

            Dim whereStatement As String = " WHERE d.OperType = ?" & filterDoc
            FillHeaderData("2", whereStatement, parameters)

            whereStatement = " AND d.OperType = ?" & filterDoc
            ' True makes FillDetailsData negate quantity and row subtotal and leave the line
            ' discount amount positive, the reverse of invoices.
            FillDetailsData(True, whereStatement, parameters)

            If exportPayments Then
                ' Credit-note payments go through their own query, which stores each paid amount
                ' negated.
                FillCreditNotesPaymentData(dateFrom, dateTo)
            End If
        End Sub

        ''' <summary>
        ''' Number-range form for operation type 27; it loads no payments.
        ''' </summary>
        Public Sub FillCreditNoteData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    parameters = New Object() {27, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    filterDoc = " AND CAST(d.InvoiceNumber AS float) >= ?"
                    parameters = New Object() {27, docNoFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND CAST(d.InvoiceNumber AS float) <= ?"
                    parameters = New Object() {27, docNoTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {27}
            End Select

            Dim whereStatement As String = " WHERE d.OperType = ?" & filterDoc
            FillHeaderData("2", whereStatement, parameters)

            whereStatement = " AND d.OperType = ?" & filterDoc
            FillDetailsData(True, whereStatement, parameters)
        End Sub

        ''' <summary>
        ''' Loads documents of operation type 26 as header type "3". Details use the invoice sign
        ''' rules: positive quantity, negative line discount.
        ''' </summary>
        Public Sub FillDebitNoteData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDateFilterState(dateFrom, dateTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND d.InvoiceDate BETWEEN ? AND ?"
                    parameters = New Object() {26, dateFrom, dateTo}
                Case EnumDocFilter.From
                    filterDoc = " AND d.InvoiceDate >= ?"
                    parameters = New Object() {26, dateFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND d.InvoiceDate <= ?"
                    parameters = New Object() {26, dateTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {26}
            End Select

            Dim whereStatement As String = " WHERE d.OperType = ?" & filterDoc
            FillHeaderData("3", whereStatement, parameters)

            whereStatement = " AND d.OperType = ?" & filterDoc
            FillDetailsData(False, whereStatement, parameters)
        End Sub

        ''' <summary>
        ''' Number-range form for operation type 26, built the same way as the date form.
        ''' </summary>
        Public Sub FillDebitNoteData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    parameters = New Object() {26, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    filterDoc = " AND CAST(d.InvoiceNumber AS float) >= ?"
                    parameters = New Object() {26, docNoFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND CAST(d.InvoiceNumber AS float) <= ?"
                    parameters = New Object() {26, docNoTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {26}
            End Select

            Dim whereStatement As String = " WHERE d.OperType = ?" & filterDoc
            FillHeaderData("3", whereStatement, parameters)

            whereStatement = " AND d.OperType = ?" & filterDoc
            FillDetailsData(False, whereStatement, parameters)
        End Sub

        ''' <summary>
        ''' Requires at least one earlier Fill call, because the header and details tables are only
        ''' created there. It writes every accumulated header, each followed by its detail lines.
        ''' </summary>
        Public Sub ExportData() Implements IAccountingExport.ExportData
            Dim detailsView As New DataView(tableDetailsData)
            Dim swSalesInvoice As StreamWriter = Nothing
            Dim swCreditNote As StreamWriter = Nothing
            Dim swDebitNote As StreamWriter = Nothing
            Dim fileStream As StreamWriter = Nothing

            Try
            ' Headers arrive ordered by invoice number within each Fill call, and calls are
            ' appended in the order they were made, so the file order follows that.
            For Each row As DataRow In tableHeaderData.Rows
                Dim docType As Integer = CInt(row("DocumentType"))

                ' Each writer opens on the first header of its type. A file is created or
                ' overwritten only if that document type is present. Types other than 1, 2 and 3
                ' reuse whichever writer was chosen last.
                Select Case docType
                    Case 1
                        If swSalesInvoice Is Nothing Then
                            ' False truncates any existing file instead of appending to it.
                            swSalesInvoice = New StreamWriter(Me.SalesFileName, False)
                        End If
                        fileStream = swSalesInvoice
                    Case 2
                        If swCreditNote Is Nothing Then
                            swCreditNote = New StreamWriter(Me.CreditNotesFileName, False)
                        End If
                        fileStream = swCreditNote
                    Case 3
                        If swDebitNote Is Nothing Then
                            swDebitNote = New StreamWriter(Me.DebitNotesFileName, False)
                        End If
                        fileStream = swDebitNote
                End Select

                WriteDataRowToFile(fileStream, row)

                ' Limits the view to detail rows with the same invoice number, so each header is
                ' followed directly by its own lines.
                detailsView.RowFilter = "InvoiceNo = '" & CStr(row("InvoiceNo")) & "'"
                For Each rowView As DataRowView In detailsView
                    WriteDataRowToFile(fileStream, rowView.Row)
                Next
            Next

            Finally
            ' These close in the Finally block so that partially written files are released even
            ' when a write or a conversion throws.
            If swSalesInvoice IsNot Nothing Then swSalesInvoice.Close()
            If swCreditNote IsNot Nothing Then swCreditNote.Close()
            If swDebitNote IsNot Nothing Then swDebitNote.Close()
            End Try

            detailsView.Dispose()

            ' The payments file is written only after the document files are closed.
            If exportPayments Then
                ExportPaymentsData()
            End If
        End Sub

        ''' <summary>
        ''' Writes every payments row as one line in tablePayments column order: type, document
        ''' number, date, user code, partner identifier, account, amount and invoice number.
        ''' </summary>
        Private Sub ExportPaymentsData()
            ' Code page 1251 is used only for the payments file; the document writers use
            ' StreamWriter's default encoding.
            Dim encoding As Encoding = System.Text.Encoding.GetEncoding(1251)
            Dim fieldValue As String
            Dim swPayments As New StreamWriter(PaymentsFileName, False, encoding)

            Try
            With tablePayments
                For Each row As DataRow In .Rows
                    For i As Integer = 0 To .Columns.Count - 1
                        fieldValue = If(row.IsNull(i), String.Empty, CStr(row(i)))

                        Select Case row.Table.Columns(i).ColumnName
                            ' DocDate is a string column holding the converted payment date. It is
                            ' parsed back here and reformatted as yyyyMMdd.
                            Case "DocDate" : fieldValue = CDate(row(i)).ToString(DATEFORMAT)
                            ' A credit-note payment of 50 is already stored as -50 and is written
                            ' as -50.0000.
                            Case "PaidAmount" : fieldValue = Format(CDbl(row(i)), PRICEANDAMOUNTFORMAT)
                        End Select

                        ' Appends the separator after every field except the last.
                        If i = .Columns.Count - 1 Then
                            swPayments.Write(fieldValue)
                        Else
                            swPayments.Write(fieldValue & fieldSplitter)
                        End If
                    Next i

                    swPayments.WriteLine()
                Next
            End With

            Finally
            swPayments.Close()
            End Try
        End Sub

#Region "Purchase"
        Public Sub FillPurchaseInvoiceData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

        End Sub

        Public Sub FillPurchaseInvoiceData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

        End Sub

        Public Sub FillPurchaseReceiptData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData

        End Sub

        Public Sub FillPurchaseReceiptData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData

        End Sub

        Public Sub FillSaleReceiptData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillSaleReceiptData

        End Sub

        Public Sub FillSaleReceiptData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData

        End Sub

        Public Sub FillReceivedCreditNoteData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData

        End Sub

        Public Sub FillReceivedCreditNoteData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData

        End Sub

        Public Sub FillReceivedDebitNoteData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData

        End Sub

        Public Sub FillReceivedDebitNoteData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData

        End Sub
#End Region

#Region "Private methods"
        ''' <summary>
        ''' Adds one header row per distinct invoice number. docType becomes a literal DocumentType
        ''' column in the query, and ExportData uses that column to pick the output file.
        ''' </summary>
        Private Sub FillHeaderData(docType As String, WHEREStatement As String, parameters As Object())
            Dim sqlCommand As String
            Dim dataReader As IDataReader
            Dim rowInvoice As DataRow = Nothing
            Dim discountAmount As Double
            Dim prevInvoiceNo As String = String.Empty
            Dim changeSignPrefix As String = String.Empty

            ' Only credit notes, type "2", get a minus sign, and it is placed in front of the
            ' SubTotal subquery only.
            If docType = "2" Then
                changeSignPrefix = "-"
            End If

            ' SubTotal sums quantity times PriceOut, the net price, across the document's
            ' operations. DiscountAmount rebuilds the gross price as PriceOut / (1 - Discount/100)
            ' and takes Discount percent of it. For example, quantity 2 at PriceOut 90 with 10%
            ' discount gives SubTotal 180 and DiscountAmount 20. A line with 100% discount
            ' contributes 0, which avoids dividing by zero.
            sqlCommand = String.Format("SELECT 'H' AS RowHeader, d.InvoiceNumber AS InvoiceNo, d.InvoiceDate AS InvoiceDate, " & _
                                       "(SELECT u.Code FROM users u, operations o WHERE o.OperatorID = u.ID AND o.OperType = d.OperType AND o.Acct = d.Acct GROUP BY u.Code, o.OperType) AS UserCode, " & _
                                       "(SELECT p.Bulstat FROM partners p, operations o WHERE o.PartnerID = p.ID AND o.OperType = d.OperType AND o.Acct = d.Acct GROUP BY p.Bulstat, o.OperType) AS CustomerBulstat, " & _
                                       "{0}(SELECT SUM(o.Qtty * o.PriceOut) FROM operations o WHERE o.OperType = d.OperType AND o.Acct = d.Acct) AS SubTotal, " & _
                                       "(SELECT SUM(CASE o.Discount WHEN 100 THEN 0 ELSE (o.Qtty * (o.PriceOut / (1 - (o.Discount / 100.0)))) * o.Discount / 100 END) FROM operations o WHERE o.OperType = d.OperType AND o.Acct = d.Acct) AS DiscountAmount, '" & docType & "' AS DocumentType " & _
                                       "FROM documents d{1} " &
                                       "ORDER BY d.InvoiceNumber", changeSignPrefix, WHEREStatement)


            dataReader = dbApplication.ExecuteReader(sqlCommand, parameters)

            ' The table is created only once, so later calls append to the same rows.
            If tableHeaderData Is Nothing Then InitHeaderTable()

            Do While dataReader.Read()
                ' SUM over no operations returns NULL, which is stored as 0 so that the later
                ' additions and the formatting can convert it.
                If dataReader("DiscountAmount") Is DBNull.Value Then
                    discountAmount = 0
                Else
                    discountAmount = CDbl(dataReader("DiscountAmount"))
                End If

                ' Consecutive rows with the same invoice number are merged into one header. The
                ' first row supplies date, user, customer and type, and later rows only add to the
                ' totals.
                If prevInvoiceNo <> CStr(dataReader("InvoiceNo")) Then
                    rowInvoice = tableHeaderData.NewRow()
                    rowInvoice("RowHeader") = dataReader("RowHeader")
                    rowInvoice("InvoiceNo") = dataReader("InvoiceNo")
                    rowInvoice("InvoiceDate") = dataReader("InvoiceDate")
                    rowInvoice("UserCode") = dataReader("UserCode")
                    rowInvoice("CustomerBulstat") = dataReader("CustomerBulstat")
                    rowInvoice("SubTotal") = dataReader("SubTotal")
                    rowInvoice("DiscountAmount") = discountAmount
                    rowInvoice("DocumentType") = dataReader("DocumentType")
                    tableHeaderData.Rows.Add(rowInvoice)
                Else
                    ' The columns are untyped and hold strings, so the running totals are
                    ' converted back with CDbl before adding.
                    rowInvoice("SubTotal") = CDbl(rowInvoice("SubTotal")) + CDbl(dataReader("SubTotal"))
                    rowInvoice("DiscountAmount") = CDbl(rowInvoice("DiscountAmount")) + discountAmount
                End If
                prevInvoiceNo = CStr(dataReader("InvoiceNo"))
            Loop
            dataReader.Close()
        End Sub

        ''' <summary>
        ''' Adds one row per operation line. The same WHERE fragment and parameters as the header
        ''' query make both tables cover the same documents.
        ''' </summary>
        Private Sub FillDetailsData(isCreditNote As Boolean, WHEREStatement As String, parameters As Object())
            Dim sqlCommand As String
            Dim changeSignPrefix As String = String.Empty
            Dim changeSignPostfix As String = "-"
            Dim dataReader As IDataReader

            ' The sign rule differs by type. For invoices and debit notes, quantity and row
            ' subtotal stay positive and the line discount amount is negated. For credit notes,
            ' quantity and row subtotal are negated and the discount stays positive.
            If isCreditNote Then
                changeSignPrefix = "-"
                changeSignPostfix = String.Empty
            End If

            ' SalePrice is the gross unit price before discount. For example, PriceOut 90 at 10%
            ' discount gives 100. With quantity 2, RowSubTotal is 200 and DiscountAmount is 20
            ' (written as -20 on an invoice). A 100% discount yields 0 for price, subtotal and
            ' discount instead of a division by zero.
            sqlCommand = String.Format("SELECT 'D' AS RowHeader, d.InvoiceNumber AS InvoiceNo, u.Code AS UserCode, g.Code AS ItemCode, " & _
                                       "{0}o.Qtty AS Quantity, " & _
                                       "CASE o.Discount WHEN 100 THEN 0 ELSE o.PriceOut / (1 - (o.Discount / 100.0)) END AS SalePrice, " & _
                                       "{0}CASE o.Discount WHEN 100 THEN 0 ELSE (o.Qtty * (o.PriceOut / (1 - (discount / 100.0)))) END AS RowSubTotal, o.Discount AS Discount, " & _
                                       "{1}CASE o.Discount WHEN 100 THEN 0 ELSE ((o.Qtty * (o.PriceOut / (1 - (o.Discount / 100.0)))) * Discount / 100) END AS DiscountAmount " & _
                                       "FROM documents d, operations o, users u, goods g " & _
                                       "WHERE d.OperType = o.OperType " & _
                                       "AND d.Acct = o.Acct " & _
                                       "AND u.ID = o.OperatorID " & _
                                       "AND g.ID = o.GoodID{2}", changeSignPrefix, changeSignPostfix, WHEREStatement)

            dataReader = dbApplication.ExecuteReader(sqlCommand, parameters)

            ' Created on first use, like the header table.
            If tableDetailsData Is Nothing Then InitDetailsTable()

            Do While dataReader.Read()
                Dim rowInvoiceItem As DataRow
                rowInvoiceItem = tableDetailsData.NewRow()
                rowInvoiceItem("RowHeader") = dataReader("RowHeader")
                rowInvoiceItem("InvoiceNo") = dataReader("InvoiceNo")
                rowInvoiceItem("UserCode") = dataReader("UserCode")
                rowInvoiceItem("ItemCode") = dataReader("ItemCode")
                rowInvoiceItem("Quantity") = dataReader("Quantity")
                rowInvoiceItem("SalePrice") = dataReader("SalePrice")
                rowInvoiceItem("RowSubTotal") = dataReader("RowSubTotal")
                rowInvoiceItem("Discount") = dataReader("Discount")
                rowInvoiceItem("DiscountAmount") = dataReader("DiscountAmount")
                tableDetailsData.Rows.Add(rowInvoiceItem)
            Loop
            dataReader.Close()
        End Sub

        ''' <summary>
        ''' Adds payments of mode 1 for operation types 2 and 16, filtered on the payment date with
        ''' the same open-bound rules as the documents.
        ''' </summary>
        Private Sub FillPaymentsData(dateFrom As Date, dateTo As Date)
            Dim payReader As IDataReader
            Dim sqlCommand As String
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDateFilterState(dateFrom, dateTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND pay.Date BETWEEN ? AND ?"
                    parameters = New Object() {2, 16, dateFrom, dateTo}
                Case EnumDocFilter.From
                    filterDoc = " AND pay.Date >= ?"
                    parameters = New Object() {2, 16, dateFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND pay.Date <= ?"
                    parameters = New Object() {2, 16, dateTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {2, 16}
            End Select

            ' Parameters again bind in order: the two operation types first, then the date bounds.
            sqlCommand = "SELECT pay.Type AS PaymentType, [Date] AS PaymentDate, u.Code AS UserCode, p.Bulstat AS PartnerBulstat, " & _
                         "pay.Qtty AS PaidAmount, d.InvoiceNumber AS InvoiceNo " & _
                         "FROM payments pay, documents d, users u, partners p " & _
                         "WHERE pay.OperType = d.OperType " & _
                         "AND pay.Acct = d.Acct " & _
                         "AND pay.Mode = 1 " & _
                         "AND pay.UserID = u.ID " & _
                         "AND pay.PartnerID = p.ID " & _
                         "AND pay.OperType IN (?, ?) " & filterDoc


            payReader = dbApplication.ExecuteReader(sqlCommand, parameters)

            Do While payReader.Read()
                Dim paymentRow As DataRow = tablePayments.NewRow()
                paymentRow("PaymentType") = payReader("PaymentType")
                paymentRow("DocNo") = payReader("InvoiceNo")
                paymentRow("DocDate") = payReader("PaymentDate")
                paymentRow("UserCode") = payReader("UserCode")
                paymentRow("PartnerBulstat") = payReader("PartnerBulstat")
                ' The account field is the payment type followed by the user code as text. For
                ' example, type 1 with user code "05" gives "105".
                paymentRow("PaymentAccount") = CStr(payReader("PaymentType")) & CStr(payReader("UserCode"))
                paymentRow("PaidAmount") = payReader("PaidAmount")
                paymentRow("InvoiceNo") = payReader("InvoiceNo")

                tablePayments.Rows.Add(paymentRow)
            Loop

            payReader.Close()
        End Sub

        ''' <summary>
        ''' Same as FillPaymentsData but for operation type 27. It adds rows to the same payments
        ''' table.
        ''' </summary>
        Private Sub FillCreditNotesPaymentData(dateFrom As Date, dateTo As Date)
            Dim payReader As IDataReader
            Dim sqlCommand As String
            Dim filterDoc As String
            Dim parameters As Object()

            Select Case GetDateFilterState(dateFrom, dateTo)
                Case EnumDocFilter.Both
                    filterDoc = " AND pay.Date BETWEEN ? AND ?"
                    parameters = New Object() {27, dateFrom, dateTo}
                Case EnumDocFilter.From
                    filterDoc = " AND pay.Date >= ?"
                    parameters = New Object() {27, dateFrom}
                Case EnumDocFilter.To
                    filterDoc = " AND pay.Date <= ?"
                    parameters = New Object() {27, dateTo}
                Case Else
                    filterDoc = String.Empty
                    parameters = New Object() {27}
            End Select

            sqlCommand = "SELECT pay.Type AS PaymentType, [Date] AS PaymentDate, u.Code AS UserCode, p.Bulstat AS PartnerBulstat, " & _
                         "pay.Qtty AS PaidAmount, d.InvoiceNumber AS InvoiceNo " & _
                         "FROM payments pay, documents d, users u, partners p " & _
                         "WHERE pay.OperType = d.OperType " & _
                         "AND pay.Acct = d.Acct " & _
                         "AND pay.Mode = 1 " & _
                         "AND pay.UserID = u.ID " & _
                         "AND pay.PartnerID = p.ID " & _
                         "AND pay.OperType = ?" & filterDoc


            payReader = dbApplication.ExecuteReader(sqlCommand, parameters)

            Do While payReader.Read()
                Dim paymentRow As DataRow = tablePayments.NewRow()
                paymentRow("PaymentType") = payReader("PaymentType")
                paymentRow("DocNo") = payReader("InvoiceNo")
                paymentRow("DocDate") = payReader("PaymentDate")
                paymentRow("UserCode") = payReader("UserCode")
                paymentRow("PartnerBulstat") = payReader("PartnerBulstat")
                paymentRow("PaymentAccount") = CStr(payReader("PaymentType")) & CStr(payReader("UserCode"))
                ' Paid amounts are negated so that credit-note payments come out with the opposite
                ' sign. For example, 50 is stored as -50.
                paymentRow("PaidAmount") = -CDbl(payReader("PaidAmount"))
                paymentRow("InvoiceNo") = payReader("InvoiceNo")

                tablePayments.Rows.Add(paymentRow)
            Loop

            payReader.Close()
        End Sub

        ''' <summary>
        ''' Date.MinValue means no bound. Both set gives Both, only the start gives From, only the
        ''' end gives To, and neither gives None.
        ''' </summary>
        Private Function GetDateFilterState(docDateFrom As Date, docDateTo As Date) As EnumDocFilter
            If docDateFrom <> Date.MinValue AndAlso docDateTo <> Date.MinValue Then
                Return EnumDocFilter.Both
            ElseIf docDateFrom <> Date.MinValue Then
                Return EnumDocFilter.From
            ElseIf docDateTo <> Date.MinValue Then
                Return EnumDocFilter.To
            End If

            Return EnumDocFilter.None
        End Function

        ''' <summary>
        ''' Numbers of zero or below mean no bound. For example, from 100 and to 0 gives From, which
        ''' becomes "&gt;= ?" with 100 as the last parameter.
        ''' </summary>
        Private Function GetDocumentsFilterState(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) As EnumDocFilter
            If docNoFrom > 0 AndAlso docNoTo > 0 Then
                Return EnumDocFilter.Both
            ElseIf docNoFrom > 0 Then
                Return EnumDocFilter.From
            ElseIf docNoTo > 0 Then
                Return EnumDocFilter.To
            Else
                Return EnumDocFilter.None
            End If
        End Function

        ''' <summary>
        ''' Writes every column of the row in table order, turning nulls into empty fields, and ends
        ''' the line. Headers and details share this method, so their column order is their file
        ''' layout.
        ''' </summary>
        Private Sub WriteDataRowToFile(ByRef sw As StreamWriter, row As DataRow)
            Dim fieldValue As String

            With row
                For i As Integer = 0 To .Table.Columns.Count - 1
                    fieldValue = If(row.IsNull(i), String.Empty, CStr(row(i)))

                    ' The format is chosen by column name. A column with none of these names is
                    ' written with CStr unchanged, as are the codes, the document numbers and the
                    ' Discount percentage.
                    Select Case .Table.Columns(i).ColumnName
                        ' Header dates sit in a string column and are parsed back here before
                        ' being written as yyyyMMdd.
                        Case "InvoiceDate" : fieldValue = CDate(row(i)).ToString(DATEFORMAT)
                        Case "Quantity" : fieldValue = Format(CDbl(row(i)), QTYFORMAT)
                        Case "SalePrice", "SubTotal", "RowSubTotal", "DiscountAmount" : fieldValue = Format(CDbl(row(i)), PRICEANDAMOUNTFORMAT)
                    End Select

                    If i = .Table.Columns.Count - 1 Then
                        sw.Write(fieldValue)
                    Else
                        sw.Write(fieldValue & fieldSplitter)
                    End If
                Next
            End With
            ' Each row becomes exactly one line, terminated here once all fields are written.
            sw.WriteLine()
        End Sub

        ''' <summary>
        ''' Columns added without a type default to String, so every value is stored as text. The
        ''' order of these columns is the order of the header fields in the file.
        ''' </summary>
        Private Sub InitHeaderTable()
            tableHeaderData = New DataTable("HeaderData")
            tableHeaderData.Columns.Add("RowHeader")
            tableHeaderData.Columns.Add("InvoiceNo")
            tableHeaderData.Columns.Add("InvoiceDate")
            tableHeaderData.Columns.Add("UserCode")
            tableHeaderData.Columns.Add("CustomerBulstat")
            tableHeaderData.Columns.Add("SubTotal")
            tableHeaderData.Columns.Add("DiscountAmount")
            tableHeaderData.Columns.Add("DocumentType")
        End Sub

        ''' <summary>
        ''' Same untyped layout for detail lines. Detail rows have no date column, so only the
        ''' quantity and amount formats apply to them.
        ''' </summary>
        Private Sub InitDetailsTable()
            tableDetailsData = New DataTable("DetailsData")
            tableDetailsData.Columns.Add("RowHeader")
            tableDetailsData.Columns.Add("InvoiceNo")
            tableDetailsData.Columns.Add("UserCode")
            tableDetailsData.Columns.Add("ItemCode")
            tableDetailsData.Columns.Add("Quantity")
            tableDetailsData.Columns.Add("SalePrice")
            tableDetailsData.Columns.Add("RowSubTotal")
            tableDetailsData.Columns.Add("Discount")
            tableDetailsData.Columns.Add("DiscountAmount")
        End Sub

        ''' <summary>
        ''' Unlike the other tables, these columns are typed. PaymentType and PaidAmount hold
        ''' numbers, and DocDate stores the payment date as a string.
        ''' </summary>
        Private Sub InitPaymentsTable()
            tablePayments = New DataTable("PaymentsTable")
            tablePayments.Columns.Add("PaymentType", GetType(Integer))
            tablePayments.Columns.Add("DocNo", GetType(String))
            tablePayments.Columns.Add("DocDate", GetType(String))
            tablePayments.Columns.Add("UserCode", GetType(String))
            tablePayments.Columns.Add("PartnerBulstat", GetType(String))
            tablePayments.Columns.Add("PaymentAccount", GetType(String))
            tablePayments.Columns.Add("PaidAmount", GetType(Double))
            tablePayments.Columns.Add("InvoiceNo", GetType(String))
        End Sub
#End Region
    End Class
End Namespace
