' Edits a custom production document in two bound grids: materials that are consumed and products
' that are made, each with an optional lots grid that shows the lot rows of the current item row.
' All edits go into one ProductionCustom object, which holds the configuration, the database
' handles and both datasets. Grid events write into its rows, then call CalculateProductsPriceIn
' and RefreshSummaryLabels. The operator lock mode is set in the constructor, before Load runs,
' and decides which header fields are prefilled and which can be edited. Saving validates the
' document, asks for a print action, saves, prints and clears the form. Closing writes the column
' fill weights to a file that the next Load reads back.
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.ControlsArrow
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Nomenclatures.BarcodeSearchProvider
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Setup.Configuration
Imports Telbebex.Common.Delegates
Imports Telbebex.Common.Serialization
Namespace Operations
''' <summary>
''' Form for the document: location and operator header boxes, the materials and products grids with
''' their lots grids, and the note, recipe, refresh, save and cancel buttons.
''' </summary>
Public Class ProductionCustomForm
	#Region "Fields"

	''' <summary>
	''' The document being edited: configuration, database handles, the materials and products
	''' datasets, and the location and operator IDs; nearly every handler reads or writes through
	''' it.
	''' </summary>
	Private m_productionCustom As ProductionCustom

	''' <summary>
	''' Lookup lists built in InitializeLists; m_items is reloaded with the location ID each time a
	''' location is accepted or Refresh is pressed.
	''' </summary>
	Private m_location As Nomenclatures.Objects
	Private m_users As Nomenclatures.Users
	Private m_items As Nomenclatures.Goods
	Private m_currency As Nomenclatures.Currency

	''' <summary>
	''' Set once by LoadOperatorLockMode. Off leaves both header boxes editable, Set fixes the
	''' operator to the active user, and ReadOnly fixes both boxes from the configured object.
	''' </summary>
	Private operatorLock As Common.CommonModule.OperatorLockMode
	''' <summary>
	''' Copy of Config.Lot; only the materials grid uses it to split a quantity across lots.
	''' </summary>
	Private splitByLots As Boolean

	''' <summary>
	''' Set to True by FocusOnDataGridView once the header passes validation; when
	''' WarningSaveChanges is also on, FormClosing asks before closing. Failed validation and
	''' ClearControls reset it.
	''' </summary>
	Protected closingFlag As Boolean = False
	''' <summary>
	''' DataGridView raises UserDeletingRow once for each selected row, so these flags carry the
	''' first answer over to the events that follow; every KeyDown clears the first two before a new
	''' deletion starts.
	''' </summary>
	Private deletingRowsFlag As Boolean
    Private isDeletionConfirmed As Boolean
    Private cannotDeleteAllRowsFlag As Boolean
	''' <summary>
	''' Saved fill weights keyed by DataPropertyName, taken from the grid Tags after Restore; they
	''' stay Nothing when no saved layout exists, and GetColumnWeight then returns the defaults.
	''' </summary>
	Private htColumnsWidthMaterials As Hashtable
	Private htColumnsWidthProducts As Hashtable

	#End Region

    #Region "Constructor"

    ''' <summary>
    ''' Builds only the controls; the document object and the lookup lists are created by the
    ''' overload that takes databases.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

	''' <summary>
	''' The order matters: InitializeLists needs the databases and configuration of the new
	''' ProductionCustom, and LoadConfiguration must run before Load so that FillOperationFields and
	''' ValidateOperationFields see the final operatorLock.
	''' </summary>
	Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration)

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call.
		m_productionCustom = New ProductionCustom(dbApp, dbRepl, currentConfig)

		InitializeLists()
		LoadConfiguration()
		' Only the products table raises the total used for lblTotalAmount; materials totals do
		' not change that label.
		AddHandler m_productionCustom.ProductsDataSet.CustomProduction.TotalAmountChanged, AddressOf dgProducts_TotalAmountChanged
	End Sub

	#End Region

	#Region "Operation fields events"

	''' <summary>
	''' Down moves to the operator box. F4 always opens the picker, while Enter accepts a single
	''' match directly and opens the picker otherwise. Accepting a location stores its ID, applies
	''' its price group, reloads goods for it and moves focus on.
	''' </summary>
	Private Sub tbLocation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbLocation.KeyDown
		Select Case e.KeyCode
			Case Keys.Down
				tbOperator.Focus()
			Case Keys.F4
				Busy(True)
				' The list is searched with the typed text first, so the dialog opens on that
				' search.
				m_location.Find(tbLocation.Text.Trim(), False)
				Dim objectsForm As New Nomenclatures.ObjectsForm(m_location, False, True)

				If objectsForm.ShowDialog() = DialogResult.OK Then
					tbLocation.Text = m_location.Object.Name
					m_productionCustom.LocationID = m_location.Object.ID
					' SetDisplayPriceOut looks the location up by LocationID, so it has to run
					' after the ID is stored; the goods reload then uses the same ID.
					SetDisplayPriceOut()
					m_items.Load(m_productionCustom.LocationID, 0, False)
					' Under OperatorLockSet the operator box is disabled by FillOperationFields,
					' so focus skips straight to the materials grid.
					If (operatorLock = OperatorLockMode.OperatorLockSet) Then
						dgMaterials.Focus()
					Else
						tbOperator.Focus()
					End If
				End If

				objectsForm.Dispose()
				Busy(False)
			Case Keys.Enter
				Busy(True)
				' Only SingleRowFound is accepted without a dialog; no match or several matches
				' fall through to the picker.
				If m_location.Find(tbLocation.Text.Trim(), False) = Nomenclatures.INomenclature.SearchResultsType.SingleRowFound Then
					tbLocation.Text = m_location.Object.Name
					m_productionCustom.LocationID = m_location.Object.ID
					SetDisplayPriceOut()
					m_items.Load(m_productionCustom.LocationID, 0, False)
					If (operatorLock = OperatorLockMode.OperatorLockSet) Then
						dgMaterials.Focus()
					Else
						tbOperator.Focus()
					End If
				Else
					Dim objectsForm As New Nomenclatures.ObjectsForm(m_location, False, True)

					If objectsForm.ShowDialog() = DialogResult.OK Then
						tbLocation.Text = m_location.Object.Name
						m_productionCustom.LocationID = m_location.Object.ID
						SetDisplayPriceOut()
						m_items.Load(m_productionCustom.LocationID, 0, False)
						If (operatorLock = OperatorLockMode.OperatorLockSet) Then
							dgMaterials.Focus()
						Else
							tbOperator.Focus()
						End If
					End If
					objectsForm.Dispose()
				End If
				Busy(False)
		End Select
	End Sub

	''' <summary>
	''' Same flow as the location box. When the box is empty, the list is positioned on the active
	''' user, so the picker opens on them.
	''' </summary>
	Private Sub tbOperator_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbOperator.KeyDown
		Select Case e.KeyCode
			Case Keys.Up
                tbLocation.Focus()
			Case Keys.Down
				dgMaterials.Focus()
			Case Keys.F4
				Busy(True)
				If tbOperator.Text.Trim <> String.Empty Then
					m_users.Find(tbOperator.Text.Trim(), False)
				Else
                    m_users.Find(m_users.ActiveUserID)
				End If
                Dim usersForm As New Nomenclatures.UsersForm(m_users, False, True)

                If usersForm.ShowDialog = DialogResult.OK Then
                    tbOperator.Text = m_users.User.Name
                    m_productionCustom.OperatorID = m_users.User.ID
					dgMaterials.Focus()
				End If

                usersForm.Dispose()
				Busy(False)
			Case Keys.Enter
				Busy(True)
                ' A single match is accepted at once; any other result repeats the F4 path,
                ' searching again by text or by the active user.
                If m_users.Find(tbOperator.Text.Trim(), False) = Nomenclatures.INomenclature.SearchResultsType.SingleRowFound Then
                    tbOperator.Text = m_users.User.Name
                    m_productionCustom.OperatorID = m_users.User.ID
					dgMaterials.Focus()
                Else
                    If tbOperator.Text.Trim <> String.Empty Then
                        m_users.Find(tbOperator.Text.Trim(), False)
                    Else
                        m_users.Find(m_users.ActiveUserID)
                    End If
                    Dim usersForm As New Nomenclatures.UsersForm(m_users, False, True)

                    If usersForm.ShowDialog = DialogResult.OK Then
                        tbOperator.Text = m_users.User.Name
                        m_productionCustom.OperatorID = m_users.User.ID
                        dgMaterials.Focus()
                    End If

                    usersForm.Dispose()
                End If
				Busy(False)
		End Select
	End Sub

	''' <summary>
	''' Runs when focus moves from a header box into one of the operation grids. On success the
	''' caret goes to row 0 ItemName and closingFlag becomes True. On failure
	''' ValidateOperationFields has already locked the grids and refocused the bad box.
	''' </summary>
	Private Sub OperationFields_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLocation.Leave, _
		tbOperator.Leave
		If TypeOf Me.ActiveControl Is Controls.MIDataGridViewOperations Then
			Dim activeDataGridView As Controls.MIDataGridViewOperations = CType(Me.ActiveControl, Controls.MIDataGridViewOperations)
			If ValidateOperationFields() Then
				FocusOnDataGridView(activeDataGridView)
			End If
		End If
	End Sub

	#End Region

	#Region "Form events"

    ''' <summary>
    ''' InitFormControls must come first because the column builders read the restored weights.
    ''' Columns must exist before binding, and binding adds the empty row 0 that
    ''' ValidateOperationFields reads when FillOperationFields runs it under ReadOnly lock.
    ''' </summary>
    Private Sub ProductionCustomForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		InitFormControls()
		InitializeCustomProductionDataGridViews()
		InitializeProductionLotsDataGridViews()
		BindProductionDataGridViews()
		InitAutoComplete()
		FillOperationFields()
		SetNoteButtonFont()

		' set programatically
		Me.dgMaterials.AllowNewRow = False
        Me.dgProducts.AllowNewRow = False

		RefreshSummaryLabels()

		dgMaterialsLots.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

		' FillWeight follows the preferred header width. MinimumWidth ends at 5, because the
		' second assignment replaces the width from displayed cells.
		For Each col As DataGridViewColumn In dgMaterialsLots.Columns
			col.FillWeight = col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.ColumnHeader, True)
			col.MinimumWidth = col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.DisplayedCells, True)
			col.MinimumWidth = 5
		Next col

		dgProductsLots.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

		For Each col As DataGridViewColumn In dgProductsLots.Columns
			col.FillWeight = col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.ColumnHeader, True)
			col.MinimumWidth = col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.DisplayedCells, True)
			col.MinimumWidth = 5
		Next col

		' CalculateDgLotsPosition adds the horizontal scrollbar height, so it has to run again
		' whenever a lots grid scrollbar appears or disappears.
		For Each child As Control In Me.dgProductsLots.Controls
			If TypeOf (child) Is HScrollBar Then
				AddHandler child.VisibleChanged, AddressOf HScrollBar1_VisibleChanged
			End If
		Next child

		For Each child As Control In Me.dgMaterialsLots.Controls
			If TypeOf (child) Is HScrollBar Then
				AddHandler child.VisibleChanged, AddressOf HScrollBar1_VisibleChanged
			End If
		Next child

		CalculateDgLotsPosition()
		LocalizeControlsByLanguage()
        Me.btnNote.Enabled = BtnNoteEnabled()
    End Sub

	Private Sub ProductionCustomForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		' The question is asked only after the grid has been focused with a valid header and the
		' configuration asks for save warnings. Answering No cancels the close and returns before
		' the layout is saved.
		Dim confirmed As Boolean = (closingFlag) AndAlso (m_productionCustom.Config.WarningSaveChanges)
		Dim colHeadersWidthMaterials As New System.Collections.Hashtable()
		Dim colHeadersWidthProducts As New System.Collections.Hashtable()

		If confirmed Then
			Select Case MIMessageBox.Show(GetResource("strConfirmExit"), GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, MIMessageBox.MessageBoxDefaultButtonEx.Button3)
				Case MIMessageBox.DialogResult.Yes
					e.Cancel = False
				Case MIMessageBox.DialogResult.No
					e.Cancel = True
					Delegates.ExitChangeBase(True)
					Exit Sub
			End Select
		End If

		' Fill weights are keyed by DataPropertyName; the first column wins when names repeat. The
		' table goes into the grid Tag, where Serialization.Save picks it up and Restore returns
		' it on the next Load.
		For Each header As DataGridViewColumn In dgMaterials.Columns
			If header.DataPropertyName IsNot Nothing Then
				If Not colHeadersWidthMaterials.ContainsKey(header.DataPropertyName) Then
					colHeadersWidthMaterials.Add(header.DataPropertyName, header.FillWeight)
				End If
			End If
		Next
		dgMaterials.Tag = colHeadersWidthMaterials

		For Each header As DataGridViewColumn In dgProducts.Columns
			If header.DataPropertyName IsNot Nothing Then
				If Not colHeadersWidthProducts.ContainsKey(header.DataPropertyName) Then
					colHeadersWidthProducts.Add(header.DataPropertyName, header.FillWeight)
				End If
			End If
		Next
		dgProducts.Tag = colHeadersWidthProducts

		' The file name matches the one InitFormControls restores.
		Common.Serialization.Save("CustomProductionForm.dat", Me, dgMaterials, dgProducts)
		closingFlag = False
	End Sub

	''' <summary>
	''' F9 saves from any control. Ctrl+F10 while a lots-enabled cell is being edited toggles
	''' between the products grid and its lots grid. The editing control sits inside the grid's
	''' editing panel, so its grandparent is the grid.
	''' </summary>
	Private Sub ProductionCustomForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Select Case e.KeyCode
			Case Keys.F9
				SaveProduction()
			Case Keys.F10
				If Not (m_productionCustom.Config.Lot AndAlso e.Control AndAlso TypeOf (Me.ActiveControl) Is IDataGridViewEditingControl) Then Exit Sub
				If (Me.ActiveControl.Parent.Parent Is dgProducts) Then
					dgProductsLots.Focus()
					e.Handled = True
				ElseIf (Me.ActiveControl.Parent.Parent Is dgProductsLots) Then
					dgProducts.Focus()
					e.Handled = True
				End If
		End Select
	End Sub

	''' <summary>
	''' Raising the first column weight by one and setting it back (for example 6, then 7, then 6)
	''' makes each fill-mode grid lay its columns out again for the new size without changing the
	''' saved weights.
	''' </summary>
	Private Sub ProductionCustomForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		Dim col As DataGridViewColumn

		If dgMaterials.Columns.Count > 0 Then
			col = dgMaterials.Columns(0)
			col.FillWeight = col.FillWeight + 1
			col = dgMaterials.Columns(0)
			col.FillWeight = col.FillWeight - 1
		End If

		If dgMaterialsLots.Columns.Count > 0 Then
			col = dgMaterialsLots.Columns(0)
			col.FillWeight = col.FillWeight + 1
			col = dgMaterialsLots.Columns(0)
			col.FillWeight = col.FillWeight - 1
		End If

		If dgProducts.Columns.Count > 0 Then
			col = dgProducts.Columns(0)
			col.FillWeight = col.FillWeight + 1
			col = dgProducts.Columns(0)
			col.FillWeight = col.FillWeight - 1
		End If

		If dgProductsLots.Columns.Count > 0 Then
			col = dgProductsLots.Columns(0)
			col.FillWeight = col.FillWeight + 1
			col = dgProductsLots.Columns(0)
			col.FillWeight = col.FillWeight - 1
		End If
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
		SaveProduction()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

	#End Region

	#Region "ButtonEvents"

	''' <summary>
	''' The document note and font are set twice; the HasSetNote check runs last and so decides the
	''' final font. SetOperationNotes then copies the set note into the item rows.
	''' </summary>
	Private Sub btnNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNote.Click
		Dim docNote As New NoteForm(TOperType.CustomProduction, m_productionCustom.DatabaseApplication, m_items.Config.Country, Nothing, Nothing, Nothing)

		If (docNote.ShowDialog = DialogResult.OK) Then
			m_productionCustom.DocNote = docNote.Note

            If docNote.HasNote Then
                btnNote.Font = New Font(btnNote.Font, FontStyle.Bold)
            Else
                btnNote.Font = New Font(btnNote.Font, FontStyle.Regular)
            End If

			m_productionCustom.DocNote = docNote.Note
			If docNote.HasSetNote() Then
				btnNote.Font = New Font(btnNote.Font, FontStyle.Bold)
			Else
				btnNote.Font = New Font(btnNote.Font, FontStyle.Regular)
			End If
			SetOperationNotes(docNote.GetSetNote, docNote.IsApplyToAll)
		End If
	End Sub

    ''' <summary>
    ''' Reapplies the location price group and reloads the goods for the current location, so prices
    ''' come from fresh data.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
		SetDisplayPriceOut()
		m_items.Load(m_productionCustom.LocationID, 0, False)
	End Sub

	''' <summary>
	''' The recipe rows are written first and product prices are recalculated from them afterwards.
	''' </summary>
	Private Sub btnRecipe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecipe.Click
		Dim recipeForm As New RecipeChooseForm(m_productionCustom.DatabaseApplication)
		recipeForm.ShowDialog()

		If recipeForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
			LoadRecipe(recipeForm.RecipeName)
			m_productionCustom.CalculateProductsPriceIn()
		End If

		recipeForm.Dispose()
	End Sub

	#End Region

	#Region "Notifications events"

	''' <summary>
	''' A double click on a header box behaves like F4 and opens its picker.
	''' </summary>
	Private Sub OperationFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLocation.DoubleClick, _
		tbOperator.DoubleClick
		Dim args As New KeyEventArgs(Keys.F4)
		If sender Is tbLocation Then
			tbLocation_KeyDown(sender, args)
		ElseIf sender Is tbOperator Then
			tbOperator_KeyDown(sender, args)
		End If
	End Sub

	''' <summary>
	''' With HideDeliveryPrices on, the label always shows 0.00, whatever the real total is.
	''' Otherwise "#0.00" formats the total, for example 1234.5 becomes "1234.50".
	''' </summary>
	Private Sub dgProducts_TotalAmountChanged(ByVal e As TotalAmountEventArgs)
		lblTotalAmount.Visible = True

		Dim totalAmount As Double
		If m_productionCustom.Config.HideDeliveryPrices Then
			totalAmount = 0
			lblTotalAmount.Text = String.Format(GetResource("strTotalSumCaption"), Format(0, "#0.00"), Nomenclatures.Currency.DefaultCurrency.Currency)
		Else
			totalAmount = e.TotalAmount
		End If
        lblTotalAmount.Text = String.Format(GetResource("strTotalSumCaption"), Format(totalAmount, "#0.00"), Nomenclatures.Currency.DefaultCurrency.Currency)
    End Sub

	Private Sub dgMaterials_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgMaterials.CellValueChanged, _
		dgProducts.CellValueChanged
		RefreshSummaryLabels()
	End Sub

	''' <summary>
	''' Sets up the reused editing TextBox for each column. ItemName gets goods autocomplete.
	''' Quantity turns autocomplete off and makes the column whole-number when the row's item
	''' measure requires it; empty rows (ItemID 0) keep the previous setting. Note gets one
	''' TextChanged subscription, removed and then added so it is never doubled. Other columns turn
	''' autocomplete off so suggestions do not carry over.
	''' </summary>
	Private Sub dgView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgMaterials.EditingControlShowing, _
		dgProducts.EditingControlShowing
		Dim senderDataGridView As Controls.MIDataGridViewOperations = CType(sender, Controls.MIDataGridViewOperations)

		If TypeOf e.Control Is TextBox Then
			If senderDataGridView.Columns("ItemName").Index = senderDataGridView.CurrentCell.ColumnIndex Then
				Dim itemNameTextBox As TextBox = CType(e.Control, TextBox)
				itemNameTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
				itemNameTextBox.AutoCompleteSource = AutoCompleteSource.CustomSource
				itemNameTextBox.AutoCompleteCustomSource = m_items.AutoCompleteSource
			ElseIf senderDataGridView.Columns.Contains("Quantity") AndAlso _
				senderDataGridView.Columns("Quantity").Index = senderDataGridView.CurrentCell.ColumnIndex AndAlso _
				senderDataGridView.CurrentRow IsNot Nothing Then
				Dim itemID As Integer
				Dim dataSource As CustomProductionDataSet = CType(senderDataGridView.DataSource, CustomProductionDataSet)
				CType(e.Control, TextBox).AutoCompleteMode = AutoCompleteMode.None
				' The grid row index is used as the table row index, so grid rows and table rows
				' must stay in the same order.
				itemID = CInt(dataSource.Tables(dataSource.CustomProduction.TableName).Rows(senderDataGridView.CurrentRow.Index)("ItemID"))
				If itemID <> 0 Then
					m_items.Find(itemID)
					CType(senderDataGridView.Columns("Quantity"), MIDataGridViewTextBoxColumn).IsWholeNumber = HasWholeNumberMeasure(m_items.Good.Measure1)
				End If
			ElseIf senderDataGridView.Columns.Contains("Note") AndAlso _
				senderDataGridView.Columns("Note").Index = senderDataGridView.CurrentCell.ColumnIndex Then
				Dim noteTextBox As TextBox = CType(e.Control, TextBox)
				noteTextBox.AutoCompleteMode = AutoCompleteMode.None
				RemoveHandler noteTextBox.TextChanged, AddressOf dgView_EditingControlTextChanged
				AddHandler noteTextBox.TextChanged, AddressOf dgView_EditingControlTextChanged
			Else
				CType(e.Control, TextBox).AutoCompleteMode = AutoCompleteMode.None
			End If
		End If
	End Sub

	''' <summary>
	''' Text typed into ItemName but not confirmed with Enter or F4 goes back to OriginalItemName,
	''' so an item changes only through ValidateItem or ShowItems. Prices are then recalculated
	''' unless the table is empty.
	''' </summary>
	Private Sub dgProduction_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgMaterials.CellEndEdit, _
		dgProducts.CellEndEdit
		Dim originalItemName As String
		Dim currentItemName As String
		Dim senderDataGridView As Controls.MIDataGridViewOperations
		Dim dgViewDataSource As CustomProductionTable

		If sender Is dgMaterials Then
			senderDataGridView = dgMaterials
			dgViewDataSource = m_productionCustom.MaterialsDataSet.CustomProduction
		Else
			senderDataGridView = dgProducts
			dgViewDataSource = m_productionCustom.ProductsDataSet.CustomProduction
		End If

		If dgViewDataSource.Rows.Count <> 0 Then
			If senderDataGridView.CurrentCell IsNot Nothing AndAlso _
				senderDataGridView.Columns("ItemName").Index = senderDataGridView.CurrentCell.ColumnIndex Then
				originalItemName = dgViewDataSource(senderDataGridView.CurrentRow.Index).OriginalItemName
				currentItemName = senderDataGridView.CurrentCell.Value.ToString()
				If originalItemName <> currentItemName Then
					senderDataGridView.CurrentCell.Value = originalItemName
				End If
			End If
			m_productionCustom.CalculateProductsPriceIn()
		End If
	End Sub

	Private Sub dgMaterials_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgMaterials.CellEnter
		' Only one lots grid is shown at a time; entering materials brings its lots grid forward
		' and hides the products one.
		If m_productionCustom.Config.Lot Then
			dgMaterialsLots.Visible = True
			dgMaterialsLots.BringToFront()
			dgProductsLots.SendToBack()
			dgProductsLots.Visible = False
		End If

		' A cell pushed onto ControlOnFocus here is popped by CellLeave when it leaves ItemName.
		If dgMaterials.CurrentCell IsNot Nothing AndAlso dgMaterials.CurrentCell.ColumnIndex = dgMaterials.Columns("ItemName").Index Then
			DataGridViewControlOnFocusPush(dgMaterials.CurrentCell)
		End If
	End Sub

	Private Sub dgProducts_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgProducts.CellEnter
		If m_productionCustom.Config.Lot Then
			dgProductsLots.Visible = True
			dgProductsLots.BringToFront()
			dgMaterialsLots.SendToBack()
			dgMaterialsLots.Visible = False
		End If

		If dgProducts.CurrentCell.ColumnIndex = dgProducts.Columns("ItemName").Index Then
			DataGridViewControlOnFocusPush(dgProducts.CurrentCell)
		End If
	End Sub

	''' <summary>
	''' Input in Quantity or Price that cannot be parsed is replaced by 0 in the bound row; errors
	''' in other columns change nothing.
	''' </summary>
	Private Sub dgView_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgMaterials.DataError, _
		dgProducts.DataError
		Dim senderDataGridView As Controls.MIDataGridViewOperations = CType(sender, Controls.MIDataGridViewOperations)
		Dim columnName As String = senderDataGridView.Columns(e.ColumnIndex).DataPropertyName

		If columnName = "Quantity" OrElse columnName = "Price" Then
			CType(senderDataGridView.Rows(e.RowIndex).DataBoundItem, DataRowView)(senderDataGridView.Columns(e.ColumnIndex).DataPropertyName) = 0
		End If
	End Sub

	''' <summary>
	''' Handles barcode scans in the operation grids. On Enter, characters stored in the cell Tag
	''' are fed one by one to IsBarcodeDetected, and the Tag is cleared. When the current key
	''' finishes a barcode, the text typed before it becomes a quantity prefix. Example: cell text
	''' "3ABC123" with barcode "ABC123" gives prefix 3.
	''' </summary>
	Private Sub dgProduction_OwnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgMaterials.OwnKeyDown, _
		dgProducts.OwnKeyDown
		Dim prefixQtty As Nullable(Of Double)
		Dim senderDataGridView As Controls.MIDataGridViewOperations
		Dim cellText As String = String.Empty
		Dim barcode As String = String.Empty
		senderDataGridView = CType(sender, Controls.MIDataGridViewOperations)
		Dim qttyText As String
		Dim barcodeToSearchFor As String
		Dim cellTag As String
		Dim charIndex As Integer

		If senderDataGridView.EditingControl IsNot Nothing Then
			cellText = senderDataGridView.EditingControl.Text
			If e.KeyCode = Keys.Enter AndAlso senderDataGridView.CurrentCell.Tag IsNot Nothing Then
				cellTag = senderDataGridView.CurrentCell.Tag.ToString()
				For charIndex = 0 To cellTag.Length - 1
					OperationsModule.IsBarcodeDetected(CType(Asc(cellTag(charIndex)), Keys), barcode)
				Next
				senderDataGridView.CurrentCell.Tag = Nothing
			End If
		End If

		If OperationsModule.IsBarcodeDetected(e.KeyCode, barcode) Then
			' The prefix is capped at 100000. It stays Nothing when the text before the barcode is
			' not numeric or is shorter than the barcode, and AddItemsFromBarcode then uses the
			' barcode's own quantity.
			If cellText.Length >= barcode.Length Then
				qttyText = cellText.Substring(0, cellText.Length - barcode.Length)
				If MI_IsNumber(qttyText) Then
					prefixQtty = CDbl(qttyText)
					If prefixQtty.Value > 100000 Then
						prefixQtty = 100000
					End If
				Else
					prefixQtty = Nothing
				End If
			End If
			barcodeToSearchFor = barcode
		Else
			barcodeToSearchFor = cellText
		End If

		' In ItemName, Enter validates the typed text and F4 opens the picker. In Quantity, a
		' navigation key commits the edit, splits materials into lots and recalculates prices;
		' every key there refreshes the totals.
		Dim columnIndex As Integer = senderDataGridView.CurrentCell.ColumnIndex
		If columnIndex = senderDataGridView.Columns("ItemName").Index Then
			Select Case e.KeyCode
				Case Keys.Enter
					ValidateItem(senderDataGridView, e, cellText, barcodeToSearchFor, prefixQtty)
				Case Keys.F4
					ShowItems(senderDataGridView)
					e.Handled = True
			End Select
		ElseIf columnIndex = senderDataGridView.Columns("Quantity").Index Then
			Select Case e.KeyCode
				Case Keys.Tab, Keys.Enter, Keys.Left, Keys.Up, Keys.Right, Keys.Down
					senderDataGridView.EndEdit()
					SplitLotsFromQuantityField(senderDataGridView)
					m_productionCustom.CalculateProductsPriceIn()
			End Select
			RefreshSummaryLabels()
		End If
	End Sub

	Private Sub dgProduction_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgMaterials.CellMouseDoubleClick, _
		dgProducts.CellMouseDoubleClick
		' Treated as F4, so only a double click in ItemName opens the goods picker.
		dgProduction_OwnKeyDown(sender, New KeyEventArgs(Keys.F4))
	End Sub

	''' <summary>
	''' Appends one empty item row, with a linked lot row when lots are on. Its Quantity, Note,
	''' RowNumber and product LotName cells stay locked until an item is chosen, and new rows are
	''' turned off so only one empty row exists at a time.
	''' </summary>
	Private Sub dgView_AddNewRow(ByVal sender As Object, ByVal e As EventArgs) Handles dgMaterials.AddNewRow, _
		dgProducts.AddNewRow
		Dim senderDataGridView As Controls.MIDataGridViewOperations = CType(sender, Controls.MIDataGridViewOperations)
		AddEmptyRow(senderDataGridView)
		RefreshSummaryLabels()

		senderDataGridView.Rows(senderDataGridView.Rows.Count - 1).Cells("Quantity").ReadOnly = True
		senderDataGridView.Rows(senderDataGridView.Rows.Count - 1).Cells("Note").ReadOnly = True
		senderDataGridView.Rows(senderDataGridView.Rows.Count - 1).Cells("RowNumber").ReadOnly = True

		If senderDataGridView.Name = dgProducts.Name AndAlso dgProducts.Columns.Contains("LotName") Then
			dgProducts.Rows(dgProducts.Rows.Count - 1).Cells("LotName").ReadOnly = True
		End If

		senderDataGridView.AllowNewRow = False
	End Sub

	Private Sub dgMaterials_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgMaterials.KeyDown, _
		dgProducts.KeyDown
		' Each key press starts a new deletion. isDeletionConfirmed is not reset, but it is read
		' only while deletingRowsFlag is set.
		Me.deletingRowsFlag = False
		Me.cannotDeleteAllRowsFlag = False
		Me.cannotDeleteAllRowsFlag = False
	End Sub

	''' <summary>
	''' Selecting every row is refused, and later per-row events are cancelled without a message.
	''' With several rows selected, the question is asked once and the answer is reused. Example: 3
	''' of 5 rows selected and Yes gives Cancel = False for all three events.
	''' </summary>
	Private Sub dgMaterials_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgMaterials.UserDeletingRow, _
		dgProducts.UserDeletingRow
		Dim dgView As Controls.MIDataGridViewOperations = CType(sender, Controls.MIDataGridViewOperations)
		If Me.deletingRowsFlag Then
			e.Cancel = Not Me.isDeletionConfirmed
            Return
		End If

		If Me.cannotDeleteAllRowsFlag Then
			e.Cancel = True
			Return
		End If

		Dim caption As String = GetResource("strWarning")
		Dim msg As String
		If dgView.Rows.Count = dgView.SelectedRows.Count Then
			msg = GetResource("strCannotDelete")
			MIMessageBox.Show(msg, caption, MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
			e.Cancel = True
			Me.cannotDeleteAllRowsFlag = True
			Return
		End If

		If dgView.SelectedRows.Count > 1 Then
			msg = GetResource("strDeleteMultipleRows")
			Me.deletingRowsFlag = True
		Else
			msg = GetResource("strDeleteSingleRow")
		End If

		Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(msg, caption, MIMessageBoxButtons.YesNo, _
			MIMessageBoxIcon.Warning, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
		If result = MIMessageBox.DialogResult.No Then
			e.Cancel = True
			Me.isDeletionConfirmed = False
		Else
			' A confirmed deletion turns new rows back on, so an empty row can be added again
			' after it.
			dgView.AllowNewRow = True
			Me.isDeletionConfirmed = True
		End If
	End Sub

	''' <summary>
	''' Deleting rows changes prices, totals and whether the notes agree, so all three are
	''' refreshed.
	''' </summary>
	Private Sub dgMaterials_UserDeletedRow(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles dgMaterials.UserDeletedRow, _
		dgProducts.UserDeletedRow
        m_productionCustom.CalculateProductsPriceIn()
        RefreshSummaryLabels()
        Me.btnNote.Enabled = BtnNoteEnabled()
    End Sub

	Private Sub dgMaterials_CellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgMaterials.CellLeave, _
		dgProducts.CellLeave
		Dim senderDataGridView = CType(sender, Controls.MIDataGridViewOperations)
		' Pairs with the push made in CellEnter; the count check keeps an empty stack from being
		' popped.
		If senderDataGridView.CurrentCell.ColumnIndex = senderDataGridView.Columns("ItemName").Index Then
			If Common.CommonModule.ControlOnFocus.Count > 0 Then
				Common.CommonModule.ControlOnFocus.Pop()
			End If
		End If

		' Stops the note-driven button updates once the Note cell is left.
		If senderDataGridView.Columns.Contains("Note") AndAlso senderDataGridView.Columns("Note").Index = senderDataGridView.CurrentCell.ColumnIndex Then
			If senderDataGridView.EditingControl IsNot Nothing Then
				RemoveHandler CType(senderDataGridView.EditingControl, TextBox).TextChanged, AddressOf dgView_EditingControlTextChanged
			End If
		End If

		' The edit is committed before prices are recalculated, so the new value is used.
		senderDataGridView.EndEdit()
		m_productionCustom.CalculateProductsPriceIn()
	End Sub

	''' <summary>
	''' Decides while typing whether btnNote is enabled; it is always enabled for Bulgaria or when
	''' the text is blank. Otherwise the button is enabled if another item row has a blank note, or
	''' if every other item row in both tables already has exactly the typed note. The current row
	''' is left out by RowNumber, and quotes are doubled for the filter.
	''' </summary>
	Private Sub dgView_EditingControlTextChanged(ByVal sender As Object, ByVal e As EventArgs)
		Try
			If m_productionCustom.Config.Country = TCountry.Bulgaria Then
				btnNote.Enabled = True
				Return
			End If
			Dim txtText As TextBox = CType(sender, TextBox)
			If IsNullOrWhiteSpace(txtText.Text) Then
				btnNote.Enabled = True
			ElseIf dgProducts.ContainsFocus Then
				' Example: typed "x". Other rows holding only "x" means both TRIM(Note) <> 'x'
				' selects return nothing, so the button is enabled. One row with "y" and no blank
				' note disables it.
				btnNote.Enabled = CType(dgProducts.DataSource, DataSet).Tables(dgProducts.DataMember).Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND ItemID <> 0 AND RowNumber <> " & CType(dgProducts.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString).Length > 0 _
					OrElse m_productionCustom.MaterialsDataSet.CustomProduction.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND ItemID <> 0").Length > 0 _
					OrElse (CType(dgProducts.DataSource, DataSet).Tables(dgProducts.DataMember).Select("TRIM(Note) <> '" & txtText.Text.Trim.Replace("'", "''") & "' AND ItemID <> 0 AND RowNumber <> " & CType(dgProducts.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString).Length = 0 AndAlso m_productionCustom.MaterialsDataSet.CustomProduction.Select("TRIM(Note) <> '" & txtText.Text.Trim.Replace("'", "''") & "' AND ItemID <> 0").Length = 0)
			Else
				btnNote.Enabled = CType(dgMaterials.DataSource, DataSet).Tables(dgMaterials.DataMember).Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND ItemID <> 0 AND RowNumber <> " & CType(dgMaterials.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString).Length > 0 _
					OrElse m_productionCustom.ProductsDataSet.CustomProduction.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND ItemID <> 0").Length > 0 _
					OrElse (CType(dgMaterials.DataSource, DataSet).Tables(dgMaterials.DataMember).Select("TRIM(Note) <> '" & txtText.Text.Trim.Replace("'", "''") & "' AND ItemID <> 0 AND RowNumber <> " & CType(dgMaterials.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString).Length = 0 AndAlso m_productionCustom.ProductsDataSet.CustomProduction.Select("TRIM(Note) <> '" & txtText.Text.Trim.Replace("'", "''") & "' AND ItemID <> 0").Length = 0)
			End If
			txtText = Nothing
		Catch ex As NullReferenceException
			' A missing current row or data source is reported here and does not end the program.
			ErrorReport.ShowError(ex, "ProductionCustomForm.dgView_EditingControlTextChanged", "")
		End Try
	End Sub

	''' <summary>
	''' Only Macedonian moves the summary labels, using the current form height. lblDifference is
	''' sent behind the other controls for every language.
	''' </summary>
	Private Sub LocalizeControlsByLanguage()
		Dim currentLanguage As Common.CommonModule.TLanguage = m_productionCustom.Config.Language
		Select Case currentLanguage
			Case Common.CommonModule.TLanguage.Macedonian
				Me.lblMaterialsCount.Width = Me.lblMaterialsCount.Width + 10
				Me.lblMaterialsCount.Location = New System.Drawing.Point(Me.lblMaterialsCount.Location.X, Me.Height - 85)
				Me.lblDifference.Location = New System.Drawing.Point(Me.lblDifference.Location.X + 50, Me.Height - 76)
		End Select

		Me.lblDifference.SendToBack()
	End Sub

	#End Region

	#Region "Lots control events"

    ''' <summary>
    ''' A change in header height changes the one-row height that CalculateDgLotsPosition computes.
    ''' </summary>
    Private Sub dgProductsLots_ColumnHeadersHeightChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgProductsLots.ColumnHeadersHeightChanged
		CalculateDgLotsPosition()
	End Sub

	Private Sub HScrollBar1_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		CalculateDgLotsPosition()
	End Sub

    ''' <summary>
    ''' CalculateDgLotsPosition skips grids whose FirstDisplayedCell is still Nothing. Running it
    ''' again once the form is visible, after the same weight nudge as in Resize, lets it size the
    ''' lots grids.
    ''' </summary>
    Private Sub ProductionCustomForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' set programatically
        If dgMaterialsLots.Columns.Count > 0 Then
            Dim col As DataGridViewColumn = dgMaterialsLots.Columns(0)
            col.FillWeight = col.FillWeight + 1
            col = dgMaterialsLots.Columns(0)
            col.FillWeight = col.FillWeight - 1
        End If

        If dgProductsLots.Columns.Count > 0 Then
            Dim col As DataGridViewColumn = dgProductsLots.Columns(0)
            col.FillWeight = col.FillWeight + 1
            col = dgProductsLots.Columns(0)
            col.FillWeight = col.FillWeight - 1

        End If

        CalculateDgLotsPosition()
    End Sub

	Private Sub dgMaterialsLots_ColumnHeadersHeightChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgMaterialsLots.ColumnHeadersHeightChanged
		CalculateDgLotsPosition()
	End Sub

	''' <summary>
	''' Errors in the lots grids are absorbed here and nothing is reported to the user.
	''' </summary>
	Private Sub dgLots_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgMaterialsLots.DataError, _
		dgProductsLots.DataError
		e.Cancel = True
	End Sub

	''' <summary>
	''' Acts only in the Location column. F4 commits the edit, opens the catalog picker preset with
	''' the current text, and writes the chosen value into the editing control.
	''' </summary>
	Private Sub dgLots_OwnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgProductsLots.OwnKeyDown, _
		dgMaterialsLots.OwnKeyDown
		Dim senderDataGridView = CType(sender, Controls.MIDataGridViewOperations)

		If senderDataGridView.CurrentCell.ColumnIndex <> senderDataGridView.Columns("Location").Index Then Exit Sub

		Select Case e.KeyCode
			Case Keys.F4
				Dim catalogsForm As New Nomenclatures.CatalogsForm(True, Nothing)

				catalogsForm.Text = GetResource("lblLotLocation.Text")
				Dim currentValue As String = String.Empty

				senderDataGridView.EndEdit()
				currentValue = TryCast(senderDataGridView.Rows(senderDataGridView.CurrentRow.Index).Cells("Location").Value, String)

				If currentValue Is Nothing Then
					currentValue = String.Empty
				End If

				catalogsForm.Catalog3 = currentValue

				If catalogsForm.ShowDialog() = DialogResult.OK Then
					senderDataGridView.EditingControl.Text = catalogsForm.Catalog3
				End If

				catalogsForm.Dispose()
		End Select
	End Sub

	#End Region

	#Region "Inits"

	''' <summary>
	''' Creates the four lookup lists from the document's databases and configuration. Locations and
	''' users are loaded only when operatorLock is not ReadOnly; currencies are always loaded.
	''' </summary>
	Private Sub InitializeLists()
		m_location = New Nomenclatures.Objects(m_productionCustom.DatabaseApplication, m_productionCustom.DatabaseReplication, m_productionCustom.Config)
		m_users = New Nomenclatures.Users(m_productionCustom.DatabaseApplication, m_productionCustom.DatabaseReplication, m_productionCustom.Config)
		m_items = New Nomenclatures.Goods(m_productionCustom.DatabaseApplication, m_productionCustom.DatabaseReplication, m_productionCustom.Config)
		m_currency = New Nomenclatures.Currency(m_productionCustom.DatabaseApplication, m_productionCustom.DatabaseReplication, m_productionCustom.Config)

		If (operatorLock <> OperatorLockMode.OperatorLockReadOnly) Then
			m_location.Load()
			m_users.Load(m_productionCustom.Config.ActiveUserID)
		End If

		m_currency.Load()
	End Sub

	''' <summary>
	''' Header autocomplete comes from the location and user lists that InitializeLists filled.
	''' </summary>
	Protected Overridable Sub InitAutoComplete()
		tbLocation.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
		tbLocation.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
		tbLocation.AutoCompleteCustomSource = m_location.AutoCompleteSource

		tbOperator.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
		tbOperator.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
		tbOperator.AutoCompleteCustomSource = m_users.AutoCompleteSource
	End Sub

	Private Sub LoadConfiguration()
		splitByLots = m_productionCustom.Config.Lot
		LoadOperatorLockMode()
	End Sub

	''' <summary>
	''' A configured object ID above zero gives ReadOnly. Otherwise a user whose level is User gets
	''' Set, and everyone else gets Off. Example: ID 0 and level User give OperatorLockSet.
	''' </summary>
	Private Sub LoadOperatorLockMode()
		operatorLock = OperatorLockMode.OperatorLockOff
		Dim locationID As Integer = m_productionCustom.Config.GetObjectID(m_productionCustom.DatabaseReplication, True)

		If locationID > 0 Then
			operatorLock = OperatorLockMode.OperatorLockReadOnly
		Else
			Dim operatorUserLevel As UserLevel = GetOperatorRole(m_productionCustom.Config.ActiveUserID)
			If operatorUserLevel = UserLevel.User Then
				operatorLock = OperatorLockMode.OperatorLockSet
			End If
		End If
	End Sub

	Private Function GetOperatorRole(ByVal userID As Integer) As UserLevel
		' The user level comes straight from the users table of the replication database, using a
		' positional parameter.
		Return CInt(m_productionCustom.DatabaseReplication.ExecuteScalar("SELECT UserLevel FROM users WHERE ID = ?", userID))
	End Function

	''' <summary>
	''' Looks the location up by the current LocationID and passes its price group to the goods list
	''' as the price it displays.
	''' </summary>
	Private Sub SetDisplayPriceOut()
		If Me.operatorLock <> OperatorLockMode.OperatorLockReadOnly Then
			m_location.Find(m_productionCustom.LocationID)
		Else
			m_location.Find(m_productionCustom.LocationID)
		End If

		m_items.DisplayPriceOut = m_location.Object.PriceGroup
    End Sub

	''' <summary>
	''' The location text must match unless the lock is ReadOnly. The operator must match when the
	''' lock is Off: either Find succeeds, or numeric text finds a user through Search, such as a
	''' typed user code. A failure locks both grids, refocuses the bad box and clears closingFlag.
	''' </summary>
	Protected Overridable Function ValidateOperationFields() As Boolean
		If operatorLock <> OperatorLockMode.OperatorLockReadOnly Then
			If m_location.Search(tbLocation.Text.Trim()) = Nomenclatures.INomenclature.SearchResultsType.NoResults Then
				dgMaterials.ReadOnly = True
				dgProducts.ReadOnly = True
				tbLocation.Focus()
				closingFlag = False
				Return False
			End If
		End If

		If (operatorLock = OperatorLockMode.OperatorLockOff) Then
			If m_users.Find(tbOperator.Text.Trim, False) = Nomenclatures.INomenclature.SearchResultsType.NoResults AndAlso _
			 Not (IsNumeric(tbOperator.Text.Trim) AndAlso m_users.Search(tbOperator.Text.Trim) <> Nomenclatures.INomenclature.SearchResultsType.NoResults) Then
				dgMaterials.ReadOnly = True
				dgProducts.ReadOnly = True

				tbOperator.Focus()
				closingFlag = False
				Return False
			End If
		End If

		'First time user sets these data grid views read only
		'because of validations - pass forward
		dgMaterials.ReadOnly = False
		dgProducts.ReadOnly = False

		'Edit first empty row quantity and note only after document date filled
        'if it is empty row
        If CInt(CType(dgMaterials.Rows(0).DataBoundItem, DataRowView)("ItemID")) = 0 Then
            dgMaterials.Rows(0).Cells("Quantity").ReadOnly = True
			dgMaterials.Rows(0).Cells("Note").ReadOnly = True
		End If

        If (CInt(CType(dgProducts.Rows(0).DataBoundItem, DataRowView)("ItemID")) = 0) Then
            dgProducts.Rows(0).Cells("Quantity").ReadOnly = True
            dgProducts.Rows(0).Cells("Note").ReadOnly = True

            If dgProducts.Columns.Contains("LotName") Then
                dgProducts.Rows(0).Cells("LotName").ReadOnly = True
            End If
        End If

		Return True
	End Function

	''' <summary>
	''' Any failure placing the caret is swallowed. closingFlag is set in every case, so closing
	''' will ask for confirmation when the configuration requires it.
	''' </summary>
	Protected Overridable Sub FocusOnDataGridView(ByRef targetDataGridView As Controls.MIDataGridViewOperations)
		Try
			targetDataGridView.Focus()
			targetDataGridView.CurrentCell = targetDataGridView.Rows(0).Cells("ItemName")
			targetDataGridView.CurrentCell.Selected = True
			targetDataGridView.BeginEdit(False)
		Catch
		End Try

		closingFlag = True
	End Sub

	#End Region

	#Region "DataGrid"

	''' <summary>
	''' Both grids start read-only until the header is valid. Each column is built for materials and
	''' then cloned for products with the products weight. Handlers look columns up by these names,
	''' so renaming breaks them. Price is dropped when delivery prices are hidden, and LotName
	''' exists only when lots are on.
	''' </summary>
	Private Sub InitializeCustomProductionDataGridViews()
        dgMaterials.ReadOnly = True
        dgProducts.ReadOnly = True
		Dim colDataGridColumn As MIDataGridViewOperationsTextBoxColumn
		Dim colMaterialsDataGridColumn As MIDataGridViewTextBoxColumn = New MIDataGridViewTextBoxColumn
        Dim colProductsDataGridColumn As DataGridViewColumn

        'RowNumber
        colMaterialsDataGridColumn.ReadOnly = True
        colMaterialsDataGridColumn.DataPropertyName = "RowNumber"
        colMaterialsDataGridColumn.Name = "RowNumber"
        colMaterialsDataGridColumn.HeaderText = GetResource("strNo")
        colMaterialsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "RowNumber", 6)
        colMaterialsDataGridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgMaterials.Columns.Add(colMaterialsDataGridColumn)

        'Product - copy from material 'RowNumber' column
        colProductsDataGridColumn = colMaterialsDataGridColumn.Clone
        colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "RowNumber", 6)
		dgProducts.Columns.Add(colProductsDataGridColumn)

		'ItemName
		colDataGridColumn = New MIDataGridViewOperationsTextBoxColumn
		colDataGridColumn.DataPropertyName = "ItemName"
		colDataGridColumn.Name = "ItemName"
		colDataGridColumn.HeaderText = GetResource("strMaterials")
		colDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "ItemName", 50)
		dgMaterials.Columns.Add(colDataGridColumn)

		'Product - copy from material column
		colProductsDataGridColumn = colDataGridColumn.Clone()
		colProductsDataGridColumn.HeaderText = GetResource("strProducts")
		colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "ItemName", 50)
		dgProducts.Columns.Add(colProductsDataGridColumn)

		'Quantity
		colMaterialsDataGridColumn = New MIDataGridViewTextBoxColumn(True)
		colMaterialsDataGridColumn.DataPropertyName = "Quantity"
		colMaterialsDataGridColumn.Name = "Quantity"
		colMaterialsDataGridColumn.HeaderText = GetResource("strSortQtty")
        colMaterialsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "Quantity", 10)
		colMaterialsDataGridColumn.DefaultCellStyle.Format = m_productionCustom.Config.StringFormatQuantity
		colMaterialsDataGridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		dgMaterials.Columns.Add(colMaterialsDataGridColumn)

		'Product - Copy from material column
        colProductsDataGridColumn = colMaterialsDataGridColumn.Clone
        colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "Quantity", 10)
		' Only the products Quantity column has PerformCalculation turned on.
		CType(colProductsDataGridColumn, MIDataGridViewTextBoxColumn).PerformCalculation = True
		dgProducts.Columns.Add(colProductsDataGridColumn)

        'Price In
        If Not m_productionCustom.Config.HideDeliveryPrices Then
            colMaterialsDataGridColumn = New MIDataGridViewTextBoxColumn()
            colMaterialsDataGridColumn.ReadOnly = True
            colMaterialsDataGridColumn.DataPropertyName = "Price"
            colMaterialsDataGridColumn.Name = "Price"
            colMaterialsDataGridColumn.HeaderText = GetResource("strPrice")
            colMaterialsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "Price", 18)
            colMaterialsDataGridColumn.DefaultCellStyle.Format = m_productionCustom.Config.StringFormatPrice
            colMaterialsDataGridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgMaterials.Columns.Add(colMaterialsDataGridColumn)

            'Product - copy from material column
            colProductsDataGridColumn = colMaterialsDataGridColumn.Clone
            colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "Price", 18)
            dgProducts.Columns.Add(colProductsDataGridColumn)
        End If

        If m_productionCustom.Config.Lot Then
            colMaterialsDataGridColumn = New MIDataGridViewTextBoxColumn()
            colMaterialsDataGridColumn.ReadOnly = True
            colMaterialsDataGridColumn.DataPropertyName = "LotName"
            colMaterialsDataGridColumn.Name = "LotName"
            colMaterialsDataGridColumn.HeaderText = GetResource("strLot")
            colMaterialsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "LotName", 12)

            dgMaterials.Columns.Add(colMaterialsDataGridColumn)

            'Product - copy from material column
            colProductsDataGridColumn = colMaterialsDataGridColumn.Clone()
            ' LotName is read-only in materials, where lots come from splitting or barcodes, but
            ' can be edited in products.
            colProductsDataGridColumn.ReadOnly = False
            colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "LotName", 12)
			dgProducts.Columns.Add(colProductsDataGridColumn)
        End If

		'Amount
		colMaterialsDataGridColumn = New MIDataGridViewTextBoxColumn()
		colMaterialsDataGridColumn.ReadOnly = True
		colMaterialsDataGridColumn.DataPropertyName = "Amount"
		colMaterialsDataGridColumn.Name = "Amount"
		colMaterialsDataGridColumn.HeaderText = GetResource("strRPTValue")
		colMaterialsDataGridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        colMaterialsDataGridColumn.DefaultCellStyle.Format = GetSumFormatByCountry(m_productionCustom.Config.Country)
        colMaterialsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "Amount", 12)
		dgMaterials.Columns.Add(colMaterialsDataGridColumn)

		'Product - copy from material column
		colProductsDataGridColumn = colMaterialsDataGridColumn.Clone
		colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "Amount", 12)
        dgProducts.Columns.Add(colProductsDataGridColumn)

		'Note
		colMaterialsDataGridColumn = New MIDataGridViewTextBoxColumn
		colMaterialsDataGridColumn.DataPropertyName = "Note"
		colMaterialsDataGridColumn.Name = "Note"
		colMaterialsDataGridColumn.HeaderText = GetResource("lblNote.Text")
		colMaterialsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthMaterials, "Note", 50)
        ' The Note column is shown only when the bit with value 64 is set in AdditionalColumns; it
        ' is still added, so handlers can find it.
        colMaterialsDataGridColumn.Visible = (m_productionCustom.Config.AdditionalColumns And 64) <> 0
		dgMaterials.Columns.Add(colMaterialsDataGridColumn)

		'Product - copy from material column
		colProductsDataGridColumn = colMaterialsDataGridColumn.Clone
		colProductsDataGridColumn.FillWeight = GetColumnWeight(htColumnsWidthProducts, "Note", 50)
		dgProducts.Columns.Add(colProductsDataGridColumn)

		dgProducts.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
		dgMaterials.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

		' Minimum widths are set only while every weight is still a default (6, 10, 12, 18 or 50).
		' The widest header word plus 13 pixels is used, so wrapped headers are not clipped.
		' Example: a widest word of 47.6 pixels rounds to 48 and gives 61. A grid with any
		' restored custom weight keeps its minimum widths.
		Dim hasCorrectFillWeight As Boolean = True
		For Each col As DataGridViewColumn In dgProducts.Columns
			If Not (col.FillWeight = 6 OrElse _
					col.FillWeight = 10 OrElse _
					col.FillWeight = 12 OrElse _
					col.FillWeight = 18 OrElse _
					col.FillWeight = 50) Then
				hasCorrectFillWeight = False
				Exit For
			End If
		Next

		Dim hasCorrectMatFillWeight As Boolean = True
		For Each col As DataGridViewColumn In dgMaterials.Columns
			If Not (col.FillWeight = 6 OrElse _
					col.FillWeight = 10 OrElse _
					col.FillWeight = 12 OrElse _
					col.FillWeight = 18 OrElse _
					col.FillWeight = 50) Then
				hasCorrectMatFillWeight = False
				Exit For
			End If
		Next

		If hasCorrectFillWeight Then
			For Each col As DataGridViewColumn In dgProducts.Columns
				Dim maxWidth As Integer
				Dim w As Integer
				maxWidth = 0
                For Each word As String In col.HeaderText.Split(" "c)
                    w = CInt(GraphicsHelper.MeasureString(word, dgProducts.ColumnHeadersDefaultCellStyle.Font).Width) + 13
                    If w > maxWidth Then maxWidth = w
                Next
				col.MinimumWidth = maxWidth
			Next
		End If

		If hasCorrectMatFillWeight Then
			For Each col As DataGridViewColumn In dgMaterials.Columns
				Dim maxWidth As Integer
				Dim w As Integer
				maxWidth = 0
                For Each word As String In col.HeaderText.Split(" "c)
                    w = CInt(GraphicsHelper.MeasureString(word, dgMaterials.ColumnHeadersDefaultCellStyle.Font).Width) + 13
                    If w > maxWidth Then maxWidth = w
                Next
				col.MinimumWidth = maxWidth
			Next
		End If
	End Sub

	''' <summary>
	''' With lots on, the materials lots grid is read-only and the products grid is made visible and
	''' editable. Both lots grids get SerialNo, EndDate, ProductionDate and Location columns, the
	''' products copies cloned from the materials ones.
	''' </summary>
	Private Sub InitializeProductionLotsDataGridViews()
		If m_productionCustom.Config.Lot Then
			dgMaterialsLots.Visible = True
			dgMaterialsLots.AllowNewRow = False
			dgMaterialsLots.ReadOnly = True

            dgProducts.Visible = True
			dgProducts.AllowNewRow = False
            dgProducts.ReadOnly = False
		End If

		Dim colDataGridColumn As MIDataGridViewTextBoxColumn

		colDataGridColumn = New MIDataGridViewTextBoxColumn()
		colDataGridColumn.DataPropertyName = "SerialNo"
		colDataGridColumn.Name = "SerialNo"
		colDataGridColumn.HeaderText = GetResource("strHeaderSerialNo")
		colDataGridColumn.FillWeight = 15
		dgMaterialsLots.Columns.Add(colDataGridColumn)

		'Product - copy from material column
		dgProductsLots.Columns.Add(CType(colDataGridColumn.Clone, MIDataGridViewTextBoxColumn))

		'EndDate
		Dim colMaterialsLotColumn As New MIDataGridViewDateTextBoxColumn()
		colMaterialsLotColumn.DataPropertyName = "EndDate"
		colMaterialsLotColumn.Name = "EndDate"
		colMaterialsLotColumn.HeaderText = GetResource("strHeaderEndDate")
		colMaterialsLotColumn.FillWeight = 15
		dgMaterialsLots.Columns.Add(colMaterialsLotColumn)

		'Product - copy from material column
		dgProductsLots.Columns.Add(CType(colMaterialsLotColumn.Clone, MIDataGridViewDateTextBoxColumn))

		'ProductionDate
		colMaterialsLotColumn = New MIDataGridViewDateTextBoxColumn()
		colMaterialsLotColumn.DataPropertyName = "ProductionDate"
		colMaterialsLotColumn.Name = "ProductionDate"
		colMaterialsLotColumn.HeaderText = GetResource("strHeaderProductionDate")
		colMaterialsLotColumn.FillWeight = 15
		dgMaterialsLots.Columns.Add(colMaterialsLotColumn)

		'Product - copy from material column
		dgProductsLots.Columns.Add(CType(colMaterialsLotColumn.Clone, MIDataGridViewDateTextBoxColumn))

		'Location
		Dim colOperationsColumn As New MIDataGridViewOperationsTextBoxColumn(255)
		colOperationsColumn.DataPropertyName = "Location"
		colOperationsColumn.Name = "Location"
		colOperationsColumn.HeaderText = GetResource("strLocation")
		colOperationsColumn.FillWeight = 15
		dgMaterialsLots.Columns.Add(colOperationsColumn)

		'Product - Copy from material column
		dgProductsLots.Columns.Add(CType(colOperationsColumn.Clone, MIDataGridViewOperationsTextBoxColumn))
	End Sub

	''' <summary>
	''' One empty row per table is added before binding, so each grid opens with an editable row 0.
	''' AutoGenerateColumns is off so only the built columns show. The lots grids are bound through
	''' the ProductionLots relation, the same name GetChildRows uses, so they show the lot rows of
	''' the current item row.
	''' </summary>
	Private Sub BindProductionDataGridViews()
		m_productionCustom.MaterialsDataSet.CustomProduction.AddEmptyCustomProductionRow()
        m_productionCustom.ProductsDataSet.CustomProduction.AddEmptyCustomProductionRow()

        dgMaterials.AutoGenerateColumns = False
        dgMaterials.DataSource = m_productionCustom.MaterialsDataSet
        dgMaterials.DataMember = m_productionCustom.MaterialsDataSet.CustomProduction.TableName

        dgProducts.AutoGenerateColumns = False
        dgProducts.DataSource = m_productionCustom.ProductsDataSet
        dgProducts.DataMember = m_productionCustom.ProductsDataSet.CustomProduction.TableName

		m_productionCustom.MaterialsDataSet.ProductionLots.AddEmptyProductionLotsRow()
		m_productionCustom.ProductsDataSet.ProductionLots.AddEmptyProductionLotsRow()

		dgMaterialsLots.DataSource = m_productionCustom.MaterialsDataSet
		dgMaterialsLots.DataMember = m_productionCustom.MaterialsDataSet.CustomProduction.TableName & ".ProductionLots"

		dgProductsLots.DataSource = m_productionCustom.ProductsDataSet
		dgProductsLots.DataMember = m_productionCustom.ProductsDataSet.CustomProduction.TableName & ".ProductionLots"
	End Sub

	''' <summary>
	''' Returns the saved weight for the column, or the default when there is no saved table or no
	''' entry. Example: no saved file gives 50 for ItemName.
	''' </summary>
	Private Function GetColumnWeight(ByVal targetHashTable As Hashtable, ByVal colName As String, ByVal defaultWeight As Single) As Single
		If targetHashTable Is Nothing Then
			Return defaultWeight
		End If
		Return If(targetHashTable.ContainsKey(colName), CSng(targetHashTable(colName)), defaultWeight)
    End Function

	#End Region

	#Region "Notifications functions"

	''' <summary>
	''' Searches with the text being edited, or the cell value when not editing, and opens the goods
	''' picker with multiple selection. The chosen goods are written from the current row down with
	''' quantity 0, so overwritten rows get DefaultQtty. Returns the dialog result, and the form is
	''' always disposed.
	''' </summary>
	Private Function ShowItems(ByRef senderDataGridView As Controls.MIDataGridViewOperations) As System.Windows.Forms.DialogResult
		Busy(True)

		Dim result As System.Windows.Forms.DialogResult

		Dim goodsForm As Nomenclatures.GoodsForm = Nothing
		Try
			Dim itemName As String
			If senderDataGridView.EditingControl IsNot Nothing Then
				itemName = senderDataGridView.EditingControl.Text
			Else
				itemName = CType(senderDataGridView.CurrentCell.Value, String)
			End If
			m_items.Find(itemName, False)

			goodsForm = New Nomenclatures.GoodsForm(m_items, True, True)

			If goodsForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim itemsCollection = New List(Of TGood)
                For Each selectedGood In goodsForm.SelectedNomenclatures
                    Dim castedObject As TGood = CType(selectedGood, TGood)
                    itemsCollection.Add(castedObject)
                Next

                AddSelectedItems(senderDataGridView, itemsCollection, 0)
            End If

			Busy(False)
			result = goodsForm.DialogResult
		Finally
			If goodsForm IsNot Nothing Then
				goodsForm.Dispose()
			End If
		End Try

		Return result
	End Function

	''' <summary>
	''' With lots on, a lot row is added with the new item row's RowNumber, which links it through
	''' the relation.
	''' </summary>
	Private Sub AddEmptyRow(ByRef senderDataGridView As Controls.MIDataGridViewOperations)
		Dim dgViewDataSource As CustomProductionTable
		Dim lotsDataSource As ProductionLotsTable

		If senderDataGridView Is dgMaterials Then
			dgViewDataSource = Me.m_productionCustom.MaterialsDataSet.CustomProduction
			lotsDataSource = m_productionCustom.MaterialsDataSet.ProductionLots
		Else
			dgViewDataSource = Me.m_productionCustom.ProductsDataSet.CustomProduction
			lotsDataSource = m_productionCustom.ProductsDataSet.ProductionLots
		End If

		Dim itemRow As CustomProductionRow
		itemRow = dgViewDataSource.AddEmptyCustomProductionRow()
		If m_productionCustom.Config.Lot Then
			lotsDataSource.AddEmptyProductionLotsRow().RowNumber = itemRow.RowNumber
		End If
	End Sub

	''' <summary>
	''' Writes the goods from the current row down. Existing rows are overwritten, and their first
	''' lot row is reset. Past the last row, new rows are appended with qtty exactly as given.
	''' Example: with rows 0 to 2 and the caret on row 2, three goods overwrite row 2 and append two
	''' rows.
	''' </summary>
	Private Sub AddSelectedItems(ByRef targetDataGridView As Controls.MIDataGridViewOperations, ByVal itemsCollection As List(Of Common.CommonModule.TGood), ByVal Optional qtty As Double = 0)
		Dim currentOperationData As New OperationData

		Dim i As Integer = targetDataGridView.CurrentRow.Index
		Dim tblCustomProduction As CustomProductionTable = CType(targetDataGridView.DataSource, CustomProductionDataSet).CustomProduction

		Dim itemRow As CustomProductionRow
        For Each selectedItem As TGood In itemsCollection
			Dim lotsDataSource As ProductionLotsTable

			If targetDataGridView Is dgMaterials Then
				lotsDataSource = m_productionCustom.MaterialsDataSet.ProductionLots
			Else
				lotsDataSource = m_productionCustom.ProductsDataSet.ProductionLots
			End If

			If i <= targetDataGridView.Rows.Count - 1 Then
				Dim tableRow As CustomProductionRow = tblCustomProduction(i)
                tableRow.BeginEdit()
                tableRow.ItemID = selectedItem.ID
                tableRow.ItemName = selectedItem.Name
                tableRow.Quantity = If(qtty = 0, m_productionCustom.Config.DefaultQtty, qtty)
                tableRow.Price = selectedItem.PriceIn
                tableRow.PriceOut = selectedItem.PriceOut
                tableRow.VATValue = selectedItem.VATValue
                tableRow.ItemType = selectedItem.Type
                tableRow.Note = GetPermanentNote()
				tableRow.EndEdit()
                itemRow = tableRow

				If m_productionCustom.Config.Lot Then
					' Assumes an existing row already has a lot row; AddEmptyRow, LoadRecipe and
					' the append branch add one whenever lots are on.
					Dim parentLotRow As ProductionLotsRow = CType(itemRow.GetChildRows("ProductionLots")(0), ProductionLotsRow)
					parentLotRow.SerialNo = String.Empty
					parentLotRow.EndDate = Date.MinValue
					parentLotRow.ProductionDate = Date.MinValue
					parentLotRow.Location = String.Empty
				End If
			Else
                itemRow = tblCustomProduction.AddCustomProductionRow(selectedItem.ID, _
					selectedItem.Name, _
					qtty, _
                    selectedItem.PriceIn, _
                    selectedItem.PriceOut, _
                    selectedItem.VATValue, _
					1, _
					String.Empty)

				If m_productionCustom.Config.Lot Then
                    lotsDataSource.AddProductionLotsRow(itemRow.RowNumber, selectedItem.ID, String.Empty, Date.MinValue, Date.MinValue, String.Empty)
				End If
			End If

			' Cells locked for an empty row are unlocked once it holds an item.
			targetDataGridView.Rows(i).Cells("Quantity").ReadOnly = False
			targetDataGridView.Rows(i).Cells("Note").ReadOnly = False

            If targetDataGridView.Name = dgProducts.Name AndAlso dgProducts.Columns.Contains("LotName") Then
                dgProducts.Rows(i).Cells("LotName").ReadOnly = False
            End If

			i += 1
		Next

		' The caret goes to Quantity on the row where the insert started, and new rows are turned
		' back on.
		FocusOnCell(targetDataGridView, "Quantity")
		RefreshSummaryLabels()
		targetDataGridView.AllowNewRow = True

        Me.btnNote.Enabled = BtnNoteEnabled()
    End Sub

    ''' <summary>
    ''' Wraps one good in a list. For materials with lot splitting on, a row with a positive qtty
    ''' and a blank LotName loads that item's lots and is split into lot rows. The check uses the
    ''' qtty argument, not the row value, so a call with 0 never splits.
    ''' </summary>
    Protected Sub AddSelectedItems(ByRef targetDataGridView As Controls.MIDataGridViewOperations, _
                                   ByVal goodToAdd As Common.CommonModule.TGood, _
                                   ByVal qtty As Double, _
                                   Optional ByVal processLots As Boolean = True)
        Dim itemsCollection As New List(Of Common.CommonModule.TGood)
        Dim isSplitByLot As Boolean = False

        itemsCollection.Add(goodToAdd)

        If targetDataGridView Is dgMaterials Then
            isSplitByLot = splitByLots
        End If

        AddSelectedItems(targetDataGridView, itemsCollection, qtty)

        If isSplitByLot Then
            targetDataGridView.EndEdit()
            Dim quantity As Double
            Dim lot As String
            Dim i As Integer
            Dim itemID As Integer

            i = targetDataGridView.CurrentRow.Index
            quantity = qtty
            lot = CType(targetDataGridView.Rows(i).Cells("LotName").Value, String)
            itemID = CType(CType(targetDataGridView.Rows(i).DataBoundItem, DataRowView)("ItemID"), Integer)

            If (quantity > 0) AndAlso (lot.Trim = String.Empty) Then
                If processLots Then
                    m_productionCustom.FillItemLots(itemID, quantity)
                    m_productionCustom.SplitByLots(CType(targetDataGridView.DataSource, CustomProductionDataSet), targetDataGridView.CurrentRow.Index)
                End If
            End If
        End If

        RefreshSummaryLabels()
    End Sub

    ''' <summary>
    ''' Fills only the current row from the scanned details. A quantity prefix overrides the barcode
    ''' quantity, and 0 becomes DefaultQtty. PriceOut comes from the goods list after Find. With
    ''' lots on, LotName and the first lot row get the barcode lot data.
    ''' </summary>
    Private Sub AddItemsFromBarcode(ByRef targetDataGridView As Controls.MIDataGridViewOperations, _
                                    ByVal itemDetails As BarcodeItemDetails, _
                                    ByVal qtty As Nullable(Of Double))
        Dim currentOperationData As New OperationData
        Dim selectedItemQtty As Double
        If qtty.HasValue Then
            selectedItemQtty = qtty.Value
        Else
            selectedItemQtty = itemDetails.qtty
        End If

        Dim i As Integer = targetDataGridView.CurrentRow.Index
        Dim tblCustomProduction As CustomProductionTable = CType(targetDataGridView.DataSource, CustomProductionDataSet).CustomProduction
        Dim tableRow As CustomProductionRow = tblCustomProduction(i)

        m_items.Find(itemDetails.goodID)

        tableRow.BeginEdit()
        tableRow.ItemID = itemDetails.goodID
        tableRow.ItemName = itemDetails.goodName
        tableRow.Quantity = If(selectedItemQtty = 0, m_productionCustom.Config.DefaultQtty, selectedItemQtty)
        tableRow.Price = itemDetails.priceIn
        tableRow.PriceOut = m_items.Good.PriceOut
        tableRow.VATValue = itemDetails.vatValue
        tableRow.ItemType = Common.CommonModule.GoodType.Standard
        tableRow.Note = GetPermanentNote()
        tableRow.EndEdit()

        If m_productionCustom.Config.Lot Then
            tableRow.LotName = itemDetails.lot
            Dim parentLotRow As ProductionLotsRow = CType(tableRow.GetChildRows("ProductionLots")(0), ProductionLotsRow)
            parentLotRow.SerialNo = itemDetails.serialNumber
            parentLotRow.EndDate = itemDetails.expiryDate
            parentLotRow.ProductionDate = itemDetails.productionDate
            parentLotRow.Location = itemDetails.storageLocation
        End If
        targetDataGridView.AllowNewRow = True

        Me.btnNote.Enabled = BtnNoteEnabled()
    End Sub

    ''' <summary>
    ''' Runs on Enter in ItemName, but only when the text is empty or differs from the current good
    ''' name. The order is: a single name or code match, then a barcode lookup, then a lot name for
    ''' materials with lot splitting, and finally the goods picker.
    ''' </summary>
    Private Sub ValidateItem(ByRef targetDataGridView As Controls.MIDataGridViewOperations, _
                             ByRef e As System.Windows.Forms.KeyEventArgs, _
                             ByVal cellText As String, _
                             ByVal barcodeToSearchFor As String, _
                             ByVal prefixQtty As Nullable(Of Double))
        Dim isSplitByLot As Boolean = False
        If targetDataGridView Is dgMaterials Then
            isSplitByLot = splitByLots
        End If

        If (m_items.Good.Name <> cellText) Or String.IsNullOrEmpty(cellText) Then
            If (m_items.Find(cellText, False) = Nomenclatures.INomenclature.SearchResultsType.SingleRowFound) Then
                AddSelectedItems(targetDataGridView, m_items.Good, 0, True)
                e.Handled = True
            Else
                Dim barcodeProvider As Nomenclatures.BarcodeSearchProvider = _
                    New Nomenclatures.BarcodeSearchProvider(Me.m_productionCustom.DatabaseApplication)

                Dim productDetails As Nomenclatures.BarcodeItemDetails = _
                    barcodeProvider.Find(m_items.NomenclatureDataSet.Tables("Goods").DefaultView, barcodeToSearchFor, TCountry.None)

                If (productDetails IsNot Nothing) Then
                    AddItemsFromBarcode(targetDataGridView, productDetails, prefixQtty)
                    e.Handled = True

                    If m_productionCustom.Config.Lot Then
                        If isSplitByLot Then
                            Dim lot As String
                            Dim qtty As Double = 0

                            ' A lot number on the barcode brings its quantity; otherwise the
                            ' serial number acts as the lot and the quantity stays 0.
                            If productDetails.lot.Trim <> String.Empty Then
                                lot = productDetails.lot
                                qtty = productDetails.qtty
                            Else
                                lot = productDetails.serialNumber
                            End If

                            Dim expiryDate As DateTime = productDetails.expiryDate
                            Dim productionDate As DateTime = productDetails.productionDate
                            Dim storageLocation As String = productDetails.storageLocation

                            ' A known lot splits the row by that lot; a new empty row with focus
                            ' follows only when the current row is the last one.
                            If m_items.FindByLot(lot) Then
                                m_productionCustom.FillItemLots(productDetails.goodID, productDetails.qtty)
                                m_productionCustom.SplitByLotCriteria(CType(targetDataGridView.DataSource, CustomProductionDataSet), targetDataGridView.CurrentRow.Index, lot, qtty)

                                If targetDataGridView.CurrentCell.RowIndex = targetDataGridView.Rows.Count - 1 Then
                                    AddEmptyRow(targetDataGridView)
                                    FocusOnCell(targetDataGridView, targetDataGridView.Rows.Count - 1, "ItemName")
                                End If
                            Else
                                ' An unknown lot on a weight barcode under the seven-day rule
                                ' opens LotForm for the scanned quantity, and the row is split
                                ' after OK.
                                If productDetails.IsWeightBarcode AndAlso m_productionCustom.Config.WorkMethod = TWorkMethod.SevenDayRule Then
                                    m_productionCustom.FillItemLots(productDetails.goodID, productDetails.qtty)
                                    Dim lotsTable As DataTable = m_productionCustom.LotsInOperation
                                    Dim lotsForm As New LotForm(lotsTable, productDetails.goodID, productDetails.goodName, m_productionCustom.Config, productDetails.qtty, productDetails.measure)

                                    If lotsForm.ShowDialog() = DialogResult.OK Then
                                        m_productionCustom.SplitByLots(CType(targetDataGridView.DataSource, CustomProductionDataSet), targetDataGridView.CurrentRow.Index)
                                        AddEmptyRow(targetDataGridView)
                                        FocusOnCell(targetDataGridView, targetDataGridView.Rows.Count - 1, "ItemName")
                                    End If
                                End If
                            End If
                        Else
                            ' When any lot data is on the barcode, it is stored on the row and its
                            ' first lot row, and a blank lot name becomes "NA". A new empty row
                            ' then takes focus for the next scan.
                            If (productDetails.lot.Trim <> String.Empty) _
                                OrElse (productDetails.serialNumber.Trim <> String.Empty) _
                                OrElse (productDetails.expiryDate <> Date.MinValue) _
                                OrElse (productDetails.productionDate <> Date.MinValue) _
                                Then
                                Dim customProductionRow As CustomProductionRow = CType(targetDataGridView.DataSource, CustomProductionDataSet).CustomProduction(targetDataGridView.CurrentRow.Index)
                                customProductionRow.LotName = productDetails.lot
                                If customProductionRow.LotName.Trim = String.Empty Then
                                    customProductionRow.LotName = "NA"
                                End If
                                Dim parentLotRow As ProductionLotsRow = CType(customProductionRow.GetChildRows("ProductionLots")(0), ProductionLotsRow)
                                parentLotRow.SerialNo = productDetails.serialNumber
                                parentLotRow.EndDate = productDetails.expiryDate
                                parentLotRow.ProductionDate = productDetails.productionDate
                                parentLotRow.Location = productDetails.storageLocation
                                AddEmptyRow(targetDataGridView)

                                FocusOnCell(targetDataGridView, targetDataGridView.Rows.Count - 1, "ItemName")
                            Else
                                If isSplitByLot Then
                                    FocusOnCell(targetDataGridView, "LotName")
                                Else
                                    AddEmptyRow(targetDataGridView)
                                    FocusOnCell(targetDataGridView, targetDataGridView.Rows.Count - 1, "ItemName")
                                End If
                            End If
                        End If
                    Else
                        ' Without lots, each scan ends with a new empty row and focus on its
                        ' ItemName.
                        AddEmptyRow(targetDataGridView)
                        FocusOnCell(targetDataGridView, targetDataGridView.Rows.Count - 1, "ItemName")
                    End If
                ElseIf isSplitByLot AndAlso m_items.FindByLot(cellText) Then
                    AddSelectedItems(targetDataGridView, m_items.Good, 0, True)
                    e.Handled = True
                    m_productionCustom.FillItemLots(m_items.Good.ID, 1)
                    m_productionCustom.SplitByLotCriteria(CType(targetDataGridView.DataSource, CustomProductionDataSet), targetDataGridView.CurrentRow.Index, cellText, 0.0)
                    If targetDataGridView.CurrentCell.RowIndex = targetDataGridView.Rows.Count - 1 Then
                        AddEmptyRow(targetDataGridView)
                        FocusOnCell(targetDataGridView, targetDataGridView.Rows.Count - 1, "ItemName")
                    End If
                Else
                    ShowItems(targetDataGridView)
                    e.Handled = True
                End If
            End If
        End If
    End Sub

	''' <summary>
	''' Applies only to materials with lot splitting, and only when the quantity is positive and no
	''' lot is set yet. Example: quantity 12 and a blank lot load lots for 12 and split the row.
	''' </summary>
	Private Sub SplitLotsFromQuantityField(ByRef targetDataGridView As Controls.MIDataGridViewOperations)
		If Not (targetDataGridView Is dgMaterials AndAlso Me.splitByLots) Then
			Exit Sub
		End If

		Dim result As System.Windows.Forms.DialogResult = DialogResult.OK
		Dim itemID As Integer = DirectCast(dgMaterials.Rows(dgMaterials.CurrentRow.Index).DataBoundItem, DataRowView)("ItemID")
		Dim itemName As String = DirectCast(dgMaterials.Rows(dgMaterials.CurrentRow.Index).DataBoundItem, DataRowView)("ItemName")
		Dim itemType As GoodType = DirectCast(dgMaterials.Rows(dgMaterials.CurrentRow.Index).DataBoundItem, DataRowView)("ItemType")
		Dim quantity As Double = dgMaterials.Rows(dgMaterials.CurrentRow.Index).Cells("Quantity").Value
		Dim lot As String = CType(DirectCast(dgMaterials.Rows(dgMaterials.CurrentRow.Index).DataBoundItem, DataRowView)("LotName"), String).Trim

		If (quantity > 0) AndAlso (lot = String.Empty) Then
			m_productionCustom.FillItemLots(itemID, quantity)
			' Under the seven-day rule, items that are kept in inventory need a confirmed LotForm
			' and Cancel stops the split; other items, and other work methods, split at once.
			If m_productionCustom.Config.WorkMethod = TWorkMethod.SevenDayRule Then
				If IsNonInventoriableItem(itemType) Then
					result = DialogResult.OK
				Else
					m_items.Find(itemID)
					Dim lotsTable As DataTable = m_productionCustom.LotsInOperation
					Dim lotsForm As New LotForm(lotsTable, itemID, itemName, m_productionCustom.Config, m_items.Good.Measure1)

					result = lotsForm.ShowDialog()
				End If
			End If

			If result = DialogResult.OK Then
				m_productionCustom.SplitByLots(m_productionCustom.MaterialsDataSet, dgMaterials.CurrentRow.Index)
			End If
		End If
	End Sub

    ''' <summary>
    ''' Under Set, the operator is filled and locked. Under ReadOnly, both boxes are filled from the
    ''' configured object and active user, then validated, goods are loaded for the location and the
    ''' caret goes to materials. Under Off, nothing is prefilled.
    ''' </summary>
    Protected Overridable Sub FillOperationFields()
        Select Case operatorLock
            Case OperatorLockMode.OperatorLockSet
                m_productionCustom.FillOperator(m_productionCustom.Config.ActiveUserID)
                tbOperator.Text = m_productionCustom.OperatorName
                tbOperator.Enabled = False
            Case OperatorLockMode.OperatorLockReadOnly
                m_productionCustom.FillOperatorAndLocation(m_productionCustom.Config.GetObjectID(m_productionCustom.DatabaseReplication, True), m_productionCustom.Config.ActiveUserID)

                tbLocation.Text = m_productionCustom.LocationName
                tbOperator.Text = m_productionCustom.OperatorName

                tbLocation.Enabled = False
                tbOperator.Enabled = False

                ValidateOperationFields()
                SetDisplayPriceOut()
                m_items.Load(m_productionCustom.LocationID, 0, False)
                FocusOnDataGridView(dgMaterials)
        End Select
    End Sub

	#End Region

	#Region "Form functions"

	''' <summary>
	''' Restore puts the saved layout into the form and grid Tags; TryCast leaves the weight tables
	''' Nothing when no table was saved.
	''' </summary>
	Private Sub InitFormControls()
		SetHelpKeyword(Me, GetResource("strNewCustomProductionCaption"))
		Restore("CustomProductionForm.dat", Me, dgMaterials, dgProducts)

		htColumnsWidthMaterials = TryCast(dgMaterials.Tag, Hashtable)
		htColumnsWidthProducts = TryCast(dgProducts.Tag, Hashtable)
	End Sub

	Protected Sub FocusOnCell(ByRef targetDataGridView As Controls.MIDataGridViewOperations, ByVal colName As String)
		targetDataGridView.CurrentCell = targetDataGridView.Rows(targetDataGridView.CurrentRow.Index).Cells(colName)
		targetDataGridView.CurrentCell.Selected = True
		targetDataGridView.BeginEdit(False)
	End Sub

	''' <summary>
	''' A row index past the end is clamped to the last row, for example 7 with 5 rows gives 4.
	''' </summary>
	Protected Sub FocusOnCell(ByRef targetDataGridView As Controls.MIDataGridViewOperations, ByVal rowIndex As Integer, ByVal colName As String)
		Dim lastRowIndex As Integer = targetDataGridView.Rows.Count - 1
		If rowIndex > lastRowIndex Then
			rowIndex = lastRowIndex
		End If

		targetDataGridView.CurrentCell = targetDataGridView.Rows(rowIndex).Cells(colName)
		targetDataGridView.CurrentCell.Selected = True
		targetDataGridView.BeginEdit(False)
	End Sub

	''' <summary>
	''' Takes the document date from the status bar tag, then runs header and row checks. A model
	''' validation failure puts the caret on the reported cell in materials. A Cancel print choice
	''' stops before saving. Each known database error shows its own message, and every exit still
	''' runs Busy(False).
	''' </summary>
	Private Sub SaveProduction()
		Dim selectedPrintAction As PrintAction
		Try
            m_productionCustom.DocDate = CType(Common.CommonModule.statusBarTag, Date)

			If Not PreValidateOperation() Then
				Exit Sub
			End If

			If Not m_productionCustom.Validate() Then
				MIMessageBox.Show(m_productionCustom.InvalidData.Message, GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
				FocusOnCell(dgMaterials, m_productionCustom.InvalidData.RowIndex, m_productionCustom.InvalidData.ColumnName)
				Exit Sub
			End If

			selectedPrintAction = m_productionCustom.Config.GetPrintAction(True, GetResource("strWarning"), m_productionCustom.DatabaseApplication, False)
			If selectedPrintAction = PrintAction.Cancel Then
				Exit Sub
			End If

            m_productionCustom.Save()


        Catch ex As DatabaseWrongLanguageException
            WriteError(ex, "btnSave_Click")
            MIMessageBox.Show(GetResource("strWrongServerLocalization"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Exit Sub

        Catch ex As DatabaseConnectionException
            WriteError(ex, "btnSave_Click")
            MIMessageBox.Show(GetResource("strNoConnection"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Exit Sub

        Catch ex As DatabaseNoSpaceException
            WriteError(ex, "btnSave_Click")
            MIMessageBox.Show(GetResource("strDatabaseSpaceIsFull"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Exit Sub

        Catch ex As DatabaseCorruptedException
            WriteError(ex, "btnSave_Click")
            MIMessageBox.Show(GetResource("strDatabaseIsCorrupted"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Exit Sub

        Catch ex As ReplicationIdentityRangeException
            WriteError(ex, "btnSave_Click")
            MIMessageBox.Show(GetResource("strReplicationIdentityRangeException"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Exit Sub

        Catch ex As DatabaseTriggerMessageException
            WriteError(ex, "btnSave_Click")
            MIMessageBox.Show(ex.Message, GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Exit Sub

        Catch ex As ConcurrencyException
            ' A concurrency failure is reported with the model's InvalidData, like a validation
            ' failure.
            MIMessageBox.Show(m_productionCustom.InvalidData.Message, GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            FocusOnCell(dgMaterials, m_productionCustom.InvalidData.RowIndex, m_productionCustom.InvalidData.ColumnName)
            Exit Sub

        Catch ex As Exception
            ErrorReport.ShowError(ex, "btnSave_Click", GetResource("strOperSaveError"))
            Exit Sub
        Finally
            Busy(False)
        End Try

        ' Reached only after a successful save, because every failure above leaves the method. A
        ' printing error is reported, but the document is already saved.
        Try
            Common.CommonModule.Busy(True)

            PrintDocument(selectedPrintAction)

            m_productionCustom.ClearOperation()

            ClearControls()

        Catch ex As Exception
            ErrorReport.ShowError(ex, "PrintDocuments", GetResource("strErrorPrintingDocument"))
        Finally
            Busy(False)
            SetMDIStatus(String.Empty)
        End Try
    End Sub

	''' <summary>
	''' DontPrint skips printing. Otherwise the receipt data is fetched by the document's DocNumber
	''' and printed with the ComplexProduction layout.
	''' </summary>
	Private Sub PrintDocument(ByVal documentPrintAction As PrintAction)
		If documentPrintAction = PrintAction.DontPrint Then
			Exit Sub
		End If

		SetMDIStatus(GetResource("strGenerateDoc"))

		Dim dataSource As DataSet = (New DocumentsSource(m_productionCustom.DatabaseApplication, m_productionCustom.Config)).GetReceiptData(Common.CommonModule.TOperType.ComplexProduction, m_productionCustom.DocNumber)

		Dim documentPrintCenter As New PrintCenter(dataSource, m_productionCustom.DatabaseApplication, m_productionCustom.Config)
		documentPrintCenter.Print("ComplexProduction", PrintAndSendEmail.Print)
		documentPrintCenter.Dispose()
	End Sub

	''' <summary>
	''' Which header boxes are cleared depends on the lock mode; under ReadOnly the boxes are kept
	''' and the caret goes back to materials. closingFlag is reset after that focus call, which had
	''' set it. After clearing, btnNote is enabled only for Bulgaria.
	''' </summary>
	Private Sub ClearControls()
		Select Case operatorLock
			Case OperatorLockMode.OperatorLockOff
				tbLocation.Clear()
				tbOperator.Clear()
			Case OperatorLockMode.OperatorLockSet
				tbLocation.Clear()
			Case OperatorLockMode.OperatorLockReadOnly
				FocusOnDataGridView(dgMaterials)
		End Select

		RefreshSummaryLabels()

		closingFlag = False

		lblTotalAmount.Visible = False
		tbLocation.Focus()
        btnNote.Enabled = (m_productionCustom.Config.Country = TCountry.Bulgaria)
	End Sub

	''' <summary>
	''' Fails without a message when the header is invalid, or when either table holds nothing but
	''' its single empty row. Example: one empty materials row and two product rows give False.
	''' </summary>
	Private Function PreValidateOperation() As Boolean
		'Prevalidate One pmaterial;  one product
		If Not ValidateOperationFields() Then
			Return False
        End If

        If Not ((m_productionCustom.MaterialsDataSet.CustomProduction.Rows.Count = 1 AndAlso m_productionCustom.MaterialsDataSet.CustomProduction(0).ItemID = 0) OrElse _
           (m_productionCustom.ProductsDataSet.CustomProduction.Rows.Count = 1 AndAlso m_productionCustom.ProductsDataSet.CustomProduction(0).ItemID = 0)) Then
			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Loads the recipe operations stored under the recipe name, in operation ID order. Recipe-in
	''' rows go to materials and recipe-out rows to products. An empty last row is filled; otherwise
	''' a row is appended, with a lot row when lots are on. Only materials with lot splitting and a
	''' positive quantity are split.
	''' </summary>
	Private Sub LoadRecipe(ByVal recipeName As String)
		Dim sqlCommand As String
		Dim currentRow As CustomProductionRow
		Dim dtsQuery As DataTable = Nothing
		Dim dtsCurrentOperType As CustomProductionTable
		Dim currentLotsDataSource As ProductionLotsTable
		Dim bSplitByLots As Boolean
		' VATValue is stored as a percentage and divided by 100, for example 20 becomes 0.2.
		sqlCommand = "SELECT Acct, GoodID, Qtty, OperType, goods.Name AS GoodName, goods.PriceIn AS goodPriceIn," _
			& " goods.PriceOut2 AS goodPriceOut, (vatgroups.VATValue / 100) AS VATVAlue" _
			& " FROM operations, goods, vatgroups" _
			& " WHERE operations.GoodID = goods.ID AND vatgroups.ID = goods.TaxGroup" _
			& " AND OperType IN (?, ?) AND Note = ?" _
			& " ORDER BY operations.ID"
		Try
			dtsQuery = m_productionCustom.DatabaseApplication.ExecuteDataset(sqlCommand, CInt(Common.CommonModule.TOperType.ComplexRecipeIn), CInt(Common.CommonModule.TOperType.ComplexRecipeOut), recipeName).Tables(0)
			For Each row As DataRow In dtsQuery.Rows
				If CInt(row("OperType")) = CInt(Common.CommonModule.TOperType.ComplexRecipeIn) Then
					dtsCurrentOperType = Me.m_productionCustom.MaterialsDataSet.CustomProduction
					currentLotsDataSource = Me.m_productionCustom.MaterialsDataSet.ProductionLots
					bSplitByLots = splitByLots
				Else
					dtsCurrentOperType = Me.m_productionCustom.ProductsDataSet.CustomProduction
					currentLotsDataSource = Me.m_productionCustom.ProductsDataSet.ProductionLots
					bSplitByLots = False
				End If
				currentRow = dtsCurrentOperType(dtsCurrentOperType.Rows.Count - 1)
				If currentRow.ItemID = 0 Then
                    currentRow.BeginEdit()
                    currentRow.ItemID = CInt(row("GoodID"))
                    currentRow.ItemName = CStr(row("GoodName"))
                    currentRow.Quantity = CDbl(row("Qtty"))
                    currentRow.Price = CDbl(row("goodPriceIn"))
                    currentRow.PriceOut = CDbl(row("goodPriceOut"))
                    currentRow.VATValue = CDbl(row("VATVAlue"))
                    currentRow.EndEdit()
                    If m_productionCustom.Config.Lot Then
                        Dim parentLotRow As ProductionLotsRow = CType(currentRow.GetChildRows("ProductionLots")(0), ProductionLotsRow)
                        parentLotRow.SerialNo = String.Empty
                        parentLotRow.EndDate = Date.MinValue
                        parentLotRow.ProductionDate = Date.MinValue
                        parentLotRow.Location = String.Empty
                    End If
                Else
                    currentRow = dtsCurrentOperType.AddCustomProductionRow(CInt(row("GoodID")), CStr(row("GoodName")), CDbl(row("Qtty")), CDbl(row("goodPriceIn")), CDbl(row("goodPriceOut")), CDbl(row("VATVAlue")), 1, String.Empty)
                    If m_productionCustom.Config.Lot Then
                        currentLotsDataSource.AddProductionLotsRow(currentRow.RowNumber, CInt(row("GoodID")), String.Empty, Date.MinValue, Date.MinValue, String.Empty)
                    End If
                End If
				If bSplitByLots AndAlso currentRow.Quantity > 0 Then
					m_productionCustom.FillItemLots(currentRow.ItemID, currentRow.Quantity)
					m_productionCustom.SplitByLots(TryCast(dtsCurrentOperType.DataSet, CustomProductionDataSet), dtsCurrentOperType.Rows.Count - 1)
				End If
			Next
			Me.dgMaterials.AllowNewRow = True
			Me.dgProducts.AllowNewRow = True
		Catch ex As Exception
			ErrorReport.ShowError(ex, "ProductionCustomForm.LoadRecipe", "")
		Finally
			If dtsQuery IsNot Nothing Then
				dtsQuery.Dispose()
			End If
		End Try
	End Sub

    ''' <summary>
    ''' Sizes each visible lots grid to one row plus its header, and the scrollbar when shown, then
    ''' moves it so its bottom edge stays at y 96; the grid therefore grows upward. Example: row 22
    ''' and header 40 give height 62 and top 34.
    ''' </summary>
    Private Sub CalculateDgLotsPosition()
        If Me.dgProductsLots.Visible AndAlso Me.dgProductsLots.RowCount > 0 Then
            If Me.dgProductsLots.FirstDisplayedCell IsNot Nothing Then
                Me.dgProductsLots.Height = Me.dgProductsLots.FirstDisplayedCell.Size.Height + Me.dgProductsLots.ColumnHeadersHeight
                If Me.dgProductsLots.IsHorizontalScrollBar Then
                    Me.dgProductsLots.Height += Me.dgProductsLots.HorizontalScrollBarHeight
                End If

                If Me.dgProductsLots.Height + Me.dgProductsLots.Location.Y <> 96 Then
                    Me.dgProductsLots.Location = New System.Drawing.Point(Me.dgProductsLots.Location.X, 96 - Me.dgProductsLots.Height)
                End If
            End If
        End If

        If Me.dgMaterialsLots.Visible AndAlso Me.dgMaterialsLots.RowCount > 0 AndAlso Me.dgMaterialsLots.FirstDisplayedCell IsNot Nothing Then
            Me.dgMaterialsLots.Height = Me.dgMaterialsLots.FirstDisplayedCell.Size.Height + Me.dgMaterialsLots.ColumnHeadersHeight
            If Me.dgMaterialsLots.IsHorizontalScrollBar Then
                Me.dgMaterialsLots.Height += Me.dgMaterialsLots.HorizontalScrollBarHeight
            End If

        If Me.dgMaterialsLots.Height + Me.dgMaterialsLots.Location.Y <> 96 Then
                Me.dgMaterialsLots.Location = New System.Drawing.Point(Me.dgMaterialsLots.Location.X, 96 - Me.dgMaterialsLots.Height)
        End If
        End If
    End Sub

    ''' <summary>
    ''' The sums cover every row, including empty ones. The difference is materials minus products,
    ''' for example 10.5 and 8 give 2.5. Compute returns DBNull when no row has a Quantity, and CDbl
    ''' then fails, so each table needs at least one row with a quantity.
    ''' </summary>
    Private Sub RefreshSummaryLabels()
		Dim productsSummary As Double
		Dim materialsSummary As Double

		productsSummary = CDbl(m_productionCustom.ProductsDataSet.CustomProduction.Compute("SUM(Quantity)", String.Empty))

		materialsSummary = CDbl(m_productionCustom.MaterialsDataSet.CustomProduction.Compute("SUM(Quantity)", String.Empty))


		lblMaterialsCount.Text = GetResource("strMaterials").ToUpper & ": " & Format(materialsSummary, m_productionCustom.Config.StringFormatQuantity)
		lblProductsCount.Text = GetResource("strProducts").ToUpper & ": " & Format(productsSummary, m_productionCustom.Config.StringFormatQuantity)
		lblDifference.Text = GetResource("strDifference").ToUpper & ": " & Format(materialsSummary - productsSummary, m_productionCustom.Config.StringFormatQuantity)
    End Sub

	Private Sub SetOperationNotes(ByVal note As String, ByVal isApplyToAll As Boolean)
		' A blank note is applied only when apply-to-all is chosen. Rows without an item never get
		' a note. Without apply-to-all, rows that already have a note keep it. Example: note "A"
		' on notes "" and "B" gives "A" and "B"; apply-to-all gives "A" and "A".
		If Not IsNullOrWhiteSpace(note) OrElse isApplyToAll Then
			For Each row As DataRow In m_productionCustom.MaterialsDataSet.Tables(m_productionCustom.MaterialsDataSet.CustomProduction.TableName).Rows
				If Not IsDBNull(row("Note")) Then
					Dim testNote As String = row("Note").ToString
					If (Not IsNullOrWhiteSpace(testNote) AndAlso Not isApplyToAll) Then
						Continue For
					End If
				End If
				If Not IsDBNull(row("ItemID")) AndAlso CInt(row("ItemID")) <> 0 Then
					row("Note") = note
				End If
			Next row
			For Each row As DataRow In m_productionCustom.ProductsDataSet.Tables(m_productionCustom.ProductsDataSet.CustomProduction.TableName).Rows
				If Not IsDBNull(row("Note")) Then
					Dim testNote As String = row("Note").ToString
					If (Not IsNullOrWhiteSpace(testNote) AndAlso Not isApplyToAll) Then
						Continue For
					End If
				End If
				If Not IsDBNull(row("ItemID")) AndAlso CInt(row("ItemID")) <> 0 Then
					row("Note") = note
				End If
			Next row
			btnNote.Enabled = BtnNoteEnabled()
		End If
	End Sub

	' Setting the font of the Note button if any notes are set so far
	Private Sub SetNoteButtonFont()
		' The note form is created only to read its stored set note, which bolds the button and
		' becomes the document note; it is never shown.
		Using docNote As New NoteForm( _
			Common.CommonModule.TOperType.CustomProduction, _
			m_productionCustom.DatabaseApplication, _
			m_items.Config.Country, _
			Nothing, Nothing, Nothing)
			If docNote.HasSetNote Then
				btnNote.Font = New Font(btnNote.Font, FontStyle.Bold)
                m_productionCustom.DocNote = docNote.Note
            Else
                btnNote.Font = New Font(btnNote.Font, FontStyle.Regular)
            End If
        End Using
    End Sub

	''' <summary>
	''' Returns the set note only when it is marked permanent, and "" otherwise; each newly chosen
	''' item gets this value as its Note.
	''' </summary>
	Private Function GetPermanentNote() As String
		Dim permanentNote As String = ""

        Using permanentOperationNote As New NoteForm( _
        Common.CommonModule.TOperType.CustomProduction, _
        m_productionCustom.DatabaseApplication, _
        m_items.Config.Country, _
        Nothing, Nothing, Nothing)
            If permanentOperationNote.IsPermanentNote Then
                permanentNote = permanentOperationNote.GetSetNote
            End If
        End Using
        Return permanentNote
    End Function

    ''' <summary>
    ''' Always enabled for Bulgaria. Otherwise enabled when an item row in either table has a blank
    ''' note, or when every item row has the same note as the first item row. The materials row 0 is
    ''' used when it holds an item, otherwise the products row 0. Example: notes "x" and "x" enable
    ''' it, and "x" and "y" disable it.
    ''' </summary>
    Private Function BtnNoteEnabled() As Boolean
        If m_productionCustom.Config.Country = TCountry.Bulgaria Then
            Return True
        End If
        Dim firstRowNote As String = String.Empty
		If m_productionCustom.MaterialsDataSet.CustomProduction.Rows.Count > 0 AndAlso _
			m_productionCustom.MaterialsDataSet.CustomProduction.Rows(0)("ItemID").ToString <> "0" Then
			firstRowNote = m_productionCustom.MaterialsDataSet.CustomProduction.Rows(0)("Note").ToString.Trim
		ElseIf m_productionCustom.ProductsDataSet.CustomProduction.Rows.Count > 0 AndAlso _
			m_productionCustom.ProductsDataSet.CustomProduction.Rows(0)("ItemID").ToString <> "0" Then
			firstRowNote = m_productionCustom.ProductsDataSet.CustomProduction.Rows(0)("Note").ToString.Trim
		End If
		Return m_productionCustom.MaterialsDataSet.CustomProduction.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND ItemID <> 0").Length > 0 _
			OrElse m_productionCustom.ProductsDataSet.CustomProduction.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND ItemID <> 0").Length > 0 _
			OrElse (Not IsNullOrWhiteSpace(firstRowNote) AndAlso
			m_productionCustom.MaterialsDataSet.CustomProduction.Select("TRIM(Note) <> '" & firstRowNote.Replace("'", "''") & "' AND ItemID <> 0").Length = 0 _
			AndAlso m_productionCustom.ProductsDataSet.CustomProduction.Select("TRIM(Note) <> '" & firstRowNote.Replace("'", "''") & "' AND ItemID <> 0").Length = 0)
	End Function

	#End Region
End Class
End Namespace
