' Resolves lot records for operation rows and runs price rules over the open document.
' GetOperationLots finds a lot ID from a row's first GoodLots child row: an existing lots ID, the
' default lot 1, or the negated row number as a placeholder. InsertNewLots later turns such a
' placeholder into a real lots row, or does so from the row itself for goods entering, and writes
' the ID back to OperationTable and UpdateTable. LoadPriceRules builds a PriceRuleParameter from
' the document header and OperationTable, runs PRInterpretator and keeps the adjusted parameter in
' m_priceRulesParam. ApplyPriceRules and GetNewOperationDataFromPriceRule read that field, so
' LoadPriceRules must run first.
Imports System.Data
Imports System.Data.OleDb
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Operations.CurrencyOperations
Imports Telbebex.Operations.PriceRules
Imports Telbebex.Operations.Messages

Namespace Operations
Partial Public MustInherit Class operations
    Implements IDisposable

#Region "Variable declarations"

    'nu se apeleaza recalculatedoctotal in openoperation cand se initializeaza PaymentTable

    'currency options

    'price rules options

    'mesaj in PriceRule
#End Region

#Region "Insert new lots"
    ''' <summary>
    ''' Makes sure a lots record exists for the lot fields of one OperationTable row and stores its
    ''' ID in the row's LotID. Goods entering is handled even when lots are not active, and it reads
    ''' the lot fields from the operation row itself.
    ''' </summary>
    Protected Sub InsertNewLots(ByVal rowIndex As Integer)
        If Not IsLotsActive AndAlso OperType <> TOperType.GoodsEntering Then
            'loturile nu sunt in miscare
            Exit Sub
        End If

        Dim columnValue As Integer
        Dim lotDataRow As DataRow
        Dim oprRow As DataRow = OperationTable.Rows(rowIndex)

        ' Outside goods entering only negative LotIDs are processed, which are the placeholders
        ' GetOperationLots returns. Any ID of zero or more is left as it is.
        If OperType <> TOperType.GoodsEntering AndAlso CInt(oprRow.Item("LotID")) > -1 Then Exit Sub

        If OperType = TOperType.GoodsEntering Then
            'gasit lotul in store, il inseram
            lotDataRow = oprRow
        Else
            ' Only the first GoodLots child is read, so the row must have at least one child row
            ' in that relation.
            lotDataRow = oprRow.GetChildRows("GoodLots")(0)
        End If

        Dim serialNumber As String = " "
        Dim endDate As String
        Dim productionDate As String
        Dim location As String

        If IsDBNull(lotDataRow.Item("SerialNo")) Then
            serialNumber = " "
        Else
            serialNumber = lotDataRow.Item("SerialNo")
        End If

        ' An unset date is stored as Nothing. Going through ToShortDateString and back through
        ' CDate later drops the time part, so lots are matched by day only.
        If IsDBNull(lotDataRow.Item("EndDate")) OrElse CDate(lotDataRow.Item("EndDate")) = CDate(Nothing) Then
            endDate = Nothing
        Else
            endDate = CDate(lotDataRow.Item("EndDate")).ToShortDateString()
        End If

        ' For goods entering the production date is never used, so the lookup always takes one of
        ' the ProductionDate IS NULL branches.
        If OperType = TOperType.GoodsEntering OrElse IsDBNull(lotDataRow.Item("ProductionDate")) OrElse CDate(lotDataRow.Item("ProductionDate")) = CDate(Nothing) Then
            productionDate = Nothing
        Else
            productionDate = CDate(lotDataRow.Item("ProductionDate")).ToShortDateString()
        End If
        If OperType = TOperType.GoodsEntering Then
            If IsDBNull(lotDataRow.Item("Location")) AndAlso IsDBNull(lotDataRow.Item("Manufacturer")) Then
                location = " "
            Else
                ' Each part is left-padded to 127 characters and the two are joined into a
                ' 254-character value. For example Location "A1" and Manufacturer "M" give 125
                ' spaces, "A1", 126 spaces and "M". A DBNull part pads to 127 spaces.
                location = lotDataRow.Item("Location").ToString().PadLeft(127) & lotDataRow.Item("Manufacturer").ToString().PadLeft(127)
            End If
        Else
            If IsDBNull(lotDataRow.Item("Location")) Then
                location = " "
            Else
                location = lotDataRow.Item("Location")
            End If
        End If
        Dim sql As String = "SELECT ID FROM lots"
        Dim scalar As Object
        Dim params As Object()
        Dim pr() As Object
        Dim cmd As String

        ' There are four WHERE variants because a missing date must be tested with IS NULL rather
        ' than a ? placeholder. params holds only the values the chosen clause binds, so its count
        ' matches the number of ? marks. pr always has four entries for the INSERT, with Nothing
        ' in place of any absent date.
        If IsDate(endDate) AndAlso IsDate(productionDate) Then
            cmd = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate = ? AND Location = ?"
            params = New Object() {serialNumber, CDate(endDate), CDate(productionDate), location}
            pr = New Object() {serialNumber, CDate(endDate), CDate(productionDate), location}
        ElseIf IsDate(endDate) Then
            cmd = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate IS NULL AND Location = ?"
            params = New Object() {serialNumber, CDate(endDate), location}
            pr = New Object() {serialNumber, CDate(endDate), Nothing, location}
        ElseIf IsDate(productionDate) Then
            cmd = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate = ? AND Location = ?"
            params = New Object() {serialNumber, CDate(productionDate), location}
            pr = New Object() {serialNumber, Nothing, CDate(productionDate), location}
        Else
            cmd = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate IS NULL AND Location = ?"
            params = New Object() {serialNumber, location}
            pr = New Object() {serialNumber, Nothing, Nothing, location}
        End If

        sql &= cmd
        scalar = dbOperations.ExecuteScalar(sql, params)

        ' If a lot with the same serial number, dates and location already exists, its ID is
        ' reused, so equal lots share one lots row.
        If Not (scalar Is Nothing) Then
            'lotul e deja inserat
            columnValue = CInt(scalar)
        Else
            sql = "INSERT INTO lots (SerialNo, EndDate, ProductionDate, Location) VALUES (?, ?, ?, ?)"
            dbOperations.ExecuteNonQuery(sql, pr)
            ' The new ID is read back from the lots identity right after the insert, so nothing
            ' may insert into lots between these two calls.
            columnValue = dbOperations.Identity("lots")
        End If

        If OperType <> TOperType.GoodsEntering Then

            'locul record-ului in updateTable e diferit de locul in operationTable din cauza faptului ca in operationTable sunt grupate liniile
            'la o iesire cu unica deosebire - loturile
            'deci mereu o linie cu lotul 1( raman in store), doar la linia cu loturile e modificat 
            'nu trebuia modificata comanda in updateTable doar in operationTable
            Dim updateTableView As New DataView(UpdateTable)
            ' The filter has to compare LotPrice with the price computed the same way, using
            ' RecalculatePrice on PriceIn, CurrencyRate and Discount. The InvariantCulture text
            ' keeps a '.' decimal point, which the DataView filter syntax needs.
            Dim lotPrice As Double = RecalculatePrice(CDbl(oprRow.Item("PriceIn")), CDbl(oprRow.Item("CurrencyRate")), CDbl(oprRow.Item("Discount")))
            Dim lotPriceText As String = lotPrice.ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' The row is matched on RowIndex, GoodID, price, LotName and the old placeholder
            ' LotID. Quotes in LotName are doubled to escape them inside the filter literal.
            updateTableView.RowFilter = "RowIndex = " & rowIndex & " AND GoodID = " & CStr(oprRow.Item("GoodID")) & " AND ((LotPrice - " & lotPriceText & ") <= 0.000001 OR (" & lotPriceText & " - LotPrice) <= 0.000001)" & " AND LotName = '" & CStr(oprRow.Item("LotName")).Replace("'", "''") & "' AND LotID = " & CInt(oprRow.Item("LotID"))

            If updateTableView.Count > 0 Then
                ' Only the first matching UpdateTable row gets the new ID.
                updateTableView.Item(0).Item("LotID") = columnValue
            End If
            updateTableView.Dispose()
        End If
        OperationTable.Rows(rowIndex).Item("LotID") = columnValue

    End Sub
#End Region

#Region "GetDefaultLot"
    ''' <summary>
    ''' Return default lot name
    ''' </summary>
    ''' <remarks>must be overridden</remarks>
    Public Overridable Function GetDefaultLot() As String
        ' The default lot name is a single space.
        Return " "
    End Function
#End Region

#Region "DeleteEmptyLots"
    ''' <summary>
    ''' Removes every store record whose quantity has dropped to zero, not only the records of the
    ''' current document.
    ''' </summary>
    Protected Sub DeleteEmptyLots()
        Dim sql As String
        Dim parameter As Object()

        'stergem toate loturile goale
        sql = "DELETE FROM store WHERE Qtty = ?"
        parameter = New Object() {0}
        dbOperations.ExecuteNonQuery(sql, parameter)
    End Sub
#End Region

#Region "GetOperationLots -> Integer"
    ''' <summary>
    ''' Returneaza ID-ul lotului
    ''' </summary>
    Protected Function GetOperationLots(ByVal parentRow As DataRow) As Integer
        Dim row As DataRow
        Dim serialNumber As String
        Dim endDate As String
        Dim productionDate As String
        Dim location As String
        Dim sql As String
        Dim parameter As Object()
        Dim pr() As Object
        Dim scalar As Object

        ' The lot fields come from the first GoodLots child row, so at least one child row must
        ' exist.
        row = parentRow.GetChildRows("GoodLots")(0)

        If IsDBNull(row.Item("SerialNo")) Then
            serialNumber = " "
        Else
            serialNumber = row.Item("SerialNo")
        End If

        If IsDBNull(row.Item("EndDate")) OrElse CDate(row.Item("EndDate")) = CDate(Nothing) Then
            endDate = Nothing
        Else
            endDate = CDate(row.Item("EndDate")).ToShortDateString()
        End If

        If IsDBNull(row.Item("ProductionDate")) OrElse CDate(row.Item("ProductionDate")) = CDate(Nothing) Then
            productionDate = Nothing
        Else
            productionDate = CDate(row.Item("ProductionDate")).ToShortDateString()
        End If

        If IsDBNull(row.Item("Location")) Then
            location = " "
        Else
            location = row.Item("Location")
        End If

        ' A comparison of a String with Nothing treats Nothing as an empty string, so each date
        ' test is true only when that date was set. If every lot field is blank, the lots table is
        ' not queried.
        If serialNumber.Trim <> String.Empty OrElse
            endDate <> Nothing OrElse
            productionDate <> Nothing OrElse
            location.Trim <> String.Empty Then

            ' The WHERE variants and parameter arrays are built the same way as in InsertNewLots.
            ' Here pr is prepared but only the lookup runs.
            sql = "SELECT ID FROM lots"
            Dim cmd As String

            If IsDate(endDate) AndAlso IsDate(productionDate) Then
                cmd = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate = ? AND Location = ?"
                parameter = New Object() {serialNumber, CDate(endDate), CDate(productionDate), location}
                pr = New Object() {serialNumber, CDate(endDate), CDate(productionDate), location}
            ElseIf IsDate(endDate) Then
                cmd = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate IS NULL AND Location = ?"
                parameter = New Object() {serialNumber, CDate(endDate), location}
                pr = New Object() {serialNumber, CDate(endDate), Nothing, location}
            ElseIf IsDate(productionDate) Then
                cmd = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate = ? AND Location = ?"
                parameter = New Object() {serialNumber, CDate(productionDate), location}
                pr = New Object() {serialNumber, Nothing, CDate(productionDate), location}
            Else
                cmd = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate IS NULL AND Location = ?"
                parameter = New Object() {serialNumber, location}
                pr = New Object() {serialNumber, Nothing, Nothing, location}
            End If

            sql &= cmd
            scalar = dbOperations.ExecuteScalar(sql, parameter)

            If Not (scalar Is Nothing) Then
                'lotul e deja inserat
                Return CType(scalar, Integer)
            Else
                'Return 1 crea loturi diferite pt fiecare produs. nu trebuia sa returneze 1 la intrare ar fi trebuit sa completeze loturile in ordine sau un lot sa creeze separat... si pentru iesire la fel se caut cantittile in ordine, indiferent daca e produs unic sau nu
                Return CInt(parentRow("RowNumber")) * -1
            End If
        Else
            ' When the lot fields are blank, a LotID below 1 (including a placeholder) falls back
            ' to the default lot 1, and any other LotID is kept.
            If CInt(parentRow.Item("LotID")) < 1 Then
                Return 1
            Else
                Return CInt(parentRow.Item("LotID"))
            End If
        End If

    End Function
