' Distributes the quantity of a goods item in an operation across the stock lots held for the
' current object, then writes one operation row per lot used. The detailed FillGoodLots overload
' reads lot balances from the store and lots tables and fills m_usedLotsInOperation. Each lot row
' gets a remaining and an allocated quantity in the selected measure, in the order set by the lot
' work method. The SplitByLots variants and SplitByLotCriteria then read that shared table,
' filtered by GoodID, to overwrite or insert document rows and reduce RemainingQtty. A
' FillGoodLots call must therefore come before them for the same good, while AddLotsDataOnly
' writes a row without consulting the table.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Expeditor.BookStructure
Imports Telbebex.OfficeUtils
Imports Telbebex.Setup.Configuration

Namespace Operations

    Partial Public MustInherit Class operations
#Region "Локални променливи"

#Region "Lots splitting"
#End Region

#End Region

#Region "Функции"

        ''' <summary>
        ''' Изчисляване на количествата налични 
        ''' партиди (при избрана стойка/версия)
        ''' 
        ''' Изпълнява се при избор на партида
        ''' (от съответната селектираща форма)
        ''' </summary>
        ''' <param name="goodID">ID на артикул</param>
        ''' 
        ''' <param name="goodMeasure1">Мерна единица на артикула</param>
        ''' <param name="goodRatio">Ratio на артикула</param>
        ''' 
        ''' <param name="operationQtty">Операционно количество</param>
        ''' <param name="selectedMeasure">Избрана мерна единица</param>
        ''' 
        ''' <param name="currentRow">Специална информация за партидата</param>
        ''' <param name="specialCase">Специална обработка</param>
        ''' <remarks></remarks>
        Public Overloads Sub FillGoodLots(ByVal goodID As Integer, ByVal goodMeasure1 As String, ByVal goodRatio As Double, _
                                ByVal operationQtty As Double, ByVal selectedMeasure As String, ByVal currentRow As DataRow, _
                                Optional ByVal specialCase As Boolean = False)
            Dim row As DataRow
            Dim lotQtty As Double
            Dim storeQtty As Double

            ' Starts as the operation quantity and becomes the quantity in the good's base measure
            ' when the user picked a different measure.
            Dim baseQuantity As Double = operationQtty

            ' Conversion applies only when the selected measure differs and a ratio exists, e.g. 3
            ' boxes with ratio 12 gives baseQuantity 36 pieces.
            If ((selectedMeasure <> goodMeasure1) And (goodRatio <> 0)) Then
                baseQuantity = operationQtty * goodRatio
                If (goodRatio = 0) Then
                    goodRatio = 1
                End If
            Else
                ' Forcing the ratio to 1 keeps every later multiplication and division by
                ' goodRatio harmless, so values stay in the base measure.
                goodRatio = 1
            End If

            ' Sums store quantities per lot and price, with the two ? placeholders bound
            ' positionally to the object and the good. There is no HAVING clause, so lots whose
            ' summed quantity is zero or negative are also loaded here.
            Dim query As String = "" & _
                                  "SELECT s.Lot AS LotName, s.Price AS LotPrice, s.LotID AS LotID, SUM(s.Qtty) AS LotQtty," & vbNewLine & _
                                  " l.SerialNo AS SerialNo, l.EndDate AS EndDate, l.ProductionDate AS ProductionDate, l.Location AS [Location]" & vbNewLine & _
                                  " FROM store s, lots l" & vbNewLine & _
                                  " WHERE s.LotID = l.ID AND s.ObjectID = ? AND s.GoodID = ?" & vbNewLine & _
                                  " GROUP BY s.Lot, s.Price, s.LotID, l.SerialNo, l.EndDate, l.ProductionDate, l.Location"

            Dim queryOrder As String

            ' On touch screens the order is always ascending by lot order, whatever lotWorkType is
            ' set to.
            If IsTouchScreen Then
                queryOrder = " ORDER BY MIN(s.LotOrder) ASC"
            Else
                ' The FIFO case sorts by descending minimal LotOrder, and other methods sort
                ' ascending. FEFO sorts by expiry date, with a missing EndDate replaced by a fixed
                ' fallback date so undated lots sort at that point.
                Select Case lotWorkType
                    Case TWorkMethod.FIFO
                        queryOrder = " ORDER BY MIN(s.LotOrder) DESC"
                    Case TWorkMethod.FEFO
                        queryOrder = " ORDER BY ISNULL(l.EndDate, '2050-01-01'), l.EndDate ASC"
                    Case Else     ' FIFO / AVP
                        queryOrder = " ORDER BY MIN(s.LotOrder) ASC"
                End Select
            End If

            query &= queryOrder

            ' The parameter order must match the placeholder order in the WHERE clause: object
            ' first, then good.
            Dim queryParams() As Object = New Object() {m_objectID, goodID}

            Dim lotsReader As IDataReader = dbReplication.ExecuteReader(query, queryParams)
            Try

                ' Clearing drops lots loaded earlier for any good, so the split routines that
                ' follow see only this good's lots.
                m_usedLotsInOperation.Rows.Clear()

                While lotsReader.Read

                    row = m_usedLotsInOperation.NewRow
                    storeQtty = lotsReader("LotQtty")

                    row("GoodID") = goodID

                    row("StoreQtty") = storeQtty
                    ' Remaining quantity is kept in the selected measure, e.g. 36 pieces in stock
                    ' with ratio 12 gives 3 boxes.
                    row("RemainingQtty") = storeQtty / goodRatio

                    ' Allocated quantity starts at zero and is filled by the distribution loop
                    ' below.
                    row("LotQtty") = 0
                    ' Price is scaled to the selected measure, e.g. 2 per piece with ratio 12
                    ' gives 24 per box. This is the value later compared with PriceIn.
                    row("LotPrice") = CDbl(lotsReader("LotPrice")) * goodRatio

                    row("LotName") = lotsReader("LotName")
                    row("LotID") = lotsReader("LotID")

                    row("SerialNo") = lotsReader("SerialNo")
                    row("EndDate") = lotsReader("EndDate")
                    row("ProductionDate") = lotsReader("ProductionDate")
                    row("Location") = lotsReader("Location")

                    m_usedLotsInOperation.Rows.Add(row)

                End While

                'специална обработка
                If Not currentRow Is Nothing Then
                    ' Subtracts the quantities that other rows of the same operation already take
                    ' from each lot, so RemainingQtty reflects what this row can still use.
                    Dim view As New DataView(m_usedLotsInOperation)
                    Dim lotsearcher As Integer

                    ' Each operation row is checked against the freshly loaded lots.
                    For Each lotRow As DataRow In OperationTable.Rows
                        If specialCase Then
                            ' With specialCase no row number matches Integer.MaxValue in practice,
                            ' so every row's quantity is subtracted. Otherwise the current row is
                            ' excluded so its own previous quantity stays available to it.
                            lotsearcher = Integer.MaxValue
                        Else
                            lotsearcher = CInt(currentRow("RowNumber"))
                        End If

                        ' Rows with GoodID not above zero are skipped, so they never reduce any
                        ' lot.
                        If Not CInt(lotRow("RowNumber")) = lotsearcher AndAlso _
                            CInt(lotRow("GoodID")) > 0 Then

                            ' Matches the same good, lot name, price and lot ID. Quotes in the
                            ' name are doubled, and the price uses invariant formatting so the
                            ' DataView expression gets a period decimal separator.
                            view.RowFilter = String.Format("GoodID = {0} AND " & _
                                                           "LotName = '{1}' AND " & _
                                                           "LotPrice = {2} AND " & _
                                                           "LotID = {3}", _
                                                           CInt(lotRow("GoodID")), _
                                                           CStr(lotRow("LotName")).Replace("'", "''"), _
                                                           CDbl(lotRow("PriceIn")).ToString(System.Globalization.CultureInfo.InvariantCulture), _
                                                           CInt(lotRow("LotID")))
                            ' Only the first matching lot is reduced. The row's Quantity is
                            ' subtracted directly, so both values are expected in the same
                            ' measure.
                            If view.Count > 0 Then
                                view(0)("RemainingQtty") = CDbl(view(0)("RemainingQtty")) - CDbl(lotRow("Quantity"))
                            End If
                        End If
                    Next
                End If

                ' When modifying an operation's quantity, remaining quantity fields should not 
                ' be directly taken from the store table. Note that delivery notes do not have 
                ' the same problem

                lotQtty = baseQuantity

                ' When copying, lots with the current row's lot name are moved to the front so the
                ' allocation below fills that lot first. This branch reads currentRow, so
                ' currentRow must not be Nothing in Copy state.
                If m_operState = TOperationState.Copy Then
                    ' reorganize usedLots so that the current lot is at the beginning
                    Dim reorganized As DataTable = m_usedLotsInOperation.Clone
                    ' Clone copies only the schema; ImportRow copies each matching row into the
                    ' new table, keeping the query order within each group.
                    For Each usedLot As DataRow In m_usedLotsInOperation.Select(String.Format("LotName = '{0}'", currentRow("LotName").ToString().Replace("'", "''")))
                        reorganized.ImportRow(usedLot)
                    Next
                    For Each usedLot As DataRow In m_usedLotsInOperation.Select(String.Format("LotName <> '{0}'", currentRow("LotName").ToString().Replace("'", "''")))
                        reorganized.ImportRow(usedLot)
                    Next
                    ' After this the field refers to the reorganized table, and the old table is
                    ' left empty.
                    m_usedLotsInOperation.Clear()
                    m_usedLotsInOperation = reorganized
                End If

                ' Greedy allocation in base units over lots with a positive remainder. With 36
                ' pieces, ratio 12 and remainders of 2 and 5 boxes, the first lot gets 2 (12
                ' pieces left). The second gets 12/12 = 1, and the counter drops to 12 - 60 = -48.
                For Each lot As DataRow In m_usedLotsInOperation.Rows
                    ' Lots with nothing remaining keep LotQtty 0, so the split routines skip them.
                    If CDbl(lot("RemainingQtty")) > 0 Then
                        ' The remaining quantity is converted to base units before comparing,
                        ' because lotQtty is held in base units.
                        If lotQtty > CDbl(lot("RemainingQtty")) * goodRatio Then
                            lot("LotQtty") = CDbl(lot("RemainingQtty"))
                        Else
                            ' Once the quantity is used up, the counter is clamped to zero so
                            ' every later lot gets 0 instead of a negative share.
                            If lotQtty < 0 Then
                                lotQtty = 0
                            End If

                            lot("LotQtty") = lotQtty / goodRatio
                        End If

                        ' Runs for both branches and can go negative; the clamp above handles that
                        ' on the next lot.
                        lotQtty -= CDbl(lot("RemainingQtty")) * goodRatio
                    End If
                Next

                'ако има издадени повече бройки от наличните костумерно количество
                ' се разпределя в 1-вата партида
                If lotQtty > 0 AndAlso m_usedLotsInOperation.Rows.Count() > 0 Then
                    ' This takes the first row of the table. Whatever the lots could
                    ' not cover is added to that row on top of its share.
                    Dim firstRow As DataRow = m_usedLotsInOperation.Rows(0)
                    ' Example: 36 pieces requested, ratio 12, and only one lot with 2 boxes
                    ' remaining. The loop leaves 12 pieces, so that row ends at 2 + 12/12 = 3
                    ' boxes. In Copy state the first row is the current lot.
                    firstRow("LotQtty") = CDbl(firstRow("LotQtty")) + lotQtty / goodRatio
                End If

            Finally
                ' The reader is closed in Finally so a failure during allocation does not leave it
                ' open.
                If lotsReader IsNot Nothing Then
                    lotsReader.Close()
                    lotsReader.Dispose()
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Изчисляване на всички налични партиди
        ''' (без избрана стойка)
        ''' </summary>
        ''' <param name="goodID">ID на артикул</param>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub FillGoodLots(ByVal goodID As Integer)
            ' Loads every lot of the good with positive stock and assigns its whole stock to it.
            ' The table is not cleared, so repeated calls append further rows.
            Dim row As DataRow
            Dim lotQtty As Double

            Dim reader As IDataReader

            ' HAVING keeps only lots with positive summed stock, unlike the query in the other
            ' overload.
            Dim query As String =
                "SELECT
                    s.Lot AS LotName,
                    s.Price AS LotPrice,
                    s.LotID AS LotID,
                    SUM(s.Qtty) AS LotQtty,
                    l.SerialNo AS SerialNo,
                    l.EndDate AS EndDate,
                    l.ProductionDate AS ProductionDate,
                    l.Location AS [Location]
                FROM
                    store s, lots l
                WHERE 1=1
                    AND s.LotID = l.ID
                    AND s.ObjectID = ?
                    AND s.GoodID = ?
                GROUP BY s.Lot, s.Price, s.LotID, l.SerialNo, l.EndDate, l.ProductionDate, l.Location
                HAVING SUM(s.Qtty) > 0"

            ' Same ordering rules as the other overload, but without the touch-screen override.
            Dim queryOrder As String
            Select Case lotWorkType
                Case TWorkMethod.FIFO
                    queryOrder = " ORDER BY MIN(s.LotOrder) DESC"
                Case TWorkMethod.FEFO
                    queryOrder = " ORDER BY ISNULL(l.EndDate, '2050-01-01'), l.EndDate ASC"
                Case Else     ' FIFO / AVP
                    queryOrder = " ORDER BY MIN(s.LotOrder) ASC"
            End Select

            query &= queryOrder

            ' Uses the ObjectID member here, while the other overload uses m_objectID.
            Dim queryParams() As Object = New Object() {ObjectID, goodID}

            reader = dbReplication.ExecuteReader(query, queryParams)
            Try
                While reader.Read
                    row = m_usedLotsInOperation.NewRow
                    lotQtty = reader("LotQtty")

                    row("GoodID") = goodID
                    row("StoreQtty") = lotQtty
                    row("RemainingQtty") = lotQtty
                    ' The full stock is marked as allocated, so a following SplitByLots writes
                    ' every lot with all its quantity.
                    row("LotQtty") = lotQtty
                    row("LotPrice") = CDbl(reader("LotPrice"))

                    row("LotName") = reader("LotName")
                    row("LotID") = reader("LotID")

                    row("SerialNo") = reader("SerialNo")
                    row("EndDate") = reader("EndDate")
                    row("ProductionDate") = reader("ProductionDate")
                    row("Location") = reader("Location")

                    m_usedLotsInOperation.Rows.Add(row)
                End While

            Finally
                If reader IsNot Nothing Then
                    reader.Close()
                    reader.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Функция за въвеждане на артикул с 
        ''' няколко партиди
        ''' </summary>
        ''' <param name="goodData">Обект с документно ниво, който съдържа информация за артикул</param>
        ''' <param name="rowToModify">Обект таблично ниво, който съдържа информация за артикула, въведен в нов ред (ако е празен ред в документа) или вече съществуващ ред.</param>
        ''' <returns>Колко реда са добавени в документ</returns>
        ''' <remarks></remarks>
        Public Overridable Overloads Function SplitByLots(ByVal goodData As OperationData, ByVal rowToModify As DataRow, ByVal insertPosition As Integer, Optional ByVal isFromTransformation As Boolean = False) As Integer
            'Избираме всички наличности от конкретния артикул
            Dim firstLot As Boolean = True
            Dim overwrittenRow As DataRow
            Dim addedRowsCount As Integer

            '--------------------------------------------------
            Dim usedLotsView As New DataView(m_usedLotsInOperation)
            ' Views only the lots of this good; the table may hold rows for other goods when it
            ' was filled by the appending overload.
            usedLotsView.RowFilter = "GoodID = " & goodData.GoodID

            Dim usedLotsView1 As DataView = Nothing
            ' For transformations a separate copy of the good's lots is built and filtered by the
            ' row's price, lot name and lot ID; the loop below iterates usedLotsView.
            If (isFromTransformation) Then

                usedLotsView1 = New DataView(usedLotsView.ToTable)
                usedLotsView1.RowFilter = String.Format("((LotPrice - {0} < {1}) OR (LotPrice - {0} > -{1})) AND LotName = '{2}' AND LotID = {3}", CDbl(rowToModify("PriceIn")).ToString(System.Globalization.CultureInfo.InvariantCulture), floatDecimalPrice, CStr(rowToModify("LotName")).Replace("'", "''"), CInt(rowToModify("LotID")))

                Dim countResult As Integer = usedLotsView1.Count

            End If


            '--------------------------------------------------
            'За всеки ред от таблицата със съществуващите партиди добавяме по един ред в заявката
            For Each actualInformation As DataRowView In usedLotsView


                ' DBNull values fall back to defaults: 0 for quantities and price, 1 for LotID,
                ' "NA" for the lot name and empty strings for serial and location.
                goodData.Quantity = IIf(IsDBNull(actualInformation("LotQtty")), 0, actualInformation("LotQtty"))
                goodData.StoreQuantity = IIf(IsDBNull(actualInformation("StoreQtty")), 0, actualInformation("StoreQtty"))
                goodData.PriceIn = IIf(IsDBNull(actualInformation("LotPrice")), 0, actualInformation("LotPrice"))
                goodData.LotID = IIf(IsDBNull(actualInformation("LotID")), 1, actualInformation("LotID"))
                ' Lot names and serial numbers are cut to 255 characters before they reach the
                ' document.
                goodData.Lot = Truncate(IIf(IsDBNull(actualInformation("LotName")), "NA", actualInformation("LotName")), 255)

                goodData.SerialNo = Truncate(IIf(IsDBNull(actualInformation("SerialNo")), String.Empty, actualInformation("SerialNo")), 255)
                goodData.Location = IIf(IsDBNull(actualInformation("Location")), String.Empty, actualInformation("Location"))
                ' Missing dates are written as Nothing so the document row gets no date.
                If actualInformation("EndDate") Is DBNull.Value Then
                    goodData.EndDate = Nothing
                Else
                    goodData.EndDate = CDate(actualInformation("EndDate"))
                End If
                If actualInformation("ProductionDate") Is DBNull.Value Then
                    goodData.ProductionDate = Nothing
                Else
                    goodData.ProductionDate = CDate(actualInformation("ProductionDate"))
                End If
                '--------------------------------------------------

                If (goodData.Quantity > 0) Then
                    ' The first lot with a quantity reuses the row being edited, and later lots
                    ' become new rows.
                    If firstLot Then ' Първата партида записваме върху зададения ред

                        ModifyOperationRow(rowToModify, goodData)
                        overwrittenRow = rowToModify
                        firstLot = False
                    Else
                        ' Следващите партиди се вмъкват на текущата позиция за вмъкване

                        overwrittenRow = InsertOperationRow(goodData, insertPosition)

                        ' Only inserted rows are counted, so three lots with quantities return 2.
                        addedRowsCount += 1

                    End If
                    ' Deducts the allocated quantity so the table shows what is left in the lot,
                    ' with DBNull treated as 0.
                    actualInformation("RemainingQtty") = CDbl(IIf(IsDBNull(actualInformation("RemainingQtty")), 0, actualInformation("RemainingQtty"))) - CDbl(IIf(IsDBNull(actualInformation("LotQtty")), 0, actualInformation("LotQtty")))
                    ' Advances after every written row so consecutive lots are inserted in lot
                    ' order.
                    insertPosition += 1
                    ' Lot details are attached after the row exists, because the row comes from
                    ' either the modify or the insert call.
                    AddGoodLotsData(overwrittenRow, goodData)
                    firstLot = False
                End If
            Next

            usedLotsView.Dispose()

            ' The transformation view exists only when isFromTransformation was set.
            If usedLotsView1 IsNot Nothing Then usedLotsView1.Dispose()
            Return addedRowsCount
        End Function


        ''' <summary>
        ''' Overridable hook that runs the full row-modifying split without the transformation
        ''' filter.
        ''' </summary>
        Protected Overridable Function SplitByLotsClone(goodData As OperationData, rowToModify As DataRow, insertPosition As Integer) As Integer
            Return SplitByLots(goodData, rowToModify, insertPosition, False)
        End Function

        ''' <summary>
        ''' Appends one new row per lot with a positive quantity and does not overwrite an existing
        ''' row.
        ''' </summary>
        Public Overridable Overloads Function SplitByLots(ByVal goodData As OperationData) As Integer
            'Избираме всички наличности от конкретния артикул
            Dim firstLot As Boolean = True
            Dim overwrittenRow As DataRow
            Dim addedRowsCount As Integer

            '--------------------------------------------------
            Dim usedLotsView As New DataView(m_usedLotsInOperation)
            ' Same per-good filter as the other overload.
            usedLotsView.RowFilter = "GoodID = " & goodData.GoodID

            '--------------------------------------------------
            'За всеки ред от таблицата със съществуващите партиди добавяме по един ред в заявката
            For Each actualInformation As DataRowView In usedLotsView


                ' Field mapping and DBNull defaults are the same as in the other overload.
                goodData.Quantity = IIf(IsDBNull(actualInformation("LotQtty")), 0, actualInformation("LotQtty"))
                goodData.StoreQuantity = IIf(IsDBNull(actualInformation("StoreQtty")), 0, actualInformation("StoreQtty"))
                goodData.PriceIn = IIf(IsDBNull(actualInformation("LotPrice")), 0, actualInformation("LotPrice"))
                goodData.LotID = IIf(IsDBNull(actualInformation("LotID")), 1, actualInformation("LotID"))
                goodData.Lot = Truncate(IIf(IsDBNull(actualInformation("LotName")), "NA", actualInformation("LotName")), 255)

                goodData.SerialNo = Truncate(IIf(IsDBNull(actualInformation("SerialNo")), String.Empty, actualInformation("SerialNo")), 255)
                goodData.Location = IIf(IsDBNull(actualInformation("Location")), String.Empty, actualInformation("Location"))
                If actualInformation("EndDate") Is DBNull.Value Then
                    goodData.EndDate = Nothing
                Else
                    goodData.EndDate = CDate(actualInformation("EndDate"))
                End If
                If actualInformation("ProductionDate") Is DBNull.Value Then
                    goodData.ProductionDate = Nothing
                Else
                    goodData.ProductionDate = CDate(actualInformation("ProductionDate"))
                End If
                '--------------------------------------------------

                If (goodData.Quantity > 0) Then
                    ' Every lot becomes an appended row, so the returned count includes all of
                    ' them: three lots with quantities return 3.
                    overwrittenRow = AddOperationRow(goodData)

                    ' Deducts the allocated quantity from the lot's remainder, with DBNull treated
                    ' as 0.
                    actualInformation("RemainingQtty") = CDbl(IIf(IsDBNull(actualInformation("RemainingQtty")), 0, actualInformation("RemainingQtty"))) - CDbl(IIf(IsDBNull(actualInformation("LotQtty")), 0, actualInformation("LotQtty")))

                    ' Lot details are attached to the row just appended.
                    AddGoodLotsData(overwrittenRow, goodData)
                    addedRowsCount += 1
                End If
            Next

            usedLotsView.Dispose()

            Return addedRowsCount

        End Function


        ''' <summary>
        ''' Places one chosen lot on the given row. The lot is found by name or serial number,
        ''' narrowed by optional dates and location.
        ''' </summary>
        Public Overridable Function SplitByLotCriteria(ByVal goodData As OperationData, ByVal rowToModify As DataRow, ByVal lotCriteria As String, ByVal endDate As Date, ByVal productionDate As Date, ByVal lotLocation As String, ByVal qttyNeeded As Double) As Integer

            Dim overwrittenRow As Integer
            'За всеки ред от таблицата със съществуващите партиди добавяме по един ред в заявката

            Dim usedLotsView As New DataView(m_usedLotsInOperation)
            ' The criteria value is matched against both LotName and SerialNo, with quotes doubled
            ' for the filter expression.
            usedLotsView.RowFilter = String.Format("GoodID = {0} AND (LotName = '{1}' OR SerialNo = '{1}')", goodData.GoodID, lotCriteria.Replace("'", "''"))

            ' Each extra filter is added only when its argument is set: dates that differ from the
            ' default Date value, and a non-empty location.
            If endDate <> Nothing Then usedLotsView.RowFilter &= String.Format(" AND EndDate = '{0}'", endDate)
            If productionDate <> Nothing Then usedLotsView.RowFilter &= String.Format(" AND ProductionDate = '{0}'", productionDate)
            If Not String.IsNullOrEmpty(lotLocation) Then usedLotsView.RowFilter &= String.Format(" AND Location = '{0}'", lotLocation.Replace("'", "''"))

            ' Only the first matching lot is used when several match.
            If usedLotsView.Count > 0 Then
                Dim actualInformation As DataRowView = usedLotsView(0)

                ' The requested quantity is used as given rather than the lot's allocated
                ' quantity, and it is not limited to the stock.
                goodData.Quantity = qttyNeeded
                goodData.StoreQuantity = IIf(IsDBNull(actualInformation("StoreQtty")), 0, actualInformation("StoreQtty"))
                goodData.PriceIn = IIf(IsDBNull(actualInformation("LotPrice")), 0, actualInformation("LotPrice"))
                goodData.LotID = IIf(IsDBNull(actualInformation("LotID")), 1, actualInformation("LotID"))
                goodData.Lot = Truncate(IIf(IsDBNull(actualInformation("LotName")), "NA", actualInformation("LotName")), 255)

                goodData.SerialNo = Truncate(IIf(IsDBNull(actualInformation("SerialNo")), String.Empty, actualInformation("SerialNo")), 255)
                goodData.Location = IIf(IsDBNull(actualInformation("Location")), String.Empty, actualInformation("Location"))
                If actualInformation("EndDate") Is DBNull.Value Then
                    goodData.EndDate = Nothing
                Else
                    goodData.EndDate = CDate(actualInformation("EndDate"))
                End If
                If actualInformation("ProductionDate") Is DBNull.Value Then
                    goodData.ProductionDate = Nothing
                Else
                    goodData.ProductionDate = CDate(actualInformation("ProductionDate"))
                End If
                '--------------------------------------------------

                ModifyOperationRow(rowToModify, goodData)
                ' The remainder is reduced by the lot's LotQtty from FillGoodLots, not by
                ' qttyNeeded.
                actualInformation("RemainingQtty") = CDbl(IIf(IsDBNull(actualInformation("RemainingQtty")), 0, actualInformation("RemainingQtty"))) - CDbl(IIf(IsDBNull(actualInformation("LotQtty")), 0, actualInformation("LotQtty")))
                ' Lot details are attached to the same row that was just modified.
                AddGoodLotsData(rowToModify, goodData)
            End If
            usedLotsView.Dispose()
            Return overwrittenRow
        End Function

        ''' <summary>
        ''' Функция за въвеждане на артикул с 
        ''' няколко партиди 
        ''' 
        ''' (изпълнява се само, ако е задължително или избрано във факултативно)
        ''' </summary>
        ''' <param name="goodsData">Обект с цялата информация за артикула за данный артикул</param>
        ''' <param name="rowToModify">Обект таблично ниво, който съдържа информация за артикула, въведен в нов ред (ако е празен ред в документа) или вече съществуващ ред.</param>
        ''' <remarks></remarks>
        Public Sub AddLotsDataOnly(ByVal goodsData As OperationData, ByVal rowToModify As DataRow)
            ' Writes the supplied data straight into the row and then attaches its lot details,
            ' without reading m_usedLotsInOperation.
            ModifyOperationRow(rowToModify, goodsData)
            AddGoodLotsData(rowToModify, goodsData)
        End Sub
#End Region
    End Class

End Namespace
