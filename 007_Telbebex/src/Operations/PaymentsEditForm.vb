' Shows and edits the payment rows of a Payments object and reports back what the user chose. The
' constructor works out the debt and any advance balance and pre-fills the paid sum. Load then
' sets captions, the days and date fields and the receipt checkbox rules. As the user edits, the
' text, date and combo handlers write amounts, dates and payment types straight into
' editPayment.PaymentTable and recompute the remaining amount. In the multi-document and deduction
' modes, the paid amount and type are held in globalPaidSum and globalPaidType until btnOK_Click
' apportions them. Many assignments to control text raise other handlers, so the order of steps in
' the constructor and in Load matters.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math
Imports System.ComponentModel
Imports Telbebex.Controls
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Security
Imports System.Text.RegularExpressions
Imports Telbebex.WarehousePro.Entities

Namespace Operations
Partial Public Class PaymentsEditForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Copied from chbPrintDocument only in btnOK_Click, so PrintDocument reads False until the
    ''' user confirms.
    ''' </summary>
    Private m_printDocument As Boolean
    ''' <summary>
    ''' Nothing until the PrintReceipt setter or btnOK_Click assigns it, so callers can tell "not
    ''' chosen" from False.
    ''' </summary>
    Private _printReceipt As Boolean?

    ''' <summary>
    ''' The payment whose PaymentTable rows every handler reads and rewrites in place. Only the
    ''' Payments constructors set it; the parameterless constructor leaves it Nothing.
    ''' </summary>
    Private editPayment As Payments

    ''' <summary>
    ''' Country-specific number format from GetSumFormatByCountry, applied to every amount shown in
    ''' a text box.
    ''' </summary>
    Private SumFormat As String
    ''' <summary>
    ''' True while tbPayDate_KeyDown writes tbDays, so tbDays_TextChanged does not turn the day
    ''' count back into a date and call ChangeEnddate a second time.
    ''' </summary>
    Private FromPayDate As Boolean = False
    Private FromDays As Boolean = False

    ''' <summary>
    ''' In the MultipleDocuments and Deduction modes there is no single row to hold the typed
    ''' amount, so it is kept here. CalcChange subtracts it from the debt, and btnOK_Click
    ''' apportions it. It stays zero in SingleDocument mode.
    ''' </summary>
    Private globalPaidSum As Double = 0.0
    ''' <summary>
    ''' Payment method of the selected type in the group modes, set by
    ''' cbPaymentType_SelectedIndexChanged. Deduction passes it to ApportionDeductedAmount plus one.
    ''' </summary>
    Private globalPaidType As TPaymentType = 0
    ''' <summary>
    ''' Signed advance balance of the partner, rounded to 2 places; it stays zero for operation
    ''' types that take no advance.
    ''' </summary>
    Private advancePayment As Double
    ''' <summary>
    ''' Absolute advance amount actually applied. The constructor caps it at the debt, and
    ''' cbApplyAdvancePayment_CheckedChanged writes it into the advance row pair.
    ''' </summary>
    Private absAdvancedPayment As Double
    ''' <summary>
    ''' Set only by CalcDebt in Deduction mode as minus the sign of the signed total: 1 means the
    ''' partner is overpaid, -1 means there is debt, 0 means the total is zero.
    ''' </summary>
    Private deductionSign As Integer
    ''' <summary>
    ''' Set by the two-argument constructor only after the main constructor has run. The
    ''' tbPaidSum.Text assignments made during construction therefore still see False.
    ''' </summary>
    Private isPOSMode As Boolean
    ''' <summary>
    ''' Created only for Russia by ChangeFormLayout; otherwise it is Nothing, which is why every use
    ''' sits behind a Russia check.
    ''' </summary>
    Private cmbCurrency As MIComboBox
    Private tbRemainingDefaultCurrency As MITextBox
    ''' <summary>
    ''' Set through IsImportProcessing and read in Load, so it has to be assigned before the form is
    ''' shown.
    ''' </summary>
    Private m_isImportProcessing As Boolean
    ''' <summary>
    ''' Set through HasSetPartnerName. When True, Load shows m_partnerName in the group modes
    ''' instead of looking the name up.
    ''' </summary>
    Private m_hasSetPartnerName As Boolean

    ''' <summary>
    ''' Builds the form without InitializeComponent and without a payment; handlers that read
    ''' editPayment need the constructor that takes Payments.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currPayment As Payments)
        MyBase.New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
        ' editPayment must be assigned before ChangeFormLayout and CalcDebt, because both read its
        ' Config and PaymentTable.
        editPayment = currPayment
        ' Runs before any tbPaidSum.Text assignment. For Russia, tbPaidSum_TextChanged reads
        ' cmbCurrency, which this call creates.
        ChangeFormLayout()
        ' Taken once, before AddAdvancePayment adds rows. In Deduction mode it also sets
        ' deductionSign and the warning label.
        Dim currDebt As Double = CalcDebt()

        advancePayment = 0
        SumFormat = GetSumFormatByCountry(currPayment.Config.Country)

        ' Later lines read Rows(0) without this check, so construction needs at least one payment
        ' row. Only the listed operation types can draw on an advance balance.
        If currPayment.PaymentTable.Rows.Count > 0 Then
            Select Case CType(currPayment.PaymentTable.Rows(0)("OperType"), TOperType)
                Case TOperType.ControlExpenses, TOperType.ControlIncome, TOperType.SalesNP, TOperType.Dividend
                    ' The partner's advance balance is rounded to 2 places. Its absolute value is
                    ' the amount that could be offset against this debt.
                    advancePayment = MIRound(currPayment.GetAdvancePaymentBalance(currPayment.PaymentTable.Rows(0)("PartnerID")), 2)
                    absAdvancedPayment = Abs(advancePayment)

                Case Else
                    tbAdvanceSum.Text = "NA"
                    tbAdvanceSum.Enabled = False
                    lblAdvanceSum.Enabled = False
                    cbApplyAdvancePayment.Enabled = False
            End Select
        End If
        tbDebtSum.Text = Format(currDebt, SumFormat)

        ' Balance and due come from the database for the first row's partner. Load hides them
        ' again in the group modes.
        tbTotalBalance.Text = Format(currPayment.CalculatePartnerBalanceFromDatabase(currPayment.PaymentTable.Rows(0).Item("PartnerID")), SumFormat)
        tbTotalDue.Text = Format(currPayment.CalculatePartnerDueFromDatabase(currPayment.PaymentTable.Rows(0).Item("PartnerID"), currPayment.PaymentTable.Rows(0).Item("OperType")), SumFormat)
        ' Pays per invoice: the paid amount defaults to the whole debt. SingleDocument stores it
        ' in the last row's Qtty; the group modes keep it in globalPaidSum. The tbPaidSum
        ' assignment after this block raises tbPaidSum_TextChanged, which stores it again.
        If editPayment.Config.PaymentMethod = Configuration.TPaymentMethod.PaymentPerInvoice Then 'по фактура
            Select Case editPayment.PaymentCalculationMode
                Case Payments.CalculationMode.SingleDocument
                    editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 1)("Qtty") = currDebt
                Case Else
                    globalPaidSum = currDebt
            End Select
            tbPaidSum.Text = Format(currDebt, SumFormat)
        Else
            tbPaidSum.Text = Format(0, SumFormat)
        End If

        ' Advance offsetting is offered only when a single document is paid.
        If editPayment.PaymentCalculationMode <> Payments.CalculationMode.SingleDocument Then
            tbAdvanceSum.Text = "NA"
            tbAdvanceSum.Enabled = False
            lblAdvanceSum.Enabled = False
            cbApplyAdvancePayment.Enabled = False
        Else
            If absAdvancedPayment > 0 Then
                ' Example: with a debt of 100 and an advance of 150, 100 is applied,
                ' absAdvancedPayment drops to 100 and nothing is left to pay. With an advance of
                ' 30, 30 is applied and, per invoice, 70 is pre-filled.
                If absAdvancedPayment >= currDebt Then
                    editPayment.AddAdvancePayment(currDebt)
                    absAdvancedPayment = currDebt
                    tbPaidSum.Text = Format(0, SumFormat)
                Else
                    editPayment.AddAdvancePayment(absAdvancedPayment)
                    If editPayment.Config.PaymentMethod = Configuration.TPaymentMethod.PaymentPerInvoice Then 'по фактура
                        tbPaidSum.Text = Format(currDebt - absAdvancedPayment, SumFormat)
                    Else
                        tbPaidSum.Text = Format(0, SumFormat)
                    End If
                End If
                tbAdvanceSum.Text = Format(absAdvancedPayment, SumFormat)
            Else
                ' When no advance is applied the field shows zero, which replaces the "NA" set
                ' above for operation types that take no advance.
                If advancePayment <= 0 Then
                    tbAdvanceSum.Text = Format(0, SumFormat)
                End If
            End If
        End If

        ' Computed after the advance rows are added, so the remaining amount accounts for them.
        tbRemaining.Text = Format(CalcChange(), SumFormat)

        ' Binding the payment types raises cbPaymentType_SelectedIndexChanged, which writes the
        ' type into the rows.
        FillPaymentTypes()

        ' If this changes the checkbox state, cbApplyAdvancePayment_CheckedChanged runs and
        ' rewrites the advance rows and the paid sum.
        cbApplyAdvancePayment.Checked = editPayment.Config.AutoPrepaid
    End Sub

    Public Sub New(ByVal currPayment As Payments, ByVal posMode As Boolean)
        ' The main constructor runs fully first, so isPOSMode is False throughout it.
        Me.New(currPayment)
        isPOSMode = posMode
    End Sub

    Private Sub PaymentsEditForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets captions by mode: one document shows the first row's partner; group payments show a
        ' group title and hide the balance and due fields.
        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.SingleDocument
                SetHelpKeyword(Me, Dictionary.GetResource("strPaymentToolbar"))
                lblPartner.Text = editPayment.PaymentTable.Rows(0)("PartnerName").ToString()
                ' Product income hides the partner caption.
                If CInt(editPayment.PaymentTable.Rows(0)("OperType")) = TOperType.ProductIncome Then
                    lblPartner.Visible = False
                Else
                    lblPartner.Visible = True
                End If
            Case Payments.CalculationMode.MultipleDocuments, Payments.CalculationMode.Deduction
                '1 = Payments.CalculationMode.MultipleDocuments, 
                '2 = Payments.CalculationMode.Deduction
                Me.Text = Dictionary.GetResource("strGroupPayments")
                SetHelpKeyword(Me, Dictionary.GetResource("strGroupPayments"))
                ' A caller that set HasSetPartnerName supplies the caption through PartnerName;
                ' otherwise the name of the first row's partner is looked up.
                If m_hasSetPartnerName Then
                    lblPartner.Text = m_partnerName
                Else
                    lblPartner.Text = editPayment.GetPartnerDisplayName(editPayment.PaymentTable.Rows(0)("PartnerID"))
                End If
                lblTotalBalance.Visible = False
                tbTotalBalance.Visible = False
                lblTotalDue.Visible = False
                tbTotalDue.Visible = False
        End Select

        ' Uses the same file name as the Save call in PaymentsEditForm_Closed, so the saved state
        ' carries over to the next time the form opens.
        Serialization.Restore("PaymentEditForm1.dat", Me, chbPrintDocument)
        chbPrintReceipt.Text = Dictionary.GetResource("mnuPrintReceipt.Text")

        If isPOSMode Then
            lblRemaining.Text = Dictionary.GetResource("strMoneyChange")
        End If

        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.Deduction
                ' "Deduction from %1s" is moved to Payment Warning field
                lblOperation.Text = String.Empty
            Case Else
                ' Import processing replaces the operation name with a fixed caption.
                lblOperation.Text = If(m_isImportProcessing, Dictionary.GetResource("mnuOperManagementImportProcessing.Text"), editPayment.PaymentTable.Rows(0)("OperName").ToString())
        End Select

        ' Assigning tbDays.Text raises tbDays_TextChanged, which moves the end date and, for a
        ' positive day count, zeroes the paid sum.
        If editPayment.paymentDaysFlag Then
            tbDays.Text = editPayment.PaymentTable.Rows(0)("PaymentDays").ToString()
        End If

        If editPayment.PaymentCalculationMode = Payments.CalculationMode.SingleDocument AndAlso
            CLng(editPayment.PaymentTable.Rows(0)("Acct")) > 0 Then
            ' The document number is padded to ten digits, so 42 becomes "0000000042".
            lblOperation.Text += " " & Dictionary.GetResource("strNo") & " " & Format(CLng(editPayment.PaymentTable.Rows(0)("Acct")), "0000000000")
        End If

        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.SingleDocument
                ' The calculation of days for overdue payments
                tbPayDate.Text = CDate(editPayment.PaymentTable.Rows(0)("EndDate")).ToString("d", SystemDTFI)
                tbPayDate.Tag = CDate(editPayment.PaymentTable.Rows(0)("EndDate")).ToShortDateString()
                ' Overwrites any stored day count with the days from statusBarTag to EndDate. This
                ' again goes through tbDays_TextChanged, which adds those days to the first row's
                ' CurrentDate.
                tbDays.Text = CalculateDays()
            Case Else
                tbPayDate.Enabled = True
                tbDays.Enabled = True
                chbPrintDocument.Enabled = True
        End Select

        ' Falls back to the first payment type when the binding left no selection.
        If cbPaymentType.SelectedIndex < 0 Then
            cbPaymentType.SelectedIndex = 0
        End If

        ' Receipt printing rules: with no print source the option is off and locked. In Bulgaria
        ' under regulation 18 it is forced on, except CPCPayment, which is forced off. Outside
        ' regulation 18 only CPCPayment is forced off.
        If editPayment.Config.FPPrintSource = Configuration.TPrintReceiptSource.None Then
            chbPrintReceipt.Checked = False
            chbPrintReceipt.Enabled = False
        Else
            If editPayment.Config.Country = TCountry.Bulgaria Then
                If editPayment.Config.isRegulation18 Then
                    Select Case editPayment.OperationType
                        Case TOperType.CPCPayment
                            chbPrintReceipt.Checked = False
                            chbPrintReceipt.Enabled = False
                        Case Else
                            chbPrintReceipt.Checked = True
                            chbPrintReceipt.Enabled = False
                    End Select
                Else
                    If editPayment.OperationType = TOperType.CPCPayment Then
                        chbPrintReceipt.Checked = False
                        chbPrintReceipt.Enabled = False
                    End If
                End If
            End If
            ' EU partners whose Note2 starts with "OSS=" cannot have a receipt printed.
            If CountryIsInEU(editPayment.Config.Country) Then
                Dim sql As String = "SELECT Note2 FROM Partners WHERE ID = ?"
                Dim note As Object = editPayment.DbApplication.ExecuteScalar(sql, editPayment.PaymentTable.Rows(0)("PartnerID"))
                ' IIf evaluates both arguments. A Nothing or null result from ExecuteScalar is matched as
                ' an empty string.
                If Regex.Match(CStr(IIf(note Is Nothing OrElse IsDBNull(note), String.Empty, note)), "^OSS\=(.*)").Success Then
                    chbPrintReceipt.Checked = False
                    chbPrintReceipt.Enabled = False
                End If
            End If
        End If

        ' The filter finds no rows when every row is ControlExpenses or Dividend. In that case
        ' receipts are off, the advance is unchecked and days are reset. Unchecking raises
        ' cbApplyAdvancePayment_CheckedChanged, which zeroes the advance rows.
        If editPayment.PaymentTable.Select("OperType <> " & TOperType.ControlExpenses &
                                           " AND OperType <> " & TOperType.Dividend).Length = 0 Then

            chbPrintReceipt.Checked = False
            chbPrintReceipt.Enabled = False
            cbApplyAdvancePayment.Checked = False
            tbDays.Text = 0

            If editPayment.paymentDaysFlag Then
                tbDays.Text = editPayment.PaymentTable.Rows(0)("PaymentDays").ToString()
            End If

        End If

        ' The print-document option is hidden for product income.
        If editPayment.OperationType = TOperType.ProductIncome Then
            chbPrintDocument.Visible = False
        Else
            chbPrintDocument.Visible = True
        End If

        LocalizeControlsByLanguage()
    End Sub

    Private Sub PaymentsEditForm_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Saves the payment type and the print-document choice under the file name that Load
        ' restores from.
        Telbebex.Common.Serialization.Save("PaymentEditForm1.dat", Me, cbPaymentType, chbPrintDocument)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Date errors block confirmation. An amount that fails ValidatePaidAmount only asks for
        ' confirmation, with No as the default button.
        If Not editPayment.ValidatePaymentDates() Then
            MIMessageBox.Show(Dictionary.GetResource("strPaymentDatesMessage"), Dictionary.GetResource("strWarning"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If (Not editPayment.ValidatePaidAmount()) Then

            If MIMessageBox.Show(Dictionary.GetResource("strTooLargeAmountConfirmation"), Dictionary.GetResource("strWarning"),
                                 MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question,
                                 MIMessageBox.MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.No Then Exit Sub

        End If

        ' tbPaidSum holds text already formatted by its Validating handler.
        editPayment.GroupPaidAmount = CDbl(tbPaidSum.Text)
        m_printDocument = chbPrintDocument.Checked
        _printReceipt = chbPrintReceipt.Checked

        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.MultipleDocuments
                ' Multiple documents are apportioned only when both the paid amount and the debt
                ' are positive.
                If Not (globalPaidSum <= 0 Or CalcDebt() <= 0) Then
                    editPayment.ApportionPaidAmount(globalPaidSum, globalPaidType)
                End If
            Case Payments.CalculationMode.Deduction
                ' CalcDebt is called again here, which also refreshes deductionSign before the
                ' apportioning uses it. Any overpayment comes back through the ByRef argument.
                If globalPaidSum >= 0 Then
                    Dim overpayment As Double = 0
                    editPayment.ApportionDeductedAmount(CalcDebt(), globalPaidSum, CInt(globalPaidType) + 1, deductionSign, overpayment)
                    If overpayment > 0 Then ' Offset overpayment as advance payment
                        If MIMessageBox.Show(String.Format(Dictionary.GetResource("strConfirmOverpaymentAsAdvancePayment"),
                                                           Format(overpayment, "0.00"), editPayment.GetDefaultCurrency()),
                               Dictionary.GetResource("strWarning"),
                               MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                            ' If the user agrees, the overpayment is recorded as a cash advance
                            ' for the first row's partner.
                            editPayment.AdvancePayment(overpayment, TPaymentType.Cash, 1, editPayment.PaymentTable.Rows(0)("PartnerID"), 0, 0, 0, True)
                        End If
                    End If
                End If
            Case Payments.CalculationMode.SingleDocument
                '			Do nothing
        End Select

        ' For Russia the selected currency's ID is stored as the transaction number; elsewhere the
        ' card number text is used.
        If (editPayment.Config.Country = TCountry.Russia) Then
            editPayment.SetTransactionNumber(CType(cmbCurrency.SelectedItem, WarehousePro.Entities.Currency).CurrencyID.ToString())
        Else
            editPayment.SetTransactionNumber(tbCardNumber.Text)
        End If

        ' Every row gets the display text of the chosen payment type.
        For Each row As DataRow In editPayment.PaymentTable.Rows
            row("PayType") = cbPaymentType.Text
        Next row

        ' Setting DialogResult closes the modal form and reports OK to the caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cbPaymentType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPaymentType.SelectedIndexChanged
        ' The group modes only remember the method of the selected type, taken from the first
        ' column of the selected row view. A single document writes the type ID into its last row
        ' at once.
        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.MultipleDocuments, Payments.CalculationMode.Deduction
                globalPaidType = CType(editPayment.GetPaymentMethod(CInt(CType(cbPaymentType.SelectedItem, System.Data.DataRowView).Row.ItemArray(0).ToString())), TPaymentType)
            Case Else
                editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 1)("Type") = cbPaymentType.SelectedValue
                ' When more than three rows exist and the second-last is the advance row, the
                ' advance pair before the last row gets the same type.
                If editPayment.PaymentTable.Rows.Count > 3 AndAlso
                    CInt(editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 2)("OperType")) = TOperType.AdvancedCPCPayment Then

                    editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 2)("Type") = cbPaymentType.SelectedValue
                    editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 3)("Type") = cbPaymentType.SelectedValue
                End If

                ' The transaction number box is enabled only for card, check and voucher methods.
                Select Case editPayment.GetPaymentMethod(CInt(cbPaymentType.SelectedValue))
                    Case TPaymentType.Card, TPaymentType.Check, TPaymentType.Voucher
                        tbCardNumber.Enabled = True
                    Case Else
                        tbCardNumber.Enabled = False
                End Select
        End Select
    End Sub


    Private Sub cbApplyAdvancePayment_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbApplyAdvancePayment.CheckedChanged
        ' Runs only for operation types that take advances and only in SingleDocument mode. It can
        ' fire during construction, before editPayment is set.
        If editPayment Is Nothing OrElse editPayment.PaymentTable Is Nothing Then Exit Sub
        If editPayment.PaymentTable.Rows.Count > 0 Then
            Select Case CType(editPayment.PaymentTable.Rows(0)("OperType"), TOperType)
                Case TOperType.ControlExpenses, TOperType.ControlIncome, TOperType.SalesNP, TOperType.Dividend
                Case Else
                    Exit Sub
            End Select
        End If

        If editPayment.PaymentCalculationMode <> Payments.CalculationMode.SingleDocument Then
            Exit Sub
        End If
        If cbApplyAdvancePayment.Checked Then
            'store remaining advance payment value as paid sum
            For i As Integer = 0 To editPayment.PaymentTable.Rows.Count - 1
                If CInt(editPayment.PaymentTable.Rows(i)("OperType")) = TOperType.AdvancedCPCPayment Then

                    editPayment.PaymentTable.Rows(i)("Qtty") = absAdvancedPayment
                    editPayment.PaymentTable.Rows(i - 1)("Qtty") = absAdvancedPayment
                    tbAdvanceSum.Text = Format(absAdvancedPayment, SumFormat)
                    Exit For
                End If
            Next i

            ' Example: a debt of 100 with a 30 advance leaves 70 to pay per invoice. Unchecking
            ' zeroes the pair and restores 100.
            If editPayment.Config.PaymentMethod = Configuration.TPaymentMethod.PaymentPerInvoice Then
                tbPaidSum.Text = Format(CalcDebt() - absAdvancedPayment, SumFormat)
            End If
        Else
            For i As Integer = 0 To editPayment.PaymentTable.Rows.Count - 1
                If CInt(editPayment.PaymentTable.Rows(i)("OperType")) = TOperType.AdvancedCPCPayment Then

                    editPayment.PaymentTable.Rows(i)("Qtty") = 0
                    editPayment.PaymentTable.Rows(i - 1)("Qtty") = 0

                    tbAdvanceSum.Text = Format(0, SumFormat)
                    Exit For
                End If
            Next i

            If editPayment.Config.PaymentMethod = Configuration.TPaymentMethod.PaymentPerInvoice Then
                tbPaidSum.Text = Format(CalcDebt(), SumFormat)
            End If
        End If

        ' Recomputed in both branches, because the row Qtty values just changed.
        tbRemaining.Text = Format(CalcChange(), SumFormat)
    End Sub

    Private Sub TextBoxes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDebtSum.KeyDown, tbRemaining.KeyDown, tbPayDate.KeyDown
        ' Swallowing keys makes these boxes read-only. tbPayDate also has tbPayDate_KeyDown, which
        ' still runs and opens the calendar on F4.
        e.Handled = True
    End Sub

    Private Sub TextBoxes_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDebtSum.KeyPress, tbRemaining.KeyPress, tbPayDate.KeyPress
        e.Handled = True
    End Sub

    Private Sub TextBoxes_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDebtSum.GotFocus, tbRemaining.GotFocus, tbAdvanceSum.GotFocus
        ' Focus is sent on to the paid sum, so these display-only boxes cannot be edited.
        tbPaidSum.Focus()
    End Sub

    Private Sub TextBoxes_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbDebtSum.Validating, tbRemaining.Validating, tbPaidSum.Validating
        ' Each box is normalized to SumFormat when focus leaves it, so later CDbl and
        ' MINumericParse calls see a uniform number.
        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim dSum As Double
        MINumericParse(tb.Text, dSum)
        tb.Text = Format(dSum, SumFormat)
    End Sub

    Private Sub tbPaidSum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPaidSum.TextChanged
        Dim dSum As Double
        MINumericParse(tbPaidSum.Text, dSum)

        ' SingleDocument writes the amount into the last row. The group modes keep it in
        ' globalPaidSum.
        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.SingleDocument  'SingleDocument
                ' The receipt amount is the typed amount, even when POS mode caps the row amount
                ' below it.
                editPayment.CashReceiptPaidAmount = dSum
                Dim payAmount As Double = dSum
                Dim salesAmount As Double

                ' Example in POS mode: a sale of 80 paid with 100 stores 80 in the row and shows
                ' 20 as change.
                If isPOSMode Then
                    salesAmount = editPayment.PaymentTable.Rows(0)("Qtty")
                    payAmount = Min(salesAmount, dSum)
                End If

                ' Russian amounts are typed in the selected currency. The row stores them
                ' multiplied by the exchange rate, and the remaining amounts come from
                ' RefreshRemainingBalance.
                If editPayment.Config.Country = TCountry.Russia Then
                    If Not cmbCurrency.SelectedItem Is Nothing Then
                        Dim currencyRate As Double = CType(cmbCurrency.SelectedItem, WarehousePro.Entities.Currency).ExchangeRate
                        editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 1)("Qtty") = payAmount * currencyRate
                        RefreshRemainingBalance(currencyRate)
                    End If
                Else
                    editPayment.PaymentTable.Rows(editPayment.PaymentTable.Rows.Count - 1)("Qtty") = payAmount
                    If isPOSMode Then
                        tbRemaining.Text = Format(dSum - salesAmount, SumFormat)
                    Else
                        tbRemaining.Text = Format(CalcChange(), SumFormat)
                    End If
                End If

            Case Else   'MultipleDocuments, Deduction
                globalPaidSum = dSum
                tbRemaining.Text = Format(CalcChange(), SumFormat)
        End Select
    End Sub

    Private Sub tbDays_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDays.TextChanged
        Dim dCountDays As Integer = 0

        ' Skipped while the calendar path is writing tbDays, so that the date chosen there is
        ' kept.
        If Not FromPayDate Then
            FromDays = True
            Dim dDays As Double
            MINumericParse(tbDays.Text, dDays)
            ' The Double is rounded to Integer, so 2.6 days becomes 3.
            dCountDays = dDays
            ' Negative counts are clamped to 0. Rewriting the text re-enters this handler with
            ' "0".
            If dCountDays < 0 Then
                dCountDays = 0
                tbDays.Text = "0"
                tbDays.Focus()
            End If
            ' The pay date is the first row's CurrentDate plus the days, so 10 days moves it ten
            ' days on. ChangeEnddate receives it as a short date string.
            Dim payDate As Date = CDate(editPayment.PaymentTable.Rows(0)("CurrentDate")).AddDays(dCountDays)
            tbPayDate.Text = payDate.ToString("d", SystemDTFI)
            tbPayDate.Tag = payDate.Date.ToShortDateString()
            editPayment.ChangeEnddate(tbPayDate.Tag)
            ' A positive day count zeroes the paid sum.
            If dCountDays > 0 Then
                tbPaidSum.Text = "0.00"
            End If
            FromDays = False
        End If
    End Sub

    Private Sub tbPayDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPayDate.DoubleClick
        ' Double-clicking acts like pressing F4.
        Dim CalendarEventArg As New KeyEventArgs(Keys.F4)
        tbPayDate_KeyDown(sender, CalendarEventArg)
    End Sub

    Private Sub tbPayDate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbPayDate.KeyDown
        If e.KeyCode = Keys.F4 Then
            Dim frmTemp As CalendarForm
            frmTemp = New CalendarForm
            frmTemp.ShowDialog()
            If frmTemp.DialogResult = System.Windows.Forms.DialogResult.OK Then
                ' Text gets the calendar's display string and Tag the short date that
                ' ChangeEnddate receives.
                tbPayDate.Text = frmTemp.MyCalendar.SystemDate
                tbPayDate.Tag = frmTemp.MyCalendar.Date.ToShortDateString()
                tbPayDate.SelectAll()
                editPayment.ChangeEnddate(tbPayDate.Tag)
                ' FromPayDate stops tbDays_TextChanged from recomputing the date while tbDays is
                ' filled. A positive day count zeroes the paid sum.
                FromPayDate = True
                Dim iDays As Integer = CalculateDays()
                tbDays.Text = iDays.ToString
                If iDays > 0 Then
                    tbPaidSum.Text = "0.00"
                End If
                FromPayDate = False
            End If
            ' Forms shown with ShowDialog are not disposed on close, so the calendar is disposed
            ' here.
            frmTemp.Dispose()
        End If
    End Sub

    Private Sub OncmbCurrencySelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Russia only: the debt is shown in the selected currency as debt divided by the rate. A
        ' debt of 1000 at rate 50 shows 20.
        Dim selectedCurrency As WarehousePro.Entities.Currency = DirectCast(DirectCast(sender, MIComboBox).SelectedItem, WarehousePro.Entities.Currency)
        Dim currencyRate As Double = selectedCurrency.ExchangeRate
        Dim debt As Double = CalcDebt()
        tbDebtSum.Text = Format(debt / currencyRate, SumFormat)
        RefreshRemainingBalance(currencyRate)
    End Sub

