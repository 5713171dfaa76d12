Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Namespace WarehousePro
Public Class PrintCustomDocuments

    '*********************************************************************************************
    ' class collecting the data for the custom document templates.
    '*********************************************************************************************

    Private dbConnection As Database
    Private config As Configuration

    ''' <summary>
    ''' Both dependencies are only stored here; every query in the class runs through dbConnection,
    ''' and the pricing and display choices read config on each call.
    ''' </summary>
    Public Sub New(ByVal dbConn As Database, ByVal cfg As Configuration)
        dbConnection = dbConn
        config = cfg
    End Sub

    ''' <summary>
    ''' Retrieves the invoices data. The invoices are related to each other by their Invoice number.
    ''' </summary>
    ''' <param name="operType">The oper type.</param>
    ''' <param name="docNumber">The doc number.</param>
    ''' <returns>System.Data.Dataset.</returns>
    Public Function GetInvoiceData(ByVal operType As TOperType, ByVal docNumber As String) As Dataset
        Dim sql As String
        Dim reader As IDataReader = Nothing
        ' objArray, objDates and objPartnerID are parallel lists: index i of each describes the
        ' same document, and GetDocumentData depends on that alignment when it builds the "number
        ' / date" list.
        Dim objArray As New List(Of Integer)
        Dim objDates As New List(Of Date)
        Dim objPartnerID As New List(Of Integer)

        ' Collects the Acct numbers of every document row that carries this invoice number for the
        ' given operation type, so one invoice can cover several operations.
        sql = "SELECT Acct FROM documents WHERE OperType = ? AND InvoiceNumber = ?"
        Try
            ' The enum is passed as its integer value; the positional "?" parameters must be given
            ' in the same order as they appear in the SQL.
            reader = dbConnection.ExecuteReader(sql, New Object() {CInt(operType), docNumber})

            While reader.Read
                objArray.Add(reader("Acct"))
            End While

            reader.Close()

            ' The loop walks a ToArray snapshot, so removing an entry from objArray inside the
            ' loop does not disturb the enumeration.
            For Each objNumber As Integer In objArray.ToArray
                ' GROUP BY gives one row per distinct date and partner pair; only the first row is
                ' read, so a document whose operations span several dates or partners contributes
                ' just one pair.
                sql = "SELECT [Date], PartnerID FROM operations WHERE OperType = ? AND Acct = ? GROUP BY [Date], PartnerID"
                reader = dbConnection.ExecuteReader(sql, New Object() {CInt(operType), objNumber})

                If reader.Read Then
                    objDates.Add(reader("Date"))
                    objPartnerID.Add(reader("PartnerID"))
                Else
                    ' A document number with no operation rows is dropped, so objArray stays the
                    ' same length as the date and partner lists.
                    objArray.Remove(objNumber)
                End If

                reader.Close()

            Next
        Catch ex As Exception
            'for debugging purposes
            Throw
        Finally
            ' Runs on both success and failure, so a reader left open by an exception inside the
            ' loop is still closed.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        End Try

        ' With no matching documents all three arrays are empty, and GetDocumentData fails when it
        ' reads docNumbers(0) for the partner query.
        Return GetDocumentData(operType, objArray.ToArray, objDates.ToArray, objPartnerID.ToArray, True)
    End Function

    ''' <summary>
    ''' Retrieves the receipt data to dataset, that is used to fill the receipt template.
    ''' </summary>
    ''' <param name="operType">The operation type</param>
    ''' <param name="docNumber">The document number</param>
    ''' <returns>Dataset contains data for the dedicated receipt.</returns>
    Public Function GetReceiptData(ByVal operType As TOperType, ByVal docNumber As Integer) As Dataset
        ' The date and the partner are read by two separate scalar queries on the same operation
        ' key; each query takes the first value it returns.
        Dim docDate As Date = dbConnection.ExecuteScalar("SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?", _
                                                         New Object() {CInt(operType), docNumber})
        Dim objPartnerID As Integer = dbConnection.ExecuteScalar("SELECT PartnerID FROM operations WHERE OperType = ? AND Acct = ?", _
                                                         New Object() {CInt(operType), docNumber})
        ' The single receipt is wrapped in one-element arrays so it takes the same path as an
        ' invoice; isInvoice False selects the document total and the left-join header query.
        Return GetDocumentData(operType, New Integer() {docNumber}, New Date() {docDate}, New Integer() {objPartnerID}, False)
    End Function

    ''' <summary>
    ''' Retrieves the document data (both operations and payments).
    ''' </summary>
    ''' <param name="operType">The oper type.</param>
    ''' <param name="docNumbers">The document numbers.</param>
    ''' <param name="dates">The doc dates.</param>
    ''' <param name="partnerID">The doc partner ID.</param>
    ''' <param name="isInvoice">if set to <c>true</c> [is invoice].</param>
    ''' <returns>System.Data.Dataset.</returns>
    Private Function GetDocumentData(ByVal operType As TOperType, ByVal docNumbers() As Integer, _
                                     ByVal dates() As Date, ByVal partnerID() As Integer, _
                                     ByVal isInvoice As Boolean) As Dataset
        Dim sql As String
        Dim docData As New DataSet
        ' Dim with an upper bound of length - 1 gives exactly one slot per document; Object arrays
        ' are used because the Database calls take their parameters as Object().
        Dim objNumbers(docNumbers.GetLength(0) - 1) As Object
        Dim objPartnerID(partnerID.GetLength(0) - 1) As Object
        Dim paramsString As String
        Dim selectClause As String
        Dim groupByClause As String
        Dim fromClause As String
        Dim total As Double
        Dim totalInText As String
        Dim totalInTextEnglish As String
        Dim docNumbersAndDates As Text.StringBuilder

        docData.Tables.Clear()
        ' The placeholder list depends only on the array length, so it can be built before the
        ' numbers are copied in; for three documents it is "?, ?, ?".
        paramsString = GetParamsStatement(objNumbers)

        'fill the company data
        sql = "SELECT Code, Company, City, MOL, Address, Phone, Fax, Email, Bulstat, " & _
                "TaxNo AS VatID, BankCode, BankName, BankAcct AS BankAccount, Note1, Note2 " & _
                "FROM registration WHERE IsDefault = -1"
        ' Only the registration row flagged IsDefault = -1 becomes the company block of the
        ' template.
        dbConnection.FillDataset(sql, docData, New String() {"MyCompany"})

        'fill the partner data
        sql = "SELECT p.Code, p.Company, p.Company2 AS DisplayCompany, p.City, p.City2 AS DisplayCity, p.MOL, p.MOL2 AS DisplayMOL, p.Address, p.Address2 AS DisplayAddress, " & _
            "p.Phone, p.Phone2 AS DisplayPhone, p.Fax, p.Email, p.Bulstat, p.TaxNo AS VatID, p.BankCode, p.BankName, p.BankAcct AS BankAccount, p.Discount AS [Discount], " & _
            "p.CardNumber, p.Note1, p.Note2 FROM partners p, operations o " & _
            "WHERE p.ID = o.PartnerID AND o.OperType = ? AND o.Acct = ? GROUP BY p.Code, p.Company, p.Company2, p.City, " & _
            "p.City2, p.MOL, p.MOL2, p.Address, p.Address2, p.Phone, p.Phone2, p.Fax, p.Email, p.Bulstat, p.TaxNo, p.BankCode, p.BankName, p.BankAcct, p.Discount, p.CardNumber, p.Note1, p.Note2"
        ' The partner is taken from the first document only. The GROUP BY collapses the one row
        ' per operation line into a single partner row.
        dbConnection.FillDataset(sql, docData, New String() {"Partner"}, New Object() {CInt(operType), docNumbers(0)})

        docNumbersAndDates = New Text.StringBuilder

        ' Copies the numbers and partner IDs into the Object arrays used as query parameters; the
        ' later IN (...) queries need these filled.
        docNumbers.CopyTo(objNumbers, 0)
        partnerID.CopyTo(objPartnerID, 0)

        ' Invoices sum the sale prices of fixed operation types, while other documents price by
        ' their own type and the configuration.
        If isInvoice Then
            total = GetInvoiceTotal(objNumbers)
        Else
            total = GetDocumentTotal(operType, objNumbers)
        End If

        ' The same total is spelled out twice: once in the configured language and country, and
        ' once in English for bilingual templates.
        totalInText = NumberToText.Convert(total, config.Language, config.Country)
        totalInTextEnglish = NumberToText.Convert(total, TLanguage.English, TCountry.None)

        ' Builds a comma-separated "number / dd.MM.yyyy" list without a trailing separator, for
        ' example "101 / dd.MM.yyyy, 102 / dd.MM.yyyy" for two documents.
        For i As Integer = 0 To docNumbers.GetLength(0) - 1
            If i = docNumbers.GetLength(0) - 1 Then
                docNumbersAndDates.Append(docNumbers(i) & " / " & dates(i).ToString("dd.MM.yyyy"))
            Else
                docNumbersAndDates.Append(docNumbers(i) & " / " & dates(i).ToString("dd.MM.yyyy") & ", ")
            End If
        Next


        ' The total, the two texts and the receipts list are written into the SQL as constant
        ' columns, so each header row carries them. The total uses the invariant culture so the
        ' decimal separator is always a point, e.g. 1234.5. CONVERT style 104 renders dates as
        ' dd.mm.yyyy.
        selectClause = String.Format("SELECT o.OperType, o.Acct AS ReceiptNo, CONVERT(char, o.Date, 104) AS ReceiptDate, " & _
                                     "o.Note AS [Note], obj.Name AS ObjectName, u.Name AS OperatorName, " & _
                                     "o.SrcDocID, {0} AS Total, '{1}' AS ToWords, '{2}' AS ToWordsEnglish, " & _
                                     "d.InvoiceNumber AS InvoiceNo, CONVERT(char, d.InvoiceDate, 104) AS InvoiceDate, " & _
                                     "d.TaxDate, d.ExternalInvoiceNumber AS ToInvoiceDocNo, d.ExternalInvoiceDate AS ToInvoiceDate, " & _
                                     "d.Recipient, d.EGN, d.Provider AS IssuedBy, d.Reason, d.Description AS [Description], " & _
                                     "d.Place, '{3}' AS ReceiptsInfo", total.ToString(System.Globalization.CultureInfo.InvariantCulture), totalInText, totalInTextEnglish, docNumbersAndDates.ToString)

        ' Every non-aggregated column of the select list is repeated here, so the many detail rows
        ' of one operation collapse into a single header row.
        groupByClause = " GROUP BY o.OperType, o.Acct, o.Date, o.Note, obj.Name, u.Name, o.SrcDocID, d.InvoiceNumber, " & _
            "d.InvoiceDate, d.TaxDate, d.ExternalInvoiceNumber, d.ExternalInvoiceDate, d.Recipient, d.EGN, d.Provider, " & _
            "d.Reason, d.Description, d.Place"

        ' Derived table d reduces document rows to one per distinct set of invoice attributes. It
        ' keeps MAX(Acct) and MIN(OperType) as keys, so only the operation whose Acct equals that
        ' maximum joins to the invoice fields.
        fromClause = "(SELECT MAX(Acct) AS DocNo, MIN(OperType) AS DocOperType, " & _
            "InvoiceNumber, InvoiceDate, TaxDate, ExternalInvoiceNumber, " & _
            "ExternalInvoiceDate, Recipient, EGN, Provider, Reason, [Description], Place" & _
            " FROM documents GROUP BY InvoiceNumber, InvoiceDate, TaxDate, ExternalInvoiceNumber, " & _
            "ExternalInvoiceDate, Recipient, EGN, Provider, Reason, [Description], Place) d"

        'fill the operations data
        If isInvoice Then
            ' The invoice header uses inner joins, so an operation without a matching user, object
            ' or document row yields no header. The oper type condition is inlined as a literal,
            ' so the only parameters are the document numbers.
            sql = String.Format("{0} FROM operations o, users u, objects obj, {1} " & _
            "WHERE o.OperatorID = u.ID AND o.ObjectID = obj.ID AND d.DocOperType = o.OperType AND d.DocNo = o.Acct AND {2} " & _
            "AND o.Acct IN ({3}) {4}", selectClause, fromClause, _
            GetOperTypeStatement("o", operType), GetParamsStatement(objNumbers), groupByClause)

            ' The parameter array must match the IN list placeholder count, which holds because
            ' both come from objNumbers.
            dbConnection.FillDataset(sql, docData, New String() {"OperationHeader"}, objNumbers)
        Else
            ' The receipt header uses left joins, so the row is still returned when the user,
            ' object or document row is absent; the d columns are then null.
            sql = String.Format("{0} FROM ((operations o LEFT JOIN users u ON o.OperatorID = u.ID) LEFT JOIN objects obj ON o.ObjectID = obj.ID)" & _
            " LEFT JOIN {1} ON (d.DocOperType = o.OperType AND d.DocNo = o.Acct) " & _
            "WHERE {2} AND o.Acct = ? {3}", selectClause, fromClause, _
            GetOperTypeStatement("o", operType), groupByClause)

            ' A single parameter is passed because this query has only the one "o.Acct = ?"
            ' placeholder.
            dbConnection.FillDataset(sql, docData, New String() {"OperationHeader"}, New Object() {docNumbers(0)})
        End If

        'fill the details data
        sql = "SELECT o.Qtty, " & GetOperationPriceStatement(operType) & ", o.PriceIn, o.PriceOut, o.VatIn, " & _
            "o.VatOut, o.Discount, o.Lot, l.SerialNo, l.EndDate, l.ProductionDate, l.Location, " & _
            "o.Sign, crn.Currency AS CurrencyName, o.CurrencyRate, o.UserRealTime, g.Code AS GoodsCode, " & _
            "g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, g.Description AS GoodsDescription, " & _
            "g.Barcode1, g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, " & _
            "g.PriceIn AS GoodsPriceIn, g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, " & _
            "g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, g.PriceOut5 AS GoodsPriceOut5, " & _
            "g.PriceOut6 AS GoodsPriceOut6, g.PriceOut7 AS GoodsPriceOut7, g.PriceOut8 AS GoodsPriceOut8, " & _
            "g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, g.MinQtty, g.NormalQtty AS NominalQtty " & _
            "FROM operations o, goods g, lots l, currencies crn " & _
            "WHERE o.GoodID = g.ID AND o.LotID = l.ID AND o.CurrencyID = crn.ID AND " & _
            GetOperTypeStatement("o", operType) & " AND o.Acct IN (" & paramsString & ")"

        dbConnection.FillDataset(sql, docData, New String() {"OperationDetails"}, objNumbers)

        'fill the payments data
        sql = "SELECT p.EndDate AS DueDate, MIN(pt.Name) AS PaymentType, " & GetPaymentStatement(operType, objNumbers, objPartnerID) & _
              " FROM payments p, paymenttypes pt WHERE p.Type = pt.ID AND " & GetOperTypeStatement("p", operType) & _
              " AND p.Acct = ? GROUP BY p.EndDate, p.OperType, p.Acct"

        dbConnection.FillDataset(sql, docData, New String() {"Payment"}, New Object() {docNumbers(0)})

        'fill the vat value
        sql = "SELECT vg.Name, vg.VATValue AS VATPercent, " & _
                "SUM(o.Qtty * o.VatOut) AS VATSubTotal " & _
                "FROM vatgroups vg, operations o, goods g " & _
                "WHERE vg.ID = g.TaxGroup AND g.ID = o.GoodID AND " & _
                GetOperTypeStatement("o", operType) & " AND o.Acct IN (" & paramsString & ")" & _
                " GROUP BY vg.Name, vg.VATValue"
        dbConnection.FillDataset(sql, docData, New String() {"VatGroups"}, objNumbers)

        ' fill the configuration data - the views in the report will read the configuration from this table
        sql = String.Format("SELECT {0} AS IsVATIncluded, {1} AS IsPriceInHidden, " & _
                            "{2} AS CurrentUserID, {3} AS IsLotsEnabled FROM [system]", _
                            Math.Abs(CInt(config.VATPrice)), _
                            Math.Abs(CInt(config.HideDeliveryPrices)), _
                            config.ActiveUserID, _
                            Math.Abs(CInt(config.Lot)))

        dbConnection.FillDataset(sql, docData, New String() {"Configuration"})

        Return docData

    End Function

    ''' <summary>
    ''' Retrieves the part of the sql statement with the paid amount, the balance and the advance payments.
    ''' </summary>
    ''' <param name="operType">The oper type.</param>
    ''' <param name="objNumbers">The array containing document numbers.</param>
    ''' <param name="objPartnerID">The array containing partner IDs.</param>
    ''' <returns>System.String.</returns>
    Private Function GetPaymentStatement(ByVal operType As TOperType, ByVal objNumbers As Object(), _
                                         ByVal objPartnerID As Object()) As String
        Dim paidAmount As Object
        Dim balance As Object
        Dim result As String
        Dim sql As String
        Dim partnerParams() As Object

        ' PaidAmount adds the quantities of the payment rows with Mode > 0 for every listed
        ' document.
        sql = "SELECT SUM(Qtty) FROM payments WHERE " & GetOperTypeStatement("payments", operType) & _
            " AND Acct IN (" & GetParamsStatement(objNumbers) & ") AND Mode > 0"

        paidAmount = dbConnection.ExecuteScalar(sql, objNumbers)

        ' A null or DBNull sum, meaning no matching rows, renders as an empty string and is
        ' replaced by 0.00.
        If paidAmount IsNot Nothing AndAlso Not String.IsNullOrEmpty(paidAmount.ToString) Then
            ' The value is formatted with the invariant culture and two decimals so it can be
            ' embedded as a SQL literal; 12.5 becomes "12.50 AS PaidAmount, ".
            result = Convert.ToDouble(paidAmount).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS PaidAmount, "
        Else
            result = "0.00 AS PaidAmount, "
        End If

        ' The partner for the balance is looked up from the first document only; the objPartnerID
        ' argument is not used here.
        partnerParams = New Object() {dbConnection.ExecuteScalar("SELECT PartnerID FROM operations " & _
                                                                  "WHERE Acct = ? AND OperType = ?", _
                                                                  New Object() {objNumbers(0), CInt(operType)})}
        ' Balance sums quantity times mode times sign over all payment rows of that partner,
        ' regardless of document.
        sql = "SELECT SUM(Qtty * Mode * Sign) FROM payments WHERE PartnerID = ?"
        balance = dbConnection.ExecuteScalar(sql, partnerParams)

        If balance IsNot Nothing AndAlso Not String.IsNullOrEmpty(balance.ToString) Then
            result &= Convert.ToDouble(balance).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS Balance, "
        Else
            result &= "0.00 AS Balance, "
        End If

        ' AdvancePayment adds the quantities of Payment-type rows with Mode = -1 whose Acct is in
        ' the document list.
        sql = "SELECT SUM(Qtty) FROM payments WHERE OperType = " & CStr(TOperType.Payment) & " AND Acct IN (" & GetParamsStatement(objNumbers) & ") AND Mode = -1"

        balance = dbConnection.ExecuteScalar(sql, objNumbers)

        If balance IsNot Nothing AndAlso balance IsNot DBNull.Value Then
            result &= Convert.ToDouble(balance).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS AdvancePayment, "
        Else
            result &= "0.00 AS AdvancePayment, "
        End If


        ' PartnerAdvanceBalance covers every partner in the list. A partner repeated in the list
        ' only repeats a placeholder, and the IN condition still matches each row once.
        sql = "SELECT SUM(Qtty * Mode) FROM payments WHERE OperType = " & CStr(TOperType.Payment) & " AND PartnerID IN (" & GetParamsStatement(objPartnerID) & ")"

        balance = dbConnection.ExecuteScalar(sql, objPartnerID)

        If balance IsNot Nothing AndAlso balance IsNot DBNull.Value Then
            result &= Convert.ToDouble(balance).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS PartnerAdvanceBalance"
        Else
            result &= "0.00 AS PartnerAdvanceBalance"
        End If

        ' The fragment ends without a trailing comma because the caller appends " FROM" directly
        ' after it.
        Return result
    End Function

    ''' <summary>
    ''' Retrieves the total for the document.
    ''' </summary>
    ''' <param name="operType">The oper type.</param>
    ''' <param name="objNumbers">The array containing document numbers.</param>
    ''' <returns>System.Double.</returns>
    Private Function GetDocumentTotal(ByVal operType As TOperType, ByVal objNumbers As Object()) As Double
        Dim sql As String
        Dim result As Double
        Dim priceCalcStatementNoVat As String = String.Empty

        ' Picks the price expression summed per line. When config.VATPrice is set the bare price
        ' column is used, otherwise price plus VAT: Qtty 2, PriceIn 10 and VATIn 2 give 20 with
        ' VATPrice set and 24 without.
        Select Case operType
            Case TOperType.Prihod, TOperType.ISPrihod, TOperType.PlanPrihod, TOperType.Production
                If config.VATPrice Then
                    priceCalcStatementNoVat = "PriceIn"
                Else
                    priceCalcStatementNoVat = "(PriceIn + VATIn)"
                End If
            ' Revisions are priced at purchase or sale prices depending on the configured revision
            ' payment type.
            Case TOperType.Revision
                Select Case config.RevisionPaymentType
                    Case Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE
                        If config.VATPrice Then
                            priceCalcStatementNoVat = "PriceIn"
                        Else
                            priceCalcStatementNoVat = "(PriceIn + VATIn)"
                        End If
                    Case Else
                        If config.VATPrice Then
                            priceCalcStatementNoVat = "PriceOut"
                        Else
                            priceCalcStatementNoVat = "(PriceOut + VATOut)"
                        End If
                End Select
            ' Transfers use sale prices only when TransferPriceOut is set; otherwise they use
            ' purchase prices.
            Case TOperType.Transfer, TOperType.TransferOut
                If config.TransferPriceOut Then
                    If config.VATPrice Then
                        priceCalcStatementNoVat = "PriceOut"
                    Else
                        priceCalcStatementNoVat = "(PriceOut + VATOut)"
                    End If
                Else
                    If config.VATPrice Then
                        priceCalcStatementNoVat = "PriceIn"
                    Else
                        priceCalcStatementNoVat = "(PriceIn + VATIn)"
                    End If
                End If
            Case TOperType.Invoice, TOperType.Report, TOperType.Receipt, TOperType.ISReceipt
                If config.VATPrice Then
                    priceCalcStatementNoVat = "PriceIn"
                Else
                    priceCalcStatementNoVat = "(PriceIn + VATIn)"
                End If
            ' Any operation type not listed above is totalled at sale prices.
            Case Else
                If config.VATPrice Then
                    priceCalcStatementNoVat = "PriceOut"
                Else
                    priceCalcStatementNoVat = "(PriceOut + VATOut)"
                End If
        End Select


        ' Any exception in building, running or rounding the query makes the total 0, so the
        ' caller still gets a number.
        Try
            sql = String.Format("SELECT SUM(Qtty * {0}) FROM operations WHERE " & GetOperTypeStatement("operations", operType) & _
                                " AND Acct IN (" & GetParamsStatement(objNumbers) & ")", _
                                priceCalcStatementNoVat)
            result = MIRound(dbConnection.ExecuteScalar(sql, objNumbers), 2)
        Catch ex As Exception
            result = 0
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Retrieves the total for the invoice.
    ''' </summary>
    ''' <param name="objNumbers">The doc numbers.</param>
    ''' <returns>System.Double.</returns>
    Private Function GetInvoiceTotal(ByVal objNumbers As Object()) As Double
        Dim sql As String
        Dim result As Double
        Dim queryParams As New List(Of Object)

        Try
            ' VATPrice chooses between the bare output price and output price plus output VAT per
            ' line.
            If config.VATPrice Then
                sql = "SELECT SUM(Qtty * PriceOut)"
            Else
                sql = "SELECT SUM(Qtty * (PriceOut + VatOut))"
            End If
            ' The operation types are fixed here and independent of the caller's type, and the
            ' parameter order must match: the two type values first, then one value per document,
            ' so three documents give five parameters.
            sql &= " FROM operations WHERE OperType IN (?, ?) AND Acct IN (" & GetParamsStatement(objNumbers) & ")"
            queryParams.Add(CInt(TOperType.PlanRashod))
            queryParams.Add(CInt(TOperType.PODkupen))
            queryParams.AddRange(objNumbers)
            result = MIRound(dbConnection.ExecuteScalar(sql, queryParams.ToArray), 2)
        Catch ex As Exception
            result = 0
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Retrieves the part of sql statement containing the oper type to be used in WHERE clause of SELECT statements.
    ''' </summary>
    ''' <param name="tableName">Name of the table.</param>
    ''' <param name="operType">The type of the oper.</param>
    ''' <returns>The oper type statement.</returns>
    Private Function GetOperTypeStatement(ByVal tableName As String, ByVal operType As TOperType) As String
        Dim result As String

        ' Paired types match both members through an IN list, while Transfer and TransferOut both
        ' match only Transfer. For example, ("o", Transfer) yields "o.OperType = " followed by the
        ' Transfer value.
        Select Case operType
            Case TOperType.Invoice, TOperType.Report
                result = String.Format("{0}.OperType IN ({1}, {2})", tableName, CInt(TOperType.Invoice), CInt(TOperType.Report))
            Case TOperType.Transfer, TOperType.TransferOut
                result = String.Format("{0}.OperType = {1}", tableName, CInt(TOperType.Transfer))
            Case TOperType.ISReceipt, TOperType.Receipt
                result = String.Format("{0}.OperType IN ({1}, {2})", tableName, CInt(TOperType.ISReceipt), CInt(TOperType.Receipt))
            Case Else
                ' Values are written as integer literals, so callers never have to add parameters
                ' for this condition.
                result = String.Format("{0}.OperType = {1}", tableName, CInt(operType))
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Retrieves the params statement.
    ''' </summary>
    ''' <param name="objArray">The obj array.</param>
    ''' <returns>System.String.</returns>
    Private Function GetParamsStatement(ByVal objArray() As Object) As String
        Dim result As New Text.StringBuilder

        ' Emits one "?" per element separated by ", ": three elements give "?, ?, ?", and an empty
        ' array gives an empty string.
        For i As Integer = 0 To objArray.GetLength(0) - 1
            If i = objArray.GetLength(0) - 1 Then
                result.Append("?")
            Else
                result.Append("?, ")
            End If
        Next

        Return result.ToString
    End Function


    ''' <summary>
    ''' Retrieves the part of the sql statement for calculation of Document Prices.
    ''' </summary>
    ''' <param name="operType">The type of the oper.</param>
    ''' <returns>The price calculation statement.</returns>
    Private Function GetOperationPriceStatement(ByVal operType As TOperType) As String
        Dim result As String
        Dim priceField As String
        Dim applyDiscountStatement As String = String.Empty
        Dim notApplyDiscountStatement As String = String.Empty

        ' Only Prihod displays purchase prices; every other type displays PriceOut.
        Select Case operType
            Case TOperType.Prihod
                priceField = "PriceIn"
            Case Else
                priceField = "PriceOut"
        End Select

        ' With delivery prices hidden and a purchase-price document, all four price columns are
        ' returned as zero.
        If config.HideDeliveryPrices = True And priceField = "PriceIn" Then
            result = " 0 AS Price, 0 AS DiscountedPrice, 0 AS CurrencyPrice, 0 AS CurrencyDiscountedPrice"
        Else
            Select Case config.DiscountCalculation
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    ' The stored price is taken as already discounted, and dividing by (1 -
                    ' Discount/100) recovers the list price. Price 90 with a 10 discount gives 90
                    ' / 0.9 = 100; with CurrencyRate 2 the currency price is 50.
                    applyDiscountStatement = String.Format("o.{0} / (1 - (o.Discount / 100)) / o.CurrencyRate", priceField)
                    notApplyDiscountStatement = String.Format("o.{0} / (1 - (o.Discount / 100))", priceField)
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    ' Here the discount is taken relative to 100 + Discount: with a 10 discount,
                    ' 90 / (1 - 10/110) = 99.
                    applyDiscountStatement = String.Format("o.{0} / (1 - (o.Discount / (100 + o.Discount))) / o.CurrencyRate", priceField)
                    notApplyDiscountStatement = String.Format("o.{0} / (1 - (o.Discount / (100 + o.Discount)))", priceField)
                Case Else
                    'not applicable
                    applyDiscountStatement = String.Format("o.{0} / (1 - (o.Discount / 100)) / o.CurrencyRate", priceField)
                    notApplyDiscountStatement = String.Format("o.{0} / (1 - (o.Discount / 100))", priceField)
            End Select

            ' A 100 discount would make the first formula divide by zero, so the CASE returns 0
            ' for both undiscounted prices whenever Discount is 100.
            result = String.Format(" CASE o.Discount WHEN 100 THEN 0 ELSE {0} END AS CurrencyPrice,", applyDiscountStatement)
            result &= String.Format(" CASE o.Discount WHEN 100 THEN 0 ELSE {0} END AS Price,", notApplyDiscountStatement)
            ' DiscountedPrice is the stored price itself, and CurrencyDiscountedPrice is that
            ' price divided by the currency rate.
            result &= String.Format(" o.{0} AS DiscountedPrice,", priceField)
            result &= String.Format(" o.{0} / o.CurrencyRate AS CurrencyDiscountedPrice", priceField)
        End If

        Return result
    End Function

End Class
End Namespace
