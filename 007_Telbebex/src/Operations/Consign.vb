' Implements the consignation operation in two modes chosen at construction: giving goods on
' consignation, which takes stock out of a location and prices rows at sale prices, and receiving
' goods consigned by a supplier, which adds stock and prices rows at purchase prices. The
' constructor fixes the mode, sign, options and price columns, then loads configuration and builds
' the operation table, which gets an extra computed ConsigPrice column. The expression overrides
' return DataColumn expression strings for sums, VAT and price painting. These branch on the mode,
' the discount method and the calculation mode. FillQuantity turns each row into store change
' entries passed to FillUpdateTable, ValidateQuantity checks UpdateTable entries against stock and
' against what remains of the source consignation document, and UpdatePrices writes purchase and
' optionally sale prices back to the goods and store tables in supplier mode.
Imports System.Drawing
Imports System.Globalization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.WarehousePro
Imports Telbebex.Setup
Imports Telbebex.Resources

Namespace Operations

    ''' <summary>
    ''' Most overrides test m_operType while a few test m_isConsignBySupplier; the constructor
    ''' derives the first from the second, so both always name the same mode.
    ''' </summary>
    Public Class Consign
        Inherits operations

        'flag, set to True if its ConsignBySupplier
        Private m_isConsignBySupplier As Boolean
        ''' <summary>
        ''' Backing field for UpdateSalePrices, read by UpdatePrices in supplier mode to decide
        ''' whether the row's sale price is also written to the goods table.
        ''' </summary>
        Private _updateSalePrices As Boolean

#Region " Public constructors "

        ''' <summary>
        ''' Order matters: the mode-dependent fields and options are set first, m_config is stored
        ''' before LoadConfiguration is called, and InitOperationTables runs after OperType is
        ''' assigned because GetConsigPriceExpression, reached through it, branches on m_operType
        ''' and discountMode.
        ''' </summary>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, currentConfig As Configuration, isConsignBySupplier As Boolean)
            'set the m_isConsignBySupplier
            m_isConsignBySupplier = isConsignBySupplier
            'set operation type and operation sign
            m_operType = If(isConsignBySupplier, TOperType.ReceiveConsignationGiving, TOperType.ConsignationGiving)
            ' Supplier mode gets sign 1 and giving mode -1; FillQuantity uses its own local sign
            ' with the opposite values, so the two must not be mixed up.
            m_operSign = If(isConsignBySupplier, 1, -1)
            'set options
            operOptions.HasPayment = False
            ' Options follow the direction of the goods: only receipt from a supplier cares about
            ' purchase price and lets lots be edited, while giving splits rows across lots when
            ' lots are enabled in the configuration, paints quantity and applies price rules.
            operOptions.PurchasePriceMatters = isConsignBySupplier
            operOptions.SplitLots = currentConfig.Lot AndAlso Not isConsignBySupplier
            operOptions.ReadOnlyLots = Not isConsignBySupplier
            operOptions.PaintQtty = Not isConsignBySupplier
            operOptions.ApplyPriceRules = Not isConsignBySupplier

            ' These three select which price and VAT columns the mode calculates with: PriceIn and
            ' VatIn when receiving from a supplier, PriceOut and VatOut when giving.
            calculationPrice = If(isConsignBySupplier, "PriceIn", "PriceOut")
            calculationVAT = If(isConsignBySupplier, "VatIn", "VatOut")
            priceToDiscount = If(isConsignBySupplier, DiscountedPrice.PriceIn, DiscountedPrice.PriceOut)

            dbOperations = dbApp
            dbReplication = dbRepl
            m_config = currentConfig
            LoadConfiguration()
            ' OperType is set again through the property after LoadConfiguration and immediately
            ' before the operation tables are created.
            OperType = If(isConsignBySupplier, TOperType.ReceiveConsignationGiving, TOperType.ConsignationGiving)
            InitOperationTables()
            displayManager = New DisplaysDeviceManager()
        End Sub

#End Region

#Region " Public properties "

        ''' <summary>
        ''' When True, UpdatePrices in supplier mode also copies each new row's undiscounted
        ''' PriceOut into the goods price group column chosen by m_priceGroupToUpdate.
        ''' </summary>
        Public Property UpdateSalePrices As Boolean
            Get
                Return _updateSalePrices
            End Get
            Set(value As Boolean)
                _updateSalePrices = value
            End Set
        End Property

#End Region

