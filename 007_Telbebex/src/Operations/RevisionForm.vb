' Drives the editing form for a Revision operation, where each grid line pairs a counted Quantity
' with the StoreQuantity held in stock. The constructor wires the grid and menu handlers, and Load
' sets up controls for the current OperState. Changing the date reloads goods and stock through
' LoadGoods and RefreshQuantity. Goods picked from a list or read from a barcode become lines, and
' in lot mode SplitByLots breaks them into one line per lot. After each such change
' RestoreInvalidRow reapplies per-cell read-only rules from each row's split state. In the Edit
' state most editing is locked and only Quantity stays open.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Security

Namespace Operations

    ''' <summary>Represents Revision Form.</summary>
    Public Class RevisionForm
        Inherits OperationsForm

        ''' <summary>
        ''' Holds the same object as m_operation, typed as Revision so that revision-only members
        ''' such as SplitByLots, GetSplittedState and FillGoodLots can be called without a cast.
        ''' </summary>
        Private m_revision As Revision
        ''' <summary>
        ''' The date goods and stock are loaded for; it keeps only the date part and starts as
        ''' today.
        ''' </summary>
        Private m_SelectedDate As DateTime
        ''' <summary>
        ''' Becomes True only at the end of Load, so date changes and LoadGoods calls made while the
        ''' form is still initializing do not reload goods.
        ''' </summary>
        Private m_IsLoaded As Boolean = False

#Region "Form Methods"

        ''' <summary>Creates form instance.</summary>
        Sub New(ByVal op As Revision)
            ' The base constructor runs first, and InitializeComponent then creates the controls
            ' that the handlers below attach to.
            MyBase.New(op)
            InitializeComponent()

            ' Both fields point to the same instance: base-class code reads m_operation and this
            ' form's revision logic reads m_revision.
            m_operation = op
            m_revision = op
            m_SelectedDate = Now.Date

            ' These handlers are attached here rather than with Handles clauses. A header click
            ' reapplies read-only states, and a change of current cell decides whether the lots
            ' grid can be edited.
            AddHandler dgView.ColumnHeaderMouseClick, AddressOf Me.dgView_ColumnHeaderMouseClick
            AddHandler dgView.CurrentCellChanged, AddressOf Me.dgView_CurrentCellChanged

            ' Auto-fill copies stock quantities into empty counts; InitRevisionControls controls
            ' whether this item is visible and enabled.
            AddHandler mnuAutoFillQuantities.Click, AddressOf mnuAutoFillQuantities_Click
        End Sub

        Private Sub RevisionForm_Load(ByVal sender As Object, ByVal e As EventArgs) _
            Handles MyBase.Load

            ' Sets up controls first, so the read-only rules applied below are not overwritten by
            ' the Edit or non-Edit defaults.
            InitRevisionControls()

            ' Only drafts get read-only states here; Edit-state locking comes from
            ' InitRevisionControls and later RestoreInvalidRow calls.
            If m_operation.OperState = TOperationState.Draft Then
                RestoreInvalidRow()
            End If

            ' From here on, ProcessDateChanged and LoadGoods really reload data.
            m_IsLoaded = True
        End Sub

#End Region

