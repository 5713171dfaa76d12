' Implements the warranty-card document on top of the shared operations base class. Its grid
' expressions make every row sum, VAT sum and displayed amount zero, and it adds SerialNo and
' Period columns that InsertOperationData saves into the Lot and Note columns of the operations
' table. Rows come from three places: an import table, a saved document read back by type and
' number, or one or more source documents whose lot serial numbers and end dates become SerialNo
' and Period. AddOperationRow and ModifyOperationRow set skipCalculateTotal while they fill a row.
' GroupSimilarItems merges rows with the same GoodID by chaining GetOperationData,
' ModifyOperationRow and DeleteOperationRow.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Resources

Namespace Operations

Partial Public Class Warranty
	Inherits operations

	''' <summary>
	''' Warranty Card constructor
	''' </summary>
	Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration)
		MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.DiscountedPrice.None)

		' A sign of zero is written into the Sign column of each row that InsertOperationData
		' stores.
		m_operType = CommonModule.TOperType.WarrantyCard
		m_operSign = 0
		operOptions.HasPayment = False
		operOptions.IgnoreLots = True
		' With IsLotsActive False, GetExceptionBaseColumns returns the two-column list unless the
		' flag is changed later.
		IsLotsActive = False
	End Sub

	''' <summary>
	''' Retrieves Warranty Card form text
	''' </summary>
	''' <returns>String</returns>
	Public Overrides Function GetFormText() As String
		Return Dictionary.GetResource("strGuaranteeTooltip")
	End Function

	''' <summary>
	''' Retrieves Warranty Card form caption text
	''' </summary>
	''' <returns>String</returns>
	Public Overrides Function GetCaptionText() As String
		Dim strCaption As String

		' New, Transformation and any other state get the plain title. Edit adds the document
		' number padded to ten digits plus the short date, so document 42 shows as 0000000042.
		Select Case OperState
			Case CommonModule.TOperationState.New, CommonModule.TOperationState.Transformation
				strCaption = Dictionary.GetResource("strWarrantyCard")
			Case CommonModule.TOperationState.Edit
				strCaption = Dictionary.GetResource("strEditGuaranteeCaption") & " " & Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI)
			Case Else
				strCaption = Dictionary.GetResource("strWarrantyCard")
		End Select

		Return strCaption
	End Function

	''' <summary>
	''' Retrieves Warranty Card form icon
	''' </summary>
	''' <returns>Icon</returns>
	Public Overrides Function GetOperationIcon() As System.Drawing.Icon
		' The icon is looked up with the invariant culture, so the same resource is returned
		' whatever the UI language is.
		Return CType(RM.GetObject("IconWarrantyCard", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
	End Function

	''' <summary>
	''' Retrieves Warranty Card RowSum expression
	''' </summary>
	''' <returns>Expression as string</returns>
	Protected Overrides Function GetExpressionRowSum() As String
		' The returned text is an expression over the row's columns; multiplying Quantity by zero
		' makes every row sum 0 whatever the price.
		Return "Quantity * 0"
	End Function

	''' <summary>
	''' Retrieves Warranty Card PaintPrice expression
	''' </summary>
	''' <returns>Expression as string</returns>
	Protected Overrides Function GetExpressionPaintPrice() As String
		' The expression is true for any non-negative PriceIn, including the zero prices that
		' GetOperationData forces.
		Return "PriceIn >= 0"
	End Function

	''' <summary>
	''' Retrieves Warranty Card VATSum expression
	''' </summary>
	''' <returns>Expression as string</returns>
	Protected Overrides Function GetExpressionVATSum() As String
		Return "Quantity * 0"
	End Function

	''' <summary>
	''' The displayed sum reuses the zero VAT expression, so the grid shows 0 for each row.
	''' </summary>
	Protected Overrides Function GetExpressionDisplaySum() As String
		Return GetExpressionVATSum()
	End Function

	Protected Overrides Function GetExpressionDisplayVAT() As String
		Return GetExpressionVATSum()
	End Function

	''' <summary>
	''' The help keyword follows the same state split as GetCaptionText: Edit gets its own keyword,
	''' and every other state shares one.
	''' </summary>
	Public Overrides Function GetHelpKeyword() As String
		Dim helpKeyword As String

		Select Case OperState
			Case CommonModule.TOperationState.New, CommonModule.TOperationState.Transformation
				helpKeyword = Dictionary.GetResource("strGuarantees")
			Case CommonModule.TOperationState.Edit
				helpKeyword = Dictionary.GetResource("strHelpEditGuarantees")
			Case Else
				helpKeyword = Dictionary.GetResource("strGuarantees")
		End Select

		Return helpKeyword
	End Function

	Friend Overrides Function GetSerializationFileName() As String
		Return "WarrantyForm"
	End Function

	''' <summary>
	''' These names match the two columns that InitOperationTables appends to the operation table.
	''' </summary>
	Public Overrides Function GetSpecificColumns() As String()
		Return {"SerialNo", "Period"}
	End Function

	''' <summary>
	''' Left empty, so this operation does nothing when the base logic asks it to fill a row's
	''' quantity.
	''' </summary>
	Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
	End Sub

	Protected Overrides Sub InitOperationTables()
		Dim colOperation As DataColumn

		' The base columns must exist first; SerialNo and Period are then appended after them.
		MyBase.InitOperationTables()

		colOperation = New DataColumn("SerialNo", GetType(String))
		' A single space is the default, the same placeholder that InsertOperationData writes when
		' a value is empty.
		colOperation.DefaultValue = " "
		OperationTable.Columns.Add(colOperation)

		colOperation = New DataColumn("Period", GetType(String))
		colOperation.DefaultValue = " "
		OperationTable.Columns.Add(colOperation)

		colOperation.Dispose()
	End Sub

	Protected Overrides Function GetExceptionBaseColumns() As String()
		' LotName is excluded only when lots are active. The constructor turns them off, so the
		' shorter list is the usual result.
		If IsLotsActive = True Then
			Return {"Currency", "DisplaySum", "LotName"}
		Else
			Return {"Currency", "DisplaySum"}
		End If
	End Function

	''' <summary>
	''' Creates WarrantyOperationData and fills it with data
	''' from the row set as <c>rowToGet</c>
	''' </summary>
	''' <param name="rowToGet">DataRow to get data from</param>
	''' <returns>Filled WarrantyOperationData</returns>
	Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
		' Prices, discount and VAT are forced to zero whatever the row holds. Only identity,
		' quantity and currency fields are copied.
		Dim rowData As New WarrantyOperationData()

		rowData.GoodID = rowToGet("GoodID")
		rowData.Code = rowToGet("Code")
		rowData.Barcode1 = rowToGet("Barcode1")
		rowData.Catalog1 = rowToGet("Catalog1")
		rowData.Name = rowToGet("Name")
		rowData.Measure = rowToGet("Measure")
		rowData.Quantity = rowToGet("Quantity")
		rowData.StoreQuantity = rowToGet("StoreQuantity")
		rowData.PriceIn = 0
		rowData.PriceOut = 0
		rowData.Discount = 0
		rowData.VATIn = 0
		rowData.VATOut = 0
		rowData.CurrencyID = rowToGet("CurrencyID")
		rowData.Currency = rowToGet("Currency")
		' When SerialNo or Period is DBNull, the property keeps the default value of the new
		' WarrantyOperationData.
		If rowToGet("SerialNo") IsNot System.Convert.DBNull Then
			rowData.SerialNo = rowToGet("SerialNo")
		End If
		If rowToGet("Period") IsNot System.Convert.DBNull Then
			rowData.Period = rowToGet("Period")
		End If
		' LotID is read only when lots are configured, the same condition under which
		' AddOperationRow writes that column.
		If Config.Lot = True Then rowData.LotID = rowToGet("LotID")

		Return rowData
	End Function

	''' <summary>
	''' Executes the query for inserting specific operation data
	''' </summary>
	''' <param name="rowData">WarrantyOperationData to insert</param>
	Protected Overrides Sub InsertOperationData(ByVal rowData As OperationData)
		Dim SqlCommand As String
		Dim Args() As Object

		With CType(rowData, WarrantyOperationData)
			' A LotID of 0 is stored as 1, and an empty SerialNo or Period becomes a single space,
			' matching the column defaults.
			If .LotID = 0 Then .LotID = 1
			If .SerialNo = String.Empty Then .SerialNo = " "
			If .Period = String.Empty Then .Period = " "

			' SerialNo goes into the Lot column and Period into Note, and both reads of this
			' document map them back the same way. UserRealTime comes from the server clock
			' through GETDATE, not from the row.
			SqlCommand = "INSERT INTO operations (OperType, Acct, PartnerID, ObjectID, OperatorID, GoodID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount," & _
							" CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)" & _
							"  VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?," & _
							 " ?, ?, ?, ?, ?, ?, ?, GETDATE())" 'This is for the date

			' The 21 values follow the 21 placeholders in order. Only the first entry of
			' DocSourceNumber is stored as SrcDocID.
			Args = New Object() {OperType, m_docNumber, PartnerID, ObjectID, OperatorID, .GoodID, .Quantity, m_operSign, .PriceIn, .PriceOut, .VATIn, .VATOut,
								 .Discount, rowData.CurrencyID, rowData.CurrencyRate, m_docDate, .SerialNo, .LotID, .Period, DocSourceNumber(0), loggedUserID}
		End With
		dbOperations.ExecuteNonQuery(SqlCommand, Args)
	End Sub

	''' <summary>
	''' Reads data for WarrantyOperationData from tblImport
	''' </summary>
	''' <param name="tblImport">ImportOperationTable to read from</param>
	''' <param name="checkPurchasePrice">Specifies if PurchasePrice in import table should be used</param>
	Protected Overrides Function GetDataForOperation(ByRef tblImport As ImportOperationTable, Optional ByVal checkPurchasePrice As Boolean = False) As System.Collections.ArrayList
		Dim arrData As New ArrayList
		Dim rowData As WarrantyOperationData
		Dim blnPartnerFilled As Boolean = False

		For Each row As ImportOperationRow In tblImport.Rows
			' Partner, location and operator names are taken from the first import row only; the
			' remaining rows supply only items.
			If blnPartnerFilled = False Then
				PartnerID = row.PartnerID
				ObjectID = row.LocationID
				OperatorID = row.OperatorID
				' An operator ID of zero or below falls back to the active user.
				If OperatorID <= 0 Then
					OperatorID = m_config.ActiveUserID
				End If
				originalObjectID = ObjectID
				m_partnerName = CType(dbReplication.ExecuteScalar("SELECT Company FROM partners WHERE ID = ?", row.PartnerID), String).Trim
				m_objectName = CType(dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = ?", row.LocationID), String).Trim
				m_operatorName = CType(dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", OperatorID), String).Trim
				blnPartnerFilled = True
			End If

			rowData = New WarrantyOperationData
			rowData.GoodID = row.ItemID
			' Each goods attribute is read with its own scalar query by ItemID, and string values
			' are trimmed.
			rowData.Code = CType(dbReplication.ExecuteScalar("SELECT Code FROM goods WHERE ID = ?", row.ItemID), String).Trim
			rowData.Barcode1 = CType(dbReplication.ExecuteScalar("SELECT Barcode1 FROM goods WHERE ID = ?", row.ItemID), String).Trim
			rowData.Catalog1 = CType(dbReplication.ExecuteScalar("SELECT Catalog1 FROM goods WHERE ID = ?", row.ItemID), String).Trim
			rowData.Name = CType(dbReplication.ExecuteScalar("SELECT Name FROM goods WHERE ID = ?", row.ItemID), String).Trim
			rowData.Measure = CType(dbReplication.ExecuteScalar("SELECT Measure1 FROM goods WHERE ID = ?", row.ItemID), String).Trim
			rowData.ItemRatio = CType(dbReplication.ExecuteScalar("SELECT [Ratio] FROM goods WHERE ID = ?", row.ItemID), Double)
			rowData.Quantity = row.Quantity

			' The imported purchase price is used only when checkPurchasePrice is set and the row
			' has a value. Otherwise the price stored on the goods record is used.
			If checkPurchasePrice Then
				If row.PriceIn.HasValue Then
					rowData.PriceIn = row.PriceIn.Value
				Else
					rowData.PriceIn = CType(dbReplication.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", row.ItemID), Double)
				End If
			Else
				rowData.PriceIn = CType(dbReplication.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", row.ItemID), Double)
			End If
			If row.PriceOut.HasValue Then
				rowData.PriceOut = row.PriceOut.Value
			Else
				' Without an imported selling price, the goods PriceOut2 value is used.
				rowData.PriceOut = CType(dbReplication.ExecuteScalar("SELECT PriceOut2 FROM goods WHERE ID = ?", row.ItemID), Double)
			End If
			' The VAT percentage is divided by 100, so a group value of 20 gives 0.2.
			rowData.VATValue = CType(dbReplication.ExecuteScalar("SELECT (vatgroups.VATValue / 100) FROM vatgroups, goods WHERE goods.ID = ? AND goods.TaxGroup = vatgroups.ID", row.ItemID), Double)
			rowData.Discount = 0
			' Imported rows always use currency ID 1 at rate 1, whatever currency the import
			' source had.
			rowData.CurrencyID = 1
			rowData.CurrencyRate = 1
			rowData.Currency = CType(dbReplication.ExecuteScalar("SELECT [Currency] FROM currencies WHERE ID = 1"), String).Trim()
			' The import carries no warranty details, so both fields start empty and are turned
			' into spaces when saved.
			rowData.SerialNo = String.Empty
			rowData.Period = String.Empty

			' A missing import timestamp becomes the current local time.
			If Not row.UserRealTime.HasValue Then
				rowData.UserRealTime = System.DateTime.Now
			Else
				rowData.UserRealTime = row.UserRealTime.Value
			End If

			arrData.Add(rowData)
		Next row

		Return arrData
	End Function

	''' <summary>
	''' Reads data for WarrantyOperationData from operations
	''' related to the operation with the number <c>acct</c>
	''' </summary>
	''' <param name="operType">OperType</param>
	''' <param name="acct">Acct</param>
	Protected Overrides Function GetDataForOperation(ByVal operType As CommonModule.TOperType, ByVal acct As Integer) As System.Collections.ArrayList
		Dim SqlCommand As String
		Dim Args() As Object
		Dim arrData As New ArrayList
		Dim drResult As System.Data.IDataReader
		Dim rowData As WarrantyOperationData
		Dim blnPartnerFilled As Boolean = False

		' Lot and Note are read back as SerialNo and Period, mirroring InsertOperationData. Rows
		' are ordered by operations.ID, so they come back in insertion order. The inner joins drop
		' any row whose partner, object, user, goods, currency or VAT group record is missing.
		SqlCommand = "SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," & vbCrLf & _
				" partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," & vbCrLf & _
				 " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog]," & vbCrLf & _
				 " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, operations.Lot AS SerialNo, operations.Note AS Period, operations.LotID AS LotID," & vbCrLf & _
				 " operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut, operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue," & vbCrLf & _
				 " operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.Date AS [Date], operations.Note AS DocNote, operations.CurrencyID, currencies.Currency AS [Currency]" & vbCrLf & _
				 " FROM operations, partners, objects, users, goods, currencies, vatgroups" & vbCrLf & _
				 " WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND" & vbCrLf & _
				 " operations.GoodID = goods.ID AND operations.CurrencyID = currencies.ID AND operations.OperType = ? AND operations.Acct = ? AND" & vbCrLf & _
				 " vatgroups.ID = goods.TaxGroup" & vbCrLf & _
				 " ORDER BY operations.ID"
		Args = New Object() {operType, acct}

		drResult = dbOperations.ExecuteReader(SqlCommand, Args)

		While drResult.Read
			' Header fields come from the first row. Missing IDs default to 1, and names are cut
			' to 255 characters.
			If blnPartnerFilled = False Then
				PartnerID = IIf(IsDBNull(drResult("PartnerID")), 1, drResult("PartnerID"))
				ObjectID = IIf(IsDBNull(drResult("ObjectID")), 1, drResult("ObjectID"))
				OperatorID = IIf(IsDBNull(drResult("OperatorID")), 1, drResult("OperatorID"))
				originalObjectID = ObjectID
				m_partnerName = Truncate(IIf(IsDBNull(drResult("PartnerCompany")), String.Empty, drResult("PartnerCompany")), 255)
				m_objectName = Truncate(IIf(IsDBNull(drResult("ObjectName")), String.Empty, drResult("ObjectName")), 255)
				m_operatorName = Truncate(IIf(IsDBNull(drResult("OperatorName")), String.Empty, drResult("OperatorName")), 255)
				m_docDate = IIf(IsDBNull(drResult("Date")), System.DateTime.Now.Date, drResult("Date"))
				' The requested number becomes the document number, so GetCaptionText shows it in
				' Edit state.
				m_docNumber = acct

				blnPartnerFilled = True
			End If

			rowData = New WarrantyOperationData
			rowData.GoodID = IIf(IsDBNull(drResult("GoodID")), 1, drResult("GoodID"))
			rowData.Code = Truncate(IIf(IsDBNull(drResult("GoodCode")), String.Empty, drResult("GoodCode")), 255)
			rowData.Barcode1 = Truncate(IIf(IsDBNull(drResult("Barcode")), String.Empty, drResult("Barcode")), 255)
			rowData.Catalog1 = Truncate(IIf(IsDBNull(drResult("Catalog")), String.Empty, drResult("Catalog")), 255)
			rowData.Name = Truncate(IIf(IsDBNull(drResult("GoodName")), String.Empty, drResult("GoodName")), 255)
			rowData.Measure = Truncate(IIf(IsDBNull(drResult("GoodMeasure")), String.Empty, drResult("GoodMeasure")), 255)
			rowData.Quantity = IIf(IsDBNull(drResult("Quantity")), 0, drResult("Quantity"))
			rowData.PriceIn = IIf(IsDBNull(drResult("PriceIn")), 0, drResult("PriceIn"))
			rowData.PriceOut = IIf(IsDBNull(drResult("PriceOut")), 0, drResult("PriceOut"))
			rowData.Discount = IIf(IsDBNull(drResult("Discount")), 0, drResult("Discount"))
			rowData.VATValue = IIf(IsDBNull(drResult("VATValue")), 0, drResult("VATValue"))
			rowData.VATIn = IIf(IsDBNull(drResult("VATIn")), 0, drResult("VATIn"))
			rowData.VATOut = IIf(IsDBNull(drResult("VATOut")), 0, drResult("VATOut"))
			rowData.CurrencyID = IIf(IsDBNull(drResult("CurrencyID")), 1, drResult("CurrencyID"))
			rowData.Currency = Truncate(IIf(IsDBNull(drResult("Currency")), String.Empty, drResult("Currency")), 255)
			rowData.SerialNo = Truncate(IIf(IsDBNull(drResult("SerialNo")), String.Empty, drResult("SerialNo")), 255)
			' A missing Period becomes a single space, the same placeholder used on insert.
			rowData.Period = IIf(IsDBNull(drResult("Period")), " ", drResult("Period"))
			rowData.LotID = IIf(IsDBNull(drResult("LotID")), 1, drResult("LotID"))

			arrData.Add(rowData)
		End While
		' The reader is closed only after every row has been read. An exception inside the loop
		' leaves this line unreached.
		drResult.Close()

		Return arrData
	End Function

	''' <summary>
	''' Reads data for <c>WarrantyOperationData</c> from operations
	''' related to the operation with the number <c>sourceDocNumber</c>
	''' </summary>
	''' <param name="sourceDocNumber">int[]</param>
	Protected Overrides Function GetDataForTransformation(ByVal sourceDocNumber() As Integer) As System.Collections.ArrayList
		Dim SqlCommand As String
		Dim Args() As Object
		Dim arrData As New ArrayList
		Dim dsResult As System.Data.DataSet
		Dim rowSource As DataRow
		Dim rowData As WarrantyOperationData
		Dim blnPartnerFilled As Boolean = False
		Dim arrOperNums() As String

		' The currency list is loaded before the loop reads
		' Nomenclatures.Currency.DefaultCurrency.
		Dim currency As New Nomenclatures.Currency(dbOperations, dbReplication, Config)
		currency.Load()

		' Document numbers are turned into text and joined straight into the IN list, so {12, 15}
		' gives "IN (12, 15)". Only the operation type is passed as a parameter.
		arrOperNums = Array.ConvertAll(Of Integer, String)(sourceDocNumber, AddressOf ConvertIntToString)

		' This query joins lots, so SerialNo and Period come from the lot's serial number and end
		' date. A source row without a matching lot is left out.
		SqlCommand = "SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," & vbCrLf & _
				" partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," & vbCrLf & _
				 " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog]," & vbCrLf & _
				 " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.PriceIn AS PurchasePrice, lots.SerialNo AS SerialNo," & vbCrLf & _
				 " lots.EndDate AS Period, operations.LotID AS LotID, operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut," & vbCrLf & _
				 " operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue, operations.VATIn AS VATIn, operations.VATOut AS VATOut," & vbCrLf & _
				 " operations.Date AS [Date], operations.Note AS DocNote, operations.CurrencyID, currencies.Currency AS [Currency]" & vbCrLf & _
				 " FROM operations, partners, objects, users, goods, currencies, vatgroups, lots" & vbCrLf & _
				 " WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND" & vbCrLf & _
				 " operations.GoodID = goods.ID AND operations.LotID = lots.ID AND operations.CurrencyID = currencies.ID AND operations.OperType = ? AND operations.Acct IN (" & String.Join(", ", arrOperNums) & ") AND" & vbCrLf & _
				 " vatgroups.ID = goods.TaxGroup" & vbCrLf & _
				 " ORDER BY operations.ID"
		Args = New Object() {docSourceOperType}

		Try
			' The source documents are read from the replication database, while the
			' saved-document read above uses dbOperations.
			dsResult = dbReplication.ExecuteDataset(SqlCommand, Args)
			For Each rowSource In dsResult.Tables(0).Rows
				If blnPartnerFilled = False Then
					PartnerID = IIf(IsDBNull(rowSource("PartnerID")), 1, rowSource("PartnerID"))
					ObjectID = IIf(IsDBNull(rowSource("ObjectID")), 1, rowSource("ObjectID"))
					OperatorID = IIf(IsDBNull(rowSource("OperatorID")), 1, rowSource("OperatorID"))
					originalObjectID = ObjectID
					m_partnerName = Truncate(IIf(IsDBNull(rowSource("PartnerCompany")), String.Empty, rowSource("PartnerCompany")), 255)
					m_objectName = Truncate(IIf(IsDBNull(rowSource("ObjectName")), String.Empty, rowSource("ObjectName")), 255)
					m_operatorName = Truncate(IIf(IsDBNull(rowSource("OperatorName")), String.Empty, rowSource("OperatorName")), 255)
					m_docDate = IIf(IsDBNull(rowSource("Date")), System.DateTime.Now.Date, rowSource("Date"))
					' The note from the first source row becomes this document's note.
					DocNote = Truncate(IIf(IsDBNull(rowSource("DocNote")), String.Empty, rowSource("DocNote")), 255)

					blnPartnerFilled = True
				End If

				rowData = New WarrantyOperationData
				rowData.GoodID = IIf(IsDBNull(rowSource("GoodID")), 1, rowSource("GoodID"))
				rowData.Code = Truncate(IIf(IsDBNull(rowSource("GoodCode")), String.Empty, rowSource("GoodCode")), 255)
				rowData.Barcode1 = Truncate(IIf(IsDBNull(rowSource("Barcode")), String.Empty, rowSource("Barcode")), 255)
				rowData.Catalog1 = Truncate(IIf(IsDBNull(rowSource("Catalog")), String.Empty, rowSource("Catalog")), 255)
				rowData.Name = Truncate(IIf(IsDBNull(rowSource("GoodName")), String.Empty, rowSource("GoodName")), 255)
				rowData.Measure = Truncate(IIf(IsDBNull(rowSource("GoodMeasure")), String.Empty, rowSource("GoodMeasure")), 255)
				rowData.Quantity = IIf(IsDBNull(rowSource("Quantity")), 0, rowSource("Quantity"))
				' PriceIn is taken from the goods record's current purchase price, not from the
				' price stored on the source operation.
				rowData.PriceIn = IIf(IsDBNull(rowSource("PurchasePrice")), 0, rowSource("PurchasePrice"))
				rowData.PriceOut = IIf(IsDBNull(rowSource("PriceOut")), 0, rowSource("PriceOut"))
				rowData.Discount = IIf(IsDBNull(rowSource("Discount")), 0, rowSource("Discount"))
				rowData.VATValue = IIf(IsDBNull(rowSource("VATValue")), 0, rowSource("VATValue"))
				rowData.VATIn = IIf(IsDBNull(rowSource("VATIn")), 0, rowSource("VATIn"))
				rowData.VATOut = IIf(IsDBNull(rowSource("VATOut")), 0, rowSource("VATOut"))
				' Transformed rows always use currency 1 and the default currency name, whatever
				' currency the source had.
				rowData.CurrencyID = 1
				rowData.Currency = Nomenclatures.Currency.DefaultCurrency.Currency
				rowData.SerialNo = Truncate(IIf(IsDBNull(rowSource("SerialNo")), String.Empty, rowSource("SerialNo")), 255)
				' A DBNull end date leaves Period as Nothing, so the inner IIf only ever receives
				' a non-null value.
				If rowSource("Period") Is System.DBNull.Value Then
					rowData.Period = Nothing
				Else
					rowData.Period = IIf(IsDBNull(rowSource("Period")), " ", rowSource("Period"))
				End If
				rowData.LotID = IIf(IsDBNull(rowSource("LotID")), 1, rowSource("LotID"))

				' When a price is marked as discounted, it is rebuilt from the row's discount
				' through GetOriginalPrice. Any other setting leaves both prices as read.
				Select Case priceToDiscount
					Case CommonModule.DiscountedPrice.PriceIn
						rowData.PriceIn = GetOriginalPrice(rowData.PriceIn, rowData.Discount)
					Case CommonModule.DiscountedPrice.PriceOut
						rowData.PriceOut = GetOriginalPrice(rowData.PriceOut, rowData.Discount)
				End Select

				arrData.Add(rowData)
			Next rowSource

			' The NOLOCK hint is added only on SQL Server. Stock is summed for each good at
			' ObjectID, which came from the first source row.
			SqlCommand = "SELECT SUM(Qtty) AS StoreQtty FROM store " & IIf(dbOperations.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") & " WHERE GoodID=? AND ObjectID=?"
			For Each rowData In arrData
				Args = New Object() {rowData.GoodID, ObjectID}
				Dim objResult = dbOperations.ExecuteScalar(SqlCommand, Args)
				' A good with no store rows gives DBNull, which is treated as a store quantity of
				' 0.
				If IsDBNull(objResult) Then objResult = 0
				rowData.StoreQuantity = Val(objResult)
			Next
		Catch exc As Exception
			Throw exc
		End Try

		Return arrData
	End Function

	''' <summary>
	''' Adds <c>WarrantyOperationData</c> to the operation table
	''' </summary>
	''' <param name="opData">WarrantyOperationData to add to operation table</param>
	''' <returns>Added row</returns>
	Public Overrides Function AddOperationRow(ByVal opData As OperationData) As DataRow
		Dim newOperationRow As DataRow

		' The row is created from the table schema, so SerialNo and Period start with their
		' single-space defaults until filled.
		newOperationRow = OperationTable.NewRow()
		Try
			' The flag stays set while the row is filled and added. Totals are then computed once
			' by the explicit CalculateTotal call, and Finally clears the flag even when filling
			' throws.
			skipCalculateTotal = True
			With CType(opData, WarrantyOperationData)
				' New rows pass 0 as the row number, while ModifyOperationRow passes the row's
				' existing RowNumber.
				FillBaseDataInOperationRow(newOperationRow, opData, 0)
				newOperationRow("Period") = .Period
				newOperationRow("SerialNo") = .SerialNo

				If Config.Lot Then newOperationRow("LotID") = opData.LotID
			End With
			OperationTable.Rows.Add(newOperationRow)
			CalculateTotal()

			AddOperationRow = newOperationRow
		Finally
			skipCalculateTotal = False
		End Try
	End Function

	''' <summary>
	''' Modifies data in <c>rowToModify</c> with the data 
	''' from <c>opData</c>
	''' </summary>
	''' <param name="rowToModify">Warranty row to modify</param>
	''' <param name="opData">WarrantyOperationData to modify from</param>
	Public Overrides Sub ModifyOperationRow(ByVal rowToModify As DataRow, ByVal opData As OperationData)
		Dim warrantyOpData As WarrantyOperationData
		' TryCast returns Nothing for data of another type. Such data still fills the base
		' columns, but SerialNo and Period are set to empty strings.
		warrantyOpData = TryCast(opData, WarrantyOperationData)

		Try
			skipCalculateTotal = True
			' This method never calls CalculateTotal itself, so callers must recompute totals when
			' they need them.
			FillBaseDataInOperationRow(rowToModify, opData, CType(rowToModify("RowNumber"), Integer))
			If warrantyOpData IsNot Nothing Then
				rowToModify("Period") = warrantyOpData.Period
				rowToModify("SerialNo") = warrantyOpData.SerialNo
			Else
				rowToModify("Period") = String.Empty
				rowToModify("SerialNo") = String.Empty
			End If
		Finally
			skipCalculateTotal = False
		End Try

	End Sub

	''' <summary>
	''' Groups items that have equal goodID
	''' </summary>
	Public Overrides Sub GroupSimilarItems()
		Dim checkedDataInsert As WarrantyOperationData
		Dim checkedDataDelete As OperationData
		Dim nDeleted, j As Integer

		' For each row i, every later row with the same GoodID adds its quantity to row i and is
		' then deleted. Row i keeps its own SerialNo and Period.
		For i As Integer = 0 To OperationTable.Rows.Count - 1
			checkedDataInsert = GetOperationData(OperationTable.Rows(i))
			nDeleted = 0
			' nDeleted is reset just before this line, so the scan always starts at the row right
			' after i.
			j = i + 1 - nDeleted
			While j <= OperationTable.Rows.Count - 1
				' Rows after i are read through GetOperationRow, while row i uses
				' GetOperationData. Only GoodID and Quantity are compared or merged.
				checkedDataDelete = GetOperationRow(OperationTable.Rows(j))
				If checkedDataDelete.GoodID = checkedDataInsert.GoodID Then
					checkedDataInsert.Quantity += checkedDataDelete.Quantity
					ModifyOperationRow(OperationTable.Rows(i), CType(checkedDataInsert, OperationData))
					DeleteOperationRow(j)
					nDeleted += 1
					' After a delete, the next row moves into position j. Stepping back here
					' cancels the increment below, so that row is checked too.
					j -= 1

				End If
				j += 1
			End While
			' The For bound was fixed before deletions shrank the table, so the loop exits once i
			' reaches the last remaining row. For example, GoodIDs 5,7,5,5 with quantities 1,2,3,4
			' end as two rows: 5 with quantity 8, then 7 with quantity 2.
			If (i + 1) >= OperationTable.Rows.Count Then
				Exit For
			End If
		Next
	End Sub

End Class

End Namespace
