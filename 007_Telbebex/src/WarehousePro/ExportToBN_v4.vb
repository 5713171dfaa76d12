' Collects purchase invoices, sales invoices, debit notes and credit notes from the operations,
' documents, partners and users tables into one in-memory DataTable, then writes them out as
' pipe-separated text files in code page 1251. Each Fill method builds a grouped SQL query,
' filtered by invoice date or by numeric invoice number and optionally by object ID. It appends
' one row per grouped document to the shared table and tags that row with a two-character type
' code. ExportData walks the table and sends each row, by its code, to a sales, debit-note or
' credit-note file. The Fill calls must run before ExportData, because only rows already in the
' table are written. The VAT flag given to the constructor decides whether stored prices are read
' as gross or net when totals are computed.
Imports Telbebex.Data.Database.DBTypes
Imports Telbebex.Common.CommonModule
Imports System.Data
Imports Telbebex.CommonDatabase
Imports Telbebex.CommonDatabase.AppDefinitions.Documents
Imports System.Windows.Forms
Imports System.IO
Imports System.Text

Namespace WarehousePro
''' <summary>
''' Rows from every Fill call accumulate in tableExport, and nothing shown ever clears it. Calling
''' ExportData twice, or filling again after an export, therefore writes the earlier rows a second
''' time.
''' </summary>
Public Class ExportToBN_v4 : Implements IAccountingExport
    ''' <summary>
    ''' The table schema is built here, so any Fill method can be called right after construction.
    ''' isVAT is kept for the life of the object and changes the total formulas in every Fill query.
    ''' </summary>
    Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal isVAT As Boolean)
        dbApplication = dbApp
        isVATIncluded = isVAT
        ' This only sets the interface file name; WriteExportTable writes to the three
        ' type-specific names below instead.
        ExportFileName = "ExportBN.txt"
        InitExportDataSet()
    End Sub

    ''' <summary>
    ''' Connection used by every Fill method through ExecuteReader; the reader it returns is closed
    ''' at the end of each method.
    ''' </summary>
    Private dbApplication As Telbebex.Data.Database
    ''' <summary>
    ''' True means PriceIn and PriceOut already include VAT, so the net subtotal is got by
    ''' subtracting VAT. False means they are net, so VAT is added to get the total.
    ''' </summary>
    Private isVATIncluded As Boolean
    ''' <summary>
    ''' Shared buffer between the Fill methods, which add rows, and WriteExportTable, which reads
    ''' them; its columns are fixed by InitExportDataSet.
    ''' </summary>
    Private tableExport As DataTable
    ''' <summary>
    ''' Separator placed between fields within one output line; no separator follows the last field.
    ''' </summary>
    Private Const fieldSplitter As String = "|"
    ''' <summary>
    ''' Turns each document date into an eight-digit year-month-day string before it is stored in
    ''' the table, so the output holds no time or culture-dependent separators.
    ''' </summary>
    Private Const dateFormat As String = "yyyyMMdd"

    ''' <summary>
    ''' Target for rows with type code "01" or "11", so purchase and sales invoices share this file.
    ''' A bare file name resolves against the process's current working directory.
    ''' </summary>
    Private _salesFileName As String = "PRODAJBI.TXT"
    ''' <summary>
    ''' Backed by the fileName field declared near the end of the class.
    ''' </summary>
    Public Property ExportFileName As String Implements IAccountingExport.ExportFileName
        Get
            Return fileName
        End Get
        Set(value As String)
            fileName = value
        End Set
    End Property

    ''' <summary>
    ''' Read by WriteExportTable when the first invoice row is written; changing it afterwards has
    ''' no effect on a writer that is already open.
    ''' </summary>
    Public Property SalesFileName As String
        Get
            Return _salesFileName
        End Get
        Set(value As String)
            _salesFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Target for rows with type code "02"; the file is only created if at least one such row
    ''' exists.
    ''' </summary>
    Private _debitNotesFileName As String = "DEBITNOTES.TXT"
    Public Property DebitNotesFileName As String
        Get
            Return _debitNotesFileName
        End Get
        Set(value As String)
            _debitNotesFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Target for rows with type code "03"; like the other targets, an existing file with this name
    ''' is overwritten, not appended to.
    ''' </summary>
    Private _creditNotesFileName As String = "CREDITNOTES.TXT"
    Public Property CreditNotesFileName As String
        Get
            Return _creditNotesFileName
        End Get
        Set(value As String)
            _creditNotesFileName = value
        End Set
    End Property

#Region "Data load"
    ''' <summary>
    ''' Adds purchase-invoice rows, tagged "11", for documents whose InvoiceDate falls in the range.
    ''' Date.MinValue for either bound leaves that side open, and an objID of 0 or less means no
    ''' object filter.
    ''' </summary>
    Public Sub FillPurchaseInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
        ' Both expressions are spliced into the SELECT as text. VAT itself is always Qtty*VATIn,
        ' so only the net and gross columns swap formulas. With VAT included, Qtty 2, PriceIn 12
        ' and VATIn 2 give a subtotal of 20, VAT of 4 and a total of 24. Without it, PriceIn 10
        ' and VATIn 2 give the same 20, 4 and 24.
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceIn - o.VATIn))"
            sqlTotal = "SUM(o.Qtty * o.PriceIn)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceIn)"
            sqlTotal = "SUM(o.Qtty * (o.PriceIn + o.VATIn))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDateFilter As String
        Dim lstParameters As Object()
        ' The filter text and the parameter array are chosen together. The first two values always
        ' fill the OperType IN (?,?) placeholders and any dates follow, matching the order of the
        ' ? marks in the finished SQL.
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                sqlDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' Both bounds are set, so BETWEEN includes both ends. The first two numbers are
                ' the operation types the query accepts.
                lstParameters = {1, 42, dateFrom, dateTo}
            Case EnumDocFilter.From
                sqlDateFilter = "AND d.InvoiceDate >= ?"
                lstParameters = {1, 42, dateFrom}
            Case EnumDocFilter.To
                sqlDateFilter = "AND d.InvoiceDate <= ?"
                lstParameters = {1, 42, dateTo}
            Case Else
                sqlDateFilter = String.Empty
                lstParameters = {1, 42}
        End Select

        Dim strSql As String
        ' The tables are joined in the WHERE clause: operations match documents on both OperType
        ' and Acct, and each operation is tied to its partner and to the operator user. The type
        ' code is a literal, so every row from this query carries "11".
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'11' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATIn) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        ' objID is an Integer, so the formatted value can only be digits and an optional sign; the
        ' clause is skipped for 0 and for negative values.
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        ' Grouping by partner, invoice number, date, payment type and user code sums every
        ' operation of a document into one row. A document whose operations have different
        ' operators becomes several rows. ORDER BY 3 sorts by the third selected column,
        ' PartnerBulstat.
        strSql += String.Format(" AND o.OperType IN (?,?) " & _
                                sqlDateFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        ' Parameters bind to the ? marks by position, so the array order chosen above must match
        ' the SQL text exactly.
        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        ' Each grouped record becomes one table row; if the query returns nothing, the table is
        ' left unchanged.
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                ' The value is converted to Date first and then formatted, so the column holds
                ' text such as eight digits with no time part. A null date here would make CDate
                ' throw.
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                ' Totals pass through MIRound with 2 before storing; CDbl would throw on a null
                ' sum.
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                ' The row only joins the table here, after all its columns are set.
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        ' The reader is closed only on the normal path; an exception inside the loop leaves it to
        ' whatever the Database class does.
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Same query as the date overload, but the range is applied to the invoice number. A bound of
    ''' 0 or less counts as unset, and the numbers are compared numerically after a CAST to float.
    ''' </summary>
    Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceIn - o.VATIn))"
            sqlTotal = "SUM(o.Qtty * o.PriceIn)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceIn)"
            sqlTotal = "SUM(o.Qtty * (o.PriceIn + o.VATIn))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDocFilter As String
        Dim lstParameters As Object()
        ' GetDocumentsFilterState treats only positive numbers as set, so passing 0 for docNoTo
        ' gives an open-ended "from" filter.
        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' Casting makes "00012" compare as 12, so zero-padded invoice numbers still sort
                ' and filter by value rather than as text.
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                lstParameters = {1, 42, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                lstParameters = {1, 42, docNoFrom}
            Case EnumDocFilter.To
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                lstParameters = {1, 42, docNoTo}
            Case Else
                sqlDocFilter = String.Empty
                lstParameters = {1, 42}
        End Select

        Dim strSql As String
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'11' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATIn) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        strSql += String.Format(" AND o.OperType IN (?,?) " & _
                                sqlDocFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")
        ' The parameter array holds the two operation types followed by the one or two
        ' invoice-number bounds, in that order.
        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)

        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Adds sales-invoice rows, tagged "01", using the out-prices and out-VAT of the operations and
    ''' the same date rules as the purchase overload.
    ''' </summary>
    Public Sub FillSaleInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            ' Same gross-or-net rule as for purchases but on PriceOut and VATOut. With VAT
            ' included, Qtty 3, PriceOut 6 and VATOut 1 give a subtotal of 15, VAT of 3 and a
            ' total of 18.
            sqlSubTotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            sqlTotal = "SUM(o.Qtty * o.PriceOut)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceOut)"
            sqlTotal = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDateFilter As String
        Dim lstParameters As Object()
        ' Only positive filters add placeholders; with no dates set, the array carries just the
        ' two operation types.
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                sqlDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' The two leading numbers fill the two OperType placeholders written as an OR pair
                ' in the SQL below.
                lstParameters = {2, 16, dateFrom, dateTo}
            Case EnumDocFilter.From
                sqlDateFilter = "AND d.InvoiceDate >= ?"
                lstParameters = {2, 16, dateFrom}
            Case EnumDocFilter.To
                sqlDateFilter = "AND d.InvoiceDate <= ?"
                lstParameters = {2, 16, dateTo}
            Case Else
                sqlDateFilter = String.Empty
                lstParameters = {2, 16}
        End Select

        Dim strSql As String
        ' Identical joins and grouping to the purchase query; only the price columns and the
        ' literal "01" differ.
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'01' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATOut) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        ' The two OperType placeholders come before the date placeholders in the SQL, which is why
        ' the operation types lead the parameter array.
        strSql += String.Format(" AND (o.OperType = ? OR o.OperType = ?) " & _
                                sqlDateFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Sales invoices filtered by numeric invoice number. Rows land in the same table as every
    ''' other Fill call and are later routed to the sales file together with purchase rows.
    ''' </summary>
    Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            sqlTotal = "SUM(o.Qtty * o.PriceOut)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceOut)"
            sqlTotal = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDocFilter As String
        Dim lstParameters As Object()
        ' Both bounds positive gives BETWEEN; one positive bound gives a one-sided comparison;
        ' none gives no number filter at all.
        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                lstParameters = {2, 16, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                lstParameters = {2, 16, docNoFrom}
            Case EnumDocFilter.To
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                lstParameters = {2, 16, docNoTo}
            Case Else
                sqlDocFilter = String.Empty
                lstParameters = {2, 16}
        End Select

        Dim strSql As String
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'01' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATOut) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        strSql += String.Format(" AND (o.OperType = ? OR o.OperType = ?) " & _
                                sqlDocFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Adds debit-note rows, tagged "02", filtered by date. Unlike the invoice methods, only a
    ''' single operation type is matched, so the parameter array starts with one value instead of
    ''' two.
    ''' </summary>
    Public Sub FillDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            sqlTotal = "SUM(o.Qtty * o.PriceOut)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceOut)"
            sqlTotal = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDateFilter As String
        Dim lstParameters As Object()
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                sqlDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                ' One leading number for the single OperType placeholder, then the two dates.
                lstParameters = {26, dateFrom, dateTo}
            Case EnumDocFilter.From
                sqlDateFilter = "AND d.InvoiceDate >= ?"
                lstParameters = {26, dateFrom}
            Case EnumDocFilter.To
                sqlDateFilter = "AND d.InvoiceDate <= ?"
                lstParameters = {26, dateTo}
            Case Else
                sqlDateFilter = String.Empty
                lstParameters = {26}
        End Select

        Dim strSql As String
        ' Uses out-prices like the sales query and carries the literal "02", which later sends
        ' these rows to DebitNotesFileName.
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'02' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATOut) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        ' A single equality on OperType here, so exactly one value precedes the date parameters.
        strSql += String.Format(" AND o.OperType = ? " & _
                                sqlDateFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Debit notes filtered by numeric invoice number, with the same positive-means-set rule and
    ''' the same single operation type as the date overload.
    ''' </summary>
    Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            sqlTotal = "SUM(o.Qtty * o.PriceOut)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceOut)"
            sqlTotal = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDocFilter As String
        Dim lstParameters As Object()
        ' Every branch keeps the operation type first so that it lines up with the OperType
        ' placeholder that comes earlier in the SQL.
        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                lstParameters = {26, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                lstParameters = {26, docNoFrom}
            Case EnumDocFilter.To
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                lstParameters = {26, docNoTo}
            Case Else
                sqlDocFilter = String.Empty
                lstParameters = {26}
        End Select

        Dim strSql As String
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'02' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATOut) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        strSql += String.Format(" AND o.OperType = ? " & _
                                sqlDocFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Adds credit-note rows, tagged "03", filtered by date on the out-prices; one operation type
    ''' is matched, as for debit notes.
    ''' </summary>
    Public Sub FillCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            sqlTotal = "SUM(o.Qtty * o.PriceOut)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceOut)"
            sqlTotal = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDateFilter As String
        Dim lstParameters As Object()
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                sqlDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                lstParameters = {27, dateFrom, dateTo}
            Case EnumDocFilter.From
                sqlDateFilter = "AND d.InvoiceDate >= ?"
                lstParameters = {27, dateFrom}
            Case EnumDocFilter.To
                sqlDateFilter = "AND d.InvoiceDate <= ?"
                lstParameters = {27, dateTo}
            Case Else
                sqlDateFilter = String.Empty
                lstParameters = {27}
        End Select

        Dim strSql As String
        ' The literal "03" is the only value WriteExportTable uses to route these rows to
        ' CreditNotesFileName.
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'03' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATOut) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        strSql += String.Format(" AND o.OperType = ? " & _
                                sqlDateFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Credit notes filtered by numeric invoice number; the rows join the shared table alongside
    ''' any added earlier.
    ''' </summary>
    Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
        Dim sqlSubTotal, sqlTotal As String
        If isVATIncluded Then
            sqlSubTotal = "SUM(o.Qtty * (o.PriceOut - o.VATOut))"
            sqlTotal = "SUM(o.Qtty * o.PriceOut)"
        Else
            sqlSubTotal = "SUM(o.Qtty * o.PriceOut)"
            sqlTotal = "SUM(o.Qtty * (o.PriceOut + o.VATOut))"
        End If

        Dim rdReader As IDataReader

        Dim sqlDocFilter As String
        Dim lstParameters As Object()
        ' With both bounds set, BETWEEN is inclusive, so 5 and 8 select invoice numbers 5, 6, 7
        ' and 8 when they exist.
        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                lstParameters = {27, docNoFrom, docNoTo}
            Case EnumDocFilter.From
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                lstParameters = {27, docNoFrom}
            Case EnumDocFilter.To
                sqlDocFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                lstParameters = {27, docNoTo}
            Case Else
                sqlDocFilter = String.Empty
                lstParameters = {27}
        End Select

        Dim strSql As String
        strSql = String.Format("SELECT p.Company AS CompanyName, p.TaxNo AS CompanyVATRegistration, p.Bulstat AS PartnerBulstat, " _
                               & "'03' AS DocType, d.InvoiceNumber AS DocNo, d.InvoiceDate AS DocDate, d.PaymentType AS PayType, " _
                               & "u.Code AS UserCode, {0} AS DocSubTotal, SUM(o.Qtty * o.VATOut) AS DocVAT, {1} AS DocTotal " _
                               & "FROM operations o, documents d, partners p, users u " _
                               & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID AND o.OperatorID = u.ID", sqlSubTotal, sqlTotal)
        If objID > 0 Then
            strSql += String.Format(" AND o.ObjectID = {0}", objID)
        End If
        strSql += String.Format(" AND o.OperType = ? " & _
                                sqlDocFilter & _
                                " GROUP BY p.Company, p.TaxNo, p.Bulstat, d.InvoiceNumber, d.InvoiceDate, d.PaymentType, u.Code ORDER BY 3")

        rdReader = dbApplication.ExecuteReader(strSql, lstParameters)
        While rdReader.Read
            With tableExport
                Dim dr As DataRow
                dr = tableExport.NewRow
                .BeginInit()
                dr("DocType") = rdReader("DocType")
                dr("DocNo") = rdReader("DocNo")
                dr("PartnerBulstat") = rdReader("PartnerBulstat")
                dr("DocDate") = CDate(rdReader("DocDate")).ToString(dateFormat)
                dr("CompanyName") = rdReader("CompanyName")
                dr("CompanyVATRegistration") = rdReader("CompanyVATRegistration")
                dr("UserCode") = rdReader("UserCode")
                dr("DocSubTotal") = MIRound(CDbl(rdReader("DocSubTotal")), 2)
                dr("DocVAT") = MIRound(CDbl(rdReader("DocVAT")), 2)
                dr("DocTotal") = MIRound(CDbl(rdReader("DocTotal")), 2)
                dr("PayType") = rdReader("PayType")
                If Not (String.IsNullOrEmpty(dr("CompanyVATRegistration").ToString()) Or dr("CompanyVATRegistration").ToString() = " ") Then
                    dr("CompanyVATRegistration") = "BG"
                End If
                .EndInit()
                .Rows.Add(dr)
            End With
        End While
        rdReader.Close()
    End Sub

    ''' <summary>
    ''' Writes whatever the Fill calls have put in the table so far; with an empty table no file is
    ''' opened or touched.
    ''' </summary>
    Public Sub ExportData() Implements IAccountingExport.ExportData
        WriteExportTable()
    End Sub

    ''' <summary>
    ''' Column order matters: WriteExportTable writes fields by column index, skipping DocType and
    ''' UserCode. Each line therefore reads DocNo, DocDate, CompanyName, CompanyVATRegistration,
    ''' PartnerBulstat, DocSubTotal, DocVAT, DocTotal, PayType.
    ''' </summary>
    Private Sub InitExportDataSet()
        tableExport = New DataTable("ExportTable")

        tableExport.Columns.Add("DocType", GetType(String))
        tableExport.Columns.Add("DocNo", GetType(String))
        tableExport.Columns.Add("DocDate", GetType(String))
        tableExport.Columns.Add("CompanyName", GetType(String))
        tableExport.Columns.Add("CompanyVATRegistration", GetType(String))
        tableExport.Columns.Add("UserCode", GetType(String))
        tableExport.Columns.Add("PartnerBulstat", GetType(String))
        ' The totals are stored as Double, so CStr later formats them with the current culture's
        ' decimal separator.
        tableExport.Columns.Add("DocSubTotal", GetType(Double))
        tableExport.Columns.Add("DocVAT", GetType(Double))
        tableExport.Columns.Add("DocTotal", GetType(Double))
        ' PayType must stay the last column. WriteExportTable omits the separator after the last
        ' column and expects PayType there, so nothing trails the final field.
        tableExport.Columns.Add("PayType", GetType(Integer))
    End Sub

    ''' <summary>
    ''' Date.MinValue stands for "not given". Both set gives Both, one set gives From or To, and
    ''' neither gives None, which drops the date filter entirely.
    ''' </summary>
    Private Function GetDateFilterState(ByVal docDateFrom As Date, ByVal docDateTo As Date) As EnumDocFilter
        If docDateFrom <> Date.MinValue AndAlso docDateTo <> Date.MinValue Then
            Return EnumDocFilter.Both
        ElseIf docDateFrom <> Date.MinValue Then
            Return EnumDocFilter.From
        ElseIf docDateTo <> Date.MinValue Then
            Return EnumDocFilter.To
        Else
            Return EnumDocFilter.None
        End If
    End Function

    ''' <summary>
    ''' Any number 0 or below counts as not given. For example, 10 and 0 give From, so only invoices
    ''' numbered 10 and higher pass.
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
    ''' Streams the table row by row into up to three files, each opened on first need and shared
    ''' for all later rows of its group.
    ''' </summary>
    Private Sub WriteExportTable()
        ' Code page 1251 is the Windows Cyrillic encoding, so names containing characters outside
        ' it are written as replacement characters.
        Dim enc1251 As Encoding = Encoding.GetEncoding(1251)
        Dim swSales As StreamWriter = Nothing
        Dim swDebitNotes As StreamWriter = Nothing
        Dim swCreditNotes As StreamWriter = Nothing
        Dim swCurrent As StreamWriter = Nothing

        Try
        With tableExport 'tableExport contains different document types and should be split into streams
            For Each dRow As DataRow In .Rows
                ' Every row added by the Fill methods carries one of these four codes, so one case
                ' always matches and swCurrent is set before any field is written.
                Select Case CStr(dRow("DocType"))
                    ' Purchase ("11") and sales ("01") rows share one writer, so both end up in
                    ' the same sales file in table order.
                    Case "01", "11"
                        If (swSales Is Nothing) Then
                            ' False for append means an existing file is truncated the first time
                            ' a row of this group appears; groups with no rows leave their files
                            ' as they were.
                            swSales = New StreamWriter(SalesFileName, False, enc1251)
                        End If
                        swCurrent = swSales

                    Case "03"
                        If (swCreditNotes Is Nothing) Then
                            swCreditNotes = New StreamWriter(CreditNotesFileName, False, enc1251)
                        End If
                        swCurrent = swCreditNotes

                    Case "02"
                        If (swDebitNotes Is Nothing) Then
                            swDebitNotes = New StreamWriter(DebitNotesFileName, False, enc1251)
                        End If
                        swCurrent = swDebitNotes
                End Select

                ' Loops over columns by index, so each line mirrors the table's column order.
                For col As Integer = 0 To .Columns.Count - 1
                    ' DocType only chose the target file, and UserCode is used for grouping in the
                    ' query; neither is written.
                    If (col = .Columns.IndexOf("DocType") Or col = .Columns.IndexOf("UserCode")) Then
                        Continue For
                    End If
                    ' Any value other than "2" is written as "1". For example, stored pay types 1,
                    ' 3 and 4 all come out as "1", and only 2 stays "2".
                    If (col = .Columns.IndexOf("PayType")) Then
                        Dim paytype As String = ""
                        If CStr(dRow(col)) <> "2" Then
                            paytype = "1"
                        Else
                            paytype = "2"
                        End If
                        swCurrent.Write(paytype)
                        ' PayType is the last column, so this check normally leaves it without a
                        ' trailing separator.
                        If (col <> .Columns.Count - 1) Then
                            swCurrent.Write(fieldSplitter)
                        End If
                    ElseIf col = .Columns.Count - 1 Then
                        ' Last column: written without a separator; a database null becomes an
                        ' empty field.
                        swCurrent.Write(If(dRow.IsNull(col), String.Empty, CStr(dRow(col))))
                    Else
                        ' Nulls become empty text but keep their separator, so the field count per
                        ' line stays fixed even when values are missing.
                        swCurrent.Write(If(dRow.IsNull(col), String.Empty, CStr(dRow(col))) & fieldSplitter)
                    End If
                Next
                ' Ends the record; each table row produces exactly one line in its target file.
                swCurrent.WriteLine()
            Next
        End With
        Finally

        ' Writers are closed here, after every row is written or when writing stops early. Closing
        ' flushes their buffered text to the files.
        If (Not swSales Is Nothing) Then
            swSales.Close()
        End If
        If (Not swCreditNotes Is Nothing) Then
            swCreditNotes.Close()
        End If
        If (Not swDebitNotes Is Nothing) Then
            swDebitNotes.Close()
        End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Storage for ExportFileName, set to "ExportBN.txt" by the constructor.
    ''' </summary>
    Private fileName As String


#Region "Unused methods"
    ''' <summary>
    ''' These members exist to satisfy IAccountingExport; calling them adds no rows and queries
    ''' nothing.
    ''' </summary>
    Public Sub FillPurchaseReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData
    End Sub

    Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData
    End Sub

    Public Sub FillSaleReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillSaleReceiptData
    End Sub

    Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData
    End Sub

    Public Sub FillReceivedCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData
    End Sub

    Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData
    End Sub

    Public Sub FillReceivedDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData
    End Sub

    Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData
    End Sub
#End Region 'unused methods

End Class
End Namespace
