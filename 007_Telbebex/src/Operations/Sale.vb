' Handles sales: it configures the shared operation for outgoing stock priced from PriceOut and
' VatOut, with payments, price rules, partner-due checks and lot splitting. It builds the
' expression strings for row sums, display sums, VAT and the paint condition, picking a formula by
' calculation mode and discount method. Row validation and FillQuantity run per row. FillQuantity
' reverses the original store effect of edited rows through FillUpdateTable, then subtracts the
' current quantity from the ObjectID store. Save runs automatic production before the base save.
' The touch-screen variant changes how the form clears, which layout file it uses and which help
' keyword it shows.
Imports System.Collections.Generic
Imports Telbebex.WarehousePro
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources

Namespace Operations

Public Class Sale : Inherits operations

    ''' <summary>
    ''' Cached from AllowSaleWithNoPrice in LoadConfiguration; while False, GeneralValidation
    ''' rejects any row whose PriceOut is exactly zero.
    ''' </summary>
    Private isNoPriceSaleEnabled As Boolean
    ''' <summary>
    ''' The kind of sale the caller asked for, such as TouchScreenSales, while OperType stays Sale;
    ''' it drives POS mode, the touch-screen clearing path and the help keyword.
    ''' </summary>
    Private visualOperType As Common.CommonModule.TOperType

    Public Sub New(ByVal dbApp As Data.Database, _
                   ByVal dbRepl As Data.Database, _
                   ByVal currentConfig As Telbebex.Setup.Configuration, _
                   Optional ByVal oType As Common.CommonModule.TOperType = TOperType.Sale)

        MyBase.New(dbApp, dbRepl, currentConfig, Common.CommonModule.DiscountedPrice.PriceOut)

        ' OperType is fixed to Sale whatever oType is, so touch-screen sales share the sale
        ' document and stock logic.
        MyBase.OperType = TOperType.Sale
        Me.visualOperType = oType
        Me.m_operSign = -1

        Me.operOptions.HasPayment = True
        ' Rows are split into lots only when lots are active in this installation.
        Me.operOptions.SplitLots = Me.IsLotsActive
        Me.operOptions.ReadOnlyLots = True
        Me.operOptions.PaintQtty = True
        Me.operOptions.ApplyPriceRules = True
        Me.operOptions.ValidatePartnerDues = True

        ' Column names the base calculations read the price and VAT from.
        Me.calculationPrice = "PriceOut"
        Me.calculationVAT = "VatOut"

        If Me.visualOperType = TOperType.TouchScreenSales Then
            Me.operOptions.POSMode = True
        End If
        Me.displayManager = New Telbebex.WarehousePro.DisplaysDeviceManager(currentConfig)
    End Sub

