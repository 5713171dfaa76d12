' Builds an in-memory data set for a production document with two tables: item lines, whose Amount
' is Quantity times Price, and lot details linked to those lines by the pair RowNumber and ItemID.
' The line table raises TotalAmountChanged with the sum of Amount in three cases: after its Add or
' Insert helpers run, and after Quantity, Price or LotName changes on a row. Each table builds its
' own row subclass through NewRowFromBuilder, so NewRow results and the indexers can be cast
' straight to that type. The data set creates and adds both tables before it defines the relation
' between them.
Imports System.Data
Imports Telbebex.Common
Namespace Operations
''' <summary>
''' Holds the item lines of a production document and reports their total Amount through the
''' TotalAmountChanged event.
''' </summary>
Public Class CustomProductionTable
  Inherits DataTable
#Region "DataColumns and it's Properties"

  ''' <summary>
  ''' These fields are filled once by InitColumns and handed out by the read-only column properties
  ''' below.
  ''' </summary>
  Private columnRowNumber As DataColumn
  Private columnItemID As DataColumn
  Private columnOriginalItemName As DataColumn
  Private columnItemName As DataColumn
  Private columnQuantity As DataColumn
  Private columnItemType As DataColumn
  Private columnPrice As DataColumn
  Private columnPriceOut As DataColumn
  Private columnVATValue As DataColumn
  Private columnLotID As DataColumn
  Private columnLotName As DataColumn
  Private columnAmount As DataColumn
  Private columnNote As DataColumn

  ''' <summary>
  ''' Carries the sum of the Amount column over all rows, as computed by GetColumnTotal with an
  ''' empty filter.
  ''' </summary>
  Public Event TotalAmountChanged(ByVal e As TotalAmountEventArgs)

