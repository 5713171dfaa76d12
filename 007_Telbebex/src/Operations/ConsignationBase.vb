' Handles consignment documents in two mirrored modes chosen by a flag set at construction: the
' supplier mode works on operation types 41–43 and PriceIn, the other mode on types 15–17 and
' PriceOut. Each query nets a document's quantities, counting the first type of the trio as
' positive and the other two as negative. A document or line counts as open while the absolute net
' exceeds 0.0000001. LoadConsignation fills the operation table with the open lines of one source
' document through AddOperationRow and leaves the object in View state, which Save switches to New
' before the base save. Navigation, quantity validation and the store updates in FillQuantity read
' the same flag and the stored source document number.
Imports Telbebex.Setup
Imports Telbebex.Common
Imports Telbebex.Data

Namespace Operations
''' <summary>
''' Derives from operations, whose tables, state and database handles it fills and overrides. The
''' two consignment directions differ only by the supplier flag, which the overrides below read when
''' they are called. The exception is the ConsigPrice column expression, which is fixed once when
''' the tables are built.
''' </summary>
Public Class ConsignationBase
    Inherits operations

    ' ID на документа 
    Public m_consignDocNumber As Integer

    ''' <summary>
    ''' Filled by LoadConsignation from the loaded document's date, falling back to today's date
    ''' when the database value is null.
    ''' </summary>
    Protected Property ConsignDocDate As DateTime

    'Признак указывает дали става въпрос за консигнация от доставчик
    Private m_isConsignBySupplier As Boolean

    ' Flag that shows if consignation is result of consignation renew
    Private m_isConsignRenew As Boolean

    ''' <summary>
    ''' Assigns nothing, so none of the database handles, configuration or tables set by the other
    ''' constructor are prepared here, and the supplier flag keeps its default of False.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Order matters: the supplier flag is stored first because InitOperationTables, overridden in
    ''' this class, reads it to choose the ConsigPrice expression, and the configuration is loaded
    ''' before the tables are built.
    ''' </summary>
    Protected Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration,
                      ByVal prToDisc As CommonModule.DiscountedPrice,
                      ByVal isConsignBySupplier As Boolean)

        m_isConsignBySupplier = isConsignBySupplier
        priceToDiscount = prToDisc
        dbOperations = dbApp
        dbReplication = dbRepl
        m_config = currentConfig

        LoadConfiguration()

        InitOperationTables()

        ' Instances built here start as not renewed; only the IsConsignRenew setter changes that.
        m_isConsignRenew = False

        displayManager = New WarehousePro.DisplaysDeviceManager()

    End Sub

   
