' Implements the delivery document, which prices its rows by purchase price (PriceIn) on top of
' the shared operation base class. A group of overrides returns DataColumn expression strings for
' row sums, displayed sums, VAT and highlighting, each chosen by the configured discount mode.
' Per-row hooks validate rows, turn each row into stock movements through FillUpdateTable, record
' sale-price changes in a ChangePricesDataSet, and write new purchase and sale prices back to the
' goods and store tables. Most of these hooks read the shared OperationTable by row index. Save
' wraps revaluation records and the base save in one transaction on dbOperations.
Imports Telbebex.Common.CommonModule
Imports System.Drawing
Imports Telbebex.Setup
Imports System.Data.Common
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Common.Delegates
Imports Telbebex.Nomenclatures
Imports Lang = Telbebex.Resources.Dictionary

Namespace Operations
    ''' <summary>
    ''' A delivery operation whose sums and VAT come from the PriceIn and VatIn columns rather than
    ''' the sale price.
    ''' </summary>
    Public Class Delivery : Inherits operations

#Region "Fields"

        ''' <summary>
        ''' Backing field for UpdateSalePrices. When true, UpdatePrices converts PriceOut with the
        ''' row's currency rate and writes it into the selected sale price group column of goods.
        ''' </summary>
        Private _updateSalePrices As Boolean
        ''' <summary>
        ''' Backing field for InboundControl. OpenInboundControl invokes the inbound-control
        ''' delegate only while this is true.
        ''' </summary>
        Private _inboundControl As Boolean

#End Region

#Region "Constructors"

        Public Sub New(ByVal dbApp As Database, _
            ByVal dbRepl As Database, _
        ByVal currentConfig As Configuration)
            ' DiscountedPrice.PriceIn tells the base class to treat the purchase price as the
            ' discounted price for this operation type.
            MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)
            m_operType = TOperType.Delivery
            m_operSign = 1

            ' These options are shared with the base class. For example, GetReadOnlyColumns below
            ' reads operOptions.IsAdvancedDelivery from the same structure.
            With operOptions
                .PaintQtty = False
                .HasPayment = True
                .PurchasePriceMatters = True
                .ApplyPriceRules = True
            End With

            ' These names match the PriceIn and VatIn columns used in the expression strings built
            ' below.
            calculationPrice = "PriceIn"
            calculationVAT = "VatIn"

        End Sub

#End Region

#Region "Public methods"

