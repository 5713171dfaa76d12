' Supplies the shared data plumbing that every operation document builds on: loading imported
' rows, moving between document numbers, building the expression strings that compute VAT and
' amounts, and adding, inserting or changing rows in OperationTable together with their lot rows
' in m_lotsTable. GetDataForOperation turns an import table into OperationData items and sets the
' partner, object, operator and price group from the first row. AddOperationRow,
' InsertOperationRow and ModifyOperationRow then place such items in the table. They set
' skipCalculateTotal for the duration of each change and call CalculateTotal at the end.
' SuspendTotalCalculationWhenAddingRow and ResumeTotalCalculationWhenAddingRow must bracket a
' batch of adds so totals are skipped until the batch ends. The document-number functions query
' the operations table through dbReplication and return -1 when they find no number.
Option Strict Off
Option Explicit On

Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports Telbebex.Data
Imports System.Xml.Serialization
Imports Telbebex.Dictionary
Imports Telbebex.WarehousePro
Imports Telbebex.Reports
Imports Telbebex.CommonLibrary
Imports Newtonsoft.Json
Imports System.Web
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports System.Windows.Forms
Imports Telbebex.Resources
Imports Telbebex.Resources.Dictionary
Imports Telbebex.WiaDotNet

Namespace Operations

    ''' <summary>
    ''' This class implements all common methods, properties
    ''' and events used for different operations.
    ''' </summary>
    ''' <remarks>All classes implementing functionality related to
    ''' Sales(selling, returns, etc), Purchases, Orders, etc. must
    ''' be derived form this class. This is abstract class for all operations implementation. 
    ''' It defines the common protocol for all derived classes and implement common code, 
    ''' shared between all operations in the Warehouse application.</remarks>
    Partial Public MustInherit Class operations
        Implements IDisposable

#Region "Fields"

        'Backup of ojectID  to restore after display info is sent 
        'Because Sales sets ObjectID=000 to get all prices from operations

#End Region

#Region "operation Base Table constants"


#End Region


#Region "Public members"

#End Region

#Region "Web Handling"



#End Region

#Region "Functions Operations needed for displayng and posting documents"




        ''' <summary>
        ''' Builds one OperationData per import row, filling from the goods table whatever the
        ''' import row leaves empty. An empty import table returns an empty list and leaves the
        ''' partner, object and operator fields unchanged. The ByRef parameter is only read here.
        ''' </summary>
        Protected Overridable Function GetDataForOperation(ByRef tblImport As ImportOperationTable, Optional ByVal checkPurchasePrice As Boolean = False) As ArrayList
            Dim result As New ArrayList
            Dim isFirstRow As Boolean = False
            Dim itemData As OperationData

            For Each imRow As ImportOperationRow In tblImport.Rows
                ' The header block runs once, for the first row, and takes partner, location and
                ' operator from that row only. Values in later rows are not compared with it.
                If Not isFirstRow Then
                    m_partnerID = imRow.PartnerID
                    m_objectID = imRow.LocationID
                    m_operatorID = imRow.OperatorID
                    ' A missing or non-positive operator falls back to the active user from
                    ' configuration.
                    If m_operatorID <= 0 Then
                        m_operatorID = m_config.ActiveUserID
                    End If
                    ' Keeps the location read from the import so it can be restored after ObjectID
                    ' is changed elsewhere.
                    originalObjectID = m_objectID

                    m_partnerName = CStr(dbReplication.ExecuteScalar("SELECT Company FROM partners WHERE ID = ?", New Object() {imRow.PartnerID})).Trim()
                    m_objectName = CStr(dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = ?", New Object() {imRow.LocationID})).Trim()
                    m_operatorName = CStr(dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", New Object() {m_operatorID})).Trim()

                    ' The partner price
                    Dim partnerPrice As GoodPriceGroup
                    ' The partner's PriceGroup column holds an integer that is cast straight to
                    ' GoodPriceGroup.
                    partnerPrice = CType(CInt(dbReplication.ExecuteScalar("SELECT PriceGroup FROM partners WHERE ID = ?", New Object() {imRow.PartnerID})), GoodPriceGroup)

                    ' The object price
                    Dim objectPriceGroup As GoodPriceGroup = m_config.GetLockedObjectPriceGroup(dbReplication, imRow.LocationID)

                    ' Select the price group
                    m_priceGroupToUpdate = partnerPrice

                    ' If the current price group is different from Price1 - alter it
                    If partnerPrice = GoodPriceGroup.PriceOut1 Then
                        ' The object's price group wins only when the partner has the first price
                        ' group. For example, partner PriceOut1 with object PriceOut3 gives
                        ' PriceOut3, while partner PriceOut2 keeps PriceOut2 whatever the object
                        ' uses.
                        If objectPriceGroup <> GoodPriceGroup.PriceOut1 Then
                            m_priceGroupToUpdate = CType(objectPriceGroup, GoodPriceGroup)
                        End If
                    End If

                    ' Marks the header as read so later rows skip the block.
                    isFirstRow = True
                End If

                itemData = New OperationData()
                ' Add needed data of the good
                itemData.GoodID = imRow.ItemID
                ' Each goods column is read with its own scalar query, so every row costs about a
                ' dozen round trips to dbReplication.
                itemData.Code = CStr(dbReplication.ExecuteScalar("SELECT Code FROM goods WHERE ID = ?", New Object() {imRow.ItemID})).Trim()
                itemData.Barcode1 = CStr(dbReplication.ExecuteScalar("SELECT Barcode1 FROM goods WHERE ID = ?", New Object() {imRow.ItemID})).Trim()
                itemData.Catalog1 = CStr(dbReplication.ExecuteScalar("SELECT Catalog1 FROM goods WHERE ID = ?", New Object() {imRow.ItemID})).Trim()
                itemData.Name = CStr(dbReplication.ExecuteScalar("SELECT Name FROM goods WHERE ID = ?", New Object() {imRow.ItemID})).Trim()
                itemData.Measure = CStr(dbReplication.ExecuteScalar("SELECT Measure1 FROM goods WHERE ID = ?", New Object() {imRow.ItemID})).Trim()
                itemData.ItemRatio = CDbl(dbReplication.ExecuteScalar("SELECT [Ratio] FROM goods WHERE ID = ?", New Object() {imRow.ItemID}))
                itemData.Quantity = imRow.Quantity

                ' The import's purchase price is used only when the caller asks for it. Otherwise
                ' the stored goods PriceIn is used. In lots mode this is overridden further down.
                If checkPurchasePrice AndAlso imRow.PriceIn IsNot Nothing Then
                    itemData.PriceIn = imRow.PriceIn
                Else
                    itemData.PriceIn = CDbl(dbReplication.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", New Object() {imRow.ItemID}))
                End If
                ' A missing sale price falls back to the goods PriceOut2 column, not to the price
                ' group chosen above.
                If imRow.PriceOut Is Nothing Then
                    itemData.PriceOut = CDbl(dbReplication.ExecuteScalar("SELECT PriceOut2 FROM goods WHERE ID = ?", New Object() {imRow.ItemID}))
                Else
                    itemData.PriceOut = imRow.PriceOut
                End If
                itemData.Note = imRow.Note

                ' The query divides by 100, so VATValue holds a fraction. A 20 percent tax group
                ' gives 0.2, and VATPercent receives the same fraction.
                itemData.VATValue = CDbl(dbReplication.ExecuteScalar("SELECT (vatgroups.VATValue / 100) FROM vatgroups, goods WHERE goods.ID = ? And goods.TaxGroup = vatgroups.ID", New Object() {imRow.ItemID}))
                itemData.VATPercent = itemData.VATValue
                itemData.Discount = 0
                ' Currency is fixed to the record with ID 1 at rate 1. Imported rows carry no
                ' currency of their own.
                itemData.CurrencyID = 1
                itemData.CurrencyRate = 1
                itemData.Currency = CStr(dbReplication.ExecuteScalar("SELECT [Currency] FROM currencies WHERE ID = 1")).Trim()
                itemData.IsRecipe = CBool(dbReplication.ExecuteScalar("SELECT IsRecipe FROM goods WHERE ID = ?", New Object() {imRow.ItemID}))

                ' Rows without a timestamp get the current local time.
                If imRow.UserRealTime Is Nothing Then
                    itemData.UserRealTime = DateTime.Now
                Else
                    itemData.UserRealTime = imRow.UserRealTime.Value
                End If

                If Me.IsLotsActive Then
                    itemData.Lot = imRow.Lot
                    itemData.LotID = imRow.LotID
                    itemData.SerialNo = imRow.SerialNo
                    ' With lots active, an import PriceIn is taken even when checkPurchasePrice is
                    ' False.
                    If imRow.PriceIn IsNot Nothing Then
                        itemData.PriceIn = imRow.PriceIn
                    End If
                    ' Missing lot dates become Date.MinValue rather than Nothing.
                    ' ModifyOperationRow later treats that default as empty.
                    If imRow.EndDate IsNot Nothing Then
                        itemData.EndDate = imRow.EndDate
                    Else
                        itemData.EndDate = Date.MinValue
                    End If

                    If imRow.ProductionDate IsNot Nothing Then
                        itemData.ProductionDate = imRow.ProductionDate
                    Else
                        itemData.ProductionDate = Date.MinValue
                    End If

                    itemData.Location = imRow.LotLocation
                    ' With lots active, stock is looked up for the specific lot. Otherwise it is
                    ' the total for the good at m_objectID.
                    itemData.StoreQuantity = GetStoreQuantity(m_objectID, itemData.GoodID, itemData.Lot, 1)
                Else
                    itemData.StoreQuantity = GetStoreQuantity(m_objectID, itemData.GoodID)
                End If

                result.Add(itemData)
            Next
            Return result
        End Function

   
#End Region

#Region "document number"
        ''' <summary>
        ''' Finds the nearest earlier document number of this operation type. This is the largest
        ''' Acct below DocNumber among rows with a partner that are not already in documents for the
        ''' same type.
        ''' </summary>
        Public Overridable Function GetPreviousDocumentNumber() As Integer
            Dim result As Integer
            Dim query As String
            Dim filterStore As String = String.Empty

            ' When the operation is locked to one object, only that object's rows count. The ID is
            ' concatenated into the SQL text rather than passed as a parameter.
            If Me.lockedObjectID > 0 Then
                filterStore = " And ObjectID = " & lockedObjectID
            End If

            '-** 09.09.2011
            If Config.OperationsLockMode <> EnumLockModes.None Then
                ' In lock mode, rows dated before the lock date are excluded, so navigation cannot
                ' step into the locked period.
                query = "SELECT TOP 1 Acct FROM operations WHERE [Date] >= ? And Acct < ? And OperType = ? And PartnerID <> 0 "
                query &= " And Acct Not IN (SELECT Acct FROM documents WHERE documents.OperType = operations.OperType And documents.Acct = operations.Acct) "
                If (Config.isRegulation18 = True) Then
                    ' In regulation mode, numbers that already have fiscal receipts of the two
                    ' listed types or Mode 1 payments are excluded as well.
                    query &= " And Acct Not IN (SELECT Acct FROM ecrreceipts WHERE OperType = ? And ReceiptType IN (?,?)) "
                    query &= " And Acct Not IN (SELECT Acct FROM payments WHERE OperType = ? And Mode = 1) "
                End If
                query &= filterStore
                query &= " GROUP BY Acct"
                query &= " ORDER BY Acct DESC"
                ' Parameter order must follow the placeholders: lock date, DocNumber, OperType for
                ' operations, then OperType, 1 and 3 for ecrreceipts, then OperType for payments.
                result = dbReplication.ExecuteScalar(query, New Object(6) {Config.GetOperationsLockDate(), DocNumber, CInt(Me.OperType), CInt(Me.OperType), 1, 3, CInt(Me.OperType)})
            Else
                query = "SELECT TOP 1 Acct FROM operations WHERE Acct < ? And OperType = ? And PartnerID <> 0 "
                query &= " And Acct Not IN (SELECT Acct FROM documents WHERE documents.OperType = operations.OperType And documents.Acct = operations.Acct) "
                If (Config.isRegulation18 = True) Then
                    query &= " And Acct Not IN (SELECT Acct FROM ecrreceipts WHERE OperType = ? And ReceiptType IN (?,?)) "
                    query &= " And Acct Not IN (SELECT Acct FROM payments WHERE OperType = ? And Mode = 1) "
                End If
                query &= filterStore
                query &= " GROUP BY Acct"
                query &= " ORDER BY Acct DESC"
                result = dbReplication.ExecuteScalar(query, New Object(5) {DocNumber, CInt(Me.OperType), CInt(Me.OperType), 1, 3, CInt(Me.OperType)})
            End If

            ' A 0 result becomes -1, the value all four navigation functions return for no number
            ' found.
            If (result = 0) Then
                result = -1
            End If
            Return result
        End Function


        ''' <summary>
        ''' Mirrors GetPreviousDocumentNumber in the other direction: the smallest Acct above
        ''' DocNumber, sorted ascending. It applies no lock-date filter in either lock mode.
        ''' </summary>
        Public Overridable Function GetNextDocumentNumber() As Integer
            Dim result As Integer
            Dim query As String

            Dim filterStore As String = String.Empty

            If Me.lockedObjectID > 0 Then
                filterStore = " And ObjectID = " & lockedObjectID
            End If

            query = "SELECT TOP 1 Acct FROM operations WHERE Acct > ? And OperType = ? And PartnerID <> 0 "
            query &= " And Acct Not IN (SELECT Acct FROM documents WHERE documents.OperType = operations.OperType And documents.Acct = operations.Acct) "
            If (Config.isRegulation18 = True) Then
                query &= " And Acct Not IN (SELECT Acct FROM ecrreceipts WHERE OperType = ? And ReceiptType IN (?,?)) "
                query &= " And Acct Not IN (SELECT Acct FROM payments WHERE OperType = ? And Mode = 1) "
            End If
            query &= filterStore
            query &= " GROUP BY Acct"
            query &= " ORDER BY Acct"
            result = dbReplication.ExecuteScalar(query, New Object(5) {DocNumber, CInt(Me.OperType), CInt(Me.OperType), 1, 3, CInt(Me.OperType)})
            If (result = 0) Then
                result = -1
            End If
            Return result
        End Function


        ''' <summary>
        ''' Returns the lowest matching Acct, limited to dates on or after the lock date when a lock
        ''' mode is set.
        ''' </summary>
        Public Overridable Function GetFirstDocumentNumber() As Integer
            Dim result As Integer
            Dim query As String
            Dim filterStore As String = String.Empty
            If Me.lockedObjectID > 0 Then
                filterStore = " And ObjectID = " & lockedObjectID
            End If


            '-** 09.09.2011
            If Config.OperationsLockMode <> EnumLockModes.None Then
                Dim lockDate As Date = Config.GetOperationsLockDate()
                query = "SELECT MIN(Acct) FROM operations WHERE PartnerID <> 0 And [Date] >= ? And OperType = ? "
                query &= " And Acct Not IN (SELECT Acct FROM documents WHERE documents.OperType = operations.OperType And documents.Acct = operations.Acct) "
                If (Config.isRegulation18 = True) Then
                    query &= " And Acct Not IN (SELECT Acct FROM ecrreceipts WHERE OperType = ? And ReceiptType IN (?,?)) "
                    query &= " And Acct Not IN (SELECT Acct FROM payments WHERE OperType = ? And Mode = 1) "
                End If
                query &= filterStore
                query &= " ORDER BY 1"
                ' There is no DocNumber placeholder here. The array starts with the lock date,
                ' then OperType, followed by the regulation-mode parameters.
                result = dbReplication.ExecuteScalar(query, New Object(5) {lockDate, CInt(Me.OperType), CInt(Me.OperType), 1, 3, CInt(Me.OperType)})
            Else
                query = "SELECT MIN(Acct) FROM operations WHERE PartnerID <> 0 And OperType = ? "
                query &= " And Acct Not IN (SELECT Acct FROM documents WHERE documents.OperType = operations.OperType And documents.Acct = operations.Acct) "
                If (Config.isRegulation18 = True) Then
                    query &= " And Acct Not IN (SELECT Acct FROM ecrreceipts WHERE OperType = ? And ReceiptType IN (?,?)) "
                    query &= " And Acct Not IN (SELECT Acct FROM payments WHERE OperType = ? And Mode = 1) "
                End If
                query &= filterStore
                query &= " ORDER BY 1"
                result = dbReplication.ExecuteScalar(query, New Object(4) {CInt(Me.OperType), CInt(Me.OperType), 1, 3, CInt(Me.OperType)})
            End If
            If (result = 0) Then
                result = -1
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the highest matching Acct with no lock-date filter. It uses the same exclusions
        ''' as the other navigation queries.
        ''' </summary>
        Public Overridable Function GetLastDocumentNumber() As Integer
            Dim result As Integer
            Dim selectQuery As String
            Dim filterStore As String = String.Empty

            If Me.lockedObjectID > 0 Then
                filterStore = " And ObjectID = " & lockedObjectID
            End If

            selectQuery = "SELECT MAX(Acct) FROM operations WHERE OperType = ? And PartnerID <> 0 "
            selectQuery &= " And Acct Not IN (SELECT DISTINCT Acct FROM documents WHERE documents.OperType = operations.OperType And documents.Acct = operations.Acct) "
            If (Config.isRegulation18 = True) Then
                selectQuery &= " And Acct Not IN (SELECT DISTINCT Acct FROM ecrreceipts WHERE OperType = ? And ReceiptType IN (?,?)) "
                selectQuery &= " And Acct Not IN (SELECT DISTINCT Acct FROM payments WHERE OperType = ? And Mode = 1) "
            End If
            selectQuery &= filterStore
            selectQuery &= " ORDER BY 1"
            result = dbReplication.ExecuteScalar(selectQuery, New Object(4) {CInt(Me.OperType), CInt(Me.OperType), 1, 3, CInt(Me.OperType)})
            If (result = 0) Then
                result = -1
            End If
            Return result
        End Function
#End Region

#Region "Operations"

        ''' <summary>
        ''' Returns the PriceIn of the most recent receipt or sales-slip row for the good, taking
        ''' the later date first and the higher ID on ties.
        ''' </summary>
        Public Function GetLastPriceIn(ByVal id As Integer) As Double
            Dim result As Double
            Dim selectQuery As String

            ' The two operation types are written into the SQL as integers. Only GoodID is bound
            ' to a placeholder.
            selectQuery = "SELECT PriceIn FROM operations WHERE OperType IN (" & CInt(TOperType.otReceipt) & "," & CInt(TOperType.otSalesSlip) & ") And GoodID = ? ORDER BY Date DESC, ID DESC"
            result = dbReplication.ExecuteScalar(selectQuery, New Object() {id, Me.ObjectID})
            Return result
        End Function

        ''' <summary>
        ''' Loads the display names for the given object and user and stores them alongside their
        ''' IDs. It does not check that either ID exists.
        ''' </summary>
        Public Sub FillOperatorAndLocation(ByVal lockedObjectID As Integer, ByVal activeUserID As Integer)
            Dim objectName As String
            Dim operatorName As String
            Dim params As Object() = New Object() {lockedObjectID}

            objectName = CStr(dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = ?", params))
            params = New Object() {activeUserID}
            operatorName = CStr(dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", params))

            m_objectID = lockedObjectID
            m_objectName = objectName
            m_operatorID = activeUserID
            m_operatorName = operatorName
        End Sub

        ''' <summary>
        ''' Sets only the operator ID and name and leaves the object untouched.
        ''' </summary>
        Public Sub FillOperator(ByVal currentUserID As Integer)
            Dim operatorName As String
            Dim params As Object() = New Object() {currentUserID}

            operatorName = CStr(dbReplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", params))

            m_operatorID = currentUserID
            m_operatorName = operatorName
        End Sub

        ''' <summary>
        ''' Builds a DataColumn expression string for the VAT part of targetPrice after discount.
        ''' The choice between the two discount formulas depends on calcMode and discountMode. For
        ''' example, with the plain formula, PriceOut 50 and Discount 10 give 50 - 5 = 45.
        ''' </summary>
        Private Function GetVATExpression(ByVal targetPrice As String) As String
            Dim result As String
            Dim priceExpression As String

            Select Case calcMode
                Case CalculationMode.PriceAdjust
                    Select Case discountMode
                        ' In price-adjust mode, this discount method routes through
                        ' GetAdjustedPriceExpression, which rounds the gross amount to cents and
                        ' then removes VAT again.
                        Case TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount : priceExpression = GetAdjustedPriceExpression(targetPrice)
                        ' This formula treats the discount as already contained in the price. With
                        ' Discount 25, the reduction is 25/125 = 0.2, so 125 becomes 100.
                        Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount : priceExpression = targetPrice & " - (" & targetPrice & " * (Discount / (100 + Discount)))"
                        Case Else : priceExpression = targetPrice & " - (" & targetPrice & " * (Discount / 100))"
                    End Select
                ' Fiscal-device mode always uses the plain percentage discount, whatever the
                ' discount method is.
                Case CalculationMode.FiscalDevices
                    priceExpression = targetPrice & " - (" & targetPrice & " * (Discount / 100))"
                Case Else
                    Select Case discountMode
                        Case TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount : priceExpression = targetPrice & " - (" & targetPrice & " * (Discount / (100 + Discount)))"
                        Case Else : priceExpression = targetPrice & " - (" & targetPrice & " * (Discount / 100))"
                    End Select
            End Select

            ' The discount is applied only to the price named by priceToDiscount. Any other column
            ' name, or the other price, is used undiscounted.
            Select Case targetPrice.ToLowerInvariant()
                Case "pricein" : priceExpression = If(priceToDiscount = DiscountedPrice.PriceIn, priceExpression, targetPrice)
                Case "priceout" : priceExpression = If(priceToDiscount = DiscountedPrice.PriceOut, priceExpression, targetPrice)
                Case Else : priceExpression = targetPrice
            End Select

            result = Me.GetFinalVATExpression(targetPrice, priceExpression)

            Return result
        End Function

        ''' <summary>
        ''' Turns a discounted price expression into a VAT amount, multiplied by the row's VATFlag.
        ''' If VAT is excluded, 45 at 0.2 gives 9. If VAT is included, it gives 45 - 45/1.2 = 7.5.
        ''' </summary>
        Protected Overridable Function GetFinalVATExpression(ByVal targetPrice As String, ByVal priceExpression As String) As String
            Dim result As String
            If Not Me.IsVATIncluded Then
                result = "(" & priceExpression & ") * VATValue * VATFlag"
            Else
                result = "((" & priceExpression & ") - ((" & priceExpression & ") / (1 + VATValue))) * VATFlag"
            End If
            Return result
        End Function

        Protected Function GetPriceWithVATExpression(ByVal price As String) As String
            ' Gives the gross price in base currency, scaled by 100, converted to an integer and
            ' divided back, so the result keeps two decimals. A price of 10 at rate 1 and VAT 0.2
            ' gives 12.
            Return String.Format("Convert(100 * (CurrencyRate * {0} * (1 + VATValue)), System.Int32) / 100", price)
        End Function

        ''' <summary>
        ''' Computes the discounted gross line amount to two decimals. The alternative form uses
        ''' Discount/(100 + Discount) instead of Discount/100. For Quantity 3, price 10, VAT 0.2 and
        ''' Discount 10, the result is 36 × 0.9 = 32.4.
        ''' </summary>
        Protected Function GetAdjustedDiscountedAmountExpression(ByVal price As String, ByVal isDiscountAlternative As Boolean) As String
            Dim result As String

            'changed to use price with VAT when discount is percent
            If isDiscountAlternative Then
                result = String.Format("Convert(100 * ((Quantity * ({0})) * (1 - Discount/(100 + Discount))), System.Int32) / 100", GetPriceWithVATExpression(price))
            Else
                result = String.Format("Convert(100 * ((Quantity * ({0})) * (1 - Discount/100)), System.Int32) / 100", GetPriceWithVATExpression(price))
            End If

            Return result
        End Function

        Protected Function GetAdjustedPriceExpression(ByVal price As String, Optional ByVal isDiscountAlternative As Boolean = False) As String
            Dim result As String

            ' Turns the rounded gross amount back into a net unit price: 32.4 / 3 / 1.2 = 9. The
            ' IIF keeps a zero quantity from dividing by zero.
            result = String.Format("(({0}) / IIF(Quantity = 0, 1, Quantity)) / (1 + VATValue)", GetAdjustedDiscountedAmountExpression(price, isDiscountAlternative))

            Return result
        End Function

        Protected Function GetAmountExpression(ByVal price As String, Optional ByVal isDiscountAlternative As Boolean = False) As String
            Dim result As String

            ' Multiplies the adjusted net unit price by the quantity. With the numbers above, 9 ×
            ' 3 = 27.
            result = String.Format("({0}) * Quantity", GetAdjustedPriceExpression(price, isDiscountAlternative))

            Return result
        End Function

        ''' <summary>
        ''' Lists the grid columns every operation shows, adding LotName in lots mode, and then
        ''' drops any column named in the exception list.
        ''' </summary>
        Public Function GetBaseColumns() As ArrayList
            Dim res As New ArrayList()
            Dim exceptions As String() = Me.GetExceptionBaseColumns()
            Dim index As Integer

            res.AddRange(New String() {"RowNumber", "Name", "Measure", "Quantity", "Currency", "DisplaySum"})
            If Me.IsLotsActive Then
                res.Add("LotName")
            End If

            For Each column As String In exceptions
                index = res.IndexOf(column)
                If index > -1 Then
                    res.RemoveAt(index)
                End If
            Next

            Return res
        End Function

        ''' <summary>
        ''' Returns the names of the base columns to be excluded
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable Function GetExceptionBaseColumns() As String()
            ' By default the exception list is every TAdditionalColumns name, so any base column
            ' that shares a name with that enum is hidden unless a derived class overrides this.
            Return System.Enum.GetNames(GetType(TAdditionalColumns))
        End Function

        ''' <summary>
        ''' Code, barcode, catalog, numbering, sums and stock can never be edited. PriceOut joins
        ''' them when configuration forbids changing the sale price.
        ''' </summary>
        Public Overridable Function GetReadOnlyColumns() As String()
            Dim res As New List(Of String)
            res.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "SaleSum", "StoreQuantity"})
            If Not Me.m_config.AllowChangeSalePrice Then
                res.Add("PriceOut")
            End If
            Return res.ToArray()
        End Function


        Public Overridable Function GetSpecificContextMenuColumn() As Dictionary(Of TAdditionalColumns, String)
            Return New Dictionary(Of TAdditionalColumns, String)()
        End Function

        Public Overridable Function GetSpecificAdditionalColumn() As TAdditionalColumns()
            Return New TAdditionalColumns(0) {}
        End Function

        ''' <summary>
        ''' Reset the AutoIncrementSeed property for the <c>OperationTable.Columns("RowNumber")</c>.
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub ResetAutoIncrementColumn()
            ' Setting a different seed and a negative step first, and then the wanted values,
            ' makes the DataColumn restart its counter, so the next added row is numbered 1.
            Me.OperationTable.Columns("RowNumber").AutoIncrementSeed = 999999
            Me.OperationTable.Columns("RowNumber").AutoIncrementStep = -1
            Me.OperationTable.Columns("RowNumber").AutoIncrementSeed = 1
            Me.OperationTable.Columns("RowNumber").AutoIncrementStep = 1
        End Sub

        ''' <summary>
        ''' Reset the AutoIncrementSeed property for the <c>OperationTable.Columns("RowNumber")</c>, when add, insert and delete single row.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ReseedAutoIncrementColumn(ByVal nextNo As Integer)
            ' Uses the same two-step reset as ResetAutoIncrementColumn, but the next row receives
            ' nextNo.
            Me.OperationTable.Columns("RowNumber").AutoIncrementSeed = 999999
            Me.OperationTable.Columns("RowNumber").AutoIncrementStep = -1
            Me.OperationTable.Columns("RowNumber").AutoIncrementSeed = nextNo
            Me.OperationTable.Columns("RowNumber").AutoIncrementStep = 1
        End Sub

        ''' <summary>
        ''' Call before adding many rows and pair it with ResumeTotalCalculationWhenAddingRow. While
        ''' suspended, AddOperationRow and ModifyOperationRow skip CalculateTotal, so totals must be
        ''' recalculated after resuming.
        ''' </summary>
        Public Sub SuspendTotalCalculationWhenAddingRow()
            suspendFlag = True
            skipCalculateTotal = True
        End Sub

        Public Sub ResumeTotalCalculationWhenAddingRow()
            suspendFlag = False
            skipCalculateTotal = False
        End Sub

        ''' <summary>
        ''' Appends a row built from opData and, in lots mode, a linked lot row. It returns the new
        ''' operation row.
        ''' </summary>
        Public Overridable Function AddOperationRow(ByVal opData As OperationData) As DataRow
            Dim result As DataRow
            Dim row As DataRow

            row = OperationTable.NewRow
            Try
                ' skipCalculateTotal stays True while the row is filled and is cleared in Finally,
                ' even when filling throws.
                skipCalculateTotal = True
                ' The row is added before it is filled, so the auto-increment RowNumber already
                ' exists when the lot row copies it into OperationID.
                OperationTable.Rows.Add(row)
                FillBaseDataInOperationRow(row, opData, 0)
                If IsLotsActive Then
                    ' Null serial number and location become empty strings before they reach the
                    ' lot row. This also changes the caller's opData.
                    If opData.SerialNo Is Nothing Then
                        opData.SerialNo = String.Empty
                    End If
                    If opData.Location Is Nothing Then
                        opData.Location = String.Empty
                    End If
                    row("LotName") = opData.Lot
                    row("LotID") = opData.LotID
                    Dim lotRow As DataRow
                    lotRow = m_lotsTable.NewRow
                    lotRow("OperationID") = row("RowNumber")
                    lotRow("GoodID") = opData.GoodID
                    lotRow("SerialNo") = opData.SerialNo
                    lotRow("EndDate") = opData.EndDate
                    lotRow("ProductionDate") = opData.ProductionDate
                    lotRow("Location") = opData.Location
                    m_lotsTable.Rows.Add(lotRow)
                End If
                If Not suspendFlag Then
                    CalculateTotal()
                End If
                result = row
            Finally
                skipCalculateTotal = False
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Inserts at insertPos instead of appending. The row is filled before InsertAt, and totals
        ''' are recalculated even when suspendFlag is set.
        ''' </summary>
        Public Overridable Function InsertOperationRow(ByVal opData As OperationData, ByVal insertPos As Integer) As DataRow
            Dim result As DataRow
            Dim row As DataRow

            row = OperationTable.NewRow

            Try
                skipCalculateTotal = True
                FillBaseDataInOperationRow(row, opData, 0)
                OperationTable.Rows.InsertAt(row, insertPos)
                If IsLotsActive Then
                    row("LotName") = opData.Lot
                    row("LotID") = opData.LotID
                    Dim lotRow As DataRow
                    lotRow = m_lotsTable.NewRow
                    ' RowNumber is read after InsertAt, so the lot row links to the number
                    ' assigned on insertion.
                    lotRow("OperationID") = row("RowNumber")
                    lotRow("GoodID") = opData.GoodID
                    lotRow("SerialNo") = opData.SerialNo
                    lotRow("EndDate") = opData.EndDate
                    lotRow("ProductionDate") = opData.ProductionDate
                    lotRow("Location") = opData.Location
                    m_lotsTable.Rows.Add(lotRow)
                End If

                CalculateTotal()
                result = row
            Finally
                skipCalculateTotal = False
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Modifies the data in an existing operation row.
        ''' </summary>
        ''' <param name="rowToModify"></param>
        ''' <param name="opData"></param>
        ''' <remarks>This is an all-purpose method used to modify the operation rows.
        ''' It validates the <paramref name="opData"/> structure if strictMode is enabled.</remarks>
        Public Overridable Sub ModifyOperationRow(ByVal rowToModify As DataRow, ByVal opData As OperationData)
            Try
                skipCalculateTotal = True
                FillBaseDataInOperationRow(rowToModify, opData, CInt(rowToModify("RowNumber")))

                If IsLotsActive Then
                    rowToModify.BeginEdit()
                    rowToModify("LotName") = opData.Lot
                    rowToModify("LotID") = opData.LotID
                    rowToModify.EndEdit()

                    Dim lotRows As DataRow() = rowToModify.GetChildRows("GoodLots")
                    For Each lotRow As DataRow In lotRows
                        ' A string compared with Nothing in VB also matches an empty string, so
                        ' both null and empty serials are stored as an empty string.
                        If opData.SerialNo = Nothing Then
                            opData.SerialNo = String.Empty
                            lotRow("SerialNo") = String.Empty
                        Else
                            lotRow("SerialNo") = opData.SerialNo
                        End If

                        ' A date equal to its default value is stored as DBNull. This covers the
                        ' Date.MinValue that GetDataForOperation assigns when the import has no
                        ' date.
                        If opData.EndDate = Nothing Then
                            lotRow("EndDate") = DBNull.Value
                        Else
                            lotRow("EndDate") = opData.EndDate
                        End If

                        If opData.ProductionDate = Nothing Then
                            lotRow("ProductionDate") = DBNull.Value
                        Else
                            lotRow("ProductionDate") = opData.ProductionDate
                        End If
                        If opData.Location = Nothing Then
                            opData.Location = String.Empty
                            lotRow("Location") = String.Empty
                        Else
                            lotRow("Location") = opData.Location
                        End If
                    Next
                End If

                ' When not suspended, the changed item is sent to displayManager with the values
                ' converted to Decimal, and then totals are recalculated.
                If Not suspendFlag Then
                    displayManager.SendItem(opData.Name, CDec(opData.PriceOut), CDec(opData.Quantity), CDec(opData.Discount))
                    CalculateTotal()
                End If
            Finally
                skipCalculateTotal = False
            End Try
        End Sub

        ''' <summary>
        ''' This overload is chosen by the reversed argument order. It writes only the quantity,
        ''' price, VAT, discount and currency fields and leaves name and code unchanged.
        ''' </summary>
        Public Sub ModifyOperationRow(ByVal opData As OperationData, ByVal rowToModify As DataRow)
            Try
                skipCalculateTotal = True
                rowToModify.BeginEdit()
                rowToModify("Measure") = opData.Measure
                rowToModify("Ratio") = opData.Ratio
                rowToModify("CurrencyRate") = opData.CurrencyRate
                rowToModify("Quantity") = opData.Quantity
                rowToModify("StoreQuantity") = opData.StoreQuantity
                rowToModify("PriceIn") = opData.PriceIn
                rowToModify("PriceOut") = opData.PriceOut
                rowToModify("VATValue") = opData.VATValue
                rowToModify("Discount") = opData.Discount

                rowToModify("CurrencyID") = opData.CurrencyID
                rowToModify("Currency") = opData.Currency

                ' The OSS VAT columns are optional and are written only when the table defines
                ' them.
                If OperationTable.Columns.Contains("OSSVATPercent") Then
                    rowToModify("OSSVATPercent") = opData.OSSVATPercent
                End If
                If OperationTable.Columns.Contains("OSSVATName") Then
                    rowToModify("OSSVATName") = opData.OSSVATName
                End If

                rowToModify.EndEdit()

                If IsLotsActive Then
                    rowToModify("LotName") = opData.Lot
                    rowToModify("LotID") = opData.LotID
                    Dim childRow As DataRow
                    ' Takes only the first child lot row, so in lots mode the row must already
                    ' have one or the indexer throws.
                    childRow = rowToModify.GetChildRows("goodLots")(0)
                    childRow("SerialNo") = opData.SerialNo
                    childRow("EndDate") = opData.EndDate
                    childRow("ProductionDate") = opData.ProductionDate
                    childRow("Location") = opData.Location
                End If
                If Not suspendFlag Then
                    displayManager.SendItem(opData.Name, opData.PriceOut, opData.Quantity, opData.Discount)
                    CalculateTotal()
                End If
            Finally
                skipCalculateTotal = False
            End Try
        End Sub

        ''' <summary>
        ''' Check whether to change all currencies in every document.
        ''' </summary>
        ''' <returns>True if change all currencies is on </returns>
        ''' <remarks></remarks>
        Public Function ChangeAllCurrencies() As Boolean
            Dim result As Boolean = False
            Dim msgResult As MIMessageBox.DialogResult

            If OperationTable.Rows.Count = 1 Then
                Return False
            End If

            ' In Ask mode, a dialog with a "don't ask again" box is shown. A ticked box turns the
            ' answer into the stored setting, which is saved through dbOperations. An unticked Yes
            ' returns True for this call only.
            If Me.m_config.ChangeAllCurrencies = CheckMatching.Ask Then
                msgResult = MIMessageBox.Show(GetResource("strChangeAllCurrencies"), GetResource("strWarning"),
                                             MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, _
                                             GetResource("strDontAskMeAgain"), False)
                If msgResult = MIMessageBox.DialogResult.Yes AndAlso MIMessageBox.CheckBoxChecked Then
                    m_config.ChangeAllCurrencies = CheckMatching.Yes
                    m_config.SaveChanges(dbOperations)
                    result = True
                ElseIf msgResult = MIMessageBox.DialogResult.No AndAlso MIMessageBox.CheckBoxChecked Then
                    m_config.ChangeAllCurrencies = CheckMatching.No
                    m_config.SaveChanges(dbOperations)
                ElseIf msgResult <> MIMessageBox.DialogResult.No AndAlso msgResult = MIMessageBox.DialogResult.Yes Then
                    result = True
                End If
            ElseIf Me.m_config.ChangeAllCurrencies <> CheckMatching.No _
                AndAlso Me.m_config.ChangeAllCurrencies = CheckMatching.Yes Then
                result = True
            End If
            Return result
        End Function

        ''' <summary>
        ''' Copies good and lot details into the parent row's first GoodLots child, but only when
        ''' the lots table holds any rows at all. It does not check that this parent has a child.
        ''' </summary>
        Protected Sub AddGoodLotsData(ByVal parentRow As DataRow, ByVal opData As OperationData)
            If m_lotsTable.Rows.Count > 0 Then
                Dim goodLotsRow As DataRow
                goodLotsRow = parentRow.GetChildRows("GoodLots")(0)
                goodLotsRow("GoodID") = parentRow("GoodID")
                goodLotsRow("SerialNo") = opData.SerialNo
                goodLotsRow("EndDate") = opData.EndDate
                goodLotsRow("ProductionDate") = opData.ProductionDate
                goodLotsRow("Location") = opData.Location
            End If
        End Sub

#End Region

    End Class

End Namespace
