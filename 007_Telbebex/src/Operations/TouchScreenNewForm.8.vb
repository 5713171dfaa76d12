' Drives part of a touch-screen sales operation form: it swaps what the left panel shows between
' the item grid, the settings panel, the note panel and the mixed-payment grid, and it scrolls,
' pages and sorts the goods-group and goods button panels. The shared context object carries the
' current item index, group index, DataView and sort button, and each navigation handler changes
' context first and then calls RefreshGoodsButtons or RefreshGoodsGroupsButtons to redraw. The
' field controlOnFocus records which input control or grid cell is being edited, and the panels
' take focus on mouse-enter only while it is Nothing. The state field holds TMode flags that are
' set and cleared as panels open and close and as the operation gains or loses rows. Deleting a
' row may first go through an authorization panel, and clearing an operation resets the document,
' the partner and the saved state.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Telbebex.Commercial2.Operations.Reports
Imports Telbebex.CommonLibrary
Imports Telbebex.Controls
Imports Telbebex.Controls.TouchScreen
Imports Telbebex.Documents
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Nomenclatures
Imports Telbebex.Reports
Imports Telbebex.Resources
Imports System.Data.Common
Imports WIA
Imports Timer = System.Timers.Timer

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

#Region " Methods "

#Region " Right Container "

    ''' <summary>
    ''' Puts pnlSettings in cell (0, 3) of pnlLeft in place of dgView and disables the splitter,
    ''' partner, payment and right-hand controls, so only the OK/Cancel panel is left usable. Layout
    ''' is suspended so the whole swap is laid out in one pass.
    ''' </summary>
    Private Sub ShowSettingsPanel()
        pnlLeft.SuspendLayout()

        pnlNumPad.Visible = False
        pnlCollapsed.Visible = False
        lblTSTotal.Visible = False
        pnlLeft.Controls.Remove(dgView)
        pnlLeft.Controls.Add(pnlSettings, 0, 3)
        pnlOKCancel.Visible = True

        ' Operators and managers get the user button only while the Name cell of grid row 0 is
        ' still empty.
        btnUser.Enabled = (isOperator Or isManager) AndAlso String.IsNullOrEmpty(dgView("Name", 0).Value)

        splLeftRight.Enabled = False
        btnSettings.Enabled = False
        btnPartner.Enabled = False
        pnlPayments.Enabled = False
        pnlRight.Enabled = False

        Dim chb As New MICheckBox
        Dim size As New SizeF
        ' A check box whose caption is wider than the room in pnlLeft gets a fixed height for the
        ' wrapped text. Example: a caption 250 wide with a horizontal margin of 6 and 120 of
        ' usable width needs ceil(256 / 120) = 3 lines, so a 16-high font gives 48 plus the
        ' vertical margin. Operators and managers can see the check boxes and combo boxes but
        ' cannot change them.
        For Each ctl As Control In pnlSettings.Controls
            If TypeOf ctl Is MICheckBox Then
                chb = CType(ctl, MICheckBox)
                size = GraphicsHelper.MeasureString(chb.Text, chb.Font)
                If isOperator Or isManager Then chb.Enabled = False
                If size.Width + chb.Margin.Horizontal > _
                    pnlLeft.Width - pnlLeft.Margin.Horizontal - pnlSettings.Margin.Horizontal Then
                    chb.AutoSize = False
                    chb.Height = _
                        Math.Ceiling( _
                            (size.Width + chb.Margin.Horizontal) / _
                            (pnlLeft.Width - pnlLeft.Margin.Horizontal - pnlSettings.Margin.Horizontal)) * _
                        size.Height + chb.Margin.Vertical
                Else
                    chb.AutoSize = True
                End If
            End If
            If TypeOf ctl Is MIComboBox Then
                If isOperator Or isManager Then CType(ctl, MIComboBox).Enabled = False
            End If
        Next
        pnlLeft.ResumeLayout()
    End Sub

#End Region

#Region " Add And Refresh Nomenclature "

    Private Sub tbGoods_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' F4 in the goods text box opens the nomenclature.
        If e.KeyCode = Keys.F4 Then
            ShowNomenclature()
        End If
    End Sub

#End Region

#Region " Goods Groups And Goods Buttons "

    Private Sub btnGroupsNavigation_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles btnGroupsUp.Click, btnGroupsDown.Click, btnGroupsPageUp.Click, btnGroupsPageDown.Click
        ' The index before the change is passed to RefreshGoodsGroupsButtons together with the
        ' updated context.Groups.Index. A page step is PerPage - 1, so one group stays in view:
        ' with 8 per page, PageDown moves the index from 10 to 17. No bounds are checked here.
        Dim ind As Integer = context.Groups.Index

        Select Case CType(sender, MIButton).Name
            Case "btnGroupsUp"
                context.Groups.Index -= 1
            Case "btnGroupsPageUp"
                context.Groups.Index -= context.Groups.PerPage - 1
            Case "btnGroupsDown"
                context.Groups.Index += 1
            Case "btnGroupsPageDown"
                context.Groups.Index += context.Groups.PerPage - 1
        End Select
        RefreshGoodsGroupsButtons(ind)
    End Sub

    Private Sub pnlGoodsGroupsButtons_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
    Handles pnlGoodsGroups.MouseEnter
        ' The panel takes focus only while no input control is recorded, so its MouseWheel events
        ' reach it without pulling focus away from a text box or grid cell being edited.
        If controlOnFocus Is Nothing Then pnlGoodsGroups.Focus()
    End Sub

    Private Sub pnlGoodsGroupsButtons_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) _
    Handles pnlGoodsGroups.MouseWheel
        Dim ind As Integer = context.Groups.Index

        If e.Delta > 0 Then
            context.Groups.Index -= 1
        Else
            context.Groups.Index += 1
        End If

        RefreshGoodsGroupsButtons(ind)
    End Sub

    Private Sub pnlGoodsButtons_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
    Handles pnlGoods.MouseEnter
        If controlOnFocus Is Nothing Then pnlGoods.Focus()
    End Sub

    Private Sub pnlGoodsButtons_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) _
    Handles pnlGoods.MouseWheel

        ' Ctrl scrolls by a whole page, which is the number of goods buttons, and otherwise by one
        ' row (goodsPerRow). With 4 per row and 20 buttons, Ctrl plus wheel-up takes 20 off
        ' context.Index. Shift moves the splitter by one pixel instead, and only while the
        ' splitter is enabled. The comparisons need exactly that single modifier, so Ctrl+Shift
        ' scrolls by one row.
        Dim k As Integer
        If ModifierKeys = Keys.Control Then
            k = pnlGoods.Controls.Count
        Else
            k = goodsPerRow
        End If

        If ModifierKeys = Keys.Shift Then
            If splLeftRight.Enabled Then
                If e.Delta > 0 Then
                    splLeftRight.SplitPosition -= 1
                Else
                    splLeftRight.SplitPosition += 1
                End If
            End If
        Else
            If e.Delta > 0 Then
                context.Index -= k
            Else
                context.Index += k
            End If
            RefreshGoodsButtons(context.Groups.Selected, False)
        End If
    End Sub

    Private Sub btnSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPriceSort.Click, btnCodeSort.Click, btnNameSort.Click

        ' When the partners table is shown, the price button creates a new partner instead of
        ' sorting. The group index is saved, the partner edit dialog runs, and then partners are
        ' reloaded. The root group row is added again, and new DataViews are built with the group
        ' index restored. The sort string is captured before the reload and applied again
        ' afterwards.
        If context.Dv.Table.TableName.ToLowerInvariant = "partners" Then
            CType(btnNameSort.Tag, Sort).Field = "company"

            If CType(sender, MIButton).Name = "btnPriceSort" Then
                partnersGroups = contextPartners.Groups.GetIndex
                Dim partnersGroupTable As New Groups(m_operation.DatabaseApplication, m_operation.DatabaseReplication, "partnersgroups", "partners")
                partnersGroupTable.Load()
                m_partners.ShowNomenclatureGroups = True
                Dim group As New PartnersEditForm(m_partners, partnersGroupTable, False, False)
                If context.Groups.Selected Is Nothing Then
                    ' "-1" is passed as the group code when no group is selected.
                    group.GroupCode = "-1"
                Else
                    group.GroupCode = context.Groups.Selected.Row("Code").ToString
                End If
                group.Text = m_operation.GetResourceString("strHelpNewPartner")
                group.ShowDialog()
                group.Dispose()

                Dim tmp As String = context.Dv.Sort

                m_partners.Load()
                m_partners.Nomenclature_Groups.Groups.Tables(0).Rows.Add(1, -1, Dictionary.GetResource("btnPartners.Text"))
                contextPartners.Dv = New DataView(m_partners.NomenclatureDataSet.Tables(0))
                contextPartners.Groups.Dv = New DataView(m_partners.Nomenclature_Groups.Groups.Tables(0))
                contextPartners.Groups.Dv.Sort = "name ASC"

                contextPartners.Groups.RestoreIndex(partnersGroups)
                context.Dv.Sort = tmp
                AddAndRefreshNomenclatures(True)

            Else
                SetGoodsSort(CType(sender, MIButton))
            End If
        Else
            CType(btnNameSort.Tag, Sort).Field = "name"
            SetGoodsSort(CType(sender, MIButton))
        End If
    End Sub

    ''' <summary>
    ''' Resets all three captions to plain text, removing any arrow, then sets the direction for the
    ''' pressed button. With isUpdate the direction stays 1 only if it was DESC. Without it,
    ''' pressing the field already sorted ascending gives 1 (descending), and any other press gives
    ''' 0 (ascending).
    ''' </summary>
    Private Sub SetGoodsSort(ByRef btn As MIButton, Optional ByVal isUpdate As Boolean = False)
        btnCodeSort.Text = CType(btnCodeSort.Tag, Sort).Text
        btnNameSort.Text = CType(btnNameSort.Tag, Sort).Text
        If context.Dv.Table.TableName.ToLowerInvariant = "partners" Then
            btnPriceSort.Text = m_operation.GetResourceString("strNew")
        Else
            btnPriceSort.Text = CType(btnPriceSort.Tag, Sort).Text
        End If

        ' Splitting with an empty separator array splits on whitespace, so "name ASC" gives "name"
        ' as the current sort field.
        Dim tmpSort() As String = context.Dv.Sort.Split(New String() {}, StringSplitOptions.RemoveEmptyEntries)
        Dim oldSortField As String = If(tmpSort.Length > 0, tmpSort(0), context.Dv.Sort)

        Dim sort As Sort = CType(btn.Tag, Sort)
        ' The code sort is written as "CodeSort …", so its first token never equals "code".
        ' Forcing oldSortField lets the code button toggle between ascending and descending on
        ' each press.
        If btn.Name = "btnCodeSort" Then oldSortField = "code"
        If btn.Name = "btnNameSort" Then
            If context.Dv.Table.TableName.ToLowerInvariant = "partners" Then
                sort.Field = "company"
            Else
                sort.Field = "name"
            End If
        End If
        ' Example: Dv.Sort is "name ASC" and the Name button holds direction 0, so oldSortField =
        ' Field and the new direction is 1. The sort becomes "name DESC" and the caption gets the
        ' up-pointing triangle.
        sort.Direction = CType(If(sort.Direction = TSort.DESC AndAlso isUpdate OrElse (CInt(sort.Direction) = 0 AndAlso oldSortField = sort.Field AndAlso Not isUpdate), 1, 0), TSort)
        context.Dv.Sort = [String].Format("{0} {1}", sort.Field, GetDirection(sort.Direction))
        btn.Text = [String].Format("{1} {0}", sort.Text, If(CInt(sort.Direction) = 0, Convert.ToChar(9660), Convert.ToChar(9650)))
        btn.Tag = sort
        ' The code sort leads with the CodeSort column and adds the other columns as tie-breakers.
        ' Only the first key is reversed for descending.
        If btn.Name = "btnCodeSort" Then
            If sort.Direction = TSort.DESC Then
                context.Dv.Sort = "CodeSort DESC, Code, Name, Measure1, PriceIn, PriceOut, Quantity, ID"
            Else
                context.Dv.Sort = "CodeSort, Code, Name, Measure1, PriceIn, PriceOut, Quantity, ID"
            End If
        End If
        ' context.Sort remembers which button set the current order.
        context.Sort = btn

        RefreshGoodsButtons(context.Groups.Selected, False)
    End Sub

    ''' <summary>
    ''' 0 maps to "ASC" and any other value maps to "DESC".
    ''' </summary>
    Private Function GetDirection(ByVal direction As TSort) As String
        Dim ret As String
        If CInt(direction) = 0 Then
            ret = "ASC"
        Else : ret = "DESC"
        End If
        Return ret
    End Function

    Private Sub InitializeSortButtons()
        ' Every button starts ascending. The price button sorts on the price column of the price
        ' group being updated.
        btnCodeSort.Tag = New Sort With _
            {.Field = "code", .Text = Dictionary.GetResource("strSortCode"), .Direction = TSort.ASC}
        btnNameSort.Tag = New Sort With _
            {.Field = "name", .Text = Dictionary.GetResource("strViewName"), .Direction = TSort.ASC}
        btnPriceSort.Tag = New Sort With _
            {.Field = GetPriceOutColumnName(), .Text = Dictionary.GetResource("strPrice"), .Direction = TSort.ASC}
    End Sub

    Private Function GetPriceOutColumnName() As String
        ' Any price group other than PriceOut1–PriceOut10 sorts on "priceout".
        Select Case m_operation.PriceGroupToUpdate
            Case GoodPriceGroup.PriceOut1
                Return "priceout1"
            Case GoodPriceGroup.PriceOut2
                Return "priceout2"
            Case GoodPriceGroup.PriceOut3
                Return "priceout3"
            Case GoodPriceGroup.PriceOut4
                Return "priceout4"
            Case GoodPriceGroup.PriceOut5
                Return "priceout5"
            Case GoodPriceGroup.PriceOut6
                Return "priceout6"
            Case GoodPriceGroup.PriceOut7
                Return "priceout7"
            Case GoodPriceGroup.PriceOut8
                Return "priceout8"
            Case GoodPriceGroup.PriceOut9
                Return "priceout9"
            Case GoodPriceGroup.PriceOut10
                Return "priceout10"
            Case Else
                Return "priceout"
        End Select
    End Function

    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) _
   Handles btnPrevious.Click
        ' GetPage is zero-based, and a page holds as many items as there are goods buttons. With
        ' 12 buttons on page index 2, Previous sets context.Index to 12 and Next sets it to 36.
        context.Index = (GetPage() - 1) * pnlGoods.Controls.Count
        RefreshGoodsButtons(context.Groups.Selected, False)
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        context.Index = (GetPage() + 1) * pnlGoods.Controls.Count
        RefreshGoodsButtons(context.Groups.Selected, False)
    End Sub

    Private Sub tbNavigation_Enter(ByVal sender As Object, ByVal e As EventArgs) _
        Handles tbNavigation.Enter
        ' While the box has focus it shows only the 1-based page number so it can be edited. On
        ' leave it shows "page/total", for example "3/7".
        tbNavigation.Text = (GetPage() + 1).ToString
        controlOnFocus = sender
    End Sub

    Private Sub tbNavigation_Leave(ByVal sender As Object, ByVal e As EventArgs) _
 Handles tbNavigation.Leave
        tbNavigation.Text = [String].Format("{0}/{1}", (GetPage() + 1).ToString, GetPagesCount().ToString)
        controlOnFocus = Nothing
    End Sub

    Private Sub tb_Enter(ByVal sender As Object, ByVal e As EventArgs) _
    Handles tbPassword.Enter, _
            tbEmail.Enter, _
            tbPhone.Enter, _
            tbVATNumber.Enter, _
            tbNomenclaturesFilter.Enter, _
            tbNote.Enter
        ' Recording the text box keeps the goods panels from taking focus on mouse-enter while the
        ' user types.
        controlOnFocus = sender
    End Sub

    Private Sub tb_Leave(ByVal sender As Object, ByVal e As EventArgs) _
    Handles tbPassword.Leave, _
            tbEmail.Leave, _
            tbPhone.Leave, _
            tbVATNumber.Leave, _
            tbNomenclaturesFilter.Leave, _
            tbNote.Leave
        controlOnFocus = Nothing
    End Sub

