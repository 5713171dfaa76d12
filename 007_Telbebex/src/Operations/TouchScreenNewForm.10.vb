' Drives part of the touch-screen sale form: payment buttons and their menu, the operator's
' permissions, the text filter and page box over the nomenclature lists, switching between goods
' and partners, and the checks run before an operation is accepted. SetControlsPermissions runs
' SetPayments first and then reads the operator's level. Typing in the filter box restarts a
' timer, and its tick applies a RowFilter to the shared context view and redraws the group and
' goods buttons. The TMode flags in state decide which branch password entry and the partner
' button take. The partner button swaps context between contextGoods and contextPartners, saving
' the outgoing context each time.
Imports Telbebex.Nomenclatures
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Security
Imports System.ComponentModel

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

#Region "Permissions"

    ''' <summary>
    ''' Loads the stored payment types and adds an advance-payment row. Cash and card button texts
    ''' are bound to filtered views of that table. Every other row becomes a context-menu item,
    ''' unless the user's bank or other permission hides it.
    ''' </summary>
    Private Sub SetPayments()
        pnlPayments.SuspendLayout()

        Dim tPaymentTypes As New PaymentTypes(m_sale.DatabaseApplication, m_sale.DatabaseReplication)
        Dim dt As DataTable = tPaymentTypes.GetPaymentTypes
        Dim dr As DataRow = dt.NewRow

        ' ID -1 and method other mark the advance row as a synthetic entry, so it falls into the
        ' others view and ends up in the menu.
        dr("ID") = -1
        dr("Name") = Resources.Dictionary.GetResource("strAdvancePayment")
        dr("PaymentMethod") = PaymentMethod.other
        dr("TypeName") = Resources.Dictionary.GetResource("strAdvancePayment")
        dt.Rows.Add(dr)

        If mnuPaymentsContext IsNot Nothing Then
            For Each Item As ToolStripMenuItem In mnuPaymentsContext.Items
                RemoveHandler Item.Click, AddressOf btnPayment_Click
            Next
        End If
        ' The menu is rebuilt from empty on each call, after its click handlers are detached, so
        ' repeated calls do not stack duplicate items.
        mnuPaymentsContext.Items.Clear()

        btnPaymentOthers.Text = Resources.Dictionary.GetResource("strOther")
        ' The count already includes the advance row. With one stored type it is 2 and the button
        ' is enabled; with none it is 1 and the button is disabled.
        btnPaymentCombined.Enabled = dt.Rows.Count > 1
        btnPaymentCombined.Text = Resources.Dictionary.GetResource("strCombination")

        Dim DataView As New DataView(dt)
        ' These views stay live over dt, so the two action rows added below still show up in
        ' DataViewOthers when ToTable is called.
        DataView.RowFilter = "PaymentMethod = " & PaymentMethod.cash

        Dim DataViewCard As New DataView(dt)
        DataViewCard.RowFilter = "PaymentMethod = " & PaymentMethod.card

        Dim DataViewOthers As New DataView(dt)
        DataViewOthers.RowFilter = "PaymentMethod <> " & PaymentMethod.cash & " And " & _
                                   "PaymentMethod <> " & PaymentMethod.card

        btnPaymentCash.DataBindings.Clear()
        ' Binding Text to a DataView shows TypeName of the view's current row, which is its first
        ' match.
        btnPaymentCash.DataBindings.Add("Text", DataView, "TypeName")
        btnPaymentCard.DataBindings.Clear()
        btnPaymentCard.DataBindings.Add("Text", DataViewCard, "TypeName")

        Using otherPaymentsFont As New Font(mnuPaymentsContext.Font.FontFamily, MillimetresToPoints(4.5), FontStyle.Bold)
            ' Other payments
            dr = dt.NewRow
            ' Both action rows use TMenuAction values as IDs, not payment type IDs. GetPaymentName
            ' turns IDs -2 and -3 into dedicated item names.
            dr("ID") = TMenuAction.SaveSuspended
            dr("Name") = Resources.Dictionary.GetResource("strSaveSuspended")
            dr("PaymentMethod") = PaymentMethod.other
            dr("TypeName") = Resources.Dictionary.GetResource("strPaidOther")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("ID") = TMenuAction.ClearOperation
            dr("Name") = Resources.Dictionary.GetResource("strClearTable")
            dr("PaymentMethod") = PaymentMethod.other
            dr("TypeName") = Resources.Dictionary.GetResource("strPaidOther")
            dt.Rows.Add(dr)

            ' ToTable takes a snapshot of the filtered rows, including the advance and action
            ' rows.
            For Each r As DataRow In DataViewOthers.ToTable.Rows
                ' AndAlso binds tighter than OrElse. A row is skipped when its method is 2 and the
                ' bank setting is disabled, or when its method is other and the other setting is
                ' disabled. The advance and action rows are also method other, so they drop out in
                ' the second case.
                If CByte(r("PaymentMethod")) = 2 AndAlso
                    UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesBank") = PermisionType.Disabled _
                    OrElse CByte(r("PaymentMethod")) = PaymentMethod.other AndAlso
                    UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesOther") = PermisionType.Disabled _
                    Then

                    Continue For
                End If
                ' A row whose ID is not above TMenuAction.SaveSuspended gets an extra blank item
                ' before it, unless the menu is still empty.
                If mnuPaymentsContext.Items.Count > 0 AndAlso CInt(r("ID")) <= TMenuAction.SaveSuspended Then
                    mnuPaymentsContext.Items.Add(New MIToolStripMenuItem())
                End If

                AddMenuItem(mnuPaymentsContext, GetPaymentName(CInt(r("ID"))), otherPaymentsFont, r("Name").ToString,
                    AddressOf btnPayment_Click, r)
            Next
        End Using

        ' The panel's enabled state is saved and forced on while the button states are set, then
        ' restored at the end, so callers see it unchanged.
        Dim e As Boolean = pnlPayments.Enabled
        pnlPayments.Enabled = True

        btnPaymentCash.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesCash") = PermisionType.Available
        btnPaymentCard.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesCard") = PermisionType.Available
        ' Others needs either the other or the bank permission and at least one menu item that
        ' survived the filtering above.
        btnPaymentOthers.Enabled = (UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesOther") = PermisionType.Available _
            OrElse UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesBank") = PermisionType.Available) _
            AndAlso mnuPaymentsContext.Items.Count > 0

        ' If every payment button ended up disabled, cash is turned back on so at least one way to
        ' pay remains.
        If Not btnPaymentCash.Enabled AndAlso
            Not btnPaymentCard.Enabled AndAlso
            Not btnPaymentOthers.Enabled Then

            btnPaymentCash.Enabled = True
        End If

        pnlPayments.Enabled = e

        pnlPayments.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Builds a menu item name from an ID. For example, 5 gives "mnuPaymentType5" and -1 gives
    ''' "mnuPaymentType-1", while -2 and -3 map to the suspend and clear names.
    ''' </summary>
    Private Function GetPaymentName(id As Long) As String
        Dim res As String = "mnuPaymentType" & CStr(id)

        If id = -2 Then res = "mnuSaveSuspended"
        If id = -3 Then res = "mnuClearOperation"

        Return res
    End Function


    Private Sub SetControlsPermissions()
        SetPayments()
        ' The level comes from the users table by the sale's operator ID. isOperator and isManager
        ' are true only for an exact match with User or Manager.
        Dim level As UserLevel = CType(m_operation.DatabaseApplication.ExecuteScalar("SELECT userlevel FROM users WHERE ID = ?", m_sale.OperatorID), UserLevel)
        isOperator = level = UserLevel.User
        isManager = level = UserLevel.Manager
        pnlTop.SuspendLayout()
        ' btnUser ends up visible only if all three settings are Available. The loop stops at the
        ' first one that is not, so a disabled mnuEdit hides it without checking the others.
        For Each mnuItem As String In {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminUserChange"}
            btnUser.Visible = UserSecurity.Security.GetControlSetting(mnuItem) = PermisionType.Available
            If Not btnUser.Visible Then Exit For
        Next
        pnlTop.ResumeLayout()
    End Sub

#End Region

#Region "Goods Buttons"

    ''' <summary>
    ''' When a goods button moves to a new place, the handler unhooks itself from that button before
    ''' rebuilding and redrawing the goods buttons. This keeps the same button from triggering the
    ''' rebuild again.
    ''' </summary>
    Private Sub btnGoods_LocationChanged(sender As Object, e As EventArgs)
        Dim newLocation As Point = DirectCast(sender, MITouchButton).Location
        If lastGoodsButtonLocation <> DirectCast(sender, MITouchButton).Location Then
            RemoveHandler DirectCast(sender, MITouchButton).LocationChanged, AddressOf btnGoods_LocationChanged
            AddGoodsButtons()
            RefreshGoodsButtons(context.Groups.Selected, False)
        End If
    End Sub

