' Models a proforma invoice as an operation on sale prices. The constructor sets the type, a sign
' of 0, no payment, lots ignored, quantity painting, partner dues checking, and the PriceOut and
' VatOut columns. The expression methods return formula strings over row columns, such as
' Quantity, CurrencyRate, PriceOut and Discount. Which formula is used depends on calcMode and
' discountMode. The caption, help and column methods vary by OperState and configuration.
Option Explicit On
Option Strict On
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Resources.EnumDescription
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration

Namespace Operations
    ''' <summary>
    ''' Фиктурна-Проформа фактура
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ProformInvoice
        Inherits operations

#Region "Constructor"
        Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, _
            ByVal currentConfig As Configuration)
            MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceOut)
            Me.OperType = TOperType.ProformaInvoice
            Me.m_operSign = 0

            Me.operOptions.HasPayment = False
            ' Unlike Order, lots are ignored here, yet GetExceptionBaseColumns still checks
            ' IsLotsActive.
            Me.operOptions.IgnoreLots = True
            Me.operOptions.PaintQtty = True
            Me.operOptions.ValidatePartnerDues = True
            ' These column names match the ones used in the expressions below.
            Me.calculationPrice = "PriceOut"
            Me.calculationVAT = "VatOut"
        End Sub
#End Region