#End Region

#Region " Operation "

    Private Sub dgView_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' A DataGridViewButtonCell already recorded in controlOnFocus is not replaced by the
        ' grid's current cell.
        If Not TypeOf controlOnFocus Is DataGridViewButtonCell Then
            controlOnFocus = dgView.CurrentCell
        End If
    End Sub

    Private Sub dgView_CellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        controlOnFocus = Nothing
    End Sub

    Private Sub dgViewLot_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        controlOnFocus = frmLot.dgView.CurrentCell
    End Sub


    Private Sub dgViewLot_CellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        controlOnFocus = Nothing
    End Sub

    Private Sub dgView_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Tooltips stay on for header cells (row index -1) and for every column except DeleteRow.
        dgView.ShowCellToolTips = (e.RowIndex <= -1) OrElse (e.ColumnIndex <> dgView.Columns("DeleteRow").Index)
    End Sub

    Private Sub dgViewPayment_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        controlOnFocus = frmMixedPayment.dgView.CurrentCell
    End Sub

    Private Sub dgViewPayment_CellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        controlOnFocus = Nothing
    End Sub

    Private Sub dgView_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' When the grid has a single row whose third cell is not "", a new row is added first.
        ' Delete is offered only above the last row (RowIndex < Count - 1). The clicked cell is
        ' made current because AuthorizeAction passes dgView.CurrentRow to the action.
        If dgView.Rows.Count = 1 And Not dgView.Rows(0).Cells(2).Value Is "" Then AddNewRow()
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < dgView.Rows.Count - 1 Then
            If TypeOf dgView.Columns(e.ColumnIndex) Is DataGridViewButtonColumn AndAlso _
                dgView.Columns(e.ColumnIndex).Name = "DeleteRow" Then
                dgView.CurrentCell = dgView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                Dim action As New Action(Of DataGridViewRow)(AddressOf DeleteOperationRow)
                AuthorizeAction(action)
            End If
        End If
    End Sub