#Region "Properties"
    Public Property ConsignationDocNumber As Integer
        Get
            Return m_consignDocNumber
        End Get
        Set(ByVal value As Integer)
            m_consignDocNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Property shows if the current operation is Consig by supplier
    ''' </summary>
    Public Property IsConsignBySupplier As Boolean
        Set(value As Boolean)
            ' Changing the flag after construction affects the queries and expressions read from
            ' it later, but not the ConsigPrice column, whose expression was fixed in
            ' InitOperationTables.
            m_isConsignBySupplier = value
        End Set
        Get
            Return m_isConsignBySupplier
        End Get

    End Property

    Public Property IsConsignRenew As Boolean
        Set(value As Boolean)
            m_isConsignRenew = value
        End Set
        Get
            Return m_isConsignRenew
        End Get
    End Property


#End Region


#Region "Operation methods"
    ''' <summary>
    ''' Въщръшта наименованието на окана за на съответната операция
    ''' </summary>
    ''' <returns> System.String </returns>
    Public Overrides Function GetFormText() As String
        Dim formTitle As String

        ' The title comes from the resource dictionary, with a separate key for the supplier
        ' direction.
        If m_isConsignBySupplier = True Then
            formTitle = Resources.Dictionary.GetResource("strConsignationsBySupplier")
        Else
            formTitle = Resources.Dictionary.GetResource("strConsignations")
        End If

        Return formTitle

    End Function

    ''' <summary>
    ''' Връща израза, по който се изчислява общата стойност на един артикул.
    ''' </summary>
    Protected Overrides Function GetExpressionRowSum() As String
        ' Returned as a DataColumn expression over the row's own columns: supplier consignments
        ' value items at PriceIn and others at PriceOut, both converted by CurrencyRate. Example:
        ' Quantity 3, CurrencyRate 1.95 and PriceOut 10 give 58.5.
        If Me.m_isConsignBySupplier = True Then
            Return "Quantity * CurrencyRate * PriceIn"
        Else
            Return "Quantity * CurrencyRate * PriceOut"
        End If
    End Function

    ''' <summary>
    ''' Връща израза, по който се изчислява общата стойност в БГ лева
    ''' </summary>
    ''' <returns> System.String</returns>
    Protected Overrides Function GetExpressionDisplaySum() As String
        ' Makes the same price choice as the row sum but drops CurrencyRate, so the display total
        ' is Quantity times the chosen price; Quantity 3 and PriceIn 4.5 give 13.5.
        If m_isConsignBySupplier = True Then
            Return "Quantity * PriceIn"
        Else
            Return "Quantity * PriceOut"
        End If
    End Function

    ''' <summary>
    ''' Връща израза, по който се изчислява общатa стойност на ДДС
    ''' </summary>
    ''' <returns> System.String </returns>
    Protected Overrides Function GetExpressionVATSum() As String
        ' The enum member name becomes the column name inside the expression, giving "Quantity *
        ' CurrencyRate * VATIn" or "... * VATOut". Renaming those members would change the column
        ' the expression refers to.
        If m_isConsignBySupplier = True Then
            Return "Quantity * CurrencyRate * " + operations.EnVATType.VATIn.ToString

        Else
            Return "Quantity * CurrencyRate * " + operations.EnVATType.VATOut.ToString
        End If
    End Function

    ''' <summary>
    ''' Връща израза, по който се изчислява стойността в лв на ДДС на един артикул.
    ''' </summary>
    ''' <returns> System.String </returns>
    Protected Overrides Function GetExpressionDisplayVAT() As String
        ' Like the VAT sum but without CurrencyRate, so it multiplies Quantity by the VATIn or
        ' VATOut column alone.
        If m_isConsignBySupplier = True Then
            Return "Quantity * " + operations.EnVATType.VATIn.ToString
        Else
            Return "Quantity * " + operations.EnVATType.VATOut.ToString
        End If
    End Function

    Protected Overrides Function GetExpressionPaintPrice() As String
        ' A boolean expression that is true for a row whose PriceIn exceeds its PriceOut; the same
        ' condition applies in both directions.
        Return "PriceIn > PriceOut"
    End Function

    ''' <summary>
    ''' Get previous document number
    ''' </summary>
    Public Overrides Function GetPreviousDocumentNumber() As Integer
        Dim result As Integer

        ' Only New, Edit and View are answered from the consignment balances; any other state
        ' falls back to the base navigation.
        Select Case OperState
            Case CommonModule.TOperationState.New, CommonModule.TOperationState.Edit, CommonModule.TOperationState.View
                Dim query As String
                Dim args() As Object
                Dim docNum As Integer
                Dim lockedCond As String
                lockedCond = String.Empty

                ' The three operation type codes are bound to the IN list. The first placeholder
                ' is the current source document, so the search starts strictly below it.
                If Me.m_isConsignBySupplier = True Then
                    args = {m_consignDocNumber, 41, 42, 43}
                Else
                    args = {m_consignDocNumber, 15, 16, 17}
                End If

                ' With a locked object, only documents of that object are considered.
                If Me.lockedObjectID > 0 Then
                    lockedCond = " AND ObjectID = " & Me.lockedObjectID
                End If

                ' The CASE subtracts one less than the first type code, which maps the trio to 1,
                ' 2 and 3. For 15–17 it subtracts 14, so type 15 counts as +Qtty and types 16 and
                ' 17 as −Qtty. A document with 10 on type 15 and 6 plus 4 on the others nets 0 and
                ' is skipped; 10 against 7 nets 3 and qualifies. TOP 1 with descending order picks
                ' the nearest lower open document.
                query = "SELECT TOP 1 SrcDocID FROM operations WHERE SrcDocID < ? AND OperType IN (?, ?, ?)" & lockedCond &
                        " GROUP BY SrcDocID HAVING ABS(SUM(CASE OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 &
                        " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)) > 0.0000001 ORDER BY SrcDocID DESC"
                docNum = CType(dbOperations.ExecuteScalar(query, args), Integer)

                ' A result of 0 is reported as -1, the same no-document value the first/last
                ' lookups return for an empty set.
                If docNum = 0 Then docNum = -1
                result = docNum
            Case Else
                result = MyBase.GetPreviousDocumentNumber()
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Get next document number
    ''' </summary>
    Public Overrides Function GetNextDocumentNumber() As Integer
        Dim result As Integer

        Select Case OperState
            Case CommonModule.TOperationState.New, CommonModule.TOperationState.Edit, CommonModule.TOperationState.View
                Dim query As String
                Dim args() As Object
                Dim docNum As Integer
                Dim lockedCond As String

                lockedCond = String.Empty

                If Me.m_isConsignBySupplier = True Then
                    args = {m_consignDocNumber, 41, 42, 43}
                Else
                    args = {m_consignDocNumber, 15, 16, 17}
                End If

                If Me.lockedObjectID > 0 Then
                    lockedCond = " AND ObjectID = " & Me.lockedObjectID
                End If

                ' Mirrors GetPreviousDocumentNumber with the comparison reversed: SrcDocID above
                ' the current one and ascending order, so TOP 1 gives the nearest higher open
                ' document.
                query = "SELECT TOP 1 SrcDocID FROM operations WHERE SrcDocID > ? AND OperType IN (?, ?, ?)" & lockedCond &
                        " GROUP BY SrcDocID HAVING ABS(SUM(CASE OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 &
                        " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)) > 0.0000001 ORDER BY SrcDocID"
                docNum = CType(dbOperations.ExecuteScalar(query, args), Integer)

                ' 0 is turned into -1 as in the previous-document lookup.
                If docNum = 0 Then docNum = -1
                result = docNum
            Case Else
                result = MyBase.GetNextDocumentNumber()
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Get first document number
    ''' </summary>
    Public Overrides Function GetFirstDocumentNumber() As Integer
        Dim result As Integer

        Select Case OperState
            Case CommonModule.TOperationState.New, CommonModule.TOperationState.Edit, CommonModule.TOperationState.View
                Dim query As String
                Dim args() As Object
                Dim docNum As Object
                Dim lockedCond As String

                lockedCond = String.Empty

                If m_isConsignBySupplier Then
                    args = {41, 42, 43}
                Else
                    args = {15, 16, 17}
                End If

                If Me.lockedObjectID > 0 Then
                    lockedCond = " AND ObjectID = " & Me.lockedObjectID
                End If

                ' Unlike the previous/next lookups, this also requires PartnerID <> 0. The derived
                ' table holds the IDs of open documents, and MIN picks the lowest of them.
                query = "SELECT MIN(SrcDocID) FROM (SELECT SrcDocID FROM operations WHERE OperType IN (?, ?, ?) AND PartnerID <> 0" & lockedCond &
                        " GROUP BY SrcDocID HAVING ABS(SUM(CASE OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 &
                        " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)) > 0.0000001) o"
                docNum = dbOperations.ExecuteScalar(query, args)

                ' MIN over no open documents yields a database null, reported as -1; a zero ID is
                ' also reported as -1 below.
                If docNum Is Convert.DBNull Then
                    result = -1
                Else
                    result = CType(docNum, Integer)
                End If

                If result = 0 Then result = -1
            Case Else
                result = MyBase.GetFirstDocumentNumber()
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Get last document number
    ''' </summary>
    Public Overrides Function GetLastDocumentNumber() As Integer
        Dim result As Integer

        Select Case OperState
            Case CommonModule.TOperationState.New, CommonModule.TOperationState.Edit, CommonModule.TOperationState.View
                Dim query As String
                Dim args() As Object
                Dim docNum As Object
                Dim lockedCond As String

                lockedCond = String.Empty

                If Me.m_isConsignBySupplier = True Then
                    args = {41, 42, 43}
                Else
                    args = {15, 16, 17}
                End If

                If Me.lockedObjectID > 0 Then
                    lockedCond = " AND ObjectID = " & Me.lockedObjectID
                End If

                ' Uses the same derived table of open documents as GetFirstDocumentNumber, with
                ' MAX picking the highest ID.
                query = "SELECT MAX(SrcDocID) FROM (SELECT SrcDocID FROM operations WHERE OperType IN (?, ?, ?) AND PartnerID <> 0" & lockedCond &
                        " GROUP BY SrcDocID HAVING ABS(SUM(CASE OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 &
                        " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)) > 0.0000001) o"
                docNum = dbOperations.ExecuteScalar(query, args)

                ' Null and zero both map to -1, as in GetFirstDocumentNumber.
                If docNum Is Convert.DBNull Then
                    result = -1
                Else
                    result = CType(docNum, Integer)
                End If

                If result = 0 Then result = -1
            Case Else
                result = MyBase.GetLastDocumentNumber()
        End Select

        Return result
    End Function
