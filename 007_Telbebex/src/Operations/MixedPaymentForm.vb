' Lets the user split one debt across several payment types by typing an amount per type in a
' grid, and keeps the total paid and the remaining amount or change on screen. InitPaymentData
' must set the debt and partner first; the Load event then calls InitializeData, which builds the
' grid columns and the Payments table, fills one row per available payment type and may add a
' capped advance-payment row. While a PaidAmount cell is edited, handlers attached to its editing
' TextBox write each keystroke's value into the bound row and refresh the totals. After the
' dialog, callers read PaymentsTable and PrintReceipt.
Imports Telbebex.Common
Imports Telbebex.Common.Serialization
Imports Telbebex.Resources

Namespace Operations
Public Class MixedPaymentForm
    ''' <summary>
    ''' Both database handles are passed on unchanged to the payment-type query; only dbApplication
    ''' is used for the partner's advance balance.
    ''' </summary>
    Private dbApplication As Data.Database
    Private dbReplication As Data.Database
    Private config As Setup.Configuration
    Private tablePayments As DataTable
    Private bindingSource As New BindingSource

    ''' <summary>
    ''' Document total rounded to config.DecimalPlacesPrice in InitPaymentData; every
    ''' remaining-amount calculation subtracts from it.
    ''' </summary>
    Private debtAmount As Double
    ''' <summary>
    ''' Partner whose advance balance GetAdvancedPaymentAmount reads.
    ''' </summary>
    Private partnerID As Integer
    ''' <summary>
    ''' Set only by InitPaymentData; FillPaymentTable throws when it is still False.
    ''' </summary>
    Private isDataInit As Boolean
    ''' <summary>
    ''' Partner advance clamped to the range 0 to debtAmount; zero means no advance row exists and
    ''' no capping applies.
    ''' </summary>
    Private m_AdvancedPaymentAmount As Double
    ''' <summary>
    ''' Holds the PaidAmount editing TextBox between EditingControlShowing and CellEndEdit so that
    ''' its handlers can be detached again.
    ''' </summary>
    Private WithEvents currentEditingControl As Control
    Private _printReceipt As Boolean
    Private m_IsTouchScreen As Boolean
    Private _IsAdvancedPayment As Boolean
    ''' <summary>
    ''' Last displayed current cell, exposed through LastCellAddress.
    ''' </summary>
    Private m_LastCellAddress As Point

    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal cfg As Setup.Configuration)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.dbApplication = dbApp
        Me.dbReplication = dbRepl
        Me.config = cfg
    End Sub

#Region " Public Properties "
    ''' <summary>
    ''' Returns the live table bound to the grid, so its rows carry the amounts the user typed.
    ''' </summary>
    Public ReadOnly Property PaymentsTable() As DataTable
        Get
            Return tablePayments
        End Get
    End Property

    ''' <summary>
    ''' Only btnOK_Click sets the backing field, so it stays False unless the dialog is confirmed
    ''' with OK.
    ''' </summary>
    Public ReadOnly Property PrintReceipt() As Boolean
        Get
            Return _printReceipt
        End Get
    End Property

    Public Property IsTouchScreen() As Boolean
        Get
            Return m_IsTouchScreen
        End Get
        Set(ByVal value As Boolean)
            m_IsTouchScreen = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before InitializeData runs, because FillPaymentTable reads it to decide whether
    ''' to load the advance and whether to prefill the first row.
    ''' </summary>
    Public Property IsAdvancedPayment() As Boolean
        Get
            Return _IsAdvancedPayment
        End Get
        Set(ByVal value As Boolean)
            _IsAdvancedPayment = value
        End Set
    End Property

    Public ReadOnly Property LastCellAddress() As Point
        Get
            Return m_LastCellAddress
        End Get
    End Property
#End Region

#Region " OnLoad Event "
    Private Sub MixedPaymentForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeData()
    End Sub

    Private Sub MixedPaymentForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Uses the same file name that InitializeData passes to Restore for the print-receipt
        ' checkbox.
        Save("MixedPaymentForm.dat", chbPrintReceipt)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        _printReceipt = chbPrintReceipt.Checked
    End Sub

    Private Sub OnPaymentsTableRowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        ' Row additions are ignored, so filling the table does not refresh totals row by row;
        ' InitializeData refreshes them once afterwards.
        If e.Action = DataRowAction.Change Then
            RefreshTotals()
        End If
    End Sub
