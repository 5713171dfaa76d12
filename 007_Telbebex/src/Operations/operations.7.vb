' Keeps a document's line table (OperationTable) consistent: it reorders rows, finds lines by
' text, totals the document, converts prices between VAT, discount and currency forms, sums
' measure quantities, and issues document numbers. Price and total code reads shared settings such
' as IsVATIncluded, discountMode and calcMode, and totals go out through DocumentTotalChanged.
' Sorting pauses total calculation while rows are moved, then resumes it. Numbering computes
' MAX(Acct)+1 from the operations table and reserves the result in nextacct as prefix plus number.
' DeleteOperationFromNextAcct removes that reservation using the same prefix scheme.
#Region "Imports"

Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup.Configuration
Imports Telbebex.Common
Imports Telbebex.Resources
Imports System.Data.SqlClient
#End Region


Namespace Operations
Partial Public MustInherit Class operations
    Implements IDisposable

#Region "Variables"

#End Region

#Region "Properties & Methods"

#Region "Sorting methods"
    ''' <summary>
    ''' Sorts the DataTable containing the operations data using the BubbleSort algorithm
    ''' </summary>
    ''' <param name="columnToSort">The column to sort by</param>
    ''' <param name="stringDirection">The direction of sorting</param>
    ''' <remarks>It is realized to correspond to the purpose. It supports only ASC or DESC for sort direction
    ''' </remarks>
    Public Sub BubbleSortOperationsRows(ByVal columnToSort As String, ByVal stringDirection As String)
        ' dr is the row at the current position and dr_1 is the row after it; each pass compares
        ' and may swap only these adjacent pairs.
        Dim dr, dr_1 As DataRow
        Dim changes As Boolean = True

        ' BeginLoadData turns off notifications, index upkeep and constraints while rows are
        ' removed and reinserted; EndLoadData at the end turns them back on.
        OperationTable.BeginLoadData()

        ' Every swap deletes and re-adds a row, so totals are paused here and not recomputed for
        ' each intermediate state.
        Me.SuspendTotalCalculationWhenAddingRow()

        ' Bubble sort: passes repeat until one full pass makes no swap.
        While changes
            changes = False

            Dim rowCount As Integer
            ' The last index compared is Count-2, so index+1 is the last row; with zero or one row
            ' the loop body never runs and the sort ends after one pass.
            rowCount = OperationTable.Rows.Count - 2

            For index As Integer = 0 To rowCount
                dr = OperationTable.Rows(index)
                dr_1 = OperationTable.Rows(index + 1)

                Dim isLess As Boolean

                ' The comparison is chosen by the column's DataType: Int32 compares as integers,
                ' Double or Decimal as doubles, anything else as strings under the project's
                ' Option Compare setting.
                If OperationTable.Columns(columnToSort).DataType Is System.Type.GetType("System.Int32") Then
                    If stringDirection = "ASC" Then
                        ' A pair swaps only when the first row's SortIndex is not below the
                        ' second's and the values are out of order. A row with a lower SortIndex
                        ' therefore is never moved past one with a higher SortIndex, which keeps
                        ' SortIndex groups in their existing order. Example: values 5 then 3, both
                        ' with SortIndex 0, swap under ASC; with SortIndex 0 then 1 they stay.
                        isLess = CInt(dr("SortIndex")) >= CInt(dr_1("SortIndex")) AndAlso CInt(dr(columnToSort)) > CInt(dr_1(columnToSort))
                    Else
                        isLess = CInt(dr("SortIndex")) >= CInt(dr_1("SortIndex")) AndAlso CInt(dr(columnToSort)) < CInt(dr_1(columnToSort))
                    End If
                Else
                    If OperationTable.Columns(columnToSort).DataType Is System.Type.GetType("System.Double") OrElse OperationTable.Columns(columnToSort).DataType Is System.Type.GetType("System.Decimal") Then
                        If stringDirection = "ASC" Then
                            isLess = CInt(dr("SortIndex")) >= CInt(dr_1("SortIndex")) AndAlso CDbl(dr(columnToSort)) > CDbl(dr_1(columnToSort))
                        Else
                            isLess = CInt(dr("SortIndex")) >= CInt(dr_1("SortIndex")) AndAlso CDbl(dr(columnToSort)) < CDbl(dr_1(columnToSort))
                        End If
                    Else
                        If stringDirection = "ASC" Then
                            isLess = CInt(dr("SortIndex")) >= CInt(dr_1("SortIndex")) AndAlso dr(columnToSort).ToString > dr_1(columnToSort).ToString
                        Else
                            isLess = CInt(dr("SortIndex")) >= CInt(dr_1("SortIndex")) AndAlso dr(columnToSort).ToString < dr_1(columnToSort).ToString
                        End If
                    End If
                End If

                If isLess Then
                    Dim dropRow As DataRow
                    Dim copyRow As DataRow
                    Dim copyIsModified, copyIsUnchanged As Boolean
                    ' Buffers sized to the column count, holding the moved row's original and
                    ' current values.
                    Dim drOValues(OperationTable.Columns.Count - 1) As Object
                    Dim drNValues(OperationTable.Columns.Count - 1) As Object

                    ' Remove moving row error
                    dropRow = dr_1
                    ' The swap takes row index+1, builds a fresh copy, and inserts the copy at
                    ' index. This moves the later row ahead by one without editing any row in
                    ' place.
                    copyRow = OperationTable.NewRow

                    ' The RowState is captured before removal so the copy can be brought back to
                    ' the same state after insertion.
                    copyIsModified = (dropRow.RowState = DataRowState.Modified)
                    copyIsUnchanged = (dropRow.RowState = DataRowState.Unchanged)

                    If copyIsModified Then
                        For i As Integer = 0 To OperationTable.Columns.Count - 1
                            ' For a Modified row the copy is first loaded with the Original
                            ' version of every column, so that after AcceptChanges those values
                            ' become its baseline.
                            drOValues(i) = dropRow.Item(i, DataRowVersion.Original)
                        Next i

                        drNValues = dropRow.ItemArray

                        copyRow.ItemArray = drOValues
                    Else
                        copyRow.ItemArray = dropRow.ItemArray
                    End If

                    ' Removing before inserting keeps indexes stable: once index+1 is gone,
                    ' InsertAt(index) places the copy in front of dr, which shifts to index+1.
                    OperationTable.Rows.RemoveAt(index + 1)
                    OperationTable.Rows.InsertAt(copyRow, index)

                    If copyIsModified Then
                        ' AcceptChanges fixes the original values as the baseline. Writing the
                        ' current values back afterwards makes the row Modified again, with the
                        ' same original/current pair the dropped row had.
                        copyRow.AcceptChanges()

                        ' Starts at column 1 and skips read-only columns, because those cannot be
                        ' assigned after the row is attached.
                        For i As Integer = 1 To OperationTable.Columns.Count - 1
                            If Not OperationTable.Columns(i).ReadOnly Then
                                copyRow.Item(i) = drNValues(i)
                            End If
                        Next i
                    End If

                    ' A copy of an Unchanged row is inserted as Added, so AcceptChanges returns it
                    ' to Unchanged. Rows that were Added stay Added.
                    If copyIsUnchanged Then
                        copyRow.AcceptChanges()
                    End If

                    changes = True
                End If

            Next
        End While

        ' Row order has changed, so the auto-increment column is reseeded to one past the current
        ' row count before new rows are added.
        Me.ReseedAutoIncrementColumn(OperationTable.Rows.Count + 1)
        Me.ResumeTotalCalculationWhenAddingRow()

        OperationTable.EndLoadData()
    End Sub
#End Region

    ''' <summary>
    ''' Returns the RowNumber of a line whose Name, Barcode1, Catalog1 or Code starts with the key;
    ''' with Config.Lot it falls back to LotName. It returns -1 when nothing matches or on any
    ''' exception. Repeated calls with the same key step through the matches using the shared
    ''' matchCounter and dvFind.
    ''' </summary>
    Public Function Find(ByVal key As String) As Integer
        Dim dv As DataView = Nothing

        Try
            ' A new key resets the cycle and rebuilds the filtered view; the same key keeps both,
            ' so the next call moves on to the next match.
            If Not String.Equals(key, previousFindKey) Then
                matchCounter = 0
                dvFind = New DataView(OperationTable)
            End If

            If dvFind Is Nothing Then
                GoTo No_Match
            End If


            dv = New DataView(OperationTable)
            ' Sorted by RowNumber so that dv.Find can look up a row by that value; its result is
            ' not used for the return value.
            dv.Sort = "RowNumber"

            Dim rowFilter As String = QualifyRowFilter(key)
            ' A key that QualifyRowFilter returns starting with "[*]" turns into a leading "%"
            ' wildcard, so the LIKE matches the text anywhere instead of only as a prefix.
            If rowFilter.StartsWith("[*]") Then
                rowFilter = "%" & rowFilter.Substring(3)
            End If

            dvFind.RowFilter = String.Format("Name LIKE '{0}%' OR Barcode1 LIKE '{1}%' OR Catalog1 LIKE '{2}%' OR Code LIKE '{3}%'",
                rowFilter, rowFilter, rowFilter, rowFilter)
            previousFindKey = key
            If dvFind.Count > 0 Then
                dv.Find(dvFind.Item(matchCounter).Item("RowNumber"))
                ' The counter advances and wraps before the row is read, so the returned row is
                ' the one after the counter's old position. Example: with three matches,
                ' successive calls return entries 1, 2, 0, 1…; with a single match the counter
                ' wraps to 0 and entry 0 comes back each time.
                matchCounter += 1
                If matchCounter > dvFind.Count - 1 Then
                    matchCounter = 0
                End If
                Return CInt(dvFind.Item(matchCounter).Item("RowNumber"))
            Else
                ' Runs only when none of the four main columns match; the same filtered view is
                ' reused with a LotName filter.
                If (Config.Lot) Then
                    dvFind.RowFilter = String.Format("LotName LIKE '{0}%'", rowFilter)
                    If dvFind.Count > 0 Then
                        dv.Find(dvFind.Item(matchCounter).Item("RowNumber"))
                        matchCounter += 1
                        If matchCounter > dvFind.Count - 1 Then
                            matchCounter = 0
                        End If
                        Return CInt(dvFind.Item(matchCounter).Item("RowNumber"))
                    End If
                End If
            End If
No_Match:
            Return -1
        Catch ex As Exception
            Return -1
        Finally
            'Release data view
            If dv IsNot Nothing Then
                dv.Dispose()
            End If
        End Try
    End Function


#Region "Totals calculation"
    ''' <summary>
    ''' Calculates the value of the document
    ''' </summary>
    ''' <remarks>A call of specific passed procedure is done for UI updates</remarks>
    Public Sub CalculateTotal()

        Dim sumObj As Object
        Dim sumWithoutDiscount As Double
        Dim discountVatSum As Double
        Dim totalSumWithDiscount As Double
        Dim totalVatSum As Double

        ' While suspendFlag is set (for example during BubbleSortOperationsRows) nothing is
        ' recomputed and no event is raised.
        If Not suspendFlag Then

            ' Only real lines count: GoodID > 0 with a non-empty Name. When no row qualifies,
            ' Compute returns DBNull, which is read as 0.
            sumObj = OperationTable.Compute("SUM(DocumentSum)", "GoodID > 0 AND Name <> ''")
            If sumObj IsNot Convert.DBNull Then
                sumWithoutDiscount = CDbl(sumObj)
            Else
                sumWithoutDiscount = 0
            End If

            sumObj = OperationTable.Compute("SUM(DocumentVATSum)", "GoodID > 0 AND Name <> ''")
            If sumObj IsNot Convert.DBNull Then
                discountVatSum = CDbl(sumObj)
            Else
                discountVatSum = 0
            End If

            sumObj = OperationTable.Compute("SUM(RowSum)", "GoodID > 0 AND Name <> ''")
            If sumObj IsNot Convert.DBNull Then
                totalSumWithDiscount = CDbl(sumObj)
            Else
                totalSumWithDiscount = 0
            End If

            sumObj = OperationTable.Compute("SUM(VATSum)", "GoodID > 0 AND Name <> ''")
            If sumObj IsNot Convert.DBNull Then
                totalVatSum = CDbl(sumObj)
            Else
                totalVatSum = 0
            End If

            ' Example with VAT included: DocumentSum 120, DocumentVATSum 20, RowSum 108 gives
            ' value 100, VAT 20, total 120, to pay 108. With VAT excluded, DocumentSum 100,
            ' DocumentVATSum 20, RowSum 90, VATSum 18 gives the same four results, because the VAT
            ' is added on top instead of taken out.
            If IsVATIncluded Then
                m_totalValue = MIRound(sumWithoutDiscount - discountVatSum, 2)
                m_totalVAT = MIRound(discountVatSum, 2)
                m_totalSum = sumWithoutDiscount
                m_SumToPay = totalSumWithDiscount
            Else
                m_totalValue = MIRound(sumWithoutDiscount, 2)
                m_totalVAT = MIRound(discountVatSum, 2)
                m_totalSum = sumWithoutDiscount + discountVatSum
                m_SumToPay = totalSumWithDiscount + totalVatSum
            End If

            RaiseEvent DocumentTotalChanged()
        End If
    End Sub
#End Region
#End Region

#Region "Price calculations"
    ''' <summary>
    ''' VATValue is a fraction, not a percent. Example with VATValue 0.2: excluded, price 100 gives
    ''' 20; included, price 120 gives 120 - 100 = 20.
    ''' </summary>
    Public Function CalculateVAT(ByVal price As Double, ByVal VATValue As Double) As Double
        Dim vat As Double

        If Not IsVATIncluded Then
            vat = price * VATValue
        Else
            ' The usual approach price / (1 + VATValue) * VATValue is not precise enough
            vat = price - (price / (1 + VATValue))
        End If

        Return vat
    End Function
#Region "CalculatePrice"
    ''' <summary>
    ''' Strips VAT from a gross price and rounds to priceDecimalPlaces; example 120 with 0.2 gives
    ''' 100.
    ''' </summary>
    Private Function CalculatePriceWithoutVAT(ByVal price As Double, ByVal vatValue As Double) As Double
        Return MIRound(price / (1 + vatValue), priceDecimalPlaces)
    End Function
    ''' <summary>
    ''' Adds VAT to a net price and rounds to priceDecimalPlaces; example 100 with 0.2 gives 120.
    ''' </summary>
    Private Function CalculatePriceWithVAT(ByVal price As Double, ByVal vatValue As Double) As Double
        Return MIRound(price * (1 + vatValue), priceDecimalPlaces)
    End Function
    ''' <summary>
    ''' Converts to the document currency, then applies the discount according to discountMode; for
    ''' any other mode the discount is ignored. Example with price 100, rate 1, discount 10: the
    ''' first mode gives 90, the second gives 100 - 100*10/110 = 90.91, which equals 100 / 1.1.
    ''' </summary>
    Public Function RecalculatePrice(ByVal targetPrice As Double, ByVal currencyRate As Double, Optional ByVal discountToApply As Double = 0) As Double
        Dim newPrice As Double = targetPrice * currencyRate
        
        Select Case discountMode
            Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                newPrice = newPrice - (newPrice * (discountToApply / 100))
            Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                newPrice = newPrice - (newPrice * (discountToApply / (100 + discountToApply)))
        End Select

        Return newPrice
    End Function
    ''' <summary>
    ''' Reverses the RecalculatePrice discount. Fiscal devices always divide by (1 - d/100). The
    ''' first mode does the same but returns 0 at a 100% discount. The second mode multiplies by
    ''' (100 + d)/100, so 90.91 at 10 gives back 100. Any other mode returns 0.
    ''' </summary>
    Protected Function GetOriginalPrice(ByVal discountedPrice As Double, ByVal discount As Double) As Double
        Select Case calcMode
            Case CalculationMode.FiscalDevices
                Return discountedPrice / (1 - (discount) / 100)

            Case Else
                Select Case discountMode
                    Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        If discount <> 100 Then
                            Return discountedPrice / (1 - (discount) / 100)
                        Else
                            Return 0
                        End If
                    Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return discountedPrice / (1 - (discount) / (100 + discount))
                End Select
        End Select

        Return 0
    End Function
    Public Function GetAdjustedPrice(ByVal qtty As Double, ByVal originalPrice As Double, ByVal VATValue As Double, ByVal currencyRate As Double, ByVal discount As Double) As Double
        ' The gross unit price in the document currency is rounded to 2 decimals first, so the
        ' rounding matches what a VAT-inclusive row shows.
        Dim result As Double = MIRound(originalPrice * currencyRate * (1 + VATValue), 2)
        Select Case discountMode
            Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' The row total after discount is rounded as a whole and then divided back to a
                ' unit price, so the net price reproduces that rounded total. Example: original
                ' 10, rate 1, VAT 0.2, qtty 3, discount 5: 12.00 → 3*12*0.95 = 34.20 → 34.20/3/1.2
                ' = 9.50.
                result = MIRound(qtty * result * (1 - discount / 100), 2)
            Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                result = MIRound(qtty * result * (1 - discount / (100 + discount)), 2)
        End Select
        ' Zero is replaced only for the division below; with zero quantity the discounted branches
        ' have already produced 0, so the result stays 0.
        If (qtty = 0) Then
            qtty = 1
        End If

        result = result / qtty / (1 + VATValue)

        Return result
    End Function
    ''' <summary>
    ''' Builds the per-unit price the fiscal device should receive so that its row total equals the
    ''' rounded and country-adapted total computed here. The discounted unit price is rounded,
    ''' multiplied by quantity, rounded again and adapted. It is then divided back by quantity and
    ''' the discount factor (and by VAT when prices exclude it), and finally the discount is applied
    ''' once more.
    ''' </summary>
    Public Function GetFiscalDevicePrice(ByVal qtty As Double, ByVal price As Double, ByVal vatValue As Double, ByVal currencyRate As Double, ByVal discount As Double) As Double
        Dim result As Double = price * currencyRate

        ' Zero price or zero quantity returns the converted price unchanged, which also keeps the
        ' division by qtty below from ever seeing zero.
        If price = 0 OrElse qtty = 0 Then
            Return result
        End If
        If IsVATIncluded Then
            result = MIRound(MIRound(price * currencyRate * (1 - discount / 100), 2) * qtty, 2)
            ' The amount should be adapted some countries to be not only to right number of decimal places but also to acceptable value
            result = GetAdaptedRowAmount(result)
            result = result / qtty / (1 - discount / 100)
        Else
            result = MIRound(MIRound(price * currencyRate * (1 + vatValue) * (1 - discount / 100), 2) * qtty, 2)
            ' The amount should be adapted some countries to be not only to right number of decimal places but also to acceptable value
            result = GetAdaptedRowAmount(result)
            ' Example with VAT excluded, price 10, rate 1, vatValue 0.2, qtty 3, discount 0:
            ' 12.00*3 = 36.00, which stays 36 under whole-unit adaptation, and 36/3/1/1.2 gives
            ' 10.
            result = result / qtty / (1 - discount / 100) / (1 + vatValue)
        End If
        ' The price should be reduced by discount
        result = result - (result * discount / 100)
        Return result
    End Function
    ''' <summary>
    ''' Get row sum with correct decimal places, according to country setup
    ''' </summary>
    ''' <param name="rowAmount">Uncorrected  row sum</param>
    ''' <returns>The adapted row sum</returns>
    ''' <remarks></remarks>
    Protected Function GetAdaptedRowAmount(ByVal rowAmount As Double) As Double
        ' Nothing means no adaptation: the amount is returned as given.
        Dim numberOfDecimalPlaces As Nullable(Of Integer)
        Dim numberToCompare As Double
        Dim numberBase As Integer = 1

        numberToCompare = rowAmount

        Select Case Config.Country
            Case TCountry.Azerbaijan, TCountry.Mongolia, TCountry.Kazakhstan, TCountry.Uzbekistan
                ' The rule was changed orginaly forb Montenegro (defaultly)
                numberOfDecimalPlaces = 0
                ' 10 raised to the 0 decimal places gives a rounding step of 1, so these countries
                ' round row amounts to whole units.
                numberBase = 10
            Case TCountry.Kyrgyzstan
                numberOfDecimalPlaces = 0
                numberBase = 10
            Case Else
                numberOfDecimalPlaces = Nothing
        End Select

        If numberOfDecimalPlaces.HasValue Then
            Dim stepToRound As Integer = CInt(numberBase ^ numberOfDecimalPlaces.Value)
            ' CLng rounds to the nearest whole number, with halves going to even, and the later
            ' check corrects the half case. Examples: 12.4 → 12, difference 0.4 stays 12; 12.6 →
            ' 13, difference -0.4 stays 13; 12.5 → 12, difference 0.5 >= 0.5 rounds up to 13.
            numberToCompare = CLng(numberToCompare) \ stepToRound
            numberToCompare *= stepToRound

            If (rowAmount - numberToCompare >= stepToRound / 2) Then
                numberToCompare += stepToRound
            End If
        End If

        Return numberToCompare
    End Function
#End Region
#End Region

#Region "Measure unit calculations"
    ''' <summary>
    ''' Calculates number of units in base measure
    ''' </summary>
    ''' <returns>Quantity of goods in base unit of measure</returns>
    ''' <remarks></remarks>
    Public Function CalculateBaseMeasureQuantity() As Double
        'Wrong computation with filter due to GoodID > 0 AND Name <> '' 
        ' Since the conditions are within the beginning of the grid to disable computations for calculated rows this filter should be removed
        Return CDbl(OperationTable.Compute("SUM(Quantity)", String.Empty))
    End Function
    ''' <summary>
    ''' Calculates number of units in additional measure
    ''' </summary>
    ''' <returns>Quantity of goods in additional unit of measure</returns>
    ''' <remarks></remarks>
    Public Function CalculateAdditionalMeasureQuantity() As Double
        ' Sums over rows that are not Deleted, which covers rows skipped by CalculateTotal's
        ' GoodID/Name filter.
        Dim addMQuantity As Double
        Dim itemRatio As Double
        For Each dr As DataRow In OperationTable.Rows
            ' Deleted rows are skipped; reading their current values would throw.
            If dr.RowState <> DataRowState.Deleted Then
                itemRatio = CDbl(dr("ItemRatio"))
                ' Rows with a ratio of zero or less add nothing, which also avoids dividing by
                ' zero. Example: Quantity 24 with ItemRatio 12 adds 2.
                If itemRatio > 0 Then
                    addMQuantity += CDbl(dr("Quantity")) / itemRatio
                End If
            End If
        Next
        Return addMQuantity
    End Function
#End Region

#Region "Next document number"
    ''' <summary>
    ''' Returns the next number of document for specific type supposing that it will be successfully saved
    ''' </summary>
    ''' <returns>The next number of document</returns>
    ''' <remarks>It does not update the NextAcct table</remarks>
    Public Function GetSupposedNextAcct() As Integer
        Dim query As String
        Dim strOperTypes As String = String.Empty

        ' Sale and ConsignationAccounting share one number sequence, and so do Delivery and
        ' ReceiveConsignationAccounting; other types use their own. The list returned by
        ' GetOperTypesInRegulation18 goes straight into the IN clause.
        Select Case m_operType
            Case TOperType.Sale, TOperType.ConsignationAccounting
                strOperTypes = GetOperTypesInRegulation18(TOperType.ConsignationAccounting, TOperType.Sale)
            Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                strOperTypes = GetOperTypesInRegulation18(TOperType.Delivery, TOperType.ReceiveConsignationAccounting)
            Case Else
                strOperTypes = GetOperTypesInRegulation18(OperType)
        End Select

        ' With document numbering per object, the maximum is taken only over this object's
        ' documents.
        query = "SELECT MAX(Acct) + 1 FROM operations WHERE OperType IN (" & strOperTypes & ")"
        If IsDocsByObjects Then
            query &= " AND ObjectID = " & m_objectID
        End If

        Dim result As Integer

        Try
            ' When no document matches, MAX gives NULL, CInt of DBNull throws
            ' InvalidCastException, and the number starts at 1. SQL errors are reported as
            ' DatabaseConnectionException.
            result = CInt(dbOperations.ExecuteScalar(query))
        Catch ex As SqlClient.SqlException
            Throw New DatabaseConnectionException(ex.Message)
        Catch ex As InvalidCastException
            ' If the document is the first one of its type
            result = 1
        End Try
        ' Check if there are documents of OperType =1 with higher numbers than the highest existing number of OperType = 40, if yes, next number should be after them
        If m_config.DocsByObjects AndAlso OperType = TOperType.InputControl Then
            Dim numberSaleDocs As Integer
            Try
                ' Rows with GoodID = 0 and PartnerID = 0 are read as header rows; MIN(Acct) of
                ' InputControl is used first and of Delivery when the first result cannot be
                ' converted.
                query = "SELECT MIN(Acct) FROM operations WHERE GoodID = 0 AND PartnerID = 0 AND OperType = ? AND ObjectID = ?"
                numberSaleDocs = CInt(dbOperations.ExecuteScalar(query, CInt(TOperType.InputControl), m_objectID))
            Catch ex As InvalidCastException
                query = "SELECT MIN(Acct) FROM operations WHERE GoodID = 0 AND PartnerID = 0 AND OperType = ? AND ObjectID = ?"
                numberSaleDocs = CInt(dbOperations.ExecuteScalar(query, CInt(TOperType.Delivery), m_objectID))
            End Try

            ' Example: computed next number 5 with minimum 8 gives 9, so the new number is placed
            ' above that minimum.
            If result < numberSaleDocs Then
                result = numberSaleDocs + 1
            End If
        End If

        Return result
    End Function
    ''' <summary>
    ''' Returns the next number of document for specific type
    ''' </summary>
    ''' <param name="operType">Type of operation for which document number is requested</param>
    ''' <returns>0 if failed, next number of document otherwise</returns>
    ''' <remarks>It updates the NextAcct table</remarks>
    Public Function GetNextAcct(ByVal operType As TOperType) As Integer
        ' To avoid same document numbers temporary duplicated records except latest are added.
        ' The redundant records are deleted when new transactions are committed or documents are flushed 
        ' (Depends on Setup posability to be set duplicate document numbers.
        ' If duplicates are allowed - all temporary records are deleted and 
        ' if duplicates are NOt allowed only last duplicated is deleted
        ' as modification of GetNextAcct
        Dim currAcct As Integer = GetNextAcctA(operType)

        ' 0 from GetNextAcctA means the number could not be read, and it is passed straight to the
        ' caller.
        If currAcct = 0 Then
            Return 0
        End If

        Dim prefix As String = GetPrefix(operType)
        ' The reservation key is the type prefix followed by the number, for example "S57"; types
        ' sharing a prefix also share keys.
        Dim insertQuery As String = "INSERT INTO nextacct (NextAcct) VALUES ('" & prefix & currAcct & "')"
        Dim selectQuery As String = "SELECT COUNT(Acct) FROM operations WHERE Acct = " & currAcct & " AND OperType IN (" & GetOperTypesInRegulation18(operType) & ")"

        ' A failed insert is taken to mean the number is already reserved, so a new number is
        ' requested and the insert is retried. Retries go on for up to 150 seconds, and the
        ' conflict check below applies only after 120 seconds.
        Dim finishTime As DateTime = DateTime.Now.AddSeconds(150)
        Dim nextAcctConflict As DateTime = DateTime.Now.AddSeconds(120)

        Dim isError As Boolean = True

        While DateTime.Compare(finishTime, DateTime.Now) > 0 And isError
            Try
                ' Success sets isError to False, which ends the loop with the number reserved.
                dbOperations.ExecuteNonQuery(insertQuery)
                isError = False
            Catch ex As DatabaseConnectionException
                ' These database errors are rethrown as they are instead of being treated as a
                ' taken number.
                Throw ex
            Catch Ex As DatabaseNoSpaceException
                Throw Ex
            Catch Ex As ReplicationIdentityRangeException
                Throw Ex
            Catch Ex As DatabaseTriggerMessageException
                Throw Ex
            Catch ex As Exception
                ' if the exception occurs after 2 min from requesting new number and before the total delay time (2.5 min) 
                ' and there are no committed record with new acct, throw exception and escape
                ' else get new number
                If DateTime.Compare(DateTime.Now, nextAcctConflict) > 0 AndAlso CInt(dbOperations.ExecuteScalar(selectQuery)) = 0 Then
                    ' After 120 seconds, if no saved operation uses this number yet, a conflict is
                    ' logged and the number is returned without a nextacct reservation.
                    WriteError(New Exception(Dictionary.GetResource("strNextAcctConflict")), "operations.GetNextAcct.TimeOut")
                    Return currAcct
                Else
                    ' The insert is rebuilt with the new number; the prefix stays the same because
                    ' the type has not changed.
                    currAcct = GetNextAcctA(operType)
                    insertQuery = "INSERT INTO nextacct (NextAcct) VALUES ('" & prefix & currAcct & "')"
                End If
            End Try
        End While

        If Not isError Then
            ' nextDocNumber is raised only for a number that was actually reserved.
            RaiseEvent nextDocNumber(currAcct)
            Return currAcct
        End If

        Return 0
    End Function
    ''' <summary>
    ''' Same computation as GetSupposedNextAcct, but any error except a NULL maximum gives 0 instead
    ''' of an exception. The grouping is chosen from the instance's m_operType and OperType.
    ''' </summary>
    Protected Function GetNextAcctA(ByVal targetOperType As TOperType) As Integer
        Dim query As String
        Dim result As Integer
        Dim strOperTypes As String = String.Empty

        Select Case m_operType
            Case TOperType.Sale, TOperType.ConsignationAccounting
                strOperTypes = GetOperTypesInRegulation18(TOperType.ConsignationAccounting, TOperType.Sale)
            Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                strOperTypes = GetOperTypesInRegulation18(TOperType.Delivery, TOperType.ReceiveConsignationAccounting)
            Case Else
                strOperTypes = GetOperTypesInRegulation18(OperType)
        End Select

        query = "SELECT MAX(Acct) + 1 FROM operations WHERE OperType IN (" & strOperTypes & ")"
        If IsDocsByObjects Then
            query &= " AND ObjectID = " & m_objectID
        End If

        Try
            result = CInt(dbOperations.ExecuteScalar(query))
        Catch ex As InvalidCastException
            ' if the document is the first one in database 
            result = 1
        Catch ex As Exception
            ' 0 tells GetNextAcct that no number could be read.
            result = 0
        End Try

        ' Check if there are documents of OperType =1 with higher numbers than the highest existing number of OperType = 40, if yes, next number should be after them
        If m_config.DocsByObjects AndAlso OperType = TOperType.InputControl Then
            Dim numberSaleDocs As Integer
            Try
                query = "SELECT MIN(Acct) FROM operations WHERE GoodID = 0 AND PartnerID = 0 AND OperType = ? AND ObjectID = ?"
                numberSaleDocs = CInt(dbOperations.ExecuteScalar(query, CInt(TOperType.InputControl), m_objectID))
            Catch ex As InvalidCastException
                query = "SELECT MIN(Acct) FROM operations WHERE GoodID = 0 AND PartnerID = 0 AND OperType = ? AND ObjectID = ?"
                numberSaleDocs = CInt(dbOperations.ExecuteScalar(query, CInt(TOperType.Delivery), m_objectID))
            End Try

            If result < numberSaleDocs Then
                result = numberSaleDocs + 1
            End If
        End If

        Return result
    End Function
    ''' <summary>
    ''' Maps each operation type to the text that starts its nextacct key; a type not listed gives
    ''' an empty prefix, so its key is the bare number. Transfer and TransferOut both map to "T",
    ''' and the numbering pairs share "D" and "S".
    ''' </summary>
    Protected Function GetPrefix(ByVal operType As TOperType) As String
        Dim prefix As String = String.Empty

        Select Case operType
            Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                prefix = "D"
            Case TOperType.Sale, TOperType.ConsignationAccounting
                prefix = "S"
            Case TOperType.Waste
                prefix = "WA"
            Case TOperType.WriteOut
                prefix = "WO"
            Case TOperType.Revision
                prefix = "Rev"
            Case TOperType.Production
                prefix = "PI"
            Case TOperType.ProductionOut
                prefix = "PO"
            Case TOperType.ComplexProduction
                prefix = "PCI"
            Case TOperType.Transfer, TOperType.TransferOut
                prefix = "T"
            Case TOperType.ConsignationGiving
                prefix = "CG"
            Case TOperType.ConsignationReturn
                prefix = "CR"
            Case TOperType.ConsignationTransform
                prefix = "CT"
            Case TOperType.Request
                prefix = "R"
            Case TOperType.Offer
                prefix = "OF"
            Case TOperType.ProformaInvoice
                prefix = "P"
            Case TOperType.None
                prefix = "N"
            Case TOperType.Order
                prefix = "OR"
            Case TOperType.WarrantyCard
                prefix = "G"
            Case TOperType.DebitNote
                prefix = "DN"
            Case TOperType.CreditNote
                prefix = "CN"
            Case TOperType.Refund
                prefix = "Rf"
            Case TOperType.ReceivedCreditNote
                prefix = "SCN"
            Case TOperType.ReceivedDebitNote
                prefix = "SDN"
            Case TOperType.Invoice
                prefix = "INV"
            Case TOperType.InputControl
                prefix = "IC"
            Case TOperType.ReceiveConsignationGiving
                prefix = "CGS"
            Case TOperType.ReceiveConsignationReturn
                prefix = "CRS"
            Case TOperType.AdvancePayment
                prefix = "AP"
            Case TOperType.TradeShop
                prefix = "TS"
            Case TOperType.AdvancedSale
                prefix = "AS"
            Case TOperType.AdvancedRefund
                prefix = "AR"
            Case TOperType.AdvancedCreditNote
                prefix = "ACN"
            Case TOperType.otPurchase
                prefix = "AD"
        End Select

        Return prefix
    End Function
    Private Sub DeleteOperationFromNextAcct()
        Dim query As String = "DELETE FROM nextacct WHERE NextAcct = ?"
        Dim params(0) As Object

        ' The key is rebuilt the same way GetNextAcct built it, prefix plus number, so the
        ' matching reservation is deleted.
        params(0) = GetPrefix(OperType) & m_docNumber

        dbOperations.ExecuteNonQuery(query, params)
        ' Only for proforma invoices in Serbia, Macedonia or North Macedonia is the linked invoice
        ' record in documents also handled.
        If (m_config.Country = TCountry.Serbia Or m_config.Country = TCountry.Macedonia Or m_config.Country = TCountry.NorthMacedonia) And OperType = TOperType.ProformaInvoice Then
            Dim invNumber As String = GetInvoiceNumber(m_docNumber)

            ' With no invoice number stored, nothing in documents is touched.
            If invNumber = String.Empty Then Exit Sub

            If Config.isRegulation18 Then
                ' Under Regulation 18 the record is kept and its OperType is shifted by 2000;
                ' otherwise it is deleted.
                dbOperations.ExecuteNonQuery("UPDATE documents SET Opertype = (Opertype + 2000) WHERE Acct = ? AND InvoiceNumber = ? AND OperType = ?", m_docNumber, invNumber, 14)
            Else
                dbOperations.ExecuteNonQuery("DELETE FROM documents WHERE Acct = ? AND InvoiceNumber = ? AND OperType = ?", m_docNumber, invNumber, 14)
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