#End Region


#Region "Private methods"
    ''' <summary>
    ''' Initialize operation table
    ''' </summary>
    Protected Overrides Sub InitOperationTables()
        ' The base columns must exist first, because ConsigPrice is an expression over PriceIn or
        ' PriceOut.
        MyBase.InitOperationTables()

        Dim column As DataColumn
        'Добавяне на колоната за Консигнационна цена
        column = New DataColumn("ConsigPrice", GetType(System.Double))
        ' The expression is fixed here from the supplier flag, so ConsigPrice mirrors PriceIn for
        ' supplier consignments and PriceOut otherwise. Being an expression column, it cannot be
        ' written directly.
        column.Expression = If(m_isConsignBySupplier, "PriceIn", "PriceOut")
        OperationTable.Columns.Add(column)

        'Добавяне на колоната за Консигнационно количество
        column = New DataColumn("ConsigQuantity", GetType(System.Double))
        ' Starts at 0 for rows added without a value; AddOperationRow overwrites it with the
        ' quantity carried by the consignment data.
        column.DefaultValue = 0
        OperationTable.Columns.Add(column)
    End Sub

    ''' <summary>
    ''' Create an update table of kind UpdateTable
    ''' </summary>
    Protected Overrides Sub InitUpdateTable()
        MyBase.InitUpdateTable()
        ' Extra column in the update table, defaulting to 0 when a row does not set it.
        Dim columnConsig As New DataColumn("ConsigQtty", GetType(Double))
        columnConsig.DefaultValue = 0
        UpdateTable.Columns.Add(columnConsig)
    End Sub
#End Region

#Region "methods for interface IMIOperation"

    Public Overrides Function GetReadOnlyColumns() As String()
        Dim readOnlySet As New List(Of String)

        'Set the constant read only columns
        readOnlySet.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "Name", "Currency", "StoreQuantity"})

        'Add LotName if lots are enabled and ReadOnlyLots options is true
        If IsLotsActive AndAlso operOptions.ReadOnlyLots Then
            readOnlySet.Add("LotName")
        End If

        'Add ConsigQuantity if the operation is not Saved 
        Select Case m_operState
            ' ConsigQuantity is locked only in New, Edit and View; in any other state it is left
            ' out of the read-only list.
            Case TOperationState.New, TOperationState.Edit, TOperationState.View
                readOnlySet.Add("ConsigQuantity")
        End Select

        Return readOnlySet.ToArray
    End Function

    Public Overrides Function AddOperationRow(opData As OperationData) As DataRow
        Dim row As DataRow
        ' The row takes OperationTable's schema, so it already has the ConsigQuantity and
        ' ConsigPrice columns added in InitOperationTables.
        row = OperationTable.NewRow

        Try
            ' The flag stays raised while the row and its lot row are filled, and Finally clears
            ' it even when a cast or add fails. CalculateTotal is then run once explicitly.
            skipCalculateTotal = True
            ' Throws InvalidCastException unless opData is a ConsignationOperationData, since the
            ' consigned quantity is read from that type.
            Dim consignOpData As ConsignationOperationData = CType(opData, ConsignationOperationData)
            FillBaseDataInOperationRow(row, opData, 0)
            row("ConsigQuantity") = consignOpData.ConsigQuantity
            OperationTable.Rows.Add(row)

            If IsLotsActive Then
                ' Null serial number and location are replaced with empty strings on the data
                ' object itself before being copied into the lot row.
                If (opData.SerialNo Is Nothing) Then opData.SerialNo = String.Empty
                If (opData.Location Is Nothing) Then opData.Location = String.Empty

                row("LotName") = opData.Lot
                row("LotID") = opData.LotID

                Dim lotsRow As DataRow = m_lotsTable.NewRow

                ' The lot row points back to its operation row through that row's RowNumber, read
                ' after the row has been added to the table.
                lotsRow("OperationID") = row("RowNumber")
                lotsRow("GoodID") = opData.GoodID
                lotsRow("SerialNo") = opData.SerialNo
                lotsRow("EndDate") = opData.EndDate
                lotsRow("ProductionDate") = opData.ProductionDate
                lotsRow("Location") = opData.Location

                m_lotsTable.Rows.Add(lotsRow)
            End If

            Me.CalculateTotal()

            AddOperationRow = row
        Finally
            skipCalculateTotal = False
        End Try

    End Function

#End Region

