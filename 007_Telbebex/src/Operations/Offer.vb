' Defines the offer operation: a document priced at selling prices that takes no payment, ignores
' lots and has operation sign 0. Its overrides return resource texts, icons and help keywords by
' state, and choose which grid columns appear. They also build the expression strings the base
' operation uses for row sums, displayed sums, VAT and the price-warning paint rule. These
' expressions switch on calcMode and discountMode, so changing either setting changes how every
' row total is computed.
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace Operations
    ''' <summary>
    ''' Domain, containing business logic
    ''' </summary>
    Public Class Offer
        Inherits operations
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration)
            ' Discounted prices are based on PriceOut, matching calculationPrice set below.
            MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.DiscountedPrice.PriceOut)

            OperType = CommonModule.TOperType.Offer

            m_operSign = 0

            operOptions.HasPayment = False
            operOptions.IgnoreLots = True
            operOptions.PaintQtty = True
            operOptions.ValidatePartnerDues = True
            operOptions.ApplyPriceRules = True

            ' Names of the row columns used as the price and VAT basis in calculations.
            calculationPrice = "PriceOut"
            calculationVAT = "VatOut"
        End Sub

        Public Overrides Function GetFormText() As String
            Return Dictionary.GetResource("strOfferTooltip")
        End Function

        ''' <summary>
        ''' Returns Operation's caption title
        ''' </summary>
        ''' <returns>String value with caption title according to operation's state</returns>
        Public Overrides Function GetCaptionText() As String
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    Return Dictionary.GetResource("strRPTOffer")
                Case TOperationState.Edit
                    ' Edit mode shows the document number padded to ten digits and the date in
                    ' short format; for example, number 42 becomes 0000000042. New, Copy and any
                    ' other state share the plain offer title.
                    Return Dictionary.GetResource("strEditOfferCaption") & " " & Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI())
                Case Else
                    Return Dictionary.GetResource("strRPTOffer")
            End Select
        End Function

        Public Overrides Function GetOperationIcon() As System.Drawing.Icon
            Return RM.GetObject("IconOffer", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Returns an expression over a row's columns for its total in base currency. Take Quantity
        ''' 2, CurrencyRate 1, PriceOut 10 and Discount 20, outside PriceAdjust and FiscalDevices.
        ''' The exclude-VAT method gives 2 × (10 − 2) = 16. The include-VAT method removes 20/120 of
        ''' the price, giving 2 × 8.33 ≈ 16.67. Any other method ignores the discount and gives 20.
        ''' </summary>
        Protected Overrides Function GetExpressionRowSum() As String
            Select Case calcMode
                Case CalculationMode.PriceAdjust
                    Select Case discountMode
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            ' PriceAdjust delegates both discount methods to GetAmountExpression,
                            ' the second with its flag set.
                            Return GetAmountExpression("PriceOut")
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return GetAmountExpression("PriceOut", True)
                        Case Else
                            Return "Quantity * CurrencyRate * PriceOut"
                    End Select
                Case CalculationMode.FiscalDevices
                    ' Fiscal-device mode always applies the discount as a plain percentage: 2 × 1
                    ' × 10 × 0.8 = 16 for the figures above.
                    Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
                Case Else
                    Select Case discountMode
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                    End Select
                    Return "Quantity * CurrencyRate * PriceOut"
            End Select
        End Function

        ''' <summary>
        ''' Returns a boolean expression that is true when the purchase price exceeds the selling
        ''' price after discount, using the row-sum discount formulas. For PriceIn 9, PriceOut 10
        ''' and Discount 20, the exclude-VAT method compares 9 &gt; 8 and is true, while other
        ''' methods compare 9 &gt; 10 and are false. The calculation mode is not consulted here.
        ''' </summary>
        Protected Overrides Function GetExpressionPaintPrice() As String
            Select Case discountMode
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                Case Else
                    Return "PriceIn > PriceOut"
            End Select
        End Function

        ''' <summary>
        ''' Same rules as GetExpressionRowSum but without CurrencyRate. In PriceAdjust mode any
        ''' other discount method uses the plain product, as the row sum does.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplaySum() As String
            ' Every branch formats this same column name, so changing it here moves every
            ' displayed sum to another price.
            Dim pricePart As String = "PriceOut"

            Select Case calcMode
                Case CalculationMode.PriceAdjust
                    Select Case discountMode
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            Return GetAmountExpression(pricePart)
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return GetAmountExpression(pricePart, True)
                        Case Else
                            Return String.Format("Quantity * {0}", pricePart)
                    End Select
                Case CalculationMode.FiscalDevices
                    Return String.Format("Quantity * {0} * (1 - (Discount / 100))", pricePart)
                Case Else
                    Select Case discountMode
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", pricePart)
                        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", pricePart)
                    End Select
                    Return String.Format("Quantity * {0}", pricePart)
            End Select
        End Function

        Protected Overrides Function GetExpressionVATSum() As String
            ' The enum member's name, VATOut, serves as the column name in the expression; the
            ' displayed variant below drops CurrencyRate.
            Return "Quantity * CurrencyRate * " & EnVATType.VATOut.ToString()
        End Function

        Protected Overrides Function GetExpressionDisplayVAT() As String
            Return "Quantity * " & EnVATType.VATOut.ToString()
        End Function

        Public Overrides Function GetHelpKeyword() As String
            ' The help keyword follows the same state split as the caption.
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    Return Dictionary.GetResource("strOfferTooltip")
                Case TOperationState.Edit
                    Return Dictionary.GetResource("strHelpEditOffers")
                Case Else
                    Return Dictionary.GetResource("strOfferTooltip")
            End Select
        End Function
        Friend Overrides Function GetSerializationFileName() As String
            ' Matches the name of the OfferForm class.
            Return "OfferForm"
        End Function

        ''' <summary>
        ''' Provides specific GoodGrid columns
        ''' </summary>
        Overrides Function GetSpecificColumns() As String()
            ' With HideQuantityInGoods set, StoreQuantity is left out of the goods grid columns.
            If m_config.HideQuantityInGoods Then
                Return New String() {"PriceOut", "Discount"}
            End If
            Return New String() {"StoreQuantity", "PriceOut", "Discount"}
        End Function

        Public Overrides Function GetSpecificContextMenuColumn() As System.Collections.Generic.Dictionary(Of Configuration.TAdditionalColumns, String)
            ' Only the standard quantity column is offered, labelled with the store-quantity
            ' resource text.
            Return New System.Collections.Generic.Dictionary(Of Configuration.TAdditionalColumns, String) From {{Configuration.TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty")}}
        End Function

        Public Overrides Function GetSpecificAdditionalColumn() As Configuration.TAdditionalColumns()
            Return New Configuration.TAdditionalColumns() {Configuration.TAdditionalColumns.acStdQuantity}
        End Function

        ''' <summary>
        ''' Provides non-editable and non-visible GoodGrid columns
        ''' </summary>
        Protected Overrides Function GetExceptionBaseColumns() As String()
            ' LotName is excluded only while lots are active; otherwise no base column is
            ' excluded.
            If IsLotsActive Then Return New String() {"LotName"}
            Return New String() {}
        End Function

        ''' <summary>
        ''' Empty, so no quantity is filled in for offer rows.
        ''' </summary>
        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        End Sub

    End Class
End Namespace