#Region "Private implementations "

    Private Sub LocalizeControlsByLanguage()
        ' Vietnamese text for the days caption wraps to two lines, so the label is made 40 high
        ' and moved up 7 pixels.
        Select Case editPayment.Config.Language
            Case TLanguage.Vietnamese
                'Replaced a long text into 2 lines
                lblDays.Height = 40
                lblDays.Location = New Point(lblDays.Location.X, lblDays.Location.Y - 7)
        End Select
    End Sub

    Private Sub ChangeFormLayout()
        ' For Russia, a currency row is inserted below the payment caption. The remaining rows
        ' move down 24 pixels, and a second remaining box shows the amount in the default
        ' currency.
        If editPayment.Config.Country = TCountry.Russia Then
            Dim lblCurrAbbrev As New MILabel
            lblCurrAbbrev.Name = "lblCurrAbbrev.Text"
            lblCurrAbbrev.Location = New Point(lblPayment.Left, lblPayment.Top + 24)
            lblCurrAbbrev.Size = New Size(lblPayment.Width, 18)
            lblCurrAbbrev.Text = Dictionary.GetResource("lblCurrAbbrev.Text")
            cmbCurrency = New MIComboBox()
            cmbCurrency.Name = "cmbCurrency"
            cmbCurrency.DropDownStyle = ComboBoxStyle.DropDownList
            cmbCurrency.Location = New Point(tbPaidSum.Left, tbPaidSum.Top + tbPaidSum.Height + 4)
            cmbCurrency.Size = New Size(tbPaidSum.Width, 19)
            ' The handler is attached before DataSource is set, so binding the currencies may
            ' already raise it.
            AddHandler cmbCurrency.SelectedIndexChanged, AddressOf OncmbCurrencySelectedIndexChanged
            cmbCurrency.DisplayMember = "Name"
            cmbCurrency.ValueMember = "ID"
            cmbCurrency.DataSource = editPayment.GetAllCurrencies()
            Controls.Add(lblCurrAbbrev)
            Controls.Add(cmbCurrency)
            chbPrintDocument.Left = lblTransactionNo.Left
            chbPrintReceipt.Left = lblTransactionNo.Left
            lblDelimiter.Top += 24
            lblRemaining.Top += 24
            tbRemaining.Top += 24
            lblRemaining.TextAlign = ContentAlignment.MiddleRight
            Dim lblRemainingDefaultCurrency As New MILabel
            lblRemainingDefaultCurrency.Name = "lblRemainingDefaultCurrency"
            lblRemainingDefaultCurrency.Location = New Point(lblRemaining.Left - 40, lblRemaining.Top + lblRemaining.Height + 8)
            lblRemainingDefaultCurrency.Size = New Size(lblRemaining.Width + 40, lblRemaining.Height)
            ' Uses the caption of lblRemaining as it is now; Load may change that caption later
            ' for POS mode.
            lblRemainingDefaultCurrency.Text = lblRemaining.Text & " " & editPayment.GetDefaultCurrency()
            lblRemainingDefaultCurrency.TextAlign = ContentAlignment.MiddleRight
            tbRemainingDefaultCurrency = New MITextBox
            tbRemainingDefaultCurrency.Name = "tbRemainingDefaultCurrency"
            tbRemainingDefaultCurrency.TextAlign = HorizontalAlignment.Right
            tbRemainingDefaultCurrency.Location = New Point(tbRemaining.Left, tbRemaining.Top + tbRemaining.Height + 4)
            tbRemainingDefaultCurrency.Size = New Size(tbRemaining.Width, tbRemaining.Height)

            tbRemainingDefaultCurrency.Text = "0.00"

            ' The added box is not declared WithEvents, so the read-only key and focus handlers
            ' are attached by hand.
            AddHandler tbRemainingDefaultCurrency.KeyDown, AddressOf TextBoxes_KeyDown
            AddHandler tbRemainingDefaultCurrency.KeyPress, AddressOf TextBoxes_KeyPress
            AddHandler tbRemainingDefaultCurrency.GotFocus, AddressOf TextBoxes_GotFocus
            Controls.Add(lblRemainingDefaultCurrency)
            Controls.Add(tbRemainingDefaultCurrency)
        End If
    End Sub

    Private Function CalculateDays() As Integer
        ' Counts whole days from statusBarTag to the first row's EndDate; an end date five days
        ' earlier gives -5.
        Dim currentDate As Date = statusBarTag
        Dim paymentDate As Date = CDate(editPayment.PaymentTable.Rows(0)("EndDate"))
        Return (paymentDate - currentDate).Days
    End Function

    ''' <summary>
    ''' Appends a space and, if the partner caption is wider than 95% of the form, wraps it at
    ''' double height. It then centers the caption and spaces the two caption labels evenly above
    ''' tbDebtSum.
    ''' </summary>
    Private Sub FitCaptionLabels()
        Dim i As Integer
        'check if label fits in the form
        lblPartner.Text &= " "
        If lblPartner.Width > CInt(0.95 * Width) Then
            lblPartner.AutoSize = False
            lblPartner.Top = 0
            lblPartner.Width = 0.95 * Width
            lblPartner.Height = 2 * lblPartner.Height
        End If

        'IF THERE MORE SPACE, CENTER THE LABELS
        i = 0
        lblPartner.Left = CInt((Width - lblPartner.Width) / 2)
        ' Example: with tbDebtSum at 90 and labels 20 and 10 high, i is 20, so the partner caption
        ' sits at 20 and the operation caption at 60.
        i = CInt((tbDebtSum.Top - lblPartner.Height - lblOperation.Height) / 3)
        lblPartner.Top = i
        lblOperation.Top = 2 * i + lblPartner.Height
    End Sub

    ''' <summary>
    ''' Returns the unpaid amount for the current mode. Deduction mode also sets deductionSign and
    ''' switches the warning and operation labels, and every caller, including CalcChange, causes
    ''' those label changes.
    ''' </summary>
    Private Function CalcDebt() As Double
        Dim res As Double = 0
        Select Case editPayment.PaymentCalculationMode
            Case Payments.CalculationMode.SingleDocument
                For Each row As DataRow In editPayment.PaymentTable.Rows
                    ' A Mode -1 row replaces the total instead of adding to it, so only the last
                    ' such row counts, and only payments listed after it reduce it. Example: 100
                    ' followed by a saved payment of 30 gives 70. Rows whose ID is zero are not
                    ' subtracted.
                    If CInt(row("Mode")) = -1 Then
                        If CInt(row("OperType")) <> TOperType.AdvancedCPCPayment Then
                            res = CDbl(row("Qtty"))
                        End If
                    ElseIf CLng(row("ID")) <> 0 Then
                        res -= CDbl(row("Qtty"))
                    End If
                Next
            Case Payments.CalculationMode.MultipleDocuments
                For Each row As DataRow In editPayment.PaymentTable.Rows
                    ' Multiple documents add every Mode -1 amount and subtract every row that has
                    ' a nonzero ID.
                    If CInt(row("Mode")) = -1 Then
                        res += CDbl(row("Qtty"))
                    ElseIf CLng(row("ID")) <> 0 Then
                        res -= CDbl(row("Qtty"))
                    End If
                Next
            Case Payments.CalculationMode.Deduction
                Dim totalDebt As Double = 0
                For Each row As DataRow In editPayment.PaymentTable.Rows
                    Dim dvUnderDeduction As New DataView(editPayment.PaymentTable)
                    dvUnderDeduction.RowFilter = String.Format("Acct = " & CLng(row("Acct")))
                    totalDebt = 0

                    For Each rowView As DataRowView In dvUnderDeduction
                        If CInt(rowView("Mode")) = -1 Then
                            totalDebt += CDbl(rowView("Qtty"))
                        Else
                            totalDebt -= CDbl(rowView("Qtty"))
                        End If
                    Next

                    ' Each row is weighted by its Sign column before it is added or subtracted.
                    If CInt(row("Mode")) = -1 Then
                        res += CDbl(row("Qtty")) * CDbl(row("Sign"))
                    ElseIf CLng(row("ID")) <> 0 Then
                        res -= CDbl(row("Qtty")) * CDbl(row("Sign"))
                    End If
                    dvUnderDeduction.Dispose()
                Next
                ' Example: a signed total of 50 gives deductionSign -1 and a debt of 50. A total
                ' of -20 gives deductionSign 1, an amount of 20 and the overpayment warning.
                deductionSign = -Sign(res)
                res = Abs(res)

                If deductionSign = 1 Then ' overpayment
                    Dim partnerName As String = editPayment.GetPartnerDisplayName(editPayment.PaymentTable.Rows(0)("PartnerID"))
                    lblPaymentWarning.Text = String.Format(Dictionary.GetResource("strDeductionPaymentWarning"),
                                                           partnerName)
                    lblPaymentWarning.Visible = True
                    lblOperation.Visible = False
                Else
                    lblOperation.Visible = True
                    lblPaymentWarning.Visible = False
                End If
            Case Else
        End Select
        Return res
    End Function

    Private Function CalcChange() As Double
        Dim res As Double = 0

        ' A single document adds Qtty × Mode × -1 for each row, rounded to 2 places and skipping
        ' advance rows. A Mode -1 debt of 100 and a Mode 1 payment of 120 give -20. The group
        ' modes use debt minus globalPaidSum.
        If editPayment.PaymentCalculationMode = Payments.CalculationMode.SingleDocument Then
            For Each row As DataRow In editPayment.PaymentTable.Rows
                If CInt(row("OperType")) <> TOperType.AdvancedCPCPayment Then
                    res += MIRound(CDbl(row("Qtty")) * CInt(row("Mode")) * -1, 2)
                End If
            Next
        Else
            res = CalcDebt() - globalPaidSum
        End If
        Return res
    End Function

    Private Sub FillPaymentTypes()
        ' Setting DataSource already selects an item and raises cbPaymentType_SelectedIndexChanged
        ' before the preferred type is chosen below.
        Dim dtPaymentTypes As DataTable = editPayment.GetPaymentMethods

        cbPaymentType.Items.Clear()

        cbPaymentType.DisplayMember = "Name"
        cbPaymentType.ValueMember = "ID"
        cbPaymentType.DataSource = dtPaymentTypes

        Dim idPartner As Integer = editPayment.PaymentTable.Rows(0)("PartnerID")
        Dim idOperation As Integer = editPayment.ObjectID
        Dim ptCash As New PaymentTypes(editPayment.DbApplication, editPayment.DbApplication)
        ' Partner 1, or a first row flagged IsVeryUsed as -1, uses type 1; otherwise the partner's
        ' last type for this operation is used.
        Dim idPaymentType As Integer = If(idPartner = 1 OrElse CInt(editPayment.PaymentTable.Rows(0)("IsVeryUsed")) = -1, 1, editPayment.GetLastPaymentIDByPartnerID(idPartner, idOperation))
        Dim i As Integer = 0

        'From all of the payment types find the selected one and set it as the combo's current value
        For Each dr As DataRow In DirectCast(cbPaymentType.DataSource, DataTable).Rows
            If idPaymentType = CInt(dr("ID")) Then
                cbPaymentType.SelectedIndex = i
                Exit For
            End If
            i += 1
        Next

        ' If the preferred type was not found, the first entry is selected.
        If CInt(cbPaymentType.SelectedValue) > 0 AndAlso
            CInt(cbPaymentType.SelectedValue) <> idPaymentType Then
            cbPaymentType.SelectedIndex = 0
        End If
    End Sub

    Private Sub RefreshRemainingBalance(ByVal currencyRate As Double)
        Dim paidSum As Double = 0
        Dim debtSum As Double = 0
        ' Reads the paid amount and the converted debt from their boxes. Paid 25, debt 20 and rate
        ' 50 give 5 in the selected currency and 250 in the default currency.
        MINumericParse(tbPaidSum.Text, paidSum)
        MINumericParse(tbDebtSum.Text, debtSum)
        tbRemaining.Text = Format(paidSum - debtSum, SumFormat)
        tbRemainingDefaultCurrency.Text = Format((paidSum - debtSum) * currencyRate, SumFormat)
    End Sub
