' Defines the refund document operation, compiled only into the builds named in the condition. The
' constructor fixes the operation type, a positive sign, payment support and the PriceOut and
' VatOut calculation columns. The overrides supply the caption, help keyword, lot default and the
' expression strings for row sums, displayed sums, VAT sums and price highlighting. FillQuantity
' turns one OperationTable row into one or two StoreRow entries for FillUpdateTable. It compares
' the row's Original and current versions, so an edited document books only the difference or
' reverses the old quantity and books the new one. The lot path runs only when lots are active and
' adds lot name, id and unit purchase price to the same entries.
#If (STORE = 1) Or (STOREUPMARKET = 1) Or (PRODUCTION = 1) Or (STOREPROF = 1) Or (SERVICE = 1) Then
Imports Telbebex.Data
Imports Telbebex.Common
Imports Telbebex.Resources

Namespace Operations
Public Class Refund
    Inherits operations

#Region "Constructors"

    ''' <summary>
    ''' Creates new instance from <see cref="Refund"/>
    ''' </summary>
    ''' <param name="dbApp">Application database connection.</param>
    ''' <param name="dbRepl">Replication database connection.</param>
    ''' <param name="currentConfig">Program configuration.</param>
    Public Sub New(dbApp As Database, dbRepl As Database, currentConfig As Setup.Configuration)

        ' PriceOut is handed to the base as the discounted price, the same column that every sum
        ' expression below discounts.
        MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.DiscountedPrice.PriceOut)
        OperType = CommonModule.TOperType.Refund
        m_operSign = 1
        ' Quantities are not painted, and the operation carries a payment step, which
        ' RefundForm.ShowPaymentDialog extends.
        operOptions.PaintQtty = False
        operOptions.HasPayment = True

        ' Column names for price and VAT calculation; both point at the sale-side columns.
        calculationPrice = "PriceOut"
        calculationVAT = "VatOut"
    End Sub
#End Region

