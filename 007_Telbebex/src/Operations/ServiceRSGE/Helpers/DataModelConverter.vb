' Converts between the waybill service's models, the local database's rows and the DTOs shown to
' the user, looking up measure codes, VAT groups and partners along the way. ConvertToGoods turns
' the rows that DatabaseHelper.LoadWaybillDetails loads into Good models, and ConvertToGoodDTO
' turns those models into DTOs for display. Downloaded waybills take one of two paths. For display
' they become WaybillDTO rows after empty ones are filtered out. Otherwise ConvertToReportResult
' turns them into an import table, which may ask the user to add a missing partner and needs every
' good to exist locally already.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations.ServiceRSGE.DTOs
Imports Telbebex.Operations.ServiceRSGE.Enums
Imports Telbebex.Operations.ServiceRSGE.Models

Namespace Operations.ServiceRSGE.Helpers
	Friend NotInheritable Class DataModelConverter

		#Region "Methods"

		''' <summary>
		''' Reads the columns ProductName, Measure, Quantity, Price, Total and Barcode by the
		''' aliases LoadWaybillDetails gives them, so renaming one side breaks the other; each row
		''' also costs one VAT group query by product name.
		''' </summary>
		Friend Shared Function ConvertToGoods(source As System.Data.DataTable) As List(Of Good)
			Dim destination As New List(Of Good)

			For Each dataRow As DataRow In source.Rows
				destination.Add(New Good("0",
										 dataRow("ProductName").ToString(),
										 GetMeasureCodeByName(dataRow("Measure").ToString()).ToString(),
										 dataRow("Measure").ToString(),
										 dataRow("Quantity").ToString(),
										 dataRow("Price").ToString(),
										 dataRow("Total").ToString(),
										 dataRow("Barcode").ToString(),
										 "0",
										 DatabaseHelper.GetGoodVatGroup(dataRow("ProductName").ToString()).ToString()))
			Next

			Return destination
		End Function

		''' <summary>
		''' Returns the key of the first measurement whose text equals measurementText exactly, or
		''' 99 when none matches, because FirstOrDefault then yields a default pair whose key
		''' compares equal to Nothing; a matching key that itself equals Nothing also gives 99.
		''' </summary>
		Private Shared Function GetMeasureCodeByName(measurementText As String) As Integer
			Dim measurement = WaybillMeasurementsHelper.GetWaybillMeasurements().FirstOrDefault(Function(item) item.Value = measurementText)
			Return If(measurement.Key = Nothing, 99, CType(measurement.Key, Integer))
		End Function

		''' <summary>
		''' Reverses the codes stored on each Good: the unit id goes back to a measurement name and
		''' the VAT type code back to its VATGroups name, at one database query per good.
		''' </summary>
		Friend Shared Function ConvertToGoodDTO(listOfGoods As List(Of Models.Good)) As List(Of GoodDTO)
			Return listOfGoods.Select(Function(good) New GoodDTO With {
				.Barcode = good.Barcode,
				.Measurement = WaybillMeasurementsHelper.GetMeasurementNameByCode(CType(good.UnitId, Integer)),
				.Name = good.Name,
				.Price = CType(good.Price, Double),
				.Quantity = CType(good.Quantity, Double),
				.TotalPrice = CType(good.Amount, Double),
				.VatType = DatabaseHelper.GetVatGroupNameByCode(CType(good.VatType, Integer))
			}).ToList()
		End Function

		''' <summary>
		'''   Convert the Waybill object to WaybillDTO object
		'''   which has the necessary information for the user.
		''' </summary>
		''' <param name="waybills">The waybill object.</param>
		''' <returns>The created WaybillDTO object.</returns>
		Friend Shared Function ConvertToWaybillDTO(waybills As List(Of Models.Waybill)) As List(Of DTOs.WaybillDTO)
            ' A Nothing list gives Nothing rather than an empty list.
            If waybills Is Nothing Then
                Return Nothing
            End If

            ' Date.Parse only runs on waybills that IsNotEmptyWaybill kept, so both dates are
            ' non-empty here; the partner reads as the seller's TIN in brackets and then the name,
            ' for example "(123) Shop".
            Return waybills.Where(AddressOf IsNotEmptyWaybill) _
							.Select(Function(waybill) New DTOs.WaybillDTO() With {
								.WaybillType = WaybillTypesHelper.GetTypeNameByNumber(CType(waybill.Type, Byte)),
								.Status = WaybillStatusesHelper.GetStatusNameByNumber(CType(waybill.Status, SByte)),
								.CarNumber = waybill.CarNumber,
								.DateOfActivation = Date.Parse(waybill.BeginDate),
								.DateOfCreation = Date.Parse(waybill.CreateDate),
								.Amount = CType(waybill.FullAmount, Double),
								.Partner = $"({waybill.SellerTIN}) {waybill.SellerName}",
								.PlaceOfCommencement = waybill.StartAddress,
								.PlaceOfGraduation = waybill.EndAddress,
								.WaybillNumber = waybill.WaybillNumber
							}).ToList()
        End Function

        ''' <summary>
        ''' A waybill is kept only when its number, buyer TIN, begin date and create date are all
        ''' non-empty; And evaluates all four checks every time.
        ''' </summary>
        Private Shared Function IsNotEmptyWaybill(waybill As Models.Waybill) As Boolean
            Return Not String.IsNullOrEmpty(waybill.WaybillNumber) And
                Not String.IsNullOrEmpty(waybill.BuyerTIN) And
                Not String.IsNullOrEmpty(waybill.BeginDate) And
                Not String.IsNullOrEmpty(waybill.CreateDate)
        End Function

		''' <summary>
		'''   Convert the given waybill object to ReportsResultStructure object.
		''' </summary>
		''' <param name="waybill">The waybill, which will be converted.</param>
		''' <returns>The ReportsResultStructure object which contains the stuff from waybill object.</returns>
		Friend Shared Function ConvertToReportResult([waybill] As Models.Waybill) As ReportsResultStructure
			' The lookup may ask the user to add the seller as a new partner; a declined or failed
			' add gives 0, and then the whole conversion returns Nothing.
			Dim partnerId As Integer = Helpers.DatabaseHelper.GetPartnerIdByTIN(GetPartnerDTO([waybill]))
			If partnerId = Nothing Then
				Return Nothing
			End If
			' The waybill's type is parsed into WaybillTypes and mapped to the local operation
			' type, which is then set on the result and on every row.
			Dim operationType As TOperType = CType([Enum].Parse(GetType(WaybillTypes), [waybill].Type), WaybillTypes).AsOperType()
            Dim importResultTable As ImportOperationTable = ConvertGoodsListToImportOperationTable([waybill].GoodsList.Goods, partnerId, operationType, [waybill].WaybillNumber)
			Return New ReportsResultStructure With {
				.CommandID = ReportResultsCommands.ImportGoodsFromSpreadsheet,
				.IsAdvancedPurchase = True,
				.OperType = operationType,
				.PartnerID = partnerId,
				.ResultTable = importResultTable
			}
		End Function

		''' <summary>
		'''   Convert the given goods as <see cref="Models.Good" />'s list  to <see cref="ImportOperationTable" /> format.
		'''   Note that the goods must be existing locally.
		''' </summary>
		''' <param name="goods">The list of goods for conversion.</param>
		''' <param name="partnerId">The partner id.</param>
		''' <param name="operType">The oper type.</param>
		''' <param name="waybillNumber">The waybill number.</param>
		''' <returns>The converted table.</returns>
		Private Shared Function ConvertGoodsListToImportOperationTable(goods As List(Of Models.Good), partnerId As Integer, operType As TOperType, waybillNumber As String) As ImportOperationTable
			' Builds one row per good, in list order; location and operator are fixed to 1, and
			' the waybill number goes into each row's note.
			Dim result As New ImportOperationTable()
			goods.ForEach(Sub(good)
							  Dim convertedGoodRow As ImportOperationRow = result.NewImportOperationRow()
							  ' The lookup uses BarCode1 only (the name for a good without a barcode), so
							  ' the good must already exist locally.
							  convertedGoodRow.ItemID = Helpers.DatabaseHelper.GetGoodIdByBarcode(good.Barcode, good.Name)
							  convertedGoodRow.PriceOut = CType(good.Price, Double?)
							  convertedGoodRow.Quantity = CType(good.Quantity, Double)
							  convertedGoodRow.PartnerID = partnerId
							  convertedGoodRow.OperType = operType
							  convertedGoodRow.Note = waybillNumber
							  convertedGoodRow.LocationID = 1
							  convertedGoodRow.OperatorID = 1

							  result.Rows.Add(convertedGoodRow)
						  End Sub)
			Return result
		End Function

		Private Shared Function GetPartnerDTO([waybill] As Models.Waybill) As PartnerDTO
            Return New PartnerDTO With {
				.Name = [waybill].SellerName,
				.TIN = [waybill].SellerTIN
			}
		End Function

		Friend Shared Function IsCorrectMeasurement(measurementText As String) As Boolean
			Return WaybillMeasurementsHelper.GetTranslatedMeasurements().Contains(measurementText)
		End Function

        #End Region

	End Class
End Namespace
