' Builds an accounting export of warehouse documents as pipe-separated text files. The Fill
' methods read purchase invoices, sales, debit notes and credit notes from the database and append
' one row per document to a shared DataTable. ExportData then writes that table out, sending each
' row to the sales, debit note or credit note file by its document type code. Each Fill method has
' a date-range form and a document-number-range form. Both forms choose a filter from the bounds
' that are set, build SQL whose placeholders match the parameter array, and turn each result row
' into text and rounded amounts. The constructor creates the table once and nothing clears it, so
' rows pile up across Fill calls until ExportData writes them.
Imports System.IO
Imports System.Text
Imports Telbebex.Common

Namespace WarehousePro
''' <summary>
''' Holds one database handle and one VAT mode for its whole life. The constructor fixes both, and
''' every Fill method reads them.
''' </summary>
Public Class ExportToBN_v2
    Implements IAccountingExport
#Region "Class variables"
    ''' <summary>
    ''' Source of every query; each Fill method passes it SQL text with positional "?" placeholders
    ''' and a matching parameter array.
    ''' </summary>
    Dim dbApplication As Data.Database
    ''' <summary>
    ''' True makes the SQL treat the stored unit price as already containing the unit VAT; False
    ''' makes it add the VAT on top. Only the subtotal and total expressions depend on it.
    ''' </summary>
    Dim isVATIncluded As Boolean
    ''' <summary>
    ''' Rows from every Fill call, in call order. WriteExportTable is the only reader.
    ''' </summary>
    Dim tableExport As DataTable
#End Region

#Region "Constants"
    ''' <summary>
    ''' Written between consecutive fields but not after the last one, so a row of eight columns has
    ''' seven separators.
    ''' </summary>
    Const fieldSplitter = "|"
    ''' <summary>
    ''' Gives DocDate as eight digits: year, two-digit month, two-digit day. Month 3, day 5
    ''' therefore ends in "0305".
    ''' </summary>
    Const dateFormat = "yyyyMMdd"
    ''' <summary>
    ''' Receives both sales ("01") and purchase ("11") rows. Like the other two names it is a path
    ''' handed straight to StreamWriter, so a bare name resolves against the process's current
    ''' directory.
    ''' </summary>
    Private _salesFileName As String = "PRODAJBI.TXT"
    Private _debitNotesFileName As String = "DEBITNOTES.TXT"
    Private _creditNotesFileName As String = "CREDITNOTES.TXT"
#End Region

#Region "Class constructor"
    ''' <summary>
    ''' Builds the empty export table before anything else can run. Every Fill method calls
    ''' tableExport.NewRow, which needs the table and its columns to exist first.
    ''' </summary>
    Sub New(ByVal dbApp As Data.Database, ByVal isVAT As Boolean)
        dbApplication = dbApp
        isVATIncluded = isVAT
        ExportFileName = "ExportBN.txt"
        InitExportDataSet()

    End Sub
#End Region