#Region " Note Panel "

    Private Sub btnNoteOperation_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnNoteOperation.Click
        If pnlNote.Visible Then
            RestoreFromNotePanel()
        Else
            ShowNotePanel()
        End If
    End Sub

    Private Sub ShowNotePanel()
        ' Sets the Note flag and shows pnlNote in cell (0, 3) in place of the mixed-payment grid.
        ' The fields are filled from the document note and the cached e-mail, phone and VAT
        ' number, and the VAT check box is always ticked.
        state = state Or TMode.Note
        pnlLeft.SuspendLayout()
        btnNoteOperation.Enabled = False
        btnOKOperation.Enabled = True
        tbNote.Text = m_operation.DocNote
        tbEmail.Text = m_email
        tbPhone.Text = m_phone
        tbVATNumber.Text = m_VATNumber
        chbVATNumber.Checked = True
        frmMixedPayment.dgView.Visible = False
        pnlLeft.Controls.Remove(frmMixedPayment.dgView)
        pnlNote.Visible = True
        pnlLeft.Controls.Add(pnlNote, 0, 3)
        tbNote.Focus()
        pnlLeft.ResumeLayout()
    End Sub

    Private Sub RestoreFromNotePanel()
        ' Clears the Note flag and puts the payment grid back, with the cell it last had selected
        ' as the current cell. BeginEdit followed by CancelEdit leaves that cell current with no
        ' edit open. The paid total is then recalculated.
        state = state And Not TMode.Note
        pnlLeft.SuspendLayout()
        pnlLeft.Controls.Remove(pnlNote)
        frmMixedPayment.dgView.Visible = True
        Dim cell As Point = frmMixedPayment.LastCellAddress
        pnlLeft.Controls.Add(frmMixedPayment.dgView, 0, 3)
        pnlNote.Visible = False
        frmMixedPayment.dgView.CurrentCell = frmMixedPayment.dgView.Rows(cell.Y).Cells(cell.X)
        frmMixedPayment.dgView.BeginEdit(False)
        frmMixedPayment.dgView.CancelEdit()
        CalculateTotalPaid()
        btnNoteOperation.Enabled = True
        pnlLeft.ResumeLayout()
    End Sub