#Region "Methods"
        Public Overrides Function GetFormText() As String
            Return GetResource("strProformToolbar")
        End Function
        Public Overrides Function GetCaptionText() As String
            Select Case (OperState)
                Case TOperationState.New, TOperationState.Copy
                    Return GetResource("strRPTProform")
                Case (TOperationState.Edit)
                    ' The number is padded to ten digits, so DocNumber 42 becomes "0000000042",
                    ' followed by the date in the "d" short-date pattern of SystemDTFI.
                    Return GetResource("strEditProformCaption") & " " & GetResource("strNo") & _
                            Format(m_docNumber, "0000000000") & " / " & _
                            m_docDate.ToString("d", SystemDTFI)
                Case Else
                    Return GetResource("strRPTProform")
            End Select
        End Function
        Public Overrides Function GetOperationIcon() As System.Drawing.Icon
            ' The icon is read with the invariant culture, so the same resource is used whatever
            ' the UI language.
            Return DirectCast(RM.GetObject("IconProformaInvoice", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
        End Function
#End Region

#Region "Expressions"
        ''' <summary>
        ''' Израз за изчисляване на сума на ред
        ''' </summary>
        ''' <returns></returns>
        Protected Overrides Function GetExpressionRowSum() As String
            ' The row sum is converted with CurrencyRate. The Display version of the formula
            ' leaves it out.
            Select Case calcMode
                Case CalculationMode.PriceAdjust
                    Select Case discountMode
                        Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            ' In PriceAdjust mode, the two document-price discount modes are
                            ' passed to GetAmountExpression, with False for exclude-VAT and True
                            ' for include-VAT.
                            Return GetAmountExpression("PriceOut", False)
                        Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return GetAmountExpression("PriceOut", True)
                        Case Else
                            Return "Quantity * CurrencyRate * PriceOut"
                    End Select
                Case CalculationMode.FiscalDevices
                    ' In FiscalDevices mode, the discount is a plain percentage whatever
                    ' discountMode is. For example, Quantity 2, rate 1, PriceOut 10 and Discount
                    ' 20 gives 2 * 1 * 10 * 0.8 = 16.
                    Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
                Case Else
                    Select Case discountMode
                        Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            ' For example, with PriceOut 10 and Discount 20, the unit price is 10
                            ' - 2 = 8, so Quantity 2 at rate 1 gives 16.
                            Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
                        Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            ' Discount is divided by 100 + Discount, so PriceOut 10 and Discount
                            ' 20 gives 10 - 10 * 20 / 120, about 8.33, and Quantity 2 at rate 1
                            ' gives about 16.67.
                            Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                    End Select
                    ' Other discount modes ignore the Discount column completely.
                    Return "Quantity * CurrencyRate * PriceOut"
            End Select
        End Function
        ''' <summary>
        ''' Израз за оцветяване на редове с цена под себестойност, ако в конфигурацията е зададено.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionPaintPrice() As String
            ' The formula depends only on discountMode, not on calcMode. It is true when PriceIn
            ' is above the discounted sale price, for example PriceIn 9 against 10 less 20%, which
            ' is 8.
            Select Case discountMode
                Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"
                Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                Case Else
                    Return "PriceIn > PriceOut"
            End Select
        End Function
        ''' <summary>
        ''' Израз за изчисляване сума без начисляване за показване.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionDisplaySum() As String
            ' The price column name is held once, so that each {0} placeholder repeats it in the
            ' format strings.
            Dim price As String = "PriceOut"
            ' The cases are the same as in GetExpressionRowSum but without CurrencyRate, so the
            ' amounts stay in the document currency.
            Select Case calcMode
                Case CalculationMode.PriceAdjust
                    Select Case discountMode
                        Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            Return GetAmountExpression(price, False)
                        Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return GetAmountExpression(price, True)
                        Case Else
                            Return String.Format("Quantity * {0}", price)
                    End Select
                Case CalculationMode.FiscalDevices
                    Return String.Format("Quantity * {0} * (1 - (Discount / 100))", price)
                Case Else
                    Select Case discountMode
                        Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", price)

                        Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", price)
                    End Select
                    Return String.Format("Quantity * {0}", price)
            End Select
        End Function
        ''' <summary>
        ''' Израз за изчисляване сума на начисляване.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionVATSum() As String
            ' The enum member name VATOut becomes the column name, which gives "Quantity *
            ' CurrencyRate * VATOut".
            Return "Quantity * CurrencyRate * " & EnVATType.VATOut.ToString
        End Function
        ''' <summary>
        ''' Израз за изчисляване сума на начисляване за показване.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionDisplayVAT() As String
            ' This is the same VAT formula without CurrencyRate, for display in the document
            ' currency.
            Return "Quantity * " & EnVATType.VATOut.ToString
        End Function
#End Region

#Region "Serialization"
        Friend Overrides Function GetSerializationFileName() As String
            ' The file name differs from Order's "OrderForm", so each form keeps its own saved
            ' state.
            Return "ProformsForm"
        End Function
#End Region

#Region "Context help"
        Public Overrides Function GetHelpKeyword() As String
            ' Only Edit uses its own help keyword; New, Copy and every other state use the toolbar
            ' text.
            Select Case (OperState)
                Case TOperationState.New, TOperationState.Copy
                    Return GetResource("strProformToolbar")
                Case (TOperationState.Edit)
                    Return GetResource("strHelpEditProforms")
                Case Else
                    Return GetResource("strProformToolbar")
            End Select
        End Function
#End Region

#Region "Overriders"
        ''' <summary>
        ''' Array with additional specific columns
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetSpecificColumns() As String()
            ' Unlike Order, OperState is not checked, so StoreQuantity is shown in edit mode too
            ' unless HideQuantityInGoods is set.
            If m_config.HideQuantityInGoods Then
                Return New String() {"PriceOut", "Discount"}
            Else
                Return New String() {"StoreQuantity", "PriceOut", "Discount"}
            End If
        End Function
        ''' <summary>
        ''' BoundColumn for increase DataTable for operations with Quantity in the Store
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetSpecificContextMenuColumn() As System.Collections.Generic.Dictionary(Of TAdditionalColumns, String)
            ' Maps the store-quantity additional column to its localized context-menu label.
            Return New Generic.Dictionary(Of TAdditionalColumns, String) From {
                {TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty")}
                }
        End Function
        ''' <summary>
        ''' BoundColumn for Quantity in Store
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetSpecificAdditionalColumn() As Configuration.TAdditionalColumns()
            ' Asks for the store-quantity column to be added to the operation table.
            Return {TAdditionalColumns.acStdQuantity}
        End Function

        Protected Overrides Function GetExceptionBaseColumns() As String()
            ' LotName is excepted only while lots are active. Otherwise an empty array is
            ' returned, never Nothing.
            If Me.IsLotsActive = True Then
                Return New String() {"LotName"}
            End If
            Return New String() {}
        End Function
        ''' <summary>
        ''' An empty override, so new rows do not get a quantity filled in automatically.
        ''' </summary>
        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
            'do not autofill Quantity
        End Sub
#End Region

    End Class
End Namespace
