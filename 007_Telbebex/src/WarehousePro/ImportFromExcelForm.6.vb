' Reads an Excel workbook through xlsgen and turns a block of its rows into preview rows for a
' warehouse operation. FillSetupData loads the two-column parameter table of the setup sheet into
' dtSetup, which GetSetupValue then queries through a DataView. ValidateParameters checks the
' user's sheet, row range and column letters held in dtOperationDetails before FillPreviewTable
' reads them. FillPreviewTable matches each sheet row to a good in dvGoods, or builds a new good
' when allowed, and passes it to FillRowPreviewTable. The methods share form-level state:
' objWorkbook, objWorksheet, dtSetup, dtPreview, dvGoods and hasData.
Imports System.Collections.Generic
Imports System.Data
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports xlsgen

Namespace WarehousePro
Partial Public Class ImportFromExcelForm
    Inherits Telbebex.Controls.MIForm

#Region "ImportFromExcelForm variables"

    'configuration instance

#End Region

#Region "Setup variables"

#End Region

    Private Sub FillSetupData()

        ' column number of the beginning of the table with the setup parameters and values
        Dim setupColumnNumber As Integer = -1

        ' row number of the beginning of the table with the setup parameters and values
        Dim setupRowNumber As Integer = -1

        Dim setupSheet = objWorkbook.WorksheetByName(setupSheetName)

        ' indicates if the system row (if it exists) is found
        Dim systemDetailsFound As Boolean

        ' Scans the first 30 by 30 cells, outer counter first, and stops at the first cell whose
        ' trimmed label is non-empty; that cell is taken as the top-left corner of the setup
        ' table.
        For rowCounter As Integer = 1 To 30
            For columnCounter As Integer = 1 To 30
                ' when the first cell is found the system details exist and finished this iteration
                If setupSheet.Label(columnCounter, rowCounter).Trim() <> String.Empty Then
                    setupRowNumber = rowCounter
                    setupColumnNumber = columnCounter
                    systemDetailsFound = True
                    ' Exit For leaves only the inner loop, so the flag is needed to stop the outer
                    ' loop as well.
                    Exit For
                End If
            Next columnCounter

            ' if at least one cell is found with data then exit the loop
            If systemDetailsFound Then
                Exit For
            End If

        Next rowCounter

        ' dtSetup is rebuilt on each call, so parameters read earlier are dropped; if no non-empty
        ' cell was found it stays empty and every lookup in GetSetupValue finds nothing.
        dtSetup = New DataTable(setupSheetName)

        dtSetup.Columns.Add("Param", GetType(String))
        ' No type is given, so the Value column takes the DataColumn default type, which is
        ' String.
        dtSetup.Columns.Add("Value")

        ' Parameter names run along the first Label index from the corner cell, with each value in
        ' the next position of the second index; reading stops at the first empty name. Example: a
        ' corner at Label(2, 5) reads names from Label(2, 5), Label(3, 5)… and values from
        ' Label(2, 6), Label(3, 6)….
        If systemDetailsFound AndAlso setupRowNumber > -1 AndAlso setupColumnNumber > -1 Then
            ' the caunter will be increased in the cycle body
            Dim setupRow As Integer = setupColumnNumber

            ' read all parameters from setup table until the empty cell
            While setupSheet.Label(setupRow, setupRowNumber).Trim <> String.Empty
                Dim row As DataRow = dtSetup.NewRow()

                row("Param") = setupSheet.Label(setupRow, setupRowNumber)
                row("Value") = setupSheet.Label(setupRow, setupRowNumber + 1)

                dtSetup.Rows.Add(row)
                setupRow += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' Gets the setup param valu
    ''' </summary>
    ''' <param name="param">parameter name in the setup table</param>
    Private Function GetSetupValue(ByVal param As String) As String
        Dim dvSetup As New DataView(dtSetup)

        ' The Finally disposes the view on every path, including the early returns.
        Try
            ' if "Setup" sheet not found in the table then return en empty string
            If hasSetupSheet Then
                dvSetup.RowFilter = GetCompatibilityFilter(param)

                ' A missing parameter and an absent setup sheet both yield a single space rather
                ' than an empty string, so callers that test for emptiness must trim first.
                Return If(dvSetup.Count > 0, CStr(dvSetup(0)("Value")), " ")
            Else
                Return " "
            End If
        Finally
            dvSetup.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns filter in the new or the old style if it is necessary
    ''' </summary>
    Private Function GetCompatibilityFilter(ByVal param As String) As String
        ' Each of two pairs of resource names is treated as the same parameter, so a setup sheet
        ' using either spelling of the pair is matched by one OR filter; any other name is matched
        ' exactly.
        Select Case param
            Case Resources.Dictionary.GetResource("strCode"), Resources.Dictionary.GetResource("strSortGoodsCode")
                Return "Param = '" & Resources.Dictionary.GetResource("strCode") & "' OR Param = '" _
                 & Resources.Dictionary.GetResource("strSortGoodsCode") & "'"
            Case Resources.Dictionary.GetResource("strColumnNameItem"), Resources.Dictionary.GetResource("strGoodName")
                Return "Param = '" & Resources.Dictionary.GetResource("strColumnNameItem") & "' OR Param = '" _
                       & Resources.Dictionary.GetResource("strGoodName") & "'"
            Case Else
                Return "Param = '" & param & "'"
        End Select

    End Function

#Region "Import from Excel parameters"

    ''' <summary>
    ''' Cheks the parameters values
    ''' </summary>
    Private Function ValidateParameters() As Boolean

        ' Row 0 of dtOperationDetails holds the sheet name, rows 1 and 2 the first and last data
        ' rows; the checks run in order and stop at the first failure.
        Dim strNeededSheetName As String = CStr(dtOperationDetails.Rows(0)("Value"))
        ' check if Excel file has sheet with these name
        If Not HasSheet(strNeededSheetName) Then
            MIMessageBox.Show(Dictionary.GetResource("strSheetNotExist") & " '" & strNeededSheetName & "'", Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            ' Every failing check shows a warning, steps currentPanelIndex back by one and returns
            ' False, so a caller sees the same adjustment whichever check failed.
            currentPanelIndex -= 1
            Return False
        End If

        Dim strFirstRow As String = CStr(dtOperationDetails.Rows(1)("Value"))
        ' The parsed number is not kept; only the success of MINumericParse is checked, and
        ' FillPreviewTable later converts the same strings with CInt.
        Dim dblRowNumber As Double = 0
        ' check if the first row parameter is a number
        If Not MINumericParse(strFirstRow, dblRowNumber) Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNotNumeric"), dtOperationDetails.Rows(1)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        Dim strLastRow As String = CStr(dtOperationDetails.Rows(2)("Value"))
        dblRowNumber = 0
        ' check if the last row parameter is a number 
        If Not MINumericParse(strLastRow, dblRowNumber) Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNotNumeric"), dtOperationDetails.Rows(2)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        ' Column letters are trimmed and upper-cased so that later comparisons and GetColumnNumber
        ' work on one canonical form.
        Dim strBarcodeColumn As String = CStr(dtOperationDetails.Rows(m_rowIndices.Barcode)("Value")).Trim.ToUpperInvariant
        Dim strCatalogColumn As String = CStr(dtOperationDetails.Rows(m_rowIndices.Catalog)("Value")).Trim.ToUpperInvariant
        Dim strCodeColumn As String = CStr(dtOperationDetails.Rows(m_rowIndices.Code)("Value")).Trim.ToUpperInvariant
        Dim strNameColumn As String = CStr(dtOperationDetails.Rows(m_rowIndices.Name)("Value")).Trim.ToUpperInvariant
        Dim strQttyColumn As String = CStr(dtOperationDetails.Rows(m_rowIndices.Qtty)("Value")).Trim.ToUpperInvariant

        ' At least one of barcode, catalog, code or name must be set, since these are the keys
        ' FillPreviewTable uses to find a good.
        If strBarcodeColumn = String.Empty AndAlso strCatalogColumn = String.Empty AndAlso strCodeColumn = String.Empty AndAlso strNameColumn = String.Empty Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNecessaryParams"), dtOperationDetails.Rows(m_rowIndices.Barcode)("Param"), dtOperationDetails.Rows(m_rowIndices.Code)("Param"), dtOperationDetails.Rows(m_rowIndices.Catalog)("Param"), dtOperationDetails.Rows(m_rowIndices.Name)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        ' A column reference must be at most two characters, letters only, and its number must not
        ' exceed the number GetColumnNumber gives for "IV".
        If strBarcodeColumn.Length > 2 OrElse Not IsOnlyText(strBarcodeColumn) OrElse GetColumnNumber(strBarcodeColumn) > GetColumnNumber("IV") Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), dtOperationDetails.Rows(m_rowIndices.Barcode)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        If strCodeColumn.Length > 2 OrElse Not IsOnlyText(strCodeColumn) OrElse GetColumnNumber(strCodeColumn) > GetColumnNumber("IV") Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), dtOperationDetails.Rows(m_rowIndices.Code)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False

        End If

        If strCatalogColumn.Length > 2 OrElse Not IsOnlyText(strCatalogColumn) OrElse GetColumnNumber(strCatalogColumn) > GetColumnNumber("IV") Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), dtOperationDetails.Rows(m_rowIndices.Catalog)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        If strNameColumn.Length > 2 OrElse Not IsOnlyText(strNameColumn) OrElse GetColumnNumber(strNameColumn) > GetColumnNumber("IV") Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), dtOperationDetails.Rows(m_rowIndices.Name)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        ' Quantity is the only column that must always be set.
        If strQttyColumn = String.Empty Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNecessaryParam"), dtOperationDetails.Rows(m_rowIndices.Qtty)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            currentPanelIndex -= 1
            Return False
        End If

        Dim columnValue As String
        ' Rows from index 6 onward are optional columns: empty ones are skipped and the rest must
        ' pass the same letter rule as the key columns.
        For i As Integer = 6 To dtOperationDetails.Rows.Count - 1
            columnValue = CStr(dtOperationDetails.Rows(i)("Value")).Trim.ToUpperInvariant
            If columnValue.Trim() <> String.Empty Then
                If columnValue.Length > 2 OrElse Not IsOnlyText(columnValue) OrElse GetColumnNumber(columnValue) > GetColumnNumber("IV") Then
                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), dtOperationDetails.Rows(i)("Param")), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                    currentPanelIndex -= 1
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Checks if the workbook has a sheet with the given name
    ''' </summary>
    ''' <param name="sheetName">name of the sheet</param>
    Private Function HasSheet(ByVal sheetName As String) As Boolean
        ' Presence is decided by whether WorksheetByName throws; any exception means the sheet is
        ' treated as absent.
        Try
            Dim sheet As IXlsWorksheet = objWorkbook.WorksheetByName(sheetName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets the name of the first sheet of the workbook
    ''' </summary>
    Private Function GetActiveSheetName() As String
        Try
            ' Sets objWorksheet as a side effect, and FillPreviewTable later reads cells from it;
            ' index 1 is passed for the first sheet.
            objWorksheet = objWorkbook.WorksheetByIndex(1)
            ' "Telbebex" is returned when the sheet has no name or when fetching the sheet raises
            ' any exception.
            Return If(objWorksheet.Name, "Telbebex")
        Catch ex As AccessViolationException
            Return "Telbebex"
        Catch ex As Exception
            Return "Telbebex"
        End Try
    End Function

#End Region


#Region "Preview table"

    ''' <summary>
    ''' Gets the price group of the partner
    ''' </summary>
    Private Function GetPartnerPriceGroup(ByVal partnerID As Integer) As GoodPriceGroup
        Dim query = "SELECT PriceGroup FROM partners WHERE ID = ?"

        ' The PriceGroup integer of the partner row is cast straight to the enum, so the stored
        ' number must be a valid GoodPriceGroup value.
        Return CType(CInt(dbApplication.ExecuteScalar(query, partnerID)), GoodPriceGroup)
    End Function

#End Region

#Region "Read all data and fill preview table"


#Region "Convert to date"

    ''' <summary>
    ''' Calculates date by 1st January 1900 (1900,1,1) as starting
    ''' </summary>
    ''' <param name="dateNumber">value representing date which must be calculated</param>
    ''' <param name="startDate">the beginning date for calculating (1900,1,1)</param>
    ''' <returns>date corresponding to given number</returns>
    Private Function NumberToDate(ByVal dateNumber As Integer, ByVal startDate As DateTime) As DateTime

        ' The number is added as whole days to startDate; for example 10 moves it forward ten days
        ' and a negative number moves it back.
        Return DateAdd("d", CDbl(dateNumber), startDate)
    End Function

#End Region

    ''' <summary>
    ''' Reads data from Excel file and fills preview table
    ''' </summary>
    Private Sub FillPreviewTable()

        ' The currency with ID 1 is loaded and selected before any rows are built.
        curr = New Currency(dbApplication, dbApplication, m_Config)

        curr.Load()
        curr.Find(1)

        ' get the VAT value of the first VAT group which is in the fist position in data view
        defaultVATValue = CDbl(dbApplication.ExecuteScalar("SELECT VATValue FROM VATGroups WHERE ID = 1")) / 100

        ' Busy(False) in the Finally block clears the busy state even when reading fails.
        Busy(True)

        Try
            Dim colSum As DataColumn = dtPreview.Columns("RowSum")
            Dim colSumVAT As DataColumn = dtPreview.Columns("RowVATSum")

            ' hasData is reset here and read after the loop; within this method only the calls
            ' made inside the loop can set it.
            hasData = False
            dtPreview.Rows.Clear()

            dgPreview.Columns.Clear()

            ' Incoming operations total on purchase prices and the rest on sale prices. Example:
            ' Quantity 2, PriceIn 10 and Discount 5 give 2 * (10 - 0.5) = 19.
            Select Case m_OperType
                Case TOperType.Delivery, TOperType.otPurchase, TOperType.otPreturnToSupplier, TOperType.otProduce, TOperType.otConversionOut, _
                     TOperType.otProfit, TOperType.otProfitFromMake, TOperType.otPurchaseFromMake, TOperType.otConversionIn
                    colSum.Expression = "Quantity * (PriceIn - (PriceIn * (Discount / 100)))"
                    colSumVAT.Expression = "Quantity * (VATIn - (VATIn * (Discount / 100)))"
                Case Else
                    colSum.Expression = "Quantity * (PriceOut - (PriceOut * (Discount / 100)))"
                    colSumVAT.Expression = "Quantity * (VATOut - (VATOut * (Discount / 100)))"
            End Select

            Dim searchGroup As GoodPriceGroup
            Dim clientGroup As GoodPriceGroup
            Dim priceColumnName As String = "PriceOut2"

            ' Conversion out takes the client group from the source object and searches as
            ' PriceOut1; every other type uses the partner's group and the selected object.
            If m_OperType = TOperType.otConversionOut Then
                searchGroup = GoodPriceGroup.PriceOut1
                clientGroup = _
                    CType(CInt(CType(cmbObjectFrom.SelectedItem, DataRowView)("PriceGroup")), GoodPriceGroup)
            Else
                searchGroup = partnersInstance.Partner.PriceGroup
                clientGroup = _
                    CType(CInt(CType(cmbObject.SelectedItem, DataRowView)("PriceGroup")), GoodPriceGroup)
            End If

            ' The group's integer value plus one picks the PriceOutN column: with PriceOut1 as
            ' search group, a client group of value 2 gives "PriceOut3"; last received and last
            ' sold both fall back to PriceOut2.
            Select Case searchGroup
                Case GoodPriceGroup.PriceOut1
                    priceColumnName = "PriceOut" & (CInt(clientGroup) + 1).ToString
                Case GoodPriceGroup.LastReceived
                    priceColumnName = "PriceOut" & (2).ToString
                Case GoodPriceGroup.LastSold
                    priceColumnName = "PriceOut" & (2).ToString
                Case Else
                    priceColumnName = "PriceOut" & (CInt(searchGroup) + 1).ToString
            End Select

            Dim firstRow As Integer = CInt(dtOperationDetails.Rows(m_rowIndices.FirstRow)("Value"))
            Dim lastRow As Integer = CInt(dtOperationDetails.Rows(m_rowIndices.LastRow)("Value"))

            ' variables hold column name
            Dim barcodeCol As String = CStr(dtOperationDetails.Rows(m_rowIndices.Barcode)("Value"))
            Dim catalogCol As String = CStr(dtOperationDetails.Rows(m_rowIndices.Catalog)("Value"))
            Dim codeCol As String = CStr(dtOperationDetails.Rows(m_rowIndices.Code)("Value"))
            Dim nameCol As String = CStr(dtOperationDetails.Rows(m_rowIndices.Name)("Value"))
            Dim qttyCol As String = CStr(dtOperationDetails.Rows(m_rowIndices.Qtty)("Value"))
            Dim measureCol As String = CStr(dtOperationDetails.Rows(m_rowIndices.Measure)("Value"))

            Dim lotCol As String = String.Empty
            Dim SnCol As String = String.Empty
            Dim ExpDateCol As String = String.Empty
            Dim productionDateCol As String = String.Empty

            Dim locationCol As String = String.Empty

            Dim purchaseCol As String
            Dim sellCol As String
            Dim discountCol As String

            ' The operation type decides which optional columns are read; columns not read stay
            ' empty, so their cells are never looked at for that type.
            Select Case m_OperType
                Case TOperType.Sale, TOperType.otPreturnFromClient, TOperType.otClientAccount, TOperType.otSupplierAccount, TOperType.otTransformation
                    purchaseCol = String.Empty
                    sellCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceOut)("Value"))
                    discountCol = CStr(dtOperationDetails.Rows(m_rowIndices.Discount)("Value"))
                Case TOperType.otPreturnToSupplier, TOperType.otProfit
                    purchaseCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceIn)("Value"))
                    sellCol = String.Empty
                    discountCol = String.Empty
                Case TOperType.WarrantyCard
                    purchaseCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceIn)("Value"))
                    sellCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceOut)("Value"))
                    discountCol = String.Empty
                Case TOperType.otProfitFromMake
                    purchaseCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceIn)("Value"))
                    sellCol = String.Empty
                    discountCol = CStr(dtOperationDetails.Rows(m_rowIndices.Discount)("Value"))
                Case TOperType.Delivery, TOperType.otPurchase, TOperType.otPurchaseFromMake, TOperType.otConversionIn
                    purchaseCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceIn)("Value"))
                    sellCol = CStr(dtOperationDetails.Rows(m_rowIndices.PriceOut)("Value"))
                    discountCol = CStr(dtOperationDetails.Rows(m_rowIndices.Discount)("Value"))
                    lotCol = CStr(dtOperationDetails.Rows(m_rowIndices.Lot)("Value"))
                    SnCol = CStr(dtOperationDetails.Rows(m_rowIndices.SerialNo)("Value"))
                    ExpDateCol = CStr(dtOperationDetails.Rows(m_rowIndices.EndDate)("Value"))
                    productionDateCol = CStr(dtOperationDetails.Rows(m_rowIndices.ProductionDate)("Value"))
                    locationCol = CStr(dtOperationDetails.Rows(m_rowIndices.Location)("Value"))
                Case Else
                    purchaseCol = String.Empty
                    sellCol = String.Empty
                    discountCol = String.Empty
            End Select

            ' Keys are preview column names and values are sheet column letters; an empty letter
            ' tells the row-filling code that the column is not mapped.
            Dim dgColumns As New Dictionary(Of String, String)   ' initialization of collection with excel columns
            codeCol = codeCol.Trim()
            barcodeCol = barcodeCol.Trim()
            catalogCol = catalogCol.Trim()
            nameCol = nameCol.Trim()
            measureCol = measureCol.Trim()
            purchaseCol = purchaseCol.Trim()
            sellCol = sellCol.Trim()
            qttyCol = qttyCol.Trim()
            discountCol = discountCol.Trim()
            lotCol = lotCol.Trim()
            ExpDateCol = ExpDateCol.Trim()
            productionDateCol = productionDateCol.Trim()
            SnCol = SnCol.Trim()
            locationCol = locationCol.Trim()

            dgColumns.Add("Code", codeCol)
            dgColumns.Add("Barcode1", barcodeCol)
            dgColumns.Add("Catalog1", catalogCol)
            dgColumns.Add("Name", nameCol)
            dgColumns.Add("Measure", measureCol)
            dgColumns.Add("PriceIn", purchaseCol)
            dgColumns.Add("PriceOut2", sellCol)
            dgColumns.Add("Quantity", qttyCol)
            dgColumns.Add("Discount", discountCol)
            dgColumns.Add("Lot", lotCol)
            dgColumns.Add("EndDate", ExpDateCol)
            dgColumns.Add("ProductionDate", productionDateCol)
            dgColumns.Add("SerialNo", SnCol)
            dgColumns.Add("Location", locationCol)

            'begin reading data from excel
            For dataRowCounter As Integer = firstRow To lastRow
                Dim cellValue As String

                ' Lookup order is barcode, then code, then catalog, then name; each later key is
                ' tried only when every earlier configured key found no good. Single quotes are
                ' doubled to keep the DataView filter syntax valid.
                If barcodeCol <> String.Empty Then
                    cellValue = objWorksheet.Label(dataRowCounter, GetColumnNumber(barcodeCol)).Trim
                    ' The "<> ''" condition stops an empty cell from matching goods whose barcode
                    ' is empty; the same guard is used for code and catalog but not for name.
                    dvGoods.RowFilter = String.Format("Barcode1 = '{0}' AND Barcode1 <> ''", cellValue.Replace("'", "''"))
                End If

                If codeCol <> String.Empty AndAlso (barcodeCol = String.Empty OrElse (barcodeCol <> String.Empty AndAlso dvGoods.Count = 0)) Then
                    cellValue = objWorksheet.Label(dataRowCounter, GetColumnNumber(codeCol))
                    dvGoods.RowFilter = String.Format("Code = '{0}' AND Code <> ''", cellValue.Replace("'", "''"))
                End If

                If catalogCol <> String.Empty AndAlso (barcodeCol = String.Empty OrElse (barcodeCol <> String.Empty AndAlso dvGoods.Count = 0)) AndAlso _
                    (codeCol = String.Empty OrElse (codeCol <> String.Empty AndAlso dvGoods.Count = 0)) Then
                    cellValue = objWorksheet.Label(dataRowCounter, GetColumnNumber(catalogCol))
                    dvGoods.RowFilter = String.Format("Catalog1 = '{0}' AND Catalog1 <> ''", cellValue.Replace("'", "''"))
                End If

                'if the name is not empty
                If nameCol <> String.Empty AndAlso (barcodeCol = String.Empty OrElse (barcodeCol <> String.Empty AndAlso dvGoods.Count = 0)) AndAlso _
                    (catalogCol = String.Empty OrElse (catalogCol <> String.Empty AndAlso dvGoods.Count = 0)) AndAlso _
                    (codeCol = String.Empty OrElse (codeCol <> String.Empty AndAlso dvGoods.Count = 0)) Then
                    cellValue = objWorksheet.Label(dataRowCounter, GetColumnNumber(nameCol))
                    dvGoods.RowFilter = String.Format("Name = '{0}'", cellValue.Replace("'", "''"))
                End If

                ' The first matching good is copied out through ToTable; if none matches, the
                ' sheet row is added as a new good only when the check box is ticked, and
                ' otherwise it is skipped.
                If dvGoods.Count > 0 Then
                    Dim goodRow As DataRow = dvGoods.ToTable().Rows(0)
                    FillRowPreviewTable(goodRow, dataRowCounter, dgColumns, priceColumnName)
                ElseIf chbAddNewItems.Checked Then
                    Dim goodRow As DataRow = NonExistDatabaseGood(dataRowCounter, dgColumns)
                    FillRowPreviewTable(goodRow, dataRowCounter, dgColumns, priceColumnName)
                End If
            Next

            ' With data, the prepared columns are shown; without it, one centred column bound to
            ' Name shows a single "no results" row.
            If hasData Then
                dgPreview.Columns.AddRange(CType(arrPreviewColumns.ToArray(GetType(MIDataGridViewTextBoxColumn)), DataGridViewColumn()))
            Else
                'sets dummy column
                Dim dgCol As New MIDataGridViewTextBoxColumn
                dgCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgCol.HeaderText = String.Empty
                dgCol.DataPropertyName = "Name"
                dgPreview.Columns.Add(dgCol)

                Dim dr As DataRow = dtPreview.NewRow()
                dr("Name") = Dictionary.GetResource("strNoResults")
                dtPreview.Rows.Add(dr)
            End If

        Catch ex As Exception
            ' Any error while reading shows one generic load error; rows already added to
            ' dtPreview are kept.
            MIMessageBox.Show(Dictionary.GetResource("strOperLoadError"), Dictionary.GetResource("strErrorCaption"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
        Finally
            Busy(False)
        End Try
    End Sub

#End Region

End Class
End Namespace
