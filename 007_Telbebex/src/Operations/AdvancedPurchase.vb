' Implements a purchase document in which each line can be driven either by a unit purchase price
' or by a typed line total (DisplaySum). It keeps the net price, gross price, sale price and
' markup percent in step with each other. The operation table's column-changed handler is the hub:
' each edit writes the columns that depend on it, and the reentrancy flags stop those writes from
' bouncing back. Expression columns derive DisplaySumEx from the prices and PriceInEx from the
' entered total, so the handler only copies between them. FillQuantity turns each row into queued
' store-quantity adjustments, reversing old lots or stores on edits. When editing, UpdatePrices
' writes the edited sale price back to the goods table, and Cyprus gets its own validation rules.
#Region " Option Strict and Option Explicit "
Option Strict On
Option Explicit On
#End Region

#Region " Imports "
Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports System.Collections.Generic
Imports System.Data
Imports Telbebex.Resources
#End Region

Namespace Operations
Public Class AdvancedPurchase
    Inherits Delivery

#Region " Declarations "
    ''' <summary>
    ''' Reentrancy guards for OperationTable_OnColumnChanged. Writing a column from inside the
    ''' handler raises the handler again synchronously, so each flag marks which kind of update is
    ''' in progress. The nested call then skips the step that would write back to the column that
    ''' started it. Each flag is set just before a dependent write and cleared right after it.
    ''' </summary>
    Private updatingPriceNoVATFlag As Boolean
    Private updatingPriceInFlag As Boolean
    Private updatingDisplaySumFlag As Boolean
    Private updatingPriceOutFlag As Boolean
    Private updatingAdditionPercentFlag As Boolean


#End Region