#End Region

  Public Sub New()
    TableName = "CustomProduction"
    InitColumns()
  End Sub

  ''' <summary>
  ''' Columns are added in the order that the ItemArray literals in AddCustomProductionRow and
  ''' InsertCustomProductionRow rely on, so reordering these calls shifts which value lands in which
  ''' column.
  ''' </summary>
  Private Sub InitColumns()
    ' RowNumber counts up from 1 in steps of 1 by insertion, so the third row added gets 3
    ' wherever it sits in Rows.
    columnRowNumber = New DataColumn("RowNumber", GetType(Integer))
    columnRowNumber.AutoIncrement = True
    columnRowNumber.AutoIncrementSeed = 1
    columnRowNumber.AutoIncrementStep = 1
    Columns.Add(columnRowNumber)

    columnItemID = New DataColumn("ItemID", GetType(System.Int32))
    columnItemID.DefaultValue = 0
    Columns.Add(columnItemID)

    columnOriginalItemName = New DataColumn("OriginalItemName", GetType(String))
    columnOriginalItemName.DefaultValue = String.Empty
    Columns.Add(columnOriginalItemName)

    columnItemName = New DataColumn("ItemName", GetType(String))
    Columns.Add(columnItemName)

    columnQuantity = New DataColumn("Quantity", GetType(Double))
    columnQuantity.DefaultValue = 0
    Columns.Add(columnQuantity)

    columnPrice = New DataColumn("Price", GetType(Double))
    columnPrice.DefaultValue = 0
    Columns.Add(columnPrice)

    columnPriceOut = New DataColumn("PriceOut", GetType(Double))
    columnPriceOut.DefaultValue = 0
    Columns.Add(columnPriceOut)

    columnVATValue = New DataColumn("VATValue", GetType(Double))
    columnVATValue.DefaultValue = 0
    Columns.Add(columnVATValue)

    columnLotID = New DataColumn("LotID", GetType(System.Int32))
    ' A lot ID that is not set defaults to 1, not 0 as ItemID does.
    columnLotID.DefaultValue = 1
    Columns.Add(columnLotID)

    columnLotName = New DataColumn("LotName", GetType(String))
    columnLotName.DefaultValue = String.Empty
    Columns.Add(columnLotName)

    ' Amount is an expression column and can't be written directly; a row with Quantity 3 and
    ' Price 2.5 reads Amount 7.5, and PriceOut and VATValue take no part in it.
    columnAmount = New DataColumn("Amount", GetType(Double), "Quantity * Price")
    Columns.Add(columnAmount)

    columnNote = New DataColumn("Note", GetType(String))
    columnNote.DefaultValue = ""
    Columns.Add(columnNote)

    ' ItemType is added last, so the ten-value ItemArray literals never reach it and every row
    ' added through them keeps the Standard default.
    columnItemType = New DataColumn("ItemType", GetType(CommonModule.GoodType))
    columnItemType.DefaultValue = CommonModule.GoodType.Standard
    Columns.Add(columnItemType)

  End Sub

#Region "Table Columns"
  Public ReadOnly Property RowNumberColumn() As DataColumn
    Get
      Return columnRowNumber
    End Get
  End Property

  Public ReadOnly Property ItemIDColumn() As DataColumn
    Get
      Return columnItemID
    End Get
  End Property

  Public ReadOnly Property OriginalItemNameColumn() As DataColumn
    Get
      Return columnOriginalItemName
    End Get
  End Property

  Public ReadOnly Property ItemNameColumn() As DataColumn
    Get
      Return columnItemName
    End Get
  End Property

  Public ReadOnly Property QuantityColumn() As DataColumn
    Get
      Return columnQuantity
    End Get
  End Property

  Public ReadOnly Property PriceColumn() As DataColumn
    Get
      Return columnPrice
    End Get
  End Property

  Public ReadOnly Property PriceOutColumn() As DataColumn
    Get
      Return columnPriceOut
    End Get
  End Property

  Public ReadOnly Property VATValueColumn() As DataColumn
    Get
      Return columnVATValue
    End Get
  End Property

  Public ReadOnly Property LotIDColumn() As DataColumn
    Get
      Return columnLotID
    End Get
  End Property

  Public ReadOnly Property LotNameColumn() As DataColumn
    Get
      Return columnLotName
    End Get
  End Property

  Public ReadOnly Property AmountColumn() As DataColumn
    Get
      Return columnAmount
    End Get
  End Property

  Public ReadOnly Property NoteColumn() As DataColumn
    Get
      Return columnNote
    End Get
  End Property

  Public ReadOnly Property ItemType() As DataColumn
    Get
      Return columnItemType
    End Get
  End Property

#End Region

#Region "AddNewRow"

  ''' <summary>
  ''' The cast succeeds because NewRowFromBuilder makes every new row a CustomProductionRow.
  ''' </summary>
  Public Function NewCustomProductionRow() As CustomProductionRow
    Return DirectCast(NewRow(), CustomProductionRow)
  End Function

  ''' <summary>
  ''' The row keeps all column defaults, and no TotalAmountChanged is raised here.
  ''' </summary>
  Public Function AddEmptyCustomProductionRow() As CustomProductionRow
    Dim row As CustomProductionRow = NewCustomProductionRow()
    Rows.Add(row)
    Return (row)
  End Function

  ''' <summary>
  ''' Adds a filled row at the end and then raises the new total.
  ''' </summary>
  Public Function AddCustomProductionRow(ByVal itemID As Integer, _
                                 ByVal itemName As String, _
                                 ByVal quantity As Double, _
                                 ByVal price As Double, priceOut as Double, VATValue as Double, _
                                 ByVal lotID As Integer, _
                                 ByVal lotName As String) As CustomProductionRow
    Dim row As CustomProductionRow = NewCustomProductionRow()
    ' Nothing in the first slot leaves RowNumber to auto-increment; itemName fills both
    ' OriginalItemName and ItemName, and the columns after LotName keep their default or
    ' expression values.
    row.ItemArray = New Object() {Nothing, itemID, itemName, itemName, quantity, price, priceOut, VATValue, _
                                  lotID, lotName}

    Rows.Add(row)
    CalculateTotal()
    Return (row)

  End Function

  ''' <summary>
  ''' Same as AddCustomProductionRow, but the row is placed at index pos in Rows.
  ''' </summary>
  Public Function InsertCustomProductionRow(ByVal itemID As Integer, _
                                    ByVal itemName As String, _
                                    ByVal quantity As Double, _
                                    ByVal price As Double, priceOut As Double, VATValue as double, _
                                    ByVal lotID As Integer, _
                                    ByVal lotName As String, _
                                    ByVal pos As Integer) As CustomProductionRow

    Dim row As CustomProductionRow = DirectCast(NewRow(), CustomProductionRow)

    row.ItemArray = New Object() {Nothing, itemID, itemName, itemName, quantity, price, priceOut, VATValue, _
                                  lotID, lotName}

    ' RowNumber still comes from the auto-increment counter, so a row inserted at pos 0 after two
    ' earlier rows sits first but has RowNumber 3.
    Rows.InsertAt(row, pos)
    CalculateTotal()
    Return (row)
  End Function

#End Region

#Region "Calculate Total Values"

  ''' <summary>
  ''' Sums one column over the rows that match filter, using DataTable.Compute; an empty filter
  ''' takes every row.
  ''' </summary>
  Public Function GetColumnTotal(ByVal clmn As DataColumn, ByVal filter As String) As Double
    Dim o As Object
    o = Compute("SUM(" + clmn.ColumnName + ")", filter)
    ' Compute returns DBNull when no rows match, so an empty table yields 0 instead of a failed
    ' cast; rows with Amount 7.5 and 10 yield 17.5.
    If (Not (o) Is Nothing) AndAlso Not IsDBNull(o) Then
      Return (CType(o, Double))
    Else
      Return (0)
    End If
  End Function

  ''' <summary>
  ''' Subscribers get the full total over all rows, not the change since the last event.
  ''' </summary>
  Public Sub CalculateTotal()
    ' Agregate calculation
    ' Fire event
    RaiseEvent TotalAmountChanged(New TotalAmountEventArgs(GetColumnTotal(AmountColumn, String.Empty)))
  End Sub

