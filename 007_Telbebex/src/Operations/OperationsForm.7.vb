' Builds the set of grid columns for an operation document from a list of column identifiers, so
' the same form can show a different column layout for each operation type. The identifier list is
' first reordered by SetColumnsOrder, and each entry then maps to one preconfigured column, with
' its header, binding, format, alignment, fill weight and editability. Headers come from the
' operation's resource strings or from the shared resource dictionary, and several columns read
' the operation's type, options and configuration flags to decide their header, visibility or
' read-only state. The result is a typed array of columns in display order, ready for the caller
' to put into the grid.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Database.Classes
Imports Telbebex.Operations.CommonFunctions
Imports Telbebex.Controls.Security
Imports Telbebex.Documents
Imports System.Windows.Forms

Namespace Operations
Partial Public Class OperationsForm
    Inherits Controls.MIForm

#Region "Operation inits"

    ''' <summary>
    ''' Returns one configured column for each recognised identifier, in the order that
    ''' SetColumnsOrder gives. Unrecognised identifiers are skipped, and so are the four
    ''' delivery-price identifiers while isPriceInHidden is set, so the result can be shorter than
    ''' the input. An empty list gives an empty array. Any column that is built is added to the
    ''' result even when it starts out hidden, which keeps it in the grid so it can be shown later.
    ''' </summary>
    Protected Function InitDataGridViewColumns(ByVal arrColumnsName As String()) As DataGridViewColumn()

        ' Typed as the base DataGridViewColumn so one variable can hold every column kind below.
        ' That is why the text box-only MaxInputLength and IsCustomizable settings need a
        ' DirectCast.
        Dim col As DataGridViewColumn = Nothing

        ' Collects the columns as they are built; it is turned into a typed array only at the end.
        Dim arrColumns As New ArrayList()

        ' Reordering happens before the loop, so the output order is the reordered order and not
        ' the order the caller passed in.
        arrColumnsName = SetColumnsOrder(arrColumnsName)

        For Each colName In arrColumnsName

            ' Each identifier carries a two-character prefix that is dropped before matching, so
            ' for example "xxQuantity" selects the "Quantity" case. An identifier exactly two
            ' characters long gives an empty string that matches no case and is skipped. A shorter
            ' one makes Substring throw.
            Dim colType As String = colName.Substring(2, colName.Length - 2)
            Select Case colType
                Case "RowNumber"
                    ' Every column here is given SortMode Programmatic, so clicking a header does
                    ' not sort the grid by itself; any sorting has to be done by the form's own
                    ' code.
                    col = New MIDataGridViewTextBoxColumn
                    col.DataPropertyName = "RowNumber"
                    col.Name = "RowNumber"
                    col.HeaderText = m_operation.GetResourceString("strNo")
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' The second argument to GetColumnWeight is the default fill weight for the
                    ' key. With the defaults alone, RowNumber (6) gets about an eighth of the
                    ' width that Name (50) gets.
                    col.FillWeight = GetColumnWeight("RowNumber", 6)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Code"
                    ' Code, Barcode1 and Catalog1 are read-only, so the grid shows these
                    ' identifying values but does not let the user edit them.
                    col = New MIDataGridViewTextBoxColumn
                    col.ReadOnly = True
                    col.Name = "Code"
                    col.DataPropertyName = "Code"
                    col.HeaderText = m_operation.GetResourceString("strCode")
                    col.FillWeight = GetColumnWeight("Code", 12)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Barcode1"
                    col = New MIDataGridViewTextBoxColumn
                    col.ReadOnly = True
                    col.Name = "Barcode1"
                    col.DataPropertyName = "Barcode1"
                    col.HeaderText = m_operation.GetResourceString("strBarcode")
                    col.FillWeight = GetColumnWeight("Barcode1", 20)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Catalog1"
                    col = New MIDataGridViewTextBoxColumn
                    col.ReadOnly = True
                    col.Name = "Catalog1"
                    col.DataPropertyName = "Catalog1"
                    col.HeaderText = m_operation.GetResourceString("strCatalog")
                    col.FillWeight = GetColumnWeight("Catalog1", 20)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Name"
                    ' The goods name uses the operations-specific text box column type rather than
                    ' the plain one used by most other columns.
                    col = New MIDataGridViewOperationsTextBoxColumn
                    col.Name = "Name"
                    col.DataPropertyName = "Name"
                    col.HeaderText = m_operation.GetResourceString("strHeaderGoodName")
                    col.FillWeight = GetColumnWeight("Name", 50)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Measure"
                    ' Measure is an operations combo box column; this method does not set its list
                    ' of choices.
                    col = New MIDataGridViewOperationsComboBoxColumn()
                    col.Name = "Measure"
                    col.DataPropertyName = "Measure"
                    col.HeaderText = m_operation.GetResourceString("strHeaderMeasure")
                    col.FillWeight = GetColumnWeight("Measure", 10)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Quantity"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.Name = "Quantity"
                    col.DataPropertyName = "Quantity"
                    ' Unlike the other headers, the quantity header text comes from
                    ' GetQuantityHeaderText instead of a fixed resource key.
                    col.HeaderText = GetQuantityHeaderText()
                    ' The numeric columns share the qttyStringFormat and priceStringFormat fields,
                    ' so changing either field changes every quantity or price column built after
                    ' that.
                    col.DefaultCellStyle.Format = qttyStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("Quantity", 10)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "StoreQuantity"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.ReadOnly = True
                    col.Name = "StoreQuantity"
                    col.DataPropertyName = "StoreQuantity"
                    col.HeaderText = m_operation.GetResourceString("strHeaderStoreQtty")
                    col.DefaultCellStyle.Format = qttyStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("StoreQuantity", 12)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                ' Bound to its own StoreQuantityTo_Transfer property but given the same header
                ' text and the same "StoreQuantity" weight key as the store quantity column, so a
                ' saved weight for StoreQuantity is applied here too.
                Case "StoreQuantityTo_Transfer"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.ReadOnly = True
                    col.Name = "StoreQuantityTo_Transfer"
                    col.DataPropertyName = "StoreQuantityTo_Transfer"
                    col.HeaderText = m_operation.GetResourceString("strHeaderStoreQtty")
                    col.DefaultCellStyle.Format = qttyStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("StoreQuantity", 12)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "PriceIn"
                    ' While isPriceInHidden is set, no column is created for this identifier at
                    ' all, rather than a hidden column. The same check guards LastPriceIn,
                    ' BasePrice and PriceInNoVAT, but not CalculatedPrice.
                    If Not isPriceInHidden Then
                        col = New MIDataGridViewTextBoxColumn(True)
                        col.Name = "PriceIn"
                        col.DataPropertyName = "PriceIn"
                        col.HeaderText = m_operation.GetResourceString("strDeliveryPrice")
                        col.DefaultCellStyle.Format = priceStringFormat
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        col.FillWeight = GetColumnWeight("PriceIn", 18)
                        col.SortMode = DataGridViewColumnSortMode.Programmatic
                        arrColumns.Add(col)
                    End If

                Case "LastPriceIn"
                    If Not isPriceInHidden Then
                        col = New MIDataGridViewTextBoxColumn(True)
                        col.ReadOnly = True
                        col.Name = "LastPriceIn"
                        col.DataPropertyName = "LastPriceIn"
                        col.HeaderText = m_operation.GetResourceString("strLastDeliveryPrice")
                        col.DefaultCellStyle.Format = priceStringFormat
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        col.FillWeight = GetColumnWeight("LastPriceIn", 18)
                        col.SortMode = DataGridViewColumnSortMode.Programmatic
                        arrColumns.Add(col)
                    End If

                Case "BasePrice"
                    If Not isPriceInHidden Then
                        col = New MIDataGridViewTextBoxColumn(True)
                        col.Name = "BasePrice"
                        ' The column is named BasePrice but bound to the OriginalPriceIn property,
                        ' so code that looks it up by name must use "BasePrice", while the data
                        ' source must expose "OriginalPriceIn".
                        col.DataPropertyName = "OriginalPriceIn"
                        col.HeaderText = m_operation.GetResourceString("strBasePrice")
                        col.DefaultCellStyle.Format = priceStringFormat
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        col.FillWeight = GetColumnWeight("BasePrice", 18)
                        col.SortMode = DataGridViewColumnSortMode.Programmatic
                        arrColumns.Add(col)
                    End If

                ' Builds a column named and bound as "PriceIn" with the delivery-price header, and
                ' only its weight key is "CalculatedPrice". It has no isPriceInHidden check, so
                ' this is the way to get a PriceIn column even while purchase prices are hidden,
                ' and code that looks up "PriceIn" by name finds this column.
                Case "CalculatedPrice"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.Name = "PriceIn"
                    col.DataPropertyName = "PriceIn"
                    col.HeaderText = m_operation.GetResourceString("strDeliveryPrice")
                    col.DefaultCellStyle.Format = priceStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("CalculatedPrice", 18)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "PriceInNoVAT"
                    If Not isPriceInHidden Then
                        col = New MIDataGridViewTextBoxColumn(True)
                        col.Name = "PriceInNoVAT"
                        col.DataPropertyName = "PriceInNoVAT"
                        col.HeaderText = m_operation.GetResourceString("strPriceNoVAT")
                        col.DefaultCellStyle.Format = priceStringFormat
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        col.FillWeight = GetColumnWeight("PriceInNoVAT", 20)
                        col.SortMode = DataGridViewColumnSortMode.Programmatic
                        arrColumns.Add(col)
                    End If

                Case "PriceOut"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.Name = "PriceOut"
                    col.DataPropertyName = "PriceOut"
                    col.HeaderText = m_operation.GetResourceString("strColumnPriceOut")
                    col.DefaultCellStyle.Format = priceStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("PriceOut", 18)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "AdditionPercent"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.Name = "AdditionPercent"
                    col.DataPropertyName = "AdditionPercent"
                    col.HeaderText = m_operation.GetResourceString("strPercentExtra")
                    ' "0.00" shows two decimals, so a value of 7.5 is displayed as "7.50".
                    col.DefaultCellStyle.Format = "0.00"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("AdditionPercent", 20)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Discount"
                    col = New MIDataGridViewTextBoxColumn(True)
                    col.Name = "Discount"
                    col.DataPropertyName = "Discount"
                    col.HeaderText = m_operation.GetResourceString("strTO")
                    ' "0.0" shows one decimal, so a value of 3 is displayed as "3.0".
                    col.DefaultCellStyle.Format = "0.0"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("Discount", 10)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Currency"
                    col = New MIDataGridViewOperationsComboBoxColumn()
                    col.Name = "Currency"
                    col.DataPropertyName = "Currency"
                    col.HeaderText = m_operation.GetResourceString("strColumnNameCurrency")
                    col.FillWeight = GetColumnWeight("Currency", 12)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    ' Visibility is a bit test on the configuration's AdditionalColumns flags: the
                    ' column is shown only when the acStdCurrency bit is set, whatever other bits
                    ' are set.
                    col.Visible = (m_operation.Config.AdditionalColumns And AdditionalColumns.acStdCurrency) > 0
                    arrColumns.Add(col)

                Case "LotName"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "LotName"
                    col.DataPropertyName = "LotName"
                    col.HeaderText = m_operation.GetResourceString("strLot")
                    col.FillWeight = GetColumnWeight("LotName", 12)
                    ' The cast is valid because the column was created as an
                    ' MIDataGridViewTextBoxColumn just above. The limit caps typed lot names at 50
                    ' characters.
                    DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 50
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "ConsigQuantity"
                    ' Delivery acceptance, return from a client and out acceptance all count as
                    ' acceptance operations, and for those the header names the quantity declared
                    ' by the supplier. Every other operation type gets the general consignment
                    ' quantity header.
                    Dim bIsAcceptance As Boolean = m_operation.OperType = TOperType.otDeliveryAcceptance OrElse
                        m_operation.OperType = TOperType.otReturnSaleFromClient OrElse
                        m_operation.OperType = TOperType.otOutAcceptance
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "ConsigQuantity"
                    col.DataPropertyName = "ConsigQuantity"
                    col.HeaderText = If(bIsAcceptance, m_operation.GetResourceString("strHeaderConsignBySupplierQtty"),
                                        m_operation.GetResourceString("strHeaderConsignQtty"))
                    col.DefaultCellStyle.Format = qttyStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("ConsigQuantity", 10)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "ConsigPrice"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "ConsigPrice"
                    col.DataPropertyName = "ConsigPrice"
                    col.HeaderText = m_operation.GetResourceString("strPrice")
                    col.DefaultCellStyle.Format = priceStringFormat
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.FillWeight = GetColumnWeight("ConsigPrice", 18)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "SerialNo"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "SerialNo"
                    col.DataPropertyName = "SerialNo"
                    col.FillWeight = GetColumnWeight("SerialNo", 30)
                    ' Header and input limit depend on the operation type: delivery advice uses
                    ' the serial number header with 50 characters, and storage input uses the
                    ' way-of-storage header with 255. For any other type no header text is set and
                    ' the column keeps the default input length.
                    If m_operation.OperType = TOperType.otDeliveryAdvice Then
                        col.HeaderText = m_operation.GetResourceString("strHeaderSerialNo")
                        DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 50
                    ElseIf m_operation.OperType = TOperType.otStorageInput Then
                        col.HeaderText = m_operation.GetResourceString("strWayOfStorage")
                        DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 255
                    End If
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Location"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "Location"
                    col.DataPropertyName = "Location"
                    ' Location, Manufacturer, DocType and EndDate take their headers from the
                    ' shared resource dictionary instead of from the operation's own resource
                    ' strings.
                    col.HeaderText = Resources.Dictionary.GetResource("strTypeOfTransport")
                    col.FillWeight = GetColumnWeight("Location", 15)
                    DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 127
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Manufacturer"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "Manufacturer"
                    col.DataPropertyName = "Manufacturer"
                    col.HeaderText = Resources.Dictionary.GetResource("strManufacturer")
                    col.FillWeight = GetColumnWeight("Manufacturer", 15)
                    DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 127
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "DocType"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "DocType"
                    col.DataPropertyName = "DocType"
                    col.HeaderText = Resources.Dictionary.GetResource("strTypeOfAccompanyingDocument")
                    col.FillWeight = GetColumnWeight("DocType", 15)
                    DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 255
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "EndDate"
                    ' EndDate uses the date text box column type, the only date column in this
                    ' method.
                    col = New MIDataGridViewDateTextBoxColumn
                    col.Name = "EndDate"
                    col.DataPropertyName = "EndDate"
                    col.HeaderText = Resources.Dictionary.GetResource("strHeaderEndDate")
                    col.FillWeight = GetColumnWeight("EndDate", 15)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Period"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "Period"
                    col.DataPropertyName = "Period"
                    col.HeaderText = m_operation.GetResourceString("strWarrantyPeriod")
                    col.FillWeight = GetColumnWeight("Period", 30)
                    DirectCast(col, MIDataGridViewTextBoxColumn).MaxInputLength = 255
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "DisplaySum"
                    col = New MIDataGridViewTextBoxColumn
                    ' The sum can be edited only for advanced delivery operations; for all other
                    ' operations it is display-only.
                    col.ReadOnly = Not m_operation.Options.IsAdvancedDelivery
                    col.DataPropertyName = "DisplaySum"
                    col.Name = "DisplaySum"
                    ' Touch-screen mode shows a different header resource for the same sum column.
                    If isTouchScreen Then
                        col.HeaderText = m_operation.GetResourceString("strAmount")
                    Else
                        col.HeaderText = m_operation.GetResourceString("strRPTValue")
                    End If
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Both sum columns use a format chosen from the configured country, so their
                    ' decimal display follows the country setting rather than priceStringFormat.
                    col.DefaultCellStyle.Format = GetSumFormatByCountry(m_operation.Config.Country)
                    col.FillWeight = GetColumnWeight("DisplaySum", 12)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "SaleSum"
                    col = New MIDataGridViewTextBoxColumn
                    col.ReadOnly = True
                    col.DataPropertyName = "SaleSum"
                    col.Name = "SaleSum"
                    col.HeaderText = m_operation.GetResourceString("strSaleSum")
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.DefaultCellStyle.Format = GetSumFormatByCountry(m_operation.Config.Country)
                    col.FillWeight = GetColumnWeight("SaleSum", 12)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "Note"
                    col = New MIDataGridViewTextBoxColumn
                    col.Name = "Note"
                    col.DataPropertyName = "Note"
                    col.HeaderText = m_operation.GetResourceString("lblNote.Text")
                    col.FillWeight = GetColumnWeight("Note", 50)
                    ' Note is the only column marked as customizable here.
                    DirectCast(col, MIDataGridViewTextBoxColumn).IsCustomizable = True
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    arrColumns.Add(col)

                Case "OSSVATName"
                    col = New MIDataGridViewOperationsComboBoxColumn()
                    col.Name = "OSSVATName"
                    col.DataPropertyName = "OSSVATName"
                    col.HeaderText = m_operation.GetResourceString("strVAT")
                    col.FillWeight = GetColumnWeight("OSSVATName", 15)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    col.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
                    col.HeaderCell.Style.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    ' Unlike the other columns, this one sizes itself to its cell contents rather
                    ' than sharing width by fill weight, so its fill weight has little effect
                    ' while this mode is set.
                    col.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
                    ' The VAT name combo column is always built but shown only for OSS operations,
                    ' so toggling IsOSSOperation later only needs its Visible flag changed.
                    col.Visible = m_operation.Options.IsOSSOperation
                    arrColumns.Add(col)

                Case "VATPercent"
                    col = New MIDataGridViewTextBoxColumn
                    col.ReadOnly = True
                    col.Name = "VATPercent"
                    col.DataPropertyName = "VATPercent"
                    col.HeaderText = m_operation.GetResourceString("strVAT")
                    col.FillWeight = GetColumnWeight("VATPercent", 5)
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    ' The "#0%" format multiplies the stored value by 100 and adds a percent sign,
                    ' so the column expects a fraction: 0.2 is displayed as "20%".
                    col.DefaultCellStyle.Format = "#0%"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' Same bit-flag test as Currency, this time on acStdVATPercent. The column is
                    ' still added while hidden.
                    col.Visible = (m_operation.Config.AdditionalColumns And AdditionalColumns.acStdVATPercent) > 0

                    arrColumns.Add(col)
            End Select
        Next
        ' ArrayList.ToArray with an element type returns an Array of that type, which CType then
        ' turns into the DataGridViewColumn() the caller needs. Every element is a
        ' DataGridViewColumn, so the conversion cannot fail.
        Return CType(arrColumns.ToArray(GetType(DataGridViewColumn)), DataGridViewColumn())
    End Function

#End Region

End Class
End Namespace
