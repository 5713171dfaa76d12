' Embeds a LotForm and a MixedPaymentForm into the touch-screen form's own panels, so lot
' quantities and payments are entered inside the main window. Entering a mode adds a bit to state
' and moves the child form's grid, labels and search box into pnlLeft, pnlCommon and pnlOKCancel.
' The shared OK and Cancel buttons dispatch on state, then commit or discard that mode's work,
' restore the panels and clear the bit. The restore methods read the child form's controls, so
' each handler calls them before CloseLotForm or CloseMixedPaymentForm. While a lot form is open,
' typed characters are routed to it through ProcessKeyPreview.
Imports System.Data.SqlClient
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Delegates
Imports Telbebex.Common.Settings
Imports Telbebex.Controls
Imports Telbebex.DatabaseAccess
Imports Telbebex.Operations.CommonOperationsModule
Imports Telbebex.Operations.MixedPayments.Classes

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

    ''' <summary>
    ''' Builds a LotForm for the chosen good and shows its controls inside this form instead of as a
    ''' separate window; the Lot bit is added to state so the OK and Cancel handlers take their lot
    ''' branch.
    ''' </summary>
    Protected Overrides Sub ChooseLots(ByVal goodID As Integer, ByVal goodName As String, ByVal selectedMeasure As String)
        Try
            frmLot = New LotForm(m_operation.LotsInOperation, goodID, goodName, m_operation.Config, selectedMeasure)
            With frmLot
                .IsTouchScreen = True
                .Total = Resources.GetResource("strRPTQuantityShort")
                .Initialize()

                'Hide unneeded columns
                If .dgView.Columns.Contains("EndDate") Then .dgView.Columns("EndDate").Visible = False
                If .dgView.Columns.Contains("ProductionDate") Then .dgView.Columns("ProductionDate").Visible = False
                If .dgView.Columns.Contains("Location") Then .dgView.Columns("Location").Visible = False

                'Set dgView properties
                .dgView.BorderStyle = BorderStyle.None
                ' Font size and row height are given in millimetres and converted to points and
                ' pixels.
                .dgView.Font = New Font(.dgView.Font.FontFamily, MillimetresToPoints(5), FontStyle.Bold)
                ' Borrows the main grid's cell border style so both grids look alike.
                .dgView.CellBorderStyle = dgView.CellBorderStyle
                .dgView.RowHeadersVisible = False
                .dgView.RowTemplate.Height = MillimetresToPixels(DGVIEW_LOTS_ROWTEMPLATE_HEIGHT)
                .dgView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                .dgView.Dock = DockStyle.Fill
                ShowLotsPanel()
                state = state Or TMode.Lot

                ' Opening the first lot's quantity cell for editing lets characters forwarded by
                ' ProcessKeyPreview go straight into it; with no lot rows this throws, and the
                ' error is logged below.
                .dgView.Rows(0).Cells("LotQtty").Selected = True
                .dgView.BeginEdit(True)
                .tlpQuantities.Dock = DockStyle.Fill
                ' The lot form calls UpdateTotal with a quantity difference, so the total label
                ' previews the new sum while lots are edited.
                .Action = AddressOf UpdateTotal
                'Set search textbox size and font
                .lbSearch.Margin = New Padding(6)
                ' The search box is sized to a digit button's width and a grid row's height so it
                ' lines up with the keypad.
                .lbSearch.Width = btnDigit0.Width
                .lbSearch.Height = .dgView.RowTemplate.Height
                .lbSearch.Font = .dgView.Font
            End With
        Catch ex As Exception
            WriteError(ex, "TouchScreenNewFrom.ChooseLots")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the main grid's current row sum in the operation total with difference times the
    ''' row's PriceOut; e.g. TotalSum 50, RowSum 10, PriceOut 4 and difference 3 give 50 - 10 + 12 =
    ''' 52, shown as "52.00".
    ''' </summary>
    Private Sub UpdateTotal(ByVal difference As Double)
        Dim priceOut As Double = CDbl(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView)("PriceOut"))
        Dim rowSum As Double = CDbl(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView)("RowSum"))
        Dim total As Double = m_operation.TotalSum - rowSum + difference * priceOut
        ' The caption's second placeholder gets an empty string, and Trim drops the spacing it
        ' leaves.
        lblTSTotal.Text = String.Format(m_operation.GetResourceString("strTotalSumCaption"), Format(total, "#0.00"), String.Empty).Trim()
    End Sub

    ''' <summary>
    ''' Disables everything outside the lot area so the operator must finish with OK or Cancel, then
    ''' re-parents the lot form's controls into fixed TableLayoutPanel cells.
    ''' </summary>
    Private Sub ShowLotsPanel()
        ' Layout is suspended so the many enable and re-parent changes cause a single relayout at
        ' ResumeLayout.
        pnlLeft.SuspendLayout()

        btnUser.Enabled = False
        splLeftRight.Enabled = False
        btnSettings.Enabled = False
        btnPartner.Enabled = False
        pnlPayments.Enabled = False
        pnlRight.Enabled = False

        ' Any pending edit in the main grid is committed before the grid is hidden.
        dgView.EndEdit()
        dgView.Visible = False

        ' A control has only one parent, so each one is removed from the lot form before it is
        ' added here.
        frmLot.Controls.Remove(frmLot.lblGoodName)
        frmLot.Controls.Remove(frmLot.tlpQuantities)

        pnlCommon.Controls.Add(frmLot.lblGoodName, 0, 1)
        pnlCommon.Controls.Add(frmLot.tlpQuantities, 0, 3)
        pnlOKCancel.Controls.Add(frmLot.lbSearch, 0, 0)

        frmLot.Controls.Remove(frmLot.dgView)
        pnlLeft.Controls.Add(frmLot.dgView, 0, 3)

        pnlOKCancel.Visible = True

        pnlLeft.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Undoes ShowLotsPanel by showing the main grid again, detaching the borrowed label, quantity
    ''' table and search box, and re-enabling the surrounding controls.
    ''' </summary>
    Private Sub RestoreFromLotsPanel()
        pnlLeft.SuspendLayout()

        pnlOKCancel.Visible = False
        btnNoteOperation.Visible = False
        dgView.Visible = True
        DisableInvalidRow()

        'Remove controls
        pnlCommon.Controls.Remove(frmLot.lblGoodName)
        pnlCommon.Controls.Remove(frmLot.tlpQuantities)
        pnlOKCancel.Controls.Remove(frmLot.lbSearch)

        ' Payment buttons come back only when IsPayment allows them.
        pnlPayments.Enabled = IsPayment()
        btnPartner.Enabled = True
        ' Both callers run this before clearing their own mode bit. btnUser is enabled when
        ' neither of the two lowest state bits is set, or when payments are disabled; e.g. state 4
        ' gives 4 And 3 = 0, so it is enabled. splLeftRight follows btnUser.
        btnUser.Enabled = ((state And CType(3, TMode)) = 0 OrElse Not pnlPayments.Enabled)
        splLeftRight.Enabled = btnUser.Enabled
        btnSettings.Enabled = True
        pnlRight.Enabled = True

        pnlLeft.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Keeps a single blank entry row at the end of the operation table. A new empty row is added
    ''' only when the last row has a nonzero GoodID, so repeated calls do not stack blank rows, and
    ''' an empty table gets no row here.
    ''' </summary>
    Private Sub AddNewRow()
        'Re-add invalid row if it has been removed from grid
        RestoreInvalidRow()
        'Add new row after last operation row if last good name is not blank
        If m_operation.OperationTable.Rows.Count > 0 AndAlso CInt(m_operation.OperationTable.Rows(m_operation.OperationTable.Rows.Count - 1)("GoodID")) <> 0 Then
            m_operation.AddEmptyRow()
            DisableInvalidRow()
        End If
        RefreshRowNumberDisplay()
    End Sub

    Private Sub btnCancelOperation_Click(sender As Object, e As EventArgs) Handles btnCancelOperation.Click
        Try
            ' ClosingFlag is cleared while a mode is being left; branches that finish normally set
            ' it again.
            ClosingFlag = False
            ' Each Case value is state And mask, which equals state only when state has no bits
            ' outside the mask, so the first mask covering every set bit wins. E.g. with state 5,
            ' masks 3, 49, 25, 129 and 67 each give 1, and mask 5 gives 5, so the lot branch runs.
            ' Case order therefore matters.
            Select Case state
                Case state And CType(3, TMode)
                    RestoreFromPaymentPanel()
                    CloseMixedPaymentForm()
                    ' The blank entry row is re-added only when price rules were confirmed.
                    If m_operation.PriceRulesConfirmed Then
                        AddNewRow()
                    End If

                    ' Xor turns off the Payment bit that btnPayment_Click set with Or.
                    state = state Xor TMode.Payment
                    ClosingFlag = True
                    DisableInvalidRow()
                Case state And CType(49, TMode)
                    ' Cancelling user mode means exiting the application, which needs two Yes
                    ' answers; the first prompt defaults to No. ClosingFlag is cleared just before
                    ' Close.
                    ClosingFlag = True
                    If ClosingFlag Then
                        Dim confirm As Boolean = False
                        If MIMessageBox.Show(m_operation.GetResourceString("strConfirmExit"), m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question, MIMessageBox.MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.Yes Then confirm = True
                        If confirm Then
                            If MIMessageBox.Show(Resources.GetResource("strConfirmApplicationExit"), Resources.GetResource("strLogin"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                                ClosingFlag = False
                                Me.Close()
                                Application.Exit()
                            End If
                        End If
                    End If
                    ' Focus returns to the password box whenever the exit is declined.
                    tbPassword.Focus()
                Case state And CType(25, TMode)
                    RestoreFromSettingsPanel()
                    ' Settings edits are discarded by RestoreSettings.
                    RestoreSettings()
                    state = state Xor TMode.Settings
                Case state And CType(129, TMode)
                    RestoreFromAuthorizationPanel()
                    ' The delegate waiting for authorization is dropped so it cannot run later.
                    btnOKOperation.Tag = Nothing
                    state = state Xor TMode.Authorization
                Case state And CType(67, TMode)
                    ' Reloads the saved note and copies the committed customer fields back into
                    ' the editing fields, discarding what was typed in the note panel.
                    note = m_operation.DocNote
                    '  service info
                    m_email = customerEmail
                    m_phone = customerPhone
                    m_VATNumber = customerTaxNumber
                    RestoreFromNotePanel()
                Case state And CType(5, TMode)
                    ' Lot choices are discarded; the panel is restored before CloseLotForm because
                    ' the restore code reads frmLot's controls.
                    RestoreFromLotsPanel()
                    CloseLotForm()
                    ClearControls()
                    AddNewRow()
                    state = state Xor TMode.Lot
                    ClosingFlag = True
            End Select
            inSettings = False

            InitGridViewColumns()
        Catch ex As Exception
            ErrorReport.ShowError(ex, "TouchScreenNewForm.btnCancelOperation_Click", "")
        End Try
    End Sub

    ''' <summary>
    ''' Commits the active mode, using the same mask dispatch as the Cancel handler plus an extra
    ''' mask 40 branch.
    ''' </summary>
    Private Sub btnOKOperation_Click(sender As Object, e As EventArgs) Handles btnOKOperation.Click
        Try
            CheckCurrentStatus()
            Select Case state
                Case state And CType(3, TMode)
                    ' A blank amount in the payment cell being edited becomes "0" before the
                    ' payment is performed.
                    If frmMixedPayment.dgView.EditingControl IsNot Nothing Then
                        With frmMixedPayment.dgView.EditingControl
                            If IsNullOrWhiteSpace(.Text) Then
                                frmMixedPayment.dgView.EditingControl.Text = "0"
                            End If
                        End With
                    End If
                    PerformPaymentOperation(False)
                Case state And CType(49, TMode)
                    tbPassword.Focus()
                    ' The User bit is cleared only when ChangeUser accepts the password; otherwise
                    ' user mode stays open.
                    If ChangeUser(tbPassword.Text) Then
                        state = state Xor TMode.User
                    End If
                Case state And CType(25, TMode)
                    ' NomenclatureChange runs only when an object was picked and it is the
                    ' operation's own object.
                    If tempSettings.ObjectID <> 0 AndAlso m_objects.NomenclatureDataSet.Tables(0).DefaultView IsNot Nothing Then
                        Dim objectID As Integer = tempSettings.ObjectID
                        If m_operation.ObjectID = objectID Then
                            NomenclatureChange(objectID)
                        End If
                    End If
                    SetSettingsFilters()
                    RestoreFromSettingsPanel()
                    ' Compares row 4, column 1 of the settings grid with the saved IsAvailable
                    ' value: a change rebuilds the goods buttons, otherwise only the nomenclature
                    ' is refreshed.
                    If tempSettings.IsAvailable <> CBool(dgViewSettings.Rows(4).Cells(1).Value) Then
                        RefreshGoodsButtonsTouchScreen()
                    Else
                        AddAndRefreshNomenclatures(True)
                    End If
                    dgView.Columns("Discount").Visible = tempSettings.IsDiscount
                    dgView.Columns("StoreQuantity").Visible = tempSettings.IsStoreQuantity
                    isGroupSimilarItems = tempSettings.IsGroupSimilarItems

                    ' The sale's object is looked up so that its name can be passed to
                    ' SetMDIObject.
                    m_objects.Find(m_sale.ObjectID)
                    SetMDIObject.Invoke(m_objects.Object.Name)
                    state = state Xor TMode.Settings
                Case state And CType(67, TMode)
                    m_operation.DocNote = tbNote.Text.Trim()
                    'Сервисная информация
                    customerEmail = m_email
                    customerPhone = m_phone
                    ' The tax number is kept only when its checkbox is ticked and is cleared
                    ' otherwise.
                    If chbVATNumber.Checked Then
                        customerTaxNumber = m_VATNumber
                    Else
                        customerTaxNumber = String.Empty
                    End If
                    ' And Not removes only bit 64 and keeps the others; e.g. state 66 (matched by
                    ' mask 67) becomes 2.
                    state = state And Not CType(64, TMode)
                    RestoreFromNotePanel()
                Case state And CType(5, TMode)
                    ' A pending quantity edit is committed first so SplitByLots sees the typed
                    ' value.
                    If frmLot.dgView.IsCurrentCellInEditMode Then
                        frmLot.dgView.EndEdit()
                    End If
                    RestoreFromLotsPanel()
                    CloseLotForm()
                    ' List-changed events are paused while SplitByLots rewrites rows, so the grid
                    ' is not refreshed for each change; ResetBindings then redraws it once.
                    Dim bs As BindingSource = CType(dgView.DataSource, BindingSource)
                    bs.RaiseListChangedEvents = False
                    Dim OperationRow As OperationData = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                    m_operation.SplitByLots(OperationRow, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                    bs.RaiseListChangedEvents = True
                    bs.ResetBindings(False)
                    AddNewRow()
                    state = state Xor TMode.Lot
                Case state And CType(129, TMode)
                    ' The password is read before RestoreFromAuthorizationPanel runs.
                    Dim operatorPassword As String = tbPassword.Text
                    RestoreFromAuthorizationPanel()
                    ' The pending action, a delegate stored in btnOKOperation.Tag, runs with the
                    ' current main-grid row only when the password gives Manager level; the Tag is
                    ' cleared either way.
                    If TypeOf btnOKOperation.Tag Is [Delegate] AndAlso IsActionAuthorized(operatorPassword, UserLevel.Manager) Then CType(btnOKOperation.Tag, [Delegate]).DynamicInvoke(New Object() {dgView.CurrentRow})
                    btnOKOperation.Tag = Nothing
                    state = state Xor TMode.Authorization
                ' Mask 40 covers states built only from bits 8 and 32, e.g. state 40. That branch
                ' assigns TMode.Settings outright, replacing every other bit.
                Case state And CType(40, TMode)
                    PnlSettings_OperatorTools(tbPassword.Text)
                    state = TMode.Settings
            End Select
            inSettings = False
        Catch ex As Exception
            ErrorReport.ShowError(ex, "TouchScreenNewForm.btnOKOperation_Click", "")
        End Try
    End Sub

    ''' <summary>
    ''' With no lot form open, messages whose LParam equals LParamF9 or LParamF11 are raised as F9
    ''' or F11 key-down events, and False lets normal processing continue. With a lot form open,
    ''' each WM_CHAR character is copied to frmLot.Char before base processing.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
        'Operation is performed by typing in lot form
        If frmLot Is Nothing Then
            Select Case m.LParam
                Case LParamF9
                    OnOperationsFormKeyDown(New KeyEventArgs(Keys.F9))
                    Return False
                Case LParamF11
                    OnOperationsFormKeyDown(New KeyEventArgs(Keys.F11))
                    Return False
            End Select
            Return False
        Else
            If m.Msg = WM_CHAR Then
                ' On GPRS and WinCE the code is converted with Chr as an ANSI code; elsewhere ChrW
                ' treats it as a Unicode code point.
                If GetOSVersion() = OSVersion.OSGPRS OrElse GetOSVersion() = OSVersion.OSWinCE Then
                    frmLot.Char = Chr(m.WParam.ToInt32())
                Else
                    frmLot.Char = ChrW(m.WParam.ToInt32())
                End If
            End If
            Return MyBase.ProcessKeyPreview(m)
        End If
    End Function

    ''' <summary>
    ''' Clearing the operation goes through AuthorizeAction. Saving a suspended operation snapshots
    ''' the table, partner and note into the menu's Tag, disables that menu item and then clears the
    ''' operation.
    ''' </summary>
    Private Sub ProcessMenuAction(ByVal menuAction As TMenuAction)
        Select Case menuAction
            Case TMenuAction.ClearOperation
                AuthorizeAction(AddressOf ClearOperation)
            Case TMenuAction.SaveSuspended
                mnuPaymentsContext.Items("mnuSaveSuspended").Enabled = False
                mnuPaymentsContext.Tag = New SuspendedOperation(m_operation.OperationTable, m_operation.PartnerID, m_operation.DocNote)
                ClearOperation(Nothing, True)
        End Select
    End Sub

    ''' <summary>
    ''' Starts payment from the cash, card or combined buttons, or from a menu item whose Tag is a
    ''' DataRow with ID, Name and PaymentMethod.
    ''' </summary>
    Private Sub btnPayment_Click(sender As Object, e As EventArgs) Handles btnPaymentCash.Click, btnPaymentCombined.Click, btnPaymentCard.Click
        Try
            ' Setting the current cell moves the main grid off any row still being edited.
            dgView.CurrentCell = dgView.Rows(0).Cells(0)
            If TypeOf sender Is MIToolStripMenuItem Then
                Dim action As TMenuAction = DirectCast(DirectCast(DirectCast(sender, MIToolStripMenuItem).Tag, DataRow)("ID"), TMenuAction)
                ' IDs of -2 or lower are menu commands rather than ways of payment, and they
                ' return before validation; ID -1 marks an advanced payment further down.
                If action <= -2 Then
                    ProcessMenuAction(action)
                    Return
                End If
                LogAdvancedData(m_operation.GetResourceString("strWayOfPayment") & ": " & DirectCast(DirectCast(sender, MIToolStripMenuItem).Tag, DataRow)("Name").ToString())
            ElseIf TypeOf sender Is MIButton Then
                LogAdvancedData(m_operation.GetResourceString("strWayOfPayment") & ": " & CType(sender, MIButton).Text)
            End If

            DoEvents()

            pnlLeft.SuspendLayout()

            btnCancelOperation.Enabled = True

            ' Payment mode is entered only when ValidateOperation passes; otherwise only the
            ' layout is resumed.
            If ValidateOperation() Then
                state = state Or TMode.Payment

                ' Any earlier payment form is closed and a new one is built each time, so the
                ' handlers added below attach to new controls.
                CloseMixedPaymentForm()
                frmMixedPayment = New MixedPaymentForm(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
                With frmMixedPayment
                    .IsTouchScreen = True
                    .InitPaymentData(m_operation.TotalSum, m_operation.PartnerID)
                    Dim AdvancedPaymentAmount As Double = .GetAdvancedPaymentAmount()
                    If TypeOf sender Is MIButton Then
                        If sender Is btnPaymentCombined Then
                            .InitializeData(TPaymentType.Combined, 0)
                        Else
                            ' PaymentMethod is counted from 1 and TPaymentType from 0, hence the
                            ' minus 1; e.g. PaymentMethod 2 becomes TPaymentType value 1. A button
                            ' takes the method from the first row of the DataView bound to its
                            ' Text.
                            .InitializeData(CType(CInt(DirectCast(DirectCast(sender, MIButton).DataBindings("Text").DataSource, DataView).ToTable.Rows(0)("PaymentMethod")) - 1, TPaymentType), 0)
                        End If
                    ElseIf AdvancedPaymentAmount > 0 AndAlso AdvancedPaymentAmount <= MIRound(m_operation.TotalSum, m_operation.Config.DecimalPlacesPrice) Then
                        .InitializeData(TPaymentType.Combined, 0)
                    Else
                        .IsAdvancedPayment = (TypeOf sender Is MIToolStripMenuItem AndAlso CInt(DirectCast(DirectCast(sender, MIToolStripMenuItem).Tag, DataRow)("ID")) = -1)
                        .InitializeData(CType(CInt(DirectCast(DirectCast(sender, MIToolStripMenuItem).Tag, DataRow)("PaymentMethod")) - 1, TPaymentType), CInt(DirectCast(DirectCast(sender, MIToolStripMenuItem).Tag, DataRow)("ID")))
                    End If
                    .dgView.BorderStyle = BorderStyle.None
                    .dgView.Font = New Font(dgView.Font.FontFamily, MillimetresToPoints(6), dgView.Font.Style)
                    .dgView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
                    .dgView.CellBorderStyle = dgView.CellBorderStyle
                    ShowPaymentPanel()
                    .lblTotalPaid.Font = New Font(lblTSTotal.Font.FontFamily, lblTSTotal.Font.Size, FontStyle.Bold)
                    .lblTotalPaid.Size = lblTSTotal.Size
                    .lblTotalPaid.Dock = DockStyle.Fill
                    .lblTotalPaid.Margin = lblTSTotal.Margin
                    .lblRemainingAmount.Font = New Font(lblTSTotal.Font.FontFamily, lblTSTotal.Font.Size, FontStyle.Bold)
                    .lblRemainingAmount.Size = lblTSTotal.Size
                    .lblRemainingAmount.Dock = DockStyle.Fill
                    .lblRemainingAmount.Margin = lblTSTotal.Margin
                    ' The remaining amount's numeric text is rewritten as "caption: 12.50", so it
                    ' must still parse as a number here.
                    .lblRemainingAmount.Text = String.Format("{0}: {1}", .lblRemaining.Text, Format(CDbl(.lblRemainingAmount.Text), "#0.00"))
                    .lblRemainingAmount.ForeColor = .lblRemaining.ForeColor
                    CalculateTotalPaid()
                    ' The handlers are attached after CalculateTotalPaid, so the initial label
                    ' values do not fire them.
                    AddHandler CType(.lblTotalPaid, Control).TextChanged, AddressOf lblTotalPaid_TextChanged
                    AddHandler CType(.lblRemainingAmount, Control).TextChanged, AddressOf lblRemainingAmount_TextChanged
                    AddHandler .dgView.CellEnter, AddressOf dgViewPayment_CellEnter
                    AddHandler .dgView.CellLeave, AddressOf dgViewPayment_CellLeave
                End With
            End If

            pnlLeft.ResumeLayout()
            DoEvents()
            ' The check for Nothing covers a failed validation that built no payment form.
            If frmMixedPayment IsNot Nothing Then frmMixedPayment.FocusOnDataGridView()
        Catch ex As Exception
            WriteError(ex, "TouchScreenNewForm.btnPayment_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the lot panel, this removes the main grid entirely and puts the payment grid in its
    ''' pnlLeft cell (0,3). The total label shrinks to the small font, the paid and remaining labels
    ''' take pnlCommon rows 1 and 2, and btnExit is disabled as well.
    ''' </summary>
    Private Sub ShowPaymentPanel()
        pnlLeft.SuspendLayout()

        btnUser.Enabled = False
        splLeftRight.Enabled = False
        btnSettings.Enabled = False
        btnPartner.Enabled = False
        pnlPayments.Enabled = False
        lblTSTotal.Font = New Font(lblTSTotal.Font.FontFamily, MillimetresToPoints(TSTotalFontSize.Small), FontStyle.Bold)
        pnlRight.Enabled = False
        btnExit.Enabled = False

        pnlLeft.Controls.Remove(dgView)

        frmMixedPayment.Controls.Remove(frmMixedPayment.lblTotalPaid)
        frmMixedPayment.Controls.Remove(frmMixedPayment.lblRemainingAmount)

        pnlCommon.Controls.Add(frmMixedPayment.lblTotalPaid, 0, 1)
        pnlCommon.Controls.Add(frmMixedPayment.lblRemainingAmount, 0, 2)

        frmMixedPayment.Controls.Remove(frmMixedPayment.dgView)
        pnlLeft.Controls.Add(frmMixedPayment.dgView, 0, 3)

        ' The payment type and advanced-payment ID columns are hidden when present.
        If frmMixedPayment.dgView.Columns.Contains("PaymentTypeID") Then frmMixedPayment.dgView.Columns("PaymentTypeID").Visible = False
        If frmMixedPayment.dgView.Columns.Contains("IsAdvancedPayment") Then frmMixedPayment.dgView.Columns("IsAdvancedPayment").Visible = False

        pnlOKCancel.Visible = True
        btnNoteOperation.Visible = True

        pnlLeft.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Puts the main grid back at pnlLeft (0,3), detaches the paid and remaining labels, restores
    ''' the large total font and re-enables Exit, using the same btnUser rule as
    ''' RestoreFromLotsPanel.
    ''' </summary>
    Private Sub RestoreFromPaymentPanel()
        pnlLeft.SuspendLayout()

        pnlOKCancel.Visible = False
        btnNoteOperation.Visible = False
        pnlLeft.Controls.Add(dgView, 0, 3)
        DisableInvalidRow()

        pnlCommon.Controls.Remove(frmMixedPayment.lblTotalPaid)
        pnlCommon.Controls.Remove(frmMixedPayment.lblRemainingAmount)
        lblTSTotal.Font = New Font(lblTSTotal.Font.FontFamily, MillimetresToPoints(TSTotalFontSize.Large), FontStyle.Bold)
        pnlPayments.Enabled = IsPayment()
        btnPartner.Enabled = True
        btnUser.Enabled = ((state And CType(3, TMode)) = 0 OrElse Not pnlPayments.Enabled)
        splLeftRight.Enabled = btnUser.Enabled
        btnSettings.Enabled = True
        pnlRight.Enabled = True
        btnExit.Enabled = True

        pnlLeft.ResumeLayout()
    End Sub

End Class
End Namespace
