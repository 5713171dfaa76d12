Imports System.Data
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Operations
''' <summary>
''' Customer credit note, by quantity or by sum. Sums and VAT use the sale columns PriceOut and
''' VatOut.
''' </summary>
Public Class CreditNote
    Inherits operations

    ''' <summary>
    ''' Use this variable to set the type of credit note: by quantity or by sum 
    ''' </summary>
    Private m_isBySum As Boolean

    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, _
                   ByVal currentConfig As Setup.Configuration, ByVal isBySum As Boolean)
        MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.DiscountedPrice.PriceOut)
        OperType = TOperType.CreditNote
        m_operSign = 1
        ' Must come after m_operSign = 1. By-sum mode overrides the sign to 0, and swapping the
        ' lines would leave a by-sum note with sign 1.
        BySum = isBySum
        operOptions.PaintQtty = False
        operOptions.HasPayment = True
        calculationPrice = "PriceOut"
        calculationVAT = "VatOut"
    End Sub

    ''' <summary>
    ''' Sets the credit note's mode: by quantity or by sum.
    ''' </summary>
    Public WriteOnly Property BySum() As Boolean
        Set(ByVal value As Boolean)
            m_isBySum = value

            ' Only True changes the sign. Setting False later leaves m_operSign as it is.
            If m_isBySum Then
                m_operSign = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a string expression that calculates the sum of the operation's row,
    ''' declared as a SQL caluse.
    ''' </summary>
    ''' <returns>String expression for row sum calculation</returns>
    Protected Overrides Function GetExpressionRowSum() As String
        Select Case calcMode
            ' Fiscal mode applies the percentage discount whatever discountMode is, and keeps the
            ' CurrencyRate factor.
            Case CalculationMode.FiscalDevices
                ' However, in fiscal mode there is always a single line representing
                ' the whole operation sum.
                Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
            Case Else
                Select Case discountMode
                    ' Example: Quantity 2, CurrencyRate 1, PriceOut 50, Discount 10 gives 2 * (50
                    ' - 5) = 90.
                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        ' With discount method: prices exclude discount.
                        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"

                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        ' This reverses a Discount% markup. A price of 100 raised by 25% is 125,
                        ' and 125 - 125 * 25 / 125 = 100.
                        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"

                    Case Else
                        ' With charge method: no discounts.
                        Return "Quantity * CurrencyRate * PriceOut"
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Returns a string expression that determines whether to paint goods' price in the 
    ''' View document differently, declared as a SQL clause.
    ''' </summary>
    ''' <returns>String expression for painting the price</returns>
    Protected Overrides Function GetExpressionPaintPrice() As String
        ' Flags rows whose purchase price is above the net sale price. The discount rules are the
        ' same as in the row sum.
        Select Case discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' With discount method: prices exclude discount.
                Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"

            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"

            Case Else
                ' With charge method: no discounts.
                Return "PriceIn > PriceOut"
        End Select
    End Function

    ''' <summary>
    ''' Returns a string expression that calculates the displayed row sum,
    ''' declared as a SQL clause.
    ''' </summary>
    ''' <returns>String expression for displaed sum calculation</returns>
    Protected Overrides Function GetExpressionDisplaySum() As String
        Dim priceToDisplay As String = "PriceOut"

        ' A credit/debit note does not show document's total sum.
        ' It is modelled in the store table with the same price as initial sale.

        Select Case calcMode
            Case CalculationMode.FiscalDevices
                ' However, in fiscal mode there is always a single line representing
                ' the whole operation sum.
                Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
            Case Else
                ' Unlike GetExpressionRowSum, these expressions have no CurrencyRate factor. Only
                ' the fiscal branch above keeps it.
                Select Case discountMode
                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                        ' With discount method: prices exclude discount.
                        Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", priceToDisplay)

                    Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                        Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", priceToDisplay)

                    Case Else
                        ' With charge method: no discounts.
                        Return String.Format("Quantity * {0}", priceToDisplay)
                End Select
        End Select
    End Function

    ''' <summary>
    '''  Returns a string expression that calculates the VAT sum of the operation's row,
    ''' declared as a SQL caluse.
    ''' </summary>
    Protected Overrides Function GetExpressionVATSum() As String
        ' The per-unit VatOut is used as stored. No discount term is applied in this expression.
        Return "Quantity * CurrencyRate * " & EnVATType.VATOut.ToString
    End Function

    ''' <summary>
    ''' Returns a string expression that calculates the displayed row sum,
    ''' declared as a SQL clause.
    ''' </summary>
    ''' <returns>String expression </returns>
    Protected Overrides Function GetExpressionDisplayVAT() As String
        ' Outgoing operations always display the total VAT (including the discount).
        Return "Quantity * " & EnVATType.VATOut.ToString
    End Function

    ''' <summary>
    ''' Returns an array of column names specific for this type of operation.
    ''' </summary>
    ''' <returns>Column names specific for this operation</returns>
    Public Overrides Function GetSpecificColumns() As String()
        Return {"PriceIn", "PriceOut", "Discount"}
    End Function

    ''' <summary>
    ''' Returns the serialization file name for the current Credit Note.
    ''' </summary>
    Friend Overrides Function GetSerializationFileName() As String
        Return "CreditNoteForm"
    End Function

    ''' <summary>
    ''' Gets the Help keyword, related to the current operation state.
    ''' </summary>
    Public Overrides Function GetHelpKeyword() As String
        ' Editing has its own help topic. Every other state picks the topic by mode.
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                If m_isBySum Then
                    Return Dictionary.GetResource("strHelpCreditNotesBySum")
                Else
                    Return Dictionary.GetResource("strHelpCreditNotes")
                End If
            Case TOperationState.Edit
                Return Dictionary.GetResource("strHelpEditCreditNotes")
            Case Else
                ' If operation state is not determined.
                If m_isBySum Then
                    Return Dictionary.GetResource("strHelpCreditNotesBySum")
                Else
                    Return Dictionary.GetResource("strHelpCreditNotes")
                End If
        End Select
    End Function

    ''' <summary>
    ''' Gets the form's caption, related to the operation state.
    ''' </summary>
    Public Overrides Function GetFormText() As String
        Return Dictionary.GetResource("strCreditNotesGeneral")
    End Function

    ''' <summary>
    ''' Gets the text to be shown in caption, related to the operation state.
    ''' </summary>
    Public Overrides Function GetCaptionText() As String
        Dim productText As String

        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                productText = Dictionary.GetResource("strCreditNote")
                If m_isBySum Then
                    ' In Turkish the by-sum text goes in front, separated by a space. Other
                    ' cultures append it directly with no separator.
                    If Threading.Thread.CurrentThread.CurrentUICulture.Name = "tr-TR" Then
                        productText = Dictionary.GetResource("strNotesBySum") & " " & productText
                    Else
                        productText &= Dictionary.GetResource("strNotesBySum")
                    End If
                End If

            Case TOperationState.Edit
                ' The number is padded to ten digits, so 42 becomes 0000000042, followed by the
                ' short date.
                productText = Dictionary.GetResource("strEditCreditNoteCaption") & " " & Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI())

            Case Else
                productText = Dictionary.GetResource("strCreditNote")
        End Select

        Return productText
    End Function

    ''' <summary>
    ''' Checks quantity in store and updates table UpdateTable.
    ''' </summary>
    ''' <param name="rowIndex">Number of the row in table OperationTable, quantity of which should be checked and updated.</param>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        ' A by-sum note queues no store movements, so any pending rows in UpdateTable are
        ' discarded.
        If m_isBySum Then
            UpdateTable.Rows.Clear()
        Else
            Dim goodID As Integer
            Dim goodName, lotName As String
            Dim goodNewQtty, goodOldQtty, lotPrice, lotOldPrice As Double
            Dim goodQtty, storeQtty As Double
            Dim oldGoodID As Integer
            Dim oldName, oldLotName As String
            Dim oldLotID, lotID As Integer
            Dim updateRow As New StoreRow

            goodID = CType(OperationTable.Rows(rowIndex).Item("GoodID"), Integer)
            goodName = CType(OperationTable.Rows(rowIndex).Item("Name"), String)
            goodOldQtty = 0
            goodQtty = CType(OperationTable.Rows(rowIndex).Item("Quantity"), Double)
            storeQtty = CType(OperationTable.Rows(rowIndex).Item("StoreQuantity"), Double)

            ' Without lots: when editing changes the object or the good, the original quantity is
            ' reversed at the original object and the full quantity is queued at the current one.
            ' Otherwise only the difference is queued. Example: a row edited from 5 to 8 on the
            ' same good and object queues +3.
            If Not IsLotsActive Then
                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        goodNewQtty = goodQtty

                    Case DataRowState.Modified
                        oldGoodID = CType(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original), Integer)
                        oldName = CType(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original), String)
                        goodOldQtty = CType(OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original), Double)

                        ' Outside edit mode a modified row leaves goodNewQtty at 0, so the final
                        ' update below queues zero.
                        If m_operState = TOperationState.Edit Then
                            If (originalObjectID <> ObjectID) OrElse (goodID <> oldGoodID) Then
                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = oldGoodID
                                updateRow.goodName = oldName
                                updateRow.qttyToUpdate = -goodOldQtty
                                updateRow.storeQtty = storeQtty
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original), GoodType)
                                FillUpdateTable(updateRow)

                                goodNewQtty = goodQtty
                            Else
                                goodNewQtty = goodQtty - goodOldQtty
                            End If
                        End If

                    ' An unchanged row matters only when editing moved the document to another
                    ' object. Its whole quantity leaves the original object and is added again
                    ' below.
                    Case DataRowState.Unchanged
                        If (m_operState = TOperationState.Edit) Then
                            If (originalObjectID <> ObjectID) Then
                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = goodID
                                updateRow.goodName = goodName
                                updateRow.qttyToUpdate = -goodQtty
                                updateRow.storeQtty = storeQtty
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
                                FillUpdateTable(updateRow)

                                goodNewQtty = goodQtty
                            End If
                        End If
                End Select

                '----------------------------------------------------------
                updateRow.rowIndex = rowIndex
                ' Always queued, even when goodNewQtty is 0.
                updateRow.objectID = ObjectID
                updateRow.goodID = goodID
                updateRow.goodName = goodName
                updateRow.qttyToUpdate = goodNewQtty
                updateRow.storeQtty = storeQtty
                updateRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
                FillUpdateTable(updateRow)
            Else
                '**** With lots: ****
                lotPrice = CType(OperationTable.Rows(rowIndex).Item("PriceIn"), Double)
                Dim currencyRate As Double = CType(OperationTable.Rows(rowIndex).Item("CurrencyRate"), Double)

                lotPrice = RecalculatePrice(lotPrice, currencyRate, 0)
                lotName = CType(OperationTable.Rows(rowIndex).Item("LotName"), String)
                lotID = CType(OperationTable.Rows(rowIndex).Item("LotID"), Integer)
                lotOldPrice = lotPrice

                ' With lots, the lot name, lot ID and purchase price identify the stock entry
                ' alongside the good and object.
                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        goodNewQtty = goodQtty
                    Case DataRowState.Modified
                        oldGoodID = CType(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original), Integer)
                        oldName = CType(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original), String)
                        goodOldQtty = CType(OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original), Double)
                        oldLotName = CType(OperationTable.Rows(rowIndex).Item("LotName", DataRowVersion.Original), String)
                        lotOldPrice = CType(OperationTable.Rows(rowIndex).Item("PriceIn", DataRowVersion.Original), Double)
                        oldLotID = CType(OperationTable.Rows(rowIndex).Item("LotID", DataRowVersion.Original), Integer)

                        If (m_operState = TOperationState.Edit) Then
                            ' Any change to these reverses the old lot entry in full and queues
                            ' the full new quantity. Otherwise only the difference is queued.
                            If (originalObjectID <> ObjectID) OrElse (goodID <> oldGoodID) OrElse (oldLotName <> lotName) OrElse
                                    (lotOldPrice <> lotPrice) OrElse (oldLotID <> lotID) Then
                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = oldGoodID
                                updateRow.goodName = oldName
                                updateRow.qttyToUpdate = -goodOldQtty
                                updateRow.lotName = oldLotName
                                updateRow.lotPrice = lotOldPrice
                                updateRow.lotID = oldLotID
                                updateRow.storeQtty = storeQtty
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original), GoodType)
                                FillUpdateTable(updateRow)

                                goodNewQtty = goodQtty
                            Else
                                goodNewQtty = goodQtty - goodOldQtty
                            End If
                        End If
                    Case DataRowState.Unchanged
                        ' Unlike the branch without lots, this check runs in every operation
                        ' state, not only in edit mode.
                        If (originalObjectID <> ObjectID) Then
                            updateRow.rowIndex = rowIndex
                            updateRow.objectID = originalObjectID
                            updateRow.goodID = goodID
                            updateRow.goodName = goodName
                            updateRow.qttyToUpdate = -goodQtty
                            updateRow.lotName = lotName
                            updateRow.lotPrice = lotPrice
                            updateRow.lotID = lotID
                            updateRow.storeQtty = storeQtty
                            updateRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
                            FillUpdateTable(updateRow)

                            goodNewQtty = goodQtty
                        End If
                End Select

                '----------------------------------------------------------
                updateRow.rowIndex = rowIndex
                updateRow.objectID = ObjectID
                updateRow.goodID = goodID
                updateRow.goodName = goodName
                updateRow.qttyToUpdate = goodNewQtty
                updateRow.lotName = lotName
                updateRow.lotPrice = lotPrice
                updateRow.lotID = lotID
                updateRow.storeQtty = storeQtty
                updateRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
                FillUpdateTable(updateRow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates prices of the goods in table OperationTable.
    ''' </summary>
    ''' <param name="rowIndex">Number of the row in Table OperationTable, which prices should be updated.</param>
    ''' <remarks>The row in table OperationTable is specified by parameter rowIndex.</remarks>
    Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
        Dim sql As String
        Dim params() As Object

        ' Purchase prices change only for current and history operations. Editing leaves them as
        ' they are.
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                Dim PackageMultiplier As Double
                Dim vRow As Object
                Dim goodID As Integer
                Dim newQtty, buyingPrice, lotNewPrice As Double

                PackageMultiplier = CType(OperationTable.Rows(rowIndex).Item("Ratio"), Double)
                Dim currencyRate As Double = CType(OperationTable.Rows(rowIndex).Item("CurrencyRate"), Double)
                goodID = CType(OperationTable.Rows(rowIndex).Item("GoodID"), Integer)
                ' Ratio converts packages to items and must be non-zero. Example: Quantity 3 with
                ' Ratio 12 is 36 items, and PriceIn 24 at rate 1 is 2 per item.
                newQtty = CType(OperationTable.Rows(rowIndex).Item("Quantity"), Double) * PackageMultiplier
                buyingPrice = CType(OperationTable.Rows(rowIndex).Item("PriceIn"), Double) / PackageMultiplier * currencyRate
                lotNewPrice = CType(OperationTable.Rows(rowIndex).Item("PriceOut"), Double) / PackageMultiplier
                Dim goodOldQtty As Double
                Dim oldPrice As Double
                Dim newPrice As Double

                If Not IsLotsActive Then
                    ' A by-sum note changes no purchase price when lots are off.
                    If Not m_isBySum Then
                        Select Case lotWorkType
                            Case Setup.Configuration.TWorkMethod.Weighted
                                sql = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                                params = New Object() {goodID}
                                vRow = dbOperations.ExecuteScalar(sql, params)

                                ' SUM returns NULL when the good has no store rows, which counts
                                ' as 0.
                                If IsDBNull(vRow) Then
                                    goodOldQtty = 0
                                Else
                                    goodOldQtty = CType(vRow, Double)
                                End If

                                sql = "SELECT PriceIn FROM goods WHERE ID = ?"
                                params = New Object() {goodID}
                                oldPrice = dbOperations.ExecuteScalar(sql, params)

                                ' Weighted average of stock on hand and returned items. Example:
                                ' 10 at 4 plus 5 at 7 gives (40 + 35) / 15 = 5. With no positive
                                ' stock or a zero total, the returned price is taken as is.
                                If ((goodOldQtty + newQtty) <> 0) And (goodOldQtty > 0) Then
                                    newPrice = (goodOldQtty * oldPrice) + (newQtty * buyingPrice)
                                    newPrice = newPrice / (goodOldQtty + newQtty)
                                Else
                                    newPrice = buyingPrice
                                End If

                                ' price in goods is per item not per package for Straight and Inflated price input mode
                                sql = "UPDATE goods SET PriceIn = ? WHERE ID = ? AND PriceIn = ?"
                                params = New Object() {newPrice, goodID, oldPrice}
                                dbOperations.ExecuteNonQuery(sql, params)

                                ' price in store is per package not per item for Straight and Inflated price input mode
                                sql = "UPDATE store SET Price = ? WHERE GoodID = ? AND Price = ?"
                                params = New Object() {newPrice, goodID, oldPrice}
                                dbOperations.ExecuteNonQuery(sql, params)

                            ' Last overwrites with the returned price and takes no average.
                            Case Setup.Configuration.TWorkMethod.Last
                                ' price in goods is per item not per package
                                sql = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                                params = New Object() {buyingPrice, goodID}
                                dbOperations.ExecuteNonQuery(sql, params)

                                ' price in store is per package not per item
                                sql = "UPDATE store SET Price = ? WHERE GoodID = ?"
                                params = New Object() {buyingPrice, goodID}
                                dbOperations.ExecuteNonQuery(sql, params)
                        End Select
                    End If
                Else
                    ' price in goods is per item and store is one row per good ID
                    sql = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                    params = New Object() {buyingPrice, goodID}
                    dbOperations.ExecuteNonQuery(sql, params)
                End If
        End Select
    End Sub

    Public Overrides Function GetDefaultLot() As String
        ' Save writes the same literal into blank lot names, so the two must stay equal.
        Return "NA"
    End Function

    Protected Overrides Function ValidateLotField(ByVal rowIndex As Integer) As Boolean
        ' Blank or whitespace-only names are replaced before the base check, so it sees the
        ' default lot.
        If (OperationTable.Rows(rowIndex)("LotName").ToString.Trim = String.Empty) Then
            OperationTable.Rows(rowIndex)("LotName") = GetDefaultLot()
        End If

        Return MyBase.ValidateLotField(rowIndex)
    End Function

    Public Overrides Function Save(Optional ByVal isCommitTransaction As Boolean = True) As Boolean
        If IsLotsActive Then
            ' Every row with a blank lot name gets NA before the base save, not only the current
            ' row.
            For index As Integer = 0 To OperationTable.Rows.Count - 1
                If OperationTable.Rows(index)("LotName").ToString.Trim = String.Empty Then
                    OperationTable.Rows(index)("LotName") = "NA"
                End If
            Next
        End If


        Return MyBase.Save(isCommitTransaction)

    End Function

End Class
End Namespace
