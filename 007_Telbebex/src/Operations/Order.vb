Option Strict On
Option Explicit On

Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Resources.EnumDescription
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports Telbebex.Nomenclatures

Namespace Operations
	''' <summary>
	''' Общ клас за всички поръчки към доставчици.
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public Class Order
		Inherits operations
        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="dbApp">Application database</param>
        ''' <param name="dbRepl">Replication database</param>
        ''' <param name="currentConfig">Program configuration</param>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, _
            ByVal currentConfig As Configuration)
            ' Prices and VAT use the sale-side columns PriceOut and VatOut. Keep these two names
            ' in step with the column names used in the Expressions region.
            MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceOut)
            Me.OperType = TOperType.Order
            Me.m_operSign = 0

            operOptions.HasPayment = False
            operOptions.PaintQtty = True
            operOptions.ValidatePartnerDues = True
            operOptions.ApplyPriceRules = True
            Me.calculationPrice = "PriceOut"
            Me.calculationVAT = "VatOut"
        End Sub
#Region "Methods"
        ''' <summary>
        ''' Заглавие на формата във филтъра на документите
        ''' </summary>
        ''' <returns>Текст на заглавието</returns>
        ''' <remarks></remarks>
		Public Overrides Function GetFormText() As String
            Return GetResource("strOrderTooltip")
		End Function
		Public Overrides Function GetCaptionText() As String
			Select Case (Me.OperState)
				Case TOperationState.New, TOperationState.Copy
                    Return GetResource("strOrderOp")
				Case (TOperationState.Edit)
					' The number is padded to ten digits, so 42 shows as 0000000042. The date uses
					' the short date pattern of SystemDTFI.
					Return GetResource("strEditOrderCaption") & " " & GetResource("strNo") & _
                            Format(m_docNumber, "0000000000") & " / " & _
                            m_docDate.ToString("d", SystemDTFI)
				Case Else
                    Return GetResource("strOrderOp")
			End Select
		End Function
        ''' <summary>
        ''' Get operation icon
        ''' </summary>
        ''' <returns>Operation icon</returns>
        ''' <remarks></remarks>
		Public Overrides Function GetOperationIcon() As System.Drawing.Icon
			Return DirectCast(RM.GetObject("IconOrder", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
		End Function
        ''' <summary>
        ''' Връща масив с имена на невъводими колони
        ''' </summary>
        ''' <returns>Масив с имена на невъводими колони</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetReadOnlyColumns() As String()
            Dim list As New List(Of String)
            Select Case (m_operState)
                Case TOperationState.New, TOperationState.Copy
                    ' These columns are lookups or computed values, so they are never typed in.
                    ' PriceOut joins them only when the configuration forbids changing the sale
                    ' price. Opened documents use the base class list.
                    list.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", _
                                                "DisplaySum", "StoreQuantity"})
                    If m_config.AllowChangeSalePrice = False Then
                        list.Add("PriceOut")
                    End If

                    Return list.ToArray
                Case Else
                    Return MyBase.GetReadOnlyColumns()
            End Select
        End Function
        ''' <summary>
        ''' Връща речник с допълнителни възможности за показване за типовете документи 
        ''' </summary>
        ''' <returns>Речник с допълнителни възможности за показване за типовете документи</returns>
        ''' <remarks></remarks>
		Public Overrides Function GetSpecificContextMenuColumn() As System.Collections.Generic.Dictionary(Of TAdditionalColumns, String)
			' Offers the store quantity column in the grid context menu under a localized caption.
			' Keep it in step with GetSpecificAdditionalColumn.
			Return New Generic.Dictionary(Of TAdditionalColumns, String) From {
				{TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty")}
				}
		End Function
        ''' <summary>
        ''' BoundColumn за наличности в складовете
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
		Public Overrides Function GetSpecificAdditionalColumn() As Configuration.TAdditionalColumns()
			Return {TAdditionalColumns.acStdQuantity}
		End Function
#End Region
#Region "Expressions"
        ''' <summary>
        ''' Общ вид формула за изчисляване на сума на ред от документ
        ''' </summary>
        ''' <returns></returns>
        Protected Overrides Function GetExpressionRowSum() As String
			' Returns a DataColumn expression string for the row amount in base currency. With
			' Discount 10, None takes 10% off the price: 100 becomes 90. Separate removes a markup
			' already inside the price: 110 becomes 110 - 110*10/110 = 100. FiscalDevices gives
			' the same result as None, written in factored form. In the PriceAdjust branch, any
			' other discount mode ignores Discount.
			Select Case calcMode
				Case CalculationMode.PriceAdjust
					Select Case discountMode
						Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
							Return GetAmountExpression("PriceOut", False)
						Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
							Return GetAmountExpression("PriceOut", True)
						Case Else
                            Return "Quantity * CurrencyRate * PriceOut"
					End Select
				Case CalculationMode.FiscalDevices
                    Return "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
				Case Else
					Select Case discountMode
						Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
							Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
						Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
							Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
					End Select
					' Reached for discount modes other than None and Separate. The inner Select
					' has no Case Else.
					Return "Quantity * CurrencyRate * PriceOut"
			End Select
		End Function
        ''' <summary>
        ''' Израз за оцветяване на редове с цена под себестойност, ако в конфигурацията е зададено.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionPaintPrice() As String
            ' True when the purchase price exceeds the net sale price. It must apply the same
            ' discount formula as the row sum, or rows are coloured against a different price than
            ' the one charged.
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
        ''' Общ вид формула за изчисляване на сума без ДДС
        ''' </summary>
        ''' <returns></returns>
		Protected Overrides Function GetExpressionDisplaySum() As String
			' Same cases as GetExpressionRowSum but without CurrencyRate, so the amount stays in
			' document currency. In the PriceAdjust branch, other discount modes take the plain
			' product, as the row sum does.
			Dim price As String = "PriceOut"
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
            ' The enum member name is used as a column name in the expression. Renaming
            ' EnVATType.VATOut breaks this expression.
            Return "Quantity * CurrencyRate * " & EnVATType.VATOut.ToString
		End Function
        ''' <summary>
        ''' Израз за изчисляване сума на начисляване за показване.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionDisplayVAT() As String
            ' Same as the VAT sum but without CurrencyRate, for display in document currency.
            Return "Quantity * " & EnVATType.VATOut.ToString
        End Function
