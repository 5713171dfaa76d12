' Writes a document's rows to the operations table and keeps the store table's stock in step with
' them. InsertOperationData stores each row, and ValidateAndInsertData filters which rows reach
' it. UpdateStore walks UpdateTable and changes stock, either as one running quantity per object
' and good or as one consolidated row per lot. Both store paths record the failing row in
' m_invalidData before throwing ConcurrencyException, so callers can point the user at it.
' TrackSourceDocumentChanges and LogTransformationInfo link a transformed document back to the
' documents it came from, by rewriting their quantities and by recording a chain in the
' transformations table.
Imports System.ComponentModel
Imports System.Data.DataTable
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Common.Engine
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Operations.TRUE_API
Imports Telbebex.Operations.HONESTSIGN_API
Imports Telbebex.Operations.CheckingMark

Namespace Operations

Partial Public MustInherit Class operations : Implements IDisposable

#Region "private members"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Inserts one operations row that combines the document-level fields (type, number, partner,
    ''' object, operator, date, sign) with the per-row data in rowData, then stores any scanned
    ''' label for it.
    ''' </summary>
    Protected Overridable Sub InsertOperationData(rowData As OperationData)
        ' After an automatic production run that follows a sale, every row takes the document note
        ' and its own note is ignored.
        If m_isAutoProductionAfterSale Then
            rowData.Note = m_docNote
        Else
            rowData.Note = rowData.Note.Trim()
        End If
        ' The stored note is never empty: a blank or whitespace-only note is saved as a single
        ' space.
        If rowData.Note = String.Empty Then
            rowData.Note = " "
        End If
        ' A zero partner, operator or object ID becomes 1. These are instance fields, so the
        ' substitution also holds for every later row and call.
        If m_partnerID = 0 Then m_partnerID = 1
        If m_operatorID = 0 Then m_operatorID = 1
        If m_objectID = 0 Then m_objectID = 1

        Dim query As String
        Dim values() As Object

        Dim dateNow As String
        'using real update time if calling from OpenInvoiceForm() or automatic transformation
        If rowData.UserRealTime <> Nothing Then
            ' The timestamp is written into the SQL text itself, not passed as a parameter. So
            ' VALUES has 21 placeholders for the first 21 columns and matches the 21 entries of
            ' values positionally.
            dateNow = "'" & rowData.UserRealTime.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        Else
            dateNow = "GETDATE()"
        End If

        query = "INSERT INTO operations (OperType, Acct, PartnerID, ObjectID, OperatorID, " &
            "GoodID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, " &
            "CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], " &
            "SrcDocID, UserID, UserRealTime) " & _
            " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & dateNow & ")"

        ' Order must follow the column list. Only the first source document number is stored as
        ' SrcDocID, even when several sources exist.
        values = New Object() {CInt(m_operType), m_docNumber, m_partnerID, m_objectID,
                               m_operatorID, rowData.GoodID, rowData.Quantity,
                               m_operSign, rowData.PriceIn, rowData.PriceOut,
                               rowData.VATIn, rowData.VATOut, rowData.Discount, rowData.CurrencyID, rowData.CurrencyRate,
                               m_docDate, rowData.Lot, rowData.LotID, rowData.Note, m_docSourceNumber(0), loggedUserID}

        dbOperations.ExecuteNonQuery(query, values)

        ' LabelType Nothing is 0 for a numeric type, so labels are saved only when the type is
        ' neither 0 nor -1.
        If Not (rowData.LabeledItemData.LabelType = Nothing Or rowData.LabeledItemData.LabelType = -1) Then
            Call SaveScannedDatamatrix(rowData, m_operType, m_objectID)
        End If

    End Sub

    ''' <summary>
    ''' Only rows with a positive quantity are inserted. Zero or negative quantities skip the insert
    ''' and return False, so callers can count or reject them.
    ''' </summary>
    Protected Overridable Function ValidateAndInsertData(rowData As OperationData) As Boolean
        If rowData.Quantity > 0 Then
            InsertOperationData(rowData)
            Return True
        Else
            'no data to insert
            'invalid data
            Return False
        End If
    End Function

    ''' <summary>
    ''' Empty hook. Derived operation types override it to recalculate prices for a row.
    ''' </summary>
    Protected Overridable Sub UpdatePrices(rowIndex As Integer)
    End Sub

    ''' <summary>
    ''' Empty hook, meant to be overridden where an operation opens its own inbound control.
    ''' </summary>
    Public Overridable Sub OpenInboundControl()
    End Sub

    ''' <summary>
    ''' Change prices dataset for priceHistory
    ''' </summary>
    Protected Overridable Sub FillChangePricesDataSet(rowIndex As Integer)

    End Sub

    ''' <summary>
    ''' Removes the rows of document acct of the given type. In regulation-18 mode the rows are kept
    ''' but moved out of the type, and their Sign is set to 0 so they no longer count.
    ''' </summary>
    Protected Overridable Sub DeleteRowsFromOperations(operType As TOperType, acct As Integer)
        Dim query As String
        Dim values() As Object
        If Config.isRegulation18 Then
            Dim acct_code As String
            If (m_isDeleteOperation) Then
                ' Example: OperType 3 becomes 2003 when the whole operation is deleted, or 1003
                ' otherwise, such as when rows are replaced on re-save. The WHERE still filters on
                ' the original type, so rows already shifted are not matched again.
                acct_code = "(Opertype + 2000)"
            Else
                acct_code = "(Opertype + 1000)"
            End If
            query = "UPDATE operations SET Opertype = " & acct_code & ", Sign = 0 WHERE Acct = ? AND OperType = ?"
        Else
            query = "DELETE FROM operations WHERE Acct = ? AND OperType = ?"
        End If
        values = New Object() {acct, CInt(operType)}
        dbOperations.ExecuteNonQuery(query, values)
    End Sub

    ''' <summary>
    ''' Treats the document as deleted when its quantities sum to zero. An empty table makes Compute
    ''' return DBNull, the cast fails and the Catch returns False.
    ''' </summary>
    Public Overridable Function IsOperationDeleted() As Boolean
        Try
            Return CType(OperationTable.Compute("SUM(Quantity)", ""), Double) = 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs only when a modification mode is set, a source operation type is known and at least one
    ''' source number exists. It loads the source documents, reduces or zeroes their quantities
    ''' against this document, and saves them again.
    ''' </summary>
    Public Sub TrackSourceDocumentChanges()
        If m_ModifySourceDoc <> TModifySourceDoc.NoChange AndAlso CInt(docSourceOperType) <> 0 AndAlso TransformationSourceNumber.GetLength(0) <> 0 Then
            Dim oldOperations As operations
            ' Works on a copy so that consuming quantities below never changes this document's own
            ' rows.
            Dim changedOperations = OperationTable.Copy
            Dim OriginalOperations As DataTable = Nothing
            ' First pass: all source documents are merged into one table. Each row's Acct is
            ' overwritten with its source number so the rows can be split back apart later.
            For Each source In TransformationSourceNumber
                Select Case docSourceOperType
                    Case TOperType.Request
                        oldOperations = New Request(dbOperations, dbReplication, Config)
                    Case TOperType.Offer
                        oldOperations = New Offer(dbOperations, dbReplication, Config)
                    Case TOperType.ProformaInvoice
                        oldOperations = New ProformInvoice(dbOperations, dbReplication, Config)
                    Case TOperType.Order
                        oldOperations = New Order(dbOperations, dbReplication, Config)
                    Case TOperType.WriteOut
                        oldOperations = New WriteOff(dbOperations, dbReplication, Config)
                    ' A source type without a matching document class ends the method before
                    ' anything is saved.
                    Case Else
                        oldOperations = Nothing
                        Exit Sub
                End Select
                oldOperations.LoadOperationFromDatabase(source)
                If OriginalOperations Is Nothing Then
                    ' The merged table takes its schema from the first loaded source.
                    OriginalOperations = oldOperations.OperationTable.Clone
                End If
                For Each rowData As DataRow In oldOperations.OperationTable.Rows
                    rowData("Acct") = source
                    OriginalOperations.ImportRow(rowData)
                Next
            Next
            Select Case m_ModifySourceDoc
                Case TModifySourceDoc.DeleteChangeSourceDoc
                    ' Sorting by Acct, then RowNumber, makes quantities come off the earliest
                    ' source document first, and within it the earliest row first.
                    Dim changedOperationsView = New DataView(OriginalOperations) With {
                        .Sort = "Acct ASC, RowNumber ASC"
                    }
                    ' For each good in this document, its quantity is consumed from source rows
                    ' with the same GoodID and a positive quantity. Example: sources hold good 7
                    ' as 5 in Acct 10 and 4 in Acct 11, and this document has 7. Acct 10 drops to
                    ' 0 with 2 left over, then Acct 11 drops to 2 and the loop exits.
                    For Each changedRow As DataRow In changedOperations.Rows
                        For Each originalRow As DataRowView In changedOperationsView
                            If CLng(originalRow("GoodID")) = CLng(changedRow("GoodID")) And CDbl(originalRow("Quantity")) > 0 Then
                                Dim originalQuantity As Double = CDbl(originalRow("Quantity"))
                                Dim changedQuantity As Double = CDbl(changedRow("Quantity"))
                                If changedQuantity > 0 Then
                                    If originalQuantity > changedQuantity Then
                                        originalRow("Quantity") = originalQuantity - changedQuantity
                                        changedQuantity = 0
                                        changedRow("Quantity") = 0
                                    Else
                                        originalRow("Quantity") = 0
                                        changedQuantity -= originalQuantity
                                        changedRow("Quantity") = changedQuantity
                                    End If
                                    If changedQuantity = 0 Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Next
                    ' The view only sorts; this takes back its underlying merged table for the
                    ' save pass.
                    OriginalOperations = changedOperationsView.Table
                ' Deleting the source, or deleting the transformed result, zeroes every source
                ' row.
                Case TModifySourceDoc.DeleteSourceDoc
                    For Each row As DataRow In OriginalOperations.Rows
                        row("Quantity") = 0
                    Next
                Case TModifySourceDoc.DeleteChangeTransformed
                    For Each row As DataRow In OriginalOperations.Rows
                        row("Quantity") = 0
                    Next
            End Select
            ' Second pass: each source is reloaded to get that document's own state, its rows are
            ' replaced with the adjusted rows bearing its number, and it is saved only if it
            ' validates.
            For Each sourceNumber As Integer In TransformationSourceNumber
                Select Case docSourceOperType
                    Case TOperType.Request
                        oldOperations = New Request(dbOperations, dbReplication, Config)
                    Case TOperType.Offer
                        oldOperations = New Offer(dbOperations, dbReplication, Config)
                    Case TOperType.ProformaInvoice
                        oldOperations = New ProformInvoice(dbOperations, dbReplication, Config)
                    Case TOperType.Order
                        oldOperations = New Order(dbOperations, dbReplication, Config)
                    Case TOperType.WriteOut
                        oldOperations = New WriteOff(dbOperations, dbReplication, Config)
                    Case Else
                        Exit Sub
                End Select
                oldOperations.LoadOperationFromDatabase(sourceNumber)
                oldOperations.OperationTable.Clear()

                For Each row As DataRow In OriginalOperations.Select(String.Format("Acct = {0}", sourceNumber))
                    oldOperations.OperationTable.ImportRow(row)
                Next
                'SaveSourceDocument
                If oldOperations.Validate Then oldOperations.Save(False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes a readable log line for the transformation and adds a row to the transformations
    ''' table linking source, target and the root of the chain.
    ''' </summary>
    Private Sub LogTransformationInfo()
        ' Picks the operation-type name column that matches the current culture.
        Dim query As String = "SELECT " & Config.CultureAbbreviation(False) & " FROM operationtype WHERE ID = ?"
        Dim docSourceType As String = CStr(dbReplication.ExecuteScalar(query, New Object() {CInt(docSourceOperType)}))
        Dim docType As String = CStr(dbReplication.ExecuteScalar(query, New Object() {CInt(m_operType)}))

        Dim sourceNumbers() As String = Array.ConvertAll(TransformationSourceNumber, AddressOf ConvertIntToString)
        Dim sourceNumbersString As String = String.Join(", ", sourceNumbers)
        ' Example: sources 12 and 13 turned into document 45 log as "<source type> No.(12, 13) ->
        ' <type> No.0000000045".
        Dim transfMessage As String = docSourceType & " No.(" & sourceNumbersString & ") -> " & docType & " No." & Format(m_docNumber, "0000000000")
        dbOperations.ApplicationLog(transfMessage, Config.ActiveUserID)

        ' By default the first source document is the root. It is replaced below if that source
        ' already belongs to a recorded chain.
        Dim RootOperType As TOperType = docSourceOperType
        Dim RootAcct As Integer = TransformationSourceNumber(0)
        query = "SELECT RootOperType, RootAcct FROM transformations " +
                "WHERE (FromOperType = ? AND FromAcct = ?) OR " +
                      "(ToOperType = ? AND ToAcct = ?)"

        ' The first source is matched both as the from side and the to side of earlier
        ' transformations, so a chain keeps one root across several steps.
        Dim reader As IDataReader = dbOperations.ExecuteReader(query, New Object() {CInt(docSourceOperType), TransformationSourceNumber(0),
                                                                                      CInt(docSourceOperType), TransformationSourceNumber(0)})
        Dim rootTypeInt As Integer
        ' Only the first returned row is used. A root type that is not a defined TOperType value
        ' leaves the defaults in place.
        If reader.Read AndAlso Integer.TryParse(reader("RootOperType").ToString, rootTypeInt) AndAlso System.Enum.IsDefined(GetType(TOperType), rootTypeInt) Then
            RootOperType = CType(rootTypeInt, TOperType)
            RootAcct = CInt(reader("RootAcct"))
        End If
        reader.Close()

        query = "INSERT INTO transformations " & _
                "(RootOperType, RootAcct, FromOperType, FromAcct, ToOperType, ToAcct, UserID, UserRealTime) " & _
                "VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
        ' Only the first source number is linked, even when several were merged.
        Dim val As Object() = New Object() {CInt(RootOperType), RootAcct, CInt(docSourceOperType), TransformationSourceNumber(0), CInt(m_operType), m_docNumber, Config.ActiveUserID}
        dbOperations.ExecuteNonQuery(query, val)
    End Sub

    ''' <summary>
    ''' Writes one advanced log entry for each price rule applied to this document.
    ''' </summary>
    Private Sub LogPriceRulesInfo()
        For Each data As String In appliedPriceRules
            Config.LogAdvancedData(dbOperations, (Resources.Dictionary.GetResource("strAppliedPriceRule", data, GetCaptionText(), m_docNumber)))
        Next
    End Sub

    ''' <summary>
    ''' Saves the scanned label of one operation row through ExciseLabeling. The default object is
    ''' 1.
    ''' </summary>
    Private Sub SaveScannedDatamatrix(opData As OperationData, operType As Common.CommonModule.TOperType, Optional ObjectID As Integer = 1)
        Try
            Dim excise As New ExciseLabeling(dbOperations, m_config.Country)
            Dim data As OperationData = opData
            ' Requires a real good and a label type other than 0 or -1.
            If data.GoodID > 0 And Not (IsDBNull(data.LabeledItemData)) AndAlso
                        (Not (data.LabeledItemData.LabelType = -1) And data.LabeledItemData.LabelType <> 0) Then
                Dim datamatrix As New ExciseLabeling.ExciseStructure
                With datamatrix
                    .Excise = data.LabeledItemData.Excise
                    .GTIN = data.LabeledItemData.GTIN
                    .ItemType = data.LabeledItemData.LabelType
                    .Serial = data.LabeledItemData.Serial
                    ' The stored code depends on the item kind. Example with GTIN "G" and serial
                    ' "S": an item gives "GS", a set gives "01G21S", and any other kind keeps the
                    ' scanned excise string.
                    Select Case .ItemType
                        Case Common.CommonModule.eLabeledItemsType.IsItem
                            .Excise = .GTIN + .Serial
                        Case Common.CommonModule.eLabeledItemsType.IsSet
                            .Excise = "01" + .GTIN + "21" + .Serial
                        Case Else
                            .Excise = .Excise
                    End Select
                End With
                excise.SaveDatamatrixIntoEgaisExcisesTable(data.GoodID, ObjectID, datamatrix, operType)
            End If
            data = Nothing
        Catch ex As Exception
            WriteError(ex, "ExciseLabeling.SaveScannedDatamatrix")
        End Try
    End Sub

    ''' <summary>
    ''' Applies each UpdateTable row to the store. Non-inventoriable goods are skipped, and the
    ''' lot-aware overload is used when lots are active.
    ''' </summary>
    Protected Overridable Sub UpdateStore()
        Dim rowIndex As Integer
        Dim objectID As Integer
        Dim goodID As Integer
        Dim storeQtty As Double
        Dim qtty As Double
        Dim i As Integer = 0
        Dim args As New ProgressChangedEventArgs
        Dim itemGoodType As GoodType
        For Each row As DataRow In UpdateTable.Rows
            rowIndex = CInt(row("RowIndex"))
            qtty = CDbl(row("Quantity"))
            objectID = CInt(row("ObjectID"))
            goodID = CInt(row("GoodID"))
            storeQtty = CDbl(row("StoreQtty"))
            itemGoodType = CType(CInt(row("GoodType")), GoodType)

            If Not IsLotsActive Then
                If Not IsNonInventoriableItem(itemGoodType) Then
                    UpdateQttyInStore(rowIndex, objectID, goodID, qtty, storeQtty)
                End If
            Else
                Dim lotName As String = CStr(row("LotName"))
                Dim lotPrice As Double = CDbl(row("LotPrice"))
                Dim lotID As Integer = CInt(row("LotID"))
                If Not IsNonInventoriableItem(itemGoodType) Then
                    UpdateQttyInStore(rowIndex, objectID, goodID, qtty, lotName, lotPrice, lotID, storeQtty)
                End If
            End If
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Changes one good's stock at one object by qttyToUpdate. A zero change does nothing.
    ''' </summary>
    Private Sub UpdateQttyInStore(rowIndex As Integer, objectID As Integer, goodID As Integer, qttyToUpdate As Double, qttyFromStore As Double)
        Dim query As String
        Dim val() As Object

        If Not qttyToUpdate = 0 Then
            Dim rowData As DataRow = OperationTable.Rows(rowIndex)
            ' Increases, or any change when negative stock is allowed, are added with no check.
            ' They still need an existing store row, and zero affected rows is reported as a
            ' concurrency error.
            If IsNegativeQtty Or qttyToUpdate > 0 Then
                query = "UPDATE store SET Qtty = Qtty + (?)" & vbCrLf &
                        " WHERE ObjectID = ? AND GoodID = ?"

                val = New Object() {qttyToUpdate, objectID, goodID}
                If dbOperations.ExecuteNonQuery(query, val) = 0 Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Quantity"
                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidConcurrencyException"), rowData("Name"))
                    Throw New ConcurrencyException("There is no data to update!")
                End If
            Else
                ' A decrease applies only if the stock still equals qttyFromStore, the value read
                ' earlier. This keeps a concurrent change from being overwritten unnoticed.
                query = "UPDATE store SET Qtty = Qtty + (?)" & vbCrLf &
                        " WHERE ObjectID = ? AND GoodID = ? AND" & vbCrLf &
                        " Qtty = ?"

                val = New Object() {qttyToUpdate, objectID, goodID, qttyFromStore}
                If dbOperations.ExecuteNonQuery(query, val) = 0 Then
                    Dim actualQtty As Double
                    Dim keyValues() As Object = New Object() {objectID, goodID}
                    ' A missing store row gives Nothing, which CDbl turns into 0, so any decrease
                    ' then fails as not enough quantity.
                    actualQtty = CDbl(dbOperations.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = ? AND GoodID= ?", keyValues))
                    ' Example: 10 was read and 3 is taken off, but another user left 8. The first
                    ' update matches nothing, 8 - 3 = 5 is not negative, and the update is retried
                    ' once against 8. Had 2 remained, 2 - 3 < 0 raises not enough quantity.
                    If actualQtty + qttyToUpdate < 0 Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidQuantityException"), rowData("Name"))
                        Throw New ConcurrencyException("Not enough quantity!")
                    End If
                    val(3) = actualQtty
                    If dbOperations.ExecuteNonQuery(query, val) = 0 Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidConcurrencyException"), rowData("Name"))
                        Throw New ConcurrencyException("There is no data to update!")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lot-aware stock change. All store rows of one lot, matched by object, good, price, lot name
    ''' and lot ID, are summed, deleted and replaced by a single row holding the new total.
    ''' </summary>
    Private Sub UpdateQttyInStore(rowIndex As Integer, objectID As Integer, goodID As Integer,
                                  qttyToUpdate As Double, lotName As String, lotPrice As Double,
                                  lotID As Integer, qttyFromStore As Double)
        Dim query As String
        Dim values() As Object
        Dim result As Object
        Dim lotOrderResult As Object
        Dim lotResult As DataSet
        Dim lotOrder As Integer
        Dim oldStoreQtty As Double
        Dim newStoreQtty As Double
        Dim rowData As DataRow
        Dim hasRowData As Boolean

        query = "SELECT ID, Qtty FROM store WHERE ObjectID = ? AND GoodID = ? AND " &
            " Price = ? AND Lot = ? AND LotID = ?"
        values = New Object() {objectID, goodID, lotPrice, lotName, lotID}
        lotResult = dbOperations.ExecuteDataset(query, values)
        hasRowData = lotResult.Tables(0).Rows.Count > 0

        rowData = OperationTable.Rows(rowIndex)

        If hasRowData Then
            ' Several rows can exist for the same lot, so their quantities are summed.
            result = lotResult.Tables(0).Compute("SUM(Qtty)", "")

            If IsDBNull(result) Then
                result = 0
            End If

            oldStoreQtty = MIRound(Val(result), qttyDecimalPlaces)

            query = "SELECT MAX(LotOrder) FROM store WHERE ObjectID = ? AND GoodID = ? AND" &
                " Price = ? AND Lot = ? AND LotID = ?"
            values = New Object() {objectID, goodID, lotPrice, lotName, lotID}
            lotOrderResult = dbOperations.ExecuteScalar(query, values)
            ' An existing lot keeps its highest LotOrder, or 1 if none is set.
            If IsDBNull(lotOrderResult) Then
                lotOrder = 1
            Else
                lotOrder = CInt(lotOrderResult)
            End If

        Else
            oldStoreQtty = 0
            ' A new lot is placed after every existing lot of the good at that object: maximum
            ' LotOrder + 1, or 1 if the good has no stock rows.
            query = "SELECT MAX(LotOrder) FROM store WHERE ObjectID = ? AND GoodID = ?"
            values = New Object() {objectID, goodID}
            lotOrderResult = dbOperations.ExecuteScalar(query, values)
            If IsDBNull(lotOrderResult) Then
                lotOrder = 1
            Else
                lotOrder = CInt(lotOrderResult) + 1
            End If
        End If

        ' Example: lot rows 4 and 6 with a change of -3 give 10 - 3 = 7. A negative total,
        ' including any decrease on a lot with no rows, throws with the details attached.
        newStoreQtty = MIRound(oldStoreQtty + qttyToUpdate, qttyDecimalPlaces)

        If newStoreQtty < 0 Then
            m_invalidData.RowIndex = rowIndex
            m_invalidData.ColumnName = "Quantity"
            m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidQuantityException"), rowData("Name"))

            Dim detailsException As Exception = New Exception
            detailsException.Data.Add("goodID", goodID)

            detailsException.Data.Add("lot", lotName)
            detailsException.Data.Add("oldStoreQtty", oldStoreQtty)
            detailsException.Data.Add("newStoreQtty", newStoreQtty)

            Throw New ConcurrencyException("Not enough quantity!", detailsException)
        End If

        ' Each row is deleted only if its ID and quantity are unchanged since the read. A miss
        ' means another writer touched the lot, and it is reported as a concurrency error.
        For Each lotRow As DataRow In lotResult.Tables(0).Rows

            query = "DELETE FROM store WHERE ObjectID = ? AND GoodID = ? AND Price = ? AND " &
                "Lot = ? AND LotID = ? AND Qtty = ? AND ID = ?"
            values = New Object() {objectID, goodID, lotPrice, lotName, lotID, CDbl(lotRow("Qtty")), CInt(lotRow("ID"))}
            If dbOperations.ExecuteNonQuery(query, values) = 0 Then
                m_invalidData.RowIndex = rowIndex
                m_invalidData.ColumnName = "Quantity"
                m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidConcurrencyException"), rowData("Name"))
                Throw New ConcurrencyException("There is no data to update!")
            End If
        Next

        ' The replacement row is always inserted, even when the new total is 0.
        query = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID, LotOrder) VALUES (?, ?, ?, ?, ?, ?, ?)"
        values = New Object() {objectID, goodID, newStoreQtty, lotPrice, lotName, lotID, lotOrder}
        dbOperations.ExecuteNonQuery(query, values)

        DataDispose(lotResult)

    End Sub

    'NOT USED
    Private Sub InsertQttyInStore(objectID As Integer, goodID As Integer, qttyToInsert As Double,
                                  lotPrice As Double, lotName As String, lotID As Integer)
        Dim query As String = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) VALUES (?, ?, ?, ?, ?, ?)"
        Dim val() As Object = New Object() {objectID, goodID, qttyToInsert, lotPrice, lotName, lotID}
        dbOperations.ExecuteNonQuery(query, val)
    End Sub

    ''' <summary>
    ''' Total stock of a good at an object across all lots and prices. SUM over no rows is NULL and
    ''' is returned as 0.
    ''' </summary>
    Private Function GetStoreQuantity(objectID As Integer, goodID As Integer) As Double
        Dim query As String
        Dim values() As Object
        Dim result As Object

        query = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID = ? AND ObjectID = ?"
        values = New Object() {goodID, objectID}
        result = dbOperations.ExecuteScalar(query, values)

        If Not IsDBNull(result) Then
            GetStoreQuantity = CDbl(result)
        Else
            GetStoreQuantity = 0
        End If
    End Function

    ''' <summary>
    ''' Total stock of one lot, filtered by lot name and lot ID but not by price. No rows give 0.
    ''' </summary>
    Private Function GetStoreQuantity(objectID As Integer, goodID As Integer,
                                      lotName As String, lotID As Integer) As Double
        Dim query As String
        Dim values() As Object
        Dim result As Object

        query = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID = ? AND ObjectID = ? AND Lot = ? " &
            "AND LotID = ?"

        values = New Object() {goodID, objectID, lotName, lotID}
        result = dbOperations.ExecuteScalar(query, values)

        If Not IsDBNull(result) Then
            GetStoreQuantity = CDbl(result)
        Else
            GetStoreQuantity = 0
        End If

    End Function

    ''' <summary>
    ''' Fills quantity, measure, ratio, prices and VAT in data from an import row, using the good's
    ''' two measures from the database. If the good is not found, data is left unchanged.
    ''' </summary>
    Private Sub FillItemQttyFields(ByRef data As OperationData, importRow As DataRow)
        Dim itemMeasure As String
        Dim measure As String
        Dim ratio As Double
        Dim reader As IDataReader

        measure = CStr(importRow("Measure"))
        reader = dbReplication.ExecuteReader("SELECT Measure1, Measure2, [Ratio] FROM goods WHERE ID = ?",
                                    New Object() {CInt(importRow("ID"))})
        Try
        If reader.Read Then
            itemMeasure = CStr(reader("Measure1"))
            ' Measure1 is the default. The second measure is used only when the import measure is
            ' non-blank, the good has a non-blank Measure2, and the two match exactly.
            If Not measure.Trim = "" AndAlso CStr(reader("Measure2")).Trim <> "" Then
                If measure = CStr(reader("Measure2")) Then
                    itemMeasure = measure
                End If
            End If

            With data
                .Measure = itemMeasure
                'need to be assigned before assigning to Quantity 
                'in order to calc the right value by trigger
                .ItemRatio = CDbl(reader("Ratio"))
                .Quantity = CDbl(importRow("Quantity"))
                ' In the second measure, prices and VAT are scaled by the good's ratio. Example:
                ' Ratio 12 and PriceIn 1.5 give PriceIn 18.
                If Not itemMeasure = CStr(reader("Measure1")) Then
                    ratio = .ItemRatio
                    'needed for writeOff
                    .Ratio = .ItemRatio
                    .PriceIn = CDbl(importRow("PriceIn")) * ratio
                    .PriceOut = CDbl(importRow("PriceOut")) * ratio
                    .VATIn = CDbl(importRow("VATIn")) * ratio
                    .VATOut = CDbl(importRow("VATOut")) * ratio
                Else
                    .PriceIn = CDbl(importRow("PriceIn"))
                    .PriceOut = CDbl(importRow("PriceOut"))
                    .VATIn = CDbl(importRow("VATIn"))
                    .VATOut = CDbl(importRow("VATOut"))
                End If
                .VATValue = CDbl(importRow("VATValue"))
            End With
        End If
        Finally
        ' The reader is closed even if a conversion throws.
        reader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the four extra grid columns for lot details: serial number, end date, production date
    ''' and location, each with fill weight 15.
    ''' </summary>
    Friend Function GetLotsColumns() As DataGridViewColumn()
        Dim columns As New ArrayList
        Dim newColumn As DataGridViewColumn

        newColumn = New MIDataGridViewTextBoxColumn
        With newColumn
            .DataPropertyName = "SerialNo"
            .HeaderText = Resources.Dictionary.GetResource("strHeaderSerialNo")
            .FillWeight = 15
            CType(newColumn, MIDataGridViewTextBoxColumn).MaxInputLength = 255
        End With
        columns.Add(newColumn)

        newColumn = New MIDataGridViewDateTextBoxColumn
        With newColumn
            .DataPropertyName = "EndDate"
            .HeaderText = Resources.Dictionary.GetResource("strHeaderEndDate")
            .FillWeight = 15
        End With
        columns.Add(newColumn)

        newColumn = New MIDataGridViewDateTextBoxColumn
        With newColumn
            .DataPropertyName = "ProductionDate"
            .HeaderText = Resources.Dictionary.GetResource("strHeaderProductionDate")
            .FillWeight = 15
        End With
        columns.Add(newColumn)

        ' Only the location column gets a Name, so it is the only one that can be looked up by
        ' name.
        newColumn = New MIDataGridViewOperationsTextBoxColumn(255)
        With newColumn
            .Name = "Location"
            .DataPropertyName = "Location"
            .HeaderText = Resources.Dictionary.GetResource("strLocation")
            .FillWeight = 15
        End With
        columns.Add(newColumn)

        ' The untyped ArrayList is turned into a typed column array for the caller.
        Return CType(columns.ToArray(GetType(DataGridViewColumn)), DataGridViewColumn())
    End Function

#End Region

End Class
End Namespace