#Region "Public Methods"

    Property ExportFileName As String Implements IAccountingExport.ExportFileName
    ''' <summary>
    ''' Името на импортното PRODAJBI.TXT
    ''' </summary>
    Public Property SalesFileName() As String
        Get
            Return _salesFileName
        End Get

        Set(ByVal value As String)
            _salesFileName = value
        End Set
    End Property
    ''' <summary>
    ''' WriteExportTable reads this when it writes the first row with DocType "02". Changing it
    ''' later affects only the next ExportData call.
    ''' </summary>
    Public Property DebitNotesFileName() As String
        Get
            Return _debitNotesFileName
        End Get

        Set(ByVal value As String)
            _debitNotesFileName = value
        End Set
    End Property
    ''' <summary>
    ''' WriteExportTable reads this when it writes the first row with DocType "03". Any earlier
    ''' value has no effect on a write that has already opened the file.
    ''' </summary>
    Public Property CreditNotesFileName() As String
        Get
            Return _creditNotesFileName
        End Get

        Set(ByVal value As String)
            _creditNotesFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Appends one row with DocType "11" for each purchase document dated in the range. Both
    ''' PurchaseInvoice and PurchaseReceipt operations count, priced with the inbound columns
    ''' PriceIn and VATIn.
    ''' </summary>
    Public Sub FillPurchaseInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
        ' purchase invoice Ok
        Dim commandText As String
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        ' Example with Qtty 2 and VATIn 2. With VAT included and PriceIn 12, subtotal is
        ' 2*(12-2)=20 and total is 24. Without it and PriceIn 10, subtotal is 20 and total is
        ' 2*(10+2)=24. DocVAT is 4 either way.
        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceIn - o.VATIn))"
            total = "SUM(o.Qtty * o.PriceIn)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceIn)"
            total = "SUM(o.Qtty * (o.PriceIn + o.VATIn))"
        End If

        ' The filter decides how many "?" placeholders the query gets. The array built below must
        ' list the operation types first, then the dates, in the order the placeholders appear.
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                ' Specify both dates
                dateCriteria = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' The two operation types fill "IN (?,?)"; dateFrom and dateTo then fill BETWEEN's
                ' two placeholders. BETWEEN includes both ends.
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt, dateFrom, dateTo}
            Case EnumDocFilter.From
                ' Specify only from date
                dateCriteria = "AND d.InvoiceDate >= ?"
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt, dateFrom}
            Case EnumDocFilter.To
                ' Specify only to date
                dateCriteria = "AND d.InvoiceDate <= ?"
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt, dateTo}
            ' Both dates equal Nothing, so every purchase document is returned. The array holds
            ' only the two operation types.
            Case Else
                ' Don't filter by date
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt}
        End Select

        ' Joins operation lines to their document, partner and operator, then sums line amounts
        ' per partner, invoice number, date and operator code. A document whose lines carry two
        ' operators therefore yields two rows. "ORDER BY 3" sorts by the third selected column,
        ' DocNo.
        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '11' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATin) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND o.OperType IN (?,?) " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        ' A later Fill call opens its own reader, so this one must be closed before the next query
        ' runs.
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            ' The row gets all its values while it is still detached; Rows.Add below puts it in
            ' the table only once it is complete.
            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            ' Stores the date as text in dateFormat rather than as a Date, which is why the
            ' DocDate column is typed String.
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            ' Each amount goes through MIRound with 2 as its second argument before it is stored
            ' in the Double column. A NULL sum here would make CDbl throw.
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        ' Closes the reader once the last row has been read.
        reader.Close()
    End Sub

    ''' <summary>
    ''' Зареждане на покупките по Номер
    ''' </summary>
    Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
        ' purchase invoice Bulgaria
        Dim commandText As String
        ' Same query and row mapping as the date form, but filters by document number.
        ' d.InvoiceNumber is cast to float so the comparison is numeric: "10" sorts after "9", not
        ' before it.
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceIn - o.VATIn))"
            total = "SUM(o.Qtty * o.PriceIn)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceIn)"
            total = "SUM(o.Qtty * (o.PriceIn + o.VATIn))"
        End If

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' Specify both document numbers
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                ' The Integer bounds fill the numeric placeholders. A bound of 0 or below counts
                ' as unset, so (0, 50) selects only "<= 50".
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                ' Specify only from number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) >= ?"
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt, docNoFrom}
            Case EnumDocFilter.To
                ' Specify only to number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) <= ?"
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt, docNoTo}
            Case Else
                ' Don't filter by document number
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.PurchaseInvoice, OperationType.PurchaseReceipt}
        End Select

        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '11' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATin) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND o.OperType IN (?,?) " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Appends one row with DocType "01" for each sales document in the date range. It reads
    ''' GoodsOutput and SaleInvoice operations and prices them with the outbound columns PriceOut
    ''' and VATOut.
    ''' </summary>
    Public Sub FillSaleInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        ' sales Ok
        Dim commandText As String
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        ' Same VAT arithmetic as for purchases, but on PriceOut and VATOut: with VAT included,
        ' Qtty 3, PriceOut 6 and VATOut 1 give a subtotal of 15 and a total of 18.
        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            total = "SUM(o.Qtty * o.PriceOut)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceOut)"
            total = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                ' Specify both dates
                dateCriteria = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' The two operation types fill "(o.OperType = ? OR o.OperType = ?)", which selects
                ' the same lines as the IN list in the purchase queries.
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice, dateFrom, dateTo}
            Case EnumDocFilter.From
                ' Specify only from date
                dateCriteria = "AND d.InvoiceDate >= ?"
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice, dateFrom}
            Case EnumDocFilter.To
                ' Specify only to date
                dateCriteria = "AND d.InvoiceDate <= ?"
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice, dateTo}
            Case Else
                ' Don't filter by date
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice}
        End Select

        ' Matches the purchase query except for the literal DocType "01" and the outbound VAT
        ' column. The "01" code later sends these rows to the sales file.
        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '01' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATOut) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND (o.OperType = ? OR o.OperType = ?) " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Зареждане на фактурите за продадено по Номер
    ''' </summary>
    Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        ' sales Bulgaria
        Dim commandText As String
        ' Sales by document number. It combines the sales query with the numeric cast filter used
        ' for purchases by number, so the parameter array again lists the two operation types
        ' before the number bounds.
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            total = "SUM(o.Qtty * o.PriceOut)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceOut)"
            total = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' Specify both document numbers
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                ' GoodsOutput and SaleInvoice come first, then docNoFrom and docNoTo, in the order
                ' their placeholders appear in the finished SQL.
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                ' Specify only from number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) >= ?"
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice, docNoFrom}
            Case EnumDocFilter.To
                ' Specify only to number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) <= ?"
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice, docNoTo}
            Case Else
                ' Don't filter by document number
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.GoodsOutput, OperationType.SaleInvoice}
        End Select

        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '01' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATOut) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND (o.OperType = ? OR o.OperType = ?) " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Appends one row with DocType "02" for each DebitNote document in the date range, priced on
    ''' the outbound columns like sales.
    ''' </summary>
    Public Sub FillDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
        ' debit notes Ok
        Dim commandText As String
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            total = "SUM(o.Qtty * o.PriceOut)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceOut)"
            total = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                ' Specify both dates
                dateCriteria = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' Only one operation type placeholder exists here, so each array is one entry
                ' shorter than in the sales and purchase methods. Adding a second operation type
                ' would need both the SQL and every branch's array changed.
                parameters = New Object() {OperationType.DebitNote, dateFrom, dateTo}
            Case EnumDocFilter.From
                ' Specify only from date
                dateCriteria = "AND d.InvoiceDate >= ?"
                parameters = New Object() {OperationType.DebitNote, dateFrom}
            Case EnumDocFilter.To
                ' Specify only to date
                dateCriteria = "AND d.InvoiceDate <= ?"
                parameters = New Object() {OperationType.DebitNote, dateTo}
            Case Else
                ' Don't filter by date
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.DebitNote}
        End Select

        ' The literal "02" makes WriteExportTable send these rows to DebitNotesFileName.
        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '02' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATOut) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND o.OperType = ? " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Зареждане на дебитно известие по номер
    ''' </summary>
    Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
        ' debit notes Ok
        Dim commandText As String
        ' Debit notes filtered by numeric invoice number. It uses the same single-type query and
        ' the same bound rule as the other number filters: values of 0 or below are ignored.
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            total = "SUM(o.Qtty * o.PriceOut)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceOut)"
            total = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' Specify both document numbers
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                ' DebitNote fills "o.OperType = ?"; the two numbers then fill BETWEEN.
                parameters = New Object() {OperationType.DebitNote, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                ' Specify only from number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) >= ?"
                parameters = New Object() {OperationType.DebitNote, docNoFrom}
            Case EnumDocFilter.To
                ' Specify only to number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) <= ?"
                parameters = New Object() {OperationType.DebitNote, docNoTo}
            Case Else
                ' Don't filter by document number
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.DebitNote}
        End Select

        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '02' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATOut) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND o.OperType = ? " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Appends one row with DocType "03" for each CreditNote document in the date range, priced on
    ''' the outbound columns.
    ''' </summary>
    Public Sub FillCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
        ' credit notes Ok
        Dim commandText As String
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            total = "SUM(o.Qtty * o.PriceOut)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceOut)"
            total = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                ' Specify both dates
                dateCriteria = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' Three entries for three placeholders: the operation type, then both dates.
                parameters = New Object() {OperationType.CreditNote, dateFrom, dateTo}
            Case EnumDocFilter.From
                ' Specify only from date
                dateCriteria = "AND d.InvoiceDate >= ?"
                parameters = New Object() {OperationType.CreditNote, dateFrom}
            Case EnumDocFilter.To
                ' Specify only to date
                dateCriteria = "AND d.InvoiceDate <= ?"
                parameters = New Object() {OperationType.CreditNote, dateTo}
            Case Else
                ' Don't filter by date
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.CreditNote}
        End Select

        ' The literal "03" makes WriteExportTable send these rows to CreditNotesFileName.
        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '03' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATout) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND o.OperType = ? " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Зареждане на кредитно известие по номер
    ''' </summary>
    Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
        ' credit notes Ok
        Dim commandText As String
        ' Credit notes filtered by numeric invoice number, combining the single-type credit note
        ' query with the number bounds.
        Dim parameters As Object()
        Dim dateCriteria As String
        Dim reader As IDataReader
        Dim newRow As DataRow
        Dim subtotal As String
        Dim total As String

        If Me.isVATIncluded Then
            subtotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            total = "SUM(o.Qtty * o.PriceOut)"
        Else
            subtotal = "SUM(o.Qtty * o.PriceOut)"
            total = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' Specify both document numbers
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                ' CreditNote fills "o.OperType = ?"; docNoFrom and docNoTo then fill BETWEEN.
                parameters = New Object() {OperationType.CreditNote, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                ' Specify only from number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) >= ?"
                parameters = New Object() {OperationType.CreditNote, docNoFrom}
            Case EnumDocFilter.To
                ' Specify only to number
                dateCriteria = "AND CAST(d.InvoiceNumber AS float) <= ?"
                parameters = New Object() {OperationType.CreditNote, docNoTo}
            Case Else
                ' Don't filter by document number
                dateCriteria = String.Empty
                parameters = New Object() {OperationType.CreditNote}
        End Select

        commandText = String.Format("SELECT p.Bulstat AS PartnerBulstat, '03' AS DocType, " _
                                    & "d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, u.Code AS UserCode, " _
                                    & "{0} AS DocSubTotal, " _
                                    & "SUM(o.Qtty * o.VATout) AS DocVAT, " _
                                    & "{1} AS DocTotal " _
                                    & "FROM operations o, documents d, partners p, users u " _
                                    & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                                    & "AND o.OperatorID = u.ID AND o.OperType = ? " & dateCriteria _
                                    & " GROUP BY p.Bulstat, d.InvoiceNumber, d.InvoiceDate, u.Code" _
                                    & " ORDER BY 3", subtotal, total)
        reader = dbApplication.ExecuteReader(commandText, parameters)

        While reader.Read()
            newRow = tableExport.NewRow()

            tableExport.BeginInit()
            newRow("DocType") = reader("DocType")
            newRow("DocNo") = reader("DocNo")
            newRow("PartnerBulstat") = reader("PartnerBulstat")
            newRow("DocDate") = CDate(reader("DocDate")).ToString(dateFormat)
            newRow("UserCode") = reader("UserCode")
            newRow("DocSubTotal") = MIRound(CDbl(reader("DocSubTotal")), 2)
            newRow("DocVAT") = MIRound(CDbl(reader("DocVAT")), 2)
            newRow("DocTotal") = MIRound(CDbl(reader("DocTotal")), 2)
            tableExport.EndInit()
            tableExport.Rows.Add(newRow)
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes every row gathered so far. Call it after the Fill methods whose documents should
    ''' appear, because rows added later are written only by a later call.
    ''' </summary>
    Public Sub ExportData() Implements IAccountingExport.ExportData

        ' Rows stay in tableExport after writing, so a second call rewrites them along with any
        ' added since.
        WriteExportTable()
    End Sub

#End Region '  Public Methods'

#Region "Private methods"
    ''' <summary>
    ''' Инициализира колоните на DataTable tableExport
    ''' </summary>
    Private Sub InitExportDataSet()
        ' Column order here sets field order in every output line: DocType, DocNo, DocDate,
        ' UserCode, PartnerBulstat, DocSubTotal, DocVAT, DocTotal.
        tableExport = New DataTable("ExportTable")
        tableExport.Columns.Add("DocType", GetType(String))
        tableExport.Columns.Add("DocNo", GetType(String))
        tableExport.Columns.Add("DocDate", GetType(String))
        tableExport.Columns.Add("UserCode", GetType(String))
        tableExport.Columns.Add("PartnerBulstat", GetType(String))
        ' The three amount columns hold Doubles. Everything before them is text, including the
        ' formatted date.
        tableExport.Columns.Add("DocSubTotal", GetType(Double))
        tableExport.Columns.Add("DocVAT", GetType(Double))
        tableExport.Columns.Add("DocTotal", GetType(Double))
    End Sub

    ''' <summary>
    ''' Определя на какво е равно състоанието на филтъра: C1 BETWEEN docDateFrom AND docDateTo
    ''' </summary>
    ''' <returns>Предварително дефиниран enum EnumDocFilter</returns>
    Private Function GetDateFilterState(ByVal docDateFrom As Date, ByVal docDateTo As Date) As EnumDocFilter
        ' In Visual Basic a Date compared with Nothing is compared with the default Date value, so
        ' an unset bound is one that was never assigned or was passed as Nothing.
        If docDateFrom <> Nothing AndAlso _
           docDateTo <> Nothing Then

            Return EnumDocFilter.Both

        ElseIf docDateFrom <> Nothing Then

            Return EnumDocFilter.From

        ElseIf docDateTo <> Nothing Then

            Return EnumDocFilter.To

        Else

            Return EnumDocFilter.None

        End If
    End Function
    ''' <summary>
    ''' Treats a bound as set only when it is greater than 0. (10, 0) gives From, (0, 0) gives None,
    ''' and a negative bound is ignored the same way as 0.
    ''' </summary>
    Private Function GetDocumentsFilterState(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) As EnumDocFilter
        If docNoFrom > 0 AndAlso _
           docNoTo > 0 Then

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
    ''' Записва данните от таблицата за експорт във файла.
    ''' </summary>
    Private Sub WriteExportTable()

        ' Файла трябва да е CP1251
        Dim win1251 As Encoding = Encoding.GetEncoding(1251)
        ' There is one writer per output file, each opened on the first row of its type. swCurrent
        ' always points at the writer for the current row.
        Dim swSales As StreamWriter = Nothing
        ' Stays Nothing, and its file is neither created nor overwritten, when no row has DocType
        ' "03".
        Dim swCreditNotes As StreamWriter = Nothing
        ' Set for each row by the Select Case below. Every row the Fill methods add carries "01",
        ' "02", "03" or "11", so it is set before its first Write.
        Dim swCurrent As StreamWriter = Nothing
        ' Stays Nothing, and its file is left as it is, when no row has DocType "02".
        Dim swDebitNotes As StreamWriter = Nothing

        ' The Finally block closes whichever writers were opened, even if a write throws partway
        ' through.
        Try
        With tableExport
            For Each row As DataRow In .Rows
                ' Routes each row by its DocType text. Rows keep the order they were added in, so
                ' each file holds its rows in Fill-call order, and within one call in DocNo order.
                Select Case CStr(row("DocType"))
                    ' Purchases ("11") and sales ("01") go to the same file and are told apart
                    ' only by their first field.
                    Case "01", "11"
                        If swSales Is Nothing Then
                            ' Opened on the first matching row with append set to False, so an
                            ' existing file is replaced rather than added to.
                            swSales = New StreamWriter(SalesFileName, False, win1251)
                        End If
                        swCurrent = swSales
                    Case "03"
                        If swCreditNotes Is Nothing Then
                            swCreditNotes = New StreamWriter(CreditNotesFileName, False, win1251)
                        End If
                        swCurrent = swCreditNotes
                    Case "02"
                        If swDebitNotes Is Nothing Then
                            swDebitNotes = New StreamWriter(DebitNotesFileName, False, win1251)
                        End If
                        swCurrent = swDebitNotes
                End Select

                ' Walks the columns by index, so one line always carries all eight columns in
                ' table order.
                For count As Integer = 0 To .Columns.Count - 1
                    If count = .Columns.Count - 1 Then
                        ' The last column gets no trailing separator; a NULL value in any column
                        ' becomes an empty field.
                        swCurrent.Write(If(row.IsNull(count), String.Empty, CStr(row(count))))
                    Else
                        ' CStr formats the Double amounts using the current culture, so the
                        ' decimal separator in the file depends on the machine's regional
                        ' settings.
                        swCurrent.Write(If(row.IsNull(count), String.Empty, CStr(row(count))) & fieldSplitter)
                    End If
                Next
                ' Ends each document's line, giving exactly one line per table row.
                swCurrent.WriteLine()
            Next
        End With
        Finally
        ' Each writer is closed only if it was opened. Closing flushes the remaining buffered text
        ' to disk.
        If swSales IsNot Nothing Then swSales.Close()
        If swCreditNotes IsNot Nothing Then swCreditNotes.Close()
        If swDebitNotes IsNot Nothing Then swDebitNotes.Close()
        End Try
    End Sub