#End Region

#Region " dgView Cell events"
    Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.DoubleClick
        ' При двоен клик в плащането се записва остатъчната сума
        ' Скъсяването на реда, показващ го предизвиква двоен клик и стойността се затрива,
        ' независимо дали записът е станал.
        Dim tb As TextBox = TryCast(dgView.EditingControl, TextBox)
        ' При потвърждаване на записа с двоен клик, заради скъсяването се чисти клетката след записването и
        ' вместо да е по-малко с една стойност се опразва, което води до грешка
        If tb Is Nothing Then Exit Sub
        ' Setting the text to "0" first fires EditingControl_TextChanged, which writes 0 into the
        ' current row, so the sum that follows covers only the other rows.
        dgView.EditingControl.Text = "0"
        Dim paid As Double = CalculatePaidAmount()
        Dim remaining As Double = debtAmount - paid
        ' On the advance row the fill-in amount is capped at the available advance; for example,
        ' debt 100, other rows 40 and advance 30 give a remaining 60 that is cut to 30.
        If m_AdvancedPaymentAmount > 0 AndAlso remaining > 0 Then
            Dim cell As DataGridViewCell = dgView.CurrentCell
            If cell IsNot Nothing AndAlso CBool(dgView.Rows(cell.RowIndex).Cells("IsAdvancedPayment").Value) Then
                remaining = Math.Min(remaining, m_AdvancedPaymentAmount)
            End If
        End If
        ' Negative remainders (overpayment) become 0, and the new text again passes through
        ' TextChanged into the bound row.
        dgView.EditingControl.Text = Math.Max(0, MIRound(remaining, config.DecimalPlacesPrice)).ToString()
    End Sub

    Private Sub dgView_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgView.DataError
        Dim drv As DataRowView = CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)
        ' A value the grid cannot convert is replaced by 0 in the bound row instead of raising the
        ' default error dialog.
        drv(dgView.Columns(e.ColumnIndex).DataPropertyName) = 0
        e.Cancel = False
    End Sub

    Private Sub dgView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgView.EditingControlShowing
        Try
            ' даваме възможност за въвеждане на стойности в клетка "Плащане"
            CType(CType(sender, Telbebex.Controls.MIDataGridViewOperations).EditingControl, TextBox).BorderStyle = BorderStyle.None
            ' Only the PaidAmount column gets the numeric handlers; the payment-name column is
            ' read-only.
            If dgView.Columns.Contains("PaidAmount") AndAlso dgView.Columns("PaidAmount").Index = Me.dgView.CurrentCell.ColumnIndex Then
                currentEditingControl = CType(e.Control, TextBox)
                ' The grid can reuse the same editing TextBox for later cells, so each handler is
                ' removed before it is added to keep exactly one subscription.
                RemoveHandler currentEditingControl.TextChanged, AddressOf Me.EditingControl_TextChanged
                AddHandler currentEditingControl.TextChanged, AddressOf Me.EditingControl_TextChanged
                RemoveHandler currentEditingControl.KeyPress, AddressOf Me.EditingControl_KeyPress
                AddHandler currentEditingControl.KeyPress, AddressOf Me.EditingControl_KeyPress
                RemoveHandler currentEditingControl.Validating, AddressOf Me.EditingControl_Validating
                AddHandler currentEditingControl.Validating, AddressOf Me.EditingControl_Validating
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dgView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellEndEdit
        ' Detaching here stops keystrokes in other cells from being written into PaidAmount.
        If Not currentEditingControl Is Nothing Then
            RemoveHandler currentEditingControl.TextChanged, AddressOf Me.EditingControl_TextChanged
            RemoveHandler currentEditingControl.KeyPress, AddressOf Me.EditingControl_KeyPress
            RemoveHandler currentEditingControl.Validating, AddressOf Me.EditingControl_Validating
            currentEditingControl = Nothing
        End If
    End Sub

    Private Sub EditingControl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        ' Drops a second decimal point unless the selected text being replaced contains the
        ' existing one, and drops any key other than backspace, a digit or a point.
        If (tb.Text.Contains(".") AndAlso Not tb.SelectedText.Contains(".") AndAlso e.KeyChar = ".") OrElse
                                                    (e.KeyChar <> ChrW(Keys.Back) _
                                                    AndAlso e.KeyChar <> "{ENTER}" _
                                                    AndAlso Not MI_IsNumber(e.KeyChar) AndAlso e.KeyChar <> ".") Then
            e.Handled = True
            Exit Sub
        End If
        tb = Nothing
    End Sub

    ''' <summary>
    ''' Reentry guard: the handler changes tb.Text itself, which raises TextChanged again; the
    ''' nested call skips the write block and only refreshes the totals.
    ''' </summary>
    Private textChangedFlag As Boolean
    Private Sub EditingControl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        If Not textChangedFlag Then
            textChangedFlag = True

            Dim bs As BindingSource = DirectCast(dgView.DataSource, BindingSource)
            ' List-change notifications are suspended while the bound row is written, so the grid
            ' does not redraw or reset the cell under the user's typing.
            bs.RaiseListChangedEvents = False

            Dim amount As Decimal
            ' Each case below leaves a number in PaidAmount, so a partly typed or invalid entry
            ' never stores an empty value.
            If String.IsNullOrEmpty(tb.Text) Then
                ' тази конструкция предотвратява записването на празен текст в таблицата
                CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = 0
            ElseIf Decimal.TryParse(tb.Text, amount) Then
                ' Capping applies only when an advance exists and the current row is the advance
                ' row; for example, with an advance of 30, typing 45 there turns the text into
                ' "30" and stores 30.
                If (m_AdvancedPaymentAmount > 0) Then
                    Dim cell As DataGridViewCell = dgView.CurrentCell
                    If cell IsNot Nothing AndAlso CBool(dgView.Rows(cell.RowIndex).Cells("IsAdvancedPayment").Value) Then
                        amount = Math.Min(Convert.ToDouble(amount), m_AdvancedPaymentAmount)
                        ' A trailing point is put back after capping so the user can keep typing
                        ' decimals, and the caret is moved to the end.
                        tb.Text = amount.ToString() & CStr(IIf(tb.Text.Substring(tb.Text.Length - 1, 1) = ".", ".", ""))
                        tb.SelectionStart = tb.TextLength
                    End If
                    CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = amount
                Else
                    CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = CDec(tb.Text)
                End If
            ElseIf tb.Text = "." Then
                ' A lone point becomes "0.", which parses as 0, and the caret stays after the
                ' point.
                tb.Text = "0" + tb.Text
                CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = CDec(tb.Text)
                tb.SelectionStart = tb.TextLength
            Else
                ' Text that does not parse is reset to "0" and stored as 0.
                tb.Text = "0"
                CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = CDec(tb.Text)
                ' стойността към DB се връща също като 0, даже и да се въведат букви от клавиатурата
                tb.SelectionStart = tb.TextLength
            End If
            bs.RaiseListChangedEvents = True
            textChangedFlag = False
        End If
        tb = Nothing
        ' Runs on every change, including nested calls, so the labels follow each keystroke.
        RefreshTotals()
    End Sub

    Private Sub EditingControl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim ctrl As Control = CType(sender, Control)
        ' При преминаване през таба и включена опция "Стойност по подразбиране" към Бърза продажба на 0, се получава грешка 
        ' при изчисления, затова в този случай стойността "" се сменя с 0 и не се записва празна стойност в базата.
        If String.IsNullOrEmpty(ctrl.Text) OrElse Not IsNumeric(ctrl.Text) Then ctrl.Text = "0"
        ctrl = Nothing
    End Sub

    Private Sub OndgViewTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tb As Control = TryCast(sender, Control)
        If tb Is Nothing OrElse textChangedFlag Then Exit Sub

        If (String.IsNullOrEmpty(tb.Text)) Then
            ' тази конструкция предотвратява записването на празен текст в таблицата
            CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = 0
        ElseIf IsNumeric(tb.Text) OrElse (tb.Text.Chars(tb.Text.Length - 1) = "." AndAlso IsNumeric(tb.Text.Substring(0, tb.Text.Length - 2))) Then
            textChangedFlag = True
            If tb.Text.Chars(tb.Text.Length - 1) = "." Then
                CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = CDec(tb.Text.Substring(0, tb.Text.Length - 1))
            Else
                CType(dgView.CurrentRow.DataBoundItem, DataRowView)("PaidAmount") = CDec(tb.Text)
            End If
            textChangedFlag = False
        End If

        RefreshTotals()
    End Sub

    Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.CurrentCellChanged
        ' Only a visible current cell is recorded, so LastCellAddress keeps the last address the
        ' user could see.
        If Me.dgView.CurrentCell IsNot Nothing AndAlso Me.dgView.CurrentCell.Displayed Then
            Me.m_LastCellAddress = Me.dgView.CurrentCellAddress
        End If
    End Sub