#Region "Protected"

    ''' <summary>
    ''' Fills the quantity.
    ''' </summary>
    ''' <param name="rowIndex">Index of the row.</param>
    Protected Overrides Sub FillQuantity(rowIndex As Integer)
        Dim prevGoodID As Integer
        Dim newLotName, prevLotName, prevGoodName As String
        Dim newLotID, prevLotID As Integer
        Dim prevLotPrice As Double
        Dim prevQtty As Double
        Dim rowState As DataRowState
        ' The same storeItem is refilled before each FillUpdateTable call, so every field an entry
        ' needs is set again each time; the non-lot path never sets the lot fields.
        Dim storeItem As StoreRow = New StoreRow

        ' Each call handles one row and may emit up to two StoreRow entries: a reversal for the
        ' object or good the row used to point at, and the entry for its current values.
        ' Quantities are in base units, e.g. Quantity 3 with Ratio 12 gives currentQtty 36.
        Dim currentGoodID As Integer = OperationTable.Rows(rowIndex)("GoodID")
        Dim currentGoodName As String = OperationTable.Rows(rowIndex)("Name")
        Dim ratio As Double = OperationTable.Rows(rowIndex)("Ratio")
        prevQtty = 0
        ' Current quantity is multiplied by Ratio. The Original quantity read later is multiplied by the original Ratio.
        Dim currentQtty As Double = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * ratio
        Dim storeQtty As Double = OperationTable.Rows(rowIndex)("StoreQuantity")
        Dim qttyToUpdate As Double
        Dim currencyRate As Double

        ' Without lots, stock is tracked per object and good only, so only those and the quantity
        ' are compared, and the method returns after its final entry.
        If Not IsLotsActive Then
            rowState = OperationTable.Rows(rowIndex).RowState
            Select Case rowState
                Case DataRowState.Added
                    ' A new row books its whole quantity.
                    qttyToUpdate = currentQtty
                Case DataRowState.Modified
                    prevGoodID = OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original)
                    prevGoodName = OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original)
                    prevQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                    ' Outside Edit state a modified row leaves qttyToUpdate at 0, so the final
                    ' entry carries no quantity change.
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        If originalObjectID = ObjectID AndAlso currentGoodID = prevGoodID Then
                            ' Same object and good: only the delta is booked, e.g. Quantity 2 to 3
                            ' at Ratio 12 gives 36 - 24 = 12.
                            qttyToUpdate = currentQtty - prevQtty
                        Else
                            ' Object or good changed: the original quantity is taken back from the
                            ' original object and good, and the final entry books the full current
                            ' quantity, e.g. -24 on the old pair and +36 on the new.
                            storeItem.rowIndex = rowIndex
                            storeItem.objectID = originalObjectID
                            storeItem.goodID = prevGoodID
                            storeItem.goodName = prevGoodName
                            storeItem.qttyToUpdate = -prevQtty
                            storeItem.storeQtty = storeQtty
                            storeItem.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original), CommonModule.GoodType)
                            FillUpdateTable(storeItem)
                            qttyToUpdate = currentQtty
                        End If
                    End If
                Case DataRowState.Unchanged
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        ' An unchanged row in an edited document still moves its whole quantity
                        ' when the document's object changed, because the row itself records no
                        ' change.
                        If originalObjectID <> ObjectID Then
                            storeItem.rowIndex = rowIndex
                            storeItem.objectID = originalObjectID
                            storeItem.goodID = currentGoodID
                            storeItem.goodName = currentGoodName
                            storeItem.qttyToUpdate = -currentQtty
                            storeItem.storeQtty = storeQtty
                            storeItem.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"), CommonModule.GoodType)
                            FillUpdateTable(storeItem)
                            qttyToUpdate = currentQtty
                        End If
                    End If
            End Select
            'Inserts the changed row
            storeItem.rowIndex = rowIndex
            ' The final entry targets the current ObjectID and good; with qttyToUpdate at 0 it
            ' still carries storeQtty and GoodType.
            storeItem.objectID = ObjectID
            storeItem.goodID = currentGoodID
            storeItem.goodName = currentGoodName
            storeItem.qttyToUpdate = qttyToUpdate
            storeItem.storeQtty = storeQtty
            storeItem.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"), CommonModule.GoodType)
            FillUpdateTable(storeItem)
            Exit Sub
        End If

        'LOTS
        'Gets the current row information
        Dim newLotPriceIn As Double = CDbl(OperationTable.Rows(rowIndex)("PriceIn")) / ratio
        currencyRate = OperationTable.Rows(rowIndex)("CurrencyRate")
        'Recalculates prices
        newLotPriceIn = RecalculatePrice(newLotPriceIn, currencyRate, 0)
        newLotName = OperationTable.Rows(rowIndex)("LotName")
        newLotID = OperationTable.Rows(rowIndex)("LotID")
        ' Defaulted to the new price so prevLotPrice holds a value on every path, though only the
        ' Modified branch reads it.
        prevLotPrice = newLotPriceIn

        'Gets current row state
        rowState = OperationTable.Rows(rowIndex).RowState

        ' Check inserted, modified or unchanged values
        Select Case rowState
            Case DataRowState.Added
                'If insert new row
                qttyToUpdate = currentQtty

            Case DataRowState.Modified
                'If the row is modified
                'Gets the previous values of the row and updates the corresponding row
                prevGoodID = OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original)
                prevGoodName = OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original)
                prevQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                prevLotName = OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original)

                ' The Original PriceIn is divided by the original Ratio and recalculated with the
                ' row's original CurrencyRate.
                prevLotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original)) / CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                prevLotID = OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original)
                'Recalculates prices
                prevLotPrice = RecalculatePrice(prevLotPrice, CDbl(OperationTable.Rows(rowIndex)("CurrencyRate", DataRowVersion.Original)), 0)

                ' Any difference in object, good, lot name, lot id or recalculated price means a
                ' different stock lot. Prices are compared exactly as Doubles. In that case the
                ' old lot is reversed in full rather than adjusted.
                If m_operState = Common.CommonModule.TOperationState.Edit Then
                    'if the lots does not match
                    If originalObjectID <> ObjectID _
                        OrElse currentGoodID <> prevGoodID _
                        OrElse prevLotName <> newLotName _
                        OrElse prevLotPrice <> newLotPriceIn _
                        OrElse prevLotID <> newLotID Then
                        'Sets the previous lot to the store table
                        storeItem.rowIndex = rowIndex
                        ' The reversal uses the original object, good and lot values, so stock
                        ' returns to the lot the row was first booked against.
                        storeItem.objectID = originalObjectID
                        storeItem.goodID = prevGoodID
                        storeItem.goodName = prevGoodName
                        storeItem.qttyToUpdate = -prevQtty
                        storeItem.lotName = prevLotName
                        storeItem.lotPrice = prevLotPrice
                        storeItem.lotID = prevLotID
                        storeItem.storeQtty = storeQtty
                        storeItem.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original), CommonModule.GoodType)
                        FillUpdateTable(storeItem)
                        'Inserts the new lot for that row
                        qttyToUpdate = currentQtty
                    Else
                        'Updates quantity of the record
                        qttyToUpdate = currentQtty - prevQtty
                    End If
                End If

            ' Unlike the non-lot path, this branch does not check for Edit state; it reacts only
            ' to a change of the document's object and moves the row's full quantity with its
            ' current lot values.
            Case DataRowState.Unchanged
                'If the row is imported
                'Sets the new lot
                If originalObjectID <> ObjectID Then
                    storeItem.rowIndex = rowIndex
                    storeItem.objectID = originalObjectID
                    storeItem.goodID = currentGoodID
                    storeItem.goodName = currentGoodName
                    storeItem.qttyToUpdate = -currentQtty
                    storeItem.lotName = newLotName
                    storeItem.lotPrice = newLotPriceIn
                    storeItem.lotID = newLotID
                    storeItem.storeQtty = storeQtty
                    storeItem.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"), CommonModule.GoodType)
                    FillUpdateTable(storeItem)
                    qttyToUpdate = currentQtty
                End If
        End Select

        'Insert the changed rows
        storeItem.rowIndex = rowIndex
        ' The final entry carries the current lot values. For a Modified row outside Edit state,
        ' or an Unchanged row on the same object, qttyToUpdate is still 0.
        storeItem.objectID = ObjectID
        storeItem.goodID = currentGoodID
        storeItem.goodName = currentGoodName
        storeItem.qttyToUpdate = qttyToUpdate
        storeItem.lotName = newLotName
        storeItem.lotPrice = newLotPriceIn
        storeItem.lotID = newLotID
        storeItem.storeQtty = storeQtty
        storeItem.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"), CommonModule.GoodType)
        FillUpdateTable(storeItem)
    End Sub

