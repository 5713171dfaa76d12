' Saves the operation being edited on the form, then resets the form for the next document.
' SaveOperation runs two guarded stages. The first ends pending grid edits, validates, collects
' receipt and payment data and calls m_operation.Save. The second requests the cash receipt,
' commits or rolls back the database transaction, issues invoices and prints, then hands off to
' ProcessOperationAfterSaveOperation. Form fields such as m_ECRData, m_UniqueSaleNumber,
' RefundParams, FPPrint, mustPrintReceipt, printAction and the draft timer carry state between
' these steps, so their order matters.
Imports Telbebex.Data.Hotel
Imports Telbebex.Data.Hotel.ClassData
Imports Telbebex.Data.RowObjects
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.WarehousePro
Imports Telbebex.Common.Attributes
Imports Telbebex.Common.Engine
Imports Telbebex.Common.Retail
Imports System.Data.SqlClient.SqlException
Imports Telbebex.Setup.Configuration
Imports BrightIdeasSoftware
Imports Telbebex.Nomenclatures
Imports Telbebex.Data
Imports Telbebex.TransferModules
Imports Telbebex.Common.Export
Imports Telbebex.ExchangeCommonObjects
Imports Telbebex.Common.Language
Imports System.Runtime.CompilerServices
Imports System.Web.Helpers
Imports System.Data.SqlClient
Imports Telbebex.Data.Linq
Imports Telbebex.Setup
Imports Telbebex.Commom
Imports System.Threading
Imports Telbebex.Controls

Namespace Operations
Partial Public Class OperationsForm
    Inherits Telbebex.Controls.MIForm

#Region " Variables "
#End Region

#Region " Controls "
#End Region

