Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup

Namespace Operations
''' <summary>
''' Applies bulk price changes to goods and, when the target is PriceIn, to store rows. It also
''' computes the same changes in memory for single prices.
''' </summary>
Public Class Revaluation
    Private dbConnection As Database
    Private config As Configuration

#Region "Constructor"
    Public Sub New(dbApp As Database, cfg As Configuration)
        dbConnection = dbApp
        config = cfg
    End Sub
#End Region

#Region "Public Members"
    ''' <summary>
    ''' Actual revaluation of the price in the database.
    ''' </summary>
    ''' <param name="targetPrice">Field name for target price.</param>
    ''' <param name="sourcePrice">Field name for source price; can be sourceprice or goods.PriceIn.</param>
    ''' <param name="revaluation">Type of revaluation.</param>
    ''' <param name="revaluationValue">Value used for revaluation.</param>
    ''' <param name="selectedGroupInfo">Full selected group information.</param>
    ''' <param name="includingSubGroups">Indicator to include sub groups in revaluation.</param>
    ''' <param name="goodID">Specific good ID</param>
    ''' <remarks>Only one type of revaluation is allowed at a time per request.</remarks>
    Public Sub RevaluatePricesInDatabase(targetPrice As String, sourcePrice As String, revaluation As TRevaluation, _
                                         revaluationValue As Double, selectedGroupInfo As TGroupResult, includingSubGroups As Boolean, _
                                         goodID As Integer)
        Dim sqlCommand As String
        Dim whereGroupID As String = String.Empty
        Dim whereGoodID As String = String.Empty

        Dim tmpID As Integer
        Dim hasGroupCondition As Boolean

        Try
            ' Group IDs are compared by absolute value here and in SQL (ABS(GroupID)), so a
            ' negative ID selects the same group. Zero means the root and adds no group filter.
            tmpID = Math.Abs(selectedGroupInfo.ID)

            'If group is selected and is different from root
            If tmpID > 0 Then
                hasGroupCondition = True
                If includingSubGroups Then
                    ' The LIKE prefix match selects every group whose code starts with the
                    ' selected code, which is how subgroups are included. Single quotes in the
                    ' code are doubled so the code stays inside the SQL literal.
                    whereGroupID = "WHERE ABS(GroupID) IN " + _
                        "(SELECT ID FROM goodsgroups WHERE Code LIKE '" + Replace(selectedGroupInfo.Code, "'", "''") + "%')"
                Else
                    whereGroupID = "WHERE ABS(GroupID) = " + tmpID.ToString
                End If
            End If
            'If special good ID specified
            If goodID > 0 Then
                ' The good filter opens the WHERE clause only when no group filter did. Otherwise
                ' it is appended with AND.
                If Not hasGroupCondition Then
                    whereGoodID = "WHERE ID = " + goodID.ToString
                Else
                    whereGoodID = "AND ID = " + goodID.ToString
                End If
            End If

            'First goods data is updated
            sqlCommand = String.Format("UPDATE goods SET {0} {1} {2}", _
                                       GetPriceRevaluationExpression(targetPrice, sourcePrice, revaluation, revaluationValue), _
                                       whereGroupID, whereGoodID)
            ' Goods are updated before logging so LogAdvancedData reads the new prices through the
            ' same where clauses.
            dbConnection.ExecuteNonQuery(sqlCommand)

            'The new goods data log is saved to Log table
            If config.MustLogAdvancedData Then
                ' The combined string starts with WHERE or is blank, and a blank string logs every
                ' good.
                LogAdvancedData(whereGroupID + " " + whereGoodID, TNomenclatureActionSource.PriceRevaluationEdit)
            End If

            'Then stores data is updated
            If targetPrice = "PriceIn" Then
                whereGroupID = String.Empty
                whereGoodID = String.Empty

                Dim source As String
                ' When the source is PriceIn, each store row is revalued from its own Price rather
                ' than from goods.PriceIn. Any other source column is read from goods.
                If sourcePrice = "PriceIn" Then
                    source = "store.Price"
                Else
                    source = "goods." + sourcePrice
                End If

                ' Filters are rebuilt with AND and a goods. prefix because the join condition
                ' already opens WHERE and both tables are in scope.
                If tmpID > 0 Then
                    If includingSubGroups Then
                        whereGroupID = "AND ABS(goods.GroupID) IN " + _
                            "(SELECT ID FROM goodsgroups WHERE Code LIKE '" + Replace(selectedGroupInfo.Code, "'", "''") + "%')"
                    Else
                        whereGroupID = "AND ABS(goods.GroupID) = " + tmpID.ToString
                    End If
                End If

                If goodID > 0 Then
                    whereGoodID = "AND store.GoodID = " + goodID.ToString
                End If

                Dim expression As String = GetPriceRevaluationExpression(targetPrice, source, revaluation, revaluationValue)
                ' Both forms set the store's Price, so every PriceIn in the expression is renamed
                ' to Price. SQL Server gets UPDATE ... FROM join syntax, other engines the
                ' multi-table UPDATE form built below.
                sqlCommand = String.Format("UPDATE store SET {0} " & _
                                           "FROM store, goods " & _
                                           "WHERE store.GoodID = goods.ID {1} {2}", _
                                           Replace(expression, "PriceIn", "Price"), whereGroupID, whereGoodID)
                If dbConnection.DatabaseType <> Database.DatabaseTypes.SQLServer Then
                    sqlCommand = String.Format("UPDATE store, goods SET {0} " & _
                                               "WHERE store.GoodID = goods.ID {1} {2}", _
                                               Replace(expression, "PriceIn", "Price"), whereGroupID, whereGoodID)
                End If

                dbConnection.ExecuteNonQuery(sqlCommand)
            End If
        Catch ex As Exception
            ' Errors are reported and not rethrown, so the caller gets no signal that the goods or
            ' store update failed.
            ErrorReport.ShowError(ex, "Revaluation.RevaluatePricesInDatabase", "")
        End Try
    End Sub

    ''' <summary>
    ''' Actual ending pricing in the database.
    ''' </summary>
    ''' <param name="targetPrice">Field name for target price.</param>
    ''' <param name="selectedGroupInfo">Full selected group information.</param>
    ''' <param name="includingSubGroups">Indicator to include sub groups in revaluation.</param>
    ''' <param name="goodID">Specific good ID</param>
    ''' <remarks>Only one type of revaluation is allowed at a time per request.</remarks>
    Public Sub EndPricingOfGoodsInDatabase(targetPrice As String, selectedGroupInfo As TGroupResult, _
                                           includingSubGroups As Boolean, goodID As Integer)
        Dim sqlCommand As String
        Dim WhereGroupID As String = String.Empty
        Dim WhereGoodID As String = String.Empty
        Dim tmpID As Integer

        tmpID = Math.Abs(selectedGroupInfo.ID)
        Try
            'If group is selected and is different from root
            If tmpID > 0 Then
                If includingSubGroups Then
                    WhereGroupID = " AND ABS(goods.GroupID) IN " + _
                        "(SELECT ID FROM goodsgroups WHERE Code LIKE '" + Replace(selectedGroupInfo.Code, "'", "''") + "%')"
                Else
                    ' Conditions start with AND because the join condition already opens WHERE.
                    WhereGroupID = " AND ABS(goods.GroupID) = " + tmpID.ToString
                End If
            End If
            'If special good ID specified
            If goodID > 0 Then
                WhereGoodID = " AND goods.ID = " + goodID.ToString
            End If

            Dim selectDS As DataSet
            ' The join with goodsgroups drops goods whose ABS(GroupID) has no group row, so those
            ' are never end-priced. targetPrice is spliced in as a column name and read back as
            ' Price.
            sqlCommand = String.Format("SELECT goods.ID, " + targetPrice + " AS Price " + _
                "FROM goods, goodsgroups " + _
                "WHERE ABS(goods.GroupID) = goodsgroups.ID{0}{1}", _
                WhereGroupID, WhereGoodID)
            selectDS = dbConnection.ExecuteDataset(sqlCommand, "goods")

            ' Endings follow the country rules in GetEndingPrice, so each good gets its own
            ' literal value in one statement per row.
            For Each dr As DataRow In selectDS.Tables(0).Rows
                'First goods data is updated
                sqlCommand = String.Format("UPDATE goods SET {0} = {1} WHERE ID = ?", targetPrice, _
                                           GetEndingPrice(CDbl(dr.Item("Price"))))
                dbConnection.ExecuteNonQuery(sqlCommand, CInt(dr.Item("ID")))

                'Then stores data is updated
                If targetPrice = "PriceIn" Then
                    ' Store rows get the ending of goods.PriceIn as read before the update,
                    ' replacing whatever Price each store row held.
                    sqlCommand = String.Format("UPDATE store SET Price = {0} WHERE GoodID = ?", _
                                               GetEndingPrice(CDbl(dr.Item("Price"))))
                    dbConnection.ExecuteNonQuery(sqlCommand, CInt(dr.Item("ID")))
                End If
            Next dr

            'The new goods data log is saved to Log table
            If config.MustLogAdvancedData Then
                ' Passing selectDS logs exactly the goods that were end-priced instead of
                ' re-querying.
                LogAdvancedData(String.Empty, TNomenclatureActionSource.PriceRevaluationEndPricing, selectDS)
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Revaluation.EndPricingOfGoodsInDatabase", "")
        End Try
    End Sub

    ''' <summary>
    ''' Gets a revaluated price.
    ''' </summary>
    ''' <param name="sourcePrice">Source price that will be revaluated.</param>
    ''' <param name="revaluation">Type of revaluation.</param>
    ''' <param name="revaluationValue">Value used for revaluation.</param>
    ''' <returns>Revaluated price as new double value.</returns>
    Public Function GetRevaluatedPrice(ByVal sourcePrice As Double, revaluation As TRevaluation, _
                                       revaluationValue As Double) As Double
        ' In-memory counterpart of GetPriceRevaluationExpression, so keep the two in step when
        ' adding or changing a type. Example: MarkupPercent 10 on 20.00 gives 22.00.
        Select Case revaluation
            Case TRevaluation.MarkupValue
                Return MIRound(sourcePrice + revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.DiscountValue
                Return MIRound(sourcePrice - revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.Coefficient
                Return MIRound(sourcePrice * revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.InvCoefficient
                ' This is Double division, so a zero revaluationValue gives Infinity or NaN rather
                ' than an exception.
                Return MIRound(sourcePrice / revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.MarkupPercent
                Return MIRound(sourcePrice * (1 + revaluationValue / 100), config.DecimalPlacesPrice)
            Case TRevaluation.DiscountPercent
                Return MIRound(sourcePrice * (1 - revaluationValue / 100), config.DecimalPlacesPrice)
            Case TRevaluation.EndingPrice
                Return GetEndingPrice(sourcePrice)
            Case TRevaluation.Rounding
                ' CDec throws OverflowException for NaN, Infinity or values beyond the Decimal
                ' range.
                Return GetMathematicalRoundingTo(CDec(sourcePrice), CDec(revaluationValue))
            Case TRevaluation.RoundingDown
                Return GetRoundingDownTo(CDec(sourcePrice), CDec(revaluationValue))
            Case TRevaluation.RoundingUp
                Return GetRoundingUpTo(CDec(sourcePrice), CDec(revaluationValue))
            Case TRevaluation.InOtherCurrency
                ' The value replaces the price outright, and sourcePrice is ignored.
                Return revaluationValue
            Case Else
                ' Any unlisted type falls back to the ending price.
                Return GetEndingPrice(sourcePrice)
        End Select
    End Function

    ''' <summary>
    ''' Gets ending price from predefined lists.
    ''' </summary>
    ''' <param name="targetPrice">Target price that will be changed to ending price.</param>
    ''' <returns>Revaluated price as new double value.</returns>
    Public Function GetEndingPrice(ByVal targetPrice As Double) As Double
        ' Rounding to cents first makes absPrice the last cent digit (12.34 gives 4) and keeps the
        ' range tests below exact.
        targetPrice = Math.Round(targetPrice, 2, MidpointRounding.AwayFromZero)
        Dim absPrice As Integer = CInt(targetPrice * 100 Mod 10)

        'Fractional part of target price
        Dim fractPart As Double = targetPrice - Math.Truncate(targetPrice)
        ' Re-rounded because 12.34 - 12 leaves a binary residue like 0.3399... Without it,
        ' fractions could fall into the gaps between Case ranges such as 0.1 and 0.11.
        fractPart = Math.Round(fractPart, 2, MidpointRounding.AwayFromZero)

        'Predefined Countries
        Select Case config.Country

            Case TCountry.Russia, TCountry.Ukraine
                ' Negative prices match no Case and come back cent-rounded but otherwise
                ' unchanged.
                Select Case targetPrice
                    '0 - 49.99
                    Case 0 To 49.99
                        ' Below 50 the price goes to the nearest 0.50, with a quarter rounding up.
                        ' 12.30 gives 12.50, 12.20 gives 12.00 and 12.80 gives 13.00.
                        Dim temp As Double = Math.Round(fractPart Mod 0.5, 2, MidpointRounding.AwayFromZero)
                        If temp >= 0.25 Then
                            targetPrice += 0.5 - temp
                        Else
                            targetPrice -= temp
                        End If
                    '50 - 499.99
                    Case 50 To 499.99
                        targetPrice = MIRound(targetPrice, 0)
                    '500 and above
                    Case Is >= 500
                        ' From 500 the price goes to the nearest ten: 1234 gives 1239 \ 10 * 10 =
                        ' 1230, and 1236 gives 1240.
                        targetPrice = CInt(targetPrice + 5) \ 10 * 10
                End Select

            Case Else
                ' Prices below 0.26, from 1000 up, or negative reach Case Else and keep only the
                ' cent rounding.
                Select Case targetPrice
                    '-----------------------0.26 - 2.5 ---------------------
                    Case 0.26 To 2.5
                        ' The last cent digit moves up to 5 or 9: 1.23 gives 1.25 and 1.27 gives
                        ' 1.29.
                        If absPrice < 6 Then
                            targetPrice += CDbl(5 - absPrice) / 100
                        Else
                            targetPrice += CDbl(9 - absPrice) / 100
                        End If
                    '---------------------2.51 - 9.99 ---------------------
                    Case 2.51 To 9.99
                        ' The last cent digit moves up to 9: 3.42 gives 3.49.
                        targetPrice += CDbl(9 - absPrice) / 100
                    '---------------------10 - 19.99 ----------------------
                    Case 10 To 19.99
                        Select Case fractPart
                            ' Fractions up to .10 drop to the previous unit's .99 (15.05 gives
                            ' 14.99, and 10.05 leaves the band as 9.99). Other fractions rise to
                            ' the next .19/.39/.59/.79/.99, so 15.45 gives 15.59.
                            Case 0 To 0.1 : targetPrice = targetPrice - (fractPart + 1) + 0.99
                            Case 0.11 To 0.19 : targetPrice += 0.19 - fractPart
                            Case 0.2 To 0.39 : targetPrice += 0.39 - fractPart
                            Case 0.4 To 0.59 : targetPrice += 0.59 - fractPart
                            Case 0.6 To 0.79 : targetPrice += 0.79 - fractPart
                            Case 0.8 To 0.99 : targetPrice += 0.99 - fractPart
                        End Select
                    '---------------------20 - 49.99---------------------
                    Case 20 To 49.99
                        Select Case fractPart
                            ' Same scheme with .29/.49/.69/.89/.99 steps, so 20.05 gives 19.99.
                            Case 0 To 0.1 : targetPrice = targetPrice - (fractPart + 1) + 0.99
                            Case 0.11 To 0.29 : targetPrice += 0.29 - fractPart
                            Case 0.3 To 0.49 : targetPrice += 0.49 - fractPart
                            Case 0.5 To 0.69 : targetPrice += 0.69 - fractPart
                            Case 0.7 To 0.89 : targetPrice += 0.89 - fractPart
                            Case 0.9 To 0.99 : targetPrice += 0.99 - fractPart
                        End Select
                    '---------------------50 - 99.99----------------------
                    Case 50 To 99.99
                        Select Case fractPart
                            ' Below .50 the price drops to the previous unit's .90 (62.30 gives
                            ' 61.90). From .50 it moves to .90 of the same unit, up or down, so
                            ' 62.95 gives 62.90.
                            Case 0 To 0.49 : targetPrice = targetPrice - (fractPart + 1) + 0.9
                            Case 0.5 To 0.99 : targetPrice += 0.9 - fractPart
                        End Select
                    '---------------------100 - 999.99---------------------
                    Case 100 To 999.99
                        ' Cents are dropped and the last two digits of the whole part decide: 305
                        ' gives 299, 345 gives 359 and 382 gives 399.
                        targetPrice = Math.Truncate(targetPrice)
                        fractPart = targetPrice Mod 100
                        Select Case fractPart
                            Case 0 To 10 : targetPrice = targetPrice - (fractPart + 10) + 9
                            Case 11 To 19 : targetPrice += 19 - fractPart
                            Case 20 To 39 : targetPrice += 39 - fractPart
                            Case 40 To 59 : targetPrice += 59 - fractPart
                            Case 60 To 79 : targetPrice += 79 - fractPart
                            Case 80 To 99 : targetPrice += 99 - fractPart
                        End Select
                    Case Else
                        'Do nothing!
                End Select
        End Select

        'The new ending price
        Return targetPrice
    End Function

    ''' <summary>
    ''' Gets mathematical rounding of a price to a target rounding
    ''' </summary>
    ''' <param name="price">The price to be rounded</param>
    ''' <param name="rounding">The rounding</param>
    ''' <returns>The price rounded to the next closest rounding</returns>
    Public Function GetMathematicalRoundingTo(price As Decimal, rounding As Decimal) As Double
        'Get the digits after the decimal separator
        Dim digitsAfterPoint As Decimal = CDec(Math.Log10(0.5# / CDbl(rounding)))
        ' rounding must be positive. Zero or a negative value makes the logarithm non-finite, and
        ' CDec then throws.
        Dim roundedPrice As Decimal
        Dim differenceMultiplier As Decimal
        ' digitsAfterPoint is whole when rounding is 5 times a power of ten (0.05 gives 1, 0.5
        ' gives 0, 5 gives -1). The price is then cut to that many decimals, leaving a fraction in
        ' [0, 2 * rounding) for a non-negative price. Example: 12.37 with 0.05 gives 12.3 + 0.05 =
        ' 12.35.
        If digitsAfterPoint = Math.Truncate(digitsAfterPoint) Then
            differenceMultiplier = CDec(Math.Pow(10.0#, CDbl(digitsAfterPoint)))
            Dim truncated As Decimal = Math.Truncate(price * differenceMultiplier) / differenceMultiplier
            Dim fractional As Decimal = price - truncated
            MathematicalFractional(fractional, rounding)
            roundedPrice = fractional + truncated
        Else
            ' Other steps scale by 10^log10(1/rounding), which is 1/rounding, and round halves
            ' away from zero. With 0.1, 12.37 gives 12.4; with 0.25 it gives 12.25.
            differenceMultiplier = CDec(Math.Pow(10.0#, Math.Log10(CDbl(1 / rounding))))
            roundedPrice = Math.Round(price * differenceMultiplier, MidpointRounding.AwayFromZero) _
                / differenceMultiplier
        End If

        ' A zero result is replaced by one step, so no price rounds to 0. The SQL expressions do
        ' the same.
        If roundedPrice = 0 Then
            Return CDbl(rounding)
        Else
            Return CDbl(roundedPrice)
        End If
    End Function

    ''' <summary>
    ''' Gets rounding down of a price to a target rounding
    ''' </summary>
    ''' <param name="price">The price to be rounded</param>
    ''' <param name="rounding">The rounding</param>
    ''' <returns>The price rounded down to the next closest rounding</returns>
    Public Function GetRoundingDownTo(price As Decimal, rounding As Decimal) As Double
        'Get the digits after the decimal separator
        Dim digitsAfterPoint As Decimal = CDec(Math.Log10(0.5# / CDbl(rounding)))
        Dim roundedPrice As Decimal
        Dim differenceMultiplier As Decimal
        ' Same split as GetMathematicalRoundingTo, keeping 0 or one step. With 0.05, 12.37 gives
        ' 12.35 and 12.34 gives 12.30.
        If digitsAfterPoint = Math.Truncate(digitsAfterPoint) Then
            differenceMultiplier = CDec(Math.Pow(10.0, CDbl(digitsAfterPoint)))
            Dim truncated As Decimal = Math.Truncate(price * differenceMultiplier) / differenceMultiplier
            Dim fractional As Decimal = price - truncated
            RoundDownFractional(fractional, rounding)
            roundedPrice = fractional + truncated
        Else
            differenceMultiplier = CDec(Math.Pow(10.0#, Math.Log10(CDbl(1 / rounding))))
            roundedPrice = Math.Floor(price * differenceMultiplier) / differenceMultiplier
        End If

        ' Rounding down never returns 0 either: 0.03 with 0.05 gives 0.05.
        If roundedPrice = 0 Then
            Return CDbl(rounding)
        Else
            Return CDbl(roundedPrice)
        End If
    End Function

    ''' <summary>
    ''' Gets rounding up of a price to a target rounding
    ''' </summary>
    ''' <param name="price">The price to be rounded</param>
    ''' <param name="rounding">The rounding</param>
    ''' <returns>The price rounded up to the next closest rounding</returns>
    Public Function GetRoundingUpTo(price As Decimal, rounding As Decimal) As Double
        'Get the digits after the decimal separator
        Dim digitsAfterPoint As Decimal = CDec(Math.Log10(0.5# / CDbl(rounding)))
        Dim roundedPrice As Decimal
        Dim differenceMultiplier As Decimal
        ' With 0.05, 12.32 gives 12.35, 12.37 gives 12.40, and an exact 12.35 stays.
        If digitsAfterPoint = Math.Truncate(digitsAfterPoint) Then
            differenceMultiplier = CDec(Math.Pow(10.0#, CDbl(digitsAfterPoint)))
            Dim truncated As Decimal = Math.Truncate(price * differenceMultiplier) / differenceMultiplier
            Dim fractional As Decimal = price - truncated
            RoundUpFractional(fractional, rounding)
            roundedPrice = fractional + truncated
        Else
            differenceMultiplier = CDec(Math.Pow(10.0#, Math.Log10(CDbl(1 / rounding))))
            roundedPrice = Math.Ceiling(price * differenceMultiplier) / differenceMultiplier
        End If

        If roundedPrice = 0 Then
            Return CDbl(rounding)
        Else
            Return CDbl(roundedPrice)
        End If
    End Function
#End Region

#Region "Private Members"
    ''' <summary>
    ''' Gets SQL expression for actual revaluation of the price in the database.
    ''' </summary>
    ''' <param name="targetPrice">Field name for target price.</param>
    ''' <param name="sourcePrice">Field name for source price; can be sourceprice or goods.PriceIn.</param>
    ''' <param name="revaluationType">Type of revaluation.</param>
    ''' <param name="revaluationValue">Value used for revaluation.</param>
    ''' <returns>SQL expression.</returns>
    Private Function GetPriceRevaluationExpression(targetPrice As String, sourcePrice As String, revaluationType As TRevaluation, _
                                           revaluationValue As Double) As String
        ' Builds the SET fragment of an UPDATE with the values written into the SQL text.
        ' EndingPrice has no SQL form here and yields an empty string, so ending prices go through
        ' EndPricingOfGoodsInDatabase.
        Select Case revaluationType
            Case TRevaluation.MarkupValue
                Return String.Format("{0} = ROUND({1} + {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.DiscountValue
                Return String.Format("{0} = ROUND({1} - {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.Coefficient
                Return String.Format("{0} = ROUND({1} * {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.InvCoefficient
                Return String.Format("{0} = ROUND({1} / {2}, {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
            Case TRevaluation.MarkupPercent
                ' The percent is folded into a factor here, so 10 becomes 1.1.
                Return String.Format("{0} = ROUND({1} * {2}, {3})", targetPrice, sourcePrice, 1 + revaluationValue / 100, config.DecimalPlacesPrice)
            Case TRevaluation.DiscountPercent
                ' 100.0 keeps the division fractional where an integer value would otherwise
                ' divide as integers (15 / 100 = 0).
                Return String.Format("{0} = ROUND({1} - ({1} * ({2} / 100.0)), {3})", targetPrice, sourcePrice, revaluationValue, config.DecimalPlacesPrice)
            ' Rounding types read and write targetPrice itself, so sourcePrice is ignored. A
            ' result of 0 becomes one step, matching the .NET functions. Access uses IIF, MySQL
            ' uses IF, and other engines use CASE.
            Case TRevaluation.Rounding
                If config.DatabaseType = TDBAccessType.Access Then
                    Return String.Format("{0} = IIF(ROUND(({0} / {1}), 0) * {1} = 0, {1}, ROUND(({0} / {1}), 0) * {1})", targetPrice, revaluationValue)
                ElseIf config.DatabaseType = TDBAccessType.MySql Then
                    Return String.Format("{0} = IF(ROUND(({0} / {1}), 0) * {1} = 0, {1}, ROUND(({0} / {1}), 0) * {1})", targetPrice, revaluationValue)
                Else
                    Return String.Format("{0} = CASE WHEN ROUND(({0} / {1}), 0) * {1} = 0 THEN {1} ELSE ROUND(({0} / {1}), 0) * {1} END", targetPrice, revaluationValue)
                End If
            Case TRevaluation.RoundingDown
                If config.DatabaseType = TDBAccessType.Access Then
                    Return String.Format("{0} = IIF(INT({0} / {1}) * {1} = 0, {1}, INT({0} / {1}) * {1})", targetPrice, revaluationValue)
                ElseIf config.DatabaseType = TDBAccessType.MySql Then
                    Return String.Format("{0} = IF(FLOOR({0} / {1}) * {1} = 0, {1}, FLOOR({0} / {1}) * {1})", targetPrice, revaluationValue)
                Else
                    Return String.Format("{0} = CASE WHEN FLOOR({0} / {1}) * {1} = 0 THEN {1} ELSE FLOOR({0} / {1}) * {1} END", targetPrice, revaluationValue)
                End If
            Case TRevaluation.RoundingUp
                If config.DatabaseType = TDBAccessType.Access Then
                    ' Access has no CEILING, so -INT(-x) stands in: -INT(-2.3) = 3.
                    Return String.Format("{0} = IIF(-INT(-({0} / {1})) * {1} = 0, {1}, -INT(-({0} / {1})) * {1})", targetPrice, revaluationValue)
                ElseIf config.DatabaseType = TDBAccessType.MySql Then
                    Return String.Format("{0} = IF(CEILING(({0} / {1})) * {1} = 0, {1}, CEILING(({0} / {1})) * {1})", targetPrice, revaluationValue)
                Else
                    Return String.Format("{0} = CASE WHEN CEILING({0} / {1}) * {1} = 0 THEN {1} ELSE CEILING({0} / {1}) * {1} END", targetPrice, revaluationValue)
                End If
            Case TRevaluation.InOtherCurrency
                Return String.Format("{0} = {1}", targetPrice, revaluationValue)
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Deletes the fractional part of the price according to the price rounding settings
    ''' </summary>
    ''' <param name="fractional">The fractional part of the price</param>
    ''' <param name="rounding">The mathematical rounding</param>
    Private Sub MathematicalFractional(ByRef fractional As Decimal, ByVal rounding As Decimal)
        ' fractional lies in [0, 2 * rounding). Below half a step it gives 0, below one and a half
        ' steps it gives one step, and otherwise two steps (mean + meanUp = 2 * rounding). With
        ' 0.05, the values 0.02, 0.06 and 0.08 give 0, 0.05 and 0.10.
        Dim mean As Decimal = rounding / 2
        Dim meanUp As Decimal = (rounding * 3) / 2
        If fractional < mean Then
            fractional = 0
        ElseIf fractional < meanUp Then
            fractional = rounding
        Else
            fractional = mean + meanUp
        End If
    End Sub

    ''' <summary>
    ''' Deletes the fractional part of the price according to the price rounding settings
    ''' </summary>
    ''' <param name="fractional">The fractional part of the price</param>
    ''' <param name="rounding">The rounding down</param>
    Private Sub RoundDownFractional(ByRef fractional As Decimal, ByVal rounding As Decimal)
        ' fractional is under two steps, so one step is the most it can keep.
        If fractional < rounding Then
            fractional = 0
        Else
            fractional = rounding
        End If
    End Sub

    ''' <summary>
    ''' Deletes the fractional part of the price according to the price rounding settings
    ''' </summary>
    ''' <param name="fractional">The fractional part of the price</param>
    ''' <param name="rounding">The rounding up</param>
    Private Sub RoundUpFractional(ByRef fractional As Decimal, ByVal rounding As Decimal)
        ' A remainder above one step goes to two steps, and any positive remainder up to one step
        ' becomes exactly one step.
        If fractional > rounding Then
            fractional = rounding * 2
        ElseIf fractional > 0 Then
            fractional = rounding
        Else
            fractional = 0
        End If
    End Sub

    ''' <summary>
    ''' Saves to Log table the new Goods data.
    ''' </summary>
    ''' <param name="where">The where string for SQL update.</param>
    ''' <param name="revaluationType">The type of the price revaluation, PriceRevaluationDiscount - price revaluation with %, PriceRevaluationEndPricing - price revaluation to ending price, default is PriceRevaluationEdit - price revaluation by hand, </param>
    ''' <param name="dsGoods">A dataset with id's of Goods from select.</param>
    Private Sub LogAdvancedData(ByVal where As String, ByVal revaluationType As TNomenclatureActionSource, Optional ByVal dsGoods As DataSet = Nothing)
        ' A single Goods instance is reused for every logged ID.
        Dim goodsItem As New Goods(dbConnection, dbConnection, config)
        goodsItem.Load()
        If dsGoods Is Nothing Then
            ' Without a dataset, the where string selects the IDs. It starts with WHERE or is
            ' blank, and a blank string logs every good.
            dsGoods = dbConnection.ExecuteDataset(String.Format("SELECT ID FROM goods {0}", where))
        End If
        For Each dr As DataRow In dsGoods.Tables(0).Rows
            goodsItem.Find(CLng(dr.Item("ID")))
            goodsItem.LogNomenclatureData(revaluationType, "E")
        Next
    End Sub

#End Region
End Class
End Namespace
