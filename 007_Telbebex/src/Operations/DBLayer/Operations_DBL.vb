' Maintains the stock, payment and document tables over time. DeletePeriod collapses everything up
' to a cut-off date into one opening revision per location, MergeSalesToDate folds paid,
' uninvoiced sales with matching terms into fewer lines, and the rebuild routines recompute the
' store table from the operations ledger. DeletePeriod takes a stock snapshot per location before
' changing anything, then inside one transaction runs AdvancedPaymentBalance, removes or archives
' payments, operations, consignments, receipts and cash-book rows, rebuilds nextacct and writes
' revisions for the stock that disappeared. In archive mode (isRegulation18) most removals become
' updates that add 3000 to OperType and zero Sign, which moves rows out of the OperType range
' below 1000 that the queries here filter on. Long routines report percentages through a
' BackgroundWorker and check for cancellation between stages; a cancellation throws, which rolls
' the open transaction back.
Imports System.ComponentModel
Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports System.Reflection
Imports System.Text

Namespace Operations.DBLayer
    ''' <summary>
    ''' Every routine is Shared and takes the Database and Configuration it works on, so the caller
    ''' owns the connection and the routines open their own transactions where they need one.
    ''' </summary>
    Public Class Operations_DBL

#Region " Revision Events "

        ''' <summary>
        ''' Progress event for instances of this class; the Shared routines below report their
        ''' progress through the BackgroundWorker they are given instead.
        ''' </summary>
        Public Delegate Sub RecalculationProgressChangedEventHandler(ByVal e As ProgressChangedEventArgs)
        Public Event RecalculationProgressChanged As RecalculationProgressChangedEventHandler

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Collects the Acct of each document row of DocumentType 0, 1 or 2 whose OperType and
        ''' InvoiceNumber match one of the given accounts, and returns them together with the
        ''' caller's operType in a DocNumberHelper. The WHERE text gets one placeholder group per
        ''' account, so queryArguments must receive its values in exactly the order the ? marks
        ''' appear in the text.
        ''' </summary>
        Public Shared Function GetDocNumbersFromInvoice(db As Database, cfg As Configuration, operType As TOperType, acctDetails As SelectedAccountDetails()) As DocNumberHelper
            Dim sqlString As String
            Dim query As String = String.Empty
            Dim queryArguments As New ArrayList
            Dim documentNumbersList As New List(Of Integer)

            sqlString = "SELECT Acct FROM documents"
            ' The three DocumentType values are added first because their placeholders come first
            ' in the text.
            query = " WHERE DocumentType IN (?, ?, ?) AND ("
            queryArguments.Add(0)
            queryArguments.Add(1)
            queryArguments.Add(2)
            'in Serbia the invoice number is unique based on operation type, 
            'if there was changed the operation type, the invoice number stays the same
            'but as long as all the documents are in the same table
            'we need to wrap the condition for each document in braces
            'in Bulgraia the invoice number is unique
            For Each acctDetail In acctDetails
                ' For Bulgaria both spellings of the number are matched: the ten-digit zero-padded
                ' text and the raw value, so Acct 42 matches InvoiceNumber '0000000042' or 42.
                ' Elsewhere only the padded form is tried, paired with the OperType of that
                ' account.
                If cfg.Country = Common.CommonModule.TCountry.Bulgaria Then
                    query = query & " (OperType = ? AND (InvoiceNumber = ? OR InvoiceNumber = ?)) OR "
                    queryArguments.Add(CInt(acctDetail.OperType))
                    queryArguments.Add(Format(acctDetail.Acct, "0000000000"))
                    queryArguments.Add(acctDetail.Acct)
                Else
                    query = query & " (OperType = ? AND InvoiceNumber = ?) OR "
                    queryArguments.Add(CInt(acctDetail.OperType))
                    queryArguments.Add(Format(acctDetail.Acct, "0000000000"))
                End If
            Next

            ' Each account appended a trailing ' OR '; it is cut off here and the parenthesis
            ' opened after AND is closed. With two accounts the tail reads '(...) OR (...))'.
            If query.EndsWith("OR ") Then query = query.Substring(0, query.Length - 3) & ")"
            sqlString += query

            ' All matching Acct values are read before the reader is closed; the helper receives
            ' them as an array in the order the database returned them.
            Dim dataReader = db.ExecuteReader(sqlString, queryArguments.ToArray)
            While dataReader.Read
                documentNumbersList.Add(dataReader("Acct"))
            End While
            dataReader.Close()

            Dim docNumber As New DocNumberHelper
            docNumber.OperType = operType
            docNumber.DocNumbers = documentNumbersList.ToArray()

            Return docNumber
        End Function

        ''' <summary>
        ''' Returns the signed stock of one item across all locations as SUM(Qtty*Sign), leaving out
        ''' the two Revision_*_Bad types and any OperType of 1000 or more, the range archived rows
        ''' are moved into. An item with no rows gives DBNull, mapped to 0; a failed query also
        ''' returns 0.
        ''' </summary>
        Public Shared Function ItemQttyFromOperations(db As Database, itemID As Integer) As Double
            Try
                Dim sqlstring = "SELECT SUM(Qtty * Sign) FROM operations WHERE GoodID = ? AND OperType NOT IN (?, ?) AND OperType < 1000"
                Dim args() As Object = {itemID, CInt(TOperType.Revision_To_Bad), CInt(TOperType.Revision_From_Bad)}
                Dim result = db.ExecuteScalar(sqlstring, args)
                If IsDBNull(result) Then result = 0
                Return CType(result, Double)

            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Deletes all documents before the specified date
        ''' </summary>
        ''' <param name="db"></param>
        ''' <param name="cfg"></param>
        ''' <param name="toDate"></param>
        Public Shared Sub DeletePeriod(worker As BackgroundWorker, db As Database, cfg As Configuration, toDate As Date, deletePayments As Boolean, recalculateAveragePrice As Boolean)
            ' Progress is split into fixed bands that add up to 100: snapshot 0-10, payments
            ' 10-20, two consignment passes 20-25 and 25-30, cash book 30-40, nextacct 40-50,
            ' stock subtraction 50-70 and revision inserts 70-100. Only the snapshot runs outside
            ' the transaction opened further down.
            Dim sqlstring As String
            Dim query As String
            Dim args() As Object

            Dim objectIDs As New List(Of Integer)()
            Dim currentObjectIdList As List(Of Integer)
            Dim completionPercentage As Integer = 0

            ' Per-location stock snapshot taken before anything is removed. After the removals it
            ' is reduced by what still remains up to toDate, leaving exactly the quantity the
            ' removed rows carried, which is then written back as the opening revision.
            Dim itemsInStockToDate As New DataTable("ItemsInStockToDate")
            itemsInStockToDate.Columns.Add("ObjectID", GetType(Integer))
            itemsInStockToDate.Columns.Add("GoodID", GetType(Integer))
            itemsInStockToDate.Columns.Add("QttyToDate", GetType(Double))
            itemsInStockToDate.Columns.Add("PriceIn", GetType(Double))
            itemsInStockToDate.Columns.Add("PriceOut", GetType(Double))
            itemsInStockToDate.Columns.Add("VATValue", GetType(Double))
            ' The defaults ' ' and 1 match the ISNULL fallbacks in the lot query, so rows filled
            ' in non-lot mode still have values to write into operations.Lot and LotID at the end.
            itemsInStockToDate.Columns.Add("Lot", GetType(String)).DefaultValue = " "
            itemsInStockToDate.Columns.Add("LotID", GetType(Integer)).DefaultValue = 1

            ' With lots the key also holds PriceIn, Lot and LotID, so one good at one location can
            ' have several rows, one per price and lot; without lots there is exactly one row per
            ' location and good.
            If cfg.Lot = True Then
                itemsInStockToDate.PrimaryKey = New DataColumn() {itemsInStockToDate.Columns("ObjectID"),
                                                           itemsInStockToDate.Columns("GoodID"),
                                                           itemsInStockToDate.Columns("PriceIn"),
                                                           itemsInStockToDate.Columns("Lot"),
                                                          itemsInStockToDate.Columns("LotID")}
            Else
                itemsInStockToDate.PrimaryKey = New DataColumn() {itemsInStockToDate.Columns("ObjectID"),
                                                           itemsInStockToDate.Columns("GoodID")}
            End If

            'Find and store all subordinate objects in the local list, for further processing
            Dim dr As DataRow
            ' count ends as the number of locations found and is the divisor for progress in every
            ' per-location loop of this routine.
            Dim count As Integer = 0
            Dim resultsCounter As Integer = 1

            ' Locations that had any operation up to and including toDate; the same list drives
            ' the snapshot, the subtraction pass and the revision inserts, so all three see the
            ' same locations in the same order.
            sqlstring = "SELECT ObjectID FROM operations WHERE [Date] <= ? GROUP BY ObjectID"
            args = {toDate}
            Dim datareader = db.ExecuteReader(sqlstring, args)
            While datareader.Read()
                objectIDs.Add(datareader("ObjectID"))
                count = count + 1
            End While
            datareader.Close()

            ' With average prices requested, RecalculatePriceIn is created once and each good's
            ' weighted average up to toDate is cached in averagePrices, so a good held at several
            ' locations is computed once and every snapshot row of that good gets the same price.
            Dim recalculate As RecalculatePriceIn = Nothing
            Dim averagePrices As New Dictionary(Of Integer, Double)
            'Save All AveragePrices
            If recalculateAveragePrice Then
                recalculate = New RecalculatePriceIn(db, cfg)
            End If

            'Prepare Store in the dataset
            For Each objectID As Integer In objectIDs
                If cfg.Lot = True Then
                    ' The lot variant groups by the operation's own price and lot, falling back to
                    ' 0, ' ' and 1 for nulls so values line up with the table key defaults; the
                    ' non-lot variant takes PriceIn from goods instead of from operations.
                    sqlstring = "SELECT o.GoodID AS GoodID, g.PriceOut2 AS PriceOut, " _
                              & "ISNULL(o.PriceIn, 0) AS PriceIn, ISNULL(o.Lot, ' ') AS Lot, ISNULL(o.LotID, 1) AS LotID, " _
                              & "vg.VATValue AS VATValue, " _
                              & "SUM(ISNULL(o.Qtty * o.Sign, 0)) AS QttyToDate " _
                              & "FROM operations o, goods g, vatgroups vg " _
                              & "WHERE o.GoodID = g.ID AND g.TaxGroup = vg.ID AND o.Date <= ? AND o.ObjectID = ? " _
                              & "GROUP BY o.GoodID, g.PriceOut2, o.PriceIn, o.Lot, o.LotID, vg.VATValue"
                Else
                    sqlstring = "SELECT o.GoodID AS GoodID, g.PriceOut2 AS PriceOut, g.PriceIn AS PriceIn, vg.VATValue AS VATValue, " _
                            & "SUM(ISNULL(o.Qtty * o.Sign,0)) AS QttyToDate " _
                            & "FROM operations o, goods g, vatgroups vg " _
                            & "WHERE o.GoodID = g.ID AND g.TaxGroup = vg.ID AND o.Date <= ? AND o.ObjectID = ? " _
                            & "GROUP BY o.GoodID, g.PriceOut2, g.PriceIn, vg.VATValue"
                End If
                args = {toDate, objectID}
                Dim itemsTable As DataTable = db.ExecuteDataset(sqlstring, args).Tables(0)
                For Each dr In itemsTable.Rows
                    Dim row As DataRow = itemsInStockToDate.NewRow
                    row("ObjectID") = objectID
                    row("GoodID") = dr("GoodID")
                    row("QttyToDate") = dr("QttyToDate")

                    ' With recalculation all rows of one good get the same average price, so rows
                    ' that differed only by PriceIn now share a key and collide in the Add below,
                    ' where their quantities are summed.
                    If recalculateAveragePrice Then
                        If Not averagePrices.ContainsKey(CInt(dr("GoodID"))) Then
                            averagePrices.Add(CInt(dr("GoodID")), recalculate.GetRecalculatedWeightedAveragePriceToDate(CInt(dr("GoodID")), toDate, False))
                        End If
                        row("PriceIn") = averagePrices(CInt(dr("GoodID")))
                    Else
                        row("PriceIn") = dr("PriceIn")
                    End If

                    row("PriceOut") = dr("PriceOut")
                    row("VATValue") = dr("VATValue")
                    If cfg.Lot = True Then
                        row("Lot") = dr("Lot")
                        row("LotID") = dr("LotID")
                    End If

                    Try
                        ' A row whose key is already in the table fails here, and its quantity is
                        ' added to the existing row.
                        itemsInStockToDate.Rows.Add(row)
                    Catch ex As Exception
                        Dim existingRow As DataRow
                        If cfg.Lot = True Then
                            existingRow = itemsInStockToDate.Rows.Find(New Object() {objectID, row("GoodID"), row("PriceIn"), row("Lot"), row("LotID")})
                        Else
                            existingRow = itemsInStockToDate.Rows.Find(New Object() {objectID, row("GoodID")})
                        End If
                        If existingRow IsNot Nothing Then
                            ' Example: good 7 at location 3 in the same lot with prices 10 and 11
                            ' and quantities 4 and 6; both get average 12.5, the second Add fails
                            ' on the duplicate key and the existing row ends with 10.
                            existingRow("QttyToDate") = CType(existingRow("QttyToDate"), Double) + CType(row("QttyToDate"), Double)
                        End If
                    End Try
                Next

                ' Snapshot band: location n of count reports n/count*10, e.g. the 3rd of 12 gives
                ' 2.5, which the Integer parameter receives as 2.
                worker.ReportProgress(((CType(resultsCounter, Double) / count) * 10))
                resultsCounter += 1
            Next

            ' Check if cancellation was requested
            RequestDeletePeriodCancellation(worker)
            'After preparation
            completionPercentage = completionPercentage + 10

            ' The cancellation check just above runs before the transaction starts, so cancelling
            ' there leaves the database untouched; the later checks throw inside this Try and
            ' cause the rollback below.
            Try
                ' Everything from here to the final commit is one transaction; any exception,
                ' including a user cancellation, rolls all stages back and is rethrown to the
                ' caller.
                db.BeginTransaction()

                ' Advance payments are reduced to per-partner balances first, inside the same
                ' transaction, before the payments query below looks at what remains.
                AdvancedPaymentBalance(db, cfg, toDate)

                'Delete all payments (includes restored goods)
                If deletePayments Then
                    ' With deletePayments every debt row (Mode -1) up to toDate selects its
                    ' document; otherwise only documents whose earliest payment is on or before
                    ' toDate and whose Qtty*Mode balance rounds to 0 are taken. Both queries leave
                    ' out the two consignation accounting types and archived types of 1000 or
                    ' more, and both must be ordered by OperType, Acct because
                    ' GetGroupedTableAccounts builds its runs from that order.
                    sqlstring = "SELECT OperType, Acct FROM payments WHERE [Mode] = -1 AND OperType <> ? AND OperType <> ? AND OperType < 1000 AND [Date] <= ? ORDER BY OperType, Acct"
                Else
                    sqlstring = "SELECT OperType, Acct FROM payments WHERE OperType <> ? AND OperType <> ? AND OperType < 1000 " _
                             & "GROUP BY OperType, Acct HAVING MIN(Date) <= ? AND ROUND(SUM(Qtty * Mode), 2) = 0 ORDER BY OperType, Acct"
                End If

                ' The same three arguments serve either query: the two excluded OperType values
                ' come first, then the date.
                args = {CInt(TOperType.ConsignationAccounting), CInt(TOperType.ReceiveConsignationAccounting), toDate}
                Dim dtAllAccounts As DataTable = db.ExecuteDataset(sqlstring, args).Tables(0)

                Dim revisionProgress As Integer = 0
                Dim countOperTypeAccount As Integer = 0
                ' GetGroupedTableAccounts seeds its first run from row 0, so it is only called
                ' when at least one document was selected.
                If dtAllAccounts.Rows.Count > 0 Then
                    ' Each string is a self-contained condition on one OperType and its Acct
                    ' ranges, applied in turn to payments, operations and documents so that the
                    ' three parts of a document are removed or archived together.
                    Dim accounts As List(Of String) = GetGroupedTableAccounts(dtAllAccounts)
                    countOperTypeAccount = accounts.Count
                    For Each account As String In accounts
                        'This account List reversed deleting all payments and operations before a specific date.
                        If cfg.isRegulation18 Then
                            ' Archive mode keeps the rows but adds 3000 to OperType and zeroes
                            ' Sign (and Mode for payments), so the OperType < 1000 filters used
                            ' throughout skip them and signed sums no longer count them.
                            query = "UPDATE payments SET Opertype = (Opertype + 3000), Sign = 0, Mode = 0 WHERE " & account
                            db.ExecuteNonQuerySpecial(query, args)
                            query = "UPDATE operations SET Opertype = (Opertype + 3000), Sign = 0 WHERE " & account
                            db.ExecuteNonQuerySpecial(query, args)
                            query = "UPDATE documents SET Opertype = (Opertype + 3000) WHERE " & account
                            db.ExecuteNonQuerySpecial(query, args)
                        Else
                            query = "DELETE FROM payments WHERE " & account
                            db.ExecuteNonQuerySpecial(query, args)
                            query = "DELETE FROM operations WHERE " & account
                            db.ExecuteNonQuerySpecial(query, args)
                            query = "DELETE FROM documents WHERE " & account
                            db.ExecuteNonQuerySpecial(query, args)
                        End If
                        revisionProgress = revisionProgress + 1
                        ' Payments band: completionPercentage is 10 here, so finishing group 4 of
                        ' 8 reports 10 + 5 = 15.
                        worker.ReportProgress(completionPercentage + CInt((revisionProgress / countOperTypeAccount) * 10))

                    Next
                End If

                ' Check if cancellation was requested
                RequestDeletePeriodCancellation(worker)
                'After archiving payments
                completionPercentage = completionPercentage + 10
                'Delete all operations (from payments-sales, purchases)
                If cfg.isRegulation18 Then
                    ' Partner operations of the thirteen listed types up to toDate are removed or
                    ' archived regardless of payment state. The argument array starts with toDate
                    ' because the date placeholder comes before the IN list, followed by the
                    ' thirteen types in placeholder order.
                    query = "UPDATE operations SET Opertype = (Opertype + 3000), Sign = 0 WHERE PartnerID <> 0 AND [Date] <= ? AND OperType IN (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                Else
                    query = "DELETE FROM operations WHERE PartnerID <> 0 AND [Date] <= ? AND OperType IN (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                End If
                args = {toDate, _
                        CInt(TOperType.Offer), _
                        CInt(TOperType.Order), _
                        CInt(TOperType.ProformaInvoice), _
                        CInt(TOperType.Request), _
                        CInt(TOperType.Production), _
                        CInt(TOperType.ProductionOut), _
                        CInt(TOperType.ComplexProduction), _
                        CInt(TOperType.Payment), _
                        CInt(TOperType.Transfer), _
                        CInt(TOperType.TransferOut), _
                        CInt(TOperType.WarrantyCard), _
                        CInt(TOperType.Waste), _
                        CInt(TOperType.WriteOut)}
                db.ExecuteNonQuery(query, args)

                ' Consignments are handled in two passes, first with isConsignBySupplier False and
                ' then True, each given a 5-point progress band that starts at the current
                ' percentage.
                DeleteConsig(worker, db, cfg, toDate, completionPercentage, 5, False)
                ' Check if cancellation was requested
                RequestDeletePeriodCancellation(worker)
                'After archiving the first part of consign documents
                completionPercentage = completionPercentage + 5
                DeleteConsig(worker, db, cfg, toDate, completionPercentage, 5, True)
                ' Check if cancellation was requested
                RequestDeletePeriodCancellation(worker)
                'After archiving the second part of consign documents
                completionPercentage = completionPercentage + 5

                If cfg.isRegulation18 Then
                    ' Archive mode shifts only receipts still below 1000, so receipts already
                    ' archived are not shifted a second time; delete mode removes every receipt up
                    ' to the date.
                    query = "UPDATE ecrreceipts SET Opertype = (Opertype + 3000) WHERE ReceiptDate <= ? AND Opertype < 1000"
                Else
                    query = "DELETE FROM ecrreceipts WHERE ReceiptDate <= ?"
                End If
                args = {toDate}
                db.ExecuteNonQuery(query, args)

                'Delete all subordinate objects in cashbook: all records before the specified date
                sqlstring = "SELECT ObjectID FROM cashbook WHERE [Date] <= ? GROUP BY ObjectID"
                ' Locations that have cash-book rows up to toDate; values in ObjectID that are not
                ' numeric are skipped because the loop below takes Integer IDs.
                args = {toDate}
                currentObjectIdList = New List(Of Integer)
                datareader = db.ExecuteReader(sqlstring, args)
                While datareader.Read()
                    If IsNumeric(datareader("ObjectID")) Then
                        currentObjectIdList.Add(datareader("ObjectID"))
                    End If
                End While
                datareader.Close()

                countOperTypeAccount = currentObjectIdList.Count
                revisionProgress = 0

                'Then calculate sum and push it to the top of the relevant record
                For Each objectID As Integer In currentObjectIdList
                    ' For each location the debit (Sign 1) and credit (Sign -1) totals are read
                    ' before and after the deletion, and their difference becomes one balance row
                    ' that carries forward what was removed.
                    Dim balanceCashbookDebit As Double = 0
                    Dim balanceCashbookCredit As Double = 0
                    Dim revisionCashbookDebit As Double = 0
                    Dim revisionCashbookCredit As Double = 0
                    'Calculate balance
                    sqlstring = "SELECT [Sign], SUM(Profit) AS CashBookAmount FROM cashbook WHERE ObjectID = ? GROUP BY [Sign]"
                    Dim cashbookDataReaderBalance = db.ExecuteReader(sqlstring, New Object() {objectID})
                    While cashbookDataReaderBalance.Read()
                        Select Case CType(cashbookDataReaderBalance("Sign"), Integer)
                            Case 1
                                balanceCashbookDebit = CType(cashbookDataReaderBalance("CashBookAmount"), Double)
                            Case -1
                                balanceCashbookCredit = CType(cashbookDataReaderBalance("CashBookAmount"), Double)
                        End Select
                    End While
                    cashbookDataReaderBalance.Close()

                    'Delete the cashbook records
                    query = "DELETE FROM cashbook WHERE ObjectID = ? AND [Date] < ? OR (ObjectID = ? AND [Date] = ? AND [Desc] NOT LIKE 'Разходи към%' AND [Desc] NOT LIKE 'Приходи към%')"
                    ' The WHERE parses as (ObjectID and before toDate) OR (ObjectID on toDate and
                    ' Desc starting with neither fixed prefix), so rows on the cut-off day with
                    ' those descriptions survive along with everything later. ObjectID and toDate
                    ' are passed twice because each branch has its own placeholders.
                    args = {objectID, toDate, objectID, toDate}
                    db.ExecuteNonQuery(query, args)

                    'Recalculate balance after perioddelete
                    sqlstring = "SELECT [Sign], SUM(Profit) AS CashBookAmount FROM cashbook WHERE ObjectID = ? GROUP BY [Sign]"
                    cashbookDataReaderBalance = db.ExecuteReader(sqlstring, New Object() {objectID})
                    While cashbookDataReaderBalance.Read()
                        Select Case CType(cashbookDataReaderBalance("Sign"), Integer)
                            Case 1
                                revisionCashbookDebit = CType(cashbookDataReaderBalance("CashBookAmount"), Double)
                            Case -1
                                revisionCashbookCredit = CType(cashbookDataReaderBalance("CashBookAmount"), Double)
                        End Select
                    End While
                    cashbookDataReaderBalance.Close()

                    'Insert revision record as a replacement.
                    Dim explanation As String = Dictionary.GetResource("strRPTBalance") & " - " & toDate.ToString("d", SystemDTFI)
                    ' Net amount of the deleted rows: debits removed minus credits removed.
                    ' Example: before debit 500 and credit 200, after debit 100 and credit 50
                    ' gives (500-100)-(200-50) = 250, so Sign 1, Revenue, Profit 250. A negative
                    ' result gives Sign -1 and Expense, and zero gives Sign 0 and Expense with
                    ' Profit 0.
                    Dim revisionAmount As Double = (balanceCashbookDebit - revisionCashbookDebit) - (balanceCashbookCredit - revisionCashbookCredit)
                    Dim revisionSign As Integer = Math.Sign(revisionAmount)
                    Dim expenseType As TExpenceType

                    If revisionSign = 1 Then
                        expenseType = TExpenceType.Revenue
                    Else
                        expenseType = TExpenceType.Expense
                    End If

                    sqlstring = "INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, UserID, ObjectID, UserRealTime) " _
                                     & "VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
                    ' Profit is stored unsigned and direction lives in Sign; UserID is fixed to 1,
                    ' and the description is the localized balance label followed by the cut-off
                    ' date in the system short date format.
                    args = {toDate, explanation, Math.Abs(expenseType), revisionSign, Math.Abs(revisionAmount), 1, objectID}
                    db.ExecuteNonQuery(sqlstring, args)

                    'recalculating in the end
                    revisionProgress = revisionProgress + 1
                    worker.ReportProgress(completionPercentage + CInt((revisionProgress / countOperTypeAccount) * 10))
                Next

                'After deleting subordinate objects from cashbook
                completionPercentage = completionPercentage + 10

                'Delete starting from account for everyone
                'Delete all archived values in nextacct
                query = "DELETE FROM nextacct"
                ' Every nextacct entry is cleared and rebuilt from the highest Acct still in
                ' operations; archive mode keeps entries starting with INV so invoice numbering
                ' continues past the archived period.
                If cfg.isRegulation18 Then
                    query = query & " WHERE nextacct NOT LIKE 'INV%'" 'keep invoice numbers
                End If
                db.ExecuteNonQuery(query)

                'Insert into nextacct all currently used prefix accounts from operations table 
                Dim dtAccounts As DataTable
                Dim operType As Integer

                ' strOperTypeAcct is the SQL expression selected as ot and grouped on, so the
                ' query yields one highest Acct per operation type, or per type and location when
                ' DocsByObjects is on. The listed types are excluded and get no rebuilt entry.
                Dim strOperTypeAcct As String = GetOperTypeColumnRegulation18(cfg.DatabaseType, "OperType")
                'First the logic, the full ACCT IDs, without objectID
                If cfg.DocsByObjects = False Then
                    sqlstring = "direct SELECT (" & strOperTypeAcct & ") AS ot, MAX(Acct) AS CurrentAcct FROM operations " & _
                                  "WHERE OperType NOT IN (" & GetOperTypesInRegulation18(TOperType.ProductionOut, TOperType.Payment, TOperType.Revision_To_Bad, TOperType.Revision_From_Bad, _
                                                             TOperType.Discount, TOperType.Cessions, TOperType.Transfer, TOperType.Archived_Book_balance, _
                                                             TOperType.Archived_Payment, TOperType.AdvancePayment) & _
                                                                                 ") GROUP BY (" & strOperTypeAcct & ")"
                Else 'Second - accts with ObjectID
                    sqlstring = "direct SELECT (" & strOperTypeAcct & ") AS ot, ObjectID, MAX(Acct) AS CurrentAcct FROM operations " & _
                                  "WHERE OperType NOT IN (" & GetOperTypesInRegulation18(TOperType.ProductionOut, TOperType.Payment, TOperType.Revision_To_Bad, TOperType.Revision_From_Bad, _
                                                             TOperType.Discount, TOperType.Cessions, TOperType.Transfer, TOperType.Archived_Book_balance, _
                                                             TOperType.Archived_Payment, TOperType.AdvancePayment) & _
                                                                             ") AND ObjectID <> 0 GROUP BY (" & strOperTypeAcct & "), ObjectID ORDER BY (" & strOperTypeAcct & ")"
                End If
                dtAccounts = db.ExecuteDataset(sqlstring).Tables(0)

                For Each dr In dtAccounts.Rows
                    ' Values of ot that do not parse or are not defined TOperType members, such as
                    ' archived types, get no entry.
                    If Integer.TryParse(dr("ot").ToString, operType) Then
                        If [Enum].IsDefined(GetType(TOperType), operType) Then
                            sqlstring = "INSERT INTO nextacct (NextAcct) VALUES (?)"

                            ' A null highest Acct is logged and replaced by 1, so that type
                            ' restarts at its prefix plus 1.
                            If IsDBNull(dr("CurrentAcct")) Then
                                WriteError(New Exception("NextAcct value is null for opertype: " & dr("ot")), "Operations_DBL.DeletePeriod")
                                dr("CurrentAcct") = 1
                            End If

                            ' The entry is the type's prefix followed by the highest Acct, e.g.
                            ' Sale with highest Acct 1520 gives 'S1520'. With DocsByObjects the
                            ' location is not part of the text, so several locations of one type
                            ' produce separate entries.
                            Dim newNextAcct As String = GetPrefix(dr("ot")) + CType(dr("CurrentAcct"), String)

                            args = {newNextAcct}
                            ' Insert errors, such as an entry that already exists, are ignored and
                            ' the loop continues with the next type.
                            Try

                                If newNextAcct.StartsWith("INV") AndAlso cfg.isRegulation18 Then
                                    db.ExecuteNonQuery(sqlstring, args)
                                Else
                                    db.ExecuteNonQuery(sqlstring, args)
                                End If

                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next

                'After inserting next acct for all the remaining active periods and opertypes 
                worker.ReportProgress(completionPercentage + 10)
                ' Check if cancellation was requested
                RequestDeletePeriodCancellation(worker)
                'After the big revision Account deleting.
                completionPercentage = completionPercentage + 10
                'Delete from itemsInStockToDate those currently used in operations after toDate.
                'This way will remain the goods in the store which will be recalculated after that to build first revision document from the archive towards next documents.
                countOperTypeAccount = count
                ' Second pass over the same locations: what remains up to toDate after the
                ' removals is summed and subtracted from the snapshot. Example: snapshot 30,
                ' remaining 12 leaves 18, the quantity carried by the removed rows. Archived rows
                ' add nothing here because their Sign is now 0.
                revisionProgress = 0
                For Each objectID As Integer In objectIDs
                    If cfg.Lot = True Then
                        sqlstring = "SELECT o.GoodID AS GoodID, " _
                                  & "ISNULL(o.PriceIn, 0) AS PriceIn, ISNULL(o.Lot, ' ') AS Lot, ISNULL(o.LotID, 1) AS LotID, " _
                                  & "vg.VATValue AS VATValue, " _
                                  & "SUM(ISNULL(o.Qtty * o.Sign, 0)) AS QttyToDate " _
                                  & "FROM operations o, goods g, vatgroups vg " _
                                  & "WHERE o.GoodID = g.ID AND g.TaxGroup = vg.ID AND o.Date <= ? AND o.ObjectID = ? " _
                                  & "GROUP BY o.GoodID, o.PriceIn, o.Lot, o.LotID, vg.VATValue"
                    Else
                        ' Without lots only GoodID is grouped, matching the two-column key of the
                        ' snapshot table.
                        sqlstring = "SELECT o.GoodID AS GoodID, " _
                                & "SUM(ISNULL(o.Qtty * o.Sign, 0)) AS QttyToDate " _
                                & "FROM operations o, goods g, vatgroups vg " _
                                & "WHERE o.GoodID = g.ID AND g.TaxGroup = vg.ID AND o.Date <= ? AND o.ObjectID = ? " _
                                & "GROUP BY o.GoodID"
                    End If
                    args = {toDate, objectID}
                    Dim stockTable As DataTable = db.ExecuteDataset(sqlstring, args).Tables(0)
                    For Each stockRow As DataRow In stockTable.Rows
                        Dim rowToUpdate As DataRow
                        If cfg.Lot = True Then
                            ' When recalculating, the snapshot stored the average price in
                            ' PriceIn, so the lookup must use the same average or Find would miss
                            ' the row and the remainder would not be subtracted.
                            Dim lookupPrice As Object = stockRow("PriceIn")
                            Dim averagePrice As Double
                            If recalculateAveragePrice AndAlso averagePrices.TryGetValue(CInt(stockRow("GoodID")), averagePrice) Then lookupPrice = averagePrice
                            rowToUpdate = itemsInStockToDate.Rows.Find(New Object() {objectID, stockRow("GoodID"), lookupPrice, stockRow("Lot"), stockRow("LotID")})
                        Else
                            rowToUpdate = itemsInStockToDate.Rows.Find(New Object() {objectID, stockRow("GoodID")})
                        End If
                        If Not rowToUpdate Is Nothing Then
                            rowToUpdate("QttyToDate") = CType(rowToUpdate("QttyToDate"), Double) - CType(stockRow("QttyToDate"), Double)
                        End If
                    Next
                    revisionProgress = revisionProgress + 1
                    ' Subtraction band spans 20 points: with completionPercentage 50, location 5
                    ' of 10 reports 60.
                    worker.ReportProgress(completionPercentage + CInt((revisionProgress / countOperTypeAccount) * 20))
                Next 'objectID

                ' Application log and transformation history are removed only in delete mode;
                ' archive mode keeps them.
                If cfg.isRegulation18 = False Then
                    'Delete all modifications in applicationlog before the specified date
                    sqlstring = "DELETE FROM applicationlog WHERE [UserRealTime] <= ?"
                    args = {toDate}
                    db.ExecuteNonQuery(sqlstring, args)

                    'Delete all changes in transformations before the specified date
                    sqlstring = "DELETE FROM transformations WHERE [UserRealTime] <= ?"
                    args = {toDate}
                    db.ExecuteNonQuery(sqlstring, args)
                End If

                ' Check if cancellation was requested
                RequestDeletePeriodCancellation(worker)
                'After deleting from itemStockToDate
                completionPercentage = completionPercentage + 20

                'Insert new revisions, based on the old data and save it to operations
                'Create a dataView from itemsInStockToDate to be able to filter only items having remaining goods
                'for each object
                Dim itemsInStockDataView As New DataView(itemsInStockToDate)

                'Insert one revision for each object
                countOperTypeAccount = count
                ' Revision band spans the final 30 points, so the last location reports 70 + 30 =
                ' 100.
                revisionProgress = 0
                'To check if there is any problems with archiving the period
                Dim errorTxt As String = If(cfg.isRegulation18, Dictionary.GetResource("strArchivePeriodLogMessage"), Dictionary.GetResource("strDeletePeriodLogMessage"))
                Dim acct As Integer
                For Each objectID As Integer In objectIDs
                    'This record will be copied to operations table, with fake document number 2
                    'Get new AcctID
                    itemsInStockDataView.RowFilter = "ObjectID = " & objectID & " AND QttyToDate <> 0"
                    ' The filter just above keeps only this location's rows with a non-zero
                    ' remainder. A revision number is drawn only when there is something to write;
                    ' otherwise acct keeps the previous location's value, but both loops below see
                    ' no rows and nothing uses it.
                    If itemsInStockDataView.Count > 0 Then
                        ' GetNextRevisionDocNo reserves a 'Rev' entry in nextacct and returns 0
                        ' when it cannot obtain a number.
                        acct = GetNextRevisionDocNo(db, cfg, objectID)
                    End If

                    'Calculate the payment amount
                    Dim paymentAmount As Double = 0
                    Dim quantity As Double
                    Dim priceIn As Double
                    Dim priceOut As Double
                    Dim vatValue As Double
                    Dim lotName As String
                    Dim lotID As Integer
                    For Each row As DataRowView In itemsInStockDataView
                        ' Rows filled in non-lot mode carry the defaults ' ' and 1 for Lot and
                        ' LotID, which are written as they are.
                        quantity = row("QttyToDate")
                        priceIn = row("PriceIn")
                        priceOut = row("PriceOut")
                        vatValue = row("VATValue")
                        lotName = row("Lot")
                        lotID = row("LotID")

                        If quantity <> 0 Then
                            'Insert the operation
                            sqlstring = "INSERT INTO operations (OperType, Acct, PartnerID, OperatorID, GoodID, ObjectID, Qtty, [Sign], PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " _
                                & vbCrLf & "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                            ' Revision rows use Sign 1, so a negative remainder reduces stock;
                            ' partner, operator and user are 1, currency 1 at rate 1, VAT 0 and
                            ' SrcDocID 2, and the note is the localized delete or archive message
                            ' formatted with toDate as dd.MM.yyyy.
                            args = {CInt(TOperType.Revision), acct, 1, 1, CInt(row("GoodID")), objectID, quantity, 1, priceIn, priceOut, 0, 0, 0, 1, 1, toDate, lotName, lotID, String.Format(errorTxt, toDate.ToString("dd.MM.yyyy")), 2, 1}
                            db.ExecuteNonQuery(sqlstring, args)

                            ' Payment value per line is price times quantity, using PriceIn or
                            ' PriceOut according to RevisionPaymentType, with VAT added when
                            ' VATPrice is set. Example: PriceIn 10, quantity 3 and VAT 20 with
                            ' purchase pricing and VATPrice gives 10*3*1.2 = 36.
                            If Not cfg.VATPrice Then
                                If cfg.RevisionPaymentType = Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE Then
                                    paymentAmount = paymentAmount + (priceIn * quantity)
                                Else
                                    paymentAmount = paymentAmount + (priceOut * quantity)
                                End If
                            Else
                                If cfg.RevisionPaymentType = Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE Then
                                    paymentAmount = paymentAmount + (priceIn * quantity * (1 + (vatValue / 100)))
                                Else
                                    paymentAmount = paymentAmount + (priceOut * quantity * (1 + (vatValue / 100)))
                                End If
                            End If

                        End If
                    Next

                    If itemsInStockDataView.Count > 0 Then
                        'Insert new payments
                        paymentAmount = MIRound(paymentAmount, 2)
                        ' Two payments of the same rounded amount with Mode -1 and Mode 1 leave
                        ' SUM(Qtty*Mode) at 0, the state the payment queries in this file treat as
                        ' fully paid, so the revision never shows as an open debt.
                        sqlstring = "INSERT INTO payments (OperType, Acct, PartnerID, Qtty, [Mode], [Date], UserID, [Type], TransactionNumber, ObjectID, [Sign],  EndDate, UserRealTime) " _
                            & "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                        args = {CInt(TOperType.Revision), acct, 1, paymentAmount, -1, toDate, 1, 1, Nothing, objectID, 1, toDate}
                        db.ExecuteNonQuery(sqlstring, args)
                        sqlstring = "INSERT INTO payments (OperType, Acct, PartnerID, Qtty, [Mode], [Date], UserID, [Type], TransactionNumber, ObjectID, [Sign], EndDate, UserRealTime) " _
                            & "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                        args = {CInt(TOperType.Revision), acct, 1, paymentAmount, 1, toDate, 1, 1, Nothing, objectID, 1, toDate}
                        db.ExecuteNonQuery(sqlstring, args)
                    End If

                    revisionProgress += 1
                    worker.ReportProgress(completionPercentage + CInt((revisionProgress / countOperTypeAccount) * 30))
                Next
            Catch ex As Exception
                ' The commit after this Try runs only when every stage succeeded; on any failure
                ' the whole period removal is undone before the exception propagates.
                db.RollBackTransaction()
                Throw
            End Try
            db.CommitTransaction()
        End Sub

        ''' <summary>
        ''' Merge Sales from the beginning to some date
        ''' </summary>
        ''' <param name="db"></param>
        ''' <param name="cfg"></param>
        ''' <param name="toDate"></param>
        Public Shared Sub MergeSalesToDate(worker As BackgroundWorker, db As Database, cfg As Configuration, toDate As Date)
            ' Runs in two phases: grouping in memory without a transaction (progress 0-50), then
            ' one transaction that moves payments and replaces the grouped sale lines (50-100).
            ' Only OperType 2 rows with a partner up to toDate are read, and a row takes part only
            ' when its document is paid and has no invoice.
            Dim sqlstring As String
            Dim objectTable As DataTable

            Dim mergeSales As Hashtable = New Hashtable()
            Dim previousSalesPercentage As Integer = 0
            ' ORDER BY 2, 3, 4, 5 sorts by Date, ObjectID, PartnerID and Acct, so lines of one
            ' document arrive together and documents of the same moment, location and customer
            ' arrive in Acct order.
            sqlstring = "SELECT o.ID, o.Date, o.ObjectID, o.PartnerID, o.Acct, o.GoodID, o.PriceIn, o.PriceOut, o.Qtty, " _
                      & "o.VATIn, o.VATOut, o.Discount, o.Note, Lot, LotID " _
                      & "FROM operations o WHERE o.OperType = 2 And o.PartnerID <> 0 AND [Date] <= ? " _
                      & "ORDER BY 2, 3, 4, 5"
            objectTable = db.ExecuteDataset(sqlstring, New Object() {toDate}).Tables(0)

            mergeSales = New Hashtable()
            ' Payment and invoice status are cached per document so each document is queried once
            ' however many lines it has.
            Dim mapDocNoWithPaymentStatus As New Dictionary(Of Integer, Boolean)
            Dim mapDocNoWithInvoiceStatus As New Dictionary(Of Integer, Boolean)

            Dim progress As Integer = 0
            Dim count As Integer = objectTable.Rows.Count

            For Each dr As DataRow In objectTable.Rows
                Dim docNo As Integer = CInt(dr("Acct"))
                Dim isDocPaid As Boolean = IsDocumentPaid(db, mapDocNoWithPaymentStatus, docNo)
                Dim isInvoiced As Boolean = IsSaleInvoiced(db, mapDocNoWithInvoiceStatus, docNo)

                If isDocPaid AndAlso isInvoiced = False Then
                    Dim hashItem As MergeSalesHelper = Nothing
                    Dim item As MergeSalesItem = New MergeSalesItem()
                    Dim itemID As Integer = CType(dr("ID"), Integer)

                    item.Date = CType(dr("Date"), Date)
                    item.LocationID = CType(dr("ObjectID"), Integer)
                    item.CustomerID = CType(dr("PartnerID"), Integer)
                    item.ItemID = CType(dr("GoodID"), Integer)
                    item.Quantity = CType(dr("Qtty"), Double)
                    item.PriceIn = CType(dr("PriceIn"), Double)
                    item.PriceOut = CType(dr("PriceOut"), Double)
                    item.VATIn = CType(dr("VATIn"), Double)
                    item.VATOut = CType(dr("VATOut"), Double)
                    item.Discount = CType(dr("Discount"), Double)
                    item.LotName = If(IsDBNull(dr("Lot")), " ", CType(dr("Lot"), String))
                    item.LotID = If(IsDBNull(dr("LotID")), 1, CType(dr("LotID"), Integer))
                    item.Note = If(IsDBNull(dr("Note")), String.Empty, CType(dr("Note"), String))

                    Dim strListOperationProperties As String

                    ' Grouping key: short date, location, customer, PriceIn, PriceOut and Discount
                    ' joined with '_', plus lot name and ID when lots are on. Lines sharing it are
                    ' merged even when they come from different documents; e.g. two documents on
                    ' the same day for customer 5 at location 1 with PriceIn 2, PriceOut 3 and no
                    ' discount fall in one group.
                    If Not cfg.Lot Then
                        strListOperationProperties = String.Join("_", item.Date.ToShortDateString(), CType(item.LocationID, String), CType(item.CustomerID, String), CType(item.PriceIn, String), CType(item.PriceOut, String), (CType(item.Discount, String)))
                    Else
                        strListOperationProperties = String.Join("_", item.Date.ToShortDateString(), CType(item.LocationID, String), CType(item.CustomerID, String), CType(item.PriceIn, String), CType(item.PriceOut, String), CType(item.Discount, String), item.LotName, CType(item.LotID, String))
                    End If

                    If Not mergeSales.ContainsKey(strListOperationProperties) Then
                        hashItem = New MergeSalesHelper
                        hashItem.Key = strListOperationProperties
                        hashItem.SaleItemsList.Add(item)
                        mergeSales.Add(strListOperationProperties, hashItem)
                    Else
                        hashItem = CType(mergeSales(strListOperationProperties), MergeSalesHelper)
                        ' Within a group the same item is merged by adding quantities, so 4 units
                        ' on one document and 6 on another become one line of 10 that keeps the
                        ' first line's other values.
                        Dim resultItem As MergeSalesItem = hashItem.SaleItemsList.Find(Function(i) i.ItemID = item.ItemID)

                        If resultItem Is Nothing Then
                            hashItem.SaleItemsList.Add(item)
                        Else
                            resultItem.Quantity += item.Quantity
                        End If
                    End If

                    ' Populate DocNumbersToDelete list
                    If Not hashItem.DocNumbersToDelete.Contains(docNo) Then
                        hashItem.DocNumbersToDelete.Add(docNo)
                    End If

                    ' Every source operation ID is kept so phase two deletes exactly the rows that
                    ' were merged.
                    hashItem.IDsToDelete.Add(itemID)
                    ' The Note is the concatenation of notes from all documents to be merged
                    If hashItem.MaxDocNumber <> docNo AndAlso Not String.IsNullOrEmpty(item.Note) Then
                        If String.IsNullOrEmpty(hashItem.Note) Then
                            hashItem.Note = item.Note
                        Else
                            hashItem.Note += ";" + item.Note
                        End If
                    End If
                    ' A note is read only from the first line of each new document in the group,
                    ' since MaxDocNumber equals docNo for its later lines; notes are joined with
                    ' ';'. MaxDocNumber ends as the document of the last row seen, and the merged
                    ' lines and moved payments are written under it.
                    hashItem.MaxDocNumber = docNo
                    ' Add docNumber after Note stuff so to avoid Note duplication
                    If Not hashItem.DocNumbersToDelete.Contains(docNo) Then
                        hashItem.DocNumbersToDelete.Add(docNo)
                    End If
                End If
                progress += 1
                ' First half of the progress: row n of count reports n/count*50 converted to an
                ' integer.
                worker.ReportProgress(CType((CType(progress, Double) / count) * 50, Integer))
            Next

            previousSalesPercentage = previousSalesPercentage + 50

            ' Delete the sale operations and insert merged sales
            Try
                db.BeginTransaction()

                Dim dtPayments As DataTable
                Dim dtEcrReceipts As DataTable

                Dim isAnyParamTriggered As Boolean
                Dim paymentParams As Object()
                Dim maxDocNumberDebt As Double

                progress = 0
                count = mergeSales.Count

                'This List of parameters is important so not to include a group of sales with the same params and different devices
                Dim mapDocsDeleted As New List(Of Integer)()

                ' Hashtable enumeration order is not the insertion order, so which group first
                ' claims a document shared with another group does not follow the query order.
                For Each entry As DictionaryEntry In mergeSales
                    Dim hashItem As MergeSalesHelper = CType(entry.Value, MergeSalesHelper)
                    If hashItem.Note Is Nothing Then hashItem.Note = String.Empty
                    ' Both lists become text for IN clauses; they hold integers only, so the
                    ' joined SQL contains digits and commas.
                    Dim arrayOfTransactionNumbers As String() = Array.ConvertAll(hashItem.IDsToDelete.ToArray(), AddressOf ConvertIntToString)
                    Dim arrayOfDocNumbers As String() = Array.ConvertAll(hashItem.DocNumbersToDelete.ToArray(), AddressOf ConvertIntToString)

                    If hashItem.DocNumbersToDelete.Count > 0 Then
                        ' A document can fall in several groups when its lines differ in price or
                        ' discount. If any document of this group was handled by an earlier group,
                        ' the payment transfer is skipped for the whole group, so payments and
                        ' receipts are moved once; documents are recorded in mapDocsDeleted after
                        ' each group whether or not their payments were moved.
                        isAnyParamTriggered = False
                        For Each docNumber As Integer In hashItem.DocNumbersToDelete
                            If mapDocsDeleted.Contains(docNumber) Then
                                isAnyParamTriggered = True
                            End If
                        Next

                        ' posibility change is to join last payment table to check the user id and terminal id
                        ' current option will delete the payments with the first appearance of acct number in payment table, 
                        ' parameters triggers
                        If Not isAnyParamTriggered Then
                            ' Delete debt and paid payments as well as transfer the receipts to the max doc number
                            sqlstring = "SELECT SUM(Qtty) AS DebtAmount, MIN(EndDate) AS EndDate FROM payments" _
                                            & " WHERE [Mode] = -1 AND (OperType = ? OR OperType = ?) AND Acct IN (" + String.Join(", ", arrayOfDocNumbers) + ")"
                            ' Debt rows (Mode -1) are summed into one amount with the earliest
                            ' EndDate; paid rows (Mode 1) are summed per payment Type and partner,
                            ' each with its earliest EndDate. Both summaries are read before the
                            ' rows are deleted or archived.
                            dtPayments = db.ExecuteDataset(sqlstring, New Object() {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting)}).Tables(0)

                            sqlstring = "SELECT [Type], PartnerID, MIN(EndDate) AS EndDate, SUM(Qtty) AS PaidAmount FROM payments" _
                                            & " WHERE [Mode] = 1 AND (OperType = ? OR OperType = ?) AND Acct IN (" + String.Join(", ", arrayOfDocNumbers) + ")" _
                                            & " GROUP BY [Type], PartnerID"
                            dtEcrReceipts = db.ExecuteDataset(sqlstring, New Object() {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting)}).Tables(0)

                            ' Archive mode keeps the old payment rows by adding 3000 to OperType
                            ' and zeroing SIGN; delete mode removes them.
                            If cfg.isRegulation18 Then
                                sqlstring = "UPDATE payments SET Opertype = (Opertype + 3000), SIGN = 0" _
                                        & " WHERE OperType IN (?, ?) AND Acct IN (" + String.Join(", ", arrayOfDocNumbers) + ")"
                            Else
                                sqlstring = "DELETE FROM payments" _
                                            & " WHERE OperType IN (?, ?) AND Acct IN (" + String.Join(", ", arrayOfDocNumbers) + ")"
                            End If

                            db.ExecuteNonQuery(sqlstring, New Object() {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting)})

                            If dtPayments.Rows.Count > 0 Then
                                Dim dataRowDebt As DataRow = dtPayments.Rows(0)
                                ' A group without debt rows gives DBNull from SUM and no debt row
                                ' is re-inserted. Otherwise one debt payment goes under
                                ' MaxDocNumber with the first merged line's customer, date and
                                ' location, Type 1 and an empty TransactionNumber.
                                If dataRowDebt("DebtAmount") IsNot Convert.DBNull Then
                                    maxDocNumberDebt = CType(dataRowDebt("DebtAmount"), Double)

                                    sqlstring = "INSERT INTO payments (Acct, OperType, PartnerID, Qtty, [Mode], [Sign], [Date], UserID, ObjectID, [Type], TransactionNumber, EndDate, UserRealTime) " _
                                                & "VALUES  (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                                    paymentParams = {hashItem.MaxDocNumber, CInt(TOperType.Sale), hashItem.SaleItemsList.Item(0).CustomerID, maxDocNumberDebt, -1, 1, _
                                                         hashItem.SaleItemsList.Item(0).Date, cfg.ActiveUserID, hashItem.SaleItemsList.Item(0).LocationID, 1, _
                                                         String.Empty, CType(dataRowDebt("EndDate"), Date)}
                                    db.ExecuteNonQuerySpecial(sqlstring, paymentParams)
                                End If
                            End If

                            ' One paid payment per Type and partner from the summary is
                            ' re-inserted under MaxDocNumber, so payments of different Type stay
                            ' separate rows.
                            For Each eCrRow As DataRow In dtEcrReceipts.Rows
                                'Re-insert Ecr receipts
                                sqlstring = "INSERT INTO payments (Acct, OperType, PartnerID, Qtty, [Mode], [Sign], [Date], UserID, ObjectID, [Type], TransactionNumber, EndDate, UserRealTime) " _
                                    & "VALUES  (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                                paymentParams = {hashItem.MaxDocNumber, CInt(TOperType.Sale), _
                                                     CType(eCrRow("PartnerID"), Integer), CType(eCrRow("PaidAmount"), Double), 1, 1, _
                                                     hashItem.SaleItemsList.Item(0).Date, cfg.ActiveUserID, hashItem.SaleItemsList.Item(0).LocationID, CType(eCrRow("Type"), Integer), _
                                                     String.Empty, CType(eCrRow("EndDate"), Date)}
                                db.ExecuteNonQuerySpecial(sqlstring, paymentParams)
                            Next

                            ' Receipts of the merged documents are repointed to MaxDocNumber
                            ' rather than deleted, so they stay attached to the document the
                            ' merged lines now carry.
                            sqlstring = "UPDATE ecrreceipts SET Acct = ? WHERE OperType IN (?, ?) AND Acct IN (" + String.Join(", ", arrayOfDocNumbers) + ")"
                            db.ExecuteNonQuery(sqlstring, New Object() {hashItem.MaxDocNumber, CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting)})
                        End If
                    End If
                    ' if params are not tiggered the trigger Note will add the docs and boolean action will be executed 
                    mapDocsDeleted.AddRange(hashItem.DocNumbersToDelete)

                    ' Delete the old operations
                    sqlstring = "DELETE FROM operations WHERE ID IN (" + String.Join(", ", arrayOfTransactionNumbers) + ")"
                    ' Source lines are deleted by ID, so only rows gathered in phase one go; lines
                    ' of the same documents that were not in this group stay.
                    db.ExecuteNonQuery(sqlstring)
                    ' Empty Note
                    If String.IsNullOrEmpty(hashItem.Note) Then
                        ' A single space is written when no notes were collected.
                        hashItem.Note = " "
                    End If

                    ' Insert new system sale operations
                    For Each item As MergeSalesItem In hashItem.SaleItemsList
                        sqlstring = "INSERT INTO operations (OperType, Acct, PartnerID, ObjectID, OperatorID, GoodID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " _
                          & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                        ' Merged lines keep Sale type and Sign -1, use MaxDocNumber as Acct and
                        ' the active user as operator and user, with currency 1 at rate 1 and
                        ' SrcDocID 0.
                        paymentParams = {CInt(TOperType.Sale), hashItem.MaxDocNumber, item.CustomerID, item.LocationID, _
                                         cfg.ActiveUserID, item.ItemID, item.Quantity, -1, item.PriceIn, item.PriceOut, _
                                         item.VATIn, item.VATOut, item.Discount, 1, 1, item.Date, item.LotName, item.LotID, _
                                         hashItem.Note, 0, cfg.ActiveUserID}
                        db.ExecuteNonQuerySpecial(sqlstring, paymentParams)
                    Next

                    progress += 1
                    ' Second half of the progress: group n of count adds n/count*50 to 50.
                    worker.ReportProgress(previousSalesPercentage + CType((CType(progress, Double) / count) * 50, Integer))
                Next
                db.CommitTransaction()
            Catch ex As Exception
                db.RollBackTransaction()
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Computes the current state of the store and restores it in table Store.
        ''' </summary>
        ''' <param name="db"></param>
        ''' <param name="cfg"></param>
        Public Shared Sub HardRebuildStore(ByVal db As Database, ByVal cfg As Configuration)
            'Clean current store
            Dim sqlstring As String = "DELETE FROM store"
            ' Store is emptied and refilled by the statements below; they are not wrapped in a
            ' transaction here.
            db.ExecuteNonQuery(sqlstring)

            'Compute what should be in store
            If cfg.Lot Then
                ' With lots there is one row per location, good, price and lot whose rounded
                ' quantity is non-zero, inserted in order of each combination's first operation.
                sqlstring = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) " _
                          & "SELECT o.ObjectID, o.GoodID, " _
                          & "ROUND(SUM(o.Qtty * o.Sign)," & cfg.DecimalPlacesQuantity & ") AS Qtty, " _
                          & "o.PriceIn AS Price, o.Lot AS Lot, o.LotID AS LotID " _
                          & "FROM operations o " _
                          & "GROUP BY ObjectID, GoodID, PriceIn, Lot, LotID " _
                          & "HAVING ROUND(SUM(o.Qtty * o.Sign)," & cfg.DecimalPlacesQuantity & ") <> 0 " _
                          & "ORDER BY MIN(ID)"
            Else
                ' Without lots every good is paired with every location, even with zero quantity,
                ' using the good's current PriceIn and the defaults ' ' and 1 for lot. Quantity
                ' and price are rounded to the configured decimal places, which are joined into
                ' the SQL text.
                sqlstring = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) " _
                          & "SELECT ob.ID AS ObjectID, g.ID AS GoodID, " _
                          & "ROUND((SELECT ISNULL(SUM(Qtty * Sign), 0) FROM operations " _
                          & " WHERE objectID = ob.ID AND goodID = g.ID)," & cfg.DecimalPlacesQuantity & ") AS Qtty, " _
                          & "ROUND(g.PriceIn," & cfg.DecimalPlacesPrice & ") AS Price, ' ' AS Lot, 1 AS LotID " _
                          & "FROM goods g, objects ob"
            End If
            db.ExecuteNonQuery(sqlstring)

            ' LotOrder is set to the store row's own ID.
            sqlstring = "UPDATE store SET LotOrder=ID"
            db.ExecuteNonQuery(sqlstring)

            ' Goods whose Type is not one of the seven listed GoodType values have their quantity
            ' forced to 0. String.Format fills the placeholders, so the enum values become literal
            ' numbers in the SQL.
            sqlstring = String.Format("UPDATE store " & vbCrLf & _
                                      "                    SET Qtty = 0 " & vbCrLf & _
                                      "                    WHERE GoodID IN (SELECT ID " & vbCrLf & _
                                      "                                    FROM goods " & vbCrLf & _
                                      "                                    WHERE 1=1" & vbCrLf & _
                                      "                                        AND Type NOT IN ({0}, " & vbCrLf & _
                                      "                                                         {1}, " & vbCrLf & _
                                      "                                                         {2}, " & vbCrLf & _
                                      "                                                         {3}, " & vbCrLf & _
                                      "                                                         {4}, " & vbCrLf & _
                                      "                                                         {5}, " & vbCrLf & _
                                      "                                                         {6})) " & vbCrLf & _
                                      "                                        AND Qtty <> 0", _
                                      CInt(GoodType.Product), _
                                      CInt(GoodType.Offered), _
                                      CInt(GoodType.InStore), _
                                      CInt(GoodType.Archieve), _
                                      CInt(GoodType.Family), _
                                      CInt(GoodType.ServiceType), _
                                      CInt(GoodType.ComplexMultiType))
            db.ExecuteNonQuery(sqlstring)
            ' The rebuild is recorded in the application log under the active user.
            db.ApplicationLog(Dictionary.GetResource("strRebuildStore"), cfg.ActiveUserID)
        End Sub

        ''' <summary>
        ''' Access rebuilds use the routines below with a precision read from configuration; ODBC,
        ''' OLE and MySQL run an SQL script from the assembly's embedded resources, choosing the lot
        ''' or no-lot script by cfg.Lot.
        ''' </summary>
        Public Shared Sub OptimizedRebuildStore(ByVal db As Database, ByVal cfg As Configuration)
            Dim numericPrecision As Integer
            Try
                If cfg.DatabaseType = TDBAccessType.Access Then
                    ' If Lots are not active the precision will be to the starting value for the software database and company
                    Dim result As Object
                    Dim sqlstring As String = String.Empty

                    ' SWITCH maps the stored text '1' to '7' onto 0 to 6 and null or anything else
                    ' onto 0; ORDER BY ID DESC with TOP 1 takes the most recent row for that key
                    ' and UserID -1.
                    sqlstring = "SELECT TOP 1 " _
                  & "SWITCH([Value] is null, 0, " _
                  & "[Value] = '1', 0, " _
                  & "[Value] = '2', 1, " _
                  & "[Value] = '3', 2, " _
                  & "[Value] = '4', 3, " _
                  & "[Value] = '5', 4, " _
                  & "[Value] = '6', 5, " _
                  & "[Value] = '7', 6, TRUE, 0) " _
                  & "FROM configuration WHERE [key] = ? AND UserID = ? ORDER BY ID DESC"
                    result = db.ExecuteScalar(sqlstring, New Object() {"configkey17", -1})

                    Dim parsedPrecision As Byte
                    ' Rounding digits come from the mapped value: 0 gives 2 and other values give
                    ' one less, so stored '4' maps to 3 and rounds to 2 places, and '7' maps to 6
                    ' and rounds to 5. A result that cannot be parsed or is not a defined
                    ' precision falls back to 7.
                    If result IsNot Nothing AndAlso Byte.TryParse(result.ToString(), parsedPrecision) AndAlso [Enum].IsDefined(GetType(Configuration.TNumericPrecision), parsedPrecision) Then
                        Dim cfgNumericPrecision As Configuration.TNumericPrecision = [Enum].Parse(GetType(Configuration.TNumericPrecision), parsedPrecision.ToString())
                        numericPrecision = If(parsedPrecision = 0, 2, parsedPrecision - 1)
                    Else
                        numericPrecision = 7
                    End If

                    If cfg.Lot Then
                        ' Rebuild store quantity with lots for Access
                        RebuildStoreQttyLotsAccess(db, numericPrecision)
                    Else
                        ' Rebuild store quantity without lots for Access
                        RebuildStoreQttyNoLotsAccess(db, numericPrecision)
                    End If
                Else
                    If cfg.Lot Then
                        ' Rebuild store quantity with lots for MSSQL and MySQL with lot activated
                        Select Case cfg.DatabaseType
                            Case TDBAccessType.ODBC, TDBAccessType.OLE
                                ' The USE statement selects the configured database before the
                                ' script runs, quoted with brackets for ODBC/OLE and with
                                ' backticks for MySQL.
                                db.ExecuteNonQuerySpecial("USE [" + cfg.DatabaseName + "]")
                                db.ExecuteNonQuerySpecial("direct " + GetEmbeddedResource("RebuildStoreQttyLotsMSSQL.sql"))
                            Case TDBAccessType.MySQL
                                db.ExecuteNonQuerySpecial("USE `" + cfg.DatabaseName + "`")
                                ' User variables are switched on before the MySQL script and off
                                ' again after it returns.
                                db.AllowUserVariables = True
                                db.ExecuteNonQuerySpecial("direct " + GetEmbeddedResource("RebuildStoreQttyLotsMySQL.sql"))
                                db.AllowUserVariables = False
                        End Select
                    Else
                        ' Rebuild store quantity without lots for MSSQL and MySQL with lot deactivated
                        Select Case cfg.DatabaseType
                            Case TDBAccessType.ODBC, TDBAccessType.OLE
                                db.ExecuteNonQuerySpecial("USE [" + cfg.DatabaseName + "]")
                                db.ExecuteNonQuerySpecial("direct " + GetEmbeddedResource("RebuildStoreQttyNoLotsMSSQL.sql"))
                            Case TDBAccessType.MySQL
                                db.ExecuteNonQuerySpecial("USE `" + cfg.DatabaseName + "`")
                                db.AllowUserVariables = True
                                db.ExecuteNonQuerySpecial("direct " + GetEmbeddedResource("RebuildStoreQttyNoLotsMySQL.sql"))
                                db.AllowUserVariables = False
                        End Select
                    End If
                End If

            Catch ex As Exception
                ' Errors are logged and rethrown, so the caller learns that the rebuild failed.
                db.RollBackTransaction()
                WriteError(ex, "Operations_DBL.OptimizedRebuildStore")
                Throw
            End Try

        End Sub


        ''' <summary>
        ''' Deleting the Consignations before the specified date
        ''' </summary>
        ''' <param name="db">Current database</param>
        ''' <param name="cfg">Current configuration</param>
        ''' <param name="toDate">Date until which consignations are going to be deleted</param>
        ''' <param name="isConsignBySupplier">Type of consignations which are going to be deleted (Sales or Purchases)</param>
        Private Shared Sub DeleteConsig(ByVal worker As BackgroundWorker, db As Database, cfg As Configuration, _
                         toDate As Date, ByVal currentPercentage As Integer, ByVal stepPercentageRange As Integer, _
                         ByVal isConsignBySupplier As Boolean)

            ' Finds source documents whose three consignment types cancel out: OperType minus
            ' (base - 1) maps them to 1, 2 and 3, the first adding Qtty and the other two
            ' subtracting it. Base is 41 when isConsignBySupplier is set and 15 otherwise. Example
            ' with base 41: 10 units of type 41, 6 of 42 and 4 of 43 give 10-6-4 = 0, so that
            ' SrcDocID qualifies.
            Dim sqlstring As String = "SELECT SrcDocID FROM operations " & _
            "WHERE [Date] <= ? " & _
            "AND OperType IN (?, ?, ?) " & _
            "GROUP BY SrcDocID HAVING ROUND(SUM(CASE OperType-" & (If(isConsignBySupplier, 41, 15) - 1) & " " & _
            "WHEN 1 THEN 1 " & _
            "WHEN 2 THEN - 1 " & _
            "WHEN 3 THEN - 1 END * Qtty), 2) = 0"
            Dim consigDataTable As DataTable
            Dim query As String
            Dim objectID As Object
            Dim args() As Object
            consigDataTable = db.ExecuteDataset(sqlstring, If(isConsignBySupplier, _
                                                   New Object() {toDate, 41, 42, 43}, New Object() {toDate, 15, 16, 17})).Tables(0)
            Dim count As Integer = consigDataTable.Rows.Count
            Dim resultsCounter As Integer = 0

            For Each item As DataRow In consigDataTable.Rows
                ' SrcDocID 0 or below is counted for progress but otherwise skipped.
                If CType(item("SrcDocID"), Integer) > 0 Then
                    sqlstring = "SELECT Acct FROM operations WHERE OperType = ? AND SrcDocID = ?"
                    args = {If(isConsignBySupplier, 42, 16), CType(item("SrcDocID"), Integer)}
                    ' The value read is the Acct of the middle type for this source; payments and
                    ' documents of the middle type are matched by it, while operations of all
                    ' three types are matched by SrcDocID.
                    objectID = db.ExecuteScalar(sqlstring, args)
                    ' When no middle-type row exists nothing is removed for this source.
                    If objectID IsNot Nothing Then
                        If cfg.isRegulation18 Then
                            query = "UPDATE payments SET Opertype = (Opertype + 3000), Sign = 0 WHERE OperType = ? AND Acct = ?"
                        Else
                            query = "DELETE FROM payments WHERE OperType = ? AND Acct = ?"
                        End If
                        args = {If(isConsignBySupplier, 42, 16), objectID}
                        db.ExecuteNonQuerySpecial(query, args)

                        If cfg.isRegulation18 Then
                            query = "UPDATE operations SET Opertype = (Opertype + 3000), Sign = 0 WHERE OperType IN (?, ?, ?) AND SrcDocID = ?"
                        Else
                            query = "DELETE FROM operations WHERE OperType IN (?, ?, ?) AND SrcDocID = ?"
                        End If
                        If isConsignBySupplier Then args = {41, 42, 43, CType(item("SrcDocID"), Integer)} Else args = {15, 16, 17, CType(item("SrcDocID"), Integer)}
                        db.ExecuteNonQuerySpecial(query, args)

                        If cfg.isRegulation18 Then
                            query = "UPDATE documents SET Opertype = (Opertype + 3000) WHERE OperType = ? AND Acct = ?"
                        Else
                            query = "DELETE FROM documents WHERE OperType = ? AND Acct = ?"
                        End If
                        args = {If(isConsignBySupplier, 42, 16), objectID}
                        db.ExecuteNonQuerySpecial(query, args)
                    End If
                End If
                resultsCounter = resultsCounter + 1
                ' Progress moves through this pass's own band: with currentPercentage 20 and step
                ' 5, item 2 of 4 gives 2.5, which CInt turns into 2, so 22 is reported.
                worker.ReportProgress(currentPercentage + CInt((CType(resultsCounter, Double) / count) * stepPercentageRange))
            Next
        End Sub

