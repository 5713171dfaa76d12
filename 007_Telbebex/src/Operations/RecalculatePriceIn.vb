' Recalculates the incoming prices of goods from the operations table and writes them back to
' operations, goods and store, with VATIn derived from the new prices. Each public entry point
' first reads the IDs or recipe rows it needs. It then opens one transaction, processes them,
' writes an application log entry and commits, or rolls back and rethrows. For plain items,
' ProcessItems picks a weighted-average or last-price calculation per config.WorkMethod. That
' calculation fills the shared rowsToUpdate list, which UpdateOperationsPriceIn flushes before
' UpdateItemPriceAndVAT writes the item-level price and VAT. Progress goes to a supplied
' BackgroundWorker, or else through the RecalculationProgressChanged event.
Imports System.ComponentModel
Imports System.Text

Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Operations
''' <summary>
''' Per-run state lives in fields (the pending update list, the worker and the document date), so
''' successive calls on one instance share that state.
''' </summary>
Public Class RecalculatePriceIn

#Region "Declarations"

    Private dbApplication As Database
    Private config As Configuration
    ''' <summary>
    ''' Copied from cfg.VATPrice once in the constructor; it selects whether VATIn is extracted from
    ''' a VAT-inclusive PriceIn or added on top of a net PriceIn.
    ''' </summary>
    Private m_VATIncluded As Boolean
    ''' <summary>
    ''' When False, every VAT update in this class sets VATIn to 0 for the item's operations.
    ''' </summary>
    Private m_VATRegistration As Boolean

    ''' <summary>
    ''' One recipe or production output row. DocNo holds the row's Acct. RecalculateRecipes fills
    ''' only GoodID and DocNo, while the production cost methods also fill SrcDocID and Qtty.
    ''' </summary>
    Private Structure RecipeData
        Dim GoodID As Integer
        Dim Qtty As Double
        Dim PriceIn As Double
        Dim DocNo As Long
        Dim SrcDocID As Integer
    End Structure
    ''' <summary>
    ''' Pairs an operation ID with the PriceIn it should receive; UpdateOperationsPriceIn groups
    ''' these by price before writing.
    ''' </summary>
    Private Structure UpdateOperationsHelper
        Dim ID As Integer
        Dim PriceIn As Double
    End Structure

    ''' <summary>
    ''' Raised only when no BackgroundWorker was supplied; otherwise progress goes through
    ''' ReportProgress.
    ''' </summary>
    Public Event RecalculationProgressChanged(ByVal e As ProgressChangedEventArgs)
    ''' <summary>
    ''' Assigned by RecalculateAllItems and RecalculateRecipes and kept afterwards, so it decides
    ''' how ProcessItems reports progress.
    ''' </summary>
    Private bgwCalculate As BackgroundWorker

    ''' <summary>
    ''' Replaced with a new list by GetRecalculatedWeightedAveragePriceToDate, and by GetLastPrice
    ''' when an entry is found; it is read by UpdateOperationsPriceIn right after the price
    ''' calculation for the same item.
    ''' </summary>
    Private rowsToUpdate As List(Of UpdateOperationsHelper)
    ''' <summary>
    ''' Set by RecalculateDocument while it still holds the default Date and passed as the lower
    ''' bound to AddOperationRowForUpdate; at the default value no lower bound applies.
    ''' </summary>
    Private docDate As Date

#End Region

    ''' <summary>
    ''' The VAT flags are Boolean copies taken here, so later changes to cfg.VATPrice or
    ''' cfg.VATRegistration do not reach this instance.
    ''' </summary>
    Sub New(ByVal dbApp As Database, ByVal cfg As Configuration)
        dbApplication = dbApp
        config = cfg
        m_VATIncluded = cfg.VATPrice
        m_VATRegistration = cfg.VATRegistration
    End Sub