#Region " Expression methods "

    ''' <summary>
    ''' Marks a row when its purchase price is above the sale price after discount. Example:
    ''' PriceOut 10 and Discount 20 give 8 under the exclude-VAT method, so PriceIn 9 is marked; the
    ''' include-VAT method gives 10 - 10*20/120 = 8.33.
    ''' </summary>
    Protected Overrides Function GetExpressionPaintPrice() As String
        Select Case discountMode
            Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"
            Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                ' In this method Discount is taken out of a gross price, so it is divided by 100 +
                ' Discount rather than by 100.
                Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
            Case Else
                Return "PriceIn > PriceOut"
        End Select
    End Function

    ''' <summary>
    ''' Gives the row amount in base currency through CurrencyRate. PriceAdjust passes to
    ''' GetAmountExpression, whose flag picks the include-VAT form. FiscalDevices always treats
    ''' Discount as a plain percentage. The warehouse branch gives, for Quantity 2, CurrencyRate
    ''' 1.5, PriceOut 10 and Discount 20: 2 * 1.5 * (10 - 2) = 24.
    ''' </summary>
    Protected Overrides Function GetExpressionRowSum() As String
        Select Case Me.calcMode
            Case CalculationMode.PriceAdjust
                Select Case discountMode
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return GetAmountExpression("PriceOut", False)
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return GetAmountExpression("PriceOut", True)
                    Case Else
                        Return "Quantity * CurrencyRate * PriceOut"
                End Select

            Case CalculationMode.FiscalDevices
                Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"

            Case Else
                'Warehouse
                Select Case discountMode
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                End Select
                ' Any other discount method ignores the Discount column.
                Return "Quantity * CurrencyRate * PriceOut"
        End Select
    End Function

    ''' <summary>
    ''' Uses the same formulas as GetExpressionRowSum, but without CurrencyRate, so the shown sum
    ''' stays in the document currency.
    ''' </summary>
    Protected Overrides Function GetExpressionDisplaySum() As String
        Dim field As String = "PriceOut"
        Select Case Me.calcMode
            Case CalculationMode.PriceAdjust
                Select Case discountMode
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return GetAmountExpression(field, False)
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return GetAmountExpression(field, True)
                    ' Other methods take the plain product, as the row sum does.
                    Case Else
                        Return String.Format("Quantity * {0}", field)
                End Select

            Case CalculationMode.FiscalDevices
                Return String.Format("Quantity * {0} * (1 - (Discount / 100))", field)

            Case Else
                Select Case discountMode
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", field)
                    Case Telbebex.Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", field)
                End Select
                Return String.Format("Quantity * {0}", field)
        End Select
    End Function

    Protected Overrides Function GetExpressionVATSum() As String
        ' The enum member's name is used as the column name in the expression.
        Return "Quantity * CurrencyRate * " + EnVATType.VATOut.ToString()
    End Function

    Protected Overrides Function GetExpressionDisplayVAT() As String
        Return "Quantity * " + EnVATType.VATOut.ToString()
    End Function

    ''' <summary>
    ''' For PriceOut, prices without VAT give VAT = price * VATValue * VATFlag. Prices with VAT take
    ''' the VAT share out: 120 at VATValue 0.2 gives 120 - 120/1.2 = 20. When IsFixedPrice is TRUE,
    ''' FixedPrice replaces the computed price. For Bulgaria, Kazakhstan and Albania, the
    ''' VAT-included branch ignores FixedPrice. Any other target price goes to the base class.
    ''' </summary>
    Protected Overrides Function GetFinalVATExpression(ByVal targetPrice As String, ByVal priceExpression As String) As String
        If Not Me.IsVATIncluded Then
            'non VAT prices
            If targetPrice.ToLowerInvariant() = "priceout" Then
                Return "IIF(IsFixedPrice = TRUE, FixedPrice * VATValue * VATFlag, (" & priceExpression & ") * VATValue * VATFlag)"
            Else
                Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
            End If
        Else
            'VAT prices
            If targetPrice.ToLowerInvariant() = "priceout" Then
                If Me.m_config.Country = Common.CommonModule.TCountry.Bulgaria Or Me.m_config.Country = Common.CommonModule.TCountry.Kazakhstan Or Me.m_config.Country = Common.CommonModule.TCountry.Albania Then
                    Return "((" & priceExpression & ") - ((" & priceExpression & ") / (1 + VATValue))) * VATFlag"
                Else
                    Return "IIF(IsFixedPrice = TRUE, ((FixedPrice) - ((FixedPrice) / (1 + VATValue))) * VATFlag,((" & priceExpression & ") - ((" & priceExpression & ") / (1 + VATValue))) * VATFlag)"
                End If
            Else
                Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
            End If
        End If
    End Function


#End Region


#Region " Forms related methods "

    Public Overrides Function GetSpecificColumns() As String()
        ' StoreQuantity is left out of the goods columns when the configuration hides quantities.
        If Me.m_config.HideQuantityInGoods Then
            Return New String() {"PriceOut", "Discount"}
        Else
            Return New String() {"StoreQuantity", "PriceOut", "Discount"}
        End If

    End Function

    Public Overrides Function GetSpecificContextMenuColumn() As System.Collections.Generic.Dictionary(Of Setup.Configuration.TAdditionalColumns, String)
        ' Offers the store-quantity column in the context menu, labelled with the strStoreQtty
        ' resource.
        Return New Dictionary(Of Setup.Configuration.TAdditionalColumns, String) From {{Setup.Configuration.TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty")}}
    End Function

    Public Overrides Function GetSpecificAdditionalColumn() As Setup.Configuration.TAdditionalColumns()
        Return New Setup.Configuration.TAdditionalColumns() {Setup.Configuration.TAdditionalColumns.acStdQuantity}
    End Function

    Friend Overrides Function GetSerializationFileName() As String
        ' The touch-screen form and the standard form save their layouts under different names.
        If IsTouchScreen Then
            Return "TouchScreenNew"
        Else
            Return "SaleForm"
        End If
    End Function

    Public Overrides Function GetHelpKeyword() As String
        ' The touch-screen variant always gets its own keyword; otherwise only Edit gets the
        ' edit-sales keyword.
        Select Case Me.visualOperType
            Case TOperType.TouchScreenSales
                Return Dictionary.GetResource("strTouchScreenToolbar")
            Case Else
                Select Case Me.OperState
                    Case Common.CommonModule.TOperationState.New, Common.CommonModule.TOperationState.Transformation
                        Return Dictionary.GetResource("strSales")
                    Case Common.CommonModule.TOperationState.Edit
                        Return Dictionary.GetResource("strHelpEditSales")
                    Case Else
                        Return Dictionary.GetResource("strSales")
                End Select
        End Select
    End Function

    Public Overrides Function GetFormText() As String
        Return Dictionary.GetResource("strSalesToolbar")
    End Function

    Public Overrides Function GetCaptionText() As String
        Select Case Me.OperState
            Case Common.CommonModule.TOperationState.New, Common.CommonModule.TOperationState.Transformation
                Return Dictionary.GetResource("strSaleOp")
            Case Common.CommonModule.TOperationState.Edit
                ' In Edit, the caption holds the document number padded to ten digits (42 becomes
                ' 0000000042) and the date in short format using SystemDTFI.
                Return Dictionary.GetResource("strEditSaleCaption") & " " & Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", Telbebex.Common.CommonModule.SystemDTFI)
            Case Else
                Return Dictionary.GetResource("strSaleOp")
        End Select
    End Function

    Public Overrides Function GetOperationIcon() As System.Drawing.Icon
        Return CType(RM.GetObject("IconSale", Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
    End Function

#End Region

#Region " Insert new data logic "

    Protected Overrides Sub LoadConfiguration()
        ' The base configuration is loaded first, and then the no-price flag is read from it.
        MyBase.LoadConfiguration()
        Me.isNoPriceSaleEnabled = MyBase.Config.AllowSaleWithNoPrice
    End Sub

    ''' <summary>
    ''' Returns False and fills m_invalidData with the row, column and message of the first rule
    ''' broken. The zero-price check runs for every country. For Russia, a zero quantity is rejected
    ''' only in New, Transformation or Copy state; Discount must be between -100 and 100, and its
    ''' absolute value must not exceed maxDiscount. Success clears m_invalidData. Russian rows never
    ''' reach the base validation, while other countries delegate to it.
    ''' </summary>
    Protected Overrides Function GeneralValidation(ByVal rowIndex As Integer) As Boolean
        Dim tableRow As DataRow = Me.OperationTable.Rows(rowIndex)
        If Not Me.isNoPriceSaleEnabled AndAlso CDbl(tableRow("PriceOut")) = 0.0# Then
            Me.m_invalidData.RowIndex = rowIndex
            Me.m_invalidData.ColumnName = "PriceOut"
            Me.m_invalidData.Message = String.Format(Dictionary.GetResource("strNoPriceSaleError"), tableRow("Name"))
            Return False
        ElseIf MyBase.Config.Country = Common.CommonModule.TCountry.Russia Then
            Dim discount As Double = CDbl(tableRow("Discount"))
            'Validate the discount.
            Select Case Me.m_operState
                Case Telbebex.Common.CommonModule.TOperationState.New, Telbebex.Common.CommonModule.TOperationState.Transformation, Telbebex.Common.CommonModule.TOperationState.Copy
                    If CDbl(tableRow("Quantity")) = 0.0R Then
                        Me.m_invalidData.RowIndex = rowIndex
                        Me.m_invalidData.ColumnName = "Quantity"
                        Me.m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidZeroQtty"), tableRow("Name"))
                        Return False
                    End If
            End Select
            If discount < -100.0# OrElse discount > 100.0# Then
                Me.m_invalidData.RowIndex = rowIndex
                Me.m_invalidData.ColumnName = "Discount"
                Me.m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidDiscount"), tableRow("Name"))
                Return False
            ElseIf Math.Abs(discount) > Me.maxDiscount Then
                Me.m_invalidData.RowIndex = rowIndex
                Me.m_invalidData.ColumnName = "Discount"
                Me.m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidMaxDiscount"), tableRow("Name"))
                Return False
            Else
                Me.m_invalidData.RowIndex = -1
                Me.m_invalidData.ColumnName = String.Empty
                Me.m_invalidData.Message = String.Empty
                Return True
            End If
        Else
            Return MyBase.GeneralValidation(rowIndex)
        End If
    End Function

    Public Overrides Function Save(Optional ByVal isCommitTransaction As Boolean = True) As Boolean

        'savesales
        Me.PerformAutomaticProduction(isCommitTransaction)

        Return MyBase.Save(isCommitTransaction)
    End Function


    ''' <summary>
    ''' Turns one row into store-update rows through FillUpdateTable, with quantities in base units.
    ''' An Added row subtracts its whole quantity. In Edit, a Modified row whose store or good
    ''' changed gives its original quantity back to the original store and good, then subtracts the
    ''' whole new quantity. Otherwise only the difference is subtracted: 5 becoming 8 subtracts 3.
    ''' An Unchanged row moved to another store is added back there and subtracted from ObjectID. In
    ''' any other case temp stays 0, and the final update row carries zero.
    ''' </summary>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)

        Dim temp As Double
        Dim rowsToUpdate As Double
        Dim goodName As String
        Dim lotName As String
        Dim lotPrice As Double
        Dim goodID As Integer
        Dim delta, qttyToUpdate, storeQtty As Double

        Dim easyStoreRow As StoreRow
        easyStoreRow = New StoreRow

        goodID = OperationTable.Rows(rowIndex).Item("GoodID")
        goodName = OperationTable.Rows(rowIndex).Item("Name")
        Dim Ratio = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))

        delta = 0
        ' Document units times Ratio gives base units; 3 boxes with Ratio 12 is 36.
        rowsToUpdate = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * Ratio
        ' The current StoreQuantity is passed along on every update row, including the reversal
        ' rows.
        storeQtty = CDbl(Me.OperationTable.Rows(rowIndex)("StoreQuantity"))
        If Not Me.IsLotsActive Then
            'Lots are not enabled
            Select Case OperationTable.Rows(rowIndex).RowState
                Case DataRowState.Added
                    'Insert new row(the count of already inserted rows is 0).
                    temp = rowsToUpdate
                    'Insert qtty * -1 in Store.

                Case DataRowState.Modified
                    'revert the initial changes.
                    Dim oldGoodID As Integer = CInt(OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))
                    Dim oldGoodName As String = CStr(OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))
                    ' The original quantity is converted to base units with the original Ratio.
                    delta = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))

                    ' Reversing the original only makes sense when an existing saved document is
                    ' being edited.
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        If originalObjectID <> ObjectID OrElse goodID <> oldGoodID Then
                            easyStoreRow.rowIndex = rowIndex
                            easyStoreRow.objectID = originalObjectID
                            easyStoreRow.goodID = oldGoodID
                            easyStoreRow.goodName = oldGoodName
                            easyStoreRow.qttyToUpdate = delta
                            easyStoreRow.storeQtty = storeQtty
                            easyStoreRow.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original))
                            Me.FillUpdateTable(easyStoreRow)
                            temp = rowsToUpdate
                        Else
                            'same doc, same good
                            'Edit of existing row with new quantity
                            'updating only the difference
                            temp = rowsToUpdate - delta
                        End If
                    End If

                Case DataRowState.Unchanged
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        If originalObjectID <> ObjectID Then
                            'revert the changes in the source store.
                            easyStoreRow.rowIndex = rowIndex
                            easyStoreRow.objectID = originalObjectID
                            easyStoreRow.goodID = goodID
                            easyStoreRow.goodName = goodName
                            easyStoreRow.qttyToUpdate = rowsToUpdate
                            easyStoreRow.storeQtty = storeQtty
                            easyStoreRow.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
                            Me.FillUpdateTable(easyStoreRow)
                            temp = rowsToUpdate
                        End If
                    End If

            End Select

            'second row for substract qtty in the current store(ObjectID field) 
            easyStoreRow.rowIndex = rowIndex
            easyStoreRow.objectID = ObjectID
            easyStoreRow.goodID = goodID
            easyStoreRow.goodName = goodName
            ' Negated because a sale takes stock out of the current store.
            easyStoreRow.qttyToUpdate = -(temp)
            easyStoreRow.storeQtty = storeQtty
            easyStoreRow.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
            Me.FillUpdateTable(easyStoreRow)
            Return
        Else
            'LOTS ARE ENABLED

            Dim salePrice As Double
            ' Lot prices are per base unit: PriceIn 24 with Ratio 12 gives 2. A zero Ratio leaves
            ' PriceIn as it is, so there is no division by zero.
            If CDbl(OperationTable.Rows(rowIndex).Item("Ratio")) <> 0 Then
                salePrice = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn")) / CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
            Else
                salePrice = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn"))
            End If

            lotName = CStr(OperationTable.Rows(rowIndex).Item("LotName"))
            Dim lotID As Integer = CInt(OperationTable.Rows(rowIndex).Item("LotID"))
            ' Added and Unchanged rows keep the current price; only Modified rows overwrite it
            ' with the original price.
            lotPrice = salePrice

            Select Case OperationTable.Rows(rowIndex).RowState
                Case DataRowState.Added
                    'Insert new row(the count of already inserted rows is 0).
                    temp = rowsToUpdate

                Case DataRowState.Modified
                    'revert the initial changes.
                    Dim oldGoodID As Integer = CInt(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                    Dim oldGoodName As String = CStr(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                    Dim oldRatio As Double = CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    delta = CDbl(OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original)) * oldRatio
                    Dim oldLotName As String = CStr(Me.OperationTable.Rows(rowIndex).Item("LotName", DataRowVersion.Original))
                    ' Taken from the original PriceIn, per base unit with the original Ratio.
                    lotPrice = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn", DataRowVersion.Original))
                    If oldRatio <> 0 Then
                        lotPrice = lotPrice / oldRatio
                    End If
                    Dim oldLotID As Integer = CInt(OperationTable.Rows(rowIndex).Item("LotID", DataRowVersion.Original))
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        ' In lot mode, any change of store, good, lot name, lot price or lot ID
                        ' counts as a different lot. The original lot gets its whole quantity
                        ' back, and the new lot loses the whole new quantity. A price moving from
                        ' 2 to 2.5 per base unit is enough to trigger this.
                        If originalObjectID <> ObjectID OrElse goodID <> oldGoodID OrElse oldLotName <> lotName OrElse lotPrice <> salePrice OrElse oldLotID <> lotID Then
                            easyStoreRow.rowIndex = rowIndex
                            easyStoreRow.objectID = originalObjectID
                            easyStoreRow.goodID = oldGoodID
                            easyStoreRow.goodName = oldGoodName
                            easyStoreRow.qttyToUpdate = delta
                            easyStoreRow.lotName = oldLotName
                            ' lotPrice holds the original per-unit price here, so the reversal
                            ' lands on the lot the row first took from.
                            easyStoreRow.lotPrice = lotPrice
                            easyStoreRow.lotID = oldLotID
                            easyStoreRow.storeQtty = storeQtty
                            easyStoreRow.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original))
                            Me.FillUpdateTable(easyStoreRow)
                            temp = rowsToUpdate
                        Else
                            'same doc, same good, same lot name
                            'Edit of existing row with new quantity
                            'updating only the difference
                            temp = rowsToUpdate - delta
                        End If
                    End If

                Case DataRowState.Unchanged
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        If originalObjectID <> ObjectID Then
                            'revert the changes in the source store.
                            easyStoreRow.rowIndex = rowIndex
                            easyStoreRow.objectID = originalObjectID
                            easyStoreRow.goodID = goodID
                            easyStoreRow.goodName = goodName
                            easyStoreRow.qttyToUpdate = rowsToUpdate
                            easyStoreRow.lotName = lotName
                            ' The row is unchanged, so its current lot values are the ones that
                            ' were saved.
                            easyStoreRow.lotPrice = salePrice
                            easyStoreRow.lotID = lotID
                            easyStoreRow.storeQtty = storeQtty
                            easyStoreRow.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
                            Me.FillUpdateTable(easyStoreRow)
                            temp = rowsToUpdate
                        End If
                    End If
            End Select

            'second row for substract qtty in the current store(ObjectID field) 
            easyStoreRow.rowIndex = rowIndex
            easyStoreRow.objectID = ObjectID
            easyStoreRow.goodID = goodID
            easyStoreRow.goodName = goodName
            easyStoreRow.qttyToUpdate = -(temp)
            easyStoreRow.lotName = lotName
            ' The subtraction always uses the current per-unit price, so it matches the lot chosen
            ' now.
            easyStoreRow.lotPrice = salePrice
            easyStoreRow.lotID = lotID
            easyStoreRow.storeQtty = storeQtty
            easyStoreRow.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
            Me.FillUpdateTable(easyStoreRow)
            Return
        End If

    End Sub


    ''' <summary>
    ''' StoreQuantity, codes, row numbers and DisplaySum are always read-only; LotName also is when
    ''' lots are active, and PriceOut also is when the configuration forbids changing the sale
    ''' price.
    ''' </summary>
    Public Overrides Function GetReadOnlyColumns() As String()
        Dim lst As New List(Of String)
        lst.AddRange(New String() {"StoreQuantity", "Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum"})

        If Me.IsLotsActive Then
            lst.Add("LotName")
        End If

        If Not Me.m_config.AllowChangeSalePrice Then
            lst.Add("PriceOut")
        End If

        Return lst.ToArray
    End Function

    Public Overrides Sub ClearOperation()
        ' The touch-screen form is reset in place for the next sale: the number goes back to 0,
        ' all tables are cleared, the row counter is reset, one empty row is added and totals are
        ' recalculated.
        If Me.visualOperType = TOperType.TouchScreenSales Then
            Me.m_docNumber = 0
            Me.OperationTable.Clear()
            Me.UpdateTable.Clear()
            If Me.IsLotsActive Then
                Me.m_lotsTable.Clear()
            End If
            If Not Me.m_cashReceipt Is Nothing Then
                Me.m_cashReceipt.Clear()
            End If

            Me.ResetAutoIncrementColumn()
            Me.AddEmptyRow()
            CalculateTotal()
        Else
            MyBase.ClearOperation()
        End If
        ' The source operation type is reset on both paths, so the next sale does not keep a link
        ' to an earlier transformation source.
        MyBase.docSourceOperType = 0
    End Sub

    Protected Overrides Function ValidateAndInsertData(ByVal rowData As OperationData) As Boolean

        ' For Russia, a row with a non-zero quantity is inserted directly without the base checks,
        ' and a zero quantity is refused with False; other countries use the base validation.
        If Config.Country = Common.CommonModule.TCountry.Russia Then
            'Prevent inserting operation with all of the data defined and exit.
            If CDbl(rowData.Quantity) <> 0.0# Then
                Me.InsertOperationData(rowData)
                Return True
            Else
                Return False
            End If
        Else
            Return MyBase.ValidateAndInsertData(rowData)
        End If
    End Function

#End Region

End Class
End Namespace
