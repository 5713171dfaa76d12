' Implements the goods transfer document, which moves stock of goods from a source object to a
' destination object. Loading reads the document's rows by number, or from an imported table,
' fills the header from the first row, and records the original source and destination so later
' edits can be compared against them. FillQuantity turns each grid row into stock-change entries
' for FillUpdateTable: it takes quantity off the source, adds it to the destination, and reverses
' old entries when the object, good or lot changed. Saving lets the base class insert first, then
' adds a TransferOut row for the destination and can push the sale price into the destination's
' price group. Deletion handles the Transfer and TransferOut rows together.
Option Strict On
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Resources

Namespace Operations
	''' <summary>
	''' Класс служит для осуществления операции Перемещение товаров.
	''' </summary>
	Public Class Transfer
		Inherits operations

		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Конструктор класса.
		''' </summary>
		''' <param name="dbApp">База данных.</param>
		''' <param name="dbRepl">База данных для репликации.</param>
		''' <param name="currentConfig">Текущая конфигурация программы.</param>
		''' ----------------------------------------------------------------------------------------------------------------						
		Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, _
		 ByVal currentConfig As Setup.Configuration)
			' PriceIn is passed to the base as the discounted price kind, which matches the
			' PriceIn and VatIn calculation fields set below.
			MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)
			' The destination stock column is added only when the table already has StoreQuantity,
			' because it is placed directly after that column. GetSpecificColumns,
			' GetReadOnlyColumns and FillSpecificDataInOperationRow all refer to it by name.
			If OperationTable.Columns.Contains("StoreQuantity") Then
				Dim newCol As New DataColumn("StoreQuantityTo_Transfer", GetType(System.Double))
				' A default of 0 keeps new or empty rows numeric until a destination stock value
				' is copied in.
				newCol.DefaultValue = 0
				OperationTable.Columns.Add(newCol)
				' Moves the column to sit right after StoreQuantity. For example, if StoreQuantity
				' is at position 7, the new column goes to 8 and later columns shift one place
				' right.
				newCol.SetOrdinal(OperationTable.Columns("StoreQuantity").Ordinal + 1)
			End If

			' Установка свойств, общих для создания и редактирования документа Перемещение
			Me.m_operType = TOperType.Transfer
			' The document's own sign is negative, because stock leaves the source object. The
			' destination half is written with Sign 1 in InsertOperationData.
			Me.m_operSign = -1
			' In this code a transfer has no partner of its own: the partner is pinned to 1 here
			' and again in InsertOperationData before each save.
			PartnerID = 1
			operOptions.HasPayment = False

			' Partial Lot Transfer Options.
			operOptions.SplitLots = IsLotsActive
			' Row values and VAT are figured from the purchase side, consistent with
			' GetExpressionRowSum and GetExpressionVATSum.
			Me.calculationPrice = "PriceIn"
			Me.calculationVAT = "VatIn"
			operOptions.PaintQtty = True
			' Lots are flagged read-only in the options, and GetReadOnlyColumns separately locks
			' the LotName column when lots are active.
			operOptions.ReadOnlyLots = True 
			' Price rules are applied, and GetObjectIDForPriceRules makes them use the destination
			' object rather than the source.
			operOptions.ApplyPriceRules = True
		End Sub

		''' --------------------------------------------------------------------------------------------
		''' <summary>
		''' Свойство за един номер
		''' </summary>
		''' --------------------------------------------------------------------------------------------
		Private m_objectToID As Integer
		''' <summary>
		''' Snapshot of the destination taken when a saved document is loaded. In Edit state,
		''' FillQuantity compares it with ObjectToID to decide whether the old destination entries
		''' must be reversed in full.
		''' </summary>
		Private originalObjectToID As Integer
		''' <summary>
		''' The setter lets callers change the destination. Stock is affected only later, through
		''' the entries FillQuantity builds and the TransferOut row written on save.
		''' </summary>
		Public Property ObjectToID() As Integer
			Get
				Return Me.m_objectToID
			End Get
			Set(ByVal Value As Integer)
				Me.m_objectToID = Value
			End Set
		End Property

		''' --------------------------------------------------------------------------------------------
		''' <summary>
		''' Свойство за атрибут
		''' </summary>
		''' --------------------------------------------------------------------------------------------
		Private m_objectToName As String
		''' <summary>
		''' Read-only from outside. Both GetDataForOperation overloads set it, and ClearOperation
		''' empties it.
		''' </summary>
		Public ReadOnly Property ObjectToName() As String
			Get
				Return Me.m_objectToName
			End Get
		End Property

		Private Const signTo As Integer = 1

		' Price Group
		Private m_objectToPriceGroup As GoodPriceGroup
		''' <summary>
		''' Destination price group. Together with ObjectFromPriceGroup it decides in
		''' SetObjectToPriceOut whether a goods price column is overwritten.
		''' </summary>
		Public Property ObjectToPriceGroup() As GoodPriceGroup
			Get
				Return m_objectToPriceGroup
			End Get
			Set(ByVal Value As GoodPriceGroup)
				m_objectToPriceGroup = Value
			End Set
		End Property

		''' <summary>
		''' Source price group, used only for the equality check in SetObjectToPriceOut.
		''' </summary>
		Private m_objectFromPriceGroup As GoodPriceGroup
		Public Property ObjectFromPriceGroup() As GoodPriceGroup
			Get
				Return m_objectFromPriceGroup
			End Get
			Set(ByVal Value As GoodPriceGroup)
				m_objectFromPriceGroup = Value
			End Set
		End Property

		' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Подготовя данните за операцията
		''' </summary>
		''' <returns>Възвръща масив с обекти съдържащи данните за всеки ред</returns>
		' ----------------------------------------------------------------------------------------------------------------
		Protected Overrides Function GetDataForOperation(ByVal operType As TOperType, ByVal acct As Integer) As ArrayList
			Dim resultsList As New ArrayList		'За объект
			Dim operatorDataField As Boolean = False
			Dim transferOperData As TransferOperationData	'За ред
			'Създаване на префиксен израз според състоянието на операцията 
			Dim expr As String
			Dim objects As Object() = Nothing
			' The two queries differ only in how the destination is found. In the New state the
			' destination is fixed at object 1 and the passed operType selects the rows. Otherwise
			' the destination comes from the TransferOut rows stored under the same number, and
			' only Transfer rows are read as lines.
			Select Case m_operState
				'При добавянето на нов документ зад
				Case TOperationState.New
					' Each store subquery sums every Store row for the good at one object.
					' StoreQuantityFrom and StoreQuantityTo are therefore totals across all lots,
					' not the stock of the row's lot.
					expr = "SELECT o.PartnerID AS PartnerID, objects.Name AS ObjectName, " & _
					   "(SELECT Name FROM objects WHERE ID = 1) AS ObjectToName, " & _
					   "o.ObjectID AS ObjectID, " & _
					   "(SELECT ID FROM objects WHERE ID = 1) AS ObjectToID, " & _
					   "o.GoodID AS GoodID, o.OperatorID AS OperatorID, (vatgroups.VATValue / 100) AS VATVAlue, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog], goods.Measure1 AS GoodMeasure, goods.Ratio AS ItemRatio, goods.Name AS GoodName, " & _
					   "goods.Measure1 AS Measure,users.Name AS OperatorName," & _
					   " o.Qtty AS Quantity," & _
					   "(SELECT SUM(Store.Qtty) FROM Store WHERE Store.GoodID = o.GoodID AND Store.ObjectID = o.ObjectID) AS [StoreQuantityFrom]," & _
					   "(SELECT SUM(Store.Qtty) FROM Store WHERE Store.GoodID = o.GoodID AND Store.ObjectID = 1) AS [StoreQuantityTo]," & _
					   " o.PriceIn AS PriceIn, o.PriceOut AS PriceOut," & _
					   " o.Discount AS Discount, o.VATIn AS VATIn, o.VATOut AS VATOut," & _
					   " o.Date AS [Date]," & _
					   " o.Note AS DocNote, o.Lot AS Lot, o.Lot AS LotName, o.LotID AS LotID," & _
					   " currencies.ID AS CurrencyID, currencies.Currency AS [Currency]," & vbCrLf & _
					   " lots.SerialNo AS SerialNo, lots.EndDate AS EndDate, lots.ProductionDate AS ProductionDate, lots.Location AS [Location]" & vbCrLf & _
					   " FROM operations o,goods, users, currencies, objects, vatgroups, lots" & vbCrLf & _
					   " WHERE o.OperType = ? AND o.Acct = ? AND o.OperatorID = users.ID AND o.GoodID = goods.ID AND" & vbCrLf & _
					   " o.CurrencyID = currencies.ID AND o.ObjectID = objects.ID AND vatgroups.ID = goods.TaxGroup AND o.LotID = lots.ID" & vbCrLf & _
					   " ORDER BY o.ID"
					objects = New Object() {CInt(operType), acct}

				Case Else
					' MIN reduces the TransferOut rows of this number to a single destination ID
					' and name. If no such rows exist, the subqueries yield NULL, and the reader
					' falls back to ID 1 and an empty name.
					expr = "SELECT o.PartnerID AS PartnerID, objects.Name AS ObjectName, " & _
					   "(SELECT MIN(Name) FROM objects, operations WHERE objects.ID = operations.ObjectID AND operations.OperType = " & CInt(TOperType.TransferOut) & " AND operations.Acct = " & acct & ") AS ObjectToName, " & _
					   "o.ObjectID AS ObjectID, " & _
					   "(SELECT MIN(objects.ID) FROM objects, operations WHERE objects.ID = operations.ObjectID AND operations.OperType = " & CInt(TOperType.TransferOut) & " AND operations.Acct = " & acct & ") AS ObjectToID, " & _
					   "o.GoodID AS GoodID, o.OperatorID AS OperatorID, (vatgroups.VATValue / 100) AS VATVAlue, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog], goods.Measure1 AS GoodMeasure, goods.Ratio AS ItemRatio, goods.Name AS GoodName, " & _
					   "goods.Measure1 AS Measure,users.Name AS OperatorName," & _
					   " o.Qtty AS Quantity," & _
					   "(SELECT SUM(Store.Qtty) FROM Store WHERE Store.GoodID = o.GoodID AND Store.ObjectID = o.ObjectID) AS [StoreQuantityFrom]," & _
					   "(SELECT SUM(Store.Qtty) FROM Store WHERE Store.GoodID = o.GoodID AND Store.ObjectID = (SELECT MIN(operations.ObjectID) FROM operations WHERE operations.OperType = " & CInt(TOperType.TransferOut) & " AND operations.Acct = " & acct & ")) AS [StoreQuantityTo]," & _
					   " o.PriceIn AS PriceIn, o.PriceOut AS PriceOut," & _
					   " o.Discount AS Discount, o.VATIn AS VATIn, o.VATOut AS VATOut," & _
					   " o.Date AS [Date]," & _
					   " o.Note AS DocNote, o.Lot AS Lot, o.Lot AS LotName, o.LotID AS LotID," & _
					   " currencies.ID AS CurrencyID, currencies.Currency AS [Currency]," & vbCrLf & _
					   " lots.SerialNo AS SerialNo, lots.EndDate AS EndDate, lots.ProductionDate AS ProductionDate, lots.Location AS [Location]" & vbCrLf & _
					   " FROM operations o,goods, users, currencies, objects, vatgroups, lots" & vbCrLf & _
					   " WHERE o.OperType = ? AND o.Acct = ? AND o.OperatorID = users.ID AND o.GoodID = goods.ID AND" & vbCrLf & _
					   " o.CurrencyID = currencies.ID AND o.ObjectID = objects.ID AND vatgroups.ID = goods.TaxGroup AND o.LotID = lots.ID" & vbCrLf & _
					   " ORDER BY o.ID"
					' The type parameter is always Transfer here, whatever operType was passed.
					' The TransferOut half only feeds the destination subqueries above.
					objects = New Object() {CInt(TOperType.Transfer), acct}
			End Select

			'Изчитане на стойности от таблицата
			Dim r As IDataReader = dbOperations.ExecuteReader(expr, objects)
			'Създаване на колекцията от данни
			Dim sumMoneyIn, sumMoneyOut As Double
			Try
				While r.Read
					' Header fields are taken from the first row only; the same columns on later
					' rows are ignored.
					If Not operatorDataField Then   'Като прочете данните в полетата ги записва и променя в true
						PartnerID = CType(IIf(IsDBNull(r("PartnerID")), 1, r("PartnerID")), Integer)
						ObjectID = CType(IIf(IsDBNull(r("ObjectID")), 1, r("ObjectID")), Integer)
						m_objectToID = CType(IIf(IsDBNull(r("ObjectToID")), 1, r("ObjectToID")), Integer)
						OperatorID = CType(IIf(IsDBNull(r("OperatorID")), 1, r("OperatorID")), Integer)
						' The original source and destination are captured here so FillQuantity
						' can tell, during Edit, whether the user switched either object.
						originalObjectID = ObjectID
						originalObjectToID = m_objectToID
						m_objectName = Truncate(CStr(IIf(IsDBNull(r("ObjectName")), String.Empty, r("ObjectName"))), 255)
						m_objectToName = Truncate(CStr(IIf(IsDBNull(r("ObjectToName")), String.Empty, r("ObjectToName"))), 255)
						m_operatorName = Truncate(CStr(IIf(IsDBNull(r("OperatorName")), String.Empty, r("OperatorName"))), 255)
						' A missing date becomes today's date with no time part.
						m_docDate = CDate(IIf(IsDBNull(r("Date")), DateTime.Now.Date, r("Date")))
						' The document number comes from the requested acct, not from a column.
						m_docNumber = acct
						DocNote = Truncate(CStr(IIf(IsDBNull(r("DocNote")), String.Empty, r("DocNote"))), 255)
						operatorDataField = True
					End If

					'Попълналане на данните за реда от колонките
					transferOperData = New TransferOperationData
					' A missing ID becomes 1 and a missing number becomes 0. Each text value
					' except Location is passed through Truncate with a limit of 255.
					transferOperData.GoodID = CInt(IIf(IsDBNull(r("GoodID")), 1, r("GoodID")))
					transferOperData.Code = Truncate(CStr(IIf(IsDBNull(r("GoodCode")), String.Empty, r("GoodCode"))), 255)
					transferOperData.Barcode1 = Truncate(CStr(IIf(IsDBNull(r("Barcode")), String.Empty, r("Barcode"))), 255)
					transferOperData.Catalog1 = Truncate(CStr(IIf(IsDBNull(r("Catalog")), String.Empty, r("Catalog"))), 255)
					transferOperData.Name = Truncate(CStr(IIf(IsDBNull(r("GoodName")), String.Empty, r("GoodName"))), 255)
					transferOperData.Measure = Truncate(CStr(IIf(IsDBNull(r("GoodMeasure")), String.Empty, r("GoodMeasure"))), 255)
					transferOperData.ItemRatio = CDbl(IIf(IsDBNull(r("ItemRatio")), 1, r("ItemRatio")))
					transferOperData.Quantity = CDbl(IIf(IsDBNull(r("Quantity")), 0, r("Quantity")))
					' StoreQuantity receives the source stock and StoreQuantityTo the destination
					' stock. The latter reaches the grid through FillSpecificDataInOperationRow.
					transferOperData.StoreQuantity = CDbl(IIf(IsDBNull(r("StoreQuantityFrom")), 0, r("StoreQuantityFrom")))
					transferOperData.StoreQuantityTo = CDbl(IIf(IsDBNull(r("StoreQuantityTo")), 0, r("StoreQuantityTo")))
					transferOperData.PriceIn = CDbl(IIf(IsDBNull(r("PriceIn")), 0, r("PriceIn")))
					transferOperData.PriceOut = CDbl(IIf(IsDBNull(r("PriceOut")), 0, r("PriceOut")))
					transferOperData.Discount = CDbl(IIf(IsDBNull(r("Discount")), 0, r("Discount")))
					transferOperData.VATValue = CDbl(IIf(IsDBNull(r("VATValue")), 0, r("VATValue")))
					transferOperData.VATIn = CDbl(IIf(IsDBNull(r("VATIn")), 0, r("VATIn")))
					transferOperData.VATOut = CDbl(IIf(IsDBNull(r("VATOut")), 0, r("VATOut")))
					transferOperData.CurrencyID = CInt(IIf(IsDBNull(r("CurrencyID")), 1, r("CurrencyID")))
					transferOperData.Currency = Truncate(CStr(IIf(IsDBNull(r("Currency")), String.Empty, r("Currency"))), 255)
					transferOperData.Note = Truncate(CStr(IIf(IsDBNull(r("DocNote")), String.Empty, r("DocNote"))), 255)
					transferOperData.LotID = CInt(IIf(IsDBNull(r("LotID")), 1, r("LotID")))
					' A missing lot name becomes "NA", unlike the other text fields, which default
					' to empty.
					transferOperData.Lot = Truncate(CStr(IIf(IsDBNull(r("LotName")), "NA", r("LotName"))), 255)
					transferOperData.SerialNo = Truncate(CStr(IIf(IsDBNull(r("SerialNo")), String.Empty, r("SerialNo"))), 255)
					transferOperData.Location = CStr(IIf(IsDBNull(r("Location")), String.Empty, r("Location")))
					' Absent dates stay Nothing instead of being given a default.
					If r("EndDate") Is DBNull.Value Then
						transferOperData.EndDate = Nothing
					Else
						transferOperData.EndDate = CDate(r("EndDate"))
					End If
					If r("ProductionDate") Is DBNull.Value Then
						transferOperData.ProductionDate = Nothing
					Else
						transferOperData.ProductionDate = CDate(r("ProductionDate"))
					End If
					'Добавяне на обекта в колекцията
					resultsList.Add(transferOperData)
					'Пресмятане на суми
					sumMoneyIn += transferOperData.VATIn
					sumMoneyOut += transferOperData.VATOut
				End While
			Catch ex As Exception
				' Whether reading succeeds or throws, the Finally block closes and disposes the
				' reader.
				Throw ex
			Finally
				'Затваряне на IDataReader
				r.Close()
				r.Dispose()
			End Try

			' VATFlag is cleared only when the VAT totals are both zero, for example three rows
			' that all carry 0 VAT. An empty result also gives zero totals and clears it.
			If sumMoneyIn = 0.0 AndAlso sumMoneyOut = 0.0 Then VATFlag = 0

			' Lot splitting depends on the SplitLots option, which the constructor set from
			' IsLotsActive, and needs at least one row in OperationTable. Each loaded line goes to
			' FillGoodLots together with row 0 and a flag set to True.
			If Options.SplitLots AndAlso OperationTable.Rows.Count > 0 Then

				Dim NewGetDataForOperation As Boolean = True
				For Each operData As OperationData In resultsList
					FillGoodLots(operData.GoodID, operData.Measure, 1, operData.Quantity, operData.Measure, OperationTable.Rows(0), NewGetDataForOperation)
				Next
			End If

			'Връщане на резултат
			Return resultsList
		End Function

		' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Подготовя данните за операцията от масив
		''' </summary>
		''' <returns>Възвръща масив с обекти съдържащи данните за всеки ред</returns>
		' ----------------------------------------------------------------------------------------------------------------
		Protected Overrides Function GetDataForOperation(ByRef importTable As DataTable) As ArrayList
			Dim resultsList As New ArrayList		' За Документ
			Dim objectDataField As Boolean = False
			Dim transferOperData As TransferOperationData	' За Ред

			' Import columns are mapped onto a transfer. The import's PartnerID and PartnerCompany
			' become the source object and its name; its ObjectID and ObjectName become the
			' destination.
			For Each dr As DataRow In importTable.Rows
				If Not objectDataField Then   ' Като прочете данните в полетата ги записва и променя в true
					ObjectID = CType(IIf(IsDBNull(dr.Item("PartnerID")), 1, dr.Item("PartnerID")), Integer)
					m_objectToID = CType(IIf(IsDBNull(dr.Item("ObjectID")), 1, dr.Item("ObjectID")), Integer)
					' The operator is always the logged-in user. The name is looked up through the
					' replication database and becomes empty when no user row or a NULL name comes
					' back.
					OperatorID = Me.loggedUserID
					originalObjectID = ObjectID
					m_objectName = Truncate(CStr(IIf(IsDBNull(dr.Item("PartnerCompany")), String.Empty, dr.Item("PartnerCompany"))), 255)
					m_objectToName = Truncate(CStr(IIf(IsDBNull(dr.Item("ObjectName")), String.Empty, dr.Item("ObjectName"))), 255)
					Dim operatorName As Object = dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", New Object() {Me.loggedUserID})
					m_operatorName = Truncate(CStr(IIf(operatorName Is Nothing OrElse IsDBNull(operatorName), String.Empty, operatorName)), 255)
					objectDataField = True
				End If

				'Попълналане на данните за реда от колонките
				transferOperData = New TransferOperationData
				' The good's ID is read from the import's ID column; a NULL becomes 1, as in the
				' database load.
				transferOperData.GoodID = CInt(IIf(IsDBNull(dr.Item("ID")), 1, dr.Item("ID")))
				transferOperData.Code = Truncate(CStr(IIf(IsDBNull(dr.Item("Code")), String.Empty, dr.Item("Code"))), 255)
				transferOperData.Barcode1 = Truncate(CStr(IIf(IsDBNull(dr.Item("Barcode")), String.Empty, dr.Item("Barcode"))), 255)
				transferOperData.Catalog1 = Truncate(CStr(IIf(IsDBNull(dr.Item("Catalog")), String.Empty, dr.Item("Catalog"))), 255)
				transferOperData.Name = Truncate(CStr(IIf(IsDBNull(dr.Item("Name")), String.Empty, dr.Item("Name"))), 255)
				transferOperData.Measure = Truncate(CStr(IIf(IsDBNull(dr.Item("Measure")), String.Empty, dr.Item("Measure"))), 255)
				transferOperData.Quantity = CDbl(IIf(IsDBNull(dr.Item("Quantity")), 0, dr.Item("Quantity")))
				' Both store columns are optional. When StoreQuantity and StoreQuantityFrom both
				' exist, the later StoreQuantityFrom check overwrites the value.
				If importTable.Columns.Contains("StoreQuantity") Then
					transferOperData.StoreQuantity = CDbl(IIf(IsDBNull(dr.Item("StoreQuantity")), 0, dr.Item("StoreQuantity")))
				End If
				If importTable.Columns.Contains("StoreQuantityFrom") Then
					transferOperData.StoreQuantity = CDbl(IIf(IsDBNull(dr.Item("StoreQuantityFrom")), 0, dr.Item("StoreQuantityFrom")))
				End If
				If importTable.Columns.Contains("StoreQuantityTo") Then
					transferOperData.StoreQuantityTo = CDbl(IIf(IsDBNull(dr.Item("StoreQuantityTo")), 0, dr.Item("StoreQuantityTo")))
				End If
				transferOperData.PriceIn = CDbl(IIf(IsDBNull(dr.Item("PriceIn")), 0, dr.Item("PriceIn")))
				transferOperData.PriceOut = CDbl(IIf(IsDBNull(dr.Item("PriceOut")), 0, dr.Item("PriceOut")))
				transferOperData.Discount = CDbl(IIf(IsDBNull(dr.Item("Discount")), 0, dr.Item("Discount")))
				transferOperData.VATIn = CDbl(IIf(IsDBNull(dr.Item("VATIn")), 0, dr.Item("VATIn")))
				transferOperData.VATOut = CDbl(IIf(IsDBNull(dr.Item("VATOut")), 0, dr.Item("VATOut")))
				transferOperData.VATValue = CDbl(IIf(IsDBNull(dr.Item("VATValue")), 0, dr.Item("VATValue")))
				' Imported lines are always in the main currency at rate 1, while the Currency
				' text is still copied from the import.
				transferOperData.CurrencyID = 1  ' За основната валута
				transferOperData.CurrencyRate = 1
				transferOperData.Currency = Truncate(CStr(IIf(IsDBNull(dr.Item("Currency")), String.Empty, dr.Item("Currency"))), 255)
				' The Lot column is read only when lots are active, so an import without lots does
				' not need it.
				If IsLotsActive Then
					transferOperData.Lot = Truncate(CStr(IIf(IsDBNull(dr.Item("Lot")), String.Empty, dr.Item("Lot"))), 255)
				End If

				'Добавяне на обекта в колекцията
				resultsList.Add(transferOperData)
			Next dr

			'Връщане на резултат
			Return resultsList
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Задава израза за пресмятане на стойността на ред
		''' </summary>
		''' <returns>DisplaySum</returns>
		''' -----------------------------------------------------------------------------
		Protected Overrides Function GetExpressionRowSum() As String
			' Row value at purchase price converted by the currency rate. For example, 3 units ×
			' rate 1.5 × PriceIn 10 = 45.
			Return "Quantity * CurrencyRate * PriceIn"
		End Function
		' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Условен израз за оцветяване
		''' </summary>
		' ----------------------------------------------------------------------------------------------------------------
		Protected Overrides Function GetExpressionPaintPrice() As String
			' A row is marked when its purchase price exceeds its sale price, for example PriceIn
			' 12 against PriceOut 10.
			Return "PriceIn > PriceOut"
		End Function
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Задава израза за пресмятане на стойността на ред
		''' </summary>
		''' <returns>DisplaySum</returns>
		''' -----------------------------------------------------------------------------
		Protected Overrides Function GetExpressionDisplaySum() As String
			Dim CalcPrice As String
			' When purchase prices are hidden, the displayed sum switches to PriceOut so no
			' PriceIn-based total appears. Unlike GetExpressionRowSum, no currency rate is applied
			' here.
			If Me.IsPriceInHidden Then CalcPrice = "PriceOut" Else CalcPrice = "PriceIn"
			Return String.Format("Quantity * {0}", CalcPrice)
		End Function
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Задава израза за пресмятане на стойността на ДДС
		''' </summary>
		''' <returns>VATSum</returns>
		''' -----------------------------------------------------------------------------
		Protected Overrides Function GetExpressionVATSum() As String
			' The enum member's name is used as the column name, giving "Quantity * CurrencyRate *
			' VATIn".
			Return "Quantity * CurrencyRate * " & operations.EnVATType.VATIn.ToString()
		End Function
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Задава израза за пресмятане на стойността на ДДС
		''' </summary>
		''' <returns>VATSum</returns>
		''' -----------------------------------------------------------------------------
		Protected Overrides Function GetExpressionDisplayVAT() As String
			Dim Sum As String
			' Mirrors GetExpressionDisplaySum: the displayed VAT follows VATOut when PriceIn is
			' hidden and VATIn otherwise, without the currency rate.
			If Me.IsPriceInHidden Then
				Sum = "Quantity * " & operations.EnVATType.VATOut.ToString()
			Else
				Sum = "Quantity * " & operations.EnVATType.VATIn.ToString()
			End If
			Return Sum
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща полета, специфични само за тази операция. Вика се само веднъж при зареждане на операцията
		''' </summary>
		''' <returns>Списък с полетата</returns>
		''' ----------------------------------------------------------------------------------------------------------------
		Public Overrides Function GetSpecificColumns() As String()
			' When quantities are hidden in goods, both stock columns are dropped and only the two
			' prices remain specific to this operation.
			If m_config.HideQuantityInGoods Then Return New String() {"PriceIn", "PriceOut"}
			Return New String() {"StoreQuantity", "StoreQuantityTo_Transfer", "PriceIn", "PriceOut"}
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща името на файла за серилизация
		''' </summary>
		''' <returns>Име на файла</returns>
		''' ----------------------------------------------------------------------------------------------------------------
		Friend Overrides Function GetSerializationFileName() As String
			' The name is fixed, so every transfer form shares one serialization file.
			Return "TransferForm"
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща името на Ключовата Дума за Help Системата
		''' </summary>
		''' <returns>Име на Ключовата Дума за Help Системата</returns>
		''' ----------------------------------------------------------------------------------------------------------------
		Public Overrides Function GetHelpKeyword() As String
			' Only Edit gets its own help topic. New, Copy and any other state share the general
			' transfer topic.
			Select Case Me.OperState
				Case TOperationState.New, TOperationState.Copy
					Return Resources.Dictionary.GetResource("strTransferOp")
				Case TOperationState.Edit
					Return Resources.Dictionary.GetResource("strHelpEditTransfer")
				Case Else
					Return Resources.Dictionary.GetResource("strTransferOp")
			End Select
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща името на Форма в Прибавка от Инвентаризацията
		''' </summary>
		''' <returns>Име на Форма в Прибавка от Инвентаризацията</returns>
		''' ----------------------------------------------------------------------------------------------------------------	
		Public Overrides Function GetFormText() As String
			' The form text is the same in every state, unlike GetCaptionText.
			Return Resources.Dictionary.GetResource("strTransferOp")
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща името на Форма в Прибавка от Инвентаризацията
		''' </summary>
		''' <returns>Име на Форма в Прибавка от Инвентаризацията</returns>
		''' ----------------------------------------------------------------------------------------------------------------
		Public Overrides Function GetCaptionText() As String
			Select Case Me.OperState
				Case TOperationState.New, TOperationState.Copy
					Return Resources.Dictionary.GetResource("strTransferOp")
				Case TOperationState.Edit
					' Edit captions show the number padded to ten digits and the date in short
					' format. For example, number 42 gives "0000000042", then " / " and the date.
					Return Resources.Dictionary.GetResource("strEditTransferCaption") & " " & _
					 Resources.Dictionary.GetResource("strNo") & Format(Me.m_docNumber, "0000000000") & " / " & _
					 Me.m_docDate.ToString("d", SystemDTFI)
				Case Else
					Return Resources.Dictionary.GetResource("strTransferOp")
			End Select
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща иконата на операцията
		''' </summary>
		''' <returns>Подходяща икона за операцията</returns>
		''' ----------------------------------------------------------------------------------------------------------------
		Public Overrides Function GetOperationIcon() As System.Drawing.Icon
			' The icon is fetched by a fixed key with the invariant culture, so the same resource
			' serves any UI language.
			Return CType(RM.GetObject("IconTransfer", System.Globalization.CultureInfo.InvariantCulture),  _
			 System.Drawing.Icon)
		End Function
		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Прескача датите
		''' </summary>
		''' ----------------------------------------------------------------------------------------------------------------
		Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
			' Converts one grid row into stock-change entries: first for the source object with a
			' negative quantity, then for the destination with a positive one. Each side compares
			' the row with its original version, and the objects with the IDs captured at load. It
			' then either posts only the difference, or reverses the old entry and posts the full
			' new quantity.
			Dim OperationQtty, OperationOrigQtty, OperationStoreQuantity, StoreUpdateQty As Double
			Dim GoodOldID As Integer
			Dim GoodOldName, Lot, LotOriginal As String
			Dim LotPrice As Double
			Dim LotID As Integer
			Dim NewQuantity As Double
			Dim rowState As DataRowState
			Dim Ratio As Double

			' One StoreRow variable is refilled and passed to FillUpdateTable for every entry. Any
			' field not assigned again keeps the value from the previous entry.
			Dim storeEntry As New StoreRow
			Dim goodId As Integer = CInt(Me.OperationTable.Rows(rowIndex)("GoodID"))
			Dim origGoodName As String = CStr(Me.OperationTable.Rows(rowIndex)("Name"))

			Ratio = CDbl(Me.OperationTable.Rows(rowIndex)("Ratio"))		' Вади коефициента от таблицата
			StoreUpdateQty = 0
			' Quantities are converted to base units with the row's Ratio. For example, 5 packs
			' with Ratio 12 give 60.
			OperationQtty = CDbl(Me.OperationTable.Rows(rowIndex)("Quantity")) * Ratio
			OperationStoreQuantity = CDbl(Me.OperationTable.Rows(rowIndex)("StoreQuantity"))

			' Without lots, entries carry only object, good and quantity. The lot path further
			' down adds lot name, per-unit price and lot ID to each entry.
			If IsLotsActive = False Then
				rowState = OperationTable.Rows(rowIndex).RowState
				Select Case rowState
					' A newly added row moves its full quantity.
					Case DataRowState.Added
						NewQuantity = OperationQtty
					Case DataRowState.Modified
						GoodOldID = CInt(Me.OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))			' Взимане на старото id гоод
						GoodOldName = CStr(Me.OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))			' Взимане на старото име на гоод
						OperationOrigQtty = CDbl(Me.OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))		' Взимане на старото количество в реда
						' In Edit, a changed source object or good means the old entry must be
						' undone in full, and the new quantity is then taken in full. Otherwise
						' only the difference moves. For example, original 4×2=8 and new 5×2=10
						' give NewQuantity 2. Outside Edit this branch leaves NewQuantity at 0.
						If m_operState = TOperationState.Edit Then
							If (originalObjectID <> ObjectID OrElse goodId <> GoodOldID) Then
								storeEntry.rowIndex = rowIndex
								storeEntry.objectID = originalObjectID
								storeEntry.goodID = GoodOldID
								storeEntry.goodName = GoodOldName
								' A positive quantity puts back on the original source the stock
								' the saved document had taken from it.
								storeEntry.qttyToUpdate = OperationOrigQtty
								storeEntry.storeQtty = OperationStoreQuantity
								storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original), GoodType)
								FillUpdateTable(storeEntry)
								NewQuantity = OperationQtty
							Else
								NewQuantity = OperationQtty - OperationOrigQtty
							End If
						End If
					' An unchanged row needs entries only when the source object changed during
					' Edit. Its whole quantity then goes back to the old source and is taken from
					' the new one; otherwise NewQuantity stays 0.
					Case DataRowState.Unchanged
						If m_operState = TOperationState.Edit AndAlso _
							originalObjectID <> ObjectID Then
							storeEntry.rowIndex = rowIndex
							storeEntry.objectID = originalObjectID
							storeEntry.goodID = goodId
							storeEntry.goodName = origGoodName
							storeEntry.qttyToUpdate = OperationQtty
							storeEntry.storeQtty = OperationStoreQuantity
							storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
							FillUpdateTable(storeEntry)
							NewQuantity = OperationQtty
						End If
				End Select
				storeEntry.rowIndex = rowIndex
				storeEntry.objectID = ObjectID
				storeEntry.goodID = goodId
				storeEntry.goodName = origGoodName
				' The source always loses NewQuantity. For example, a NewQuantity of 2 posts -2 at
				' ObjectID.
				storeEntry.qttyToUpdate = -NewQuantity
				storeEntry.storeQtty = OperationStoreQuantity
				storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
				FillUpdateTable(storeEntry)

				' The destination pass repeats the same decision tree, using ObjectToID and the
				' opposite signs.
				rowState = OperationTable.Rows(rowIndex).RowState
				' Reset so the destination pass does not inherit the source pass's NewQuantity
				' when no branch below assigns it.
				NewQuantity = 0
				Select Case rowState
					Case DataRowState.Added
						NewQuantity = OperationQtty
					Case DataRowState.Modified
						GoodOldID = CInt(Me.OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))			' Взимане на старото id гоод
						GoodOldName = CStr(Me.OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))			' Взимане на старото име на гоод
						OperationOrigQtty = CDbl(Me.OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))		' Взимане на старото количество в реда
						If m_operState = TOperationState.Edit Then
							' Same rule as on the source side, tested against the destination. A
							' changed destination or good reverses the old entry by taking the
							' original quantity back off the original destination.
							If (originalObjectToID <> ObjectToID OrElse goodId <> GoodOldID) Then
								storeEntry.rowIndex = rowIndex
								storeEntry.objectID = originalObjectToID
								storeEntry.goodID = GoodOldID
								storeEntry.goodName = GoodOldName
								' Negative because the saved document had added this quantity to
								' the original destination.
								storeEntry.qttyToUpdate = -OperationOrigQtty
								storeEntry.storeQtty = OperationStoreQuantity
								storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original), GoodType)
								FillUpdateTable(storeEntry)
								NewQuantity = OperationQtty
							Else
								NewQuantity = OperationQtty - OperationOrigQtty
							End If
						End If
					Case DataRowState.Unchanged
						' As on the source side, an unchanged row matters only in Edit, and only
						' when the destination was switched.
						If m_operState = TOperationState.Edit AndAlso _
							originalObjectToID <> ObjectToID Then
							storeEntry.rowIndex = rowIndex
							storeEntry.objectID = originalObjectToID
							storeEntry.goodID = goodId
							storeEntry.goodName = origGoodName
							storeEntry.qttyToUpdate = -OperationQtty
							storeEntry.storeQtty = OperationStoreQuantity
							storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
							FillUpdateTable(storeEntry)
							NewQuantity = OperationQtty
						End If
				End Select
				storeEntry.rowIndex = rowIndex
				storeEntry.objectID = ObjectToID
				storeEntry.goodID = goodId
				storeEntry.goodName = origGoodName
				' The destination gains NewQuantity. In the example above, +2 at ObjectToID
				' balances -2 at the source.
				storeEntry.qttyToUpdate = NewQuantity
				storeEntry.storeQtty = OperationStoreQuantity
				storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)

				FillUpdateTable(storeEntry)
				' Leaves here, so the lot path below runs only when lots are active.
				Exit Sub
			End If

			Dim LotPriceOrig As Double = CDbl(Me.OperationTable.Rows(rowIndex)("PriceIn"))
			Dim LotsCurrencyRate As Double = CDbl(Me.OperationTable.Rows(rowIndex)("CurrencyRate"))
			' Lot price per base unit is PriceIn divided by Ratio; for example, PriceIn 12 with
			' Ratio 4 gives 3. A Ratio of 0 keeps PriceIn as is, which avoids dividing by zero.
			If CDbl(Me.OperationTable.Rows(rowIndex)("Ratio")) <> 0 Then
				LotPriceOrig = CDbl(Me.OperationTable.Rows(rowIndex)("PriceIn")) / CDbl(Me.OperationTable.Rows(rowIndex)("Ratio"))
			Else
				LotPriceOrig = CDbl(Me.OperationTable.Rows(rowIndex)("PriceIn"))
			End If
			' The current lot name and ID identify the lot that the new entries apply to.
			LotOriginal = CStr(Me.OperationTable.Rows(rowIndex)("LotName"))
			Dim LotOriginalID As Integer = CInt(Me.OperationTable.Rows(rowIndex)("LotID"))
			LotPrice = LotPriceOrig

			rowState = Me.OperationTable.Rows(rowIndex).RowState
			Select Case rowState
				Case DataRowState.Added
					NewQuantity = OperationQtty
				Case DataRowState.Modified
					GoodOldID = CInt(Me.OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))		' Взимане на старото id гоод
					GoodOldName = CStr(Me.OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))		' Взимане на старото име на гоод
					OperationOrigQtty = CDbl(Me.OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))		' Взимане на старото количество в реда
					Lot = CStr(Me.OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original))				' Взимане на старата Партида
					LotPrice = CDbl(Me.OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original))
					' The original price is divided by the original Ratio, so it compares with
					' LotPriceOrig on the same per-unit basis.
					If CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)) <> 0 Then
						LotPrice = LotPrice / CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
					End If
					LotID = CInt(Me.OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original))		' Взимане на старото id за Партидата
					If m_operState = TOperationState.Edit Then
						' With lots, the old entry is also reversed when the lot name, per-unit
						' lot price or lot ID differs from the original. Stock then returns to the
						' old lot and is taken from the new one. For example, switching a row from
						' lot A to lot B gives back the old quantity on A and takes the new one
						' from B.
						If Me.originalObjectID <> Me.ObjectID OrElse goodId <> GoodOldID OrElse _
						  Lot <> LotOriginal OrElse LotPrice <> LotPriceOrig OrElse LotID <> LotOriginalID Then
							storeEntry.rowIndex = rowIndex
							storeEntry.objectID = originalObjectID
							storeEntry.goodID = GoodOldID
							storeEntry.goodName = GoodOldName
							storeEntry.qttyToUpdate = OperationOrigQtty
							storeEntry.lotName = Lot
							storeEntry.lotPrice = LotPrice
							storeEntry.lotID = LotID
							storeEntry.storeQtty = OperationStoreQuantity
							storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original), GoodType)
							FillUpdateTable(storeEntry)
							NewQuantity = OperationQtty
						Else
							NewQuantity = OperationQtty - OperationOrigQtty
						End If
					End If
				' This check does not look at the document state: any unchanged row whose source
				' object differs from the loaded one is reversed on the old source.
				Case DataRowState.Unchanged
					If originalObjectID <> ObjectID Then
						storeEntry.rowIndex = rowIndex
						storeEntry.objectID = originalObjectID
						storeEntry.goodID = goodId
						storeEntry.goodName = origGoodName
						storeEntry.qttyToUpdate = OperationQtty
						storeEntry.lotName = LotOriginal
						storeEntry.lotPrice = LotPriceOrig
						storeEntry.lotID = LotOriginalID
						storeEntry.storeQtty = OperationStoreQuantity
						storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
						FillUpdateTable(storeEntry)
						NewQuantity = OperationQtty
					End If
			End Select
			' The new source entry always uses the row's current lot name, price and ID.
			storeEntry.rowIndex = rowIndex
			storeEntry.objectID = ObjectID
			storeEntry.goodID = goodId
			storeEntry.goodName = origGoodName
			storeEntry.qttyToUpdate = -NewQuantity
			storeEntry.lotName = LotOriginal
			storeEntry.lotPrice = LotPriceOrig
			storeEntry.lotID = LotOriginalID
			storeEntry.storeQtty = OperationStoreQuantity
			storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
			FillUpdateTable(storeEntry)

			' Destination pass with lots, mirroring the source pass with the opposite signs.
			rowState = Me.OperationTable.Rows(rowIndex).RowState
			' Cleared so this pass does not reuse the source pass's NewQuantity when no branch
			' below assigns it.
			NewQuantity = 0
			Select Case rowState
				Case DataRowState.Added
					NewQuantity = OperationQtty
				Case DataRowState.Modified
					GoodOldID = CInt(Me.OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))		' Взимане на старото id гоод
					GoodOldName = CStr(Me.OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))		' Взимане на старото име на гоод
					OperationOrigQtty = CDbl(Me.OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))		' Взимане на старото количество в реда
					Lot = CStr(Me.OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original))				' Взимане на старата Партида
					LotPrice = CDbl(Me.OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original))
					If CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)) <> 0 Then
						LotPrice = LotPrice / CDbl(Me.OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
					End If
					LotID = CInt(Me.OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original))		' Взимане на старото id за Партидата
					If m_operState = TOperationState.Edit Then
						' Same change test as on the source side, but comparing the destination
						' IDs.
						If Me.originalObjectToID <> Me.ObjectToID OrElse goodId <> GoodOldID OrElse _
						  Lot <> LotOriginal OrElse LotPrice <> LotPriceOrig OrElse LotID <> LotOriginalID Then
							storeEntry.rowIndex = rowIndex
							storeEntry.objectID = originalObjectToID
							storeEntry.goodID = GoodOldID
							storeEntry.goodName = GoodOldName
							storeEntry.qttyToUpdate = -OperationOrigQtty
							storeEntry.lotName = Lot
							storeEntry.lotPrice = LotPrice
							storeEntry.lotID = LotID
							storeEntry.storeQtty = OperationStoreQuantity
							storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original), GoodType)
							FillUpdateTable(storeEntry)
							NewQuantity = OperationQtty
						Else
							NewQuantity = OperationQtty - OperationOrigQtty
						End If
					End If
				Case DataRowState.Unchanged
					' As in the source pass, there is no state check: a switched destination alone
					' triggers the reversal.
					If originalObjectToID <> ObjectToID Then
						storeEntry.rowIndex = rowIndex
						storeEntry.objectID = originalObjectToID
						storeEntry.goodID = goodId
						storeEntry.goodName = origGoodName
						storeEntry.qttyToUpdate = -OperationQtty
						storeEntry.lotName = LotOriginal
						storeEntry.lotPrice = LotPriceOrig
						storeEntry.lotID = LotOriginalID
						storeEntry.storeQtty = OperationStoreQuantity
						storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
						FillUpdateTable(storeEntry)
						NewQuantity = OperationQtty
					End If
			End Select
			storeEntry.rowIndex = rowIndex
			storeEntry.objectID = ObjectToID
			storeEntry.goodID = goodId
			storeEntry.goodName = origGoodName
			' The destination gains NewQuantity on the row's current lot.
			storeEntry.qttyToUpdate = NewQuantity
			storeEntry.lotName = LotOriginal
			storeEntry.lotPrice = LotPriceOrig
			storeEntry.lotID = LotOriginalID
			storeEntry.storeQtty = OperationStoreQuantity
			storeEntry.GoodType = CType(Me.OperationTable.Rows(rowIndex)("GoodType"), GoodType)
			FillUpdateTable(storeEntry)
		End Sub
		''' --------------------------------------------------------------------------------------------
		''' <summary>
		''' Запис на Оперативното Движение
		''' </summary>
		''' --------------------------------------------------------------------------------------------
		Protected Overrides Sub InsertOperationData(ByVal rowData As OperationData)

			' Notes are trimmed, and a blank note is stored as a single space. The base insert and
			' the TransferOut row both see the adjusted value.
			rowData.Note = rowData.Note.Trim
			If rowData.Note = String.Empty Then rowData.Note = " "

			' Partner and discount are forced before the base insert, so both rows written for
			' this line carry partner 1 and no discount.
			PartnerID = 1
			rowData.Discount = 0
			' The base insert runs first; the statement below then adds the destination half of
			' the same line.
			MyBase.InsertOperationData(rowData)
			' The destination half is stored as a TransferOut row under the same document number,
			' with ObjectID set to the destination and Sign 1. GetDataForOperation reads it back
			' to find the destination, and DeleteRowsFromOperations removes it along with the
			' Transfer rows.
			Dim expr As String = "INSERT INTO operations (OperType, Acct, PartnerID, ObjectID, OperatorID, GoodID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)  " & _
			 "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"

			' Values follow the column list exactly: 21 placeholders for 21 columns, with
			' UserRealTime set by GETDATE() on the server. SrcDocID takes the first entry of
			' DocSourceNumber.
			Dim parameters() As Object = New Object() {CInt(TOperType.TransferOut), DocNumber, PartnerID, m_objectToID, _
			  OperatorID, rowData.GoodID, rowData.Quantity, 1, _
			  rowData.PriceIn, rowData.PriceOut, rowData.VATIn, rowData.VATOut, _
			  rowData.Discount, rowData.CurrencyID, rowData.CurrencyRate, DocDate, _
			  rowData.Lot, rowData.LotID, _
			rowData.Note, DocSourceNumber(0), loggedUserID}
			dbOperations.ExecuteNonQuery(expr, parameters)

			' The destination's price column is touched only when the TransferPriceOut option is
			' set.
			If operOptions.TransferPriceOut Then SetObjectToPriceOut(rowData)

		End Sub
		''' --------------------------------------------------------------------------------------------
		''' <summary>
		''' Изчиства операцията
		''' </summary>
		''' --------------------------------------------------------------------------------------------
		Public Overrides Sub ClearOperation()
			' Resets the document to an empty state. The data tables are cleared before the
			' auto-increment column is reset and a single empty row is added, and the total is
			' then recalculated over that row.
			ObjectID = 0
			OperatorID = 0
			m_partnerName = String.Empty
			m_objectName = String.Empty
			m_operatorName = String.Empty
			m_docNumber = 0
			DocNote = String.Empty
			OperationTable.Clear()
			UpdateTable.Clear()
			' Lot tables are cleared only when lots are active.
			If IsLotsActive Then
				m_lotsTable.Clear()				' Изчистване на таблицата m_lotsTable
				m_usedLotsInOperation.Clear()	' Изчистване на таблицата m_usedLotsInOperation
			End If

			ResetAutoIncrementColumn()
			AddEmptyRow()
			CalculateTotal()

			' The destination is reset to 0. FillOperatorAndLocation then refills operator and
			' location from the locked object and the active user.
			m_objectToID = 0
			m_objectToName = String.Empty
			FillOperatorAndLocation(lockedObjectID, Config.ActiveUserID)
			docSourceOperType = Nothing
		End Sub

		''' ----------------------------------------------------------------------------------------------------------------
		''' <summary>
		'''  Връща колоните, които да бъдат нередактируеми.
		''' </summary>
		''' <returns>масив от колони, които да бъдат нередактируеми</returns>
		''' ----------------------------------------------------------------------------------------------------------------
		Public Overrides Function GetReadOnlyColumns() As String()
			' Codes, both prices, the currency, the row sum and both stock columns are always
			' locked. LotName is added to the list only when lots are active.
			Dim arr As New System.Collections.Generic.List(Of String)
			arr.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", _
			 "PriceIn", "PriceOut", "Currency", "StoreQuantity", "StoreQuantityTo_Transfer"})
			If IsLotsActive Then
				arr.Add("LotName")
			End If
			Return arr.ToArray
		End Function
		''' ----------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Изтриване на редовете  от таблицата с оперативни движения
		''' </summary>
		''' <param name="operType">Вид на операцията</param>
		''' <param name="acct">Пореден номер</param>
		''' ----------------------------------------------------------------------------------------------------------
		Protected Overrides Sub DeleteRowsFromOperations(ByVal operType As TOperType, ByVal acct As Integer)
			Dim expr As String	' За формиране на ПС за оперативни движения
			Dim objects As Object()
			' With Regulation18 the rows are kept: their type is shifted by 2000 when the document
			' is deleted, by 1000 otherwise, and Sign is set to 0. For example, a row of type T
			' becomes T+2000 on delete. Without Regulation18 the rows are deleted outright.
			If Config.isRegulation18 Then
				Dim OprType As String
				If Me.m_isDeleteOperation Then
					OprType = "(Opertype + 2000)"
				Else
					OprType = "(Opertype + 1000)"
				End If
				expr = "UPDATE operations SET Opertype = " & OprType & ", Sign = 0 WHERE Acct = ? AND OperType IN (?, ?)"
			Else
				expr = "DELETE FROM operations WHERE Acct = ? AND OperType IN (?, ?)"
			End If

			' The parameter order matches the placeholders: Acct first, then the Transfer and
			' TransferOut codes. One statement therefore handles both halves of the document.
			objects = New Object() {acct, CInt(TOperType.Transfer), CInt(TOperType.TransferOut)}
			dbOperations.ExecuteNonQuery(expr, objects)
		End Sub
		''' --------------------------------------------------------------------------------------------
		''' <summary>
		''' Връща надстройките на обект
		''' </summary>
		''' --------------------------------------------------------------------------------------------
		Protected Overrides Function GetObjectIDForPriceRules() As Integer
			' Price rules are evaluated for the destination object, not the source.
			Return Me.m_objectToID
		End Function
		''' ------------------------------------------------------------------------------------------------
		''' <summary>
		''' Подсигуряване на полетата в датскейта
		''' </summary>
		''' ------------------------------------------------------------------------------------------------
		Protected Overrides Sub FillSpecificDataInOperationRow(ByRef dr As DataRow, ByVal opData As OperationData)
			' Copies the destination stock only when the extra column exists and the line came
			' from TransferOperationData. Any other data leaves the constructor's default of 0.
			If dr.Table.Columns.Contains("StoreQuantityTo_Transfer") AndAlso TypeOf opData Is TransferOperationData Then
				dr.Item("StoreQuantityTo_Transfer") = DirectCast(opData, TransferOperationData).StoreQuantityTo
			End If
		End Sub
		''' ------------------------------------------------------------------------------------------------
		''' <summary>
		''' Задаване на цена на обекта на прехвърляне
		''' </summary>
		''' ------------------------------------------------------------------------------------------------
		Private Sub SetObjectToPriceOut(ByVal rowData As OperationData)

			' Nothing is written when both objects share a price group, or when the destination
			' group is LastReceived or LastSold.
			If m_objectFromPriceGroup = m_objectToPriceGroup OrElse _
			 m_objectToPriceGroup = GoodPriceGroup.LastReceived OrElse _
			 m_objectToPriceGroup = GoodPriceGroup.LastSold Then Exit Sub

			' In Visual Basic, + binds tighter than &, so the group's value is incremented before
			' concatenation. For example, a group value of 2 targets column PriceOut3.
			Dim query As String = "UPDATE goods SET PriceOut" & CInt(m_objectToPriceGroup) + 1 & " = ? " & _
			 "WHERE ID = ?"

			' The line's sale price is written onto the good's own row in goods, so the change
			' reaches beyond this document.
			dbOperations.ExecuteNonQuery(query, rowData.PriceOut, rowData.GoodID)
		End Sub
	End Class
End Namespace
