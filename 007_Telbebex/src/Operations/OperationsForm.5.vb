' Handles user input on the operations form: lookups for the partner, object and operator fields,
' picking a lot location, menu option toggles, manual sorting of the goods grid, choosing the
' price group, and deciding whether a draft is allowed. F4, Enter, Tab and double-click all end up
' in the three field KeyDown handlers. Each one searches its nomenclature, opens a picker dialog
' when needed, writes the chosen ID into m_operation, then reloads prices and goods. The
' disableKeys flag and the Busy calls wrap every lookup, so keys that arrive during a lookup are
' dropped. After the form is shown, grid layout is refreshed before ProcessDraft runs.
Imports System.Data.Common
Imports System.ComponentModel
Imports EControls = Telbebex.Controls
Imports CommonModule = Telbebex.Common.CommonModule

Namespace Operations
Partial Public Class OperationsForm
    Inherits EControls.MIForm

#Region " Controls "

#End Region

#Region " Members "

#End Region

#Region "Draft"
#End Region

#Region "Controls' Events"

    ''' <summary>
    ''' Reacts only to F4 in the Location column. It opens the catalog picker preset with the cell's
    ''' current text, and ignores other keys and columns.
    ''' </summary>
    Private Sub dgLots_OwnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgLots.OwnKeyDown
        Select Case dgLots.CurrentCell.ColumnIndex

            Case dgLots.Columns("Location").Index    'Location
                Select Case e.KeyCode
                    Case Keys.F4
                        Dim LocationsForm As New Nomenclatures.CatalogsForm(True, Nothing)
                        LocationsForm.Text = Resources.Dictionary.GetResource("lblLotLocation.Text")
                        Dim location As String = String.Empty

                        ' Commits the pending edit so the value read next includes what the user
                        ' typed so far.
                        dgLots.EndEdit()
                        location = TryCast(dgLots.Rows(dgLots.CurrentRow.Index).Cells("Location").Value, String)
                        ' A Nothing or non-string cell value becomes an empty string, so the
                        ' catalog opens with no preset location.
                        If location Is Nothing Then location = String.Empty
                        LocationsForm.Catalog3 = location


                        ' On OK the chosen location replaces the text in the editing control. On
                        ' cancel the cell keeps its previous text.
                        If LocationsForm.ShowDialog() = DialogResult.OK Then
                            dgLots.EditingControl.Text = LocationsForm.Catalog3
                        End If

                        ' The picker is not in a Using block, so it is disposed here once the
                        ' dialog has closed.
                        LocationsForm.Dispose()
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Does nothing in this class. Because it is Overridable, a derived form can supply the lot
    ''' selection for a good, its name and the chosen measure.
    ''' </summary>
    Protected Overridable Sub ChooseLots(ByVal goodID As Integer, ByVal goodName As String, ByVal selectedMeasure As String)

    End Sub

    ''' <summary>
    ''' Runs when focus leaves any of the three header fields. It validates them only when focus has
    ''' moved into the operations grid, so moving between header fields does not trigger validation.
    ''' </summary>
    Private Sub OperationFields_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOperator.Leave, tbPartner.Leave, tbObject.Leave
        If TypeOf ActiveControl Is EControls.MIDataGridViewOperations Then
            ValidateOperationFields(False)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the caption is the way to change the date of an operation that is already
    ''' saved.
    ''' </summary>
    Private Sub lblCaption_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCaption.DoubleClick
        ChangeDateForSavedOperation()
    End Sub

    ''' <summary>
    ''' Handling the event stops the grid from showing its default error dialog when a lot cell gets
    ''' an invalid value, and Cancel rejects that value.
    ''' </summary>
    Private Sub dgLots_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgLots.DataError
        e.Cancel = True
    End Sub

    Private Sub mnuIncludeVAT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuIncludeVAT.Click
        ' The check mark always flips. VATFlag and the VAT restore or clear change only while
        ' loadingFlag is True, so at other times only the menu state changes.
        mnuIncludeVAT.Checked = Not mnuIncludeVAT.Checked
        If loadingFlag Then
            If mnuIncludeVAT.Checked Then
                ' Checked sets VATFlag to 1 and restores VAT on the operation. Unchecked sets it
                ' to 0 and clears VAT.
                m_operation.VATFlag = 1
                m_operation.RestoreVAT()
            Else
                m_operation.VATFlag = 0
                m_operation.ClearVAT()
            End If
        End If
    End Sub

    Private Sub mnuPrintReceipt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintReceipt.Click
        ' Only flips the check mark. The option lives in the menu item's Checked state, the same
        ' as the similar toggles below.
        mnuPrintReceipt.Checked = Not mnuPrintReceipt.Checked
    End Sub

    Private Sub mnuCaluclatePriceByVAT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCaluclatePriceByVAT.Click
        ' Unlike the plain toggles, this one recalculates prices at once, passing the new checked
        ' state to ChangePricesByVAT. It does not check loadingFlag.
        mnuCaluclatePriceByVAT.Checked = Not mnuCaluclatePriceByVAT.Checked
        m_operation.ChangePricesByVAT(mnuCaluclatePriceByVAT.Checked)
    End Sub

    Private Sub mnuPrintBarcodes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPrintBarcodes.Click
        mnuPrintBarcodes.Checked = Not mnuPrintBarcodes.Checked
    End Sub

    Private Sub mnuOperInvoicePublish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOperInvoicePublish.Click
        mnuOperInvoicePublish.Checked = Not mnuOperInvoicePublish.Checked
    End Sub

    Private Sub mnuWithoutZeroQuantities_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWithoutZeroQuantities.Click
        mnuWithoutZeroQuantities.Checked = Not mnuWithoutZeroQuantities.Checked
    End Sub

    Private Sub mnuSendDocByEMail_Click(sender As Object, e As EventArgs) Handles mnuSendDocByEMail.Click
        mnuSendDocByEMail.Checked = Not mnuSendDocByEMail.Checked
    End Sub

    Private Sub mnuTransferPriceOut_Click(sender As Object, e As EventArgs) Handles mnuTransferPriceOut.Click
        mnuTransferPriceOut.Checked = Not mnuTransferPriceOut.Checked
    End Sub

    Private Sub mnuAutomaticRequest_Click(sender As Object, e As EventArgs) Handles mnuAutomaticRequest.Click
        mnuAutomaticRequest.Checked = Not mnuAutomaticRequest.Checked
    End Sub

    ''' <summary>
    ''' Sorts the goods by reordering the operation's rows in place instead of using the grid's own
    ''' sorting. Repeated clicks on one column switch direction, and any other column starts at
    ''' ascending.
    ''' </summary>
    Private Sub dgView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.ColumnHeaderMouseClick
        Dim column = dgView.Columns(e.ColumnIndex)
        If column.SortMode <> DataGridViewColumnSortMode.NotSortable Then
            Dim direction As String = String.Empty
            ' reset sorting
            m_operation.ResetOperationsTableSorting()

            ' determine sorting direction
            If lastSortedColumn IsNot Nothing Then
                ' Example: first click on a column gives ASC, a second click on it gives DESC, and
                ' a third gives ASC again, because the stored direction is then DESC. Clicking a
                ' different column gives ASC and clears the old column's arrow.
                If lastSortedColumn = column.Name AndAlso lastSortDirection = "ASC" Then
                    direction = "DESC"
                Else
                    direction = "ASC"
                    ' This branch also runs on a third click of the same column. The arrow cleared
                    ' here is set again below, so it ends up correct.
                    dgView.Columns(lastSortedColumn).HeaderCell.SortGlyphDirection = SortOrder.None
                End If
            Else
                direction = "ASC"
            End If

            ' perform sort
            CommonModule.Busy(True)
            ' Change notifications stay off during the row-by-row sort, so the grid does not
            ' redraw after every swap. ResetBindings(False) then refreshes it once, and False
            ' means the schema is unchanged.
            BindingSourceOperations.RaiseListChangedEvents = False
            m_operation.BubbleSortOperationsRows(column.DataPropertyName, direction)
            BindingSourceOperations.RaiseListChangedEvents = True
            BindingSourceOperations.ResetBindings(False)
            CommonModule.Busy(False)

            ' set glyph direction
            If direction = "ASC" Then
                column.HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                column.HeaderCell.SortGlyphDirection = SortOrder.Descending
            End If

            ' save sort state
            lastSortedColumn = column.Name
            lastSortDirection = direction

            ' disable "Group" commands if this is a group row
            Dim lastRow As Integer = dgView.Rows.Count - 1

            ' A last row with a blank Name cell counts as a group row, so its commands are
            ' disabled. Convert.ToString turns a Nothing or DBNull value into an empty string, so
            ' the Trim call does not fail.
            If lastRow >= 0 AndAlso Convert.ToString(dgView.Rows(lastRow).Cells("Name").Value).Trim = String.Empty Then
                DisableInvalidRow()
            End If
        End If
    End Sub

    Private Sub OperationsForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' DataGridViewElementStates.None matches every column, so this only checks that the grid
        ' has columns. Raising and lowering FillWeight by one makes the grid recompute fill widths
        ' now that the form has its final size.
        If dgView.Columns.GetColumnCount(DataGridViewElementStates.None) > 0 Then    'Goods
            dgView.Columns(0).FillWeight += 1
            dgView.Columns(0).FillWeight -= 1
        End If

        If dgLots.Columns.GetColumnCount(DataGridViewElementStates.None) > 0 Then    'Lots
            dgLots.Columns(0).FillWeight += 1
            dgLots.Columns(0).FillWeight -= 1
        End If

        ' Lets pending layout and paint messages finish so the grids are drawn before ProcessDraft
        ' runs.
        Application.DoEvents()

        ProcessDraft()

    End Sub


    Public Property AutoFillPartner() As Boolean
        Get
            Return m_autoFillPartner
        End Get
        Set(ByVal value As Boolean)
            m_autoFillPartner = value
        End Set
    End Property

    Public ReadOnly Property Goods() As Nomenclatures.Goods
        Get
            Return Me.m_goods
        End Get
    End Property

    Public Property HasKeepOldLocation() As Boolean
        Get
            Return m_hasKeepOldLocation
        End Get
        Set(ByVal value As Boolean)
            m_hasKeepOldLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same operation instance that the handlers here update, so changes made through
    ''' it appear in this form's state.
    ''' </summary>
    Public ReadOnly Property Operation() As operations
        Get
            Return Me.m_operation
        End Get
    End Property

    Protected Property ClosingFlag() As Boolean
        Get
            Return m_closingFlag
        End Get
        Set(ByVal value As Boolean)
            m_closingFlag = value
        End Set
    End Property

    ''' <summary>
    ''' The column sort handler uses this to pause and then refresh list change notifications around
    ''' the in-place reorder.
    ''' </summary>
    Protected Property BindingSourceOperations() As BindingSource
        Get
            Return m_BindingSourceOperations
        End Get
        Set(ByVal value As BindingSource)
            m_BindingSourceOperations = value
        End Set
    End Property

    Protected Property BindingSourceLots() As BindingSource
        Get
            Return m_BindingSourceLots
        End Get
        Set(ByVal value As BindingSource)
            m_BindingSourceLots = value
        End Set
    End Property

#End Region

#Region "Search"

    Private Sub TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles tbOperator.PreviewKeyDown, tbPartner.PreviewKeyDown, tbObject.PreviewKeyDown
        ' Marking Tab as an input key stops the usual focus move. The matching Enter handler then
        ' runs, so Tab commits a search just as Enter does.
        If e.KeyCode = Keys.Tab Then
            e.IsInputKey = True
            Dim name As String = (CType(sender, EControls.MITextBox)).Name
            Select Case name
                Case tbPartner.Name
                    tbPartner_KeyDown(sender, New KeyEventArgs(Keys.Enter))
                Case tbObject.Name
                    tbObject_KeyDown(sender, New KeyEventArgs(Keys.Enter))
                Case tbOperator.Name
                    tbOperator_KeyDown(sender, New KeyEventArgs(Keys.Enter))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move between fields. F4 always opens the picker after a search that only
    ''' positions it. Enter accepts a direct match, then tries a club card, then falls back to the
    ''' picker. Keys are ignored while disableKeys is set.
    ''' </summary>
    Private Sub tbPartner_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbPartner.KeyDown
        If Not disableKeys Then
            Select Case e.KeyCode

                Case Keys.Down
                    tbObject.Focus()

                Case Keys.F4
                    ' Set before the lookup and cleared at the end, so keys produced while a
                    ' dialog is open, such as a Tab or double-click forwarded here, are ignored.
                    disableKeys = True
                    CommonModule.Busy(True)

                    ' Remembers the current partner so ValidatePartnerChoice can compare the old
                    ' and new IDs.
                    Dim oldID As Integer = m_partners.Partner.ID
                    ' The result is ignored. The search only places m_partners on the typed text
                    ' so the picker opens at that partner.
                    m_partners.Find(tbPartner.Text.Trim, False)

                    Using PartnersForm As New Nomenclatures.PartnersForm(m_partners, False, True)
                        If PartnersForm.ShowDialog = DialogResult.OK Then
                            If ValidatePartnerChoice(oldID, m_partners.Partner.ID) Then
                                tbPartner.Text = m_partners.Partner.Company
                                m_operation.PartnerID = m_partners.Partner.ID
                                ValidatePartnerDues()
                                ' When the operator lock is read-only or an object is already
                                ' filled in, goods are loaded for the new partner now and focus
                                ' goes to the grid. Otherwise the user picks an object next. Or
                                ' evaluates both operands, which does no harm here.
                                If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Or Not String.IsNullOrEmpty(tbObject.Text) Then
                                    LoadLockedObjectData(m_operation.ObjectID)
                                    SetDisplayPriceOut()
                                    LoadGoods(False)
                                    dgView.Focus()
                                Else
                                    tbObject.Focus()
                                End If
                            End If
                        End If
                    End Using
                    CommonModule.Busy(False)
                    disableKeys = False

                Case Keys.Enter
                    disableKeys = True
                    CommonModule.Busy(True)

                    Dim oldID As Integer = m_partners.Partner.ID

                    Dim result As Nomenclatures.INomenclature.SearchResultsType = m_partners.Find(tbPartner.Text.Trim, False)
                    ' Only a Found result is accepted directly. Any other result goes to the club
                    ' card check and then to the picker.
                    If result = Nomenclatures.INomenclature.SearchResultsType.Found Then
                        If ValidatePartnerChoice(oldID, m_partners.Partner.ID) Then
                            tbPartner.Text = m_partners.Partner.Company
                            m_operation.PartnerID = m_partners.Partner.ID
                            ValidatePartnerDues()
                            If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Or Not String.IsNullOrEmpty(tbObject.Text) Then
                                LoadLockedObjectData(m_operation.ObjectID)
                                SetDisplayPriceOut()
                                LoadGoods(False)
                                dgView.Focus()
                            Else
                                ' A disabled object field cannot take focus, so the header fields
                                ' are validated instead.
                                If tbObject.Enabled Then
                                    tbObject.Focus()
                                Else
                                    ValidateOperationFields(False)
                                End If
                            End If
                        Else
                            ' A rejected choice is undone by finding the old partner by ID and
                            ' writing its company and ID back, because the search above moved
                            ' m_partners.
                            m_partners.Find(oldID)
                            tbPartner.Text = m_partners.Partner.Company
                            m_operation.PartnerID = m_partners.Partner.ID
                        End If
                    Else
                        ' A recognised club card sets the partner without ValidatePartnerChoice or
                        ' ValidatePartnerDues. The card lookup itself chooses the partner.
                        If m_partners.ClubCardDetected(tbPartner.Text.Trim) Then 'Operation is from KKM
                            tbPartner.Text = m_partners.Partner.Company
                            m_operation.PartnerID = m_partners.Partner.ID
                            If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Or Not String.IsNullOrEmpty(tbObject.Text) Then
                                LoadLockedObjectData(m_operation.ObjectID)
                                SetDisplayPriceOut()
                                LoadGoods(False)
                                dgView.Focus()
                            Else
                                If tbObject.Enabled Then
                                    tbObject.Focus()
                                Else
                                    ValidateOperationFields(False)
                                End If
                            End If
                        Else
                            ' Neither a direct match nor a club card was found, so the user
                            ' chooses from the picker, which is positioned by the earlier search.
                            Using PartnersForm As New Nomenclatures.PartnersForm(m_partners, False, True)
                                If PartnersForm.ShowDialog = DialogResult.OK Then
                                    If ValidatePartnerChoice(oldID, m_partners.Partner.ID) Then
                                        tbPartner.Text = m_partners.Partner.Company
                                        m_operation.PartnerID = m_partners.Partner.ID
                                        ValidatePartnerDues()
                                        If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Or Not String.IsNullOrEmpty(tbObject.Text) Then
                                            LoadLockedObjectData(m_operation.ObjectID)
                                            SetDisplayPriceOut()
                                            LoadGoods(False)
                                            dgView.Focus()
                                        Else
                                            tbObject.Focus()
                                        End If
                                    End If
                                End If
                            End Using
                        End If
                    End If
                    CommonModule.Busy(False)
                    disableKeys = False
            End Select

            ' This runs after every handled key, including arrows and keys without a case, so customerTaxNumber
            ' follows whatever partner m_partners holds at that point.
            If m_partners IsNot Nothing AndAlso m_partners.Partner.TaxNo IsNot Nothing Then customerTaxNumber = m_partners.Partner.TaxNo.Trim
        End If
    End Sub

    ''' <summary>
    ''' Works like the partner field. Up and Down move to the neighbouring fields, and F4 or a
    ''' failed Enter search opens the picker. A new object is accepted only if ValidateObjectChoice
    ''' passes and ObjectChangeWarning then confirms. AndAlso means the warning appears only when
    ''' the choice is valid.
    ''' </summary>
    Private Sub tbObject_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbObject.KeyDown
        If Not disableKeys Then
            Select Case e.KeyCode
                Case Keys.Up
                    tbPartner.Focus()

                Case Keys.Down
                    tbOperator.Focus()

                Case Keys.F4
                    disableKeys = True
                    CommonModule.Busy(True)

                    ' Kept so a rejected choice can restore the previous object by ID.
                    Dim oldID As Integer = m_objects.Object.ID

                    m_objects.Find(tbObject.Text.Trim, False)

                    Using objForm As New Nomenclatures.ObjectsForm(m_objects, False, True)
                        If objForm.ShowDialog = DialogResult.OK Then

                            If ValidateObjectChoice(oldID, m_objects.Object.ID) AndAlso ObjectChangeWarning() Then
                                tbObject.Text = m_objects.Object.Name
                                m_operation.ObjectID = m_objects.Object.ID
                                ' The price group is set before goods load so the reloaded goods
                                ' show prices for the new object. Quantities are refreshed after
                                ' that.
                                SetDisplayPriceOut()
                                LoadGoods(False)
                                RefreshQuantity()
                                If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Then
                                    dgView.Focus()
                                Else
                                    tbOperator.Focus()
                                End If
                            Else
                                ' On rejection only m_objects goes back to the old object. The
                                ' field text and ObjectID were not changed, so they need no
                                ' restore.
                                m_objects.Find(oldID)
                            End If

                        End If

                    End Using
                    CommonModule.Busy(False)
                    disableKeys = False


                Case Keys.Enter
                    disableKeys = True
                    CommonModule.Busy(True)

                    Dim oldID As Integer = m_objects.Object.ID
                    Dim result As Nomenclatures.INomenclature.SearchResultsType = m_objects.Find(tbObject.Text.Trim, False)

                    If result = Nomenclatures.INomenclature.SearchResultsType.Found Then
                        If ValidateObjectChoice(oldID, m_objects.Object.ID) AndAlso ObjectChangeWarning() Then
                            tbObject.Text = m_objects.Object.Name
                            m_operation.ObjectID = m_objects.Object.ID
                            SetDisplayPriceOut()
                            LoadGoods(False)
                            RefreshQuantity()
                            If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Then
                                dgView.Focus()
                            Else
                                tbOperator.Focus()
                            End If

                        Else
                            m_objects.Find(oldID)
                        End If

                    Else
                        Using objForm As New Nomenclatures.ObjectsForm(m_objects, False, True)
                            If objForm.ShowDialog = DialogResult.OK Then
                                If ValidateObjectChoice(oldID, m_objects.Object.ID) AndAlso ObjectChangeWarning() Then
                                    tbObject.Text = m_objects.Object.Name
                                    m_operation.ObjectID = m_objects.Object.ID
                                    SetDisplayPriceOut()
                                    LoadGoods(False)
                                    RefreshQuantity()
                                    If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Then
                                        ' Only this picker path validates the header fields before
                                        ' focusing the grid under a read-only lock.
                                        ValidateOperationFields(False)
                                        dgView.Focus()
                                    Else
                                        tbOperator.Focus()
                                    End If

                                Else
                                    m_objects.Find(oldID)
                                End If
                            End If
                        End Using

                    End If
                    CommonModule.Busy(False)
                    disableKeys = False

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Up goes to whatever GoToPreviousField chooses, and Down goes to the grid. When the field is
    ''' blank, F4 and a failed Enter search open the user picker at the active user. A direct Enter
    ''' match sets the operator without raising ReportItemValueChanged. Only the dialog paths raise
    ''' it.
    ''' </summary>
    Private Sub tbOperator_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbOperator.KeyDown
        If Not disableKeys Then
            Select Case e.KeyCode

                Case Keys.Up
                    GoToPreviousField()

                Case Keys.Down
                    dgView.Focus()

                Case Keys.F4
                    disableKeys = True
                    CommonModule.Busy(True)

                    ' Blank text makes the picker open on the logged-in user instead of searching
                    ' for an empty name.
                    If tbOperator.Text.Trim <> String.Empty Then
                        m_users.Find(tbOperator.Text.Trim, False)
                    Else
                        m_users.Find(m_users.ActiveUserID)
                    End If

                    Using usersForm As New Nomenclatures.UsersForm(m_users, False, True)
                        If usersForm.ShowDialog = DialogResult.OK Then
                            tbOperator.Text = m_users.User.Name
                            m_operation.OperatorID = m_users.User.ID

                            ' Tells listeners that the report's operator value changed, and passes
                            ' the chosen user.
                            RaiseEvent ReportItemValueChanged("operator", m_users.User)

                            dgView.Focus()
                        End If
                    End Using
                    CommonModule.Busy(False)
                    disableKeys = False

                Case Keys.Enter
                    disableKeys = True
                    CommonModule.Busy(True)
                    If m_users.Find(tbOperator.Text.Trim, False) = Nomenclatures.INomenclature.SearchResultsType.Found Then
                        tbOperator.Text = m_users.User.Name
                        m_operation.OperatorID = m_users.User.ID
                        dgView.Focus()
                    Else
                        If tbOperator.Text.Trim <> String.Empty Then
                            ' Repeats the failed search only to position the picker. For blank
                            ' text the active user is used, as in the F4 path.
                            m_users.Find(tbOperator.Text.Trim, False)
                        Else
                            m_users.Find(m_users.ActiveUserID)
                        End If

                        Using usersForm As New Nomenclatures.UsersForm(m_users, False, True)

                            If usersForm.ShowDialog = DialogResult.OK Then
                                tbOperator.Text = m_users.User.Name
                                m_operation.OperatorID = m_users.User.ID

                                RaiseEvent ReportItemValueChanged("operator", m_users.User)

                                dgView.Focus()
                            End If
                        End Using
                    End If
                    CommonModule.Busy(False)
                    disableKeys = False

            End Select

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Double-clicking any of the three fields acts as F4 and opens that field's picker.
    ''' </summary>
    Private Sub OperationFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOperator.DoubleClick, tbPartner.DoubleClick, tbObject.DoubleClick
        Dim ke As New KeyEventArgs(Keys.F4)
        If sender Is tbPartner Then
            tbPartner_KeyDown(sender, ke)
        ElseIf sender Is tbObject Then
            tbObject_KeyDown(sender, ke)
        ElseIf sender Is tbOperator Then
            tbOperator_KeyDown(sender, ke)
        End If
    End Sub

    ''' <summary>
    ''' Brings m_partners and m_objects back in line with the IDs stored in m_operation, then picks
    ''' the price group for display and updates. The partner's group is used unless it is PriceOut1
    ''' and the object has a different group, in which case the object's group wins. Example:
    ''' partner PriceOut1 with an object group other than PriceOut1 gives the object's group. A
    ''' partner group other than PriceOut1 is used whatever the object has.
    ''' </summary>
    Protected Overridable Sub SetDisplayPriceOut()
        m_partners.Find(m_operation.PartnerID)
        If operatorLock <> CommonModule.OperatorLockMode.OperatorLockReadOnly Then
            m_objects.Find(m_operation.ObjectID)
        Else
            ' Under a read-only operator lock the object is read straight from the database by ID
            ' instead of being looked up through m_objects.
            LoadLockedObjectData(m_operation.ObjectID)
        End If

        ' Makes last-price lookups for goods refer to the operation's current partner.
        m_goods.PartnerIDLastPrice = m_operation.PartnerID
        m_goods.DisplayPriceOut = m_partners.Partner.PriceGroup
        m_operation.PriceGroupToUpdate = m_partners.Partner.PriceGroup
        If m_partners.Partner.PriceGroup = Common.CommonModule.GoodPriceGroup.PriceOut1 AndAlso m_objects.Object.PriceGroup <> Common.CommonModule.GoodPriceGroup.PriceOut1 Then
            m_goods.DisplayPriceOut = CType(m_objects.Object.PriceGroup, Common.CommonModule.GoodPriceGroup)
            m_operation.PriceGroupToUpdate = CType(m_objects.Object.PriceGroup, Common.CommonModule.GoodPriceGroup)
        End If
    End Sub

    ''' <summary>
    ''' Reads one object row by ID into a copy of the default object and stores it as the current
    ''' object. Missing columns get defaults: Code and Name become empty, PriceGroup 0, GroupID -1
    ''' and IsVeryUsed False. If no row is found, the default object is stored. Any exception also
    ''' stores the default object, so m_objects always receives a value.
    ''' </summary>
    Protected Sub LoadLockedObjectData(ByVal lockedObjectID As Integer)
        Dim selectedObject As CommonModule.TObject = Nomenclatures.Objects.DefaultObject

        Try
            Dim objectData As DataSet
            Dim sqlObjects As String = "SELECT ID, Code, Name, PriceGroup, GroupID, IsVeryUsed FROM objects WHERE ID = ?"
            ' The ? placeholder is filled by position with lockedObjectID.
            objectData = m_operation.DatabaseApplication.ExecuteDataset(sqlObjects, lockedObjectID)

            ' An empty result leaves selectedObject as the default object, and that is what gets
            ' stored below.
            If objectData.Tables.Count > 0 AndAlso objectData.Tables(0).Rows.Count > 0 Then
                selectedObject.ID = CInt(objectData.Tables(0).Rows(0)("ID"))
                selectedObject.Code = CStr(IIf(IsDBNull(objectData.Tables(0).Rows(0)("Code")), String.Empty, objectData.Tables(0).Rows(0)("Code")))
                selectedObject.Name = CStr(IIf(IsDBNull(objectData.Tables(0).Rows(0)("Name")), String.Empty, objectData.Tables(0).Rows(0)("Name")))
                selectedObject.PriceGroup = CType(CInt(IIf(IsDBNull(objectData.Tables(0).Rows(0)("PriceGroup")), 0, objectData.Tables(0).Rows(0)("PriceGroup"))), CommonModule.GoodPriceGroup)
                selectedObject.GroupID = CInt(IIf(IsDBNull(objectData.Tables(0).Rows(0)("GroupID")), -1, objectData.Tables(0).Rows(0)("GroupID")))
                selectedObject.IsVeryUsed = CBool(IIf(IsDBNull(objectData.Tables(0).Rows(0)("IsVeryUsed")), False, objectData.Tables(0).Rows(0)("IsVeryUsed")))
            End If

            m_objects.Object = selectedObject
        Catch ex As Exception
            m_objects.Object = Nomenclatures.Objects.DefaultObject
        End Try
    End Sub

    ''' <summary>
    ''' Reads the user's level as a number and casts it to UserLevel. Note that it uses the
    ''' replication database, not the application database used by LoadLockedObjectData.
    ''' </summary>
    Protected Function GetOperatorRole(ByVal userID As Integer) As CommonModule.UserLevel
        Dim sqlString As String = "SELECT UserLevel FROM users WHERE ID = ?"
        Return CType(CInt(m_operation.DatabaseReplication.ExecuteScalar(sqlString, userID)), CommonModule.UserLevel)
    End Function

    ''' <summary>
    ''' Allows a draft only for an existing operation that is in normal state, not on a touch
    ''' screen, not an OSS operation, and not one of the listed operation types. Example: a regular
    ''' invoice returns False, while any type not in the list returns True.
    ''' </summary>
    Private Function CheckPermissionToDraft() As Boolean
        If m_operation Is Nothing Then Return False
        If m_operation.OperState <> CommonModule.TOperationState.osNormal Then Return False
        If m_operation.IsTouchScreen Then Return False
        If m_operation.Options.IsOSSOperation Then Return False

        Select Case m_operation.OperType
            Case CommonModule.TOperType.otReturnFromPartner,
                CommonModule.TOperType.otPartnerReturn,
                CommonModule.TOperType.otMovePermanent,
                CommonModule.TOperType.otUslugaIN,
                CommonModule.TOperType.otUslugaOut,
                CommonModule.TOperType.otInvRashod,
                CommonModule.TOperType.otInvPrihod,
                CommonModule.TOperType.Production,
                CommonModule.TOperType.ProductionOut,
                CommonModule.TOperType.otOtherRashod,
                CommonModule.TOperType.otOtherPrihod,
                CommonModule.TOperType.otManualPrice,
                CommonModule.TOperType.otProductionCalculation,
                CommonModule.TOperType.otRegularInvoice,
                CommonModule.TOperType.otPartnerOrder,
                CommonModule.TOperType.otExpedition,
                CommonModule.TOperType.otCorrectiveInvoiceIn,
                CommonModule.TOperType.otCorrectiveInvoiceOut,
                CommonModule.TOperType.otDemaged,
                CommonModule.TOperType.otContract,
                CommonModule.TOperType.otLocationChange,
                CommonModule.TOperType.otInterchange,
                CommonModule.TOperType.otPartnerDiscount
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Runs on a worker thread and only restores draft data from the file. The outcome goes through
    ''' e.Result to the worker's completion handler, so no controls are touched here.
    ''' </summary>
    Private Sub BackgroundWorkerForRestore_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerRestoreDataFromDraftFile.DoWork
        e.Result = draft.RestoreDataFromFile()
    End Sub
End Class

End Namespace