#End Region

#Region "Methods only for Germany"

    ''' <summary>
    ''' Has no body, so tableExport is unchanged and ExportData writes nothing for this document
    ''' kind.
    ''' </summary>
    Public Sub FillPurchaseReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData
    End Sub

    ''' <summary>
    ''' Has no body; the number range leaves tableExport unchanged.
    ''' </summary>
    Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData
    End Sub
    ''' <summary>
    ''' Has no body, so no sale receipt rows are ever added.
    ''' </summary>
    Public Sub FillSaleReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillSaleReceiptData
    End Sub
    ''' <summary>
    ''' Has no body; nothing is queried or added.
    ''' </summary>
    Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData
    End Sub

    ''' <summary>
    ''' Has no body, so received credit notes never reach the credit note file.
    ''' </summary>
    Public Sub FillReceivedCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData
    End Sub
    ''' <summary>
    ''' Has no body; tableExport is unchanged.
    ''' </summary>
    Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData
    End Sub

    ''' <summary>
    ''' Has no body, so received debit notes never reach the debit note file.
    ''' </summary>
    Public Sub FillReceivedDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData
    End Sub
    ''' <summary>
    ''' Has no body; tableExport is unchanged.
    ''' </summary>
    Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData
    End Sub

#End Region
    ''' <summary>
    ''' The operation types this export reads, as stored in operations.OperType (the same numbers
    ''' that ExportToBN_v3 and ExportToBN_v4 give).
    ''' </summary>
    Private Enum OperationType
        ''' <summary>
        ''' Purchase queries read this together with PurchaseReceipt, and both are exported under
        ''' DocType "11".
        ''' </summary>
        PurchaseInvoice = 1
        PurchaseReceipt = 42
        ''' <summary>
        ''' Sales queries read this together with SaleInvoice, and both are exported under DocType
        ''' "01".
        ''' </summary>
        GoodsOutput = 2
        SaleInvoice = 16
        ''' <summary>
        ''' DebitNote and CreditNote are each queried alone, giving DocType "02" and "03".
        ''' </summary>
        DebitNote = 26
        CreditNote = 27
    End Enum

End Class
End Namespace
