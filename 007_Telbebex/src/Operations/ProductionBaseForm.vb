' Runs a production operation form. The form adds a second grid of raw materials, bound to the
' production's RawMaterialsData, above the inherited goods grid, and sizes the goods grid to fit
' below it. Editing is unlocked only after the object and operator fields validate. In read-only
' operator mode the goods are loaded at once. Whether the note button is enabled is worked out
' from both the operation table and the raw-materials table, and it is rechecked on note edits and
' row deletions. Lot names come from the production's next expected account number.
Option Strict On

Imports Telbebex.Disassembly.Goods
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls
Imports Telbebex.Common
Imports Telbebex.Disassembly

Namespace Operations
Public Partial Class ProductionBaseForm
    Inherits OperationsForm
    ''' <summary>
    ''' The production
    ''' </summary>
    Private m_production As ProductionBase

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ProductionBaseForm"/> class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ProductionBaseForm"/> class.
    ''' </summary>
    ''' <param name="op">The operation.</param>
    Public Sub New(ByVal op As ProductionBase)

        MyBase.New(op)
        InitializeComponent()

        ' Keeps the operation typed as ProductionBase so that Config.Lot, RawMaterialsData and
        ' GetSupposedNextAcct can be reached without casts. Only this constructor assigns it;
        ' after the parameterless constructor it stays Nothing.
        m_production = op

    End Sub

    ''' <summary>
    ''' Validates the formed operation.
    ''' </summary>
    ''' <param name="validateOnly">if set to <c>true</c> the method will only validate but not change the state of the form's control if it's contents is valid; 
    ''' otherwise if form contains valid data the data grid view and buttons will become enabled.</param>
    ''' <returns><c>true</c> if form's data is valid; otherwise <c>false</c></returns>
    Protected Overrides Function ValidateOperationFields(Optional validateOnly As Boolean = False) As Boolean
        ' The object is checked first, except in read-only lock mode. A text that the object
        ' nomenclature reports as NotUnique locks the grid, sends focus back to tbObject and
        ' clears ClosingFlag.
        If Me.operatorLock <> CommonModule.OperatorLockMode.OperatorLockReadOnly _
            AndAlso m_objects.Search(tbObject.Text.Trim()) = INomenclature.SearchResultsType.NotUnique Then
            dgView.ReadOnly = True
            tbObject.Focus()
            ClosingFlag = False
            Return False
        ElseIf Me.operatorLock = CommonModule.OperatorLockMode.OperatorLockOff _
            AndAlso Me.m_users.Find(tbOperator.Text.Trim(), False) = INomenclature.SearchResultsType.NotUnique _
            AndAlso (Not IsNumeric(tbOperator.Text.Trim()) OrElse Me.m_users.Search(tbOperator.Text.Trim()) = INomenclature.SearchResultsType.NotUnique) Then
            ' Reached only when the operator lock is off and Find reports the operator text
            ' NotUnique. A numeric text still passes if Search resolves it.
            dgView.ReadOnly = True
            tbOperator.Focus()
            ClosingFlag = False
            Return False
        Else
            ' With validateOnly the result is computed without unlocking the grid or moving focus.
            ' The lot button below is still enabled whenever the configuration uses lots.
            If Not validateOnly Then
                dgView.ReadOnly = False
                Me.ChangeOperationFieldsState()
                FocusOnDataGridView()
                ClosingFlag = True
            End If

            If m_production.Config.Lot Then
                btnGenerateLot.Enabled = True
            End If

            Return True
        End If
    End Function
    Protected Overrides Sub FillOperationFields()
        MyBase.FillOperationFields()
        ' In read-only mode the operation's fields cannot change, so goods are loaded and focus is
        ' given to the grid without waiting for validation.
        If Me.operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Then
            SetDisplayPriceOut()
            Me.LoadGoods()
            If m_production.Config.Lot Then
                btnGenerateLot.Enabled = True
            End If
            FocusOnDataGridView()
        End If
    End Sub

    ''' <summary>
    ''' Loads all goods in the grid view.
    ''' </summary>
    ''' <param name="showAll">Whether to show all goods.</param>
    Protected Overrides Sub LoadGoods(Optional ByVal showAll As Boolean = False)
        ' showAll is not used here. The rows come from the recipe of the chosen object, identified
        ' by m_operation.ObjectID.
        m_goods.LoadRecipe(m_operation.ObjectID)
        ' A constraint problem met while loading is treated as stock data that must be rebuilt.
        ' The user is warned and the form is closed.
        If m_goods.HasConstraintExOnLoad Then
            MIMessageBox.Show(m_Operation.GetResourceString("strPlsRebuildItemsInStock"), m_Operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK)
            Me.Close()
        End If
        goodsLoaded = True
    End Sub
    Protected Overrides Sub ClearControls()
        ' How much is cleared depends on the lock mode. Off clears both object and operator, Set
        ' keeps the operator, and ReadOnly keeps both.
        Select Case Me.operatorLock
            Case CommonModule.OperatorLockMode.OperatorLockOff
                tbObject.Clear()
                tbOperator.Clear()
            Case CommonModule.OperatorLockMode.OperatorLockSet
                tbObject.Clear()
            Case CommonModule.OperatorLockMode.OperatorLockReadOnly
                ' No Actions needed.
        End Select
        CleanNoteForm()
        ClosingFlag = False
        ' Resets the flags and hides the totals so the form acts as it did before any goods were
        ' loaded.
        goodsLoaded = False
        lblTotalValue.Visible = False
        lblTotalVAT.Visible = False
        lblTotalSum.Visible = False
        tbObject.Focus()
        RefreshSummaryLabels()
    End Sub

    Protected Overrides Sub SetProductionColumnNote(isChecked As Boolean)
        ' Relies on the column created with Name "Note" in InitRawMaterialsDataGridView.
        dgViewRaw.Columns("Note").Visible = isChecked
    End Sub

    ''' <summary>
    ''' The button is always enabled for Czech. Otherwise it is enabled when any real row (GoodID
    ''' &lt;&gt; 0) in either table has an empty note, or when every real row in both tables carries
    ''' the same note as the first real row. For example, with operation notes "A","A" and raw notes
    ''' "A", res is "A" and no row differs, so the result is True. If one raw row instead has "B",
    ''' the result is False.
    ''' </summary>
    Protected Overrides Function BtnNoteEnabled() As Boolean
        If m_operation.Config.Country = CommonModule.TCountry.Czech Then
            Return True
        ElseIf dgViewRaw.DataSource Is Nothing Then
            Return False
        Else
            Dim res = String.Empty
            ' The raw grid's DataSource is expected to be a DataView, since it is bound to
            ' RawMaterialsData.
            Dim dt As DataTable = CType(dgViewRaw.DataSource, DataView).Table
            ' The reference note is taken from the first operation row when it is a real good, and
            ' from the first raw row otherwise.
            If m_operation.OperationTable.Rows.Count > 0 AndAlso m_operation.OperationTable.Rows(0)("GoodID").ToString() <> "0" Then
                res = m_operation.OperationTable.Rows(0)("Note").ToString().Trim()
            ElseIf dt.Rows.Count > 0 AndAlso dt.Rows(0)("GoodID").ToString() <> "0" Then
                res = dt.Rows(0)("Note").ToString().Trim()
            End If
            ' Single quotes are doubled so that a note containing an apostrophe still gives a
            ' valid DataTable.Select expression.
            Return m_operation.OperationTable.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0").Length > 0 _
            OrElse dt.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0").Length > 0 _
            OrElse (Not IsNullOrWhiteSpace(res) AndAlso m_Operation.OperationTable.Select("TRIM(Note) <> '" + res.Replace("'", "''") + "' AND GoodID <> 0").Length = 0 _
                    AndAlso dt.Select("TRIM(Note) <> '" + res.Replace("'", "''") + "' AND GoodID <> 0").Length = 0)
        End If
    End Function
