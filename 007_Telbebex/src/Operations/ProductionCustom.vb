' Builds and saves a complex production document made of two lists: materials consumed and
' products made, each held in its own CustomProductionDataSet. The caller sets location, operator,
' date and rows, and can spread a material's quantity over stock lots. FillItemLots loads or
' reallocates lots into the LotsInOperation table, and SplitByLots or SplitByLotCriteria then copy
' that allocation into document rows. CalculateProductsPriceIn spreads the materials' total cost
' over the products, and Validate checks quantities, stock and the lock date. Save then writes
' everything in one transaction on the application database: document numbers, operation rows,
' item prices, new lots and store quantities. ClearOperation resets the lists to one empty row
' each, so one instance can serve document after document.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations.CustomProductionDataSet
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary

Namespace Operations
''' <summary>
''' Owns the two production data sets and the lots table and disposes them; the two Database objects
''' and the configuration are only borrowed from the caller.
''' </summary>
Public Class ProductionCustom
    Implements IDisposable

    ''' <summary>
    ''' Fixed operation type used when numbering documents; GetNextAcct and GetNextAcctA count only
    ''' ComplexProduction operations, and product rows saved as ComplexProductionOut reuse the same
    ''' number.
    ''' </summary>
    Private m_operType As TOperType = TOperType.ComplexProduction
    Private m_dbApplication As Database
    Private m_dbReplication As Database
    Private m_config As Setup.Configuration
    ''' <summary>
    ''' Assigned by Save through GetNextAcct and written into every operations row of the document;
    ''' ClearOperation sets it back to 0.
    ''' </summary>
    Private m_docNumber As Integer
    ''' <summary>
    ''' One SrcDocID per saved document, taken by Save from GetNextSrcDocID and shared by all
    ''' material and product rows it inserts.
    ''' </summary>
    Private m_srcDocID As Integer

    Private m_docDate As Date
    Private m_docNote As String

    Private m_locationID As Integer
    Private m_locationName As String
    Private m_operatorID As Integer
    Private m_operatorName As String
    
    Private m_materialsDataSet As CustomProductionDataSet
    Private m_productsDataSet As CustomProductionDataSet
    ''' <summary>
    ''' One row per stock lot of an item at the current location. LotQtty is the quantity planned
    ''' from that lot for the current row, and RemainingQtty is what the split methods have not yet
    ''' used.
    ''' </summary>
    Private m_lotsInOperationTable As DataTable

    ''' <summary>
    ''' Filled just before Validate returns False or UpdateQttyInStore throws, so the caller can
    ''' point at the grid row and column and show Message.
    ''' </summary>
    Private m_invalidData As TInvalidData
    Private m_maintainNote As Boolean
    Private m_printData As DataSet

    ''' <summary>
    ''' Computed once in the constructor; ClearOperation reads it to decide whether location and
    ''' operator survive a reset.
    ''' </summary>
    Private operatorLock As OperatorLockMode

#Region "IDisposable Support"
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guards against a second Dispose call disposing the data sets twice.
        If Not Me.disposedValue Then
            If disposing Then
                ' Освобождаване на управлявани ресурси.
                If m_materialsDataSet IsNot Nothing Then
                    m_materialsDataSet.Dispose()
                End If
                If m_productsDataSet IsNot Nothing Then
                    m_productsDataSet.Dispose()
                End If
                If m_lotsInOperationTable IsNot Nothing Then
                    m_lotsInOperationTable.Dispose()
                End If
            End If

            ' Освободете неуправлявани ресурси.
        End If
        ' Set on every call, also when called with disposing False, so later calls skip all work.
        Me.disposedValue = True
    End Sub

    ' Този код добавя Visual Basic за правилно изпълнение на нов модел за освобождаване ресурси.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Не променяйте тази кода. Поставете код за освобождаване/изчистване в горния метод Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Order matters: the data sets and the lots table exist before LoadOperatorLockMode runs, and
    ''' that call already queries both databases, so dbApp, dbRepl and currentConfig must be usable
    ''' at construction.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration)
        m_dbApplication = dbApp
        m_dbReplication = dbRepl
        m_config = currentConfig
        InitializeProductionDataSets()
        InitLotsInOperationTable()
        LoadOperatorLockMode()
    End Sub

    Public ReadOnly Property DatabaseApplication() As Database
        Get
            Return Me.m_dbApplication
        End Get
    End Property

    Public ReadOnly Property DatabaseReplication() As Database
        Get
            Return Me.m_dbReplication
        End Get
    End Property

    Public ReadOnly Property Config() As Setup.Configuration
        Get
            Return Me.m_config
        End Get
    End Property

    Public ReadOnly Property DocNumber() As Integer
        Get
            Return Me.m_docNumber
        End Get
    End Property

    Public Property DocDate() As Date
        Get
            Return Me.m_docDate
        End Get
        Set(ByVal value As Date)
            Me.m_docDate = value
        End Set
    End Property

    Public Property DocNote() As String
        Get
            Return Me.m_docNote
        End Get
        Set(ByVal value As String)
            Me.m_docNote = value
        End Set
    End Property

    Public Property LocationID() As Integer
        Get
            Return Me.m_locationID
        End Get
        Set(ByVal value As Integer)
            Me.m_locationID = value
        End Set
    End Property

    Public ReadOnly Property LocationName() As String
        Get
            Return Me.m_locationName
        End Get
    End Property

    Public Property OperatorID() As Integer
        Get
            Return Me.m_operatorID
        End Get
        Set(ByVal value As Integer)
            Me.m_operatorID = value
        End Set
    End Property

    Public ReadOnly Property OperatorName() As String
        Get
            Return Me.m_operatorName
        End Get
    End Property

    Public ReadOnly Property MaterialsDataSet() As CustomProductionDataSet
        Get
            Return Me.m_materialsDataSet
        End Get
    End Property

    Public ReadOnly Property ProductsDataSet() As CustomProductionDataSet
        Get
            Return Me.m_productsDataSet
        End Get
    End Property

    Public ReadOnly Property LotsInOperation() As DataTable
        Get
            Return Me.m_lotsInOperationTable
        End Get
    End Property

    Public ReadOnly Property InvalidData() As TInvalidData
        Get
            Return Me.m_invalidData
        End Get
    End Property

    Public Property MaintainNote() As Boolean
        Get
            Return Me.m_maintainNote
        End Get
        Set(ByVal value As Boolean)
            Me.m_maintainNote = value
        End Set
    End Property

    Public ReadOnly Property PrintData() As DataSet
        Get
            Return Me.m_printData
        End Get
    End Property

#Region "Inventory"

    ''' <summary>
    ''' The same CustomProductionDataSet type is used twice, once for the materials grid and once
    ''' for the products grid; PrintData starts as an empty named DataSet.
    ''' </summary>
    Private Sub InitializeProductionDataSets()
        Me.m_materialsDataSet = New CustomProductionDataSet
        Me.m_productsDataSet = New CustomProductionDataSet
        Me.m_printData = New DataSet("PrintData")
    End Sub

#End Region

    ''' <summary>
    ''' Defines the lots working table filled by FillItemLots and read by SplitByLots and
    ''' SplitByLotCriteria; the column names here are the names those methods index by.
    ''' </summary>
    Private Sub InitLotsInOperationTable()
        Me.m_lotsInOperationTable = New DataTable("LotsInOperation")
        Me.m_lotsInOperationTable.Columns.Clear()

        Dim newColumn As DataColumn

        ' RowNumber
        newColumn = New DataColumn("RowNumber", GetType(Integer))
        ' RowNumber is generated by the table, starting at 1 and rising by 1, and cannot be
        ' edited.
        newColumn.AutoIncrement = True
        newColumn.AutoIncrementSeed = 1
        newColumn.AutoIncrementStep = 1
        newColumn.ReadOnly = True
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' GoodID
        newColumn = New DataColumn("GoodID", GetType(Integer))
        newColumn.DefaultValue = 0
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' StoreQtty
        newColumn = New DataColumn("StoreQtty", GetType(Double))
        newColumn.DefaultValue = 0
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' RemainingQtty
        newColumn = New DataColumn("RemainingQtty", GetType(Double))
        newColumn.DefaultValue = 0
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' LotQtty
        newColumn = New DataColumn("LotQtty", GetType(Double))
        newColumn.DefaultValue = 0
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' LotPrice
        newColumn = New DataColumn("LotPrice", GetType(Double))
        newColumn.DefaultValue = 0
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' LotName
        newColumn = New DataColumn("LotName", GetType(String))
        newColumn.DefaultValue = String.Empty
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' LotID
        newColumn = New DataColumn("LotID", GetType(Integer))
        newColumn.DefaultValue = 0
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' SerialNo
        newColumn = New DataColumn("SerialNo", GetType(String))
        ' SerialNo and Location default to a single space rather than an empty string;
        ' GetOperationLots and InsertNewLots trim these values when deciding whether a lot is
        ' blank.
        newColumn.DefaultValue = " "
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' EndDate
        newColumn = New DataColumn("EndDate", GetType(Date))
        ' Rows read from the database carry DBNull for missing dates; the split methods turn
        ' DBNull into Date.MinValue, which the lot lookups treat as "no date".
        newColumn.DefaultValue = Nothing
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' ProductionDate
        newColumn = New DataColumn("ProductionDate", GetType(Date))
        newColumn.DefaultValue = Nothing
        Me.m_lotsInOperationTable.Columns.Add(newColumn)

        ' Location
        newColumn = New DataColumn("Location", GetType(String))
        newColumn.DefaultValue = " "
        Me.m_lotsInOperationTable.Columns.Add(newColumn)
    End Sub