#End Region

    Private Sub AuthorizeAction(ByRef action As Action(Of DataGridViewRow))
        ' An operator whose temporary settings do not allow deleting rows must authorize. The
        ' action is stored in btnOKOperation.Tag and the authorization panel is shown. Everyone
        ' else runs the action at once on the current row.
        If Not tempSettings.IsDeleteRow AndAlso isOperator Then
            state = state Or TMode.Authorization
            btnOKOperation.Tag = action
            ShowAuthorizationPanel()
        Else
            action.DynamicInvoke(dgView.CurrentRow)
        End If
    End Sub

    Private Sub DeleteOperationRow(ByVal row As DataGridViewRow)
        Try
            ' The log reads OperationTable at the grid row's index, so it is written before the
            ' grid row is removed.
            If m_operation.Config.MustLogAdvancedData Then
                Dim operationRow As DataRow = m_operation.OperationTable.Rows(row.Index)
                Dim logMessage As String = [String].Format("{0}: {1} - {2} {3}, {4}", _
                                                    m_operation.GetResourceString("strDeleteItem"), _
                                                    operationRow("Name"), _
                                                    Format(operationRow("Quantity"), m_operation.Config.StringFormatQuantity), _
                                                    operationRow("Measure"), operationRow("PriceOut"))
                LogAdvancedData(logMessage)
            End If
            dgView.Rows.Remove(row)
            RefreshRowNumberDisplay(False)
            m_operation.CheckForDuplicatedGoods()

            SaveOperationState()
            ' The Operation flag is cleared once fewer than two rows are left. The check comes
            ' first, so the Xor can only clear the flag here.
            If (state And TMode.Operation) = TMode.Operation AndAlso dgView.Rows.Count < 2 Then
                state = state Xor TMode.Operation
            End If
            FocusOnCell(dgView.Rows.Count - 1, "Name")
        Catch ex As Exception
            WriteError(ex, "TouchScreenNewForm.DeleteOperationRow")
        End Try
    End Sub

    Private Sub ClearOperation(ByVal row As DataGridViewRow, Optional ByVal isSaveSuspended As Boolean = False)
        Try
            ' Any edit in progress is committed and the current cell dropped before the operation
            ' data is cleared.
            If dgView.IsCurrentCellInEditMode Then dgView.EndEdit()
            dgView.CurrentCell = Nothing

            m_operation.ClearOperation()
            m_operation.DocNote = String.Empty
            tbEmail.Text = String.Empty
            tbPhone.Text = String.Empty
            tbVATNumber.Text = String.Empty
            m_email = String.Empty
            m_phone = String.Empty
            ' The VAT number is taken from the partner that is current before the reset to the
            ' default partner below.
            m_VATNumber = If(m_partners.Partner.TaxNo Is Nothing, String.Empty, m_partners.Partner.TaxNo.Trim)

            m_operation.PartnerID = tempSettings.PartnerID
            PerformPartnerChange(m_operation.PartnerID)

            ' Xor toggles the Operation flag, clearing it when it is set.
            state = state Xor TMode.Operation

            ' In a normal clear, the state kept in mnuPaymentsContext.Tag is restored, the tag is
            ' emptied and the clear is logged. When saving is suspended, the tag holds a
            ' SuspendedOperation, and the earlier partner is restored if one was recorded and it
            ' differs from the suspended operation's partner.
            If Not isSaveSuspended Then
                RestoreOperationState(mnuPaymentsContext.Tag)
                mnuPaymentsContext.Tag = Nothing
                LogAdvancedData(m_operation.GetResourceString("strClearTable"))
            ElseIf m_OldPartnerID.HasValue AndAlso m_OldPartnerID.Value <> CType(mnuPaymentsContext.Tag, SuspendedOperation).PartnerID Then
                PerformPartnerChange(m_OldPartnerID.Value)
            End If

            RefreshRowNumberDisplay(True)
            DisableInvalidRow()

            SaveOperationState()
        Catch ex As Exception
            WriteError(ex, "TouchScreenNewForm.ClearOperation")
        End Try
    End Sub