#End Region

#Region " Public methods "
    Public Sub InitPaymentData(ByVal docAmount As Double, ByVal partnerID As Integer)
        ' Rounding here keeps debtAmount on the same precision as the amounts compared against it
        ' in RefreshTotals and FillPaymentTable.
        debtAmount = CommonModule.MIRound(docAmount, config.DecimalPlacesPrice)
        Me.partnerID = partnerID
        isDataInit = True
    End Sub

    Public Sub InitializeData(Optional ByVal PaymentMethod As Common.CommonModule.TPaymentType = Nothing,
                              Optional ByVal PaymentTypeID As Integer = 0)
        ' Columns are added before FillPaymentTable binds the data, and the table is filled before
        ' the form is resized to its row count.
        InitControls()
        InitPaymentTable()
        FillPaymentTable(PaymentMethod, PaymentTypeID)
        RefreshTotals()
        ResizeFormToFitDataGridViewRows()
        FocusOnDataGridView()
        ' SetCashReceiptCheckBoxState runs after Restore so that configuration rules override the
        ' restored checkbox state.
        Restore("MixedPaymentForm.dat", chbPrintReceipt)
        SetCashReceiptCheckBoxState()
    End Sub

    Private Sub InitControls()
        ' Columns are defined by hand and bound by DataPropertyName, so their names must match the
        ' Payments table columns.
        Dim textColumn As New Telbebex.Controls.MIDataGridViewTextBoxColumn()
        dgView.ReadOnly = False
        dgView.EditMode = DataGridViewEditMode.EditOnEnter
        dgView.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgView.ColumnHeadersVisible = False
        dgView.RowHeadersVisible = False
        dgView.RowTemplate.Height = 22
        dgView.AllowNewRow = False

        ' Колона "Плащане"
        textColumn.Name = "PaymentTypeName"
        textColumn.DataPropertyName = "PaymentTypeName"
        textColumn.MinimumWidth = 60
        textColumn.FillWeight = 60
        textColumn.ReadOnly = True
        dgView.Columns.Add(textColumn)

        ' Колона "Сума"
        textColumn = New Telbebex.Controls.MIDataGridViewTextBoxColumn()
        textColumn.Name = "PaidAmount"
        textColumn.DataPropertyName = "PaidAmount"
        textColumn.FillWeight = 40
        textColumn.ReadOnly = False
        ' The grid uses a country-specific sum format, while RefreshTotals writes the labels with
        ' a fixed "0.00" format.
        textColumn.DefaultCellStyle.Format = GetSumFormatByCountry(config.Country)
        textColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(textColumn)

        ' Кутия за отметка "Касова бележка"
        chbPrintReceipt.Text = Dictionary.GetResource("mnuPrintReceipt.Text")
    End Sub

    Private Sub InitPaymentTable()
        tablePayments = New DataTable("Payments")
        tablePayments.Columns.Add("PaymentTypeID", GetType(Integer))
        tablePayments.Columns.Add("PaymentTypeName", GetType(String))
        ' PaidAmount is a Double column; CalculatePaidAmount and RefreshTotals read it as Double.
        tablePayments.Columns.Add("PaidAmount", GetType(Double))
        tablePayments.Columns.Add("IsAdvancedPayment", GetType(Boolean))
        ' Hooks RefreshTotals to committed edits of existing rows through
        ' OnPaymentsTableRowChanged.
        AddHandler tablePayments.RowChanged, AddressOf OnPaymentsTableRowChanged
    End Sub

    Private Sub FillPaymentTable(Optional ByVal PaymentMethod As Common.CommonModule.TPaymentType = CommonModule.TPaymentType.pttAny,
                                 Optional ByVal PaymentTypeID As Integer = 0)
        Dim tableRow As DataRow
        Dim PaymentTypes As DataView = New DataView

        ' InitPaymentData must have run before this point.
        If Not isDataInit Then
            Throw New ApplicationException("Payment data not initialized!")
        End If

        ' Извличане на наличните за плащане и бърза продажба видове плащане
        PaymentTypes = New DataView(New PaymentTypes(dbApplication, dbReplication).GetAvailablePaymentTypes(config.IsPaymentCashAllowed, CommonModule.TOperType.DocLimited, False))
        PaymentTypes.Sort = "PaymentMethod ASC"

        ' Подновяване на таблицата с видовете плащане
        For Each rowView As DataRowView In PaymentTypes
            ' The stored PaymentMethod is one higher than the enum value it is compared with, so a
            ' stored 2 matches enum value 1.
            If PaymentMethod = CommonModule.TPaymentType.pttAny OrElse PaymentMethod = CByte(CInt(rowView("PaymentMethod")) - 1) Then
                If PaymentTypeID = 0 OrElse PaymentTypeID = CInt(rowView("ID")) Then
                    ' A view row is skipped when no row with its ID is found in the view's
                    ' underlying table.
                    If PaymentTypes.Table.Select("ID = " & CStr(rowView("ID"))).Length = 0 Then Continue For
                    tableRow = tablePayments.NewRow()
                    tableRow("PaymentTypeID") = rowView("ID")
                    tableRow("PaymentTypeName") = rowView("Name")
                    tableRow("PaidAmount") = 0
                    tableRow("IsAdvancedPayment") = False
                    tablePayments.Rows.Add(tableRow)
                End If
            End If
        Next

        m_AdvancedPaymentAmount = 0
        ' The advance is loaded in advance-payment mode and whenever all payment methods are
        ' shown; for example, an advance of 150 against a debt of 100 becomes 100, and a negative
        ' balance becomes 0, so no advance row is added.
        If IsAdvancedPayment Or PaymentMethod = CommonModule.TPaymentType.pttAny Then
            m_AdvancedPaymentAmount = GetAdvancedPaymentAmount()
            m_AdvancedPaymentAmount = CommonModule.MIRound(Math.Min(Math.Max(m_AdvancedPaymentAmount, 0), debtAmount), config.DecimalPlacesPrice)
            If m_AdvancedPaymentAmount <> 0 Then AddAdvancedPayment()
        End If

        ' On touch screens in normal mode the first row is prefilled with the debt minus any
        ' advance that AutoPrepaid has already put in the advance row; for example, debt 100 and
        ' auto-prepaid advance 30 prefill 70.
        If m_IsTouchScreen AndAlso Not IsAdvancedPayment Then
            If config.PaymentMethod = Telbebex.Setup.Configuration.TPaymentMethod.pmUseDefaultValue OrElse
                    config.PaymentMethod = Telbebex.Setup.Configuration.TPaymentMethod.pmAlwaysEmpty OrElse
                    CByte(tablePayments.Rows(0)("PaymentTypeID")) = Telbebex.Common.CommonModule.TPaymentType.Cash Then
                Dim paidAmount As Double = CommonModule.MIRound(debtAmount, config.DecimalPlacesPrice) _
                                            - CommonModule.MIRound(CDbl(IIf(config.AutoPrepaid, m_AdvancedPaymentAmount, 0)), config.DecimalPlacesPrice)
                If paidAmount > 0 Then tablePayments.Rows(0)("PaidAmount") = paidAmount
            End If
        End If

        ' Binding happens last, after all rows and the prefilled amounts are in place.
        bindingSource.DataSource = tablePayments
        dgView.DataSource = bindingSource
    End Sub

    Public Sub AddAdvancedPayment()
        Dim tableRow As DataRow = tablePayments.NewRow()
        tableRow("PaymentTypeID") = CInt(CommonModule.TPaymentType.pttPrepaid)
        ' The display name carries the available advance amount in the country sum format.
        tableRow("PaymentTypeName") = Dictionary.GetResource("strAdvancePayment") + " (" + Format(m_AdvancedPaymentAmount, GetSumFormatByCountry(config.Country)) + ")"
        ' With AutoPrepaid the advance row starts fully used; otherwise it starts at 0 and the
        ' user types the amount.
        tableRow("PaidAmount") = IIf(config.AutoPrepaid, m_AdvancedPaymentAmount, 0)
        ' This flag is the only way the double-click and TextChanged handlers tell the advance row
        ' apart for capping.
        tableRow("IsAdvancedPayment") = True
        tablePayments.Rows.Add(tableRow)
    End Sub

    Public Function GetAdvancedPaymentAmount() As Double
        Dim db As New PaymentsDBLayer(dbApplication)
        Return db.GetAdvancedPayment(partnerID)
    End Function

    Public Function CalculatePaidAmount() As Double
        Dim dblPaid As Double = 0

        For Each drRow As DataRow In tablePayments.Rows
            ' DBNull counts as 0, so a row with no amount does not break the sum.
            dblPaid += CType(IIf(IsDBNull(drRow("PaidAmount")), 0, drRow("PaidAmount")), Double)
        Next

        Return dblPaid
    End Function

    Private Sub RefreshTotals()
        Dim paidAmount As Double = 0
        Dim nRemaining As Double = 0

        paidAmount = CalculatePaidAmount()
        nRemaining = CommonModule.MIRound(debtAmount - paidAmount, config.DecimalPlacesPrice)

        ' Any positive remainder keeps OK disabled; zero or an overpayment enables it and switches
        ' the label to the change text. For example, debt 100 and paid 120 give -20, shown as
        ' 20.00 change.
        If nRemaining > 0 Then
            lblRemaining.Text = Dictionary.GetResource("lblRemaining.Text")
            lblRemaining.ForeColor = Color.Red
            btnOK.Enabled = False
        Else
            lblRemaining.Text = Dictionary.GetResource("strMoneyChange")
            lblRemaining.ForeColor = Color.Green
            btnOK.Enabled = True
        End If

        lblTotalAmount.Text = Format(debtAmount, "0.00")
        lblTotalPaid.Text = Format(paidAmount, "0.00")
        ' The absolute value is shown, because the label text already says whether it is a
        ' shortfall or change.
        lblRemainingAmount.Text = Format(Math.Abs(nRemaining), "0.00")
    End Sub

    Private Sub ResizeFormToFitDataGridViewRows()
        ' For example, 3 rows at the 22-pixel row height need 66 pixels; with a 300-pixel form and
        ' a 100-pixel grid the form becomes 300 + 66 - 100 + 4 = 270.
        Dim rowsHeight As Integer = (tablePayments.Rows.Count) * dgView.RowTemplate.Height
        Dim formHeight As Integer = Me.Height + rowsHeight - dgView.Height + 4

        ' The height never exceeds 500 pixels, so long lists scroll inside the grid.
        Me.Height = Math.Min(500, formHeight)
    End Sub

    Private Delegate Sub SetDataGridViewColumn([name] As String)
    ''' <summary>
    ''' Фокусира кофонтрата в таблицата
    ''' </summary>
    Public Sub FocusOnDataGridView()
        Try
            ' Selecting the cell is queued through BeginInvoke so that it runs after messages
            ' already waiting, and only once the grid has a window handle; failures are ignored.
            Dim setColumn As New SetDataGridViewColumn(AddressOf SetCurrentCell)
            dgView.Focus()
            If dgView.IsHandleCreated Then dgView.BeginInvoke(setColumn, "PaidAmount")
        Catch
        End Try
    End Sub

    ' some bug on Windows 8 - workaround
    Private Sub SetCurrentCell(name As String)
        DoEvents()
        ' The first row's PaidAmount cell becomes current, so at least one payment row must exist
        ' by now.
        dgView.CurrentCell = dgView.Rows(0).Cells(name)
        ' BeginEdit(True) selects all the cell text, so the first keystroke replaces the prefilled
        ' amount.
        dgView.BeginEdit(True)
        DoEvents()

    End Sub

    Private Sub SetCashReceiptCheckBoxState()
        ' With no receipt print source the checkbox is forced off and locked; for Bulgaria it is
        ' forced on and locked; in every other case the restored state stays editable.
        If config.FPPrintSource = Telbebex.Setup.Configuration.TPrintReceiptSource.None Then
            chbPrintReceipt.Checked = False
            chbPrintReceipt.Enabled = False
        Else
            If config.Country = Telbebex.Common.CommonModule.TCountry.Bulgaria Then
                chbPrintReceipt.Checked = True
                chbPrintReceipt.Enabled = False
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