#Region "Public methods"

    ''' <summary>
    ''' Without a worker, ProcessItems reports progress through the RecalculationProgressChanged
    ''' event.
    ''' </summary>
    Public Sub RecalculateAllItems()
        RecalculateAllItems(Nothing)
    End Sub

    ''' <summary>
    ''' The item list is read and the reader closed before the transaction opens. All items are then
    ''' processed inside one transaction, so a failure on any item rolls back the changes made for
    ''' every earlier item.
    ''' </summary>
    Public Sub RecalculateAllItems(ByVal worker As BackgroundWorker)
        Dim dbReader As IDataReader = Nothing
        Dim itemList As New List(Of Integer)
        Dim cmd As String
        'get items list
        cmd = "SELECT GoodID FROM operations GROUP BY GoodID"
        dbReader = dbApplication.ExecuteReader(cmd)
        Try
            While dbReader.Read
                If Not dbReader.IsDBNull(0) Then
                    itemList.Add(dbReader.GetInt32(0))
                End If
            End While
        Catch ex As Exception
            Throw ex
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try

        bgwCalculate = worker
        Try
            dbApplication.BeginTransaction()
            ' Passing False keeps Product operations in the weighted-average query.
            ProcessItems(itemList, False)
            dbApplication.ApplicationLog(Dictionary.GetResource("strRecalculatePriceIn"), config.ActiveUserID)
            dbApplication.CommitTransaction()
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates only the goods that appear on the document identified by operType and Acct =
    ''' docNumber. The document's date goes into docDate, so later operations are rewritten and
    ''' earlier ones keep their prices.
    ''' </summary>
    Public Sub RecalculateDocument(ByVal operType As TOperType, ByVal docNumber As Integer, Optional ByVal excludeOperType33 As Boolean = False)
        Dim dbReader As IDataReader = Nothing
        Dim itemList As New List(Of Integer)
        Dim cmd As String
        'get items list
        cmd = "SELECT GoodID, [Date] FROM operations WHERE OperType = ? AND Acct = ? GROUP BY GoodID, [Date]"
        Dim params() As Object = {operType, docNumber}
        Try
            dbReader = dbApplication.ExecuteReader(cmd, params)
            While dbReader.Read
                itemList.Add(dbReader.GetInt32(0))
                ' Only the first row read sets docDate; later rows with another date do not change
                ' it.
                If docDate = Nothing Then
                    docDate = dbReader.GetDateTime(1)
                End If
            End While
        Catch ex As Exception
            Throw ex
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try
        Try
            dbApplication.BeginTransaction()
            ProcessItems(itemList, excludeOperType33)
            ' The selected column name comes from config.CultureAbbreviation(False), which picks
            ' the language column of the operation type's name.
            cmd = "SELECT " & config.CultureAbbreviation(False) & " FROM operationtype WHERE ID = ?"
            Dim operationName As String = dbApplication.ExecuteScalar(cmd, {operType})
            ' The document number is zero-padded to ten digits, so 42 is logged as "0000000042".
            dbApplication.ApplicationLog(Dictionary.GetResource("mnuEditAdminRecalculatePriceIn.Text") & " - " & _
                                         operationName & " No." & Format(docNumber, "0000000000"), config.ActiveUserID)
            dbApplication.CommitTransaction()
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' For each item, the price routine runs first and fills rowsToUpdate. The queued operation
    ''' prices are written next, and then VAT and the item price. This order matters because the VAT
    ''' UPDATE computes VATIn from the PriceIn column, so operation prices must already be final.
    ''' Progress is reported before count is incremented: with four items the reports are 0, 25, 50
    ''' and 75.
    ''' </summary>
    Private Sub ProcessItems(ByVal itemsList As List(Of Integer), Optional ByVal excludeOperType33 As Boolean = False)
        Dim e As New ProgressChangedEventArgs
        Dim count As Integer
        e = New ProgressChangedEventArgs
        For Each itemID As Integer In itemsList
            Dim avgPriceIn As Double
            Select Case config.WorkMethod
                Case Setup.Configuration.TWorkMethod.Weighted
                    avgPriceIn = GetRecalculatedWeightedAveragePriceToDate(itemID, excludeOperType33)
                Case Setup.Configuration.TWorkMethod.Last
                    avgPriceIn = GetLastPrice(itemID)
            End Select
            'update operations and VAT
            UpdateOperationsPriceIn()
            UpdateItemPriceAndVAT(itemID, avgPriceIn)
            If bgwCalculate Is Nothing Then
                ' "/" on Integers yields a Double in Visual Basic, so 1 of 3 gives 33.33, which
                ' CInt turns into 33.
                e.ProgressPercentage = CInt(count / itemsList.Count * 100)
                RaiseEvent RecalculationProgressChanged(e)
            Else
                bgwCalculate.ReportProgress(CInt(count / itemsList.Count * 100))
            End If
            count += 1
        Next
    End Sub

    ''' <summary>
    ''' Queues an operation for a PriceIn rewrite only when it is dated on or after the operations
    ''' lock date. When fromDate is given, it must also be on or after that date. Operations in a
    ''' locked period are never queued, whatever price the calculation assigns them.
    ''' </summary>
    Private Sub AddOperationRowForUpdate(ByVal operationID As Integer, ByVal operationDate As Date, ByVal priceIn As Double, Optional ByVal fromDate As Date = Nothing)
        If operationDate >= config.GetOperationsLockDate() Then
            ' fromDate equal to Nothing is the default Date and means no lower bound.
            If fromDate = Nothing OrElse operationDate >= fromDate Then
                rowsToUpdate.Add(New UpdateOperationsHelper() With {.ID = operationID, .PriceIn = priceIn})
            End If
        End If
    End Sub

    ''' <summary>
    ''' calculate weighted average price in to
    ''' </summary>
    Public Function GetRecalculatedWeightedAveragePriceToDate(ByVal itemID As Integer, Optional ByVal excludeOperType33 As Boolean = False) As Double
        ' Nothing passed as the nullable date has no value, so no date limit is added to the
        ' query.
        Return GetRecalculatedWeightedAveragePriceToDate(itemID, Nothing, excludeOperType33)
    End Function

    ''' <summary>
    ''' calculate weighted average price in to
    ''' </summary>
    Public Function GetRecalculatedWeightedAveragePriceToDate(ByVal itemID As Integer, ByVal toDate As Date?, Optional ByVal excludeOperType33 As Boolean = False) As Double
        ' Replays the item's operations in date order to keep a running stock (totalQty) and
        ' running average (assignedValue). Receipts update the average; other rows are queued in
        ' rowsToUpdate to be rewritten at the average current at their position. The function
        ' returns the average after the last row, or 0 when no rows qualify.
        Dim params As New ArrayList
        Dim cmd As String
        cmd = "SELECT ID, OperType, Sign, Qtty, PriceIn, [Date], SrcDocID FROM operations " & _
              "WHERE PartnerID <> 0 AND GoodID = ? AND OperType NOT IN (?, ?, ?, ?)"
        params.Add(itemID)
        params.Add(TOperType.RecipeIn)
        params.Add(TOperType.RecipeOut)
        params.Add(TOperType.Calculation)
        params.Add(TOperType.Assembling)
        If excludeOperType33 Then
            ' The command ends in "?)" here. Dropping the last character and appending ", ?)" adds
            ' a fifth placeholder, matching Product being added to params after the other four
            ' types.
            cmd = cmd.Substring(0, cmd.Length - 1) & ", ?)"
            params.Add(TOperType.Product)
        End If
        ' Appended after the IN list so the Substring step above still finds the closing
        ' parenthesis at the end of the string.
        cmd = cmd & " AND OperType < 1000"
        If toDate.HasValue Then
            cmd = cmd & " AND [Date] <= ?"
            params.Add(toDate.Value)
        End If
        Dim dt As DataTable = dbApplication.ExecuteDataset(cmd, params.ToArray).Tables(0)
        ' The sort rank column exists only in memory. Rows whose OperType is not a defined
        ' TOperType get no rank and are skipped in the replay loop.
        dt.Columns.Add(New DataColumn("SortColumn", GetType(Integer)))
        Dim operType As Integer
        Dim assignedValue As Double
        Dim srcDocID As Integer, lastSrcDocID As Integer
        rowsToUpdate = New List(Of UpdateOperationsHelper)
        For Each item As DataRow In dt.Rows
            If Integer.TryParse(item("OperType").ToString, operType) AndAlso _
                [Enum].IsDefined(GetType(TOperType), operType) Then
                ' Ranks order rows within one date: invoices first, then deliveries, production
                ' inputs and outputs, debit notes and credit notes, with everything else last. For
                ' example, a delivery and a sale on the same date are replayed delivery first, so
                ' the sale is priced at the average that already includes the delivery.
                Select Case operType
                    Case TOperType.Invoice2
                        item("SortColumn") = -40
                    Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                        item("SortColumn") = -30
                    Case TOperType.ComplexProduction
                        item("SortColumn") = -27
                    Case TOperType.ComplexProductionOut
                        item("SortColumn") = -26
                    Case TOperType.Production
                        item("SortColumn") = -25
                    Case TOperType.ProductionOut
                        item("SortColumn") = -24
                    Case TOperType.ReceivedDebitNote
                        item("SortColumn") = -20
                    Case TOperType.ReceivedCreditNote
                        item("SortColumn") = -10
                    Case Else
                        item("SortColumn") = 5
                End Select
            End If
        Next
        Dim dv As New DataView(dt)
        ' Rows sort by date first; the rank only breaks ties between rows on the same date.
        dv.Sort = "[Date], SortColumn"
        ' totalQty is the running stock; PriceIn is a scratch value copied into assignedValue,
        ' which holds the current average between rows.
        Dim totalQty As Double = 0.0
        Dim PriceIn As Double = 0.0
        For Each rec As DataRowView In dv
            If Integer.TryParse(rec("OperType").ToString, operType) AndAlso _
                [Enum].IsDefined(GetType(TOperType), operType) Then
                Dim operationID As Integer = CInt(rec("ID"))
                Dim o As TOperType = CType(operType, TOperType)
                Dim qty As Double = CDbl(rec("Qtty"))
                Dim pIn As Double = CDbl(rec("PriceIn"))
                Dim opDate As Date = CDate(rec("Date"))
                Dim sign As Integer = CInt(rec("Sign"))
                Select Case o
                    Case TOperType.Delivery, TOperType.ProductionOut, TOperType.ComplexProductionOut, TOperType.ReceiveConsignationAccounting
                        If qty > 0 Then
                            ' Example: a stock of 10 at 5.00 plus a delivery of 30 at 7.00 gives
                            ' (50 + 210) / 40 = 6.50. When the stock is 0.01 or less, or the new
                            ' stock is 0.1 or less, the delivery's own price replaces the average;
                            ' for instance, a stock of -2 plus 5 at 8.00 gives 8.00.
                            If MIRound(totalQty, 3) > 0.01 AndAlso MIRound(Math.Abs(totalQty + qty), 3) > 0.1 Then
                                PriceIn = (totalQty * assignedValue + qty * pIn) / (totalQty + qty)
                            Else
                                PriceIn = pIn
                            End If
                            assignedValue = PriceIn
                        End If
                        ' Non-positive delivery quantities leave the average unchanged but still
                        ' change the stock.
                        totalQty += qty
                    Case TOperType.ReceivedDebitNote
                        ' A debit note with Sign 0 adds value without adding quantity. Example: a
                        ' stock of 40 at 6.50 with a debit note of qty 40 at 0.25 gives (260 + 10)
                        ' / 40 = 6.75, and the stock stays at 40.
                        Dim zeroSign As Boolean = CInt(rec("Sign")) = 0
                        Dim qtyDividedBy As Double = qty
                        If zeroSign Then
                            qtyDividedBy = 0
                        End If
                        If qty > 0 Then
                            If MIRound(totalQty, 3) > 0.01 AndAlso MIRound(Math.Abs(totalQty + qty), 3) > 0.1 Then
                                If zeroSign Then
                                    PriceIn = (totalQty * assignedValue + qty * pIn) / totalQty
                                Else
                                    PriceIn = (totalQty * assignedValue + qty * pIn) / (totalQty + qtyDividedBy)
                                End If

                            Else
                                PriceIn = pIn
                            End If
                            assignedValue = PriceIn
                        End If
                        If Not zeroSign Then
                            totalQty += qty
                        End If
                    Case TOperType.ReceivedCreditNote
                        ' A credit note removes value. With Sign 0, a stock of 40 at 6.75 and a
                        ' note of qty 40 at 0.25 gives (270 - 10) / 40 = 6.50 and leaves the stock
                        ' unchanged. With another sign, the quantity also leaves the stock and the
                        ' divisor.
                        Dim zeroSign As Boolean = CInt(rec("Sign")) = 0
                        If qty > 0 Then
                            If MIRound(totalQty, 3) > 0.01 Then
                                If MIRound(Math.Abs(totalQty - qty), 3) > 0.1 Then
                                    If zeroSign Then
                                        PriceIn = (totalQty * assignedValue - qty * pIn) / totalQty
                                    Else
                                        PriceIn = (totalQty * assignedValue - qty * pIn) / (totalQty - qty)
                                    End If

                                Else
                                    ' When the note's quantity matches the stock to within 0.1,
                                    ' the per-unit credit is subtracted directly: 6.75 - 0.25 =
                                    ' 6.50.
                                    PriceIn = assignedValue - pIn
                                End If
                            End If
                            assignedValue = PriceIn
                        End If
                        If Not zeroSign Then
                            totalQty -= qty
                        End If
                    Case TOperType.Production
                        Dim zeroSign As Boolean = CInt(rec("Sign")) = 0
                        ' Production rows with Sign 0 leave both the price and the stock
                        ' unchanged; its materials (Sign -1) leave at the average, as every other row.
                        If sign < 0 Then
                            AddOperationRowForUpdate(operationID, opDate, assignedValue, docDate)
                            totalQty += qty * sign
                        ElseIf Not zeroSign Then
                            ' A positive-sign production output is averaged in exactly as a
                            ' delivery is.
                            If MIRound(totalQty, 3) > 0.01 AndAlso MIRound(Math.Abs(totalQty + qty), 3) > 0.1 Then
                                If zeroSign Then
                                    PriceIn = (totalQty * assignedValue + qty * pIn) / totalQty
                                Else
                                    PriceIn = (totalQty * assignedValue + qty * pIn) / (totalQty + qty)
                                End If
                            Else
                                PriceIn = pIn
                            End If
                            assignedValue = PriceIn
                            totalQty += qty
                        End If
                    Case TOperType.Invoice2
                        ' srcDocID changes only on Invoice2 rows, but lastSrcDocID is copied after
                        ' every row. The comparison with lastSrcDocID therefore sees the SrcDocID
                        ' of the previous invoice, even with other rows in between.
                        srcDocID = CInt(rec("SrcDocID"))
                        ' An invoice with SrcDocID 0, or one with SrcDocID 2 following one with 1,
                        ' sets the average from its own price. Any other invoice is rewritten at
                        ' the current average. Its quantity is added to stock without applying
                        ' Sign.
                        If (lastSrcDocID = 1 AndAlso srcDocID = 2) OrElse srcDocID = 0 Then
                            assignedValue = pIn
                        Else
                            AddOperationRowForUpdate(operationID, opDate, assignedValue, docDate)
                        End If
                        totalQty += qty
                    Case TOperType.Deassembling
                        ' A deassembling row seeds the average when none exists yet; otherwise it
                        ' is rewritten at the current average. It never changes the stock.
                        If assignedValue = 0 Then
                            assignedValue = pIn
                        Else
                            AddOperationRowForUpdate(operationID, opDate, assignedValue, docDate)
                        End If
                    Case Else
                        ' Example: a sale of 5 with Sign -1 at an average of 6.50 is queued at
                        ' 6.50, and the stock moves from 40 to 35.
                        AddOperationRowForUpdate(operationID, opDate, assignedValue, docDate)
                        totalQty += qty * sign
                End Select
                lastSrcDocID = srcDocID
            End If
        Next
        Return assignedValue
    End Function

    ''' <summary>
    ''' Groups the queued operations by target price so that each distinct price needs one UPDATE
    ''' ... WHERE ID IN (...) statement. Example: 2,500 IDs at one price run as statements of 1000,
    ''' 1000 and 500 IDs. Keys compare as exact Doubles, so prices differing in any digit form
    ''' separate groups. When rowsToUpdate is Nothing, nothing is written.
    ''' </summary>
    Private Sub UpdateOperationsPriceIn()
        Dim cmd As New StringBuilder
        Dim count As Integer

        Dim operationsByPriceIn As New Dictionary(Of Double, List(Of Integer))
        If rowsToUpdate IsNot Nothing Then
            'aggregate rows with the same price in
            For Each row As UpdateOperationsHelper In rowsToUpdate
                If Not operationsByPriceIn.ContainsKey(row.PriceIn) Then
                    operationsByPriceIn.Add(row.PriceIn, New List(Of Integer))
                End If
                operationsByPriceIn(row.PriceIn).Add(row.ID)
            Next
            'save aggregated rows
            For Each kvp As KeyValuePair(Of Double, List(Of Integer)) In operationsByPriceIn
                cmd.AppendFormat("UPDATE operations SET PriceIn = {0} WHERE ID IN (", kvp.Key)
                count = 0
                For Each operationID As Integer In kvp.Value
                    cmd.AppendFormat("{0}, ", operationID)
                    count += 1
                    'execute after 1000 rows to avoid sql string overflow
                    If count = 1000 Then
                        count = 0
                        ' Drops the trailing ", " left by the last appended ID before closing the
                        ' list.
                        cmd.Length -= 2
                        cmd.Append(")")
                        dbApplication.ExecuteNonQuerySpecial(cmd.ToString)
                        'reuse string builder
                        cmd.Length = 0
                        cmd.AppendFormat("UPDATE operations SET PriceIn = {0} WHERE ID IN (", kvp.Key)
                    End If
                Next
                ' Runs the remainder batch; when the group size is an exact multiple of 1000 the
                ' remainder is empty and is skipped.
                If count > 0 Then
                    cmd.Length -= 2
                    cmd.Append(")")
                    dbApplication.ExecuteNonQuerySpecial(cmd.ToString)
                End If
                'reuse string builder
                cmd.Length = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' The rate comes from the item's VAT group as a percentage divided by 100, so 20 becomes 0.2.
    ''' With VAT-inclusive prices, PriceIn 120 gives VATIn 120 - 120/1.2 = 20; with net prices,
    ''' PriceIn 100 gives 100 * 0.2 = 20. Rows whose VATIn is 0 stay 0. The UPDATEs cover all of the
    ''' item's operations, including those in locked periods.
    ''' </summary>
    Private Sub UpdateItemPriceAndVAT(ByVal itemID As Integer, ByVal recalculatedPrice As Double)
        Dim cmd As String
        Dim vatValue As Double
        'get VAT percentage
        cmd = "SELECT VATValue FROM goods, vatgroups WHERE goods.ID = ? AND goods.TaxGroup = vatgroups.ID"
        vatValue = CDbl(dbApplication.ExecuteScalar(cmd, {itemID})) / 100
        If m_VATRegistration Then
            If m_VATIncluded Then
                cmd = "UPDATE operations SET VATIn = CASE VATIn WHEN 0 THEN 0 ELSE PriceIn - (PriceIn / (1 + " & vatValue & ")) END WHERE GoodID = " & itemID
            Else
                cmd = "UPDATE operations SET VATIn = CASE VATIn WHEN 0 THEN 0 ELSE PriceIn * " & vatValue & " END WHERE GoodID = " & itemID
            End If
        Else
            cmd = "UPDATE operations SET VATIn = 0 WHERE GoodID = " & itemID
        End If
        dbApplication.ExecuteNonQuery(cmd)
        ' Sets both the item's master price and every store row of the item to the recalculated
        ' value.
        cmd = "UPDATE goods SET PriceIn = " & recalculatedPrice & " WHERE ID = ?"
        dbApplication.ExecuteNonQuery(cmd, {itemID})
        cmd = "UPDATE store SET Price = " & recalculatedPrice & " WHERE GoodID = ?"
        dbApplication.ExecuteNonQuery(cmd, {itemID})
    End Sub

    ''' <summary>
    ''' Recalculates production ingredients and production price in of production receipt
    ''' </summary>
    ''' <param name="recipe">Recipe data</param>
    Private Sub ProcessRecipe(ByVal recipe As RecipeData)
        ' Each ingredient row of the recipe document takes the current goods.PriceIn of its good,
        ' or 0 when that is NULL. The output price is the sum of quantity times price, not divided
        ' by the output quantity: for example, 2 × 1.50 + 0.5 × 4.00 = 5.00. Recipes run in reader
        ' order, so an ingredient that is itself a recipe product uses whatever price it holds at
        ' that moment.
        Dim cmd As String
        Dim productionPriceIn As Double = 0

        'Recalculate ingredients price in
        cmd = "SELECT ID, GoodID, Qtty, PriceIn FROM operations WHERE OperType = ? AND Acct = ?"
        Dim dt As DataTable = dbApplication.ExecuteDataset(cmd, {TOperType.RecipeIn, recipe.DocNo}).Tables(0)
        For Each item As DataRow In dt.Rows
            Dim itemPriceIn As Double
            Dim itemQty As Double
            cmd = "SELECT g.PriceIn FROM goods g WHERE ID = ?"
            Dim result = dbApplication.ExecuteScalar(cmd, {CInt(item("GoodID"))})
            itemPriceIn = CDbl(IIf(IsDBNull(result), 0, result))
            itemQty = CDbl(IIf(IsDBNull(item("Qtty")), 0, item("Qtty")))
            ' Command returns the process command line; any "roundup" in it, in any letter case,
            ' rounds each ingredient line up to config.DecimalPlacesPrice.
            If Command.ToLowerInvariant().Contains("roundup") Then
                productionPriceIn += MIRoundUp(itemQty * itemPriceIn, config.DecimalPlacesPrice)
            Else
                productionPriceIn += itemQty * itemPriceIn
            End If
            cmd = "UPDATE operations SET PriceIn = " & itemPriceIn & " WHERE ID = ?"
            dbApplication.ExecuteNonQuerySpecial(cmd, {CInt(item("ID"))})
        Next

        'Update production price in of production receipt
        cmd = "SELECT ID FROM operations WHERE OperType = ? AND GoodID = ? AND Acct = ?"
        Dim result2 = dbApplication.ExecuteScalar(cmd, {TOperType.RecipeOut, recipe.GoodID, recipe.DocNo})
        If result2 IsNot Nothing AndAlso result2 IsNot Convert.DBNull Then
            cmd = "UPDATE operations SET PriceIn = " & productionPriceIn & " WHERE ID = ?"
            dbApplication.ExecuteNonQuery(cmd, {CInt(result2)})
        End If
        ' Only goods.PriceIn is updated for the product here; store prices and VAT are left as
        ' they are.
        cmd = "UPDATE goods SET PriceIn = " & productionPriceIn & " WHERE ID = ?"
        dbApplication.ExecuteNonQuery(cmd, {recipe.GoodID})
    End Sub

    ''' <summary>
    ''' For each output row, the cost is the summed Qtty * PriceIn of the Production rows with the
    ''' same Acct and SrcDocID, divided by the output quantity. Example: 10 × 2.00 + 5 × 4.00 = 40,
    ''' and an output of 8 gives 5.00. The result is written to the output operation, its paired
    ''' Production row, VAT, goods and store.
    ''' </summary>
    Private Sub ProcessStandardProductionRecipes(ByVal recipesList As List(Of RecipeData))
        For Each rec As RecipeData In recipesList
            Dim cmd As String
            Dim output As Object
            Dim totalRecipeInputPriceIn As Double, productPriceIn As Double
            Dim w As Double

            'Recalculate ingredients price in
            cmd = "SELECT SUM(Qtty * PriceIn) FROM operations WHERE OperType = ? AND Acct = ? AND SrcDocID = ?"
            output = dbApplication.ExecuteScalar(cmd, {TOperType.Production, rec.DocNo, rec.SrcDocID})
            ' SUM over no rows returns DBNull, which is treated as zero input cost.
            If output Is DBNull.Value Then
                totalRecipeInputPriceIn = 0.0
            Else
                totalRecipeInputPriceIn = CDbl(output)
            End If

            If Command.ToLowerInvariant().Contains("roundup") Then
                productPriceIn = MIRoundUp(totalRecipeInputPriceIn / rec.Qtty, config.DecimalPlacesPrice)
            Else
                productPriceIn = totalRecipeInputPriceIn / rec.Qtty
            End If

            'Update price in of production receipt output
            cmd = "SELECT ID FROM operations WHERE OperType = ? AND GoodID = ? AND Acct = ? AND SrcDocID = ?"
            output = dbApplication.ExecuteScalar(cmd, {TOperType.ProductionOut, rec.GoodID, rec.DocNo, rec.SrcDocID})

            If output IsNot Nothing AndAlso output IsNot Convert.DBNull Then
                cmd = "UPDATE operations SET PriceIn = " & productPriceIn & " WHERE ID = ?"
                dbApplication.ExecuteNonQuery(cmd, {CInt(output)})

                cmd = "UPDATE operations SET PriceIn = " & productPriceIn & " WHERE ID = ? AND OperType = ? AND GoodID = ?"
                ' The paired Production row is expected to have the ID directly after the output
                ' row. The OperType and GoodID filters stop this UPDATE from touching any other
                ' row that happens to have that ID.
                dbApplication.ExecuteNonQuery(cmd, {CInt(output) + 1, TOperType.Production, rec.GoodID})
            End If

            'Get VAT amount per kg/piece

            cmd = "SELECT VATValue FROM goods, vatgroups WHERE goods.ID = ? AND goods.TaxGroup = vatgroups.ID"
            w = CDbl(dbApplication.ExecuteScalar(cmd, {rec.GoodID})) / 100

            If m_VATRegistration Then
                If m_VATIncluded Then
                    cmd = "UPDATE operations SET VATIn = CASE VATIn WHEN 0 THEN 0 ELSE PriceIn - (PriceIn / (1 + " & w & ")) END WHERE GoodID = " & rec.GoodID
                Else
                    cmd = "UPDATE operations SET VATIn = CASE VATIn WHEN 0 THEN 0 ELSE PriceIn * " & w & " END WHERE GoodID = " & rec.GoodID
                End If
            Else
                cmd = "UPDATE operations SET VATIn = 0 WHERE GoodID = " & rec.GoodID
            End If
            dbApplication.ExecuteNonQuery(cmd)

            'Update goods and store
            cmd = "UPDATE goods SET PriceIn = " & productPriceIn & " WHERE ID = ?"
            dbApplication.ExecuteNonQuery(cmd, {rec.GoodID})

            cmd = "UPDATE store SET Price = " & productPriceIn & " WHERE GoodID = ?"
            dbApplication.ExecuteNonQuery(cmd, {rec.GoodID})
        Next
    End Sub

    ''' <summary>
    ''' Splits the total input cost of each complex production document across its output rows. A
    ''' single output gets total cost divided by its quantity. With several outputs, each row's unit
    ''' price is its reference price's share of the total output value, times the input cost.
    ''' Example: input 100, outputs A of qty 2 at 30 and B of qty 1 at 40, total 100, give unit
    ''' prices 30 and 40.
    ''' </summary>
    Private Sub ProcessComplexProductionRecipes(ByVal recipesList As List(Of RecipeData))
        Dim cmd As String
        Dim totalRecipeInputPriceIn As Double, totalOutputPriceOut As Double
        Dim recipeOutputCount As Integer

        Dim w As Double
        Dim operationList As New List(Of UpdateOperationsHelper)
        For Each rec As RecipeData In recipesList
            cmd = "SELECT SUM(Qtty * PriceIn) FROM operations WHERE OperType = ? AND Acct = ? AND SrcDocID = ?"
            Dim input As Object = dbApplication.ExecuteScalar(cmd, {TOperType.ComplexProduction, rec.DocNo, rec.SrcDocID})
            totalRecipeInputPriceIn = CDbl(IIf(IsDBNull(input), 0, input))

            ' The total output value uses each operation's PriceOut, falling back to PriceIn when
            ' that is 0; the per-row share below uses the good's PriceOut2 with the same fallback.
            cmd = "SELECT SUM(Qtty * CASE PriceOut WHEN 0 THEN PriceIn ELSE PriceOut END) FROM operations WHERE OperType = ? AND Acct = ? AND SrcDocID = ?"
            totalOutputPriceOut = dbApplication.ExecuteScalar(cmd, {TOperType.ComplexProductionOut, rec.DocNo, rec.SrcDocID})
            recipeOutputCount = dbApplication.ExecuteScalar("SELECT COUNT(1) FROM operations WHERE OperType = ? AND Acct = ? AND SrcDocID = ?", {TOperType.ComplexProductionOut, rec.DocNo, rec.SrcDocID})
            cmd = "SELECT o.ID, o.Qtty, o.GoodID, CASE g.PriceOut2 WHEN 0 THEN g.PriceIn ELSE g.PriceOut2 END AS PriceOut FROM operations o, goods g WHERE o.GoodID = g.ID AND o.OperType = ? AND o.Acct = ? AND o.SrcDocID = ?"
            Dim r As IDataReader = dbApplication.ExecuteReader(cmd, {TOperType.ComplexProductionOut, rec.DocNo, rec.SrcDocID})
            Dim priceOut As Double
            Dim qty As Double
            Dim newPrice As Double
            Dim goodPrice As Double
            While r.Read
                priceOut = CDbl(r("PriceOut"))
                qty = CDbl(r("Qtty"))
                If qty > 0 Then
                    If recipeOutputCount = 1 Then
                        If Command.ToLowerInvariant().Contains("roundup") Then
                            ' Under "roundup" this path rounds with MIRound, not with MIRoundUp as
                            ' the standard production path does.
                            newPrice = MIRound(totalRecipeInputPriceIn / qty, config.DecimalPlacesPrice)
                        Else
                            newPrice = totalRecipeInputPriceIn / qty
                        End If
                    Else
                        If totalOutputPriceOut <> 0 Then
                            If Command.ToLowerInvariant().Contains("roundup") Then
                                newPrice = MIRound(priceOut / totalOutputPriceOut * totalRecipeInputPriceIn, config.DecimalPlacesPrice)
                            Else
                                newPrice = priceOut / totalOutputPriceOut * totalRecipeInputPriceIn
                            End If
                        Else
                            newPrice = 0.0
                        End If
                    End If
                End If
                operationList.Add(New UpdateOperationsHelper() With {.PriceIn = newPrice, .ID = CInt(r("ID"))})
                ' The output row for the recipe's own good supplies the price written to goods and
                ' store below.
                If CInt(r("GoodID")) = rec.GoodID Then goodPrice = newPrice
            End While
            r.Close()

            ' update output
            For Each op As UpdateOperationsHelper In operationList
                cmd = "UPDATE operations SET PriceIn = " & op.PriceIn & " WHERE ID = ?"
                dbApplication.ExecuteNonQuerySpecial(cmd, {op.ID})
            Next

            'Get VAT amount per kg/piece
            cmd = "SELECT VATValue FROM goods, vatgroups WHERE goods.ID = ? AND goods.TaxGroup = vatgroups.ID"
            w = CDbl(dbApplication.ExecuteScalar(cmd, {rec.GoodID})) / 100

            If m_VATRegistration Then
                If m_VATIncluded Then
                    cmd = "UPDATE operations SET VATIn = CASE VATIn WHEN 0 THEN 0 ELSE PriceIn - (PriceIn / (1 + " & w & ")) END WHERE GoodID = " & rec.GoodID
                Else
                    cmd = "UPDATE operations SET VATIn = CASE VATIn WHEN 0 THEN 0 ELSE PriceIn * " & w & " END WHERE GoodID = " & rec.GoodID
                End If
            Else
                cmd = "UPDATE operations SET VATIn = 0 WHERE GoodID = " & rec.GoodID
            End If
            dbApplication.ExecuteNonQuery(cmd)

            'Update goods and store
            cmd = "UPDATE goods SET PriceIn = " & goodPrice & " WHERE ID = ?"
            dbApplication.ExecuteNonQuery(cmd, {rec.GoodID})

            cmd = "UPDATE store SET Price = " & goodPrice & " WHERE GoodID = ?"
            dbApplication.ExecuteNonQuery(cmd, {rec.GoodID})
        Next
    End Sub
#End Region

#Region "Credit Note"

    ''' <summary>
    ''' Finds the credit note document by its InvoiceNumber, taking the first matching Acct. It then
    ''' adds up, for each good on that note, the value GetAmountDifferenceByItem returns. The bare
    ''' Throw rethrows the original exception, and Finally closes the reader even after the Return.
    ''' </summary>
    Public Function GetCreditNoteAmountDifference(ByVal creditNoteDate As Date, _
                                                  ByVal creditNoteDocNo As String, _
                                                  ByVal invoiceDate As Date, _
                                                  ByVal invoiceDocNo As String) As Double
        Dim dbReader As IDataReader = Nothing
        Dim cmd As String
        Dim amountDiff As Double = 0
        Try
            cmd = "SELECT GoodID FROM operations " & _
                  "WHERE OperType = " & TOperType.ReceivedCreditNote & " AND Acct = (SELECT TOP 1 Acct " & _
                                                               "FROM documents " & _
                                                               "WHERE OperType = " & TOperType.ReceivedCreditNote & " AND InvoiceNumber = ?) "
            dbReader = dbApplication.ExecuteReader(cmd, {creditNoteDocNo})
            While dbReader.Read
                amountDiff += GetAmountDifferenceByItem(dbReader.GetInt32(0), _
                                                        creditNoteDate, _
                                                        creditNoteDocNo, _
                                                        invoiceDate, _
                                                        invoiceDocNo)
            End While
            Return amountDiff
        Catch
            Throw
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Replays the good's operations from invoiceDate to creditNoteDate (BETWEEN includes both
    ''' ends). Credit note rows are dated by their document's ExternalInvoiceDate, or InvoiceDate
    ''' when that is NULL. Starting from the stock held at the credit note, receipts re-average the
    ''' note's price, and the running quantity is returned. The averaged cnPriceIn stays local.
    ''' </summary>
    Private Function GetAmountDifferenceByItem(ByVal goodID As Integer, _
                                               ByVal creditNoteDate As Date, _
                                               ByVal creditNoteDocNo As String, _
                                               ByVal invoiceDate As Date, _
                                               ByVal invoiceDocNo As String) As Double
        Dim cmd As String
        ' SortColumn is selected as a constant 0 so the column exists in the DataTable for the
        ' ranking loop below.
        cmd = "SELECT 0 AS SortColumn, op.ID AS ID, op.OperType AS OperType, op.Sign AS Sign, op.Qtty AS Qtty, op.PriceIn AS PriceIn, CASE op.OperType " & _
              "WHEN " & TOperType.ReceivedCreditNote & " THEN ISNULL(d.ExternalInvoiceDate, d.InvoiceDate) " & _
              "ELSE op.Date END AS [Date] " & _
              "FROM operations op LEFT JOIN documents d ON (op.OperType = d.OperType AND op.Acct = d.Acct) " & _
              "WHERE op.GoodID = ? AND op.[Date] BETWEEN ? AND ? AND op.OperType NOT IN (" & _
              TOperType.RecipeIn & "," & _
              TOperType.RecipeOut & "," & _
              TOperType.Calculation & "," & _
              TOperType.Assembling & "," & _
              TOperType.Complex & "," & _
              TOperType.Product & ") AND op.OperType < 1000"
        Dim dt As DataTable = dbApplication.ExecuteDataset(cmd, {goodID, invoiceDate, creditNoteDate}).Tables(0)
        Dim operType As Integer
        For Each item As DataRow In dt.Rows
            If Integer.TryParse(item("OperType").ToString, operType) AndAlso _
                [Enum].IsDefined(GetType(TOperType), operType) Then
                ' Unlike the weighted-average ranking, credit notes here sort before production
                ' outputs on the same date.
                Select Case operType
                    Case TOperType.Invoice2
                        item("SortColumn") = -30
                    Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                        item("SortColumn") = -20
                    Case TOperType.ReceivedCreditNote
                        item("SortColumn") = -15
                    Case TOperType.ProductionOut
                        item("SortColumn") = -10
                    Case TOperType.ComplexProductionOut
                        item("SortColumn") = -5
                    Case Else
                        item("SortColumn") = 5
                End Select
            End If
        Next
        Dim dv As New DataView(dt)
        dv.Sort = "[Date], SortColumn"

        'get credit note date and PriceIn
        Dim dbReader As IDataReader = Nothing
        Dim cnDate As Date
        Dim cnPriceIn As Double
        Dim cnAcct As Integer
        dbReader = dbApplication.ExecuteReader("SELECT [Date], Acct, PriceIn FROM operations " & _
                                               "WHERE OperType = " & TOperType.ReceivedCreditNote & " AND Acct = (SELECT TOP 1 Acct " & _
                                                                                               "FROM documents " & _
                                                                                               "WHERE OperType = " & TOperType.ReceivedCreditNote & " AND InvoiceNumber = ?)", {creditNoteDocNo})
        Try
            ' When no credit note row is found, cnDate, cnAcct and cnPriceIn keep their defaults,
            ' so the starting quantity is taken as of the default date and Acct 0.
            If dbReader.Read Then
                cnDate = dbReader.GetDateTime(0)
                cnAcct = dbReader.GetInt32(1)
                cnPriceIn = dbReader.GetDouble(2)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try

        Dim creditNoteRemainingQty As Double
        ' The starting stock sums Qtty * Sign across all operation types up to the note's date,
        ' limited by Acct <= cnAcct regardless of document type.
        creditNoteRemainingQty = dbApplication.ExecuteScalar("SELECT SUM(ISNULL(Qtty * Sign, 0)) FROM operations WHERE GoodID = ? AND [Date] <= ? AND Acct <= ?", {goodID, cnDate, cnAcct})
        For Each rec As DataRowView In dv
            If Integer.TryParse(rec("OperType").ToString, operType) AndAlso _
                [Enum].IsDefined(GetType(TOperType), operType) Then
                Dim o As TOperType = CType(operType, TOperType)
                Dim qty As Double = CDbl(rec("Qtty"))
                Dim pIn As Double = CDbl(rec("PriceIn"))
                Dim opSign As Integer = CInt(rec("Sign"))
                Select Case o
                    Case TOperType.ReceivedCreditNote
                        'do nothing
                    Case TOperType.Delivery, TOperType.ProductionOut, TOperType.ComplexProductionOut, TOperType.Production, TOperType.ReceiveConsignationAccounting
                        Dim newPriceIn As Double
                        ' Example: a remaining quantity of 10 at 2.00 plus a delivery of 30 at
                        ' 3.00 gives (20 + 90) / 40 = 2.75. When the remaining quantity is not
                        ' positive, or the new total is 0.1 or less, the price is kept.
                        If MIRound(Math.Abs(creditNoteRemainingQty + qty), 3) > 0.1 And creditNoteRemainingQty > 0 Then
                            newPriceIn = creditNoteRemainingQty * cnPriceIn
                            newPriceIn += qty * pIn
                            newPriceIn /= creditNoteRemainingQty + qty
                        Else
                            newPriceIn = cnPriceIn
                        End If
                        cnPriceIn = newPriceIn
                        creditNoteRemainingQty += qty
                    Case TOperType.Invoice2
                        creditNoteRemainingQty += qty
                    Case Else
                        creditNoteRemainingQty += qty * opSign
                        ' Zeroing PriceIn edits only the in-memory view; the DataTable is not
                        ' written back to the database.
                        rec("PriceIn") = 0
                End Select
            End If
        Next
        Return creditNoteRemainingQty
    End Function