#End Region

#Region "Group List"

    ''' <summary>
    ''' The filter runs on the UI thread, because it reads the text box and changes the shared
    ''' view and selection.
    ''' </summary>
    Private Sub timerFilter_Tick() Handles timerFilter.Tick
        ' Stopping first makes each pause in typing run the filter once.
        timerFilter.Stop()
        NomenclatureFilter()
    End Sub

    Private Sub tbNomenclaturesFilter_TextChanged(sender As Object, e As System.EventArgs) Handles tbNomenclaturesFilter.TextChanged
        ' Each keystroke restarts the timer, so filtering waits until typing pauses. Changes made
        ' while the box is hidden start nothing.
        timerFilter.Stop()
        If tbNomenclaturesFilter.Visible Then
            timerFilter.Start()
        End If
    End Sub

    Private Sub NomenclatureFilter()
        timerFilter.Stop()

        ' The partners table exposes the name column as Company, so the match uses that alias
        ' there.
        Dim nameField As String = "name"
        ' To ensure the correct alias when searching companies
        If context.Dv.Table.TableName.ToLowerInvariant = "partners" Then nameField = "Company"

        ' Extra conditions from GetFilters are joined to the text match with AND.
        Dim filter As String = GetFilters()

        If Not String.IsNullOrEmpty(filter) Then
            filter = String.Format("{0}{1}", " AND ", filter)
        End If

        ' The same escaped text is used as a prefix match on every listed column. For example,
        ' "ab" gives Code LIKE 'ab%' OR name LIKE 'ab%' and so on. Each column named must exist in
        ' the view's table, or RowFilter throws.
        context.Dv.RowFilter = String.Format("(Code LIKE '{0}%' OR {1} LIKE '{0}%' OR " &
            "Company2 LIKE '{0}%' OR MOL LIKE '{0}%' OR " &
            "MOL2 LIKE '{0}%' OR CardNumber LIKE '{0}%' OR " &
            "Bulstat LIKE '{0}%' OR TaxNo LIKE '{0}%' OR " &
            "Phone LIKE '{0}%' OR Phone2 LIKE '{0}%' OR EMail LIKE '{0}%' OR " &
            "BankAcct LIKE '{0}%'){2}", EscapeLikeValue(tbNomenclaturesFilter.Text), nameField, filter)
        ' The group selection is cleared, so the goods refresh below receives Nothing as its
        ' group.
        context.Groups.Selected = Nothing

        ' If called off the UI thread, the redraw is queued to it with BeginInvoke.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf PerformNomenclatureFilter))
        Else
            PerformNomenclatureFilter()
        End If
    End Sub

    ''' <summary>
    ''' Goods and groups are redrawn from group page 0, and focus returns to the box so typing can
    ''' continue.
    ''' </summary>
    Private Sub PerformNomenclatureFilter()
        RefreshGoodsButtons(context.Groups.Selected, False)
        RefreshGoodsGroupsButtons(0)
        tbNomenclaturesFilter.Focus()
    End Sub

    ''' <summary>
    ''' QualifyRowFilter makes the text match literally, quotes included. Wildcards at the start or
    ''' the end stay wildcards, so "*text" still finds text anywhere.
    ''' </summary>
    Private Shared Function EscapeLikeValue(value As String) As String
        ' Splits off leading and trailing wildcards and escapes only the middle. For example,
        ' "*ab%" gives start 1 and body "ab", so the result is "*" & QualifyRowFilter("ab") & "%".
        Dim start As Integer = value.Length - value.TrimStart("*"c, "%"c).Length
        Dim body As String = value.Substring(start).TrimEnd("*"c, "%"c)
        Return value.Substring(0, start) & QualifyRowFilter(body) & value.Substring(start + body.Length)
    End Function

