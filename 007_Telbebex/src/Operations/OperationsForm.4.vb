' Handles keyboard and validation events of the operation grid dgView, turning typed names,
' scanned barcodes and quantity edits into rows held by m_operation. In the Name column, Enter
' resolves the text through m_goods or a BarcodeSearchProvider and adds the good. Depending on lot
' settings, it then fills and splits the row by lots, either directly or through LotForm or
' ChooseLots, and usually appends a blank row and focuses its Name cell. Quantity edits with lot
' splitting re-run the same FillGoodLots and SplitByLots sequence. The handlers share form state
' such as previousRow, disableKeys, fromKeyDown and isTouchScreen, and rely on m_goods.Good being
' whatever the latest Find call left. Grid data errors in numeric columns reset the value to 0,
' and discounts are clamped to plus or minus 100.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports Telbebex.Documents
Imports Telbebex.Resources

Namespace Operations
Partial Public Class OperationsForm
    Inherits Telbebex.Controls.MIForm

    'Goods object used to find pricein and priceout

    'To keep track of what the user was doing with the SelectedRow

    'To remember from which event is AddSelectedGoods called
    'to disable dgView_DataGridViewKeyDown action

    'remember from setup

    'workaround for error crush, example: select index 533 in dgView for database at Demo 8
    Private Sub dgView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgView.DataError
        ' Header cells report index -1, so only real data cells are handled and indexing Columns
        ' and Rows below stays valid.
        If (e.ColumnIndex <> -1) AndAlso (e.RowIndex <> -1) Then
            Try
                ' The value is replaced at the data source, not in the cell: for the four numeric
                ' columns the bound DataRowView field is set to 0, while other columns are left as
                ' they are; any exception raised here is caught and ignored.
                Select Case dgView.Columns(e.ColumnIndex).DataPropertyName
                    Case "Quantity", "PriceIn", "PriceOut", "Discount"
                        CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)(dgView.Columns(e.ColumnIndex).DataPropertyName) = 0
                        Exit Select
                    Case Else
                End Select

                ' if we want to see some info about error - set a break-point here
                Dim newErrorMessage As String = String.Format("Exception: {0}." & Environment.NewLine & _
                                                              "Context: {1}" & Environment.NewLine & _
                                                              "RowIndex x ColumnIndex: {2} x {3}", _
                                                              e.Exception, e.Context, e.RowIndex, e.ColumnIndex)

            Catch exc As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' DataGridviewKeyDown event
    ''' </summary>
    Protected Overridable Sub dgView_OwnKeyDown(sender As Object, e As KeyEventArgs) _
    Handles dgView.OwnKeyDown
        ' Nullable so that "no quantity given" (Nothing) stays distinct from an explicit 0, which
        ' is set when the datamatrix form returns no label type; AddGoodsFromBarcode receives
        ' either.
        Dim qtty As Double?
        Dim myItem As String = String.Empty
        Dim searchText As String
        Dim isBarcode As Boolean
        Dim barcode As String = String.Empty
        Dim retailPrice As String
        ' Keeps any non-numeric text typed before a scanned code; the value "q" later makes the
        ' lot split run without a lot dialog.
        Dim scaleWeight As String = Nothing

        ' myItem stays empty when no cell is in edit mode.
        If IsNothing(dgView.EditingControl) = False Then
            myItem = dgView.EditingControl.Text
            ' On Enter, text stored in the cell's Tag is replayed character by character through
            ' IsBarcodeDetected, each character cast to a Keys value by its character code;
            ' isBarcode is reassigned from the current key further down, so the replay matters
            ' only for its effect on barcode, and the Tag is cleared so it is replayed once.
            If ((e.KeyCode = Keys.Enter) AndAlso (dgView.CurrentCell.Tag IsNot Nothing)) Then
                Dim cellTag As String = dgView.CurrentCell.Tag.ToString
                Dim charIndex As Integer
                For charIndex = 0 To cellTag.Length - 1 Step 1
                    isBarcode = IsBarcodeDetected(CType(Asc(cellTag.Chars(charIndex)), Keys), barcode)
                Next
                dgView.CurrentCell.Tag = Nothing
            End If

        End If

        'Барет кода на кутии с др. датой истечения = эскиз с карточки
        'original name of well be passed to find in goods
        Dim originalName As String = CType(dgView.CurrentRow.DataBoundItem, DataRowView)("OriginalName")

        ' Measure defaults to the strMeasureNumber resource; with a Measure column it comes from
        ' previousRow instead, is passed to FillGoodLots, LotForm and ChooseLots, and is compared
        ' with strMeasureKg to decide on reading the scale.
        Dim previousMeasure As String = Resources.Dictionary.GetResource("strMeasureNumber")
        If dgView.Columns.Contains("Measure") Then
            'after a certain row, the user presses the down arrow key to go to a lower row
            previousMeasure = dgView.Rows(previousRow).Cells("Measure").Value
        End If

        ' Ctrl+F12 groups similar items whatever the current column; m_isGroupingStarted is True
        ' only while GroupSimilarItems runs.
        If e.KeyCode = Keys.F12 AndAlso e.Control Then
            m_isGroupingStarted = True
            m_operation.GroupSimilarItems()
            m_isGroupingStarted = False
        End If

        ' Ctrl+Alt+F8 reprices the operation with the configured VATPrice setting, independent of
        ' the current column.
        If e.Control AndAlso e.Alt AndAlso e.KeyCode = Keys.F8 Then
            m_operation.ChangePricesByVAT(m_operation.Config.VATPrice)
        End If

        isBarcode = IsBarcodeDetected(e.KeyCode, barcode)

        If isBarcode Then
            ' The last barcode.Length characters of the editor text are taken as the code and
            ' anything before them as a prefix. Example: text "124006001" with barcode "4006001"
            ' gives prefix "12" and qtty 12; a prefix above 100000 is capped at 100000, and on a
            ' touch screen a prefix above 100, such as "250", becomes 1. A non-numeric prefix goes
            ' to scaleWeight with qtty Nothing.
            If myItem.Length >= barcode.Length Then
                ' set retailPrice to myItem changed again..
                retailPrice = myItem.Substring(0, myItem.Length - barcode.Length)

                If MI_IsNumber(retailPrice) Then
                    qtty = CDbl(retailPrice)

                    If qtty.Value > 100000 Then
                        qtty = 100000
                    End If

                    If isTouchScreen = True Then
                        If qtty.Value > 100 Then
                            qtty = 1
                        End If
                    End If

                Else
                    scaleWeight = retailPrice
                    qtty = Nothing

                End If

            End If

            ' searchText is the scanned code, otherwise the typed text; it becomes the
            ' BarcodeSearchProvider query and the nomenclature filter value.
            searchText = barcode
        Else
            searchText = myItem
        End If

        ' Only the Name and Quantity columns have their own cases; every column then reaches the
        ' touch-screen Discount check at the end.
        Select Case dgView.CurrentCell.ColumnIndex
            Case dgView.Columns("Name").Index
                ' disableKeys is set while F4 or Enter is being processed, so a key arriving
                ' during that work returns at once.
                If disableKeys Then
                    Return
                End If

                Select Case e.KeyCode
                    Case Keys.F4
                        disableKeys = True
                        fromKeyDown = True
                        ShowNomenclature(False, Nothing)
                        e.Handled = True
                        disableKeys = False
                    ' Enter acts only when the text differs from the row's OriginalName; unchanged
                    ' non-blank text does nothing, and unchanged blank text opens the nomenclature
                    ' list.
                    Case Keys.Enter
                        disableKeys = True
                        If (originalName <> myItem) Then
                            ' disabled executing several times in a row 
                            Busy(True)
                            fromKeyDown = True

                            ' The VB And evaluates both sides, so m_goods.Find runs for scanned
                            ' input too; later reads of m_goods.Good.Catalog3 use the good left by
                            ' this call.
                            If ((m_goods.Find(myItem, False) = INomenclature.SearchResultsType.rstNone) _
                                    And (Not isBarcode)) Then
                                AddSelectedGoods(m_goods.Good, 0, True)
                            Else
                                ' The provider searches the DefaultView of the nomenclature's
                                ' Goods table for the configured country; an empty searchText
                                ' falls back to the typed text.
                                Dim bcProvider As New Nomenclatures.BarcodeSearchProvider(m_operation.DatabaseApplication)  'int64 074 virtual nomenclature
                                If searchText = "" Then
                                    searchText = myItem
                                End If
                                Dim barcodeItem = bcProvider.Find(m_goods.NomenclatureDataSet.Tables("Goods").DefaultView, searchText, m_operation.Config.Country)
                                ' An excise mark that CheckExciseDuplication reports for this
                                ' label type is rejected with a warning, and barcodeItem becomes
                                ' Nothing, so the lot-number or nomenclature search below runs
                                ' instead of adding the item.
                                If ((Not barcodeItem Is Nothing) AndAlso (barcodeItem.LabeledItemData.Excise <> "") _
                                    AndAlso (CheckExciseDuplication(barcodeItem.LabeledItemData.Excise, barcodeItem.LabeledItemData.LabelType))) Then
                                    MIMessageBox.Show(Dictionary.GetResource("strExciseDuplicated"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                    barcodeItem = Nothing
                                End If
                                ' Only for sales and shop trades whose good has a Catalog3 of at
                                ' least 150 characters. The trimmed 15 characters starting at
                                ' position 136 are compared with "2", and together with the
                                ' country group, a blank excise and a LabelType other than -1,
                                ' this opens the datamatrix form.
                                If (Not barcodeItem Is Nothing) AndAlso Len(m_goods.Good.Catalog3) >= 150 AndAlso (m_operation.OperType = TOperType.Sale Or
                                    m_operation.OperType = TOperType.TradeShop) Then
                                    barcodeItem.LabeledItemData.Excise = IIf(barcodeItem.LabeledItemData.Excise Is Nothing, "", barcodeItem.LabeledItemData.Excise)
                                    If ((Trim(Mid(m_goods.Good.Catalog3, 136, 15)) = "2") _
                                        AndAlso (CountryGroup(m_operation.Config.Country, TCountryGroups.eCountryGroupLabeledItemsExport)) _
                                        AndAlso (IsNullOrWhiteSpace(barcodeItem.LabeledItemData.Excise)) _
                                        AndAlso (barcodeItem.LabeledItemData.LabelType <> -1)) Then
                                        Dim labeledItem As TLabeledItemType = New ExciseLabeling(m_operation.DatabaseReplication, m_operation.Config.Country).ShowDatamatrixForm(barcodeItem.goodType)
                                        ' A result of None gives qtty 0 and stores LabelType -1 on
                                        ' the item, which the condition above excludes; otherwise
                                        ' the form's quantity is used and, for Ukraine, a non-zero
                                        ' MRP replaces priceOut1 (MRP 0 keeps the found price).
                                        If labeledItem.LabelType = eLabeledItemsType.None Then
                                            qtty = 0
                                        Else
                                            qtty = labeledItem.Quantity
                                            If m_operation.Config.Country = TCountry.Ukraine Then
                                                barcodeItem.priceOut1 = If(labeledItem.MRP = 0, barcodeItem.priceOut1, labeledItem.MRP)
                                            End If
                                        End If
                                        If labeledItem.LabelType = eLabeledItemsType.None Then
                                            labeledItem.LabelType = -1
                                        End If
                                        barcodeItem.LabeledItemData = labeledItem
                                    End If
                                End If
                                ' qtty here is Nothing, the typed prefix or the datamatrix
                                ' quantity. When the previous row is in kg, primaryBarcode
                                ' contains "w" and the item quantity is 0, the weight is read from
                                ' the scale.
                                If Not barcodeItem Is Nothing Then
                                    AddGoodsFromBarcode(barcodeItem, qtty)
                                    If dgView.Columns.Contains("Measure") Then
                                        previousMeasure = IIf(IsDBNull(dgView.Rows(previousRow).Cells("Measure").Value), String.Empty, dgView.Rows(previousRow).Cells("Measure").Value)
                                        If ((previousMeasure = Resources.Dictionary.GetResource("strMeasureKg")) And
                                            (barcodeItem.primaryBarcode.Contains("w")) And barcodeItem.qtty.Equals(0)) Then
                                            GetQuantityFromScale()
                                        End If
                                    End If

                                    ' AllowNewRow is opened while the row is processed; each
                                    ' branch that appends a blank row through
                                    ' m_operation.AddEmptyRow switches it back off and calls
                                    ' DisableInvalidRow.
                                    dgView.AllowNewRow = True

                                    ' OperationData wraps the bound DataRow of the current grid
                                    ' row; the lot methods take both forms.
                                    Dim row As OperationData = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)

                                    If m_operation.Config.Lot Then
                                        If m_operation.Options.SplitLots Then
                                            ' The lot key is the item's lot, or its serial number
                                            ' when the lot is blank.
                                            Dim lotBarcodeShort As String
                                            If barcodeItem.lot.Trim() <> String.Empty Then
                                                lotBarcodeShort = barcodeItem.lot
                                            Else
                                                lotBarcodeShort = barcodeItem.serialNumber
                                            End If

                                            Dim ExpiryDate As DateTime = barcodeItem.expiryDate
                                            Dim ProductionDate As DateTime = barcodeItem.productionDate
                                            Dim StorLocation As String = barcodeItem.storageLocation

                                            ' For a lot known to m_goods, lots are filled for the
                                            ' item quantity and the row is split by that lot,
                                            ' expiry, production date and location; a blank row
                                            ' follows only when the current row is the last grid
                                            ' row.
                                            If m_goods.FindByLot(lotBarcodeShort) Then
                                                m_operation.FillGoodLots(barcodeItem.goodID, barcodeItem.measure, barcodeItem.measureRatio, _
                                                    barcodeItem.qtty, barcodeItem.measure, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, False)
                                                m_operation.SplitByLotCriteria(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, lotBarcodeShort, ExpiryDate,
                                                                               ProductionDate, StorLocation, barcodeItem.qtty)
                                                If dgView.CurrentCell.RowIndex = (dgView.Rows.Count - 1) Then
                                                    m_operation.AddEmptyRow()

                                                    dgView.AllowNewRow = False
                                                    DisableInvalidRow()
                                                    FocusOnCell((dgView.Rows.Count - 1), "Name")
                                                End If
                                            ElseIf barcodeItem.IsWeightBarcode AndAlso (m_operation.Config.WorkMethod = TWorkMethod.Demand) Then
                                                'Barcode is weighted and lot is not found

                                                m_operation.FillGoodLots(barcodeItem.goodID,
                                                                         barcodeItem.measure, barcodeItem.measureRatio,
                                                    barcodeItem.qtty, previousMeasure,
                                                    CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, False)

                                                ' For a weight barcode in Demand mode with no
                                                ' matching lot, the user picks lots: touch screens
                                                ' through ChooseLots, others through LotForm seeded
                                                ' with the barcode quantity, which splits and
                                                ' appends a blank row only on OK.
                                                If isTouchScreen Then
                                                    ChooseLots(barcodeItem.goodID, barcodeItem.goodName, previousMeasure)
                                                Else

                                                    Dim lotSelectionForm As New LotForm(m_operation.LotsInOperation, barcodeItem.goodID,
                                                                            barcodeItem.goodName, m_operation.Config, barcodeItem.qtty, previousMeasure)

                                                    If lotSelectionForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                                                        m_operation.SplitByLots(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                                                        m_operation.AddEmptyRow()
                                                        dgView.AllowNewRow = False
                                                        DisableInvalidRow()
                                                        FocusOnCell((dgView.Rows.Count - 1), "Name")

                                                    End If
                                                End If


                                            Else
                                                ' Commits the pending edit before the previous row's
                                                ' cells are read.
                                                dgView.EndEdit()
                                                ' Without lot or serial on the barcode, the item's
                                                ' qtty is used unless qtty was set above, e.g. item
                                                ' qtty 1 with typed prefix "3" gives 3. Lots are
                                                ' filled only for a positive quantity on a row whose
                                                ' LotName is still blank.
                                                If barcodeItem.lot.Trim() = String.Empty AndAlso (barcodeItem.serialNumber.Trim() = String.Empty) Then
                                                    Dim qtyQtty As Double = barcodeItem.qtty
                                                    If qtty.HasValue Then
                                                        qtyQtty = qtty.Value
                                                    End If
                                                    Dim lotName As String = dgView.Rows(previousRow).Cells("LotName").Value
                                                    Dim newGoodExpression As String
                                                    newGoodExpression = dgView.Rows(previousRow).Cells("Name").Value
                                                    Dim goodID As Integer = CInt(CType(dgView.Rows(previousRow).DataBoundItem, DataRowView)("GoodID"))
                                                    If qtyQtty > 0 AndAlso (lotName.Trim() = String.Empty) Then
                                                        ' Reloads m_goods.Good so Measure1 and Ratio belong
                                                        ' to previousRow's good.
                                                        m_goods.Find(goodID)
                                                        m_operation.FillGoodLots(goodID, m_goods.Good.Measure1, m_goods.Good.Ratio, qtyQtty, previousMeasure, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, False)
                                                        ' A "q" prefix splits by lots at once. Otherwise
                                                        ' result starts as OK, so outside Demand mode the
                                                        ' split runs without asking; in Demand mode touch
                                                        ' screens go through ChooseLots and others split
                                                        ' only if LotForm returns OK.
                                                        If scaleWeight = "q" Then
                                                            m_operation.SplitByLots(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                                                        Else
                                                            Dim result As DialogResult = DialogResult.OK
                                                            If m_operation.Config.WorkMethod = TWorkMethod.Demand Then
                                                                If isTouchScreen Then
                                                                    ChooseLots(goodID, newGoodExpression, previousMeasure)
                                                                Else
                                                                    Dim lotSelectionForm As New LotForm(m_operation.LotsInOperation, goodID,
                                                                                    newGoodExpression, m_operation.Config, previousMeasure)
                                                                    result = lotSelectionForm.ShowDialog
                                                                End If
                                                            End If
                                                            ' Touch screens in Demand mode skip the split and
                                                            ' the blank row here; row is re-fetched so it
                                                            ' matches the current row after the dialog.
                                                            If (Not isTouchScreen) OrElse (m_operation.Config.WorkMethod <> TWorkMethod.Demand) Then
                                                                row = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                                                                If result = DialogResult.OK Then
                                                                    m_operation.SplitByLots(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                                                                End If
                                                            End If
                                                        End If
                                                        If (Not isTouchScreen) OrElse (m_operation.Config.WorkMethod <> TWorkMethod.Demand) Then
                                                            m_operation.AddEmptyRow()
                                                            dgView.AllowNewRow = False
                                                            DisableInvalidRow()
                                                        End If
                                                        ' Focus moves to the new last row only off touch
                                                        ' screens.
                                                        If (Not isTouchScreen) Then
                                                            FocusOnCell((dgView.Rows.Count - 1), "Name")
                                                        End If
                                                    End If
                                                Else
                                                    ' A barcode carrying a lot or serial that was not
                                                    ' found as a lot sends the user to the Quantity
                                                    ' cell.
                                                    FocusOnCell("Quantity")
                                                End If
                                            End If
                                            '20161101   
                                        ElseIf barcodeItem.lot.Trim() <> String.Empty OrElse (barcodeItem.serialNumber.Trim() <> String.Empty) _
                                            OrElse (barcodeItem.expiryDate <> Nothing) OrElse (barcodeItem.productionDate <> Nothing) _
                                            OrElse (barcodeItem.storageLocation.Trim() <> String.Empty) Then
                                            ' Without lot splitting, any lot, serial, date or
                                            ' location from the barcode is copied onto the row,
                                            ' with a blank lot stored as "NA"; AddLotsDataOnly
                                            ' records it unless IgnoreLots is on, and a blank row
                                            ' always follows.
                                            row.Lot = barcodeItem.lot
                                            row.SerialNo = barcodeItem.serialNumber
                                            row.EndDate = barcodeItem.expiryDate
                                            row.ProductionDate = barcodeItem.productionDate
                                            row.Location = barcodeItem.storageLocation
                                            If row.Lot.Trim() = String.Empty Then
                                                'regression 201404
                                                row.Lot = "NA"
                                            End If
                                            If Not m_operation.Options.IgnoreLots Then
                                                m_operation.AddLotsDataOnly(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                                            End If
                                            '20160606 20160816
                                            m_operation.AddEmptyRow()
                                            dgView.AllowNewRow = False
                                            DisableInvalidRow()
                                            FocusOnCell((dgView.Rows.Count - 1), "Name")
                                        Else
                                            If m_operation.Options.SplitLots Then
                                                FocusOnCell(dgView.CurrentRow.Index, "LotName")
                                            Else
                                                ' A weight barcode for a delivery or consignment in
                                                ' Demand mode on a non-touch screen sends focus to
                                                ' LotName; every other case appends a blank row.
                                                If Not isTouchScreen AndAlso barcodeItem.IsWeightBarcode AndAlso (m_operation.Config.WorkMethod = TWorkMethod.Demand) _
                                                    AndAlso ((m_operation.OperType = TOperType.Delivery) OrElse (m_operation.OperType = TOperType.otConsignment)) Then
                                                    FocusOnCell(dgView.CurrentRow.Index, "LotName")
                                                Else
                                                    m_operation.AddEmptyRow()
                                                    dgView.AllowNewRow = False
                                                    DisableInvalidRow()
                                                    FocusOnCell((dgView.Rows.Count - 1), "Name")
                                                End If
                                            End If
                                        End If
                                        '20160606 20160816
                                    Else
                                        ' With lots off in the configuration, the row is complete
                                        ' once the good is added.
                                        m_operation.AddEmptyRow()
                                        dgView.AllowNewRow = False
                                        DisableInvalidRow()
                                        FocusOnCell((dgView.Rows.Count - 1), "Name")
                                    End If

                                    ' Runs after every item added from a barcode: totals refresh
                                    ' and duplicated goods are checked.
                                    RefreshSummaryLabels()
                                    m_operation.CheckForDuplicatedGoods()
                                    If isTouchScreen Then
                                        ' Grouping runs with list-change events off and a single
                                        ' ResetBindings afterwards, so the grid rebinds once.
                                        If isGroupSimilarItems Then
                                            BindingSourceOperations.RaiseListChangedEvents = False
                                            m_operation.GroupSimilarItems()
                                            BindingSourceOperations.RaiseListChangedEvents = True
                                            BindingSourceOperations.ResetBindings(False)
                                        End If
                                        RefreshRowNumberDisplay(True)
                                        ' A new row is allowed only when the current row holds a
                                        ' good; GoodId 0 marks a blank row.
                                        dgView.AllowNewRow = CInt(m_operation.OperationTable.Rows(dgView.CurrentCell.RowIndex)("GoodId")) <> 0
                                        If Not dgView.AllowNewRow Then
                                            DisableInvalidRow()
                                        End If
                                    End If

                                ElseIf m_operation.Options.SplitLots Then
                                    ' When no barcode item matched and lots are split, the typed
                                    ' text is tried as a lot number: the good is added with
                                    ' quantity 1 and split to that lot with minimum dates and an
                                    ' empty location.
                                    If m_goods.FindByLot(myItem) Then
                                        AddSelectedGoods(m_goods.Good, 0, True)
                                        m_operation.FillGoodLots(m_goods.Good.ID, m_goods.Good.Measure1, m_goods.Good.Ratio, 1, m_goods.Good.Measure1, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, False)
                                        Dim row As OperationData = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                                        m_operation.SplitByLotCriteria(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, myItem, Date.MinValue, Date.MinValue, String.Empty, 1)
                                        If dgView.CurrentCell.RowIndex = dgView.Rows.Count - 1 Then
                                            m_operation.AddEmptyRow()
                                            RefreshRowNumberDisplay(True)
                                            dgView.AllowNewRow = False
                                            DisableInvalidRow()
                                            FocusOnCell((dgView.Rows.Count - 1), "Name")
                                        End If
                                    Else
                                        ' The nomenclature list opens filtered on three barcode
                                        ' and three catalog fields, with Barcode3 matched by
                                        ' substring; searchText is trimmed, stripped of CR and LF,
                                        ' and has single quotes doubled for the filter literal,
                                        ' e.g. 12'A becomes 12''A.
                                        ShowNomenclature(bcProvider.IsMultiple, String.Format("Barcode1 = '{0}'" & _
                                                                                        " OR Barcode2 = '{0}' " & _
                                                                                        "OR Barcode3 LIKE '%{0}%' " & _
                                                                                        "OR Catalog1 = '{0}' " & _
                                                                                        "OR Catalog2 = '{0}' " & _
                                                                                        "OR Catalog3 = '{0}'", searchText.Trim().Replace(vbCr, String.Empty).Replace(vbLf, String.Empty).Replace("'", "''")))

                                    End If
                                Else

                                    ' Same filter when lots are not split.
                                    ShowNomenclature(bcProvider.IsMultiple, String.Format("Barcode1 = '{0}'" & _
                                                                                        " OR Barcode2 = '{0}' " & _
                                                                                        "OR Barcode3 LIKE '%{0}%' " & _
                                                                                        "OR Catalog1 = '{0}' " & _
                                                                                        "OR Catalog2 = '{0}' " & _
                                                                                        "OR Catalog3 = '{0}'", searchText.Trim().Replace(vbCr, String.Empty).Replace(vbLf, String.Empty).Replace("'", "''")))
                                End If

                            End If
                            ' Pairs with Busy(True) above; the key is marked handled so the grid
                            ' does not process Enter again.
                            Busy(False)
                            e.Handled = True
                        ElseIf myItem.Trim() = String.Empty Then
                            ShowNomenclature(False, Nothing)
                            e.Handled = True
                        End If
                        ' Releases the guard set for F4 or Enter.
                        disableKeys = False

                    Case Keys.F9
                        ' On touch screens F9 is left unhandled and the method exits, skipping the
                        ' Discount check below.
                        If isTouchScreen Then
                            e.Handled = False
                            Exit Sub
                        End If

                End Select

            Case dgView.Columns("Quantity").Index
                Select Case e.KeyCode
                    Case Keys.F12
                        ' Plain F12 duplicates the row unless lots are split; Ctrl+F12 was already
                        ' taken as grouping.
                        If (Not e.Control) Then
                            If (Not m_operation.Options.SplitLots) Then
                                DuplicateOperationRow()
                            End If
                        End If
                    Case Keys.Enter, Keys.Return, Keys.Right, Keys.Left, Keys.Down, Keys.Up, Keys.Tab, Keys.F4
                        ' With lot splitting, leaving or confirming a quantity may redistribute
                        ' lots: the old value is read first, then the edit is committed with the
                        ' grid briefly disabled and its layout suspended, and the new values are
                        ' read from previousRow.
                        If m_operation.Options.SplitLots Then
                            Dim result As DialogResult = DialogResult.OK
                            Dim previousQtty As Double = dgView.Rows(previousRow).Cells("Quantity").Value
                            'Force the new value to be commited to the table
                            dgView.SuspendLayout()
                            dgView.Enabled = False
                            dgView.EndEdit()
                            dgView.Enabled = True
                            dgView.ResumeLayout()

                            Dim newQtty As Double = dgView.Rows(previousRow).Cells("Quantity").Value
                            Dim lotName As String = dgView.Rows(previousRow).Cells("LotName").Value
                            Dim newGoodExpression As String = dgView.Rows(previousRow).Cells("Name").Value
                            Dim goodID As Integer = CInt(CType(dgView.Rows(previousRow).DataBoundItem, DataRowView)("GoodID"))
                            Dim itemGoodType As GoodType = CInt(CType(dgView.Rows(previousRow).DataBoundItem, DataRowView)("GoodType"))

                            ' Logs whether the quantity changed.
                            LogAdvancedData(previousQtty <> newQtty)
                            ' Lots are re-selected for a positive quantity when the row has no lot
                            ' yet, F4 was pressed, or the quantity changed in an operation that is
                            ' neither inventory nor web, with ReadOnlyLots on, IgnoreLots off, and
                            ' not non-touch Demand mode. Example: changing 5 to 8 on a touch
                            ' screen with a lot set, ReadOnlyLots on and IgnoreLots off re-runs
                            ' the fill.
                            If newQtty > 0 AndAlso (lotName.Trim() = String.Empty OrElse (e.KeyCode = Keys.F4) OrElse Not ((previousQtty = newQtty) OrElse (m_operation.OperType = TOperType.otInventory _
                                                                               OrElse m_operation.OperState = TOperationState.osWeb) OrElse (Not m_operation.Options.ReadOnlyLots) OrElse (m_operation.Options.IgnoreLots) OrElse (Not isTouchScreen AndAlso m_operation.Config.WorkMethod = TWorkMethod.Demand))) Then
                                m_goods.Find(goodID)
                                m_operation.FillGoodLots(goodID, m_goods.Good.Measure1, m_goods.Good.Ratio, newQtty, previousMeasure, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, False)
                                ' Demand mode asks for lots: ChooseLots on touch screens, LotForm
                                ' otherwise except for non-inventoriable goods, for which result
                                ' stays OK.
                                If m_operation.Config.WorkMethod = TWorkMethod.Demand Then
                                    If isTouchScreen Then
                                        ChooseLots(goodID, newGoodExpression, previousMeasure)
                                    Else
                                        If Not IsNonInventoriableItem(itemGoodType) Then


                                            Dim lotSelectionForm As New LotForm(m_operation.LotsInOperation, goodID,
                                                                    newGoodExpression, m_operation.Config, previousMeasure)

                                            result = lotSelectionForm.ShowDialog
                                        End If
                                    End If
                                End If
                                ' List-change events are off during SplitByLots, and the column
                                ' index is kept across ResetBindings so focus returns to the same
                                ' column. Row counts before and after decide on a blank row: one
                                ' is added only if the split changed the count, the last row holds
                                ' a good and AllowNewRow is on.
                                If (Not isTouchScreen) OrElse (m_operation.Config.WorkMethod <> TWorkMethod.Demand) Then
                                    Dim row As OperationData = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                                    Dim rowCount As Integer = m_operation.OperationTable.Rows.Count
                                    If result = DialogResult.OK Then
                                        BindingSourceOperations.RaiseListChangedEvents = False
                                        m_operation.SplitByLots(row, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                                        BindingSourceOperations.RaiseListChangedEvents = True
                                        Dim tmpCurCellColumnIndex As Integer = dgView.CurrentCell.ColumnIndex
                                        BindingSourceOperations.ResetBindings(False)
                                        FocusOnCell(dgView.Columns(tmpCurCellColumnIndex).Name)
                                    End If
                                    Dim rowCountAft As Integer = m_operation.OperationTable.Rows.Count
                                    If dgView.AllowNewRow AndAlso (CInt(m_operation.OperationTable.Rows(m_operation.OperationTable.Rows.Count - 1)("GoodID")) <> 0) AndAlso (rowCount <> rowCountAft) Then

                                        m_operation.AddEmptyRow()
                                        dgView.AllowNewRow = False
                                        DisableInvalidRow()
                                    End If
                                    ' Renumbers rows after any split.
                                    RefreshRowNumberDisplay(False)
                                End If

                            End If

                        End If

                    Case Keys.F
                        If e.Control Then
                            dgView.EndEdit() ' an edit of the quantity ends first, so its text does not overwrite the weight
                            m_operation.GetQttyFromScale(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                        End If
                End Select

        End Select
        ' On a touch screen, Enter in Discount ends the row: on the last row with AllowNewRow on,
        ' a blank row is appended and numbering refreshed, then focus moves to the Name cell of
        ' the next row.
        If isTouchScreen AndAlso (dgView.CurrentCell.ColumnIndex = dgView.Columns("Discount").Index AndAlso e.KeyCode = Keys.Enter) Then
            If dgView.CurrentCell.RowIndex = dgView.Rows.Count - 1 AndAlso dgView.AllowNewRow Then
                m_operation.AddEmptyRow()
                dgView.AllowNewRow = False
                DisableInvalidRow()
                RefreshRowNumberDisplay(True)
            End If
            FocusOnCell(dgView.CurrentCell.RowIndex + 1, "Name")
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub dgView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgView.CellValidated
        ' Acts only when the current cell is in the Discount column. The value is clamped to
        ' -100..100 (150 becomes 100, -120 becomes -100, 40 is unchanged), then PriceCorrection
        ' recalculates the row; text that does not parse, including a DBNull giving "", leaves the
        ' value and skips PriceCorrection.
        If Not dgView.CurrentCell Is Nothing AndAlso (dgView.Columns.Contains("Discount")) Then
            If (dgView.CurrentCell.ColumnIndex = dgView.Columns("Discount").Index) Then
                Dim discount As Double
                If Double.TryParse(dgView.Rows(e.RowIndex).Cells("Discount").Value.ToString(), discount) Then
                    If discount > 100 Then
                        dgView.Rows(e.RowIndex).Cells("Discount").Value = 100
                    ElseIf discount < -100 Then
                        dgView.Rows(e.RowIndex).Cells("Discount").Value = -100
                    End If
                    PriceCorrection(e.RowIndex)
                End If
            End If
        End If
    End Sub

End Class
End Namespace