#Region "Form Events"

        ''' <summary>
        ''' Decides whether the lots grid can be edited for the row that just became current.
        ''' </summary>
        Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not dgLots Is Nothing AndAlso Not dgView Is Nothing AndAlso Not dgView.CurrentCell Is Nothing Then
                ' A DBNull Name becomes an empty string, so an empty placeholder row is treated
                ' like a row with a blank name.
                Dim goodName As String = IIf(IsDBNull(dgView.CurrentRow.Cells("Name").Value),
                                             String.Empty, dgView.CurrentRow.Cells("Name").Value)
                ' A row with no good name cannot have lots edited. If the Name value is Nothing
                ' rather than DBNull, this test fails and the state-based branches below decide.
                If Not goodName Is Nothing AndAlso goodName.Trim() = String.Empty Then
                    dgLots.ReadOnly = True
                ElseIf m_revision.OperState <> TOperationState.Edit Then
                    dgLots.ReadOnly = m_revision.GetSplittedState(dgView.CurrentCell.RowIndex)
                ElseIf m_revision.OperState = TOperationState.Edit Then
                    dgLots.ReadOnly = True
                End If
            End If
        End Sub

        Private Sub dgView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As EventArgs)
            ' RestoreInvalidRow looks up each row's split state by its grid index, so clicking a
            ' header, which can reorder rows, triggers a fresh pass over all rows.
            RestoreInvalidRow()  'Set invalid state to all splitted rows in dgView
        End Sub

#End Region

#Region "Context menu"

        ''' <summary>
        ''' Fills only uncounted lines: a row with Quantity 0 and StoreQuantity 12 gets Quantity 12,
        ''' while a row with Quantity 3 keeps 3.
        ''' </summary>
        Private Sub mnuAutoFillQuantities_Click(ByVal sender As Object, ByVal e As EventArgs)
            For Each row As DataGridViewRow In dgView.Rows
                ' The StoreQuantity column check is repeated for every row; if the column is
                ' absent, nothing changes.
                If CDbl(row.Cells("Quantity").Value) = 0 AndAlso dgView.Columns.Contains("StoreQuantity") Then
                    row.Cells("Quantity").Value = row.Cells("StoreQuantity").Value
                End If
            Next row
        End Sub

#End Region

#Region "Form Methods"

        ''' <summary>
        ''' Called when the user picks a new date; it updates the caption and, once loaded, reloads
        ''' goods and stock for that date.
        ''' </summary>
        Public Sub ProcessDateChanged(ByVal value As DateTime)
            ' Drops the time part, so later comparisons with today's date are by day only.
            m_SelectedDate = value.Date
            m_revision.SelectedDate = m_SelectedDate

            ' In the Edit state the caption is left unchanged.
            If m_operation.OperState <> TOperationState.Edit Then
                ' For any day other than today the short date is appended to the caption; for
                ' today the plain caption is restored, which clears any earlier suffix.
                If m_SelectedDate.CompareTo(Date.Now.Date) <> 0 Then
                    lblCaption.Text = m_operation.GetCaptionText() & " - " & m_SelectedDate.ToShortDateString()
                Else
                    lblCaption.Text = m_operation.GetCaptionText()
                End If
            End If

            ' Before Load finishes only the fields and caption change; afterwards goods are
            ' reloaded with showAll True and stock quantities are refreshed.
            If m_IsLoaded Then
                LoadGoods(True)
                RefreshQuantity()
            End If
        End Sub

        ''' <summary>
        ''' Sets control availability by state: Edit locks structure changes, and every other state
        ''' exposes the options menu with only auto-fill shown.
        ''' </summary>
        Private Sub InitRevisionControls()
            ' In the Edit state no rows can be added, the object cannot change, lots are locked
            ' and refresh is disabled.
            If m_operation.OperState = TOperationState.Edit Then
                dgView.AllowNewRow = False
                tbObject.Enabled = False
                If isLotActive Then dgLots.ReadOnly = True
                btnRefresh.Enabled = False
            Else
                ' Hides every inherited options-menu item, then shows auto-fill as the only
                ' visible one.
                For Each menuItem As MIMenuItem In mnuOptionsContext.MenuItems
                    menuItem.Visible = False
                Next
                mnuAutoFillQuantities.Visible = True
                ' The permission key is "mnuEditAdminRevision" followed by the menu item's name;
                ' the item is enabled only when that setting equals PermisionType.Available.
                mnuAutoFillQuantities.Enabled = UserSecurity.Security.GetControlSetting("mnuEditAdminRevision" &
                                                                                        mnuAutoFillQuantities.Name) = PermisionType.Available
                btnOptions.Visible = True
                ' With lots active, rows cannot be deleted by the user, because one good may span
                ' several lot lines.
                If isLotActive Then dgView.AllowUserToDeleteRows = False
            End If
        End Sub

#End Region

#Region "Overriden Methods"

        ''' <summary>
        ''' Brings every line's StoreQuantity up to date with current stock, but only outside the
        ''' Edit state. With lots active it rebuilds the lot breakdown; without lots it copies the
        ''' good's quantity.
        ''' </summary>
        Protected Overrides Sub RefreshQuantity()
            If m_operation.OperState <> TOperationState.Edit Then
                Dim op As OperationData
                If isLotActive Then
                    ' Makes FillGoodLots run once per distinct good even when the good spans
                    ' several lines. A DBNull GoodID counts as 1 and a DBNull GoodType as 0.
                    Dim goodIDs As New List(Of Integer)
                    ' LotsInOperation is rebuilt from scratch, so lots from an earlier date or
                    ' earlier call do not linger.
                    m_revision.LotsInOperation.Clear() ' removes all rows
                    For Each row As DataRow In m_revision.OperationTable.Rows
                        If Not goodIDs.Contains(IIf(IsDBNull(row("GoodID")), 1, row("GoodID"))) Then
                            goodIDs.Add(IIf(IsDBNull(row("GoodID")), 1, row("GoodID")))
                            m_revision.FillGoodLots(IIf(IsDBNull(row("GoodID")), 1, row("GoodID")),
                                                    IIf(IsDBNull(row("GoodType")), 0, row("GoodType")))
                        End If
                    Next

                    ' Resets every line before matching. A line that no lot matches ends with
                    ' StoreQuantity 0 and not split.
                    For Each row As DataRow In m_revision.OperationTable.Rows
                        row("StoreQuantity") = 0
                        row("IsSplitted") = False

                    Next

                    ' For each lot, only the first matching line is updated; lots with no matching
                    ' line are added as new lines further down.
                    For Each lot As DataRow In m_revision.LotsInOperation.Rows
                        Dim isIn As Boolean = False
                        For Each row As DataRow In m_revision.OperationTable.Rows
                            op = m_revision.GetOperationRow(row)
                            ' A lot matches a line only if GoodID, lot name cut to 255 characters,
                            ' lot price and LotID are all equal. DBNull lot values are replaced
                            ' first (ID 1, name "NA", price 0).
                            If CInt(IIf(IsDBNull(lot("GoodID")), 1, lot("GoodID"))) = op.GoodID AndAlso
                               Truncate(IIf(IsDBNull(lot("LotName")), "NA", lot("LotName")), 255) = op.Lot AndAlso
                               CDbl(IIf(IsDBNull(lot("LotPrice")), 0, lot("LotPrice"))) = op.PriceIn AndAlso
                               CInt(IIf(IsDBNull(lot("LotID")), 1, lot("LotID"))) = op.LotID Then
                                ' The line was zeroed above, so a line read back with
                                ' StoreQuantity 0 matched by a lot with StoreQtty 5 gets 5 and is
                                ' marked split. A lot with StoreQtty 0 equals the zeroed value, so
                                ' the line stays unsplit.
                                If op.StoreQuantity <> CDbl(IIf(IsDBNull(lot("StoreQtty")), 0, lot("StoreQtty"))) Then
                                    op.StoreQuantity = IIf(IsDBNull(lot("StoreQtty")), 0, lot("StoreQtty"))
                                    ' The split flag is set only here, when stock actually
                                    ' changed; later RestoreInvalidRow passes read it to lock
                                    ' lot-specific cells.
                                    DirectCast(op, RevisionOperationData).IsSplitted = True
                                    m_revision.ModifyOperationRow(row, op)
                                End If
                                isIn = True
                                Exit For
                            End If
                        Next

                        ' A lot with stock but no matching line becomes a new split line. It is
                        ' built from the good's catalog data plus the lot's quantity, price,
                        ' identity and location.
                        If Not isIn Then 'Good is not present in the Operation.OperationTable
                            ' Positions m_goods.Good on this lot's good, so the initializer below
                            ' reads that good's fields.
                            m_goods.Find(CInt(IIf(IsDBNull(lot("GoodID")), 1, lot("GoodID"))))
                            Dim goodRow As New RevisionOperationData With {.IsSplitted = True,
                                                                           .GoodID = m_goods.Good.ID,
                                                                           .Code = m_goods.Good.Code,
                                                                           .Barcode1 = m_goods.Good.BarCode1,
                                                                           .Catalog1 = m_goods.Good.Catalog1,
                                                                           .Name = m_goods.Good.Name,
                                                                           .Measure = m_goods.Good.Measure1,
                                                                           .PriceOut = m_goods.Good.PriceOut,
                                                                           .VATValue = m_goods.Good.VATValue,
                                                                           .Discount = 0.0,
                                                                           .Currency = Currency.DefaultCurrency.Currency,
                                                                           .CurrencyID = Currency.DefaultCurrency.ID,
                                                                           .ItemRatio = m_goods.Good.Ratio,
                                                                           .Note = m_operation.GetPermanentNote(),
                                                                           .Quantity = IIf(IsDBNull(lot("LotQtty")), 0, lot("LotQtty")),
                                                                           .StoreQuantity = IIf(IsDBNull(lot("StoreQtty")), 0, lot("StoreQtty")),
                                                                           .PriceIn = IIf(IsDBNull(lot("LotPrice")), 0, lot("LotPrice")),
                                                                           .LotID = IIf(IsDBNull(lot("LotID")), 1, lot("LotID")),
                                                                           .Lot = Truncate(IIf(IsDBNull(lot("LotName")), _
                                                                                               "NA", lot("LotName")), 255),
                                                                           .SerialNo = Truncate(IIf(IsDBNull(lot("SerialNo")), _
                                                                                                    String.Empty, lot("SerialNo")), 255),
                                                                           .Location = IIf(IsDBNull(lot("Location")), String.Empty, lot("Location"))}
                            ' Dates are set only when the lot has them; DBNull gives Nothing, not
                            ' a default date.
                            If lot("EndDate") Is DBNull.Value Then
                                goodRow.EndDate = Nothing
                            Else
                                goodRow.EndDate = lot("EndDate")
                            End If
                            If lot("ProductionDate") Is DBNull.Value Then
                                goodRow.ProductionDate = Nothing
                            Else
                                goodRow.ProductionDate = lot("ProductionDate")
                            End If

                            ' If the grid ends with a blank placeholder row (GoodID 0), the new
                            ' lot line is written into it instead of adding another row.
                            If dgView.RowCount > 0 AndAlso
                               CInt(DirectCast(dgView.Rows(dgView.RowCount - 1).DataBoundItem, DataRowView)("GoodID")) = 0 Then
                                m_revision.ModifyOperationRow(DirectCast(dgView.Rows(dgView.RowCount - 1).DataBoundItem, DataRowView).Row, goodRow)
                            Else
                                m_revision.AddOperationRow(goodRow)
                            End If
                        End If
                    Next
                    ' New-row entry is turned off (0 converts to False) when the last row is
                    ' already a blank GoodID 0 row; otherwise it is turned on.
                    dgView.AllowNewRow = If(dgView.RowCount > 0 AndAlso CInt(DirectCast(dgView.Rows(dgView.RowCount - 1).DataBoundItem, DataRowView)("GoodID")) = 0, 0, 1)
                    RestoreInvalidRow()

                    ' DisableInvalidRow runs only when new rows are off, which is the case with a
                    ' trailing blank row.
                    If dgView.AllowNewRow = False Then
                        DisableInvalidRow()
                    End If
                Else
                    ' Without lots, each line takes the good's current Qtty as StoreQuantity;
                    ' lines whose GoodID is 0 or less are left alone.
                    For Each row As DataRow In m_revision.OperationTable.Rows
                        op = m_revision.GetOperationRow(row)
                        m_goods.Find(op.GoodID)
                        ' The line is rewritten only when the quantity actually differs, so
                        ' unchanged lines are not modified.
                        If op.StoreQuantity <> m_goods.Good.Qtty And op.GoodID > 0 Then
                            op.StoreQuantity = m_goods.Good.Qtty
                            m_revision.ModifyOperationRow(row, op)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Checks that the object and operator text each resolve to a single entry; on failure it
        ''' locks the grid, focuses the field and blocks closing. With validateOnly False a pass
        ''' also unlocks editing.
        ''' </summary>
        Protected Overrides Function ValidateOperationFields(Optional ByVal validateOnly As Boolean = False) As Boolean
            ' A read-only operator lock fixes the object, so the object search is skipped in that
            ' mode.
            If operatorLock <> OperatorLockMode.OperatorLockReadOnly AndAlso
               m_objects.Search(tbObject.Text.Trim()) = INomenclature.SearchResultsType.MultipleResults Then
                dgView.ReadOnly = True
                tbObject.Focus()
                ClosingFlag = False
                Return False
            End If

            ' Operator text is rejected only when the lock is off and Find is ambiguous, and then
            ' also when the text is not numeric. For example "abc" fails on Find alone, while
            ' numeric text fails only if Search is ambiguous too.
            If operatorLock = OperatorLockMode.OperatorLockOff AndAlso
               m_users.Find(tbOperator.Text.Trim(), False) = INomenclature.SearchResultsType.MultipleResults AndAlso
               (Not IsNumeric(tbOperator.Text.Trim()) OrElse
                m_users.Search(tbOperator.Text.Trim()) = INomenclature.SearchResultsType.MultipleResults) Then
                dgView.ReadOnly = True
                tbOperator.Focus()
                ClosingFlag = False
                Return False
            End If

            ' With validateOnly True, a passing check changes no control state.
            If Not validateOnly Then
                dgView.ReadOnly = False
                btnOptions.Enabled = True
                If isLotActive Then
                    ' In lot mode, saving is allowed only when the document date is today.
                    btnSave.Enabled = m_revision.DocDate.Date.Equals(DateTime.Now.Date)
                End If
                ChangeOperationFieldsState()
                FocusOnDataGridView()
                ClosingFlag = True
            End If

            Return True
        End Function

        ''' <summary>
        ''' When the configuration marks revisions for completion, the user must confirm; answering
        ''' No returns False. Otherwise no question is asked.
        ''' </summary>
        Protected Overrides Function ConfirmAdditionalActions() As Boolean
            If m_revision.Config.CompleteRevision Then
                Return MIMessageBox.Show(Dictionary.GetResource("strConfirmCompleteRevision"), Dictionary.GetResource("strWarning"),
                                         MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) =
                MIMessageBox.DialogResult.Yes
            End If

            Return True
        End Function

        ''' <summary>
        ''' Restores invalid state of JOIN rows.
        ''' </summary>
        Protected Overrides Sub RestoreInvalidRow()
            ' Walks every grid row and sets cell and column read-only flags from the row's split
            ' state, the operation's read-only column list, lot mode and the Edit state. Later
            ' passes override earlier ones, so their order matters.
            Dim isSplitted As Boolean
            Dim invalidColumns() As String = m_operation.GetReadOnlyColumns()
            ' Split state is looked up by grid row index, which is why the method must run again
            ' after anything that adds, removes or reorders rows.
            For Each row As DataGridViewRow In dgView.Rows
                isSplitted = m_revision.GetSplittedState(row.Index)
                If isSplitted Then
                    For Each column As DataGridViewColumn In dgView.Columns
                        ' For split rows the read-only list is matched by DataPropertyName. A
                        ' match locks both the cell and the whole column, and other columns are
                        ' made editable.
                        If Array.IndexOf(invalidColumns, column.DataPropertyName) <> -1 Then
                            row.Cells(column.Name).ReadOnly = True
                            column.ReadOnly = True
                        Else
                            ' A column that refuses to become editable keeps its current state;
                            ' the exception is swallowed.
                            Try
                                column.ReadOnly = False
                            Catch
                            End Try
                        End If
                    Next column
                Else
                    ' Unsplit rows get editable cells, except for the columns handled below.
                    For Each column As DataGridViewColumn In dgView.Columns
                        Select Case column.DataPropertyName
                            ' Row number, display sum and store quantity are not touched here;
                            ' AddSelectedGoods and AddGoodsFromBarcode lock these columns
                            ' afterwards.
                            Case "RowNumber", "DisplaySum", "StoreQuantity"
                            Case Else
                                ' Price columns are matched by column Name here, not by
                                ' DataPropertyName as in the split branch, and follow the
                                ' read-only list.
                                If column.Name = "PriceOut" OrElse column.Name = "PriceIn" Then
                                    If Array.IndexOf(invalidColumns, column.Name) <> -1 Then
                                        row.Cells(column.Name).ReadOnly = True
                                        column.ReadOnly = True
                                    Else
                                        Try
                                            column.ReadOnly = False
                                        Catch
                                        End Try
                                    End If
                                Else
                                    ' Only the cell is unlocked; the column's flag is left as it
                                    ' is.
                                    row.Cells(column.Name).ReadOnly = False
                                End If
                        End Select
                    Next column
                End If
            Next row

            ' In lot mode the PriceIn and LotName cells follow the split flag per row: locked on
            ' split lines, editable on unsplit ones.
            If isLotActive Then
                For Each row As DataGridViewRow In dgView.Rows
                    isSplitted = m_revision.GetSplittedState(row.Index)
                    For Each column As DataGridViewColumn In dgView.Columns
                        If isLotActive Then
                            If column.DataPropertyName = "PriceIn" OrElse column.DataPropertyName = "LotName" Then
                                row.Cells(column.Name).ReadOnly = isSplitted
                            End If
                        End If
                    Next column
                Next
            End If


            ' Code, barcode and catalog columns are always read-only, whatever the state.
            For Each cl As DataGridViewColumn In dgView.Columns
                Select Case cl.DataPropertyName
                    Case "Code", "Barcode1", "Catalog1"
                        cl.ReadOnly = True
                End Select
            Next
            ' The ReadOnlyLots option locks the lots grid regardless of split state.
            If isLotActive And m_operation.Options.ReadOnlyLots Then
                dgLots.ReadOnly = True
            End If
            ' In the Edit state with lots active, every cell except Quantity is locked, overriding
            ' all earlier passes.
            If isLotActive AndAlso m_revision.OperState = TOperationState.Edit Then
                dgLots.ReadOnly = True
                For Each row As DataGridViewRow In dgView.Rows
                    For Each col As DataGridViewColumn In dgView.Columns
                        If col.DataPropertyName <> "Quantity" Then
                            row.Cells(col.Name).ReadOnly = True
                        End If

                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Turns each selected good into a line written at or after the current grid row. In lot
        ''' mode a good not yet in the operation is split into one line per lot via SplitByLots; the
        ''' target row advances past the lines created.
        ''' </summary>
        Protected Overrides Sub AddSelectedGoods(ByVal goodsRows As ArrayList, Optional ByVal qtty As Double = 0.0)
            Dim operRow As New RevisionOperationData
            Dim currentRow As Integer = dgView.CurrentRow.Index
            Dim index As Integer
            Dim isSplitted As Boolean
            ' Read once, so every added line gets the same permanent note.
            Dim permanentNote As String = m_operation.GetPermanentNote()

            For Each row As Object In goodsRows
                Dim goodRow As TGood = CType(row, TGood)
                isSplitted = False
                index = 0
                ' Here isSplitted means the good already appears in OperationTable. Such a good is
                ' added as a single unsplit line with StoreQuantity 0 instead of being split
                ' again.
                Dim dv As New DataView(m_operation.OperationTable) With {.RowFilter = "GoodID = " & goodRow.ID}

                If dv.Count > 0 Then
                    isSplitted = True
                End If
                dv.Dispose()

                ' The same operRow instance is refilled for every good in the loop.
                operRow.IsSplitted = False
                operRow.GoodID = goodRow.ID
                operRow.Code = goodRow.Code
                operRow.Barcode1 = goodRow.BarCode1
                operRow.Catalog1 = goodRow.Catalog1
                operRow.Name = goodRow.Name
                operRow.Measure = goodRow.Measure1
                ' A qtty of 0 means none was given, so the configured default quantity is used.
                operRow.Quantity = If(qtty = 0.0, m_revision.Config.DefaultQtty, qtty)
                operRow.StoreQuantity = goodRow.Qtty
                operRow.PriceIn = goodRow.PriceIn
                operRow.PriceOut = goodRow.PriceOut
                operRow.VATValue = goodRow.VATValue
                operRow.Discount = 0.0
                operRow.Currency = Currency.DefaultCurrency.Currency
                operRow.CurrencyID = Currency.DefaultCurrency.ID
                operRow.ItemRatio = goodRow.Ratio
                operRow.GoodType = goodRow.Type
                operRow.Note = permanentNote

                ' Lot fields start from the default lot with empty serial number and location;
                ' SplitByLots may then produce per-lot lines.
                If isLotActive Then
                    'fill data for operrow
                    operRow.Lot = m_operation.GetDefaultLot()
                    operRow.SerialNo = String.Empty
                    operRow.Location = String.Empty

                    ' For a good new to the operation, its lots are loaded first, because
                    ' SplitByLots and the check below both read LotsInOperation.
                    If Not isSplitted Then
                        m_revision.FillGoodLots(operRow.GoodID, operRow.GoodType)

                        'if lotcolumn exists, rows will be equal
                        'records will come from table lotsinoperation
                        Dim splittedRow As DataRow
                        ' The current row is the split target only while its index is inside the
                        ' grid; otherwise Nothing is passed.
                        If currentRow <= dgView.Rows.Count - 1 Then
                            splittedRow = DirectCast(dgView.Rows(currentRow).DataBoundItem, DataRowView).Row
                        Else
                            splittedRow = Nothing
                        End If

                        ' List-change events are paused while SplitByLots edits the table, then
                        ' one ResetBindings refreshes the grid. The returned index shifts
                        ' currentRow for the next good.
                        BindingSourceOperations.RaiseListChangedEvents = False
                        index = m_revision.SplitByLots(operRow, splittedRow, currentRow, False)
                        BindingSourceOperations.RaiseListChangedEvents = True
                        BindingSourceOperations.ResetBindings(False)

                        ' No lots for the good means no stock, so a single unsplit line with
                        ' StoreQuantity 0 is written instead.
                        Dim lotsView As DataView = New DataView(m_operation.LotsInOperation) With {.RowFilter = "GoodID = " & operRow.GoodID}
                        If lotsView.Count = 0 Then 'good does not have remaining qtty in stock
                            operRow.IsSplitted = False
                            operRow.StoreQuantity = 0.0
                            If currentRow <= dgView.Rows.Count - 1 Then
                                BindingSourceOperations.RaiseListChangedEvents = False
                                m_revision.ModifyOperationRow(DirectCast(dgView.Rows(currentRow).DataBoundItem, DataRowView).Row, operRow)
                                BindingSourceOperations.RaiseListChangedEvents = True
                                BindingSourceOperations.ResetBindings(False)
                            Else
                                m_revision.AddOperationRow(operRow)
                            End If
                        End If
                        lotsView.Dispose()
                    Else
                        ' if good is already joined goodCount is saved
                        operRow.IsSplitted = False
                        operRow.StoreQuantity = 0.0
                        If currentRow <= (dgView.Rows.Count - 1) Then
                            BindingSourceOperations.RaiseListChangedEvents = False
                            m_revision.ModifyOperationRow(DirectCast(dgView.Rows(currentRow).DataBoundItem, DataRowView).Row, operRow)
                            BindingSourceOperations.RaiseListChangedEvents = True
                            BindingSourceOperations.ResetBindings(False)
                        Else
                            m_revision.AddOperationRow(operRow)
                        End If
                    End If
                ElseIf currentRow <= dgView.Rows.Count - 1 Then
                    ' Without lots, the current row is overwritten when it exists and a new row is
                    ' appended otherwise; binding events are paused as above.
                    BindingSourceOperations.RaiseListChangedEvents = False
                    m_operation.ModifyOperationRow(DirectCast(dgView.Rows(currentRow).DataBoundItem, DataRowView).Row, operRow)
                    BindingSourceOperations.RaiseListChangedEvents = True
                    BindingSourceOperations.ResetBindings(False)
                Else
                    m_operation.AddOperationRow(operRow)
                End If
                ' index is assigned only by SplitByLots. In the other branches it stays 0 for
                ' this good, so currentRow advances by one.
                currentRow += index + 1
            Next row

            ' Same rule as in RefreshQuantity: new-row entry is off when the grid ends with a
            ' blank GoodID 0 row.
            dgView.AllowNewRow = If(dgView.RowCount > 0 AndAlso
                                    CInt(DirectCast(dgView.Rows(dgView.RowCount - 1).DataBoundItem, DataRowView)("GoodID")) = 0, 0, 1)
            RestoreInvalidRow()

            If dgView.AllowNewRow = False Then
                DisableInvalidRow()
            End If

            ' Puts the cursor on Quantity and relocks the computed columns that RestoreInvalidRow
            ' leaves untouched on unsplit rows.
            FocusOnCell("Quantity")
            If dgView.Columns.Contains("RowNumber") Then dgView.Columns("RowNumber").ReadOnly = True
            If dgView.Columns.Contains("DisplaySum") Then dgView.Columns("DisplaySum").ReadOnly = True
            If dgView.Columns.Contains("StoreQuantity") Then dgView.Columns("StoreQuantity").ReadOnly = True
            ' Runs once after all goods are added, so duplicates created by this call are all seen
            ' together.
            m_revision.CheckForDuplicatedGoods()
            btnNote.Enabled = BtnNoteEnabled()
        End Sub

        ''' <summary>
        ''' Adds one good read from a barcode at the current row, with the same lot handling as
        ''' AddSelectedGoods but without advancing a row index.
        ''' </summary>
        Protected Overrides Sub AddGoodsFromBarcode(ByVal itemDetails As BarcodeItemDetails, ByVal qtty As Double?)
            Dim operRow As New RevisionOperationData

            ' An explicit qtty overrides the quantity carried by the barcode.
            Dim defaultQtty As Double = If(qtty.HasValue, qtty.Value, itemDetails.qtty)
            m_goods.Find(itemDetails.goodID)

            Dim itemPrice As Double
            ' A price barcode supplies the sale price and forces quantity to 1, even when qtty was
            ' given; for example qtty 4 still yields 1.
            If itemDetails.IsPriceBarcode Then
                itemPrice = itemDetails.priceOut1
                defaultQtty = 1
            Else
                itemPrice = m_goods.Good.PriceOut
            End If

            Dim isSplitted As Boolean = False
            ' As in AddSelectedGoods, a good already in the operation is not split into lots
            ' again.
            Dim dv As New DataView(m_operation.OperationTable) With {.RowFilter = "GoodID = " & itemDetails.goodID}
            If dv.Count > 0 Then
                isSplitted = True
            End If
            dv.Dispose()
            operRow.IsSplitted = False
            operRow.GoodID = itemDetails.goodID
            operRow.Code = itemDetails.code
            operRow.Barcode1 = itemDetails.primaryBarcode
            operRow.Catalog1 = itemDetails.primaryCatalog
            operRow.Name = itemDetails.goodName
            operRow.Measure = itemDetails.measure
            operRow.Quantity = If(defaultQtty = 0.0, m_revision.Config.DefaultQtty, defaultQtty)
            operRow.StoreQuantity = m_goods.Good.Qtty
            operRow.PriceIn = itemDetails.priceIn
            operRow.PriceOut = itemPrice
            operRow.VATValue = itemDetails.vatValue
            ' The discount comes from the currently selected partner; AddSelectedGoods uses 0
            ' instead.
            operRow.Discount = m_partners.Partner.Discount
            operRow.CurrencyID = Currency.DefaultCurrency.ID
            operRow.CurrencyRate = Currency.DefaultCurrency.ExchangeRate
            operRow.Currency = Currency.DefaultCurrency.Currency
            operRow.IsRecipe = m_goods.Good.IsRecipe
            operRow.FixedPrice = m_goods.Good.PriceOut2
            operRow.ItemRatio = itemDetails.ratio
            operRow.Note = m_operation.GetPermanentNote()
            ' Recipe goods are flagged as fixed price; FixedPrice takes the good's second sale
            ' price.
            operRow.IsFixedPrice = m_goods.Good.Type = GoodType.Recipe
            operRow.GoodType = m_goods.Good.Type

            ' Lot handling matches AddSelectedGoods, except that the split target is always the
            ' current grid row.
            If isLotActive Then
                operRow.Lot = m_operation.GetDefaultLot()
                operRow.SerialNo = String.Empty
                operRow.Location = String.Empty
                If Not isSplitted Then
                    m_revision.FillGoodLots(operRow.GoodID, operRow.GoodType)

                    ' Events are paused during the split and restored with one ResetBindings; the
                    ' returned index is not used here.
                    BindingSourceOperations.RaiseListChangedEvents = False
                    m_revision.SplitByLots(operRow, DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                    BindingSourceOperations.RaiseListChangedEvents = True
                    BindingSourceOperations.ResetBindings(False)

                    ' A good with no lots left after FillGoodLots is written as one unsplit line
                    ' with StoreQuantity 0.
                    Dim lotsView As DataView = New DataView(m_operation.LotsInOperation) With {.RowFilter = "GoodID = " & operRow.GoodID}
                    If lotsView.Count = 0 Then 'good does not have remaining qtty in stock
                        operRow.IsSplitted = False
                        operRow.StoreQuantity = 0.0
                        If dgView.CurrentRow.Index <= (dgView.Rows.Count - 1) Then
                            BindingSourceOperations.RaiseListChangedEvents = False
                            m_revision.ModifyOperationRow(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row, operRow)
                            BindingSourceOperations.RaiseListChangedEvents = True
                            BindingSourceOperations.ResetBindings(False)
                        Else
                            m_revision.AddOperationRow(operRow)
                        End If
                    End If
                    lotsView.Dispose()
                Else
                    ' if good is already joined goodCount is saved
                    operRow.IsSplitted = False
                    operRow.StoreQuantity = 0.0
                    If dgView.CurrentRow.Index <= (dgView.Rows.Count - 1) Then
                        BindingSourceOperations.RaiseListChangedEvents = False
                        m_revision.ModifyOperationRow(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row, operRow)
                        BindingSourceOperations.RaiseListChangedEvents = True
                        BindingSourceOperations.ResetBindings(False)
                    Else
                        m_revision.AddOperationRow(operRow)
                    End If
                End If
            Else
                If dgView.CurrentRow.Index <= (dgView.Rows.Count - 1) Then
                    BindingSourceOperations.RaiseListChangedEvents = False
                    m_operation.ModifyOperationRow(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row, operRow)
                    BindingSourceOperations.RaiseListChangedEvents = True
                    BindingSourceOperations.ResetBindings(False)
                Else
                    m_operation.AddOperationRow(operRow)
                End If
            End If
            ' Reapplies read-only rules after the grid changed, then relocks the computed columns.
            RestoreInvalidRow()
            FocusOnCell("Quantity")

            If dgView.Columns.Contains("RowNumber") Then dgView.Columns("RowNumber").ReadOnly = True
            If dgView.Columns.Contains("DisplaySum") Then dgView.Columns("DisplaySum").ReadOnly = True
            If dgView.Columns.Contains("StoreQuantity") Then dgView.Columns("StoreQuantity").ReadOnly = True
            btnNote.Enabled = BtnNoteEnabled()
        End Sub

        ''' <summary>
        ''' Extends base filling. Under a read-only operator lock it loads the fixed object's data
        ''' and price group, then its goods, and focuses the grid.
        ''' </summary>
        Protected Overrides Sub FillOperationFields()
            MyBase.FillOperationFields()
            If operatorLock = OperatorLockMode.OperatorLockReadOnly Then
                LoadLockedObjectData(m_revision.ObjectID)
                SetDisplayPriceOut()
                ' Goods are loaded here with 0L and showAll False, not with m_SelectedDate as
                ' LoadGoods does.
                m_goods.Load(m_operation.ObjectID, 0L, False)
                FocusOnDataGridView()
            End If
        End Sub

        ''' <summary>Sets DisplayPriceOut for goods.</summary>
        Protected Overrides Sub SetDisplayPriceOut()
            ' Drafts skip this; otherwise the object is looked up by search or from locked data,
            ' and its price group feeds both goods display and the operation.
            If Not m_operation.OperState = TOperationState.Draft Then
                If operatorLock <> OperatorLockMode.OperatorLockReadOnly Then
                    m_objects.Find(m_operation.ObjectID)
                Else
                    LoadLockedObjectData(m_operation.ObjectID)
                End If
                m_goods.DisplayPriceOut = m_objects.Object.PriceGroup
                m_operation.PriceGroupToUpdate = m_objects.Object.PriceGroup
            End If
        End Sub

        Protected Overrides Sub ChangeOperationFieldsState()
            'in completed revision allow only quantity change
            If m_operation.OperState = TOperationState.Edit Then
                ' Only columns that exist are locked; missing ones are skipped.
                If dgView.Columns.Contains("Measure") Then dgView.Columns("Measure").ReadOnly = True
                If dgView.Columns.Contains("Currency") Then dgView.Columns("Currency").ReadOnly = True
                If dgView.Columns.Contains("Name") Then dgView.Columns("Name").ReadOnly = True
            End If
        End Sub

        ''' <summary>
        ''' Reloads the object's goods for the selected date and, outside Edit without lots, copies
        ''' stock quantities into existing lines and recomputes totals.
        ''' </summary>
        Protected Overrides Sub LoadGoods(Optional showAll As Boolean = False)
            ' Does nothing before Load finishes or while no object is chosen (ObjectID 0).
            If m_IsLoaded AndAlso m_operation.ObjectID <> 0 Then
                m_goods.ObjectName = tbObject.Text
                m_goods.Load(m_operation.ObjectID, m_SelectedDate, showAll)

                ' In lot mode stock comes from RefreshQuantity instead, which ProcessDateChanged
                ' calls right after this.
                If m_operation.OperState <> TOperationState.Edit Then
                    'update records from current rev
                    If Not isLotActive AndAlso m_operation.OperationTable.Rows.Count > 0 Then
                        Dim findRows As DataRow()
                        For Each row As DataRow In m_operation.OperationTable.Rows
                            ' Each line's good is looked up by ID in the first nomenclature table;
                            ' lines without a match keep their StoreQuantity.
                            findRows = m_goods.NomenclatureDataSet.Tables(0).Select("ID = " & CInt(row("GoodID")))
                            If findRows.Length > 0 Then
                                ' Non-inventoriable goods always show 0 in stock; others copy
                                ' Quantity, but only when both tables have the needed columns.
                                If IsNonInventoriableItem(row("GoodType")) Then
                                    row("StoreQuantity") = 0
                                ElseIf m_operation.OperationTable.Columns.Contains("StoreQuantity") AndAlso
                                       m_goods.NomenclatureDataSet.Tables(0).Columns.Contains("Quantity") Then
                                    row("StoreQuantity") = findRows(0)("Quantity")
                                End If
                            End If
                        Next
                        ' Operation totals are recalculated before the form's totals, which
                        ' display them.
                        m_operation.CalculateTotal()
                        CalculateTotals()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Outside Edit the base header is used; in the Edit state the Quantity column is labelled
        ''' as a difference.
        ''' </summary>
        Protected Overrides Function GetQuantityHeaderText() As String
            If m_operation.OperState <> TOperationState.Edit Then
                Return MyBase.GetQuantityHeaderText()
            End If
            Return Dictionary.GetResource("strRPTDifference")
        End Function

        ''' <summary>
        ''' Resets the form for a new operation; which text fields are cleared depends on the
        ''' operator lock.
        ''' </summary>
        Protected Overrides Sub ClearControls()
            ' With the lock off both fields clear, with it set only the object clears, and with
            ' read-only lock neither field is cleared.
            Select Case operatorLock
                Case OperatorLockMode.OperatorLockOff
                    tbObject.Clear()
                    tbOperator.Clear()
                Case OperatorLockMode.OperatorLockSet
                    tbObject.Clear()
                Case OperatorLockMode.OperatorLockReadOnly
            End Select

            ' Clears the note, blocks closing and marks goods as not loaded, so later steps load
            ' them again.
            CleanNoteForm()
            ClosingFlag = False
            goodsLoaded = False

            lblTotalValue.Visible = False
            lblTotalVAT.Visible = False
            lblTotalSum.Visible = False
            tbObject.Focus()
            RefreshSummaryLabels()
        End Sub

        ''' <summary>
        ''' After base processing, a non-Edit save in lot mode closes the form; ClosingFlag is reset
        ''' first.
        ''' </summary>
        Protected Overrides Sub ProcessOperationAfterSaveOperation()
            MyBase.ProcessOperationAfterSaveOperation()
            If m_operation IsNot Nothing AndAlso _
               m_operation.OperState <> TOperationState.Edit And isLotActive Then
                ClosingFlag = False
                Close()
            End If
        End Sub

        ''' <summary>
        ''' Overridden with an empty body, so nothing runs for this form when this step is invoked.
        ''' </summary>
        Protected Overrides Sub ChangeDateForSavedOperation()
        End Sub
#End Region

    End Class

End Namespace