#End Region

#Region "Public implementations "
    ''' <summary>
    ''' Returns the group-mode paid amount, which stays zero in SingleDocument mode.
    ''' </summary>
    Public Function GetDeductionAmount() As Double
        Return globalPaidSum
    End Function

    ''' <summary>
    ''' Meaningful only after OK, because btnOK_Click sets it.
    ''' </summary>
    Public ReadOnly Property PrintDocument() As Boolean
        Get
            Return m_printDocument
        End Get
    End Property

    Public Property PrintReceipt() As Boolean?
        Get
            Return _printReceipt
        End Get
        Set(ByVal value As Boolean?)
            ' Setting this before ShowDialog leaves the receipt rules in Load to run afterwards,
            ' and they can override it. Nothing, or having no print source, locks the checkbox
            ' off.
            _printReceipt = value
            If _printReceipt.HasValue AndAlso editPayment.Config.FPPrintSource <> Configuration.TPrintReceiptSource.None Then
                chbPrintReceipt.Checked = _printReceipt.Value

                ' Romania with fiscal printing and control setting 1, and Ukraine always, force
                ' the receipt on and lock it.
                If editPayment.Config.Country = TCountry.Romania And
                    editPayment.Config.PrintToFP AndAlso
                    UserSecurity.Security.GetControlSetting("mnuOperSalesmnuPrintReceipt") = 1 Then

                    chbPrintReceipt.Checked = True
                    chbPrintReceipt.Enabled = False
                    Exit Property
                End If

                If editPayment.Config.Country = TCountry.Ukraine Then
                    chbPrintReceipt.checked = true
                    chbPrintReceipt.enabled = false
                    exit property
                End if
                ' Control setting 0 leaves the choice to the user. Any other value turns the
                ' receipt off and locks it.
                If UserSecurity.Security.GetControlSetting("mnuOperSalesmnuPrintReceipt") = 0 Then
                    ' By default (if Permissions are not set by SuperAdmin), PrintReceipt is TRUE
                    chbPrintReceipt.Enabled = True
                Else
                    chbPrintReceipt.Checked = False
                    chbPrintReceipt.Enabled = False
                End If

            Else
                chbPrintReceipt.Checked = False
                chbPrintReceipt.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
    Public WriteOnly Property IsImportProcessing As Boolean
        Set(ByVal value As Boolean)
            m_isImportProcessing = value
        End Set
    End Property

    ''' <summary>
    ''' When set True before showing, Load uses the PartnerName value in the group modes.
    ''' </summary>
    Public WriteOnly Property HasSetPartnerName As Boolean
        Set(ByVal value As Boolean)
            m_hasSetPartnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Caption supplied through PartnerName; Load reads it only when HasSetPartnerName is True.
    ''' </summary>
    Private m_partnerName As String
    Public WriteOnly Property PartnerName As String
        Set(ByVal value As String)
            m_partnerName = value
        End Set
    End Property

#End Region

End Class
End Namespace