#Region " Public methods "

        ''' <summary>
        ''' The form title depends only on the mode, not on the operation state.
        ''' </summary>
        Public Overrides Function GetFormText() As String
            If m_isConsignBySupplier Then
                Return Dictionary.GetResource("strConsignationsBySupplier")
            Else
                Return Dictionary.GetResource("strConsignations")
            End If
        End Function

        ''' <summary>
        ''' New and the fallback give the same mode-specific caption; Edit appends the document
        ''' number padded to ten digits and the document date in the short date pattern of
        ''' SystemDTFI, so document 42 shows as 0000000042.
        ''' </summary>
        Public Overrides Function GetCaptionText() As String
            Select Case OperState
                Case TOperationState.New, TOperationState.New
                    Return If(m_isConsignBySupplier, Dictionary.GetResource("mnuOperReceiveConsignationGive.Text"), _
                              Dictionary.GetResource("strConsigGivingTooltip"))
                Case TOperationState.Edit
                    Return If(m_isConsignBySupplier, Dictionary.GetResource("strEditConsigGiveBySupplierCaption"), _
                               Dictionary.GetResource("strEditConsigGiveCaption")) + " " + _
                               Dictionary.GetResource("strNo") + Format(m_docNumber, "0000000000") + " / " + _
                               m_docDate.ToString("d", SystemDTFI)
                Case Else
                    Return If(m_isConsignBySupplier, Dictionary.GetResource("mnuOperReceiveConsignationGive.Text"), Dictionary.GetResource("strConsigGivingTooltip"))
            End Select
        End Function

        ''' <summary>
        '''   Gets the calculated expression (depending on <c>discountMode</c> variable) for the row sum
        ''' </summary>
        ''' <returns>Row Sum calculated expression</returns>
        Protected Overrides Function GetExpressionRowSum() As String
            '  Depending on operation sign we begin to construct column expression  
            If m_operType = TOperType.ReceiveConsignationGiving Then
                'select discount of operation: discount before or after tax (according to Settings: Sales/Operations-prices are given)
                Select Case discountMode
                    ' Before-tax discount: the percent is taken off the price directly. Example:
                    ' Quantity 2, CurrencyRate 1, PriceIn 10, Discount 10 gives 2 * 1 * (10 - 1) =
                    ' 18.
                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / 100)))"

                    ' After-tax form: the discount is taken as a share of 100 plus the discount,
                    ' so the same figures give 10 - 10 * 10 / 110 ≈ 9.09 per unit and a row sum of
                    ' about 18.18.
                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / (100 + Discount))))"

                    ' Any other discount method ignores the Discount column in the row sum, e.g. 2
                    ' * 1 * 10 = 20.
                    Case Else
                        Return "Quantity * CurrencyRate * PriceIn"
                End Select
            Else
                ' Giving mode builds the same three forms on PriceOut, then may replace the chosen
                ' one below.
                Dim expression As String
                'select discount of operation: discount before or after tax (according to Settings: Sales/Operations-prices are given)
                Select Case discountMode
                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        expression = "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"

                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        expression = "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"

                    Case Else
                        expression = "Quantity * CurrencyRate * PriceOut"
                End Select

                ' With fiscal devices the discount is applied as a plain percentage of PriceOut
                ' whatever the discount method, so the no-discount and after-tax forms are
                ' overridden; the result equals the before-tax form.
                If calcMode = CalculationMode.FiscalDevices Then
                    expression = "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
                End If

                Return expression
            End If
        End Function

        ''' <summary>
        ''' Returns a boolean column expression that is true when the purchase price is above the
        ''' price on the other side. In supplier mode the discount is taken off PriceIn and the
        ''' result compared with PriceOut; in giving mode it is taken off PriceOut and PriceIn is
        ''' compared with the result.
        ''' </summary>
        Protected Overrides Function GetExpressionPaintPrice() As String
            'builds the condition under which the price is painted
            If m_operType = TOperType.ReceiveConsignationGiving Then
                Select Case discountMode
                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return "(PriceIn - (PriceIn * (Discount / 100))) > PriceOut"

                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return "(PriceIn - (PriceIn * (Discount / (100 + Discount)))) > PriceOut"

                    Case Else
                        Return "PriceIn > PriceOut"
                End Select
            Else
                Select Case discountMode
                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        ' Example for the before-tax form: PriceIn 8, PriceOut 10, Discount 25
                        ' gives 8 > 7.5, so the price is painted; with Discount 10 it gives 8 > 9,
                        ' which is false.
                        Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"

                    Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"

                    Case Else
                        Return "PriceIn > PriceOut"
                End Select
            End If
        End Function

        ''' <summary>
        ''' Builds the displayed row sum. Unlike GetExpressionRowSum, only the fiscal-devices form
        ''' multiplies by CurrencyRate, so the other forms stay in the row's own currency.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplaySum() As String
            Dim price As String

            ' In supplier mode PriceOut is shown instead of PriceIn when the purchase price is
            ' hidden, so this expression does not read PriceIn in that case.
            If m_operType = TOperType.ReceiveConsignationGiving Then
                If IsPriceInHidden Then
                    price = "PriceOut"
                Else
                    price = "PriceIn"
                End If
            Else
                price = "PriceOut"
            End If

            ' Here the fiscal-devices check comes first and applies in both modes, whereas
            ' GetExpressionRowSum applies it only in giving mode.
            Select Case calcMode
                Case CalculationMode.FiscalDevices
                    Return String.Format("Quantity * CurrencyRate * {0} * (1 - (Discount / 100))", price)

                Case Else
                    Select Case discountMode
                        ' Example: Quantity 3, price 20, Discount 10 displays 3 * 18 = 54 before
                        ' tax; the after-tax form gives 3 * (20 - 200 / 110) ≈ 54.55.
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", price)

                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", price)

                        Case Else
                            Return String.Format("Quantity * {0}", price)
                    End Select
            End Select
        End Function

        ''' <summary>
        ''' Enum member names are used as column names, so the result reads "Quantity * CurrencyRate
        ''' * VATIn"; renaming the enum member would change the expression.
        ''' </summary>
        Protected Overrides Function GetExpressionVATSum() As String
            If m_operType = TOperType.ReceiveConsignationGiving Then
                Return "Quantity * CurrencyRate * " + EnVATType.VATIn.ToString()
            Else
                Return "Quantity * CurrencyRate * " + EnVATType.VATOut.ToString()
            End If
        End Function

        ''' <summary>
        ''' Display VAT follows the same hidden-purchase-price rule as GetExpressionDisplaySum and,
        ''' like it, leaves out CurrencyRate.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplayVAT() As String
            If m_operType = TOperType.ReceiveConsignationGiving Then
                If IsPriceInHidden Then
                    Return "Quantity * " + EnVATType.VATOut.ToString()
                Else
                    Return "Quantity * " + EnVATType.VATIn.ToString()
                End If
            Else
                Return "Quantity * " + EnVATType.VATOut.ToString()
            End If
        End Function

        ''' <summary>
        ''' Gets the expression for final <b>VAT</b> (added to the price) calculation if the
        ''' added vat is included in the price.
        ''' </summary>
        ''' <param name="targetPrice">Price used for VAT calculation</param>
        ''' <returns>VAT calculated expression wrapped into the expression:<c>expression * VATFlag</c></returns>
        Protected Overrides Function GetFinalVATExpression(targetPrice As String, priceExpression As String) As String

            ' Only supplier mode with target price PriceIn, compared case-insensitively, is
            ' handled here; every other combination is left to the base implementation. The result
            ' is multiplied by VATFlag, so a row with flag 0 carries no VAT.
            If m_operType = TOperType.ReceiveConsignationGiving Then

                ' VAT added on top of the price: rows flagged IsFixedPrice use FixedPrice instead
                ' of the computed price expression, and the result is price times VATValue times
                ' VATFlag, e.g. 100 * 0.2 * 1 = 20.
                If Not IsVATIncluded Then
                    If targetPrice.ToLowerInvariant() = "pricein" Then
                        Return "IIF(IsFixedPrice = TRUE, FixedPrice * VATValue * VATFlag, " +
                               "(" + priceExpression + ") * VATValue * VATFlag)"
                    Else
                        Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
                    End If

                Else
                    ' VAT contained in the price: the VAT part is price minus price divided by (1
                    ' + VATValue), e.g. 120 - 120 / 1.2 = 20.
                    If targetPrice.ToLowerInvariant() = "pricein" Then
                        ' For these three countries the FixedPrice branch is left out and the
                        ' computed price expression is used even for fixed-price rows.
                        If m_config.Country = TCountry.Bulgaria Or m_config.Country = TCountry.Austria Or m_config.Country = TCountry.Romania Then
                            Return "((" + priceExpression + ") - ((" + priceExpression + ") / (1 + VATValue))) * VATFlag"
                        Else
                            Return "IIF(IsFixedPrice = TRUE, ((FixedPrice) - ((FixedPrice) / (1 + VATValue))) * VATFlag," +
                               "((" + priceExpression + ") - ((" + priceExpression + ") / (1 + VATValue))) * VATFlag)"
                        End If
                    Else
                        Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
                    End If
                End If
            Else
                Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
            End If
        End Function

        ''' <summary>
        ''' Mirrors GetCaptionText: New and the fallback reuse the caption resources as keywords,
        ''' and only Edit has help resources of its own.
        ''' </summary>
        Public Overrides Function GetHelpKeyword() As String
            Select Case OperState
                Case TOperationState.New, TOperationState.New
                    Return If(m_isConsignBySupplier, Dictionary.GetResource("mnuOperReceiveConsignationGive.Text"), _
                              Dictionary.GetResource("strConsigGivingTooltip"))
                Case TOperationState.Edit
                    Return If(m_isConsignBySupplier, Dictionary.GetResource("strHelpEditConsigGiveBySupplier"), _
                              Dictionary.GetResource("strHelpEditConsigGive"))
                Case Else
                    Return If(m_isConsignBySupplier, Dictionary.GetResource("mnuOperReceiveConsignationGive.Text"), Dictionary.GetResource("strConsigGivingTooltip"))
            End Select
        End Function

