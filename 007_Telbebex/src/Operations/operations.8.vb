Option Strict On
Option Explicit On

#Region " Usings "

Imports System.Data.SqlClient
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Nomenclatures.Revaluation
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
#End Region

Namespace Operations
    ''' <summary>
    '''             Base class for various types of operations.
    ''' </summary>
    Partial Public MustInherit Class operations
        Implements IDisposable

#Region " Validation "
        ''' <summary>
        '''             Validate the table to create new document.
        ''' </summary>
        ''' <returns>True if data are OK, False otherwise.</returns>
        Public Overridable Function Validate() As Boolean
            Try
                ' refresh update table for every new validation
                UpdateTable.Clear()

                Dim index As Integer

                CalculateTotal()

                For rowIndex As Integer = 0 To OperationTable.Rows.Count - 1
                    ' Rows with a blank name or a GoodID of zero or less are ignored, here and in
                    ' Save.
                    If OperationTable.Rows(rowIndex).Item("Name").ToString.Trim <> String.Empty AndAlso CInt(OperationTable.Rows(rowIndex).Item("GoodID")) > 0 Then
                        If Not GeneralValidation(rowIndex) Then
                            Return False
                        End If

                        ' lot validation, if lots are active
                        If IsLotsActive Then
                            If Not ValidateLotField(rowIndex) Then
                                Return False
                            End If

                            ' find the apropriate lot
                            ' if not found, create new lot record
                            index = GetOperationLots(OperationTable.Rows(rowIndex))
                            If index <> CInt(OperationTable.Rows(rowIndex).Item("LotID")) Then
                                OperationTable.Rows(rowIndex).Item("LotID") = index
                            End If
                        End If

                        ' This runs after LotID has been updated, so it sees the resolved lot.
                        FillQuantity(rowIndex)
                    End If
                Next

                ' Stock is checked only after all rows are gathered into UpdateTable. Several rows
                ' of the same good are therefore tested against their combined quantity. For that
                ' reason UpdateTable must start empty, or a repeated validation would add the
                ' quantities twice.
                If Not ValidateQuantity() Then
                    Return False
                End If

                ' The lock date is checked after the rows, so a row error is reported first.
                ' Documents dated before the lock date are rejected unless the lock mode is
                ' lmNone.
                If Config.OperationsLockMode <> Configuration.EnumLockModes.None AndAlso m_docDate < Config.GetOperationsLockDate() Then
                    m_invalidData.RowIndex = 0
                    m_invalidData.ColumnName = "Name"
                    m_invalidData.Message = GetResource("strNewOperationPeriodWarning")
                    Return False
                End If

                Return True

            Catch ex As Exception
                ' Any exception during validation, such as a row with no lot child rows, is
                ' reported as a generic error on row 0.
                m_invalidData.RowIndex = 0
                m_invalidData.ColumnName = "Name"
                m_invalidData.Message = GetResource("strValidateError")
                Return False
            End Try
        End Function

        ''' <summary>
        '''             Validates the lot field for the desired row.
        ''' </summary>
        ''' <param name="rowIndex">Row index of operation table.</param>
        ''' <returns>True if the lot field is valid, otherwise - False.</returns>
        Protected Overridable Function ValidateLotField(ByVal rowIndex As Integer) As Boolean
            ' The row is expected to have at least one "GoodLots" child, and only the first one is
            ' checked. DBNull and Date.MinValue mean no date and pass. Dates from 1900-01-01 to
            ' 2079-06-06 inclusive are accepted, compared by whole days. EndDate is checked before
            ' ProductionDate, and only the first failure is reported.
            If OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate") IsNot DBNull.Value AndAlso CDate(OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate")) <> Date.MinValue AndAlso
               (DateDiff(DateInterval.Day, #6/6/2079#, CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate"))) > 0 Or DateDiff(DateInterval.Day, CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate")), #1/1/1900#) > 0) Then
                m_invalidData.RowIndex = rowIndex
                m_invalidData.ColumnName = "Name"
                m_invalidData.Message = GetResource("strInvalidDateError") + " " + GetResource("strHeaderEndDate")
                Return False

            ElseIf OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate") IsNot DBNull.Value AndAlso CDate(OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate")) <> Date.MinValue AndAlso
                   (DateDiff(DateInterval.Day, #6/6/2079#, CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate"))) > 0 Or DateDiff(DateInterval.Day, CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate")), #1/1/1900#) > 0) Then
                m_invalidData.RowIndex = rowIndex
                m_invalidData.ColumnName = "Name"
                m_invalidData.Message = GetResource("strInvalidDateError") + " " + GetResource("strHeaderProductionDate")
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        '''             Validates the quantity column for the desired row.
        ''' </summary>
        ''' <returns>True if the quantity is valid, otherwise - False.</returns>
        Protected Overridable Function ValidateQuantity() As Boolean
            ' When negative quantities are allowed, no stock check is made at all. Otherwise only
            ' negative update records, which take stock out, are checked against the store.
            If Not IsNegativeQtty Then
                With UpdateTable
                    ' check the GoodType in this loop and if it is a nonInventoriableItem then skip and not issue warning message
                    For Each row As DataRow In .Rows
                        Dim objectID As Integer = CInt(row("ObjectID"))
                        Dim goodID As Integer = CInt(row("GoodID"))
                        Dim goodName As String = CStr(row("GoodName"))
                        Dim qttyToValidate As Double = CDbl(row("Quantity"))
                        Dim rowIndex As Integer = CInt(row("RowIndex"))
                        Dim goodType As GoodType = CType(CInt(row("GoodType")), GoodType)

                        ' define if any update records may cause negative qtty
                        If qttyToValidate < 0 Then
                            Dim returnFlag As Boolean
                            If IsLotsActive Then
                                Dim lotPrice = CDbl(row("LotPrice"))
                                Dim lotName = CStr(row("LotName"))
                                Dim lotID = CInt(row("LotID"))
                                returnFlag = ValidateQttyFromStore(objectID, goodID, Math.Abs(qttyToValidate), lotPrice, lotName, lotID)
                            Else
                                returnFlag = ValidateQttyFromStore(objectID, goodID, Math.Abs(qttyToValidate))
                            End If

                            ' If returnFlag is false and goodType is not a 
                            ' nonInventoriableItem then give an error
                            If Not returnFlag Then
                                ' A non-inventoriable good passes even when the store holds too
                                ' little.
                                returnFlag = IsNonInventoriableItem(goodType)
                            End If

                            If Not returnFlag Then
                                m_invalidData.RowIndex = rowIndex
                                m_invalidData.ColumnName = "Quantity"

                                If IsLotsActive Then
                                    ' RowIndex is the first row that created the update record.
                                    ' The error therefore points to that row, even when later rows
                                    ' of the same good caused the shortfall.
                                    m_invalidData.Message = String.Format(GetResource("strInvalidEnoughQttyLots"), goodName, OperationTable.Rows(rowIndex).Item("LotName"))
                                Else
                                    m_invalidData.Message = String.Format(GetResource("strInvalidEnoughQtty"), goodName)
                                End If

                                Return False
                            End If
                        End If
                    Next
                End With
            End If

            Return True
        End Function

        ''' <summary>
        '''             Validates the negative balance for the desired good id and object id.
        ''' </summary>
        ''' <param name="objectID">Object ID to validate the good balance.</param>
        ''' <param name="goodID">Good ID to validate the balance.</param>
        ''' <param name="qttyToValidate">The validate quantity.</param>
        ''' <returns>True if there is no negative balance, otherwise - False.</returns>
        Protected Function ValidateQttyFromStore(ByVal objectID As Integer, ByVal goodID As Integer, ByVal qttyToValidate As Double) As Boolean
            ' This sums Qtty over all store rows with no lot criteria and compares it with
            ' MIRound. An equal quantity passes.
            Dim sql As String = "SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?"
            Dim sqlParam As Object() = New Object() {objectID, goodID}
            Dim qtty As Object = dbOperations.ExecuteScalar(sql, sqlParam)

            Dim doubleQtty As Double
            If IsDBNull(qtty) Then
                doubleQtty = 0.0
            Else
                doubleQtty = MIRound(CDbl(qtty), qttyDecimalPlaces)
            End If

            Return doubleQtty >= MIRound(qttyToValidate, qttyDecimalPlaces)
        End Function

        ''' <summary>
        '''             Validates the negative balance for the desired good id, object id, lot price, lot name and lot id.
        ''' </summary>
        ''' <param name="objectID">Object ID to validate the good balance.</param>
        ''' <param name="goodID">Good ID to validate the balance.</param>
        ''' <param name="qttyToValidate">The quantity to validate.</param>
        ''' <param name="lotPrice">The lot price to validate.</param>
        ''' <param name="lotName">The lot name to validate.</param>
        ''' <param name="lotID">The lot id to validate.</param>
        ''' <returns>True if there is no negative balance, otherwise - False.</returns>
        Protected Function ValidateQttyFromStore(ByVal objectID As Integer, ByVal goodID As Integer, ByVal qttyToValidate As Double, ByVal lotPrice As Double, ByVal lotName As String, ByVal lotID As Integer) As Boolean
            Dim sql As String = "SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ? AND Price = ? AND Lot = ? AND LotID = ?"
            Dim sqlParam As Object() = New Object() {objectID, goodID, lotPrice, lotName, lotID}
            Dim qtty As Object = dbOperations.ExecuteScalar(sql, sqlParam)

            Dim doubleQtty As Double
            If IsDBNull(qtty) Then
                doubleQtty = 0.0
            Else
                ' SUM over no rows is NULL, which counts as zero here. The stored sum and the
                ' requested quantity both go through MIRound with qttyDecimalPlaces before
                ' comparing, as the overload without lots does.
                doubleQtty = MIRound(CDbl(qtty), qttyDecimalPlaces)
            End If

            qttyToValidate = MIRound(qttyToValidate, qttyDecimalPlaces)

            Return doubleQtty >= qttyToValidate
        End Function

        ''' <summary>
        '''             Validates general fields.
        ''' </summary>
        ''' <param name="rowIndex">Row index of operation table.</param>
        ''' <returns>True if the general fields are valid, otherwise - False.</returns>
        Protected Overridable Function GeneralValidation(ByVal rowIndex As Integer) As Boolean
            With OperationTable.Rows(rowIndex)
                Dim discount As Double = CDbl(.Item("Discount"))

                Select Case m_operState
                    Case TOperationState.New, TOperationState.Transformation, TOperationState.Copy
                        ' A zero quantity is rejected only for new, new-from-proposal and modified
                        ' documents. Other states let it through.
                        If CDbl(.Item("Quantity")) = 0 Then
                            m_invalidData.RowIndex = rowIndex
                            m_invalidData.ColumnName = "Quantity"
                            m_invalidData.Message = String.Format(GetResource("strInvalidZeroQtty"), .Item("Name"))
                            Return False
                        End If
                End Select

                ' Negative quantities are always rejected, whatever the state.
                If CDbl(.Item("Quantity")) < 0 Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Quantity"
                    m_invalidData.Message = String.Format(GetResource("strInvalidNegativeQtty"), .Item("Name"))
                    Return False
                ElseIf discount < -100 OrElse discount > 100 Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Discount"
                    m_invalidData.Message = String.Format(GetResource("strInvalidDiscount"), .Item("Name"))
                    Return False
                ElseIf Math.Abs(discount) > maxDiscount Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Discount"
                    m_invalidData.Message = String.Format(GetResource("strInvalidMaxDiscount"), .Item("Name"))
                    Return False
                Else
                    ' Success clears m_invalidData, so an error from an earlier row does not
                    ' remain.
                    m_invalidData.RowIndex = -1
                    m_invalidData.ColumnName = String.Empty
                    m_invalidData.Message = String.Empty
                    Return True
                End If
            End With
        End Function
#End Region

#Region " Save "
        ''' <summary>
        '''             Fills a row in update table.
        ''' </summary>
        ''' <param name="sr">The store row structure.</param>
        Protected Overridable Sub FillUpdateTable(ByVal sr As StoreRow)
            ' Rows with the same object and good are merged into one record, and they must also
            ' share the same lot when lotID is not zero. For example, two rows of -3 give one
            ' record of -6. RowIndex, GoodName and StoreQtty keep the values of the first row.
            Dim view As New DataView(UpdateTable)
            If sr.lotID = 0 Then
                view.RowFilter = "ObjectID = " & sr.objectID & " AND GoodID = " & sr.goodID
            Else
                ' Apostrophes in the lot name are doubled, so the name stays a single literal in
                ' the filter expression.
                view.RowFilter = "ObjectID = " & sr.objectID & " AND GoodID = " & sr.goodID &
                             " AND LotPrice = " & CDbl(sr.lotPrice).ToString("R", System.Globalization.CultureInfo.InvariantCulture) & " AND LotName = '" & Replace(sr.lotName, "'", "''") & "' AND LotID = " & sr.lotID
            End If

            If view.Count > 0 Then
                view(0)("Quantity") = CDbl(view(0)("Quantity")) + sr.qttyToUpdate
            Else
                ' if there is no record for this good yet, add a new record
                Dim row As DataRow = UpdateTable.NewRow

                row("RowIndex") = sr.rowIndex
                row("ObjectID") = sr.objectID
                row("GoodID") = sr.goodID
                row("GoodName") = sr.goodName
                row("Quantity") = sr.qttyToUpdate
                ' Records without a lot store a single space as the lot name, and zero as price
                ' and lot ID.
                row("LotName") = IIf(sr.lotID = 0, " ", sr.lotName)
                row("LotPrice") = IIf(sr.lotID = 0, 0, sr.lotPrice)
                row("LotID") = IIf(sr.lotID = 0, 0, sr.lotID)
                row("StoreQtty") = sr.storeQtty
                row("GoodType") = sr.GoodType

                UpdateTable.Rows.Add(row)
            End If

            view.Dispose()
        End Sub

        ''' <summary>
        '''             Save changes in the operations mode.
        ''' </summary>
        ''' <param name="isCommitTransaction">True if transaction shoule commit,</param>
        ''' <returns>True if it is successful, otherwise - False.</returns>
        Public Overridable Function Save(Optional ByVal isCommitTransaction As Boolean = True) As Boolean
            ' This stays True unless ValidateAndInsertData returns True for at least one row. A
            ' save where no row gets through is handled as an annulment: the payment is deleted,
            ' the receipt and the number are removed, and an annulment is logged.
            Dim isAnnulment As Boolean = True

            Try
                dbOperations.BeginTransaction()

                ' start performing progress changing when creating transfers from sales, purchases, receipts, payments
                Dim args As New ProgressChangedEventArgs

                Dim id As Object = Nothing

                Select Case m_operState
                    Case TOperationState.Transformation, TOperationState.Copy, TOperationState.New,
                        TOperationState.Import

                        ' get the highest number
                        ' only real docs are numbered 
                        If m_operType = TOperType.otTransformation AndAlso m_docNumber <> 0 AndAlso DocSourceNumber(0) <> 0 Then
                            ' This applies to a transformation that already has a number and a
                            ' source. It takes a fresh number, and if that differs, operations of
                            ' OperType 5 or 6 whose note holds the old number are pointed at the
                            ' new one.
                            Dim supposedNumber As Integer = m_docNumber
                            m_docNumber = GetNextAcct(m_operType)

                            ' check if transformation was updated with new debit and new credit-transfers
                            ' new debit-tranform has greater number docNumber and should rewrite the docsource number for new created credit-tranform
                            If supposedNumber <> m_docNumber Then
                                dbOperations.ExecuteNonQuery("UPDATE operations SET [note] = ? WHERE opertype IN (?, ?) AND [note] LIKE ?", m_docNumber, 5, 6, supposedNumber)
                            End If
                        Else
                            m_docNumber = GetNextAcct(m_operType)
                        End If

                        ' A zero number aborts the save. The ConcurrencyException thrown here also
                        ' passes through the general catch below.
                        If m_docNumber = 0 Then
                            m_invalidData.RowIndex = 0
                            m_invalidData.ColumnName = "Quantity"
                            m_invalidData.Message = GetResource("strOperSaveError")

                            Throw New ConcurrencyException("Error getting next document number!")
                        End If

                    Case TOperationState.Edit
                        ' get and save Revaluation Identity value
                        id = dbOperations.ExecuteScalar("SELECT ID FROM Operations WHERE OperType = ? AND Acct = ?", CInt(OperType), m_docNumber)
                        ' The old ID is read above before this deletes the rows. The revaluation
                        ' after the commit needs it, and -1 is passed when none was found.
                        DeleteRowsFromOperations(m_operType, m_docNumber)
                End Select

                myCompanyFlag = False

                For rowIndex As Integer = 0 To OperationTable.Rows.Count - 1
                    If OperationTable.Rows(rowIndex).Item("Name").ToString.Trim <> String.Empty AndAlso CInt(OperationTable.Rows(rowIndex).Item("GoodID")) > 0 Then

                        ' For each row, lots are inserted before the operation data is built.
                        ' Prices are updated before ValidateAndInsertData runs.
                        InsertNewLots(rowIndex)

                        ' create data for transaction record
                        Dim data As OperationData = GetOperationData(OperationTable.Rows(rowIndex))

                        ' fills change price dataset
                        FillChangePricesDataSet(rowIndex)

                        ' updates change price dataset
                        UpdatePrices(rowIndex)

                        ' validate data
                        If ValidateAndInsertData(data) Then
                            isAnnulment = False
                        End If
                    End If

                    ' Progress runs only from 0 to 50 percent over the rows. CInt rounds halves to
                    ' even, so four rows report 12, 25, 38 and 50. With an empty table the loop
                    ' body never runs, so nothing is divided by zero.
                    args.ProgressPercentage = CInt(50 / (OperationTable.Rows.Count) * (rowIndex + 1))
                    RaiseEvent OperationSavingProgressChanged(args)
                Next

                ' The store is updated once, after every row has been processed. Payments are then
                ' committed with the document number assigned above.
                UpdateStore()

                If operOptions.HasPayment Then
                    If isAnnulment Then
                        ' no transaction records were inserted, delete payment info
                        m_payment.DeletePayment()
                    Else
                        m_payment.CommitChanges(m_docNumber)
                    End If
                End If

                ' This runs after UpdateStore, so it sees the store as changed by this save.
                If IsLotsActive Then
                    DeleteEmptyLots()
                End If

                If isAnnulment Then
                    Dim ops As New PrintToFPManagerNew(dbOperations, Config)
                    ops.DeleteReceiptFromDatabase(m_config, OperType, m_docNumber)
                    DeleteOperationFromNextAcct()
                    dbOperations.ApplicationLog(GetResourceString("strAnnulment") + " - " + GetCaptionText(), CLng(Config.ActiveUserID))
                End If

                If m_operState = TOperationState.Edit AndAlso Not isAnnulment Then
                    dbOperations.ApplicationLog(GetCaptionText(), CLng(Config.ActiveUserID))
                End If

                If docSourceOperType <> TOperType.None AndAlso TransformationSourceNumber.GetLength(0) > 0 Then
                    LogTransformationInfo()
                End If

                ' Log Price Rules info
                If m_operState <> TOperationState.Edit Then
                    LogPriceRulesInfo()
                End If

                ' When isCommitTransaction is False, the caller owns the transaction. Nothing is
                ' committed here and the catch blocks do not roll back, so the caller must commit
                ' or roll back itself.
                If isCommitTransaction Then
                    dbOperations.CommitTransaction()
                End If

                ' This runs after the commit, so the revaluation is not part of the document
                ' transaction when this method commits it.
                If m_operState = TOperationState.Edit Then
                    ' Revaluation
                    ' id is used inside the SaveOperationIdValue instead of the operID
                    SaveOperationIdValue(Config.Country, dbOperations, m_operType, m_docNumber, CInt(IIf(id Is Nothing OrElse IsDBNull(id), -1, id)))
                End If

                Return True

            Catch ex As SqlException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Select Case ex.Number
                    ' SQL Server error 548 is turned into a ConcurrencyException, with a
                    ' replication identity range message set on row 0. Every other SqlException is
                    ' rethrown unchanged.
                    Case 548
                        m_invalidData.RowIndex = 0
                        m_invalidData.ColumnName = "Name"
                        m_invalidData.Message = String.Format(GetResource("strReplicationIdentityRangeException"))
                        WriteError(ex, "operations.Save")

                        Throw New ConcurrencyException("Replication range violation!")
                    Case Else
                        Throw
                End Select

            Catch ex As DatabaseConnectionException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If
                Throw

            Catch ex As DatabaseNoSpaceException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If
                Throw

            Catch ex As DatabaseCorruptedException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If
                Throw

            Catch ex As ReplicationIdentityRangeException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If
                Throw

            Catch ex As DatabaseTriggerMessageException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If
                Throw

            Catch ex As Exception
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If
                Throw
            End Try
        End Function

        ''' <summary>
        '''             Performs the automatic production.
        ''' </summary>
        ''' <param name="isCommitTransaction">True if transaction shoule commit,</param>
        Protected Overridable Sub PerformAutomaticProduction(ByVal isCommitTransaction As Boolean)
            ' perform automatic production
            If isAutoProducingEnabled AndAlso IsNegativeQtty AndAlso Not IsLotsActive AndAlso m_operState <> TOperationState.Edit Then
                ' This runs only when auto-production is enabled, negative quantities are allowed,
                ' lots are off and the document is not being edited.
                Dim production As New ProductionStandard(dbOperations, dbReplication, Config)

                ' but first of all, we have to find out if any of its goods 
                ' should be produced, and then we have to fill the production table
                Dim data As New OperationData

                ' fill the operations header
                production.ObjectID = ObjectID
                production.OperatorID = OperatorID
                production.DocDate = CDate(statusBarTag)

                For Each row As DataRow In OperationTable.Rows
                    data.Barcode1 = String.Empty
                    data.Catalog1 = String.Empty
                    data.Code = String.Empty
                    data.Currency = String.Empty
                    data.Measure = String.Empty
                    data.CurrencyRate = 1.0
                    data.IsRecipe = CBool(IIf(IsDBNull(row("IsRecipe")), False, row("IsRecipe")))
                    data.GoodType = CInt(IIf(IsDBNull(row("GoodType")), 0, row("GoodType")))

                    ' first validate just a little bit to avoid unexpected error
                    If data.IsRecipe AndAlso Truncate(CStr(IIf(IsDBNull(row("Name")), String.Empty, row("Name"))), 255) <> String.Empty AndAlso data.GoodType <> GoodType.WorkItem Then
                        ' Only recipe rows that have a name and are not work items are considered.
                        data.GoodID = CInt(IIf(IsDBNull(row("GoodID")), 1, row("GoodID")))
                        data.Name = Truncate(CStr(IIf(IsDBNull(row("Name")), String.Empty, row("Name"))), 255)
                        data.CurrencyID = CInt(IIf(IsDBNull(row("CurrencyID")), 1, row("CurrencyID")))
                        data.Discount = CDbl(IIf(IsDBNull(row("Discount")), 0, row("Discount")))
                        data.PriceIn = CDbl(IIf(IsDBNull(row("PriceIn")), 0, row("PriceIn")))
                        data.PriceOut = CDbl(IIf(IsDBNull(row("PriceOut")), 0, row("PriceOut")))
                        data.Ratio = CDbl(IIf(IsDBNull(row("Ratio")), 1, row("Ratio")))
                        ' A zero ratio is replaced by 1.
                        data.Ratio = CDbl(IIf(data.Ratio = 0, 1, data.Ratio))
                        data.Quantity = CDbl(IIf(IsDBNull(row("Quantity")), 0, row("Quantity")))
                        data.StoreQuantity = CDbl(IIf(IsDBNull(row("StoreQuantity")), 0, row("StoreQuantity")))
                        data.VATIn = CDbl(IIf(IsDBNull(row("VATIn")), 0, row("VATIn")))
                        data.VATOut = CDbl(IIf(IsDBNull(row("VATOut")), 0, row("VATOut")))
                        data.VATValue = CDbl(IIf(IsDBNull(row("VATValue")), 0, row("VATValue")))

                        ' Only the shortfall is produced. Store 2 and quantity 5 give a production
                        ' of 3. Store -1 and quantity 4 give 5.
                        If data.StoreQuantity - data.Quantity < 0 Then
                            data.Quantity = Math.Abs(data.StoreQuantity - data.Quantity)
                            production.AddOperationRow(data)
                        End If
                    End If
                Next

                If production.OperationTable.Rows.Count > 0 Then
                    ' The production note carries the supposed next number of this document. Save
                    ' later sets m_docNumber from GetNextAcct.
                    m_docNumber = GetSupposedNextAcct()
                    production.DocNote = m_docNumber.ToString
                    production.Validate()
                    ' The flag is set only for the duration of the production save.
                    production.IsAutoProductionAfterSale = True
                    ' when automatic production is performed, production should be committed automatic too.
                    production.Save(isCommitTransaction)
                    production.IsAutoProductionAfterSale = False

                    Dim goodid As Integer
                    Dim price As Double

                    ' update the purchase prices of the recipes from the production
                    For Each row As DataRow In OperationTable.Rows
                        goodid = CInt(IIf(IsDBNull(row("GoodID")), 1, row("GoodID")))
                        If CBool(IIf(IsDBNull(row("IsRecipe")), False, row("IsRecipe"))) Then
                            price = production.GetRecipePriceIn(goodid)
                            ' A result of -1 or lower from GetRecipePriceIn leaves the row's
                            ' PriceIn unchanged.
                            If price > -1 Then
                                row("PriceIn") = price
                            End If
                        End If
                    Next

                    ' The document records the production number as its first source number.
                    DocSourceNumber(0) = production.DocNumber
                End If
            End If
        End Sub
#End Region
    End Class
End Namespace