#Region "Rebuild Store Quantity"
        ''' <summary>
        ''' Rebuild store quantity without lots for Access
        ''' </summary>
        ''' <param name="db">current database</param>
        ''' <param name="roundingConfiguration">the rounding precision from configuration</param>
        Private Shared Sub RebuildStoreQttyNoLotsAccess(db As Database, roundingConfiguration As Integer)
            ' Runs in one transaction: remove store rows of goods that no longer exist, collapse
            ' duplicates per good and location to the lowest ID, add missing good-location pairs,
            ' correct quantities from operations, then zero goods whose Type is not 0, 1, 6 or 12.
            Try
                db.BeginTransaction()

                ' Delete all the goods from the store table that will not find a corespondent in the goods table
                db.ExecuteNonQuery("DELETE * FROM store sss WHERE sss.ID IN (SELECT storeIDToDelete FROM (SELECT s.ID AS storeIDToDelete FROM store s LEFT JOIN (SELECT s1.GoodID AS ItemID, s1.objectid AS ObjectID, ISNULL((SELECT g.ID FROM goods g WHERE s1.GoodID = g.ID ), 0) AS GoodsTableID FROM store s1 GROUP BY s1.GoodID, s1.ObjectID) ms ON s.GoodID = ms.ItemID WHERE ms.GoodsTableID = 0))")
                ' Merge doubled records
                db.ExecuteNonQuery("DELETE * FROM store sss WHERE sss.ID IN (SELECT storeIDToDelete FROM (SELECT ss.ID AS storeIDToDelete FROM store ss LEFT JOIN (SELECT s1.GoodID AS ItemID, s1.objectid AS ObjectID, Count(s1.GoodID) AS NumberFound, (SELECT MIN(ID) FROM store s WHERE s.GoodID = s1.GoodID AND s.ObjectID = s1.ObjectID) AS MainStoreID FROM store AS s1 GROUP BY s1.GoodID, s1.objectid HAVING (((Count(s1.GoodID))>1))) m ON ss.GoodID = m.ItemID AND ss.ObjectID = m.ObjectID WHERE ss.ID <> m.MainStoreID))")

                ' Insert missing store records with 0as Qtty
                Dim countGoodsObjectsCombinations As Integer = CType(db.ExecuteScalar("SELECT COUNT(GoodID) FROM (SELECT g.ID AS GoodID, obj.ID AS ObjectID FROM goods g, [objects] obj)"), Integer)
                ' After the clean-up each good-location pair has at most one row, so equal counts
                ' are taken as nothing missing. The insert below gives missing pairs quantity 0,
                ' the good's PriceIn, lot '' and LotID 1, and a LotOrder above the highest store
                ' ID offset by how many missing pairs have an ObjectID at or above this one.
                Dim countStoreRecords As Integer = CType(db.ExecuteScalar("SELECT COUNT(ID) FROM store"), Integer)

                ' If store contains less records than the number of goodIDs & objectIDs combination
                If countGoodsObjectsCombinations <> countStoreRecords Then
                    ' Insert all missing records with 0 Qtty
                    ' If in the future new fields in store tabele will be imperative for operating, they must be manage here
                    db.ExecuteNonQuery(
                         "INSERT INTO Store (ObjectID, GoodID, Qtty, Price, Lot, LotID, LotOrder) " _
                      & "SELECT Missing.RealObjectid, Missing.RealGoodID, 0, " _
                         & "g.PriceIn, '', 1, Dmax('[ID]', 'Store') " _
                         & "+ (SELECT COUNT(*) " _
                         & "FROM (" _
                             & "SELECT ss2.GoodID AS RealGoodID2, ss2.ObjectID AS RealObjectID2, s2.GoodID, s2.ObjectID, CSTR(ISNULL(s2.ObjectID, 'MissingObjectID')) AS ObjectIDINFO2 FROM (SELECT g2.ID AS GoodID, obj2.ID AS ObjectID FROM goods g2, [objects] obj2) ss2 LEFT JOIN Store s2 ON " _
                             & "s2.GoodID = ss2.GoodID AND " _
                             & "s2.ObjectID = ss2.ObjectID" _
                         & ") Missing2 " _
                         & "LEFT JOIN Goods g2 " _
                         & "ON Missing2.RealGoodID2 = g2.ID " _
                         & "WHERE ObjectIDINFO2 = 'MissingObjectID' " _
                         & "AND Missing2.RealObjectid2 >= Missing.RealObjectid) " _
                      & "FROM (" _
                           & "SELECT ss.GoodID AS RealGoodID, ss.ObjectID AS RealObjectID, s.GoodID, s.ObjectID, CSTR(ISNULL(s.ObjectID, 'MissingObjectID')) AS ObjectIDINFO FROM (SELECT g.ID AS GoodID, obj.ID AS ObjectID FROM goods g, [objects] obj) ss LEFT JOIN Store s ON " _
                           & "s.GoodID = ss.GoodID and " _
                           & "s.ObjectID = ss.ObjectID" _
                       & ") Missing " _
                      & "LEFT JOIN Goods g " _
                       & "ON Missing.RealGoodID = g.ID " _
                      & "WHERE ObjectIDINFO = 'MissingObjectID'")
                End If

                ' Recalculate defined store lots qtty 
                Dim dtStoreLotsRebuildQtty As DataSet = db.ExecuteDataset("SELECT obj.ID AS ObjectID, g.ID AS GoodID," _
                  & " (SELECT ROUND(ISNULL(SUM(Qtty * [Sign]), 0), ?)" _
                  & " FROM operations WHERE ObjectID = obj.ID AND GoodID = g.ID) AS RealQtty" _
                  & " FROM goods g, [objects] obj", New Object() {roundingConfiguration})
                ' Quantities for every good-location pair are the rounded SUM(Qtty*Sign), 0
                ' without operations, written one UPDATE per pair and only where the stored value
                ' differs.
                For Each dr As DataRow In dtStoreLotsRebuildQtty.Tables(0).Rows
                    db.ExecuteNonQuery("UPDATE store s" _
                                  & " SET s.Qtty = ?" _
                                  & " WHERE s.GoodID = ? AND s.ObjectID = ? AND s.Qtty <> ?", New Object() {dr("RealQtty"), dr("GoodID"), dr("ObjectID"), dr("RealQtty")})
                Next

                ' Clean store Qtty
                db.ExecuteNonQuery("UPDATE store SET Qtty = 0 WHERE GoodID IN " _
                                    & "(SELECT ID FROM goods WHERE Type NOT IN " _
                                    & "(0, 1, 6, 12)) AND Qtty <> 0")

                db.CommitTransaction()

            Catch ex As Exception
                ' A failure undoes all steps, is logged under this routine's name and rethrown to
                ' OptimizedRebuildStore.
                db.RollBackTransaction()
                WriteError(ex, "Operations_DBL.RebuildStoreQttyNoLotsAccess")
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Rebuild store quantity with lots for Access
        ''' </summary>
        ''' <param name="db">current database</param>
        ''' <param name="roundingConfiguration">the rounding precision from configuration</param>
        Private Shared Sub RebuildStoreQttyLotsAccess(db As Database, roundingConfiguration As Integer)
            ' The lot variant works on combinations of good, location, lot, LotID and price,
            ' comparing the store with rounded operation sums. Every ROUND uses the same
            ' precision, so each argument array repeats roundingConfiguration once per
            ' placeholder, five times here.
            Try
                ' Insert missing store records with 0as Qtty
                db.BeginTransaction()
                ' First insert: combinations with a non-zero operation sum and no store group with
                ' a non-zero quantity, inserted with their summed quantity; LotOrder starts above
                ' the highest store ID plus a count of operation rows of missing combinations at
                ' lower ObjectIDs.
                db.ExecuteNonQuery(
                      "INSERT INTO Store ([ObjectID], [GoodID], [Qtty], [Price], [Lot], [LotID], [LotOrder]) " _
                         & "SELECT mis2.[ObjectID], mis2.[GoodID], " _
                         & "ROUND(SUM(o4.Qtty*o4.[Sign]), ?), mis2.[PriceIN], mis2.[Lot], mis2.[LotID], " _
                         & "Dmax('[ID]', 'Store') + (SELECT COUNT(*) " _
                         & "FROM (" _
                               & "SELECT o1.GoodID, o1.ObjectID, o1.Lot, o1.LotID, o1.PriceIn FROM operations o1 LEFT JOIN " _
                               & "(SELECT s1.GoodID, s1.ObjectID, s1.Lot, s1.LotID, s1.Price FROM store s1 GROUP BY s1.GoodID, s1.ObjectID, s1.Lot, s1.LotID, s1.Price " _
                               & "HAVING ROUND(SUM(s1.Qtty), ?) <> 0) ss1 ON " _
                               & "o1.GoodID = ss1.GoodID AND " _
                               & "o1.ObjectID = ss1.ObjectID AND " _
                               & "o1.Lot = ss1.Lot AND " _
                               & "o1.LotID = ss1.LotID AND " _
                               & "o1.PriceIN = ss1.Price WHERE " _
                               & "ss1.GoodID IS NULL AND " _
                               & "ss1.ObjectID IS NULL AND " _
                               & "ss1.Lot IS NULL AND " _
                               & "ss1.LotID IS NULL " _
                               & "GROUP BY o1.GoodID, o1.ObjectID, o1.Lot, o1.LotID, o1.PriceIn " _
                               & "HAVING ROUND(SUM(o1.Qtty*o1.[Sign]), ?) <> 0" _
                       & ") mis1 " _
                       & "LEFT JOIN operations o2 ON " _
                       & "mis1.GoodID = o2.GoodID AND " _
                       & "mis1.ObjectID = o2.ObjectID AND " _
                       & "mis1.Lot = o2.Lot AND " _
                       & "mis1.LotID = o2.LotID AND " _
                       & "mis1.PriceIn = o2.PriceIn " _
                       & "WHERE mis1.ObjectID < mis2.ObjectID) " _
                       & "FROM (SELECT o3.GoodID, o3.ObjectID, o3.Lot, o3.LotID, o3.PriceIn FROM operations o3 LEFT JOIN " _
                       & "(SELECT s2.GoodID, s2.ObjectID, s2.Lot, s2.LotID, s2.Price FROM store s2 GROUP BY s2.GoodID, s2.ObjectID, s2.Lot, s2.LotID, s2.Price " _
                       & "HAVING ROUND(SUM(s2.Qtty), ?) <> 0) ss2 ON " _
                       & "o3.GoodID = ss2.GoodID AND " _
                       & "o3.ObjectID = ss2.ObjectID AND " _
                       & "o3.Lot = ss2.Lot AND " _
                       & "o3.LotID = ss2.LotID AND " _
                       & "o3.PriceIN = ss2.Price WHERE " _
                       & "ss2.GoodID IS NULL AND " _
                       & "ss2.ObjectID IS NULL AND " _
                       & "ss2.Lot IS NULL AND " _
                       & "ss2.LotID IS NULL " _
                       & "GROUP BY o3.GoodID, o3.ObjectID, o3.Lot, o3.LotID, o3.PriceIn " _
                       & "HAVING ROUND(SUM(o3.Qtty*o3.[Sign]), ?) <> 0) mis2 " _
                       & "LEFT JOIN operations o4 ON " _
                       & "mis2.GoodID = o4.GoodID AND " _
                       & "mis2.ObjectID = o4.ObjectID AND " _
                       & "mis2.Lot = o4.Lot AND " _
                       & "mis2.LotID = o4.LotID AND " _
                       & "mis2.PriceIn = o4.PriceIn " _
                        & "GROUP BY mis2.ObjectID, mis2.GoodID, mis2.PriceIn, mis2.Lot, mis2.LotID", _
                       New Object() {roundingConfiguration, roundingConfiguration, roundingConfiguration, _
                                      roundingConfiguration, roundingConfiguration})

                ' Rows in a group of identical good, location, lot, LotID, price and quantity are
                ' deleted unless their ID is the lowest store ID for that good and location.
                db.ExecuteNonQuery("DELETE * FROM store sss WHERE sss.ID IN " _
                                    & "(SELECT storeIDToDelete " _
                                     & "FROM " _
                                    & "(SELECT ss.ID AS storeIDToDelete FROM store ss " _
                                    & "LEFT JOIN " _
                                        & "(SELECT s1.GoodID AS ItemID, s1.ObjectID, s1.Lot, s1.LotID, s1.Price, s1.Qtty, COUNT(s1.GoodID), " _
                                                & "(SELECT MIN(ID) FROM store s WHERE s.GoodID = s1.GoodID AND s.ObjectID = s1.ObjectID) AS MainStoreID " _
                                         & "FROM store s1 GROUP BY s1.GoodID, s1.ObjectID, s1.Lot, s1.LotID, s1.Price, s1.Qtty HAVING COUNT(s1.GoodID) > 1) m " _
                                    & "ON ss.GoodID = m.ItemID AND ss.ObjectID = m.ObjectID AND ss.Lot = m.Lot AND ss.LotID = m.LotID AND " _
                                    & "ss.Price = m.Price AND ss.Qtty = m.Qtty " _
                                    & "WHERE " _
                                    & "ss.ID <> m.MainStoreID))")

                ' Operation sums per combination are read once and then pushed to matching store
                ' rows one UPDATE at a time.
                Dim dtStoreLotsRebuildQtty As DataSet = db.ExecuteDataset("SELECT GoodID, ObjectID, Lot, LotID, PriceIn, " _
                  & "ROUND(SUM(o.Qtty*o.[Sign]), ?) AS OperationsQtty FROM operations o " _
                  & "GROUP BY GoodID, ObjectID, Lot, LotID, PriceIn " _
                  & "HAVING ROUND(SUM(o.Qtty*o.[Sign]), ?) <> 0 ", _
                  New Object() {roundingConfiguration, roundingConfiguration})
                For Each dr As DataRow In dtStoreLotsRebuildQtty.Tables(0).Rows
                    db.ExecuteNonQuery("UPDATE store s" _
                                  & " SET s.Qtty = ?" _
                                  & " WHERE s.GoodID = ? AND s.ObjectID = ? AND s.Lot = ? AND s.LotID = ? AND s.Price = ? AND s.Qtty <> o.OperationsQtty",
                                  New Object() {dr("OperationsQtty"), dr("GoodID"), dr("ObjectID"), dr("Lot"), dr("LotID"), dr("PriceIn"), dr("OperationsQtty")})
                Next

                ' Second insert adds combinations with a non-zero operation sum and no store row
                ' with the same key at all; toImport is 1 exactly when the LEFT JOIN found no
                ' store row.
                db.ExecuteNonQuery("direct " +
                     "INSERT INTO Store ([ObjectID], [GoodID], [Qtty], [Price], [Lot], [LotID], [LotOrder]) " _
                   & "SELECT n4.[ObjectID], n4.[GoodID], n4.[OperationsQtty], n4.[PriceIN], n4.[Lot], n4.[LotID], " _
                        & "Dmax('[ID]', 'Store') + (SELECT COUNT(*) " _
                        & "FROM (" _
                            & "SELECT n1.GoodID AS GoodID, n1.ObjectID AS ObjectID, n1.Lot AS Lot, n1.LotID AS LotID, n1.PriceIn AS PriceIn, n1.OperationsQtty AS OperationsQtty, " _
                            & "IIF(s.Lot IS NULL, 1, 0) AS toImport FROM " _
                            & "(SELECT GoodID, ObjectID, Lot, LotID, PriceIn, ROUND(SUM(o.Qtty*o.[Sign]), ?) AS OperationsQtty FROM operations o " _
                            & "GROUP BY GoodID, ObjectID, Lot, LotID, PriceIn HAVING ROUND(SUM(o.Qtty*o.[Sign]), ?) <> 0) n1 " _
                            & "LEFT JOIN Store s ON " _
                            & "n1.GoodID = s.GoodID AND " _
                            & "n1.ObjectID = s.ObjectID AND " _
                            & "n1.Lot = s.Lot AND " _
                            & "n1.LotID = s.LotID AND " _
                            & "n1.PriceIn = s.Price" _
                       & ") AS n2" _
                     & " WHERE n2.toImport = 1 AND n2.ObjectID < n4.ObjectID)" _
                 & " FROM (" _
                         & "SELECT n3.GoodID AS GoodID, n3.ObjectID AS ObjectID, n3.Lot AS Lot, n3.LotID AS LotID, n3.PriceIn AS PriceIn, n3.OperationsQtty AS OperationsQtty, " _
                        & "IIF(s.Lot IS NULL, 1, 0) AS toImport FROM " _
                        & "(SELECT GoodID, ObjectID, Lot, LotID, PriceIn, ROUND(SUM(o.Qtty*o.[Sign]), ?) AS OperationsQtty FROM operations o " _
                        & "GROUP BY GoodID, ObjectID, Lot, LotID, PriceIn HAVING ROUND(SUM(o.Qtty*o.[Sign]), ?) <> 0) n3 " _
                        & "LEFT JOIN Store s ON " _
                        & "n3.GoodID = s.GoodID AND " _
                        & "n3.ObjectID = s.ObjectID AND " _
                        & "n3.Lot = s.Lot AND " _
                        & "n3.LotID = s.LotID AND " _
                        & "n3.PriceIn = s.Price" _
                  & ") AS n4" _
                  & " WHERE n4.toImport = 1",
              New Object() {roundingConfiguration, roundingConfiguration, roundingConfiguration, roundingConfiguration})

                ' Store rows whose combination nets to zero in operations are removed.
                db.ExecuteNonQuery("DELETE * FROM store ss WHERE ss.ID IN (SELECT storeIDToDelete FROM (SELECT s.ID AS storeIDToDelete FROM store s" _
                                    & " INNER JOIN (SELECT GoodID, ObjectID, Lot, LotID, PriceIn FROM operations o" _
                                    & " GROUP BY GoodID, ObjectID, Lot, LotID, PriceIn HAVING ROUND(SUM(o.Qtty*o.[Sign]), ?) = 0) z ON s.GoodID = z.GoodID AND" _
                                    & " s.ObjectID = z.ObjectID AND s.Lot = z.Lot AND s.Price = z.pricein AND s.LotID = z.LotID))", New Object() {roundingConfiguration})

                ' Store groups with a non-zero quantity but no combination with a non-zero
                ' operation sum are removed as well.
                db.ExecuteNonQuery("DELETE * FROM store sss WHERE sss.ID IN (SELECT storeIDToDelete FROM (SELECT ss.ID AS storeIDToDelete FROM store ss INNER JOIN" _
                                   & " (SELECT s.GoodID, s.ObjectID, s.Lot, s.LotID, s.Price AS PriceIn FROM store s LEFT JOIN" _
                                   & " (SELECT o.GoodID, o.ObjectID, o.Lot, o.LotID, o.PriceIn FROM operations o" _
                                   & " GROUP BY o.GoodID, o.ObjectID, o.Lot, o.LotID, o.PriceIn HAVING ROUND(SUM(o.Qtty*o.[Sign]), ?) <> 0) op" _
                                   & " ON s.GoodID = op.GoodID AND s.ObjectID = op.ObjectID AND s.Lot = op.Lot AND s.Price = op.pricein AND s.LotID = op.LotID" _
                                   & " WHERE op.GoodID IS NULL AND op.ObjectID IS NULL AND op.Lot IS NULL AND op.pricein IS NULL AND op.LotID IS NULL" _
                                   & " GROUP BY s.GoodID, s.ObjectID, s.Lot, s.LotID, s.Price" _
                                   & " HAVING ROUND(SUM(s.Qtty), ?) <> 0) n ON ss.GoodID = n.GoodID AND ss.ObjectID = n.ObjectID AND ss.Lot = n.Lot" _
                                   & " AND ss.Price = n.PriceIn AND ss.LotID = n.LotID))", New Object() {roundingConfiguration, roundingConfiguration})

                ' Clean store Qtty
                db.ExecuteNonQuery("UPDATE store SET Qtty = 0 WHERE GoodID IN " _
                                    & "(SELECT ID FROM goods WHERE Type NOT IN " _
                                    & "(0, 1, 6, 12)) AND Qtty <> 0")
                db.CommitTransaction()

            Catch ex As Exception
                db.RollBackTransaction()
                WriteError(ex, "Operations_DBL.RebuildStoreQttyLotsAccess")
                Throw
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Reads a manifest resource of the executing assembly as text decoded with code page 1251;
        ''' a name with no matching resource yields Nothing.
        ''' </summary>
        Private Shared Function GetEmbeddedResource(resourceName As String) As String
            Dim sqlResult As String = Nothing
            Using stream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
                If stream IsNot Nothing Then
                    Using reader As TextReader = New StreamReader(stream, Encoding.GetEncoding(1251))
                        sqlResult = reader.ReadToEnd()
                    End Using
                End If
            End Using

            Return sqlResult
        End Function

        ''' <summary>
        ''' Turns a pending cancellation into an exception so DeletePeriod stops at a stage
        ''' boundary; inside its Try this triggers the rollback and the message reaches the caller.
        ''' </summary>
        Private Shared Sub RequestDeletePeriodCancellation(ByRef worker As BackgroundWorker)
            If worker.CancellationPending Then
                Throw New Exception("Delete period was cancelled by the user!")
            End If
        End Sub