#End Region

#Region " Protected , friend and ovverides methods "

        ''' <summary>
        ''' Each mode gets its own name, so the serialized state of the two forms is kept apart.
        ''' </summary>
        Friend Overrides Function GetSerializationFileName() As String
            If m_isConsignBySupplier Then
                Return "ConsigBySupplierForm"
            Else
                Return "ConsignForm"
            End If
        End Function

        ''' <summary>
        ''' Supplier mode shows both prices; giving mode shows only PriceOut and adds the current
        ''' store quantity unless the configuration hides quantities. ConsigPrice is the computed
        ''' column added in InitOperationTables.
        ''' </summary>
        Public Overrides Function GetSpecificColumns() As String()
            If m_operType = TOperType.ReceiveConsignationGiving Then
                Return New String() {"PriceIn", "PriceOut", "Discount", "ConsigPrice"}
            Else
                If m_config.HideQuantityInGoods Then
                    Return New String() {"PriceOut", "Discount", "ConsigPrice"}
                Else
                    Return New String() {"StoreQuantity", "PriceOut", "Discount", "ConsigPrice"}
                End If
            End If
        End Function

        ''' <summary>
        ''' Offers the standard quantity column in the context menu, labelled with the store
        ''' quantity resource string; GetSpecificAdditionalColumn returns the same single column.
        ''' </summary>
        Public Overrides Function GetSpecificContextMenuColumn() As Dictionary(Of Configuration.TAdditionalColumns, String)
            Return New Dictionary(Of Configuration.TAdditionalColumns, String) From {{Configuration.TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty")}}
        End Function

        Public Overrides Function GetSpecificAdditionalColumn() As Configuration.TAdditionalColumns()
            Return {Configuration.TAdditionalColumns.acStdQuantity}
        End Function

        ''' <summary>
        ''' Declared Shadows rather than Overrides, so this version runs only when called through a
        ''' reference typed as Consign; calls through the base type reach the base method. It
        ''' appends one row per lot of the good at the current ObjectID to m_usedLotsInOperation
        ''' without clearing rows already there.
        ''' </summary>
        Public Shadows Sub FillGoodLots(ByVal goodID As Integer)
            Dim drTemp As DataRow
            Dim lotQtty As Double
            Dim query As String
            Dim dr As IDataReader
            ' Store rows are summed per lot, price and lot details, so a lot spread over several
            ' store rows yields one entry; the join with lots adds serial number, dates and
            ' location.
            query = "SELECT s.Lot AS LotName, s.Price AS LotPrice, s.LotID AS LotID, SUM(s.Qtty) AS LotQtty," & vbCrLf & _
                         " l.SerialNo AS SerialNo, l.EndDate AS EndDate, l.ProductionDate AS ProductionDate, l.Location AS [Location]" & vbCrLf & _
                         " FROM store s, lots l" & vbCrLf & _
                         " WHERE s.LotID = l.ID AND s.ObjectID = ? AND s.GoodID = ?" & vbCrLf & _
                         " GROUP BY s.Lot, s.Price, s.LotID, l.SerialNo, l.EndDate, l.ProductionDate, l.Location"

            Dim queryPart As String
            ' Lot order follows the configured work method: LIFO puts the highest LotOrder first,
            ' by-date puts the earliest EndDate first with empty end dates sorted as if they were
            ' 2050-01-01, and every other method orders by lowest LotOrder first.
            Select Case lotWorkType
                Case Configuration.TWorkMethod.wmLIFO
                    queryPart = " ORDER BY MIN(s.LotOrder) DESC"

                Case Configuration.TWorkMethod.wmGoodByDate
                    queryPart = " ORDER BY ISNULL(l.EndDate, '2050-01-01'), l.EndDate ASC"

                Case Else
                    queryPart = " ORDER BY MIN(s.LotOrder) ASC"
            End Select

            query += queryPart

            ' Parameters are positional and match the two question marks in order: ObjectID, then
            ' the good.
            Dim params As Object() = {ObjectID, goodID}

            dr = dbOperations.ExecuteReader(query, params)

            Try
                While dr.Read
                    drTemp = m_usedLotsInOperation.NewRow()
                    ' Store, remaining and lot quantities all start equal to the summed lot
                    ' quantity, so a freshly filled lot has nothing allocated from it yet.
                    lotQtty = dr("LotQtty")

                    drTemp("GoodID") = goodID
                    drTemp("StoreQtty") = lotQtty
                    drTemp("RemainingQtty") = lotQtty
                    drTemp("LotQtty") = lotQtty
                    drTemp("LotPrice") = CDbl(dr("LotPrice"))
                    drTemp("LotName") = dr("LotName")
                    drTemp("LotID") = dr("LotID")
                    drTemp("SerialNo") = dr("SerialNo")
                    drTemp("EndDate") = dr("EndDate")
                    drTemp("ProductionDate") = dr("ProductionDate")
                    drTemp("Location") = dr("Location")

                    m_usedLotsInOperation.Rows.Add(drTemp)
                End While
            Finally
                ' The reader is closed and disposed even if copying a row throws.
                If dr IsNot Nothing Then
                    dr.Close()
                    dr.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Supplier mode fills empty lot names with "NA"; giving mode uses a single space.
        ''' </summary>
        Public Overrides Function GetDefaultLot() As String
            Return If(m_operType = TOperType.ReceiveConsignationGiving, "NA", " ")
        End Function

        ''' <summary>
        ''' In supplier mode an empty lot name, tested after Truncate limits it to 255 characters,
        ''' is replaced with the default before the base check runs.
        ''' </summary>
        Protected Overrides Function ValidateLotField(rowIndex As Integer) As Boolean
            If m_operType = TOperType.ReceiveConsignationGiving AndAlso Truncate(OperationTable.Rows(rowIndex)("LotName").ToString(), 255) = String.Empty Then
                OperationTable.Rows(rowIndex)("LotName") = GetDefaultLot()
            End If
            Return MyBase.ValidateLotField(rowIndex)
        End Function

        ''' <summary>
        ''' In giving mode automatic production runs first with the same commit flag, then the base
        ''' save; supplier mode goes straight to the base save.
        ''' </summary>
        Public Overrides Function Save(Optional isCommitTransaction As Boolean = True) As Boolean
            If m_isConsignBySupplier = False Then
                PerformAutomaticProduction(isCommitTransaction)
            End If
            Return MyBase.Save(isCommitTransaction)
        End Function

        ''' <summary>
        ''' Giving mode leaves price updates to the base. Supplier mode writes prices only for new
        ''' or copied documents; editing a document changes no prices here.
        ''' </summary>
        Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
            If m_operType = TOperType.ConsignationGiving Then
                MyBase.UpdatePrices(rowIndex)
                Return
            End If

            Select Case OperState
                Case TOperationState.New, TOperationState.New, TOperationState.Copy
                    Dim query As String
                    Dim parameters As Object()
                    Dim goodID As Integer
                    Dim ratio As Double
                    Dim currencyRate As Double
                    Dim qttyInMainMeasure As Double
                    Dim priceIn As Double
                    Dim priceOut As Double
                    Dim discount As Double

                    ' Quantity and prices are brought to the main measure through Ratio: 3 boxes
                    ' at Ratio 12 give 36 units, and a box price of 24 returned by
                    ' RecalculatePrice becomes 2 per unit.
                    ratio = OperationTable.Rows(rowIndex).Item("Ratio")
                    currencyRate = OperationTable.Rows(rowIndex).Item("CurrencyRate")
                    goodID = OperationTable.Rows(rowIndex).Item("GoodID")

                    qttyInMainMeasure = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * ratio
                    discount = OperationTable.Rows(rowIndex).Item("Discount")

                    'Recalculate price to the main measure
                    priceIn = RecalculatePrice(OperationTable.Rows(rowIndex).Item("PriceIn"), _
                                                  currencyRate, discount)
                    priceIn = priceIn / ratio

                    ' PriceOut is passed with a discount of 0, so the sale price written to the
                    ' price group is undiscounted.
                    priceOut = RecalculatePrice(OperationTable.Rows(rowIndex).Item("PriceOut"), currencyRate, 0)
                    priceOut = priceOut / ratio

                    ' if the goods' lots are not active
                    If Not IsLotsActive Then
                        ' Without active lots the new purchase price depends on the work method;
                        ' methods other than average and last price change no purchase or store
                        ' price here.
                        Select Case lotWorkType
                            Case Configuration.TWorkMethod.wmAverage
                                'Formula: ActivePrice = (GoodQtty(ExceptInCurrentOperation) * OldPriceIn + SupplyQtty * PriceIn + GoodForm) / GoodQtty
                                'Check if good qtty equals 0 (Division by zero is forbídden)
                                Dim goodQtty As Double
                                Dim sumOfGoodInOperation As Double
                                Dim qttyOfGoodInOperation As Double
                                Dim oldPriceIn As Double
                                Dim activePriceIn As Double

                                query = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                                parameters = New Object() {goodID}
                                Dim result As Object = dbOperations.ExecuteScalar(query, parameters)

                                ' A good with no store rows gives a null sum, treated as zero
                                ' stock.
                                If IsDBNull(result) Then goodQtty = 0.0 Else goodQtty = result

                                ' Earlier rows of the same good in this document are counted too,
                                ' so several rows of one good in one receipt blend into the
                                ' average; both totals are scaled by the current row's Ratio.
                                sumOfGoodInOperation = GoodSumInOperation(rowIndex, goodID) * ratio
                                qttyOfGoodInOperation = GoodQttyInOperation(rowIndex, goodID) * ratio

                                query = "SELECT PriceIn FROM goods WHERE ID = ?"
                                parameters = New Object() {goodID}
                                oldPriceIn = dbOperations.ExecuteScalar(query, parameters)

                                ' Weighted average of stock, earlier rows and this row. Example:
                                ' 10 in stock at 5, no earlier rows, this row 10 at 7 gives (50 +
                                ' 0 + 70) / 20 = 6. If the divisor test fails or there is no
                                ' positive base quantity, the row's own price is taken.
                                If (goodQtty + qttyInMainMeasure <> 0) And (goodQtty + qttyOfGoodInOperation > 0.0) Then
                                    activePriceIn = (goodQtty * oldPriceIn + sumOfGoodInOperation + qttyInMainMeasure * priceIn) / _
                                                     (goodQtty + qttyInMainMeasure + qttyOfGoodInOperation)
                                Else
                                    activePriceIn = priceIn
                                End If


                                ' The WHERE on the old price makes the update apply only while
                                ' PriceIn still holds the value read above; store rows are
                                ' repriced only where they still carry that old price.
                                query = "UPDATE goods SET PriceIn = ?" & _
                                        " WHERE ID = ? AND PriceIn = ?"
                                parameters = New Object() {activePriceIn, goodID, oldPriceIn}
                                dbOperations.ExecuteNonQuery(query, parameters)

                                query = "UPDATE store SET Price = ?" & _
                                        " WHERE GoodID = ? AND Price = ?"
                                parameters = New Object() {activePriceIn, goodID, oldPriceIn}
                                dbOperations.ExecuteNonQuery(query, parameters)

                            ' Last price overwrites the good's purchase price and the price of
                            ' every store row of the good, at all objects.
                            Case Configuration.TWorkMethod.wmLastPrice
                                query = "UPDATE goods SET PriceIn = ?" & _
                                        " WHERE ID = ?"
                                parameters = New Object() {priceIn, goodID}
                                dbOperations.ExecuteNonQuery(query, parameters)

                                query = "UPDATE store SET Price = ?" & _
                                        " WHERE GoodID = ?"
                                parameters = New Object() {priceIn, goodID}
                                dbOperations.ExecuteNonQuery(query, parameters)
                        End Select

                    Else
                        ' With active lots only the good's PriceIn is overwritten; store rows keep
                        ' their per-lot prices.
                        query = "UPDATE goods SET PriceIn = ?" & _
                                " WHERE ID = ?"
                        parameters = New Object() {priceIn, goodID}
                        dbOperations.ExecuteNonQuery(query, parameters)
                    End If

                    'Work with prices group.
                    If UpdateSalePrices Then
                        Dim priceColumnName As String

                        ' Maps the selected price group to its goods column; any unlisted value
                        ' falls back to PriceOut2. The name comes from this fixed list, so only
                        ' these column names are concatenated into the SQL text.
                        Select Case m_priceGroupToUpdate
                            Case GoodPriceGroup.PriceOut1
                                priceColumnName = "PriceOut1"
                            Case GoodPriceGroup.PriceOut2
                                priceColumnName = "PriceOut2"
                            Case GoodPriceGroup.PriceOut3
                                priceColumnName = "PriceOut3"
                            Case GoodPriceGroup.PriceOut4
                                priceColumnName = "PriceOut4"
                            Case GoodPriceGroup.PriceOut5
                                priceColumnName = "PriceOut5"
                            Case GoodPriceGroup.PriceOut6
                                priceColumnName = "PriceOut6"
                            Case GoodPriceGroup.PriceOut7
                                priceColumnName = "PriceOut7"
                            Case GoodPriceGroup.PriceOut8
                                priceColumnName = "PriceOut8"
                            Case GoodPriceGroup.PriceOut9
                                priceColumnName = "PriceOut9"
                            Case GoodPriceGroup.PriceOut10
                                priceColumnName = "PriceOut10"
                            Case Else
                                priceColumnName = "PriceOut2"
                        End Select

                        query = "UPDATE goods SET " & priceColumnName & " = ?" & _
                               " WHERE ID = ?"
                        parameters = New Object() {priceOut, goodID}
                        dbOperations.ExecuteNonQuery(query, parameters)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' In supplier mode, records each row whose PriceOut differs from OriginalPriceOut into
        ''' dsChangePrices as an item line with old and new sale price. Giving mode uses the base
        ''' implementation.
        ''' </summary>
        Protected Overrides Sub FillChangePricesDataSet(rowIndex As Integer)
            If m_operType = TOperType.ConsignationGiving Then
                MyBase.FillChangePricesDataSet(rowIndex)
                Return
            End If

            Dim originalSalePrice As Double = OperationTable.Rows(rowIndex).Item("OriginalPriceOut")
            Dim oldSalePrice As Double = OperationTable.Rows(rowIndex).Item("PriceOut")
            ' The store quantity is read as Decimal and stored as the item line's quantity.
            Dim qttyInStore As Decimal = OperationTable.Rows(rowIndex).Item("StoreQuantity")

            Dim print As ChangePricesDataSet.MyCompanyRow
            Dim pr As ChangePricesDataSet.ItemPricesRow

            If originalSalePrice <> oldSalePrice Then
                ' The data set is created on first need and then reused for later rows.
                If dsChangePrices Is Nothing Then
                    dsChangePrices = New ChangePricesDataSet
                End If
                ' myCompanyFlag makes the company header load only once; later rows only add item
                ' lines.
                If Not myCompanyFlag Then

                    Dim regId As Integer

                    Dim query As String = ""
                    Dim dr As IDataReader

                    ' A positive registration ID of the active user selects that registration row;
                    ' otherwise the row with IsDefault = -1 is used.
                    regId = Config.GetObjectRegID(Config.ActiveUserID)
                    If (regId > 0) Then
                        query = "ID = " & regId
                    Else
                        query = "IsDefault = -1"
                    End If

                    ' The condition built above is appended after WHERE, and the user name comes
                    ' from a subquery on the active user ID.
                    query = "SELECT Company, MOL, Bulstat, City, Address, Phone, Fax, Email, " & _
                              "TaxNo AS VatID, BankCode, BankName, BankAcct AS BankAccount, Note1, Note2, " & _
                              " (SELECT Name FROM users WHERE ID=" & Config.ActiveUserID & ") AS UserName " & _
                              "FROM registration WHERE " & query

                    ' The company data is read from the replication database, not the operations
                    ' database.
                    dr = dbReplication.ExecuteReader(query)
                    Try

                    While dr.Read()
                        print = dsChangePrices.MyCompany.NewMyCompanyRow
                        print.CompanyName = dr("Company")
                        print.MOL = dr("MOL")
                        print.Bulstat = dr("Bulstat")
                        print.City = dr("City")
                        print.Address = dr("Address")
                        print.Phone = dr("Phone")
                        print.Fax = dr("Fax")
                        print.Email = dr("Email")
                        print.VatID = dr("VatID")
                        print.BankCode = dr("BankCode")
                        print.BankName = dr("BankName")
                        print.BankAccount = dr("BankAccount")
                        print.Note1 = dr("Note1")
                        print.Note2 = dr("Note2")
                        print.UserName = dr("UserName")
                        dsChangePrices.MyCompany.Rows.Add(print)
                    End While
                    Finally
                        ' The reader is closed whether or not filling the rows throws; the flag
                        ' below is set only after the load completes.
                        dr.Close()
                    End Try
                    myCompanyFlag = True
                End If

                ' One item line per changed row, holding code, name, original and current sale
                ' price and store quantity.
                pr = dsChangePrices.ItemPrices.NewItemPricesRow

                pr.Code = OperationTable.Rows(rowIndex).Item("Code")
                pr.Name = OperationTable.Rows(rowIndex).Item("Name")
                pr.OldSelectedPrice = originalSalePrice
                pr.SelectedPrice = oldSalePrice
                pr.Qtty = qttyInStore

                dsChangePrices.ItemPrices.Rows.Add(pr)

            End If
        End Sub

        ''' <summary>
        ''' Converts one operation row into store change entries passed to FillUpdateTable: a
        ''' reversal against the original values when an edit moved the row, then a change for the
        ''' current values. The second half handles active lots and adds lot name, price and ID to
        ''' each entry.
        ''' </summary>
        Protected Overrides Sub FillQuantity(rowIndex As Integer)
            Dim goodID As Integer
            Dim goodName As String
            Dim qttyInMainMeasure As Double
            Dim qttyToUpdate As Double
            Dim currentQtty As Double
            Dim lotName As String
            Dim lotID As Integer
            Dim originalLotPrice As Double
            Dim originalLotName As String
            Dim originalGoodName As String
            Dim originalGoodID As Integer
            Dim ratio As Double
            Dim originalQtty As Double
            Dim tempStoreRow As StoreRow = Nothing
            ' This local sign is the opposite of m_operSign: -1 in supplier mode, 1 in giving
            ' mode. The final entry uses -qttyToUpdate * operSign, so a receipt adds stock and a
            ' giving removes it, while a reversal uses +original * operSign and undoes the earlier
            ' entry.
            Dim operSign As Integer = If(m_operType = TOperType.ReceiveConsignationGiving, -1, 1)

            goodID = OperationTable.Rows(rowIndex).Item("GoodID")
            goodName = OperationTable.Rows(rowIndex).Item("Name")
            ratio = OperationTable.Rows(rowIndex).Item("Ratio")
            originalQtty = 0.0
            ' Quantity is converted to the main measure, e.g. 3 at Ratio 2 is 6.
            qttyInMainMeasure = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * ratio
            currentQtty = OperationTable.Rows(rowIndex).Item("StoreQuantity")

            ' Without active lots the entries carry no lot data and the method returns right after
            ' posting the current change.
            If Not IsLotsActive Then
                Select Case OperationTable.Rows(rowIndex).RowState
                    ' A new row posts its full quantity; in giving mode 6 units become -6 in
                    ' store.
                    Case DataRowState.Added
                        qttyToUpdate = qttyInMainMeasure

                    ' Original versions describe the row as loaded, so they give what the store
                    ' already holds from this document.
                    Case DataRowState.Modified
                        originalGoodID = OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original)
                        originalGoodName = OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original)
                        originalQtty = OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original) * OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original)

                        ' When editing, if only the quantity changed the difference is posted:
                        ' originally 5 and now 8 gives 3, which giving mode stores as -3.
                        If m_operState = TOperationState.Edit Then
                            ' If the location or the good changed, the whole original quantity is
                            ' handed back to the original object and good, and the full new
                            ' quantity is posted to the current ones.
                            If (originalObjectID <> ObjectID) OrElse (goodID <> originalGoodID) Then
                                'if the object has been changed, we add the modified quantity to its original sale
                                'and in the current one we calculate the new quantity by reducing it from the original quantity
                                tempStoreRow.rowIndex = rowIndex
                                tempStoreRow.objectID = originalObjectID
                                tempStoreRow.goodID = originalGoodID
                                tempStoreRow.goodName = originalGoodName
                                tempStoreRow.qttyToUpdate = originalQtty * operSign
                                tempStoreRow.storeQtty = currentQtty
                                tempStoreRow.GoodType = OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original)
                                FillUpdateTable(tempStoreRow)

                                qttyToUpdate = qttyInMainMeasure
                            Else
                                'if the object is the same then in the current one we increase or decrease the quantity
                                'according to whether the quantity has been increased or whether it has been decreased
                                qttyToUpdate = qttyInMainMeasure - originalQtty
                            End If
                        End If

                    ' An untouched row matters only if the document's object changed: its whole
                    ' quantity moves from the original object to the new one. Otherwise
                    ' qttyToUpdate stays 0 and the final entry carries no change.
                    Case DataRowState.Unchanged
                        If (m_operState = TOperationState.Edit) Then
                            If (originalObjectID <> ObjectID) Then
                                'if the object has been changed, we add the modified quantity to its original sale
                                'and in the current one we calculate the new quantity by reducing it from the original quantity
                                tempStoreRow.rowIndex = rowIndex
                                tempStoreRow.objectID = originalObjectID
                                tempStoreRow.goodID = goodID
                                tempStoreRow.goodName = goodName
                                tempStoreRow.qttyToUpdate = qttyInMainMeasure * operSign
                                tempStoreRow.storeQtty = currentQtty
                                tempStoreRow.GoodType = OperationTable.Rows(rowIndex).Item("GoodType")
                                FillUpdateTable(tempStoreRow)

                                qttyToUpdate = qttyInMainMeasure
                            End If
                        End If
                End Select

                ' Entry for the current object and good, posted in every row state.
                tempStoreRow.rowIndex = rowIndex
                tempStoreRow.objectID = ObjectID
                tempStoreRow.goodID = goodID
                tempStoreRow.goodName = goodName
                tempStoreRow.qttyToUpdate = -qttyToUpdate * operSign
                tempStoreRow.storeQtty = currentQtty
                tempStoreRow.GoodType = OperationTable.Rows(rowIndex).Item("GoodType")
                FillUpdateTable(tempStoreRow)
                Return
            End If

            ' Lot path: the per-unit purchase price is PriceIn divided by Ratio; a zero Ratio
            ' leaves the price as it is, avoiding a division by zero.
            Dim priceIn As Double
            If CDbl(OperationTable.Rows(rowIndex).Item("Ratio")) <> 0 Then
                priceIn = (CDbl(OperationTable.Rows(rowIndex).Item("PriceIn")) / CDbl(OperationTable.Rows(rowIndex).Item("Ratio")))
            Else
                priceIn = OperationTable.Rows(rowIndex).Item("PriceIn")
            End If

            Dim discount As Double = OperationTable.Rows(rowIndex).Item("Discount")
            Dim currencyRate As Double = OperationTable.Rows(rowIndex).Item("CurrencyRate")

            ' Only supplier mode passes the row discount to RecalculatePrice, matching how the
            ' original lot price is rebuilt below, so unchanged rows compare equal.
            If m_operType = TOperType.ReceiveConsignationGiving Then
                'Recalculate price to the given currency
                priceIn = RecalculatePrice(priceIn, currencyRate, discount)
            Else
                priceIn = RecalculatePrice(priceIn, currencyRate, 0)
            End If

            lotName = OperationTable.Rows(rowIndex).Item("LotName")
            lotID = OperationTable.Rows(rowIndex).Item("LotID")

            ' For added and unchanged rows the original lot price equals the current one.
            originalLotPrice = priceIn

            Select Case OperationTable.Rows(rowIndex).RowState
                Case DataRowState.Added
                    qttyToUpdate = qttyInMainMeasure

                ' The original lot price is rebuilt from the original PriceIn, Ratio, currency
                ' rate and, in supplier mode, discount, so it can be compared with priceIn
                ' computed the same way from current values.
                Case DataRowState.Modified
                    originalGoodID = OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original)
                    originalGoodName = OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original)
                    originalQtty = OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original) * OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original)
                    originalLotName = OperationTable.Rows(rowIndex).Item("LotName", DataRowVersion.Original)
                    originalLotPrice = OperationTable.Rows(rowIndex).Item("PriceIn", DataRowVersion.Original)
                    If CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original)) <> 0 Then
                        originalLotPrice = originalLotPrice / CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    End If
                    Dim originalLotID As Integer = OperationTable.Rows(rowIndex).Item("LotID", DataRowVersion.Original)

                    'the original lot price of a consignation by supplier includes the original discount
                    If m_operType = TOperType.ReceiveConsignationGiving Then
                        Dim originalDiscount As Double = OperationTable.Rows(rowIndex).Item("Discount", DataRowVersion.Original)
                        originalLotPrice = RecalculatePrice(originalLotPrice, OperationTable.Rows(rowIndex).Item("CurrencyRate", DataRowVersion.Original), originalDiscount)
                    End If

                    If m_operState = TOperationState.Edit Then
                        ' Any change of object, good, lot name, lot price or lot ID points at a
                        ' different store lot, so the original quantity is reversed against the
                        ' original lot and the full new quantity goes to the current lot;
                        ' otherwise only the quantity difference is posted.
                        If (originalObjectID <> ObjectID) OrElse (goodID <> originalGoodID) OrElse (originalLotName <> lotName) OrElse (originalLotPrice <> priceIn) OrElse (originalLotID <> lotID) Then
                            'if something has been changed, then we add the modified quantity to its original sale
                            'and in the current one we calculate the new quantity by reducing it from the original quantity
                            tempStoreRow.rowIndex = rowIndex
                            tempStoreRow.objectID = originalObjectID
                            tempStoreRow.goodID = originalGoodID
                            tempStoreRow.goodName = originalGoodName
                            tempStoreRow.qttyToUpdate = originalQtty * operSign
                            tempStoreRow.lotName = originalLotName
                            tempStoreRow.lotPrice = originalLotPrice
                            tempStoreRow.lotID = originalLotID
                            tempStoreRow.storeQtty = currentQtty
                            tempStoreRow.GoodType = OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original)
                            FillUpdateTable(tempStoreRow)

                            qttyToUpdate = qttyInMainMeasure
                        Else
                            'if the object is the same then in the current one we increase or decrease the quantity
                            'according to whether the quantity has been increased or whether it has been decreased
                            qttyToUpdate = qttyInMainMeasure - originalQtty
                        End If
                    End If

                ' As in the lot-less path, an unchanged row moves its whole quantity only when the
                ' document's object changed, carrying its current lot data to the original object.
                Case DataRowState.Unchanged
                    If (m_operState = TOperationState.Edit) Then
                        If (originalObjectID <> ObjectID) Then
                            'if something has been changed, then we add the modified quantity to its original sale
                            'and in the current one we calculate the new quantity by reducing it from the original quantity
                            tempStoreRow.rowIndex = rowIndex
                            tempStoreRow.objectID = originalObjectID
                            tempStoreRow.goodID = goodID
                            tempStoreRow.goodName = goodName
                            tempStoreRow.qttyToUpdate = qttyInMainMeasure * operSign
                            tempStoreRow.lotName = lotName
                            tempStoreRow.lotPrice = priceIn
                            tempStoreRow.lotID = lotID
                            tempStoreRow.storeQtty = currentQtty
                            tempStoreRow.GoodType = OperationTable.Rows(rowIndex).Item("GoodType")
                            FillUpdateTable(tempStoreRow)

                            qttyToUpdate = qttyInMainMeasure
                        End If
                    End If
            End Select

            ' Final entry for the current lot; for added rows it posts the full quantity.
            tempStoreRow.rowIndex = rowIndex
            tempStoreRow.objectID = ObjectID
            tempStoreRow.goodID = goodID
            tempStoreRow.goodName = goodName
            tempStoreRow.qttyToUpdate = -qttyToUpdate * operSign
            tempStoreRow.lotName = lotName
            tempStoreRow.lotPrice = priceIn
            tempStoreRow.lotID = lotID
            tempStoreRow.storeQtty = currentQtty
            tempStoreRow.GoodType = OperationTable.Rows(rowIndex).Item("GoodType")
            FillUpdateTable(tempStoreRow)
        End Sub

        ''' <summary>
        ''' Giving mode and most other cases use the base validation; only supplier mode with
        ''' Config.Country = 3 while editing runs the checks below.
        ''' </summary>
        Protected Overrides Function GeneralValidation(ByVal rowIndex As Integer) As Boolean
            If m_operType = TOperType.ConsignationGiving Then
                Return MyBase.GeneralValidation(rowIndex)
            End If

            If Config.Country = 3 AndAlso OperState = TOperationState.Edit Then
                With OperationTable.Rows(rowIndex)
                    Dim discount As Double = .Item("Discount")
                    Select Case m_operState
                        Case TOperationState.New, TOperationState.New, TOperationState.Copy
                            If CDbl(.Item("Quantity")) = 0 Then
                                m_invalidData.RowIndex = rowIndex
                                m_invalidData.ColumnName = "Quantity"
                                m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidZeroQtty"), .Item("Name"))
                                Return False
                            End If
                    End Select

                    ' Discount must lie between -100 and 100 inclusive, and its absolute value
                    ' must not exceed maxDiscount; against a maximum of 30, -30 passes and -31
                    ' fails.
                    If discount < -100 OrElse discount > 100 Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Discount"
                        m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidDiscount"), .Item("Name"))
                        Return False
                    End If

                    If Math.Abs(discount) > maxDiscount Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Discount"
                        m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidMaxDiscount"), .Item("Name"))
                        Return False
                    End If

                    ' On success the invalid-data marker is reset to no row, no column and no
                    ' message.
                    m_invalidData.RowIndex = -1
                    m_invalidData.ColumnName = String.Empty
                    m_invalidData.Message = String.Empty
                    Return True
                End With
            Else
                Return MyBase.GeneralValidation(rowIndex)
            End If
        End Function

        ''' <summary>
        ''' Under the same supplier, Country 3 and edit condition as GeneralValidation, rows with
        ''' zero quantity are refused and other rows are inserted directly without the base
        ''' validation.
        ''' </summary>
        Protected Overrides Function ValidateAndInsertData(rowData As OperationData) As Boolean
            If m_operType = TOperType.ConsignationGiving Then
                Return MyBase.ValidateAndInsertData(rowData)
            End If
            If Config.Country = 3 AndAlso OperState = TOperationState.Edit Then
                If rowData.Quantity = 0.0 Then Return False

                InsertOperationData(rowData)
                Return True

            Else
                Return MyBase.ValidateAndInsertData(rowData)
            End If
        End Function

        ''' <summary>
        ''' Supplier mode outside editing uses the base check. Otherwise each UpdateTable row is
        ''' checked: when editing, against what remains of the source consignation document, and,
        ''' when negative stock is not allowed, against the store for entries that take stock out.
        ''' The first failing row sets m_invalidData and stops the loop.
        ''' </summary>
        Protected Overrides Function ValidateQuantity() As Boolean
            If m_operType = TOperType.ReceiveConsignationGiving AndAlso m_operState <> TOperationState.Edit Then
                Return MyBase.ValidateQuantity()
            End If
            Dim objectID As Integer
            Dim goodID As Integer
            Dim goodName As String
            Dim qttyInMain As Double
            Dim storeQtty As Double
            Dim lotPrice As Double
            Dim lotName As String
            Dim lotID As Integer
            Dim validationResult As Boolean
            Dim rowIndex As Integer
            For Each dr As DataRow In UpdateTable.Rows
                objectID = dr.Item("ObjectID")
                goodID = dr.Item("GoodID")
                goodName = dr.Item("GoodName")
                qttyInMain = dr.Item("Quantity")
                storeQtty = dr.Item("StoreQtty")
                rowIndex = dr.Item("RowIndex")

                If m_operState = TOperationState.Edit Then
                    If IsLotsActive Then
                        lotPrice = dr.Item("LotPrice")
                        lotName = dr.Item("LotName")
                        lotID = dr.Item("LotID")

                        ' The quantity sign is flipped in supplier mode before it is compared with
                        ' the consignation balance. With active lots the check is narrowed to the
                        ' entry's lot price, name and ID.
                        validationResult = ValidateQttyFromConsignation(objectID, goodID, DocNumber, qttyInMain * If(m_operType = TOperType.ReceiveConsignationGiving, -1, 1), lotPrice, _
                                                                         lotName, lotID)
                    Else
                        validationResult = ValidateQttyFromConsignation(objectID, goodID, DocNumber, qttyInMain * If(m_operType = TOperType.ReceiveConsignationGiving, -1, 1))
                    End If

                    If validationResult = False Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Quantity"
                        If IsLotsActive Then
                            m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidEnoughQttyLots"), goodName, OperationTable.Rows(rowIndex).Item("LotName"))
                        Else
                            m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidEnoughQtty"), goodName)
                        End If
                        Return False
                    End If
                End If

                ' Reset before the store check, which may not run for this entry.
                validationResult = False

                'validate the entered quantity in operations having an aspect on the store quantity
                If (Not IsNegativeQtty) AndAlso (qttyInMain < 0) Then
                    If IsLotsActive Then
                        lotPrice = dr.Item("LotPrice")
                        lotName = dr.Item("LotName")
                        lotID = dr.Item("LotID")
                        validationResult = ValidateQttyFromStore(objectID, goodID, Math.Abs(qttyInMain), lotPrice, lotName, lotID)
                    Else
                        validationResult = ValidateQttyFromStore(objectID, goodID, Math.Abs(qttyInMain))
                    End If

                    If validationResult = False Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Quantity"
                        If IsLotsActive Then
                            m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidEnoughQttyLots"), goodName, OperationTable.Rows(rowIndex).Item("LotName"))
                        Else
                            m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidEnoughQtty"), goodName)
                        End If
                        Return False
                    End If
                End If

            Next
            ' Reached only when every entry passed the checks that applied to it.
            Return True
        End Function

        ''' <summary>
        ''' Sums the operations that refer to consignDocNumber through SrcDocID for this object and
        ''' good, and accepts qttyToValidate if that balance is at least as large.
        ''' </summary>
        Private Function ValidateQttyFromConsignation(objectID As Integer, goodID As Integer, consignDocNumber As Integer, qttyToValidate As Double) As Boolean

            ' The operation type is shifted so the base type of this mode becomes 1, counted
            ' positive, and the next two types become 2 and 3, counted negative; other types give
            ' NULL, which SQL SUM skips. Example: 10 under the base type and 4 under the next
            ' types give 6, so 5 passes and 7 fails.
            Dim query As String = "SELECT SUM(CASE operations.OperType - " + CStr(If(m_isConsignBySupplier, TOperType.ReceiveConsignationGiving, TOperType.ConsignationGiving) - 1) +
                                " WHEN 1 THEN 1 WHEN 2 THEN -1 WHEN 3 THEN -1 END * operations.qtty) AS Qtty" +
                                " FROM operations" + _
                                " WHERE SrcDocID = ? AND ObjectID = ? AND GoodID = ?"

            Dim params As Object() = {consignDocNumber, objectID, goodID}
            Dim result As Object = dbOperations.ExecuteScalar(query, params)
            Dim qttyInOperations As Double 'set Double to quantity

            ' No matching operations yield NULL, read as a zero balance, so any positive quantity
            ' then fails.
            If IsDBNull(result) Then 'if given value is null assign it to 0 , else take given value
                qttyInOperations = 0
            Else
                qttyInOperations = result
            End If

            Return (qttyInOperations >= qttyToValidate)

        End Function

        ''' <summary>
        ''' Same balance as the overload above, restricted to one lot: purchase price, lot name and
        ''' lot ID must all match.
        ''' </summary>
        Private Function ValidateQttyFromConsignation(objectID As Integer, goodID As Integer, consignDocNumber As Integer, qttyToValidate As Double,
                                                lotPrice As Double, lotName As String, lotID As Integer) As Boolean

            Dim query As String = "SELECT SUM(CASE operations.OperType - " + CStr(If(m_isConsignBySupplier, TOperType.ReceiveConsignationGiving, TOperType.ConsignationGiving) - 1) +
                                " WHEN 1 THEN 1 WHEN 2 THEN -1 WHEN 3 THEN -1 END * operations.qtty) AS Qtty" +
                                " FROM operations" + _
                                " WHERE SrcDocID = ? AND ObjectID = ? AND GoodID = ? AND PriceIn = ? AND Lot = ? AND LotID = ?"

            Dim params As Object() = {consignDocNumber, objectID, goodID, lotPrice, lotName, lotID}
            Dim result As Object = dbOperations.ExecuteScalar(query, params)
            Dim qttyInOperations As Double 'set Double to quantity

            If IsDBNull(result) Then 'if given value is null assign it to 0 , else take given value
                qttyInOperations = 0
            Else
                qttyInOperations = result
            End If

            Return (qttyInOperations >= qttyToValidate)

        End Function

        ''' <summary>
        ''' The base builds the operation table first because the columns the ConsigPrice expression
        ''' refers to must exist when it is added; ADO.NET then recomputes ConsigPrice from each
        ''' row's price and discount.
        ''' </summary>
        Protected Overrides Sub InitOperationTables()
            MyBase.InitOperationTables()

            ' create a column "ConsigPrice" for futher calculations
            Dim consigPriceColumn As New DataColumn("ConsigPrice", GetType(Double))
            consigPriceColumn.Expression = GetConsigPriceExpression()
            OperationTable.Columns.Add(consigPriceColumn)
        End Sub

        ''' <summary>
        ''' DocSourceNumber(0) is set to this document's number before the base call, so the value
        ''' is in place when the row data is built.
        ''' </summary>
        Public Overrides Function GetOperationData(rowToGet As DataRow) As OperationData
            DocSourceNumber(0) = DocNumber
            Return MyBase.GetOperationData(rowToGet)
        End Function

        ''' <summary>
        ''' Supplier mode keeps the base icon; giving mode loads the IconConsign resource, and
        ''' DirectCast throws if that resource is not an Icon.
        ''' </summary>
        Public Overrides Function GetOperationIcon() As Icon
            If m_isConsignBySupplier Then
                Return MyBase.GetOperationIcon()
            Else
                Return DirectCast(RM.GetObject("IconConsign", CultureInfo.InvariantCulture), Icon)
            End If
        End Function

        ''' <summary>
        ''' Read-only columns grow with state: the defaults always, LotName when lots are active in
        ''' giving mode, the name, price, discount and currency columns when editing, and PriceOut
        ''' when the configuration forbids changing sale prices.
        ''' </summary>
        Public Overrides Function GetReadOnlyColumns() As String()
            Dim readOnlyColumns As New List(Of String)()

            ' add default readonly columns
            readOnlyColumns.AddRange( _
                New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "StoreQuantity"})

            If IsLotsActive AndAlso OperType = TOperType.ConsignationGiving Then
                readOnlyColumns.Add("LotName")
            End If

            ' if we are editing the doc
            ' set some columns to ReadOnly
            If m_operState = TOperationState.Edit Then
                readOnlyColumns.AddRange( _
                     New String() {"Name", "Measure", "PriceIn", "PriceOut", "Discount", "Currency", "ConsigPrice"})
            End If

            If Not m_config.AllowChangeSalePrice Then
                readOnlyColumns.Add("PriceOut")
            End If

            Return readOnlyColumns.ToArray()
        End Function

        ''' <summary>
        ''' Builds the unit-price expression for ConsigPrice, choosing the price column the same way
        ''' as GetExpressionDisplaySum but without Quantity or CurrencyRate.
        ''' </summary>
        Private Function GetConsigPriceExpression() As String
            Dim price As String
            Dim strReturn As String

            If m_operType = TOperType.ReceiveConsignationGiving Then
                If IsPriceInHidden Then
                    price = "PriceOut"
                Else
                    price = "PriceIn"
                End If
            Else
                price = "PriceOut"
            End If

            ' The before-tax and after-tax branches give a discounted unit price. The fallback
            ' gives the undiscounted unit price.
            Select Case discountMode
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    ' Example: price 10, Discount 20 gives 10 - 2 = 8 before tax; the after-tax
                    ' form gives 10 - 10 * 20 / 120 ≈ 8.33.
                    strReturn = String.Format("({0} - ({0} * (Discount / 100)))", price)

                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    strReturn = String.Format("({0} - ({0} * (Discount / (100 + Discount))))", price)

                Case Else
                    strReturn = String.Format("{0}", price)
            End Select

            Return strReturn
        End Function

        ''' <summary>
        ''' Sums Quantity times the RecalculatePrice result over the rows before index that hold the
        ''' same good; UpdatePrices uses it to blend earlier rows of the good into the average
        ''' price. An index of 0 or less gives 0.
        ''' </summary>
        Private Function GoodSumInOperation(index As Integer, goodID As Integer) As Double
            Dim qttyGood As Double
            Dim priceInGood As Double
            Dim currencyRateGood As Double
            Dim discountGood As Double
            Dim sumGoodInOperation As Double = 0.0

            If index <= 0 Then Return sumGoodInOperation

            For tempIndex As Integer = 0 To index - 1
                If CInt(OperationTable.Rows(tempIndex).Item("GoodID")) = goodID Then
                    qttyGood = OperationTable.Rows(tempIndex).Item("Quantity")
                    priceInGood = OperationTable.Rows(tempIndex).Item("PriceIn")
                    currencyRateGood = OperationTable.Rows(tempIndex).Item("CurrencyRate")
                    discountGood = OperationTable.Rows(tempIndex).Item("Discount")
                    sumGoodInOperation += qttyGood * RecalculatePrice(priceInGood, currencyRateGood, discountGood)
                End If
            Next

            Return sumGoodInOperation
        End Function

        ''' <summary>
        ''' Adds up Quantity of the rows before index with the same good, each in its own measure;
        ''' UpdatePrices scales the total by the current row's Ratio. An index of 0 or less gives 0.
        ''' </summary>
        Private Function GoodQttyInOperation(index As Integer, goodID As Integer) As Double
            Dim goodQtty As Double = 0.0
            Dim qttyGood As Double

            If index <= 0 Then Return goodQtty

            For tempIndex As Integer = 0 To index - 1
                If CInt(OperationTable.Rows(tempIndex).Item("GoodID")) = goodID Then
                    qttyGood = OperationTable.Rows(tempIndex).Item("Quantity")
                    goodQtty += qttyGood
                End If
            Next

            Return goodQtty
        End Function
#End Region

    End Class


End Namespace