#End Region

    ''' <summary>
    ''' Enter submits the password, and the current state flags decide what it is for.
    ''' </summary>
    Private Sub tbPassword_KeyDown(sender As Object, e As KeyEventArgs) Handles tbPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            Select Case state
                Case TMode.User
                    ' On a successful user change, Xor clears the User flag.
                    If ChangeUser(tbPassword.Text) Then
                        state = state Xor TMode.User
                    End If
                ' This case matches whenever state holds no flags besides Operation and
                ' Authorization, since the masked value then equals state. The exact User case
                ' above is tried first.
                Case (TMode.Operation Or TMode.Authorization) And state
                    ' The typed text is kept before the panel is restored. The pending action
                    ' stored in btnOKOperation.Tag runs on the current grid row only if it is a
                    ' delegate and the password authorizes Administrator level. The tag is cleared
                    ' either way.
                    Dim psw As String = tbPassword.Text
                    RestoreFromAuthorizationPanel()
                    If TypeOf btnOKOperation.Tag Is [Delegate] AndAlso IsActionAuthorized(psw, UserLevel.Administrator) Then
                        DirectCast(btnOKOperation.Tag, [Delegate]).DynamicInvoke(dgView.CurrentRow)
                    End If
                    btnOKOperation.Tag = Nothing
                    state = state Xor TMode.Authorization

                Case (TMode.User Or TMode.Settings) And state
                    PnlSettings_OperatorTools(tbPassword.Text)
                    ' Whatever flags were set, state becomes Settings alone after the password
                    ' attempt.
                    state = TMode.Settings
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The password check decides whether the settings grid is read-only and whether the check
    ''' boxes and combo boxes directly on pnlSettings are enabled. The password entry is then hidden
    ''' and cleared.
    ''' </summary>
    Private Sub PnlSettings_OperatorTools(userPassword As String)
        Dim isAuthorized As Boolean = Delegates.ActiveUserChangeWithPassword.Invoke(True, userPassword, True)
        dgViewSettings.ReadOnly = Not isAuthorized
        For Each Control As Control In pnlSettings.Controls
            If TypeOf Control Is MICheckBox Then
                DirectCast(Control, MICheckBox).Enabled = isAuthorized
            End If
            If TypeOf Control Is MIComboBox Then
                DirectCast(Control, MIComboBox).Enabled = isAuthorized
            End If
        Next

        tbPassword.Text = String.Empty
        tbPassword.Visible = False
        lblPasswordChange.Visible = False
        btnUser.Enabled = True
    End Sub

    Private Sub tbNavigation_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbNavigation.KeyPress
        ' Rejects any key that is not a digit or control key. It also rejects a zero typed after a
        ' lone "0", and a zero typed over a fully selected text, since that would leave the page
        ' "0".
        e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ControlChars.Back OrElse Char.IsControl(e.KeyChar)) OrElse
            (tbNavigation.Text = "0" AndAlso e.KeyChar = "0"c) OrElse
            tbNavigation.SelectionLength = tbNavigation.Text.Length AndAlso e.KeyChar = "0"c
    End Sub

    ''' <summary>
    ''' Setting Text normalizes the number, so "007" becomes "7", and raises TextChanged again. With
    ''' 5 pages, typing "12" first drops the leading digit to "2". The check at 269 still tests 12,
    ''' so the now single-digit text is replaced with the current page, GetPage() + 1.
    ''' </summary>
    Private Sub tbNavigation_TextChanged(sender As Object, e As EventArgs) Handles tbNavigation.TextChanged
        Dim result As Integer
        If Integer.TryParse(tbNavigation.Text, result) Then
            tbNavigation.Text = result.ToString
            If result > GetPagesCount() AndAlso tbNavigation.Text.Length > 1 Then
                tbNavigation.Text = tbNavigation.Text.Substring(1)
            End If
            If result > GetPagesCount() AndAlso tbNavigation.Text.Length = 1 Then
                tbNavigation.Text = (GetPage() + 1).ToString
            End If
            tbNavigation.SelectionStart = tbNavigation.Text.Length
            ' The first item index is (page − 1) × button count. For example, page 3 with 12 goods
            ' buttons gives 24.
            context.Index = (CInt(tbNavigation.Text) - 1) * pnlGoods.Controls.Count

            RefreshGoodsButtons(context.Groups.Selected, False)
        End If
    End Sub

    ''' <summary>
    ''' Clears the Partner flag and puts the saved goods context back before rebuilding the buttons.
    ''' btnUser and the splitter are enabled only when the payments panel is not.
    ''' </summary>
    Private Sub RestoreFromPartnerPanel()
        state = state Xor TMode.Partner
        context = contextGoods
        AddAndRefreshNomenclatures(False)
        SetGoodsSort(context.Sort, True)
        pnlCommon.Enabled = True
        pnlPayments.Enabled = IsPayment()
        btnPriceSort.Enabled = True
        btnUser.Enabled = Not pnlPayments.Enabled
        splLeftRight.Enabled = Not pnlPayments.Enabled
        dgView.Enabled = True
        DisableInvalidRow()
        FocusOnDataGridView()
        SetCaption()
        lblUSNTS.Visible = m_operation.Config.isRegulation18
    End Sub

    ''' <summary>
    ''' Expects context to already be the partners context. The sale controls are disabled while
    ''' partners are shown.
    ''' </summary>
    Private Sub ShowPartnerPanel()
        AddAndRefreshNomenclatures(False)
        SetGoodsSort(context.Sort, True)
        pnlCommon.Enabled = False
        pnlPayments.Enabled = False
        btnUser.Enabled = False
        splLeftRight.Enabled = False
        dgView.Enabled = False
        SetCaption()
    End Sub

    ''' <summary>
    ''' The group buttons are added and drawn before PerPage is read from the panel's control count,
    ''' and only then are the goods buttons built.
    ''' </summary>
    Private Sub AddAndRefreshNomenclatures(Optional isFilter As Boolean = True)
        AddGoodsGroupsButtons()
        RefreshGoodsGroupsButtons(0)
        context.Groups.PerPage = pnlGoodsGroups.Controls.Count
        AddGoodsButtons()
        RefreshGoodsButtons(context.Groups.Selected, isFilter)
    End Sub

    Private Sub btnPartner_Click(sender As Object, e As EventArgs) Handles btnPartner.Click
        Select Case state

            ' Matches only when state has no flags outside Operation and User, so Partner is not
            ' yet set. The partner context is created on first use, sorted by name, with its group
            ' index restored from partnersGroups.
            Case (TMode.Operation Or TMode.User) And state
                contextGoods = context
                state = state Or TMode.Partner

                If contextPartners.Dv Is Nothing Then
                    contextPartners.Dv = New DataView(m_partners.NomenclatureDataSet.Tables(0))
                    contextPartners.Groups.Dv = New DataView(m_partners.Nomenclature_Groups.Groups.Tables(0))
                    contextPartners.Sort = btnNameSort
                    contextPartners.Groups.Dv.Sort = "name ASC"
                    contextPartners.Caption = Resources.Dictionary.GetResource("strPartners")
                    contextPartners.Groups.RestoreIndex(partnersGroups)
                End If

                context = contextPartners
                ShowPartnerPanel()
                tbNomenclaturesFilter.Text = String.Empty
                tbNomenclaturesFilter.Visible = True
                lblUSNTS.Visible = False
                tbNomenclaturesFilter.Focus()
                btnPriceSort.Text = m_operation.GetResourceString("strNew")
                ' The New button needs both the New-partner and the partners-edit settings.
                btnPriceSort.Enabled = (UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnNew") _
                                        = PermisionType.Available AndAlso UserSecurity.Security.GetControlSetting("mnuEditPartners") = PermisionType.Available)
                btnPartner.Text = m_operation.GetResourceString("strGoods")

            Case (TMode.Operation Or TMode.Partner) And state

                ' The partner context is saved, so its filter and page are kept for the next
                ' visit. The button then shows the selected partner's company.
                contextPartners = context
                RestoreFromPartnerPanel()
                lblUSNTS.Visible = m_operation.Config.isRegulation18
                btnPartner.Text = m_partners.Partner.Company
        End Select

    End Sub


#Region "Validation"

    ''' <summary>
    ''' Runs the checks in order and returns False at the first failure. Pending grid edits are
    ''' committed first so the checks see them.
    ''' </summary>
    Private Function ValidateOperation() As Boolean
        Busy(True)
        dgView.EndEdit()
        dgLots.EndEdit()

        If Not PreValidateOperation() Then
            Return False
        End If

        If Not ConfirmAdditionalActions() Then
            Return False
        End If

        If m_ECRData Is Nothing Then
            m_ECRData = m_operation.GetECRReceiptDataFromOperation(Nothing)
        End If

        ' Set operation date to doc date
        Select Case m_operation.OperState
            ' Only new, copied, imported or transformed operations take the status bar date as
            ' their document date.
            Case TOperationState.New,
                TOperationState.Copy,
                TOperationState.Import,
                TOperationState.Transformation
                m_operation.DocDate = statusBarTag
        End Select

        ' Price rules run only when the configuration enables them, the operation is not
        ' view-only, and its options ask for them.
        If m_operation.Config.PriceRulesActive AndAlso
            m_operation.OperState <> TOperationState.View AndAlso
            m_operation.Options.ApplyPriceRules Then
            If Not ProcessPriceRules() Then
                Return False
            End If
        End If

        ' On a failed validation, the message is shown and focus moves to the offending cell.
        If Not m_operation.Validate Then
            MIMessageBox.Show(m_operation.InvalidData.Message, m_operation.GetResourceString("strWarning"),
                                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            FocusOnCell(m_operation.InvalidData.RowIndex, m_operation.InvalidData.ColumnName)
            Return False
        End If

        Return True
    End Function

#End Region

End Class

End Namespace