#End Region

#Region "Public"

    ''' <summary>
    ''' Gets the caption text.
    ''' </summary>
    ''' <returns>Caption text.</returns>
    Public Overrides Function GetCaptionText() As String
        ' New and Import share the plain caption; Edit appends the number and short date, e.g.
        ' document 42 shows as 0000000042 followed by m_docDate formatted with SystemDTFI.
        Select Case OperState
            Case CommonModule.TOperationState.New, CommonModule.TOperationState.Import
                GetCaptionText = Dictionary.GetResource("strRefund")
            Case CommonModule.TOperationState.Edit
                GetCaptionText = Dictionary.GetResource("strEditRefundCaption") _
                    & " " & Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") _
                    & " / " & m_docDate.ToString("d", CommonModule.SystemDTFI)
            Case Else
                GetCaptionText = Dictionary.GetResource("strRefund")
        End Select
    End Function

    ''' <summary>
    ''' The displayed sum omits CurrencyRate except in fiscal-device mode, which always multiplies
    ''' by it and applies Discount as a plain percentage.
    ''' </summary>
    Protected Overrides Function GetExpressionDisplaySum() As String
        ' calcDiscount is fixed to PriceOut, so both formatted expressions read that column.
        Dim calcDiscount As String = "PriceOut"
        Select Case calcMode
            Case CalculationMode.FiscalDevices
                Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
            Case Else
                Select Case discountMode
                    ' Discount as a percentage off the price: PriceOut 100 with Discount 10 gives
                    ' 100 - 10 = 90 per unit.
                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", calcDiscount)
                    ' Discount treated as contained in the price: PriceOut 110 with Discount 10
                    ' gives 110 - 110 * 10 / 110 = 100.
                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", calcDiscount)
                    Case Else
                        ' Other discount methods ignore the Discount column.
                        Return String.Format("Quantity * {0}", calcDiscount)
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Per-row VAT without currency conversion; EnVatType.VATOut.ToString yields the enum member
    ''' name, which is used as the column name.
    ''' </summary>
    Protected Overrides Function GetExpressionDisplayVAT() As String
        Return "Quantity * " & EnVatType.VATOut.ToString
    End Function

    ''' <summary>
    ''' The discount rules match GetExpressionDisplaySum, but every branch also multiplies by the
    ''' row's CurrencyRate.
    ''' </summary>
    Protected Overrides Function GetExpressionRowSum() As String
        Select Case calcMode
            Case CalculationMode.FiscalDevices
                Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
            Case Else
                Select Case discountMode
                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                    Case Else
                        Return "Quantity * CurrencyRate * PriceOut"
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Boolean expression, true when the unit purchase price exceeds the sale price after the same
    ''' discount rule. For example, PriceIn 95 against PriceOut 100 with a 10% excluded-VAT discount
    ''' (90) is true.
    ''' </summary>
    Protected Overrides Function GetExpressionPaintPrice() As String
        Select Case discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
            Case Else
                Return "PriceIn > PriceOut"
        End Select
    End Function

    ''' <summary>
    ''' Unlike GetExpressionDisplayVAT, this VAT sum is converted by CurrencyRate.
    ''' </summary>
    Protected Overrides Function GetExpressionVATSum() As String
        Return "Quantity * CurrencyRate * " & EnVatType.VATOut.ToString
    End Function

    ''' <summary>
    ''' Gets the text for the form.
    ''' </summary>
    ''' <returns>Form text.</returns>
    Public Overrides Function GetFormText() As String
        Return Dictionary.GetResource("strRefund")
    End Function

    ''' <summary>
    ''' Gets the help keyword.
    ''' </summary>
    ''' <returns>Help keyword.</returns>
    Public Overrides Function GetHelpKeyword() As String
        Select Case OperState
            Case CommonModule.TOperationState.New, CommonModule.TOperationState.Import
                GetHelpKeyword = Dictionary.GetResource("strNewRefundCaption")
            Case CommonModule.TOperationState.Edit
                GetHelpKeyword = Dictionary.GetResource("strHelpEditRefund")
            Case Else
                GetHelpKeyword = Dictionary.GetResource("strNewRefundCaption")
        End Select
    End Function

    ''' <summary>
    ''' Gets the serialization file name.
    ''' </summary>
    ''' <returns>File name.</returns>
    Friend Overrides Function GetSerializationFileName() As String
        Return "RefundForm"
    End Function

    Public Overrides Function GetSpecificColumns() As String()
        ' Refund-specific columns: the sale price and discount that the expressions above read.
        Return {"PriceOut", "Discount"}
    End Function

    ''' <summary>
    ''' Gets the value of a default lot.
    ''' </summary>
    ''' <returns>Lot as string.</returns>
    Public Overrides Function GetDefaultLot() As String
        ' Lot name written into rows whose lot is left blank, through ValidateLotField.
        Return "NA"
    End Function

    ''' <summary>
    ''' Validates the lot field.
    ''' </summary>
    ''' <param name="rowIndex">Index of the row.</param>
    ''' <returns>Result of the base validation.</returns>
    Protected Overrides Function ValidateLotField(rowIndex As Integer) As Boolean
        ' Whitespace-only names count as empty, and a DBNull value also becomes an empty string
        ' through ToString. Either way the default lot is written before base validation, so the
        ' base never sees a blank lot name.
        If OperationTable.Rows(rowIndex)("LotName").ToString.Trim = String.Empty Then
            OperationTable.Rows(rowIndex)("LotName") = GetDefaultLot()
        End If

        Return MyBase.ValidateLotField(rowIndex)
    End Function

#End Region

End Class
End Namespace
#End If
