' Holds one loaded line item with an added consignment quantity, and implements a consignment
' return that runs in one of two variants chosen by isConsignBySupplier. The constructor sets the
' operation type, sign, price and VAT columns and options first, then loads configuration and
' builds the operation tables, which depend on those fields. GetDataForOperation reads a
' consignment document's header and rows and sets m_consignDocNumber. ValidateQuantity then checks
' each edited row against that consignment document.
Imports Telbebex.Data
Imports Telbebex.Common.CommonModule
Imports Telbebex.CommonDatabase
Imports Telbebex.Resources
Imports System.Data.SqlClient
Imports Telbebex.Common

Namespace Operations
	''' <summary>
	''' Carries one row built by GetDataForOperation, adding the ConsigQtty column to the shared
	''' operation row fields.
	''' </summary>
	Public Class ConsignationOperationData
		Inherits OperationData

		''' <summary>
		''' Stays 0 when the ConsigQtty column is null, because the loader substitutes 0.
		''' </summary>
		Private m_consigQtty As Double = 0

		Public Property ConsigQuantity() As Double
			Get
				Return m_consigQtty
			End Get
			Set(ByVal value As Double)
				m_consigQtty = value
			End Set
		End Property
	End Class

	Public Class ConsignationReturn
		Inherits ConsignationBase

		Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal currentConfig As Setup.Configuration, ByVal isConsignBySupplier As Boolean)
			' One flag selects both type and sign: the by-supplier variant uses
			' ReceiveConsignationReturn with sign -1, the other ConsignationReturn with sign 1.
			m_operType = If(isConsignBySupplier, TOperType.ReceiveConsignationReturn, TOperType.ConsignationReturn)
			m_operSign = If(isConsignBySupplier, -1, 1)

			' Neither variant takes a payment and both keep lots read-only; quantities are painted
			' only in the by-supplier variant.
			operOptions.HasPayment = False
			operOptions.ReadOnlyLots = True
			operOptions.PaintQtty = isConsignBySupplier

			' GetExpressionRowSum uses calculationPrice, so by-supplier rows are valued at PriceIn
			' and the others at PriceOut.
			calculationPrice = If(isConsignBySupplier, "PriceIn", "PriceOut")
			calculationVAT = If(isConsignBySupplier, "VatIn", "VatOut")

			Me.IsConsignBySupplier = isConsignBySupplier

			' Discounts apply to PriceOut in both variants, whichever price values the row.
			priceToDiscount = DiscountedPrice.PriceOut
			dbOperations = dbApp
			dbReplication = dbRepl

			' m_config must be set before LoadConfiguration, and the fields above before
			' InitOperationTables, so keep this order.
			m_config = currentConfig
			LoadConfiguration()

			InitOperationTables()
			displayManager = New WarehousePro.DisplaysDeviceManager()
		End Sub

		''' <summary>
		''' Each variant gets its own name, so the two forms do not share one serialized state.
		''' </summary>
		Friend Overrides Function GetSerializationFileName() As String
			Return If(IsConsignBySupplier, "ConsignationReturnBySupplierForm", "ConsignationReturnForm")
		End Function

		Public Overrides Function GetCaptionText() As String
			' Edit shows this document's number and date, while View shows the consignment
			' document's number and ConsignDocDate; numbers are padded to ten digits, so 42 prints
			' as 0000000042.
			Select Case OperState
				Case TOperationState.New, TOperationState.Copy
					Return If(IsConsignBySupplier, _
							  Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text"), _
							  Dictionary.GetResource("strHelpConsigReturn"))
				Case TOperationState.Edit
					Return If(IsConsignBySupplier, _
					   Dictionary.GetResource("strEditConsigReturnBySupplierCaption"), _
					   Dictionary.GetResource("strEditConsigReturnCaption")) + " " + _
					   Dictionary.GetResource("strNo") + Format(m_docNumber, "0000000000") + " / " + _
					   m_docDate.ToString("d", SystemDTFI)
				Case TOperationState.View
					Return If(IsConsignBySupplier, _
					   Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text"), _
					   Dictionary.GetResource("strHelpConsigReturn")) + " " + _
					   Dictionary.GetResource("strNo") + Format(m_consignDocNumber, "0000000000") + _
					   " / " + ConsignDocDate.ToString("d", SystemDTFI)
				Case Else
					Return If(IsConsignBySupplier, _
						 Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text"), _
						 Dictionary.GetResource("strHelpConsigReturn"))
			End Select
		End Function

		Protected Overrides Function GetExpressionRowSum() As String
			' The row amount uses the price column chosen for this direction; for example, 2 × 1.5 × 10 gives 30.
			Return "Quantity * CurrencyRate * " & calculationPrice
		End Function

		''' <summary>
		''' Only Edit has its own help keys; every other state uses the same keys as a new document.
		''' </summary>
		Public Overrides Function GetHelpKeyword() As String
			Select Case OperState
				Case TOperationState.New, TOperationState.Copy
					Return If(IsConsignBySupplier, Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text"), Dictionary.GetResource("strHelpConsigReturn"))
				Case TOperationState.Edit
					Return If(IsConsignBySupplier, Dictionary.GetResource("strHelpEditConsigReturnBySupplier"), Dictionary.GetResource("strHelpEditConsigReturn"))
				Case Else
					Return If(IsConsignBySupplier, Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text"), Dictionary.GetResource("strHelpConsigReturn"))
			End Select
		End Function

		''' <summary>
		''' The by-supplier variant keeps the base icon; the other loads IconConsignationReturn from
		''' resources under the invariant culture.
		''' </summary>
		Public Overrides Function GetOperationIcon() As System.Drawing.Icon
			Return If(IsConsignBySupplier, MyBase.GetOperationIcon, DirectCast(RM.GetObject("IconConsignationReturn", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon))
		End Function

		''' <summary>
		''' Base validation runs only for ReceiveConsignationReturn. Each UpdateTable row is then
		''' checked, and the first failing row stops the loop and fills m_invalidData with its
		''' index, the Quantity column and a message.
		''' </summary>
		Protected Overrides Function ValidateQuantity() As Boolean

			Dim result As Boolean

			If m_operType = Common.CommonModule.TOperType.ReceiveConsignationReturn Then
				If Not MyBase.ValidateQuantity Then
					Return False
				End If
			End If

			For Each R As DataRow In UpdateTable.Rows
				Dim ID As Integer = CInt(R("ObjectID"))
				Dim goodID As Integer = CInt(R("GoodID"))
				Dim goodName As String = CStr(R("GoodName"))

				' Rounds to 7 decimals and negates for ReceiveConsignationReturn, so an entered
				' 3.5 is checked as -3.5.
				Dim quantity As Double = MIRound(CDbl(R("Quantity")), 7) * If(m_operType = TOperType.ReceiveConsignationReturn, -1, 1)
				Dim consigQtty As Double = MIRound(CDbl(R("ConsigQtty")), 7)
				Dim storeQtty As Double = MIRound(CDbl(R("StoreQtty")), 7)

				Dim rowIndex As Integer = CInt(R("RowIndex"))

				' With lots active, the check is narrowed to the row's lot by price, name and ID;
				' otherwise it covers the whole good.
				If IsLotsActive Then
					Dim lotPrice As Double = CDbl(R("LotPrice"))
					Dim lotName As String = CStr(R("LotName"))
					Dim lotID As Integer = CInt(R("LotID"))
					result = ValidateConsigQttyFromOperations(m_consignDocNumber, goodID, quantity, lotPrice, lotName, lotID)
				Else
					result = ValidateConsigQttyFromOperations(m_consignDocNumber, goodID, quantity)
				End If

				If Not result Then
					m_invalidData.RowIndex = rowIndex
					m_invalidData.ColumnName = "Quantity"
					If IsLotsActive Then
						' The lot name for the message is read from OperationTable at the row's
						' RowIndex, not from the UpdateTable row.
						m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidConsigQuantityLots"), _
							goodName, OperationTable.Rows(rowIndex)("LotName"))
					Else
						m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidConsigQuantity"), goodName)
					End If

					Return False
				End If
			Next

			Return True
		End Function

		''' <summary>
		''' Runs the consignment load query with the operation type and document number acct, and
		''' returns one ConsignationOperationData per record.
		''' </summary>
		Protected Overrides Function GetDataForOperation(ByVal operType As Common.CommonModule.TOperType, ByVal acct As Integer) As System.Collections.ArrayList
			Dim result As New ArrayList
			Dim isFirstRow As Boolean = False
			Dim row As ConsignationOperationData

			Dim query As String = GetSQLForLoadConsignation()
			Dim parameters() As Object = {CInt(operType), acct}
			Dim reader As IDataReader = dbOperations.ExecuteReader(query, parameters)

			While reader.Read
				' The flag becomes true after the first record, so header fields come only from
				' that record.
				If Not isFirstRow Then
					m_consignDocNumber = CInt(reader("ConsignDoc"))
					' Null IDs default to 1, null texts to an empty string, and a null date to
					' today; texts are cut to 255 characters.
					PartnerID = CInt(IIf(IsDBNull(reader("PartnerID")), _
						1, reader("PartnerID")))
					ObjectID = CInt(IIf(IsDBNull(reader("ObjectID")), _
						1, reader("ObjectID")))
					OperatorID = CInt(IIf(IsDBNull(reader("OperatorID")), _
						1, reader("OperatorID")))
					' Keeps the loaded object so a later change of ObjectID can be compared with
					' it.
					originalObjectID = ObjectID
					m_partnerName = Truncate(CStr(IIf(IsDBNull(reader("PartnerCompany")), _
						String.Empty, reader("PartnerCompany"))), 255)
					m_objectName = Truncate(CStr(IIf(IsDBNull(reader("ObjectName")), _
						String.Empty, reader("ObjectName"))), 255)
					m_operatorName = Truncate(CStr(IIf(IsDBNull(reader("OperatorName")), _
						String.Empty, reader("OperatorName"))), 255)
					m_docDate = CDate(IIf(IsDBNull(reader("Date")), Date.Now.Date, reader("Date")))
					' The document number is taken from the requested acct, not from the query
					' result.
					m_docNumber = acct

					isFirstRow = True
				End If
				row = New ConsignationOperationData
				row.GoodID = CInt(IIf(IsDBNull(reader("GoodID")), 1, reader("GoodID")))
				row.Code = Truncate(CStr(IIf(IsDBNull(reader("GoodCode")), String.Empty, reader("GoodCode"))), 255)
				row.Barcode1 = Truncate(CStr(IIf(IsDBNull(reader("Barcode")), String.Empty, reader("Barcode"))), 255)
				row.Catalog1 = Truncate(CStr(IIf(IsDBNull(reader("Catalog")), String.Empty, reader("Catalog"))), 255)
				row.Name = Truncate(CStr(IIf(IsDBNull(reader("GoodName")), String.Empty, reader("GoodName"))), 255)
				row.Measure = Truncate(CStr(IIf(IsDBNull(reader("GoodMeasure")), String.Empty, reader("GoodMeasure"))), 255)
				' A null ItemRatio becomes 1, while null quantities, prices, discount and VAT
				' values become 0.
				row.ItemRatio = CDbl(IIf(IsDBNull(reader("ItemRatio")), 1, reader("ItemRatio")))
				row.Quantity = CDbl(IIf(IsDBNull(reader("Quantity")), 0, reader("Quantity")))
				row.ConsigQuantity = CDbl(IIf(IsDBNull(reader("ConsigQtty")), 0, reader("ConsigQtty")))
				row.PriceIn = CDbl(IIf(IsDBNull(reader("PriceIn")), 0, reader("PriceIn")))
				row.PriceOut = CDbl(IIf(IsDBNull(reader("PriceOut")), 0, reader("PriceOut")))
				row.Discount = CDbl(IIf(IsDBNull(reader("Discount")), 0, reader("Discount")))
				row.VATValue = CDbl(IIf(IsDBNull(reader("VATValue")), 0, reader("VATValue")))
				row.VATIn = CDbl(IIf(IsDBNull(reader("VATIn")), 0, reader("VATIn")))
				row.VATOut = CDbl(IIf(IsDBNull(reader("VATOut")), 0, reader("VATOut")))
				row.CurrencyID = CInt(IIf(IsDBNull(reader("CurrencyID")), 1, reader("CurrencyID")))
				row.Currency = Truncate(CStr(IIf(IsDBNull(reader("Currency")), String.Empty, reader("Currency"))), 255)

				' Lot fields are read only when lots are active; null end and production dates
				' become the default Date value.
				If IsLotsActive Then
					row.LotID = CInt(IIf(IsDBNull(reader("LotID")), 1, reader("LotID")))
					row.Lot = Truncate(CStr(IIf(IsDBNull(reader("LotName")), String.Empty, reader("LotName"))), 255)
					row.SerialNo = Truncate(CStr(IIf(IsDBNull(reader("SerialNo")), String.Empty, reader("SerialNo"))), 255)
					row.Location = CStr(IIf(IsDBNull(reader("Location")), String.Empty, reader("Location")))
					If reader("EndDate") Is DBNull.Value Then
						row.EndDate = New Date
					Else
						row.EndDate = CDate(reader("EndDate"))
					End If
					If reader("ProductionDate") Is DBNull.Value Then
						row.ProductionDate = New Date
					Else
						row.ProductionDate = CDate(reader("ProductionDate"))
					End If
				End If

				result.Add(row)
			End While

			' With no records, the list is empty and the header fields keep their earlier values.
			reader.Close()
			Return result
		End Function
	End Class
End Namespace