#Region "Validation methods"
    ''' <summary>
    ''' Make general validation for specific row
    ''' </summary>
    Protected Overrides Function GeneralValidation(rowIndex As Integer) As Boolean
        ' Only a negative quantity is rejected; zero passes, so rows left at zero survive
        ' validation.
        Dim operRow As DataRow = OperationTable.Rows.Item(rowIndex)
        Dim reserveQtty As Double = CType(operRow("Quantity"), Double)
        Dim result As Boolean

        If reserveQtty < 0 Then 'Check if entered quantity is negative
            m_invalidData.RowIndex = rowIndex
            m_invalidData.ColumnName = "Quantity"
            m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidNegativeQtty"), operRow("Name"))
            result = False
        Else
            ' On success the shared invalid-data record is reset to row -1 with an empty column
            ' and message, so an earlier error is not still reported.
            m_invalidData.RowIndex = -1
            m_invalidData.ColumnName = String.Empty
            m_invalidData.Message = String.Empty

            result = True
        End If

        Return result
    End Function
#End Region


#Region "Lots"

    ''' <summary>
    ''' Fill data in UpdateTable for non differentiated by price item
    ''' </summary>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        Dim gID As Integer
        Dim gName As String
        Dim ratio As Double
        Dim gType As Common.CommonModule.GoodType
        Dim reserveQtty As Double
        Dim lastReserve As Double = 0
        Dim currentReserve As Double
        Dim consigQtty As Double
        Dim storeQtty As Double
        'Added 2009.12.17 --------------
        Dim persistInfo As New operations.StoreRow 'Data For ApplyStoreInfo
        '-------------------------------
        Dim ConsInBySup As Integer

        ' Supplier consignments update the store with the opposite sign: -1 for them, 1 for the
        ' other direction.
        If Me.IsConsignBySupplier = True Then
            ConsInBySup = -1
        Else
            ConsInBySup = 1
        End If

        gID = CInt(OperationTable.Rows(rowIndex)("GoodID"))
        gName = CStr(OperationTable.Rows(rowIndex)("Name"))
        ratio = CType(OperationTable.Rows(rowIndex)("Ratio"), Double)
        gType = CType(OperationTable.Rows(rowIndex)("GoodType"), Common.CommonModule.GoodType)
        lastReserve = 0
        ' Quantity is converted to base units by multiplying by Ratio before the change is worked
        ' out.
        reserveQtty = CType(OperationTable.Rows(rowIndex)("Quantity"), Double) * ratio
        consigQtty = CType(OperationTable.Rows(rowIndex)("ConsigQuantity"), Double)
        storeQtty = CType(OperationTable.Rows(rowIndex)("StoreQuantity"), Double)

        ' Only the change since the last accepted state is sent. An added row sends its whole
        ' amount, a modified row the difference from its original Quantity×Ratio, and any other
        ' row nothing. Example: originally 5 × 2 = 10, now 8 × 2 = 16, a delta of 6, which a
        ' supplier consignment sends as −6.
        Select Case OperationTable.Rows(rowIndex).RowState
            Case DataRowState.Added
                currentReserve = reserveQtty
            Case DataRowState.Modified
                lastReserve = CType(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original), Double) * CType(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original), Double)
                currentReserve = reserveQtty - lastReserve
            Case Else
                currentReserve = 0
        End Select


        ' Without lots the record carries the good, object and quantities; the lot branch fills
        ' the same fields plus lot name, lot price and lot ID.
        If Not IsLotsActive Then
            'Has no lots
            persistInfo.rowIndex = rowIndex
            persistInfo.objectID = ObjectID
            persistInfo.goodID = gID
            persistInfo.goodName = gName
            persistInfo.qttyToUpdate = currentReserve * ConsInBySup
            persistInfo.storeQtty = storeQtty
            persistInfo.consigQtty = consigQtty
            persistInfo.GoodType = gType
            FillUpdateTable(persistInfo)
        Else
            'Has lots
            Dim lPrice As Double
            Dim lName As String
            Dim lLotID As Integer
            ' The lot price is taken from PriceIn in both directions.
            lPrice = CType(OperationTable.Rows(rowIndex)("PriceIn"), Double)
            lName = CType(OperationTable.Rows(rowIndex)("LotName"), String)
            lLotID = CType(OperationTable.Rows(rowIndex)("LotID"), Integer)
            persistInfo.rowIndex = rowIndex
            persistInfo.objectID = ObjectID
            persistInfo.goodID = gID
            persistInfo.goodName = gName
            persistInfo.qttyToUpdate = currentReserve * ConsInBySup
            persistInfo.lotName = lName
            persistInfo.lotPrice = lPrice
            persistInfo.lotID = lLotID
            persistInfo.storeQtty = storeQtty
            persistInfo.consigQtty = consigQtty
            persistInfo.GoodType = gType
            FillUpdateTable(persistInfo)
        End If

    End Sub

    Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
        ' Refreshed on every call before the base builds the data, so it follows whichever
        ' document LoadConsignation loaded last.
        DocSourceNumber(0) = m_consignDocNumber
        Return MyBase.GetOperationData(rowToGet)
    End Function

    ''' <summary>
    ''' A settlement loaded from its consignment (View) is saved as a new document, so it takes the next number of
    ''' its type; the rows left at zero quantity were let through the validation and are not written.
    ''' </summary>
    Public Overrides Function Save(Optional ByVal isCommitTransaction As Boolean = True) As Boolean
        ' The state change remains on the object after the call, whether or not the save succeeds.
        If m_operState = CommonModule.TOperationState.View Then m_operState = CommonModule.TOperationState.New
        Return MyBase.Save(isCommitTransaction)
    End Function

#End Region