#Region "Event Handlers"

    Private Sub ProductionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The goods grid takes the form width less 40 DPI-scaled pixels. Its height is what
        ' remains after the raw grid and 246 scaled pixels, and it sits 5 pixels below the raw
        ' grid.
        Dim newSize As New Size(Me.Width - CInt(40 * CommonModule.DpiXRatio), Me.Height - dgViewRaw.Height - CInt(246 * CommonModule.DpiYRatio))
        Dim newLocation = dgView.Location
        newLocation = New Point(newLocation.X, dgViewRaw.Bottom + 5)
        SetDatagridViewSizeAndPosition(newSize, newLocation)

        ' Raw-grid columns are built only when an operation exists, so this does not happen with
        ' the parameterless constructor.
        If m_operation IsNot Nothing Then
            InitRawMaterialsDataGridView()
            If m_Operation.Config.Lot Then
                btnGenerateLot.Enabled = True
            End If
        End If
        dgViewRaw.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        For Each col As DataGridViewColumn In dgViewRaw.Columns
            ' Fill weights follow each header's preferred width, which replaces the weights set
            ' when the columns were created.
            col.FillWeight = CSng(col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.ColumnHeader, True))
            col.MinimumWidth = col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.DisplayedCells, True)
            col.MinimumWidth = 5
        Next col
    End Sub

    Private Sub dgViewRaw_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgViewRaw.CellFormatting
        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 AndAlso paintInvalidData Then
            ' When paintInvalidData is on, each cell of a bound row whose IsEnoughQtty is False is
            ' drawn in red.
            If Not CBool(CType(dgViewRaw.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("IsEnoughQtty")) Then
                e.CellStyle.ForeColor = Color.Red
            End If
        End If
    End Sub

    Private Sub btnGenerateLot_Click(sender As Object, e As EventArgs) Handles btnGenerateLot.Click
        GenerateProductionLot()
    End Sub

    Private Sub dgViewRaw_UserDeletedRow(sender As Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgViewRaw.UserDeletedRow
        btnNote.Enabled = BtnNoteEnabled()
    End Sub

    Private Sub dgViewRaw_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgViewRaw.EditingControlShowing
        If dgViewRaw.Columns.Contains("Note") AndAlso dgViewRaw.Columns("Note").Index = dgViewRaw.CurrentCell.ColumnIndex Then
            ' The handler is removed before it is added because the editing control can be reused.
            ' Otherwise repeated EditingControlShowing events would attach the handler more than
            ' once.
            RemoveHandler CType(e.Control, TextBox).TextChanged, AddressOf dgViewRaw_EditingControlTextChanged
            AddHandler CType(e.Control, TextBox).TextChanged, AddressOf dgViewRaw_EditingControlTextChanged
        End If
    End Sub

    Private Sub dgViewRaw_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgViewRaw.CellLeave
        If dgViewRaw.Columns.Contains("Note") AndAlso dgViewRaw.Columns("Note").Index = dgViewRaw.CurrentCell.ColumnIndex _
        AndAlso Not dgViewRaw.EditingControl Is Nothing Then
            ' The handler is detached when the user leaves the Note cell, so typing in other
            ' columns does not recheck the note button.
            RemoveHandler dgViewRaw.EditingControl.TextChanged, AddressOf dgViewRaw_EditingControlTextChanged
        End If
    End Sub

    Private Sub dgViewRaw_EditingControlTextChanged(sender As Object, e As System.EventArgs)
        Try
            If m_operation.Config.Country = CommonModule.TCountry.Czech Then
                btnNote.Enabled = True
            Else
                Dim tb = CType(sender, TextBox)

                ' An empty typed note leaves this row without a note, so the button is enabled.
                If IsNullOrWhiteSpace(tb.Text) Then
                    btnNote.Enabled = True
                Else

                    ' Uses the same rule as BtnNoteEnabled, but the typed text stands in for the
                    ' shared note. The edited raw row is left out by RowNumber because its stored
                    ' note is not yet updated. For example, with raw rows 1 "A" and 2 being typed
                    ' as "B", and all operation notes "A", row 1 differs from "B", so the button
                    ' is disabled.
                    btnNote.Enabled = m_production.RawMaterialsData.Table.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0 AND RowNumber <> " + CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView).Item("RowNumber").ToString()).Length > 0 _
                    OrElse m_operation.OperationTable.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0").Length > 0 _
                    OrElse ((m_production.RawMaterialsData.Table.Select("TRIM(Note) <> '" + tb.Text.Trim().Replace("'", "''") + "' AND GoodID <> 0 AND RowNumber <> " + CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView).Item("RowNumber").ToString()).Length = 0 _
                    AndAlso m_operation.OperationTable.Select("TRIM(Note) <> '" + tb.Text.Trim().Replace("'", "''") + "' AND GoodID <> 0").Length = 0))
                End If
                tb = Nothing
            End If
        Catch ex As NullReferenceException
            ' Only null references are caught, for example when there is no current row. They are
            ' reported and the button keeps its previous state.
            ErrorReport.ShowError(ex, "ProductionBaseForm.dgViewRaw_EditingControlTextChanged", "")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the raw-grid check for the goods grid. Here the current goods row is left out of
    ''' OperationTable, and the whole raw table is compared.
    ''' </summary>
    Protected Overrides Sub dgView_EditingControlTextChanged(sender As Object, e As System.EventArgs)
        Try
            If m_operation.Config.Country = CommonModule.TCountry.Czech Then
                btnNote.Enabled = True
            Else
                Dim tb = CType(sender, TextBox)

                If IsNullOrWhiteSpace(tb.Text) Then
                    btnNote.Enabled = True
                Else
                    Dim dt As DataTable = CType(dgViewRaw.DataSource, DataView).Table
                    btnNote.Enabled = m_operation.OperationTable.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0 AND RowNumber <> " + CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("RowNumber").ToString()).Length > 0 _
                    OrElse dt.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0").Length > 0 _
                    OrElse ((m_operation.OperationTable.Select("TRIM(Note) <> '" + tb.Text.Trim().Replace("'", "''") + "' AND GoodID <> 0 AND RowNumber <> " + CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("RowNumber").ToString()).Length = 0 _
                    AndAlso dt.Select("TRIM(Note) <> '" + tb.Text.Trim().Replace("'", "''") + "' AND GoodID <> 0").Length = 0))
                End If
                tb = Nothing
            End If
        Catch ex As NullReferenceException
            ErrorReport.ShowError(ex, "OperationsForm.dgView_EditingControlTextChanged", "")
        End Try
    End Sub
#End Region

#Region "Private methods and functions"

    Private Sub GenerateProductionLot()
        ' Every operation row gets the same ten-digit, zero-padded name; for example, 42 becomes
        ' "Lot0000000042". Raw-material rows are not changed.
        Dim lotNr As Integer = m_Production.GetSupposedNextAcct()

        For Each m_row As DataRow In m_Operation.OperationTable.Rows
            m_row.Item("LotName") = "Lot" + Format(lotNr, "0000000000")
        Next
    End Sub

    ''' <summary>
    ''' All columns are read-only except Note. The lot columns appear only when the configuration
    ''' uses lots. Note is visible when bit 64 of AdditionalColumns is set.
    ''' </summary>
    Private Sub InitRawMaterialsDataGridView()
        Dim col As DataGridViewColumn

        col = New MIDataGridViewTextBoxColumn
        col.DataPropertyName = "MaterialName"
        col.HeaderText = m_Operation.GetResourceString("strRawMaterial")
        col.FillWeight = 50
        col.ReadOnly = True
        dgViewRaw.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn
        col.DataPropertyName = "Quantity"
        col.HeaderText = m_Operation.GetResourceString("strSortQtty")
        col.DefaultCellStyle.Format = qttyStringFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.FillWeight = 15
        col.ReadOnly = True
        dgViewRaw.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn
        col.DataPropertyName = "UnitPrice"
        col.HeaderText = m_Operation.GetResourceString("strPrice")
        col.DefaultCellStyle.Format = priceStringFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.FillWeight = 20
        col.ReadOnly = True
        dgViewRaw.Columns.Add(col)

        If m_Operation.Config.Lot Then
            col = New MIDataGridViewTextBoxColumn
            col.DataPropertyName = "LotName"
            col.HeaderText = m_Operation.GetResourceString("strLot")
            col.FillWeight = 30
            col.ReadOnly = True
            dgViewRaw.Columns.Add(col)

            col = New MIDataGridViewTextBoxColumn
            col.DataPropertyName = "LotEndDate"
            col.HeaderText = m_Operation.GetResourceString("strHeaderEndDate")
            col.FillWeight = 30
            col.ReadOnly = True
            dgViewRaw.Columns.Add(col)

        End If

        col = New MIDataGridViewTextBoxColumn
        col.DataPropertyName = "Amount"
        col.HeaderText = m_Operation.GetResourceString("strRPTValue")
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.DefaultCellStyle.Format = GetSumFormatByCountry(m_Operation.Config.Country)
        col.FillWeight = 20
        col.ReadOnly = True
        dgViewRaw.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn
        col.DataPropertyName = "Note"
        col.Name = "Note"
        col.HeaderText = m_Operation.GetResourceString("lblNote.Text")
        col.FillWeight = 50
        col.Visible = ((CInt(m_operation.Config.AdditionalColumns) And 64) <> 0)
        dgViewRaw.Columns.Add(col)
        ' Automatic column generation is turned off before binding, so only the columns defined
        ' above are shown.
        dgViewRaw.AutoGenerateColumns = False
        dgViewRaw.DataSource = m_Production.RawMaterialsData
    End Sub

#End Region

End Class
End Namespace
