' Models a purchase request. Rows are valued at the purchase price with VatIn, there is no payment
' and lots are ignored. The Get* functions return SQL expression strings and column lists, chosen
' by discount method, operation state, configuration and whether purchase prices are hidden. The
' empty FillQuantity adds no store quantity updates for request rows.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule

Namespace Operations
Public Class Request
    Inherits operations


    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal currentConfig As Setup.Configuration)
        ' Passing DiscountedPrice.PriceIn makes discounts apply to the purchase price, consistent
        ' with calculationPrice below.
        MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.DiscountedPrice.PriceIn)

        m_operType = CommonModule.TOperType.Request
        m_operSign = 0
        operOptions.HasPayment = False
        operOptions.IgnoreLots = True
        Me.calculationPrice = "PriceIn"
        Me.calculationVAT = "VatIn"
    End Sub

    Public Overrides Function GetFormText() As String
        Dim request As String

        request = Resources.Dictionary.GetResource("strRequestTooltip")

        Return request
    End Function

    Public Overrides Function GetCaptionText() As String
        Dim product As String

        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                product = Resources.Dictionary.GetResource("strRequest")

            Case TOperationState.Edit
                ' The document number is zero-padded to ten digits, e.g. 42 becomes "0000000042",
                ' followed by the date in short format.
                product = Resources.Dictionary.GetResource("strEditRequestCaption") & " " & Resources.Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", CommonModule.SystemDTFI())

            Case Else
                product = Resources.Dictionary.GetResource("strRequest")
        End Select

        Return product
    End Function

    Public Overrides Function GetOperationIcon() As System.Drawing.Icon
        ' The icon is looked up in RM under the invariant culture, so every UI language gets the
        ' same image.
        Return CType(RM.GetObject("IconRequest", Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
    End Function

    Protected Overrides Function GetExpressionRowSum() As String
        ' Worked example with Quantity 2, CurrencyRate 1, PriceIn 10 and Discount 20. The first
        ' mode gives 2*(10-2)=16. The second gives 2*(10-10*20/120)≈16.67. The charge method gives
        ' 20.
        Select Case Me.discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' With discount method: prices exclude discount.
                Return "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / 100)))"

            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / (100 + Discount))))"

            Case Else
                ' With charge method: no discounts.
                Return "Quantity * CurrencyRate * PriceIn"
        End Select
    End Function
    ''' <summary>
    ''' Returns a string expression that determines whether to paint goods' price in the 
    ''' View document differently, declared as a SQL clause.
    ''' </summary>
    ''' <returns>String expression for painting the price</returns>
    Protected Overrides Function GetExpressionPaintPrice() As String
        ' Highlights rows whose discounted purchase price is above the sale price. For example,
        ' PriceIn 10 with Discount 10 gives 9, which is above a PriceOut of 8, so the row is
        ' painted.
        Select Case Me.discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' With discount method: prices exclude discount.
                Return "(PriceIn - (PriceIn * (Discount / 100))) > PriceOut"

            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return "(PriceIn - (PriceIn * (Discount / (100 + Discount)))) > PriceOut"

            Case Else
                ' With charge method: no discounts.
                Return "PriceIn > PriceOut"
        End Select
    End Function

    Protected Overrides Function GetExpressionDisplaySum() As String
        Dim priceToDisplay As String

        ' When purchase prices are hidden from the user, the shown sum switches to PriceOut.
        ' Unlike GetExpressionRowSum, there is no CurrencyRate factor here.
        If Me.IsPriceInHidden Then
            priceToDisplay = "PriceOut"
        Else
            priceToDisplay = "PriceIn"
        End If

        Select Case Me.discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' With discount method: prices exclude discount.
                Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", priceToDisplay)

            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", priceToDisplay)

            Case Else
                ' With charge method: no discounts.
                Return String.Format("Quantity * {0}", priceToDisplay)
        End Select
    End Function

    Protected Overrides Function GetExpressionVATSum() As String
        ' The VAT sum is multiplied by CurrencyRate, matching the row sum. The display VAT below
        ' is not.
        Return "Quantity * CurrencyRate * " & EnVATType.VATIn.ToString
    End Function

    Protected Overrides Function GetExpressionDisplayVAT() As String
        ' Follows the same hidden-price rule as GetExpressionDisplaySum, so the shown VAT matches
        ' the shown price.
        If Me.IsPriceInHidden Then
            Return "Quantity * " & EnVATType.VATOut.ToString
        Else
            Return "Quantity * " & EnVATType.VATIn.ToString
        End If
    End Function

    Public Overrides Function GetHelpKeyword() As String
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                Return Resources.Dictionary.GetResource("strRequests")
            Case TOperationState.Edit
                Return Resources.Dictionary.GetResource("strHelpEditRequests")
            Case Else
                ' If operation state is not determined.
                Return Resources.Dictionary.GetResource("strRequests")
        End Select
    End Function

    Friend Overrides Function GetSerializationFileName() As String
        Return "RequestForm"
    End Function

    Public Overrides Function GetSpecificContextMenuColumn() As System.Collections.Generic.Dictionary(Of Setup.Configuration.TAdditionalColumns, String)
        ' Offers the standard store-quantity column in the context menu, labelled with the store
        ' quantity resource.
        Return New Dictionary(Of Setup.Configuration.TAdditionalColumns, String) From {{Setup.Configuration.TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty")}}
    End Function
    Public Overrides Function GetSpecificAdditionalColumn() As Setup.Configuration.TAdditionalColumns()
        Return New Setup.Configuration.TAdditionalColumns() {Setup.Configuration.TAdditionalColumns.acStdQuantity}
    End Function
    Public Overrides Function GetSpecificColumns() As String()
        ' StoreQuantity is included only for new or copied requests, and only when the
        ' configuration doesn't hide goods quantities. Editing always drops it.
        If m_operState <> TOperationState.Edit Then
            If (m_config.HideQuantityInGoods) Then
                Return {"PriceIn", "PriceOut", "Discount"}
            Else
                Return {"StoreQuantity", "PriceIn", "PriceOut", "Discount"}
            End If
        Else
            Return {"PriceIn", "PriceOut", "Discount"}
        End If
    End Function

    Protected Overrides Function GetExceptionBaseColumns() As String()

        ' LotName is excluded from the base columns only while lots are active.
        If IsLotsActive Then
            Return {"LotName"}
        Else
            Return New String() {}
        End If

    End Function

    Public Overrides Function GetReadOnlyColumns() As String()
        Select Case m_operState
            Case TOperationState.Edit
                Return MyBase.GetReadOnlyColumns()
            ' New and copied requests lock codes, row number, display sum and store quantity.
            ' PriceOut stays editable only if AllowChangeSalePrice is set.
            Case TOperationState.New, TOperationState.Copy
                Dim lst As New List(Of String)
                lst.AddRange({"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "StoreQuantity"})
                If Not m_config.AllowChangeSalePrice Then
                    lst.Add("PriceOut")
                End If

                Return lst.ToArray
            Case Else
                Return MyBase.GetReadOnlyColumns()
        End Select
    End Function

    ''' <summary>
    ''' Left empty with no MyBase call, so request rows never add entries to the update table,
    ''' unlike the credit note's version.
    ''' </summary>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)

    End Sub
End Class
End Namespace
