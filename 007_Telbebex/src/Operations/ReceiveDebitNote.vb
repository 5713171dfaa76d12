' Implements the received debit note operation on top of the Operations base class. It builds the
' form caption and help keyword from the operation state. It turns each edited document row into
' signed store quantity changes passed to FillUpdateTable. It rewrites purchase prices in the
' goods and store tables according to the lot working method, and it supplies the expression
' strings used for row sums, displayed sums and VAT. A by-sum flag, set in the constructor or
' through BySum, forces the minus sign, stops FillQuantity from producing any store changes, and
' makes the price averaging use zero added quantity.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Setup.Configuration


Namespace Operations
Public Class ReceiveDebitNote : Inherits Operations
    ''' <summary>
    ''' When True, the note adjusts money only. FillQuantity clears UpdateTable instead of moving
    ''' stock, and UpdatePrices averages prices as though no quantity was added.
    ''' </summary>
    Protected m_isBySum As Boolean

    Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, _
            ByVal currentConfig As Setup.Configuration)
        ' Chains to the full constructor with bySum False, so this form always builds a quantity
        ' note with the plus sign.
        Me.New(dbApp, dbRepl, currentConfig, False)
    End Sub

    Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, _
           ByVal currentConfig As Setup.Configuration, ByVal bySum As Boolean)
        ' The base receives DiscountedPrice.PriceIn, so discounts in this operation work on the
        ' purchase price rather than a sale price.
        MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)
        m_operType = TOperType.ReceivedDebitNote
        ' BySumOperation uses Minus sign only
        ' BySumOperation does not have programmaticaly entered Quantity
        Select Case bySum
            Case True
                ' By-sum notes only reduce, so they take the minus sign. Quantity notes add to
                ' stock with the plus sign.
                m_operSign = OperationSign.MinusSign
            Case False
                m_operSign = OperationSign.PlusSign
            Case Else
        End Select
        ' Quantity cells are not painted, and the operation carries a payment.
        operOptions.PaintQtty = False
        operOptions.HasPayment = True
        m_isBySum = bySum
    End Sub

    Public Overrides Function GetCaptionText() As String
        Dim caption As String

        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                caption = GetResource("strReceiveDebitNote")
            Case TOperationState.Edit
                ' The edit caption pads the document number to ten digits, so 42 shows as
                ' "0000000042". It is followed by the date in short date form using SystemDTFI.
                caption = GetResource("strEditReceivedDebitNoteCaption") & " " & GetResource("strNo") & _
                               Format(m_docNumber, "0000000000") & " / " & _
                               m_docDate.ToString("d", SystemDTFI)
            Case Else
                caption = GetResource("strReceiveDebitNote")
        End Select

        Return caption
    End Function

    Friend Overrides Function GetSerializationFileName() As String
        Return "ReceiveDebitNoteForm"
    End Function

    Public Overrides Function GetFormText() As String
        Return GetResource("strNotes")
    End Function

    Public Overrides Function GetHelpKeyword() As String
        Dim helpKeyword As String

        ' New, Copy and any other state give the same keyword, which depends only on m_isBySum.
        ' Edit uses its own keyword whatever the flag is.
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                If m_isBySum Then
                    helpKeyword = GetResource("strReceiveDebitNoteBySum")
                Else
                    helpKeyword = GetResource("strReceiveDebitNote")
                End If

            Case TOperationState.Edit
                helpKeyword = GetResource("strHelpEditReceivedDebitNotes")
            Case Else
                If m_isBySum Then
                    helpKeyword = GetResource("strReceiveDebitNoteBySum")
                Else
                    helpKeyword = GetResource("strReceiveDebitNote")
                End If
        End Select

        Return helpKeyword
    End Function

    Public WriteOnly Property BySum() As Boolean
        Set(ByVal value As Boolean)
            ' Only setting True changes the sign, to minus. Setting False keeps whatever sign the
            ' constructor chose, so a by-sum operation switched back to False stays on the minus
            ' sign.
            m_isBySum = value
            Select Case m_isBySum
                Case True
                    m_operSign = OperationSign.MinusSign
            End Select
        End Set
    End Property

    Public Overrides Function GetSpecificColumns() As String()
        ' Adds PriceIn and Discount to the columns this operation shows beyond the base set.
        Return New String() {"PriceIn", "Discount"}
    End Function

    Public Overrides Function GetDefaultLot() As String
        ' Rows get the lot name "NA" when no lot is chosen.
        Return "NA"
    End Function

    ''' <summary>
    ''' Fills the quantity to update.
    ''' </summary>
    ''' <param name="rowIndex">Edited row index.</param>
    ''' <remarks>Quantity to update is stored in column "QttyToUpdate"
    ''' and is calculated accordingly to the current operation state.
    ''' </remarks>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        ' A by-sum note must not change stock quantities. Any pending store updates are dropped
        ' and nothing is added for this row.
        If m_isBySum Then
            UpdateTable.Rows.Clear()
            Exit Sub
        End If

        ' Row variables
        Dim newQuantity As Double ' = Row.Quantity * Ratio
        Dim usedNewQuantity As Double
        Dim newGoodID As Integer = CInt(OperationTable.Rows(rowIndex).Item("GoodID"))
        Dim newGoodName As String = CStr(OperationTable.Rows(rowIndex).Item("Name"))
        Dim ratio As Double = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
        Dim originalQuantity As Double
        Dim originalGoodID As Integer
        Dim originalGoodName As String
        Dim storeQuantity As Double = CDbl(OperationTable.Rows(rowIndex).Item("StoreQuantity"))

        Dim row As New StoreRow

        originalQuantity = 0
        ' Quantity is stored in the row's unit and multiplied by Ratio to get base units. For
        ' example, 3 packs with a ratio of 12 give 36.
        newQuantity = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * ratio

        If Not Me.IsLotsActive Then ' Lots are not active
            ' QttyToUpdate:
            Select Case OperationTable.Rows(rowIndex).RowState
                Case DataRowState.Added
                    ' A new row adds its whole quantity to the current store.
                    usedNewQuantity = newQuantity

                Case DataRowState.Modified
                    originalGoodID = CInt(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                    originalGoodName = CStr(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                    originalQuantity = CDbl(OperationTable.Rows(rowIndex).Item( _
                                        "Quantity", DataRowVersion.Original)) * _
                                        CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    ' Only Edit produces a quantity for a modified row. In other states
                    ' usedNewQuantity stays 0, and a zero change is still sent for the current
                    ' store below.
                    Select Case m_operState
                        Case TOperationState.Edit
                            ' If the store or the good changed, the old quantity is taken out of
                            ' the original store as a separate update row, and the whole new
                            ' quantity goes to the current store. For example, with an original 30
                            ' and a new 36, the original store gets -30 and the current store gets
                            ' +36.
                            If originalObjectID <> ObjectID OrElse _
                                newGoodID <> originalGoodID Then
                                ' QttyToUpdate from the original store:
                                row.rowIndex = rowIndex
                                row.objectID = originalObjectID
                                row.goodID = originalGoodID
                                row.goodName = originalGoodName
                                row.qttyToUpdate = -originalQuantity
                                row.storeQtty = storeQuantity
                                row.GoodType = CType(CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original)), GoodType)
                                ' Adds a new row in UpdateTable:
                                FillUpdateTable(row)
                                ' QttyToUpdate for the current store:
                                usedNewQuantity = newQuantity
                            Else
                                ' With the same store and good, only the difference is applied.
                                ' With an original 30 and a new 36, the current store gets +6.
                                usedNewQuantity = newQuantity - originalQuantity
                            End If
                    End Select

                Case DataRowState.Unchanged
                    ' An untouched row matters only when the edited document moved to another
                    ' store. Its full quantity is then removed from the old store and added to the
                    ' new one. Otherwise usedNewQuantity stays 0.
                    If m_operState = TOperationState.Edit Then
                        If originalObjectID <> ObjectID Then
                            row.rowIndex = rowIndex
                            row.objectID = originalObjectID
                            row.goodID = newGoodID
                            row.goodName = newGoodName
                            row.qttyToUpdate = -newQuantity
                            row.storeQtty = storeQuantity
                            row.GoodType = CType(CInt(OperationTable.Rows(rowIndex).Item("GoodType")), GoodType)
                            FillUpdateTable(row)
                            usedNewQuantity = newQuantity
                        End If
                    End If
            End Select

            ' UpdateTable for the current store:
            row.rowIndex = rowIndex
            ' Every path except by-sum ends by sending one row for the current store, even when
            ' its quantity change is 0.
            row.objectID = ObjectID
            row.goodID = newGoodID
            row.goodName = newGoodName
            row.qttyToUpdate = usedNewQuantity
            row.storeQtty = storeQuantity
            row.GoodType = CType(CInt(OperationTable.Rows(rowIndex).Item("GoodType")), GoodType)
            FillUpdateTable(row)

        Else ' Lots are active
            ' Price:
            Dim newPriceIn As Double = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn")) / ratio
            Dim originalPriceIn As Double
            Dim newLotname As String
            Dim newLotID As Integer
            Dim originalLotname As String
            Dim originalLotID As Integer
            Dim newDiscount As Double = CDbl(OperationTable.Rows(rowIndex).Item("Discount"))
            Dim currencyRate As Double = CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate"))

            newPriceIn = RecalculatePrice(newPriceIn, currencyRate, newDiscount)

            newLotname = CStr(OperationTable.Rows(rowIndex).Item("LotName"))
            newLotID = CInt(OperationTable.Rows(rowIndex).Item("LotID"))
            ' Seeds the original price with the new one so it has a value outside the Modified
            ' branch. The Modified branch overwrites it with the row's own original values.
            originalPriceIn = newPriceIn
            ' QttyToUpdate:
            Select Case OperationTable.Rows(rowIndex).RowState
                Case DataRowState.Added
                    usedNewQuantity = newQuantity

                Case DataRowState.Modified
                    originalGoodID = CInt(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                    originalGoodName = CStr(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                    originalQuantity = CDbl(OperationTable.Rows(rowIndex).Item( _
                                                      "Quantity", DataRowVersion.Original)) * _
                                                      CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    originalLotname = CStr(OperationTable.Rows(rowIndex).Item( _
                                                     "LotName", DataRowVersion.Original))
                    originalPriceIn = CDbl(OperationTable.Rows(rowIndex).Item( _
                                                     "PriceIn", DataRowVersion.Original)) / _
                                                     CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    originalLotID = CInt(OperationTable.Rows(rowIndex).Item( _
                                                    "LotID", DataRowVersion.Original))
                    Dim originalDiscount As Double = CDbl(OperationTable.Rows(rowIndex).Item( _
                                                      "Discount", DataRowVersion.Original))
                    ' The original price is recalculated with the row's original currency rate.
                    originalPriceIn = RecalculatePrice(originalPriceIn, CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate", DataRowVersion.Original)), originalDiscount)
                    Select Case m_operState
                        Case TOperationState.Edit
                            ' In the lot branch, a change of store, good, lot name, unit price or
                            ' lot ID moves the whole quantity. The old quantity is reversed with
                            ' the old lot data, and the full new quantity is added. Only when all
                            ' five match is the difference used.
                            If originalObjectID <> ObjectID OrElse _
                                newGoodID <> originalGoodID OrElse _
                                originalLotname <> newLotname OrElse _
                                originalPriceIn <> newPriceIn OrElse _
                                originalLotID <> newLotID Then
                                ' QttyToUpdate from the original store:
                                row.rowIndex = rowIndex
                                row.objectID = originalObjectID
                                row.goodID = originalGoodID
                                row.goodName = originalGoodName
                                row.qttyToUpdate = -originalQuantity
                                row.lotName = originalLotname
                                row.lotPrice = originalPriceIn
                                row.lotID = originalLotID
                                row.storeQtty = storeQuantity
                                row.GoodType = CType(CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original)), GoodType)
                                ' Adds a new row in UpdateTable:
                                FillUpdateTable(row)
                                ' QttyToUpdate for the current store:
                                usedNewQuantity = newQuantity
                            Else
                                usedNewQuantity = newQuantity - originalQuantity
                            End If
                        Case Else
                    End Select

                Case DataRowState.Unchanged
                    ' Unlike the branch without lots, this check does not look at the operation
                    ' state. Any unchanged row whose document store differs from originalObjectID
                    ' is moved with its current lot data.
                    If originalObjectID <> ObjectID Then
                        row.rowIndex = rowIndex
                        row.objectID = originalObjectID
                        row.goodID = newGoodID
                        row.goodName = newGoodName
                        row.qttyToUpdate = -newQuantity
                        row.lotName = newLotname
                        row.lotPrice = newPriceIn
                        row.lotID = newLotID
                        row.storeQtty = storeQuantity
                        row.GoodType = CType(CInt(OperationTable.Rows(rowIndex).Item("GoodType")), GoodType)
                        FillUpdateTable(row)
                        usedNewQuantity = newQuantity
                    End If
            End Select

            ' UpdateTable for the current store:
            row.rowIndex = rowIndex
            row.objectID = ObjectID
            row.goodID = newGoodID
            row.goodName = newGoodName
            row.qttyToUpdate = usedNewQuantity
            row.lotName = newLotname
            row.lotPrice = newPriceIn
            row.lotID = newLotID
            row.storeQtty = storeQuantity
            row.GoodType = CType(CInt(OperationTable.Rows(rowIndex).Item("GoodType")), GoodType)
            ' The current store row carries the new lot name, unit price and lot ID, so the stock
            ' lands in the lot the row now describes.
            FillUpdateTable(row)

        End If
    End Sub

    ''' <summary>
    ''' Modifies PriceIn field of goods in the current operation.
    ''' </summary>
    Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
        Try
            ' Prices are written only for new, copied or transformed documents. Editing an
            ' existing note leaves the goods and store prices as they are.
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy, TOperationState.Transformation
                    Dim updatePriceIn As String
                    Dim paramValues() As Object
                    Dim newRatio As Double = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
                    Dim currencyRate As Double = CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate"))
                    Dim GoodID As Integer = CInt(OperationTable.Rows(rowIndex).Item("GoodID"))
                    Dim newQuantity As Double = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * newRatio
                    Dim newDiscount As Double = CDbl(OperationTable.Rows(rowIndex).Item("Discount"))
                    ' Here RecalculatePrice runs on the row price first, and the result is then
                    ' divided by Ratio to give a base-unit price.
                    Dim newPriceIn As Double = RecalculatePrice(CDbl(OperationTable.Rows(rowIndex).
                                                                     Item("PriceIn")), currencyRate, _
                                                                     newDiscount) / newRatio
                    Dim usedNewQuantity As Double = newQuantity
                    If m_isBySum Then
                        ' A by-sum note adds no quantity. Its zero is used as the added amount in
                        ' the average price denominator.
                        usedNewQuantity = 0
                    End If

                    If Not Me.IsLotsActive Then ' Lots are not active
                        Select Case lotWorkType
                            ' Average cost
                            Case TWorkMethod.Middle
                                Dim sQuery As String
                                ' Sums all store quantities of the good. An empty result comes
                                ' back as DBNull and is treated as 0.
                                sQuery = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                                paramValues = New Object() {GoodID}
                                Dim scalar As Object = dbOperations.ExecuteScalar(sQuery, paramValues)
                                Dim commonQtty As Double
                                If IsDBNull(scalar) Then
                                    commonQtty = 0.0
                                Else
                                    commonQtty = CDbl(scalar)
                                End If
                                sQuery = "SELECT PriceIn FROM goods WHERE ID = ?"
                                paramValues = New Object() {GoodID}
                                Dim originalPriceIn As Double = CDbl( _
                                dbOperations.ExecuteScalar(sQuery, paramValues))
                                Dim differentPrice As Double
                                ' The weighted average is used only when stock already exists and
                                ' the total is not zero. For example, 10 in stock at 5 plus 5
                                ' received at 8 gives (50 + 40) / 15 = 6. With no stock, the new
                                ' price is used as it is.
                                If commonQtty + newQuantity <> 0 And commonQtty > 0 Then
                                    differentPrice = (commonQtty * originalPriceIn)
                                    differentPrice = (differentPrice + (newQuantity * newPriceIn)) / _
                                                (commonQtty + usedNewQuantity)
                                Else
                                    differentPrice = newPriceIn
                                End If
                                ' Should update only if the price is different:
                                updatePriceIn = "UPDATE goods SET PriceIn = ?" & _
                                    " WHERE ID = ? AND PriceIn = ?"
                                paramValues = New Object() {differentPrice, GoodID, originalPriceIn}
                                dbOperations.ExecuteNonQuery(updatePriceIn, paramValues)

                                ' Store rows of the good are changed to the averaged price only
                                ' where they still carry the old goods price.
                                updatePriceIn = "UPDATE store SET Price = ?" & _
                                    " WHERE GoodID = ? AND Price = ?"
                                paramValues = New Object() {differentPrice, GoodID, originalPriceIn}
                                dbOperations.ExecuteNonQuery(updatePriceIn, paramValues)

                                ' Last cost
                            Case TWorkMethod.Last
                                ' With last cost, the new price replaces the goods price and every
                                ' store price of the good, with no condition.
                                updatePriceIn = "UPDATE goods SET PriceIn = ?" & _
                                    " WHERE ID = ?"
                                paramValues = New Object() {newPriceIn, GoodID}
                                dbOperations.ExecuteNonQuery(updatePriceIn, paramValues)
                                updatePriceIn = "UPDATE store SET Price = ?" & _
                                    " WHERE GoodID = ?"
                                paramValues = New Object() {newPriceIn, GoodID}
                                dbOperations.ExecuteNonQuery(updatePriceIn, paramValues)

                        End Select
                    Else
                        ' With lots active, only the goods price is replaced. Store prices stay
                        ' with their own lots.
                        updatePriceIn = "UPDATE goods SET PriceIn = ?" & _
                                            " WHERE ID = ?"
                        paramValues = New Object() {newPriceIn, GoodID}
                        dbOperations.ExecuteNonQuery(updatePriceIn, paramValues)
                    End If
            End Select
        Catch ex As Exception
            ' The error is shown to the user and then rethrown, so the caller still sees the
            ' failure.
            ErrorReport.ShowError(ex, "ReceiveDebitNote.UpdatePrices", _
                                  GetResource("UpdatePrices"))
            Throw ex
        End Try
    End Sub

    Protected Overrides Function GetExpressionDisplaySum() As String
        Dim strExpr As String
        Dim priceColumn As String

        ' When purchase prices are hidden, the displayed sum uses PriceOut so that no purchase
        ' price can be worked out from it.
        If Me.IsPriceInHidden Then
            priceColumn = "PriceOut"
        Else
            priceColumn = "PriceIn"
        End If

        Select Case discountMode

            ' Automatic discount
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' The discount is a percentage of the price. For example, Quantity 2, price 100
                ' and Discount 10 give 2 * (100 - 10) = 180.
                strExpr = String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", _
                                        priceColumn)

                ' Calculated discount
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                ' The discount is treated as already included in the price. For example, Quantity
                ' 2, price 100 and Discount 10 give 100 - 100 * 10 / 110 ≈ 90.91 per unit, about
                ' 181.82 in total.
                strExpr = String.Format( _
                    "Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", _
                                        priceColumn)

                ' No discount
            Case Else
                strExpr = String.Format("Quantity * {0}", priceColumn)
        End Select

        Return strExpr
    End Function

    Protected Overrides Function GetExpressionDisplayVAT() As String
        Dim strExpr As String

        If Me.IsPriceInHidden Then
            ' The displayed VAT follows the same hiding rule as the displayed sum, using the
            ' out-VAT column when purchase prices are hidden.
            strExpr = "Quantity * " & EnVATType.VATOut.ToString
        Else
            strExpr = "Quantity * " & EnVATType.VATIn.ToString
        End If

        Return strExpr
    End Function

    Protected Overrides Function GetExpressionPaintPrice() As String
        ' Condition text the base uses when painting price cells. It holds for any non-negative
        ' PriceIn.
        Return "PriceIn >= 0"
    End Function

    ''' <summary>
    ''' Unlike the displayed sum, the row sum always uses PriceIn and multiplies by CurrencyRate.
    ''' With rate 2, Quantity 3, PriceIn 10 and no discount, the result is 60.
    ''' </summary>
    Protected Overrides Function GetExpressionRowSum() As String
        Dim strExpr As String

        Select Case discountMode
            ' Automatic discount
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                strExpr = "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / 100)))"

                ' Calculated discount
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                strExpr = "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / (100 + Discount))))"

                ' No dicount
            Case Else
                strExpr = "Quantity * CurrencyRate * PriceIn"
        End Select

        Return strExpr
    End Function

    Protected Overrides Function GetExpressionVATSum() As String
        ' VAT is always taken from the in-VAT column, converted with CurrencyRate the same way as
        ' the row sum.
        Return "Quantity * CurrencyRate * " & EnVATType.VATIn.ToString
    End Function
End Class
End Namespace