#End Region

#Region "PriceRules"

    ''' <summary>
    ''' Returns False without running the interpreter when no row has a positive GoodID and nonzero
    ''' quantity, and m_priceRulesParam then keeps that empty parameter.
    ''' </summary>
    Public Function LoadPriceRules() As Boolean

        m_priceRulesParam = LoadPriceRulesParameter()
        If m_priceRulesParam.Goods.Count = 0 Then Return False

        Dim interpretator As PRInterpretator = New PRInterpretator(m_priceRulesParam, GetActivePriceRules())
        interpretator.GetResult()

        For Each result As PRInterpretator.TResultStructure In interpretator.Results
            If result.RuleResult <> PRInterpretator.Result.NotAffected Then
                ' Grows the array by one: a Length of n becomes upper bound n and so n+1 slots.
                ' This requires appliedPriceRules to already be an array, even an empty one.
                ReDim Preserve appliedPriceRules(appliedPriceRules.Length)
                appliedPriceRules(appliedPriceRules.Length - 1) = result.RuleName
            End If
        Next

        ' The interpreter's parameter holds the rule-adjusted quantities, prices and row states.
        ' ApplyPriceRules and GetNewOperationDataFromPriceRule read it from this field.
        m_priceRulesParam = interpretator.Parameter
        ' The preview is shown only when the interpreter asks for it and the PriceRulesPreview
        ' setting is on.
        m_showPriceRulesPreview = interpretator.ShowPreview() And m_config.PriceRulesPreview
        m_priceRulesResults = interpretator.Results
        Return True

    End Function 'LoadPriceRules

    ''' <summary>
    ''' Writes the rule results back to the document. Existing rows marked Changed are rewritten,
    ''' and AddedItem entries with no row are added as promotion rows. Entries in any other state,
    ''' such as CreateOperation, are left for GetNewOperationDataFromPriceRule.
    ''' </summary>
    Public Sub ApplyPriceRules()
        Dim newRowsData As OperationData = New OperationData
        Dim rowIndex As Integer

        For Each rowX As TRowData In m_priceRulesParam.Goods

            If rowX.GoodID > 0 Then

                ' RowNumber is used directly as an index into OperationTable.Rows.
                rowIndex = rowX.RowNumber

                If rowX.RowNumber > -1 Then 'modificam valorile pentru randurile existente
                    'qtty diferita?
                    If rowX.State = RowState.Changed Then
                        newRowsData = GetOperationRow(OperationTable.Rows(rowIndex))
                        ' This reverses the base-unit conversion done in LoadPriceRulesParameter.
                        ' With Ratio 12, a rule quantity of 24 becomes 2 and a rule price of 2
                        ' becomes 24.
                        newRowsData.Quantity = rowX.Qtty / newRowsData.Ratio
                        newRowsData.PriceOut = rowX.Price * newRowsData.Ratio
                        newRowsData.PriceIn = rowX.PriceIn
                        newRowsData.Discount = rowX.Discount
                        ModifyOperationRow(newRowsData, OperationTable.Rows(rowIndex))
                    End If

                Else 'adaugare promotii
                    If rowX.State = RowState.AddedItem Then AddPromotions(rowX)
                End If
            End If

        Next 'For

    End Sub

    ''' <summary>
    ''' Expects OperationTable to hold at least one row, because the last row is inspected before
    ''' the promotion is added.
    ''' </summary>
    Private Sub AddPromotions(ByVal rowX As TRowData)
        Dim newRowsData As OperationData = New OperationData

        newRowsData = LoadNewRowsData(rowX) 'incarcam datele
        'dupa facem add ROW


        If (CType(OperationTable.Rows(OperationTable.Rows.Count - 1)("GoodID"), Integer) = 0 AndAlso _
            CType(OperationTable.Rows(OperationTable.Rows.Count - 1)("Name"), String) = String.Empty) Then
            ' A trailing blank row (GoodID 0 and empty Name) is removed and the auto-increment
            ' column is reset, so the promotion takes that place instead of following an empty
            ' line.
            DeleteOperationRow(OperationTable.Rows.Count - 1)
            ResetAutoIncrementColumn()
        End If

        AddOperationRowPromotion(newRowsData) 'adaugam randul

    End Sub

    Public Overridable Sub AddOperationRowPromotion(ByVal opData As OperationData)
        Try
            ' A promotion with a positive quantity and no lot is split over the stock lots through
            ' FillGoodLots and SplitByLots when lots are active and SplitLots is set. FillGoodLots
            ' gets OperationTable's first row, so the table must not be empty, which is why
            ' Rows.Count is checked.
            If IsLotsActive And operOptions.SplitLots Then
                If opData.Quantity > 0 AndAlso opData.Lot.Trim = String.Empty AndAlso OperationTable.Rows.Count > 0 Then
                    Dim splitRow As Boolean = True
                    FillGoodLots(opData.GoodID, String.Empty, 1, opData.Quantity, String.Empty, OperationTable.Rows(0), splitRow)
                    SplitByLots(opData)
                Else
                    AddOperationRow(opData)
                End If
            Else
                AddOperationRow(opData)
            End If

            CalculateTotal()
        Finally
            ' The Finally block clears skipCalculateTotal even if adding the row or recalculating
            ' throws, so later edits recalculate totals again.
            skipCalculateTotal = False
        End Try
    End Sub

    ''' <summary>
    ''' Metoda pentru regulile de vanzare care sunt active pe intrari
    ''' Intoarce un DataTable cu un row pentru fiecare goodID la care se aplica PriceRule-u.
    ''' Rowul contine campurile PartnerID, ObjectID, OperatorID, GoodID, Quantity, PriceOut, UserRealTime
    ''' </summary>
    Public Function GetNewOperationDataFromPriceRule(Optional ByVal operType As TOperType = Nothing) As ReportsResultStructure
        Dim result As New ReportsResultStructure
        result.CommandID = ReportResultsCommands.None
        result.ResultTable = New ImportOperationTable
        result.DocumentNumber = 0
        result.ReportID = String.Empty
        Dim newRow As ImportOperationRow

        For Each rowZ As TRowData In m_priceRulesParam.Goods
            ' Only entries the rules marked CreateOperation become import rows, one row per such
            ' good, stamped with the current partner, operator and rule object location.
            If rowZ.GoodID > 0 AndAlso rowZ.State = RowState.CreateOperation Then
                newRow = result.ResultTable.NewImportOperationRow()
                newRow.PartnerID = PartnerID
                newRow.LocationID = GetObjectIDForPriceRules()
                newRow.OperatorID = OperatorID
                newRow.ItemID = rowZ.GoodID
                newRow.Quantity = rowZ.Qtty
                ' A negative rule price (the word priceout) leaves the price unset: the import takes the good's PriceOut2.
                If rowZ.Price >= 0 Then newRow.PriceOut = rowZ.Price
                newRow.UserRealTime = Now

                ' When several entries qualify, the OperType of the last one processed is kept.
                result.OperType = rowZ.OperType
                result.ResultTable.Rows.Add(newRow)
            End If
        Next

        result.PartnerID = PartnerID
        ' An enum compared with Nothing is compared with its zero value, so an argument whose
        ' value is zero cannot override the OperType taken from the rules.
        If operType <> Nothing Then result.OperType = operType

        Return result
    End Function

    ''' <summary>
    ''' Metoda care incarca datele pentru un good din priceRulesParam, care nu exista in operaiton table
    ''' Intoarce o structura (OperationData)
    ''' </summary>
    Private Function LoadNewRowsData(ByVal priceRulesItem As TRowData) As OperationData
        Dim strSQL As String
        Dim Parameters() As Object
        Dim dr As IDataReader
        Dim result As New OperationData

        strSQL = "SELECT goods.Name AS GoodName, goods.Measure1 AS Measure, goods.Code, " & _
            "goods.BarCode1, goods.Catalog1, goods.PriceIn, goods.PriceOut2, " & _
            "vatgroups.VATValue AS VATValue, goods.Type " & _
            "FROM goods, vatgroups WHERE goods.TaxGroup = vatgroups.ID AND goods.ID = ?"

        Parameters = New Object() {priceRulesItem.GoodID}
        dr = dbReplication.ExecuteReader(strSQL, Parameters)
        Try
        While dr.Read
            ' If the good is not found, the loop body never runs, and only the currency and note
            ' fields get filled.
            result.GoodID = priceRulesItem.GoodID
            result.Quantity = priceRulesItem.Qtty
            If priceRulesItem.Price < 0 Then
                result.PriceOut = dr("PriceOut2")
            Else
                result.PriceOut = priceRulesItem.Price
            End If
            result.Discount = priceRulesItem.Discount

            result.Name = dr("GoodName")
            result.Measure = dr("Measure")
            ' VATValue is stored as a percent and turned into a fraction here, so 20 becomes 0.2.
            ' VATPercent receives the same fraction.
            result.VATValue = CDbl(dr("VATValue")) / 100.0
            result.VATPercent = result.VATValue
            result.Code = dr("Code")
            result.Barcode1 = dr("Barcode1")
            result.Catalog1 = dr("Catalog1")
            result.PriceIn = dr("PriceIn")
            result.GoodType = dr("Type")
        End While
        Finally
            dr.Close()
            dr.Dispose()
        End Try

        strSQL = "SELECT ID, Currency, ExchangeRate FROM currencies WHERE ID = 1"
        dr = dbReplication.ExecuteReader(strSQL, Parameters)
        While dr.Read()
            result.CurrencyID = dr("ID")
            result.Currency = dr("Currency")
            result.CurrencyRate = dr("ExchangeRate")
        End While
        dr.Close()
        dr.Dispose()

        ' The permanent note of the document is copied onto the new row.
        result.Note = GetPermanentNote()

        Return result
    End Function

    ''' <summary>
    ''' Metoda pentru a crea un parameter pentru interpretarea regulilor de vanzare
    ''' Intoarce un obiect de tip PriceRuleParameter
    ''' </summary>
    Private Function LoadPriceRulesParameter() As PriceRuleParameter
        Dim result As PriceRuleParameter = New PriceRuleParameter
        Dim rowZ As TRowData = New TRowData
        Dim goods As ArrayList = New ArrayList
        Dim serialNO As Integer

        With result
            ' Keeps the document's date but takes the current time of day.
            .DateTime = New Date(m_docDate.Year, m_docDate.Month, m_docDate.Day, Now.Hour, Now.Minute, Now.Second)
            .DocumentSum = m_SumToPay
            .ObjectGroupCode = GetGroupCode(m_objectID, "objects")
            .ObjectID = GetObjectIDForPriceRules()
            .PartnerGroupCode = GetGroupCode(m_partnerID, "partners")
            .PartnerID = m_partnerID
            .PaymentSum = GetPartnerDebt(m_partnerID)
            ' Total turnover is counted from 1 Jan 1990 up to now. The month sum starts on the
            ' first day of the current month.
            .TurnoverSum = GetTurnoverSum(m_partnerID, New Date(1990, 1, 1), Now)
            .MonthTurnoverSum = GetTurnoverSum(m_partnerID, New Date(Now.Year, Now.Month, 1), Now)
            Dim lastMonth As Date = Now.AddMonths(-1)
            ' The previous calendar month, for example in March from 1 Feb to 28 Feb, or 29 Feb in
            ' a leap year.
            .LastMonthTurnoverSum = GetTurnoverSum(m_partnerID, New Date(lastMonth.Year, lastMonth.Month, 1), New Date(lastMonth.Year, lastMonth.Month, Date.DaysInMonth(lastMonth.Year, lastMonth.Month)))
            .UserGroupCode = GetGroupCode(m_operatorID, "users")
            .UserID = m_operatorID

            .UnpaidDocumentsSum = GetUnpaidDocumentsSum(m_partnerID, .DateTime.Date)
            .OperType = m_operType

            .DuplicatedRows = hasDuplicateRows
            .InsufficientQtty = HasNotEnoughQtty()
            .LossPrice = HasLossPrice()
            .AdvancePaymentBalance = AdvancePaymentBalance(m_partnerID, 0)
            .AdvancePaymentBalanceInObject = AdvancePaymentBalance(m_partnerID, m_objectID)
            .PartnersBirthDay = GetPartnerBirthday(m_partnerID)
        End With

        For Each dr As DataRow In OperationTable.Rows
            If CType(dr("GoodID"), Integer) > 0 Then
                With rowZ
                    .CurrencyRate = CType(dr("CurrencyRate"), Double)
                    .Currency = dr("Currency").ToString()
                    .Discount = CDbl(dr("Discount"))
                    .GoodID = CType(dr("GoodID"), Integer)
                    .GroupCode = GetGroupCode(.GoodID, "goods")
                    ' Prices and quantities are given to the rules in base units. Two boxes with
                    ' Ratio 12 and PriceOut 24 become Qtty 24 and Price 2.
                    .Price = CDbl(dr("PriceOut")) / CDbl(dr("Ratio"))
                    .PriceSum = CType(dr("RowSum"), Double)
                    .Qtty = CDbl(dr("Quantity")) * CDbl(dr("Ratio"))
                    .QttySum = 0
                    .PriceIn = CDbl(dr("PriceIn"))
                    Dim lastSalePrice As Double = GetLastGoodsSalePrice(rowZ.GoodID, result.PartnerID)
                    If lastSalePrice > 0 Then
                        rowZ.LastSalePrice = lastSalePrice
                    Else
                        ' When there is no positive earlier sale price for this partner, the
                        ' current unit price is used as the last sale price.
                        rowZ.LastSalePrice = rowZ.Price
                    End If
                    .PriceGroups = GetGoodsPriceGroups(rowZ.GoodID)

                    Dim dt As DataTable
                    Dim strSql As String = "SELECT Catalog2, Catalog3, Barcode2, Barcode3, Description FROM goods WHERE ID = ?"
                    Dim Parameters() As Object = New Object() {.GoodID}
                    ' Catalog 2-3, barcode 2-3 and the description are read from goods, while
                    ' Catalog1 and Barcode1 come from the operation row.
                    dt = dbReplication.ExecuteDataset(strSql, Parameters).Tables(0)
                    .Catalog1 = dr("Catalog1").ToString()
                    .Barcode1 = dr("Barcode1").ToString()

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        .Catalog2 = dt.Rows(0)("Catalog2").ToString()
                        .Catalog3 = dt.Rows(0)("Catalog3").ToString()
                        .Barcode2 = dt.Rows(0)("Barcode2").ToString()
                        .Barcode3 = dt.Rows(0)("Barcode3").ToString()
                        .Description = dt.Rows(0)("Description").ToString()
                    End If

                    If IsLotsActive Then
                        Dim dc As DataRow = dr.GetChildRows("GoodLots")(0)
                        If TypeOf dc.Item("SerialNo") Is DBNull Then
                            ' A DBNull serial number or location is replaced in the lot child row
                            ' itself, so the document data changes as a side effect.
                            dc.Item("SerialNo") = String.Empty
                            .LotSerialNumber = String.Empty
                        Else
                            .LotSerialNumber = CType(dc.Item("SerialNo"), String)
                        End If
                        If IsDate(dc.Item("EndDate")) Then
                            .LotEndDate = CDate(dc.Item("EndDate"))
                        Else
                            .LotEndDate = Nothing
                        End If
                        If IsDate(dc.Item("ProductionDate")) Then
                            .LotProductionDate = CDate(dc.Item("ProductionDate"))
                        Else
                            .LotProductionDate = Nothing
                        End If
                        If TypeOf dc.Item("Location") Is DBNull Then
                            dc.Item("Location") = String.Empty
                            .LotLocation = String.Empty
                        Else
                            .LotLocation = CType(dc.Item("Location"), String)
                        End If
                    End If

                    ' serialNO advances for every row with a positive GoodID, even when a
                    ' zero-quantity row is left out of goods. The numbering therefore follows the
                    ' order of the good rows.
                    .RowNumber = serialNO
                    serialNO += 1
                    If .Qtty <> 0 Then goods.Add(rowZ)
                End With
            End If
        Next 'For

        result.Goods = goods

        Return result

    End Function

    ''' <summary>
    ''' Metoda ce incarca preturile de vanzare (PriceOut1 - PriceOut10) ale unui produs
    ''' Intoarce datele intr-un sir simplu
    ''' </summary>
    Private Function GetGoodsPriceGroups(ByVal goodID As Integer) As Double()
        ' Slot 0 holds PriceOut1 and slot 9 holds PriceOut10. If the good has no row, all ten stay
        ' 0.
        Dim result(9) As Double
        Dim strSQL As String
        Dim Parameters() As Object
        Dim dr As IDataReader

        Parameters = New Object() {goodID}
        strSQL = "SELECT PriceOut1, PriceOut2, PriceOut3, PriceOut4, PriceOut5, " & _
            "PriceOut6, PriceOut7, PriceOut8, PriceOut9, PriceOut10 FROM goods WHERE ID = ?"
        dr = dbReplication.ExecuteReader(strSQL, Parameters)
        While dr.Read
            result(0) = dr("PriceOut1")
            result(1) = dr("PriceOut2")
            result(2) = dr("PriceOut3")
            result(3) = dr("PriceOut4")
            result(4) = dr("PriceOut5")
            result(5) = dr("PriceOut6")
            result(6) = dr("PriceOut7")
            result(7) = dr("PriceOut8")
            result(8) = dr("PriceOut9")
            result(9) = dr("PriceOut10")
        End While
        dr.Close()
        dr.Dispose()

        Return result
    End Function

    ''' <summary>
    ''' Reports True as soon as a live row naming a good with a positive GoodID has its PaintQtty
    ''' flag set. Deleted rows are skipped because their current values cannot be read. A row whose
    ''' values fail to convert is ignored by the empty Catch.
    ''' </summary>
    Private Function HasNotEnoughQtty() As Boolean
        For Each dr As DataRow In OperationTable.Rows
            Try
                If dr.RowState <> DataRowState.Deleted _
                        AndAlso Not dr("Name").ToString().Trim() = String.Empty _
                        AndAlso CInt(dr("GoodID")) > 0 _
                        AndAlso CBool(dr("PaintQtty")) Then
                    Return True
                End If
            Catch exc As Exception
            End Try
        Next

        Return False
    End Function

#End Region

End Class
End Namespace