#Region "Overrides"

        ''' <summary>
        ''' Returns the row total in base currency as a DataColumn expression. With Quantity 10,
        ''' CurrencyRate 2, PriceIn 5 and Discount 20, the first mode gives 10*2*(5-1) = 80, the
        ''' second gives 10*2*(5-5*20/120) = 83.33, and the default gives 100.
        ''' </summary>
        Protected Overrides Function GetExpressionRowSum() As String
            Dim ret As String
            Select Case discountMode
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    ret = "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / 100)))"
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    ' Here the price is taken as already carrying the discount as a markup, so
                    ' dividing by (100+Discount) strips it back out. For example, 4.1667 raised by
                    ' 20% gives back 5.
                    ret = "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / (100 + Discount))))"
                Case Else
                    ret = "Quantity * CurrencyRate * PriceIn"
            End Select
            Return ret
        End Function

        ''' <summary>
        ''' Same formulas as GetExpressionRowSum but without CurrencyRate, so the grid shows the sum
        ''' in document currency. When IsPriceInHidden is set, the sale price is shown in place of
        ''' the purchase price.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplaySum() As String
            Dim expression As String
            Dim sValuePrice As String
            If IsPriceInHidden Then
                sValuePrice = "PriceOut"
            Else
                sValuePrice = "PriceIn"
            End If
            Select Case discountMode
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    expression = String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", sValuePrice)
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    expression = String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", sValuePrice)
                Case Else
                    expression = String.Format("Quantity * {0}", sValuePrice)
            End Select
            Return expression
        End Function

        ''' <summary>
        ''' Highlight condition for a row: true when the discounted purchase price exceeds the sale
        ''' price. For example, PriceIn 10 with Discount 10 in the first mode gives 9 &gt; PriceOut
        ''' 8.5, so the row is highlighted.
        ''' </summary>
        Protected Overrides Function GetExpressionPaintPrice() As String
            Dim ret As String
            Select Case discountMode
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    ret = "(PriceIn - (PriceIn * (Discount / 100))) > PriceOut"
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    ret = "(PriceIn - (PriceIn * (Discount / (100 + Discount)))) > PriceOut"
                Case Else
                    ret = "PriceIn > PriceOut"
            End Select
            Return ret
        End Function

        ''' <summary>
        ''' The enum member's name is used as the column name, so the expression reads Quantity *
        ''' CurrencyRate * VATIn.
        ''' </summary>
        Protected Overrides Function GetExpressionVATSum() As String
            Return "Quantity * CurrencyRate * " + EnVATType.VATIn.ToString()
        End Function

        ''' <summary>
        ''' Mirrors GetExpressionDisplaySum. There is no currency rate, and it switches to the sale
        ''' VAT column when the purchase price is hidden.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplayVAT() As String
            If IsPriceInHidden Then
                Return "Quantity * " + EnVATType.VATOut.ToString()
            Else
                Return "Quantity * " + EnVATType.VATIn.ToString()
            End If
        End Function

        ''' <summary>
        ''' Only a pricein target gets a delivery-specific formula; every other target goes to the
        ''' base class. Without VAT included, VAT is price*VATValue*VATFlag, so 100 at 0.2 gives 20.
        ''' With VAT included, VAT is extracted from the gross: 120-120/1.2 = 20. Outside the listed
        ''' countries, FixedPrice replaces the expression whenever IsFixedPrice is TRUE.
        ''' </summary>
        Protected Overrides Function GetFinalVATExpression(ByVal targetPrice As String, ByVal priceExpression As String) As String
            Dim ret As String
            If Not IsVATIncluded Then
                If targetPrice.ToLowerInvariant = "pricein" Then
                    ret = "IIF(IsFixedPrice = TRUE, FixedPrice * VATValue * VATFlag, (" _
                        & priceExpression + ") * VATValue * VATFlag)"
                Else
                    Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
                End If
            Else
                If targetPrice.ToLowerInvariant = "pricein" Then
                    ' For these countries the included-VAT formula always uses priceExpression and
                    ' never consults FixedPrice.
                    If m_config.Country = TCountry.Romania Or _
                        m_config.Country = TCountry.Romania Or _
                        m_config.Country = TCountry.uk Then
                        ret = "((" + priceExpression + ") - ((" + priceExpression + ") / (1 + VATValue))) * VATFlag"
                    Else
                        ret = "IIF(IsFixedPrice = TRUE, " _
                            & "((FixedPrice) - ((FixedPrice) / (1 + VATValue))) * VATFlag," _
                            & "((" + priceExpression + ") - ((" + priceExpression + ") / (1 + VATValue))) * VATFlag)"
                    End If
                Else
                    Return MyBase.GetFinalVATExpression(targetPrice, priceExpression)
                End If
            End If
            Return ret
        End Function


        ''' <summary>
        ''' StoreQuantity is left out of the specific columns when the configuration hides
        ''' quantities in goods.
        ''' </summary>
        Public Overrides Function GetSpecificColumns() As String()
            Dim list As String()
            If m_config.HideQuantityInGoods Then
                list = New String() {"PriceIn", "PriceOut", "Discount"}
            Else
                list = New String() {"StoreQuantity", "PriceIn", "PriceOut", "Discount"}
            End If

            Return list
        End Function

        Friend Overrides Function GetSerializationFileName() As String

            Return "DeliveryForm"

        End Function

        ''' <summary>
        ''' Only the Edit state has its own help resource. New, Copy and every other state share the
        ''' deliveries tooltip text.
        ''' </summary>
        Public Overrides Function GetHelpKeyword() As String
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    Return Lang.GetResource("strDeliveriesTooltip")
                Case TOperationState.Edit
                    Return Lang.GetResource("strHelpEditDeliveries")
                Case Else
                    Return Lang.GetResource("strDeliveriesTooltip")
            End Select
        End Function

        Public Overrides Function GetFormText() As String
            Return Lang.GetResource("strDeliveriesTooltip")
        End Function

        ''' <summary>
        ''' In Edit state the caption shows the document number zero-padded to ten digits and the
        ''' date in short format. For example, document 42 is shown as 0000000042.
        ''' </summary>
        Public Overrides Function GetCaptionText() As String
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    Return Lang.GetResource("strDeliveryOp")
                Case TOperationState.Edit
                    Return Lang.GetResource("strEditDeliveryCaption") & " " & Lang.GetResource("strNo") & _
                    Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI())
                Case Else
                    Return Lang.GetResource("strDeliveryOp")
            End Select
        End Function

        Public Overrides Function GetOperationIcon() As Icon
            Return CType(RM.GetObject("IconDelivery", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
        End Function

#End Region

#End Region

#Region "Properties"

        ''' <summary>
        ''' Read by UpdatePrices to decide whether sale prices are converted and stored in goods.
        ''' </summary>
        Public Property UpdateSalePrices() As Boolean
            Get
                Return _updateSalePrices
            End Get
            Set(ByVal value As Boolean)
                _updateSalePrices = value
            End Set
        End Property

        ''' <summary>
        ''' Checked by OpenInboundControl before it invokes the inbound-control delegate.
        ''' </summary>
        Public Property InboundControl() As Boolean
            Get
                Return _inboundControl
            End Get
            Set(ByVal value As Boolean)
                _inboundControl = value
            End Set
        End Property

#End Region

#Region "protected methods"

        ''' <summary>
        ''' Applies its own checks only for country tz in Edit state; every other combination falls
        ''' through to the base validation. A failing check fills m_invalidData with the row index,
        ''' column and a message naming the row, then returns False.
        ''' </summary>
        Protected Overrides Function GeneralValidation(ByVal rowIndex As Integer) As Boolean

            If Config.Country = TCountry.tz Then
                If OperState = TOperationState.Edit Then

                    Dim row As DataRow = OperationTable.Rows(rowIndex)
                    'validate discount
                    Dim discount As Double = CDbl(row("Discount"))

                    Select Case m_operState
                        Case TOperationState.Copy, TOperationState.New, TOperationState.osCheck
                            ' A zero quantity is rejected, and the message includes the row's
                            ' Name.
                            If CDbl(row("Quantity")) = 0 Then
                                m_invalidData.RowIndex = rowIndex
                                m_invalidData.ColumnName = "Quantity"
                                m_invalidData.Message = String.Format(Lang.GetResource("strInvalidZeroQtty"), row("Name"))
                                Return False
                            End If
                    End Select

                    ' The absolute range test runs first, so a discount of 150 reports the general
                    ' invalid-discount message. A value such as -40 with maxDiscount 30 passes the
                    ' range test but fails the second test, because the second test compares the
                    ' absolute value.
                    If discount < -100 OrElse discount > 100 Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Discount"
                        m_invalidData.Message = String.Format(Lang.GetResource("strInvalidDiscount"), row("Name"))
                        Return False
                    ElseIf Math.Abs(discount) > maxDiscount Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Discount"
                        m_invalidData.Message = String.Format(Lang.GetResource("strInvalidMaxDiscount"), row("Name"))
                        Return False
                    End If

                    ' Clears any error left from an earlier row before reporting success. This
                    ' path returns True without running the base validation.
                    m_invalidData.RowIndex = -1
                    m_invalidData.ColumnName = String.Empty
                    m_invalidData.Message = String.Empty

                    Return True


                End If
            End If

            Return MyBase.GeneralValidation(rowIndex)

        End Function

        ''' <summary>
        ''' For country tz in Edit state, rows with zero quantity are dropped by returning False
        ''' without inserting. Other rows are inserted directly, and the base validation is skipped.
        ''' </summary>
        Protected Overrides Function ValidateAndInsertData(ByVal rowData As OperationData) As Boolean
            If Config.Country = TCountry.tz Then
                If OperState = TOperationState.Edit Then
                    If rowData.Quantity = 0 Then Return False
                    InsertOperationData(rowData)
                    Return True
                End If

            End If

            Return MyBase.ValidateAndInsertData(rowData)

        End Function

        ''' <summary>
        ''' Runs only when PriceOut differs from OriginalPriceOut. It lazily creates dsChangePrices,
        ''' loads the company header once per instance, then appends one ItemPrices row with the
        ''' code, name, both prices and StoreQuantity.
        ''' </summary>
        Protected Overrides Sub FillChangePricesDataSet(ByVal rowIndex As Integer)
            Dim oldSelectedPrice As Double = CDbl(OperationTable.Rows(rowIndex).Item("OriginalPriceOut"))
            Dim selectedPrice As Double = CDbl(OperationTable.Rows(rowIndex).Item("PriceOut"))
            Dim qtty As Decimal = CDec(OperationTable.Rows(rowIndex).Item("StoreQuantity"))

            If oldSelectedPrice <> selectedPrice Then
                If dsChangePrices Is Nothing Then
                    dsChangePrices = New ChangePricesDataSet
                End If

                ' myCompanyFlag makes the registration query run only on the first changed row.
                If Not myCompanyFlag Then
                    Dim sCmd As String
                    ' A positive registration ID for the active user selects that registration
                    ' row. Otherwise the row flagged IsDefault = -1 is used.
                    Dim id As Integer = Config.GetObjectRegID(Config.ActiveUserID)
                    Dim whereClause As String

                    If id > 0 Then
                        whereClause = "ID = " & id
                    Else
                        whereClause = "IsDefault = -1"
                    End If

                    ' The user name comes from a correlated subquery, so every MyCompany row
                    ' carries the active user's name.
                    sCmd = "SELECT Company, MOL, Bulstat, City, Address, Phone, Fax, Email, " _
                        & "TaxNo AS VatID, BankCode, BankName, BankAcct AS BankAccount, Note1, Note2, " _
                        & " (SELECT Name FROM users WHERE ID=" & Config.ActiveUserID & ") AS UserName" _
                        & " FROM registration WHERE " & whereClause
                    Dim dbreader As IDataReader = dbReplication.ExecuteReader(sCmd)
                    Dim row As ChangePricesDataSet.MyCompanyRow
                    ' The Finally block closes the reader even when copying a column into the
                    ' typed row throws.
                    Try
                    ' Every matching registration row adds one MyCompany row. If nothing matches,
                    ' the table stays empty.
                    While dbreader.Read
                        row = dsChangePrices.MyCompany.NewMyCompanyRow
                        row.CompanyName = dbreader("Company")
                        row.MOL = dbreader("MOL")
                        row.Bulstat = dbreader("Bulstat")
                        row.City = dbreader("City")
                        row.Address = dbreader("Address")
                        row.Phone = dbreader("Phone")
                        row.Fax = dbreader("Fax")
                        row.Email = dbreader("Email")
                        row.VatID = dbreader("VatID")
                        row.BankCode = dbreader("BankCode")
                        row.BankName = dbreader("BankName")
                        row.BankAccount = dbreader("BankAccount")
                        row.Note1 = dbreader("Note1")
                        row.Note2 = dbreader("Note2")
                        row.UserName = dbreader("UserName")
                        dsChangePrices.MyCompany.Rows.Add(row)
                    End While
                    Finally
                        dbreader.Close()
                    End Try

                    ' The flag is set even when no row was read, so the query is not repeated for
                    ' later rows.
                    myCompanyFlag = True
                End If

                ' Rows are not merged, so calling this again for the same grid row appends another
                ' ItemPrices entry.
                Dim itemPricesRow As ChangePricesDataSet.ItemPricesRow
                itemPricesRow = dsChangePrices.ItemPrices.NewItemPricesRow
                itemPricesRow.Code = OperationTable.Rows(rowIndex).Item("Code")
                itemPricesRow.Name = OperationTable.Rows(rowIndex).Item("Name")
                itemPricesRow.OldSelectedPrice = oldSelectedPrice
                itemPricesRow.SelectedPrice = selectedPrice
                itemPricesRow.Qtty = qtty

                dsChangePrices.ItemPrices.Rows.Add(itemPricesRow)
            End If
        End Sub

        ''' <summary>
        ''' Turns one grid row into stock movements passed to FillUpdateTable. Quantities are in
        ''' base units (Quantity*Ratio), and a Ratio of 0 is treated as 1. For example, Quantity 3
        ''' with Ratio 12 moves 36 units.
        ''' </summary>
        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
            Dim goodID As Integer = CInt(OperationTable.Rows(rowIndex).Item("GoodID"))
            Dim goodName As String = CStr(OperationTable.Rows(rowIndex).Item("Name"))
            Dim ratio As Double = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
            ratio = IIf(ratio = 0, 1, ratio)
            Dim oldRatio As Double = 1

            Dim oldQtty As Double = 0
            Dim qttyToUpdate As Double
            Dim currentQtty As Double = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * ratio
            Dim storeQtty As Double = CDbl(OperationTable.Rows(rowIndex).Item("StoreQuantity"))

            Dim updateData As StoreRow

            ' Without lots, a stock position is identified by object and good only.
            If Not IsLotsActive Then
                'COMMON WORK MODE
                Select Case OperationTable.Rows(rowIndex).RowState
                    ' A new row adds its whole quantity to the current object.
                    Case DataRowState.Added
                        qttyToUpdate = currentQtty
                    ' For an edited row the original good, name, ratio and quantity come from the
                    ' row's Original version. The original quantity is scaled by its own original
                    ' ratio.
                    Case DataRowState.Modified
                        Dim oldGoodID As Integer = CInt(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                        Dim oldGoodName As String = CStr(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                        oldRatio = CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                        oldRatio = IIf(oldRatio = 0, 1, oldRatio)
                        oldQtty = CDbl(OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original)) * oldRatio

                        ' Outside Edit state qttyToUpdate keeps its default 0, so the record sent
                        ' below moves nothing.
                        If m_operState = TOperationState.Edit Then
                            'THE COMBINATION OF GOOD AND OBJECT MUST BE UNIQUE
                            If originalObjectID <> ObjectID OrElse oldGoodID <> goodID Then
                                updateData.rowIndex = rowIndex 'index of the row in operation grid
                                updateData.objectID = originalObjectID
                                updateData.goodID = oldGoodID
                                updateData.goodName = oldGoodName
                                updateData.qttyToUpdate = -oldQtty 'negative value
                                updateData.storeQtty = storeQtty
                                updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original))
                                FillUpdateTable(updateData)

                                qttyToUpdate = currentQtty
                            Else
                                qttyToUpdate = currentQtty - oldQtty
                            End If
                        End If
                    ' An untouched row matters only in Edit state when the document's object
                    ' changed. In that case its whole quantity is taken off the original object
                    ' and added to the new one; otherwise the delta stays 0.
                    Case DataRowState.Unchanged
                        If m_operState = TOperationState.Edit AndAlso originalObjectID <> ObjectID Then
                            updateData.rowIndex = rowIndex
                            updateData.objectID = originalObjectID
                            updateData.goodID = goodID
                            updateData.goodName = goodName
                            updateData.qttyToUpdate = -currentQtty
                            updateData.storeQtty = storeQtty
                            updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
                            FillUpdateTable(updateData)

                            qttyToUpdate = currentQtty
                        End If
                End Select
                ' A record for the current object and good is always sent, even when the quantity
                ' to move is 0.
                updateData.rowIndex = rowIndex
                updateData.objectID = ObjectID
                updateData.goodID = goodID
                updateData.goodName = goodName
                updateData.qttyToUpdate = qttyToUpdate
                updateData.storeQtty = storeQtty
                updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
                FillUpdateTable(updateData)
            Else
                'WORK WITH LOTS
                Dim currentPrice As Double = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn")) / ratio
                Dim currentDiscount As Double = CDbl(OperationTable.Rows(rowIndex).Item("Discount"))
                Dim currentCurrencyRate As Double = CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate"))
                currentPrice = RecalculatePrice(currentPrice, currentCurrencyRate, currentDiscount)
                Dim currentLotName As String = CStr(OperationTable.Rows(rowIndex).Item("LotName"))
                Dim currentLotID As Integer = CInt(OperationTable.Rows(rowIndex).Item("LotID"))
                ' oldPrice starts equal to the current price, so only a Modified row can make the
                ' two differ.
                Dim oldPrice As Double = currentPrice


                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        qttyToUpdate = currentQtty
                    Case DataRowState.Modified
                        Dim oldGoodID As Integer = CInt(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                        Dim oldGoodName As String = CStr(OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                        Dim oldLotName As String = CStr(OperationTable.Rows(rowIndex).Item("LotName", DataRowVersion.Original))
                        Dim oldLotID As Integer = CInt(OperationTable.Rows(rowIndex).Item("LotID", DataRowVersion.Original))
                        oldRatio = CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                        oldRatio = IIf(oldRatio = 0, 1, oldRatio)
                        oldQtty = CDbl(OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original)) * oldRatio
                        oldPrice = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn", DataRowVersion.Original)) / oldRatio
                        ' The original price is divided by the original ratio, matching how the
                        ' current price is derived above.
                        Dim oldDiscount As Double = CDbl(OperationTable.Rows(rowIndex).Item("Discount", DataRowVersion.Original))
                        ' The original price is recalculated with the row's original currency rate.
                        oldPrice = RecalculatePrice(oldPrice, CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate", DataRowVersion.Original)), oldDiscount)
                        If m_operState = TOperationState.Edit Then
                            ' A lot position is identified by object, good, lot name, lot price
                            ' and lot ID. A change in any of them moves the whole old quantity
                            ' out, and the full current quantity is posted again.
                            If originalObjectID <> ObjectID _
                            OrElse oldGoodID <> goodID _
                            OrElse oldLotName <> currentLotName _
                            OrElse oldPrice <> currentPrice _
                            OrElse oldLotID <> currentLotID Then
                                updateData.rowIndex = rowIndex
                                updateData.objectID = originalObjectID
                                updateData.goodID = oldGoodID
                                updateData.goodName = oldGoodName
                                updateData.qttyToUpdate = -oldQtty
                                updateData.lotName = oldLotName
                                updateData.lotPrice = oldPrice
                                updateData.lotID = oldLotID
                                updateData.storeQtty = storeQtty
                                updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original))
                                FillUpdateTable(updateData)

                                qttyToUpdate = currentQtty
                            Else
                                qttyToUpdate = currentQtty - oldQtty
                            End If
                        End If
                    ' Unlike the non-lot branch, this case does not test whether the operation
                    ' state is Edit.
                    Case DataRowState.Unchanged
                        If originalObjectID <> ObjectID Then
                            updateData.rowIndex = rowIndex
                            updateData.objectID = originalObjectID
                            updateData.goodID = goodID
                            updateData.goodName = goodName
                            updateData.qttyToUpdate = -currentQtty
                            updateData.lotName = currentLotName
                            updateData.lotPrice = currentPrice
                            updateData.lotID = currentLotID
                            updateData.storeQtty = storeQtty
                            updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
                            FillUpdateTable(updateData)

                            qttyToUpdate = currentQtty
                        End If
                End Select
                ' The final record carries the current lot fields, so the quantity is posted
                ' against the row's current lot name, price and ID.
                updateData.rowIndex = rowIndex
                updateData.objectID = ObjectID
                updateData.goodID = goodID
                updateData.goodName = goodName
                updateData.qttyToUpdate = qttyToUpdate
                updateData.lotName = currentLotName
                updateData.lotPrice = currentPrice
                updateData.lotID = currentLotID
                updateData.storeQtty = storeQtty
                updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))
                FillUpdateTable(updateData)
            End If
        End Sub

        ''' <summary>
        ''' StoreQuantity, Code, Barcode1, Catalog1 and RowNumber are always read-only. PriceOut is
        ''' editable only when the configuration allows changing sale prices, and DisplaySum only in
        ''' advanced delivery.
        ''' </summary>
        Public Overrides Function GetReadOnlyColumns() As String()
            Dim ret As List(Of String) = New List(Of String)
            ret.AddRange( _
                New String() { _
                "StoreQuantity", _
                "Code", _
                "Barcode1", _
                "Catalog1", _
                "RowNumber"})
            If Not m_config.AllowChangeSalePrice Then
                ret.Add("PriceOut")
            End If
            If Not operOptions.IsAdvancedDelivery Then
                ret.Add("DisplaySum")
            End If
            Return ret.ToArray
        End Function

        ''' <summary>
        ''' Writes prices back to the database only in the New, Copy and osCheck states, so editing
        ''' an existing delivery leaves goods and store prices alone. All prices are brought down to
        ''' base units by dividing by Ratio, with 0 treated as 1.
        ''' </summary>
        Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy, TOperationState.osCheck
                    Dim sCmd As String
                    Dim args() As Object
                    Dim goodID As Integer
                    Dim qtty As Double
                    Dim priceIn As Double
                    Dim priceOut As Double
                    Dim discount As Double
                    Dim ratio As Double = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
                    Dim currencyRate As Double = CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate"))

                    goodID = CInt(OperationTable.Rows(rowIndex).Item("GoodID"))
                    ratio = IIf(ratio = 0, 1, ratio)

                    qtty = CDbl(OperationTable.Rows(rowIndex).Item("Quantity")) * ratio
                    discount = CDbl(OperationTable.Rows(rowIndex).Item("Discount"))
                    priceIn = RecalculatePrice(CDbl(OperationTable.Rows(rowIndex).Item("PriceIn")), currencyRate, discount)

                    priceIn = priceIn / ratio

                    ' The sale price goes through the currency rate only when it will be stored.
                    ' Otherwise it is recalculated with rate 1 and no discount.
                    If UpdateSalePrices Then
                        priceOut = RecalculatePrice(CDbl(OperationTable.Rows(rowIndex).Item("PriceOut")), currencyRate, 0)
                    Else
                        priceOut = RecalculatePrice(CDbl(OperationTable.Rows(rowIndex).Item("PriceOut")), 1, 0)
                    End If

                    priceOut = priceOut / ratio

                    'update the store.Price, goods.PriceOut and goods.PriceIn if needed

                    If Not IsLotsActive Then
                        ' FIFO stores a weighted average purchase price. For example, 10 units in
                        ' store at 5, no earlier rows for the good, and 10 units now at 7 give
                        ' (50+70)/20 = 6. LIFO simply stores the latest price.
                        Select Case lotWorkType
                            Case Configuration.TWorkMethod.wmFIFO
                                Dim dbSum As Double
                                Dim temp As Object
                                Dim newPrice As Double
                                'get qtty from store object in inbound control
                                sCmd = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                                args = New Object() {goodID}
                                temp = dbOperations.ExecuteScalar(sCmd, args)
                                If IsDBNull(temp) Then
                                    dbSum = 0
                                Else
                                    dbSum = CDbl(temp)
                                End If

                                Dim valueBefore As Double
                                Dim originalPrice As Double
                                Dim valueInOperation As Double
                                Dim qttyInOperation As Double

                                ' Earlier rows of this operation for the same good are counted in,
                                ' scaled by the current row's ratio.
                                valueInOperation = GoodSumInOperation(rowIndex, goodID) * ratio
                                qttyInOperation = GoodQttyInOperation(rowIndex, goodID) * ratio

                                sCmd = "SELECT PriceIn FROM goods WHERE ID = ?"
                                args = New Object() {goodID}
                                originalPrice = dbOperations.ExecuteScalar(sCmd, args)

                                ' This guard falls back to the row price instead of dividing. For
                                ' example, with an empty store and no earlier rows,
                                ' dbSum+qttyInOperation is 0 and the new price is simply priceIn.
                                If dbSum + qtty <> 0 And dbSum + qttyInOperation > 0 Then

                                    valueBefore = dbSum * originalPrice
                                    valueBefore += valueInOperation
                                    valueBefore += qtty * priceIn
                                    newPrice = valueBefore / (dbSum + qtty + qttyInOperation)
                                Else
                                    newPrice = priceIn
                                End If

                                ' The extra PriceIn = ? condition changes the good only if its
                                ' price still equals the value read above. The store update below
                                ' applies the same rule to Price.
                                sCmd = "UPDATE goods SET PriceIn = ? WHERE ID = ? AND PriceIn = ?"
                                args = New Object() {newPrice, goodID, originalPrice}
                                dbOperations.ExecuteNonQuery(sCmd, args)
                                sCmd = "UPDATE store SET Price = ? WHERE GoodID = ? AND Price = ?"
                                args = New Object() {newPrice, goodID, originalPrice}
                                dbOperations.ExecuteNonQuery(sCmd, args)
                            ' LIFO overwrites the purchase price in goods and every store row of
                            ' the good with the current row's price.
                            Case Configuration.TWorkMethod.wmLIFO
                                sCmd = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                                args = New Object() {priceIn, goodID}
                                dbOperations.ExecuteNonQuery(sCmd, args)
                                sCmd = "UPDATE store SET Price = ? WHERE GoodID = ?"
                                args = New Object() {priceIn, goodID}
                                dbOperations.ExecuteNonQuery(sCmd, args)
                        End Select
                    Else
                        ' With lots active only goods.PriceIn is overwritten, and store rows keep
                        ' the per-lot prices posted by FillQuantity.
                        sCmd = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                        args = New Object() {priceIn, goodID}
                        dbOperations.ExecuteNonQuery(sCmd, args)
                    End If

                    If (UpdateSalePrices) Then
                        Dim priceOutGroup As String
                        ' The column name comes from this fixed list, so only PriceOut1 to
                        ' PriceOut10 can reach the UPDATE text. Any other group value writes
                        ' PriceOut2.
                        Select Case m_priceGroupToUpdate
                            Case GoodPriceGroup.PriceOut1
                                priceOutGroup = "PriceOut1"
                            Case GoodPriceGroup.PriceOut2
                                priceOutGroup = "PriceOut2"
                            Case GoodPriceGroup.PriceOut3
                                priceOutGroup = "PriceOut3"
                            Case GoodPriceGroup.PriceOut4
                                priceOutGroup = "PriceOut4"
                            Case GoodPriceGroup.PriceOut5
                                priceOutGroup = "PriceOut5"
                            Case GoodPriceGroup.PriceOut6
                                priceOutGroup = "PriceOut6"
                            Case GoodPriceGroup.PriceOut7
                                priceOutGroup = "PriceOut7"
                            Case GoodPriceGroup.PriceOut8
                                priceOutGroup = "PriceOut8"
                            Case GoodPriceGroup.PriceOut9
                                priceOutGroup = "PriceOut9"
                            Case GoodPriceGroup.PriceOut10
                                priceOutGroup = "PriceOut10"
                            Case Else
                                priceOutGroup = "PriceOut2"
                        End Select

                        sCmd = "UPDATE goods SET " & priceOutGroup & " = ? WHERE ID = ?"
                        args = New Object() {priceOut, goodID}
                        dbOperations.ExecuteNonQuery(sCmd, args)
                    End If
            End Select
        End Sub


        ''' <summary>
        ''' Passes the document number and operation type to the AutomaticInboundControl delegate
        ''' only when InboundControl is set.
        ''' </summary>
        Public Overrides Sub OpenInboundControl()
            If InboundControl Then
                AutomaticInboundControl.Invoke(DocNumber, OperType)
            End If
        End Sub

        Public Overrides Function GetDefaultLot() As String
            Return "NA"
        End Function

        ''' <summary>
        ''' A blank or whitespace-only lot name is replaced with the default lot before the base
        ''' validation runs.
        ''' </summary>
        Protected Overrides Function ValidateLotField(ByVal rowIndex As Integer) As Boolean
            If OperationTable.Rows(rowIndex).Item("LotName").ToString.Trim = String.Empty Then
                OperationTable.Rows(rowIndex).Item("LotName") = GetDefaultLot()
            End If
            Return MyBase.ValidateLotField(rowIndex)
        End Function

        ''' <summary>
        ''' Opens a transaction and records a revaluation entry for each row with a positive GoodID,
        ''' using its PriceOut and ObjectID. It then calls the base Save and commits only if that
        ''' returns True; otherwise it rolls back.
        ''' </summary>
        Public Overloads Overrides Function Save(Optional ByVal isCommitTransaction As Boolean = True) As Boolean
            dbOperations.BeginTransaction()

            Busy(True)

            Dim revaluation As New Nomenclatures.Revaluation(dbOperations, Config)

            ' The next AcctA number is read once before the loop and used as the document number
            ' for non-Edit states. Edit uses the existing m_docNumber instead.
            Dim acctA As Integer = GetNextAcctA(OperType)

            For Each row As DataRow In OperationTable.Rows
                If (row.Field(Of Integer)("GoodID") > 0) Then
                    revaluation.SaveRevaluationDate(row.Field(Of Integer)("GoodID"), _
                        row.Field(Of Double)("PriceOut"), _
                        IIf(m_operState = TOperationState.Edit, m_docNumber, acctA), _
                        ObjectID)
                End If
            Next

            Busy(False)

            ' The outcome of the base Save alone decides between commit and rollback of the
            ' transaction opened above.
            If MyBase.Save(isCommitTransaction) Then
                dbOperations.CommitTransaction()
                Return True
            Else
                dbOperations.RollBackTransaction()
                Return False
            End If
        End Function

#End Region

#Region "Private methods"
        ''' <summary>
        ''' Returns the sum of the operation rows before index that hold the passed GoodID
        ''' </summary>
        Private Function GoodSumInOperation(ByVal index As Integer, ByVal goodID As Integer) As Double
            ' Sums only rows before index, so index 0 returns 0. Each row adds Quantity times its
            ' recalculated price, and the quantity is not multiplied by that row's ratio.
            GoodSumInOperation = 0
            If index > 0 Then
                Dim quantityOfRow As Double
                Dim priceOfRow As Double
                Dim currencyOfRow As Double
                Dim discountOfRow As Double
                For cnt As Integer = 0 To index - 1
                    If CInt(OperationTable.Rows(cnt).Item("GoodID")) = goodID Then
                        quantityOfRow = CDbl(OperationTable.Rows(cnt).Item("Quantity"))
                        priceOfRow = CDbl(OperationTable.Rows(cnt).Item("PriceIn"))
                        currencyOfRow = CDbl(OperationTable.Rows(cnt).Item("CurrencyRate"))
                        discountOfRow = CDbl(OperationTable.Rows(cnt).Item("Discount"))
                        GoodSumInOperation += quantityOfRow * RecalculatePrice(priceOfRow, currencyOfRow, discountOfRow)
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Returns the quantity of the operation rows before index that hold the passed GoodID
        ''' </summary>
        Private Function GoodQttyInOperation(ByVal index As Integer, ByVal goodID As Integer) As Double
            ' Counts raw Quantity of rows before index with the same GoodID, without applying any
            ' row's ratio. Index 0 returns 0.
            GoodQttyInOperation = 0
            If index > 0 Then
                Dim quantityOfRow As Double
                For cnt As Integer = 0 To index - 1
                    If CInt(OperationTable.Rows(cnt).Item("GoodID")) = goodID Then
                        quantityOfRow = CDbl(OperationTable.Rows(cnt).Item("Quantity"))
                        GoodQttyInOperation += quantityOfRow
                    End If
                Next
            End If
        End Function

#End Region

    End Class
End Namespace
