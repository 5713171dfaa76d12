' Builds the import form's parameter grid and the matching set of preview columns for the current
' operation type. FillOperationParameters adds one row per parameter to dtOperationDetails, with a
' localized label and a value taken from the setup data. It records each row's position in
' m_rowIndices and appends grid column definitions to arrPreviewColumns. Which rows and columns
' appear depends on m_OperType and on m_Config flags for additional columns, hidden delivery
' prices and lots. The isInit flag makes the build run once: later calls return at once until
' something else clears it.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources

Namespace WarehousePro
Partial Class ImportFromExcelForm
    Inherits Controls.MIForm

#Region "Methods"

    ''' <summary>
    ''' Fills the operation parameters grid.
    ''' </summary>
    Private Sub FillOperationParameters()
        ' Two separate lists are built side by side: parameter rows in dtOperationDetails and
        ' preview columns in arrPreviewColumns. They do not line up one to one. Some parameter
        ' rows have no column, such as Sheet, First row, Last row, and Barcode, Catalog or Code
        ' when their flag is off. Some columns have no row, such as Currency and RowSum. A
        ' position in one list therefore cannot be used as a position in the other.
        Dim row As DataRow
        Dim column As Controls.MIDataGridViewTextBoxColumn
        ' Counts the parameter rows added so far, so it always equals the index the next row will
        ' get in dtOperationDetails. Each block stores it into m_rowIndices and then increments
        ' it. Rows that are skipped do not consume an index, so positions shift with the operation
        ' type.
        Dim rowIndex As Integer = 0

        ' Once the grid has been built, repeated calls keep the existing rows and columns, even if
        ' m_OperType or m_Config has changed in the meantime. A rebuild needs isInit reset to
        ' False first.
        If Me.isInit = True Then
            Return
        End If

        ' Both lists are emptied before any row is added. Without this, a rebuild would append a
        ' second copy of every parameter and column, and the indices stored in m_rowIndices would
        ' no longer match the rows.
        Me.dtOperationDetails.Rows.Clear()
        Me.arrPreviewColumns.Clear()

        ' FillSetupData runs only when the workbook contains the sheet named by setupSheetName,
        ' and it runs before the first GetSetupValue call below. hasSetupSheet is only ever set to
        ' True here; this method never sets it back to False.
        If Me.HasSheet(Me.setupSheetName) Then
            Me.FillSetupData()
            Me.hasSetupSheet = True
        End If

        'Sheet
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strSheet")
        ' The Sheet lookup uses the fixed key "Sheet". Every other parameter below is looked up by
        ' its localized resource text, the same string shown in the Param column, so those keys
        ' depend on the resource strings in use.
        Dim setupSheetValue As String = Me.GetSetupValue("Sheet")
        ' A setup value made of a single space falls back to the workbook's active sheet name. Any
        ' other value, including an empty string, is copied into the row as it is.
        If setupSheetValue = " " Then
            row("Value") = Me.GetActiveSheetName()
        Else
            row("Value") = setupSheetValue
        End If
        Me.dtOperationDetails.Rows.Add(row)
        ' m_rowIndices keeps the row position of each parameter, so the rest of the form can find
        ' a parameter's row without searching by label. Here Sheet is always row 0, First row 1
        ' and Last row 2.
        Me.m_rowIndices.Sheet = rowIndex
        rowIndex += 1

        'First row
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strFirstRow")
        ' The setup key is the localized "first row" label, so a setup value stored under a label
        ' from another language would not be found by this lookup.
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strFirstRow"))
        Me.dtOperationDetails.Rows.Add(row)
        Me.m_rowIndices.FirstRow = rowIndex
        rowIndex += 1

        'Last row
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strLastRow")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strLastRow"))
        Me.dtOperationDetails.Rows.Add(row)
        Me.m_rowIndices.LastRow = rowIndex
        rowIndex += 1

        'Barcode
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strBarcode1")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strBarcode1"))
        Me.dtOperationDetails.Rows.Add(row)
        ' AdditionalColumns is a bit set. The And keeps only the standard barcode bit, and CBool
        ' turns any nonzero result into True. The parameter row above is added whether or not the
        ' bit is set; only the preview column depends on it.
        If CBool(Me.m_Config.AdditionalColumns And TAdditionalColumns.acStdBarcode) Then
            column = New Controls.MIDataGridViewTextBoxColumn With {
                .DataPropertyName = "Barcode",
                .HeaderText = Dictionary.GetResource("strBarcode1"),
                .FillWeight = 35
            }
            Me.arrPreviewColumns.Add(column)
        End If

        ' The Barcode index is assigned and rowIndex advances even when no barcode preview column
        ' was created, because the parameter row itself was always added. The same holds for
        ' Catalog and Code below.
        Me.m_rowIndices.Barcode = rowIndex
        rowIndex += 1

        'Catalog
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strCatalog1")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strCatalog1"))
        Me.dtOperationDetails.Rows.Add(row)
        If CBool(Me.m_Config.AdditionalColumns And TAdditionalColumns.acStdCatalog) Then
            column = New Controls.MIDataGridViewTextBoxColumn With {
                .DataPropertyName = "Catalog",
                .HeaderText = Dictionary.GetResource("strCatalog1"),
                .FillWeight = 35
            }
            Me.arrPreviewColumns.Add(column)
        End If

        Me.m_rowIndices.Catalog = rowIndex
        rowIndex += 1

        'Item Code
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strColumnNameItemCode")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strColumnNameItemCode"))
        Me.dtOperationDetails.Rows.Add(row)
        If CBool(Me.m_Config.AdditionalColumns And TAdditionalColumns.acStdCode) Then
            column = New Controls.MIDataGridViewTextBoxColumn With {
                .DataPropertyName = "Code",
                .HeaderText = Dictionary.GetResource("strColumnNameItemCode"),
                .FillWeight = 30
            }
            Me.arrPreviewColumns.Add(column)
        End If

        Me.m_rowIndices.Code = rowIndex
        rowIndex += 1

        'Name
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strColumnNameItem")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strColumnNameItem"))
        Me.dtOperationDetails.Rows.Add(row)

        ' Name, Measure and Quantity always get both a parameter row and a preview column,
        ' whatever the configuration. FillWeight sets each column's share of width relative to the
        ' others when the grid fills its width: Name at 50 gets five times the share of Measure at
        ' 10.
        column = New Controls.MIDataGridViewTextBoxColumn With {
            .DataPropertyName = "Name",
            .HeaderText = Dictionary.GetResource("strColumnNameItem"),
            .Width = 200,
            .FillWeight = 50
        }
        Me.arrPreviewColumns.Add(column)

        Me.m_rowIndices.Name = rowIndex
        rowIndex += 1

        'Measure
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strHeaderMeasure")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strHeaderMeasure"))
        Me.dtOperationDetails.Rows.Add(row)

        ' The Measure column's pixel width is taken from the form's expandY field rather than a
        ' fixed number like the other columns.
        column = New Controls.MIDataGridViewTextBoxColumn With {
            .DataPropertyName = "Measure",
            .HeaderText = Dictionary.GetResource("strHeaderMeasure"),
            .Width = Me.expandY,
            .FillWeight = 10
        }
        Me.arrPreviewColumns.Add(column)

        Me.m_rowIndices.Measure = rowIndex
        rowIndex += 1

        'Quantity
        row = Me.dtOperationDetails.NewRow()
        row("Param") = Dictionary.GetResource("strHeaderQtty")
        row("Value") = Me.GetSetupValue(Dictionary.GetResource("strHeaderQtty"))
        Me.dtOperationDetails.Rows.Add(row)

        column = New Controls.MIDataGridViewTextBoxColumn() With {
            .DataPropertyName = "Quantity",
            .HeaderText = Dictionary.GetResource("strHeaderQtty"),
            .Width = 80,
            .FillWeight = 20
        }
        ' Quantities are right-aligned and shown with the quantity format string from
        ' configuration, so the preview matches how quantities are formatted elsewhere in the
        ' application.
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        column.DefaultCellStyle.Format = Me.m_Config.StringFormatQuantity
        Me.arrPreviewColumns.Add(column)

        Me.m_rowIndices.Qtty = rowIndex
        rowIndex += 1

        ' Price and discount rows depend on the operation type, and so do their indices. Up to
        ' Quantity the rows are always indices 0 to 8. A Delivery therefore gets PriceIn 9,
        ' PriceOut 10 and Discount 11, while a Sale gets PriceOut 9 and Discount 10. Fields in
        ' m_rowIndices that a branch does not assign are left with whatever value they held
        ' before.
        Select Case Me.m_OperType
            Case TOperType.Delivery, TOperType.otInvoiceOutgoing, TOperType.otConsignmentOut, TOperType.otInvoiceOutgoingFixedAssets
                'Incoming price
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strDeliveryPrice")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strDeliveryPrice"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceIn",
                    .HeaderText = Dictionary.GetResource("strDeliveryPrice"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                ' When delivery prices are hidden, only the preview column is made invisible. The
                ' column stays in arrPreviewColumns, and the parameter row and its PriceIn index
                ' are still added, so the price can still be mapped even though it is not shown.
                If Me.m_Config.HideDeliveryPrices Then
                    column.Visible = False
                End If
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.PriceIn = rowIndex
                rowIndex += 1

                'Outgoing price
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strColumnPriceOut")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strColumnPriceOut"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceOut",
                    .HeaderText = Dictionary.GetResource("strColumnPriceOut"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.PriceOut = rowIndex
                rowIndex += 1

                'Discount
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strRPTDiscountlong")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strRPTDiscountlong"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "Discount",
                    .HeaderText = Dictionary.GetResource("strRPTDiscountlong"),
                    .Width = 80,
                    .FillWeight = 10
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Discount uses a fixed one-decimal format rather than a configured one, so a
                ' value of 15 shows as 15.0.
                column.DefaultCellStyle.Format = "0.0"
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.Discount = rowIndex
                rowIndex += 1
            ' Sales, returns, orders, offers and proforma invoices get only an outgoing price and
            ' a discount. PriceIn is not assigned in this branch, and the rows are PriceOut 9 and
            ' Discount 10.
            Case TOperType.Sale, TOperType.otReturn, TOperType.Order, TOperType.Offer, TOperType.ProformaInvoice
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strColumnPriceOut")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strColumnPriceOut"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceOut",
                    .HeaderText = Dictionary.GetResource("strColumnPriceOut"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.PriceOut = rowIndex
                rowIndex += 1

                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strRPTDiscountlong")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strRPTDiscountlong"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "Discount",
                    .HeaderText = Dictionary.GetResource("strRPTDiscountlong"),
                    .Width = 80,
                    .FillWeight = 10
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = "0.0"
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.Discount = rowIndex
                rowIndex += 1
            ' Incoming invoices get only the delivery price, at index 9. Neither PriceOut nor
            ' Discount is assigned, so no rows exist for them.
            Case TOperType.otInvoiceIncoming, TOperType.otInvoiceIncomingFixedAssets
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strDeliveryPrice")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strDeliveryPrice"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceIn",
                    .HeaderText = Dictionary.GetResource("strDeliveryPrice"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                If Me.m_Config.HideDeliveryPrices Then
                    column.Visible = False
                End If
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.PriceIn = rowIndex
                rowIndex += 1
            ' Batch moves carry both a delivery price and an outgoing price (9 and 10) but no
            ' discount row.
            Case TOperType.otMovingBatch
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strDeliveryPrice")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strDeliveryPrice"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceIn",
                    .HeaderText = Dictionary.GetResource("strDeliveryPrice"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                If Me.m_Config.HideDeliveryPrices Then
                    column.Visible = False
                End If
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.PriceIn = rowIndex
                rowIndex += 1

                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strColumnPriceOut")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strColumnPriceOut"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceOut",
                    .HeaderText = Dictionary.GetResource("strColumnPriceOut"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.PriceOut = rowIndex
                rowIndex += 1
            ' Detailed moves use the same two price rows as batch moves, with the delivery price
            ' column subject to HideDeliveryPrices.
            Case TOperType.otMovingDetailed
                'Incoming price
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strDeliveryPrice")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strDeliveryPrice"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceIn",
                    .HeaderText = Dictionary.GetResource("strDeliveryPrice"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                If Me.m_Config.HideDeliveryPrices Then
                    column.Visible = False
                End If
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.PriceIn = rowIndex
                rowIndex += 1

                'Outgoing price
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strColumnPriceOut")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strColumnPriceOut"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceOut",
                    .HeaderText = Dictionary.GetResource("strColumnPriceOut"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.PriceOut = rowIndex
                rowIndex += 1
            ' The delivery price takes index 9 and the discount row follows directly at 10, since
            ' no outgoing-price parameter row is added between them in this branch.
            Case TOperType.otTransferOutDetailed
                'Incoming price
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strDeliveryPrice")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strDeliveryPrice"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceIn",
                    .HeaderText = Dictionary.GetResource("strDeliveryPrice"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                If Me.m_Config.HideDeliveryPrices Then
                    column.Visible = False
                End If
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.PriceIn = rowIndex
                rowIndex += 1

                'Outgoing price
                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "PriceOut",
                    .HeaderText = Dictionary.GetResource("strColumnPriceOut"),
                    .Width = 80,
                    .FillWeight = 20
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = Me.m_Config.StringFormatPrice
                Me.arrPreviewColumns.Add(column)

                'Discount
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strRPTDiscountlong")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strRPTDiscountlong"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "Discount",
                    .HeaderText = Dictionary.GetResource("strRPTDiscountlong"),
                    .Width = 80,
                    .FillWeight = 10
                }
                column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                column.DefaultCellStyle.Format = "0.0"
                Me.arrPreviewColumns.Add(column)
                Me.m_rowIndices.Discount = rowIndex
                rowIndex += 1
            ' These operation types add no price or discount rows at all. Because there is no Case
            ' Else, any type not named in any Case also adds none and falls through to the
            ' Currency column.
            Case TOperType.otBegin, TOperType.otSaleOut, TOperType.otSaleService, TOperType.otReturnOut, TOperType.otPartner, TOperType.otInvoiceWaste, TOperType.WriteOut, TOperType.otProduce
        End Select

        'Currency
        column = New Controls.MIDataGridViewTextBoxColumn() With {
            .DataPropertyName = "Currency",
            .HeaderText = Dictionary.GetResource("strColumnNameCurrency"),
            .Width = 60,
            .FillWeight = 10
        }
        ' Currency is a preview-only column. No parameter row is added for it, so rowIndex does
        ' not advance and m_rowIndices has no entry for it.
        Me.arrPreviewColumns.Add(column)

        ' Lot, serial number, expiry date, production date and location are offered only when lots
        ' are enabled and the document is a delivery, an outgoing invoice or an outgoing fixed-assets invoice.
        ' Consignment out is not included. Otherwise their m_rowIndices fields are not assigned by
        ' this method.
        If Me.m_Config.Lot Then
            If Me.m_OperType = TOperType.Delivery OrElse Me.m_OperType = TOperType.otInvoiceOutgoing OrElse Me.m_OperType = TOperType.otInvoiceOutgoingFixedAssets Then
                'Lot
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strLot")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strLot"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "Lot",
                    .HeaderText = Dictionary.GetResource("strLot"),
                    .Width = 120,
                    .FillWeight = 30
                }
                Me.arrPreviewColumns.Add(column)

                ' For a Delivery with lots enabled, the five lot-related rows follow Discount.
                ' They get Lot 12, SerialNo 13, EndDate 14, ProductionDate 15 and Location 16,
                ' each shown in a 120-pixel column with equal fill weight.
                Me.m_rowIndices.Lot = rowIndex
                rowIndex += 1

                'Serial No
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strHeaderSerialNo")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strHeaderSerialNo"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "SerialNo",
                    .HeaderText = Dictionary.GetResource("strHeaderSerialNo"),
                    .Width = 120,
                    .FillWeight = 30
                }
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.SerialNo = rowIndex
                rowIndex += 1

                'Valid Date
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strHeaderEndDate")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strHeaderEndDate"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "EndDate",
                    .HeaderText = Dictionary.GetResource("strHeaderEndDate"),
                    .Width = 120,
                    .FillWeight = 30
                }
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.EndDate = rowIndex
                rowIndex += 1


                'Production Date
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strHeaderProductionDate")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strHeaderProductionDate"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "ProductionDate",
                    .HeaderText = Dictionary.GetResource("strHeaderProductionDate"),
                    .Width = 120,
                    .FillWeight = 30
                }
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.ProductionDate = rowIndex
                rowIndex += 1

                'Location
                row = Me.dtOperationDetails.NewRow()
                row("Param") = Dictionary.GetResource("strLocation")
                row("Value") = Me.GetSetupValue(Dictionary.GetResource("strLocation"))
                Me.dtOperationDetails.Rows.Add(row)

                column = New Controls.MIDataGridViewTextBoxColumn() With {
                    .DataPropertyName = "Location",
                    .HeaderText = Dictionary.GetResource("strLocation"),
                    .Width = 120,
                    .FillWeight = 30
                }
                Me.arrPreviewColumns.Add(column)

                Me.m_rowIndices.Location = rowIndex
                rowIndex += 1
            End If
        End If

        'Row sum value
        column = New Controls.MIDataGridViewTextBoxColumn() With {
            .DataPropertyName = "RowSum",
            .HeaderText = Dictionary.GetResource("strSortValue"),
            .Width = 80,
            .FillWeight = 20
        }
        ' RowSum is another preview-only column, with no parameter row. Its header comes from the
        ' strSortValue resource, and it always uses two decimals, so 7.5 shows as 7.50.
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        column.DefaultCellStyle.Format = "0.00"
        Me.arrPreviewColumns.Add(column)

        ' The flag is set only after every row and column has been added. If an exception
        ' interrupts the build, isInit stays False, and the next call clears both lists and starts
        ' again from scratch.
        Me.isInit = True
    End Sub

#End Region

End Class
End Namespace