#Region " Constructor and destructors "

    ''' <summary>
    ''' Initializes a new instance of the <see cref="AdvancedPurchase" /> class.
    ''' </summary>
    '''<param name="dbApp">Database with transaction functionality.</param>
    '''<param name="dbRepl">Database with replication.</param>
    '''<param name="currentConfig">Current configuration from setup.</param>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration)
        MyBase.New(dbApp, dbRepl, currentConfig)
        m_operType = TOperType.otPurchase
        m_operSign = 1
        operOptions.PaintQtty = False
        operOptions.HasPayment = True
        operOptions.PurchasePriceMatters = True
        operOptions.ApplyPriceRules = True
        operOptions.IsAdvancedDelivery = True
        calculationPrice = "PriceIn"
        calculationVAT = "VatIn"
        ' DisplaySum is an editable input here rather than a derived total, because
        ' InitOperationTables removes its expression. The form repeats this setting.
        Me.OperationTable.Columns("DisplaySum").ReadOnly = False
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' These are the extra grid columns this operation shows. StoreQuantity is left out when the
    ''' configuration hides quantities in goods.
    ''' </summary>
    Public Overrides Function GetSpecificColumns() As String()
        If m_config.HideQuantityInGoods Then
            Return New String() {"PriceInNoVAT", "PriceIn", "LastPriceIn", "PriceOut", _
                                 "AdditionPercent", "Discount", "VATPercent", "SaleSum"}
        Else
            Return New String() {"StoreQuantity", "PriceInNoVAT", "PriceIn", "LastPriceIn", "PriceOut", _
                                 "AdditionPercent", "Discount", "VATPercent", "SaleSum"}
        End If
    End Function

    ''' <summary>
    ''' Initializes the operation tables.
    ''' </summary>
    Protected Overrides Sub InitOperationTables()
        ' The base columns must exist first, since the expressions added below refer to Quantity,
        ' Discount, PriceOut and DisplaySum.
        MyBase.InitOperationTables()

        Dim dc As New DataColumn("PriceInNoVAT", GetType(Decimal))
        dc.DefaultValue = 0
        OperationTable.Columns.Add(dc)
        dc = New DataColumn("LastPriceIn", GetType(Decimal))
        dc.DefaultValue = 0
        OperationTable.Columns.Add(dc)
        dc = New DataColumn("AdditionPercent", GetType(Decimal))
        dc.DefaultValue = 0
        OperationTable.Columns.Add(dc)
        dc = New DataColumn("VATPercent", GetType(Double))
        dc.DefaultValue = 0
        OperationTable.Columns.Add(dc)
        dc = New DataColumn("SaleSum", GetType(Decimal))
        ' SaleSum is the line value at the sale price, and the table recalculates it whenever
        ' Quantity or PriceOut changes.
        dc.Expression = GetSaleSumExpression()
        OperationTable.Columns.Add(dc)
        ' DisplaySumEx holds the total derived from the prices, using the expression from
        ' GetExpressionDisplaySum. PriceInEx below derives the unit price back from the entered
        ' DisplaySum, and the change handler copies between these and the stored columns.
        dc = New DataColumn("DisplaySumEx", GetType(Decimal))
        dc.Expression = Me.GetExpressionDisplaySum()
        OperationTable.Columns.Add(dc)
        dc = New DataColumn("PriceInEx", GetType(Decimal))
        dc.Expression = Me.GetExpressionPriceIn()
        OperationTable.Columns.Add(dc)
        ' DisplaySum becomes a plain stored value that is never null and defaults to 0, so the
        ' user can type a total. An expression column could not be written. Its computed
        ' counterpart now lives in DisplaySumEx.
        OperationTable.Columns("DisplaySum").Expression = Nothing
        OperationTable.Columns("DisplaySum").AllowDBNull = False
        OperationTable.Columns("DisplaySum").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Returns the columns that are read only.
    ''' </summary>
    ''' <returns>String with the columns that are read only.</returns>
    Public Overrides Function GetReadOnlyColumns() As String()
        ' Derived or informational columns are never editable. PriceOut is added only when the
        ' configuration forbids changing sale prices.
        Dim readOnlyColumns As New List(Of String)
        readOnlyColumns.AddRange(New String() {"Code", "Barcode1", "Catalog1", _
                                    "RowNumber", "SaleSum", "LastPriceIn", _
                                    "StoreQuantity", "VATPercent"})
        If Not m_config.AllowChangeSalePrice Then
            readOnlyColumns.Add("PriceOut")
        End If
        Return readOnlyColumns.ToArray()
    End Function

    ''' <summary>
    ''' Gets the specific context menu column.
    ''' </summary>
    ''' <returns>Dictionary, containing the data for specific context menu when working with columns.</returns>
    Public Overrides Function GetSpecificContextMenuColumn() As Dictionary(Of Configuration.TAdditionalColumns, String)
        ' These are the labels for the additional columns offered in the context menu. The keys
        ' match the two values returned by GetSpecificAdditionalColumn.
        Dim dReturn As New Dictionary(Of Configuration.TAdditionalColumns, String)
        dReturn.Add(Configuration.TAdditionalColumns.acStdQuantity, GetResourceString("strStoreQtty"))
        dReturn.Add(Configuration.TAdditionalColumns.acStdVATPercent, GetResourceString("strVAT"))
        Return dReturn
    End Function

    ''' <summary>
    ''' Gets the specific additional column.
    ''' </summary>
    ''' <returns>Array of column types.</returns>
    Public Overrides Function GetSpecificAdditionalColumn() As Configuration.TAdditionalColumns()
        Return New Configuration.TAdditionalColumns() {Configuration.TAdditionalColumns.acStdQuantity, Configuration.TAdditionalColumns.acStdVATPercent}
    End Function

    ''' <summary>
    ''' Gets the expression for calcalating the PriceIn.
    ''' </summary>
    ''' <returns>String containing the expression.</returns>
    Protected Function GetExpressionPriceIn() As String
        ' PriceInEx inverts the DisplaySum formula of the active discount mode, so an entered line
        ' total gives back a unit price. The IIF guards return 0 instead of dividing by zero.
        Dim expression As String
        Select Case Me.discountMode
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                ' Example: DisplaySum 90, Quantity 2 and Discount 10 give 9000 / (2 * 90) = 50,
                ' which FillSpecificDataInOperationRow turns back into 2 * (50 - 5) = 90. A
                ' Discount of 100 would make the divisor zero, hence the extra guard.
                expression = "IIF(Quantity = 0 OR Discount = 100, 0, (DisplaySum * 100) / (Quantity * (100 - Discount)))"
            Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                ' Example: DisplaySum 100, Quantity 2 and Discount 10 give 100 * 110 / 200 = 55.
                ' The matching forward formula removes 55 * 10 / 110 = 5 per unit, giving 2 * 50 =
                ' 100.
                expression = "IIF(Quantity = 0, 0, (DisplaySum * (100 + Discount)) / (Quantity * 100))"
            Case Else
                ' In other discount modes the unit price is simply total over quantity, e.g. 100 /
                ' 4 = 25.
                expression = "IIF(Quantity = 0, 0, DisplaySum / Quantity)"
        End Select
        Return expression
    End Function

    ''' <summary>
    ''' Raises the operation table on column changed.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="DataColumnChangeEventArgs" /> instance containing the event data.</param>
    Protected Overrides Sub OperationTable_OnColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Attached rows are always handled. A detached row is handled only for PriceIn and
        ' DisplaySum, so those two stay in sync even before the row is added.
        If e.Row.RowState <> DataRowState.Detached OrElse (e.Column.ColumnName = "PriceIn" Or e.Column.ColumnName = "DisplaySum") Then
            Select Case e.Column.ColumnName
                Case "PriceInNoVAT"
                    ' When PriceIn is driving this change, the net price was just derived from it,
                    ' so it must not recompute PriceIn.
                    If updatingPriceInFlag Then Exit Select
                    updatingPriceNoVATFlag = True
                    If IsVATIncluded Then
                        ' VATValue is used as a fraction: net 10 with VATValue 0.2 gives PriceIn
                        ' 12. Setting PriceIn re-enters the handler, where updatingPriceNoVATFlag
                        ' stops the reverse conversion but AdditionPercent is still refreshed.
                        e.Row("PriceIn") = CDbl(e.Row("PriceInNoVAT")) * (1.0# + CDbl(e.Row("VATValue")))
                    Else
                        e.Row("PriceIn") = e.Row("PriceInNoVAT")
                    End If
                    ' The line total follows the new price unless the price change itself came
                    ' from an entered DisplaySum.
                    If Not updatingDisplaySumFlag Then
                        e.Row("DisplaySum") = If(e.Row.IsNull("DisplaySumEx"), 0, e.Row("DisplaySumEx"))
                    End If
                    updatingPriceNoVATFlag = False

                Case "PriceIn"
                    ' This is skipped when the net price is driving. Otherwise the net price is
                    ' derived by dividing out VAT (12 with VATValue 0.2 gives 10), and the nested
                    ' PriceInNoVAT call returns early because of updatingPriceInFlag.
                    If Not updatingPriceNoVATFlag Then
                        updatingPriceInFlag = True
                        If IsVATIncluded Then
                            e.Row("PriceInNoVAT") = CDbl(e.Row("PriceIn")) / (1.0# + CDbl(e.Row("VATValue")))
                        Else
                            e.Row("PriceInNoVAT") = e.Row("PriceIn")
                        End If
                        If Not updatingDisplaySumFlag Then
                            e.Row("DisplaySum") = If(e.Row.IsNull("DisplaySumEx"), 0, e.Row("DisplaySumEx"))
                        End If
                        updatingPriceInFlag = False
                    End If
                    ' This runs for every PriceIn change, whatever its source. The PriceOut flag
                    ' keeps the AdditionPercent branch from recomputing PriceOut, so the sale
                    ' price stays fixed and only the markup moves.
                    updatingPriceOutFlag = True
                    e.Row("AdditionPercent") = Me.GetAdditionPercentFromPrices(e.Row)
                    updatingPriceOutFlag = False
                Case "PriceOut"
                    ' A PriceOut write made by the AdditionPercent branch must not recompute the
                    ' percent it came from.
                    If updatingAdditionPercentFlag Then
                        Exit Select
                    End If
                    updatingPriceOutFlag = True
                    e.Row("AdditionPercent") = Me.GetAdditionPercentFromPrices(e.Row)
                    updatingPriceOutFlag = False
                Case "AdditionPercent"
                    ' A percent written from prices, by the PriceIn or PriceOut branch or by
                    ' FillSpecificDataInOperationRow, must not rewrite PriceOut.
                    If updatingPriceOutFlag Then
                        Exit Select
                    End If
                    updatingAdditionPercentFlag = True
                    e.Row("PriceOut") = Me.GetPriceOutFromAdditionPercent(e.Row)
                    updatingAdditionPercentFlag = False
                Case "DisplaySum"
                    If Not updatingDisplaySumFlag Then
                        ' Outside a DisplaySum-driven update, a null total or a zero quantity is
                        ' forced to 0. The nested event for that write stops at the guard below,
                        ' because the flag is still set.
                        If e.Row.IsNull("DisplaySum") OrElse CDbl(e.Row("Quantity")) = 0 Then
                            updatingDisplaySumFlag = True
                            e.Row("DisplaySum") = 0
                            updatingDisplaySumFlag = False
                        End If
                    End If
                    ' No price is derived while PriceIn is driving, for zero or negative
                    ' quantities, or for nested writes made under updatingDisplaySumFlag,
                    ' including the reset above.
                    If updatingPriceInFlag OrElse CDbl(e.Row("Quantity")) <= 0 OrElse updatingDisplaySumFlag Then
                        Exit Select
                    End If
                    updatingDisplaySumFlag = True
                    e.Row("PriceIn") = e.Row("PriceIn")
                    ' PriceInEx has already re-evaluated from the new DisplaySum, e.g. 100 over
                    ' quantity 4 gives 25 in the default mode. The nested PriceIn call updates the
                    ' net price and markup, but leaves DisplaySum alone because the flag is set.
                    e.Row("PriceIn") = If(e.Row.IsNull("PriceInEx"), 0, e.Row("PriceInEx"))
                    updatingDisplaySumFlag = False
                Case "Quantity", "Discount"
                    If Not updatingDisplaySumFlag Then
                        updatingDisplaySumFlag = True
                        ' Quantity and discount changes keep the unit price and recompute the
                        ' total from DisplaySumEx. The flag makes the nested DisplaySum call skip
                        ' deriving a new price.
                        e.Row("DisplaySum") = e.Row("DisplaySum")
                        e.Row("DisplaySum") = If(e.Row.IsNull("DisplaySumEx"), 0, e.Row("DisplaySumEx"))
                        updatingDisplaySumFlag = False
                    End If
                Case Else

            End Select
            ' This runs after each handled change, including every nested one, so one user edit
            ' commits the row and recalculates totals several times.
            e.Row.EndEdit()
            Me.CalculateTotal()
        End If
    End Sub

    ''' <summary>
    ''' Validations for the general data.
    ''' </summary>
    ''' <param name="rowIndex">Index of the row.</param>
    ''' <returns>Result of the validation.</returns>
    Protected Overrides Function GeneralValidation(ByVal rowIndex As Integer) As Boolean
        ' Only Cyprus uses the rules below; every other country keeps the base validation.
        If Config.Country <> TCountry.Cyprus Then
            Return MyBase.GeneralValidation(rowIndex)
        End If
        Dim rowData As DataRow = Me.OperationTable.Rows(rowIndex)
        'Variables for validation
        Dim discount As Double = CDbl(rowData.Item("Discount"))
        ' Validation
        Select Case m_operState
            ' Zero quantity is rejected only when creating, transforming or importing, so in Edit
            ' state a zero quantity passes. Negative quantities are not rejected by this check.
            Case TOperationState.New, TOperationState.Transformation, TOperationState.Import

                ' Quantity
                If CDbl(rowData.Item("Quantity")) = 0 Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Quantity"
                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidZeroQtty"), rowData.Item("Name"))
                    Return False
                End If

        End Select
        ' Discount
        If discount < -100 OrElse discount > 100 Then
            m_invalidData.RowIndex = rowIndex
            m_invalidData.ColumnName = "Discount"
            m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidDiscount"), rowData.Item("Name"))
            Return False
        ElseIf Math.Abs(discount) > maxDiscount Then
            m_invalidData.RowIndex = rowIndex
            m_invalidData.ColumnName = "Discount"
            m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidMaxDiscount"), rowData.Item("Name"))
            Return False
        Else
            ' A passing row clears the shared m_invalidData, so no earlier error message lingers.
            m_invalidData.RowIndex = -1
            m_invalidData.ColumnName = String.Empty
            m_invalidData.Message = String.Empty
            Return True
        End If

    End Function


    ''' <summary>
    ''' Validates and inserts data.
    ''' </summary>
    ''' <param name="rowData">Data for row.</param>
    ''' <returns>Result of the validation.</returns>
    Protected Overrides Function ValidateAndInsertData(ByVal rowData As OperationData) As Boolean
        ' For Cyprus, rows with zero quantity are dropped by returning False without filling
        ' m_invalidData.
        If Config.Country <> TCountry.Cyprus Then
            Return MyBase.ValidateAndInsertData(rowData)
        End If
        If rowData.Quantity <> 0 Then
            Me.InsertOperationData(rowData)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    '''  Updates the prices.
    ''' </summary>
    ''' <param name="rowIndex">Index of the row.</param>
    Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
        ' New, transformed and imported documents use the base price update. In Edit, only the
        ' chosen sale-price group of the good is rewritten, and other states do nothing.
        Select Case OperState
            Case TOperationState.New, TOperationState.Transformation, TOperationState.Import
                MyBase.UpdatePrices(rowIndex)
            Case TOperationState.Edit
                If Me.UpdateSalePrices Then

                    Dim goodID As Integer
                    Dim ratio As Double
                    Dim salePrice As Double
                    Dim priceGroup As String
                    Dim query As String

                    goodID = CInt(OperationTable.Rows(rowIndex).Item("GoodID"))
                    ratio = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
                    ' The row's sale price is divided by Ratio before it is stored: e.g. 12 with
                    ' ratio 6 stores 2.
                    salePrice = CDbl(OperationTable.Rows(rowIndex).Item("PriceOut"))
                    ' To get price for bulk form
                    salePrice = salePrice / ratio
                    ' The selected price group maps to its goods column, and an unrecognized value
                    ' falls back to PriceOut2. The column name comes only from this fixed list,
                    ' while the price and ID are passed as query parameters.
                    Select Case m_priceGroupToUpdate
                        Case GoodPriceGroup.PriceOut1
                            priceGroup = "PriceOut1"
                        Case GoodPriceGroup.PriceOut2
                            priceGroup = "PriceOut2"
                        Case GoodPriceGroup.PriceOut3
                            priceGroup = "PriceOut3"
                        Case GoodPriceGroup.PriceOut4
                            priceGroup = "PriceOut4"
                        Case GoodPriceGroup.PriceOut5
                            priceGroup = "PriceOut5"
                        Case GoodPriceGroup.PriceOut6
                            priceGroup = "PriceOut6"
                        Case GoodPriceGroup.PriceOut7
                            priceGroup = "PriceOut7"
                        Case GoodPriceGroup.PriceOut8
                            priceGroup = "PriceOut8"
                        Case GoodPriceGroup.PriceOut9
                            priceGroup = "PriceOut9"
                        Case GoodPriceGroup.PriceOut10
                            priceGroup = "PriceOut10"
                        Case Else
                            priceGroup = "PriceOut2"
                    End Select

                    query = "UPDATE goods SET " & priceGroup & " = ? WHERE ID = ?"
                    dbOperations.ExecuteNonQuery(query, salePrice, goodID)

                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills the quantity.
    ''' </summary>
    ''' <param name="rowIndex">Index of the row.</param>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        Dim originalQtty As Double
        Dim goodName As String
        Dim originalGoodName As String
        Dim quantityToBeUpdated As Double
        Dim goodID As Integer
        Dim originalGoodID As Integer
        Dim originalQtty1 As Double
        Dim qttyDocuments As Double
        Dim storeRow As operations.StoreRow
        Dim ratio As Double
        Dim priceIn As Double
        Dim originalPriceIn As Double
        Dim lotName As String
        Dim lotID As Integer
        Dim originalLotName As String
        Dim originalLotID As Integer
        Dim originalDiscount As Double
        Dim discount As Double
        Dim currencyRate As Double
        Dim state As DataRowState
        storeRow = New operations.StoreRow

        goodID = CInt(Me.OperationTable.Rows(rowIndex).Item("GoodID"))
        goodName = CStr(Me.OperationTable.Rows(rowIndex).Item("Name"))
        ratio = CDbl(OperationTable.Rows(rowIndex).Item("Ratio"))
        originalQtty = 0
        ' qttyDocuments is the row quantity in base units (Quantity * Ratio). StoreQuantity is
        ' passed unchanged as storeQtty on every queued row.
        qttyDocuments = CDbl(Me.OperationTable.Rows(rowIndex).Item("Quantity")) * ratio
        originalQtty1 = CDbl(Me.OperationTable.Rows(rowIndex).Item("StoreQuantity"))
        ' Without lots, a store adjustment is keyed by object and good. With lots, the lot name,
        ' lot ID and per-unit purchase price also distinguish entries.
        If Not Me.IsLotsActive Then
            state = Me.OperationTable.Rows(rowIndex).RowState
            Select Case state
                'Add row to return recalculated quantity in Documenting state
                Case DataRowState.Added
                    ' New rows add their whole quantity.
                    quantityToBeUpdated = qttyDocuments
                Case DataRowState.Modified
                    originalGoodID = CInt(Me.OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                    originalGoodName = CStr(Me.OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                    originalQtty = CDbl(Me.OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original)) * CDbl(Me.OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    If m_operState = TOperationState.Edit Then
                        ' If the store or the good changed, the old quantity is first taken back
                        ' from the original store and good. The full new quantity is then added by
                        ' the row queued below.
                        If (Not Me.originalObjectID = Me.ObjectID) OrElse (goodID <> originalGoodID) Then
                            storeRow.rowIndex = rowIndex
                            storeRow.objectID = Me.originalObjectID
                            storeRow.goodID = originalGoodID
                            storeRow.goodName = originalGoodName
                            storeRow.qttyToUpdate = -originalQtty
                            storeRow.storeQtty = originalQtty1
                            storeRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original), GoodType)
                            Me.FillUpdateTable(storeRow)
                            quantityToBeUpdated = qttyDocuments
                        Else
                            ' Example: originally 5 with ratio 2 (10 units), now 7 with ratio 2
                            ' (14 units), with the same store and good. Only the difference of +4
                            ' is queued.
                            quantityToBeUpdated = qttyDocuments - originalQtty
                        End If
                    End If

                    ' Add row to return recalculated quantity in Documenting state
                Case DataRowState.Unchanged
                    ' An unchanged row only matters when the document moved to another store. Its
                    ' quantity is removed from the old store and added in full to the new one.
                    If m_operState = TOperationState.Edit Then
                        If Not Me.originalObjectID = Me.ObjectID Then
                            storeRow.rowIndex = rowIndex
                            storeRow.objectID = Me.originalObjectID
                            storeRow.goodID = goodID
                            storeRow.goodName = goodName
                            storeRow.qttyToUpdate = -qttyDocuments
                            storeRow.storeQtty = originalQtty1
                            storeRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
                            Me.FillUpdateTable(storeRow)
                            quantityToBeUpdated = qttyDocuments
                        End If
                    End If

            End Select

            ' The row for the current store and good is always queued. Its quantity is 0 when none
            ' of the cases above set one, such as a modified row outside Edit.
            storeRow.rowIndex = rowIndex
            storeRow.objectID = Me.ObjectID
            storeRow.goodID = goodID
            storeRow.goodName = goodName
            storeRow.qttyToUpdate = quantityToBeUpdated
            storeRow.storeQtty = originalQtty1
            storeRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
            Me.FillUpdateTable(storeRow)

        Else
            ' Lots are matched by per-unit purchase price. PriceIn is divided by Ratio (left as is
            ' for ratio 0) and then adjusted for currency rate and discount.
            If ratio <> 0 Then
                priceIn = CDbl(OperationTable.Rows(rowIndex)("PriceIn")) / ratio
            Else
                priceIn = CDbl(OperationTable.Rows(rowIndex)("PriceIn"))
            End If
            discount = CDbl(OperationTable.Rows(rowIndex)("Discount"))
            currencyRate = CDbl(OperationTable.Rows(rowIndex)("CurrencyRate"))
            ' Recalculation of price in when a currency rate is applied
            priceIn = RecalculatePrice(priceIn, currencyRate, discount)

            lotName = CStr(OperationTable.Rows(rowIndex)("LotName"))
            lotID = CInt(OperationTable.Rows(rowIndex)("LotID"))
            originalPriceIn = priceIn
            state = OperationTable.Rows(rowIndex).RowState
            Select Case state
                'Add row to return recalculated quantity in Documenting state
                Case DataRowState.Added
                    quantityToBeUpdated = qttyDocuments
                Case DataRowState.Modified
                    originalGoodID = CInt(OperationTable.Rows(rowIndex).Item("GoodID", DataRowVersion.Original))
                    originalGoodName = CStr(Me.OperationTable.Rows(rowIndex).Item("Name", DataRowVersion.Original))
                    originalQtty = CDbl(OperationTable.Rows(rowIndex).Item("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    originalLotName = CStr(OperationTable.Rows(rowIndex).Item("LotName", DataRowVersion.Original))
                    ' The original price goes through the same ratio and RecalculatePrice steps
                    ' with the original rate and discount, so identical inputs give identical
                    ' values.
                    originalPriceIn = CDbl(OperationTable.Rows(rowIndex).Item("PriceIn", DataRowVersion.Original))
                    If CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original)) <> 0 Then
                        originalPriceIn = originalPriceIn / CDbl(OperationTable.Rows(rowIndex).Item("Ratio", DataRowVersion.Original))
                    End If
                    originalLotID = CInt(OperationTable.Rows(rowIndex).Item("LotID", DataRowVersion.Original))
                    originalDiscount = CDbl(OperationTable.Rows(rowIndex).Item("Discount", DataRowVersion.Original))
                    ' Recalculation of price in when a currency rate is applied
                    originalPriceIn = RecalculatePrice(originalPriceIn, CDbl(OperationTable.Rows(rowIndex).Item("CurrencyRate", DataRowVersion.Original)), originalDiscount)

                    If m_operState = TOperationState.Edit Then
                        ' Any change of store, good, lot name, lot ID or per-unit price means a
                        ' different lot. The old quantity is reversed on the original lot, and the
                        ' new quantity is added in full.
                        If Not Me.originalObjectID = Me.ObjectID OrElse goodID <> originalGoodID OrElse originalLotName <> lotName OrElse originalPriceIn <> priceIn OrElse originalLotID <> lotID Then
                            storeRow.rowIndex = rowIndex
                            storeRow.objectID = Me.originalObjectID
                            storeRow.goodID = originalGoodID
                            storeRow.goodName = originalGoodName
                            storeRow.qttyToUpdate = -originalQtty
                            storeRow.lotName = originalLotName
                            storeRow.lotPrice = originalPriceIn
                            storeRow.lotID = originalLotID
                            storeRow.storeQtty = originalQtty1
                            storeRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original), GoodType)
                            Me.FillUpdateTable(storeRow)
                            quantityToBeUpdated = qttyDocuments
                        Else
                            quantityToBeUpdated = qttyDocuments - originalQtty
                        End If
                    End If

                    ' Add row to return recalculated quantity in Documenting state
                Case DataRowState.Unchanged
                    ' Unlike the path without lots, this reversal is not limited to Edit state.
                    If Not Me.originalObjectID = Me.ObjectID Then
                        storeRow.rowIndex = rowIndex
                        storeRow.objectID = Me.originalObjectID
                        storeRow.goodID = goodID
                        storeRow.goodName = goodName
                        storeRow.qttyToUpdate = -qttyDocuments
                        storeRow.lotName = lotName
                        storeRow.lotPrice = priceIn
                        storeRow.lotID = lotID
                        storeRow.storeQtty = originalQtty1
                        storeRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
                        Me.FillUpdateTable(storeRow)
                        quantityToBeUpdated = qttyDocuments
                    End If

            End Select
            storeRow.rowIndex = rowIndex
            storeRow.objectID = Me.ObjectID
            storeRow.goodID = goodID
            storeRow.goodName = goodName
            storeRow.qttyToUpdate = quantityToBeUpdated
            storeRow.lotName = lotName
            storeRow.lotPrice = priceIn
            storeRow.lotID = lotID
            storeRow.storeQtty = originalQtty1
            storeRow.GoodType = CType(OperationTable.Rows(rowIndex).Item("GoodType"), GoodType)
            Me.FillUpdateTable(storeRow)

        End If

    End Sub

    ''' <summary>
    ''' Inserts operation row.
    ''' </summary>
    ''' <param name="opData">Data for operation.</param>
    ''' <param name="insertPos">Insert position.</param>
    ''' <returns>Inserted row.</returns>
    Public Overrides Function InsertOperationRow(ByVal opData As Telbebex.Operations.OperationData, ByVal insertPos As Integer) As System.Data.DataRow
        Return MyBase.InsertOperationRow(opData, insertPos)
    End Function

    ''' <summary>
    ''' Fills the specific data in operation row.
    ''' </summary>
    ''' <param name="dr">Data row.</param>
    ''' <param name="opData">Data for operation.</param>
    Protected Overrides Sub FillSpecificDataInOperationRow(ByRef dr As System.Data.DataRow, ByVal opData As OperationData)
        ' The markup is derived from the row's prices under the PriceOut flag, so the handler
        ' cannot recompute PriceOut from it.
        Me.updatingPriceOutFlag = True
        dr("AdditionPercent") = Me.GetAdditionPercentFromPrices(dr)
        Me.updatingPriceOutFlag = False
        ' The DisplaySum flag keeps the handler from deriving PriceIn back from the total written
        ' here.
        Me.updatingDisplaySumFlag = True
        ' A total is calculated only when none was supplied and DisplaySumEx has no value.
        ' PriceOut is used as the base price when purchase prices are hidden.
        If CDbl(dr.Item("DisplaySum")) = 0 AndAlso IsDBNull(dr.Item("DisplaySumEx")) Then
            Dim priceField As String
            If Me.IsPriceInHidden Then
                priceField = "PriceOut"
            Else
                priceField = "PriceIn"
            End If
            Select Case Me.discountMode
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    ' Example: Quantity 2, price 50 and Discount 10 give 2 * (50 - 5) = 90.
                    dr("DisplaySum") = CDbl(dr("Quantity")) * (CDbl(dr(priceField)) - CDbl(dr(priceField)) * (CDbl(dr("Discount")) / 100.0#))
                Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    ' Example: Quantity 2, price 55 and Discount 10 give 2 * (55 - 55 * 10 / 110)
                    ' = 2 * 50 = 100. Both discount formulas are the inverses of the PriceInEx
                    ' expressions.
                    dr("DisplaySum") = CDbl(dr("Quantity")) * (CDbl(dr(priceField)) - CDbl(dr(priceField)) * (CDbl(dr("Discount")) / (100.0# + CDbl(dr("Discount")))))
                Case Else
                    dr("DisplaySum") = CDbl(dr("Quantity")) * CDbl(dr(priceField))
            End Select
        End If
        Me.updatingDisplaySumFlag = False
        ' VATPercent is taken from the operation data, which the form fills from VATValue.
        dr("VATPercent") = opData.VATPercent
    End Sub

    Public Overrides Function GetCaptionText() As String
     Select Case OperState
         Case Common.CommonModule.TOperationState.New, TOperationState.Transformation
             Return Resources.Dictionary.GetResource("mnuOperManagementAdvancedPurchase.Text")
         Case Common.CommonModule.TOperationState.Edit
             ' In Edit, the caption adds the document number padded to ten digits and the short
             ' date.
             Return Resources.Dictionary.GetResource("mnuOperManagementAdvancedPurchase.Text") & " " & _
                              Resources.Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & _
                              m_docDate.ToString("d", SystemDTFI())
         Case Else
             Return Resources.Dictionary.GetResource("mnuOperManagementAdvancedPurchase.Text")
     End Select
    End Function

    Public Overrides Function GetOperationIcon() As System.Drawing.Icon
        Return CType(RM.GetObject("IconAdvancedPurchase", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
    End Function

    ''' <summary>
    '''  Gets the name of serialization file.
    ''' </summary>
    ''' <returns>Name of serialization file.</returns>
    Friend Overrides Function GetSerializationFileName() As String
        Return "AdvancedPurchaseForm"
    End Function

    Public Overrides Function GetHelpKeyword() As String
        Select Case OperState
            Case Common.CommonModule.TOperationState.New, TOperationState.Transformation
                Return Resources.Dictionary.GetResource("mnuOperManagementAdvancedPurchase.Text")
            ' Edit state has its own help topic, while other states use the menu caption as the
            ' keyword.
            Case Common.CommonModule.TOperationState.Edit
                Return Resources.Dictionary.GetResource("strHelpEditAdvancedPurchase")
            Case Else
                Return Resources.Dictionary.GetResource("mnuOperManagementAdvancedPurchase.Text")
        End Select
    End Function

    ''' <summary>
    ''' This is the markup of sale price over purchase price in percent, rounded to 2 places, and 0
    ''' when either price is 0. Example: PriceIn 10 and PriceOut 12.5 give 25.
    ''' </summary>
    Private Function GetAdditionPercentFromPrices(ByVal rowWithData As DataRow) As Double
        Dim priceIn As Double = CDbl(rowWithData("PriceIn"))
        Dim priceOut As Double = CDbl(rowWithData("PriceOut"))
        If priceIn = 0 OrElse priceOut = 0 Then
            Return 0
        Else
            Return MIRound(((priceOut / priceIn) - 1.0#) * 100, 2)
        End If
    End Function

    ''' <summary>
    ''' This is the inverse of GetAdditionPercentFromPrices, rounded to the configured price
    ''' decimals: PriceIn 10 with 25 percent gives 12.5.
    ''' </summary>
    Private Function GetPriceOutFromAdditionPercent(ByVal rowWithData As DataRow) As Double
        Dim priceIn As Double = CDbl(rowWithData("PriceIn"))
        Dim percent As Double = CDbl(rowWithData("AdditionPercent"))
        Return MIRound(priceIn + (percent * priceIn / 100), Config.DecimalPlacesPrice)
    End Function

    Private Function GetSaleSumExpression() As String
        Return "Quantity * PriceOut"
    End Function

#End Region

End Class
End Namespace
