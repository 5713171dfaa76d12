' Handles the goods grid of an operation form: rows are filled from scanned barcodes or picked in
' the goods dialog, with later measure and currency changes converting prices and rates row by
' row. Header validation gates editing by unlocking the grid only after partner, object, operator
' and the goods list all resolve. ClearControls undoes this and LoadGoods sets the goodsLoaded
' flag that validation checks. Row edits go through m_operation.GetOperationRow and
' ModifyOperationRow, and cell formatting reads computed flag columns to paint problem cells red
' with tooltips. Several overridable empty hooks let derived forms add touch-screen or field-state
' behaviour.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures

Namespace Operations

Partial Public Class OperationsForm
    Inherits Telbebex.Controls.MIForm

#Region " MEMBERS "

#End Region

#Region " GOODS "

    ''' <summary>
    ''' Fills the grid's current row from a decoded barcode, so dgView.CurrentRow must be bound to a
    ''' DataRowView. An explicit qtty wins over the barcode's quantity, but a price barcode
    ''' overrides both, as traced below.
    ''' </summary>
    Protected Overridable Sub AddGoodsFromBarcode(ByVal itemDetails As BarcodeItemDetails, ByVal qtty As Double?)
        Dim operationRowData As New OperationData()
        SetOperationData(operationRowData)

        Dim realQtty As Double

        If qtty.HasValue Then
            realQtty = qtty.Value
        Else
            realQtty = itemDetails.qtty
        End If

        ' Must run before any m_goods.Good read below, since every stock, type and price value is
        ' taken from the good found here.
        m_goods.Find(itemDetails.goodID)

        Dim realPrice As Double
        ' With a price barcode the price comes from the code itself. A weight barcode also
        ' supplies the quantity. Otherwise the quantity is 1, unless the GS1 check reports a
        ' duplicate, in which case the barcode quantity is kept. Example: a non-weight price
        ' barcode whose code is not a duplicate yields quantity 1 even if qtty was 5.
        If itemDetails.IsPriceBarcode Then
            realPrice = itemDetails.priceOut1
            If itemDetails.IsWeightBarcode Then
                realQtty = itemDetails.qtty
            Else
                If Nomenclatures.ExciseLabeling.CheckGS1Datamatrix(itemDetails.LabeledItemData.Excise, m_operation.Config.Country) = eGS1ValidationResult.GS1Duplicate Then
                    realQtty = itemDetails.qtty
                Else
                    realQtty = 1
                End If
            End If
        Else
            ' Plain barcodes take the good's own sale price.
            realPrice = m_goods.Good.PriceOut
        End If

        operationRowData.GoodID = itemDetails.goodID
        operationRowData.Code = itemDetails.code
        operationRowData.Barcode1 = itemDetails.primaryBarcode
        operationRowData.Catalog1 = itemDetails.primaryCatalog
        operationRowData.Name = itemDetails.goodName
        operationRowData.Measure = itemDetails.measure
        ' A zero quantity, from either source, falls back to the configured default, so a row is
        ' never added with quantity 0 at this step.
        operationRowData.Quantity = IIf(realQtty = 0, m_operation.Config.DefaultQtty, realQtty)
        operationRowData.StoreQuantity = m_goods.Good.Qtty
        operationRowData.PriceIn = itemDetails.priceIn
        operationRowData.PriceOut = realPrice
        operationRowData.VATValue = itemDetails.vatValue
        operationRowData.Discount = m_partners.Partner.Discount
        operationRowData.CurrencyID = Currency.DefaultCurrency.ID
        operationRowData.CurrencyRate = Currency.DefaultCurrency.ExchangeRate
        operationRowData.Currency = Currency.DefaultCurrency.Currency
        operationRowData.IsRecipe = m_goods.Good.IsRecipe
        operationRowData.FixedPrice = m_goods.Good.PriceOut2
        operationRowData.ItemRatio = itemDetails.ratio
        operationRowData.Note = m_operation.GetPermanentNote()
        operationRowData.IsFixedPrice = m_goods.Good.Type = GoodType.FixedPrice
        operationRowData.GoodType = m_goods.Good.Type
        operationRowData.LabeledItemData = itemDetails.LabeledItemData

        ' Labeled-item handling applies only to sales and shop trades whose Catalog3 is at least
        ' 150 characters, because the flag read next sits in the 15-character field starting at
        ' position 136.
        If Len(m_goods.Good.Catalog3) >= 150 AndAlso (m_operation.OperType = TOperType.Sale Or m_operation.OperType = TOperType.TradeShop) Then
            If Trim(Mid$(m_goods.Good.Catalog3, 136, 15)) = "2" AndAlso CountryGroup(m_operation.Config.Country, TCountryGroups.eCountryGroupLabeledItemsExport) Then

                ' Prompts for a datamatrix only when no excise code arrived with the barcode and
                ' the item is not already marked as error.
                If IsNullOrWhiteSpace(operationRowData.LabeledItemData.Excise) AndAlso operationRowData.LabeledItemData.LabelType <> eLabeledItemsType.error Then
                    Dim datamatrixResult As TLabeledItemType = New ExciseLabeling(m_operation.DatabaseReplication, m_operation.Config.Country).ShowDatamatrixForm(operationRowData.GoodType)
                    ' Cancelling the datamatrix form leaves the row with quantity 0 rather than
                    ' the default quantity.
                    If datamatrixResult.LabelType = eLabeledItemsType.None Then
                        operationRowData.Quantity = 0
                    Else
                        operationRowData.Quantity = datamatrixResult.Quantity
                        If (m_operation.Config.Country = TCountry.Russia) Then ' цена производителя
                            ' For Russia a nonzero MRP from the label replaces the sale price; an
                            ' MRP of 0 keeps the price computed above.
                            operationRowData.PriceOut = IIf(datamatrixResult.MRP = 0, operationRowData.PriceOut, datamatrixResult.MRP)
                        End If
                    End If

                    ' A None result is stored as error, so the test at the prompt skips asking
                    ' again for data carrying this marker.
                    If datamatrixResult.LabelType = eLabeledItemsType.None Then
                        datamatrixResult.LabelType = eLabeledItemsType.error
                    End If
                    operationRowData.LabeledItemData = datamatrixResult
                End If
            End If
        End If

        ' With lots enabled the row starts on the default lot, with no serial number or location.
        If isLotActive Then
            operationRowData.Lot = m_operation.GetDefaultLot()
            operationRowData.SerialNo = String.Empty
            operationRowData.Location = String.Empty
        End If

        ' Derived forms get the last say on the values before they are written to the row.
        SetSpecificOperationDataValues(operationRowData)

        ' Events are suppressed so writing many fields does not refresh the grid per field; the
        ' single ResetBindings(False) below repaints once, keeping the column schema.
        BindingSourceOperations.RaiseListChangedEvents = False

        m_operation.ModifyOperationRow(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row, operationRowData)

        BindingSourceOperations.RaiseListChangedEvents = True
        BindingSourceOperations.ResetBindings(False)

        ' Runs after the row is written, so it works on the updated data.
        RestoreInvalidRow()

        btnNote.Enabled = BtnNoteEnabled()

        If Not isTouchScreen Then
            RaiseEvent ReportItemValueChanged("good", m_goods.Good)
        End If

    End Sub


#End Region

#Region " PRICE AND PRICE DISPARITIES "

#End Region

#Region " FORM VALIDATION "

    Protected Overridable Sub GoToPreviousField()
        tbObject.Focus()
    End Sub


    ''' <summary>
    ''' Checks, in order, partner, object and operator, then whether goods are loaded. Each failure
    ''' makes the grid read-only, disables options, focuses the offending box, clears ClosingFlag
    ''' and returns False. With validateOnly set, a pass returns True without unlocking the grid or
    ''' moving focus.
    ''' </summary>
    Protected Overridable Function ValidateOperationFields(Optional ByVal validateOnly As Boolean = False) As Boolean
        ' Any missing nomenclature makes validation fail at once, with no UI changes.
        If m_partners Is Nothing Then
            Return False
        End If

        If m_objects Is Nothing Then
            Return False
        End If

        If m_users Is Nothing Then
            Return False
        End If

        'partner and object search

        If m_partners.Search(tbPartner.Text.Trim) = INomenclature.SearchResultsType.MULTIPLE_RESULTS Then
            dgView.ReadOnly = True
            btnOptions.Enabled = False
            tbPartner.Focus()
            ClosingFlag = False
            Return False
        End If
        ' The object is searched unless the operator lock is read-only.
        If operatorLock <> OperatorLockMode.OperatorLockReadOnly Then

            If m_objects.Search(tbObject.Text.Trim) = INomenclature.SearchResultsType.MULTIPLE_RESULTS Then
                dgView.ReadOnly = True
                btnOptions.Enabled = False
                tbObject.Focus()
                ClosingFlag = False
                Return False
            End If
        End If

        ' The operator is checked only when the lock is off. An ambiguous exact Find fails at once
        ' for non-numeric text, while numeric text gets a second chance through Search and fails
        ' only if that is also ambiguous.
        If operatorLock = OperatorLockMode.OperatorLockOff Then
            If m_users.Find(tbOperator.Text.Trim, False) = INomenclature.SearchResultsType.MULTIPLE_RESULTS Then
                If IsNumeric(tbOperator.Text.Trim) Then
                    If m_users.Search(tbOperator.Text.Trim) = INomenclature.SearchResultsType.MULTIPLE_RESULTS Then
                        dgView.ReadOnly = True
                        btnOptions.Enabled = False
                        tbOperator.Focus()
                        ClosingFlag = False
                        Return False
                    End If
                Else
                    dgView.ReadOnly = True
                    btnOptions.Enabled = False
                    tbOperator.Focus()
                    ClosingFlag = False
                    Return False
                End If
            End If
        End If

        ' goods are not loaded
        If Not goodsLoaded Then
            dgView.ReadOnly = True
            btnOptions.Enabled = False
            tbObject.Focus()
            ClosingFlag = False
            Return False
        End If

        ' On success the grid becomes editable, column states are refreshed and ClosingFlag is
        ' set; each failure path above clears it.
        If Not validateOnly Then
            dgView.ReadOnly = False
            btnOptions.Enabled = True
            SetColumnsState()
            ChangeOperationFieldsState()
            FocusOnDataGridView()
            ClosingFlag = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' Resets the header for a new operation. The lock mode decides what survives: off clears
    ''' object and operator, set clears only object, and any other mode keeps both. goodsLoaded is
    ''' cleared, so ValidateOperationFields fails until goods are loaded again.
    ''' </summary>
    Protected Overridable Sub ClearControls()
        tbPartner.Clear()
        Select Case operatorLock
            Case OperatorLockMode.OperatorLockOff
                tbObject.Clear()
                tbOperator.Clear()
            Case OperatorLockMode.OperatorLockSet
                tbObject.Clear()
        End Select
        CleanNoteForm()
        ClosingFlag = False
        goodsLoaded = False
        createAdvancedPaymentFlag = False
        createNewOperationFlag = False
        lblTotalValue.Visible = False
        lblTotalVAT.Visible = False
        lblTotalSum.Visible = False
        lblUSN.Visible = False
        tbPartner.Focus()
        RefreshSummaryLabels()
    End Sub

