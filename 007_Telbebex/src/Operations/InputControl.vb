' Implements a document whose rows hold goods quantities with lot details (lot, end date, serial
' number, location, manufacturer) and a per-row document type, while all sums and VAT are forced
' to zero. The rows live in the base class's OperationTable, which InitOperationTables extends
' with the extra columns. Three loaders produce lists of InputControlOperationData: from an import
' table, from a saved document, and from one or more source documents. AddOperationRow and
' ModifyOperationRow write that data into table rows, and GetOperationData and
' GetInputControlOperationRow read it back. InsertOperationData saves each row as one operations
' record. The field m_DocType is shared state: each loader leaves it set to the last row's
' DocType, and the row-adding methods use it as the fallback.
Imports System.Collections.Generic
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Common
Imports Telbebex.Resources

Namespace Operations

	''' <summary>
	''' Provides functionality for working with input control.
	''' </summary>
	Partial Public Class InputControl
		Inherits operations

#Region "Properties"
		''' <summary>
		''' Starts as a single space and is overwritten by every loader with the DocType of the last
		''' row it read. AddEmptyRow, AddOperationRow and ModifyOperationRow use it as the default
		''' DocType for rows whose data carries none.
		''' </summary>
		Private m_DocType As String = " "

		''' <summary>
		''' Gets or sets the document type/description.
		''' </summary>
		Public Property DocType() As String
			Get
				Return Me.m_DocType
			End Get
			Set(ByVal value As String)
				Me.m_DocType = value
			End Set
		End Property

#End Region

#Region "Constructors"

		''' <summary>
		''' Initializes a new instance of the <see cref="InputControl"/> class.
		''' </summary>
		''' <param name="dbApp">External database of application. It must be assigned.</param>
		''' <param name="dbRepl">External database of application. It must be assigned. It may be the same as dbApp.</param>
		''' <param name="currentConfig">System configuration.</param>
		Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration)
			' The base receives the two databases, the configuration and DiscountedPrice.PriceIn;
			' the assignments below then override the base settings for this operation type.
			MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.DiscountedPrice.PriceIn)

			Me.m_operType = CommonModule.TOperType.InputControl
			' Sign 0 is the value InsertOperationData writes into the Sign column of every record
			' it inserts.
			Me.m_operSign = 0
			' No payment is attached, and the base lot handling is ignored and inactive, although
			' lot values are still carried in this class's own extra columns.
			Me.operOptions.HasPayment = False
			Me.operOptions.IgnoreLots = True
			Me.IsLotsActive = False
		End Sub

#End Region

#Region "Methods and Functions"

		''' <summary>
		''' Gets the name of the document for displaying on the form.
		''' </summary>
		Public Overrides Function GetFormText() As String
			Return Dictionary.GetResource("mnuOperManagementInputControl.Text")
		End Function

		''' <summary>
		''' Returns the caption of the document for displaid.
		''' </summary>
		Public Overrides Function GetCaptionText() As String
			Dim result As String
			Select Case Me.OperState
				' New, Copy and any other state show only the plain operation name; only Edit adds
				' the number and date.
				Case CommonModule.TOperationState.New, CommonModule.TOperationState.Copy
					result = Dictionary.GetResource("mnuOperManagementInputControl.Text")
					Exit Select

				Case CommonModule.TOperationState.Edit
					' The document number is padded to ten digits and followed by the short date
					' in SystemDTFI's format; e.g. number 42 appears as 0000000042, then a slash
					' and the date.
					result = String.Format("{0} {1}{2} / {3}", Dictionary.GetResource("strEditInputControlCaption"), Dictionary.GetResource("strNo"), Format(Me.m_docNumber, "0000000000"), Me.m_docDate.ToString("d", CommonModule.SystemDTFI))
					Exit Select

				Case Else
					result = Dictionary.GetResource("mnuOperManagementInputControl.Text")
					Exit Select
			End Select
			Return result
		End Function

		''' <summary>
		''' Returns columns which can’t be modified directly.
		''' </summary>
		Public Overrides Function GetReadOnlyColumns() As String()
			Dim columns As New List(Of String)
			' These six columns are always locked; PriceOut is added to them unless the
			' configuration allows the sale price to be changed.
			columns.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "SaleSum"})
			' Does custom of price is allowed?
			If Not Me.m_config.AllowChangeSalePrice Then
				columns.Add("PriceOut")
			End If

			Return columns.ToArray()
		End Function

		''' <summary>
		''' Gets the rule for calculation of the row summary value.
		''' </summary>
		Protected Overrides Function GetExpressionRowSum() As String
			' This data-column expression multiplies the quantity by zero, so every row sum
			' evaluates to 0 whatever the quantity; for 5 units the sum is 0.
			Return "Quantity * 0"
		End Function

		''' <summary>
		''' Gets the expression for (skip of) recalculate the sum of the row when the paint price is changed.
		''' </summary>
		Protected Overrides Function GetExpressionPaintPrice() As String
			' The expression is true for any PriceIn of zero or more, so it holds for every row
			' unless a negative purchase price is present.
			Return "PriceIn >= 0"
		End Function

		''' <summary>
		''' Gets the rule for calculation of the row VAT summary value.
		''' </summary>
		Protected Overrides Function GetExpressionVATSum() As String
			' Row VAT is forced to zero the same way as the row sum.
			Return "Quantity * 0"
		End Function

		''' <summary>
		''' Gets the rule for calculation of the row summary value in display currency.
		''' </summary>
		Protected Overrides Function GetExpressionDisplaySum() As String
			' The display sum reuses the zero VAT expression, so money columns in the display
			' currency stay zero as well.
			Return Me.GetExpressionVATSum()
		End Function

		''' <summary>
		''' Gets the rule for calculation of the row VAT summary value in display currency.
		''' </summary>
		Protected Overrides Function GetExpressionDisplayVAT() As String
			' The display VAT reuses the same zero expression.
			Return Me.GetExpressionVATSum()
		End Function

		''' <summary>
		''' Returns a KeyWord that indicates to which window of help to address.
		''' </summary>
		Public Overrides Function GetHelpKeyword() As String
			Dim result As String
			' Edit gets its own help keyword; every other state uses the same keyword as a new
			' document.
			Select Case Me.OperState
				Case CommonModule.TOperationState.New, CommonModule.TOperationState.Copy
					result = Dictionary.GetResource("mnuOperManagementInputControl.Text")
					Exit Select

				Case CommonModule.TOperationState.Edit
					result = Dictionary.GetResource("strEditOfInputControl")
					Exit Select

				Case Else
					result = Dictionary.GetResource("mnuOperManagementInputControl.Text")
					Exit Select
			End Select
			Return result
		End Function

		''' <summary>
		''' Gets the name of THE file for serialization.
		''' </summary>
		Friend Overrides Function GetSerializationFileName() As String
			Return "InputControlForm"
		End Function

		''' <summary>
		''' Returns an array of strings containing the specific columns names.
		''' </summary>
		Public Overrides Function GetSpecificColumns() As String()
			' These names match the columns added in InitOperationTables, except LotID, which is
			' not listed.
			Return New String() {"LotName", "EndDate", "SerialNo", "Location", "Manufacturer", "DocType"}
		End Function

		''' <summary>
		''' Fills quantity of the specified row. NOTE: this method does nothing.
		''' </summary>
		''' <param name="rowIndex">Index of the row.</param>
		Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
		End Sub

		''' <summary>
		''' Initializes the tables of the operation.
		''' </summary>
		Protected Overrides Sub InitOperationTables()
			' The base builds OperationTable first, and the columns below are appended to the
			' table it built.
			MyBase.InitOperationTables()

			Dim col As DataColumn
			' LotName and LotID are added only when the base table lacks them. The other five
			' columns are added without a check, so this must run once per table, or Columns.Add
			' throws on the duplicate name.
			If Not Me.OperationTable.Columns.Contains("LotName") Then
				col = New DataColumn("LotName", GetType(String))
				col.DefaultValue = String.Empty
				Me.OperationTable.Columns.Add(col)
			End If
			If Not Me.OperationTable.Columns.Contains("LotID") Then
				col = New DataColumn("LotID", GetType(String))
				col.DefaultValue = 1
				Me.OperationTable.Columns.Add(col)
			End If
			' EndDate has no real default, so new rows hold DBNull there until a date is written.
			' The readers turn DBNull or a non-date value into DateTime.MinValue.
			col = New DataColumn("EndDate", GetType(DateTime))
			col.DefaultValue = Nothing
			Me.OperationTable.Columns.Add(col)
			' The text columns default to a single space, the same placeholder InsertOperationData
			' stores in place of empty values.
			col = New DataColumn("SerialNo", GetType(String))
			col.DefaultValue = " "
			Me.OperationTable.Columns.Add(col)
			col = New DataColumn("Location", GetType(String))
			col.DefaultValue = " "
			Me.OperationTable.Columns.Add(col)
			col = New DataColumn("Manufacturer", GetType(String))
			col.DefaultValue = " "
			Me.OperationTable.Columns.Add(col)
			col = New DataColumn("DocType", GetType(String))
			col.DefaultValue = " "
			Me.OperationTable.Columns.Add(col)
			col.Dispose()
		End Sub

		''' <summary>
		''' Initializes base data of operations which is needed to calculate values of rows.
		''' </summary>
		Protected Overrides Function GetExceptionBaseColumns() As String()
			Return {"Currency", "DisplaySum"}
		End Function

		''' <summary>
		''' Constructs and returns a <see cref="InputControlOperationData" /> object based
		''' on the value comming from <see cref="InputControl.Config" /> and
		''' properties values of the current object.
		''' </summary>
		''' <param name="rowToGet">The operation row to get data from.</param>
		Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
			' Identity, quantity, stock and currency are copied from the row, but every price, the
			' discount and both VAT amounts are set to zero instead of being read.
			' GroupSimilarItems relies on this method for the row it keeps.
			Dim rowData As New InputControlOperationData
			rowData.GoodID = CInt(rowToGet("GoodID"))
			rowData.Code = CStr(rowToGet("Code"))
			rowData.Barcode1 = CStr(rowToGet("Barcode1"))
			rowData.Catalog1 = CStr(rowToGet("Catalog1"))
			rowData.Name = CStr(rowToGet("Name"))
			rowData.Measure = CStr(rowToGet("Measure"))
			rowData.Quantity = CDbl(rowToGet("Quantity"))
			rowData.StoreQuantity = CDbl(rowToGet("StoreQuantity"))
			rowData.PriceIn = 0
			rowData.PriceOut = 0
			rowData.Discount = 0
			rowData.VATIn = 0
			rowData.VATOut = 0
			rowData.CurrencyID = CInt(rowToGet("CurrencyID"))
			rowData.Currency = CStr(rowToGet("Currency"))

			' Load additional data from input control row
			If rowToGet("LotName") IsNot DBNull.Value Then
				rowData.Lot = CStr(rowToGet("LotName"))
			End If
			If rowToGet("LotID") IsNot DBNull.Value Then
				rowData.LotID = CInt(rowToGet("LotID"))
			End If
			If rowToGet("EndDate") IsNot DBNull.Value Then
				rowData.EndDate = CDate(rowToGet("EndDate"))
			End If
			If rowToGet("SerialNo") IsNot DBNull.Value Then
				rowData.SerialNo = CStr(rowToGet("SerialNo"))
			End If
			If rowToGet("Location") IsNot DBNull.Value Then
				rowData.Location = CStr(rowToGet("Location"))
			End If
			If rowToGet("Manufacturer") IsNot DBNull.Value Then
				rowData.Manufacturer = CStr(rowToGet("Manufacturer"))
			End If
			If rowToGet("DocType") IsNot DBNull.Value Then
				rowData.DocType = CStr(rowToGet("DocType"))
			End If

			If Me.Config.Lot Then
				rowData.LotID = CInt(rowToGet("LotID"))
			End If

			Return rowData
		End Function

		''' <summary>
		''' Inserts the specified operation data into the database.
		''' </summary>
		''' <param name="rowData">Data of the row that must be inserted in the database.</param>
		Protected Overrides Sub InsertOperationData(ByVal rowData As OperationData)
			' DirectCast requires the data to be InputControlOperationData; any other
			' OperationData type throws InvalidCastException before anything is written.
			Dim InsertOperation As InputControlOperationData = DirectCast(rowData, InputControlOperationData)

			' An unset lot ID of 0 is saved as 1, the value the LotID column gets by default when
			' this class adds it.
			If InsertOperation.LotID = 0 Then
				InsertOperation.LotID = 1
			End If
			' If the value of the Lot, SerialNo, Location is not set save empty(space).
			If InsertOperation.Lot = String.Empty Then
				InsertOperation.Lot = " "
			End If
			If InsertOperation.SerialNo = String.Empty Then
				InsertOperation.SerialNo = " "
			End If
			If InsertOperation.Location = String.Empty Then
				InsertOperation.Location = " "
			End If
			If InsertOperation.Manufacturer = String.Empty Then
				InsertOperation.Manufacturer = " "
			End If
			If InsertOperation.DocType = String.Empty Then
				InsertOperation.DocType = " "
			End If

			' The 21 placeholders are positional and must stay in the same order as the par array
			' below. UserRealTime is not a parameter: it takes the database server's GETDATE().
			Dim query As String = "INSERT INTO operations (OperType, Acct, PartnerID, ObjectID, OperatorID, GoodID, Qtty, Sign, " & "PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"

			' Header values (type, number, partner, object, operator, sign, date, source document,
			' user) come from this object and the rest from the row. DocType is stored in the Note
			' column, and the first element of DocSourceNumber is stored in SrcDocID.
			Dim par() As Object = {CInt(Me.OperType), Me.m_docNumber, Me.PartnerID, Me.ObjectID, Me.OperatorID, InsertOperation.GoodID, InsertOperation.Quantity, Me.m_operSign, InsertOperation.PriceIn, InsertOperation.PriceOut, InsertOperation.VATIn, InsertOperation.VATOut, InsertOperation.Discount, rowData.CurrencyID, rowData.CurrencyRate, Me.m_docDate, InsertOperation.Lot, InsertOperation.LotID, InsertOperation.DocType, Me.DocSourceNumber(0), Me.loggedUserID}

			Me.dbOperations.ExecuteNonQuery(query, par)
		End Sub

		''' <summary>
		''' Fills a data for operation from the specified table of imported data.
		''' </summary>
		''' <param name="tblImport">Table with data to be imported in the operation.</param>
		''' <param name="checkPurchasePrice">Checks the purchase prices (for Delivery note and Commision receipt).</param>
		''' <returns>An arraylist with data.</returns>
		Protected Overrides Function GetDataForOperation(ByRef tblImport As ImportOperationTable, Optional ByVal checkPurchasePrice As Boolean = False) As ArrayList
			' Produces one InputControlOperationData per import row, in table order. The document
			' header is taken from the first row only, and every goods, lot and reference value is
			' fetched by a separate scalar query on the replication database.
			Dim result As New ArrayList

			Dim rowData As InputControlOperationData

			Dim initialized As Boolean = False
			For Each curRow As ImportOperationRow In tblImport.Rows
				' Initialization of document data(only once, when it is necessary)
				If Not initialized Then
					Me.PartnerID = curRow.PartnerID
					Me.ObjectID = curRow.LocationID
					Me.OperatorID = curRow.OperatorID
					' An operator ID of zero or less falls back to the configuration's active
					' user, and the operator name below is then read for that user.
					If Me.OperatorID <= 0 Then
						Me.OperatorID = Me.m_config.ActiveUserID
					End If
					Me.originalObjectID = Me.ObjectID
					' Partner, object and operator names are read once, by ID, and trimmed.
					Me.m_partnerName = CStr(Me.dbReplication.ExecuteScalar("SELECT Company FROM partners WHERE ID = ?", New Object() {curRow.PartnerID})).Trim()
					Me.m_objectName = CStr(Me.dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = ?", New Object() {curRow.LocationID})).Trim()
					Me.m_operatorName = CStr(Me.dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", New Object() {Me.OperatorID})).Trim()
					initialized = True
				End If

				' Fill the operation row data
				rowData = New InputControlOperationData
				rowData.GoodID = curRow.ItemID
				' Each goods field has its own scalar query keyed on the item ID; ItemRatio comes
				' from the good's Ratio column.
				rowData.Code = CStr(Me.dbReplication.ExecuteScalar("SELECT Code FROM goods WHERE ID = ?", New Object() {curRow.ItemID})).Trim()
				rowData.Barcode1 = CStr(Me.dbReplication.ExecuteScalar("SELECT Barcode1 FROM goods WHERE ID = ?", New Object() {curRow.ItemID})).Trim()
				rowData.Catalog1 = CStr(Me.dbReplication.ExecuteScalar("SELECT Catalog1 FROM goods WHERE ID = ?", New Object() {curRow.ItemID})).Trim()
				rowData.Name = CStr(Me.dbReplication.ExecuteScalar("SELECT Name FROM goods WHERE ID = ?", New Object() {curRow.ItemID})).Trim()
				rowData.Measure = CStr(Me.dbReplication.ExecuteScalar("SELECT Measure1 FROM goods WHERE ID = ?", New Object() {curRow.ItemID})).Trim()
				rowData.ItemRatio = CDbl(Me.dbReplication.ExecuteScalar("SELECT [Ratio] FROM goods WHERE ID = ?", New Object() {curRow.ItemID}))
				rowData.Quantity = curRow.Quantity
				' The import's purchase price is used only when the caller asks for it and the row
				' has one; otherwise the good's stored PriceIn is used.
				If checkPurchasePrice AndAlso curRow.PriceIn.HasValue Then
					rowData.PriceIn = curRow.PriceIn.Value
				Else
					rowData.PriceIn = CDbl(Me.dbReplication.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", New Object() {curRow.ItemID}))
				End If

				' Custom price
				If curRow.PriceOut.HasValue Then
					rowData.PriceOut = curRow.PriceOut.Value
				Else
					' Without a sale price in the import, the good's PriceOut2 is used.
					rowData.PriceOut = CDbl(Me.dbReplication.ExecuteScalar("SELECT PriceOut2 FROM goods WHERE ID = ?", New Object() {curRow.ItemID}))
				End If

				' The VAT rate comes from the good's tax group divided by 100, so a group value of
				' 20 gives 0.2.
				rowData.VATValue = CDbl(Me.dbReplication.ExecuteScalar("SELECT (vatgroups.VATValue / 100) FROM vatgroups, goods WHERE goods.ID = ? AND goods.TaxGroup = vatgroups.ID", New Object() {curRow.ItemID}))
				rowData.Discount = 0
				' Imported rows are always put in currency ID 1 at rate 1, and the currency name
				' is read for that ID.
				rowData.CurrencyID = 1
				rowData.CurrencyRate = 1
				rowData.Currency = CStr(Me.dbReplication.ExecuteScalar("SELECT [Currency] FROM currencies WHERE ID = 1")).Trim()
				rowData.Lot = curRow.Lot
				rowData.LotID = curRow.LotID

				' Load additional data
				Dim result2 As Object = Me.dbReplication.ExecuteScalar("SELECT EndDate FROM Lots WHERE ID = ?", New Object() {curRow.LotID})
				' A lot with no end date gives DateTime.MinValue instead of a date.
				rowData.EndDate = If(IsDBNull(result2), DateTime.MinValue, CDate(result2))
				rowData.SerialNo = CStr(Me.dbReplication.ExecuteScalar("SELECT SerialNo FROM Lots WHERE ID = ?", New Object() {curRow.LotID})).Trim()
				' The lot's Location text holds two parts: its first 127 characters become the
				' location and its last 127 the manufacturer. A 254-character value splits into
				' two distinct halves; a value of 127 characters or fewer appears whole in both
				' fields.
				rowData.Location = CStr(Me.dbReplication.ExecuteScalar("SELECT LEFT(Location, 127) FROM Lots WHERE ID = ?", New Object() {curRow.LotID})).Trim()
				rowData.Manufacturer = CStr(Me.dbReplication.ExecuteScalar("SELECT RIGHT(Location, 127) FROM Lots WHERE ID = ?", New Object() {curRow.LotID})).Trim()

				' Only when the import row's own type is this operation type is the Note of that
				' document, matched by Acct and OperType, used as DocType. A DBNull note, or any
				' other type, gives a single space.
				If curRow.OperType = CommonModule.TOperType.InputControl Then
					'Document field "Note"
					result2 = Me.dbReplication.ExecuteScalar("SELECT [Note] FROM operations WHERE Acct = ? AND OperType = ?", New Object() {curRow.DocNumber, curRow.OperType})
					rowData.DocType = If(IsDBNull(result2), " ", CStr(result2))
				Else
					rowData.DocType = " "
				End If
				' After the loop, m_DocType holds the DocType of the last imported row.
				Me.m_DocType = rowData.DocType

				'Getting the DateTime data
				If curRow.UserRealTime Is Nothing Then
					rowData.UserRealTime = DateTime.Now
				Else
					rowData.UserRealTime = CDate(curRow.UserRealTime)
				End If
				result.Add(rowData)
			Next

			Return result
		End Function

		''' <summary>
		''' Fills a data for operation from the specified (the last) operation with specified type and acct.
		''' </summary>
		''' <param name="operType">Type of the operation.</param>
		''' <param name="acct">Number of the operation (acct).</param>
		Protected Overrides Function GetDataForOperation(ByVal operType As CommonModule.TOperType, ByVal acct As Integer) As ArrayList
			' Reloads a saved document with a single reader query, giving one row per operation
			' record in ID order. The source of the three lot text fields depends on whether the
			' document is being edited or used as the base of a new or copied one.
			Dim result As New ArrayList

			Dim selectSerialNumber As String
			Dim selectLocation As String
			Dim selectManufacturer As String
			Dim parameters() As Object

			' For a new or copied document, the serial number, location and manufacturer come from
			' the lot of the newest operation (highest ID) of type 40 for the same good, not from
			' the row's own lot. MySQL needs LIMIT 1 where the other databases use TOP 1.
			If Me.OperState = CommonModule.TOperationState.New OrElse Me.OperState = CommonModule.TOperationState.Copy Then
				If dbOperations.DatabaseType = Database.DatabaseTypes.MySQL Then
					selectSerialNumber = " (SELECT l.SerialNo FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC LIMIT 1)) AS SerialNo,"
					selectLocation = " (SELECT LEFT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC LIMIT 1)) AS Location,"
					selectManufacturer = " (SELECT RIGHT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC LIMIT 1)) AS Manufacturer,"
				Else
					selectSerialNumber = " (SELECT l.SerialNo FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC)) AS SerialNo,"
					selectLocation = " (SELECT LEFT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC)) AS Location,"
					selectManufacturer = " (SELECT RIGHT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC)) AS Manufacturer,"
				End If
				' Parameters are positional. The three 40s fill the OperType placeholders of the
				' subqueries, which appear in the SELECT list ahead of the OperType and Acct
				' placeholders in WHERE.
				parameters = New Object() {40, 40, 40, CInt(operType), acct}
			Else
				' When editing, the three fields come directly from the lot joined to the row, and
				' only the two WHERE parameters are bound.
				selectSerialNumber = " lots.SerialNo AS SerialNo,"
				selectLocation = " LEFT(lots.Location, 127) AS Location,"
				selectManufacturer = " RIGHT(lots.Location, 127) AS Manufacturer,"
				parameters = New Object() {CInt(operType), acct}
			End If

			Dim query As String
			' Access requires each LEFT JOIN nested in parentheses, so it gets its own form of the
			' same query. In both forms, the WHERE equalities on partners, objects, users, goods,
			' currencies and vatgroups drop records without those matches, while a record with no
			' lot is still kept.
			If dbOperations.DatabaseType = Database.DatabaseTypes.MSAccess Then
				query = "SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," & ControlChars.CrLf & " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," & ControlChars.CrLf & " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog]," & ControlChars.CrLf & " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, operations.Lot AS LotName, operations.LotID AS LotID," & ControlChars.CrLf & " lots.EndDate AS EndDate," & selectSerialNumber & selectLocation & selectManufacturer & ControlChars.CrLf & " operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut, operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue," & ControlChars.CrLf & " operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.Date AS [Date], operations.Note AS DocNote, operations.CurrencyID, currencies.Currency AS [Currency]" & ControlChars.CrLf & " FROM ((((((operations LEFT JOIN lots ON operations.LotID = Lots.ID)" & ControlChars.CrLf & " LEFT JOIN partners ON operations.PartnerID = partners.ID) LEFT JOIN objects ON operations.ObjectID = objects.ID)" & ControlChars.CrLf & " LEFT JOIN users ON operations.OperatorID = users.ID) LEFT JOIN goods ON operations.GoodID = goods.ID)" & ControlChars.CrLf & " LEFT JOIN currencies ON operations.CurrencyID = currencies.ID) LEFT JOIN vatgroups ON vatgroups.ID = goods.TaxGroup" & ControlChars.CrLf & " WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND" & ControlChars.CrLf & " operations.GoodID = goods.ID AND operations.CurrencyID = currencies.ID AND operations.OperType = ? AND operations.Acct = ? AND" & ControlChars.CrLf & " vatgroups.ID = goods.TaxGroup" & ControlChars.CrLf & " ORDER BY operations.ID"
			Else
				query = "SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," & ControlChars.CrLf & " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," & ControlChars.CrLf & " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog]," & ControlChars.CrLf & " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, operations.Lot AS LotName, operations.LotID AS LotID," & ControlChars.CrLf & " lots.EndDate AS EndDate," & selectSerialNumber & selectLocation & selectManufacturer & ControlChars.CrLf & " operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut, operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue," & ControlChars.CrLf & " operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.Date AS [Date], operations.Note AS DocNote, operations.CurrencyID, currencies.Currency AS [Currency]" & ControlChars.CrLf & " FROM operations LEFT JOIN lots ON operations.LotID = Lots.ID, partners, objects, users, goods, currencies, vatgroups" & ControlChars.CrLf & " WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND" & ControlChars.CrLf & " operations.GoodID = goods.ID AND operations.CurrencyID = currencies.ID AND operations.OperType = ? AND operations.Acct = ? AND" & ControlChars.CrLf & " vatgroups.ID = goods.TaxGroup" & ControlChars.CrLf & " ORDER BY operations.ID"
			End If
			Dim reader As IDataReader = Me.dbOperations.ExecuteReader(query, parameters)
			Dim rowData As InputControlOperationData

			Dim initialized As Boolean = False

			While reader.Read()
				' Initialization of document data(only once, when it is necessary)
				If Not initialized Then
					' The header values (partner, object, operator, their names, the date and the
					' number) are taken from the first record only; later records' header columns
					' are ignored.
					Me.PartnerID = CInt(reader("PartnerID"))
					Me.ObjectID = CInt(reader("ObjectID"))
					Me.OperatorID = CInt(reader("OperatorID"))
					Me.originalObjectID = Me.ObjectID
					Me.m_partnerName = CStr(reader("PartnerCompany")).Trim()
					Me.m_objectName = CStr(reader("ObjectName")).Trim()
					Me.m_operatorName = CStr(reader("OperatorName")).Trim()
					Me.m_docDate = CDate(reader("Date"))
					Me.m_docNumber = acct
					initialized = True
				End If

				rowData = New InputControlOperationData
				rowData.GoodID = CInt(reader("GoodID"))
				rowData.Code = CStr(reader("GoodCode")).Trim()
				rowData.Barcode1 = CStr(reader("Barcode")).Trim()
				rowData.Catalog1 = CStr(reader("Catalog")).Trim()
				rowData.Name = CStr((reader("GoodName"))).Trim()
				rowData.Measure = CStr(reader("GoodMeasure"))
				rowData.Quantity = CDbl(reader("Quantity"))

				' Custom price
				rowData.PriceIn = CDbl(reader("PriceIn"))
				rowData.PriceOut = CDbl(reader("PriceOut"))
				rowData.Discount = CDbl(reader("Discount"))
				rowData.VATValue = CDbl(reader("VATValue"))
				rowData.VATIn = CDbl(reader("VATIn"))
				rowData.VATOut = CDbl(reader("VATOut"))

				rowData.CurrencyID = CInt(reader("CurrencyID"))
				rowData.Currency = CStr(reader("Currency"))
				rowData.Lot = CStr(reader("LotName")).Trim()
				rowData.LotID = CInt(reader("LotID"))
				' Lot values can be DBNull through the lot LEFT JOIN or an empty subquery; they
				' become MinValue or empty strings here.
				rowData.EndDate = If(IsDBNull(reader("EndDate")), DateTime.MinValue, CDate(reader("EndDate")))
				rowData.SerialNo = If(IsDBNull(reader("SerialNo")), "", CStr(reader("SerialNo")).Trim())
				rowData.Location = If(IsDBNull(reader("Location")), "", CStr(reader("Location")).Trim())
				rowData.Manufacturer = If(IsDBNull(reader("Manufacturer")), "", CStr(reader("Manufacturer")).Trim())

				' Only a document of this operation type contributes its Note as DocType; every
				' other type gets a single space.
				If operType = CommonModule.TOperType.InputControl Then
					'Document field "Note"
					rowData.DocType = CStr(reader("DocNote")).Trim()
				Else
					rowData.DocType = " "
				End If
				' m_DocType ends up holding the last record's DocType.
				Me.m_DocType = rowData.DocType
				result.Add(rowData)
			End While

			reader.Close()

			Return result

		End Function

		''' <summary>
		''' Fills a data for operation from the specified data fro those documents and/or operations.
		''' </summary>
		''' <param name="sourceDocNumber">The array of numbers of the documents (sourceDocTypes) containing operations.</param>
		Protected Overrides Function GetDataForTransformation(ByVal sourceDocNumber() As Integer) As ArrayList
			' Builds rows for a new document from one or more source documents of type
			' docSourceOperType, given by number. Header values come from the first record, each
			' row's DocType names the receipt or invoice it came from, and stock quantities are
			' added afterwards.
			Dim result As New ArrayList

			Dim selectSerialNumber As String
			Dim selectLocation As String
			Dim selectManufacturer As String
			Dim parameters() As Object

			' Load currencies catalog
			Dim tempCurrencies As New Nomenclatures.Currency(Me.dbOperations, Me.dbReplication, Me.Config)
			' The currency catalog is loaded before the rows are read; each row takes its currency
			' name from Currency.DefaultCurrency.
			tempCurrencies.Load()

			Dim queryNumbers As String
			' The document numbers are placed directly into the IN clause as a comma list, so {12,
			' 15} becomes Acct IN (12, 15). Only OperType is bound as a parameter.
			queryNumbers = String.Join(", ", Array.ConvertAll(sourceDocNumber, New Converter(Of Integer, String)(AddressOf ConvertIntToString)))
			' The lot fields follow the same new/copy versus edit rule as the saved-document
			' loader, with the three subquery parameters placed before docSourceOperType.
			If Me.OperState = CommonModule.TOperationState.New OrElse Me.OperState = CommonModule.TOperationState.Copy Then
				If dbOperations.DatabaseType = Database.DatabaseTypes.MySQL Then
					selectSerialNumber = " (SELECT l.SerialNo FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC LIMIT 1)) AS SerialNo,"
					selectLocation = " (SELECT LEFT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC LIMIT 1)) AS Location,"
					selectManufacturer = " (SELECT RIGHT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC LIMIT 1)) AS Manufacturer,"
				Else
					selectSerialNumber = " (SELECT l.SerialNo FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC)) AS SerialNo,"
					selectLocation = " (SELECT LEFT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC)) AS Location,"
					selectManufacturer = " (SELECT RIGHT(l.Location, 127) FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = operations.GoodID ORDER BY o.ID DESC)) AS Manufacturer,"
				End If
				parameters = New Object() {40, 40, 40, CInt(Me.docSourceOperType)}
			Else
				selectSerialNumber = " lots.SerialNo AS SerialNo,"
				selectLocation = " LEFT(lots.Location, 127) AS Location,"
				selectManufacturer = " RIGHT(lots.Location, 127) AS Manufacturer,"
				parameters = New Object() {CInt(Me.docSourceOperType)}
			End If

			Dim query As String
			' Here operations.LotID = lots.ID in the WHERE clause keeps only records with a
			' matching lot. The documents table is LEFT JOINed on type and number to supply
			' invoice number and date.
			If dbOperations.DatabaseType = Database.DatabaseTypes.MSAccess Then
				query = "SELECT operations.Acct AS DocNumber, operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," & ControlChars.CrLf & " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," & ControlChars.CrLf & " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog]," & ControlChars.CrLf & " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.PriceIn AS PurchasePrice, documents.InvoiceNumber AS InvoiceNumber, documents.InvoiceDate AS InvoiceDate," & selectSerialNumber & ControlChars.CrLf & " lots.EndDate AS EndDate," & selectLocation & selectManufacturer & " operations.LotID AS LotID, operations.Lot AS LotName, operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut," & ControlChars.CrLf & " operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue, operations.VATIn AS VATIn, operations.VATOut AS VATOut," & ControlChars.CrLf & " operations.Date AS [Date], operations.Note AS DocNote, operations.CurrencyID, currencies.Currency AS [Currency]" & ControlChars.CrLf & " FROM (((((((operations LEFT JOIN documents ON operations.OperType = documents.OperType AND operations.Acct = documents.Acct)" & ControlChars.CrLf & " LEFT JOIN partners ON operations.PartnerID = partners.ID) LEFT JOIN objects ON operations.ObjectID = objects.ID)" & ControlChars.CrLf & " LEFT JOIN users ON operations.OperatorID = users.ID) LEFT JOIN goods ON operations.GoodID = goods.ID)" & ControlChars.CrLf & " LEFT JOIN currencies ON operations.CurrencyID = currencies.ID) LEFT JOIN vatgroups ON vatgroups.ID = goods.TaxGroup) LEFT JOIN lots ON operations.LotID = lots.ID" & ControlChars.CrLf & " WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND" & ControlChars.CrLf & " operations.GoodID = goods.ID AND operations.LotID = lots.ID AND operations.CurrencyID = currencies.ID AND operations.OperType = ? AND operations.Acct IN (" & queryNumbers & ") AND" & ControlChars.CrLf & " vatgroups.ID = goods.TaxGroup" & ControlChars.CrLf & " ORDER BY operations.ID"
			Else
				query = "SELECT operations.Acct AS DocNumber, operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," & ControlChars.CrLf & " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," & ControlChars.CrLf & " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog]," & ControlChars.CrLf & " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.PriceIn AS PurchasePrice, documents.InvoiceNumber AS InvoiceNumber, documents.InvoiceDate AS InvoiceDate," & selectSerialNumber & ControlChars.CrLf & " lots.EndDate AS EndDate," & selectLocation & selectManufacturer & " operations.LotID AS LotID, operations.Lot AS LotName, operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut," & ControlChars.CrLf & " operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue, operations.VATIn AS VATIn, operations.VATOut AS VATOut," & ControlChars.CrLf & " operations.Date AS [Date], operations.Note AS DocNote, operations.CurrencyID, currencies.Currency AS [Currency]" & ControlChars.CrLf & " FROM operations LEFT JOIN documents ON operations.OperType = documents.OperType AND operations.Acct = documents.Acct, partners, objects, users, goods, currencies, vatgroups, lots" & ControlChars.CrLf & " WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND" & ControlChars.CrLf & " operations.GoodID = goods.ID AND operations.LotID = lots.ID AND operations.CurrencyID = currencies.ID AND operations.OperType = ? AND operations.Acct IN (" & queryNumbers & ") AND" & ControlChars.CrLf & " vatgroups.ID = goods.TaxGroup" & ControlChars.CrLf & " ORDER BY operations.ID"
			End If
			Dim reader As IDataReader = Me.dbOperations.ExecuteReader(query, parameters)
			Dim rowData As InputControlOperationData

			Dim initialized As Boolean = False
			While reader.Read()
				' Initialization of document data(only once, when it is necessary)
				If Not initialized Then
					Me.PartnerID = CInt(reader("PartnerID"))
					Me.ObjectID = CInt(reader("ObjectID"))
					Me.OperatorID = CInt(reader("OperatorID"))
					Me.originalObjectID = Me.ObjectID
					Me.m_partnerName = CStr(reader("PartnerCompany")).Trim()
					Me.m_objectName = CStr(reader("ObjectName")).Trim()
					Me.m_operatorName = CStr(reader("OperatorName")).Trim()
					Me.m_docDate = CDate(reader("Date"))
					' The first source record's Note also becomes this document's DocNote.
					Me.DocNote = CStr(reader("DocNote"))
					initialized = True
				End If

				rowData = New InputControlOperationData
				rowData.GoodID = CInt(reader("GoodID"))
				rowData.Code = CStr(reader("GoodCode")).Trim()
				rowData.Barcode1 = CStr(reader("Barcode")).Trim()
				rowData.Catalog1 = CStr(reader("Catalog")).Trim()
				rowData.Name = CStr((reader("GoodName"))).Trim()
				rowData.Measure = CStr(reader("GoodMeasure"))
				rowData.Quantity = CDbl(reader("Quantity"))

				' The price is purchase price instead of sale price.
				rowData.PriceIn = CDbl(reader("PurchasePrice"))
				rowData.PriceOut = CDbl(reader("PriceOut"))
				rowData.Discount = CDbl(reader("Discount"))
				rowData.VATValue = CDbl(reader("VATValue"))
				rowData.VATIn = CDbl(reader("VATIn"))
				rowData.VATOut = CDbl(reader("VATOut"))
				' Every row is put in currency ID 1 with the default currency's name, whatever
				' currency the source record used.
				rowData.CurrencyID = 1
				rowData.Currency = Nomenclatures.Currency.DefaultCurrency.Currency
				rowData.Lot = CStr(reader("LotName")).Trim()
				rowData.LotID = CInt(reader("LotID"))
				rowData.EndDate = If(IsDBNull(reader("EndDate")), DateTime.MinValue, CDate(reader("EndDate")))
				rowData.SerialNo = If(IsDBNull(reader("SerialNo")), "", CStr(reader("SerialNo")).Trim())
				rowData.Location = If(IsDBNull(reader("Location")), "", CStr(reader("Location")).Trim())
				rowData.Manufacturer = If(IsDBNull(reader("Manufacturer")), "", CStr(reader("Manufacturer")).Trim())

				' Without an invoice, DocType is the receipt abbreviation, the source number, a
				' slash and the record date. With an invoice, it is the invoice abbreviation, the
				' invoice number, a slash and the invoice date. For example, source number 57
				' without an invoice gives the abbreviation followed by 57/ and the date text.
				If IsDBNull(reader("InvoiceNumber")) Then
					rowData.DocType = Dictionary.GetResource("strSalesReceiptAbbreviation") & CLng(reader("DocNumber")) & "/" & CDate(reader("Date"))
				Else
					rowData.DocType = Dictionary.GetResource("strInvoiceAbbreviation") & CStr(reader("InvoiceNumber")) & "/" & CDate(reader("InvoiceDate"))
				End If
				Me.m_DocType = rowData.DocType

				' Only the price selected by priceToDiscount is passed, with the row's discount,
				' through GetOriginalPrice; the other price keeps the value read.
				Select Case Me.priceToDiscount
					Case CommonModule.DiscountedPrice.PriceIn
						rowData.PriceIn = Me.GetOriginalPrice(rowData.PriceIn, rowData.Discount)
					Case CommonModule.DiscountedPrice.PriceOut
						rowData.PriceOut = Me.GetOriginalPrice(rowData.PriceOut, rowData.Discount)
					Case Else
				End Select

				result.Add(rowData)
			End While
			reader.Close()
			reader.Dispose()

			' Load store quantity for goods
			query = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID=? AND ObjectID=?"
			For Each opData As OperationData In result
				parameters = New Object() {opData.GoodID, Me.ObjectID}
				Dim resultQty As Object = Me.dbOperations.ExecuteScalar(query, parameters)
				If IsDBNull(resultQty) Then
					resultQty = 0
				End If
				opData.StoreQuantity = Val(resultQty)
			Next

			Return result
		End Function

		''' <summary>
		''' Adds a new empty row to the operation.
		''' </summary>
		Public Overrides Sub AddEmptyRow()
			' Rows.Add() with no values creates the row from the column defaults, and its DocType
			' is then set to m_DocType so the new row shares the current document type.
			Dim newRow As DataRow = Me.OperationTable.Rows.Add()
			Dim rowNumber As Integer = CInt(newRow("RowNumber"))
			newRow("DocType") = Me.m_DocType
		End Sub

		''' <summary>
		''' Adds a row to the operation.
		''' </summary>
		''' <param name="opData">Data for adding.</param>
		Public Overrides Function AddOperationRow(ByVal opData As OperationData) As DataRow
			' The row is filled while detached and added only after every column is set.
			' skipCalculateTotal stays true meanwhile, CalculateTotal runs once after the add, and
			' Finally clears the flag even if the cast or fill throws.
			Dim newRow As DataRow = Me.OperationTable.NewRow()
			Try
				Me.skipCalculateTotal = True
				Dim data As InputControlOperationData = DirectCast(opData, InputControlOperationData)


				' Row number 0 is passed for a row that is not yet in the table.
				Me.FillBaseDataInOperationRow(newRow, opData, 0)
				newRow("LotName") = data.Lot
				newRow("LotID") = data.LotID
				newRow("EndDate") = data.EndDate
				newRow("SerialNo") = data.SerialNo
				newRow("Location") = data.Location
				newRow("Manufacturer") = data.Manufacturer
				' A DocType that is Nothing or empty falls back to the shared m_DocType.
				newRow("DocType") = If(String.IsNullOrEmpty(data.DocType), Me.m_DocType, data.DocType)

				If Me.Config.Lot Then
					newRow("LotID") = opData.LotID
				End If

				Me.OperationTable.Rows.Add(newRow)
				Me.CalculateTotal()
				Return newRow
			Finally
				Me.skipCalculateTotal = False
			End Try
		End Function

		''' <summary>
		''' Modifies the specified operation row with data.
		''' </summary>
		''' <param name="rowToModify">The row that must be modified.</param>
		''' <param name="opData">Data to modify the row with.</param>
		Public Overrides Sub ModifyOperationRow(ByVal rowToModify As DataRow, ByVal opData As OperationData)
			Try
				' TryCast also accepts plain OperationData. The base columns are always rewritten,
				' and without extra data the lot columns go back to empty strings or their column
				' defaults.
				Dim data As InputControlOperationData = TryCast(opData, InputControlOperationData)
				Me.skipCalculateTotal = True
				' The row keeps its existing RowNumber. Unlike AddOperationRow, this method does
				' not call CalculateTotal; it only clears the flag in Finally.
				Me.FillBaseDataInOperationRow(rowToModify, opData, CInt(rowToModify("RowNumber")))

				If data IsNot Nothing Then
					rowToModify("LotName") = data.Lot
					rowToModify("LotID") = data.LotID
					rowToModify("EndDate") = data.EndDate
					rowToModify("SerialNo") = data.SerialNo
					rowToModify("Location") = data.Location
					rowToModify("Manufacturer") = data.Manufacturer
					rowToModify("DocType") = If(String.IsNullOrEmpty(data.DocType), Me.m_DocType, data.DocType)
				Else

					rowToModify("LotName") = String.Empty
					' LotID and EndDate are reset to whatever defaults their columns carry rather
					' than to fixed values.
					rowToModify("LotID") = rowToModify.Table.Columns("LotID").DefaultValue
					rowToModify("EndDate") = rowToModify.Table.Columns("EndDate").DefaultValue
					rowToModify("SerialNo") = String.Empty
					rowToModify("Location") = String.Empty
					rowToModify("Manufacturer") = String.Empty
					rowToModify("DocType") = String.Empty
				End If

			Finally
				Me.skipCalculateTotal = False
			End Try
		End Sub

		''' <summary>
		''' Groups similar rows of operation.
		''' </summary>
		''' <remarks>
		''' The similar rows are one for the same good and document type.
		''' </remarks>
		Public Overrides Sub GroupSimilarItems()
			' the first control-operation data
			Dim cod1 As InputControlOperationData
			' a next control-operation data
			Dim cod2 As InputControlOperationData
			' Merges rows that match on good, lot, end date, serial number, location, manufacturer
			' and DocType into the earliest such row. Text fields are compared after Trim,
			' quantities are summed, and the later duplicates are deleted.
			Dim i As Integer
			Dim j As Integer
			Dim num As Integer
			' lRowCount is fixed before any deletion; the exit check at the end of each pass stops
			' the outer loop once the shrunken table has no row after i.
			Dim lRowCount As Integer = Me.OperationTable.Rows.Count - 1
			For i = 0 To lRowCount
				' Take an item
				cod1 = DirectCast(Me.GetOperationData(Me.OperationTable.Rows(i)), InputControlOperationData)

				' Find with the current row all other rows and group they.
				num = 0
				' num was reset just above, so j always starts at i + 1.
				j = i + 1 - num

				Do While j <= Me.OperationTable.Rows.Count - 1
					' The kept row is read with GetOperationData and candidates with
					' GetInputControlOperationRow. ModifyOperationRow then rewrites row i from
					' cod1, including the zero prices GetOperationData sets.
					cod2 = Me.GetInputControlOperationRow(Me.OperationTable.Rows(j))

					' If the goods are equal
					If cod2.GoodID = cod1.GoodID AndAlso cod2.Lot.Trim() = cod1.Lot.Trim() AndAlso cod2.EndDate = cod1.EndDate AndAlso cod2.SerialNo.Trim() = cod1.SerialNo.Trim() AndAlso cod2.Location.Trim() = cod1.Location.Trim() AndAlso cod2.Manufacturer.Trim() = cod1.Manufacturer.Trim() AndAlso cod2.DocType.Trim() = cod1.DocType.Trim() Then
						' Join the current row with the next row and
						' delete this row
						cod1.Quantity += cod2.Quantity
						Me.ModifyOperationRow(Me.OperationTable.Rows(i), cod1)
						Me.DeleteOperationRow(j)
						num += 1
						' Deleting row j shifts the later rows down, so j is stepped back and the
						' same index is checked again. Example: rows A(2), B, A(3). At j=1, B does
						' not match; at j=2 it matches, row 0 becomes A(5) and row 2 is removed,
						' leaving two rows and ending the loop.
						j -= 1
					End If
					j += 1
				Loop

				' Break the process if that is a last row
				If i + 1 >= Me.OperationTable.Rows.Count Then
					Exit For
				End If
			Next
		End Sub

		''' <summary>
		''' Gets the specified operation row data.
		''' </summary>
		''' <param name="rowToGet">Operation row to get.</param>
		Public Function GetInputControlOperationRow(ByVal rowToGet As DataRow) As InputControlOperationData
			' Reads every column of the row, including prices, VAT rate, currency rate, recipe and
			' fixed-price fields, whereas GetOperationData zeroes the prices. The CStr, CDbl and
			' CInt calls need a value in each cell; only UserRealTime and EndDate are checked for
			' missing data.
			Dim rowData As New InputControlOperationData
			rowData.GoodID = CInt(rowToGet("GoodID"))
			rowData.Code = CStr(rowToGet("Code"))
			rowData.Barcode1 = CStr(rowToGet("Barcode1"))
			rowData.Catalog1 = CStr(rowToGet("Catalog1"))
			rowData.Name = CStr(rowToGet("Name"))
			rowData.Measure = CStr(rowToGet("Measure"))
			rowData.Ratio = CDbl(rowToGet("Ratio"))

			rowData.VATValue = CDbl(rowToGet("VATValue"))
			rowData.Currency = CStr(rowToGet("Currency"))
			rowData.Quantity = CDbl(rowToGet("Quantity"))
			rowData.StoreQuantity = CDbl(rowToGet("StoreQuantity"))
			rowData.PriceIn = CDbl(rowToGet("PriceIn"))
			rowData.PriceOut = CDbl(rowToGet("PriceOut"))
			rowData.Discount = CDbl(rowToGet("Discount"))
			rowData.CurrencyID = CInt(rowToGet("CurrencyID"))
			rowData.CurrencyRate = CDbl(rowToGet("CurrencyRate"))
			rowData.Currency = CStr(rowToGet("Currency"))
			rowData.IsRecipe = CBool(rowToGet("IsRecipe"))
			rowData.IsFixedPrice = CBool(rowToGet("IsFixedPrice"))
			rowData.FixedPrice = CDbl(rowToGet("FixedPrice"))
			rowData.GoodType = CInt(rowToGet("GoodType"))
			rowData.ItemRatio = CDbl(rowToGet("ItemRatio"))
			' UserRealTime is left unset when the cell is DBNull.
			If rowToGet("UserRealTime") IsNot DBNull.Value Then
				rowData.UserRealTime = CDate(rowToGet("UserRealTime"))
			End If

			' Load lot additional data
			rowData.Lot = CStr(rowToGet("LotName"))
			rowData.LotID = CInt(rowToGet("LotID"))
			rowData.SerialNo = CStr(rowToGet("SerialNo"))
			' EndDate becomes MinValue when the cell is DBNull or not a date, the same marker the
			' loaders use for a lot without an end date.
			If IsDate(rowToGet("EndDate")) Then
				rowData.EndDate = CDate(rowToGet("EndDate"))
			Else
				rowData.EndDate = DateTime.MinValue
			End If
			rowData.Location = CStr(rowToGet("Location"))
			rowData.Manufacturer = CStr(rowToGet("Manufacturer"))
			rowData.DocType = CStr(rowToGet("DocType"))

			Return rowData
		End Function

#End Region

	End Class

End Namespace
