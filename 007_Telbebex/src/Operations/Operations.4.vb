' Turns documents into lists of OperationData item rows for a new document. The rows come either
' from existing operations rows in the database, found by document number, or from an imported
' DataTable. Both methods set the class-wide header fields (partner, object, operator and their
' names) from the first row only, then build one OperationData per row, giving nulls defaults and
' truncating text to 255 characters. GetDataForTransformation reads through dbReplication, passes
' the discounted price through GetOriginalPrice and, unless the operation is LossFound, fills
' stock totals. GetDataForOperation gets stock from GetStoreQuantity, by lot when lots are active.
' Option Strict Off lets the Object results of IIf be assigned to typed fields through late-bound
' conversion.
Option Strict Off
Option Explicit On

Imports Telbebex.Common
Imports Telbebex.Nomenclatures
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Reports
Imports System.Text.RegularExpressions

Namespace Operations
Partial Public MustInherit Class operations
    Implements IDisposable

#Region " Declarations "
    'Declare class private variables

    'Declare class local variables

#End Region

#Region " Methods "
    ''' <summary>
    ''' Loads the operations whose Acct is in sourceDocNumber and returns them as OperationData in
    ''' operations.ID order. As side effects it sets the header fields m_partnerID, m_objectID,
    ''' m_operatorID, their names, m_docDate and possibly m_docNote. If no rows match, the list is
    ''' empty and the header fields keep their previous values.
    ''' </summary>
    Protected Overridable Function GetDataForTransformation(ByVal sourceDocNumber() As Integer) As ArrayList
        Dim stSQL As String
        Dim params() As Object
        Dim dsTempGoods As DataSet
        Dim arOperRowData As New ArrayList

        Dim currencyDB As Nomenclatures.Currency
        Dim operData As OperationData
        Dim flag As Boolean = False

        Dim strSQLBarcode As String = String.Empty
        Dim strSQLGetLotData As String = String.Empty

        Dim strDocNote() As String

        ' The currency with ID 1 is loaded once, and its name is copied into every row. CurrencyID
        ' is fixed at 1 to match it.
        currencyDB = New Nomenclatures.Currency(dbOperations, dbReplication, Config)
        currencyDB.Load()
        currencyDB.Find(1)

        ' The document numbers become strings so they can be joined into the SQL IN list. For
        ' example, {12, 15} becomes "12, 15".
        strDocNote = Array.ConvertAll(sourceDocNumber, New Converter(Of Integer, String)(AddressOf ConvertIntToString))

        ' During import processing, both Transfer and TransferOut source rows are accepted;
        ' otherwise only docSourceOperType is. The params hold only these operation types, in the
        ' order of their ? placeholders, because the Acct list is concatenated into the text.
        If m_isImportProcessing Then
            strSQLGetLotData = " AND operations.OperType IN (?,?)"
            params = New Object() {CInt(TOperType.[Transfer]), CInt(TOperType.TransferOut)}
        Else
            strSQLGetLotData = " AND operations.OperType = ?"
            params = New Object() {CInt(docSourceOperType)}
        End If

        ' The inner joins are written in WHERE, so an operation without a matching partner,
        ' object, user, good, lot or VAT group is left out. Grouping by operations.ID keeps each
        ' operation row separate. The VAT rate is turned into a fraction, so 20 becomes 0.2.
        ' goods.Type is read twice, as IsFixedPrice and as GoodType.
        stSQL = "SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID,
 partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity,
 operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog], goods.Type AS IsFixedPrice, goods.Type AS GoodType, goods.IsRecipe AS IsRecipe,
 goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.Ratio AS ItemRatio, goods.PriceOut2 AS FixedPrice, operations.Lot AS LotName, operations.LotID AS LotID,
 operations.PriceIn AS PriceIn, goods.PriceIn AS PurchasePrice, operations.PriceOut AS PriceOut, operations.Discount AS Discount, (vatgroups.VATValue / 100) AS VATVAlue,
 operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.Date AS [Date], operations.Note AS DocNote,
 lots.SerialNo AS SerialNo, lots.EndDate AS EndDate, lots.ProductionDate AS ProductionDate, lots.Location AS [Location]
 FROM operations, partners, objects, users, goods, lots, vatgroups
 WHERE operations.PartnerID = partners.ID AND operations.ObjectID = objects.ID AND operations.OperatorID = users.ID AND
 operations.GoodID = goods.ID" & strSQLBarcode & strSQLGetLotData & " AND operations.Acct IN (" & String.Join(", ", strDocNote) & ") AND
 operations.LotID = lots.ID AND vatgroups.ID = goods.TaxGroup
 GROUP BY operations.PartnerID, operations.ObjectID, operations.OperatorID, partners.Company, objects.Name, users.Name, operations.Qtty,
 operations.GoodID, goods.Code, goods.Barcode1, goods.Catalog1, goods.Type, goods.IsRecipe, goods.PriceOut2, goods.Name, goods.Measure1, 
 goods.Ratio, goods.PriceIn, operations.PriceIn, operations.PriceOut, operations.Discount,
 (vatgroups.VATValue / 100), operations.VATIn, operations.VATOut, operations.Date, operations.Note,
 operations.ID, operations.Lot, operations.LotID, lots.SerialNo, lots.EndDate, lots.ProductionDate, lots.Location
 ORDER BY operations.ID"

        dsTempGoods = dbReplication.ExecuteDataset(stSQL, params)

        ' DataTable.Select returns the table's own rows, so any change SetZeroPriceOut makes to
        ' these zero-price rows is what the loop below reads.
        Dim arrCompletelyDeletedGoods() As DataRow = dsTempGoods.Tables(0).Select("PriceOut = 0 And GoodID > 0")
        Me.SetZeroPriceOut(arrCompletelyDeletedGoods)

        For Each dataRow As DataRow In dsTempGoods.Tables(0).Rows
            'Sets classwide document fields from the first row of the dataset
            If Not flag Then
                ' Missing IDs default to 1. Values on later rows are ignored for the header even
                ' if they differ.
                Me.m_partnerID = IIf(IsDBNull(dataRow("PartnerID")), 1, dataRow("PartnerID"))
                Me.m_objectID = IIf(IsDBNull(dataRow("ObjectID")), 1, dataRow("ObjectID"))
                Me.m_operatorID = IIf(IsDBNull(dataRow("OperatorID")), 1, dataRow("OperatorID"))
                ' Records the object the source document belonged to, before any later code
                ' changes m_objectID.
                originalObjectID = m_objectID

                Me.m_partnerName = CommonModule.Truncate(IIf(IsDBNull(dataRow("PartnerCompany")), String.Empty, dataRow("PartnerCompany")), 255)
                Me.m_objectName = CommonModule.Truncate(IIf(IsDBNull(dataRow("ObjectName")), String.Empty, dataRow("ObjectName")), 255)
                Me.m_operatorName = CommonModule.Truncate(IIf(IsDBNull(dataRow("OperatorName")), String.Empty, dataRow("OperatorName")), 255)

                ' A source row without a date gives the new document today's date.
                m_docDate = IIf(IsDBNull(dataRow("Date")), Date.Now.Date, dataRow("Date"))

                ' The document note is copied only when exactly one source document is
                ' transformed. With several, m_docNote is left unchanged, but each item still
                ' keeps its own note.
                If sourceDocNumber.GetLength(0) = 1 Then
                    m_docNote = CommonModule.Truncate(IIf(IsDBNull(dataRow("DocNote")), String.Empty, dataRow("DocNote")), 255)
                End If

                flag = True
            End If

            operData = New OperationData
            operData.GoodID = IIf(IsDBNull(dataRow("GoodID")), 1, dataRow("GoodID"))
            operData.Code = CommonModule.Truncate(IIf(IsDBNull(dataRow("GoodCode")), String.Empty, dataRow("GoodCode")), 255)
            operData.Barcode1 = CommonModule.Truncate(IIf(IsDBNull(dataRow("Barcode")), String.Empty, dataRow("Barcode")), 255)
            operData.Catalog1 = CommonModule.Truncate(IIf(IsDBNull(dataRow("Catalog")), String.Empty, dataRow("Catalog")), 255)
            operData.Name = CommonModule.Truncate(IIf(IsDBNull(dataRow("GoodName")), String.Empty, dataRow("GoodName")), 255)
            operData.Measure = CommonModule.Truncate(IIf(IsDBNull(dataRow("GoodMeasure")), String.Empty, dataRow("GoodMeasure")), 255)
            operData.ItemRatio = IIf(IsDBNull(dataRow("ItemRatio")), 1, dataRow("ItemRatio"))
            operData.IsRecipe = IIf(IsDBNull(dataRow("IsRecipe")), False, dataRow("IsRecipe"))
            operData.Quantity = IIf(IsDBNull(dataRow("Quantity")), 0, dataRow("Quantity"))
            ' When PurchasePriceMatters is set, the price stored on the source operation is used.
            ' Otherwise the good's current purchase price is used.
            If operOptions.PurchasePriceMatters Then
                operData.PriceIn = IIf(IsDBNull(dataRow("PriceIn")), 0, dataRow("PriceIn"))
            Else
                operData.PriceIn = IIf(IsDBNull(dataRow("PurchasePrice")), 0, dataRow("PurchasePrice"))
            End If
            operData.PriceOut = IIf(IsDBNull(dataRow("PriceOut")), 0, dataRow("PriceOut"))
            operData.Discount = IIf(IsDBNull(dataRow("Discount")), 0, dataRow("Discount"))
            operData.VATValue = IIf(IsDBNull(dataRow("VATValue")), 0, dataRow("VATValue"))
            ' VATPercent takes the same fraction as VATValue, not a value scaled to 100.
            operData.VATPercent = operData.VATValue
            operData.VATIn = IIf(IsDBNull(dataRow("VATIn")), 0, dataRow("VATIn"))
            operData.VATOut = IIf(IsDBNull(dataRow("VATOut")), 0, dataRow("VATOut"))
            operData.CurrencyID = 1
            operData.Currency = currencyDB.Currency.Currency
            ' IsFixedPrice is true only when goods.Type equals 1. GoodType keeps the raw value.
            operData.IsFixedPrice = CInt(IIf(IsDBNull(dataRow("GoodType")), 0, dataRow("GoodType"))) = 1
            operData.GoodType = IIf(IsDBNull(dataRow("GoodType")), 0, dataRow("GoodType"))
            operData.FixedPrice = IIf(IsDBNull(dataRow("FixedPrice")), 0, dataRow("FixedPrice"))
            operData.Note = CommonModule.Truncate(IIf(IsDBNull(dataRow("DocNote")), String.Empty, dataRow("DocNote")), 255)

            ' Lot fields are filled only when lots are active. Otherwise they keep whatever
            ' OperationData gives by default.
            If Me.IsLotsActive Then
                operData.LotID = IIf(IsDBNull(dataRow("LotID")), 1, dataRow("LotID"))
                operData.Lot = CommonModule.Truncate(IIf(IsDBNull(dataRow("LotName")), "NA", dataRow("LotName")), 255)
                operData.SerialNo = CommonModule.Truncate(IIf(IsDBNull(dataRow("SerialNo")), String.Empty, dataRow("SerialNo")), 255)
                operData.Location = IIf(IsDBNull(dataRow("Location")), String.Empty, dataRow("Location"))
                If dataRow("EndDate") Is DBNull.Value Then
                    operData.EndDate = Nothing
                Else
                    operData.EndDate = dataRow("EndDate")
                End If
                If dataRow("ProductionDate") Is DBNull.Value Then
                    operData.ProductionDate = Nothing
                Else
                    operData.ProductionDate = dataRow("ProductionDate")
                End If
            End If

            ' Only the price named by priceToDiscount is passed through GetOriginalPrice with the
            ' row's discount. Any other setting leaves both prices as read.
            Select Case priceToDiscount
                Case DiscountedPrice.PriceIn
                    operData.PriceIn = Me.GetOriginalPrice(operData.PriceIn, operData.Discount)
                Case DiscountedPrice.PriceOut
                    operData.PriceOut = Me.GetOriginalPrice(operData.PriceOut, operData.Discount)
            End Select

            arOperRowData.Add(operData)
        Next

        ' The rows are already copied into OperationData, so the dataset is no longer needed.
        dsTempGoods.Dispose()

        ' For LossFound, StoreQuantity is not set here.
        If Not Me.OperType = TOperType.LossFound Then

            ' Sums stock across all lots of the good in the header object. When no store rows
            ' exist, the SUM is NULL and is treated as 0.
            stSQL = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID=? And ObjectID=?"
            For Each operationData As OperationData In arOperRowData
                ' m_objectID comes from the first row, so every item is checked against that same
                ' object.
                params = New Object() {operationData.GoodID, m_objectID}

                Dim res As Object = dbReplication.ExecuteScalar(stSQL, params)
                If IsDBNull(res) Then res = 0
                operationData.StoreQuantity = Val(res)
            Next

        End If

        Return arOperRowData

    End Function

    ''' <summary>
    ''' Builds OperationData rows from an import table. The table must supply the columns PartnerID,
    ''' ObjectID, PartnerCompany, ObjectName, ID, Code, Barcode, Catalog, Name, Discount and
    ''' Currency, plus the lot columns when lots are active. It returns them in the table's row
    ''' order and sets the same header fields as GetDataForTransformation, apart from the date and
    ''' note.
    ''' </summary>
    Protected Overridable Function GetDataForOperation(ByRef importTable As DataTable) As ArrayList
        Dim arOperRowData As New ArrayList
        Dim operData As OperationData

        Dim flag As Boolean = False

        For Each dataRow As DataRow In importTable.Rows
            'Sets classwide document fields from the first row of the import table
            If Not flag Then
                Me.m_partnerID = IIf(IsDBNull(dataRow("PartnerID")), 1, dataRow("PartnerID"))
                Me.m_objectID = IIf(IsDBNull(dataRow("ObjectID")), 1, dataRow("ObjectID"))
                ' The operator is always the logged-in user, not a value taken from the table.
                Me.m_operatorID = Me.loggedUserID
                originalObjectID = m_objectID

                Me.m_partnerName = CommonModule.Truncate(IIf(IsDBNull(dataRow("PartnerCompany")), String.Empty, dataRow("PartnerCompany")), 255)
                Me.m_objectName = CommonModule.Truncate(IIf(IsDBNull(dataRow("ObjectName")), String.Empty, dataRow("ObjectName")), 255)
                ' The operator name comes from the users table. If no row or a NULL is returned,
                ' the name is empty.
                Dim operatorName As Object = dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", New Object() {Me.loggedUserID})
                Me.m_operatorName = CommonModule.Truncate(IIf(operatorName Is Nothing OrElse IsDBNull(operatorName), String.Empty, operatorName), 255)

                flag = True
            End If

            operData = New OperationData
            ' In the import table, the good's ID is in the column named ID, not GoodID.
            operData.GoodID = IIf(IsDBNull(dataRow("ID")), 1, dataRow("ID"))
            operData.Code = CommonModule.Truncate(IIf(IsDBNull(dataRow("Code")), String.Empty, dataRow("Code")), 255)
            operData.Barcode1 = CommonModule.Truncate(IIf(IsDBNull(dataRow("Barcode")), String.Empty, dataRow("Barcode")), 255)
            operData.Catalog1 = CommonModule.Truncate(IIf(IsDBNull(dataRow("Catalog")), String.Empty, dataRow("Catalog")), 255)
            operData.Name = CommonModule.Truncate(IIf(IsDBNull(dataRow("Name")), String.Empty, dataRow("Name")), 255)

            ' The remaining item fields for this row are filled by FillItemQttyFields before
            ' discount and currency are set.
            Me.FillItemQttyFields(operData, dataRow)

            operData.Discount = IIf(IsDBNull(dataRow("Discount")), 0, dataRow("Discount"))
            operData.CurrencyID = 1
            ' Imported rows are taken as being in currency 1 at rate 1, whatever text the Currency
            ' column holds.
            operData.CurrencyRate = 1
            operData.Currency = CommonModule.Truncate(IIf(IsDBNull(dataRow("Currency")), 1, dataRow("Currency")), 255)
            If Me.IsLotsActive Then
                operData.Lot = CommonModule.Truncate(IIf(IsDBNull(dataRow("Lot")), "NA", dataRow("Lot")), 255)
                operData.SerialNo = CommonModule.Truncate(IIf(IsDBNull(dataRow("SerialNo")), String.Empty, dataRow("SerialNo")), 255)
                operData.Location = IIf(IsDBNull(dataRow("Location")), String.Empty, dataRow("Location"))
                If dataRow("EndDate") Is DBNull.Value Then
                    operData.EndDate = Nothing
                Else
                    operData.EndDate = dataRow("EndDate")
                End If
                If dataRow("ProductionDate") Is DBNull.Value Then
                    operData.ProductionDate = Nothing
                Else
                    operData.ProductionDate = dataRow("ProductionDate")
                End If

                ' With lots active, stock is looked up for the item's lot name. Otherwise it is
                ' looked up for the good as a whole. Both use the header object from the first
                ' row.
                operData.StoreQuantity = GetStoreQuantity(m_objectID, operData.GoodID, operData.Lot, 1)
            Else
                operData.StoreQuantity = GetStoreQuantity(m_objectID, operData.GoodID)
            End If
            arOperRowData.Add(operData)
        Next

        Return arOperRowData
    End Function

#End Region

End Class

End Namespace