#End Region

#Region " VIEWING DATA "

#Region " DataGridView events "


    ''' <summary>
    ''' Cell-formatting handler that colours cells red and sets tooltips from the row's computed
    ''' flag columns. On touch screens the last grid row is skipped. Any exception inside leaves the
    ''' cell with its default style.
    ''' </summary>
    Protected Overridable Sub PaintData(ByVal e As DataGridViewCellFormattingEventArgs)
        If isTouchScreen AndAlso e.RowIndex = dgView.Rows.Count - 1 Then
            Exit Sub
        End If

        Try
            If TypeOf dgView.Rows(e.RowIndex).DataBoundItem Is DataRowView Then

                Dim drv As DataRowView = dgView.Rows(e.RowIndex).DataBoundItem

                ' Tooltips are cleared on every format pass so a message does not stay after its
                ' condition stops holding.
                dgView.Rows(e.RowIndex).Cells("Quantity").ToolTipText = String.Empty
                If dgView.Columns.Contains("PriceIn") Then dgView.Rows(e.RowIndex).Cells("PriceIn").ToolTipText = String.Empty
                If dgView.Columns.Contains("PriceOut") Then dgView.Rows(e.RowIndex).Cells("PriceOut").ToolTipText = String.Empty

                ' duplicate goods
                If CBool(drv.Item("PaintDuplicate")) AndAlso dgView.Columns.Contains("Name") AndAlso e.ColumnIndex = dgView.Columns("Name").Index Then
                    e.CellStyle.ForeColor = Color.Red
                End If


                If e.ColumnIndex = dgView.Columns("Quantity").Index Then
                    If isTouchScreen AndAlso m_operation.Config.Lot Then
                        dgView.Rows(e.RowIndex).Cells("Quantity").ToolTipText = drv.Item("LotName").ToString()
                    End If
                    ' There is no Controling of Store only inventoriable items (that use and manage lots and QTTY)
                    ' If Quantity > 0 check New PaintQtty Column and paint it if is needed.
                    If m_operation.OperState <> TOperationState.Edit AndAlso m_operation.Options.PaintQtty AndAlso _
                                Not IsDBNull(drv.Item("PaintQtty")) AndAlso CBool(drv.Item("PaintQtty")) AndAlso _
                                Val(drv.Item("Quantity")) <> 0 AndAlso Not IsNonInventoriableItem(drv.Item("GoodType")) Then
                        e.CellStyle.ForeColor = Color.Red
                        If m_operation.Config.Lot Then
                            dgView.Rows(e.RowIndex).Cells("Quantity").ToolTipText = _
                                String.Format(m_operation.GetResourceString("strInvalidEnoughQttyLots"), _
                                         drv.Item("Name"), drv.Item("LotName"))
                        Else
                            dgView.Rows(e.RowIndex).Cells("Quantity").ToolTipText = _
                                String.Format(m_operation.GetResourceString("strInvalidEnoughQtty"), drv.Item("Name"))
                        End If
                    End If
                End If

                ' price
                If dgView.Columns.Contains("PriceOut") AndAlso e.ColumnIndex = dgView.Columns("PriceOut").Index Then
                    If isTouchScreen Then
                        ' Reassigning the expression makes the DataTable recompute the PaintPrice
                        ' column before it is read.
                        drv.DataView.Table.Columns("PaintPrice").Expression = drv.DataView.Table.Columns("PaintPrice").Expression
                    End If

                    If CBool(drv.Item("PaintPrice")) Then
                        e.CellStyle.ForeColor = Color.Red
                        dgView.Rows(e.RowIndex).Cells("PriceOut").ToolTipText = String.Format(m_operation.GetResourceString("strPriceDisparity"), drv.Item("Name"))
                    ElseIf CInt(drv.Item("GoodID")) > 0 AndAlso CDbl(drv.Item("PriceOut")) = 0 Then
                        e.CellStyle.ForeColor = Color.Red
                    End If
                End If

                ' price in
                If dgView.Columns.Contains("PriceIn") AndAlso e.ColumnIndex = dgView.Columns("PriceIn").Index Then
                    If CInt(drv.Item("GoodID")) > 0 AndAlso CDbl(drv.Item("PriceIn")) = 0 Then
                        e.CellStyle.ForeColor = Color.Red
                    End If
                    ' A purchase price that differs from OriginalPriceIn is painted red, with a
                    ' tooltip showing old and new values. This test runs after the zero test, so a
                    ' row that meets both gets only this tooltip.
                    If CInt(drv.Item("GoodID")) > 0 AndAlso CDbl(drv.Item("OriginalPriceIn")) <> CDbl(drv.Item("PriceIn")) Then
                        e.CellStyle.ForeColor = Color.Red
                        dgView.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = String.Format(m_operation.GetResourceString("strPriceInChanged"), drv.Item("OriginalPriceIn").ToString, drv.Item("PriceIn").ToString)
                    End If
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub


#End Region

#End Region

#Region "NAVIGATION"

    ''' <summary>
    ''' A negative number means there is no document to move to, so nothing changes. Otherwise the
    ''' number is stored before loading, and the fields and caption are refreshed from the loaded
    ''' operation.
    ''' </summary>
    Protected Overridable Sub GoToNextDocument(ByVal nextDocNumber As Integer)
        If nextDocNumber > -1 Then
            'Navigation through documents.
            m_operation.DocNumber = nextDocNumber
            m_operation.LoadOperationFromDatabase(m_operation.DocNumber)
            FillOperationFields()
            lblCaption.Text = m_operation.GetCaptionText()
        End If
    End Sub