#End Region

    Private Function IsActionAuthorized(ByVal password As String, ByVal level As UserLevel) As Boolean
        ' The password is encrypted with Users.EncryptText and matched against users. The action
        ' is allowed when that user's userlevel is at least the level asked for.
        Return CInt( _
            m_operation.DatabaseApplication.ExecuteScalar( _
                "SELECT userlevel FROM users WHERE password = ?", _
                Users.EncryptText(password))) >= level
    End Function

#Region " Resize "

    ''' <summary>
    ''' Each control is sized to fill every cell it spans, including the margins between them. With
    ''' columnSpan 2, a cell width of 80 and a horizontal margin of 6, the width is 2 × 80 + 1 × 6 =
    ''' 166. The font is set to bold at fontsize, and DockStyle.Fill then lets the layout cell set
    ''' the final size.
    ''' </summary>
    Private Sub ResizePanelButtons(ByRef panel As MITableLayoutPanel, ByVal size As SizeF, ByVal fontsize As Single)
        For Each ctl As Control In panel.Controls
            Dim columnSpan As Integer = panel.GetColumnSpan(ctl)
            Dim rowSpan As Integer = panel.GetRowSpan(ctl)
            ctl.Size = New Size( _
                        CInt(columnSpan * size.Width + (columnSpan - 1) * ctl.Margin.Horizontal), _
                        CInt(rowSpan * size.Height + (rowSpan - 1) * ctl.Margin.Vertical))
            ctl.Font = New Font( _
                ctl.Font.FontFamily, _
                fontsize, _
                FontStyle.Bold)
            ctl.Dock = DockStyle.Fill
        Next
    End Sub

    ''' <summary>
    ''' Works the same way, but each cell is a square of side height. With rowSpan 3, height 50 and
    ''' a vertical margin of 4, the height is 150 + 8 = 158.
    ''' </summary>
    Private Sub ResizePanelButtons(ByRef panel As MITableLayoutPanel, ByVal height As Integer, ByVal fontsize As Single)
        For Each ctl As Control In panel.Controls
            Dim columnSpan As Integer = panel.GetColumnSpan(ctl)
            Dim rowSpan As Integer = panel.GetRowSpan(ctl)

            ctl.Size = New Size( _
                        columnSpan * height + (columnSpan - 1) * ctl.Margin.Horizontal, _
                        rowSpan * height + (rowSpan - 1) * ctl.Margin.Vertical)
            ctl.Font = New Font( _
                ctl.Font.FontFamily, _
                fontsize, _
                FontStyle.Bold)
            ctl.Dock = DockStyle.Fill
        Next
    End Sub

#End Region

#End Region

End Class
End Namespace