#Region "Save"

    ''' <summary>
    ''' Reserves a document number. The first candidate comes from GetNextAcctA, and inserting it
    ''' with the PCI prefix into nextacct claims it. On most failures a fresh candidate is computed
    ''' and the insert retried. Database connection, space, corruption, replication range and
    ''' trigger errors are rethrown at once. Example: highest Acct 41 gives candidate 42, and
    ''' "PCI42" is inserted.
    ''' </summary>
    Public Function GetNextAcct() As Integer
        Dim operationPrefix As String = "PCI"

        Dim nextAcct As Integer = GetNextAcctA()
        ' GetNextAcctA returns 0 when its query failed, and 0 is passed straight back as the
        ' result.
        If nextAcct = 0 Then Return 0

        Dim sqlCommand As String = _
            "INSERT INTO nextacct (NextAcct) " & _
            "VALUES (?)"
        Dim sqlParams() As Object = New Object() {operationPrefix & nextAcct}

        Dim sqlCommand2 As String = _
            "SELECT COUNT(Acct) FROM operations " & _
            "WHERE Acct = ? AND OperType = ?"
        ' Used only after the error deadline, to check whether any operation of this type already
        ' uses the number.
        Dim sqlParams2() As Object = New Object() {nextAcct, CInt(Me.m_operType)}

        Dim canContinue As Boolean = True
        ' Two deadlines: after 120 seconds of failed inserts the number may be accepted without a
        ' reservation, and after 150 seconds the loop gives up.
        Dim timeoutExit As Date = DateTime.Now.AddSeconds(150)
        Dim timeoutError As Date = DateTime.Now.AddSeconds(120)

        ' canContinue turns False only when the reservation insert succeeds.
        While timeoutExit > Date.Now And canContinue
            Try
                m_dbApplication.ExecuteNonQuery(sqlCommand, sqlParams)
                canContinue = False
            Catch exDBConn As DatabaseConnectionException
                Throw exDBConn
            Catch exDBSPace As DatabaseNoSpaceException
                Throw exDBSPace
            Catch exDBCorr As DatabaseCorruptedException
                Throw exDBCorr
            Catch exRepl As ReplicationIdentityRangeException
                Throw exRepl
            Catch exDBTrig As DatabaseTriggerMessageException
                Throw exDBTrig
            Catch ex As Exception
                ' Past the 120-second mark the method logs a conflict and returns the number even
                ' though no reservation row was inserted, provided the operations table does not
                ' use it yet.
                If Date.Now > timeoutError Then
                    If CInt(m_dbApplication.ExecuteScalar(sqlCommand2, sqlParams2)) = 0 Then
                        WriteError(New Exception(GetResource("strNextAcctConflict")), "ProductionCustom.GetNextAcct.TimeOut")
                        Return nextAcct
                    End If
                End If

                ' Recomputes the candidate, because another document may have been saved
                ' meanwhile, and rebuilds the prefixed reservation value to match.
                nextAcct = GetNextAcctA()
                sqlParams = New Object() {operationPrefix & nextAcct}
            End Try
        End While

        ' canContinue still True means the 150-second limit expired without a successful insert,
        ' so 0 is returned.
        If Not canContinue Then Return nextAcct Else Return 0
    End Function

    ''' <summary>
    ''' Next number is MAX(Acct)+1 for this operation type, counted per location when DocsByObjects
    ''' is on, so m_locationID must be set first. With no matching rows MAX is NULL, CInt of DBNull
    ''' throws InvalidCastException and numbering starts at 1. Any other error returns 0, which
    ''' GetNextAcct treats as failure.
    ''' </summary>
    Private Function GetNextAcctA() As Integer
        Dim sqlText As String
        Dim sqlParams() As Object
        sqlText = "SELECT MAX(Acct) + 1 FROM operations " & _
                 "WHERE OperType = ?"
        sqlParams = New Object() {CInt(Me.m_operType)}

        If Me.m_config.DocsByObjects Then
            sqlText = sqlText & _
                " AND ObjectID = ?"
            sqlParams = New Object() {CInt(Me.m_operType), Me.m_locationID}
        End If

        Dim nextAcct As Integer

        Try
            nextAcct = CInt(m_dbApplication.ExecuteScalar(sqlText, sqlParams))
        Catch castEx As InvalidCastException
            nextAcct = 1
        Catch ex As Exception
            Return 0
        End Try

        Return nextAcct
    End Function

    ''' <summary>
    ''' Updates the stored purchase price of a produced item. Without lots, WorkMethod 0 blends old
    ''' stock and new output into an average, 1 overwrites with the production price, and other
    ''' values change nothing. With lots, only goods.PriceIn is overwritten. Save calls this before
    ''' UpdateStore, so the store quantity read here does not yet include the output being saved.
    ''' </summary>
    Private Sub UpdatePrices(ByVal rowCustomProduction As CustomProductionRow)
        Dim sqlText As String
        Dim sqlParams() As Object
        Dim resultScalar As Object

        If Not Config.Lot Then
            Select Case Me.Config.WorkMethod
                Case 0 ' AVC
                    Dim StoreQtty As Double
                    Dim ThisPriceIn As Double
                    Dim AVCPrice As Double

                    ' Get the current store quantity
                    sqlText = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                    sqlParams = New Object() {rowCustomProduction.ItemID}
                    resultScalar = Me.m_dbApplication.ExecuteScalar(sqlText, sqlParams)
                    ' No store rows gives DBNull from SUM, read as 0, which selects the plain
                    ' production price below.
                    StoreQtty = CDbl(IIf(IsDBNull(resultScalar), 0, resultScalar))

                    ' Retrieve PriceIn of the good (not the one from store)
                    sqlText = "SELECT PriceIn FROM goods WHERE ID = ?"
                    sqlParams = New Object() {rowCustomProduction.ItemID}
                    resultScalar = Me.m_dbApplication.ExecuteScalar(sqlText, sqlParams)
                    ThisPriceIn = CDbl(IIf(IsDBNull(resultScalar), 0, resultScalar))

                    ' Calculate the new price
                    If StoreQtty + rowCustomProduction.Quantity <> 0 And StoreQtty > 0 Then
                        AVCPrice = StoreQtty * ThisPriceIn
                        AVCPrice += rowCustomProduction.Quantity * rowCustomProduction.Price
                        AVCPrice /= (StoreQtty + rowCustomProduction.Quantity)
                    Else
                        AVCPrice = rowCustomProduction.Price
                    End If

                    ' Update the goods PriceIn
                    sqlText = "UPDATE goods SET PriceIn = ? WHERE ID = ? AND PriceIn = ?"
                    sqlParams = New Object() {AVCPrice, rowCustomProduction.ItemID, ThisPriceIn}
                    m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)
                    ' Update the store PriceIn
                    sqlText = "UPDATE store SET Price = ? WHERE GoodID = ? AND Price = ?"
                    sqlParams = New Object() {AVCPrice, rowCustomProduction.ItemID, ThisPriceIn}
                    m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)
                Case 1 ' FIFO
                    ' Update the goods PriceIn
                    sqlText = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                    sqlParams = New Object() {rowCustomProduction.Price, rowCustomProduction.ItemID}
                    m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)

                    ' Update the store PriceIn
                    sqlText = "UPDATE store SET Price = ? WHERE GoodID = ?"
                    sqlParams = New Object() {rowCustomProduction.Price, rowCustomProduction.ItemID}
                    m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)
            End Select
        Else
            ' Update the goods PriceIn
            sqlText = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
            sqlParams = New Object() {rowCustomProduction.Price, rowCustomProduction.ItemID}
            m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)
        End If
    End Sub

    ''' <summary>
    ''' Writes one operations row for a document line: sign -1 for materials, +1 for products, with
    ''' the shared document number, SrcDocID, location, operator and date. It also normalises the
    ''' row itself: a blank lot name becomes "NA" with lots or a space without, and the note is
    ''' trimmed, with a blank note stored as a single space.
    ''' </summary>
    Private Sub InsertOperationData(ByVal rowCustomProduction As CustomProductionRow, ByVal operType As TOperType, ByVal sgn As Integer)
        Dim sqlText As String
        Dim sqlParams() As Object
        Dim lots As String
        If Config.Lot Then
            lots = "NA"
        Else
            lots = " "
        End If

        ' The VAT group value is divided by 100 to get a rate, e.g. 20 becomes 0.2.
        Dim VATValue As Double = GetVATValueForItem(rowCustomProduction.ItemID) / 100
        Dim VATPriceValue As Double
        ' With VATPrice the price already includes VAT, so the VAT part is extracted: 12 - 12 /
        ' 1.2 = 2. Otherwise VAT is added on top: 12 × 0.2 = 2.4.
        If Config.VATPrice = True Then
            VATPriceValue = rowCustomProduction.Price - rowCustomProduction.Price / (1 + VATValue)
        Else
            VATPriceValue = rowCustomProduction.Price * VATValue
        End If

        If rowCustomProduction.LotName.Trim = String.Empty Then
            rowCustomProduction.LotName = lots
        End If

        rowCustomProduction.Note = rowCustomProduction.Note.Trim()
        If IsNullOrWhiteSpace(rowCustomProduction.Note) Then
            rowCustomProduction.Note = " "
        End If
        sqlText = _
            "INSERT INTO operations " & _
            "(OperType, Acct, PartnerID, ObjectID, OperatorID, GoodID, Qtty, Sign, " & _
            "PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], " & _
                    "Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)  " & _
            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
        ' Parameters follow the column list above in order; UserRealTime is not a parameter but
        ' the server's GETDATE().
        sqlParams = New Object() { _
            CInt(operType), Me.m_docNumber, 1, Me.m_locationID, Me.m_operatorID, rowCustomProduction.ItemID, _
            rowCustomProduction.Quantity, sgn, rowCustomProduction.Price, rowCustomProduction.PriceOut, _
            VATPriceValue, 0, 0, 1, 1, Me.m_docDate, _
            rowCustomProduction.LotName, rowCustomProduction.LotID, _
            rowCustomProduction.Note, m_srcDocID, Me.m_config.ActiveUserID}
        Me.m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)
    End Sub

    ''' <summary>
    ''' Looks up the item's VAT percentage through its tax group in the replication database.
    ''' </summary>
    Private Function GetVATValueForItem(itemID As Integer) As Double
        Dim sqlText As String

        sqlText = _
            "SELECT vatgroups.VATValue FROM vatgroups, goods " & _
            "WHERE vatgroups.ID = goods.TaxGroup AND goods.ID = ?"
        ' The Object result converts implicitly to Double; a missing item or group yields Nothing,
        ' which converts to 0, so no VAT is added.
        Dim vatValue As Double = m_dbReplication.ExecuteScalar(sqlText, New Object() {itemID})

        Return vatValue
    End Function

    ''' <summary>
    ''' Checks that the store holds at least the requested quantity of the item at the location,
    ''' without regard to lot or price. A missing store row counts as 0, so any positive request
    ''' fails.
    ''' </summary>
    Private Function ValidateQttyFromStore( _
        ByVal locationID As Integer, ByVal itemID As Integer, ByVal qttyToValidate As Double) _
    As Boolean
        Dim sqlText As String
        Dim sqlParams() As Object

        ' Without lots, Qtty is summed over all store rows of the item and location and compared
        ' with MIRound.
        sqlText = "SELECT SUM(Qtty) FROM store WHERE "
        sqlText &= "ObjectID = ? AND "
        sqlText &= "GoodID = ?"
        sqlParams = New Object() {locationID, itemID}

        Dim resultScalar As Object = m_dbApplication.ExecuteScalar(sqlText, sqlParams)
        Dim resultQtty As Double

        If IsDBNull(resultScalar) Then
            resultQtty = 0
        Else
            resultQtty = MIRound(CDbl(resultScalar), m_config.DecimalPlacesQuantity)
        End If

        ' Both sides are rounded first, e.g. with 3 decimal places a stock of 2.0004 becomes 2.000
        ' and a request of 2 passes.
        Return resultQtty >= MIRound(qttyToValidate, m_config.DecimalPlacesQuantity)
    End Function

    ''' <summary>
    ''' Lot variant: only store rows with the same price, lot name and lot ID count, so stock held
    ''' in another lot of the same item does not satisfy the request.
    ''' </summary>
    Private Function ValidateQttyFromStore( _
        ByVal locationID As Integer, ByVal itemID As Integer, ByVal qttyToValidate As Double, _
        ByVal lotPrice As Double, ByVal lotName As String, ByVal lotID As Integer) _
    As Boolean
        Dim sqlText As String
        Dim sqlParams() As Object

        sqlText = "SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ? AND Price = ? AND Lot = ? AND LotID = ?"
        sqlParams = New Object() {locationID, itemID, lotPrice, lotName, lotID}

        Dim resultScalar As Object = m_dbApplication.ExecuteScalar(sqlText, sqlParams)
        Dim resultQtty As Double

        If IsDBNull(resultScalar) Then
            resultQtty = 0
        Else
            resultQtty = MIRound(CDbl(resultScalar), m_config.DecimalPlacesQuantity)
        End If
        qttyToValidate = MIRound(qttyToValidate, m_config.DecimalPlacesQuantity)

        Return resultQtty >= qttyToValidate
    End Function

    ''' <summary>
    ''' Applies each row's quantity to the store with the given sign: -1 takes materials out and +1
    ''' puts products in. Non-inventoriable items are skipped, but the row index still counts them
    ''' so m_invalidData.RowIndex matches the grid row.
    ''' </summary>
    Private Sub UpdateStore(ByRef targetTable As CustomProductionTable, ByVal sgn As Integer)
        Dim operationQtty As Double
        Dim rowCustomProduction As CustomProductionRow
        Dim currentRowIndex As Integer = 0

        For Each rowCustomProduction In targetTable.Rows
            operationQtty = sgn * rowCustomProduction.Quantity

            If Not IsNonInventoriableItem(rowCustomProduction.ItemType) Then
                UpdateQttyInStore(rowCustomProduction, currentRowIndex, Me.m_locationID, operationQtty)
            End If
            currentRowIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Changes stock for one document row. Without lots, a single UPDATE adds the amount to the
    ''' item's store rows at the location, and no matching row is treated as a concurrency failure.
    ''' With lots, the matching rows are summed, deleted and replaced by one row holding the new
    ''' total. Example: rows of 3 and 4 in the same lot minus 5 leave one row of 2.
    ''' </summary>
    Private Sub UpdateQttyInStore( _
        ByRef rowProduction As CustomProductionRow, _
        ByVal rowIndex As Integer, ByVal locationID As Integer, ByVal qttyToUpdate As Double)
        ' A zero change needs no store access and is never reported as a failure.
        If qttyToUpdate = 0 Then Return

        Dim sqlText As String
        Dim sqlParams() As Object

        ' Without lots the total may fall below zero here; the enough-stock check happens earlier,
        ' in Validate.
        If Not Me.m_config.Lot Then
            sqlText = "UPDATE store SET Qtty = Qtty + (?)" & vbNewLine & _
                " WHERE ObjectID = ? AND GoodID = ?"
            sqlParams = New Object() {qttyToUpdate, locationID, rowProduction.ItemID}

            If m_dbApplication.ExecuteNonQuery(sqlText, sqlParams) = 0 Then
                m_invalidData.RowIndex = rowIndex
                m_invalidData.ColumnName = "Quantity"
                m_invalidData.Message = String.Format( _
                    GetResource("strInvalidConcurrencyException"), 
                    rowProduction.ItemName)

                Throw New ConcurrencyException("There is no data to update!")
            End If
        Else

            Dim resultDataSet As DataSet
            Dim resultScalar As Object
            Dim currentQtty As Double
            Dim newQtty As Double
            Dim newLotOrderValue As Integer

            sqlText = "SELECT ID, Qtty FROM store" & vbNewLine & _
                " WHERE ObjectID = ? AND" & vbNewLine & _
                " GoodID = ? AND " & vbNewLine & _
                " Price = ? AND" & vbNewLine & _
                " Lot = ? AND" & vbNewLine & _
                " LotID = ?"
            sqlParams = New Object() { _
                locationID, rowProduction.ItemID, rowProduction.Price, rowProduction.LotName, _
                rowProduction.LotID}
            resultDataSet = m_dbApplication.ExecuteDataset(sqlText, sqlParams)

            ' An existing lot keeps its highest LotOrder; a lot with no rows yet gets one more
            ' than the highest LotOrder of any lot of the item at the location, or 1. FillItemLots
            ' sorts lots by this value.
            If resultDataSet.Tables(0).Rows.Count() > 0 Then
                resultScalar = resultDataSet.Tables(0).Compute("SUM(Qtty)", "")

                If IsDBNull(resultScalar) Then
                    resultScalar = 0
                End If

                currentQtty = MIRound(Val(resultScalar), Me.m_config.DecimalPlacesQuantity)

                sqlText = "SELECT MAX(LotOrder) FROM store" & vbNewLine & _
                    " WHERE ObjectID = ? AND" & vbNewLine & _
                    " GoodID = ? AND " & vbNewLine & _
                    " Price = ? AND" & vbNewLine & _
                    " Lot = ? AND" & vbNewLine & _
                    " LotID = ?"
                sqlParams = New Object() { _
                    locationID, rowProduction.ItemID, rowProduction.Price, rowProduction.LotName, _
                    rowProduction.LotID}

                resultScalar = m_dbApplication.ExecuteScalar(sqlText, sqlParams)

                If IsDBNull(resultScalar) Then
                    newLotOrderValue = 1
                Else
                    newLotOrderValue = CInt(resultScalar)
                End If
            Else
                currentQtty = 0

                sqlText = "SELECT MAX(LotOrder) FROM store" & vbNewLine & _
                    " WHERE ObjectID = ? AND" & vbNewLine & _
                    " GoodID = ?"
                sqlParams = New Object() {locationID, rowProduction.ItemID}

                resultScalar = m_dbApplication.ExecuteScalar(sqlText, sqlParams)

                If IsDBNull(resultScalar) Then
                    newLotOrderValue = 1
                Else
                    newLotOrderValue = CInt(resultScalar) + 1
                End If
            End If

            ' Rounded so that floating remainders such as 0.30000000000000004 do not produce false
            ' shortages or leftovers.
            newQtty = MIRound(currentQtty + qttyToUpdate, Me.m_config.DecimalPlacesQuantity)

            ' With lots, stock cannot go below zero at save time, even when Validate was skipped
            ' because NegativeQtty is on.
            If newQtty < 0 Then
                m_invalidData.RowIndex = rowIndex
                m_invalidData.ColumnName = "Quantity"
                m_invalidData.Message = String.Format( _
                    GetResource("strInvalidQuantityException"), 
                    rowProduction.ItemName)

                Throw New ConcurrencyException("Not enough quantity!")
            End If

            ' Each delete matches the ID and the quantity read above; if another session changed
            ' either, nothing is deleted and the whole save fails with a concurrency error.
            For Each row As DataRow In resultDataSet.Tables(0).Rows
                sqlText = "DELETE FROM store WHERE ObjectID = ? AND GoodID = ? AND " & vbNewLine & _
                    " Price = ? AND" & vbNewLine & _
                    " Lot = ? AND" & vbNewLine & _
                    " LotID = ? AND " & vbNewLine & _
                    " Qtty = ? AND " & vbNewLine & _
                    " ID = ?"
                sqlParams = New Object() { _
                    locationID, rowProduction.ItemID, rowProduction.Price, rowProduction.LotName, _
                    rowProduction.LotID, CDbl(row("Qtty")), CInt(row("ID"))}

                If m_dbApplication.ExecuteNonQuery(sqlText, sqlParams) = 0 Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Quantity"
                    m_invalidData.Message = String.Format( _
                        GetResource("strInvalidConcurrencyException"), 
                        rowProduction.ItemName)

                    Throw New ConcurrencyException("There is no data to update!")
                End If
            Next
            ' The consolidated row is inserted even when its quantity is 0; Save removes such rows
            ' afterwards through DeleteEmptyLots.
            sqlText = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID, LotOrder)" & _
                " VALUES (?, ?, ?, ?, ?, ?, ?)"
            sqlParams = New Object() { _
                locationID, rowProduction.ItemID, newQtty, rowProduction.Price, rowProduction.LotName, _
                rowProduction.LotID, newLotOrderValue}

            m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)

            DataDispose(resultDataSet)
        End If
    End Sub

    ''' <summary>
    ''' Reassigning seed and step makes the next generated RowNumber start again at 1 once the
    ''' tables are cleared; the intermediate values make the final assignments real changes rather
    ''' than repeats of the current settings.
    ''' </summary>
    Public Sub ResetAutoIncrementColumn()
        m_materialsDataSet.CustomProduction.RowNumberColumn.AutoIncrementSeed = 999999
        m_materialsDataSet.CustomProduction.RowNumberColumn.AutoIncrementStep = -1
        m_materialsDataSet.CustomProduction.RowNumberColumn.AutoIncrementSeed = 1
        m_materialsDataSet.CustomProduction.RowNumberColumn.AutoIncrementStep = 1

        m_productsDataSet.CustomProduction.RowNumberColumn.AutoIncrementSeed = 999999
        m_productsDataSet.CustomProduction.RowNumberColumn.AutoIncrementStep = -1
        m_productsDataSet.CustomProduction.RowNumberColumn.AutoIncrementSeed = 1
        m_productsDataSet.CustomProduction.RowNumberColumn.AutoIncrementStep = 1
    End Sub

    ''' <summary>
    ''' A configured object ID above zero locks both location and operator; otherwise a user at the
    ''' plain User level has only the location reset on clear, and everyone else gets a full reset.
    ''' </summary>
    Private Sub LoadOperatorLockMode()
        operatorLock = OperatorLockMode.OperatorLockOff

        If m_config.GetObjectID(m_dbApplication, True) > 0 Then
            operatorLock = OperatorLockMode.OperatorLockReadOnly
        Else
            If m_config.GetActiveUserLevelAsUserLevel(m_dbReplication, m_config.ActiveUserID) = UserLevel.User Then
                operatorLock = OperatorLockMode.OperatorLockSet
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every store row whose quantity is exactly 0, for all items and locations, not only
    ''' those touched by this document.
    ''' </summary>
    Private Sub DeleteEmptyLots()
        Dim sqlText As String = "DELETE FROM store WHERE Qtty = ?"
        Dim sqlParams() As Object = {0}

        m_dbApplication.ExecuteNonQuery(sqlText, sqlParams)
    End Sub

    ''' <summary>
    ''' Next SrcDocID is one past the highest across both production operation types. An empty table
    ''' gives DBNull, which CInt rejects with InvalidCastException, so numbering starts at 1; other
    ''' errors return 0.
    ''' </summary>
    Private Function GetNextSrcDocID() As Integer
        Dim sqlSrcDocID As String = "SELECT MAX(SrcDocID) + 1 FROM operations " & _
                 "WHERE OperType IN (?, ?)"

        Dim SrcDocID As Integer
        Try
            SrcDocID = CInt(m_dbApplication.ExecuteScalar(sqlSrcDocID, New Object() {CInt(TOperType.ComplexProduction), CInt(TOperType.ComplexProductionOut)}))
        Catch ex As InvalidCastException
            SrcDocID = 1
        Catch ex As Exception
            Return 0
        End Try
        Return SrcDocID
    End Function