#End Region

#Region " LOAD INITIAL DATA "

    ''' <summary>
    ''' Loads the goods for the operation's object. If loading reports a constraint problem, the
    ''' user is warned, the form is closed and goodsLoaded stays false, which blocks
    ''' ValidateOperationFields.
    ''' </summary>
    Protected Overridable Sub LoadGoods(Optional ByVal showAll As Boolean = False)
        m_goods.Load(m_operation.ObjectID, 0, showAll)
        If m_goods.HasConstraintExOnLoad Then
            MIMessageBox.Show(
                m_operation.GetResourceString("strPlsRebuildItemsInStock"),
                m_operation.GetResourceString("strWarning"),
                MIMessageBox.MIMessageBoxButtons.OK,
                MIMessageBox.MIMessageBoxIcon.Error)

            Try
                ' Close is queued through BeginInvoke, so it runs after the current handler
                ' returns rather than in the middle of it.
                BeginInvoke(New MethodInvoker(AddressOf Close))
            Catch ex As Exception
                ' Do nothing
            End Try

            goodsLoaded = False
        Else
            goodsLoaded = True
        End If
    End Sub

#End Region

#Region " MEASURES "

    ''' <summary>
    ''' Runs when the row's measure combo changes and only while refreshPrice is set. It stores the
    ''' new measure, then converts prices by the good's ratio, but only when the selection differs
    ''' from oldMeasure.
    ''' </summary>
    Protected Overridable Sub MeasureChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)
        Dim ratio As Double
        If refreshPrice Then
            Dim dec6 As Decimal
            Dim goodID As Integer
            Dim tileDimensions As String
            Dim tileFields() As String
            Dim iLen As Integer
            Dim i As Integer
            Dim dec3 As Decimal
            Dim tileFieldsValid As Boolean
            Dim tileField As String

            ' Measures that need whole numbers round the quantity half-to-even first: 2.5 becomes
            ' 2, 3.5 becomes 4.
            If dgView.Columns.Contains("Quantity") AndAlso HasWholeNumberMeasure(e.ComboItem) Then
                CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("Quantity") =
                    Math.Round(CDbl(dgView.Rows(dgView.CurrentCell.RowIndex).Cells("Quantity").Value), MidpointRounding.ToEven)
            End If

            CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("Measure") = e.ComboItem
            goodID = DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Item("GoodID")
            m_goods.Find(goodID)
            ' A zero ratio skips the conversion entirely, which also avoids dividing by zero
            ' below.
            If m_goods.Good.Ratio <> 0 Then
                ratio = m_goods.Good.Ratio
                If m_IsJalrilor Then
                    tileFieldsValid = True
                    tileDimensions = m_goods.Good.Catalog3
                    ' Catalog3 is read as fixed 15-character fields. A value shorter than 105
                    ' characters that does not start with a space is left-padded with 15 - (length
                    ' Mod 15) spaces. Example: 30 characters become 45, since 30 Mod 15 = 0 gives
                    ' 15 extra.
                    If tileDimensions.Length < 105 AndAlso tileDimensions.Length > 0 AndAlso tileDimensions.Substring(0, 1) <> " " Then
                        iLen = 15 - (tileDimensions.Length Mod 15)
                        tileDimensions = tileDimensions.PadLeft(tileDimensions.Length + iLen)
                    End If
                    ' The loop bound is fixed at the start, and each comma shifts later text by
                    ' one, hence Step 16. Example: 45 characters get commas at 15 and 31, giving
                    ' three 15-character fields.
                    For i = 15 To tileDimensions.Length - 1 Step 16
                        tileDimensions = tileDimensions.Insert(i, ",")
                    Next
                    tileFields = tileDimensions.Split(","c)
                    For i = 0 To tileFields.Length - 1
                        tileField = tileFields(i).Trim
                        ' Fields 0–1 must be decimals 0–999.9 of at most 5 characters, and field 2
                        ' a decimal 0–9.99999 of at most 7. Fields 3–4 must be integers, and field
                        ' 5 a decimal 0–999.99999 of at most 9. Fields after 5 are ignored.
                        Select Case i
                            Case 0, 1
                                If tileField.Length > 5 OrElse Not Decimal.TryParse(tileField, dec3) OrElse CDbl(dec3) > 999.9 OrElse dec3 < 0 Then
                                    tileFieldsValid = False
                                End If
                            Case 2
                                If tileField.Length > 7 OrElse Not Decimal.TryParse(tileField, dec6) OrElse CDbl(dec6) > 9.99999 OrElse dec6 < 0 Then
                                    tileFieldsValid = False
                                End If
                            Case 3, 4
                                If Not IsNumeric(tileField) OrElse tileField.Contains(".") OrElse tileField.Contains(",") Then
                                    tileFieldsValid = False
                                End If
                            Case 5
                                If tileField.Length > 9 OrElse Not Decimal.TryParse(tileField, dec3) OrElse CDbl(dec3) > 999.99999 OrElse dec3 < 0 Then
                                    tileFieldsValid = False
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    ' Only field 2 sets dec6. So when all checked fields are valid and field 2 is
                    ' nonzero, it replaces the good's ratio; fewer than three fields leave dec6 at
                    ' 0 and keep the good's ratio.
                    If tileFieldsValid AndAlso dec6 <> 0 Then
                        ratio = CDbl(dec6)
                    End If
                End If

                If e.ComboItem <> oldMeasure Then
                    Try
                        Dim data As OperationData = m_operation.GetOperationRow(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                        ' Leaving the base measure multiplies prices by the ratio, and returning
                        ' to it divides. Example: ratio 12 turns a price of 2 into 24 and back to
                        ' 2. The oldMeasure check keeps one switch from being applied twice.
                        If e.ComboItem.ToLowerInvariant <> m_goods.Good.Measure1.ToLowerInvariant Then
                            data.Ratio = ratio
                            data.PriceIn = data.PriceIn * ratio
                            data.PriceOut = data.PriceOut * ratio
                        Else
                            data.Ratio = 1
                            data.PriceIn = data.PriceIn / ratio
                            data.PriceOut = data.PriceOut / ratio
                        End If
                        m_operation.ModifyOperationRow(data, DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row)

                    Catch ex As Exception
                        ErrorReport.ShowError(ex, "OperationsForm.MeasureChanged", "")
                    End Try

                    oldMeasure = e.ComboItem
                End If
            End If
        End If
    End Sub

#End Region

#Region " CURRENCY "

    ''' <summary>
    ''' If ChangeAllCurrencies is false, only the current row takes the chosen currency. If it is
    ''' true, every row of the operation table does. Either way, each row gets the currency's ID,
    ''' name and exchange rate.
    ''' </summary>
    Protected Overridable Sub CurrencyChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)
        Dim data As OperationData
        Dim changeAll As Boolean = m_operation.ChangeAllCurrencies()

        If Not changeAll Then
            m_currency.Find(e.ComboItem, False)
            data = m_operation.GetOperationRow(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
            data.CurrencyID = m_currency.Currency.ID
            data.Currency = m_currency.Currency.Currency
            data.CurrencyRate = m_currency.Currency.ExchangeRate
            m_operation.ModifyOperationRow(data, DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
            Exit Sub
        End If

        If changeAll Then
            For Each row As DataRow In m_operation.OperationTable.Rows
                m_currency.Find(e.ComboItem, False)
                data = m_operation.GetOperationRow(row)
                data.CurrencyID = m_currency.Currency.ID
                data.Currency = m_currency.Currency.Currency
                data.CurrencyRate = m_currency.Currency.ExchangeRate
                m_operation.ModifyOperationRow(data, row)
            Next
        End If
    End Sub

#End Region

#Region " ToolStrip buttons "

    Protected Sub SetDatagridViewSizeAndPosition(ByVal gridSize As Size, ByVal gridLocation As Point)
        dgView.Size = gridSize
        dgView.Location = gridLocation
    End Sub


    ''' <summary>
    ''' Opens the goods dialog seeded with the text being typed, or the current cell's value, and
    ''' adds the chosen goods. Autocomplete on the Name editor is removed while the dialog is open
    ''' and restored afterwards. Returns the dialog's result, or Cancel if anything throws.
    ''' </summary>
    Protected Overridable Function ShowNomenclature(Optional isMultiple As Boolean = False, Optional groupFilter As String = Nothing) As DialogResult
        Busy(True)
        Try
            If dgView.CurrentCell IsNot Nothing AndAlso dgView.Columns.Contains("Name") AndAlso dgView.Columns("Name").Index = dgView.CurrentCell.ColumnIndex AndAlso dgView.EditingControl IsNot Nothing Then
                CType(dgView.EditingControl, TextBox).AutoCompleteCustomSource = Nothing
            End If
            Dim input As String

            If dgView.EditingControl IsNot Nothing Then
                input = dgView.EditingControl.Text
            Else
                input = CStr(dgView.CurrentCell.Value)
            End If

            ' The row index is kept so a touch screen can return focus to that row's Quantity cell
            ' after goods are added.
            Dim temp As Integer = dgView.CurrentCell.RowIndex

            m_goods.Find(input, False)
            SetAvailableGoods()
            Using frmNomen As New Nomenclatures.GoodsForm(m_goods, True, True)
                ' For multiple choice, the dialog is filtered by groupFilter and put in choice
                ' mode.
                If isMultiple Then
                    frmNomen.RowFilter = groupFilter
                    frmNomen.IsChoice = True
                End If

                If frmNomen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    AddSelectedGoods(frmNomen.SelectedNomenclatures, 0)
                    RefreshGoodsButtonsTouchScreen()
                    If isTouchScreen AndAlso temp > -1 Then FocusOnCell(temp, "Quantity")

                Else
                    RefreshGoodsButtonsTouchScreen()
                End If

                If dgView.CurrentCell IsNot Nothing AndAlso dgView.Columns.Contains("Name") AndAlso dgView.Columns("Name").Index = dgView.CurrentCell.ColumnIndex AndAlso dgView.EditingControl IsNot Nothing Then
                    CType(dgView.EditingControl, TextBox).AutoCompleteCustomSource = m_goods.AutoCompleteSource
                End If

                ' Busy is cleared both here and in the error path, so the form does not stay busy
                ' after a failure.
                Busy(False)
                Return frmNomen.DialogResult
            End Using
        Catch ex As Exception
            WriteError(ex, "OperationsForm.ShowNomenclature")
            Busy(False)
        End Try
        Return DialogResult.Cancel
    End Function

    ''' <summary>
    ''' Does nothing here. ShowNomenclature calls it after the goods dialog closes, whatever the
    ''' result.
    ''' </summary>
    Protected Overridable Sub RefreshGoodsButtonsTouchScreen()

    End Sub

    Protected Overridable Sub FixBindingContextTouchScreen()

    End Sub

    ''' <summary>
    ''' Does nothing here. ShowNomenclature calls it just before the goods dialog opens.
    ''' </summary>
    Protected Overridable Sub SetAvailableGoods()

    End Sub

    ''' <summary>
    ''' Does nothing here. ValidateOperationFields calls it when a full validation passes.
    ''' </summary>
    Protected Overridable Sub ChangeOperationFieldsState()

    End Sub

#End Region

#Region "Print Receipt"
    Protected Overridable Sub SetPrintReceiptFlag()
        ' Resets the flag to its default value.
        mustPrintReceipt = Nothing
    End Sub

#End Region


End Class

End Namespace
