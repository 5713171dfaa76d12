' Event handlers and helpers for the operation line grid (dgView) and its lots grid (dgLots),
' working on the rows of m_operation.OperationTable. Cell events form a chain: CellEnter records
' the old measure and pushes the Name cell onto the focus stack, CurrentCellChanged attaches combo
' data sources and key handlers and records previousRow/previousCol, CellValueChanged updates
' currency, totals, prices and row height, and CellEndEdit rounds tile quantities for the row in
' previousRow. Deleting rows uses three form-level flags that dgView_KeyDown resets before each
' key press, so that a multi-row delete asks for confirmation only once. Several overridable
' members are empty here so that derived forms can supply row-number display and extra logging.
Option Strict Off
Imports System.ComponentModel
Imports Telbebex.Nomenclatures.Goods
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls
Imports System.Threading

Namespace Operations
Partial Public Class OperationsForm
    Inherits MIForm

#Region "Declarations"



    Private m_IsHikovi As Boolean

#End Region


#Region "dgView Events"
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim position As Integer

        ' Find returns a value that is matched against the RowNumber column to get the row's index
        ' in OperationTable; if no row matches, position keeps the value Find returned, and a
        ' result of -1 or less leaves the selection unchanged.
        position = m_operation.Find(tbSearch.Text.Trim)
        For rowCounter As Integer = 0 To m_operation.OperationTable.Rows.Count - 1
            If CType(m_operation.OperationTable.Rows(rowCounter)("RowNumber"), Integer) = position Then
                position = rowCounter
                Exit For
            End If
        Next

        If position > -1 Then
            ' Moving the binding position changes the current row, and the Selected flag also
            ' highlights it.
            BindingContext.Item(dgView.DataSource).Position = position
            dgView.Rows(position).Selected = True
        End If
    End Sub

    Private Sub tbSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSearch.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Dim position As Integer

                ' Same lookup as btnSearch_Click; Enter is marked handled only when a row was
                ' found, so an unsuccessful search lets the key pass on to the grid.
                position = m_operation.Find(tbSearch.Text.Trim)
                For rowCounter As Integer = 0 To m_operation.OperationTable.Rows.Count - 1
                    If CType(m_operation.OperationTable.Rows(rowCounter)("RowNumber"), Integer) = position Then
                        position = rowCounter
                        Exit For
                    End If
                Next

                If position > -1 Then
                    BindingContext.Item(dgView.DataSource).Position = position
                    dgView.Rows(position).Selected = True
                    e.Handled = True
                End If
        End Select
    End Sub

    Protected Overridable Sub dgView_EditingControlTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' For Germany the note button stays enabled whatever is typed.
            If m_operation.Config.Country = TCountry.Germany Then
                btnNote.Enabled = True
            Else
                Dim editedTextbox As TextBox = CType(sender, TextBox)
                ' A blank note always enables the button.
                If IsNullOrWhiteSpace(editedTextbox.Text) Then
                    btnNote.Enabled = True
                Else
                    ' Otherwise the button is enabled when the operation is New or in Edit, or
                    ' when another good row (GoodID <> 0, a different RowNumber) has an empty
                    ' note, or when no other good row has a trimmed note different from the typed
                    ' text. For example, typing "A" while the other good rows hold "A" and "A"
                    ' makes the last Select return no rows, so the button is enabled. Single
                    ' quotes are doubled so the typed text cannot break the DataTable filter
                    ' expression.
                    btnNote.Enabled = (m_operation.OperState = TOperationState.New _
                                            OrElse m_operation.OperState = TOperationState.Edit _
                                            OrElse m_operation.OperationTable.Select("(Note Is NULL Or LEN(TRIM(Note)) = 0) And GoodID <> 0 And RowNumber <> " & CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString).Length > 0 _
                                            OrElse m_operation.OperationTable.Select("TRIM(Note) <> '" & editedTextbox.Text.Trim.Replace("'", "''") & "' AND GoodID <> 0 AND RowNumber <> " & CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString).Length = 0)
                End If
            End If
        Catch ex As NullReferenceException
            ' A NullReferenceException, for example when the grid has no current row, is reported
            ' rather than thrown out of the TextChanged event.
            Telbebex.Controls.ErrorReport.ShowError(ex, "OperationsForm.dgView_EditingControlTextChanged", "")
        End Try
    End Sub

    Private Sub dgView_AddNewRow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgView.AddNewRow
        ' Only one empty row is added at a time; AllowNewRow is switched back on only after a
        ' confirmed deletion in dgView_UserDeletingRow.
        m_operation.AddEmptyRow()
        dgView.AllowNewRow = False
        RefreshSummaryLabels()
        If isTouchScreen Then
            RefreshRowNumberDisplay()
        End If
        DisableInvalidRow()
    End Sub

    Private Sub dgView_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
        ' Index -1 means a header cell, and those are never painted as invalid data.
        If (e.RowIndex > -1) AndAlso (e.ColumnIndex > -1) Then
            If paintInvalidData Then
                PaintData(e)
            End If
        End If
    End Sub


    Private Sub dgView_CellMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.CellMouseDoubleClick
        ' A double-click on the Name column is handled exactly like pressing F4 in that cell.
        If dgView.CurrentCell.ColumnIndex = dgView.Columns("Name").Index Then
            dgView_OwnKeyDown(sender, New KeyEventArgs(Keys.F4))
        End If
    End Sub

    Private Sub dgView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellValueChanged
        If Not dgView.CurrentCell Is Nothing AndAlso e.RowIndex >= 0 Then
            With DirectCast(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)

                ' When the typed currency text matches an existing currency, its ID is written
                ' into the bound row's CurrencyID, so the stored ID follows the displayed name.
                If dgView.Columns.Contains("Currency") AndAlso _
                dgView.Columns("Currency").Index = e.ColumnIndex AndAlso _
                m_currency.Find(CStr(dgView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value), False) = INomenclature.SearchResultsType.srExist Then
                    .Item("CurrencyID") = Me.m_currency.Currency.ID
                End If

                If dgView.Columns.Contains("Quantity") AndAlso _
                dgView.Columns("Quantity").Index = e.ColumnIndex Then
                    ShowRawMaterials()
                    RefreshSummaryLabels()
                End If
                ' Price correction runs for every changed cell, not only for price columns.
                PriceCorrection(e.RowIndex)

                ' The ColumnCount - 1 guard keeps e.ColumnIndex + 1 a valid column, so the cell to
                ' the right of PriceIn or PriceOut can be repainted after its neighbour changes.
                If (e.ColumnIndex < (dgView.ColumnCount - 1)) AndAlso (dgView.Columns.Contains("PriceIn") And dgView.Columns.Contains("PriceOut")) Then
                    If (e.ColumnIndex = dgView.Columns("PriceIn").Index) Or (e.ColumnIndex = dgView.Columns("PriceOut").Index) Then
                        dgView.InvalidateCell(e.ColumnIndex + 1, e.RowIndex) 'added 2010.09.15
                    End If
                End If

                If isTouchScreen Then

                    If dgView.Columns.Contains("Name") AndAlso _
                    dgView.Columns("Name").Index = e.ColumnIndex Then
                        Dim nameHeight As Integer
                        ' Height is one text line times the number of lines the name needs at the
                        ' column width. Example: text 250 px wide in a 100 px column needs
                        ' Ceiling(2.5) = 3 lines; with a 15 px line that gives 45 px.
                        nameHeight = GraphicsHelper.MeasureString(dgView.Rows(e.RowIndex).Cells.Item("Name").Value.ToString, dgView.Font).Height * Math.Ceiling((GraphicsHelper.MeasureString(dgView.Rows(e.RowIndex).Cells.Item("Name").Value.ToString, dgView.Font).Width) / dgView.Columns("Name").Width)
                        ' The height stays between the template height and three times the
                        ' template height. With a 20 px template, 45 px is used as is, and
                        ' anything of 60 px or more is clamped to 60 px.
                        If nameHeight > dgView.RowTemplate.Height Then
                            If nameHeight < dgView.RowTemplate.Height * 3 Then
                                dgView.Rows(e.RowIndex).Height = nameHeight
                            Else
                                dgView.Rows(e.RowIndex).Height = dgView.RowTemplate.Height * 3
                            End If
                        Else
                            dgView.Rows(e.RowIndex).Height = dgView.RowTemplate.Height
                        End If
                    End If
                End If

                ' The operation state is saved after every cell change that reaches this point.
                SaveOperationState()
            End With
        End If
    End Sub

    Private Sub dgView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            'The AutoComplete is empty (AutoCompleteMode = AutoCompleteMode.Non) 
            'Only the name cells (goods, services) will be on AutoComplete (AutoCompleteMode = AutoCompleteMode.SuggestAppend) and
            ' AutoCompleteSource = AutoCompleteSource.CustomSource
            'The quantity, note and price cells will have numbers
            If dgView.Columns.Item("Name").Index = dgView.CurrentCell.ColumnIndex Then
                With CType(e.Control, TextBox)
                    ' A TextBox shows autocomplete only in single-line mode, so touch-screen
                    ' multiline is turned off for the Name editor.
                    If isTouchScreen AndAlso .Multiline = True Then .Multiline = False
                    .AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
                    .AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
                    .AutoCompleteCustomSource = Me.m_goods.AutoCompleteSource
                End With
            Else
                If dgView.Columns.Contains("Note") AndAlso _
                        dgView.Columns.Item("Note").Index = dgView.CurrentCell.ColumnIndex Then
                    ' The grid reuses its editing control, so the handler is removed before it is
                    ' added; this keeps exactly one TextChanged subscription no matter how often a
                    ' Note cell is edited.
                    RemoveHandler CType(e.Control, TextBox).TextChanged, AddressOf dgView_EditingControlTextChanged
                    AddHandler CType(e.Control, TextBox).TextChanged, AddressOf dgView_EditingControlTextChanged
                Else
                    'Ovde go postavuvam stanuvanjeto vo kvantitet da bide celobrojno ako mernata edinica .Pcs ili .Klip
                    If dgView.Columns.Contains("Measure") AndAlso dgView.Columns.Contains("Quantity") AndAlso _
                            dgView.Columns.Item("Quantity").Index = dgView.CurrentCell.ColumnIndex Then
                        ' The Quantity column accepts only whole numbers when the row's measure is
                        ' one that HasWholeNumberMeasure reports as whole-number.
                        CType(dgView.Columns("Quantity"), Controls.MIDataGridViewTextBoxColumn).IsWholeNumber = HasWholeNumberMeasure(dgView.Rows(dgView.CurrentCell.RowIndex).Cells("Measure").Value.ToString)
                    Else
                        ' Because the editing TextBox is shared, autocomplete must be switched off
                        ' here or the Name column's suggestions would appear in other cells.
                        CType(e.Control, TextBox).AutoCompleteMode = AutoCompleteMode.None
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub dgView_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgView.CurrentCellChanged
        If Not dgView.CurrentCell Is Nothing AndAlso dgView.Rows.Count > 0 Then
            ShowRawMaterials()
            If dgView.Columns.Contains("Measure") AndAlso dgView.Columns("Measure").Index = dgView.CurrentCell.ColumnIndex Then
                ' refreshPrice is held False while the measure combo is rebound, so any selection
                ' change raised during rebinding runs with price refresh switched off.
                refreshPrice = False
                With CType(dgView.CurrentCell, Controls.ComboBoxCell)
                    .DataSource = MeasureDataSource()
                    .DisplayMember = "Name"
                    ' Removing and then adding the handler keeps a single subscription each time
                    ' the cell becomes current; the currency and VAT combos below follow the same
                    ' pattern.
                    RemoveHandler .SelectedIndexChanged, AddressOf MeasureChanged
                    AddHandler .SelectedIndexChanged, AddressOf MeasureChanged
                End With
                refreshPrice = True
            End If


            If dgView.Columns.Contains("Currency") AndAlso dgView.Columns("Currency").Index = dgView.CurrentCell.ColumnIndex Then
                With CType(dgView.CurrentCell, Controls.ComboBoxCell)
                    .DataSource = CurrencyDataSource()
                    .DisplayMember = "Name"
                    RemoveHandler .SelectedIndexChanged, AddressOf CurrencyChanged
                    AddHandler .SelectedIndexChanged, AddressOf CurrencyChanged
                End With
            End If
            If dgView.Columns.Contains("OSSVATName") AndAlso dgView.Columns("OSSVATName").Index = dgView.CurrentCell.ColumnIndex Then
                With CType(dgView.CurrentCell, Controls.ComboBoxCell)
                    .DataSource = OSSVATDataSource()
                    .DisplayMember = "Name"
                    ' The VAT combo shows Name but its value is VATPercent, so the cell's value is
                    ' the percentage.
                    .ValueMember = "VATPercent"
                    RemoveHandler .SelectedIndexChanged, AddressOf VisibleVATChanged
                    AddHandler .SelectedIndexChanged, AddressOf VisibleVATChanged
                End With
            End If

            If dgView.Columns("Name").Index = dgView.CurrentCell.ColumnIndex Then
                With CType(dgView.CurrentCell, Controls.TextBoxCell)
                    RemoveHandler .OwnKeyDown, AddressOf dgView_OwnKeyDown
                    AddHandler .OwnKeyDown, AddressOf dgView_OwnKeyDown
                End With
            End If

            ' Lots can only be edited for a row that has a non-blank name; otherwise the options
            ' decide whether lots are read-only. Focus returns to the line grid whenever the lots
            ' grid is visible.
            If isLotActive AndAlso dgView.CurrentRow.Cells("Name").Value IsNot Nothing AndAlso dgView.CurrentRow.Cells("Name").Value IsNot Convert.DBNull Then
                If CType(dgView.CurrentRow.Cells("Name").Value, String).Trim = String.Empty Then
                    dgLots.ReadOnly = True
                Else
                    dgLots.ReadOnly = m_operation.Options.ReadOnlyLots
                    If dgLots.Visible Then dgView.Focus()
                End If
            End If
            ' previousRow and previousCol keep the last current cell; CalculateTileArea reads
            ' previousRow after the edit has ended.
            previousRow = dgView.CurrentCell.RowIndex
            previousCol = dgView.CurrentCell.ColumnIndex
        End If
    End Sub
    Private Sub dgView_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) _
     Handles dgView.UserDeletingRow
        Dim question As String
        Dim questionTitle As String

        ' The grid raises this event once for each selected row. After the first row of a
        ' multi-row delete, later calls reuse the answer already given instead of asking again.
        If deletingRowsFlag Then
            e.Cancel = Not isDeletionConfirmed
        Else
            ' Once a delete of every row has been refused, the remaining calls for that key press
            ' are cancelled without another message.
            If cannotDeleteAllRowsFlag Then
                e.Cancel = True
            Else
                questionTitle = m_operation.GetResourceString("strWarning")
                ' This refuses only when the whole grid is selected.
                If dgView.Rows.Count = dgView.SelectedRows.Count Then
                    question = m_operation.GetResourceString("strCannotDelete")
                    Telbebex.Controls.MIMessageBox.Show(question, questionTitle, Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Warning)
                    e.Cancel = True
                    cannotDeleteAllRowsFlag = True
                Else
                    If dgView.SelectedRows.Count > 1 Then
                        question = m_operation.GetResourceString("strDeleteMultipleRows")
                        deletingRowsFlag = True
                    Else
                        question = m_operation.GetResourceString("strDeleteSingleRow")
                    End If
                    ' The default button is the second one (No), so pressing Enter does not delete
                    ' rows.
                    If Telbebex.Controls.MIMessageBox.Show(question, questionTitle, _
                     Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.YesNo, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Warning, _
                     Telbebex.Controls.MIMessageBox.MessageBoxDefaultButtonEx.Button2) = Telbebex.Controls.MIMessageBox.DialogResult.No Then
                        e.Cancel = True
                        isDeletionConfirmed = False
                    Else
                        ' A confirmed deletion allows the grid to offer a new row again.
                        dgView.AllowNewRow = True
                        isDeletionConfirmed = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub dgView_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) _
     Handles dgView.UserDeletedRow
        RefreshSummaryLabels()
        ' Deleting rows can change which notes exist, so the note button state is recalculated.
        btnNote.Enabled = BtnNoteEnabled()
    End Sub

    Private Sub dgView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgView.KeyDown
        ' Every key press on the grid clears the deletion flags, so each Delete press starts a new
        ' confirmation cycle.
        deletingRowsFlag = False
        cannotDeleteAllRowsFlag = False
        isDeletionConfirmed = False
    End Sub

    Private Sub dgView_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellEndEdit
        ' The original cell value is restored before the tile quantity is calculated.
        RestoreOriginalCellValue()
        If Not dgView.CurrentCell Is Nothing AndAlso dgView.CurrentCell.ColumnIndex = dgView.Columns.Item("Quantity").Index Then
            CalculateTileArea()
        End If

    End Sub

    ''' <summary>
    ''' Rounds the quantity of the row in previousRow up to whole packs, using dimensions stored in
    ''' fixed 15-character fields of the good's Catalog3. If any field fails its check, or the
    ''' quantity is zero, the method returns without changing anything.
    ''' </summary>
    Private Sub CalculateTileArea()

        Dim good_ratio As Decimal
        Dim check_data_array() As String
        If m_IsHikovi AndAlso CLng(DirectCast(m_operation.OperationTable.Rows(previousRow), DataRow)("GoodID")) <> 0 Then
            m_goods.Find(CLng(DirectCast(m_operation.OperationTable.Rows(previousRow), DataRow)("GoodID")))

            Dim TileDimensions As String = m_goods.Good.Catalog3

            ' Strings shorter than 105 characters that do not begin with a space are left-padded
            ' so that their fields line up. Example: 40 characters gives 40 Mod 15 = 10, so 5
            ' spaces are added and the length becomes 45.
            If TileDimensions.Length < 105 AndAlso TileDimensions.Length > 0 AndAlso TileDimensions.Substring(0, 1) <> " " Then
                Dim difference As Integer = 15 - TileDimensions.Length Mod 15
                TileDimensions = TileDimensions.PadLeft(TileDimensions.Length + difference)
            End If
            ' The loop end is evaluated once. With 45 characters, commas are inserted at 15 and
            ' then at 31 (each field is 15 characters plus the comma already added), which gives
            ' three fields for Split.
            For char_counter As Integer = 15 To TileDimensions.Length - 1 Step 16
                TileDimensions = TileDimensions.Insert(char_counter, ",")
            Next
            check_data_array = TileDimensions.Split(",")

            Dim check_data As String
            Dim check_decimal_4 As Decimal
            Dim check_decimal_1 As Decimal
            For counter As Integer = 0 To check_data_array.Length - 1
                check_data = check_data_array(counter).Trim
                Select Case counter
                    ' Fields 0 and 1 must be non-negative decimals of at most 5 characters and no
                    ' more than 999.9.
                    Case 0, 1
                        If check_data.Length > 5 OrElse Not Decimal.TryParse(check_data, check_decimal_4) OrElse check_decimal_4 > 999.9 Then Exit Sub
                        If check_decimal_4 < 0 Then Exit Sub

                    ' Field 2 is the pack ratio: a non-negative decimal of at most 7 characters
                    ' and no more than 9.99999.
                    Case 2
                        If check_data.Length > 7 OrElse Not Decimal.TryParse(check_data, good_ratio) OrElse good_ratio > 9.99999 Then Exit Sub
                        If good_ratio < 0 Then Exit Sub
                    ' Fields 3 and 4 must be numeric without a decimal point or comma.
                    Case 3, 4
                        If Not IsNumeric(check_data) OrElse check_data.Contains(".") Then Exit Sub
                        If check_data.Contains(",") Then Exit Sub
                    Case 5
                        If check_data.Length > 9 OrElse Not Decimal.TryParse(check_data, check_decimal_1) OrElse check_decimal_1 > 999.99999 Then Exit Sub
                        If check_decimal_1 < 0 Then Exit Sub
                    ' Fields after the sixth are not checked.
                    Case Else
                        Exit For
                End Select
            Next

            Dim QttyAll As Decimal = CType(dgView.Rows(previousRow).Cells("Quantity").Value, Decimal)
            Dim QttyROUNDED As Decimal
            If QttyAll = 0 Then Exit Sub
            ' When the good has two different measures and the row uses the second one, the
            ' quantity is rounded up to a whole number and the row's Ratio is set to the pack
            ' ratio.
            If m_goods.Good.Measure1.ToLowerInvariant <> m_goods.Good.Measure2.ToLowerInvariant AndAlso dgView.Rows(previousRow).Cells("Measure").Value.ToString.ToLowerInvariant = m_goods.Good.Measure2.ToLowerInvariant Then

                QttyROUNDED = Math.Ceiling(QttyAll)
                m_operation.OperationTable.Rows(previousRow)("Ratio") = good_ratio
            Else
                ' Otherwise the quantity is rounded up to a multiple of the ratio, for example 10
                ' with ratio 1.44 gives Ceiling(6.94) = 7, which is 10.08, and Ratio is set to 1.
                ' A zero ratio stops the method here, before any division.
                If good_ratio = 0 Then Exit Sub
                QttyROUNDED = Math.Ceiling(QttyAll / good_ratio) * good_ratio
                m_operation.OperationTable.Rows(previousRow)("Ratio") = 1
            End If
            ' Writing the cell raises CellValueChanged again for the current row.
            dgView.Rows(dgView.CurrentCell.RowIndex).Cells.Item("Quantity").Value = QttyROUNDED
        End If
    End Sub
  
    Private Sub OperationsForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim objColumn As DataGridViewColumn

        If Not ((dgView Is Nothing) Or (dgLots Is Nothing)) Then
            ' Raising and then restoring the first column's FillWeight makes the grid lay out its
            ' fill-mode columns again for the new form size.
            If dgView.Columns.GetColumnCount(DataGridViewElementStates.None) > 0 Then
                With dgView.Columns.Item(0)
                    objColumn = dgView.Columns(0)
                    .FillWeight += 1
                    objColumn = dgView.Columns(0)
                    .FillWeight -= 1
                End With
            End If

            If dgLots.Columns.GetColumnCount(DataGridViewElementStates.None) > 0 Then
                With dgLots.Columns.Item(0)
                    objColumn = dgLots.Columns(0)
                    .FillWeight += 1
                    objColumn = dgLots.Columns(0)
                    .FillWeight -= 1
                End With
            End If
        End If
    End Sub

    Private Sub dgView_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellEnter
        Try
            If dgView.Columns.Contains("Measure") Then
                ' A DBNull measure is stored as an empty string, so oldMeasure always holds text
                ' or the cell's value.
                oldMeasure = IIf(IsDBNull(dgView.CurrentRow.Cells("Measure").Value), "", dgView.CurrentRow.Cells("Measure").Value)
            End If

            If dgView.CurrentCell.ColumnIndex = dgView.Columns("Name").Index Then
                ' Entering a Name cell pushes it onto the focus stack; dgView_CellLeave pops it
                ' again.
                DataGridViewControlOnFocusPush(CType(dgView, DataGridView).CurrentCell)
            End If
        Catch ex As NullReferenceException
            Telbebex.Controls.ErrorReport.ShowError(ex, "OperationsForm.dgView_CellEnter", "")
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Empty here; derived forms can override it to update a row-number display.
    ''' </summary>
    Protected Overridable Sub RefreshRowNumberDisplay(Optional ByVal withFocus As Boolean = True)
    End Sub

    ''' <summary>
    ''' Empty here; derived forms can override it to log details when a cell is left.
    ''' </summary>
    Protected Overridable Sub LogAdvancedData(Optional ByVal mustLog As Boolean = False)
    End Sub

    Protected Overridable Sub LogAdvancedData(ByVal message As String)
        If message IsNot Nothing Then
            ' The semaphore allows only one write at a time to the advanced log, and the Finally
            ' block releases it even if building or writing the message fails.
            m_Semaphore.WaitOne()
            Try
                ' Each message is prefixed with the host name and IP address of this computer.
                message = String.Format("{0} ({1}) - {2}", System.Net.Dns.GetHostName, GetComputerIP, message)
                m_operation.Config.LogAdvancedData(m_operation.DatabaseApplication, message)
            Finally
                m_Semaphore.Release()
            End Try
        End If
    End Sub

    Protected Overridable Sub RefreshQuantity()
        ' Lot-based stock quantities are used only when lots are active and the operation is not
        ' an advanced delivery, a production or a remnants change; in all other cases the good's
        ' own stock quantity is used.
        If isLotActive _
                AndAlso Not (m_operation.OperType = TOperType.Delivery AndAlso m_operation.Options.IsAdvancedDelivery) _
                AndAlso m_operation.OperType <> TOperType.Production _
                AndAlso m_operation.OperType <> TOperType.otRemnantsChange Then
            ' Lots are filled once per distinct GoodID, into a LotsInOperation table that is
            ' cleared just before.
            Dim goodIDs As New List(Of Integer)
            m_operation.LotsInOperation.Clear()
            For Each r As DataRow In m_operation.OperationTable.Rows
                If Not goodIDs.Contains(r("GoodID")) Then
                    goodIDs.Add(r("GoodID"))
                    m_operation.FillGoodLots(r("GoodID"))
                End If
            Next
            ' Every row starts at zero, so a row that matches no lot keeps a stock quantity of 0.
            For Each row As DataRow In m_operation.OperationTable.Rows
                row("StoreQuantity") = 0
            Next

            ' A lot matches an operation row only when good, lot name, lot price and lot ID are
            ' all equal. Exit For stops at the first matching row, so each lot updates at most one
            ' row.
            For Each r As DataRow In m_operation.LotsInOperation.Rows
                For Each row As DataRow In m_operation.OperationTable.Rows
                    Dim opRow As OperationData = m_operation.GetOperationRow(row)
                    If CInt(r("GoodID")) = opRow.GoodID Then
                        If r("LotName").ToString = opRow.Lot Then
                            If CDbl(r("LotPrice")) = opRow.PriceIn Then
                                If CInt(r("LotID")) = opRow.LotID Then
                                    'If it's the same line, do not refresh the quantity
                                    If opRow.StoreQuantity <> CDbl(r("StoreQtty")) Then
                                        opRow.StoreQuantity = r("StoreQtty")
                                        m_operation.ModifyOperationRow(row, opRow)
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Else
            For Each r As DataRow In m_operation.OperationTable.Rows
                Dim row As OperationData = m_operation.GetOperationRow(r)
                m_goods.Find(row.GoodID)
                ' Rows whose GoodID is not positive are not updated.
                If row.StoreQuantity <> m_goods.Good.Qtty And row.GoodID > 0 Then
                    row.StoreQuantity = m_goods.Good.Qtty
                    m_operation.ModifyOperationRow(r, row)
                End If
            Next
        End If
    End Sub

    Private Sub dgView_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellLeave
        Try
            ' Leaving a Name cell pops the entry pushed in dgView_CellEnter; the Count check keeps
            ' Pop from running on an empty stack.
            If dgView.CurrentCell.ColumnIndex = dgView.Columns("Name").Index AndAlso ControlOnFocus.Count > 0 Then
                ControlOnFocus.Pop()
            ElseIf dgView.Columns.Contains("Note") AndAlso _
            dgView.Columns.Item("Note").Index = dgView.CurrentCell.ColumnIndex AndAlso _
            dgView.EditingControl IsNot Nothing Then

                ' The note TextChanged handler is detached when the Note cell is left, because the
                ' editing control is reused for other columns.
                RemoveHandler CType(dgView.EditingControl, TextBox).TextChanged, AddressOf dgView_EditingControlTextChanged
            End If
            LogAdvancedData()
        Catch ex As Exception
            ' Exceptions are written to the error log instead of being shown, so leaving a cell
            ' never interrupts the user.
            WriteError(ex, "OperationsForm.dgView_CellLeave")
        End Try

    End Sub


End Class
End Namespace
