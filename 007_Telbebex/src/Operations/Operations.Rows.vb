' Converts rows of the operation DataTable into OperationData values and writes them back,
' applying null defaults, unit-ratio scaling, currency and discount pricing, and lot settings as
' values are read. When cash-register printing is on, GetOperationData also builds a receipt line
' from the same values, looking up print name, VAT code and description in the replication
' database. FillBaseDataInOperationRow writes an OperationData into a row inside one
' BeginEdit/EndEdit pair and calls FillSpecificDataInOperationRow so derived classes can add their
' own columns. GroupSimilarItems merges matching rows with total calculation suspended, then
' recalculates totals and reseeds the row number. ChangePricesByVAT and
' ResetOperationsTableSorting rewrite every row in place.
Imports System.Data.SqlClient
Imports Telbebex.WarehousePro
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule

Namespace Operations
Partial Public MustInherit Class operations

#Region " Operation Table and Member Variables"
    'variables used in methods

#End Region

#Region " Change Operation Data"
    'procedure that gets the values from the operations table and returns a structure containing them
    Public Overridable Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
        Dim opData As New OperationData

        ' Each column is read with a fallback for DBNull, so a partly filled row still yields a
        ' complete structure.
        opData.GoodID = IIf(IsDBNull(rowToGet("GoodID")), 0, rowToGet("GoodID"))
        ' Text fields are cut to 255 characters; a null becomes an empty string before truncation.
        opData.Code = Truncate(IIf(IsDBNull(rowToGet("Code")), String.Empty, rowToGet("Code")), 255)
        opData.Barcode1 = Truncate(IIf(IsDBNull(rowToGet("Barcode1")), String.Empty, rowToGet("Barcode1")), 255)
        opData.Catalog1 = Truncate(IIf(IsDBNull(rowToGet("Catalog1")), String.Empty, rowToGet("Catalog1")), 255)
        opData.Name = Truncate(IIf(IsDBNull(rowToGet("Name")), String.Empty, rowToGet("Name")), 255)
        opData.Measure = Truncate(IIf(IsDBNull(rowToGet("Measure")), String.Empty, rowToGet("Measure")), 255)
        ' Ratio defaults to 1 and a stored 0 is also turned into 1 on the next line, so the
        ' divisions by Ratio further down never divide by zero.
        opData.Ratio = IIf(IsDBNull(rowToGet("Ratio")), 1, rowToGet("Ratio"))
        opData.Ratio = IIf(opData.Ratio = 0, 1, opData.Ratio)
        opData.VATValue = IIf(IsDBNull(rowToGet("VATValue")), 0, rowToGet("VATValue"))
        ' VATPercent is not read from its own column and always equals VATValue.
        opData.VATPercent = opData.VATValue
        ' Quantity is scaled by Ratio, so 3 packages with Ratio 12 give 36; the prices below are
        ' divided by the same Ratio, keeping quantity times price unchanged.
        opData.Quantity = IIf(IsDBNull(rowToGet("Quantity")), 1, rowToGet("Quantity")) * opData.Ratio
        opData.StoreQuantity = IIf(IsDBNull(rowToGet("StoreQuantity")), 0, rowToGet("StoreQuantity"))
        opData.Discount = IIf(IsDBNull(rowToGet("Discount")), 0, rowToGet("Discount"))
        opData.LabeledItemData = IIf(IsDBNull(rowToGet("LabeledItem")), New CommonModule.TLabeledItemType, rowToGet("LabeledItem"))

        opData.CurrencyID = IIf(IsDBNull(rowToGet("CurrencyID")), 1, rowToGet("CurrencyID"))
        ' A null CurrencyRate becomes 0, unlike Ratio, so VATIn and VATOut computed further down
        ' come out as zero for such a row.
        opData.CurrencyRate = IIf(IsDBNull(rowToGet("CurrencyRate")), 0, rowToGet("CurrencyRate"))
        opData.Currency = Truncate(IIf(IsDBNull(rowToGet("Currency")), String.Empty, rowToGet("Currency")), 255)
        opData.IsRecipe = IIf(IsDBNull(rowToGet("IsRecipe")), False, rowToGet("IsRecipe"))
        opData.IsFixedPrice = IIf(IsDBNull(rowToGet("IsFixedPrice")), False, rowToGet("IsFixedPrice"))
        opData.FixedPrice = IIf(IsDBNull(rowToGet("FixedPrice")), 0, rowToGet("FixedPrice"))

        opData.GoodType = IIf(IsDBNull(rowToGet("GoodType")), 1, rowToGet("GoodType"))
        opData.ItemRatio = IIf(IsDBNull(rowToGet("ItemRatio")), 1, rowToGet("ItemRatio"))
        opData.Note = Truncate(IIf(IsDBNull(rowToGet("Note")), String.Empty, rowToGet("Note")), 255)

        ' UserRealTime keeps the structure's default when the column is null.
        If rowToGet("UserRealTime") IsNot DBNull.Value Then
            opData.UserRealTime = rowToGet("UserRealTime")
        End If

        'calculate prices and VAT as needed
        Select Case priceToDiscount
            'Purchase in WarehousePro - only PriceIn is discounted
            Case CommonModule.DiscountedPrice.PriceIn
                ' The result of RecalculatePrice is divided by Ratio to give a per-unit price,
                ' e.g. 120 for a package with Ratio 12 becomes 10.
                opData.PriceIn = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn")), opData.CurrencyRate, opData.Discount) / opData.Ratio
                opData.PriceOut = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), opData.CurrencyRate, 0) / opData.Ratio

                'Sales in WarehousePro - only PriceOut is discounted
            Case CommonModule.DiscountedPrice.PriceOut
                ' PriceIn here is passed a rate of 1 and no discount, while the other branches
                ' pass CurrencyRate.
                opData.PriceIn = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn")), 1, 0) / opData.Ratio

                ' calcMode decides how the discounted PriceOut is derived for sales.
                Select Case calcMode
                    Case CalculationMode.Classic
                        opData.PriceOut = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), opData.CurrencyRate, opData.Discount) / opData.Ratio
                    Case CalculationMode.PriceAdjust
                        ' PriceAdjust gets the already ratio-scaled quantity, and a null VATValue
                        ' is passed as 1 here, while opData.VATValue defaults to 0.
                        opData.PriceOut = GetAdjustedPrice(opData.Quantity, _
                                                           IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), _
                                                           IIf(IsDBNull(rowToGet("VATValue")), 1, rowToGet("VATValue")), _
                                                           opData.CurrencyRate, _
                                                           opData.Discount) / opData.Ratio
                    Case CalculationMode.FiscalDevices
                        ' Quantity is rounded to Config.DecimalPlacesQuantity before it reaches
                        ' GetFiscalDevicePrice.
                        opData.PriceOut = GetFiscalDevicePrice(MIRound(opData.Quantity, Config.DecimalPlacesQuantity), _
                                                               IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), _
                                                               IIf(IsDBNull(rowToGet("VATValue")), 1, rowToGet("VATValue")), _
                                                               opData.CurrencyRate, _
                                                               opData.Discount) / opData.Ratio
                    ' Any unlisted mode is handled like Classic.
                    Case Else
                        opData.PriceOut = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), opData.CurrencyRate, opData.Discount) / opData.Ratio
                End Select

            ' With both prices selected, neither price receives the discount, the same result as
            ' the Else branch.
            Case CommonModule.DiscountedPrice.PriceInOut

                opData.PriceIn = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn")), opData.CurrencyRate, 0) / opData.Ratio
                opData.PriceOut = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), opData.CurrencyRate, 0) / opData.Ratio

            Case Else
                opData.PriceIn = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn")), opData.CurrencyRate, 0) / opData.Ratio
                opData.PriceOut = RecalculatePrice(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")), opData.CurrencyRate, 0) / opData.Ratio

        End Select


        ' VAT amounts are converted by currency rate and ratio: VATIn 24 with rate 2 and Ratio 12
        ' becomes 4.
        opData.VATIn = IIf(IsDBNull(rowToGet("VATIn")), 0, rowToGet("VATIn")) * opData.CurrencyRate / opData.Ratio
        opData.VATOut = IIf(IsDBNull(rowToGet("VATOut")), 0, rowToGet("VATOut")) * opData.CurrencyRate / opData.Ratio

        If IsLotsActive = True Then '                               if we use lots

            ' An empty or null lot name is replaced by a single space, the same placeholder used
            ' when lots are off.
            If Len(IIf(IsDBNull(rowToGet("LotName")), String.Empty, rowToGet("LotName"))) > 0 Then
                opData.Lot = IIf(IsDBNull(rowToGet("LotName")), String.Empty, rowToGet("LotName"))
            Else
                opData.Lot = " "
            End If

            ' Len returns a number used as a Boolean, so only lot names with non-blank text are
            ' truncated.
            If Len(Trim(opData.Lot)) Then
                opData.Lot = Truncate(opData.Lot, 255)
            End If

            ' A null LotID falls back to 1, matching the value used when lots are inactive.
            opData.LotID = IIf(IsDBNull(rowToGet("LotID")), 1, rowToGet("LotID"))

        Else '                                                      if we do not use lots

            opData.Lot = " " '                                   set Lot to " "
            opData.LotID = 1 '                                  set LotID = 1

        End If

        ' A receipt line is produced only when printing is enabled and a receipt object already
        ' exists.
        If Me.printToCashRegister AndAlso Not m_cashReceipt Is Nothing Then


            Dim newReceiptLine As New WarehousePro.ReceiptLine

            With newReceiptLine
                .Code = opData.Code
                .Name = opData.Name
                .Quantity = opData.Quantity
                .Measure = opData.Measure
                .Barcode1 = opData.Barcode1
                .Catalog1 = opData.Catalog1
            End With


            ' The printed price always includes VAT: when prices are stored without it, VATOut is
            ' added.
            If IsVATIncluded Then
                newReceiptLine.Price = opData.PriceOut
            Else
                newReceiptLine.Price = opData.PriceOut + opData.VATOut
            End If

            ' Three separate lookups by GoodID fill print name, VAT code and description; each
            ' null result gets a fixed fallback ("Product", "1", " ").
            Dim temp = dbReplication.ExecuteScalar("SELECT Name2 FROM goods g WHERE ID = ?", opData.GoodID)

            newReceiptLine.PrintName = IIf(IsDBNull(temp), "Product", temp)

            temp = dbReplication.ExecuteScalar("SELECT vg.Code FROM vatgroups vg, goods g WHERE vg.ID = g.TaxGroup And g.ID = ?", opData.GoodID)

            newReceiptLine.VATCode = IIf(IsDBNull(temp), "1", temp)

            newReceiptLine.VATValue = opData.VATValue


            temp = dbReplication.ExecuteScalar("SELECT [Description] FROM goods g WHERE ID = ?", opData.GoodID)
            newReceiptLine.ItemDescription = IIf(IsDBNull(temp), " ", temp)
            newReceiptLine.GoodType = opData.GoodType

            ' When the label type is 2, the line is collapsed to a single unit priced at the line
            ' total, e.g. quantity 3 at 5 becomes quantity 1 at 15.
            If Not IsDBNull(opData.LabeledItemData) Then

                newReceiptLine.ItemLabelType = opData.LabeledItemData.LabelType
                newReceiptLine.ItemGTIN = opData.LabeledItemData.GTIN
                newReceiptLine.ItemIdentifier = opData.LabeledItemData.Excise
                newReceiptLine.ItemSerial = opData.LabeledItemData.Serial
                newReceiptLine.ItemPrefix = opData.LabeledItemData.Prefix
                If newReceiptLine.ItemLabelType = 2 Then
                    newReceiptLine.Price = newReceiptLine.Quantity * newReceiptLine.Price
                    newReceiptLine.Quantity = 1
                End If
            End If

            ' Lines with zero quantity are never added; negative quantities are added only when
            ' Config.Country equals 3.
            If newReceiptLine.Quantity > 0 Then
                m_cashReceipt.ReceiptLines.Add(newReceiptLine)
            ElseIf newReceiptLine.Quantity < 0 AndAlso Config.Country = 3 Then
                m_cashReceipt.ReceiptLines.Add(newReceiptLine)
            End If

        End If
        Return opData

    End Function

    'add new row in case of touchscreen only
    Public Overridable Sub AddEmptyRow()
        ' Outside touchscreen mode a row is always added; in touchscreen mode only when the table
        ' is empty or its last row already has a GoodId, so at most one blank row trails the
        ' table.
        If Not m_IsTouchScreen OrElse _
            OperationTable.Rows.Count = 0 OrElse _
            CInt(OperationTable.Rows(OperationTable.Rows.Count - 1).Item("GoodId")) <> 0 Then

            ' The RowNumber of the new row is taken so the matching lot row can point to it
            ' through OperationID.
            Dim idx = CInt(OperationTable.Rows.Add.Item("RowNumber"))
            If IsLotsActive = True Then
                Dim drL As DataRow = m_lotsTable.NewRow
                drL("OperationID") = idx
                m_lotsTable.Rows.Add(drL)
            End If
        End If
    End Sub
#End Region

#Region " Datarow Operations: Add, Read, Modify, Remove"

    ''' <summary>
    ''' Fills Operation DataTable with Header Data
    ''' </summary>
    ''' <param name="dr"></param>
    ''' <param name="opData"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub FillSpecificDataInOperationRow(ByRef dr As DataRow, ByVal opData As OperationData)
    End Sub

    ''' <summary>
    ''' Writes the common OperationData fields into a row within a single edit, so listeners see one
    ''' change rather than one per column.
    ''' </summary>
    Protected Sub FillBaseDataInOperationRow(ByRef dr As DataRow, ByVal opData As OperationData, Optional ByVal rowNumber As Integer = 0)
        With dr
            .BeginEdit()

            .Item("GoodID") = opData.GoodID
            .Item("Code") = opData.Code
            .Item("Barcode1") = opData.Barcode1
            .Item("Catalog1") = opData.Catalog1
            ' OriginalName, OriginalPriceIn and OriginalPriceOut receive the same values as Name,
            ' PriceIn and PriceOut, keeping the incoming values next to ones that may later be
            ' edited.
            .Item("OriginalName") = opData.Name
            .Item("Name") = opData.Name
            .Item("Measure") = opData.Measure
            .Item("ItemRatio") = opData.ItemRatio
            .Item("Ratio") = opData.Ratio
            .Item("Quantity") = opData.Quantity
            ' Non-inventoriable goods always store 0 as StoreQuantity, whatever OperationData
            ' holds.
            If CommonModule.IsNonInventoriableItem(opData.GoodType) Then
                .Item("StoreQuantity") = 0
            Else
                .Item("StoreQuantity") = opData.StoreQuantity
            End If
            .Item("OriginalPriceIn") = opData.PriceIn
            .Item("VATValue") = opData.VATValue

            .Item("PriceIn") = opData.PriceIn

            ' LastPriceIn is written only if the table has that column; a zero in opData is
            ' replaced by GetLastPriceIn for the good.
            If .Table.Columns.Contains("LastPriceIn") Then
                .Item("LastPriceIn") = If((opData.LastPriceIn() = 0), GetLastPriceIn(opData.GoodID), opData.LastPriceIn)
            End If

            .Item("OriginalPriceOut") = opData.PriceOut
            .Item("PriceOut") = opData.PriceOut

            ' This resets the shared VATFlag field itself, not just this row's value, so later
            ' rows also get 0.
            If Not isVATRegistered Then
                VATFlag = 0
            End If

            .Item("VATFlag") = VATFlag

            ' With DoNotApplyDiscount set, the row's Discount is 0 even though the prices already
            ' passed in may reflect a discount.
            If operOptions.DoNotApplyDiscount Then
                ' ignore discount
                .Item("Discount") = 0
            Else
                .Item("Discount") = opData.Discount
            End If

            .Item("CurrencyID") = opData.CurrencyID
            .Item("CurrencyRate") = opData.CurrencyRate
            .Item("Currency") = opData.Currency
            ' PaintDuplicate is cleared on every fill.
            .Item("PaintDuplicate") = False
            .Item("IsRecipe") = opData.IsRecipe
            .Item("IsFixedPrice") = opData.IsFixedPrice
            .Item("FixedPrice") = opData.FixedPrice
            .Item("GoodType") = opData.GoodType
            .Item("UserRealTime") = opData.UserRealTime
            .Item("Note") = opData.Note
            .Item("LabeledItem") = opData.LabeledItemData

            ' The derived-class hook runs before EndEdit, so its writes belong to the same edit.
            FillSpecificDataInOperationRow(dr, opData)
            .EndEdit()
        End With
    End Sub

#End Region

#Region " Procedures Used in Operations"

    'procedure that groups similar items
    Public Overridable Sub GroupSimilarItems()
        ' Merges rows describing the same item into the first occurrence, summing quantities and
        ' deleting the later rows.
        Dim drRowOne, drRowTwo As OperationData
        Dim count, w, index As Integer
        Dim isSameGood As Boolean

        ' Totals are suspended while rows are modified and deleted, then computed once at the end.
        SuspendTotalCalculationWhenAddingRow()

        For count = 0 To OperationTable.Rows.Count - 1

            drRowOne = GetOperationRow(OperationTable.Rows(count))
            w = 0

            ' w is reset for each outer row, so the scan always starts at the row right after
            ' count.
            index = count + 1 - w
            While index <= OperationTable.Rows.Count - 1
                drRowTwo = GetOperationRow(OperationTable.Rows(index))

                ' Without Config.Lot, rows match on good, both prices and trimmed note; with lots,
                ' PriceOut is not compared but lot, serial, dates and location are, and notes are
                ' compared untrimmed.
                If Not Config.Lot Then
                    isSameGood = drRowTwo.GoodID = drRowOne.GoodID AndAlso _
                                 drRowTwo.PriceIn = drRowOne.PriceIn AndAlso _
                                 drRowTwo.PriceOut = drRowOne.PriceOut AndAlso _
                                 Trim(drRowTwo.Note) = Trim(drRowOne.Note)
                Else
                    isSameGood = drRowTwo.GoodID = drRowOne.GoodID AndAlso _
                    drRowTwo.Lot = drRowOne.Lot AndAlso
                    drRowTwo.PriceIn = drRowOne.PriceIn AndAlso
                    drRowTwo.SerialNo = drRowOne.SerialNo AndAlso
                    drRowTwo.EndDate = drRowOne.EndDate AndAlso
                    drRowTwo.ProductionDate = drRowOne.ProductionDate AndAlso
                    drRowTwo.Location = drRowOne.Location AndAlso
                    drRowTwo.Note = drRowOne.Note
                End If

                If isSameGood Then
                    ' Example: rows A(2), B, A(3): at count 0 the third row matches, A becomes 5,
                    ' the third row is deleted and index steps back so the row that moves into its
                    ' place is checked next.
                    drRowOne.Quantity += drRowTwo.Quantity

                    ModifyOperationRow(OperationTable.Rows(count), drRowOne)

                    DeleteOperationRow(index)
                    w += 1
                    index -= 1
                End If

                index += 1
            End While

            ' A For loop's upper bound is evaluated once, so this exit stops count from running
            ' past a table that shrank through deletions.
            If count + 1 >= OperationTable.Rows.Count Then Exit For
        Next

        ResumeTotalCalculationWhenAddingRow()

        CalculateTotal()

        ' The auto-increment seed is set to one past the last RowNumber so rows added later
        ' continue the numbering.
        If OperationTable.Rows.Count > 0 Then ReseedAutoIncrementColumn(CInt(OperationTable.Rows(OperationTable.Rows.Count - 1).Item("RowNumber")) + 1)
    End Sub

    'procedure that changes the price with VAT/ VAT to price
    Public Sub ChangePricesByVAT(ByVal addVAT As Boolean)
        Dim opData As OperationData

        ' calculationPrice picks which price column to convert; the other price is left as it is.
        For count As Integer = 0 To OperationTable.Rows.Count - 1
            opData = GetOperationRow(OperationTable.Rows(count))

            If addVAT Then
                If calculationPrice = "PriceIn" Then
                    opData.PriceIn = CalculatePriceWithVAT(opData.PriceIn, opData.VATValue)
                Else
                    opData.PriceOut = CalculatePriceWithVAT(opData.PriceOut, opData.VATValue)
                End If
            Else
                If calculationPrice = "PriceIn" Then
                    opData.PriceIn = CalculatePriceWithoutVAT(opData.PriceIn, opData.VATValue)
                Else
                    opData.PriceOut = CalculatePriceWithoutVAT(opData.PriceOut, opData.VATValue)
                End If
            End If

            ' Each row is rewritten through ModifyOperationRow, so the converted price replaces
            ' the stored one.
            ModifyOperationRow(OperationTable.Rows(count), opData)
        Next
    End Sub

    ''' <summary>
    ''' The fix for "Sales: Нерални броеве места за ТСА".
    ''' </summary>
    Public Sub ResetOperationsTableSorting()
        ' Rows holding a real item (non-blank name and positive GoodID) get SortIndex 0 and all
        ' others get 1, so placeholder rows sort after items.
        For Each oRow As DataRow In Me.OperationTable.Rows
            If (oRow("Name").ToString().Trim() <> String.Empty) AndAlso (CInt(oRow("GoodID")) > 0) Then
                ' SortIndex is written only when it differs from the target value.
                If (CInt(oRow("SortIndex")) <> 0) Then
                    oRow("SortIndex") = 0
                End If
            Else
                If (CInt(oRow("SortIndex")) <> 1) Then
                    oRow("SortIndex") = 1
                End If
            End If
        Next 'oRow
    End Sub

#End Region

End Class
End Namespace