#Region "Saving"

    ''' <summary>
    ''' Any Return inside the first Try still runs its Finally, which clears the busy state and
    ''' restarts the draft timer. The second stage is reached only when the first stage falls
    ''' through after Save. CommitTransaction is called only in the second stage, after the receipt
    ''' check, and the catch blocks in both stages call RollBackTransaction.
    ''' </summary>
    Protected Sub SaveOperation()
        ' Stays False unless a payment dialog sets it; it is passed to PrintOperation at the end.
        Dim printDocument As Boolean
        ' Starts as OK, so an operation that has no payment step goes straight on to Save.
        Dim paymentDialogResult As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK
        Dim nextAcct As Integer

        Try
            CommonModule.Busy(True)

            Try
                ' Save All pending changes 
                If BindingSourceOperations IsNot Nothing Then
                    ' EndEdit pushes values still held by bound controls into m_operation's tables
                    ' before they are read. ResetBindings(False) refreshes the grids without a
                    ' schema change. Errors are reported and rethrown to the outer general
                    ' handler.
                    BindingSourceOperations.EndEdit()
                    BindingSourceOperations.ResetBindings(False)
                End If

                If BindingSourceLots IsNot Nothing Then
                    BindingSourceLots.EndEdit()
                    BindingSourceLots.ResetBindings(False)
                End If
            Catch ex As Exception
                Telbebex.Controls.ErrorReport.ShowError(ex, "btnSave_Click.bindingSourceOperations.EndEdit.ex1", m_operation.GetResourceString("strOperSaveError"))
                Throw ex
            End Try

            ' Lets the UI process messages queued by the binding resets before the grid edits are
            ' ended.
            Application.DoEvents()

            Try
                ' Ends any cell still in edit mode, so its typed value is in the table before zero
                ' lines are removed and validation runs.
                dgView.EndEdit()
                dgLots.EndEdit()
            Catch ex As Exception
                Telbebex.Controls.ErrorReport.ShowError(ex, "btnSave_Click.bindingSourceOperations.EndEdit.ex2", m_operation.GetResourceString("strOperSaveError"))
                Throw ex
            End Try

            Application.DoEvents()

            ' Runs before validation, so dropped zero-quantity lines are never validated.
            RemoveZeroQuantities()

            If Not PreValidateOperation() Then
                Return
            End If

            'requesting data for Base56 request

            If (m_operation.OperType = TOperType.TradeShop Or (m_operation.OperType = TOperType.CreditNote And mnuPrintReceipt.Checked)) _
                And m_operation.Config.Country = TCountry.Bulgaria _
                And m_operation.Config.FiscalReceiptCalculationMode <> TFiscalReceiptCalculationMode.ByTotalAmounts Then

                ' dealer
                m_users.Load(m_operation.Config.ActiveUserID)


                ' ask for unique sale number unless it is an advanced refund
                If Not m_operation.GetType() = GetType(AdvancedRefund) Then

                    ' Only device-manager and smart-printer sources ask for refund parameters.
                    ' Other sources skip the dialog and leave RefundParams and m_UniqueSaleNumber
                    ' as they were.
                    Dim printSource As TPrintReceiptSource = m_operation.Config.FPPrintSource
                    If printSource = TPrintReceiptSource.PrintToDeviceManager _
                        OrElse printSource = TPrintReceiptSource.PrintToSmartPrinter Then

                        Dim frmRefundParams As RefundParametersForm

                        ' The dealer code falls back to "0001" when the active user's code is
                        ' blank or whitespace. For example, a user whose code is "  " is passed as
                        ' "0001".
                        frmRefundParams = New RefundParametersForm(m_operation.DatabaseReplication, m_operation.Config, m_operation.DocSourceNumber(0), IIf(IsNullOrWhiteSpace(m_users.User.Code), "0001", m_users.User.Code))
                        frmRefundParams.ShowDialog()

                        ' Cancelling the dialog disposes it and aborts the save before anything is
                        ' written.
                        If frmRefundParams.DialogResult = Windows.Forms.DialogResult.OK Then

                            RefundParams = frmRefundParams.RefundParameters
                            m_UniqueSaleNumber = RefundParams.UniqueSaleNumber
                            m_ECRData = m_operation.GetECRReceiptDataFromOperation(RefundParams)
                            frmRefundParams.Dispose()

                        Else
                            frmRefundParams.Dispose()
                            Return
                        End If
                    End If
                End If
            End If

            ' End of requesting data for Base56 request

            If Not ConfirmAdditionalActions() Then
                Return
            End If

            SetOperationNote()

            ' Plan, draft and imported states take their document date from CommonModule.statusBarTag.
            ' Other states keep their stored date.
            Select Case m_operation.OperState
                Case TOperationState.New, TOperationState.Draft, TOperationState.PrintDraft, TOperationState.AutoSaveDraft, TOperationState.Import
                    m_operation.DocDate = CommonModule.statusBarTag
            End Select

            ' Price rules are skipped when editing or when the operation's options turn them off.
            ' A False from ProcessPriceRules aborts the save.
            If m_operation.Config.PriceRulesActive AndAlso
                    m_operation.OperState <> TOperationState.Edit AndAlso
                    m_operation.Options.ApplyPriceRules Then
                If Not ProcessPriceRules() Then
                    Return
                End If
            End If

            ' Validate operation
            If Not m_operation.Validate() Then
                ' Shows the validation message, then moves focus to the offending row and column
                ' so the user can correct it.
                MIMessageBox.Show(m_operation.InvalidData.Message, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)

                FocusOnCell(m_operation.InvalidData.RowIndex, m_operation.InvalidData.ColumnName)
                Return
            End If

            SetPrintAction()

            ' SetPrintAction fills printAction. Cancel aborts here, before the draft timer is
            ' stopped or anything is saved.
            If printAction = CommonModule.PrintAction.Cancel Then
                Return
            End If

            ' The draft autosave timer is stopped and the draft written once, so autosave cannot
            ' fire mid-save. The Finally restarts the timer and clears IsSavingStarted.
            IsSavingStarted = True
            If Not draft Is Nothing Then
                draft.Timer.Stop()
                draft.SaveFile()
            End If

            ' Computed before payments are built and passed to InitPayment for new operations;
            ' edits pass 0 instead.
            nextAcct = m_operation.GetSupposedNextAcct()

            ' Picks the fiscal print channel from configuration, with Nothing for any other
            ' source. FPPrint is later passed to Regulation18, and the same selection is repeated
            ' in ProcessOperationAfterSaveOperation.
            Select Case m_operation.Config.FPPrintSource
                Case TPrintReceiptSource.PrintToFPServerOld
                    FPPrint = New PrintToFPServerOld(m_operation.DatabaseReplication, m_operation.Config)
                Case TPrintReceiptSource.PrintToFPManagerNew
                    FPPrint = New PrintToFPManagerNew(m_operation.DatabaseReplication, m_operation.Config)
                Case TPrintReceiptSource.PrintToDeviceManager
                    FPPrint = New PrintToDeviceManager(m_operation.DatabaseReplication, m_operation.Config)
                Case TPrintReceiptSource.PrintToSmartPrinter
                    FPPrint = New PrintToSmartPrinter(m_operation.DatabaseReplication, m_operation.Config)
                Case Else
                    FPPrint = Nothing
            End Select

            ' Called after FPPrint is chosen and before mustPrintReceipt is read by the payment
            ' steps below.
            SetPrintReceiptFlag()

            If m_operation.Options.HasPayment Then
                If m_operation.OperState <> TOperationState.Edit Then
                    ' New or draft operations get fresh payments numbered from nextAcct, followed
                    ' by fresh receipt data.
                    m_operation.InitPayment(True, nextAcct)
                    m_operation.InitReceiptData()

                    If (m_operation.OperType = TOperType.TradeShop Or (m_operation.OperType = TOperType.CreditNote And mnuPrintReceipt.Checked)) AndAlso m_operation.Config.Country = TCountry.Bulgaria AndAlso Not m_operation.GetType() = GetType(AdvancedRefund) Then
                        ' hide cash type of payment in Base56
                        m_operation.Payment.PaymentTable.Rows(1)("Qtty") =
                                m_operation.Payment.PaymentTable.Rows(0)("Qtty")
                        ' Row 1 takes row 0's quantity and type, so both payment rows carry the
                        ' same type. No payment dialog is shown on this path. This step needs at
                        ' least two payment rows.
                        m_operation.Payment.PaymentTable.Rows(1)("Type") =
                                m_operation.Payment.PaymentTable.Rows(0)("Type")
                    Else
                        ' The dialog is skipped only when the state is AutoSaveDraft and the
                        ' operation is deleted. Other payment methods show no dialog, and the
                        ' result stays OK.
                        If paymentMethod = TPaymentMethod.Cash OrElse paymentMethod = TPaymentMethod.NonCash Then   ' show only dialog for cash and noncash 
                            If m_operation.OperState <> TOperationState.AutoSaveDraft OrElse Not m_operation.IsOperationDeleted Then
                                paymentDialogResult = ShowPaymentDialog(printDocument, mustPrintReceipt)
                            End If
                        End If
                    End If
                    ' End of payment dialogs
                Else
                    ' Editing reloads existing payments without a new account number. A deleted
                    ' operation skips the list form, so the result stays OK.
                    m_operation.InitPayment(False, 0)

                    If Not m_operation.IsOperationDeleted Then

                        Dim frmPaymentsList As New PaymentsListForm(m_operation.Payment)
                        paymentDialogResult = frmPaymentsList.ShowDialog()
                        ' The busy state is set again after the modal dialog closes.
                        Busy(True)
                        If paymentDialogResult = Windows.Forms.DialogResult.OK Then
                            printDocument = frmPaymentsList.PrintDocument
                        End If
                        frmPaymentsList.Dispose()
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            End If

            ' Any result other than OK ends the save here, through the Return in the Else branch,
            ' before Save is called.
            If paymentDialogResult = Windows.Forms.DialogResult.OK Then

                If m_operation.Options.HasPayment AndAlso m_operation.OperState <> TOperationState.Edit Then
                    ' Payment details go onto the cash receipt when a receipt must print or when
                    ' no payment method was chosen.
                    If mustPrintReceipt = True OrElse paymentMethod = TPaymentMethod.None Then
                        m_operation.AddPaymentInfoToCashReceipt()
                    End If

                    If m_operation.OperType = TOperType.CreditNote AndAlso m_operation.Config.Country = TCountry.Bulgaria Then
                        ' Each cash payment row triggers the Yes/No warning. Yes exits the loop,
                        ' so the user is asked at most once. No aborts before Save.
                        For Each r As DataRow In m_operation.Payment.PaymentTable.Rows
                            If CType(r("Mode"), Integer) = Nomenclatures.PaymentMode.Payment And CType(r("Type"), Integer) = TPaymentType.Cash Then
                                If (MIMessageBox.Show("Внимание! Операцията е придружена с плащане в брой, което би трябвало да е Сторно операция. Желаете ли продължение?",
                                                      Resources.Dictionary.GetResource("strWarning"),
                                                      MIMessageBox.MIMessageBoxButtons.YesNo,
                                                      MIMessageBox.MIMessageBoxIcon.Warning)) = MIMessageBox.DialogResult.Yes Then
                                    Exit For
                                Else
                                    Return
                                End If
                            End If
                        Next
                    End If
                End If

                ' TransferPriceOut is set through a local copy of the options, and the whole value
                ' is assigned back before Save reads it.
                Dim options As operations.TOperationOptions = m_operation.Options
                options.TransferPriceOut = mnuTransferPriceOut.Checked
                m_operation.Options = options
                m_operation.Save(False)


                ' create unique sale number of FP
                m_ECRData = m_operation.GetECRReceiptDataFromOperation(RefundParams)
                m_ECRData.SourceDocs(0).Acct = m_operation.DocNumber

                If m_operation.Config.FiscalReceiptCalculationMode <> TFiscalReceiptCalculationMode.ByTotalAmounts AndAlso
                 (m_operation.Config.Country = TCountry.Bulgaria And
                 IsSUPTOOperation(False)) Then
                    If m_ECRData Is Nothing Then
                        m_ECRData = m_operation.GetECRReceiptDataFromOperation(RefundParams)
                    End If
                    ' A new unique sale number comes from Regulation18 only in Bulgaria, outside
                    ' the ByTotalAmounts mode, when IsSUPTOOperation(False) holds. Otherwise the
                    ' number from the refund dialog is kept.
                    Dim regulation As New Regulation18(m_operation.DatabaseApplication, m_operation.Config, FPPrint, m_ECRData, m_operation.OperatorID, 0, True)
                    m_UniqueSaleNumber = regulation.GetNextUniqueSaleNumber
                    regulation = Nothing
                End If

                ' Whichever path produced it, the unique sale number is stored on the first source
                ' document.
                m_ECRData.SourceDocs(0).UniqueSerialNumber = m_UniqueSaleNumber
            Else
                Return
            End If

        Catch exM As DatabaseConnectionException
            ' Each handler logs or reports the error, shows a message and returns; the Finally
            ' still runs.
            WriteError(exM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strNoConnection"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As DatabaseNoSpaceException
            ' Storage, corruption, replication-range and trigger errors roll back the open
            ' transaction before logging. A trigger error shows the database's own message text.
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strDatabaseSpaceIsFull"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As DatabaseCorruptedException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strDatabaseIsCorrupted"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As ReplicationIdentityRangeException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strReplicationIdentityRangeException"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As DatabaseTriggerMessageException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(exMM.Message,
                Resources.Dictionary.GetResource("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch ex As ConcurrencyException
            m_operation.DatabaseApplication.RollBackTransaction()
            ' Focus moves to the row and column that InvalidData points to before the concurrency
            ' message is shown.
            FocusOnCell(m_operation.InvalidData.RowIndex, m_operation.InvalidData.ColumnName)
            MIMessageBox.Show(m_operation.InvalidData.Message, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Return
        Catch ex As Exception
            m_operation.DatabaseApplication.RollBackTransaction()
            Telbebex.Controls.ErrorReport.ShowError(ex, "btnSave_Click", m_operation.GetResourceString("strOperSaveError"))
            Return
        Finally
            ' Runs on every exit from the first stage, including the early Returns. It restarts
            ' the draft timer stopped above and resets the status bar, with -1 for the progress
            ' percent.
            CommonModule.Busy(False)
            IsSavingStarted = False
            If Not draft Is Nothing Then
                draft.Timer.Start()
            End If
            Delegates.SetMDIStatus(String.Empty)
            Delegates.SetMDIPercent(-1)
        End Try

        ' Kept so the calculation mode can be restored after this stage may switch it to
        ' ByTotalAmounts.
        Dim currentCalculationMode As TFiscalReceiptCalculationMode = m_operation.Config.FiscalReceiptCalculationMode
        Try
            CommonModule.Busy(True)
            PostUpdatePrices()

            m_operation.TrackSourceDocumentChanges()

            ' Create documents with results
            If m_operation.PriceRulesConfirmed Then
                ' Runs only when price rules were confirmed and a flag requests a follow-up
                ' document. If both flags are set, the advance payment takes precedence.
                If createNewOperationFlag OrElse createAdvancedPaymentFlag Then
                    Dim result As ReportsResultStructure
                    If createAdvancedPaymentFlag Then
                        result = m_operation.GetNewOperationDataFromPriceRule(TOperType.AdvancePayment)
                    Else
                        result = m_operation.GetNewOperationDataFromPriceRule(TOperType.None)
                    End If
                    Delegates.CreateOperationFromReportResult(result)
                End If
            End If

            ' set fiscal receipt calculation mode to PaymentTax if exist return amounts in document
            If Len(m_operation.OperationTable.Compute("SUM(PriceOut)", "PriceOut < 0").ToString) > 0 AndAlso
                m_operation.OperType = TOperType.Sale Then
                m_operation.Config.FiscalReceiptCalculationMode = TFiscalReceiptCalculationMode.ByTotalAmounts
            End If

            ' Make BON
            If m_operation.OperState <> TOperationState.Edit Then
                ' An edit requests no receipt and is marked as having one, so the check below
                ' cannot roll it back.
                RequestPrintCashReceipt()
            Else
                m_operation.BONCreated = True
            End If

            ' interrupt operation on error 
            If Not m_operation.BONCreated AndAlso
                    mustPrintReceipt AndAlso
                    (m_operation.OperType = TOperType.Sale OrElse
                    m_operation.OperType = TOperType.TradeShop OrElse
                    m_operation.OperType = TOperType.AdvancePayment OrElse
                    m_operation.OperType = TOperType.AdvancedRefund OrElse
                    m_operation.OperType = TOperType.CreditNote OrElse
                    m_operation.OperType = TOperType.Refund) Then

                m_operation.DatabaseApplication.RollBackTransaction()
                MIMessageBox.Show(Resources.Dictionary.GetResource("strPrintError"),
                    Resources.Dictionary.GetResource("strWarning"),
                    MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Return
            End If
            m_operation.DatabaseApplication.CommitTransaction()

            ' base56 and transfer to invoice create  
            m_UniqueSaleNumber = String.Empty

            ' Credit notes and refunds issue their invoice before the calculation mode is
            ' restored, and all other types after it. Each type calls IssueInvoice exactly once.
            If m_operation.OperType = TOperType.CreditNote OrElse
               m_operation.OperType = TOperType.Refund Then
                IssueInvoice()
            End If
            m_operation.Config.FiscalReceiptCalculationMode = currentCalculationMode

            If m_operation.OperType <> TOperType.CreditNote AndAlso
                m_operation.OperType <> TOperType.Refund Then
                IssueInvoice()
            End If

            ' Uses printDocument from the payment dialogs and printAction from SetPrintAction.
            PrintOperation(printDocument, printAction)

            ' Print barcodes
            If mnuPrintBarcodes.Visible AndAlso mnuPrintBarcodes.Checked Then
                ' Barcodes print only when the menu item is both visible and checked.
                PrintBarcode()
            End If

            ' May close the form, which is why the Finally below checks m_operation for Nothing.
            ProcessOperationAfterSaveOperation()

        Catch exM As DatabaseConnectionException
            ' Errors here come after Save. The general handler reports them as a document-printing
            ' error rather than a save error.
            WriteError(exM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strNoConnection"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As DatabaseNoSpaceException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strDatabaseSpaceIsFull"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As DatabaseCorruptedException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strDatabaseIsCorrupted"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As ReplicationIdentityRangeException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(m_operation.GetResourceString("strReplicationIdentityRangeException"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch exMM As DatabaseTriggerMessageException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(exMM, "OperationsForm.SaveOperation")
            MIMessageBox.Show(exMM.Message,
                Resources.Dictionary.GetResource("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return
        Catch ex As Exception
            m_operation.DatabaseApplication.RollBackTransaction()
            Telbebex.Controls.ErrorReport.ShowError(ex, "PrintDocuments", m_operation.GetResourceString("strErrorPrintingDocument"))
            Return
        Finally
            ' A saved edit closes the form, which clears m_operation; the mode was restored before.
            If m_operation IsNot Nothing Then m_operation.Config.FiscalReceiptCalculationMode = currentCalculationMode
            CommonModule.Busy(False)
            Delegates.SetMDIStatus(String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Drops lines whose quantity is zero, but only when the menu option is checked and at least
    ''' one line with a good would remain.
    ''' </summary>
    Protected Sub RemoveZeroQuantities()
        If mnuWithoutZeroQuantities.Checked Then
            Dim rowList As New List(Of Integer)
            Dim goodrowcount As Integer = 0

            ' Walks backwards, so rowList holds indices in descending order, and each deletion
            ' leaves the indices still to be deleted unchanged.
            For i As Integer = m_operation.OperationTable.Rows.Count - 1 To 0 Step -1
                ' A magnitude below Double.Epsilon is treated as zero. Lines with GoodID 0 are
                ' never collected.
                If (Math.Abs(CDbl(m_operation.OperationTable.Rows(i)("Quantity"))) < Double.Epsilon) AndAlso (CInt(m_operation.OperationTable.Rows(i)("GoodID")) <> 0) Then
                    rowList.Add(i)
                ElseIf CInt(m_operation.OperationTable.Rows(i)("GoodID")) = 0 Then
                    ' Counts at most one line without a good, however many exist.
                    goodrowcount = 1
                End If
            Next

            ' With 5 rows, 2 of them zero and 1 without a good, 5 differs from 3, so the 2 rows
            ' are removed. With 3 rows made of 2 zero and 1 without a good, 3 equals 3, so nothing
            ' is removed and the document keeps its lines.
            If m_operation.OperationTable.Rows.Count <> rowList.Count + goodrowcount AndAlso rowList.Count <> 0 Then
                Dim needToRemoveZeroQuantities As Boolean = True
                ' The user is asked only when WarningSaveChanges is set, and the default button is
                ' No. Without that setting the rows are removed silently.
                If m_operation.Config.WarningSaveChanges Then
                    If MIMessageBox.Show(String.Format(Resources.Dictionary.GetResource("strWarningRemoveZeroQuantities"), rowList.Count),
                                       m_operation.GetResourceString("strWarning"),
                                       MIMessageBox.MIMessageBoxButtons.YesNo,
                                       MIMessageBox.MIMessageBoxIcon.Question,
                                       MIMessageBox.MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.No Then
                        needToRemoveZeroQuantities = False
                    End If
                End If

                If needToRemoveZeroQuantities Then
                    ' List-change events are suppressed during the deletions, and a single reset
                    ' refreshes the grid afterwards.
                    BindingSourceOperations.RaiseListChangedEvents = False
                    For Each i As Integer In rowList
                        m_operation.DeleteOperationRow(i)
                    Next
                    BindingSourceOperations.RaiseListChangedEvents = True
                    BindingSourceOperations.ResetBindings(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called after a successful commit. It either closes the form or clears it and prepares state
    ''' for the next operation.
    ''' </summary>
    Protected Overridable Sub ProcessOperationAfterSaveOperation()
        ' Edits, autosaved drafts and active-list items close the form instead of starting a new
        ' document. ClosingFlag is cleared first.
        If (m_operation.OperState = TOperationState.Edit) OrElse (m_operation.OperState = TOperationState.AutoSaveDraft) OrElse (m_operation.OperType = TOperType.otActiveOperationsListItem) Then
            ClosingFlag = False
            Me.Close()
            Return
        End If

        ' Deliveries open the inbound control before the operation is cleared.
        If m_operation.OperType = TOperType.Delivery Then
            m_operation.OpenInboundControl()
        End If

        ' The grid leaves its current cell while the rows are there: Mono keeps it when the rows are
        ' cleared, and leaving it later (unbinding in Dispose) finds no row. The new empty row then takes it, so a key
        ' pressed in the grid (Ctrl+F4) has its row.
        dgView.CurrentCell = Nothing
        m_operation.ClearOperation()
        If dgView.Rows.Count > 0 Then dgView.CurrentCell = dgView.Rows(0).Cells("Name")
        Me.ClearControls()

        ' Customer contact and tax data are reset, so they do not carry into the next document.
        customerEmail = String.Empty
        customerPhone = String.Empty
        customerTaxNumber = String.Empty

        ' The note form is created once and reused. If it still holds a note, the button is shown
        ' in bold and the note is copied to the new operation.
        If frmNote Is Nothing Then
            frmNote = New NoteForm(m_operation.OperType, m_operation.DatabaseApplication, m_operation.Config.Country, Nothing, Nothing, Nothing)
        End If
        If frmNote.HasNote Then
            btnNote.Font = New Font(btnNote.Font, FontStyle.Bold)
            m_operation.DocNote = frmNote.Note
        Else
            btnNote.Font = New Font(btnNote.Font, FontStyle.Regular)
        End If

        ' The note button is enabled only for Russia. Touch-screen mode always starts with an
        ' empty note.
        btnNote.Enabled = m_operation.Config.Country = TCountry.Russia
        If isTouchScreen Then
            m_operation.DocNote = String.Empty
        End If

        ' The form returns to the New state for the next document, except for autosaved drafts.
        If m_operation.OperState <> TOperationState.AutoSaveDraft Then
            m_operation.OperState = TOperationState.New
        End If


        ' The fiscal print channel is rebuilt from current configuration, matching the selection
        ' in SaveOperation.
        Select Case m_operation.Config.FPPrintSource
            Case TPrintReceiptSource.PrintToFPServerOld
                FPPrint = New PrintToFPServerOld(m_operation.DatabaseReplication, m_operation.Config)
            Case TPrintReceiptSource.PrintToFPManagerNew
                FPPrint = New PrintToFPManagerNew(m_operation.DatabaseReplication, m_operation.Config)
            Case TPrintReceiptSource.PrintToDeviceManager
                FPPrint = New PrintToDeviceManager(m_operation.DatabaseReplication, m_operation.Config)
            Case TPrintReceiptSource.PrintToSmartPrinter
                FPPrint = New PrintToSmartPrinter(m_operation.DatabaseReplication, m_operation.Config)
            Case Else
                FPPrint = Nothing
        End Select

        ' The saved operation's draft file is deleted, and a new file is started for the next one.
        If Not draft Is Nothing Then
            draft.DeleteFile()
            draft.CreateNewFile()
        End If

    End Sub

#End Region

End Class
End Namespace
