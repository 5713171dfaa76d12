' Builds the DataSets that printed documents are bound to: invoices, received invoices, receipts,
' payment and advance-payment vouchers, price-change lists and revaluation lists. It queries the
' database through the shared Database object and fills named tables. The public Get...Data
' methods first work out the document numbers, dates, partners and operator for the request. Most
' then pass these to GetDocumentData, which fills MyCompany, Partner, OperationHeader, Payment,
' VatGroups, Configuration and OperationDetails in that order; receipts and payments for USA or an
' unset country go to GetUSADocumentData instead. Private helpers return SQL fragments
' (operation-type filters, price columns, "?" placeholder lists) that are spliced into those
' queries, with document numbers bound as positional parameters. The paidAmount and paymentDocNo
' fields are set by the payment methods and read later while the SQL is built.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Resources
Imports System.IO
Imports System.Text

Public Class DocumentsSource
#Region "Fields"
  ''' <summary>
  ''' Every query in this class goes through this object. Each reader opened on it is closed before
  ''' the next query is issued on the same variable.
  ''' </summary>
  Private dbConnection As Database
  ''' <summary>
  ''' Supplies the country, language, active user, registration lookup and the VAT, price-hiding,
  ''' transfer, write-off and revision settings that decide which columns and branches each query
  ''' uses.
  ''' </summary>
  Private config As Configuration
  ''' <summary>
  ''' A value of -1 makes GetPaymentStatement sum the payments rows with Mode &gt; 0; any other
  ''' value is printed as PaidAmount directly. GetPaymentData and GetAdvancePaymentData set it, and
  ''' nothing resets it, so a later call on the same instance still sees the last value.
  ''' </summary>
  Private paidAmount As Double = -1
  ''' <summary>
  ''' A value of -1 means no override. When the country is USA and this is above -1, GetDocumentData
  ''' prints it as SrcDocID instead of MIN(o.SrcDocID). Only GetPaymentData sets it.
  ''' </summary>
  Private paymentDocNo As Long = -1
