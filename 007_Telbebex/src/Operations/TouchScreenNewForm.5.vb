' Handles part of a touch-screen operations form: switching the selected partner or object and
' reloading goods with matching prices, an on-screen numeric pad that turns button presses into
' keystrokes, mixed-payment totals, list filters built from temporary settings, context-menu
' editing and picture assignment for goods, partners and their groups, and closing the lot and
' mixed-payment child forms. Methods share the mode in state, the current context (goods or
' partners), the filter strings quantityFilter and veryUsedFilter, and the child form references
' frmMixedPayment and frmLot. SetSettingsFilters has to run before GetFilters so that the filters
' reflect tempSettings. The label handlers for the mixed-payment form are unhooked by
' CloseMixedPaymentForm before that form is closed.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls
Imports Telbebex.Controls.MIFileDialog
Imports System.IO
Imports System.Text
Imports Telbebex.JSONDatasheet
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports Telbebex.Common
#If DEBUG Then
Imports System.Diagnostics

#End If
Namespace Operations
Partial Public Class TouchScreenNewForm
	Inherits OperationsForm

	'Selected Nomenclature ID changed
	Private Sub NomenclatureChange(ByVal id As Integer)
		' Nothing is changed or reloaded until the goods context has a DataView.
		If contextGoods.Dv IsNot Nothing Then
			' Filter and sort are saved because the DataView is replaced with a new one further
			' down, which would otherwise lose them. They are reapplied at the end.
			Dim oldRowFilter As String = contextGoods.Dv.RowFilter
			Dim oldSort As String = contextGoods.Dv.Sort
			Select Case state
				' Partner Or Operation is the combined flag value, so choosing a partner during an
				' operation takes the same path as the single flags.
				Case TMode.Operation, TMode.Partner, TMode.Partner Or TMode.Operation
					If m_operation.Config.MustLogAdvancedData Then
						' A change is logged when the id differs from the current partner or from
						' the first partner recorded in m_OldPartnerID.
						If m_operation.PartnerID <> id OrElse m_OldPartnerID <> id Then LogAdvancedData(m_operation.GetResourceString("strChangePartner"))
					End If
					' setDefaultPartner works once. When it is set, the id argument is ignored and
					' tempSettings.PartnerID is used. Clearing the flag makes the next call use id
					' again.
					If Not setDefaultPartner Then
						m_operation.PartnerID = id
					Else
						m_operation.PartnerID = tempSettings.PartnerID
						setDefaultPartner = False
					End If
					SetSelectedPartner(m_operation.PartnerID)
					' m_OldPartnerID is filled only the first time, so it keeps the first partner
					' chosen.
					If m_OldPartnerID Is Nothing Then m_OldPartnerID = m_operation.PartnerID
				Case TMode.Settings
					m_operation.ObjectID = id
					SetSelectedObject(m_operation.ObjectID)
			End Select
			' The price column depends on the chosen partner or object, so the displayed price and
			' the price-sort field are recomputed before goods are reloaded.
			SetDisplayPriceOut()
			DirectCast(btnPriceSort.Tag, Sort).Field = GetPriceOutColumnName()

			Busy()
			' Autocomplete reloading is switched off only while LoadGoods runs.
			m_goods.ReloadAutoCompleteSource = False
			LoadGoods()
			m_goods.ReloadAutoCompleteSource = True
			Busy(False)

			'Add pseudo-group to filter nomenclatures on group change
			m_goods.Nomenclature_Groups.SkipDefaultGroup = True
			m_goods.Nomenclature_Groups.Groups.Tables(0).Rows.Add(1, -1, Resources.GetResource("strGoods"))

			contextGoods.Dv = New DataView(m_goods.NomenclatureDataSet.Tables(0))

			'update price&quantity for selected Partner
			For Each row As DataRow In m_operation.OperationTable.Rows
				' Each operation line is matched to the reloaded good by ID, for example "ID =
				' 42". A line with no match keeps its old stock quantity and price.
				Dim selectedRows() As DataRow = m_goods.NomenclatureDataSet.Tables(0).Select("ID = " & CInt(row.Item("GoodID")))
				If selectedRows.Length > 0 Then
					row.Item("StoreQuantity") = selectedRows(0).Item("Quantity")
					row.Item("PriceOut") = selectedRows(0).Item("PriceOut")
				End If
			Next

			contextGoods.Dv.RowFilter = oldRowFilter
			contextGoods.Dv.Sort = oldSort
		End If
	End Sub

	'Set Caption
	Private Sub SetCaption()
		' Operation and None hide the filter box and show the selected group name, or the "all"
		' text when no group is selected. The other modes leave the filter box's visibility
		' unchanged.
		Select Case state
			Case TMode.Operation, TMode.None
				tbNomenclaturesFilter.Visible = False
				lblMode.Text = If(context.Groups.Selected Is Nothing, Resources.GetResource("strAll"), context.Groups.Selected("name").ToString.Trim)
			Case TMode.Settings
				lblMode.Text = Resources.GetResource("strObjects")
			Case TMode.Partner, TMode.Partner Or TMode.Operation
				lblMode.Text = Resources.GetResource("strPartners")
		End Select
	End Sub

	'select text in TextBox
	Private Sub SelectTextBox()
		' The active control is preferred. If it is not a TextBox and the lot form is open, the
		' lot search text is cleared instead.
		If ActiveControl IsNot Nothing Then
			If TypeOf ActiveControl Is TextBox Then
				DirectCast(ActiveControl, TextBox).SelectAll()
				Return
			ElseIf frmLot IsNot Nothing Then
				frmLot.lbSearch.Text = String.Empty
			End If
		Else
			' With no active control, the control remembered in controlOnFocus is used. For a grid
			' cell, text is selected only while the grid is editing, and the editing control is
			' cast to TextBox.
			If TypeOf controlOnFocus Is TextBox Then
				DirectCast(controlOnFocus, TextBox).SelectAll()
				Return
			ElseIf TypeOf controlOnFocus Is DataGridViewCell Then
				Dim selectedDVRow As DataGridViewCell = DirectCast(controlOnFocus, DataGridViewCell)
				If selectedDVRow.DataGridView.EditingControl IsNot Nothing Then
					DirectCast(selectedDVRow.DataGridView.EditingControl, TextBox).SelectAll()
				End If
			End If
		End If
	End Sub

	Private Sub btnCollapse_Click(ByVal sender As Object, ByVal e As EventArgs)  Handles btnCollapse.Click
		' Tag holds the current collapsed state as a Boolean and must be initialised before the
		' first click. Each click inverts it.
		Dim collapse As Boolean = Not DirectCast(btnCollapse.Tag, Boolean)
		btnCollapse.Tag = collapse
		SetNumPadState(collapse)
	End Sub

	''' <summary>
	''' The same button instances are moved between the two table panels. Adding a control to
	''' another panel takes it out of its previous parent. Layout is suspended on both panels so
	''' they do not relayout after each move.
	''' </summary>
	Private Sub SetNumPadState(ByVal isCollapsed As Boolean)
		If isCollapsed Then
			'suspend layout
			pnlCollapsed.SuspendLayout()
			pnlNumPad.SuspendLayout()

			'numberpad state
			pnlNumPad.Visible = False
			btnCollapse.Text = Convert.ToChar(&H25B2) 'UP-POINTING SMALL TRIANGLE

			'rearange controls
			pnlCollapsed.Controls.Add(btnDigitDot, 0, 0)
			pnlCollapsed.Controls.Add(btnBackspace, 1, 0)
			pnlCollapsed.Controls.Add(btnClear, 2, 0)
			pnlCollapsed.Controls.Add(btnEnter, 3, 0)
			pnlCollapsed.Controls.Add(btnCollapse, 4, 0)

			'set visisble and resume layout
			pnlCollapsed.Visible = True
			pnlCollapsed.ResumeLayout()
			pnlNumPad.ResumeLayout()
		Else
			'suspend layout
			pnlNumPad.SuspendLayout()
			pnlCollapsed.SuspendLayout()

			'numberpad state
			pnlCollapsed.Visible = False
			btnCollapse.Text = Convert.ToChar(&H25BC) 'DOWN-POINTING SMALL TRIANGLE

			'rearange controls
			pnlNumPad.Controls.Add(btnBackspace, 3, 0)
			pnlNumPad.Controls.Add(btnCollapse, 4, 0)
			pnlNumPad.Controls.Add(btnClear, 4, 1)
			pnlNumPad.Controls.Add(btnEnter, 4, 2)
			pnlNumPad.Controls.Add(btnDigitDot, 3, 2)

			'set visisble and resume layout
			pnlNumPad.Visible = True
			pnlNumPad.ResumeLayout()
			pnlCollapsed.ResumeLayout()
		End If
		' The panel height changes, so the grid is scrolled to keep the current row in view.
		If dgView.CurrentRow IsNot Nothing Then
			dgView.FirstDisplayedScrollingRowIndex = dgView.CurrentRow.Index
		End If
	End Sub

	Private Sub btnNumPad_Click(ByVal sender As Object, ByVal e As EventArgs) _
			Handles btnDigit0.Click, btnDigit1.Click, btnDigit2.Click, btnDigit3.Click, btnDigit4.Click,
					btnDigit5.Click, btnDigit6.Click, btnDigit7.Click, btnDigit8.Click, btnDigit9.Click,
					btnDigitDot.Click, btnBackspace.Click, btnClear.Click, btnEnter.Click
		Dim text As String = String.Empty
		Dim message As String = String.Empty
		Try
			Dim b As Button = DirectCast(sender, Button)
			' With nothing focused, the grid gets focus first so the keystrokes sent below reach
			' it.
			If controlOnFocus Is Nothing Then
				If dgView.Visible Then FocusOnDataGridView()
			End If
			' If the mixed-payment grid is visible but neither focused nor editing, its last cell
			' (X is the column, Y the row) is made current. Starting and then cancelling an edit
			' moves focus into that cell.
			If frmMixedPayment IsNot Nothing AndAlso frmMixedPayment.dgView IsNot Nothing Then
				If frmMixedPayment.dgView.Visible AndAlso Not frmMixedPayment.dgView.ContainsFocus AndAlso frmMixedPayment.dgView.EditingControl Is Nothing Then
					frmMixedPayment.dgView.CurrentCell = frmMixedPayment.dgView.Rows(frmMixedPayment.LastCellAddress.Y).Cells(frmMixedPayment.LastCellAddress.X)
					frmMixedPayment.dgView.BeginEdit(False)
					frmMixedPayment.dgView.CancelEdit()
				End If
			End If
			text = b.Text

			If pnlLeft.Controls.Contains(dgView) AndAlso dgView.CurrentRow IsNot Nothing Then
				'focus on currentcellvalue
				Dim currentCellText As String = If(dgView.CurrentCell Is Nothing OrElse IsDBNull(dgView.CurrentCell.Value), String.Empty, dgView.CurrentCell.Value)
				Dim dv As DataRowView = dgView.CurrentRow.DataBoundItem
				Dim originalName As String = dv.Item("OriginalName")
			End If

			' Digit buttons keep their own caption as the text, so btnDigit7 sends "7".
			Select Case b.Name
				Case "btnDigit0", "btnDigit00", "btnDigitDot", "btnDigit1", "btnDigit2", "btnDigit3", "btnDigit4",
					 "btnDigit5", "btnDigit6", "btnDigit7", "btnDigit8", "btnDigit9"
				Case "btnClear"
					' Selecting all text first makes the following BACKSPACE erase the whole
					' value, whereas btnBackspace removes one character.
					SelectTextBox()
					text = "{BACKSPACE}"
				Case "btnBackspace"
					text = "{BACKSPACE}"
				Case "btnEnter"
					text = "{ENTER}"
			End Select
			' SendWait sends the keys to the focused control and waits until they are processed.
			' "{BACKSPACE}" and "{ENTER}" are SendKeys key codes.
			SendKeys.SendWait(text)
		Catch ex As Exception
			WriteError(ex, "TouchScreenNewForm.btnNumPad_Click")
		End Try
	End Sub

	Private Sub lblTotalPaid_TextChanged(sender As Object, e As EventArgs)
		CalculateTotalPaid()
	End Sub

	Private Sub CalculateTotalPaid()
		Dim totalPaid As Double = frmMixedPayment.CalculatePaidAmount()

		frmMixedPayment.lblTotalPaid.SuspendLayout()
		frmMixedPayment.lblTotalPaid.Text = String.Format("{0}: {1}",
														  m_operation.GetResourceString("lblPayment.Text"),
														  Format(totalPaid, "#0.00"))
		frmMixedPayment.lblTotalPaid.ResumeLayout()

		'Check if the total sum is paid
		Dim totalOrderSum As Double = MIRound(m_operation.TotalSum, m_operation.Config.DecimalPlacesPrice)
		btnOKOperation.Enabled = totalPaid > totalOrderSum OrElse Math.Abs(totalPaid - totalOrderSum) < 0.00001
	End Sub

	Private Sub lblRemainingAmount_TextChanged(sender As Object, e As EventArgs)
		Dim remaining As Double
		' Only numeric text is reformatted. The new text starts with the lblRemaining caption, so
		' the TextChanged event it raises fails TryParse, and the handler does not loop. For
		' example, "5.5" becomes "<caption>: 5.50".
		If Double.TryParse(frmMixedPayment.lblRemainingAmount.Text, remaining) Then
			frmMixedPayment.lblRemainingAmount.Text = String.Format("{0}: {1}",
																	frmMixedPayment.lblRemaining.Text,
																	Format(remaining, "#0.00"))
		End If
		frmMixedPayment.lblRemainingAmount.ForeColor = frmMixedPayment.lblRemaining.ForeColor
	End Sub

	Private Function GetFilters() As String
		Dim filter = New StringBuilder()

		' The very-used part is always included. The quantity part is added only for the "goods"
		' table, and " AND " is added only when both parts are non-empty. With both set the result
		' is "(isveryused=-1 OR isveryused=1) AND quantity>0".
		filter.Append(veryUsedFilter)

		If context.Dv.Table.TableName = "goods" Then
			If Not String.IsNullOrEmpty(veryUsedFilter) AndAlso Not String.IsNullOrEmpty(quantityFilter) Then filter.Append(" AND ")
			filter.Append(quantityFilter)
		End If

		Return filter.ToString()
	End Function

	Private Sub SetSettingsFilters()
		' These strings are DataView RowFilter expressions. The same settings also switch
		' ShowAvailableItems on the goods nomenclature.
		If tempSettings.IsAvailable Then
			quantityFilter = "quantity>0"
			m_goods.ShowAvailableItems = True
		Else
			quantityFilter = String.Empty
			m_goods.ShowAvailableItems = False
		End If

		If tempSettings.IsVeryUsed Then
			veryUsedFilter = "(isveryused=-1 OR isveryused=1)"
		Else
			veryUsedFilter = String.Empty
		End If
	End Sub

	Private Sub btnNomenclatureContextMenuEdit_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim result As DialogResult
		Try
			Busy()
			' The menu item's Tag carries the DataRowView of the row that was clicked. Find
			' positions the nomenclature on that ID before the edit form is built from it.
			Dim dvRow As DataRowView = CType(DirectCast(sender, MIToolStripMenuItem).Tag, DataRowView)
			If context Is contextPartners Then
				'Edit Partner
				m_partners.Find(dvRow.Item("ID"))
				m_partners.ShowNomenclatureGroups = True
				Using frm As New PartnersEditForm(m_partners, m_partners.Nomenclature_Groups, True, False)
					result = frm.ShowDialog()
				End Using
			ElseIf context Is contextGoods Then
				'Edit Good
				m_goods.GroupFilter = String.Empty
				m_goods.Find(dvRow.Item("ID"))
				m_goods.ShowNomenclatureGroups = True
				Using frm As New GoodsEditForm(m_goods, m_goods.Nomenclature_Groups, True)
					result = frm.ShowDialog()
				End Using
			End If
			' Buttons are rebuilt only when the dialog returns OK. Focus then returns to the
			' current cell.
			If result = Windows.Forms.DialogResult.OK Then RefreshGoodsButtonsTouchScreen()
			If dgView.CurrentCell IsNot Nothing AndAlso dgView.CurrentCell.RowIndex > -1 Then FocusOnCell(dgView.CurrentCell.RowIndex, dgView.Columns(dgView.CurrentCell.ColumnIndex).Name)
		Catch ex As Exception
			CommonModule.WriteError(ex, "TouchScreenNewForm.btnNomenclatureContextMenuEdit_Click")
		Finally
			Busy(False)
		End Try
	End Sub

	Private Sub btnNomenclatureGroupContextMenuEdit_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim result As DialogResult
		Try
			Busy()
			Dim dvRow As DataRowView = CType(DirectCast(sender, MIToolStripMenuItem).Tag, DataRowView)
			If context Is contextPartners Then
				' EditGroup returns the dialog result, which decides below whether the group
				' buttons are refreshed. Focus then moves to the Quantity column of the current
				' row.
				result = m_partners.Nomenclature_Groups.EditGroup(dvRow.Item("ID"), dvRow.Item("Name"))
			ElseIf context Is contextGoods Then
				result = m_goods.Nomenclature_Groups.EditGroup(dvRow.Item("ID"), dvRow.Item("Name"))
			End If
			If result = Windows.Forms.DialogResult.OK Then RefreshGoodsGroupsButtons(0)
			If dgView.CurrentCell IsNot Nothing AndAlso dgView.CurrentCell.RowIndex > -1 Then FocusOnCell(dgView.CurrentCell.RowIndex, "Quantity")
		Catch ex As Exception
			CommonModule.WriteError(ex, "TouchScreenNewForm.btnNomenclatureGroupContextMenuEdit_Click")
		Finally
			Busy(False)
		End Try
	End Sub

	Private Sub btnNomenclatureContextMenuPicture_Click(ByVal sender As Object, ByVal e As EventArgs)
		Try
			' Only .jpg files can be picked. The picture is copied into pathImages under a name
			' taken from the record's code, overwriting any earlier picture.
			Using frm As New MIFileDialog(WindowType.OpenFile, Resources.GetResource("strPictures"), GetApplicationDataPath())
				SetHelpKeyword(frm, Resources.GetResource("strPictures"))
				frm.FileTypes = New String() {"*.jpg"}
				frm.ShowDialog()
				If frm.DialogResult = Windows.Forms.DialogResult.OK AndAlso File.Exists(frm.FileName) Then
					Busy()
					Dim picName As String = Nothing
					Select Case state
						Case TMode.None, TMode.Operation
							m_goods.Find(CType(DirectCast(sender, ToolStripMenuItem).Tag, DataRowView).Item("ID"))
							' A good without a code gets GetMaxCode + 1, for example 121 when the
							' highest code is 120. The modified record is assigned back and Edit
							' is called, so the file becomes "121.jpg".
							If IsNullOrWhiteSpace(m_goods.Good.Code) Then
								Dim editedGood As TGood = m_goods.Good
								editedGood.Code = m_goods.GetMaxCode + 1
								m_goods.Good = editedGood
								m_goods.Edit()
							End If
							picName = m_goods.Good.Code & ".jpg"
						Case TMode.Partner, TMode.Partner Or TMode.Operation
							m_partners.Find(CType(DirectCast(sender, ToolStripMenuItem).Tag, DataRowView).Item("ID"))
							If IsNullOrWhiteSpace(m_partners.Partner.Code) Then
								Dim editedPartner As TPartner = m_partners.Partner
								editedPartner.Code = m_partners.GetMaxCode + 1
								m_partners.Partner = editedPartner
								m_partners.Edit()
							End If
							' Partner pictures get a "P" prefix, for example "P121.jpg".
							picName = "P" & m_partners.Partner.Code & ".jpg"
					End Select
					' A failed copy is logged here, so Busy(False) below is still reached.
					Try
						File.Copy(frm.FileName, Path.Combine(pathImages, picName), True)
						RefreshGoodsButtons(context.Groups.Selected, True)
					Catch ex As Exception
						CommonModule.WriteError(ex, "TouchScreennewForm.btnNomenclatureContextMenuPicture_Click")
					End Try
					Busy(False)
				End If
			End Using
		Catch ex As Exception
			CommonModule.WriteError(ex, "TouchScreenNewForm.btnNomenclatureContextMenuPicture_Click")
		End Try
	End Sub

	Private Sub btnNomenclatureGroupContextMenuPicture_Click(ByVal sender As Object, ByVal e As EventArgs)
		Try
			Using frm As New MIFileDialog(WindowType.OpenFile, Resources.GetResource("strPictures"), GetApplicationDataPath())
				SetHelpKeyword(frm, Resources.GetResource("strPictures"))
				frm.FileTypes = New String() {"*.jpg"}
				frm.ShowDialog()
				If frm.DialogResult = Windows.Forms.DialogResult.OK AndAlso File.Exists(frm.FileName) Then
					Busy()
					Dim dv As DataRowView = CType(DirectCast(sender, MIToolStripMenuItem).Tag, DataRowView)
					' Group pictures use the group's code, with a "P" prefix for partner groups.
					Dim grName As String = If(context Is contextGoods, "", "P") & dv.Item("Code") & ".jpg"
					Try
						File.Copy(frm.FileName, Path.Combine(pathImages, grName), True)
						RefreshGoodsGroupsButtons(0)
					Catch ex As Exception
						CommonModule.WriteError(ex, "TouchScreennewForm.btnNomenclatureGroupContextMenuPicture_Click")
					End Try
					Busy(False)
				End If
			End Using
		Catch ex As Exception
			CommonModule.WriteError(ex, "TouchScreenNewForm.btnNomenclatureGroupContextMenuPicture_Click")
		End Try
	End Sub

	Private Sub CloseMixedPaymentForm()
		With frmMixedPayment
			' The handlers are removed first so the closing form no longer calls back into this
			' one. The grid's data source is detached before the grid is disposed. Setting the
			' reference to Nothing is what other methods check to decide whether the form is open.
			If frmMixedPayment IsNot Nothing Then
				RemoveHandler .lblTotalPaid.TextChanged, AddressOf lblTotalPaid_TextChanged
				RemoveHandler .lblRemainingAmount.TextChanged, AddressOf lblRemainingAmount_TextChanged

				If .dgView IsNot Nothing Then
					RemoveHandler .dgView.CellEnter, AddressOf dgViewPayment_CellEnter
					RemoveHandler .dgView.CellLeave, AddressOf dgViewPayment_CellLeave
					.dgView.DataSource = Nothing
					.dgView.Dispose()
					.dgView = Nothing
				End If
				.Close()
				frmMixedPayment = Nothing
			End If
		End With
	End Sub

	Private Sub CloseLotForm()
		' Does the same teardown for the lot form. Clearing frmLot stops SelectTextBox from
		' touching the closed form.
		If frmLot IsNot Nothing Then
			With frmLot
				If .dgView IsNot Nothing Then
					RemoveHandler .dgView.CellEnter, AddressOf dgViewLot_CellEnter
					RemoveHandler .dgView.CellLeave, AddressOf dgViewLot_CellLeave
					.dgView.DataSource = Nothing
					.dgView.Dispose()
					.dgView = Nothing
				End If
				.Close()
				frmLot = Nothing
			End With
		End If
	End Sub
End Class
End Namespace