#End Region

#Region "Private methods"
        ''' <summary>
        ''' Compresses the sorted (OperType, Acct) rows into WHERE conditions. There must be at
        ''' least one row, since row 0 seeds the first run. Consecutive numbers become BETWEEN
        ''' ranges and single numbers go into an IN list, and each returned string covers one
        ''' OperType with at most 10 ranges and 10 single numbers.
        ''' </summary>
        Private Shared Function GetGroupedTableAccounts(ByRef tableAllAccounts As DataTable) As List(Of String)

            Dim listAllAccounts As New List(Of String)()

            Dim formatConditionTriggered As String = "(OperType = {0} AND ({1}))"
            Dim formatTriplet As String = "(Acct BETWEEN {0} AND {1})"
            Dim formatParamsNotConsecutive As String = "(Acct IN ({0}))"

            Dim oldOperType As Integer
            Dim firstValue As Integer
            Dim lastValue As Integer
            Dim currentValue As Integer
            Dim currentOperType As Integer

            Dim listTriplets As New List(Of Triple)

            oldOperType = CType(tableAllAccounts.Rows(0)("OperType"), Integer)
            firstValue = CType(tableAllAccounts.Rows(0)("Acct"), Integer)

            ' data iterator 
            For i As Integer = 1 To tableAllAccounts.Rows.Count - 1
                ' First pass builds runs: a run ends when OperType changes or the next Acct skips
                ' a number. Equal Acct values, which the deletePayments query can return more than
                ' once, keep the run going.
                currentOperType = CType(tableAllAccounts.Rows(i)("OperType"), Integer)
                lastValue = CType(tableAllAccounts.Rows(i - 1)("Acct"), Integer)
                currentValue = CType(tableAllAccounts.Rows(i)("Acct"), Integer)

                ' Example: rows (2,5), (2,6), (2,7), (2,9), (3,1) give runs 5-7 and 9-9 for type 2
                ' and 1-1 for type 3.
                If currentOperType <> oldOperType Then ' different group of operations
                    listTriplets.Add(New Triple With {.First = firstValue, .Second = lastValue, .Third = oldOperType})

                    firstValue = currentValue
                    oldOperType = currentOperType
                ElseIf currentValue > (lastValue + 1) Then
                    'number are not following each other
                    listTriplets.Add(New Triple With {.First = firstValue, .Second = lastValue, .Third = currentOperType})
                    firstValue = currentValue
                End If
            Next

            'add the last triplet
            listTriplets.Add(New Triple With {.First = firstValue, .Second = CType(tableAllAccounts.Rows(tableAllAccounts.Rows.Count - 1)("Acct"), Integer), .Third = oldOperType})
            'Format and push the output
            Dim lastCounter As Integer = 10
            Dim listTripletValues As New List(Of Triple)
            Dim listIntValues As New List(Of String)()
            Dim listOfTripletStrings As String = String.Empty
            Dim listOfConsecutiveStrings As String = String.Empty
            oldOperType = listTriplets(0).Third

            Dim currentOT As Integer
            For i As Integer = 0 To listTriplets.Count - 1

                currentOT = listTriplets(i).Third

                ' For the example above this emits '(OperType = 2 AND ((Acct BETWEEN 5 AND 7) OR
                ' (Acct IN (9))))' when type 3 starts, and the tail after the loop emits
                ' '(OperType = 3 AND ((Acct IN (1))))'.
                If listTripletValues.Count = lastCounter OrElse listIntValues.Count = lastCounter OrElse currentOT <> oldOperType Then
                    Dim statement As New List(Of String)
                    For Each item In listTripletValues
                        statement.Add(String.Format(formatTriplet, item.First, item.Second))
                    Next

                    listOfTripletStrings = String.Join(" OR ", statement.ToArray())
                    listOfConsecutiveStrings = String.Empty
                    If listIntValues.Count > 0 Then listOfConsecutiveStrings = String.Format(formatParamsNotConsecutive, String.Join(",", listIntValues.ToArray()))

                    If Not String.IsNullOrEmpty(listOfTripletStrings) And Not String.IsNullOrEmpty(listOfConsecutiveStrings) Then listOfTripletStrings = listOfTripletStrings + " OR "
                    listOfTripletStrings += listOfConsecutiveStrings
                    listAllAccounts.Add(String.Format(formatConditionTriggered, oldOperType, listOfTripletStrings))
                    listTripletValues.Clear()
                    listIntValues.Clear()
                    oldOperType = currentOT

                End If

                ' A run whose First equals Second is a single number and goes into the IN list; a
                ' longer run becomes a BETWEEN range.
                If listTriplets(i).First <> listTriplets(i).Second Then 'it is a triplet or multiplet
                    listTripletValues.Add(listTriplets(i))
                Else
                    listIntValues.Add(listTriplets(i).First.ToString())
                End If
            Next

            ' Whatever is still collected after the loop forms the final clause, so the result
            ' always has at least one entry.
            Dim statement2 As New List(Of String)
            For Each item In listTripletValues
                statement2.Add(String.Format(formatTriplet, item.First, item.Second))
            Next

            listOfTripletStrings = String.Join(" OR ", statement2.ToArray())
            listOfConsecutiveStrings = String.Empty
            If listIntValues.Count > 0 Then listOfConsecutiveStrings = String.Format(formatParamsNotConsecutive, String.Join(",", listIntValues.ToArray()))

            If Not String.IsNullOrEmpty(listOfTripletStrings) And Not String.IsNullOrEmpty(listOfConsecutiveStrings) Then listOfTripletStrings = listOfTripletStrings + " OR "
            listOfTripletStrings += listOfConsecutiveStrings

            listAllAccounts.Add(String.Format(formatConditionTriggered, oldOperType, listOfTripletStrings))
            Return listAllAccounts
        End Function

        '''<summary>
        '''Building up record: number of operation type and acct and increase it with the next available account wich is not exist in operations table.
        '''</summary>
        '''<returns>prefered next acct for document</returns>
        Private Shared Function GetNextRevisionDocNo(ByVal db As Database, ByVal cfg As Configuration, ByVal objectID As Integer) As Integer
            ' Reserves a revision number by inserting 'Rev' plus the candidate into nextacct; a
            ' failed insert, such as an entry that already exists, makes it fetch a new candidate
            ' and retry.
            Dim cmdText As String
            Dim getRevNumberText As String

            ' 0 from GetNextAcctA means the lookup failed and is passed straight back.
            Dim revAcct = GetNextAcctA(db, cfg, objectID)
            If revAcct = 0 Then
                Return 0
            End If
            ' Create a prefix for Revision documents
            Dim prefix As String = "Rev"
            cmdText = "INSERT INTO nextacct (NextAcct) VALUES ('" & prefix & revAcct & "')"
            getRevNumberText = "SELECT COUNT(Acct) FROM operations WHERE " _
                   & "Acct = " & revAcct & " AND OperType IN (" & GetOperTypesInRegulation18(TOperType.Revision) & ")"

            ' Retries run for up to 150 seconds. After 120 seconds a candidate is accepted without
            ' a reservation if no revision operation uses that Acct yet; if time runs out without
            ' a successful insert the result is 0.
            Dim timerFinishWork = DateTime.Now.AddSeconds(150)
            Dim timerCheckSuccess = DateTime.Now.AddSeconds(120)
            Dim continueWork As Boolean = True
            While timerFinishWork > DateTime.Now And continueWork
                Try
                    db.ExecuteNonQuery(cmdText)
                    continueWork = False
                Catch ex As Exception
                    If DateTime.Now > timerCheckSuccess AndAlso CType(db.ExecuteScalar(getRevNumberText), Integer) = 0 Then
                        Return revAcct
                    End If
                    revAcct = GetNextAcctA(db, cfg, objectID)
                    cmdText = "INSERT INTO nextacct (NextAcct) VALUES ('" & prefix & revAcct & "')"
                End Try
            End While

            If continueWork = False Then Return revAcct

            Return 0
        End Function

        ''' <summary>
        ''' The next revision number is the highest revision Acct plus 1, per location when
        ''' DocsByObjects is set. With no revision rows MAX gives NULL and the conversion to Integer
        ''' throws InvalidCastException, which yields 1; any other error yields 0.
        ''' </summary>
        Private Shared Function GetNextAcctA(db As Database, cfg As Configuration, objectID As Integer) As Integer
            Dim sqlstring As String

            sqlstring = "SELECT MAX(Acct) + 1 FROM operations WHERE OperType IN (" & GetOperTypesInRegulation18(TOperType.Revision) & ")"
            If cfg.DocsByObjects = True Then sqlstring = sqlstring & " AND ObjectID = " & objectID
            Dim acct As Integer
            Try
                acct = db.ExecuteScalar(sqlstring)
            Catch exSqlDbType As InvalidCastException
                acct = 1
            Catch ex As Exception
                Return 0
            End Try

            Return acct
        End Function

        ''' <summary>
        ''' Maps an operation type to the text prefix of its nextacct entry. Types without an
        ''' explicit case use the capital letters of their enum name, so a name like AbcDef gives
        ''' 'AD'; a name with no capitals is used whole and the empty prefix is logged.
        ''' </summary>
        Private Shared Function GetPrefix(ByVal operType As TOperType) As String
            Dim prefix As String = String.Empty
            Select Case operType
                Case TOperType.Sale, TOperType.ConsignationAccounting
                    prefix = "S"
                Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                    prefix = "D"
                Case TOperType.Waste
                    prefix = "WA"
                Case TOperType.WriteOut
                    prefix = "WO"
                Case TOperType.Revision
                    prefix = "Rev"
                Case TOperType.Production
                    prefix = "PI"
                Case TOperType.ProductionOut
                    prefix = "PO"
                Case TOperType.ComplexProduction
                    prefix = "PCI"
                Case TOperType.Transfer, TOperType.TransferOut
                    prefix = "T"
                Case TOperType.ConsignationGiving
                    prefix = "CG"
                Case TOperType.ConsignationReturn
                    prefix = "CR"
                Case TOperType.ConsignationTransform
                    prefix = "CT"
                Case TOperType.Request
                    prefix = "R"
                Case TOperType.Offer
                    prefix = "OF"
                Case TOperType.ProformaInvoice
                    prefix = "P"
                Case TOperType.None
                    prefix = "N"
                Case TOperType.Order
                    prefix = "OR"
                Case TOperType.WarrantyCard, TOperType.WarrantyCard
                    prefix = "G"
                Case TOperType.DebitNote
                    prefix = "DN"
                Case TOperType.CreditNote
                    prefix = "CN"
                Case TOperType.Refund
                    prefix = "Rf"
                Case TOperType.ReceivedCreditNote
                    prefix = "SCN"
                Case TOperType.ReceivedDebitNote
                    prefix = "SDN"
                Case TOperType.Invoice
                    prefix = "INV"
                Case TOperType.InputControl
                    prefix = "IC"
                Case TOperType.ReceiveConsignationGiving
                    prefix = "CGS"
                Case TOperType.ReceiveConsignationReturn
                    prefix = "CRS"
                Case TOperType.AdvancePayment
                    prefix = "AP"
                Case Else
                    ' Taking the title as prefix; 
                    ' only large letters
                    Dim operTypeString As String = operType.ToString()
                    For Each ch As Char In operTypeString
                        If Char.IsUpper(ch) Then
                            prefix &= ch.ToString
                        End If
                    Next
                    If prefix.Length = 0 Then
                        prefix = operType.ToString
                        WriteError(New Exception("NextAcct Prefix is empty:" & prefix), "Operations_DBL.GetPrefix")
                    End If
            End Select
            Return prefix
        End Function

        Private Shared Sub MergeProductionDocuments(ByVal db As Database)

        End Sub

#Region "Worker function for retrieve information"

        ''' <summary>
        ''' A sale counts as paid when its rounded SUM(Qtty*Mode) over Sale and
        ''' ConsignationAccounting payments is 0, e.g. a debt of 50 with Mode -1 against payments of
        ''' 30 and 20 with Mode 1. The result is cached in the dictionary the caller passes in.
        ''' </summary>
        Private Shared Function IsDocumentPaid(ByRef db As Database, ByRef docPaymentStatus As Dictionary(Of Integer, Boolean), docNo As Integer) As Boolean
            If docPaymentStatus.ContainsKey(docNo) Then
                Return docPaymentStatus(docNo)
            End If

            Dim sqlString As String = _
                "SELECT ROUND(SUM(Qtty * Mode), 2) FROM payments WHERE OperType IN (?, ?) AND Acct = ? GROUP BY OperType, Acct"
            Dim returnValue = CDbl(db.ExecuteScalar(sqlString, New Object() {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), docNo})) = 0

            docPaymentStatus.Add(docNo, returnValue)
            Return returnValue
        End Function

        ''' <summary>
        ''' Invoiced means ExecuteScalar found a documents row for this Acct with a Sale or
        ''' ConsignationAccounting type; the result is cached per document like the payment status.
        ''' </summary>
        Private Shared Function IsSaleInvoiced(ByRef db As Database, ByRef docInvoiceStatus As Dictionary(Of Integer, Boolean), docNo As Integer) As Boolean
            If docInvoiceStatus.ContainsKey(docNo) Then
                Return docInvoiceStatus(docNo)
            End If

            Dim sqlString As String = _
                "SELECT InvoiceNumber FROM documents WHERE Acct = ? AND OperType IN (?, ?)"
            Dim returnValue = db.ExecuteScalar(sqlString, New Object() {docNo, CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting)}) IsNot Nothing

            docInvoiceStatus.Add(docNo, returnValue)
            Return returnValue
        End Function

        ''' <summary>
        ''' Used with Array.ConvertAll to turn ID lists into strings for the IN clauses.
        ''' </summary>
        Private Shared Function ConvertIntToString(ByVal intParameter As Integer) As String
            Return intParameter.ToString()
        End Function
#End Region

#End Region
        ''' <summary>
        ''' One merge group: Key is its grouping string, SaleItemsList has one merged line per item,
        ''' IDsToDelete the source operation IDs, DocNumbersToDelete the source documents without
        ''' repeats, MaxDocNumber the document the result is written under and Note the joined
        ''' notes.
        ''' </summary>
        Public Class MergeSalesHelper
            Public Sub New()
            End Sub

            Public Property Key As String

            Private listSaleItems As List(Of MergeSalesItem)
            ''' <summary>
            ''' The list properties create their list on first read, so callers can Add without
            ''' checking for Nothing; there is no setter.
            ''' </summary>
            Public ReadOnly Property SaleItemsList As List(Of MergeSalesItem)
                Get
                    If listSaleItems Is Nothing Then
                        listSaleItems = New List(Of MergeSalesItem)()
                    End If
                    Return listSaleItems
                End Get
            End Property

            Private m_idsToDelete As List(Of Integer)
            Public ReadOnly Property IDsToDelete As List(Of Integer)
                Get
                    If m_idsToDelete Is Nothing Then m_idsToDelete = New List(Of Integer)()
                    Return m_idsToDelete
                End Get
            End Property

            Public Property MaxDocNumber As Integer

            Private m_docNumbersToDelete As List(Of Integer)
            Public ReadOnly Property DocNumbersToDelete As List(Of Integer)
                Get
                    If m_docNumbersToDelete Is Nothing Then m_docNumbersToDelete = New List(Of Integer)()
                    Return m_docNumbersToDelete
                End Get
            End Property

            Public Property Note As String
        End Class

        ''' <summary>
        ''' One sale line as read from operations; Quantity is the only value changed after
        ''' creation, when lines of the same item are merged.
        ''' </summary>
        Public Class MergeSalesItem
            Public Sub New()

            End Sub

            Public Property [Date] As Date

            Public Property LocationID As Integer

            Public Property CustomerID As Integer

            Public Property ItemID As Integer

            Public Property Quantity As Double

            Public Property PriceIn As Double

            Public Property PriceOut As Double

            Public Property VATIn As Double

            Public Property VATOut As Double

            Public Property Discount As Double

            Public Property Note As String

            Public Property LotName As String

            Public Property LotID As Integer
        End Class


#Region "Advanced Payment Balance Transfer from one period to another"


        ''' <summary>
        ''' Reduces advance payments up to toDate to one balance per partner. Totals are
        ''' SUM(Qtty*Mode) per partner, joined to that partner's highest advance-payment Acct in
        ''' operations. After the old rows are removed or archived, each partner with a positive
        ''' total gets one Mode 1 payment and one operation dated toDate under that Acct; e.g. 300
        ''' with Mode 1 and 120 with Mode -1 give 180.
        ''' </summary>
        Private Shared Sub AdvancedPaymentBalance(db As Database, cfg As Configuration, toDate As Date)

            Dim toDateString As String
            Dim sqlstring As String
            Dim sqlstring2 As String
            Dim query As String

            Dim msgArchivedPayment As String
            toDateString = toDate.ToShortDateString()

            'Find maximum values in payments.AdvancedPayment.
            sqlstring = "SELECT p.PartnerID, SUM(p.Qtty*p.Mode) as Total, o.Acct as Acct FROM payments p LEFT JOIN " &
                        "(SELECT MAX(Acct) AS Acct, PartnerID, OperType FROM operations o2 WHERE o2.PartnerID > 0 AND o2.OperType = ? " &
                        "GROUP BY o2.PartnerID, o2.OperType) as o ON o.PartnerID = p.PartnerID AND o.OperType = p.OperType " &
                        "WHERE p.OperType = ? AND p.Date <= ? GROUP BY p.PartnerID, o.PartnerID, o.Acct"
            ' The first argument feeds the subquery's OperType filter and the second the outer
            ' one, followed by the date.
            Dim dataset = db.ExecuteDataset(sqlstring, {CInt(TOperType.AdvancePayment), CInt(TOperType.AdvancePayment), toDate})

            ' Nothing is removed or inserted when no partner has advance payments up to toDate.
            If dataset.Tables(0).Rows.Count Then
                If cfg.isRegulation18 Then
                    query = "UPDATE payments SET Opertype = (Opertype + 3000), SIGN = 0 WHERE OperType = ? AND [Date] <= ?"
                Else
                    query = "DELETE FROM payments WHERE OperType = ? AND [Date] <= ?"
                End If
                ' Removal covers every advance payment dated up to toDate, including those of
                ' partners whose total is zero or below and is not carried over.
                db.ExecuteNonQuerySpecial(query, {CInt(TOperType.AdvancePayment), toDate})

                If cfg.isRegulation18 Then
                    query = "UPDATE operations SET Opertype = (Opertype + 3000), Sign = 0 WHERE OperType = ? AND [Date] <= ?"
                Else
                    query = "DELETE FROM operations WHERE OperType = ? AND [Date] <= ?"
                End If
                db.ExecuteNonQuerySpecial(query, {CInt(TOperType.AdvancePayment), toDate})

                'Delete all sold items in period and insert a single item (payment) which will contain the total sold
                'quantity in the first column (in the beggining of the period).
                sqlstring = "INSERT INTO payments (OperType, Acct, PartnerID, Qtty, [Mode], [Date], UserID, [Type], TransactionNumber, ObjectID, [Sign], EndDate, UserRealTime) " &
                             "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                sqlstring2 = "INSERT INTO operations (OperType, Acct, PartnerID, OperatorID, GoodID, ObjectID, Qtty, [Sign], PriceIn, PriceOut, " &
                             "VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)" &
                             "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"

                msgArchivedPayment = If(cfg.isRegulation18, Dictionary.GetResource("strArchivePeriodLogMessage"), Dictionary.GetResource("strDeletePeriodLogMessage"))
                For Each row As DataRow In dataset.Tables(0).Rows
                    If CType(row("Total"), Double) > 0 Then
                        db.ExecuteNonQuerySpecial(sqlstring, {CInt(TOperType.AdvancePayment), row("Acct"), row("PartnerID"), row("Total"), 1, toDate, 1, 1, Dictionary.GetResource("strBalanceToDate"), 1, 1, toDate})
                        ' The payment carries the total as Qtty with location 1 and the localized
                        ' balance label as TransactionNumber; the operation holds it as PriceOut
                        ' with Qtty and Sign 0, so it adds nothing to stock sums, on good 1 and
                        ' location 1.
                        db.ExecuteNonQuerySpecial(sqlstring2, {CInt(TOperType.AdvancePayment), row("Acct"), row("PartnerID"), 1, 1, 1, 0, 0, 0, row("Total"), 0, 0, 0, 1, 1, toDate, " ", 1, String.Format(msgArchivedPayment, toDateString), 0, 1})
                    End If
                Next

            End If
        End Sub
#End Region
    End Class

End Namespace