#Region "Consignation methods"

    ''' <summary>
    ''' Set the quantity of each row to its consigned quantity
    ''' </summary>
    Public Overrides Sub GroupSimilarItems()

        ' Nothing is merged or removed: the row count stays the same, and each row's Quantity
        ' takes its ConsigQuantity value.
        For i As Integer = 0 To OperationTable.Rows.Count - 1
            OperationTable.Rows(i).Item("Quantity") = OperationTable.Rows(i).Item("ConsigQuantity")
        Next

    End Sub

    Public Overrides Function GetSpecificColumns() As String()
        Dim result As String()

        ' ConsigQuantity is reported only in New, Edit and View, matching GetReadOnlyColumns;
        ' ConsigPrice is reported in every state.
        Select Case OperState
            Case TOperationState.New, TOperationState.Edit, TOperationState.View
                result = {"ConsigPrice", "ConsigQuantity"}
            Case Else
                result = {"ConsigPrice"}
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Builds the SQL that lists the rows of one stored document, selected by the two bound values
    ''' OperType and Acct. Each row carries, as ConsigQtty, its source consignment's net balance for
    ''' that good, computed with the same signed CASE.
    ''' </summary>
    Protected Function GetSQLForLoadConsignation() As String
        Dim sqlQuery As String
        Dim consignBySupplierSQLCond As String

        ' Set the consignation by supplier condition
        If m_isConsignBySupplier Then
            ' The three operation types of the chosen direction restrict the correlated balance
            ' subquery.
            consignBySupplierSQLCond = "o.OperType IN (" & CInt(CommonModule.TOperType.ReceiveConsignationGiving) &
                                       "," & CInt(CommonModule.TOperType.ReceiveConsignationAccounting) &
                                       "," & CInt(CommonModule.TOperType.ReceiveConsignationReturn) & ")"
        Else
            consignBySupplierSQLCond = "o.OperType IN (" & CInt(CommonModule.TOperType.ConsignationGiving) &
                                       "," & CInt(CommonModule.TOperType.ConsignationAccounting) &
                                       "," & CInt(CommonModule.TOperType.ConsignationReturn) & ")"
        End If

        If IsLotsActive Then
            ' With lots, the balance subquery also matches PriceIn, Lot and LotID, so each row
            ' gets the balance of its own lot and price. The lots table is joined for serial
            ' number, dates and location.
            sqlQuery = " SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," +
                       " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName," +
                       " operations.Date AS [Date], operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS Barcode," +
                       " goods.Catalog1 AS [Catalog], goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.Ratio AS ItemRatio, operations.Lot AS LotName," +
                       " operations.LotID AS LotID, operations.Qtty AS Quantity, operations.SrcDocID AS ConsignDoc, operations.Note as DocNote," +
                       " operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut, operations.Discount AS [Discount], (vatgroups.VATValue / 100) AS VATVAlue," +
                       " operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.CurrencyID, currencies.Currency AS [Currency]," +
                       " lots.SerialNo AS SerialNo, lots.EndDate AS EndDate, lots.ProductionDate AS ProductionDate, lots.Location AS [Location]," +
                       " (SELECT SUM(CASE o.OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)" +
                       " FROM operations o WHERE " & consignBySupplierSQLCond &
                       " AND o.SrcDocID = operations.SrcDocID AND o.GoodID = operations.GoodID AND operations.PriceIn = o.PriceIn" +
                       " AND operations.Lot = o.Lot AND operations.LotID = o.LotID) AS ConsigQtty" +
                       " FROM operations, partners, users, goods, objects, currencies, vatgroups, lots" +
                       " WHERE OperType = ? AND Acct = ? AND" +
                       " operations.PartnerID = partners.ID AND operations.OperatorID = users.ID AND operations.ObjectID = objects.ID AND" +
                       " operations.LotID = lots.ID AND operations.GoodID = goods.ID AND operations.CurrencyID = currencies.ID AND vatgroups.ID = goods.TaxGroup" +
                       " ORDER BY operations.ID"
        Else
            ' Without lots, the balance covers every row of the same source document and good,
            ' whatever the price.
            sqlQuery = " SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," +
                       " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName," +
                       " operations.Date AS [Date], operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS Barcode," +
                       " goods.Catalog1 AS [Catalog], goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.Ratio AS ItemRatio," +
                       " operations.Qtty AS Quantity, operations.SrcDocID AS ConsignDoc, operations.Note as DocNote," +
                       " operations.PriceIn AS PriceIn, operations.PriceOut AS PriceOut, operations.Discount AS [Discount], (vatgroups.VATValue / 100) AS VATVAlue," +
                       " operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.CurrencyID, currencies.Currency AS [Currency]," +
                       " (SELECT SUM(CASE o.OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)" +
                       " FROM operations o WHERE " & consignBySupplierSQLCond &
                       " AND o.SrcDocID = operations.SrcDocID AND o.GoodID = operations.GoodID) AS ConsigQtty" +
                       " FROM operations, partners, users, goods, objects, currencies, vatgroups" +
                       " WHERE OperType = ? AND Acct = ? AND" +
                       " operations.PartnerID = partners.ID AND operations.OperatorID = users.ID AND operations.ObjectID = objects.ID AND" +
                       " operations.GoodID = goods.ID AND operations.CurrencyID = currencies.ID AND vatgroups.ID = goods.TaxGroup" +
                       " ORDER BY operations.ID"
        End If

        Return sqlQuery
    End Function

    ''' <summary>
    ''' Checks whether the net balance of one good on one source document covers the requested
    ''' quantity. The sum is rounded to 3 decimals, and both sides are compared as Decimal. A
    ''' missing sum counts as 0, so any positive request then fails. Example: a net of 4.0004 rounds
    ''' to 4.000 and allows a request of 4.
    ''' </summary>
    Protected Function ValidateConsigQttyFromOperations(ByVal consignDocNumber As Integer, ByVal goodID As Integer, ByVal qttyToValidate As Double) As Boolean
        Dim sqlQuery As String = "SELECT SUM(CASE o.OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)" +
                                 " FROM operations o WHERE o.OperType IN (?, ?, ?)" +
                                 " AND o.SrcDocID = ? AND o.GoodID = ?"
        Dim args() As Object
        Dim result As Object
        Dim qtty As Double

        If m_isConsignBySupplier = True Then
            args = {41, 42, 43, consignDocNumber, goodID}
        Else
            args = {15, 16, 17, consignDocNumber, goodID}
        End If

        result = dbOperations.ExecuteScalar(sqlQuery, args)

        If result Is Convert.DBNull Then
            qtty = 0
        Else
            qtty = CommonModule.MIRound(CDbl(CType(result, Decimal)), 3)
        End If

        Return CType(qtty, Decimal) >= CType(qttyToValidate, Decimal)
    End Function

    ''' <summary>
    ''' Lot-aware variant: the balance is limited to rows with the same price, lot name and lot ID.
    ''' Both the balance and the requested quantity are rounded to the configured quantity decimals
    ''' before comparing. A null sum counts as 0, so only a zero or negative request passes then.
    ''' </summary>
    Protected Function ValidateConsigQttyFromOperations(ByVal consignDocNumber As Integer, ByVal goodID As Integer, ByVal qttyToValidate As Double, _
                                                        ByVal lotPrice As Double, ByVal lotName As String, lotID As Integer) As Boolean
        Dim sqlQuery As String
        Dim args() As Object
        Dim result As Object
        Dim qtty As Double
        Dim consignBySupplierSQLCond As String

        If m_isConsignBySupplier Then
            consignBySupplierSQLCond = "o.OperType IN (" & CInt(CommonModule.TOperType.ReceiveConsignationGiving) &
                                       "," & CInt(CommonModule.TOperType.ReceiveConsignationAccounting) &
                                       "," & CInt(CommonModule.TOperType.ReceiveConsignationReturn) & ")"
        Else
            consignBySupplierSQLCond = "o.OperType IN (" & CInt(CommonModule.TOperType.ConsignationGiving) &
                                       "," & CInt(CommonModule.TOperType.ConsignationAccounting) &
                                       "," & CInt(CommonModule.TOperType.ConsignationReturn) & ")"
        End If

        sqlQuery = "SELECT SUM(CASE o.OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty) FROM operations o" +
                   " WHERE " & consignBySupplierSQLCond +
                   " AND o.SrcDocID = ? AND o.GoodID = ? AND o.PriceIn = ? AND o.Lot = ? AND o.LotID = ?"
        args = {consignDocNumber, goodID, lotPrice, lotName, lotID}
        result = dbOperations.ExecuteScalar(sqlQuery, args)

        If IsDBNull(result) Then
            qtty = 0
        Else
            qtty = CommonModule.MIRound(CType(result, Double), m_config.DecimalPlacesQuantity)
        End If

        qttyToValidate = CommonModule.MIRound(qttyToValidate, m_config.DecimalPlacesQuantity)

        Return qtty >= qttyToValidate
    End Function

    ''' <summary>
    ''' Функция, връщаща ключовата дума за Помощта съотвестваща на текущия документ
    ''' </summary>
    ''' <returns>Ключовата дума</returns>
    Public Overrides Function GetHelpKeyword() As String
        ' An empty keyword is returned for this document type.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Get serialization file name
    ''' </summary>
    Friend Overrides Function GetSerializationFileName() As String
        Return String.Empty
    End Function

    Public Overrides Function GetCaptionText() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Replaces the table contents with the open lines of source document consignAcct and puts the
    ''' operation in View state. The table is cleared and its auto-increment reset before the query,
    ''' so an empty result leaves an empty table.
    ''' </summary>
    Public Sub LoadConsignation(ByVal consignAcct As Integer)
        'Зарежда на документа на продажба 
        Dim args() As Object
        ' The first code of the direction's trio. It selects the rows that supply operator,
        ' operator name and date, and, minus one, it is the CASE base.
        Dim iOperType As Integer = If(m_isConsignBySupplier, 41, 15)
        Dim consignBySupplierSQLCond As String
        Dim sqlQuery As String
        Dim isDataFetched As Boolean = False
        Dim selectedData As DataSet
        Dim consigData As ConsignationOperationData

        m_operState = CommonModule.TOperationState.View

        OperationTable.Rows.Clear()     'Clear all rows
        ResetAutoIncrementColumn()

        m_consignDocNumber = consignAcct

        ' Set the consignation by supplier condition
        If m_isConsignBySupplier Then
            consignBySupplierSQLCond = "o.OperType IN (" & CInt(CommonModule.TOperType.ReceiveConsignationGiving) &
                                       "," & CInt(CommonModule.TOperType.ReceiveConsignationAccounting) &
                                       "," & CInt(CommonModule.TOperType.ReceiveConsignationReturn) & ")"
        Else
            consignBySupplierSQLCond = "o.OperType IN (" & CInt(CommonModule.TOperType.ConsignationGiving) &
                                       "," & CInt(CommonModule.TOperType.ConsignationAccounting) &
                                       "," & CInt(CommonModule.TOperType.ConsignationReturn) & ")"
        End If

        ' Set the common SQL string according to activity of lots
        If IsLotsActive = True Then
            ' Lines are grouped per good, price, discount and lot, with ConsigQtty as their net
            ' balance. HAVING drops lines that net to zero. ORDER BY 29 sorts by OrderID, the 29th
            ' column, so lines appear in the order of their first operation. Currency is taken
            ' from the currencies row with ID 1, and operator, name and date come from subqueries
            ' built into the text with consignAcct.
            sqlQuery = " SELECT o.GoodID AS GoodID, g.Name AS GoodName, g.Measure1 AS GoodMeasure, g.Ratio AS ItemRatio," +
                       " g.Code AS GoodCode, g.Barcode1 AS Barcode, g.Catalog1 AS [Catalog], g.Type AS GoodType," +
                       " p.ID AS PartnerID, p.Company AS PartnerCompany, obj.ID AS ObjectID, obj.Name AS ObjectName," +
                       " (SELECT operatorID FROM operations WHERE SrcDocID = " & consignAcct & " AND OperType = " & iOperType & " GROUP BY operatorID) AS OperatorID," +
                       " (SELECT users.Name FROM users, operations WHERE operations.OperatorID = users.ID AND operations.OperType = " & iOperType &
                       " AND SrcDocID = " & consignAcct & " GROUP BY users.Name) AS OperatorName," +
                       " (SELECT Date FROM operations WHERE SrcDocID = " & consignAcct & " AND OperType = " & iOperType & " GROUP BY Date) AS [Date]," +
                       " o.PriceIn AS PriceIn, o.PriceOut AS PriceOut, o.Discount AS [Discount], (v.VATValue / 100) AS VATVAlue," +
                       " o.Lot AS LotName, o.LotID AS LotID, lots.SerialNo AS SerialNo, lots.EndDate AS EndDate, lots.ProductionDate AS ProductionDate, lots.Location AS Location," +
                       " cur.ID AS CurrencyID, cur.Currency AS [Currency]," +
                       " SUM(CASE o.OperType - " & CInt(iOperType - 1) & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty) AS ConsigQtty," +
                       " MIN(o.ID) AS OrderID" +
                       " FROM operations o, lots, partners p, goods g, objects obj, currencies cur, vatgroups v" +
                       " WHERE " & consignBySupplierSQLCond & " AND o.SrcDocID = ? AND" +
                       " o.PartnerID = p.ID AND o.GoodID = g.ID AND o.ObjectID = obj.ID AND o.LotID = lots.ID" +
                       " AND cur.ID = 1 AND v.ID = g.TaxGroup" +
                       " GROUP BY o.GoodID, g.Name, g.Measure1, g.Ratio, g.Code, g.Barcode1, g.Catalog1, g.Type, p.ID, p.Company, obj.ID, obj.Name, o.PriceIn, o.PriceOut, o.Discount, (v.VATValue / 100), o.Lot, o.LotID, lots.SerialNo, lots.EndDate, lots.ProductionDate, lots.Location," +
                       " cur.ID, cur.Currency, o.SrcDocID" +
                       " HAVING ABS(SUM(CASE o.OperType - " & CInt(iOperType - 1) & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)) > 0.0000001" +
                       " ORDER BY 29"
        Else
            ' Without lots, PriceIn is not grouped: lines of the same good and sale price merge
            ' and take the highest PriceIn. ORDER BY 23 is again OrderID, the 23rd column in this
            ' list.
            sqlQuery = " SELECT o.GoodID AS GoodID, g.Name AS GoodName, g.Measure1 AS GoodMeasure, g.Ratio AS ItemRatio," +
                       " g.Code AS GoodCode, g.Barcode1 AS Barcode, g.Catalog1 AS [Catalog], g.Type AS GoodType," +
                       " p.ID AS PartnerID, p.Company AS PartnerCompany, obj.ID AS ObjectID, obj.Name AS ObjectName," +
                       " (SELECT operatorID FROM operations WHERE SrcDocID = " & consignAcct & " AND OperType = " & iOperType & " GROUP BY operatorID) AS OperatorID," +
                       " (SELECT users.Name FROM users, operations WHERE operations.OperatorID = users.ID AND operations.OperType = " & iOperType &
                       " AND SrcDocID = " & consignAcct & " GROUP BY users.Name) AS OperatorName," +
                       " (SELECT Date FROM operations WHERE SrcDocID = " & consignAcct & " AND OperType = " & iOperType & " GROUP BY Date) AS [Date]," +
                       " MAX(o.PriceIn) AS PriceIn, o.PriceOut AS PriceOut, o.Discount AS [Discount], (v.VATValue / 100) AS VATVAlue," +
                       " cur.ID AS CurrencyID, cur.Currency AS [Currency]," +
                       " SUM(CASE o.OperType - " & CInt(iOperType - 1) & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty) AS ConsigQtty," +
                       " MIN(o.ID) AS OrderID" +
                       " FROM operations o, partners p, goods g, objects obj, currencies cur, vatgroups v" +
                       " WHERE " & consignBySupplierSQLCond & " AND o.SrcDocID = ? AND" +
                       " o.PartnerID = p.ID AND o.GoodID = g.ID AND o.ObjectID = obj.ID" +
                       " AND cur.ID = 1 AND v.ID = g.TaxGroup" +
                       " GROUP BY o.GoodID, g.Name, g.Measure1, g.Ratio, g.Code, g.Barcode1, g.Catalog1, g.Type, p.ID, p.Company, obj.ID, obj.Name, o.PriceOut, o.Discount, (v.VATValue / 100), cur.ID, cur.Currency, o.SrcDocID" +
                       " HAVING ABS(SUM(CASE o.OperType - " & CInt(iOperType - 1) & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty)) > 0.0000001" & ' e много малко
                       " ORDER BY 23"
        End If

        args = {consignAcct}

        ' Only consignAcct is bound; the operation type codes are part of the SQL text.
        selectedData = dbOperations.ExecuteDataset(sqlQuery, args)

        For Each row As DataRow In selectedData.Tables(0).Rows
            ' Partner, object, operator, their names and the date are taken from the first
            ' returned row only. Null IDs become 1, null names become empty strings cut to 255
            ' characters, and a null date becomes today.
            If Not isDataFetched Then 'Copy only once the common data
                PartnerID = CType(IIf(IsDBNull(row("PartnerID")), 1, row("PartnerID")), Integer)
                ObjectID = CType(IIf(IsDBNull(row("ObjectID")), 1, row("ObjectID")), Integer)
                OperatorID = CType(IIf(IsDBNull(row("OperatorID")), 1, row("OperatorID")), Integer)
                originalObjectID = ObjectID
                m_partnerName = CommonModule.Truncate(CStr(IIf(IsDBNull(row("PartnerCompany")), String.Empty, row("PartnerCompany"))), 255)
                m_objectName = CommonModule.Truncate(CStr(IIf(IsDBNull(row("ObjectName")), String.Empty, row("ObjectName"))), 255)
                m_operatorName = CommonModule.Truncate(CStr(IIf(IsDBNull(row("OperatorName")), String.Empty, row("OperatorName"))), 255)
                ConsignDocDate = CType(IIf(IsDBNull(row("Date")), Date.Now.Date, row("Date")), DateTime)

                isDataFetched = True
            End If

            ' Load common data
            consigData = New ConsignationOperationData
            ' Null IDs and ratio default to 1; prices, discount, VAT, currency and type default to
            ' 0; texts default to empty strings cut to 255 characters.
            consigData.GoodID = CType(IIf(IsDBNull(row("GoodID")), 1, row("GoodID")), Integer)
            consigData.Code = CommonModule.Truncate(CStr(IIf(IsDBNull(row("GoodCode")), String.Empty, row("GoodCode"))), 255)
            consigData.Barcode1 = CommonModule.Truncate(CStr(IIf(IsDBNull(row("Barcode")), String.Empty, row("Barcode"))), 255)
            consigData.Catalog1 = CommonModule.Truncate(CStr(IIf(IsDBNull(row("Catalog")), String.Empty, row("Catalog"))), 255)
            consigData.Name = CommonModule.Truncate(CStr(IIf(IsDBNull(row("GoodName")), String.Empty, row("GoodName"))), 255)
            consigData.Measure = CommonModule.Truncate(CStr(IIf(IsDBNull(row("GoodMeasure")), String.Empty, row("GoodMeasure"))), 255)
            consigData.ItemRatio = CType(IIf(IsDBNull(row("ItemRatio")), 1, row("ItemRatio")), Double)
            ' ConsigQuantity holds the net balance from the query, while Quantity starts at the
            ' configured default quantity rather than at the balance.
            consigData.ConsigQuantity = CType(IIf(IsDBNull(row("ConsigQtty")), 0, row("ConsigQtty")), Double)
            consigData.Quantity = m_config.DefaultQtty
            consigData.PriceIn = CType(IIf(IsDBNull(row("PriceIn")), 0, row("PriceIn")), Double)
            consigData.PriceOut = CType(IIf(IsDBNull(row("PriceOut")), 0, row("PriceOut")), Double)
            consigData.Discount = CType(IIf(IsDBNull(row("Discount")), 0, row("Discount")), Double)
            consigData.VATValue = CType(IIf(IsDBNull(row("VATValue")), 0, row("VATValue")), Double)
            consigData.CurrencyID = CType(IIf(IsDBNull(row("CurrencyID")), 0, row("CurrencyID")), Integer)
            consigData.Currency = CommonModule.Truncate(CStr(IIf(IsDBNull(row("Currency")), String.Empty, row("Currency"))), 255)
            consigData.GoodType = CType(IIf(IsDBNull(row("GoodType")), 0, row("GoodType")), Integer)
            consigData.Note = GetPermanentNote()

            If IsLotsActive Then
                consigData.LotID = CType(IIf(IsDBNull(row("LotID")), 1, row("LotID")), Integer)
                consigData.Lot = CommonModule.Truncate(CStr(IIf(IsDBNull(row("LotName")), String.Empty, row("LotName"))), 255)
                consigData.SerialNo = CommonModule.Truncate(CStr(IIf(IsDBNull(row("SerialNo")), String.Empty, row("SerialNo"))), 255)
                consigData.Location = CStr(IIf(IsDBNull(row("Location")), String.Empty, row("Location")))

                ' Missing lot dates are stored as Date.MinValue rather than left null.
                If row("EndDate") Is System.DBNull.Value Then
                    consigData.EndDate = Date.MinValue
                Else
                    consigData.EndDate = CType(row("EndDate"), DateTime)
                End If

                If row("ProductionDate") Is System.DBNull.Value Then
                    consigData.ProductionDate = Date.MinValue
                Else
                    consigData.ProductionDate = CType(row("ProductionDate"), DateTime)
                End If
            End If

            'Renew price config to accommodate to entered margin options
            Select Case priceToDiscount
                ' Only the price named by priceToDiscount is passed through GetOriginalPrice
                ' together with the row's discount; the other price is kept as loaded.
                Case CommonModule.DiscountedPrice.PriceIn
                    consigData.PriceIn = GetOriginalPrice(consigData.PriceIn, consigData.Discount)
                Case CommonModule.DiscountedPrice.PriceOut
                    consigData.PriceOut = GetOriginalPrice(consigData.PriceOut, consigData.Discount)
            End Select

            'Load store info for Repak and Repak consigment
            If m_operType = CommonModule.TOperType.otRepackConsignation Then
                ' For the repack consignment type, the store quantity of the good in the loaded
                ' object is summed, per lot when lots are active; no store rows give 0.
                sqlQuery = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID = ? AND ObjectID = ?"
                If IsLotsActive Then
                    sqlQuery &= " AND Lot = ? AND LotID = ?"
                    args = {consigData.GoodID, ObjectID, consigData.Lot, consigData.LotID}
                Else
                    args = {consigData.GoodID, ObjectID}
                End If

                Dim oQtty As Object = dbOperations.ExecuteScalar(sqlQuery, args)

                If IsDBNull(oQtty) = True Then oQtty = 0
                consigData.StoreQuantity = Val(oQtty)
            End If

            ' Each line goes through AddOperationRow, which also creates its lot row and
            ' recalculates the totals once per line.
            AddOperationRow(consigData)

        Next
    End Sub


    ''' <summary>
    ''' A consignment counts as closed when the absolute net of its three operation types is at most
    ''' 0.0000001.
    ''' </summary>
    Public Function IsConsignationClosed(ByVal consignNumber As Integer) As Boolean
        Dim args() As Object
        Dim sqlQuery As String

        If m_isConsignBySupplier Then
            args = {CInt(CommonModule.TOperType.ReceiveConsignationGiving),
                    CInt(CommonModule.TOperType.ReceiveConsignationAccounting),
                    CInt(CommonModule.TOperType.ReceiveConsignationReturn)}
        Else
            args = {CInt(CommonModule.TOperType.ConsignationGiving),
                    CInt(CommonModule.TOperType.ConsignationAccounting),
                    CInt(CommonModule.TOperType.ConsignationReturn)}
        End If

        ' String.Format writes the type codes into the SQL text, while the document number is
        ' bound to the ? placeholder.
        sqlQuery = String.Format("SELECT ABS(SUM(CASE OperType - " & If(m_isConsignBySupplier, 41, 15) - 1 & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty))" +
                                " FROM operations WHERE OperType IN ({0}, {1}, {2}) AND SrcDocID = ?", args)

        ' Runs on the replication database. Example: 10 on the first type against 6 and 4 on the
        ' other two nets 0 and gives True; 10 against 7 leaves 3 and gives False.
        Return CType(dbReplication.ExecuteScalar(sqlQuery, New Object() {consignNumber}), Double) <= CDbl(0.0000001)
    End Function
#End Region

End Class
End Namespace