#End Region

    ''' <summary>
    ''' Decides how much of operationQtty comes from each lot of the item. If the lots table already
    ''' has rows for the item, their LotQtty values are recomputed from RemainingQtty in table
    ''' order. Otherwise the item's lots are read from the store and appended. Example: a request of
    ''' 10 against lots of 6 and 7 gives 6 and 4. A request of 15 gives 6 and 7, and the uncovered 2
    ''' is added to the last row.
    ''' </summary>
    Public Sub FillItemLots(ByVal itemID As Integer, ByVal operationQtty As Double)
        Dim availableQtty As Double
        Dim rowIndex As Integer
        
        Dim rowItemLot As DataRow

        Dim dataView As New DataView(m_lotsInOperationTable)
        Dim availableOperationQtty = operationQtty

        dataView.RowFilter = "GoodID = " & itemID
        If dataView.Count > 0 Then
            For rowIndex = 0 To dataView.Count - 1
                ' Earlier allocations are cleared first, so lots not reached by the loop below end
                ' with LotQtty 0.
                dataView(rowIndex)("LotQtty") = CDbl(0)
            Next

            rowIndex = 0
            ' availableOperationQtty drops by each lot's full remaining quantity, so it turns zero
            ' or negative once the request is covered, which ends the loop.
            While availableOperationQtty > 0 And rowIndex < dataView.Count

                availableQtty = CDbl(dataView(rowIndex)("RemainingQtty"))
                If availableQtty > 0 Then
                    If availableOperationQtty > availableQtty Then
                        dataView(rowIndex)("LotQtty") = availableQtty
                    Else
                        If availableOperationQtty < 0 Then availableOperationQtty = 0
                        dataView(rowIndex)("LotQtty") = availableOperationQtty
                    End If

                    availableOperationQtty -= availableQtty
                Else
                    dataView(rowIndex)("LotQtty") = CDbl(0)
                End If

                rowIndex += 1
            End While

            ' Whatever the lots could not cover is added to the last row of the whole lots table,
            ' so the total planned quantity still equals the request.
            If availableOperationQtty > 0 AndAlso m_lotsInOperationTable.Rows.Count > 0 Then
                Dim r As DataRow = m_lotsInOperationTable.Rows(m_lotsInOperationTable.Rows.Count - 1)
                r("LotQtty") = CDbl(r("LotQtty")) + availableOperationQtty
            End If
        Else
            Dim dataReaderItemLots As IDataReader
            Dim sqlText = _
                "SELECT s.Lot AS LotName, s.Price AS LotPrice, " & _
                "s.LotID AS LotID, SUM(s.Qtty) AS LotQtty," & vbNewLine & _
                " l.SerialNo AS SerialNo, l.EndDate AS EndDate, l.ProductionDate AS ProductionDate, " & _
                "l.Location AS [Location]" & vbNewLine & _
                " FROM store s, lots l" & vbNewLine & _
                " WHERE s.LotID = l.ID AND s.ObjectID = ? AND s.GoodID = ?" & vbNewLine & _
                " GROUP BY s.Lot, s.Price, s.LotID, l.SerialNo, l.EndDate, l.ProductionDate, l.Location"

            ' LIFO takes the newest LotOrder first and FEFO the earliest end date, with missing
            ' end dates replaced by a fixed date for sorting; every other method takes the oldest
            ' LotOrder first.
            Select Case Me.m_config.WorkMethod
                Case Setup.Configuration.TWorkMethod.LIFO
                    sqlText &= " ORDER BY MIN(s.LotOrder) DESC"
                Case Setup.Configuration.TWorkMethod.FEFO
                    sqlText &= " ORDER BY ISNULL(l.EndDate, '2050-01-01'), l.EndDate ASC"
                Case Else
                    sqlText &= " ORDER BY MIN(s.LotOrder) ASC"
            End Select

            Dim sqlParams() As Object = _
                    {Me.m_locationID, itemID}

            dataReaderItemLots = Me.m_dbApplication.ExecuteReader(sqlText, sqlParams)

            Try
                While dataReaderItemLots.Read()
                    rowItemLot = m_lotsInOperationTable.NewRow()

                    availableQtty = CDbl(dataReaderItemLots("LotQtty"))

                    rowItemLot("GoodID") = itemID
                    rowItemLot("StoreQtty") = availableQtty

                    ' Store and remaining quantity both start at the lot's current total; the
                    ' split methods later lower only RemainingQtty.
                    rowItemLot("RemainingQtty") = availableQtty

                    ' Later lots receive 0 once the request is covered, because the running
                    ' remainder went negative and is clamped here.
                    If availableOperationQtty > availableQtty Then
                        rowItemLot("LotQtty") = availableQtty
                    Else
                        If availableOperationQtty < 0 Then availableOperationQtty = 0
                        rowItemLot("LotQtty") = availableOperationQtty
                    End If

                    rowItemLot("LotPrice") = CDbl(dataReaderItemLots("LotPrice"))
                    rowItemLot("LotName") = dataReaderItemLots("LotName")
                    rowItemLot("LotID") = dataReaderItemLots("LotID")
                    rowItemLot("SerialNo") = dataReaderItemLots("SerialNo")
                    rowItemLot("EndDate") = dataReaderItemLots("EndDate")
                    rowItemLot("ProductionDate") = dataReaderItemLots("ProductionDate")
                    rowItemLot("Location") = dataReaderItemLots("Location")

                    m_lotsInOperationTable.Rows.Add(rowItemLot)

                    availableOperationQtty = availableOperationQtty - availableQtty
                End While

                If availableOperationQtty > 0 AndAlso m_lotsInOperationTable.Rows.Count > 0 Then
                    Dim r As DataRow = m_lotsInOperationTable.Rows(m_lotsInOperationTable.Rows.Count - 1)
                    r("LotQtty") = CDbl(r("LotQtty")) + availableOperationQtty
                End If
            Finally
                ' The reader is closed even when reading or adding a row fails, so the connection
                ' is not left with an open reader.
                If Not dataReaderItemLots Is Nothing Then
                    dataReaderItemLots.Close()
                    dataReaderItemLots.Dispose()
                End If
            End Try
        End If
    End Sub

#Region "FieldValidation"

    ''' <summary>
    ''' Turns the lot allocation from FillItemLots into document rows. The first lot with a positive
    ''' LotQtty overwrites the row at rowIndex, and each further one becomes a new row just below
    ''' it. Every used lot's RemainingQtty falls by its LotQtty, so a later allocation for the same
    ''' item draws on what is left. Example: lots planned at 6 and 4 for row 2 update row 2 to 6,
    ''' insert a row at position 3 with 4, and return 1.
    ''' </summary>
    Public Function SplitByLots(ByVal targetDataSet As CustomProductionDataSet, ByVal rowIndex As Integer) As Integer
        Dim newInsertedRows As Integer
        Dim newRowInsertedPosition As Integer
        Dim currentProduction As CustomProductionRow
        Dim dataView As DataView
        Dim currentInsertedRow As CustomProductionRow
        Dim productionDate As Date
        Dim endDate As Date
        Dim isFirstNonZeroLot As Boolean

        isFirstNonZeroLot = True

        currentProduction = CType(targetDataSet.CustomProduction.Rows(rowIndex), CustomProductionRow)
        newRowInsertedPosition = rowIndex

        dataView = New DataView(m_lotsInOperationTable)
        ' Only lots of the row's item are considered; the filter is a numeric comparison on the
        ' item ID.
        dataView.RowFilter = "GoodID = " & currentProduction.ItemID

        For Each itemLotsViewRow As DataRowView In dataView
            If CDbl(itemLotsViewRow("LotQtty")) > 0 Then
                ' DBNull dates become Date.MinValue, which GetOperationLots and InsertNewLots read
                ' as "no date".
                If itemLotsViewRow("EndDate") Is DBNull.Value Then
                    endDate = Date.MinValue
                Else
                    endDate = CDate(itemLotsViewRow("EndDate"))
                End If
                If itemLotsViewRow("ProductionDate") Is DBNull.Value Then
                    productionDate = Date.MinValue
                Else
                    productionDate = CDate(itemLotsViewRow("ProductionDate"))
                End If
                If isFirstNonZeroLot Then
                    currentProduction.Quantity = CDbl(itemLotsViewRow("LotQtty"))
                    currentProduction.Price = CDbl(itemLotsViewRow("LotPrice"))
                    currentProduction.LotID = CInt(itemLotsViewRow("LotID"))
                    currentProduction.LotName = CStr(itemLotsViewRow("LotName"))

                    If Config.Lot Then
                        ' The row must already have at least one child in the ProductionLots
                        ' relation; only the first child is updated.
                        Dim prodLotsrow = CType(currentProduction.GetChildRows("ProductionLots")(0), ProductionLotsRow)
                        prodLotsrow.SerialNo = CStr(itemLotsViewRow("SerialNo"))
                        prodLotsrow.EndDate = endDate
                        prodLotsrow.ProductionDate = productionDate
                        prodLotsrow.Location = CStr(itemLotsViewRow("Location"))
                    End If

                    currentInsertedRow = currentProduction

                    isFirstNonZeroLot = False
                Else
                    currentInsertedRow = targetDataSet.CustomProduction _
                        .InsertCustomProductionRow( _
                        currentProduction.ItemID, _
                        currentProduction.ItemName, _
                        CDbl(itemLotsViewRow("LotQtty")), _
                        CDbl(itemLotsViewRow("LotPrice")), _
                        currentProduction.PriceOut, _
                        currentProduction.VATValue, _
                        CInt(itemLotsViewRow("LotID")), CStr(itemLotsViewRow("LotName")), _
                        newRowInsertedPosition)

                    If Config.Lot Then
                        targetDataSet.ProductionLots.InsertProductionLotsRow( _
                           currentInsertedRow.RowNumber, currentInsertedRow.ItemID, CStr(itemLotsViewRow("SerialNo")), endDate, productionDate, CStr(itemLotsViewRow("Location")), newRowInsertedPosition)
                    End If

                    newInsertedRows += 1
                End If

                ' Runs for the first lot as well as for inserted ones, so every used lot is
                ' charged.
                itemLotsViewRow("RemainingQtty") = CDbl(itemLotsViewRow("RemainingQtty")) - CDbl(itemLotsViewRow("LotQtty"))
                newRowInsertedPosition += 1
            End If
        Next
        dataView.Dispose()

        Return newInsertedRows
    End Function

    ''' <summary>
    ''' Fills the row at rowIndex from the first lot whose name or serial number equals lotCriteria,
    ''' in any item. A positive qttyDirect replaces the lot's planned quantity. RemainingQtty is
    ''' still reduced by LotQtty, whatever quantity the row gets. When no lot matches, the row is
    ''' left unchanged.
    ''' </summary>
    Public Function SplitByLotCriteria( _
        ByVal targetDataSet As CustomProductionDataSet, ByVal rowIndex As Integer, ByVal lotCriteria As String, Optional ByVal qttyDirect As Double = 0) As Integer
        Dim currentProduction As CustomProductionRow
        Dim dataView As DataView
        Dim itemLotsViewRow As DataRowView
        Dim productionDate As Date
        Dim endDate As Date

        currentProduction = CType(targetDataSet.CustomProduction.Rows(rowIndex), CustomProductionRow)

        ' Single quotes are doubled for the RowFilter expression, e.g. A'1 becomes A''1, so the
        ' criteria cannot end the string literal early.
        Dim filterCriteria As String = Replace(lotCriteria, "'", "''")

        dataView = New DataView(m_lotsInOperationTable)
        dataView.RowFilter = "LotName = '" & filterCriteria & "' OR " & _
            "SerialNo = '" & filterCriteria & "'"

        If dataView.Count > 0 Then
            itemLotsViewRow = dataView(0)

            If qttyDirect > 0 Then
                currentProduction.Quantity = qttyDirect
            Else
                currentProduction.Quantity = CDbl(itemLotsViewRow("LotQtty"))
            End If
            currentProduction.Price = CDbl(itemLotsViewRow("LotPrice"))
            currentProduction.LotName = CStr(itemLotsViewRow("LotName"))
            currentProduction.LotID = CInt(itemLotsViewRow("LotID"))
            If Config.Lot Then
                If itemLotsViewRow("EndDate") Is DBNull.Value Then
                    endDate = Date.MinValue
                Else
                    endDate = CDate(itemLotsViewRow("EndDate"))
                End If
                If itemLotsViewRow("ProductionDate") Is DBNull.Value Then
                    productionDate = Date.MinValue
                Else
                    productionDate = CDate(itemLotsViewRow("ProductionDate"))
                End If
                ' As in SplitByLots, the row needs an existing ProductionLots child, and its first
                ' child receives the lot's details.
                Dim prodLotsrow = CType(currentProduction.GetChildRows("ProductionLots")(0), ProductionLotsRow)
                prodLotsrow.SerialNo = CStr(itemLotsViewRow("SerialNo"))
                prodLotsrow.EndDate = endDate
                prodLotsrow.ProductionDate = productionDate
                prodLotsrow.Location = CStr(itemLotsViewRow("Location"))
            End If

            itemLotsViewRow("RemainingQtty") = CDbl(itemLotsViewRow("RemainingQtty")) - CDbl(itemLotsViewRow("LotQtty"))
        End If

        dataView.Dispose()
    End Function

    ''' <summary>
    ''' Spreads the total Amount of all materials over the products as their purchase price. A
    ''' single product gets total divided by its quantity, e.g. 120 / 40 = 3. Several products are
    ''' weighted by PriceOut. Example: A (10 × 4) and B (5 × 8) give a sum of 80, so A = 4 / 80 ×
    ''' 120 = 6 and B = 8 / 80 × 120 = 12, which restores 10 × 6 + 5 × 12 = 120. Rows with ItemID 0
    ''' or less are ignored.
    ''' </summary>
    Public Sub CalculateProductsPriceIn()
        Dim sumMaterialsPriceIn As Double
        Dim numNonEmptyProducts As Double = 0
        Dim sumProductsPriceOut As Double = 0

        sumMaterialsPriceIn = m_materialsDataSet.CustomProduction.GetColumnTotal( _
            m_materialsDataSet.CustomProduction.AmountColumn, _
            String.Empty)

        Dim currentProduct As CustomProductionRow

        For Each currentProduct In m_productsDataSet.CustomProduction.Rows
            If currentProduct.ItemID > 0 Then
                sumProductsPriceOut += currentProduct.Quantity * currentProduct.PriceOut
                numNonEmptyProducts += 1
            End If
        Next

        For Each currentProduct In m_productsDataSet.CustomProduction.Rows
            If currentProduct.ItemID > 0 Then
                If numNonEmptyProducts = 1 Then
                    If currentProduct.Quantity <> 0 Then
                        ' Prices are rounded to DecimalPlacesPrice only when the program's command
                        ' line contains "roundup", in any letter case.
                        If Command().ToLowerInvariant().Contains("roundup") Then
                            currentProduct.Price = MIRound(sumMaterialsPriceIn / currentProduct.Quantity, Me.m_config.DecimalPlacesPrice)
                        Else
                            currentProduct.Price = sumMaterialsPriceIn / currentProduct.Quantity
                        End If
                    Else
                        ' A zero quantity or a zero PriceOut sum gives price 0 instead of dividing
                        ' by zero.
                        currentProduct.Price = 0
                    End If
                Else
                    If sumProductsPriceOut <> 0 Then
                        If Command().ToLowerInvariant().Contains("roundup") Then
                            currentProduct.Price = MIRound((currentProduct.PriceOut / sumProductsPriceOut) * sumMaterialsPriceIn, Me.m_config.DecimalPlacesPrice)
                        Else
                            currentProduct.Price = (currentProduct.PriceOut / sumProductsPriceOut) * sumMaterialsPriceIn
                        End If
                    Else
                        currentProduct.Price = 0
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns False at the first problem and leaves its details in m_invalidData. Rows with a
    ''' blank name or ItemID of 0 or less are skipped. When NegativeQtty is off, every product and
    ''' material needs a positive quantity, and each material needs enough stock unless it is
    ''' non-inventoriable. With lots, product rows also get their lot IDs resolved here. The
    ''' lock-date check runs whether or not NegativeQtty is on.
    ''' </summary>
    Public Function Validate() As Boolean
        Dim validQtty As Boolean
        Dim currentProduct As CustomProductionRow
        Dim currentRowIndex As Integer
        If Not Me.m_config.NegativeQtty Then
            validQtty = True
            currentRowIndex = 0

            For Each currentProduct In Me.m_productsDataSet.CustomProduction.Rows
                If Not currentProduct.ItemName.Trim = String.Empty AndAlso currentProduct.ItemID > 0 Then
                    If currentProduct.Quantity = 0 Then
                        m_invalidData.RowIndex = currentRowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format( _
                                GetResource("strInvalidZeroQtty"), 
                                currentProduct.ItemName)
                        Return False
                    ElseIf currentProduct.Quantity < 0 Then
                        m_invalidData.RowIndex = currentRowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format( _
                            GetResource("strInvalidNegativeQtty"), 
                            currentProduct.ItemName)
                        Return False
                    Else
                        If Config.Lot Then
                            ' The result is an existing lot ID, 1 when the lot fields are all
                            ' empty, or the negative item ID when the lot does not exist yet,
                            ' which makes InsertNewLots create it during Save.
                            Dim lotID As Integer = Me.GetOperationLots(CType(currentProduct.GetChildRows("ProductionLots")(0), ProductionLotsRow))

                            If lotID <> currentProduct.LotID Then
                                currentProduct.LotID = lotID
                            End If
                        End If
                    End If
                End If
            Next

            For Each currentProduct In Me.m_materialsDataSet.CustomProduction.Rows
                If Not currentProduct.ItemName.Trim = String.Empty AndAlso currentProduct.ItemID > 0 Then
                    If currentProduct.Quantity = 0 Then
                        m_invalidData.RowIndex = currentRowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format( _
                                GetResource("strInvalidZeroQtty"), 
                                currentProduct.ItemName)
                        Return False
                    ElseIf currentProduct.Quantity < 0 Then
                        m_invalidData.RowIndex = currentRowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format( _
                            GetResource("strInvalidNegativeQtty"), 
                            currentProduct.ItemName)
                        Return False
                    Else
                        If Config.Lot Then
                            validQtty = Me.ValidateQttyFromStore(Me.m_locationID, _
                                currentProduct.ItemID, currentProduct.Quantity, currentProduct.Price, currentProduct.LotName, currentProduct.LotID)
                        Else
                            validQtty = Me.ValidateQttyFromStore(Me.m_locationID, _
                                currentProduct.ItemID, currentProduct.Quantity)
                        End If

                        ' A shortage is accepted for non-inventoriable items, whose stock
                        ' UpdateStore never changes.
                        If Not validQtty Then
                            validQtty = IsNonInventoriableItem(currentProduct.ItemType)
                        End If

                        If Not validQtty Then
                            m_invalidData.RowIndex = currentRowIndex
                            m_invalidData.ColumnName = "Quantity"

                            If Config.Lot Then
                                m_invalidData.Message = String.Format( _
                                    GetResource("strInvalidEnoughQttyLots"), _
                                    currentProduct.ItemName, currentProduct.LotName)
                            Else
                                m_invalidData.Message = String.Format( _
                                    GetResource("strInvalidEnoughQtty"), _
                                    currentProduct.ItemName)
                            End If

                            Return False
                        End If
                    End If
                End If
                currentRowIndex += 1
            Next
        End If

        ' DateTime.Compare below zero means the document date is earlier than the lock date, which
        ' is refused in any lock mode other than None.
        If Not Config.OperationsLockMode = Setup.Configuration.EnumLockModes.None AndAlso DateTime.Compare(m_docDate, Config.GetOperationsLockDate()) < 0 Then
            m_invalidData.RowIndex = 0
            m_invalidData.ColumnName = "ItemName"
            m_invalidData.Message = GetResource("strNewOperationPeriodWarning")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Finds the lots row matching a document row's serial number, location and dates. A missing
    ''' date must be NULL in the table, not merely unequal. Dates pass through ToShortDateString,
    ''' IsDate and CDate, so only the date part is compared, parsed in the current culture.
    ''' </summary>
    Private Function GetOperationLots(ByVal lotRow As ProductionLotsRow) As Integer
        Dim existingLotID As Integer
        Dim lotSerialNo As String
        Dim lotLocation As String
        Dim lotEndDate As String
        Dim lotProductionDate As String

        If lotRow.SerialNo Is DBNull.Value Then
            lotSerialNo = " "
        Else
            lotSerialNo = lotRow.SerialNo
        End If
        If lotRow.EndDate = Date.MinValue Then
            lotEndDate = Nothing
        Else
            lotEndDate = lotRow.EndDate.ToShortDateString()
        End If
        If lotRow.ProductionDate = Date.MinValue Then
            lotProductionDate = Nothing
        Else
            lotProductionDate = lotRow.ProductionDate.ToShortDateString()
        End If
        If lotRow.Location Is DBNull.Value Then
            lotLocation = " "
        Else
            lotLocation = lotRow.Location
        End If

        ' A lot counts as given when any of serial number, location or either date is filled in;
        ' blanks and single spaces count as empty.
        If Not lotSerialNo.Trim = String.Empty _
            OrElse Not lotEndDate = Nothing _
            OrElse Not lotProductionDate = Nothing _
            OrElse Not lotLocation.Trim = String.Empty Then

            'Retrieve the ID of the Lot from the lots table
            Dim sqlLotIDQuery As String
            sqlLotIDQuery = "SELECT ID FROM lots"

            Dim parameters() As Object
            Dim condition As String
            ' Four query shapes cover the two dates being present or absent; the parameter arrays
            ' hold only the values the chosen WHERE clause uses.
            If IsDate(lotEndDate) AndAlso IsDate(lotProductionDate) Then
                condition = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate = ? AND Location = ?"
                parameters = New Object() {lotSerialNo, CDate(lotEndDate), CDate(lotProductionDate), lotLocation}
            ElseIf IsDate(lotEndDate) Then
                condition = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate IS NULL AND Location = ?"
                parameters = New Object() {lotSerialNo, CDate(lotEndDate), lotLocation}
            ElseIf IsDate(lotProductionDate) Then
                condition = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate = ? AND Location = ?"
                parameters = New Object() {lotSerialNo, CDate(lotProductionDate), lotLocation}
            Else
                condition = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate IS NULL AND Location = ?"
                parameters = New Object() {lotSerialNo, lotLocation}
            End If
            sqlLotIDQuery &= condition

            Dim sqlLotIDResult As Object = m_dbApplication.ExecuteScalar(sqlLotIDQuery, parameters)

            ' No matching lot comes back as Nothing.
            If Not sqlLotIDResult Is Nothing Then
                existingLotID = CInt(sqlLotIDResult)
            Else
                ' E.g. item 57 gives -57; as item IDs are positive the result is at most -1, the
                ' marker InsertNewLots checks for.
                Return lotRow.ItemID * (-1)
            End If
        Else
            ' With no lot data at all, the row is given lot ID 1.
            existingLotID = 1
        End If
        Return existingLotID
    End Function

#End Region

#Region "DatabaseOperations"

    ''' <summary>
    ''' Saves the document in one transaction: number it, insert material operations, then for each
    ''' product create any new lot, update prices and insert its operation, then move stock.
    ''' UpdatePrices must run before UpdateStore so average costing sees stock from before the
    ''' production. InsertNewLots must run before the product's operation and store rows so they
    ''' carry the real lot ID. Any exception rolls back and is rethrown.
    ''' </summary>
    Public Sub Save()
        Try
            m_dbApplication.BeginTransaction()

            ' Get next document number
            m_docNumber = GetNextAcct()

            ' Get the next SrcDocID
            m_srcDocID = GetNextSrcDocID()

            Dim rowCustomProduction As CustomProductionRow
            Dim productIndex As Integer

            ' Save the data
            For productIndex = 0 To m_materialsDataSet.CustomProduction.Rows.Count - 1
                rowCustomProduction = m_materialsDataSet.CustomProduction.Rows(productIndex)

                If Not rowCustomProduction.ItemName.Trim = String.Empty Then
                    If rowCustomProduction.ItemID > 0 Then
                        InsertOperationData(CType(m_materialsDataSet.CustomProduction.Rows(productIndex), CustomProductionRow), _
                                            TOperType.ComplexProduction, -1)
                    End If
                End If
            Next

            For productIndex = 0 To m_productsDataSet.CustomProduction.Rows.Count - 1
                rowCustomProduction = m_productsDataSet.CustomProduction.Rows(productIndex)

                ' Called for every product row, including blank ones; it acts only when lots are
                ' on and the row's LotID is -1 or lower.
                InsertNewLots(rowCustomProduction)

                If Not rowCustomProduction.ItemName.Trim = String.Empty Then
                    If rowCustomProduction.ItemID > 0 Then
                        UpdatePrices(CType(m_productsDataSet.CustomProduction.Rows(productIndex), CustomProductionRow))
                        InsertOperationData(CType(m_productsDataSet.CustomProduction.Rows(productIndex), CustomProductionRow), _
                                            TOperType.ComplexProductionOut, 1)
                    End If
                End If
            Next

            ' Store changes come after all operation inserts; a shortage or concurrency failure
            ' here throws and undoes the inserts through the rollback below.
            UpdateStore(m_materialsDataSet.CustomProduction, -1)
            UpdateStore(m_productsDataSet.CustomProduction, 1)

            ' Zero-quantity rows left by the lot consolidation in UpdateQttyInStore are removed in
            ' the same transaction.
            If Config.Lot Then
                DeleteEmptyLots()
            End If

            m_dbApplication.CommitTransaction()
        Catch exDBConn As DatabaseConnectionException
            m_dbApplication.RollBackTransaction()
            Throw exDBConn
        Catch exDBSPace As DatabaseNoSpaceException
            m_dbApplication.RollBackTransaction()
            Throw exDBSPace
        Catch exDBCorr As DatabaseCorruptedException
            m_dbApplication.RollBackTransaction()
            Throw exDBCorr
        Catch exRepl As ReplicationIdentityRangeException
            m_dbApplication.RollBackTransaction()
            Throw exRepl
        Catch exDBTrig As DatabaseTriggerMessageException
            m_dbApplication.RollBackTransaction()
            Throw exDBTrig
        Catch ex As Exception
            m_dbApplication.RollBackTransaction()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Gives a product row a real lot ID when Validate marked it as new with a negative value. An
    ''' existing lots row with the same serial number, dates and location is reused; otherwise a new
    ''' lot is inserted and its identity taken.
    ''' </summary>
    Private Sub InsertNewLots(ByVal rowCustomProduction As CustomProductionRow)
        Dim sqlText As String
        If Me.Config.Lot Then
            If rowCustomProduction.LotID <= -1 Then
                Dim lotID As Integer
                Dim prodLotsrow = CType(rowCustomProduction.GetChildRows("ProductionLots")(0), ProductionLotsRow)

                Dim lotSerialNo As String
                Dim lotLocation As String
                Dim lotEndDate As String
                Dim lotProductionDate As String

                If prodLotsrow.SerialNo Is DBNull.Value Then
                    lotSerialNo = " "
                Else
                    lotSerialNo = prodLotsrow.SerialNo
                End If
                If prodLotsrow.EndDate = Date.MinValue Then
                    lotEndDate = Nothing
                Else
                    lotEndDate = prodLotsrow.EndDate.ToShortDateString()
                End If
                If prodLotsrow.ProductionDate = Date.MinValue Then
                    lotProductionDate = Nothing
                Else
                    lotProductionDate = prodLotsrow.ProductionDate.ToShortDateString()
                End If
                If prodLotsrow.Location Is DBNull.Value Then
                    lotLocation = " "
                Else
                    lotLocation = prodLotsrow.Location
                End If


                'Retrieve the ID of the Lot from the lots table
                Dim sqlLotIDQuery As String
                sqlLotIDQuery = "SELECT ID FROM lots"
                ' Two parameter sets: the lookup leaves out missing dates because it tests them
                ' with IS NULL, while the insert always needs four values and passes Nothing for a
                ' missing date.
                Dim parameters(), params2() As Object
                Dim condition As String
                If IsDate(lotEndDate) AndAlso IsDate(lotProductionDate) Then
                    condition = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate = ? AND Location = ?"
                    parameters = New Object() {lotSerialNo, CDate(lotEndDate), CDate(lotProductionDate), lotLocation}
                    params2 = New Object() {lotSerialNo, CDate(lotEndDate), CDate(lotProductionDate), lotLocation}
                ElseIf IsDate(lotEndDate) Then
                    condition = " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate IS NULL AND Location = ?"
                    parameters = New Object() {lotSerialNo, CDate(lotEndDate), lotLocation}
                    params2 = New Object() {lotSerialNo, CDate(lotEndDate), Nothing, lotLocation}
                ElseIf IsDate(lotProductionDate) Then
                    condition = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate = ? AND Location = ?"
                    parameters = New Object() {lotSerialNo, CDate(lotProductionDate), lotLocation}
                    params2 = New Object() {lotSerialNo, Nothing, CDate(lotProductionDate), lotLocation}
                Else
                    condition = " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate IS NULL AND Location = ?"
                    parameters = New Object() {lotSerialNo, lotLocation}
                    params2 = New Object() {lotSerialNo, Nothing, Nothing, lotLocation}
                End If
                sqlLotIDQuery &= condition
                Dim sqlLotIDResult As Object = m_dbApplication.ExecuteScalar(sqlLotIDQuery, parameters)

                If Not sqlLotIDResult Is Nothing Then
                    lotID = CInt(sqlLotIDResult)
                Else
                    ' Insert new lot 
                    sqlText = "INSERT INTO lots (SerialNo, EndDate, ProductionDate, Location) " & _
                              "VALUES (?, ?, ?, ?)"
                    m_dbApplication.ExecuteNonQuery(sqlText, params2)

                    ' Reads back the identity just generated for the lots table inside the same
                    ' transaction.
                    lotID = m_dbApplication.Identity("lots")
                End If

                ' Update the item row
                rowCustomProduction.LotID = lotID
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets location and operator together from a locked object and the active user, reading both
    ''' names from the replication database.
    ''' </summary>
    Public Sub FillOperatorAndLocation(ByVal lockedObjectID As Integer, ByVal activeUserID As Integer)
        Dim sqlText As String
        Dim sqlParams() As Object
        Dim lockedObjectName As String
        Dim operatorName As String

        sqlText = "SELECT Name FROM objects WHERE ID = ?"
        sqlParams = New Object() {lockedObjectID}
        lockedObjectName = CStr(Me.m_dbReplication.ExecuteScalar(sqlText, sqlParams))

        sqlText = "SELECT Name FROM users WHERE ID = ?"
        sqlParams = New Object() {activeUserID}
        operatorName = CStr(Me.m_dbReplication.ExecuteScalar(sqlText, sqlParams))

        m_locationID = lockedObjectID
        m_locationName = lockedObjectName
        m_operatorID = activeUserID
        m_operatorName = operatorName
    End Sub

    ''' <summary>
    ''' Sets only the operator, leaving the location as it is.
    ''' </summary>
    Public Sub FillOperator(ByVal currentUserID As Integer)
        Dim sqlText As String
        Dim sqlParams() As Object
        Dim operatorName As String

        sqlText = "SELECT Name FROM users WHERE ID = ?"
        sqlParams = New Object() {currentUserID}
        operatorName = CStr(Me.m_dbReplication.ExecuteScalar(sqlText, sqlParams))

        m_operatorID = currentUserID
        m_operatorName = operatorName
    End Sub

    ''' <summary>
    ''' Prepares the object for the next document. Lock mode Off resets location and operator, Set
    ''' resets only the location, and ReadOnly keeps both. The note survives when MaintainNote is
    ''' on. The lots working table is emptied only when lots are enabled. Row numbering is reset
    ''' before the empty rows are added, so each list starts again from RowNumber 1.
    ''' </summary>
    Public Sub ClearOperation()
        Select Case operatorLock
            Case OperatorLockMode.OperatorLockOff
                m_locationID = 0
                OperatorID = 0
            Case OperatorLockMode.OperatorLockSet
                m_locationID = 0
        End Select

        Me.m_docNumber = 0

        If Not MaintainNote Then
            DocNote = String.Empty
        End If

        Me.m_materialsDataSet.CustomProduction.Clear()
        Me.m_productsDataSet.CustomProduction.Clear()
        Me.m_materialsDataSet.ProductionLots.Clear()
        Me.m_productsDataSet.ProductionLots.Clear()

        If Config.Lot Then
            Me.m_lotsInOperationTable.Clear()
        End If
        ResetAutoIncrementColumn()

        ' Add empty row when the operation is cleared
        Me.m_materialsDataSet.CustomProduction.AddEmptyCustomProductionRow()
        Me.m_productsDataSet.CustomProduction.AddEmptyCustomProductionRow()
        Me.m_materialsDataSet.ProductionLots.AddEmptyProductionLotsRow()
        Me.m_productsDataSet.ProductionLots.AddEmptyProductionLotsRow()
    End Sub

End Class
End Namespace
