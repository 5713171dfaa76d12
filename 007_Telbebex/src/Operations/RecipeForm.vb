' Edits the recipe of one product: the user picks the product in tbGood, and the grid shows its
' raw materials, bound to operation.RawMaterialsTable. Picking a product that is already a recipe
' loads its rows from operation.LoadRecipe. Goods reach the grid through the GoodsForm picker, a
' typed name or a scanned barcode, and all of these paths go through AddSelectedGoods. Each move
' of the current cell recomputes the totals from Quantity and PriceIn and from the latest stored
' purchase price. SaveRecipe runs its checks and then operation.Save. Apply clears the form for
' another recipe, while Save closes it.
Imports Telbebex.Common
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Resources
Imports System.ComponentModel
Namespace Operations
Public Class RecipeForm
#Region "Private fields"
    ''' <summary>
    ''' The Recipe object that owns RawMaterialsTable. The grid binds to this table, and every row
    ''' edit in the form writes to it.
    ''' </summary>
    Private operation As Recipe
    ''' <summary>
    ''' The product whose recipe is being edited. ValidateName and IsValidRecipeName replace it, and
    ''' operation.ProductGood receives it before loading or saving.
    ''' </summary>
    Private recipeGood As TGood
    ''' <summary>
    ''' The goods catalogue used for every lookup. Several methods read its Good property right
    ''' after Find or FindByBarcode, so a search anywhere changes what Good returns.
    ''' </summary>
    Private recipeGoods As Goods
    Private dbApplication As Data.Database
    Private dbReplication As Data.Database


    Private m_Config As Setup.Configuration
    Private m_Currencies As Currency
    ''' <summary>
    ''' True when the product was chosen in the picker or passed in with a recipe account.
    ''' ValidateName then accepts it without a name lookup and keeps tbGood's text. LoadRecipe and
    ''' Apply clear it.
    ''' </summary>
    Private isRecipeHandled As Boolean
    ''' <summary>
    ''' Total from the last CalculateRecipeCost run. SaveRecipe hands it to
    ''' operation.RawMaterialsCost.
    ''' </summary>
    Private recipeCost As Double = 0
    ''' <summary>
    ''' Item passed in through SetExternalItem. An ID above 0 makes Load preselect it as the
    ''' product.
    ''' </summary>
    Private m_ExternalItem As TGood
    ''' <summary>
    ''' Set after a delete-all attempt is refused, so the remaining UserDeletingRow events of the
    ''' same deletion are cancelled too. The next key press on the grid clears it.
    ''' </summary>
    Private cannotDeleteAllRowsFlag As Boolean
#End Region

#Region "Constructor and Destructor"

    ''' <summary>
    '''  Constructor
    ''' </summary>
    ''' <param name="dbApp">  Instance of Database class</param>
    ''' <param name="dbRepl">  Instance of Database class used for replication</param>
    ''' <param name="currentConfig">  Instance of Configuration class</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal currentConfig As Setup.Configuration)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dbApplication = dbApp
        dbReplication = dbRepl
        m_Config = currentConfig

        ' The catalogue is created here but loaded only in the Load event, after the grid exists.
        recipeGoods = New Goods(dbApp, dbRepl, m_Config)

        m_Currencies = New Currency(dbApp, dbRepl, m_Config)
        m_Currencies.Load()

        operation = New Recipe(dbApplication, m_Config)

        ' Both buttons stay disabled until tbGood has non-blank text; TextChanged turns them on.
        btnSave.Enabled = False
        btnApply.Enabled = False
    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Order matters here: the stored layout is restored before LocalizeControlsByLanguage reads
    ''' Me.Width, and the table is built before InitDataGridView binds the grid to it.
    ''' </summary>
    Private Sub RecipeComplexForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        SetHelpKeyword(Me, GetResource("strHelpRecipeForm"))
        Serialization.Restore("RecipeForm.Dat", Me)
        LocalizeControlsByLanguage()

        Me.InitTable()
        Me.InitDataGridView()

        ' Lets the form paint before the catalogue load, which may be slow.
        DoEvents()

        recipeGoods.Load()

        tbGood.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        tbGood.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbGood.AutoCompleteCustomSource = recipeGoods.AutoCompleteSource

        lblCurrentCostTotal.Text = String.Format(GetResource("strCurrentCostTotal"), Format(0, "#0.00"), Currency.DefaultCurrency.Currency)

        ' For a preselected item, the name is validated, which may load its recipe, and the grid
        ' becomes writable only if validation succeeds.
        If m_ExternalItem.ID > 0 Then
            recipeGood = m_ExternalItem
            tbGood.Text = recipeGood.Name
            dgView.ReadOnly = Not ValidateName()

            ' ValidateName resets RecipeAcct, and LoadRecipe sets it again from any non-RecipeIn
            ' row. So 0 here means no recipe account was found: the name stays editable and the
            ' external ID is cleared, so Shown and Leave treat the form as a normal one.
            If recipeGood.RecipeAcct = 0 Then
                tbGood.ReadOnly = False
                isRecipeHandled = False
                m_ExternalItem.ID = 0
            Else
                tbGood.ReadOnly = True
                isRecipeHandled = True

            End If

        End If
    End Sub

    Private Sub RecipeForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The ID is still above 0 only when Load found a recipe account, so the grid gets focus
        ' only in that case.
        If m_ExternalItem.ID > 0 Then
            FocusDataGridView()
        End If
    End Sub

    ''' <summary>
    ''' F4 or Enter opens the picker, pre-searched with the typed text. A read-only name box, as for
    ''' a preselected recipe, ignores both keys.
    ''' </summary>
    Private Sub tbGood_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbGood.KeyDown
        If e.KeyCode = Keys.F4 OrElse e.KeyCode = Keys.Enter Then
            If tbGood.ReadOnly Then Return

            Busy(True)

            recipeGoods.Find(tbGood.Text, False)

            Dim gf As New Nomenclatures.GoodsForm(recipeGoods, False, True)

            gf.ShowDialog()

            If gf.DialogResult = DialogResult.OK Then
                recipeGood = recipeGoods.Good
                isRecipeHandled = True

                tbGood.Text = recipeGood.Name

                FocusDataGridView()
            End If

            gf.Dispose()
        End If

        ' Enter with a non-blank name moves to the grid even when the picker was cancelled.
        If e.KeyCode = Keys.Enter And tbGood.Text.Trim() <> String.Empty Then
            FocusDataGridView()
        End If
    End Sub


    Private Sub tbGood_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbGood.DoubleClick
        ' A double click acts like F4.
        tbGood_KeyDown(Me, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub tbGood_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles tbGood.Leave
        ' Validates only when focus moves into the grid and no item was preselected. An unresolved
        ' name leaves the grid read-only and sends focus back to tbGood.
        If m_ExternalItem.ID <= 0 AndAlso TypeOf Me.ActiveControl Is MIDataGridViewOperations Then
            dgView.ReadOnly = Not ValidateName()
        End If
    End Sub

    Private Sub tbGood_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbGood.TextChanged
        If tbGood.Text.Trim() <> String.Empty Then
            btnApply.Enabled = True
            btnSave.Enabled = True
        Else
            btnSave.Enabled = False
            btnApply.Enabled = False
        End If
    End Sub

    Private Sub RecipeForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Saves the layout to the same file that Load restores from.
        Serialization.Save("RecipeForm.Dat", Me)
    End Sub

    Private Sub RecipeComplexForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F9 is the Apply shortcut, and it works only while Apply is enabled.
        If e.KeyCode = Keys.F9 And btnApply.Enabled Then btnApply_Click(sender, New EventArgs)
    End Sub

    Private Sub RecipeForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If dgView.Columns.Count > 0 Then

            ' Cause the data grid view to refresh its column widths
            dgView.Columns(0).FillWeight += 1
            dgView.Columns(0).FillWeight -= 1
        End If
    End Sub

    Private Sub dgView_AddNewRow(ByVal sender As Object, ByVal e As EventArgs) Handles dgView.AddNewRow
        ' Adds the blank row to the bound table, then blocks further new rows until a good is
        ' placed in it. DisableInvalidRow locks every cell of that row except Name.
        AddEmptyRow()
        dgView.AllowNewRow = False

        DisableInvalidRow()
    End Sub

    ''' <summary>
    ''' dgView.CellFormatting
    ''' If the goods row should be painted as duplicate
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
        ' The flag is read from the bound row, not from the cell, so every column of a duplicate
        ' row turns red.
        If CBool(CType(dgView.Rows(e.RowIndex).DataBoundItem(), DataRowView)("PaintDuplicate")) Then e.CellStyle.ForeColor = Color.Red
    End Sub


    Private Sub dgView_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgView.CellMouseDoubleClick
        ' A double click in a cell acts like F4. dgView_OwnKeyDown ignores it outside the Name
        ' column.
        dgView_OwnKeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.CurrentCellChanged

        If dgView.CurrentCell IsNot Nothing Then
            ' Totals are recomputed on every move of the current cell, so quantity edits show up
            ' once the user leaves the cell.
            CalculateRecipeCost()

            If dgView.Columns("Measure").Index = dgView.CurrentCell.ColumnIndex Then
                Dim cbc As ComboBoxCell = DirectCast(dgView.CurrentCell, ComboBoxCell)
                ' The measure list is rebuilt for the good in the current row. Removing the
                ' handler before adding it keeps it attached once, however often the cell is
                ' revisited.
                cbc.DataSource = MeasureDataSource()
                cbc.DisplayMember = "Name"
                RemoveHandler cbc.SelectedIndexChanged, AddressOf MeasureChanged
                AddHandler cbc.SelectedIndexChanged, AddressOf MeasureChanged
            End If
            If dgView.Columns("Name").Index = dgView.CurrentCell.ColumnIndex Then
                Dim cb As TextBoxCell
                cb = CType(dgView.CurrentCell, TextBoxCell)
                ' Same remove-then-add pattern, so the Name cell raises one OwnKeyDown per key
                ' press.
                RemoveHandler cb.OwnKeyDown, AddressOf dgView_OwnKeyDown
                AddHandler cb.OwnKeyDown, AddressOf dgView_OwnKeyDown
            End If
        End If
    End Sub


    Private Sub dgView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgView.EditingControlShowing
        If TypeOf (e.Control) Is TextBox AndAlso dgView.Columns.Contains("Measure") AndAlso dgView.Columns.Contains("Quantity") Then
            If dgView.Columns("Quantity").Index = dgView.CurrentCell.ColumnIndex Then
                ' The Quantity editor switches to whole numbers when the row's current measure is
                ' a whole-number measure.
                CType(dgView.Columns("Quantity"), MIDataGridViewTextBoxColumn).IsWholeNumber = HasWholeNumberMeasure(dgView.Rows(dgView.CurrentCell.RowIndex).Cells("Measure").Value.ToString())
            End If
        End If
    End Sub

    Private Sub dgView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgView.DataError
        ' Prevent System.FormatException in MITextBox
        e.Cancel = False
    End Sub

    Private Sub dgView_OwnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgView.OwnKeyDown
        ' Only the Name column takes good input.
        If dgView.CurrentCell.ColumnIndex <> dgView.Columns("Name").Index Then
            Return
        End If

        Dim bIsBarcode As Boolean
        Dim entered_text As String = String.Empty
        Dim entered_barcode As String = String.Empty
        Dim entered_barcode_quantity As Double = 1.0

        If Not dgView.EditingControl Is Nothing Then
            entered_text = dgView.EditingControl.Text

            If e.KeyCode = Keys.Enter Then
                ' if we have pressed enter and we are expecting barcode in current cell
                If Not dgView.CurrentCell.Tag Is Nothing Then
                    ' try to detect barcode
                    ' flush local keybuffer
                    For Each c As Char In dgView.CurrentCell.Tag.ToString()
                        bIsBarcode = BarCodeDetect(Strings.Asc(c), entered_barcode)
                    Next
                    ' also clear the tag after we've done
                    dgView.CurrentCell.Tag = Nothing
                End If
            End If
        End If

        ' try to detect barcode
        bIsBarcode = BarCodeDetect(e.KeyCode, entered_barcode)

        ' The name bound to the row before any change. Enter compares typed text against it so
        ' that re-entering the same name does not rewrite the row.
        Dim currentName As String = CStr(CType(dgView.CurrentRow.DataBoundItem(), DataRowView)("Name"))

        ' detect keys
        Select Case e.KeyCode
            Case Keys.F4

                Busy(True)

                ' Pre-searches the catalogue with the cell's value so the picker opens on the
                ' matching goods. Every good chosen there is added from the current row onward.
                recipeGoods.Find(CStr(dgView.CurrentCell.Value), False)

                Dim gf As New Nomenclatures.GoodsForm(recipeGoods, True, True)

                If gf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    AddSelectedGoods(gf.SelectedNomenclatures)
                End If

                Busy(False)

                e.Handled = True

            Case Keys.Enter
                ' Characters typed before the barcode are read as a quantity. For example, 10
                ' typed characters with an 8-character barcode parse the first 2. A parsed 0
                ' becomes 1, and 250 becomes 100.
                If bIsBarcode AndAlso entered_text.Length >= entered_barcode.Length Then
                    ' scanner sends additional characters as prefix, and defined as barcode
                    ' before barcode itself, with value of quantity
                    MINumericParse(entered_text.Substring(0, entered_text.Length - entered_barcode.Length), entered_barcode_quantity)
                    If entered_barcode_quantity = 0 Then entered_barcode_quantity = 1.0
                    If entered_barcode_quantity > 100 Then entered_barcode_quantity = 100.0
                End If

                ' real barcode of products has been entered
                If bIsBarcode AndAlso recipeGoods.FindByBarcode(entered_barcode) Then
                    ' A known barcode with a nonzero WeightQtty uses that weight and ignores the
                    ' prefix quantity.
                    If recipeGoods.Good.WeightQtty <> 0 Then
                        AddSelectedGoods(recipeGoods.Good, recipeGoods.Good.WeightQtty)
                    Else
                        AddSelectedGoods(recipeGoods.Good, entered_barcode_quantity)
                    End If
                ElseIf bIsBarcode Then
                    ' real barcode is entered, but barcode is not found
                    Dim gf As New Nomenclatures.GoodsForm(recipeGoods, True, True)

                    If gf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        AddSelectedGoods(gf.SelectedNomenclatures)
                    End If
                Else
                    ' Plain text that finds a good adds it with quantity 0. If the text equals the
                    ' row's current name, nothing changes and the method returns early.
                    If recipeGoods.Find(entered_text, False) = Nomenclatures.INomenclature.SearchResultsType.ssFound Then
                        If currentName <> entered_text Then
                            AddSelectedGoods(recipeGoods.Good, 0)
                        Else
                            Busy(False)
                            Return
                        End If

                    Else
                        Dim gf As New Nomenclatures.GoodsForm(recipeGoods, True, True)

                        If gf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            AddSelectedGoods(gf.SelectedNomenclatures)
                        End If
                    End If
                End If

                Busy(False)
                e.Handled = True
        End Select

    End Sub

    Private Sub dgView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgView.KeyDown
        ' Any key press on the grid clears the flag, so a new delete attempt is checked again.
        cannotDeleteAllRowsFlag = False
    End Sub

    Private Sub dgView_UserDeletingRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgView.UserDeletingRow
        If cannotDeleteAllRowsFlag Then
            e.Cancel = True
        Else
            ' When every row is selected, a warning appears once and the delete is cancelled. The
            ' flag then cancels the deletes of the other selected rows without more messages.
            If dgView.Rows.Count = dgView.SelectedRows.Count Then
                'The grid should contain at least one row (the blank one). 
                'Also, do not allow the end user deleting all rows at once.
                MIMessageBox.Show(GetResource("strCannotDelete"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                cannotDeleteAllRowsFlag = True
                e.Cancel = True
            End If

            ' Re-enables the new row after a delete, since the deleted row may have been the blank
            ' one.
            dgView.AllowNewRow = True
        End If
    End Sub


    Private Sub dgView_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellEnter
        If dgView.CurrentCell.ColumnIndex = dgView.Columns("Name").Index Then
            ' Pairs with the Pop in CellLeave, so each entry into a Name cell adds exactly one
            ' entry to ControlOnFocus.
            DataGridViewControlOnFocusPush(dgView.CurrentCell)
        End If
    End Sub

    Private Sub dgView_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellLeave
        If dgView.CurrentCell.ColumnIndex = dgView.Columns("Name").Index AndAlso ControlOnFocus.Count > 0 Then
            ControlOnFocus.Pop()
        End If
    End Sub

#End Region

#Region "Private members"

    ''' <summary>
    ''' Localize Buttons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalizeControlsByLanguage()
        ' Only Bulgarian changes the layout: the three buttons become 85 wide and sit 105 from the
        ' form's right edge. Every other language keeps the designer layout.
        Select Case m_Config.Language
            Case CommonModule.TLanguage.Bulgarian

                Dim location As Integer = Me.Width - 105
                btnSave.Width = 85
                btnCancel.Width = 85
                btnApply.Width = 85
                btnSave.Location = New Point(location, btnSave.Location.Y)
                btnCancel.Location = New Point(location, btnCancel.Location.Y)
                btnApply.Location = New Point(location, btnApply.Location.Y)
        End Select
    End Sub

    Private Sub InitTable()
        ' The table gets one blank row so the grid has a line to type into.
        operation.InitRawMaterialsTable()
        AddEmptyRow()
    End Sub

    Private Sub AddEmptyRow()
        operation.RawMaterialsTable.Rows.Add()
    End Sub

    Private Sub InitDataGridView()
        Dim col As DataGridViewColumn

        ' Columns bind through DataPropertyName. Other methods look columns up by Name, so the
        ' names Name, Measure and Quantity must stay as they are. FillWeights give relative widths
        ' of 6:65:18:20:20:20.
        col = New MIDataGridViewOperationsTextBoxColumn
        col.DataPropertyName = "RowNumber"
        col.Name = "RowNumber"
        col.HeaderText = GetResource("strNo")
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.FillWeight = 6
        dgView.Columns.Add(col)

        col = New MIDataGridViewOperationsTextBoxColumn
        col.HeaderText = GetResource("strSortItem")
        col.DataPropertyName = "Name"
        col.Name = "Name"
        col.FillWeight = 65
        dgView.Columns.Add(col)

        col = New MIDataGridViewOperationsComboBoxColumn
        col.HeaderText = GetResource("strHeaderMeasure")
        col.Name = "Measure"
        col.DataPropertyName = "Measure"
        col.FillWeight = 18
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn(True)
        col.HeaderText = GetResource("strSortQtty")
        col.DataPropertyName = "Quantity"
        col.Name = "Quantity"
        col.DefaultCellStyle.Format = m_Config.StringFormatQuantity
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.FillWeight = 20
        dgView.Columns.Add(col)

        ' PriceIn and RowAmount are read-only because CalculateRecipeCost computes RowAmount and
        ' the good supplies PriceIn.
        col = New MIDataGridViewTextBoxColumn(True)
        col.HeaderText = GetResource("strDeliveryPrice")
        col.DataPropertyName = "PriceIn"
        col.Name = "PriceIn"
        col.ReadOnly = True
        col.DefaultCellStyle.Format = m_Config.StringFormatPrice
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.FillWeight = 20
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn
        col.ReadOnly = True
        col.DataPropertyName = "RowAmount"
        col.Name = "RowAmount"
        col.HeaderText = GetResource("strRPTValue")
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.FillWeight = 20
        col.DefaultCellStyle.Format = CommonModule.GetSumFormatByCountry(m_Config.Country)
        dgView.Columns.Add(col)


        ' With auto-generation off, the table's other columns stay hidden; they include ID, Ratio,
        ' PriceOut, CurrentPriceIn and PaintDuplicate.
        dgView.AutoGenerateColumns = False
        dgView.DataSource = operation.RawMaterialsTable

        DataGridViewSetColumnHeadersWidth(dgView, False)
    End Sub

    Private Function ValidateName() As Boolean
        ' Accepts when the product already has an ID, when the typed name is found, or when the
        ' picker chose it. OrElse short-circuits, so IsValidRecipeName runs and replaces
        ' recipeGood only when the ID is 0 or less.
        If recipeGood.ID > 0 OrElse IsValidRecipeName(tbGood.Text) OrElse isRecipeHandled Then
            ' Unless the product came from the picker, the typed text is replaced with the
            ' catalogue's name.
            If Not isRecipeHandled Then
                tbGood.Text = recipeGood.Name
            End If
            operation.ProductGood = recipeGood
            recipeGood.RecipeAcct = 0

            ' A recipe product is valid only if LoadRecipe succeeds. Any other product is accepted
            ' with its table as it is.
            If recipeGood.IsRecipe Then
                Busy(True)

                If LoadRecipe() Then
                    dgView.AllowNewRow = True

                    Return True
                End If

                Busy(False)
            Else
                Return True
            End If
        Else
            ' On failure the product becomes the catalogue's current Good with a blank name, and
            ' focus returns to tbGood.
            recipeGood = recipeGoods.Good
            recipeGood.Name = String.Empty
            recipeGood.RecipeAcct = 0
        End If

        tbGood.Focus()
        Return False
    End Function

    ''' <summary>
    ''' Find recipe by name
    ''' </summary>
    ''' <param name="recipeName">Recipe name to find</param>
    ''' <returns>True if recipe found</returns>
    ''' <remarks></remarks>
    Private Function IsValidRecipeName(ByVal recipeName As String) As Boolean
        ' Any exception is reported and the result is False. recipeGood is then left as it was
        ' before the call.
        Try
            If recipeGoods.Find(recipeName, False) = INomenclature.SearchResultsType.ssFound Then
                recipeGood = recipeGoods.Good
                recipeGood.RecipeAcct = 0

                Return True
            Else
                recipeGood = recipeGoods.Good
                recipeGood.Name = String.Empty
                recipeGood.RecipeAcct = 0

                Return False
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "RecipeForm.IsValidRecipeName", "")
        End Try

        Return False
    End Function

    Private Function LoadRecipe() As Boolean
        Dim recipe As DataTable
        Dim member As DataRow
        Dim row As DataRow

        recipe = operation.LoadRecipe(recipeGood.ID)
        isRecipeHandled = False

        For Each member In recipe.Rows
            ' RecipeIn rows become material rows. Any other row sets the product's recipe account,
            ' and the last such row wins.
            If CInt(member("OperType")) = CInt(TOperType.RecipeIn) Then
                row = operation.RawMaterialsTable.NewRow
                row("ID") = member("GoodID")
                row("Name") = member("GoodName")
                row("OriginalGoodName") = member("GoodName")
                row("Measure") = member("GoodMeasure")
                row("Ratio") = 1
                row("Quantity") = member("Qtty")
                row("PriceIn") = member("goodPriceIn")
                row("PriceOut") = member("goodPriceOut")
                row("PaintDuplicate") = False
                row("PriceDisparity") = False
                operation.RawMaterialsTable.Rows.Add(row)
            Else
                recipeGood.RecipeAcct = CInt(member("Acct"))
            End If
        Next

        ' A recipe with no materials gets no account and one blank row to type into.
        If operation.RawMaterialsTable.Rows.Count <= 0 Then
            recipeGood.RecipeAcct = 0
            AddEmptyRow()
        End If

        tbGood.Text = recipeGood.Name
        ' Current prices are filled before the cost so that the current-cost total uses them.
        FillMaterialsCurrentPrice()

        CalculateRecipeCost()

        Return True
    End Function

    Protected Sub AddSelectedGoods(ByVal goodToAdd As TGood, ByVal qtty As Double)
        ' Wraps a single good so that it goes through the list overload.
        Dim tmplist As New ArrayList
        tmplist.Add(goodToAdd)
        AddSelectedGoods(tmplist, qtty)
    End Sub

    ''' <summary>
    ''' Starts at the current grid row, whose index is used as the table row index. Existing rows
    ''' are overwritten in order and rows are appended once past the end. For example, with the
    ''' current row at 2 of 4 and 3 goods chosen, rows 2 and 3 are edited and one row is added.
    ''' </summary>
    Private Sub AddSelectedGoods(ByVal goodsRows As ArrayList, Optional ByVal qtty As Double = 0)
        Dim row As DataRow
        Dim op_d As New OperationData
        Dim currentRow As Integer = dgView.CurrentRow.Index
        Dim currentRowNumber As Integer

        currentRowNumber = CInt(operation.RawMaterialsTable.Rows(currentRow)("RowNumber"))

        For Each item As TGood In goodsRows

            If currentRow <= operation.RawMaterialsTable.Rows.Count - 1 Then 'Edit row
                operation.RawMaterialsTable.Rows(currentRow).BeginEdit()
                operation.RawMaterialsTable.Rows(currentRow)("ID") = item.ID
                operation.RawMaterialsTable.Rows(currentRow)("Name") = item.Name
                operation.RawMaterialsTable.Rows(currentRow)("OriginalGoodName") = item.Name
                operation.RawMaterialsTable.Rows(currentRow)("Measure") = item.Measure1
                operation.RawMaterialsTable.Rows(currentRow)("Ratio") = 1
                operation.RawMaterialsTable.Rows(currentRow)("Quantity") = qtty
                operation.RawMaterialsTable.Rows(currentRow)("PriceIn") = item.PriceIn
                operation.RawMaterialsTable.Rows(currentRow)("PriceOut") = item.PriceOut2
                ' An edited row is checked against the others by excluding the starting row's
                ' RowNumber. An appended row is checked against the whole table before it is
                ' added.
                operation.RawMaterialsTable.Rows(currentRow)("PaintDuplicate") = CheckForDuplicatedGoods(item.ID, currentRowNumber)
                operation.RawMaterialsTable.Rows(currentRow).EndEdit()
            Else 'Add row
                row = operation.RawMaterialsTable.NewRow

                row("ID") = item.ID
                row("Name") = item.Name
                row("OriginalGoodName") = item.Name
                row("Measure") = item.Measure1
                row("Ratio") = 1
                row("Quantity") = qtty
                row("PriceIn") = item.PriceIn
                row("PriceOut") = item.PriceOut2
                row("PaintDuplicate") = CheckForDuplicatedGoods(item.ID)
                operation.RawMaterialsTable.Rows.Add(row)
            End If

            currentRow += 1
        Next

        ' Unlocks the cells locked by DisableInvalidRow, moves the user into Quantity and allows a
        ' new row again.
        RestoreInvalidRow()
        FocusOnCell("Quantity")
        dgView.AllowNewRow = True

        FillMaterialsCurrentPrice()

    End Sub

    Protected Sub FocusOnCell(ByVal colName As String)
        ' Selects the named column in the current row and opens it for editing.
        dgView.CurrentCell = dgView.Rows(dgView.CurrentRow.Index).Cells(colName)
        dgView.CurrentCell.Selected = True
        dgView.BeginEdit(False)
    End Sub

    Private Function MeasureDataSource() As Object
        Dim dt As New DataTable("measure")
        Dim dr As DataRow
        Dim ID As Integer = CInt(operation.RawMaterialsTable.Rows(dgView.CurrentRow.Index).Item("ID"))

        dt.Columns.Add("Name")

        ' Lists Measure1, plus Measure2 when Measure2 is not blank and differs. A good that is not
        ' found, such as a blank row with ID 0, gets only the resource measure. This Find changes
        ' recipeGoods.Good.
        If (recipeGoods.Find(CLng(ID)) = Nomenclatures.INomenclature.SearchResultsType.ssFound) Then
            dr = dt.NewRow()
            dr("Name") = recipeGoods.Good.Measure1
            dt.Rows.Add(dr)

            If recipeGoods.Good.Measure1 IsNot Nothing OrElse recipeGoods.Good.Measure2 IsNot Nothing Then
                If recipeGoods.Good.Measure2.Trim() <> String.Empty AndAlso recipeGoods.Good.Measure1 <> recipeGoods.Good.Measure2 Then
                    dr = dt.NewRow()
                    dr("Name") = recipeGoods.Good.Measure2
                    dt.Rows.Add(dr)
                End If
            End If
        Else
            dr = dt.NewRow()
            dr("Name") = GetResource("strMeasureNumber")
            dt.Rows.Add(dr)
        End If

        Return dt.DefaultView
    End Function

    Private Sub DisableInvalidRow()
        For i As Integer = 0 To dgView.Columns.Count - 1
            If dgView.Columns("Name").Index <> i Then
                ' Saves each cell's ReadOnly state in its Tag before locking it, so
                ' RestoreInvalidRow can put the state back.
                dgView.Rows(dgView.Rows.Count - 1).Cells(i).Tag = dgView.Rows(dgView.Rows.Count - 1).Cells(i).ReadOnly
                dgView.Rows(dgView.Rows.Count - 1).Cells(i).ReadOnly = True
            End If
        Next
    End Sub

    Private Sub RestoreInvalidRow()
        Dim aCell As DataGridViewCell

        For i As Integer = 0 To dgView.Columns.Count - 1
            aCell = dgView.CurrentRow.Cells(i)
            ' Only cells whose Tag holds a saved value are restored.
            If Not (aCell.Tag Is Nothing) Then
                aCell.ReadOnly = CBool(aCell.Tag)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Check for duplicated Goods
    ''' </summary>
    ''' <param name="goodID">Good ID to check</param>
    ''' <returns>True if duplicated else false</returns>
    ''' <remarks></remarks>
    Private Function CheckForDuplicatedGoods(ByVal goodID As Integer) As Boolean
        Dim order As New DataView(operation.RawMaterialsTable)

        ' Called before the new row is added, so any match is another row.
        order.RowFilter = "ID = " & goodID
        CheckForDuplicatedGoods = order.Count > 0
        order.Dispose()
    End Function

    ''' <summary>
    ''' Check for duplicated goods by ID but exclude check for given row number
    ''' ID and RowNumber must be all true to return true for duplicate
    ''' </summary>
    ''' <param name="goodID">Good ID to check</param>
    ''' <param name="exceptRowNumber">RowNumber to exclude from check</param>
    ''' <returns>True if duplicated else false</returns>
    ''' <remarks></remarks>
    Private Function CheckForDuplicatedGoods(ByVal goodID As Integer, ByVal exceptRowNumber As Integer) As Boolean
        Dim order As New DataView(operation.RawMaterialsTable)

        ' Excludes the row being edited, found by its RowNumber, so a good does not count as a
        ' duplicate of itself.
        order.RowFilter = "(RowNumber <> " & exceptRowNumber & ") AND (ID = " & goodID & ")"
        CheckForDuplicatedGoods = order.Count > 0
        order.Dispose()
    End Function

    Private Sub CalculateRecipeCost()
        Dim total As Double = 0.0
        Dim currentPriceTotal As Double = 0.0
        Dim rowAmount As Double

        For Each row As DataRow In operation.RawMaterialsTable.Rows
            ' Each amount is rounded to 2 decimals before it is added to the total. For example,
            ' Quantity 3 and PriceIn 2.5 give RowAmount 7.50. The current-cost total uses the same
            ' quantities with CurrentPriceIn and is only displayed, never stored.
            rowAmount = MIRound(CDbl(row("Quantity")) * CDbl(row("PriceIn")), 2)

            total += rowAmount

            currentPriceTotal += MIRound(CDbl(row("Quantity")) * CDbl(row("CurrentPriceIn")), 2)

            row("RowAmount") = rowAmount
        Next

        recipeCost = total

        lblTotal.Text = String.Format(GetResource("strTotalValue"), Format(total, "#0.00"), Currency.DefaultCurrency.Currency)
        lblCurrentCostTotal.Text = String.Format(GetResource("strCurrentCostTotal"), Format(currentPriceTotal, "#0.00"), Currency.DefaultCurrency.Currency)
    End Sub

    Private Sub FillMaterialsCurrentPrice()
        For Each row As DataRow In operation.RawMaterialsTable.Rows
            ' Runs one database query per row.
            row("CurrentPriceIn") = GetMaterialCurrentPrice(CInt(row("ID")))
        Next
    End Sub

    Private Function GetMaterialCurrentPrice(ByVal itemID As Integer) As Double
        Try
            ' Finds the most recent purchase price of the good from delivery, refund and
            ' production-output operations, newest Date first. The arguments fill the ?
            ' placeholders in order.
            Dim sql As String = _
                "SELECT TOP 1 PriceIn " + _
                "FROM operations " + _
                "WHERE OperType IN (?, ?, ?) AND GoodID = ? " + _
                "ORDER BY [Date] DESC"

            Dim scalarValue As Object = dbApplication.ExecuteScalar(sql, _
                 CInt(TOperType.Delivery), CInt(TOperType.Refund), CInt(TOperType.ProductionOut), itemID)

            ' No match or any error gives 0, so a missing price counts as zero cost.
            If scalarValue Is Nothing Then
                Return 0.0
            Else
                Return CDbl(scalarValue)
            End If
        Catch ex As Exception
            Return 0.0
        End Try
    End Function

    Private Sub FocusDataGridView()
        Try
            dgView.Focus()
            ' Opens the first row's Name cell for editing. Failures, such as an empty grid, are
            ' ignored.
            dgView.CurrentCell = dgView.Rows(0).Cells("Name")
            dgView.CurrentCell.Selected = True
            dgView.BeginEdit(False)
        Catch
            'DoNothing
        End Try
    End Sub

    Private Function SaveRecipe() As Boolean
        ' The product and catalogue are set first so operation.Validate checks the current state.
        operation.ProductGood = recipeGood
        operation.RecipeGoods = recipeGoods

        If Not operation.Validate() Then
            MIMessageBox.Show(operation.InvalidMessage, GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            tbGood.Focus()

            Return False
        End If

        If tbGood.Text.Trim() = String.Empty Then
            MIMessageBox.Show(GetResource("strRecipeNoGoodName"), GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            tbGood.Focus()

            Return False
        End If

        ' The name must still resolve in the catalogue, not just be non-blank.
        If recipeGoods.Search(tbGood.Text) = INomenclature.SearchResultsType.ssNothing Then
            MIMessageBox.Show(GetResource("strRecipeNoGoodName"), GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            tbGood.Focus()

            Return False
        End If

        'check for empty raw meterial row
        If CInt(operation.RawMaterialsTable.Rows(0)("ID")) = 0 Then
            MIMessageBox.Show(GetResource("strRecipeEmptyRaw"), GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)

            dgView.CurrentCell = dgView.Rows(0).Cells(0)
            dgView.Focus()

            Return False
        End If

        'check for duplicates and recursion
        For j As Integer = 0 To operation.RawMaterialsTable.Rows.Count - 1
            'check for duplicate
            If CInt(operation.RawMaterialsTable.Rows(j)("ID")) = recipeGood.ID And recipeGood.ID > 0 Then
                MIMessageBox.Show(GetResStringWithParams(GetResource("strDuplicateGood"), recipeGood.Name), GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                FocusDataGridView()

                Return False
            End If

            'check for recursion
            If operation.CheckForRecursion(CInt(operation.RawMaterialsTable.Rows(j)("ID"))) Then
                MIMessageBox.Show(GetResStringWithParams(GetResource("strRecurseGood"), recipeGood.Name), GetResource("strSaveRecipe"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                FocusDataGridView()

                Return False
            End If
        Next

        ' Save raw material table as new recipe
        If m_Config.WarningSaveChanges AndAlso MIMessageBox.Show(GetResource("strSaveOper"), Me.Text, MIMessageBox.MIMessageBoxButtons.YesNoCancel, MIMessageBox.MIMessageBoxIcon.Question, MIMessageBox.MessageBoxDefaultButtonEx.Button2) <> MIMessageBox.DialogResult.Yes Then
            Return False
        End If

        operation.RawMaterialsCost = recipeCost

        Return operation.Save()
    End Function

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
        ' Taking focus away from the grid ends any cell edit before SaveRecipe reads the table.
        ' The F9 shortcut goes through this path too.
        btnApply.Focus()

        If SaveRecipe() Then

            Busy(True)

            tbGood.Text = String.Empty
            ' Clears the product state so the next name typed starts a new recipe.
            recipeGood.ID = 0
            recipeGood.Name = String.Empty
            recipeGood.RecipeAcct = 0
            isRecipeHandled = False


            operation.ResetAutoIncrementColumn()
            AddEmptyRow()


            btnSave.Enabled = False
            btnApply.Enabled = False

            ' Reloads the catalogue after saving, with autocomplete reloading switched off during
            ' the load and back on after it.
            recipeGoods.ReloadAutoCompleteSource = False
            recipeGoods.Load()
            recipeGoods.ReloadAutoCompleteSource = True
            tbGood.Focus()

            Busy(False)
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If SaveRecipe() Then
            ' Closes with OK only when the save succeeded; a failed save leaves the form open.
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Protected Overridable Sub MeasureChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)
        Dim id As Integer
        If dgView.Columns.Contains("Quantity") Then
            ' A whole-number measure rounds the quantity to even, so 2.5 becomes 2 and 3.5 becomes
            ' 4.
            If HasWholeNumberMeasure(e.ComboItem) Then
                CType(dgView.CurrentRow.DataBoundItem(), DataRowView)("Quantity") = Math.Round(CDbl(dgView.Rows(dgView.CurrentCell.RowIndex).Cells("Quantity").Value), MidpointRounding.ToEven)
            End If
        End If

        id = CInt(CType(dgView.CurrentRow.DataBoundItem(), DataRowView)("ID"))

        ' For a good with a nonzero Ratio, any measure other than Measure1 (compared without case)
        ' stores the good's Ratio and Measure2. Choosing Measure1 stores Ratio 1.
        If (recipeGoods.Find(CLng(id)) = Nomenclatures.INomenclature.SearchResultsType.ssFound) AndAlso recipeGoods.Good.Ratio <> 0 Then
            If e.ComboItem.ToLowerInvariant() <> recipeGoods.Good.Measure1.ToLowerInvariant() Then
                operation.RawMaterialsTable.Rows(dgView.CurrentRow.Index)("Ratio") = CDbl(recipeGoods.Good.Ratio)
                operation.RawMaterialsTable.Rows(dgView.CurrentRow.Index)("Measure") = recipeGoods.Good.Measure2
            Else
                operation.RawMaterialsTable.Rows(dgView.CurrentRow.Index)("Ratio") = 1
                operation.RawMaterialsTable.Rows(dgView.CurrentRow.Index)("Measure") = recipeGoods.Good.Measure1
            End If
            dgView.Refresh()
        End If
    End Sub

    Public Sub SetExternalItem(ByVal item As TGood)
        ' Must be called before the form loads for Load to preselect the item.
        m_ExternalItem = item
    End Sub

#End Region

End Class
End Namespace