#End Region

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Counstructor
  ''' </summary>
  ''' <param name="dbConn">Database connection</param>
  ''' <param name="cfg">Configuration</param>
  '''--------------------------------------------------------------------------------
  Public Sub New(ByVal dbConn As Database, ByVal cfg As Configuration)
    ' Only stores the two references; no query runs until one of the Get methods is called.
    dbConnection = dbConn
    config = cfg
  End Sub

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Data for invoice
  ''' </summary>
  ''' <param name="operType">Operation type</param>
  ''' <param name="docNumber">Document number</param>
  ''' <param name="groupData">set to true if a group operation is being printed, otherwise set to false</param>
  ''' <param name="invoicePartnerID">Partner of the invoice: only its documents are matched</param>
  ''' <param name="isOSS">The invoice is an OSS invoice or credit note</param>
  '''--------------------------------------------------------------------------------
  Public Function GetInvoiceData(ByVal operType As CommonModule.TOperType, ByVal docNumber As String, ByVal groupData As Boolean,
                                 ByVal invoicePartnerID As Integer, ByVal isOSS As Boolean) As DataSet
    ' Create temp lists
    Dim docNumbers As New List(Of Integer)
    Dim dates As New List(Of DateTime)
    Dim partnerID As New List(Of Integer)
    ' Overwritten for each document found, so after the loop it holds the operator of the last
    ' document that returned a row.
    Dim operatorID As Integer
    ' Stays Nothing unless exactly one document matched. Nothing makes GetDocumentData use the
    ' active user's registration instead of the document operator's.
    Dim invoiceOperatorID As Integer?

    Dim params As Object()
    Dim reader As IDataReader
    Dim sqlStatement As String

    ' Layout of the values: two operation types, the invoice number, then three document types.
    ' For any type other than Sale or DebitNote, both type slots hold the same value, so "OperType
    ' IN (?, ?)" acts as a plain equality.
    params = New Object() {CInt(operType), CInt(operType), docNumber, 0, 1, 2}
    If operType = CommonModule.TOperType.Sale Or
       operType = CommonModule.TOperType.DebitNote Then

      ' Sale and DebitNote are searched together. An invoice number shared by a sale and a debit
      ' note therefore returns the Acct of both, and they print as one invoice.
      params = New Object() {CInt(CommonModule.TOperType.Sale),
                             CInt(CommonModule.TOperType.DebitNote),
                             docNumber, 0, 1, 2}
    End If
    ' Only documents rows with DocumentType 0, 1 or 2 (OSS: 5 or 6) of the partner are matched.
    If isOSS Then params = New Object() {params(0), params(1), docNumber, CInt(TDocumentType.OSS), CInt(TDocumentType.OSSCreditNote), CInt(TDocumentType.OSSCreditNote)}
    ' The partner ID becomes the seventh value, bound to the "?" in the subquery. Values bind by
    ' position, so this order must match the order of placeholders in the statement below.
    params = New Object() {params(0), params(1), params(2), params(3), params(4), params(5), invoicePartnerID}
    ' The subquery is correlated on documents.OperType. A documents row counts only when an
    ' operations row with the same type and Acct belongs to the given partner, which keeps another
    ' partner's invoice with the same number out.
    sqlStatement = "SELECT Acct FROM documents " &
                   "WHERE OperType IN (?, ?) AND InvoiceNumber = ? AND DocumentType IN (?, ?, ?) AND " &
                   "Acct IN (SELECT Acct FROM operations WHERE OperType = documents.OperType AND PartnerID = ?)"
    ' If any query below throws, the Catch leaves the three lists as far as they were filled, and
    ' control still reaches GetDocumentData with those arrays.
    Try
      reader = dbConnection.ExecuteReader(sqlStatement, params)

      ' Fill the temporary list with values
      While reader.Read
        ' Acct is the document number that ties documents rows to their operations rows, and it is
        ' the value every later query filters on.
        docNumbers.Add(CInt(reader.Item("Acct")))
      End While
      ' Closed before the loop because the same variable is reused for a new reader on each
      ' iteration.
      reader.Close()
      ' For each matched document, the date, partner and operator are read from its operations
      ' rows. The Sale/DebitNote pairing is applied again because documents rows and operations
      ' rows share the type pair.
      For Each docNo As Integer In docNumbers
        params = New Object() {CInt(operType), CInt(operType), docNo}
        If operType = CommonModule.TOperType.Sale Or
           operType = CommonModule.TOperType.DebitNote Then

          params = New Object() {CInt(CommonModule.TOperType.Sale),
                                 CInt(CommonModule.TOperType.DebitNote),
                                 docNo}
        End If

        ' GROUP BY collapses a document's item rows into one row per distinct date, partner and
        ' operator. Only the first returned row is read below.
        sqlStatement = "SELECT [Date], PartnerID, OperatorID FROM operations " &
                       "WHERE OperType IN (?, ?) AND Acct = ? GROUP BY [Date], PartnerID, OperatorID"
        reader = dbConnection.ExecuteReader(sqlStatement, params)

        ' Fill the temporary list with values
        If reader.Read Then
          ' The dates and partnerID lists grow only when a row exists. GetDocumentData pairs dates
          ' with document numbers by index when it builds ReceiptsInfo.
          dates.Add(CDate(reader.Item("Date")))
          partnerID.Add(CInt(reader.Item("PartnerID")))
          ' Kept outside the lists because only the single-document case below uses it.
          operatorID = CInt(reader.Item("OperatorID"))
        End If

        reader.Close()
      Next

      ' Check whether current invoice is from an open invoice
      If docNumbers.Count = 1 Then
        ' If it is -> use the operator ID from the invoice
        invoiceOperatorID = operatorID
      End If
    Catch ex As Exception

    End Try
    ' If it is not -> the current operator's ID is used
    Return GetDocumentData(operType, docNumbers.ToArray, dates.ToArray, partnerID.ToArray, True, groupData, docNumber, invoiceOperatorID)
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get received invoice data
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  '''--------------------------------------------------------------------------------
  Public Function GetReceivedInvoiceData(ByVal operType As CommonModule.TOperType, ByVal docNumber As String, ByVal partnerID As Integer, ByVal groupData As Boolean) As DataSet
    ' Create temp lists
    Dim docNumbers As New List(Of Integer)
    Dim dates As New List(Of DateTime)
    Dim partnerIDs As New List(Of Integer)
    ' Same roles as in GetInvoiceData: the last operator read is used only when exactly one
    ' document matches.
    Dim operatorID As Integer
    Dim invoiceOperatorID As Integer?

    Dim params As Object()
    Dim reader As IDataReader
    Dim sqlStatement As String

    ' Get all invoices with the specified invoice number and operation type
    sqlStatement = "SELECT o.Acct FROM " &
                   "(SELECT OperType, Acct, InvoiceNumber " &
                    "FROM documents WHERE OperType = " & operType & " AND InvoiceNumber = ?) d, " &
                   "operations o WHERE d.OperType = " & operType & " AND d.Acct = o.Acct AND o.PartnerID = " & partnerID

    Try
      ' Only the invoice number is bound as a parameter. The operation type and partner ID are
      ' concatenated into the text as numbers, so with partnerID 15 the statement ends
      ' "o.PartnerID = 15". Unlike GetInvoiceData, no DocumentType filter is applied.
      reader = dbConnection.ExecuteReader(sqlStatement, New Object() {docNumber})

      ' Fill the temporary list with values
      While reader.Read
        docNumbers.Add(CInt(reader.Item("Acct")))
      End While
      reader.Close()

      ' Same per-document lookup as in GetInvoiceData. Sale and DebitNote are searched as a pair,
      ' and the first row per document supplies the date, partner and operator.
      For Each docNo As Integer In docNumbers
        params = New Object() {CInt(operType), CInt(operType), docNo}
        If operType = CommonModule.TOperType.Sale Or
           operType = CommonModule.TOperType.DebitNote Then

          params = New Object() {CInt(CommonModule.TOperType.Sale),
                                 CInt(CommonModule.TOperType.DebitNote),
                                 docNo}
        End If

        ' GROUP BY gives one row per distinct date, partner and operator among the document's item
        ' rows; only the first one is used.
        sqlStatement = "SELECT [Date], PartnerID, OperatorID FROM operations " &
                       "WHERE OperType IN (?, ?) AND Acct = ? GROUP BY [Date], PartnerID, OperatorID"
        reader = dbConnection.ExecuteReader(sqlStatement, params)

        ' Fill the temporary list with values
        If reader.Read Then
          dates.Add(CDate(reader.Item("Date")))
          partnerIDs.Add(CInt(reader.Item("PartnerID")))
          operatorID = CInt(reader.Item("OperatorID"))
        End If

        reader.Close()
      Next

      ' Check whether current invoice is from an open invoice
      If docNumbers.Count = 1 Then
        ' If it is -> use the operator ID from the invoice
        invoiceOperatorID = operatorID
      End If
    Catch ex As Exception

    End Try
    ' If it is not -> the current operator's ID is used
    Return GetDocumentData(operType, docNumbers.ToArray, dates.ToArray, partnerIDs.ToArray, True, groupData, docNumber, invoiceOperatorID)
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get data for voucher data
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="docNumber">Document number</param>
  '''--------------------------------------------------------------------------------
  Public Function GetReceiptData(ByVal operType As CommonModule.TOperType, ByVal docNumber As Integer) As DataSet
    Dim data As DataSet
    ' USA and an unset country use the separate USA layout built from a single document. Every
    ' other country goes through GetDocumentData as a non-invoice.
    Select Case config.Country
      Case CommonModule.TCountry.USA, CommonModule.TCountry.None
        data = GetUSADocumentData(operType, docNumber)
      Case Else
        ' Three separate scalar queries on the same operations rows; each takes the value from the
        ' first row returned.
        Dim date_ As DateTime = CDate(dbConnection.ExecuteScalar("SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber))
        Dim partnerID As Integer = CInt(dbConnection.ExecuteScalar("SELECT PartnerID FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber))
        ' The operator is always given a value here, so GetDocumentData picks the registration of
        ' the document's operator rather than the active user's.
        Dim operatorID As Integer? = CInt(dbConnection.ExecuteScalar("SELECT OperatorID FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber))

        ' isInvoice False makes GetDocumentData use GetDocumentTotal and the header query keyed on
        ' Acct alone. groupData False gives one detail row per operation, and the invoice number
        ' is empty.
        data = GetDocumentData(operType, New Integer() {docNumber}, New Date() {date_}, New Integer() {partnerID}, False, False, String.Empty, operatorID)
    End Select
    Return data
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get the data for the payment voucher
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="docNumber">Document number</param>
  ''' <param name="paidAmount">Paid amount</param>
  '''--------------------------------------------------------------------------------
  Public Function GetPaymentData(ByVal operType As CommonModule.TOperType, ByVal docNumber As Integer, ByVal paidAmount As Double, Optional paymentDocNo As Long = -1) As DataSet
    ' Stored before the data is built because GetPaymentStatement reads the field while
    ' GetDocumentData assembles the Payment query. The value stays set after this call returns.
    Me.paidAmount = paidAmount
    ' The default of -1 leaves SrcDocID to come from the operations rows.
    Me.paymentDocNo = paymentDocNo
    Dim data As DataSet
    ' Same country split as GetReceiptData; only the stored payment values make this method
    ' different.
    Select Case config.Country
      Case CommonModule.TCountry.USA, CommonModule.TCountry.None
        data = GetUSADocumentData(operType, docNumber)
      Case Else
        Dim date_ As DateTime = CDate(dbConnection.ExecuteScalar("SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber))
        Dim partnerID As Integer = CInt(dbConnection.ExecuteScalar("SELECT PartnerID FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber))
        Dim operatorID As Integer? = CInt(dbConnection.ExecuteScalar("SELECT OperatorID FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber))

        data = GetDocumentData(operType, New Integer() {docNumber}, New Date() {date_}, New Integer() {partnerID}, False, False, String.Empty, operatorID)
    End Select
    Return data
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get the data for the advance payment voucher
  ''' </summary>
  ''' <param name="docNumber">Document number</param>
  ''' <param name="paidAmount">Paid amount</param>
  ''' <remarks>If paid amount is set to -1, the PaidAmount and PaidAmountToWords fields are
  ''' calculated from the payments</remarks>
  '''--------------------------------------------------------------------------------
  Public Function GetAdvancePaymentData(ByVal docNumber As Integer, Optional ByVal paidAmount As Double = -1) As DataSet
    ' The default of -1 makes PaidAmount and PaidAmountToWords come from the summed payments.
    ' paymentDocNo is not touched here and keeps whatever value it had.
    Me.paidAmount = paidAmount
    ' The partner comes from the payments table, while the date and operator are read from
    ' operations rows with the same type and Acct.
    Dim partnerID As Integer = CInt(dbConnection.ExecuteScalar("SELECT PartnerID FROM payments WHERE OperType = ? AND Acct = ?", CInt(TOperType.AdvancePayment), docNumber))
    Dim date_ As Date = CDate(dbConnection.ExecuteScalar("SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.AdvancePayment), docNumber))
    ' Like GetReceiptData, this always passes an operator, so the document operator's registration
    ' is used.
    Dim operatorID As Integer? = CInt(dbConnection.ExecuteScalar("SELECT OperatorID FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.AdvancePayment), docNumber))

    ' The AdvancePayment type makes GetDocumentData read the partner from payments with Mode = 1,
    ' build the header from payments, and skip the VAT-in-words text.
    Return GetDocumentData(TOperType.AdvancePayment, New Integer() {docNumber}, New Date() {date_}, New Integer() {partnerID}, False, False, String.Empty, operatorID)
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Gets the data for the change prices document
  ''' </summary>
  ''' <param name="changePricesFormDataSet">Dataset containing the prices to be changed</param>
  '''--------------------------------------------------------------------------------
  Public Function GetChangePricesData(ByRef changePricesFormDataSet As DataSet) As DataSet
    ' A typed set with MyCompany and ItemPrices tables; no operation tables are involved.
    Dim data As New ChangePricesDataSet
    Dim drNewMyCompany As ChangePricesDataSet.MyCompanyRow
    Dim drNewItemPrices As ChangePricesDataSet.ItemPricesRow
    ' GetObjectRegID maps the active user to a registration ID.
    Dim userRegID As Integer = config.GetObjectRegID(config.ActiveUserID)
    ' A positive ID selects that registration row; otherwise the row with IsDefault = -1 is used.
    ' For example, a result of 0 gives "IsDefault = -1".
    Dim condition As String = If(userRegID > 0, "ID = " & userRegID, "IsDefault = -1")
    ' UserName comes from a correlated subquery, with the active user's ID concatenated into the
    ' text.
    Dim sqlSelect As String = "SELECT Company, MOL, Bulstat, City, Address, Phone, Fax, Email, TaxNo AS VatID, " &
                                     "BankCode, BankName, BankAcct AS BankAccount, Note1, Note2, " &
                                     " (SELECT Name FROM users WHERE ID=" & config.ActiveUserID & ") AS UserName " &
                              "FROM registration WHERE " & condition
    Dim companyReader As IDataReader = dbConnection.ExecuteReader(sqlSelect)
    ' One MyCompany row is added per registration row matched. Each reader value is assigned to a
    ' typed column through implicit conversion.
    While companyReader.Read
      drNewMyCompany = data.MyCompany.NewMyCompanyRow
      drNewMyCompany.CompanyName = companyReader("Company")
      drNewMyCompany.MOL = companyReader("MOL")
      drNewMyCompany.Bulstat = companyReader("Bulstat")
      drNewMyCompany.City = companyReader("City")
      drNewMyCompany.Address = companyReader("Address")
      drNewMyCompany.Phone = companyReader("Phone")
      drNewMyCompany.Fax = companyReader("Fax")
      drNewMyCompany.Email = companyReader("Email")
      drNewMyCompany.VatID = companyReader("VatID")
      drNewMyCompany.BankCode = companyReader("BankCode")
      drNewMyCompany.BankName = companyReader("BankName")
      drNewMyCompany.BankAccount = companyReader("BankAccount")
      drNewMyCompany.Note1 = companyReader("Note1")
      drNewMyCompany.Note2 = companyReader("Note2")
      drNewMyCompany.UserName = companyReader("UserName")
      data.MyCompany.Rows.Add(drNewMyCompany)
    End While
    companyReader.Close()

    ' Only the first table of the passed set is read. Each row must have both a Current and an
    ' Original version: in ADO.NET, a row added since the last AcceptChanges has no Original
    ' version, and reading it throws.
    For Each currentDataRow As DataRow In changePricesFormDataSet.Tables(0).Rows
      drNewItemPrices = data.ItemPrices.NewItemPricesRow
      drNewItemPrices.Code = CStr(currentDataRow("Code"))
      drNewItemPrices.Name = CStr(currentDataRow("Name"))
      ' New Prices 
      drNewItemPrices.PriceOut1 = CDbl(currentDataRow("PriceOut1"))
      drNewItemPrices.PriceOut2 = CDbl(currentDataRow("PriceOut2"))
      drNewItemPrices.PriceOut3 = CDbl(currentDataRow("PriceOut3"))
      drNewItemPrices.PriceOut4 = CDbl(currentDataRow("PriceOut4"))
      drNewItemPrices.PriceOut5 = CDbl(currentDataRow("PriceOut5"))
      drNewItemPrices.PriceOut6 = CDbl(currentDataRow("PriceOut6"))
      drNewItemPrices.PriceOut7 = CDbl(currentDataRow("PriceOut7"))
      drNewItemPrices.PriceOut8 = CDbl(currentDataRow("PriceOut8"))
      drNewItemPrices.PriceOut9 = CDbl(currentDataRow("PriceOut9"))
      drNewItemPrices.PriceOut10 = CDbl(currentDataRow("PriceOut10"))
      ' Old Prices 
      drNewItemPrices.OldPriceOut1 = CDbl(currentDataRow("PriceOut1", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut2 = CDbl(currentDataRow("PriceOut2", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut3 = CDbl(currentDataRow("PriceOut3", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut4 = CDbl(currentDataRow("PriceOut4", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut5 = CDbl(currentDataRow("PriceOut5", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut6 = CDbl(currentDataRow("PriceOut6", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut7 = CDbl(currentDataRow("PriceOut7", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut8 = CDbl(currentDataRow("PriceOut8", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut9 = CDbl(currentDataRow("PriceOut9", DataRowVersion.Original))
      drNewItemPrices.OldPriceOut10 = CDbl(currentDataRow("PriceOut10", DataRowVersion.Original))
      ' SelectedPrice and OldSelectedPrice
      drNewItemPrices.SelectedPrice = CDbl(currentDataRow("PriceOut2"))
      ' Price group 2 is used as the selected price for every item, whichever price the form
      ' changed.
      drNewItemPrices.OldSelectedPrice = CDbl(currentDataRow("PriceOut2", DataRowVersion.Original))

      ' Item quantity for all locations
      drNewItemPrices.Qtty = CDec(GetItemQuantityForAllLocations(CInt(currentDataRow("ID"))))
      ' Quantity is summed over all store rows for the item by GetItemQuantityForAllLocations,
      ' which returns 0 if that query fails.
      data.ItemPrices.Rows.Add(drNewItemPrices)
    Next
    Return data
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get the data for the revaluation document
  ''' </summary>
  ''' <param name="targetPrice">Target price</param>
  ''' <param name="sourcePrice">Source price</param>
  ''' <param name="arithOperator">Arithmetic operator</param>
  ''' <param name="revaluationValue">Value, used to revaluate the prices</param>
  ''' <param name="selectedGroupInfo">Info about selected items group</param>
  ''' <param name="inclSubGroups">Include subgroups of the selected group</param>
  ''' <param name="goodID">Good Id</param>
  '''--------------------------------------------------------------------------------
  Public Function GetRevaluationPrintDataSet(ByVal targetPrice As String, ByVal sourcePrice As String, ByVal arithOperator As ArithmeticOperators, ByVal revaluationValue As Double,
                                             ByVal selectedGroupInfo As TGroupResult, ByVal inclSubGroups As Boolean, ByVal goodID As Integer) As DataSet
    ' Fills the same MyCompany row as GetChangePricesData. Here everything is inside a Try, so any
    ' failure returns an empty DataSet with no tables.
    Dim data As New ChangePricesDataSet
    Dim drNewMyCompany As ChangePricesDataSet.MyCompanyRow
    Dim drNewItemPrices As ChangePricesDataSet.ItemPricesRow

    Dim userRegID As Integer = config.GetObjectRegID(config.ActiveUserID)
    Dim condition As String = If(userRegID > 0, "ID = " & userRegID, "IsDefault = -1")
    Dim sqlSelect As String

    ' The registration row is chosen as above: the active user's registration ID when positive,
    ' otherwise IsDefault = -1.
    Try
      sqlSelect = "SELECT Company, MOL, Bulstat, City, Address, Phone, Fax, Email, TaxNo AS VatID, BankCode, BankName, " &
                  "BankAcct AS BankAccount, Note1, Note2, (SELECT Name FROM users WHERE ID=" & config.ActiveUserID & ") AS UserName " &
                  "FROM registration WHERE " & condition
      Dim dr As IDataReader = dbConnection.ExecuteReader(sqlSelect)
      While dr.Read
        drNewMyCompany = data.MyCompany.NewMyCompanyRow
        drNewMyCompany.CompanyName = dr("Company")
        drNewMyCompany.MOL = dr("MOL")
        drNewMyCompany.Bulstat = dr("Bulstat")
        drNewMyCompany.City = dr("City")
        drNewMyCompany.Address = dr("Address")
        drNewMyCompany.Phone = dr("Phone")
        drNewMyCompany.Fax = dr("Fax")
        drNewMyCompany.Email = dr("Email")
        drNewMyCompany.VatID = dr("VatID")
        drNewMyCompany.BankCode = dr("BankCode")
        drNewMyCompany.BankName = dr("BankName")
        drNewMyCompany.BankAccount = dr("BankAccount")
        drNewMyCompany.Note1 = dr("Note1")
        drNewMyCompany.Note2 = dr("Note2")
        drNewMyCompany.UserName = dr("UserName")
        data.MyCompany.Rows.Add(drNewMyCompany)
      End While
      dr.Close()

      ' Both conditions start with " AND", so they can be appended directly after the join
      ' condition; when unused they stay empty and add nothing.
      Dim selectedGroupCondition As String = String.Empty
      Dim selectedGoodCondition As String = String.Empty
      Dim queryParams As Object() = New Object() {}
      ' Group IDs are compared by absolute value on both sides, so a stored GroupID of -7 matches
      ' a selected group 7.
      Dim selectedGroupID As Integer = Math.Abs(selectedGroupInfo.ID)
      If (selectedGroupID > 0) Then
        ' With subgroups, every group whose Code starts with the selected code matches. Code "001"
        ' becomes the pattern "001%", which matches "001" and "001002". This is the only "?" in
        ' the query, so queryParams holds at most one value.
        If (inclSubGroups) Then
          selectedGroupCondition = " AND ABS(g.GroupID) IN " & "(SELECT ID FROM goodsgroups WHERE Code LIKE ?)"
          queryParams = New Object() {selectedGroupInfo.Code & "%"}
        Else
          ' Without subgroups, the exact group ID is concatenated in as a number.
          selectedGroupCondition = " AND ABS(g.GroupID) = " & selectedGroupID
        End If
      End If
      ' Zero or a negative goodID means no single-item filter.
      If (goodID > 0) Then
        selectedGoodCondition = " AND g.ID = " & goodID
      End If

      ' PriceOut1 to PriceOut10 carry the prices stored in goods. The loop below fills the
      ' OldPriceOut columns, which the report reads as the counterpart prices.
      sqlSelect = String.Format("SELECT g.Code, g.Name, g.Measure1 AS Measure, g.PriceOut1 AS PriceOut1, g.PriceOut2 AS PriceOut2, g.PriceOut3 AS PriceOut3, g.PriceOut4 AS PriceOut4, g.PriceOut5 AS PriceOut5, g.PriceOut6 AS PriceOut6, g.PriceOut7 AS PriceOut7, g.PriceOut8 AS PriceOut8, g.PriceOut9 AS PriceOut9, g.PriceOut10 AS PriceOut10, ")
      Dim sourcesAvgPriceByIndex As New StringBuilder
      ' For the column whose name ends in the loop index, OldPriceOutN gets the computed
      ' revaluation expression; every other index copies g.PriceOutN. With targetPrice
      ' "PriceOut3", only OldPriceOut3 holds the computed value. "PriceOut10" matches index 10
      ' only, since it does not end in "1".
      For index = 1 To 10
        If (targetPrice.EndsWith(index.ToString)) Then
          sourcesAvgPriceByIndex.Append(GetPriceRevaluationColumn(targetPrice, sourcePrice, arithOperator, revaluationValue) & " AS OldPriceOut" & index.ToString)
        Else
          sourcesAvgPriceByIndex.Append("g.PriceOut" & index.ToString & " AS OldPriceOut" & index.ToString)
        End If
        sourcesAvgPriceByIndex.Append(",")
      Next
      ' OldSelectedPrice always holds the computed expression, and SelectedPrice below holds the
      ' stored target column. Each appended piece ends in a comma because more columns follow.
      sourcesAvgPriceByIndex.Append(GetPriceRevaluationColumn(targetPrice, sourcePrice, arithOperator, revaluationValue) & " AS OldSelectedPrice,")
      ' SUM(s.Qtty) adds the item's rows from every store location. This is why every goods column
      ' selected unaggregated must appear in the GROUP BY below.
      sqlSelect += sourcesAvgPriceByIndex.ToString & " SUM(s.Qtty) AS Qtty,"
      ' targetPrice is inserted as a bare column name, so it must be a goods column such as
      ' PriceOut2.
      sqlSelect += targetPrice & " AS SelectedPrice, v.VATValue AS VATPercent"
      ' The target price column appears first in the GROUP BY because it is selected unaggregated.
      ' The inner join with store leaves out goods that have no store row at all.
      sqlSelect += String.Format(" FROM goods g, store s, vatgroups v WHERE s.GoodID = g.ID{0}{1} AND g.TaxGroup = v.ID GROUP BY " &
                                 "{2}, g.Code, g.Name, g.Measure1, g.PriceIn, g.PriceOut1, g.PriceOut2, g.PriceOut3, g.PriceOut4, g.PriceOut5, g.PriceOut6, g.PriceOut7, " &
                                 "g.PriceOut8, g.PriceOut9, g.PriceOut10, v.VATValue", selectedGroupCondition, selectedGoodCondition, targetPrice)
      ' The parameter array is empty unless the subgroup LIKE condition was added.
      For Each datarow As DataRow In dbConnection.ExecuteDataset(sqlSelect, queryParams).Tables(0).Rows
        drNewItemPrices = data.ItemPrices.NewItemPricesRow

        drNewItemPrices.Code = CStr(datarow("Code"))
        drNewItemPrices.Name = CStr(datarow("Name"))
        drNewItemPrices.Measure = CStr(datarow("Measure"))

        ' New Prices 
        drNewItemPrices.PriceOut1 = CDbl(datarow("PriceOut1"))
        drNewItemPrices.PriceOut2 = CDbl(datarow("PriceOut2"))
        drNewItemPrices.PriceOut3 = CDbl(datarow("PriceOut3"))
        drNewItemPrices.PriceOut4 = CDbl(datarow("PriceOut4"))
        drNewItemPrices.PriceOut5 = CDbl(datarow("PriceOut5"))
        drNewItemPrices.PriceOut6 = CDbl(datarow("PriceOut6"))
        drNewItemPrices.PriceOut7 = CDbl(datarow("PriceOut7"))
        drNewItemPrices.PriceOut8 = CDbl(datarow("PriceOut8"))
        drNewItemPrices.PriceOut9 = CDbl(datarow("PriceOut9"))
        drNewItemPrices.PriceOut10 = CDbl(datarow("PriceOut10"))
        ' Old Prices 
        drNewItemPrices.OldPriceOut1 = CDbl(datarow("OldPriceOut1"))
        drNewItemPrices.OldPriceOut2 = CDbl(datarow("OldPriceOut2"))
        drNewItemPrices.OldPriceOut3 = CDbl(datarow("OldPriceOut3"))
        drNewItemPrices.OldPriceOut4 = CDbl(datarow("OldPriceOut4"))
        drNewItemPrices.OldPriceOut5 = CDbl(datarow("OldPriceOut5"))
        drNewItemPrices.OldPriceOut6 = CDbl(datarow("OldPriceOut6"))
        drNewItemPrices.OldPriceOut7 = CDbl(datarow("OldPriceOut7"))
        drNewItemPrices.OldPriceOut8 = CDbl(datarow("OldPriceOut8"))
        drNewItemPrices.OldPriceOut9 = CDbl(datarow("OldPriceOut9"))
        drNewItemPrices.OldPriceOut10 = CDbl(datarow("OldPriceOut10"))

        ' SelectedPrice and OldSelectedPrice and Quantity
        drNewItemPrices.SelectedPrice = CDbl(datarow("SelectedPrice"))
        drNewItemPrices.OldSelectedPrice = CDbl(datarow("OldSelectedPrice"))
        ' The SUM arrives as a floating value and is converted through Double to the table's
        ' Decimal column.
        drNewItemPrices.Qtty = CDec(CDbl(datarow("Qtty")))

        data.ItemPrices.Rows.Add(drNewItemPrices)
      Next
      Return data
    Catch ex As Exception
      ' Any failure, from the company lookup or the price query, returns a DataSet with no tables.
      Return New DataSet()
    End Try
  End Function

  ''' <summary>
  ''' Returns an SQL expression that revalues g.&lt;sourcePrice&gt; by revaluationValue and rounds
  ''' it to config.DecimalPlacesPrice places. For example, multiplication with source "PriceOut1",
  ''' value 1.1 and 2 places gives "ROUND(g.PriceOut1 * 1.1, 2)". The result is spliced into the
  ''' revaluation select list.
  ''' </summary>
  Private Function GetPriceRevaluationColumn(targetPrice As String,
                                             sourcePrice As String,
                                             arithOperator As ArithmeticOperators,
                                             revaluationValue As Double) As String
    Select Case arithOperator
      Case ArithmeticOperators.aoSubtraction
        Return String.Format("ROUND(g.{1} - {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
      Case ArithmeticOperators.aoAddition
        Return String.Format("ROUND(g.{1} + {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
      Case ArithmeticOperators.aoDivision
        ' A divisor of zero yields the constant 0.0 in place of a division, so the query never
        ' divides by zero.
        If (revaluationValue = 0) Then
          Return "0.0"
        Else
          Return String.Format("ROUND(g.{1} / {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
        End If
      Case ArithmeticOperators.aoMultiplication
        Return String.Format("ROUND(g.{1} * {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
      Case ArithmeticOperators.aoPercentageIncrease
        ' Divides by 1 + value/100. A value of 20 gives a factor of 1.2, so 120 becomes 100.
        Return String.Format("ROUND(g.{1} / {2}, {3})", targetPrice, sourcePrice, 1 + revaluationValue / 100, config.DecimalPlacesPrice)
      Case ArithmeticOperators.aoPercentageIncreaseBack
        ' Multiplies by the same factor as aoPercentageIncrease; a value of 20 turns 100 into 120.
        Return String.Format("ROUND(g.{1} * {2}, {3})", targetPrice, sourcePrice, 1 + revaluationValue / 100, config.DecimalPlacesPrice)
      Case ArithmeticOperators.aoPercentageDecrease
        ' aoPercentageDecrease multiplies by 1 - value / 100, as the program's DiscountPercent
        ' revaluation does. A value of 20 gives a factor of 0.8, and 10 becomes 8.
        Return String.Format("ROUND(g.{1} * {2}, {3})", targetPrice, sourcePrice, 1 - revaluationValue / 100, config.DecimalPlacesPrice)
      ' An operator not listed here fails the assertion in debug builds and returns an empty
      ' expression.
      Case Else
        Debug.Assert(False, "Unknown arithmetic operation!")
        Return String.Empty
    End Select
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Gets the data for the used documents
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="docNumbers">Document numbers</param>
  ''' <param name="dates">Document dates</param>
  ''' <param name="partnerID">Partner ID</param>
  ''' <param name="isInvoice">Is invoice or not</param>
  '''--------------------------------------------------------------------------------
  Private Function GetDocumentData(ByVal operType As CommonModule.TOperType, ByVal docNumbers() As Integer, ByVal dates() As Date, ByVal partnerID() As Integer,
                                   ByVal isInvoice As Boolean, ByVal groupInvoiceData As Boolean, ByVal invoiceNumber As String, ByVal operatorID As Integer?) As DataSet
    ' The report binds to these tables by the names given in each FillDataset call: MyCompany,
    ' Partner, OperationHeader, Payment, VatGroups, Configuration and OperationDetails.
    Dim data As New DataSet
    Dim sqlSelect As String
    ' Sized to the number of documents and filled by CopyTo below. VB array bounds are upper
    ' indexes, so three documents give indexes 0 to 2.
    Dim params(docNumbers.GetLength(0) - 1) As Object
    Dim paramsPartner(partnerID.GetLength(0) - 1) As Object
    Dim resultTotal As Double
    Dim result As DataSet

    ' Only the length matters here, so the list can be built before the values are copied in:
    ' three documents give "?, ?, ?".
    Dim paramsStr As String = GetParamsStatement(params)
    data.Tables.Clear()
    Dim receiptsInfo As StringBuilder
    Dim userCode As Integer
    ' A document operator, when given, decides whose registration heads the document; otherwise
    ' the active user's is used.
    If operatorID.HasValue Then
      userCode = config.GetObjectRegID(operatorID.Value)
    Else
      userCode = config.GetObjectRegID(config.ActiveUserID)
    End If

    ' The same rule as elsewhere: a positive registration ID selects that row, otherwise the
    ' IsDefault = -1 row.
    Dim condition As String = If(userCode > 0, "ID = " & userCode, "IsDefault = -1")
    sqlSelect = "SELECT Code, Company, City, MOL, Address, Phone, Fax, Email, Bulstat, TaxNo AS VatID, " &
                       "BankCode, BankName, BankAcct AS BankAccount, BankVATAcct, Note1, Note2 FROM registration WHERE " & condition
    dbConnection.FillDataset(sqlSelect, data, New String() {"MyCompany"})
    ' Partner
    If (operType = TOperType.AdvancePayment) Then
      ' Advance payments take the partner from payments rows with Mode = 1. Grouping on every
      ' selected column collapses that payment's rows into one partner row.
      sqlSelect = "SELECT p.Code, p.Company, p.Company2 AS DisplayCompany, p.City, p.City2 AS DisplayCity, p.MOL, p.MOL2 AS DisplayMOL, " &
                         "p.Address, p.Address2 AS DisplayAddress, p.Phone, p.Phone2 AS DisplayPhone, p.Fax, p.Email, p.Bulstat, p.TaxNo AS VatID, " &
                         "p.BankCode, p.BankName, p.BankAcct AS BankAccount, p.BankVatName AS BankVatName, p.BankVatAcct AS BankVATAcct, " &
                         "p.Discount AS [Discount], p.CardNumber, p.Note1, p.Note2, p.PriceGroup AS PriceGroup " &
                  "FROM partners p, payments paym WHERE p.ID = paym.PartnerID AND paym.Mode = 1 AND paym.OperType = ? AND paym.Acct = ? GROUP BY p.Code, p.Company, p.Company2, " &
                         "p.City, p.City2, p.MOL, p.MOL2, p.Address, p.Address2, p.Phone, p.Phone2, p.Fax, p.Email, p.Bulstat, p.TaxNo, p.BankCode, " &
                         "p.BankName, p.BankAcct, p.BankVatName, p.BankVatAcct, p.Discount, p.CardNumber, p.Note1, p.Note2, p.PriceGroup"

    Else
      ' Other types take the partner from the operations rows of the document, grouped the same
      ' way.
      sqlSelect = "SELECT p.Code, p.Company, p.Company2 AS DisplayCompany, p.City, p.City2 AS DisplayCity, p.MOL, p.MOL2 AS DisplayMOL, " &
                         "p.Address, p.Address2 AS DisplayAddress, p.Phone, p.Phone2 AS DisplayPhone, p.Fax, p.Email, p.Bulstat, p.TaxNo AS VatID, " &
                         "p.BankCode, p.BankName, p.BankAcct AS BankAccount, p.BankVatName AS BankVatName, p.BankVatAcct AS BankVATAcct, " &
                         "p.Discount AS [Discount], p.CardNumber, p.Note1, p.Note2, p.PriceGroup AS PriceGroup " &
                  "FROM partners p, operations o WHERE p.ID = o.PartnerID AND o.OperType = ? AND o.Acct = ? GROUP BY p.Code, p.Company, p.Company2, " &
                         "p.City, p.City2, p.MOL, p.MOL2, p.Address, p.Address2, p.Phone, p.Phone2, p.Fax, p.Email, p.Bulstat, p.TaxNo, p.BankCode, " &
                         "p.BankName, p.BankAcct, p.BankVatName, p.BankVatAcct, p.Discount, p.CardNumber, p.Note1, p.Note2, p.PriceGroup"
    End If
    ' Only the first document number and the exact operation type are bound. For a group invoice,
    ' the first document's partner stands for all documents.
    dbConnection.FillDataset(sqlSelect, data, New String() {"Partner"}, New Object() {CInt(operType), docNumbers(0)})

    ' Receipts information
    receiptsInfo = New StringBuilder

    ' From here on, params holds the document numbers and is reused as the positional values for
    ' every "IN (...)" query below.
    docNumbers.CopyTo(params, 0)
    partnerID.CopyTo(paramsPartner, 0)
    ' Invoices total Sale and DebitNote together through GetInvoiceTotal. Other documents use
    ' GetDocumentTotal, which follows the configured price column and may return 0 when delivery
    ' prices are hidden.
    If (isInvoice) Then
      resultTotal = GetInvoiceTotal(operType, params)
    Else
      resultTotal = GetDocumentTotal(operType, params)
    End If

    ' Math.Abs means a total of -12.50 is spelled as 12.50 in words, while the Total column keeps
    ' the sign.
    Dim resultToWords As String = NumberToText.Convert(Math.Abs(resultTotal), config.Language, config.Country)
    Dim resultVATToWords As String = String.Empty
    ' Advance payments leave VATToWords as an empty string.
    If Not (operType = TOperType.AdvancePayment) Then
      resultVATToWords = NumberToText.Convert(Math.Abs(VATSum(operType, params)), config.Language, config.Country)
    End If
    ' The English wording always uses the English language and USA country settings, whatever the
    ' configured country is.
    Dim resultToWordsEnglish As String = NumberToText.Convert(Math.Abs(resultTotal), TLanguage.English, TCountry.USA)

    ' ReceiptsInfo lists each document as "number / dd.MM.yyyy", with ", " between entries and
    ' none after the last. It reads dates at the same index as docNumbers.
    For index As Integer = 0 To docNumbers.Length - 1
      If index = docNumbers.GetLength(0) - 1 Then
        receiptsInfo.Append(docNumbers(index) & " / " & dates(index).ToString("dd.MM.yyyy"))
      Else
        receiptsInfo.Append(docNumbers(index) & " / " & dates(index).ToString("dd.MM.yyyy") & ", ")
      End If
    Next

    ' Receipt (document) main info
    Dim placeExpression As String = "d.Place"
    ' Both expressions default to the documents columns. They are inserted unquoted as SQL
    ' expressions, so any replacement must itself be valid SQL.
    Dim issuedByExpression As String = "d.Provider"
    Dim srcDocID As String = "MIN(o.SrcDocID)"
    Try
      ' A TransferOut document shows its source object's name as Place. Cash and bank payments
      ' show the active user's name as IssuedBy.
      Select Case operType
        Case TOperType.TransferOut
          placeExpression = GetObjectFromStatement(docNumbers(0))
        Case TOperType.otCashPayment, TOperType.otBankPayment
          Dim user As String = CStr(dbConnection.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", config.ActiveUserID)).Trim
          ' The user name is passed through ParseInputParameter and wrapped in quotes to form an
          ' SQL string literal.
          issuedByExpression = "'" & dbConnection.ParseInputParameter(user, False) & "'"
      End Select
      ' For USA, an explicit payment document number replaces the aggregated SrcDocID with a
      ' numeric literal.
      If config.Country = TCountry.USA AndAlso paymentDocNo > -1 Then
        srcDocID = paymentDocNo.ToString
      End If
    Catch ex As Exception
      placeExpression = "' '"
      issuedByExpression = "' '"
    End Try

    ' Slot {0} is the note expression and carries its own alias and trailing comma. {1} is
    ' formatted with the invariant culture so the decimal separator is a period. {2}, {3}, {6},
    ' {7} and {8} are text placed between single quotes. {9} is the SrcDocID expression.
    sqlSelect = String.Format("SELECT o.OperType, o.Acct AS ReceiptNo, CONVERT(char, o.Date, 104) AS ReceiptDate, {0} obj.Code AS ObjectCode, obj.Name2 AS ObjectName, " &
                                     "u.Code AS OperatorCode, u.Name2 AS OperatorName, {9} AS SrcDocID, {1} AS Total, '{2}' AS ToWords, " &
                                     "'{3}' AS ToWordsEnglish, d.InvoiceNumber AS InvoiceNo, CONVERT(char, d.InvoiceDate, 104) AS InvoiceDate, CONVERT(char, d.TaxDate, 104) AS TaxDate, " &
                                     "d.ExternalInvoiceNumber AS ToInvoiceDocNo, CONVERT(char, d.ExternalInvoiceDate, 104) AS ToInvoiceDate, d.Recipient, d.EGN, " &
                                     "{4} AS IssuedBy, d.Reason, d.Description AS [Description], {5} AS Place, '{6}' AS ReceiptsInfo, '{7}' AS OperDescription, " &
                                     "'{8}' AS VATToWords",
                              GetNoteExpression(isInvoice, operType, params), resultTotal.ToString(System.Globalization.CultureInfo.InvariantCulture), resultToWords, resultToWordsEnglish,
                              issuedByExpression, placeExpression, receiptsInfo.ToString, GetOperDescription(operType), resultVATToWords, srcDocID)

    ' Every unaggregated column of the header select must be listed here, or the grouped query is
    ' rejected.
    Dim strGroupBy As String = " GROUP BY o.OperType, o.Acct, o.Date, obj.Code, obj.Name2, u.Code, u.Name2, " &
                                     "d.InvoiceNumber, d.InvoiceDate, d.TaxDate, d.ExternalInvoiceNumber, d.ExternalInvoiceDate, d.Recipient, d.EGN, d.Provider, " &
                                     "d.Reason, d.Description, d.Place"
    ' Derived table d holds one row per distinct set of document fields for the first document
    ' only. The type filter uses the group form, so Sale and DebitNote rows both qualify. DocNo is
    ' MAX(Acct), which here equals the first document number.
    Dim strFrom As String = "(SELECT MAX(Acct) AS DocNo, MIN(OperType) AS DocOperType, InvoiceNumber, InvoiceDate, " &
                                       "TaxDate, ExternalInvoiceNumber, ExternalInvoiceDate, Recipient, EGN, Provider, Reason, [Description], Place " &
                            "FROM documents WHERE " & GetOperTypeStatement("documents", operType, True) & " AND " &
                                                      "documents.Acct = " & docNumbers(0) & " GROUP BY InvoiceNumber, " &
                                                      "InvoiceDate, TaxDate, ExternalInvoiceNumber, ExternalInvoiceDate, Recipient, EGN, Provider, " &
                                                      "Reason, [Description], Place) d"

    ' Invoice header: the inner joins and the IN list admit all documents, but the join on d.DocNo
    ' keeps header rows only for the first document. The extra InvoiceNumber condition is bound
    ' last.
    If isInvoice Then
      sqlSelect = String.Format("{0} FROM operations o, users u, objects obj, {1} " &
                                "WHERE o.OperatorID = u.ID AND o.ObjectID = obj.ID AND " &
                                      "d.DocOperType = o.OperType AND d.DocNo = o.Acct AND " & GetOperTypeStatement("o", operType, True) &
                                      " AND o.Acct IN (" & GetParamsStatement(params) & ") AND InvoiceNumber = ? {2}",
                                 sqlSelect, strFrom, strGroupBy)
      ' Declared with upper bound params.Length, so it has one more slot than params. Two
      ' documents give slots 0 to 2, with the invoice number in slot 2, matching the final "?".
      Dim headerParams(params.Length) As Object
      params.CopyTo(headerParams, 0)
      headerParams(params.Length) = invoiceNumber
      dbConnection.FillDataset(sqlSelect, data, New String() {"OperationHeader"}, headerParams)
    Else
      ' Non-invoice header: the left joins keep the operations rows even when no user, object or
      ' documents row matches, and only the first document number is bound.
      If operType <> TOperType.AdvancePayment Then
        sqlSelect = String.Format("{0} FROM ((operations o LEFT JOIN users u ON o.OperatorID = u.ID) LEFT JOIN objects obj ON o.ObjectID = obj.ID) " &
                                    "LEFT JOIN {1} ON (d.DocOperType = o.OperType AND d.DocNo = o.Acct) WHERE " & GetOperTypeStatement("o", operType, True) &
                                            " AND o.Acct = ? {2}", sqlSelect, strFrom, strGroupBy)
      Else
        ' The advance payment header is read from payments. Most columns are ' ' or 0
        ' placeholders, and the column names match the other headers so the same OperationHeader
        ' layout applies.
        sqlSelect = String.Format("SELECT paym.OperType, paym.Acct AS ReceiptNo, CONVERT(char, paym.Date, 104) AS ReceiptDate, " &
                                     "obj.Name AS ObjectName, u.Name AS OperatorName, 0 AS SrcDocID, 0 AS Total, ' ' AS ToWords, ' ' AS ToWordsEnglish, " &
                                     "' ' AS InvoiceNo, ' ' AS InvoiceDate, ' ' AS TaxDate, ' ' AS ToInvoiceDocNo, " &
                                     "' ' AS ToInvoiceDate, ' ' AS Recipient, ' ' AS EGN , ' ' AS IssuedBy, ' ' AS Reason, " &
                                     "' ' AS [Description], ' ' AS Place, ' ' AS ReceiptsInfo, ' ' AS OperDescription, ' ' AS VATToWords " &
                               "FROM ((payments paym LEFT JOIN users u ON paym.UserID = u.ID) LEFT JOIN objects obj ON paym.ObjectID = obj.ID) " &
                                    "LEFT JOIN {0} ON (d.DocOperType = paym.OperType AND d.DocNo = paym.Acct) WHERE " & GetOperTypeStatement("paym", operType, True) &
                                            " AND paym.Acct = ?" &
                               " GROUP BY paym.OperType, paym.Acct, paym.Date, obj.Name, u.Name", strFrom)
      End If
      ' Both non-invoice forms have a single "?" for the document number.
      dbConnection.FillDataset(sqlSelect, data, New String() {"OperationHeader"}, New Object() {docNumbers(0)})
    End If

    ' Payment
    sqlSelect = "SELECT CONVERT(char, p.EndDate, 104) AS DueDate, MIN(pt.Name) AS PaymentType, " & GetPaymentStatement(operType, params, paramsPartner) &
                " FROM payments p, paymenttypes pt WHERE p.Type = pt.ID AND " & GetOperTypeStatement("p", operType, False) & " AND p.Acct = ? GROUP BY p.EndDate, p.OperType, p.Acct"
    ' GetPaymentStatement has already run its own queries while the text above was built, so its
    ' values sit in this query as literals. One Payment row is returned per EndDate of the first
    ' document.
    dbConnection.FillDataset(sqlSelect, data, New String() {"Payment"}, New Object() {docNumbers(0)})
    ' Set payment method to be the same that is in the Payment tab for invoices from document
    If isInvoice Then
      ' Only the first Payment row is overwritten, and only when one exists.
      If data.Tables("Payment").Rows.Count > 0 Then
        ' The filled column can come back read-only, so the flag is cleared before the value is
        ' written. If the documents lookup fails, an empty string is written.
        data.Tables("Payment").Columns("PaymentType").ReadOnly = False
        data.Tables("Payment").Rows(0).Item("PaymentType") = GetPaymentTypeFromDocuments(operType, params)
      End If
    End If

    ' Vat groups and operations
    sqlSelect = "SELECT vg.Name, vg.VATValue AS VATPercent, SUM(o.Qtty * o.PriceOut) AS SubTotal, SUM(o.Qtty * o.VatOut) AS VATSubTotal " &
                "FROM vatgroups vg, operations o, goods g WHERE vg.ID = g.TaxGroup AND g.ID = o.GoodID AND " & GetOperTypeStatement("o", operType, False) &
                " AND o.Acct IN (" & paramsStr & ") GROUP BY vg.Name, vg.VATValue"
    ' Sums the amounts and VAT per VAT group across all documents in the IN list, always from
    ' PriceOut and VatOut.
    dbConnection.FillDataset(sqlSelect, data, New String() {"VatGroups"}, params)

    ' Configuration for PartnersDoc.rpt region
    If config.Country = TCountry.Bulgaria Then
      ' IsVATIncluded is 0 only when VAT-exclusive prices are combined with VAT registration, and
      ' 1 otherwise. For example, VATPrice False with VATRegistration True gives 0. The Integer 0
      ' or 1 becomes a Boolean, and CInt(True) is -1, so Math.Abs turns it back into 1.
      Dim VatRegistration As Boolean = If(Not config.VATPrice AndAlso config.VATRegistration, 0, 1)
      Dim vatPrice As Integer = Math.Abs(CInt(VatRegistration))
      sqlSelect = String.Format("SELECT {0} AS IsVATIncluded, {1} AS IsPriceInHidden, {2} AS CurrentUserID, " &
                                "{3} AS IsLotsEnabled FROM [system]",
                                vatPrice, Math.Abs(CInt(config.HideDeliveryPrices)), config.ActiveUserID, Math.Abs(CInt(config.Lot)))
    Else
      ' Other countries take IsVATIncluded from VATPrice alone. Math.Abs turns VB's True (-1) into
      ' 1.
      sqlSelect = String.Format("SELECT {0} AS IsVATIncluded, {1} AS IsPriceInHidden, {2} AS CurrentUserID, " &
                                "{3} AS IsLotsEnabled FROM [system]",
                                Math.Abs(CInt(config.VATPrice)), Math.Abs(CInt(config.HideDeliveryPrices)),
                                config.ActiveUserID, Math.Abs(CInt(config.Lot)))
    End If

    ' The selected values are constants, so each row of the system table yields an identical
    ' Configuration row.
    dbConnection.FillDataset(sqlSelect, data, New String() {"Configuration"})

    ' Production uses its own detail query, which groups by o.PriceIn and o.OperType so that
    ' materials and products stay apart. Other types use GetOperationDetailsSQL.
    If (operType = TOperType.Production) Then
      sqlSelect = GetProductionDetailsSQL(operType, params)
    Else
      sqlSelect = GetOperationDetailsSQL(operType, groupInvoiceData, params)
    End If
    ' The document numbers are bound to the "IN (...)" placeholders that the detail SQL built from
    ' the same array.
    dbConnection.FillDataset(sqlSelect, data, New String() {"OperationDetails"}, params)

    ' Runs after OperationHeader is filled because the logo is written into that table's first
    ' row.
    AddLogoColumn(data.Tables("OperationHeader"))

    result = data

    Return result
  End Function

  ''' <summary>
  ''' Returns the sum of the VAT values
  ''' </summary>
  ''' <param name="operType">Operation type</param>
  ''' <param name="objNumbers">Object numbers</param>
  Private Function VATSum(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As Double
    ' Purchase-side types sum Qtty * VatIn and all others sum Qtty * VatOut over every document in
    ' the list. No matching rows gives DBNull, which returns 0. Other sums are MIRounded to 2
    ' places.
    Dim vatSumValue As Object
    Dim sqlSelect As String = String.Empty
    Dim isPurchase As Boolean

    Select Case operType
      Case CommonModule.TOperType.Delivery, CommonModule.TOperType.ReceivedDebitNote, CommonModule.TOperType.ReceivedCreditNote
        isPurchase = True
      Case Else
        isPurchase = False
    End Select

    If isPurchase Then
      sqlSelect = "SELECT SUM(o.Qtty * o.VatIn) FROM operations as o WHERE " & GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & GetParamsStatement(objNumbers) & ")"
    Else
      sqlSelect = "SELECT SUM(o.Qtty * o.VatOut) FROM operations as o WHERE " & GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & GetParamsStatement(objNumbers) & ")"
    End If
    vatSumValue = dbConnection.ExecuteScalar(sqlSelect, objNumbers)
    If vatSumValue Is Convert.DBNull Then
      Return 0
    End If
    Return CommonModule.MIRound(CDbl(vatSumValue), 2)
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  '''  Generates the SQL for the operation details
  ''' </summary>
  ''' <param name="operType">Operation type</param>
  ''' <param name="groupData">Group by </param>
  ''' <param name="objNumbers">Object numbers</param>
  '''--------------------------------------------------------------------------------
  Private Function GetOperationDetailsSQL(ByVal operType As CommonModule.TOperType, ByVal groupData As Boolean, ByVal objNumbers() As Object) As String
    Dim paramsStr As String = GetParamsStatement(objNumbers)
    Dim selectedPriceColumn As String = String.Empty
    Dim groupBy As String = String.Empty
    Dim sqlSelect As String

    ' In grouped mode, operation rows with the same price, VAT, discount, lot, currency and goods
    ' fields merge into one row with summed quantity; two rows of 2 and 3 become one row of 5.
    ' When the calculation price is PriceIn, o.PriceIn joins the grouping because the price
    ' expressions select it unaggregated.
    If groupData Then
      If GetCalculationPrice(operType) = "PriceIn" Then
        selectedPriceColumn = "o.PriceIn,"
      End If
      sqlSelect = String.Format("SELECT {0}SUM(o.Qtty) AS Qtty, {0}SUM(o.Qtty) AS ActualQtty, 0 AS QttyDiff, " & GetOperationPriceStatement(operType) &
                             ", g.PriceIn AS PriceIn, o.PriceOut, 0 AS VatIn, o.VatOut, o.Discount, MIN(o.Lot) AS Lot, l.SerialNo, CONVERT(char, l.EndDate, 104) AS EndDate, " &
                              "CONVERT(char, l.ProductionDate, 104) AS ProductionDate, l.Location, MIN(o.Sign) AS [Sign], crn.Currency AS CurrencyName, o.CurrencyRate, " &
                              "MIN(o.UserRealTime) AS UserRealTime, g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, g.Description AS GoodsDescription, g.Barcode1, " &
                              "g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, " &
                              "g.PriceIn AS GoodsPriceIn, g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, g.PriceOut3 AS GoodsPriceOut3, " &
                              "g.PriceOut4 AS GoodsPriceOut4, g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, g.PriceOut7 AS GoodsPriceOut7, " &
                              "g.PriceOut8 AS GoodsPriceOut8, g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, g.MinQtty, g.NormalQtty AS NominalQtty, " &
                              "MIN(o.Note) AS [Note], MIN(o.OperType) AS OperType, " & GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, " &
                               "vatgroups.Code AS VATCode " &
                            "FROM operations o, goods g, lots l, currencies crn, vatgroups " &
                            "WHERE g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND o.LotID = l.ID AND o.CurrencyID = crn.ID AND " & GetOperTypeStatement("o", operType, False) &
                            " AND o.Acct IN (" & paramsStr &
                            ") GROUP BY " & selectedPriceColumn & " o.PriceOut, o.VatOut, o.Discount, l.SerialNo, " &
                                  "l.EndDate, l.ProductionDate, l.Location, crn.Currency, o.CurrencyRate, g.Code, g.Name, g.Name2, g.Description, g.Barcode1, " &
                                  "g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, g.PriceIn, " &
                                  "g.PriceOut1, g.Priceout2, g.PriceOut3, g.PriceOut4, g.PriceOut5, g.PriceOut6, g.PriceOut7, " &
                                  "g.PriceOut8, g.PriceOut9, g.PriceOut10, g.MinQtty, g.NormalQtty, vatgroups.Code, vatgroups.VATValue ORDER BY MIN(o.ID) ASC", groupBy)
    Else
      ' Revision rows are read in pairs. A row with SrcDocID 1 gives ActualQtty as its negated
      ' quantity, and Qtty from the row whose ID is exactly one higher with SrcDocID 2. For
      ' example, -8 followed by 10 gives ActualQtty 8, Qtty 10 and QttyDiff 2. A row with SrcDocID
      ' 0 leaves both quantities NULL and shows its own quantity as QttyDiff.
      If operType = CommonModule.TOperType.Revision Then
        ' Avoid returning both origin and next record quantity
        sqlSelect = "SELECT CASE o.SrcDocID WHEN 0 THEN NULL ELSE -o.Qtty END AS ActualQtty, " &
                          "CASE o.SrcDocID WHEN 0 THEN NULL ELSE (SELECT Qtty FROM operations o2 WHERE o2.OperType = o.OperType AND o2.Acct = o.Acct AND " &
                                                      "o2.GoodID = o.GoodID AND o2.ID = o.ID + 1 AND o2.SrcDocID = 2) END AS Qtty,  " &
                          "CASE o.SrcDocID WHEN 0 THEN o.Qtty ELSE (SELECT Qtty FROM operations o2 WHERE o2.OperType = o.OperType AND o2.Acct = o.Acct AND " &
                                                      "o2.GoodID = o.GoodID AND o2.ID = o.ID + 1 AND o2.SrcDocID = 2) - (-o.Qtty) END AS QttyDiff," &
                          GetOperationPriceStatement(operType) & ", o.PriceIn, o.PriceOut, o.VatIn, o.VatOut, o.Discount, o.Lot, l.SerialNo, " &
                           "CONVERT(char, l.EndDate, 104) AS EndDate, CONVERT(char, l.ProductionDate, 104) AS ProductionDate, l.Location, o.Sign, crn.Currency AS CurrencyName, " &
                           "o.CurrencyRate, o.UserRealTime, g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, g.Description AS GoodsDescription, g.Barcode1, g.Barcode2, " &
                           "g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, " &
                           "g.PriceIn AS GoodsPriceIn, g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, " &
                           "g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, g.PriceOut7 AS GoodsPriceOut7, " &
                           "g.PriceOut8 AS GoodsPriceOut8, g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, g.MinQtty, g.NormalQtty AS NominalQtty, o.Note AS [Note], " &
                            "o.OperType AS OperType, " & GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, " &
                            "vatgroups.Code AS VATCode " &
                    "FROM operations o, goods g, lots l, currencies crn, vatgroups WHERE o.SrcDocID IN (0, 1) AND g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND o.LotID = l.ID AND o.CurrencyID = crn.ID AND " &
                            GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & paramsStr & ") ORDER BY o.ID ASC"
      Else
        ' Ungrouped mode gives one detail row per operations row, ordered by ID. ActualQtty
        ' repeats Qtty and QttyDiff is 0, so the report's columns stay the same as for revisions.
        sqlSelect = String.Format("SELECT {0}o.Qtty AS Qtty, {0}o.Qtty AS ActualQtty, 0 AS QttyDiff, " &
                              GetOperationPriceStatement(operType) & ", o.PriceIn, o.PriceOut, o.VatIn, o.VatOut, o.Discount, o.Lot, l.SerialNo, " &
                              "CONVERT(char, l.EndDate, 104) AS EndDate, CONVERT(char, l.ProductionDate, 104) AS ProductionDate, l.Location, o.Sign, crn.Currency AS CurrencyName, " &
                              "o.CurrencyRate, o.UserRealTime, g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, g.Description AS GoodsDescription, g.Barcode1, " &
                              "g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, " &
                              "g.PriceIn AS GoodsPriceIn, g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, " &
                              "g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, g.PriceOut7 AS GoodsPriceOut7, " &
                              "g.PriceOut8 AS GoodsPriceOut8, g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, g.MinQtty, g.NormalQtty AS NominalQtty, " &
                              "o.Note AS [Note], o.OperType AS OperType, " & GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, " &
                               "vatgroups.Code AS VATCode " &
                       "FROM operations o, goods g, lots l, currencies crn, vatgroups WHERE g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND " &
                              "o.LotID = l.ID AND o.CurrencyID = crn.ID AND " & GetOperTypeStatement("o", operType, False) & " AND " &
                              "o.Acct IN (" & paramsStr & ") ORDER BY o.ID ASC", groupBy)
      End If
    End If
    Return sqlSelect
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Generates the SQL for the production detail
  ''' </summary>
  '''--------------------------------------------------------------------------------
  Private Function GetProductionDetailsSQL(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As String
    ' Groups by o.OperType as well, so GetOperationName's CASE can label each group as products or
    ' materials. VatIn is fixed at 0, and rows follow the first ID of each group.
    Dim paramsStr As String = GetParamsStatement(objNumbers)
    Dim sqlSelect As String

    sqlSelect = "SELECT SUM(o.Qtty) AS Qtty, SUM(o.Qtty) AS ActualQtty, " & GetOperationPriceStatement(operType) &
                        ", o.PriceIn AS PriceIn, o.PriceOut, 0 AS VatIn, o.VatOut, o.Discount, MIN(o.Lot) AS Lot, l.SerialNo, CONVERT(char, l.EndDate, 104) AS EndDate, " &
                        "CONVERT(char, l.ProductionDate, 104) AS ProductionDate, l.Location, o.Sign, crn.Currency AS CurrencyName, o.CurrencyRate, " &
                        "MIN(o.UserRealTime) AS UserRealTime, g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, g.Description AS GoodsDescription, g.Barcode1, " &
                        "g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, " &
                        "g.PriceIn AS GoodsPriceIn, g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, g.PriceOut3 AS GoodsPriceOut3, " &
                        "g.PriceOut4 AS GoodsPriceOut4, g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, g.PriceOut7 AS GoodsPriceOut7, " &
                        "g.PriceOut8 AS GoodsPriceOut8, g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, g.MinQtty, g.NormalQtty AS NominalQtty, " &
                        "MIN(o.Note) AS [Note], o.OperType AS OperType, " & GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, " &
                        "vatgroups.Code AS VATCode " &
                  "FROM operations o, goods g, lots l, currencies crn, vatgroups " &
                  "WHERE g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND o.LotID = l.ID AND o.CurrencyID = crn.ID AND " & GetOperTypeStatement("o", operType, False) &
                  " AND o.Acct IN (" & paramsStr & ") GROUP BY o.PriceIn, o.PriceOut, o.VatOut, o.Discount, l.SerialNo, " &
                          "l.EndDate, l.ProductionDate, l.Location, o.Sign, crn.Currency, o.CurrencyRate, g.Code, g.Name, g.Name2, g.Description, g.Barcode1, " &
                          "g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, g.Measure1, g.Measure2, g.Ratio, g.PriceIn, " &
                           "g.PriceOut1, g.Priceout2, g.PriceOut3, g.PriceOut4, g.PriceOut5, g.PriceOut6, g.PriceOut7, " &
                           "g.PriceOut8, g.PriceOut9, g.PriceOut10, g.MinQtty, g.NormalQtty, o.OperType, vatgroups.Code, vatgroups.VATValue ORDER BY MIN(o.ID) ASC"
    Return sqlSelect
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Gets the data for USA documents
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="docNumber">Document number</param>
  '''--------------------------------------------------------------------------------
  Private Function GetUSADocumentData(ByVal operType As CommonModule.TOperType, ByVal docNumber As Integer) As DataSet
    ' -----------------------------------------------------------------
    '  MyCompany - own company
    '  Vendor - partner of the document
    '  DocumentHeader - for all documents
    '  DocumentDetails - goods for document
    ' -----------------------------------------------------------------
    Dim data As New DataSet
    Dim sqlSelect As String
    Dim invoiceTaxDT As USADocumentsDataSet.TaxDataTable
    Dim invoiceTaxDR As USADocumentsDataSet.TaxRow

    data.Tables.Clear()
    ' _________________ 1. CompanyInfo
    Dim userRegID As Integer = config.GetObjectRegID(config.ActiveUserID)
    ' The same registration choice as in GetDocumentData, but always for the active user. The
    ' condition is also reused in the Payments query below.
    Dim condition As String = If(userRegID > 0, "ID = " & userRegID, "IsDefault = -1")
    ' Registration Note1 and Note2 fill the ShipToState and ShipToZip columns of the USA layout.
    sqlSelect = "SELECT c.MOL AS [Name], c.Company AS [Company], c.City AS ShipToCity, c.Address AS ShipToAddress, " &
                       "c.Note1 AS ShipToState, c.Note2 AS ShipToZip, c.Phone AS ShipToTelephone, c.Fax AS ShipToFax, c.Email " &
                       "AS ShipToEmail FROM registration c WHERE" & " " & condition
    dbConnection.FillDataset(sqlSelect, data, New String() {"MyCompany"})

    ' ========================= 2. Vendor
    sqlSelect = "SELECT p.MOL AS [Name], p.Company AS [Company], p.City AS CityStateZip, p.Address AS [Address], p.Note1 AS ShipToState, p.Note2 AS ShipToZip," &
                " p.Phone AS Telephone, p.Fax AS Fax, p.Email AS [Email], p.MOL2 AS ShipToName, p.Company2 AS ShipToCompany, " &
                "p.City2 AS ShipToCity, p.Address2 AS ShipToAddress, p.Phone2 AS ShipToTelephone " &
                "FROM partners p, operations WHERE operations.PartnerID = p.ID AND " & GetOperTypeStatement("operations", operType, False) & " AND operations.Acct = ? " &
                "GROUP BY p.MOL, p.Company, p.City, p.Address, p.Note1, p.Note2, p.Phone, p.Fax, p.Email, p.MOL2, p.Company2, " &
                         "p.City2, p.Address2, p.Phone2"

    ' The partner comes from the operations rows of this document, collapsed to one row by the
    ' GROUP BY.
    dbConnection.FillDataset(sqlSelect, data, New String() {"Vendor"}, New Object() {docNumber})

    ' ========================= 3. DocumentHeader 
    Dim fromStore As String = GetObjectFromStatement(docNumber)
    ' Comments takes the smallest note among the document's rows, since the header is grouped to
    ' one row per date, currency and object.
    sqlSelect = String.Format("SELECT operations.Acct AS DocNumber, CONVERT(char, operations.Date, 104) AS DocDate, " &
                                     "MIN(operations.Note) AS [Comments], {0} AS FromStore, " &
                                     "objects.Name2 AS ToStore, currencies.Currency AS [Currency] FROM operations, currencies, objects " &
                                   "WHERE operations.CurrencyID = currencies.ID AND operations.ObjectID = objects.ID AND " &
                                    "{1} AND operations.Acct = ? GROUP BY operations.Acct, operations.Date, currencies.Currency, objects.Name2",
                              fromStore, GetOperTypeStatement("operations", operType, False))
    dbConnection.FillDataset(sqlSelect, data, New String() {"DocumentHeader"}, New Object() {docNumber})

    ' ============================ 4. DocumentDetails
    Dim selectedPriceColumn As String = GetCalculationPrice(operType)
    ' GetCalculationPrice picks the price column for this type, and each detail row's Total is
    ' Qtty times that price.
    sqlSelect = "SELECT operations.OperType AS OperType, g.Code AS Code, g.Name AS [Description], g.Measure1 AS [Unit], operations.Qtty AS Qty, " &
                       "operations." & selectedPriceColumn & " AS [Price], " &
                       "operations.Qtty * operations." & selectedPriceColumn & " AS Total, ' ' AS OperName, operations.Lot AS SerialNo, " &
                         "operations.Note AS WarrantyPeriod FROM operations, goods g WHERE operations.GoodID = g.ID AND " & GetOperTypeStatement("operations", operType, False) &
                         " AND operations.Acct = ?"
    dbConnection.FillDataset(sqlSelect, data, New String() {"DocumentDetails"}, New Object() {docNumber})

    ' ============================ 5. TaxRates
    Dim vatColumn As String = GetCalculationPrice(operType, True)
    ' Sums Qtty times the matching VAT column per VAT group; the tax row below uses this sum.
    sqlSelect = "SELECT vg.Code AS [Code], vg.Name AS [Description], vg.VATValue AS [Rate], " &
                       "SUM(operations.Qtty * operations." & vatColumn & ") AS Total " &
                  "FROM vatgroups vg, operations, goods WHERE operations.GoodID = goods.ID AND goods.TaxGroup = vg.ID AND " & GetOperTypeStatement("operations", operType, False) &
                  " AND operations.Acct = ?" &
                  " GROUP BY vg.Code, vg.Name, vg.VATValue"
    dbConnection.FillDataset(sqlSelect, data, New String() {"TaxRates"}, New Object() {docNumber})

    ' ============================ 6. Payments
    sqlSelect = "SELECT registration.Company AS Company, registration.Bulstat, registration.City AS City, " &
                         "registration.Address AS Address, registration.MOL AS MOL, registration.Phone AS Phone," &
                         "payments.ID, payments.Acct, payments.Opertype, payments.PartnerID, " &
                         "registration.Fax AS Fax, registration.Email AS Email, registration.BankAcct AS IBAN, payments.Qtty, " &
                         "payments.Mode, CONVERT(char, payments.Date, 101) AS CurrentDate, " &
                          " registration.TaxNo AS TaxID, payments.UserID, payments.UserRealTime, payments.Type, " &
                          " payments.TransactionNumber, operationtype.en AS OperationType, '" & Now.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) &
                         "' AS PayDate, '" & docNumber & "' AS VoucherNumber, '" & Dictionary.GetResource("strPayment") &
                          "' AS Pay, '" & Dictionary.GetResource("strDue") & "' AS Due " &
                   " FROM payments, registration, operationtype " &
                  " WHERE operationtype.ID = payments.OperType AND registration." & condition &
                      " AND payments.Acct = " & docNumber & " AND payments.OperType = " & CType(operType, Integer)
    sqlSelect &= " ORDER BY payments.ID "
    ' The document number, operation type and registration condition are already in the text.
    ' PayDate is today's date in MM/dd/yyyy form with the invariant culture, and the labels come
    ' from the resource dictionary.
    dbConnection.FillDataset(sqlSelect, data, New String() {"payments"}, New Object() {docNumber})

    ' ---------------------------------- Adding Tax 
    invoiceTaxDT = New USADocumentsDataSet.TaxDataTable
    ' Total comes from GetDocumentTotal. SubTotal is Total minus the TaxRates sum MIRounded to 2
    ' places: a Total of 110.00 with a tax sum of 10.004 gives a SubTotal of 100.00.
    invoiceTaxDR = invoiceTaxDT.NewTaxRow
    invoiceTaxDR.Total = CDec(GetDocumentTotal(operType, New Object() {docNumber}))
    If config.VATPrice Then
      invoiceTaxDR.SubTotal = invoiceTaxDR.Total -
                              CDec(MIRound(Convert.ToDouble(CDec(data.Tables("TaxRates").Compute("SUM(Total)", String.Empty))), 2))
    Else
      invoiceTaxDR.SubTotal = invoiceTaxDR.Total - CDec(MIRound(Convert.ToDouble(CDec(data.Tables("TaxRates").Compute("SUM(Total)", String.Empty))), 2))
    End If
    ' Resolved from the currency with ID 1, as a symbol when an installed culture uses it.
    invoiceTaxDR.CurrencySymbol = GetDefaultCurrencySymbol()
    invoiceTaxDT.AddTaxRow(invoiceTaxDR)
    data.Tables.Add(invoiceTaxDT)

    Return data
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Returns the payment statement
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="objNumbers">Document numbers</param>
  ''' <param name="objPartnerID">Partner ID</param>
  '''--------------------------------------------------------------------------------
  Private Function GetPaymentStatement(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object, ByVal objPartnerID() As Object) As String
    ' Returns the middle of the Payment select list: PaidAmount, PaidAmountToWords, Balance,
    ' AdvancePayment, PartnerAdvanceBalance and Sign. Each value is queried now and embedded as a
    ' literal, and the fragment has no trailing comma because the caller appends " FROM".
    Dim paidAmountCommand As String
    Dim paidAmountSum As Object
    ' Without a preset amount, the paid amount is the sum of this document's payments with Mode >
    ' 0.
    If Me.paidAmount = -1 Then
      paidAmountCommand = "SELECT SUM(Qtty) FROM payments WHERE " & GetOperTypeStatement("payments", operType, False) &
                          " AND Acct IN (" & GetParamsStatement(objNumbers) & ") AND Mode > 0"
      paidAmountSum = dbConnection.ExecuteScalar(paidAmountCommand, objNumbers)
    Else
      paidAmountSum = Me.paidAmount
    End If

    Dim paidAmountStatement As String
    ' DBNull.ToString is empty, so a sum over no rows falls through to 0.00. Numbers use two
    ' decimals and the invariant culture: 1234.5 becomes "1234.50 AS PaidAmount, ".
    If Not paidAmountSum Is Nothing AndAlso Not String.IsNullOrEmpty(paidAmountSum.ToString) Then
      paidAmountStatement = Convert.ToDouble(paidAmountSum).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS PaidAmount, "
    Else
      paidAmountStatement = "0.00 AS PaidAmount, "
    End If

    ' DBNull counts as 0 here, and the words describe the absolute value, so -50 is spelled as 50.
    Dim amount As Double = If(paidAmountSum Is Convert.DBNull, 0, CDbl(paidAmountSum))
    ' Output the paid amount in words
    Dim paidAmountToWords As String = NumberToText.Convert(Math.Abs(amount), config.Language, config.Country)
    paidAmountStatement &= "'" & paidAmountToWords & "' AS PaidAmountToWords, "

    Dim objPartner(0) As Object
    ' The partner is read from the first document's operations with the exact operation type.
    objPartner(0) = dbConnection.ExecuteScalar("SELECT PartnerID FROM operations WHERE Acct = ? AND OperType = ?", objNumbers(0), CInt(operType))
    ' The balance covers every payment of that partner, not just this document: the sum of Qtty *
    ' Mode * Sign over all their payments rows.
    Dim balanceSum As Object = dbConnection.ExecuteScalar("SELECT SUM(Qtty * Mode * Sign) FROM payments WHERE PartnerID = ?", objPartner)
    Dim balanceStatement As String
    If Not balanceSum Is Nothing AndAlso Not String.IsNullOrEmpty(balanceSum.ToString) Then
      balanceStatement = Convert.ToDouble(balanceSum).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS Balance, "
    Else
      balanceStatement = "0.00 AS Balance, "
    End If

    ' *********** Get advance payment
    Dim advancePaymentSum As Object = dbConnection.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE OperType = " & CStr(TOperType.AdvancePayment) &
                        " AND Acct IN (" & GetParamsStatement(objNumbers) & ") AND Mode = -1", objNumbers)
    Dim advancePaymentStatement As String
    ' Sums the advance-payment rows with Mode = -1 whose Acct is one of these document numbers.
    If Not advancePaymentSum Is Nothing AndAlso Not (advancePaymentSum Is System.DBNull.Value) Then
      advancePaymentStatement = Convert.ToDouble(advancePaymentSum).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS AdvancePayment, "
    Else
      advancePaymentStatement = "0.00 AS AdvancePayment, "
    End If
    '************** Partner advance balance
    Dim partnerAdvanceBalanceSum As Object = dbConnection.ExecuteScalar("SELECT SUM(Qtty * Mode) FROM payments WHERE OperType = " & CStr(TOperType.AdvancePayment) &
                        " AND PartnerID IN (" & GetParamsStatement(objPartnerID) & ")", objPartnerID)
    Dim partnerAdvanceBalanceStatement As String
    ' Sums Qtty * Mode over all advance-payment rows of every partner in the list. A partner that
    ' appears twice in the IN list is still counted once per row.
    If Not partnerAdvanceBalanceSum Is Nothing AndAlso Not (partnerAdvanceBalanceSum Is System.DBNull.Value) Then
      partnerAdvanceBalanceStatement = Convert.ToDouble(partnerAdvanceBalanceSum).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & " AS PartnerAdvanceBalance, "
    Else
      partnerAdvanceBalanceStatement = "0.00 AS PartnerAdvanceBalance, "
    End If

    ' Takes the Sign of the first payments row of these documents. It is inserted unquoted as the
    ' last column, or 0 when no row exists.
    Dim sign As Object = dbConnection.ExecuteScalar("SELECT [Sign] FROM payments WHERE OperType = " & CInt(operType) &
                                                    " AND Acct IN (" & GetParamsStatement(objNumbers) & ")", objNumbers)
    Dim signStatement As String
    If Not sign Is Nothing AndAlso Not String.IsNullOrEmpty(sign.ToString) Then
      signStatement = paidAmountStatement & balanceStatement & advancePaymentStatement & partnerAdvanceBalanceStatement & (sign & " AS [Sign]")
    Else
      signStatement = paidAmountStatement & balanceStatement & advancePaymentStatement & partnerAdvanceBalanceStatement & "0 AS [Sign]"
    End If

    Return signStatement
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Payment Type From Documents
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="objNumbers">The object numbers.</param>
  '''--------------------------------------------------------------------------------
  Private Function GetPaymentTypeFromDocuments(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As String
    ' Returns the payment type name of the first documents row found for these document numbers.
    ' Any failure returns an empty string, so the Payment row then shows no type.
    Dim paymentType As String
    Dim sqlStatement As String
    Try
      sqlStatement = "SELECT pt.Name FROM documents d, paymenttypes pt " &
                     "WHERE pt.ID = d.PaymentType AND d.OperType = " & CInt(operType) & " AND d.Acct IN " & "(" & GetParamsStatement(objNumbers) & ")"
      paymentType = CStr(dbConnection.ExecuteScalar(sqlStatement, objNumbers))
    Catch ex As Exception
      paymentType = String.Empty
    End Try

    Return paymentType
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get the name of the source object of a store movement
  ''' </summary>
  ''' <param name="docNumber">Document number</param>
  ''' <returns>Object From</returns>
  '''--------------------------------------------------------------------------------
  Private Function GetObjectFromStatement(ByVal docNumber As Integer) As String
    ' Returns the source object's name of a TransferOut document as a quoted SQL literal, for use
    ' as a column expression. GROUP BY gives one row per distinct name, and the first is used.
    Dim objectName As String
    Dim sqlSelect As String = "SELECT obj.Name2 FROM objects obj, operations o WHERE obj.ID = o.ObjectID AND o.OperType = ? AND o.Acct = ? GROUP BY obj.Name2"
    objectName = CStr(dbConnection.ExecuteScalar(sqlSelect, CInt(TOperType.TransferOut), docNumber))
    Return "'" & dbConnection.ParseInputParameter(objectName, False) & "'"
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get DocumentTotal from information in database
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="objNumbers">The object numbers.</param>
  ''' <returns>Total for document</returns>
  '''--------------------------------------------------------------------------------
  Private Function GetDocumentTotal(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As Double
    ' First picks the price expression for the type, then may return 0 when delivery prices are
    ' hidden, and otherwise sums Qtty times that expression over the listed documents.
    Dim docTotal As Double
    Dim selectedPriceColumn As String
    Dim paramsStr As String
    Dim sqlSelect As String = String.Empty
    Select Case operType
      Case TOperType.Delivery, TOperType.otGoodVoucherReturn, TOperType.otReceiptVoucher,
           TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
        ' With VATPrice set the price column is used alone; otherwise VAT is added. For example,
        ' Qtty 2, PriceOut 10 and VATOut 2 with VATPrice off give 2 * 12 = 24.
        If config.VATPrice Then
          selectedPriceColumn = "PriceIn"
        Else
          selectedPriceColumn = "(PriceIn + VATIn)"
        End If
      Case TOperType.Revision
        Select Case config.RevisionPaymentType
          Case Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE
            If config.VATPrice Then
              selectedPriceColumn = "PriceIn"
            Else
              selectedPriceColumn = "(PriceIn + VATIn)"
            End If
          Case Else
            If config.VATPrice Then
              selectedPriceColumn = "PriceOut"
            Else
              selectedPriceColumn = "(PriceOut + VATOut)"
            End If
        End Select
      Case TOperType.Transfer, TOperType.TransferOut
        If config.TransferPriceOut = True Then
          If config.VATPrice Then
            selectedPriceColumn = "PriceOut"
          Else
            selectedPriceColumn = "(PriceOut + VATOut)"
          End If
        Else
          If config.VATPrice Then
            selectedPriceColumn = "PriceIn"
          Else
            selectedPriceColumn = "(PriceIn + VATIn)"
          End If
        End If
      Case TOperType.WriteOut
        If config.WriteOffByPriceOut Then

          If config.VATPrice Then
            selectedPriceColumn = "PriceOut"
          Else
            selectedPriceColumn = "(PriceOut + VATOut)"
          End If
        Else
          If config.VATPrice Then
            selectedPriceColumn = "PriceIn"
          Else
            selectedPriceColumn = "(PriceIn + VATIn)"
          End If
        End If
      Case TOperType.Production, TOperType.ProductionOut, TOperType.ComplexProduction, TOperType.ComplexProductionOut
        If config.VATPrice Then
          selectedPriceColumn = "PriceIn"
        Else
          selectedPriceColumn = "(PriceIn + VATIn)"
        End If
      Case Else
        If config.VATPrice Then
          selectedPriceColumn = "PriceOut"
        Else
          selectedPriceColumn = "(PriceOut + VATOut)"
        End If
    End Select

    ' Hiding delivery prices zeroes the total only for delivery-side documents, and for transfers,
    ' write-offs and purchase-type revisions valued at purchase price. Production types use
    ' PriceIn but are not zeroed here.
    Try
      ' Check if we have hide delivery prices and skip the total taking in account -
      ' it is used for partners only
      Select Case operType
        Case TOperType.Delivery, TOperType.otGoodVoucherReturn, TOperType.otReceiptVoucher,
             TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
          If config.HideDeliveryPrices Then
            Return 0
          End If
        Case TOperType.Transfer, TOperType.TransferOut
          If config.HideDeliveryPrices Then
            If Not config.TransferPriceOut Then
              Return 0
            End If
          End If
        Case TOperType.WriteOut
          If config.HideDeliveryPrices Then
            If Not config.WriteOffByPriceOut Then
              Return 0
            End If
          End If
        Case TOperType.Revision
          If config.HideDeliveryPrices AndAlso config.RevisionPaymentType = Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE Then
            Return 0
          End If
      End Select

      paramsStr = GetParamsStatement(objNumbers)
      ' Matches the exact operation type, without the Sale/DebitNote pairing that GetInvoiceTotal
      ' applies.
      sqlSelect = "SELECT SUM(Qtty * {0}) FROM operations WHERE OperType = " & CStr(operType) & " AND Acct IN (" & paramsStr & ")"
      sqlSelect = String.Format(sqlSelect, selectedPriceColumn)
      ' With no matching rows the sum is DBNull, so CDbl throws and the Catch returns 0.
      docTotal = CommonModule.MIRound(CDbl(dbConnection.ExecuteScalar(sqlSelect, objNumbers)), 2)
    Catch ex As Exception
      docTotal = 0
    End Try

    Return docTotal
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Invoice Total
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="objNumbers">The object numbers.</param>
  '''--------------------------------------------------------------------------------
  Private Function GetInvoiceTotal(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As Double
    ' Received notes are valued at purchase prices and all other invoices at sale prices. VATPrice
    ' decides whether VAT is added, as in GetDocumentTotal. Any failure, including no matching
    ' rows, returns 0.
    Dim result As Double
    Dim sqlSelect As String
    Try
      Select Case operType
        Case TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
          If config.VATPrice Then
            sqlSelect = "SELECT SUM(Qtty * PriceIn)"
          Else
            sqlSelect = "SELECT SUM(Qtty * (PriceIn + VatIn))"
          End If
        Case Else
          If config.VATPrice Then
            sqlSelect = "SELECT SUM(Qtty * PriceOut)"
          Else
            sqlSelect = "SELECT SUM(Qtty * (PriceOut + VatOut))"
          End If
      End Select

      ' Sale and DebitNote are summed together so that an invoice covering both shows one total.
      Select Case operType
        Case TOperType.Sale, TOperType.DebitNote
          sqlSelect &= String.Format(" FROM operations WHERE OperType IN ({0}, {1}) AND Acct IN (" &
                                     GetParamsStatement(objNumbers) & ")", CInt(TOperType.Sale),
                                     CInt(TOperType.DebitNote))
        Case Else
          sqlSelect &= String.Format(" FROM operations WHERE OperType = {0} AND Acct IN ({1})", CInt(operType), GetParamsStatement(objNumbers))
      End Select
      result = CommonModule.MIRound(CDbl(dbConnection.ExecuteScalar(sqlSelect, objNumbers)), 2)
    Catch ex As Exception
      result = 0
    End Try

    Return result
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get OperType Statement
  ''' </summary>
  ''' <param name="tableName">Table name</param>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="isGroup">Indicates whether we are returning group data</param>
  '''--------------------------------------------------------------------------------
  Private Function GetOperTypeStatement(ByVal tableName As String, ByVal operType As CommonModule.TOperType, Optional ByVal isGroup As Boolean = False) As String
    ' Returns a filter such as "o.OperType IN (x, y)" for the given table alias. Both forms map
    ' Transfer and TransferOut to Transfer, and both pair Sale with DebitNote.
    Dim statement As String
    If isGroup Then
      Select Case operType
        Case TOperType.Sale, TOperType.DebitNote
          statement = String.Format("{0}.OperType IN ({1}, {2})", tableName, CStr(TOperType.Sale),
                                  CStr(TOperType.DebitNote))
        Case TOperType.Transfer, TOperType.TransferOut
          statement = String.Format("{0}.OperType = {1}", tableName, CStr(TOperType.Transfer))
        Case Else
          statement = String.Format("{0}.OperType = {1}", tableName, CStr(operType))
      End Select
    Else
      ' Only the non-group form pairs Production with ProductionOut and ComplexProduction with
      ' ComplexProductionOut, so detail and total queries pick up both sides of a production.
      Select Case operType
        Case TOperType.Production, TOperType.ProductionOut
          statement = String.Format("{0}.OperType IN ({1}, {2})", tableName, CStr(TOperType.Production),
                                    CStr(TOperType.ProductionOut))
        Case TOperType.ComplexProduction, TOperType.ComplexProductionOut
          statement = String.Format("{0}.OperType IN ({1}, {2})", tableName, CStr(TOperType.ComplexProductionOut),
                                    CStr(TOperType.ComplexProduction))
        Case TOperType.Transfer, TOperType.TransferOut
          statement = String.Format("{0}.OperType = {1}", tableName, CStr(TOperType.Transfer))
        Case TOperType.Sale, TOperType.DebitNote
          statement = String.Format("{0}.OperType IN ({1}, {2})", tableName, CStr(TOperType.Sale),
                                    CStr(TOperType.DebitNote))
        Case Else
          statement = String.Format("{0}.OperType = {1}", tableName, CStr(operType))
      End Select
    End If

    Return statement
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get parameter statement
  ''' </summary>
  ''' <param name="objArray">The object array</param>
  '''--------------------------------------------------------------------------------
  Private Function GetParamsStatement(ByVal objArray() As Object) As String
    ' Builds one "?" per element joined by ", ": three elements give "?, ?, ?". An empty array
    ' gives an empty string.
    Dim paramStatement As New System.Text.StringBuilder
    For i As Integer = 0 To objArray.GetLength(0) - 1
      If (i = objArray.GetLength(0) - 1) Then
        paramStatement.Append("?")
      Else
        paramStatement.Append("?, ")
      End If
    Next
    Return paramStatement.ToString()
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Operation Price Statement
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  '''--------------------------------------------------------------------------------
  Private Function GetOperationPriceStatement(ByVal operType As CommonModule.TOperType) As String
    ' The result is built by assigning to the function name. It returns the price columns of the
    ' detail select without a trailing comma, because callers append ", " after it.
    Dim priceColumn As String = GetCalculationPrice(operType)
    ' Purchase-priced documents print zero prices when delivery prices are hidden; InvoicePrice
    ' below is still added.
    If config.HideDeliveryPrices And priceColumn = "PriceIn" Then
      GetOperationPriceStatement = " 0 AS Price, 0 AS DiscountedPrice, 0 AS CurrencyPrice, 0 AS CurrencyDiscountedPrice,"
    Else
      Dim currencyPrice As String
      Dim price As String
      ' Price recovers the undiscounted price from the stored discounted one. With a 10% discount,
      ' 90 / (1 - 0.10) gives 100.
      Select Case config.DiscountCalculation
        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
          currencyPrice = String.Format("o.{0} / (1 - (o.Discount / 100)) / o.CurrencyRate", priceColumn)
          price = String.Format("o.{0} / (1 - (o.Discount / 100))", priceColumn)
        ' This mode divides by 1 - d/(100+d). With a discount of 10, the factor is 100/110, so 90
        ' becomes 99.
        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
          currencyPrice = String.Format("o.{0} / (1 - (o.Discount / (100 + o.Discount))) / o.CurrencyRate", priceColumn)
          price = String.Format("o.{0} / (1 - (o.Discount / (100 + o.Discount)))", priceColumn)
        Case Else
          ' In the default mode the currency price is Price divided by the currency rate, as in
          ' the other modes.
          currencyPrice = String.Format("o.{0} / (1 - (o.Discount / 100)) / o.CurrencyRate", priceColumn)
          price = String.Format("o.{0} / (1 - (o.Discount / 100))", priceColumn)
      End Select

      ' A 100% discount would make the divisor zero, so the CASE returns 0 instead.
      GetOperationPriceStatement = String.Format(" CASE o.Discount WHEN 100 THEN 0 ELSE {0} END AS CurrencyPrice,", currencyPrice)
      GetOperationPriceStatement &= String.Format(" CASE o.Discount WHEN 100 THEN 0 ELSE {0} END AS Price,", price)
      GetOperationPriceStatement &= String.Format(" o.{0} AS DiscountedPrice,", priceColumn)
      GetOperationPriceStatement &= String.Format(" o.{0} / o.CurrencyRate AS CurrencyDiscountedPrice,", priceColumn)
    End If
    ' With VATPrice set, InvoicePrice is PriceOut minus VatOut; otherwise it is PriceOut as
    ' stored.
    If config.VATPrice Then
      GetOperationPriceStatement &= " (o.PriceOut - o.VatOut) AS InvoicePrice"
    Else
      GetOperationPriceStatement &= " o.PriceOut AS InvoicePrice"
    End If
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Calculation Price
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  ''' <param name="isVat">If set to <c>true</c> [is vat].</param>
  '''--------------------------------------------------------------------------------
  Private Function GetCalculationPrice(ByVal operType As CommonModule.TOperType, Optional ByVal isVat As Boolean = False) As String
    ' Maps the operation type to the operations column used for valuing it: the In columns for
    ' delivery-side and production types, the Out columns otherwise. isVat returns the matching
    ' VAT column instead. Revision, transfer and write-off follow their configuration settings.
    Select Case operType
      Case TOperType.Delivery, TOperType.otGoodVoucherReturn, TOperType.Production,
           TOperType.ProductionOut, TOperType.otReceiptVoucher, TOperType.ReceivedDebitNote,
           TOperType.ReceivedCreditNote
        If isVat Then
          Return "VatIn"
        Else
          Return "PriceIn"
        End If
      Case TOperType.Revision
        Select Case config.RevisionPaymentType
          Case Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE
            If isVat Then
              Return "VatIn"
            Else
              Return "PriceIn"
            End If
          Case Else
            If isVat Then
              Return "VatOut"
            Else
              Return "PriceOut"
            End If
        End Select
      Case TOperType.Transfer, TOperType.TransferOut
        If config.TransferPriceOut = True Then
          If isVat Then
            Return "VatOut"
          Else
            Return "PriceOut"
          End If
        Else
          If isVat Then
            Return "VatIn"
          Else
            Return "PriceIn"
          End If
        End If
      Case TOperType.WriteOut
        If config.WriteOffByPriceOut Then
          If isVat Then
            Return "VatOut"
          Else
            Return "PriceOut"
          End If
        Else
          If isVat Then
            Return "VatIn"
          Else
            Return "PriceIn"
          End If
        End If
      Case Else
        If isVat Then
          Return "VatOut"
        Else
          Return "PriceOut"
        End If
    End Select
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Operation Name
  ''' </summary>
  ''' <param name="operType">Type of oper.</param>
  '''--------------------------------------------------------------------------------
  Private Function GetOperationName(ByVal operType As CommonModule.TOperType) As String
    ' Production documents get an SQL CASE that labels product rows and material rows with
    ' localized text; every other type gets a one-space literal.
    Select Case operType
      Case TOperType.Production
        Return "CASE o.Opertype WHEN " & CStr(TOperType.ProductionOut) & " THEN '" & Dictionary.GetResource("strProducts") &
                        "' ELSE '" & Dictionary.GetResource("strMaterials") & "' END"
      Case TOperType.ComplexProduction
        Return "CASE o.Opertype WHEN " & CStr(TOperType.ComplexProductionOut) & " THEN '" & Dictionary.GetResource("strProducts") &
                        "' ELSE '" & Dictionary.GetResource("strMaterials") & "' END"
      Case Else
        Return "' '"
    End Select
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Get Operation Description
  ''' </summary>
  ''' <param name="operType">Type of oper. </param>
  '''--------------------------------------------------------------------------------
  Private Function GetOperDescription(ByVal operType As CommonModule.TOperType) As String
    ' The result is placed between quotes as the OperDescription column of the header. Types not
    ' listed get an empty string.
    Select Case operType
      Case TOperType.ConsignationGiving
        Return Dictionary.GetResource("strRPTConsigGiveProtocol")
      Case TOperType.ConsignationReturn
        Return Dictionary.GetResource("strRPTConsigReturnProtocol")
      Case TOperType.Sale, TOperType.DebitNote
        Return Dictionary.GetResource("strGoodVoucherSale")
      Case TOperType.Delivery
        Return Dictionary.GetResource("strGoodVoucherDelivery")
      Case TOperType.Revision
        Return Dictionary.GetResource("strRevisionProtocol")
      Case TOperType.Transfer, TOperType.TransferOut
        Return Dictionary.GetResource("strRPTGoodVoucherTransfer")
      Case TOperType.ReceivedDebitNote
        Return Dictionary.GetResource("strReceivedDebitNote")
      Case TOperType.ReceivedCreditNote
        Return Dictionary.GetResource("strReceivedCreditNote")
      Case Else
        Return String.Empty
    End Select
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Checks whether the note expression is to be used
  ''' </summary>
  ''' <param name="isInvoice">Indicates whether it is invoice document</param>
  ''' <param name="operType">Operation type</param>
  ''' <param name="objNumbers">Object numbers</param>
  '''--------------------------------------------------------------------------------
  Private Function GetNoteExpression(ByVal isInvoice As Boolean, ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As String
    ' By default the header note is the smallest operation note. Bulgarian invoices other than
    ' received notes replace it with "rows|quantity" spelled in words.
    Dim result As String = "MIN(o.Note) AS [Note],"

    ' The empty Case for received notes keeps the default note expression.
    If isInvoice AndAlso config.Country = TCountry.Bulgaria Then
      Select Case operType
        Case TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
        Case Else
          result = String.Format("'{0}|{1}' AS [Note],", GetInvoiceRowsCount(operType, objNumbers), GetQuantitySum(operType, objNumbers))
      End Select
    End If

    Return result
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Gets the invoice rows count
  ''' </summary>
  ''' <param name="operType">Operation type</param>
  ''' <param name="objNumbers">Object numbers</param>
  '''--------------------------------------------------------------------------------
  Private Function GetInvoiceRowsCount(ByVal operType As String, ByVal objNumbers() As Object) As String
    ' operType arrives as a String, so the comparisons with the enum values and the concatenation
    ' below go through VB's implicit conversions.
    Dim result As String

    Try
      Dim sqlSelect As String = String.Empty
      ' Counts operations rows, not distinct goods, across all the listed documents.
      sqlSelect &= " SELECT COUNT(1) FROM operations"
      If operType = CommonModule.TOperType.Sale Or operType = CommonModule.TOperType.DebitNote Then
        sqlSelect &= " WHERE (OperType = " & CommonModule.TOperType.Sale & " OR OperType = " & CommonModule.TOperType.DebitNote & ")"
      Else
        sqlSelect &= " WHERE OperType = " & operType
      End If
      sqlSelect &= " AND Acct IN (" & GetParamsStatement(objNumbers) & ")"

      ' The count is spelled out by NumberToText in the Bulgarian settings, and the currency
      ' wording that conversion adds is then replaced with a count word chosen by the number.
      Dim rows As Integer = CInt(dbConnection.ExecuteScalar(sqlSelect, objNumbers))
      result = NumberToText.Convert(rows, TLanguage.Bulgarian, TCountry.Bulgaria)
      ' rows \ 10 equals 1 only for 10 to 19. That range takes the same wording whatever its last
      ' digit is.
      Dim revisedResult As Integer = rows \ 10

      If revisedResult = 1 Then
        result = result.Replace("рублей ровно", "мест")
      Else
        ' rows - rows \ 10 * 10 is the last digit. For 23 it is 3, which takes the 2/3/4 wording;
        ' 112 has rows \ 10 of 11, so its last digit 2 decides the wording.
        Select Case (rows - rows \ 10 * 10)
          Case 1 : result = result.Replace("дин рубль 00 копеек", "дно место")
          Case 2, 3, 4 : result = result.Replace("рубля 00 копеек", "места")
          Case Else : result = result.Replace("рублей 00 копеек", "мест")
        End Select
      End If
    Catch ex As Exception
      ' Any failure yields a single space, so the note still has text on both sides of the "|".
      result = " "
    End Try

    Return result
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Gets the quantity sum
  ''' </summary>
  ''' <param name="operType">Operation type</param>
  ''' <param name="objNumbers">Object numbers</param>
  '''--------------------------------------------------------------------------------
  Private Function GetQuantitySum(ByVal operType As String, ByVal objNumbers() As Object) As String
    ' Same wording scheme as GetInvoiceRowsCount, applied to the summed quantity and matching the
    ' text NumberToText returns for whole numbers.
    Dim result As String

    Try
      Dim sqlSelect As String = String.Empty
      sqlSelect &= " SELECT SUM(qtty) FROM operations"
      If operType = CommonModule.TOperType.Sale Or operType = CommonModule.TOperType.DebitNote Then
        sqlSelect &= " WHERE (OperType = " & CommonModule.TOperType.Sale & " OR OperType = " & CommonModule.TOperType.DebitNote & ")"
      Else
        sqlSelect &= " WHERE OperType = " & operType
      End If
      sqlSelect &= " AND Acct IN (" & GetParamsStatement(objNumbers) & ")"

      ' CInt rounds a fractional sum to the nearest even integer on ties, so 7.5 becomes 8 and 6.5
      ' becomes 6.
      Dim quantitySum As Integer = CInt((dbConnection.ExecuteScalar(sqlSelect, objNumbers)))
      result = NumberToText.Convert(quantitySum, TLanguage.Bulgarian, TCountry.Bulgaria)
      ' 10 to 19 share one wording; other values are chosen by their last digit below.
      Dim revisedResult As Integer = quantitySum \ 10

      If revisedResult = 1 Then
        result = result.Replace("рублей ровно", "позиций")
      Else
        Select Case (quantitySum - quantitySum \ 10 * 10)
          Case 1
            result = result.Replace("дин рубль ровно", "дна позиция")
          Case 2, 3, 4
            result = result.Replace("рубля ровно", "позиции")
          Case Else
            result = result.Replace("рублей ровно", "позиций")
        End Select
      End If
    Catch ex As Exception
      result = " "
    End Try

    Return result
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Gets the default currency symbol
  ''' </summary>
  '''--------------------------------------------------------------------------------
  Private Function GetDefaultCurrencySymbol() As String
    ' Treats the currency with ID 1 as the default. It returns the local symbol of the first
    ' installed culture whose region uses that ISO code, or the stored code when none does.
    Dim defaultCurrencySymbol As String
    Dim defaultCurrency As String
    Dim linksSQL As String
    linksSQL = "SELECT [currency] FROM currencies WHERE ID = 1"
    defaultCurrency = CStr(dbConnection.ExecuteScalar(linksSQL))
    Dim culture As System.Globalization.CultureInfo
    Dim region As System.Globalization.RegionInfo
    ' The order of GetCultures decides which matching region supplies the symbol when several use
    ' the same currency.
    For Each culture In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.InstalledWin32Cultures)
      ' LCID 127 (invariant) and the neutral cultures have no region, so no RegionInfo is built for them.
      If culture.LCID <> 127 AndAlso Not culture.IsNeutralCulture Then
        region = New System.Globalization.RegionInfo(culture.Name)
        defaultCurrencySymbol = region.ISOCurrencySymbol
        ' A region reporting BGL is treated as BGN so that it matches a currency stored as BGN.
        If (defaultCurrencySymbol = "BGL") Then
          defaultCurrencySymbol = "BGN"
        End If
        If (defaultCurrencySymbol = defaultCurrency) Then
          defaultCurrencySymbol = region.CurrencySymbol
          Return defaultCurrencySymbol
        End If
      End If
    Next
    ' When no installed culture matches, the stored code itself is printed.
    Return defaultCurrency
  End Function

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' Adds logo column into table
  ''' </summary>
  ''' <param name="table">Table that receives the logo</param>
  '''--------------------------------------------------------------------------------
  Private Sub AddLogoColumn(ByRef table As DataTable)
    ' The Picture column is added even when no logo is configured, so the report always finds it.
    ' Any failure, such as a missing file or an empty header table, leaves the column empty.
    Try
      table.Columns.Add("Picture", Type.GetType("System.Byte[]"))
      Dim logoName As String = config.LogoName
      If (logoName = String.Empty) Then
        Exit Sub
      End If
      Dim reader As New BinaryReader(New FileStream(logoName, FileMode.Open, FileAccess.Read))
      ' The whole file is read into memory, which limits the logo to files whose length fits in an
      ' Int32.
      Dim data() As Byte = reader.ReadBytes(Convert.ToInt32(reader.BaseStream.Length))
      reader.Close()
      ' Only the first header row gets the logo.
      table.Rows(0).Item("Picture") = data
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Sums the item's quantity over all store rows. A failed query, including a DBNull sum when the
  ''' item has no rows, returns 0.
  ''' </summary>
  Private Function GetItemQuantityForAllLocations(ByVal itemID As Integer) As Double
    Dim sqlSelect As String = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
    Try
      Return CDbl(dbConnection.ExecuteScalar(sqlSelect, itemID))
    Catch ex As Exception
      Return 0
    End Try
  End Function

End Class
