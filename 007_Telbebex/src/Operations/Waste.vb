Imports System.Data
Imports System.Globalization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Resources

Namespace Operations
''' <summary>
''' Stock write-off document. Quantities leave the store (sign -1), and rows are valued at purchase
''' price and purchase VAT.
''' </summary>
Public Class Waste : Inherits Telbebex.Operations.operations
#Region "Constructors"
    ''' <summary>
    ''' Creates the instance of the class Waste associated with two databases and the current configuration
    ''' </summary>
    ''' <param name="dbApp">The Database to which the new operation belongs</param>
    ''' <param name="dbRepl">The Database for replication of the new operation</param>
    ''' <param name="currentConfig">The current configuration</param>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration)
        MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)

        m_operType = TOperType.Waste
        calculationPrice = "PriceIn"
        calculationVAT = "VatIn"
        m_operSign = -1

        ' No payment is taken, discounts and price rules are off, and lots are split only when lot
        ' tracking is active.
        operOptions.HasPayment = False
        operOptions.SplitLots = IsLotsActive
        operOptions.ReadOnlyLots = True
        operOptions.PaintQtty = True
        operOptions.DoNotApplyDiscount = True
        operOptions.ApplyPriceRules = False
    End Sub
#End Region


    ''' <summary>
    ''' Fills the update table for writing and reading
    ''' </summary>
    ''' <param name="rowIndex">Row index of the column to be updated</param>
    ''' <remarks>The method analyzes the operation type and open mode 
    ''' and puts the data from current column in Update table</remarks>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        ' Queues the store changes for one row: a positive quantity returns stock, a negative one
        ' takes it. Moving the row to another store or good returns the whole original quantity
        ' and takes the whole new one. Otherwise only the difference is taken.
        Dim newQtty, oldQtty, currentStoreQtty, quanRest As Double
        Dim currentLot As String
        Dim newLot As New StoreRow
        Dim goodID, oldGoodID As Integer
        Dim goodN, oldGoodN As String
        Dim dbRowState As DataRowState
        Dim lotPrice, oldLotPrice, ratio, oldRatio As Double
        Dim currentLotID, oldLotID As Integer

        goodID = CInt(OperationTable.Rows(rowIndex)("GoodID"))
        goodN = CStr(OperationTable.Rows(rowIndex)("Name"))
        ratio = CDbl(OperationTable.Rows(rowIndex)("Ratio"))
        oldQtty = 0.0
        ' Converted to base units with the row ratio, so 2 packs of ratio 6 give 12.
        newQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * ratio
        currentStoreQtty = CDbl(OperationTable.Rows(rowIndex)("StoreQuantity"))

        ' Without lots, a change is detected by store and good only. The lot branch below also
        ' compares lot name, price and ID.
        If Not IsLotsActive Then
            dbRowState = OperationTable.Rows(rowIndex).RowState
            Select Case dbRowState
                Case DataRowState.Added
                    ' A new row takes its whole quantity.
                    quanRest = newQtty

                Case DataRowState.Modified
                    oldGoodID = CInt(OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))
                    oldGoodN = CStr(OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))
                    oldRatio = CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                    oldQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * oldRatio

                    ' Outside edit mode quanRest stays 0, so the final entry below carries no
                    ' change.
                    If m_operState = Common.CommonModule.TOperationState.Edit Then
                        If originalObjectID <> ObjectID OrElse goodID <> oldGoodID Then
                            ' Add the quantity for the updated row to the update table
                            ' This quantity will be to the storage quantity( and returned to the storage)

                            newLot.rowIndex = rowIndex
                            newLot.objectID = originalObjectID
                            newLot.goodID = oldGoodID
                            newLot.goodName = oldGoodN
                            newLot.qttyToUpdate = oldQtty
                            newLot.storeQtty = currentStoreQtty
                            newLot.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original))
                            FillUpdateTable(newLot)

                            quanRest = newQtty
                        Else
                            ' Same store and same good, so only the change is taken. Editing 5 to
                            ' 8 queues -3, and 8 to 5 queues +3.
                            quanRest = newQtty - oldQtty
                        End If
                    End If

                Case DataRowState.Unchanged
                    ' An unchanged row only matters when the document's store changed. Its whole
                    ' quantity then goes back to the original store and is taken from the new one;
                    ' otherwise nothing moves.
                    If m_operState = Common.CommonModule.TOperationState.Edit AndAlso originalObjectID <> ObjectID Then
                        newLot.rowIndex = rowIndex
                        newLot.objectID = originalObjectID
                        newLot.goodID = goodID
                        newLot.goodName = goodN
                        newLot.qttyToUpdate = newQtty
                        newLot.storeQtty = currentStoreQtty
                        newLot.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))
                        FillUpdateTable(newLot)

                        quanRest = newQtty
                    End If

            End Select

            ' Deals the current column and write the new rows
            newLot.rowIndex = rowIndex
            ' Always queued for the current store, after any return entry above.
            newLot.objectID = ObjectID
            newLot.goodID = goodID
            newLot.goodName = goodN
            newLot.qttyToUpdate = -quanRest
            newLot.storeQtty = currentStoreQtty
            newLot.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))
            FillUpdateTable(newLot)

            ' The lot branch below does not run when lots are inactive.
            Return
        End If

        ' Lot price is the purchase price per base unit, so PriceIn 12 with ratio 6 gives 2. A
        ' zero ratio leaves PriceIn as it is, to avoid dividing by zero.
        If CDbl(OperationTable.Rows(rowIndex)("Ratio")) <> 0.0 Then
            lotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn")) / CDbl(OperationTable.Rows(rowIndex)("Ratio"))
        Else
            lotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn"))
        End If


        currentLot = CStr(OperationTable.Rows(rowIndex)("LotName"))
        currentLotID = CInt(OperationTable.Rows(rowIndex)("LotID"))
        ' Starts equal, so rows that are not Modified never count as a price change.
        oldLotPrice = lotPrice
        Select Case OperationTable.Rows(rowIndex).RowState
            Case DataRowState.Added
                quanRest = newQtty

            Case DataRowState.Modified
                oldGoodID = CInt(OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))
                oldGoodN = CStr(OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))
                oldRatio = CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                oldQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * oldRatio

                Dim tmpLot As String = CStr(OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original))
                oldLotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original))
                If oldRatio <> 0.0 Then
                    oldLotPrice = oldLotPrice / oldRatio
                End If
                oldLotID = CInt(OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original))
                If m_operState = Common.CommonModule.TOperationState.Edit Then
                    ' A change of store, good, lot name, lot price or lot ID returns the whole
                    ' original quantity to the original lot and takes the new quantity in full.
                    If originalObjectID <> ObjectID OrElse goodID <> oldGoodID OrElse tmpLot <> currentLot OrElse oldLotPrice <> lotPrice OrElse oldLotID <> currentLotID Then
                        ' Add the quantity for the updated row to the update table
                        ' This quantity will be to the storage quantity( and returned to the storage)
                        newLot.rowIndex = rowIndex
                        newLot.objectID = originalObjectID
                        newLot.goodID = oldGoodID
                        newLot.goodName = oldGoodN
                        newLot.qttyToUpdate = oldQtty
                        newLot.lotName = tmpLot
                        newLot.lotPrice = oldLotPrice
                        newLot.lotID = oldLotID
                        newLot.storeQtty = currentStoreQtty
                        newLot.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original))
                        FillUpdateTable(newLot)

                        quanRest = newQtty
                    Else
                        quanRest = newQtty - oldQtty
                    End If
                End If

            Case DataRowState.Unchanged
                ' Same rule as without lots: an unchanged row moves only when the store changed.
                If m_operState = Common.CommonModule.TOperationState.Edit AndAlso originalObjectID <> ObjectID Then
                    newLot.rowIndex = rowIndex
                    newLot.objectID = originalObjectID
                    newLot.goodID = goodID
                    newLot.goodName = goodN
                    newLot.qttyToUpdate = newQtty
                    newLot.lotName = currentLot
                    newLot.lotPrice = lotPrice
                    newLot.lotID = currentLotID
                    newLot.storeQtty = currentStoreQtty
                    newLot.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))
                    FillUpdateTable(newLot)

                    quanRest = newQtty
                End If
        End Select
        ' Deals the current row and write the new rows
        newLot.rowIndex = rowIndex
        newLot.objectID = ObjectID
        newLot.goodID = goodID
        newLot.goodName = goodN
        newLot.qttyToUpdate = -quanRest
        newLot.lotName = currentLot
        newLot.lotPrice = lotPrice
        newLot.lotID = currentLotID
        newLot.storeQtty = currentStoreQtty
        newLot.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))

        FillUpdateTable(newLot)
    End Sub

    ''' <summary>
    ''' Calculates total sum value of current row
    ''' </summary>
    ''' <returns>Expression for calculate total sum of row</returns>
    ''' <remarks>Expression differences by used discount mode</remarks>
    Protected Overrides Function GetExpressionRowSum() As String
        ' Discount is ignored in every mode: Quantity * CurrencyRate * PriceIn, so 4 * 1.95 * 10 =
        ' 78.
        Select Case discountMode
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return "Quantity" & " * " & "CurrencyRate" & " * " & "PriceIn"
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return "Quantity" & " * " & "CurrencyRate" & " * " & "PriceIn"
            Case Else
                Return "Quantity" & " * " & "CurrencyRate" & " * " & "PriceIn"
        End Select
    End Function

    ''' <summary>
    ''' Calculates displayed sum value of current row
    ''' </summary>
    ''' <returns>Expression for calculate displayed sum of row</returns>
    ''' <remarks>Expression differences by used discount mode</remarks>
    Protected Overrides Function GetExpressionDisplaySum() As String
        ' PriceIn shows price-in without vat
        Dim priceData As String

        ' The price column shown follows IsPriceInHidden. GetExpressionDisplayVAT makes the same
        ' choice for VAT.
        If IsPriceInHidden Then
            priceData = "PriceOut"
        Else
            priceData = "PriceIn"
        End If

        ' No currency rate is applied to the displayed sum. None takes Discount as a percent of
        ' the price, so 100 with 10 shows 90. Subtract treats the price as already including the
        ' discount: 110 with 10 gives 110 - 110*10/110 = 100. Any other mode shows the
        ' undiscounted price.
        Select Case discountMode
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return ("Quantity * " & "(" & priceData & " - (" & priceData & " * (" & "Discount" & " / " & "100" & ")" & ")" & ")")
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return ("Quantity * " & "(" & priceData & " - (" & priceData & " * (" & "Discount" & " / " & "(100 + Discount" & ")" & ")" & ")" & ")")
            Case Else
                Return "Quantity" & " * " & priceData
        End Select
    End Function

    ''' <summary>
    ''' Calculates totally VAT value of current row
    ''' </summary>
    ''' <returns>Expression for calculate total VAT of row</returns>
    Protected Overrides Function GetExpressionVATSum() As String
        ' The enum name is used as a column name inside the expression, so it has to match a
        ' column of the operation table.
        Return "Quantity * CurrencyRate * " & EnVATType.VATIn.ToString
    End Function

    ''' <summary>
    ''' Calculates displayed VAT value of current row
    ''' </summary>
    ''' <returns>Expression for calculate displayed VAT of row</returns>
    ''' <remarks>Expression differences by used discount mode</remarks>
    Protected Overrides Function GetExpressionDisplayVAT() As String
        If IsPriceInHidden Then
            Return "Quantity * " & EnVATType.VATOut.ToString
        Else
            Return "Quantity * " & EnVATType.VATIn.ToString
        End If

    End Function

    ''' <summary>
    ''' Gets the dependent columns
    ''' </summary>
    ''' <returns>String array, which contains the columns that depend on the cell changes, made by user</returns>
    Public Overrides Function GetSpecificColumns() As String()
        Return New String() {"PriceIn"}
    End Function

    ''' <summary>
    ''' Fills the special serialization file name
    ''' </summary>
    Friend Overrides Function GetSerializationFileName() As String
        Return "WasteForm"
    End Function

    ''' <summary>
    ''' Gets the string with the Help keyword for the current form
    ''' </summary>
    ''' <returns>String - the help keyword</returns>
    Public Overrides Function GetHelpKeyword() As String
        ' A new document and any unlisted state share the same help keyword.
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                Return Telbebex.Resources.Dictionary.GetResource("strNewWasteCaption")
            Case TOperationState.Edit
                Return Dictionary.GetResource("strHelpEditWaste")
            Case Else
                Return Dictionary.GetResource("strNewWasteCaption")
        End Select
    End Function
    ''' <summary>
    ''' Gets the operation caption
    ''' </summary>
    ''' <returns>String, which represents the operation caption</returns>
    Public Overrides Function GetCaptionText() As String
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                Return Dictionary.GetResource("strWasteOp")
            Case TOperationState.Edit
                ' The document number is padded to ten digits, so 42 becomes "0000000042". The
                ' date uses the short date pattern of SystemDTFI.
                Return Dictionary.GetResource("strEditWasteCaption") & " " & Dictionary.GetResource("strNo") & _
                    Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI)
            Case Else
                Return Dictionary.GetResource("strWasteOp")
        End Select
    End Function

    ''' <summary>
    ''' Gets the string with the tooltip for the current form
    ''' </summary>
    ''' <returns>String - the form tooltip</returns>
    Public Overrides Function GetFormText() As String
        Return Dictionary.GetResource("strWasteTooltip")
    End Function

    ''' <summary>
    ''' Gets the Icon for the current operation
    ''' </summary>
    ''' <returns>Icon</returns>
    Public Overrides Function GetOperationIcon() As Icon
        Return CType(RM.GetObject("IconWaste", CultureInfo.InvariantCulture), Icon)
    End Function

    ''' <summary>
    ''' Gets the read-only columns
    ''' </summary>
    ''' <returns>String array, which contains the columns that should not be modified by the user</returns>
    Public Overrides Function GetReadOnlyColumns() As String()
        Dim readOnlyColumns As New List(Of String)

        ' PriceIn cannot be edited here. When lots are active LotName is read-only too, matching
        ' ReadOnlyLots.
        readOnlyColumns.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "PriceIn", _
                                               "StoreQuantity"})

        If IsLotsActive Then
            readOnlyColumns.Add("LotName")
        End If

        Return readOnlyColumns.ToArray
    End Function

    ''' <summary>
    ''' Returns a condition that is true when PriceIn exceeds the discounted sell price, using the
    ''' same discount rules as the displayed sum. PriceIn 95, PriceOut 100 and Discount 10 under
    ''' None give 95 &gt; 90, which is true.
    ''' </summary>
    Protected Overrides Function GetExpressionPaintPrice() As String
        ' PriceIn shows price-in without vat
        Select Case discountMode
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return ("PriceIn" & " > " & "(" & "PriceOut" & " - (" & "PriceOut" & " * (" & "Discount" & " / " & "100" & ")" & ")" & ")")
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return ("PriceIn" & " > " & "(" & "PriceOut" & " - (" & "PriceOut" & " * (" & "Discount" & " / " & "(100 + Discount" & ")" & ")" & ")" & ")")
            Case Else
                Return "PriceIn" & " > " & "PriceOut"
        End Select
    End Function
End Class
End Namespace
