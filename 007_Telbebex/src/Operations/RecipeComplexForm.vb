' Edits a complex recipe: a named set of raw materials used up and products made, stored as
' operations rows of two types that share the recipe name in Note and one Acct number. The name is
' typed or picked with F4 and checked against the database when focus moves into a grid; a known
' recipe is then loaded into two DataTables bound to the raw-material and production grids. Key
' handlers on the grids' Name cells turn typed codes, barcodes or picker choices into goods rows,
' and the Measure combo handlers keep each row's Ratio in step with the chosen unit. Saving checks
' both tables, then in one transaction either replaces the recipe's old rows under its existing
' Acct or writes them under a number reserved in nextacct. A recipe whose raw or production
' quantities sum to zero is deleted instead of saved.
Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data

Namespace Operations
''' <summary>
''' Both grids share one column layout and one table schema, so most handlers serve either grid and
''' reach the right table through the sender's DataSource.
''' </summary>
Public Class RecipeComplexForm

    ''' <summary>
    ''' Name of the recipe picked or found in the database, or empty when the typed name matched no
    ''' saved recipe; SaveRecipe uses it to choose between replacing rows and reserving a new
    ''' number, and as the Note key when deleting.
    ''' </summary>
    Private recipeName As String
    ''' <summary>
    ''' Acct of the rows read by LoadRecipe, with the last row read winning; reused as the number of
    ''' the rewritten rows on save and zeroed after a successful Apply.
    ''' </summary>
    Private recipeAcct As Integer
    ''' <summary>
    ''' Every query and transaction in this form runs on this connection.
    ''' </summary>
    Private dbApplication As Database
    ''' <summary>
    ''' Only passed on to the goods lookup; no SQL here uses it.
    ''' </summary>
    Private dbReplication As Database
    ''' <summary>
    ''' Bound to dgProductionView; it gets its schema by cloning rawMaterialsTable, so both tables
    ''' have the same columns.
    ''' </summary>
    Private productionTable As DataTable
    ''' <summary>
    ''' Bound to dgRawView; rows with ID 0 are placeholders that SaveRecipe skips.
    ''' </summary>
    Private rawMaterialsTable As DataTable
    ''' <summary>
    ''' Shared goods lookup; Find and FindByBarcode set its Good property, which the handlers read
    ''' right after each successful search.
    ''' </summary>
    Private recipeGoods As Nomenclatures.Goods
    Private config As Setup.Configuration

    ''' <summary>
    ''' Save and Apply start disabled; tbRecipe_TextChanged enables them once a non-blank name is
    ''' typed.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration)
        InitializeComponent()

        dbApplication = dbApp
        dbReplication = dbRepl
        config = currentConfig
        recipeGoods = New Nomenclatures.Goods(dbApp, dbRepl, currentConfig)

        btnSave.Enabled = False
        btnApply.Enabled = False
    End Sub

    ''' <summary>
    ''' F4 opens the recipe chooser; a confirmed choice fills the box and recipeName and moves focus
    ''' to the first Name cell of the raw grid.
    ''' </summary>
    Private Sub tbRecipe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbRecipe.KeyDown
        If e.KeyCode = Keys.F4 Then
            CommonModule.Busy(True)
            Dim s As New RecipeChooseForm(dbApplication)
            s.ShowDialog()
            If s.DialogResult = Windows.Forms.DialogResult.OK Then
                tbRecipe.Text = s.RecipeName
                recipeName = tbRecipe.Text
                FocusDataGridView(Me.dgRawView)
            End If
            ' The chooser is disposed explicitly because a form shown with ShowDialog is not
            ' disposed when it closes.
            s.Dispose()
        End If
        ' Enter with a blank name leaves focus in the box.
        If e.KeyCode = Keys.Enter And tbRecipe.Text.Trim <> String.Empty Then
            FocusDataGridView(Me.dgRawView)
        End If
    End Sub

    ''' <summary>
    ''' A double-click runs the same chooser path as F4.
    ''' </summary>
    Private Sub tbRecipe_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRecipe.DoubleClick
        tbRecipe_KeyDown(Me, New KeyEventArgs(Keys.F4))
    End Sub

    ''' <summary>
    ''' The name is validated only when focus goes into one of the grids. A blank name makes both
    ''' grids read-only and ValidateName sends focus back to the box; any non-blank name, known or
    ''' new, leaves both grids editable.
    ''' </summary>
    Private Sub tbRecipe_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRecipe.Leave
        If TypeOf ActiveControl Is MIDataGridViewOperations Then
            dgRawView.ReadOnly = Not ValidateName()
            dgProductionView.ReadOnly = dgRawView.ReadOnly
        End If
    End Sub

    ''' <summary>
    ''' The buttons follow whether the trimmed name is non-blank, so clearing the box after a save
    ''' also disables them.
    ''' </summary>
    Private Sub tbRecipe_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRecipe.TextChanged
        If tbRecipe.Text.Trim <> String.Empty Then
            btnApply.Enabled = True
            btnSave.Enabled = True
        Else
            btnSave.Enabled = False
            btnApply.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' LocalizeControlsByLanguage places the buttons from Me.Width as it stands after Restore, and
    ''' InitTable must run before InitDataGridView, which binds the grids to the tables it creates.
    ''' </summary>
    Private Sub RecipeComplexForm_Load(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles MyBase.Load
        CommonModule.SetHelpKeyword(Me, Resources.Dictionary.GetResource("strHelpComplexRecipes"))
        Common.Serialization.Restore("RecipeComplexForm.Dat", Me)
        LocalizeControlsByLanguage()
        InitTable()
        InitDataGridView()

        ' Pending window messages are processed so the form can draw before the goods load, which
        ' runs on the UI thread.
        Application.DoEvents()
        recipeGoods.Load()
    End Sub

    ''' <summary>
    ''' Saves form state under the same file name that Load restores from.
    ''' </summary>
    Private Sub RecipeComplexForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Common.Serialization.Save("RecipeComplexForm.Dat", Me)
    End Sub

    ''' <summary>
    ''' F9 is a shortcut for Apply and only acts while Apply is enabled, that is, while a non-blank
    ''' name is typed.
    ''' </summary>
    Private Sub RecipeComplexForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F9 And btnApply.Enabled Then
            btnApply_Click(sender, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each time the current cell lands on Measure, its combo is rebound to the units of that row's
    ''' good; each time it lands on Name, the cell-level key handler is wired.
    ''' </summary>
    Private Sub dgViews_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles dgRawView.CurrentCellChanged, dgProductionView.CurrentCellChanged
        Dim targetDataGridView As MIDataGridViewOperations = DirectCast(sender, MIDataGridViewOperations)
        Dim altDataSource As DataTable = DirectCast(targetDataGridView.DataSource, DataTable)
        If targetDataGridView.CurrentCell Is Nothing Then
            Exit Sub
        End If
        If targetDataGridView.Columns("Measure").Index = targetDataGridView.CurrentCell.ColumnIndex Then
            ' The good ID is read through the grid's row index into the bound table; a placeholder
            ' row carries ID 0.
            Dim RowID As Integer = altDataSource.Rows(targetDataGridView.CurrentRow.Index).Item("ID")
            Dim targetCell As ComboBoxCell = DirectCast(targetDataGridView.CurrentCell, ComboBoxCell)
            targetCell.DataSource = MeasureDataSource(RowID)
            targetCell.DisplayMember = "Name"
            ' Removing before adding keeps exactly one subscription when the same cell becomes
            ' current again; removing a handler that is not attached does nothing.
            If sender Is dgRawView Then
                RemoveHandler targetCell.SelectedIndexChanged, AddressOf MeasureRawMaterialChanged
                AddHandler targetCell.SelectedIndexChanged, AddressOf MeasureRawMaterialChanged
            Else
                RemoveHandler targetCell.SelectedIndexChanged, AddressOf MeasureProductionChanged
                AddHandler targetCell.SelectedIndexChanged, AddressOf MeasureProductionChanged
            End If
        End If

        ' The same remove-then-add pairing keeps one OwnKeyDown subscription per Name cell.
        If targetDataGridView.Columns("Name").Index = targetDataGridView.CurrentCell.ColumnIndex Then
            Dim targetCell As TextBoxCell = DirectCast(targetDataGridView.CurrentCell, TextBoxCell)

            RemoveHandler TryCast(targetCell, TextBoxCell).OwnKeyDown, _
                          AddressOf DataGridViews_OwnKeyDown
            AddHandler TryCast(targetCell, TextBoxCell).OwnKeyDown, _
                       AddressOf DataGridViews_OwnKeyDown

        End If
    End Sub

    ''' <summary>
    ''' When a Quantity cell starts editing, the whole Quantity column is set to whole-number input
    ''' or not according to the current row's measure, so the flag changes whenever another row's
    ''' Quantity is edited.
    ''' </summary>
    Private Sub dgView_EditingControlShowing(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) _
            Handles dgRawView.EditingControlShowing, dgProductionView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            Dim targetDataGridView As MIDataGridViewOperations = DirectCast(sender, MIDataGridViewOperations)
            If targetDataGridView.Columns.Contains("Measure") AndAlso _
                    targetDataGridView.Columns.Contains("Quantity") Then
                If targetDataGridView.Columns("Quantity").Index = _
                        targetDataGridView.CurrentCell.ColumnIndex Then
                    DirectCast(targetDataGridView.Columns("Quantity"), _
                               MIDataGridViewTextBoxColumn).IsWholeNumber = _
                                HasWholeNumberMeasure(targetDataGridView.Rows( _
                                        targetDataGridView.CurrentCell.RowIndex).Cells( _
                                        "Measure").Value.ToString)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles keys both from a grid and from a Name cell's editing control; Enter resolves a typed
    ''' code or barcode into a good, F4 opens the goods picker, and Tab on the last cell jumps to
    ''' the next stop.
    ''' </summary>
    Private Sub DataGridViews_OwnKeyDown(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
            dgRawView.OwnKeyDown, dgProductionView.OwnKeyDown
        Dim targetDataGridView As MIDataGridViewOperations
        If TypeOf sender Is MIDataGridViewOperations Then
            targetDataGridView = DirectCast(sender, MIDataGridViewOperations)
        Else
            ' Otherwise sender is taken as the editing control; its Parent is the grid's editing
            ' panel and that panel's Parent is the grid.
            targetDataGridView = DirectCast(DirectCast(sender, Control).Parent.Parent, MIDataGridViewOperations)
        End If

        Dim currentGoodName As String
        ' A DBNull name is treated as empty so the comparison with the typed code below has a
        ' string to compare.
        If TypeOf DirectCast(targetDataGridView.CurrentRow.DataBoundItem, DataRowView)("Name") Is DBNull Then
            currentGoodName = ""
        Else
            currentGoodName = CStr(DirectCast(targetDataGridView.CurrentRow.DataBoundItem, DataRowView)("Name"))
        End If

        If targetDataGridView.CurrentCell.ColumnIndex = targetDataGridView.Columns("Name").Index Then
            ' Default quantity for a barcode scan without a usable quantity prefix.
            Dim qtty As Double = 1
            Dim itemCode As String = String.Empty
            Dim barcode As String = String.Empty

            Dim boolResult As Boolean

            ' While editing, the typed text is read from the editing control because the cell
            ' value has not been committed yet.
            If Not targetDataGridView.EditingControl Is Nothing Then
                itemCode = targetDataGridView.EditingControl.Text
                ' Characters held in the cell's Tag are replayed through BarCodeDetect one by one
                ' to rebuild barcode before the key itself is fed in; the Tag is cleared so they
                ' are not replayed on the next Enter.
                If e.KeyCode = Keys.Enter AndAlso _
                        Not targetDataGridView.CurrentCell.Tag Is Nothing Then
                    For i As Integer = 0 To targetDataGridView.CurrentCell.Tag.ToString.Length - 1
                        Dim strPos As Integer = Asc(targetDataGridView.CurrentCell.Tag.ToString.Chars(i))
                        boolResult = BarCodeDetect(strPos, barcode)
                    Next
                    targetDataGridView.CurrentCell.Tag = Nothing
                End If
            End If
            ' The key itself is passed to BarCodeDetect last, and its result decides between the
            ' barcode path and the plain code lookup.
            Dim keyCode1 As Integer = e.KeyCode
            boolResult = BarCodeDetect(keyCode1, barcode)

            Select Case e.KeyCode
                Case Keys.Enter
                    ' Text before the barcode is parsed as a quantity. For example, a 15-character
                    ' entry ending in a 13-character barcode parses its first two characters; a
                    ' result of 0 becomes 1, and a prefix of 250 is capped to 100.
                    If boolResult AndAlso _
                            itemCode.Length >= barcode.Length Then
                        MINumericParse(itemCode.Substring(0, itemCode.Length - barcode.Length), qtty)

                        If qtty = 0 Then qtty = 1

                        If qtty > 100 Then qtty = 100

                    End If
                    If boolResult Then
                        If recipeGoods.FindByBarcode(barcode) Then
                            ' A good with a non-zero WeightQtty takes that as its quantity instead
                            ' of the parsed prefix.
                            If recipeGoods.Good.WeightQtty <> 0 Then
                                AddSelectedGoods(targetDataGridView, _
                                            recipeGoods.Good, _
                                            recipeGoods.Good.WeightQtty)
                            Else
                                AddSelectedGoods(targetDataGridView, _
                                                recipeGoods.Good, _
                                                qtty)
                            End If
                        Else
                            ' A barcode that matches no good opens the goods picker; the chosen
                            ' goods are added with the optional quantity 0.
                            Dim goodsForm As New Nomenclatures.GoodsForm(recipeGoods, True, True)
                            If goodsForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                AddSelectedGoods(targetDataGridView, _
                                            goodsForm.SelectedNomenclatures)
                            End If
                        End If
                    Else
                        ' Plain code path: a found good whose name differs from the row's current
                        ' Name replaces it with quantity 0, while typing the row's own name again
                        ' leaves the row as it is and the key unhandled.
                        If recipeGoods.Find(itemCode, False) = Nomenclatures.INomenclature.SearchResultsType.ItemFound Then
                            If currentGoodName <> itemCode Then
                                AddSelectedGoods(targetDataGridView, _
                                           recipeGoods.Good, _
                                           0)
                            Else
                                Busy(False)
                                Exit Sub
                            End If
                        Else
                            Dim goodsForm As New Nomenclatures.GoodsForm(recipeGoods, True, True)
                            If goodsForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                AddSelectedGoods(targetDataGridView, _
                                            goodsForm.SelectedNomenclatures)
                            End If
                        End If
                    End If
                    Busy(False)
                    e.Handled = True
                ' Find is called only to prepare recipeGoods from the cell's text before the
                ' picker is built on it; its result is ignored.
                Case Keys.F4
                    Busy(True)

                    recipeGoods.Find(CStr(targetDataGridView.CurrentCell.Value), False)
                    Dim gview As New Nomenclatures.GoodsForm(recipeGoods, True, True)
                    If gview.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        AddSelectedGoods(targetDataGridView, gview.SelectedNomenclatures)
                    End If
                    Busy(False)
                    e.Handled = True
            End Select
        Else
            ' Tab on the last column of the last raw row moves to the production grid, and the
            ' same key on the production grid's last cell moves to Save, instead of staying in the
            ' grid.
            If sender Is dgRawView Then
                If dgRawView.CurrentCell.ColumnIndex = _
                        dgRawView.Columns.Count - 1 _
                        AndAlso dgRawView.CurrentCell.RowIndex = _
                        dgRawView.Rows.Count - 1 AndAlso e.KeyCode = Keys.Tab Then
                    FocusDataGridView(dgProductionView)
                    e.Handled = True
                End If
            Else
                If sender Is dgProductionView AndAlso _
                        dgProductionView.CurrentCell.ColumnIndex = _
                        dgProductionView.Columns.Count - 1 _
                        AndAlso dgProductionView.CurrentCell.RowIndex = _
                        dgProductionView.Rows.Count - 1 AndAlso e.KeyCode = Keys.Tab Then
                    btnSave.Focus()
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Treated as F4, which opens the picker only when the current cell is in the Name column; in
    ''' other columns nothing happens.
    ''' </summary>
    Private Sub dgView_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgRawView.CellMouseDoubleClick, dgProductionView.CellMouseDoubleClick
        DataGridViews_OwnKeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    ''' <summary>
    ''' Handling this event stops the grid from showing its default data-error dialog.
    ''' </summary>
    Private Sub dgProductionView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgRawView.DataError, dgProductionView.DataError
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Set after the first refused row of a multi-row delete so the remaining UserDeletingRow
    ''' events for the same key press are cancelled without repeating the warning; any key down
    ''' clears it.
    ''' </summary>
    Private cannotDeleteAllRowsFlag As Boolean

    Private Sub dgProduction_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgRawView.KeyDown, dgProductionView.KeyDown
        cannotDeleteAllRowsFlag = False
    End Sub

    ''' <summary>
    ''' Deleting every row at once is refused, so each table keeps at least one row for the grid and
    ''' for SaveRecipe's checks on the first row.
    ''' </summary>
    Private Sub dgProduction_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgRawView.UserDeletingRow, dgProductionView.UserDeletingRow
        If cannotDeleteAllRowsFlag Then
            e.Cancel = True
            Exit Sub
        End If
        Dim targetDataGridView As MIDataGridViewOperations = DirectCast(sender, _
                                                                        MIDataGridViewOperations)
        If targetDataGridView.Rows.Count = targetDataGridView.SelectedRows.Count Then
            MIMessageBox.Show(Resources.Dictionary.GetResource("strCannotDelete"), _
            Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
            MIMessageBox.MIMessageBoxIcon.Warning)
            cannotDeleteAllRowsFlag = True
            e.Cancel = True
        End If
        ' New rows are allowed again after any delete attempt, refused or not.
        targetDataGridView.AllowNewRow = True
    End Sub
    ''' <summary>
    ''' Entering a Name cell pushes it through DataGridViewControlOnFocusPush, and CellLeave pops
    ''' one entry, so pushes and pops pair up per visit to a Name cell.
    ''' </summary>
    Private Sub dgRawView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgRawView.CellEnter, dgProductionView.CellEnter
        Dim targetDataGridView As MIDataGridViewOperations = DirectCast(sender, MIDataGridViewOperations)
        If targetDataGridView.CurrentCell.ColumnIndex = targetDataGridView.Columns("Name").Index Then
            DataGridViewControlOnFocusPush(targetDataGridView.CurrentCell)
        End If
    End Sub

    Private Sub dgRawView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgRawView.CellLeave, dgProductionView.CellLeave
        Dim targetDataGridView As MIDataGridViewOperations = DirectCast(sender, MIDataGridViewOperations)
        ' The count check keeps Pop from running when nothing is left to pop.
        If targetDataGridView.CurrentCell.ColumnIndex = targetDataGridView.Columns("Name").Index AndAlso ControlOnFocus.Count > 0 Then
            ControlOnFocus.Pop()
        End If
    End Sub

    ''' <summary>
    ''' Only Bulgarian changes the layout: the three buttons are widened to 85 and set 105 pixels in
    ''' from the form's right edge, so a 600-wide form puts them at x 495. Other languages keep the
    ''' designer layout.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()

        Select Case config.Language
            Case CommonModule.TLanguage.Bulgarian

                Dim tmp As Integer = Me.Width - 105

                btnSave.Width = 85
                btnCancel.Width = 85
                btnApply.Width = 85

                btnSave.Location = New System.Drawing.Point(tmp, btnSave.Location.Y)
                btnCancel.Location = New System.Drawing.Point(tmp, btnCancel.Location.Y)
                btnApply.Location = New System.Drawing.Point(tmp, btnApply.Location.Y)

        End Select
    End Sub

    ''' <summary>
    ''' Builds the raw-material table and clones its schema for production; both get one placeholder
    ''' row.
    ''' </summary>
    Private Sub InitTable()

        ' Рецепта за суровини
        rawMaterialsTable = New DataTable("RawMaterials")
        rawMaterialsTable.Columns.Clear()

        ' RowNumber is an auto-incremented, read-only key separate from the grid's row index;
        ' CheckForDuplicatedGoods uses it to leave out the row being changed.
        Dim newColumn As DataColumn = New DataColumn("RowNumber", GetType(Int32))
        newColumn.AutoIncrement = True
        newColumn.AutoIncrementSeed = 1
        newColumn.AutoIncrementStep = 1
        newColumn.ReadOnly = True
        rawMaterialsTable.Columns.Add(newColumn)

        ' ID 0 marks a row with no good; SaveRecipe skips such rows and reads ID 0 in the first
        ' row as an empty list.
        newColumn = New DataColumn("ID", GetType(Int32))
        newColumn.DefaultValue = 0
        rawMaterialsTable.Columns.Add(newColumn)

        ' Name and OriginalGoodName default to a single space.
        newColumn = New DataColumn("Name", GetType(String))
        newColumn.DefaultValue = " "
        rawMaterialsTable.Columns.Add(newColumn)

        newColumn = New DataColumn("OriginalGoodName", GetType(String))
        newColumn.DefaultValue = " "
        rawMaterialsTable.Columns.Add(newColumn)

        ' New rows start with the localized default unit.
        newColumn = New DataColumn("Measure", GetType(String))
        newColumn.DefaultValue = Resources.Dictionary.GetResource("strMeasureNumber")
        rawMaterialsTable.Columns.Add(newColumn)

        ' Ratio multiplies Quantity on save so the stored Qtty is in the good's first measure; for
        ' example Quantity 2 in the second measure with Ratio 12 is saved as 24.
        newColumn = New DataColumn("Ratio", GetType(Double))
        newColumn.DefaultValue = 0
        rawMaterialsTable.Columns.Add(newColumn)

        newColumn = New DataColumn("Quantity", GetType(Double))
        newColumn.DefaultValue = 0
        rawMaterialsTable.Columns.Add(newColumn)

        newColumn = New DataColumn("PriceIn", GetType(Double))
        newColumn.DefaultValue = 0
        rawMaterialsTable.Columns.Add(newColumn)

        newColumn = New DataColumn("PriceOut", GetType(Double))
        newColumn.DefaultValue = 0
        rawMaterialsTable.Columns.Add(newColumn)

        ' PaintDuplicate is set by AddSelectedGoods when the same good is already in the table;
        ' PriceDisparity is only ever written False here.
        newColumn = New DataColumn("PaintDuplicate", GetType(Boolean))
        newColumn.DefaultValue = False
        rawMaterialsTable.Columns.Add(newColumn)

        newColumn = New DataColumn("PriceDisparity", GetType(Boolean))
        newColumn.DefaultValue = False
        rawMaterialsTable.Columns.Add(newColumn)

        ' Рецепта за продукция клонира структурата на рецептата за суровини
        productionTable = rawMaterialsTable.Clone

        ' Rows.Add with no values fills each column with its default, so each table starts with
        ' one ID 0 placeholder and both grids have a current row.
        AddEmptyRow(rawMaterialsTable)
        AddEmptyRow(productionTable)
    End Sub

    ''' <summary>
    ''' Adds one placeholder row, blocks further new rows until a good is placed (AddSelectedGoods
    ''' allows them again) and locks every cell of the new last row except Name.
    ''' </summary>
    Private Sub dgRawMaterials_AddNewRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgRawView.AddNewRow
        AddEmptyRow(rawMaterialsTable)
        Me.dgRawView.AllowNewRow = False

        DisableInvalidRow(dgRawView)
    End Sub

    ''' <summary>
    ''' Same as dgRawMaterials_AddNewRow, for the production grid and table.
    ''' </summary>
    Private Sub dgView_AddNewRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgProductionView.AddNewRow
        AddEmptyRow(productionTable)
        Me.dgProductionView.AllowNewRow = False

        DisableInvalidRow(dgProductionView)
    End Sub

    Private Sub AddEmptyRow(ByVal targetTable As DataTable)
        targetTable.Rows.Add()
    End Sub

    ''' <summary>
    ''' Undoes DisableInvalidRow for the current row: each cell whose Tag holds a saved ReadOnly
    ''' flag gets that flag back, and cells without a Tag keep their state.
    ''' </summary>
    Private Sub RestoreInvalidRow(ByVal targetDataGridView As MIDataGridViewOperations)
        Dim invalidCell As DataGridViewCell

        For columnIndex As Integer = 0 To targetDataGridView.Columns.Count - 1
            invalidCell = targetDataGridView.CurrentRow.Cells(columnIndex)


            If Not invalidCell.Tag Is Nothing Then
                invalidCell.ReadOnly = CType(invalidCell.Tag, Boolean)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds the same four columns on both grids, giving the production grid a clone or a second
    ''' instance because a column can belong to only one grid; the table columns not listed here get
    ''' no column in this method.
    ''' </summary>
    Private Sub InitDataGridView()

        Dim curCol As DataGridViewColumn = New MIDataGridViewOperationsTextBoxColumn()

        curCol.DataPropertyName = "RowNumber"
        curCol.Name = "RowNumber"

        curCol.HeaderText = Resources.Dictionary.GetResource("strNo")
        curCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        curCol.FillWeight = 10
        ' Clone returns DataGridViewColumn, so the copy is cast back to the concrete column type.
        Dim curColView As DataGridViewColumn = DirectCast(curCol.Clone, MIDataGridViewOperationsTextBoxColumn)
        dgRawView.Columns.Add(curCol)
        dgProductionView.Columns.Add(curColView)

        ' Име
        curCol = New MIDataGridViewOperationsTextBoxColumn
        curCol.HeaderText = Resources.Dictionary.GetResource("strSortItem")
        curCol.DataPropertyName = "Name"
        curCol.Name = "Name"
        curCol.FillWeight = 65
        curColView = DirectCast(curCol.Clone, MIDataGridViewOperationsTextBoxColumn)

        Me.dgRawView.Columns.Add(curCol)
        Me.dgProductionView.Columns.Add(curColView)

        'Мерки
        curCol = New MIDataGridViewOperationsComboBoxColumn()
        curCol.HeaderText = Resources.Dictionary.GetResource("strHeaderMeasure")
        curCol.Name = "Measure"
        curCol.DataPropertyName = "Measure"
        curCol.FillWeight = 15
        curColView = DirectCast(curCol.Clone, MIDataGridViewOperationsComboBoxColumn)
        Me.dgRawView.Columns.Add(curCol)
        Me.dgProductionView.Columns.Add(curColView)

        ' К-во
        curCol = New MIDataGridViewTextBoxColumn(True)
        curCol.HeaderText = Resources.Dictionary.GetResource("strSortQtty")
        curCol.DataPropertyName = "Quantity"
        curCol.Name = "Quantity"
        curCol.DefaultCellStyle.Format = config.StringFormatQuantity
        curCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        curCol.FillWeight = 20
        ' Quantity's production column is built as a second instance with the same settings rather
        ' than cloned.
        curColView = New MIDataGridViewTextBoxColumn(True)

        curColView.HeaderText = Resources.Dictionary.GetResource("strSortQtty")
        curColView.DataPropertyName = "Quantity"
        curColView.Name = "Quantity"
        curColView.DefaultCellStyle.Format = config.StringFormatQuantity
        curColView.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        curColView.FillWeight = 20

        Me.dgRawView.Columns.Add(curCol)
        Me.dgProductionView.Columns.Add(curColView)

        ' Задаване на източника на данни за независимите таблични части
        Me.dgRawView.DataSource = rawMaterialsTable
        ' Columns are added before binding and carry DataPropertyName, so binding fills them by
        ' column name.
        Me.dgProductionView.DataSource = productionTable

        ' Настройване на широчината на колонките на заглавната област
        CommonModule.DataGridViewSetColumnHeadersWidth(dgRawView, False)
        CommonModule.DataGridViewSetColumnHeadersWidth(dgProductionView, False)
    End Sub

    ''' <summary>
    ''' Returns whether the grids should be editable. A known name loads its recipe into both
    ''' tables, replacing what they held; an unknown non-blank name clears recipeName so saving
    ''' creates a new recipe, and the grids keep their rows; a blank name sends focus back to the
    ''' box.
    ''' </summary>
    Private Function ValidateName() As Boolean
        If IsValidRecipeName(tbRecipe.Text) Then
            recipeName = tbRecipe.Text
            LoadRecipe(tbRecipe.Text)
            Return True
        Else
            recipeName = String.Empty

            If tbRecipe.Text.Trim.Length <> 0 Then
                Return True
            Else
                tbRecipe.Focus()
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts raw-material rows (ComplexRecipeIn) whose Note equals the name, and any count above
    ''' zero means the recipe exists. A database error is reported and the name is treated as
    ''' unknown.
    ''' </summary>
    Private Function IsValidRecipeName(ByVal recipeName As String) As Boolean
        Try
            Return CInt(dbApplication.ExecuteScalar( _
                              "SELECT COUNT(1) FROM operations WHERE OperType = ? AND Note = ?", _
                              New Object() {CInt(TOperType.ComplexRecipeIn), recipeName})) <> 0
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "RecipeComplexForm.IsValidRecipeName", "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Joins operations to goods, so each loaded row carries the good's current name, first measure
    ''' and prices; Qtty was saved in first-measure units, hence Ratio 1 and Measure1.
    ''' </summary>
    Private Sub LoadRecipe(ByVal recipeName As String)
        Dim sqlString As String = "SELECT Acct, GoodID, Qtty, OperType, goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.PriceIn AS goodPriceIn, goods.PriceOut2 AS goodPriceOut FROM operations, goods WHERE operations.GoodID = goods.ID AND OperType IN (?,?) AND Note = ?"

        Dim reader As IDataReader = Nothing
        Try
            reader = dbApplication.ExecuteReader(sqlString, _
                            New Object() {CInt(TOperType.ComplexRecipeIn), CInt(TOperType.ComplexRecipeOut), recipeName})

            ' Both tables are cleared and RowNumber reset before reading; if reading fails
            ' partway, the tables keep the rows read so far.
            rawMaterialsTable.Rows.Clear()
            productionTable.Rows.Clear()

            ResetAutoIncrementColumn()


            Dim newRow As DataRow
            While reader.Read
                ' Each row overwrites recipeAcct; SaveRecipe writes all rows of a recipe under one
                ' Acct, so the last value stands for the recipe.
                recipeAcct = CInt(reader.Item("Acct"))
                ' ComplexRecipeIn rows go to raw materials; given the query, every other row is
                ' ComplexRecipeOut and goes to production.
                If CInt(reader.Item("OperType")) = TOperType.ComplexRecipeIn Then
                    newRow = rawMaterialsTable.NewRow
                    newRow.Item("ID") = reader.Item("GoodID")
                    newRow.Item("Name") = reader.Item("GoodName")
                    newRow.Item("OriginalGoodName") = reader.Item("GoodName")
                    newRow.Item("Measure") = reader.Item("GoodMeasure")
                    newRow.Item("Ratio") = 1
                    newRow.Item("Quantity") = reader.Item("Qtty")
                    newRow.Item("PriceIn") = reader.Item("goodPriceIn")
                    newRow.Item("PriceOut") = reader.Item("goodPriceOut")
                    newRow.Item("PaintDuplicate") = False
                    newRow.Item("PriceDisparity") = False
                    rawMaterialsTable.Rows.Add(newRow)
                Else
                    newRow = productionTable.NewRow
                    newRow.Item("ID") = reader.Item("GoodID")
                    newRow.Item("Name") = reader.Item("GoodName")
                    newRow.Item("OriginalGoodName") = reader.Item("GoodName")
                    newRow.Item("Measure") = reader.Item("GoodMeasure")
                    newRow.Item("Ratio") = 1
                    newRow.Item("Quantity") = reader.Item("Qtty")
                    newRow.Item("PriceIn") = reader.Item("goodPriceIn")
                    newRow.Item("PriceOut") = reader.Item("goodPriceOut")
                    newRow.Item("PaintDuplicate") = False
                    newRow.Item("PriceDisparity") = False
                    productionTable.Rows.Add(newRow)
                End If
            End While
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "RecipeComplexForm.LoadRecipe", "")
        Finally
            ' The reader is closed on every path, including after an error.
            If Not IsNothing(reader) Then
                reader.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the named column in the current row, selects it and starts editing without
    ''' selecting all of its text.
    ''' </summary>
    Protected Sub FocusOnCell(ByRef targetDataGridView As MIDataGridViewOperations, _
                              ByVal colName As String)
        targetDataGridView.CurrentCell = targetDataGridView.Rows( _
                targetDataGridView.CurrentRow.Index).Cells(colName)
        targetDataGridView.CurrentCell.Selected = True
        targetDataGridView.BeginEdit(False)
    End Sub

    ''' <summary>
    ''' Same as the overload above for a given row index; Rows(rowIndex).Index is rowIndex itself.
    ''' </summary>
    Protected Sub FocusOnCell(ByRef targetDataGridView As MIDataGridViewOperations, _
                              ByVal rowIndex As Integer, ByVal colName As String)
        targetDataGridView.CurrentCell = targetDataGridView.Rows(targetDataGridView.Rows(rowIndex).Index).Cells(colName)
        targetDataGridView.CurrentCell.Selected = True
        targetDataGridView.BeginEdit(False)
    End Sub

    ''' <summary>
    ''' Locks every cell of the grid's last row except Name, storing each cell's earlier ReadOnly
    ''' flag in its Tag so RestoreInvalidRow can put it back; a good must be chosen before measure
    ''' or quantity can be edited.
    ''' </summary>
    Private Sub DisableInvalidRow(ByVal targetDataGridView As MIDataGridViewOperations)
        For cellIndex As Integer = 0 To targetDataGridView.Columns.Count - 1
            If targetDataGridView.Columns("Name").Index <> cellIndex Then
                With targetDataGridView.Rows(targetDataGridView.Rows.Count - 1).Cells(cellIndex)
                    .Tag = .ReadOnly
                    .ReadOnly = True
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a one-column view of the units offered in the Measure combo: Measure1, plus Measure2
    ''' when it is non-blank and not equal to Measure1. A good that is not found yields only the
    ''' default unit. For example, Measure1 "kg" with Measure2 "g" gives two entries, while Measure2
    ''' "kg" gives one.
    ''' </summary>
    Private Function MeasureDataSource(ByVal goodID As Integer) As Object
        Dim dataTable As DataTable = New DataTable("measure")
        dataTable.Columns.Add("Name")
        Dim dataRow As DataRow

        If recipeGoods.Find(goodID) = Nomenclatures.INomenclature.SearchResultsType.ItemFound Then

            dataRow = dataTable.NewRow()
            dataRow.Item("Name") = recipeGoods.Good.Measure1
            dataTable.Rows.Add(dataRow)

            ' When both measures are Nothing, the single entry holds Nothing.
            If recipeGoods.Good.Measure1 Is Nothing AndAlso _
                             recipeGoods.Good.Measure2 Is Nothing Then
                Return dataTable.DefaultView
            End If

            If recipeGoods.Good.Measure2 Is Nothing OrElse recipeGoods.Good.Measure2.Trim = "" Then
                Return dataTable.DefaultView
            End If

            If recipeGoods.Good.Measure1 = recipeGoods.Good.Measure2 Then
                Return dataTable.DefaultView
            End If

            dataRow = dataTable.NewRow()
            dataRow.Item("Name") = recipeGoods.Good.Measure2
            dataTable.Rows.Add(dataRow)
        Else
            dataRow = dataTable.NewRow()
            dataRow.Item("Name") = Resources.Dictionary.GetResource("strMeasureNumber")
            dataTable.Rows.Add(dataRow)
        End If
        Return dataTable.DefaultView
    End Function

    ''' <summary>
    ''' Wraps one good in a list for the list overload, with an explicit quantity.
    ''' </summary>
    Protected Sub AddSelectedGoods(ByVal dgView As MIDataGridViewOperations, _
                                   ByVal goodToAdd As TGood, _
                                   ByVal qtty As Double)
        Dim goods As ArrayList = New ArrayList
        goods.Add(goodToAdd)

        AddSelectedGoods(dgView, goods, qtty)
    End Sub

    ''' <summary>
    ''' Writes goods into the table starting at the grid's current row: the first good overwrites
    ''' that row, and each further good overwrites the next existing row or, past the end, is
    ''' appended. For example, three goods picked with the cursor on the last of two rows (index 1)
    ''' overwrite row 1 and append two rows.
    ''' </summary>
    Private Sub AddSelectedGoods(ByVal dgView As MIDataGridViewOperations, _
                                 ByVal goodsRows As ArrayList, _
                                 Optional ByVal qtty As Double = 0)

        Dim oper As New OperationData
        Dim rowIndex As Integer
        Dim targetTable As DataTable = DirectCast(dgView.DataSource, DataTable)
        Dim newRow As DataRow
        Dim changedRowNumber As Integer
        rowIndex = dgView.CurrentRow.Index
        ' RowNumber of the starting row, which the overwrite branch leaves out of the duplicate
        ' check so a good replacing its own row is not flagged.
        changedRowNumber = targetTable.Rows(rowIndex).Item("RowNumber")

        For Each good As TGood In goodsRows

            If rowIndex <= targetTable.Rows.Count - 1 Then
                targetTable.Rows(rowIndex).BeginEdit()

                targetTable.Rows(rowIndex).Item("ID") = good.ID
                targetTable.Rows(rowIndex).Item("Name") = good.Name
                targetTable.Rows(rowIndex).Item("OriginalGoodName") = good.Name
                targetTable.Rows(rowIndex).Item("Measure") = good.Measure1
                targetTable.Rows(rowIndex).Item("Ratio") = 1
                targetTable.Rows(rowIndex).Item("Quantity") = qtty
                targetTable.Rows(rowIndex).Item("PriceIn") = good.PriceIn
                targetTable.Rows(rowIndex).Item("PriceOut") = good.PriceOut2
                targetTable.Rows(rowIndex).Item("PaintDuplicate") = CheckForDuplicatedGoods(targetTable, good.ID, changedRowNumber)
                targetTable.Rows(rowIndex).EndEdit()

            Else
                newRow = targetTable.NewRow()
                newRow.Item("ID") = good.ID
                newRow.Item("Name") = good.Name
                newRow.Item("OriginalGoodName") = good.Name
                newRow.Item("Measure") = good.Measure1
                newRow.Item("Ratio") = 1
                newRow.Item("Quantity") = qtty
                newRow.Item("PriceIn") = good.PriceIn
                newRow.Item("PriceOut") = good.PriceOut2
                ' Appended rows are checked against the whole table before they are added, so they
                ' cannot match themselves.
                newRow.Item("PaintDuplicate") = CheckForDuplicatedGoods(targetTable, good.ID)
                targetTable.Rows.Add(newRow)
            End If

            rowIndex += 1
        Next good

        ' Unlocks the current row's cells locked when the placeholder was added, then moves to
        ' Quantity and allows new rows again.
        RestoreInvalidRow(dgView)
        FocusOnCell(dgView, "Quantity")
        dgView.AllowNewRow = True
    End Sub

    ''' <summary>
    ''' Filters a view of the table on the integer ID; deleted rows fall outside the view's default
    ''' row state filter and are not counted.
    ''' </summary>
    Private Function CheckForDuplicatedGoods(ByVal targetTable As DataTable, _
                                             ByVal goodID As Integer) As Boolean
        Dim dv As DataView = New DataView(targetTable)
        dv.RowFilter = "ID = " & goodID

        Dim Result As Boolean = dv.Count > 0
        dv.Dispose()

        Return Result
    End Function

    ''' <summary>
    ''' Same check, leaving out the row whose RowNumber is exceptRowNumber.
    ''' </summary>
    Private Function CheckForDuplicatedGoods(ByVal targetTable As DataTable, _
                                             ByVal goodID As Integer, _
                                             ByVal exceptRowNumber As Integer) As Boolean
        Dim dv As DataView = New DataView(targetTable)
        dv.RowFilter = "(RowNumber <> " & exceptRowNumber & ") AND (ID = " & goodID & ")"

        Dim Result As Boolean = dv.Count > 0
        dv.Dispose()

        Return Result
    End Function

    ''' <summary>
    ''' Focuses the grid and starts editing the first row's Name cell; any exception, such as from a
    ''' grid with no rows, is swallowed so the caller goes on.
    ''' </summary>
    Private Sub FocusDataGridView(ByRef gridView As MIDataGridViewOperations)
        Try
            gridView.Focus()
            gridView.CurrentCell = gridView.Rows(0).Cells("Name")
            gridView.CurrentCell.Selected = True
            gridView.BeginEdit(False)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Seed and step are set to other values and then back to 1, so each final assignment differs
    ''' from the value before it; LoadRecipe calls this right after clearing both tables and before
    ''' adding the loaded rows.
    ''' </summary>
    Private Sub ResetAutoIncrementColumn()
        ' Има голям проблем при възстановяване на свойствата.
        ' Единствения разбираем начин за тази цел е следния.
        Dim tmpTable As DataTable = rawMaterialsTable
        With tmpTable
            .Columns("RowNumber").AutoIncrementSeed = 999999
            .Columns("RowNumber").AutoIncrementStep = -1
            .Columns("RowNumber").AutoIncrementSeed = 1
            .Columns("RowNumber").AutoIncrementStep = 1
        End With

        tmpTable = productionTable
        With tmpTable
            .Columns("RowNumber").AutoIncrementSeed = 999999
            .Columns("RowNumber").AutoIncrementStep = -1
            .Columns("RowNumber").AutoIncrementSeed = 1
            .Columns("RowNumber").AutoIncrementStep = 1
        End With
    End Sub

    ''' <summary>
    ''' Returns True when the recipe was saved or deleted, and False when a check failed, the user
    ''' declined, or the database work was rolled back. The checks run in order: name present, first
    ''' raw row has a good, first production row has a good, and no good in both lists.
    ''' </summary>
    Private Function SaveRecipe() As Boolean
        CommonModule.Busy(True)
        Try
            If tbRecipe.Text.Trim = String.Empty Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strRecipeNoName"), _
                Resources.Dictionary.GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
                tbRecipe.Focus()
                Return False
            End If


            ' ID 0 in the first row means no good was placed in the list.
            If rawMaterialsTable.Rows(0).Item("ID") = 0 Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strRecipeEmptyRaw"), _
                Resources.Dictionary.GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
                FocusOnCell(dgRawView, "Name")
                Return False
            End If

            If productionTable.Rows(0).Item("ID") = 0 Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strRecipeEmptyProduction"), _
                Resources.Dictionary.GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
                FocusOnCell(dgProductionView, "Name")
                Return False
            End If

            Dim i, j As Integer
            Dim testMatch1, testMatch2 As Integer
            Dim testMatchStr As String
            ' Every raw good is compared with every production good, and ID 0 placeholders are
            ' passed over by the testMatch1 > 0 test; the first match focuses the production row.
            For i = 0 To rawMaterialsTable.Rows.Count - 1
                testMatch1 = rawMaterialsTable.Rows(i).Item("ID")
                testMatchStr = rawMaterialsTable.Rows(i).Item("Name")

                For j = 0 To productionTable.Rows.Count - 1
                    testMatch2 = productionTable.Rows(j).Item("ID")
                    If testMatch2 = testMatch1 And (testMatch1 > 0) Then
                        MIMessageBox.Show(CommonModule.GetResStringWithParams(Resources.Dictionary.GetResource("strDuplicateGood"), _
                                                                        New String() {testMatchStr}), _
                        Resources.Dictionary.GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, _
                        MIMessageBox.MIMessageBoxIcon.Warning)
                        FocusOnCell(dgProductionView, j, "Name")
                        Return False
                    End If
                Next
            Next

            ' When the configuration asks for confirmation, No (the default button) stops without
            ' change.
            If config.WarningSaveChanges AndAlso _
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strSaveOper"), _
                    Me.Text, MIMessageBox.MIMessageBoxButtons.YesNo, _
                    MIMessageBox.MIMessageBoxIcon.Question, _
                    MIMessageBox.MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.No Then

                Return False
            End If

            ' проверка дали има суровини
            If CDbl(rawMaterialsTable.Compute("SUM(Quantity)", "")) = 0 Then
                ' A zero total raw quantity means delete the saved recipe: if confirmed, its
                ' operation rows and its nextacct reservation "RCI" plus Acct are removed in one
                ' transaction, so Acct 7 removes RCI7. SUM runs over every row, placeholders
                ' included, which hold 0.
                If MIMessageBox.Show(Resources.Dictionary.GetResource("strDeleteRecipeRaw"), _
                                            Resources.Dictionary.GetResource("strDeleteRecipe"), _
                                            MIMessageBox.MIMessageBoxButtons.YesNo, _
                                            MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                    dbApplication.BeginTransaction()
                    Dim GetAcct As String = "SELECT Acct FROM operations WHERE OperType IN (?, ?) AND Note = ? "
                    ' All rows of a recipe share one Acct, so any one matching row gives it.
                    Dim Acct As Integer = CInt(dbApplication.ExecuteScalar(GetAcct, _
                                            New Object() {CInt(TOperType.ComplexRecipeIn), CInt(TOperType.ComplexRecipeOut), recipeName}))
                    dbApplication.ExecuteNonQuery("DELETE FROM operations WHERE OperType IN (?,?) AND Note = ? ", _
                                                  New Object() {CInt(TOperType.ComplexRecipeIn), CInt(TOperType.ComplexRecipeOut), recipeName})

                    Dim InsertNextAcctStr As String = "DELETE FROM nextacct "
                    InsertNextAcctStr = InsertNextAcctStr & "WHERE NextAcct = ?"
                    dbApplication.ExecuteNonQuery(InsertNextAcctStr, _
                    New Object() {"RCI" & Acct})

                    dbApplication.CommitTransaction()
                    Return True
                Else
                    Return False
                End If

                ' проверка дали има продукция
            ElseIf CDbl(productionTable.Compute("SUM(Quantity)", "")) = 0 Then
                ' Same deletion when the production total is zero and the raw total is not.
                If MIMessageBox.Show(Resources.Dictionary.GetResource("strDeleteRecipeProduction"), _
                                             Resources.Dictionary.GetResource("strDeleteRecipe"), _
                                             MIMessageBox.MIMessageBoxButtons.YesNo, _
                                             MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                    dbApplication.BeginTransaction()
                    Dim GetAcct As String = "SELECT Acct FROM operations WHERE OperType IN (?, ?) AND Note = ? "
                    Dim Acct As Integer = CInt(dbApplication.ExecuteScalar(GetAcct, _
                                            New Object() {CInt(TOperType.ComplexRecipeIn), CInt(TOperType.ComplexRecipeOut), recipeName}))

                    dbApplication.ExecuteNonQuery("DELETE FROM operations WHERE OperType IN (?,?) AND Note = ? ", _
                                                  New Object() {CInt(TOperType.ComplexRecipeIn), CInt(TOperType.ComplexRecipeOut), recipeName})

                    Dim InsertNextAcctStr As String = "DELETE FROM nextacct "
                    InsertNextAcctStr = InsertNextAcctStr & "WHERE NextAcct = ?"
                    dbApplication.ExecuteNonQuery(InsertNextAcctStr, _
                                                  New Object() {"RCI" & Acct})

                    dbApplication.CommitTransaction()
                    Return True
                Else
                    Return False
                End If
            End If

            ' From here to CommitTransaction everything is one transaction; each Catch below rolls
            ' it back.
            dbApplication.BeginTransaction()

            Dim nAcct As Integer = 0

            ' A known recipe is replaced: its old rows are deleted and the new rows reuse
            ' recipeAcct, keeping its number and its nextacct reservation. An unknown name
            ' reserves a new number instead.
            If recipeName <> String.Empty Then
                ' при редакции цифровия номер не се изтрива
                '  и при нови кодове не трябва върта през цялата редица


                dbApplication.ExecuteNonQuery("DELETE FROM operations WHERE OperType IN (?,?) AND Note = ? ", _
                                              New Object() {CInt(TOperType.ComplexRecipeIn), CInt(TOperType.ComplexRecipeOut), recipeName})

                ' за да не трие нищо става така тази част на if/else структурата
                nAcct = recipeAcct

                ' Records the edit in the application log under the active user.
                dbApplication.ApplicationLog(CommonModule.GetResStringWithParams(Resources.Dictionary.GetResource("strEditRecipe"), New String() {recipeName}), config.ActiveUserID)
            Else
                ' A return of 0 means no number could be reserved, so the save is abandoned;
                ' database exceptions from the reservation reach the Catch blocks below.
                nAcct = GetNextAcct(TOperType.ComplexRecipeIn)
                If nAcct = 0 Then
                    dbApplication.RollBackTransaction()
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strOperSaveError"), Me.Text, MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                    Return False
                End If
            End If

            ' Column list shared by every inserted row; PartnerID, ObjectID, LotID and the
            ' currency fields get fixed values, and Note is bound as a parameter.
            Dim PartStr As String = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) "
            Dim ValuesStr As String

            Dim InsertStr As String
            Dim PriceIn As Double
            Dim PriceOut As Double

            ' Only rows with a good and a positive quantity are written, so placeholders and zero
            ' lines are dropped. Qtty is Quantity times Ratio in invariant culture, so the decimal
            ' point is '.'; for example Quantity 2.5 with Ratio 12 gives 30. Date is today and
            ' UserRealTime the current minute.
            For i = 0 To rawMaterialsTable.Rows.Count - 1
                If rawMaterialsTable.Rows(i).Item("ID") > 0 AndAlso rawMaterialsTable.Rows(i).Item("Quantity") > 0 Then
                    PriceIn = rawMaterialsTable.Rows(i).Item("PriceIn")
                    PriceOut = rawMaterialsTable.Rows(i).Item("PriceOut")
                    ValuesStr = "VALUES (" & TOperType.ComplexRecipeIn & ", " _
                                            & nAcct & ", " _
                                            & rawMaterialsTable.Rows(i).Item("ID") & ", 1, 1, " _
                                            & config.ActiveUserID & ", " _
                                            & CDbl(rawMaterialsTable.Rows(i).Item("Quantity") * rawMaterialsTable.Rows(i).Item("Ratio")).ToString(CultureInfo.InvariantCulture) & ", 0, " _
                                            & PriceIn.ToString(CultureInfo.InvariantCulture) & ", " & PriceOut.ToString(CultureInfo.InvariantCulture) & ", " _
                                            & "0, 0, 0, 1, 1, '" & Now.ToString("yyyy-MM-dd") & "', ' ', 1, " _
                                            & "?, 0, " & config.ActiveUserID & ", '" _
                                            & Now.ToString("yyyy-MM-dd HH:mm") & "')"
                    InsertStr = PartStr & ValuesStr
                    ' Note takes the typed name, which is the key for later loads and deletes.
                    dbApplication.ExecuteNonQuery(InsertStr, New Object() {tbRecipe.Text})
                End If
            Next

            ' Production rows are written the same way with OperType ComplexRecipeOut.
            For i = 0 To productionTable.Rows.Count - 1
                If productionTable.Rows(i).Item("ID") > 0 AndAlso _
                        productionTable.Rows(i).Item("Quantity") > 0 Then
                    PriceIn = productionTable.Rows(i).Item("PriceIn")
                    PriceOut = productionTable.Rows(i).Item("PriceOut")
                    ValuesStr = "VALUES (" & TOperType.ComplexRecipeOut & ", " _
                                            & nAcct & ", " _
                                            & CInt(productionTable.Rows(i).Item("ID")) & ", 1, 1, " _
                                            & config.ActiveUserID & ", " _
                                            & CDbl(productionTable.Rows(i).Item("Quantity") * productionTable.Rows(i).Item("Ratio")).ToString(CultureInfo.InvariantCulture) & ", 0, " _
                                            & PriceIn.ToString(CultureInfo.InvariantCulture) & ", " & PriceOut.ToString(CultureInfo.InvariantCulture) & ", " _
                                            & "0, 0, 0, 1, 1, '" & Now.ToString("yyyy-MM-dd") & "', ' ', 1, " _
                                            & "?, 0, " & config.ActiveUserID & ", '" _
                                            & Now.ToString("yyyy-MM-dd HH:mm") & "')"
                    InsertStr = PartStr & ValuesStr
                    dbApplication.ExecuteNonQuery(InsertStr, New Object() {tbRecipe.Text})
                End If
            Next

            dbApplication.CommitTransaction()
        Catch ex As DatabaseConnectionException
            dbApplication.RollBackTransaction()
            WriteError(ex, "RecipeComplexForm.SaveRecipe")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), _
                   Resources.Dictionary.GetResource("strWarning"), _
                   MIMessageBox.MIMessageBoxButtons.OK, _
                   MIMessageBox.MIMessageBoxIcon.Stop)
            Return False
        Catch ex As DatabaseNoSpaceException
            dbApplication.RollBackTransaction()
            WriteError(ex, "RecipeComplexForm.SaveRecipe")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), _
                               Resources.Dictionary.GetResource("strWarning"), _
                               MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Stop)
            Return False
        Catch ex As DatabaseCorruptedException
            dbApplication.RollBackTransaction()
            WriteError(ex, "RecipeComplexForm.SaveRecipe")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), _
                               Resources.Dictionary.GetResource("strWarning"), _
                               MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Stop)
            Return False
        Catch ex As ReplicationIdentityRangeException
            dbApplication.RollBackTransaction()
            WriteError(ex, "RecipeComplexForm.SaveRecipe")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"), _
                               Resources.Dictionary.GetResource("strWarning"), _
                               MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Stop)
            Return False
        Catch ex As DatabaseTriggerMessageException
            dbApplication.RollBackTransaction()
            WriteError(ex, "RecipeComplexForm.SaveRecipe")
            MIMessageBox.Show(ex.Message, _
                               Resources.Dictionary.GetResource("strWarning"), _
                               MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Stop)
            Return False
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            ErrorReport.ShowError(ex, "RecipeComplexForm.SaveRecipe", "")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strOperSaveError"), _
                               Me.Text, _
                               MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Error, _
                               MIMessageBox.MessageBoxDefaultButtonEx.Button2)
            Return False
        Finally
            ' Busy is cleared on every exit, including the early returns from the checks.
            CommonModule.Busy(False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Saves and, on success, clears the form for the next recipe and keeps it open.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Moving focus out of the grids before saving lets them end a cell edit in progress, which
        ' matters when F9 calls this handler directly.
        btnApply.Focus()

        If SaveRecipe() = True Then
            ' Clearing the name already disables both buttons through tbRecipe_TextChanged; the
            ' assignments below repeat it.
            tbRecipe.Text = String.Empty
            recipeName = String.Empty
            recipeAcct = 0

            rawMaterialsTable.Rows.Clear()
            AddEmptyRow(rawMaterialsTable)

            productionTable.Rows.Clear()
            AddEmptyRow(productionTable)

            btnSave.Enabled = False
            btnApply.Enabled = False

            tbRecipe.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves and closes with OK; a failed save leaves the form open for correction.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If SaveRecipe() Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Reserves a new recipe number by inserting "RCI" plus the number into nextacct. For example,
    ''' MAX(Acct) of 41 gives 42, which is reserved as "RCI42". A failed insert is treated as the
    ''' number being taken by another writer, and the number is recomputed. This repeats for up to
    ''' 150 seconds. Returns 0 when no number could be computed or reserved, and the caller then
    ''' does not save.
    ''' </summary>
    Public Function GetNextAcct(ByVal OperType As TOperType) As Integer
        ' GetNextAcctA returns 0 only after it has reported an error, so no reservation is tried.
        Dim AllAccts As Integer = GetNextAcctA(OperType)
        If AllAccts = 0 Then
            GetNextAcct = 0
            Exit Function
        End If

        ' The reservation key is the prefix followed directly by the number, the same key that
        ' SaveRecipe's delete path removes.
        Dim NextAcct As String = "RCI"
        Dim InsertNextAcctStr As String = "INSERT INTO nextacct (NextAcct) VALUES ('" & NextAcct & AllAccts.ToString & "')"

        ' TimeOut bounds the whole retry loop, and TimeOutCheck marks the point, 30 seconds
        ' earlier, after which each failure also checks whether the number is in use in
        ' operations.
        Dim TimeOut As Date = Date.Now.AddSeconds(150)
        Dim TimeOutCheck As Date = Date.Now.AddSeconds(120)

        Dim FlagContinue As Boolean = True
        ' The loop ends on the first successful insert or when TimeOut passes, and retries at once
        ' after each failure.
        While TimeOut > Date.Now And FlagContinue
            Try
                dbApplication.ExecuteNonQuery(InsertNextAcctStr)
                FlagContinue = False
            Catch dbCE As DatabaseConnectionException
                Throw dbCE
            Catch dbNS As DatabaseNoSpaceException
                Throw dbNS
            Catch dbC As DatabaseCorruptedException
                Throw dbC
            Catch repIR As ReplicationIdentityRangeException
                Throw repIR
            Catch ex As DatabaseTriggerMessageException
                Throw ex
            Catch ex As Exception
                ' Past TimeOutCheck, a number that no operation of this type uses is returned
                ' without a reservation row, and the conflict is logged.
                If Date.Now > TimeOutCheck Then
                    ' Check if current Acct Exists
                    Dim OperAcctExists As String = CStr(dbApplication.ExecuteScalar("SELECT Count(Acct) FROM operations WHERE Acct = " & AllAccts.ToString & " AND OperType = " & CInt(OperType).ToString))
                    If OperAcctExists = "0" Then
                        WriteError(New Exception(Resources.Dictionary.GetResource("strNextAcctConflict")), "RecipeComplexForm.GetNextAcct.TimeOut")
                        Return AllAccts
                    End If
                End If
                ' The number is recomputed from MAX(Acct)+1 and the insert rebuilt for it.
                AllAccts = GetNextAcctA(OperType)
                InsertNextAcctStr = "INSERT INTO nextacct (NextAcct) VALUES ('" & NextAcct & AllAccts.ToString & "')"
            End Try
        End While

        ' FlagContinue still True means the loop ended on TimeOut without a successful insert.
        If Not FlagContinue Then
            GetNextAcct = AllAccts
        Else
            GetNextAcct = 0
        End If
    End Function

    ''' <summary>
    ''' With no rows of this type, MAX is NULL, the cast of DBNull throws InvalidCastException, and
    ''' numbering starts at 1. Any other error is reported and 0 returned, which callers treat as
    ''' failure.
    ''' </summary>
    Private Function GetNextAcctA(ByVal OperType As TOperType) As Integer
        Dim SqlBefore As String
        SqlBefore = "SELECT MAX(Acct)+1 FROM operations WHERE OperType = " & CInt(OperType).ToString
        Try
            Return CInt(dbApplication.ExecuteScalar(SqlBefore))
        Catch ex1 As InvalidCastException
            Return 1
        Catch ex2 As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex2, "RecipeComplexForm.GetNextAcctA", "")
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Runs when a unit is picked in a production row's Measure combo: it rounds Quantity when the
    ''' new unit is whole-number, then sets Ratio and Measure from the good. Picking Measure1
    ''' (compared ignoring case) sets Ratio 1, and any other choice stores Measure2 with the good's
    ''' Ratio; a good Ratio of 0 leaves both unchanged.
    ''' </summary>
    Protected Overridable Sub MeasureProductionChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)
        If dgProductionView.Columns.Contains("Quantity") AndAlso _
                HasWholeNumberMeasure(e.ComboItem) Then
            ' Rounding to even: 2.5 becomes 2 and 3.5 becomes 4.
            CType(dgProductionView.CurrentRow.DataBoundItem, DataRowView).Item("Quantity") = _
                    Math.Round(CDbl(dgProductionView.Rows( _
                    dgProductionView.CurrentCell.RowIndex).Cells("Quantity").Value), MidpointRounding.ToEven)
        End If
        ' Finding by the row's ID points recipeGoods.Good at this row's good before its Ratio and
        ' measures are read.
        Dim targetRowID As Integer = CType(dgProductionView.CurrentRow.DataBoundItem, DataRowView).Item("ID")

        ' Вземане на коефициента на измерване от номенклатурата
        If recipeGoods.Find(targetRowID) = Nomenclatures.INomenclature.SearchResultsType.ItemFound Then

            If recipeGoods.Good.Ratio = 0 Then
                Exit Sub
            End If

            If e.ComboItem.ToLowerInvariant = recipeGoods.Good.Measure1.ToLowerInvariant Then
                ' Measure is rewritten with the good's own spelling of the unit.
                productionTable.Rows(Me.dgProductionView.CurrentRow.Index).Item("Ratio") = 1
                productionTable.Rows(Me.dgProductionView.CurrentRow.Index).Item("Measure") = recipeGoods.Good.Measure1
            Else
                productionTable.Rows(Me.dgProductionView.CurrentRow.Index).Item("Ratio") = CDbl(recipeGoods.Good.Ratio)
                productionTable.Rows(Me.dgProductionView.CurrentRow.Index).Item("Measure") = recipeGoods.Good.Measure2
            End If
            ' The table was written directly, so the grid is redrawn to show the new values.
            dgProductionView.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Same as MeasureProductionChanged, for the raw-material grid and table; the table row is
    ''' addressed by the grid's CurrentRow.Index.
    ''' </summary>
    Protected Overridable Sub MeasureRawMaterialChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)
        If dgRawView.Columns.Contains("Quantity") AndAlso _
                HasWholeNumberMeasure(e.ComboItem) Then
            CType(dgRawView.CurrentRow.DataBoundItem, DataRowView).Item("Quantity") = _
                    Math.Round(CDbl(dgRawView.Rows( _
                    dgRawView.CurrentCell.RowIndex).Cells("Quantity").Value), MidpointRounding.ToEven)
        End If
        Dim targetRowID As Integer = CType(dgRawView.CurrentRow.DataBoundItem, DataRowView).Item("ID")

        If recipeGoods.Find(targetRowID) = Nomenclatures.INomenclature.SearchResultsType.ItemFound Then

            If recipeGoods.Good.Ratio = 0 Then
                Exit Sub
            End If

            ' Measure1 compared ignoring case gives Ratio 1; any other choice is taken as Measure2
            ' with the good's Ratio.
            If e.ComboItem.ToLowerInvariant = recipeGoods.Good.Measure1.ToLowerInvariant Then
                rawMaterialsTable.Rows(Me.dgRawView.CurrentRow.Index).Item("Ratio") = 1
                rawMaterialsTable.Rows(Me.dgRawView.CurrentRow.Index).Item("Measure") = recipeGoods.Good.Measure1
            Else
                rawMaterialsTable.Rows(Me.dgRawView.CurrentRow.Index).Item("Ratio") = CDbl(recipeGoods.Good.Ratio)
                rawMaterialsTable.Rows(Me.dgRawView.CurrentRow.Index).Item("Measure") = recipeGoods.Good.Measure2
            End If
            dgRawView.Refresh()
        End If
    End Sub
End Class
End Namespace