#End Region

#Region "Indexer"
  ''' <summary>
  ''' Gives typed access by position in Rows, and it fails the same way Rows does for an index out
  ''' of range.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal index As Integer) As CustomProductionRow
    Get
      Return (DirectCast(Rows(index), CustomProductionRow))
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Every row this table creates goes through here, which is what makes the DirectCast calls in
  ''' this class valid.
  ''' </summary>
  Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
    Return (New CustomProductionRow(builder))
  End Function

  ''' <summary>
  ''' Keeps the reported total in step with edits made to existing rows.
  ''' </summary>
  Private Sub CustomProductionTable_ColumnChanged(ByVal sender As Object, _
                                          ByVal e As System.Data.DataColumnChangeEventArgs) Handles Me.ColumnChanged
    Select Case e.Column.ColumnName
      Case "Quantity", "Price", "LotName"
        ' EndEdit ends any pending edit on the row, so the new value is part of its current
        ' version before CalculateTotal sums Amount.
        e.Row.EndEdit()
        CalculateTotal()
    End Select
  End Sub

End Class

''' <summary>
''' Immutable payload of TotalAmountChanged, set only through the constructor.
''' </summary>
Public Class TotalAmountEventArgs
  Inherits EventArgs

  Sub New(ByVal totalAmount As Double)
    m_totalAmount = totalAmount
  End Sub

  Private m_totalAmount As Double
  Public ReadOnly Property TotalAmount() As Double
    Get
      Return (m_totalAmount)
    End Get
  End Property
End Class

''' <summary>
''' Holds serial number, dates and location for lots, one row per line of CustomProductionTable that
''' it is tied to by RowNumber and ItemID.
''' </summary>
Public Class ProductionLotsTable
  Inherits DataTable
#Region "DataColumns and it's Properties"

  Private columnRowNumber As DataColumn
  Private columnItemID As DataColumn
  Private columnSerialNo As DataColumn
  Private columnEndDate As DataColumn
  Private columnProductionDate As DataColumn
  Private columnLocation As DataColumn

#End Region

  Public Sub New()
    TableName = "ProductionLots"
    InitColumns()
  End Sub

  Private Sub InitColumns()
    columnRowNumber = New DataColumn("RowNumber", GetType(Integer))
    ' Unlike the line table, RowNumber here is not auto-incremented: it must be given to match a
    ' parent line, and it is 1 if left unset.
    columnRowNumber.DefaultValue = 1
    Columns.Add(columnRowNumber)

    columnItemID = New DataColumn("ItemID", GetType(System.Int32))
    columnItemID.DefaultValue = 0
    Columns.Add(columnItemID)

    columnSerialNo = New DataColumn("SerialNo", GetType(String))
    Columns.Add(columnSerialNo)

    columnEndDate = New DataColumn("EndDate", GetType(System.DateTime))
    Columns.Add(columnEndDate)

    columnProductionDate = New DataColumn("ProductionDate", GetType(System.DateTime))
    Columns.Add(columnProductionDate)

    columnLocation = New DataColumn("Location", GetType(String))
    columnLocation.DefaultValue = String.Empty
    Columns.Add(columnLocation)
  End Sub

#Region "Table Columns"
  Public ReadOnly Property RowNumberColumn() As DataColumn
    Get
      Return columnRowNumber
    End Get
  End Property

  Public ReadOnly Property ItemIDColumn() As DataColumn
    Get
      Return columnItemID
    End Get
  End Property

  Public ReadOnly Property SerialNoColumn() As DataColumn
    Get
      Return columnSerialNo
    End Get
  End Property

  Public ReadOnly Property EndDateColumn() As DataColumn
    Get
      Return columnEndDate
    End Get
  End Property

  Public ReadOnly Property ProductionDateColumn() As DataColumn
    Get
      Return columnProductionDate
    End Get
  End Property

  Public ReadOnly Property LocationColumn() As DataColumn
    Get
      Return columnLocation
    End Get
  End Property

#End Region

#Region "AddNewRow"

  Public Function NewProductionLotsRow() As ProductionLotsRow
    Return DirectCast(NewRow(), ProductionLotsRow)
  End Function

  Public Function AddEmptyProductionLotsRow() As ProductionLotsRow
    Dim row As ProductionLotsRow = NewProductionLotsRow()
    Rows.Add(row)
    Return (row)
  End Function

  ''' <summary>
  ''' The six values follow the column order in InitColumns, and rowNumber together with itemID
  ''' picks the parent line through the ProductionLots relation.
  ''' </summary>
  Public Function AddProductionLotsRow(ByVal rowNumber As Integer, ByVal itemID As Integer, ByVal serialNo As String, ByVal endDate As System.DateTime, ByVal productionDate As System.DateTime, ByVal location As String) As ProductionLotsRow
    Dim row As ProductionLotsRow = NewProductionLotsRow()
    row.ItemArray = New Object() {rowNumber, itemID, serialNo, endDate, productionDate, location}
    Rows.Add(row)
    Return (row)
  End Function

  ''' <summary>
  ''' Same as AddProductionLotsRow, but the row is placed at index pos; pos changes only its
  ''' position, not which parent line it belongs to.
  ''' </summary>
  Public Function InsertProductionLotsRow(ByVal rowNumber As Integer, ByVal itemID As Integer, ByVal serialNo As String, ByVal endDate As System.DateTime, ByVal productionDate As System.DateTime, ByVal location As String, ByVal pos As Integer) As ProductionLotsRow

    Dim row As ProductionLotsRow = NewProductionLotsRow()
    row.ItemArray = New Object() {rowNumber, itemID, serialNo, endDate, productionDate, location}
    Rows.InsertAt(row, pos)
    Return (row)
  End Function

#End Region

#Region "Indexer"

  Default Public ReadOnly Property Item(ByVal index As Integer) As ProductionLotsRow
    Get
      Return (DirectCast(Rows(index), ProductionLotsRow))
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Every row this table creates goes through here, so NewProductionLotsRow and the indexer can
  ''' cast rows directly.
  ''' </summary>
  Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
    Return (New ProductionLotsRow(builder))
  End Function

End Class

''' <summary>
''' Typed data set that owns one CustomProductionTable and one ProductionLotsTable and ties them
''' together with the relation named ProductionLots.
''' </summary>
Public Class CustomProductionDataSet
  Inherits DataSet
#Region "Class Member Declarations"

  Private tableCustomProduction As CustomProductionTable
  Private tableProductionLots As ProductionLotsTable

#End Region

  Public Sub New()
    InitTables()
  End Sub

#Region "Init Tables"
  ''' <summary>
  ''' Both tables must be in Tables before Relations.Add, since the relation's columns have to
  ''' belong to this data set; with EnforceConstraints off, the parent key (RowNumber, ItemID) is
  ''' not checked as unique and lot rows are not checked for a matching parent line.
  ''' </summary>
  Private Sub InitTables()
    ' Init this typed data set
    DataSetName = "CustomProduction"
    ' Tuning performance
    EnforceConstraints = False
    ' Table CustomProduction
    tableCustomProduction = New CustomProductionTable
    Tables.Add(tableCustomProduction)

    
    ' Table ProductionLots
    tableProductionLots = New ProductionLotsTable
    Tables.Add(tableProductionLots)

    ' Indices and constraints
    Relations.Add("ProductionLots", _
                  New DataColumn() {tableCustomProduction.RowNumberColumn, tableCustomProduction.ItemIDColumn}, _
                  New DataColumn() {tableProductionLots.RowNumberColumn, tableProductionLots.ItemIDColumn})
  End Sub

#End Region

#Region "Properties"

  ''' <summary>
  ''' Returns the same table instance that InitTables created and added, for the life of the data
  ''' set.
  ''' </summary>
  Public ReadOnly Property CustomProduction() As CustomProductionTable
    Get
      Return (tableCustomProduction)
    End Get
  End Property

  Public ReadOnly Property ProductionLots() As ProductionLotsTable
    Get
      Return (tableProductionLots)
    End Get
  End Property

#End Region

End Class
End Namespace
