' Part of a touch-screen sales form that closes the screen, completes payments, routes keyboard
' shortcuts, switches the operator by password and shows or leaves the authorization and settings
' panels. Every handler reads or changes the flag value state, made of TMode bits (User, Settings,
' Payment, Operation, Partner, Authorization), and enables or disables panels to match it. The
' settings grid dgViewSettings uses fixed row positions: row 0 holds the object, row 1 the
' partner, row 2 the print action and rows 3 to 12 boolean options, which CheckCurrentStatus
' copies into tempSettings. Closing restores the toolbar, the MDI parent's caption and minimum
' size, and the WarningSaveChanges flag that btnExit_Click sets just before closing.
Imports System.Drawing.Printing
Imports Telbebex.Common
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Data
Imports DBException = Telbebex.Common.Exceptions.DBException
Imports Telbebex.Resources

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm
#Region "Methods"

    ''' <summary>
    ''' In user-switch mode outside the settings panel Exit only backs out of the password panel
    ''' through the cancel handler; the screen stays open.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Both bit tests must hold: the User bit is set and the Settings bit is clear; any other
        ' mix closes the form.
        If (state And TMode.User) <> 0 AndAlso (state And TMode.Settings) = 0 Then
            'The cancel button click event exit and close the user panel
            ClosingFlag = True
            btnCancelOperation_Click(sender, e)
        Else
            ' ClosingFlag is set before Close() so it is already true while the closing events
            ' run.
            ClosingFlag = True
            ' The warning is raised only when the third cell of the first grid row has text.
            ' Convert.ToString turns Nothing and DBNull into an empty string, so an empty cell
            ' turns the warning off. OnFormClosing puts the saved value back after the base
            ' closing handlers have read it.
            If Not String.IsNullOrEmpty(Convert.ToString(DirectCast(dgView, System.Windows.Forms.DataGridView).Rows(0).Cells(2).Value)) Then
                m_operation.Config.WarningSaveChanges = True
            Else
                m_operation.Config.WarningSaveChanges = False
            End If
            Close()
        End If
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' The base handler and FormClosing subscribers run first, so they see the
        ' WarningSaveChanges value set by btnExit_Click and can cancel the close.
        MyBase.OnFormClosing(e)
        SuspendLayout()
        ' Teardown runs only when nobody cancelled the close; a cancelled close leaves the screen
        ' as it was.
        If Not e.Cancel Then
            ShowTouchScreen(False)
            ' stateSaved makes sure the control layout is saved only once, even if closing is
            ' attempted again after an earlier attempt.
            If Not stateSaved Then
                SaveControlsState()
                stateSaved = True
            End If
            ' m_IsToolBar holds the toolbar setting that ChangeUser hid, so the user's own choice
            ' comes back when the form closes.
            If m_IsToolBar <> m_sale.Config.ShowToolbar Then
                m_sale.Config.ShowToolbar = m_IsToolBar
                ToolBarVisibility()
            End If
            CloseMixedPaymentForm()
            CloseLotForm()
            ParentForm.Text = CommonModule.MDIShellText
            MdiParent.MinimumSize = mdiParentMinimumSize
            SetMDIObject(String.Empty)
        End If
        ' Called whether or not the close was cancelled, so each SuspendLayout above has a
        ' matching ResumeLayout.
        ResumeLayout()
        ' Outside the If, so even a cancelled close restores the warning flag to its value from
        ' before btnExit_Click changed it.
        m_operation.Config.WarningSaveChanges = originalWarningSaveChanges
    End Sub

    ''' <summary>
    ''' isSave is a reentry guard: Enter in the payment grid and other callers can reach this method
    ''' while a save is still running, and a second call then does nothing. withFocus is True on the
    ''' Enter-key path.
    ''' </summary>
    Protected Sub PerformPaymentOperation(Optional ByVal withFocus As Boolean = False)
        If Not isSave Then
            Try
                isSave = True
                ' XOR flips both bits. For example, state = Payment becomes Operation, and state =
                ' Payment Or Operation becomes 0. The Catch block flips them back while the
                ' payment panel is still shown.
                state = state Xor TMode.Payment Xor TMode.Operation
                If withFocus Then
                    frmMixedPayment.dgView.Focus()
                End If
                ' Commits any half-typed amount in the payment grid before the operation is saved.
                frmMixedPayment.dgView.EndEdit()
                frmMixedPayment.Refresh()
                ' All inputs are disabled during the save so no further payment, note or numpad
                ' input can change the operation mid-save.
                frmMixedPayment.Enabled = False
                btnOKOperation.Enabled = False
                btnCancelOperation.Enabled = False
                pnlNumPad.Enabled = False
                btnNoteOperation.Enabled = False
                frmMixedPayment.dgView.Enabled = False
                ' Save operation notes
                SetOperationNotes(m_operation.DocNote, True)
                ' The save and the return from the payment panel come before the partner reset, so
                ' the saved document keeps the partner it was paid with.
                SaveTouchScreenOperation()
                RestoreFromPaymentPanel()
                ' mnuPaymentsContext.Tag, when set, is an operation state handed to
                ' RestoreOperationState below and then cleared; only when it is empty does the
                ' total label take the payment form's remaining amount.
                If mnuPaymentsContext.Tag Is Nothing Then
                    lblTSTotal.Text = frmMixedPayment.lblRemainingAmount.Text
                End If
                frmMixedPayment.dgView.Enabled = True
                CloseMixedPaymentForm()
                ' After a sale the partner goes back to the default from settings row 1, which
                ' CheckCurrentStatus copies into tempSettings.
                m_operation.PartnerID = tempSettings.PartnerID
                PerformPartnerChange(m_operation.PartnerID)
                RestoreOperationState(mnuPaymentsContext.Tag)
                mnuPaymentsContext.Tag = Nothing
                RefreshRowNumberDisplay()
                btnOKOperation.Enabled = True
                btnCancelOperation.Enabled = True
                btnNoteOperation.Enabled = True
                pnlNumPad.Enabled = True
            Catch ex As Exception
                If frmMixedPayment IsNot Nothing Then
                    frmMixedPayment.Enabled = True
                    frmMixedPayment.dgView.Enabled = True
                End If
                btnOKOperation.Enabled = True
                btnCancelOperation.Enabled = True
                btnNoteOperation.Enabled = True
                pnlNumPad.Enabled = True
                ' Still on the payment panel: its state comes back, as its Cancel expects.
                If pnlOKCancel.Visible Then state = state Xor TMode.Payment Xor TMode.Operation
                ErrorReport.ShowError(ex, "PerformPaymentOperation", "")
            Finally
                ' Cleared in Finally so a failed save does not block the next attempt.
                isSave = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Writes the same note into the Note column of each row in the operation table.
    ''' </summary>
    Protected Overrides Sub SetOperationNotes(ByVal note As String, ByVal isApplyToAll As Boolean)
        For Each oRow As DataRow In m_operation.OperationTable.Rows
            oRow("Note") = note
        Next
    End Sub
    ''' <summary>
    ''' Keyboard router. In settings mode only F4 does anything, and every key is swallowed there.
    ''' Elsewhere the keys are dispatched on the current state value, and the base class then
    ''' handles the key unless a branch returned first.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If inSettings Then
                If keyData = Keys.F4 Then
                    ' settingsObj is set by dgView_CurrentCellChanged: True when the Status cell
                    ' of row 0 (object) is current, False for row 1 (partner). F4 therefore opens
                    ' the picker for the selected row.
                    If settingsObj Then
                        CommonModule.Busy(True)
                        m_objects.Nomenclature_Groups.SkipDefaultGroup = True
                        Dim objectsForm As New ObjectsForm(m_objects, False, True)
                        If objectsForm.ShowDialog() = DialogResult.OK Then
                            m_operation.ObjectID = m_objects.Object.ID
                            ' The chosen ID goes into SettingValue, where CheckCurrentStatus reads
                            ' it, and the display name goes into Status. InitializeEditingControl
                            ' makes the cell show the new name at once.
                            DirectCast(dgViewSettings, MIDataGridView).Rows(0).Cells("SettingValue").Value = m_objects.Object.ID
                            DirectCast(dgViewSettings, MIDataGridView).Rows(0).Cells("Status").Value = m_objects.Object.Name
                            Dim statusCell As TextBoxCell = DirectCast(DirectCast(dgViewSettings, MIDataGridView).Rows(0).Cells("Status"), TextBoxCell)
                            statusCell.InitializeEditingControl(0, m_objects.Object.Name, statusCell.Style)

                        End If
                        objectsForm.Dispose()
                        CommonModule.Busy(False)
                    Else
                        CommonModule.Busy(True)
                        m_partners.Nomenclature_Groups.SkipDefaultGroup = True
                        Dim partnersForm As New PartnersForm(m_partners, False, True)
                        If partnersForm.ShowDialog() = DialogResult.OK Then
                            m_operation.PartnerID = m_partners.Partner.ID
                            SetSelectedPartner(m_operation.PartnerID)
                            DirectCast(dgViewSettings, MIDataGridView).Rows(1).Cells("SettingValue").Value = m_partners.Partner.ID
                            DirectCast(dgViewSettings, MIDataGridView).Rows(1).Cells("Status").Value = m_partners.Partner.Company
                            Dim statusCell As TextBoxCell = DirectCast(DirectCast(dgViewSettings, MIDataGridView).Rows(1).Cells("Status"), TextBoxCell)
                            statusCell.InitializeEditingControl(0, m_partners.Partner.Company, statusCell.Style)

                        End If
                        partnersForm.Dispose()
                        CommonModule.Busy(False)
                    End If
                End If
                ' Returning True for every key while in settings stops Enter, Escape and the other
                ' keys from reaching the sales grid or the base form.
                Return True
            End If
            Select Case keyData

                Case Keys.Enter
                    ' Select Case compares the whole value, so a state with extra bits set, such
                    ' as User, matches none of these cases and the key goes to the base class.
                    Select Case state
                        Case TMode.Payment, TMode.Operation Or TMode.Payment
                            ' Enter only acts on the last payment row. If the remaining-amount
                            ' label is green, the payment is performed; otherwise the cursor jumps
                            ' back to the first row's PaidAmount cell. On other rows the key falls
                            ' through to the base handler.
                            If DirectCast(frmMixedPayment.dgView, MIDataGridView).CurrentCell.RowIndex = DirectCast(frmMixedPayment.dgView, MIDataGridView).Rows.Count - 1 Then
                                If DirectCast(frmMixedPayment.lblRemainingAmount, Label).ForeColor = Color.Green Then
                                    PerformPaymentOperation(True)
                                Else
                                    DirectCast(frmMixedPayment.dgView, MIDataGridView).CurrentCell = DirectCast(frmMixedPayment.dgView, MIDataGridView).Rows(0).Cells("PaidAmount")
                                End If
                                Return True
                            End If
                        Case TMode.Operation
                            ' In plain operation mode the grid's own dialog-key handling decides
                            ' the result.
                            Return DirectCast(dgView, MIDataGridView).ProcessDgvDialogKey(keyData)
                        ' In partner modes Enter applies the goods filter and counts visible
                        ' buttons, stopping at the second one. Exactly one button is clicked as if
                        ' touched; none triggers the club-card check; two or more do nothing.
                        Case TMode.Partner, TMode.Partner Or TMode.Operation
                            Dim btnCount As Integer = 0
                            Dim visibleButton As MITouchButton = Nothing
                            NomenclatureFilter()
                            ' pnlGoods contains exactly one GoodButton visible after search
                            For Each button As MITouchButton In pnlGoods.Controls
                                If button.Visible Then
                                    btnCount += 1
                                    If btnCount = 1 Then visibleButton = button
                                    If btnCount > 1 Then Exit For
                                End If
                            Next
                            If btnCount = 1 Then
                                Goods_Click(visibleButton, New EventArgs())
                                tbNomenclaturesFilter.Clear()

                            ElseIf btnCount = 0 Then
                                ' if selected club card, then switch to Goods and redo filter
                                If m_partners.ClubCardDetected(tbNomenclaturesFilter.Text.Trim()) Then
                                    RefreshGoodsButtonsTouchScreen()
                                    tbNomenclaturesFilter_TextChanged(tbNomenclaturesFilter, New EventArgs())
                                    NomenclatureFilter()
                                    ' After the club-card refresh and refilter, the first control
                                    ' in pnlGoods is clicked as the selected item.
                                    Goods_Click(pnlGoods.Controls(0), New EventArgs())
                                    tbNomenclaturesFilter.Clear()
                                End If
                            End If
                    End Select
                Case Keys.Escape
                    ' While a text cell is being edited, Escape undoes the typed text instead of
                    ' cancelling or closing.
                    If TypeOf (ActiveControl) Is DataGridViewTextBoxEditingControl Then
                        Dim dgv As DataGridViewTextBoxEditingControl = DirectCast(ActiveControl, DataGridViewTextBoxEditingControl)
                        dgv.Undo()
                        dgv.ClearUndo()
                    Else
                        If btnCancelOperation.Visible = True Then
                            btnCancelOperation_Click(btnCancelOperation, New EventArgs)
                        Else
                            ' With no cancel button shown, Escape closes the whole screen; True
                            ' stops further handling of the key.
                            ClosingFlag = True
                            Close()
                            FocusOnDataGridView()
                            Return True
                        End If
                    End If
                ' Ctrl+Enter first recalculates the paid total in payment mode, so the OK handler
                ' sees current amounts.
                Case Keys.Enter Or Keys.Control
                    If (state And TMode.Payment) <> 0 Then
                        CalculateTotalPaid()
                    End If
                    If btnOKOperation.Visible AndAlso btnOKOperation.Enabled Then
                        btnOKOperation_Click(btnOKOperation, New System.EventArgs)
                    End If
            End Select
            ' Keeps the Name column's editor single-line so Enter is not taken as a new line
            ' inside the cell.
            If DirectCast(dgView, MIDataGridView).EditingControl IsNot Nothing AndAlso DirectCast(dgView, MIDataGridView).CurrentCell IsNot Nothing Then
                If DirectCast(dgView, MIDataGridView).Columns(DirectCast(dgView, MIDataGridView).CurrentCell.ColumnIndex).Name = "Name" Then
                    DirectCast(DirectCast(dgView, MIDataGridView).EditingControl, System.Windows.Forms.TextBox).Multiline = False
                End If
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ProcessCmdKey", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Switches the operator after a password check. A wrong password returns False with the panels
    ''' untouched. A correct password for the same operator only closes the password panel. A
    ''' different operator also rebuilds the toolbar, permissions, saved layout and operation state.
    ''' </summary>
    Private Function ChangeUser(ByVal password As String) As Boolean
        Dim operatorWasChanged As Boolean
        SaveControlsState()
        ' The current goods-group position is kept before the switch.
        m_goodsGroups = contextGoods.Groups.GetIndex()
        If ActiveUserChangeWithPassword(True, password, False) = False Then
            Return False
        End If
        Dim n As Message
        Dim nativeWindow As NativeWindow
        pnlLeft.SuspendLayout()
        nativeWindow = NativeWindow.FromHandle(pnlLeft.Handle)
        ' Message &HB with wParam 0 goes to the panel's default window procedure; the same message
        ' with wParam 1 near the end of the method closes this pair around the rebuild.
        n = Message.Create(pnlLeft.Handle, &HB, Nothing, Nothing)
        nativeWindow.DefWndProc(n)
        ' Compared with the ID set by the password change just above; the rebuild runs only when
        ' that ID differs from the sale's operator.
        If m_sale.OperatorID <> m_sale.Config.ActiveUserID Then
            CommonModule.Busy(True)
            ShowTouchScreen(True)
            m_IsToolBar = m_sale.Config.ShowToolbar
            ' The touch screen always runs with the toolbar hidden; the previous setting stays in
            ' m_IsToolBar until OnFormClosing restores it.
            m_sale.Config.ShowToolbar = False
            CommonModule.Busy(False)
            If m_IsToolBar <> m_sale.Config.ShowToolbar Then
                ToolBarVisibility()
            End If
            m_sale.OperatorID = m_sale.Config.ActiveUserID
            ' When the configuration gives an object ID above zero, the operator is locked
            ' read-only and the operator and location are filled from it; otherwise the lock is
            ' set without a fixed location.
            If m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True) > 0 Then
                operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly
                m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True), m_operation.Config.ActiveUserID)
            Else
                operatorLock = CommonModule.OperatorLockMode.OperatorLockSet
            End If
            SetSelectedPartner(m_sale.PartnerID)
            SetSelectedObject(m_sale.ObjectID)
            SetControlsPermissions()
            statePersistency = New ElementStatePersistency
            oldFolderIndex = ElementStatePersistency.FolderIndex
            ' FolderIndex is shared, so it is set to "1" only while the state file loads and then
            ' put back, leaving other readers unaffected.
            ElementStatePersistency.FolderIndex = "1"
            statePersistency.Load(String.Format(stateFileName, ""))
            ElementStatePersistency.FolderIndex = oldFolderIndex
            ' Both tags are cleared so that later in this method only what LoadControlsState
            ' stores is used. An empty btnCollapse.Tag casts to False, and an empty btnExit.Tag
            ' makes the restore fall back to mnuPaymentsContext.Tag.
            btnCollapse.Tag = Nothing
            btnExit.Tag = Nothing
            LoadControlsState(True)
            RestoreSettings()
            operatorWasChanged = True
        End If
        pnlOKCancel.Visible = False
        tbPassword.Visible = False
        tbPassword.Text = String.Empty
        lblPasswordChange.Visible = False
        btnUser.Enabled = True
        ' Payments and the splitter are mutually exclusive: when payments are allowed the splitter
        ' is locked.
        pnlPayments.Enabled = IsPayment()
        splLeftRight.Enabled = Not pnlPayments.Enabled
        btnPartner.Enabled = True
        btnSettings.Enabled = True
        lblTSTotal.Visible = True
        dgView.Visible = True
        DisableInvalidRow()
        FocusOnDataGridView()
        If operatorWasChanged Then
            RestoreOperationState(IIf(btnExit.Tag Is Nothing, mnuPaymentsContext.Tag, btnExit.Tag))
            RefreshGoodsButtonsTouchScreen()
            SetNumPadState(DirectCast(btnCollapse.Tag, Boolean))
            RefreshGoodsGroupsButtons(0)
            DirectCast(dgView, MIDataGridView).Columns("Discount").Visible = tempSettings.IsDiscount
        End If
        dgView.Focus()
        nativeWindow = NativeWindow.FromHandle(pnlLeft.Handle)
        n = Message.Create(pnlLeft.Handle, &HB, New IntPtr(1), Nothing)
        nativeWindow.DefWndProc(n)
        pnlLeft.ResumeLayout()
        pnlLeft.Refresh()
        pnlRight.Enabled = True
        PnlSettings_OperatorTools(password)
        ' True is returned whenever the password was accepted, whether or not the operator
        ' changed.
        Return True
    End Function

    Private Sub btnUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUser.Click
        ' Switching needs at least two users that are not deleted; with zero or one the warning is
        ' shown and no state changes.
        If CInt(m_operation.DatabaseApplication.ExecuteScalar("SELECT COUNT(ID) FROM users WHERE [Deleted] = " & UserDeleted.NotDeleted)) <= 1 Then
            MIMessageBox.Show(Dictionary.GetResource("strOnlyOneUser"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Exit Sub
        End If
        pnlLeft.SuspendLayout()
        ' Setting the User bit makes btnExit_Click and RestoreFromAuthorizationPanel treat the
        ' screen as being in user-switch mode.
        state = state Or TMode.User
        ' Everything except the password box and OK/Cancel is hidden or disabled, so nothing else
        ' can change the sale while the password is typed.
        dgView.Visible = False
        lblTSTotal.Visible = False
        btnSettings.Enabled = False
        btnPartner.Enabled = False
        splLeftRight.Enabled = False
        pnlPayments.Enabled = False
        btnUser.Enabled = False
        pnlRight.Enabled = False
        lblPasswordChange.Visible = True
        tbPassword.Visible = True
        tbPassword.Focus()
        btnOKOperation.Enabled = True
        pnlOKCancel.Visible = True
        pnlLeft.ResumeLayout()
        LogAdvancedData(m_operation.GetResourceString("strSwitchUserTooltip"))
    End Sub

    ''' <summary>
    ''' Same layout as btnUser_Click but marks the Authorization bit, skips the user-count check and
    ''' repaints the panel at once.
    ''' </summary>
    Private Sub ShowAuthorizationPanel()
        pnlLeft.SuspendLayout()
        state = state Or TMode.Authorization
        dgView.Visible = False
        lblTSTotal.Visible = False
        btnSettings.Enabled = False
        btnPartner.Enabled = False
        splLeftRight.Enabled = False
        pnlPayments.Enabled = False
        btnUser.Enabled = False
        pnlRight.Enabled = False
        lblPasswordChange.Visible = True
        tbPassword.Visible = True
        tbPassword.Focus()
        btnOKOperation.Enabled = True
        pnlOKCancel.Visible = True
        pnlLeft.ResumeLayout()
        pnlLeft.Refresh()
    End Sub
    ''' <summary>
    ''' Leaves the password panel. Payments are re-enabled only when allowed and no partner is being
    ''' chosen, and the user button and splitter follow from that.
    ''' </summary>
    Private Sub RestoreFromAuthorizationPanel()
        pnlLeft.SuspendLayout()
        pnlOKCancel.Visible = False
        tbPassword.Visible = False
        tbPassword.Text = String.Empty
        lblPasswordChange.Visible = False
        pnlRight.Enabled = True
        ' True only when payments are allowed and the Partner bit is clear.
        pnlPayments.Enabled = IsPayment AndAlso Not (state And TMode.Partner) <> 0
        ' Example: with the User bit set and payments enabled, both tests are false and user
        ' switching stays disabled; once payments are off, it is enabled in any mode.
        btnUser.Enabled = (state And (TMode.User Or TMode.Settings)) = 0 OrElse Not pnlPayments.Enabled
        splLeftRight.Enabled = Not pnlPayments.Enabled
        btnPartner.Enabled = True
        btnSettings.Enabled = True
        lblTSTotal.Visible = True
        dgView.Visible = True
        DisableInvalidRow()
        pnlLeft.ResumeLayout()
        FocusOnDataGridView()
    End Sub
    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        ' inSettings makes ProcessCmdKey handle only F4 and swallow every other key until the
        ' settings panel is left.
        inSettings = True
        state = state Or TMode.Settings
        m_objects.Find(m_sale.ObjectID)
        SetMDIObject(m_objects.Object.Name)
        InitGridViewColumns()
        ' disable editing for non-admin users
        If CInt(m_operation.DatabaseApplication.ExecuteScalar("SELECT userlevel FROM users WHERE ID = ?", m_operation.Config.ActiveUserID)) = 0 Then
            DirectCast(dgViewSettings, MIDataGridView).ReadOnly = True
        Else
            DirectCast(dgViewSettings, MIDataGridView).ReadOnly = False
        End If
        ShowSettingsPanel()
        LogAdvancedData(m_operation.GetResourceString("strSetupTooltip"))
    End Sub

    ''' <summary>
    ''' Handles the settings grid. Moving onto the Status cell of row 0 or 1 chooses which picker F4
    ''' opens. Any other row gets a combo list: print options for row 2, the shared option list for
    ''' the rest.
    ''' </summary>
    Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgViewSettings.CurrentCellChanged
        If DirectCast(dgViewSettings, MIDataGridView).CurrentCell IsNot Nothing Then
            If DirectCast(dgViewSettings, MIDataGridView).Columns("Status") IsNot Nothing Then
                If DirectCast(dgViewSettings, MIDataGridView).Columns("Status").Index = DirectCast(dgViewSettings, MIDataGridView).CurrentCell.ColumnIndex Then
                    Select Case DirectCast(dgViewSettings, MIDataGridView).CurrentCell.RowIndex
                        Case 0
                            settingsObj = True
                        Case 1
                            settingsObj = False
                        Case Else
                            Dim statusCell As ComboBoxCell = DirectCast(DirectCast(dgViewSettings, MIDataGridView).CurrentCell, ComboBoxCell)
                            If DirectCast(dgViewSettings, MIDataGridView).CurrentCell.RowIndex = 2 Then
                                statusCell.DataSource = printOptions.DefaultView
                            Else
                                statusCell.DataSource = settingsOptions.DefaultView
                            End If
                            statusCell.DisplayMember = "Name"
                            statusCell.ValueMember = "Index"
                            statusCell.ReadOnly = False
                            ' Removing before adding keeps exactly one subscription, even when the
                            ' same cell is entered again and again.
                            RemoveHandler statusCell.SelectedIndexChanged, AddressOf CurrentCellValueChanged
                            AddHandler statusCell.SelectedIndexChanged, AddressOf CurrentCellValueChanged
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen combo value into SettingValue and its display text into Status of the
    ''' current row; only the Status column is handled.
    ''' </summary>
    Private Sub CurrentCellValueChanged(ByVal sender As Object, ByVal e As Telbebex.Controls.ComboBoxEventArgs)
        If DirectCast(dgViewSettings, MIDataGridView).CurrentCell IsNot Nothing Then
            If DirectCast(dgViewSettings, MIDataGridView).CurrentCell.ColumnIndex = DirectCast(dgViewSettings, MIDataGridView).Columns("Status").Index Then
                DirectCast(dgViewSettings, MIDataGridView).Rows(DirectCast(dgViewSettings, MIDataGridView).CurrentCell.RowIndex).Cells("SettingValue").Value = e.ComboValue
                DirectCast(dgViewSettings, MIDataGridView).Rows(DirectCast(dgViewSettings, MIDataGridView).CurrentCell.RowIndex).Cells("Status").Value = e.ComboItem
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the settings grid by fixed row position into tempSettings. The rows must stay in this
    ''' order, and each SettingValue must convert to its target type; a failing conversion throws to
    ''' the caller.
    ''' </summary>
    Private Sub CheckCurrentStatus()
        tempSettings.ObjectID = CInt(DirectCast(dgViewSettings, MIDataGridView).Rows(0).Cells("SettingValue").Value)
        tempSettings.PartnerID = CInt(DirectCast(dgViewSettings, MIDataGridView).Rows(1).Cells("SettingValue").Value)
        tempSettings.PrintAction = CByte(DirectCast(dgViewSettings, MIDataGridView).Rows(2).Cells("SettingValue").Value)
        tempSettings.IsVeryUsed = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(3).Cells("SettingValue").Value)
        tempSettings.IsAvailable = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(4).Cells("SettingValue").Value)
        tempSettings.IsGroupSimilarItems = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(5).Cells("SettingValue").Value)
        tempSettings.IsCode = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(6).Cells("SettingValue").Value)
        tempSettings.IsPrice = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(7).Cells("SettingValue").Value)
        tempSettings.IsImage = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(8).Cells("SettingValue").Value)
        tempSettings.IsSound = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(9).Cells("SettingValue").Value)
        tempSettings.IsDeleteRow = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(10).Cells("SettingValue").Value)
        tempSettings.IsDiscount = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(11).Cells("SettingValue").Value)
        tempSettings.IsStoreQuantity = CBool(DirectCast(dgViewSettings, MIDataGridView).Rows(12).Cells("SettingValue").Value)
    End Sub

    ''' <summary>
    ''' Removes the settings panel and puts the sales grid back at column 0, row 3 of pnlLeft. The
    ''' numpad or its collapsed form is shown from btnCollapse.Tag, where an empty tag casts to
    ''' False and shows the full numpad.
    ''' </summary>
    Private Sub RestoreFromSettingsPanel()
        pnlLeft.SuspendLayout()
        pnlNumPad.SuspendLayout()
        pnlOKCancel.SuspendLayout()
        pnlPayments.SuspendLayout()
        pnlLeft.Controls.Remove(pnlSettings)
        pnlCollapsed.Visible = DirectCast(btnCollapse.Tag, Boolean)
        pnlNumPad.Visible = Not pnlCollapsed.Visible
        pnlOKCancel.Visible = False
        lblTSTotal.Visible = True
        dgView.Visible = True
        pnlLeft.Controls.Add(dgView, 0, 3)
        DisableInvalidRow()
        btnSettings.Enabled = True
        btnPartner.Enabled = True
        pnlPayments.Enabled = IsPayment AndAlso Not (state And TMode.Partner) <> 0
        ' User switching and the splitter stay disabled while payments are enabled or a partner is
        ' being chosen.
        btnUser.Enabled = Not pnlPayments.Enabled AndAlso Not (state And TMode.Partner) <> 0
        ' The splitter follows the user button. Example: payments allowed and no partner bit gives
        ' payments enabled, which leaves user switching and the splitter both disabled.
        splLeftRight.Enabled = btnUser.Enabled
        pnlRight.Enabled = True
        pnlLeft.ResumeLayout()
        pnlNumPad.ResumeLayout()
        pnlOKCancel.ResumeLayout()
        pnlPayments.ResumeLayout()
        FocusOnDataGridView()
    End Sub
#End Region

End Class
End Namespace
