' Builds an XML export of warehouse documents (purchases, sales, debit and credit notes) for an
' accounting program from the operations, documents, partners and payment tables. Callers first
' invoke any number of the Fill…Data methods, each of which only appends a SQL condition for a
' date range or number range to one of six filter strings, then call ExportData. ExportData runs
' FillExportData, which builds one grouped query with per-document total subqueries whose formulas
' depend on whether stored prices include VAT and on the database dialect.
' FormatAndPatchExportTable then rewrites the rows into display form, and GenerateExportFile
' writes the dataset as XML. The filter strings and the OR flag live on the instance and are only
' ever appended to, so later Fill calls add to earlier ones.
Namespace WarehousePro

    Public Class GenericXMLExport
        Implements IAccountingExport

#Region " Private Members "

        ''' <summary>
        ''' Filled by FillExportData and read by GenerateExportFile; protected so a subclass
        ''' overriding GenerateExportFile can write the same rows in another format.
        ''' </summary>
        Protected dsExport As DataSet

        Private dbConnection As Telbebex.Data.Database

        ''' <summary>
        ''' Set once in the constructor; True means PriceIn and PriceOut are stored gross, so
        ''' FillExportData takes VAT out of them instead of adding it.
        ''' </summary>
        Private VATIncluded As Boolean
        ''' <summary>
        ''' One filter fragment per document kind, each made of parenthesised conditions;
        ''' FillExportData concatenates the six in a fixed order (received invoices, purchases,
        ''' issued invoices, sales, debit notes, credit notes) inside a single WHERE clause.
        ''' </summary>
        Private purchasesWHERE As String
        Private receivedInvoicesWHERE As String
        Private salesWHERE As String
        Private issuedInvoicesWHERE As String
        Private debitNotesWHERE As String
        Private creditNotesWHERE As String
        ''' <summary>
        ''' Shared by all six fragments rather than kept per fragment: once any Fill method has run,
        ''' every later call prefixes its condition with " OR ", whichever fragment it appends to.
        ''' </summary>
        Private add_OR As Boolean
        Private fileName As String

#End Region

        Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal inclVAT As Boolean)
            dbConnection = dbApp
            VATIncluded = inclVAT
            ' Default output name; GenerateExportFile resolves it against the application startup
            ' folder, so a bare name lands next to the executable.
            ExportFileName = "WarehouseProExport.xml"
        End Sub

        ''' <summary>
        ''' Read by GenerateExportFile only when the file is written, so setting it any time before
        ''' ExportData changes where the output goes.
        ''' </summary>
        Public Property ExportFileName() As String Implements IAccountingExport.ExportFileName
            Get
                Return fileName
            End Get
            Set(ByVal value As String)
                fileName = value
            End Set
        End Property

        Public Sub FillPurchaseInvoiceData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
            ' Selects purchase operations by the invoice date on their joined documents row; both
            ' bounds are inclusive and are written as yyyy-MM-dd text literals, so any time of day
            ' in dateFrom and dateTo is dropped.
            If add_OR Then receivedInvoicesWHERE += " OR "
            receivedInvoicesWHERE += "(o.OperType IN (" & OperationTypes.ReceiveProduct & "," & OperationTypes.PurchaseServices _
                & ") AND d.InvoiceDate BETWEEN '" & dateFrom.ToString("yyyy-MM-dd") _
                & "' AND '" & dateTo.ToString("yyyy-MM-dd") & "')"
            add_OR = True
        End Sub

        Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
            ' Invoice numbers are compared as numbers: the text is cast to float when IsNumeric
            ' accepts it and taken as 0 otherwise, so "00120" compares as 120 and falls in a 100
            ' to 200 range, while "A-7" compares as 0 and matches only a range that includes 0.
            If add_OR Then receivedInvoicesWHERE += " OR "
            receivedInvoicesWHERE += "(o.OperType IN (" & OperationTypes.ReceiveProduct & "," & OperationTypes.PurchaseServices _
                & ") AND CASE IsNumeric(d.InvoiceNumber) WHEN 1 THEN CAST(d.InvoiceNumber AS float) ELSE 0 END BETWEEN " & CStr(docNoFrom) _
                & " AND " & CStr(docNoTo) & ")"
            add_OR = True
        End Sub

        Public Sub FillPurchaseReceiptData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime) Implements IAccountingExport.FillPurchaseReceiptData
            ' Receipts are purchase operations whose invoice number is null, which also covers
            ' operations with no documents row at all because FillExportData joins documents with
            ' a LEFT JOIN; they are filtered by operation date instead of invoice date.
            If add_OR Then purchasesWHERE += " OR "
            purchasesWHERE += "(o.OperType IN (" & OperationTypes.ReceiveProduct & "," & OperationTypes.PurchaseServices _
                & ") AND d.InvoiceNumber IS NULL AND o.Date BETWEEN '" & dateFrom.ToString("yyyy-MM-dd") _
                & "' AND '" & dateTo.ToString("yyyy-MM-dd") & "')"
            add_OR = True
        End Sub

        Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData
            ' With no invoice number to go on, the number range applies to o.Acct, the operation's
            ' own document number.
            If add_OR Then purchasesWHERE += " OR "
            purchasesWHERE += "(o.OperType IN (" & OperationTypes.ReceiveProduct & "," & OperationTypes.PurchaseServices _
                & ") AND d.InvoiceNumber IS NULL AND o.Acct BETWEEN " & CStr(docNoFrom) _
                & " AND " & CStr(docNoTo) & ")"
            add_OR = True
        End Sub

        Public Sub FillSaleInvoiceData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            ' Same shape as the purchase invoice filter, but for the two sale operation types,
            ' written as two equality tests instead of IN.
            If add_OR Then issuedInvoicesWHERE += " OR "
            issuedInvoicesWHERE += "((o.OperType = " & OperationTypes.IssueInvoice & " OR o.OperType = " & OperationTypes.SellService _
                & ") AND d.InvoiceDate BETWEEN '" & dateFrom.ToString("yyyy-MM-dd") _
                & "' AND '" & dateTo.ToString("yyyy-MM-dd") & "')"
            add_OR = True
        End Sub

        Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            If add_OR Then issuedInvoicesWHERE += " OR "
            issuedInvoicesWHERE += "((o.OperType = " & OperationTypes.IssueInvoice & " OR o.OperType = " & OperationTypes.SellService _
                & ") AND CASE IsNumeric(d.InvoiceNumber) WHEN 1 THEN CAST(d.InvoiceNumber AS float) ELSE 0 END BETWEEN " & CStr(docNoFrom) _
                & " AND " & CStr(docNoTo) & ")"
            add_OR = True
        End Sub

        Public Sub FillSaleReceiptData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime) Implements IAccountingExport.FillSaleReceiptData
            ' Sale receipts are sale operations with a null invoice number, selected by operation
            ' date.
            If add_OR Then salesWHERE += " OR "
            salesWHERE += "((o.OperType = " & OperationTypes.IssueInvoice & " OR o.OperType = " & OperationTypes.SellService _
                & ") AND d.InvoiceNumber IS NULL AND o.Date BETWEEN '" & dateFrom.ToString("yyyy-MM-dd") _
                & "' AND '" & dateTo.ToString("yyyy-MM-dd") & "')"
            add_OR = True
        End Sub

        Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData
            If add_OR Then salesWHERE += " OR "
            salesWHERE += "((o.OperType = " & OperationTypes.IssueInvoice & " OR o.OperType = " & OperationTypes.SellService _
                & ") AND d.InvoiceNumber IS NULL AND o.Acct BETWEEN " & CStr(docNoFrom) _
                & " AND " & CStr(docNoTo) & ")"
            add_OR = True
        End Sub

        Public Sub FillDebitNoteData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            ' Debit notes are matched by their single operation type and the invoice date on their
            ' documents row; unlike purchases and sales, they have no receipt variant.
            If add_OR Then debitNotesWHERE += " OR "
            debitNotesWHERE += "(o.OperType = " & OperationTypes.DebitNote _
                & " AND d.InvoiceDate BETWEEN '" & dateFrom.ToString("yyyy-MM-dd") _
                & "' AND '" & dateTo.ToString("yyyy-MM-dd") & "')"
            add_OR = True
        End Sub

        Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            ' Uses the same IsNumeric and CAST conversion as the invoice filters, so a non-numeric
            ' note number counts as 0.
            If add_OR Then debitNotesWHERE += " OR "
            debitNotesWHERE += "(o.OperType = " & OperationTypes.DebitNote _
                & " AND CASE IsNumeric(d.InvoiceNumber) WHEN 1 THEN CAST(d.InvoiceNumber AS float) ELSE 0 END BETWEEN " & CStr(docNoFrom) _
                & " AND " & CStr(docNoTo) & ")"
            add_OR = True
        End Sub

        Public Sub FillCreditNoteData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            ' Mirrors the debit note date filter, using the CreditNote operation type.
            If add_OR Then creditNotesWHERE += " OR "
            creditNotesWHERE += "(o.OperType = " & OperationTypes.CreditNote _
                & " AND d.InvoiceDate BETWEEN '" & dateFrom.ToString("yyyy-MM-dd") _
                & "' AND '" & dateTo.ToString("yyyy-MM-dd") & "')"
            add_OR = True
        End Sub

        Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            If add_OR Then creditNotesWHERE += " OR "
            creditNotesWHERE += "(o.OperType = " & OperationTypes.CreditNote _
                & " AND CASE IsNumeric(d.InvoiceNumber) WHEN 1 THEN CAST(d.InvoiceNumber AS float) ELSE 0 END BETWEEN " & CStr(docNoFrom) _
                & " AND " & CStr(docNoTo) & ")"
            add_OR = True
        End Sub

        Public Sub ExportData() Implements IAccountingExport.ExportData
            ' The query must run first, because GenerateExportFile serialises only what dsExport
            ' holds at that moment.
            FillExportData()
            GenerateExportFile()
        End Sub

        Protected Overridable Sub GenerateExportFile()
            ' WriteXml uses the dataset name as the root element and the table name as the element
            ' for each row, both set in FillExportData.
            dsExport.WriteXml(System.IO.Path.Combine(Application.StartupPath, ExportFileName))
        End Sub

        ''' <summary>
        ''' Builds the SQL in two stages: first the DocTotal, VATTotal and NetAssetTotal subquery
        ''' texts, chosen by VATIncluded and database type, then the main query that embeds them
        ''' together with the six filter strings.
        ''' </summary>
        Public Sub FillExportData()
            Dim strSQL As String
            Dim DocTotal As String
            Dim VATTotal As String
            Dim NetAssetTotal As String

            ' Prices are stored net, so totals add VAT from each good's tax group: Qtty 3,
            ' PriceOut 100 and VATValue 20 give DocTotal 3 × (100 + 20) = 360 and VATTotal 3 × 100
            ' × 20 / 100 = 60.
            If Not VATIncluded Then
                ' Access and SQL Server Compact get nested IIF or IF calls, and all other database
                ' types get CASE; both forms use PriceIn for the two purchase types and PriceOut
                ' for every other type.
                If dbConnection.DatabaseType = Data.Database.DatabaseTypes.MSAccess _
                        OrElse dbConnection.DatabaseType = Data.Database.DatabaseTypes.SqlServerCompact Then

                    Dim iifStr As String
                    If dbConnection.DatabaseType = Data.Database.DatabaseTypes.MSAccess Then
                        iifStr = "IIF"
                    Else
                        iifStr = "IF"
                    End If

                    ' Correlated subquery summing every operation line with the same OperType and
                    ' Acct as the outer row o, joined through goods to vatgroups to find each
                    ' line's VAT rate.
                    DocTotal = "(SELECT SUM(operations.Qtty * " & iifStr _
                        & "(operations.OperType = " & OperationTypes.ReceiveProduct _
                        & ", (operations.PriceIn + (operations.PriceIn * vg.VATValue/100)), " & iifStr _
                        & "(operations.OperType = " & OperationTypes.PurchaseServices _
                        & ", (operations.PriceIn + (operations.PriceIn * vg.VATValue/100)), (operations.PriceOut + (operations.PriceOut * vg.VATValue/100))))) FROM operations" _
                        & ", goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType" _
                        & " AND operations.Acct = o.Acct) AS DocTotal"

                    VATTotal = "(SELECT SUM(operations.Qtty * " & iifStr _
                        & "(operations.OperType = " & OperationTypes.ReceiveProduct _
                        & ", operations.PriceIn, " & iifStr _
                        & "(operations.OperType = " & OperationTypes.PurchaseServices _
                        & ", operations.PriceIn, operations.PriceOut)) * vg.VATValue/100) FROM operations" _
                        & ", goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType" _
                        & " AND operations.Acct = o.Acct) AS VATTotal"
                Else
                    ' CASE form for the remaining databases, with the same per-type price choice
                    ' as the IIF or IF branch.
                    DocTotal = "(SELECT SUM(operations.Qtty * CASE operations.OperType WHEN " _
                        & OperationTypes.ReceiveProduct & " THEN (operations.PriceIn + (operations.PriceIn * vg.VATValue/100)) WHEN " _
                        & OperationTypes.PurchaseServices _
                        & " THEN (operations.PriceIn + (operations.PriceIn * vg.VATValue/100)) ELSE (operations.PriceOut + (operations.PriceOut * vg.VATValue/100)) END) FROM operations" _
                        & ", goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType" _
                        & " AND operations.Acct = o.Acct) AS DocTotal"
                    VATTotal = "(SELECT SUM(operations.Qtty * CASE operations.OperType WHEN " _
                        & OperationTypes.ReceiveProduct & " THEN operations.PriceIn WHEN " _
                        & OperationTypes.PurchaseServices _
                        & " THEN operations.PriceIn ELSE operations.PriceOut END * vg.VATValue/100) FROM operations" _
                        & ", goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType" _
                        & " AND operations.Acct = o.Acct) AS VATTotal"
                End If

                ' Sums Qtty × PriceIn, the purchase price, even for sale documents, and adds no
                ' VAT because prices are stored net in this branch.
                NetAssetTotal = "(SELECT SUM(operations.Qtty * operations.PriceIn) FROM operations WHERE operations.OperType = o.OperType AND operations.Acct = o.Acct) AS NetAssetTotal"
            Else
                ' Prices are stored gross, so DocTotal is the plain sum and VAT is extracted:
                ' PriceOut 120 with VATValue 20 gives 120 − 120 / 1.2 = 20 VAT per unit.
                If dbConnection.DatabaseType = Data.Database.DatabaseTypes.MSAccess _
                        OrElse dbConnection.DatabaseType = Data.Database.DatabaseTypes.SqlServerCompact Then

                    Dim iifStr As String
                    If dbConnection.DatabaseType = Data.Database.DatabaseTypes.MSAccess Then
                        iifStr = "IIF"
                    Else
                        iifStr = "IF"
                    End If

                    ' The gross total needs no VAT rate, so this subquery reads operations alone,
                    ' without the goods and vatgroups join.
                    DocTotal = "(SELECT SUM(operations.Qtty * " & iifStr _
                        & "(operations.OperType = " & OperationTypes.ReceiveProduct _
                        & ", operations.PriceIn, " & iifStr _
                        & "(operations.OperType = " & OperationTypes.PurchaseServices _
                        & ", operations.PriceIn, operations.PriceOut))) FROM operations" _
                        & " WHERE operations.OperType = o.OperType AND operations.Acct = o.Acct) AS DocTotal"

                    ' Extracting VAT still needs each line's rate, so this subquery joins goods
                    ' and vatgroups as in the net branch.
                    VATTotal = "(SELECT SUM(operations.Qtty * " & iifStr _
                        & "(operations.OperType = " & OperationTypes.ReceiveProduct _
                        & ", (operations.PriceIn - (operations.PriceIn / (1 + vg.VATValue/100))), " & iifStr _
                        & "(operations.OperType = " & OperationTypes.PurchaseServices _
                        & ", (operations.PriceIn - (operations.PriceIn / (1 + vg.VATValue/100))), (operations.PriceOut - (operations.PriceOut / (1 + vg.VATValue/100)))))) FROM operations" _
                        & ", goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType" _
                        & " AND operations.Acct = o.Acct) AS VATTotal"
                Else
                    DocTotal = "(SELECT SUM(operations.Qtty * CASE operations.OperType WHEN " _
                        & OperationTypes.ReceiveProduct & " THEN operations.PriceIn WHEN " _
                        & OperationTypes.PurchaseServices & " THEN operations.PriceIn" _
                        & " ELSE operations.PriceOut END) FROM operations WHERE operations.OperType = o.OperType AND operations.Acct = o.Acct) AS DocTotal"

                    VATTotal = "(SELECT SUM(operations.Qtty * CASE operations.OperType WHEN " _
                        & OperationTypes.ReceiveProduct & " THEN (operations.PriceIn - (operations.PriceIn / (1 + vg.VATValue/100))) WHEN " _
                        & OperationTypes.PurchaseServices _
                        & " THEN (operations.PriceIn - (operations.PriceIn / (1 + vg.VATValue/100))) ELSE (operations.PriceOut - (operations.PriceOut / (1 + vg.VATValue/100))) END) FROM operations, goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType" _
                        & " AND operations.Acct = o.Acct) AS VATTotal"
                End If

                ' Takes VAT out of the purchase price: PriceIn 120 at VATValue 20 gives 120 / 1.2
                ' = 100 per unit.
                NetAssetTotal = "(SELECT SUM(operations.Qtty * operations.PriceIn / (1 + vg.VATValue/100)) FROM operations, goods, vatgroups vg WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND operations.OperType = o.OperType AND operations.Acct = o.Acct) AS NetAssetTotal"
            End If

            ' The derived table o groups operation lines by their header fields to give one row
            ' per document. The totals come from the correlated subqueries. PaymentAmount sums the
            ' document's payments with Mode 1, and PaymentType takes the smallest PaymentMethod
            ' among them. The blank StockReceiptNo, StockReceiptDate and InvoiceDate columns and
            ' the -1 DocumentType only reserve output columns; FormatAndPatchExportTable fills
            ' them from the raw columns ending in Database.
            strSQL = "SELECT o.OperType AS StockReceiptType, " _
                & "o.Acct AS StockReceiptNoDatabase, " _
                & "' ' AS StockReceiptNo, " _
                & "o.Date AS StockReceiptDateDatabase, " _
                & "' ' AS StockReceiptDate, " _
                & "d.InvoiceNumber AS InvoiceNo, " _
                & "d.InvoiceDate AS InvoiceDateDatabase, " _
                & "' ' AS InvoiceDate," _
                & "-1 AS DocumentType, " _
                & DocTotal & ", " _
                & VATTotal & ", " _
                & NetAssetTotal & ", " _
                & "(SELECT SUM(paym.Qtty) FROM payments paym WHERE paym.OperType = o.OperType AND paym.Acct = o.Acct" _
                & " AND paym.Mode = 1) AS" _
                & " PaymentAmount, (SELECT MIN(pt.PaymentMethod) FROM payments pay1, paymenttypes pt WHERE pay1.OperType = o.OperType" _
                & " AND pay1.Acct = o.Acct AND pay1.Mode = 1 AND pay1.Type = pt.ID) AS PaymentType, " _
                & "p.Code AS PartnerCode, " _
                & "p.Company AS PartnerName, " _
                & "p.City AS PartnerCity, " _
                & "p.Address AS PartnerAddress, " _
                & "p.MOL AS PartnerContactName, " _
                & "p.Bulstat AS PartnerTaxID, " _
                & "p.TaxNo AS PartnerVATID, " _
                & "o.Note AS OperationDescription" _
                & " FROM (((SELECT OperType, Acct, [Date], PartnerID, ObjectID, [Note] FROM operations GROUP BY OperType, Acct, [Date]" _
                & ", PartnerID, ObjectID, [Note]) o LEFT JOIN documents d ON (o.OperType = d.OperType AND o.Acct = d.Acct))" _
                & " LEFT JOIN partners p ON o.PartnerID = p.ID) WHERE (" & receivedInvoicesWHERE & purchasesWHERE & issuedInvoicesWHERE _
                & salesWHERE & debitNotesWHERE & creditNotesWHERE & ") GROUP BY o.OperType, o.Acct, o.Date, o.Note" _
                & ", d.InvoiceNumber, d.InvoiceDate, d.OperType, p.Code, p.Company, p.City, p.Address" _
                & ", p.MOL, p.Bulstat, p.TaxNo, d.OperType, d.Acct"
            ' The result arrives as the first table of the dataset; the renames below set the XML
            ' element names used by WriteXml.
            dsExport = dbConnection.ExecuteDataset(strSQL)
            dsExport.DataSetName = "Telbebex"
            dsExport.Tables(0).TableName = "ExportData"
            ' Rows are patched in place here, so a caller using FillExportData without ExportData
            ' also gets the formatted table.
            FormatAndPatchExportTable()
        End Sub

        ''' <summary>
        ''' Converts raw query values into export form: the document type from whether an invoice
        ''' number exists, dates as dd.MM.yyyy text, the operation number padded to ten digits,
        ''' nulls and blanks replaced, and amounts passed through MIRound with 2.
        ''' </summary>
        Private Sub FormatAndPatchExportTable()
            Dim nullString As String

            If Not dsExport Is Nothing AndAlso dsExport.Tables.Count > 0 Then
                ' A single space is written for missing text; being non-null, it keeps the field
                ' in the output, whereas WriteXml leaves out fields that hold DBNull.
                nullString = " "
                If dsExport.Tables(0).Rows.Count > 0 Then
                    For Each dr As DataRow In dsExport.Tables(0).Rows
                        ' Because documents is LEFT JOINed, a null InvoiceNo means there is no
                        ' invoice number, so the row is marked as a receipt and its invoice number
                        ' is blanked.
                        If dr("InvoiceNo") Is Convert.DBNull Then
                            dr("DocumentType") = DocumentTypes.Receipt
                            dr("InvoiceNo") = nullString
                        Else
                            dr("DocumentType") = DocumentTypes.Invoice
                        End If
                        ' StockReceiptDateDatabase has to be non-null here, since CDate of DBNull
                        ' throws; the text has a two-digit day and month followed by a four-digit
                        ' year.
                        dr("StockReceiptDate") = CDate(dr("StockReceiptDateDatabase")).ToString("dd.MM.yyyy")
                        If dr("InvoiceDateDatabase") IsNot Convert.DBNull Then
                            dr("InvoiceDate") = CDate(dr("InvoiceDateDatabase")).ToString("dd.MM.yyyy")
                        Else
                            dr("InvoiceDate") = nullString
                        End If
                        'Formatting and cutting null/empty fields
                        For Each dc As DataColumn In dsExport.Tables(0).Columns
                            Select Case dc.ColumnName
                                ' Pads the operation number to ten digits (42 becomes 0000000042)
                                ' and writes it into the StockReceiptNo placeholder column, not
                                ' the column being visited.
                                Case "StockReceiptNoDatabase"
                                    dr("StockReceiptNo") = Format(dr(dc), "0000000000")
                                ' These two were already set above, and InvoiceNo may now hold the
                                ' space string, so they skip the generic clean-up.
                                Case "InvoiceNo", "InvoiceDate"
                                Case Else
                                    ' Text columns that are null or hold only whitespace become
                                    ' the single space.
                                    If dc.DataType Is GetType(String) Then
                                        If dr(dc) Is Convert.DBNull Then
                                            dr(dc) = nullString
                                        ElseIf CStr(dr(dc)).Trim = String.Empty Then
                                            dr(dc) = nullString
                                        End If
                                    ElseIf dc.DataType Is GetType(Double) Then
                                        ' A null sum, such as PaymentAmount for a document with no
                                        ' Mode 1 payments, becomes 0; other amounts go through
                                        ' MIRound with 2.
                                        If dr(dc) Is DBNull.Value Then
                                            dr(dc) = 0
                                        Else
                                            dr(dc) = Common.CommonModule.MIRound(CDbl(dr(dc)), 2)
                                        End If
                                    ElseIf dc.DataType Is GetType(Integer) Then
                                        ' Integer and Long nulls become 0, and non-null values are
                                        ' written back unchanged.
                                        If dr(dc) Is DBNull.Value Then
                                            dr(dc) = 0
                                        Else
                                            dr(dc) = CInt(dr(dc))
                                        End If
                                    ElseIf dc.DataType Is GetType(Long) Then
                                        If dr(dc) Is DBNull.Value Then
                                            dr(dc) = 0
                                        Else
                                            dr(dc) = CLng(dr(dc))
                                        End If
                                    End If
                            End Select
                        Next
                    Next
                End If
                ' The raw columns are removed after the loop and outside the row-count check, so
                ' the exported columns are the same whether or not any rows matched.
                dsExport.Tables(0).Columns.Remove("StockReceiptNoDatabase")
                dsExport.Tables(0).Columns.Remove("StockReceiptDateDatabase")
                dsExport.Tables(0).Columns.Remove("InvoiceDateDatabase")
            End If
        End Sub

        Public Sub FillReceivedCreditNoteData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime) Implements IAccountingExport.FillReceivedCreditNoteData
        End Sub

        Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData
        End Sub

        Public Sub FillReceivedDebitNoteData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime) Implements IAccountingExport.FillReceivedDebitNoteData
        End Sub

        Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData
        End Sub
        ''' <summary>
        ''' The operation types this export reads, as stored in operations.OperType: purchases are
        ''' deliveries (1) and goods taken on consignment (42), sales are sales (2) and consignment
        ''' accounting (16).
        ''' </summary>
        Private Enum OperationTypes
            ReceiveProduct = 1
            PurchaseServices = 42
            IssueInvoice = 2
            SellService = 16
            ''' <summary>
            ''' Debit and credit notes each have one operation type, which their filters test by
            ''' equality.
            ''' </summary>
            DebitNote = 26
            CreditNote = 27
        End Enum

        ''' <summary>The DocumentType column of the export: an invoice, or a receipt (no invoice number).</summary>
        Private Enum DocumentTypes
            ''' <summary>
            ''' Set for each row in FormatAndPatchExportTable, replacing the -1 the query returns.
            ''' </summary>
            Invoice = 1
            Receipt = 2
        End Enum

    End Class

End Namespace