#End Region
#Region "Context help"
        ''' <summary>
        ''' Отваря помощта (F1, ?) според типа документ
        ''' </summary>
		Public Overrides Function GetHelpKeyword() As String
			Select Case Me.OperState
				Case TOperationState.New, TOperationState.Copy
                    Return GetResource("strOrderTooltip")

				Case (TOperationState.Edit)
                    Return GetResource("strHelpEditOrders")

				Case Else
                    Return GetResource("strOrderTooltip")
			End Select
		End Function
#End Region
#Region "Serialization"
        Friend Overrides Function GetSerializationFileName() As String
            ' Gives this form its own serialization file, separate from ProformsForm.
            Return "OrderForm"
        End Function
#End Region
#Region "Overriders"
        ''' <summary>
        ''' Array with additional specific columns
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetSpecificColumns() As String()
            ' Store quantity is offered only while the document is being entered, and only if the
            ' configuration does not hide quantities. Opened documents never show it.
            If m_operState <> TOperationState.Edit Then
                If m_config.HideQuantityInGoods Then
                    Return New String() {"PriceOut", "Discount"}
                Else
                    Return New String() {"StoreQuantity", "PriceOut", "Discount"}
                End If
            Else
                Return New String() {"PriceOut", "Discount"}
            End If
        End Function
        ''' <summary>
        ''' Empty method. If quantity is 0 then additional sale quantity columns will be invisible!
        ''' </summary>
        ''' <param name="rowIndex">Row index</param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
            ' do not autofill Quantity
        End Sub
        ''' <summary>
        ''' Връща стойността с която ще се попълва партида
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetDefaultLot() As String
            ' Used when a row is left without a lot.
            Return "NA"
        End Function
        ''' <summary>
        ''' Проверява коректността на въведената партида
        ''' </summary>
        ''' <param name="rowIndex">Номер на ред</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function ValidateLotField(ByVal rowIndex As Integer) As Boolean
            ' A blank or whitespace-only lot is replaced with the default before the base
            ' validation runs. This way the base check sees "NA" rather than an empty value.
            If OperationTable.Rows(rowIndex)("LotName").ToString.Trim = String.Empty Then
                OperationTable.Rows(rowIndex)("LotName") = GetDefaultLot()
            End If
            Return MyBase.ValidateLotField(rowIndex)
        End Function
#End Region

	End Class
End Namespace