#End Region

#Region "Last price in"

    ''' <summary>
    ''' Takes the latest Delivery, ReceiveConsignationAccounting or Invoice2 by date, then by Acct,
    ''' as the starting price, and returns 0 when there is none. From that date on, Invoice2 and
    ''' production output rows change the current price, and other rows are queued at the price in
    ''' effect. Example: a start at 4.00, then a sale queued at 4.00, then an output at 4.50 and a
    ''' later sale queued at 4.50, returns 4.50.
    ''' </summary>
    Public Function GetLastPrice(ByVal itemID As Integer) As Double
        Dim PriceIn As Double = 0.0
        Dim cmd As String
        'Get operations after last entry
        cmd = "SELECT ID, Acct, [Date], PriceIn FROM operations WHERE OperType IN (?,?,?) AND GoodID = ? ORDER BY [Date] DESC, Acct DESC"
        Dim dbReader As IDataReader = dbApplication.ExecuteReader(cmd, {TOperType.Delivery, _
                                                                        TOperType.ReceiveConsignationAccounting, _
                                                                        TOperType.Invoice2, _
                                                                        itemID})
        Dim dt As DataTable
        Dim lastEntryDate As Date
        Dim recordFound As Boolean
        If dbReader.Read Then
            lastEntryDate = CDate(dbReader("Date"))
            PriceIn = CDbl(dbReader("PriceIn"))
            recordFound = True
        End If
        dbReader.Close()
        If recordFound = False Then
            Return 0
        Else
            rowsToUpdate = New List(Of UpdateOperationsHelper)
            cmd = "SELECT ID, OperType, PriceIn, [Date] FROM operations " & _
                  "WHERE GoodID = ? AND [Date] >= ? AND OperType <> ? AND OperType <> ? " & _
                  "ORDER BY [Date]"
            ' Rows on the entry date itself are included, and the entry row too when it is an
            ' Invoice2; no fromDate is passed, so docDate does not limit this path.
            dt = dbApplication.ExecuteDataset(cmd, {itemID, lastEntryDate, TOperType.Delivery, TOperType.ReceiveConsignationAccounting}).Tables(0)
            For Each row As DataRow In dt.Rows
                If [Enum].IsDefined(GetType(TOperType), row("OperType")) Then
                    Select Case CInt(row("OperType"))
                        Case TOperType.Invoice2, TOperType.ProductionOut, TOperType.ComplexProductionOut
                            PriceIn = CDbl(row("PriceIn"))
                        Case Else
                            AddOperationRowForUpdate(CInt(row("ID")), CDate(row("Date")), PriceIn)
                    End Select
                End If
            Next
            Return PriceIn
        End If
    End Function

#End Region

#Region "Standard production"

    ''' <summary>
    ''' Collects every ProductionOut row with PartnerID &gt; 0 and recalculates all of them in one
    ''' transaction, without progress reporting.
    ''' </summary>
    Public Sub RecalculateStandartProductionCost()
        Dim cmd As String
        Dim dbReader As IDataReader = Nothing
        Dim recipeList As New List(Of RecipeData)
        'get items list
        cmd = "SELECT GoodID, Acct, SrcDocID, Qtty FROM operations WHERE OperType = ? AND PartnerID > 0"
        dbReader = dbApplication.ExecuteReader(cmd, {TOperType.ProductionOut})
        Dim rec As New RecipeData
        Try
            While dbReader.Read
                rec.GoodID = dbReader.GetInt32(0)
                rec.DocNo = CLng(dbReader.GetValue(1))
                rec.SrcDocID = dbReader.GetInt32(2)
                rec.Qtty = dbReader.GetDouble(3)
                ' RecipeData is a structure, so Add stores a copy and reusing rec for the next row
                ' does not alter entries already in the list.
                recipeList.Add(rec)
            End While
        Catch ex As Exception
            Throw ex
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try
        Try
            dbApplication.BeginTransaction()
            ProcessStandardProductionRecipes(recipeList)
            dbApplication.ApplicationLog(Dictionary.GetResource("strRecalculatePriceIn"), config.ActiveUserID)
            dbApplication.CommitTransaction()
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the standard production recalculation, but over ComplexProductionOut rows and
    ''' the cost split in ProcessComplexProductionRecipes.
    ''' </summary>
    Public Sub RecalculateComplexProductionCost()
        Dim cmd As String
        Dim dbReader As IDataReader = Nothing
        Dim recipeList As New List(Of RecipeData)
        'get items list
        cmd = "SELECT GoodID, Acct, SrcDocID, Qtty FROM operations WHERE OperType = ? AND PartnerID > 0"
        dbReader = dbApplication.ExecuteReader(cmd, {TOperType.ComplexProductionOut})
        Dim rec As New RecipeData
        Try
            While dbReader.Read
                rec.GoodID = dbReader.GetInt32(0)
                rec.DocNo = CLng(dbReader.GetValue(1))
                rec.SrcDocID = dbReader.GetInt32(2)
                rec.Qtty = dbReader.GetDouble(3)
                recipeList.Add(rec)
            End While
        Catch ex As Exception
            Throw ex
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try
        Try
            dbApplication.BeginTransaction()
            ProcessComplexProductionRecipes(recipeList)
            dbApplication.ApplicationLog(Dictionary.GetResource("strRecalculatePriceIn"), config.ActiveUserID)
            dbApplication.CommitTransaction()
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reprices every recipe output (RecipeOut with PartnerID &gt; 0) in reader order inside one
    ''' transaction, reporting progress per recipe in the same way as ProcessItems. Any exception
    ''' rolls back all recipes.
    ''' </summary>
    Public Sub RecalculateRecipes(ByVal worker As BackgroundWorker)
        Dim dbReader As IDataReader = Nothing
        Dim recipeList As New List(Of RecipeData)

        'get recipes list
        Dim cmd As String
        Dim recData As RecipeData
        Dim count As Integer
        Dim progressChangedArgs As New ProgressChangedEventArgs
        cmd = "SELECT GoodID, Acct FROM operations WHERE OperType = ? AND PartnerID > 0"

        Try
            dbReader = dbApplication.ExecuteReader(cmd, {TOperType.RecipeOut})
            While dbReader.Read
                recData.GoodID = dbReader.GetInt32(0)
                recData.DocNo = CLng(dbReader.GetValue(1))
                ' recData is a structure, so each Add copies the current field values into the
                ' list.
                recipeList.Add(recData)
            End While
        Catch ex As Exception
            Throw ex
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Close()
            End If
        End Try

        Try
            bgwCalculate = worker
            dbApplication.BeginTransaction()
            progressChangedArgs = New ProgressChangedEventArgs
            For Each rec As RecipeData In recipeList
                ProcessRecipe(rec)
                If bgwCalculate Is Nothing Then
                    progressChangedArgs.ProgressPercentage = CInt(count / recipeList.Count * 100)
                    RaiseEvent RecalculationProgressChanged(progressChangedArgs)
                Else
                    bgwCalculate.ReportProgress(CInt(count / recipeList.Count * 100))
                End If
                count += 1
            Next
            dbApplication.ApplicationLog(Dictionary.GetResource("mnuEditAdminRecalculateProductCostInRecipe.Text"), config.ActiveUserID)
            dbApplication.CommitTransaction()
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            Throw ex
        End Try
    End Sub

#End Region

End Class
End Namespace
