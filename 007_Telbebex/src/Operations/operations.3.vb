' Rebuilds a saved document from its operation rows and fills in sale prices for rows that have
' none. GetDataForOperation reads every operation row for one operation type and account, sets the
' document header from the first row, turns each row into an OperationData item, then adds stock
' quantities for the document's object and calls OnPartnerChanged. SetZeroPriceOut takes the rows
' whose sale price is zero and picks a price group from the partner and the object. It then loads
' prices for the distinct goods in one query and writes PriceOut and VatOut back into the same
' rows. Both methods read through dbReplication and share the m_partnerID and m_objectID fields.
Imports Telbebex.Nomenclatures
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule

Namespace Operations
Partial Public MustInherit Class operations
    Implements IDisposable

#Region "Общие свойства"

#End Region

#Region "Общие технические переменные"

#End Region

#Region "Дополнительные переменные"
#End Region

#Region " Установки "

#Region "GetDataForOperation"

    ''' <summary>
    ''' Восстанавливает документ в новом режиме
    ''' </summary>
    ''' <param name="operType">Тип операции</param>
    ''' <param name="acct">Счет</param>
    Protected Overridable Function GetDataForOperation(ByVal operType As TOperType, _
        ByVal acct As Integer) As ArrayList
        ' Items are added in the query's operations.ID order, so the list keeps the order in which
        ' the operations were stored.
        Dim goodsList As New ArrayList()
        Dim documentData As OperationData
        Dim commandText As String
        Dim parameters() As Object
        Dim dataReader As IDataReader
        ' Header fields are taken from the first row only; later rows contribute only their item
        ' data.
        Dim IsHeaderInitialized As Boolean = False
        ' These sums are checked after the loop to decide whether VATFlag is cleared.
        Dim VATInTotal As Double = 0.0
        Dim VatOutTotal As Double = 0.0
        ' The currency nomenclature is loaded and positioned on ID 1; every item later gets that
        ' currency with rate 1.
        Dim objCurrency As New Currency(dbOperations, dbReplication, Config)
        objCurrency.Load()
        DirectCast(objCurrency, Nomenclature).Find(1L)
        ' For OSS operations VATVAlue is derived from the stored price and VAT as a fraction,
        ' otherwise it is the VAT group percentage divided by 100. With VATPrice on, PriceOut 120
        ' and VatOut 20 give (12000 / 100 - 100) / 100 = 0.2; with VATPrice off, VatOut 20 and
        ' PriceOut 100 give (2000 / 100) / 100 = 0.2. A zero VatOut or zero PriceOut is guarded so
        ' no division by zero occurs. Grouping includes operations.ID, so separate operations are
        ' not merged.
        commandText = "SELECT operations.PartnerID AS PartnerID, operations.ObjectID AS ObjectID, operations.OperatorID AS OperatorID," + vbCrLf _
        + " partners.Company AS PartnerCompany, objects.Name AS ObjectName, users.Name AS OperatorName,operations.Qtty AS Quantity," + vbCrLf _
        + " operations.GoodID AS GoodID, goods.Code AS GoodCode, goods.Barcode1 AS [Barcode], goods.Catalog1 AS [Catalog], goods.Type AS IsFixedPrice, goods.Type AS GoodType, " + vbCrLf _
        + " goods.Name AS GoodName, goods.Measure1 AS GoodMeasure, goods.Ratio AS ItemRatio, goods.PriceOut2 AS FixedPrice, operations.Lot AS LotName, operations.LotID AS LotID," + vbCrLf _
        + " operations.PriceIn AS PriceIn, goods.PriceIn AS PurchasePrice, operations.PriceOut AS PriceOut, operations.Discount AS Discount, " _
        + CStr(IIf(operOptions.IsOSSOperation, IIf(Config.VATPrice, "ROUND(CASE VATOut WHEN 0 THEN 0 ELSE ((PriceOut * 100) / (PriceOut - VatOut) - 100) / 100 END, 3)", "ROUND((VatOut * 100 / CASE PriceOut WHEN 0 THEN 1 ELSE PriceOut END) / 100, 3)"), "(vatgroups.VATValue / 100)")) + " AS VATVAlue," + vbCrLf _
        + " operations.VATIn AS VATIn, operations.VATOut AS VATOut, operations.Date AS [Date], operations.Note AS DocNote," + vbCrLf _
        + " lots.SerialNo AS SerialNo, lots.EndDate AS EndDate, lots.ProductionDate AS ProductionDate, lots.Location AS [Location]" + vbCrLf _
        + " FROM operations, partners, objects, users, goods, lots, vatgroups" + vbCrLf _
        + " WHERE operations.PartnerID = partners.ID And operations.ObjectID = objects.ID And operations.OperatorID = users.ID And" + vbCrLf _
        + " operations.GoodID = goods.ID And operations.OperType = ? And operations.Acct = ? And" + vbCrLf _
        + " operations.LotID = lots.ID And vatgroups.ID = goods.TaxGroup" + vbCrLf _
        + " GROUP BY operations.PartnerID, operations.ObjectID, operations.OperatorID, partners.Company, objects.Name, users.Name, operations.Qtty," + vbCrLf _
        + " operations.GoodID, goods.Code, goods.Barcode1, goods.Catalog1, goods.Type, goods.PriceOut2, goods.Name, goods.Measure1, goods.Ratio, goods.PriceIn, operations.PriceIn, operations.PriceOut," + vbCrLf _
        + " operations.Discount, (vatgroups.VATValue / 100), operations.VATIn, operations.VATOut, operations.Date, operations.Note," + vbCrLf _
        + " operations.ID, operations.Lot, operations.LotID, lots.SerialNo, lots.EndDate, lots.ProductionDate, lots.Location" + vbCrLf _
        + " ORDER BY operations.ID"
        ' The order matches the two placeholders: operation type first, then account.
        parameters = New Object() {CInt(operType), acct}
        dataReader = dbReplication.ExecuteReader(commandText, parameters)

        ' The Finally block closes and disposes the reader whether reading succeeds or throws.
        Try
            'Заполнение основных данных документа
            While dataReader.Read()
                If Not IsHeaderInitialized Then
                    ' Missing partner, object and operator IDs fall back to 1.
                    Me.m_partnerID = IIf(IsDBNull(dataReader("PartnerID")), 1, dataReader("PartnerID"))
                    Me.m_objectID = IIf(IsDBNull(dataReader("ObjectID")), 1, dataReader("ObjectID"))
                    Me.m_operatorID = IIf(IsDBNull(dataReader("OperatorID")), 1, dataReader("OperatorID"))
                    ' Records the object the document was loaded with, kept apart from m_objectID.
                    Me.originalObjectID = Me.m_objectID
                    ' Text values are cut to 255 characters and nulls become empty strings.
                    Me.m_partnerName = Truncate(IIf(IsDBNull(dataReader("PartnerCompany")), String.Empty, dataReader("PartnerCompany")), 255)
                    Me.m_objectName = Truncate(IIf(IsDBNull(dataReader("ObjectName")), String.Empty, dataReader("ObjectName")), 255)
                    Me.m_operatorName = Truncate(IIf(IsDBNull(dataReader("OperatorName")), String.Empty, dataReader("OperatorName")), 255)
                    ' A missing date falls back to today's date without a time part.
                    Me.m_docDate = IIf(IsDBNull(dataReader("Date")), Date.Now.Date, dataReader("Date"))
                    ' The document number is the account that was queried, not a value read from
                    ' the row.
                    Me.m_docNumber = acct
                    ' The same note column is also copied into every item below.
                    Me.m_docNote = Truncate(IIf(IsDBNull(dataReader("DocNote")), String.Empty, dataReader("DocNote")), 255)
                    IsHeaderInitialized = True
                End If

                documentData = New OperationData
                documentData.GoodID = IIf(IsDBNull(dataReader("GoodID")), 1, dataReader("GoodID"))
                documentData.Code = Truncate(IIf(IsDBNull(dataReader("GoodCode")), String.Empty, dataReader("GoodCode")), 255)
                documentData.Barcode1 = Truncate(IIf(IsDBNull(dataReader("Barcode")), String.Empty, dataReader("Barcode")), 255)
                documentData.Catalog1 = Truncate(IIf(IsDBNull(dataReader("Catalog")), String.Empty, dataReader("Catalog")), 255)
                documentData.Name = Truncate(IIf(IsDBNull(dataReader("GoodName")), String.Empty, dataReader("GoodName")), 255)
                documentData.Measure = Truncate(IIf(IsDBNull(dataReader("GoodMeasure")), String.Empty, dataReader("GoodMeasure")), 255)
                ' A missing ratio defaults to 1 and a missing quantity to 0.
                documentData.ItemRatio = IIf(IsDBNull(dataReader("ItemRatio")), 1, dataReader("ItemRatio"))
                documentData.Quantity = IIf(IsDBNull(dataReader("Quantity")), 0, dataReader("Quantity"))
                ' In the New state, the stored operation price is kept only when
                ' PurchasePriceMatters; otherwise the good's current purchase price is used. In
                ' any other state the stored operation price is always used.
                If Me.m_operState = TOperationState.New Then
                    If Me.operOptions.PurchasePriceMatters Then
                        documentData.PriceIn = IIf(IsDBNull(dataReader("PriceIn")), 0, dataReader("PriceIn"))
                    Else
                        documentData.PriceIn = IIf(IsDBNull(dataReader("PurchasePrice")), 0, dataReader("PurchasePrice"))
                    End If
                Else
                    documentData.PriceIn = IIf(IsDBNull(dataReader("PriceIn")), 0, dataReader("PriceIn"))
                End If
                documentData.PriceOut = IIf(IsDBNull(dataReader("PriceOut")), 0, dataReader("PriceOut"))
                documentData.Discount = IIf(IsDBNull(dataReader("Discount")), 0, dataReader("Discount"))
                documentData.VATValue = IIf(IsDBNull(dataReader("VATValue")), 0, dataReader("VATValue"))
                ' The percent field holds the same fraction as VATValue, for example 0.2 rather
                ' than 20.
                documentData.VATPercent = documentData.VATValue
                documentData.VATIn = IIf(IsDBNull(dataReader("VATIn")), 0, dataReader("VATIn"))
                documentData.VATOut = IIf(IsDBNull(dataReader("VATOut")), 0, dataReader("VATOut"))

                ' Every item is set to currency ID 1 at rate 1.0, regardless of the row.
                documentData.CurrencyID = 1
                documentData.Currency = objCurrency.Currency.Currency
                documentData.CurrencyRate = 1.0#

                ' GoodType is read twice: IsFixedPrice is true only when the type equals 1, and
                ' the raw type is kept as well.
                documentData.IsFixedPrice = CInt(IIf(IsDBNull(dataReader("GoodType")), 0, dataReader("GoodType"))) = 1
                documentData.GoodType = IIf(IsDBNull(dataReader("GoodType")), 0, dataReader("GoodType"))
                documentData.FixedPrice = IIf(IsDBNull(dataReader("FixedPrice")), 0, dataReader("FixedPrice"))
                documentData.Note = Truncate(IIf(IsDBNull(dataReader("DocNote")), String.Empty, dataReader("DocNote")), 255)
                ' Lot data is filled only when lots are active; otherwise these fields keep their
                ' OperationData defaults. A null lot name becomes "NA" and a null LotID becomes 1.
                If Me.IsLotsActive Then
                    documentData.LotID = IIf(IsDBNull(dataReader("LotID")), 1, dataReader("LotID"))
                    documentData.Lot = Truncate(IIf(IsDBNull(dataReader("LotName")), "NA", dataReader("LotName")), 255)
                    documentData.SerialNo = Truncate(IIf(IsDBNull(dataReader("SerialNo")), String.Empty, dataReader("SerialNo")), 255)
                    documentData.Location = IIf(IsDBNull(dataReader("Location")), String.Empty, dataReader("Location"))
                    ' Null end and production dates are stored as Date.MinValue.
                    If dataReader("EndDate") Is DBNull.Value Then
                        documentData.EndDate = Date.MinValue
                    Else
                        documentData.EndDate = dataReader("EndDate")
                    End If
                    If dataReader("ProductionDate") Is DBNull.Value Then
                        documentData.ProductionDate = Date.MinValue
                    Else
                        documentData.ProductionDate = dataReader("ProductionDate")
                    End If
                End If

                ' Depending on priceToDiscount, either the purchase or the sale price is passed
                ' through GetOriginalPrice with the row's discount. Any other value leaves both
                ' prices as read.
                Select Case Me.priceToDiscount
                    Case DiscountedPrice.PriceIn
                        documentData.PriceIn = Me.GetOriginalPrice(documentData.PriceIn, documentData.Discount)
                    Case DiscountedPrice.PriceOut
                        documentData.PriceOut = Me.GetOriginalPrice(documentData.PriceOut, documentData.Discount)
                End Select

                goodsList.Add(documentData)
                ' Totals use the stored VAT amounts, which the price conversion above does not
                ' change.
                VATInTotal += documentData.VATIn
                VatOutTotal += documentData.VATOut
            End While

        Catch e As Exception
            Throw e
        Finally
            dataReader.Close()
            dataReader.Dispose()
        End Try

        ' The flag is cleared only when both totals are zero, which also happens when no rows were
        ' read; otherwise it is left unchanged.
        If VATInTotal = 0 AndAlso VatOutTotal = 0 Then
            Me.VATFlag = 0
        End If

        ' Stock is summed per good for the document's object, taken from the header or left from
        ' before when no rows were read.
        commandText = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID=? And ObjectID=?"
        For Each goodData As OperationData In goodsList
            parameters = New Object() {goodData.GoodID, Me.m_objectID}
            Dim storeQty As Object = dbReplication.ExecuteScalar(commandText, parameters)
            ' SUM yields NULL when the good has no store rows, so the quantity becomes 0.
            If IsDBNull(storeQty) Then
                storeQty = 0
            End If
            goodData.StoreQuantity = Val(storeQty)
        Next

        ' Runs even when no rows were read, using whatever partner ID was already set.
        OnPartnerChanged(Me.m_partnerID)
        Return goodsList
    End Function

    ''' <summary>
    ''' Устанавливает цену продажи на основе цены, заданной в ОФП
    ''' </summary>
    ''' <remarks>Для цены "Последняя предложенная" метод обращается к БД</remarks>
    ''' <param name="zeroPriceRows">Массив строк с нулевой ценой Расход. Измененные элементы массива передаются в родительскую область. Структура строк:
    ''' "PriceOut" (Double), "VatOut" (Double), "PartnerID" (Integer), "ObjectID" (Integer), "GoodID" (Integer)</param>
    Protected Sub SetZeroPriceOut(ByRef zeroPriceRows() As DataRow)
        ' An empty array returns before the partner and object fields are touched.
        If zeroPriceRows.Length <= 0 Then Exit Sub

        Dim goodsIdList As New List(Of Integer)
        Dim priceGoodsOut As New DataSet
        Dim row As DataRow
        Dim priceGroupOut As GoodPriceGroup
        Dim defaultPriceGroupOut As Integer
        Dim lockedPriceGroupOut As GoodPriceGroup

        ' All rows are treated as belonging to the first row's partner and object.
        m_partnerID = CInt(zeroPriceRows(0)("PartnerID"))
        m_objectID = CInt(zeroPriceRows(0)("ObjectID"))

        defaultPriceGroupOut = CInt(dbReplication.ExecuteScalar("SELECT PriceGroup FROM partners WHERE ID = ?", m_partnerID))
        lockedPriceGroupOut = m_config.GetLockedObjectPriceGroup(dbReplication, m_objectID)
        priceGroupOut = CType(defaultPriceGroupOut, GoodPriceGroup)

        ' The object's locked group overrides only the partner default PriceOut1. A partner on
        ' PriceOut1 with an object locked to PriceOut3 gets PriceOut3, while a partner on
        ' PriceOut2 keeps PriceOut2.
        If defaultPriceGroupOut = GoodPriceGroup.PriceOut1 AndAlso lockedPriceGroupOut <> GoodPriceGroup.PriceOut1 Then
            priceGroupOut = lockedPriceGroupOut
        End If

        Dim condition As String

        ' Builds an IN list of distinct good IDs. Rows with GoodIDs 5, 7, 5 give "IN (5, 7, ",
        ' which is then trimmed.
        condition = "IN ("

        For Each row In zeroPriceRows
            If Not goodsIdList.Contains(CInt(row("GoodID"))) Then
                goodsIdList.Add(CInt(row("GoodID")))
                condition &= CInt(row("GoodID")) & ", "
            End If
        Next

        ' Drops the trailing ", ", so the example becomes "IN (5, 7)". The array is non-empty
        ' here, so at least one ID is present.
        condition = condition.Substring(0, condition.Length - 2) & ")"

        Select Case CType(priceGroupOut, Telbebex.Common.CommonModule.GoodPriceGroup)
            ' For the last-received group the method returns and leaves all rows unchanged.
            Case CommonModule.GoodPriceGroup.lastReceived
                Exit Sub
            Case CommonModule.GoodPriceGroup.PriceOut1, CommonModule.GoodPriceGroup.PriceOut2, CommonModule.GoodPriceGroup.PriceOut3, _
                CommonModule.GoodPriceGroup.PriceOut4, CommonModule.GoodPriceGroup.PriceOut5, CommonModule.GoodPriceGroup.PriceOut6, _
                CommonModule.GoodPriceGroup.PriceOut7, CommonModule.GoodPriceGroup.PriceOut8, CommonModule.GoodPriceGroup.PriceOut9, _
                CommonModule.GoodPriceGroup.PriceOut10
                ' The price column is the group's numeric value plus one, so a group value of 2
                ' reads PriceOut3.
                priceGoodsOut = dbReplication.ExecuteDataset("SELECT ID AS GoodID, PriceOut" & (CInt(priceGroupOut) + 1).ToString() & " AS PriceOut FROM goods WHERE ID " & condition)
            Case CommonModule.GoodPriceGroup.lastSold
                Dim objGoods As New Nomenclatures.Goods(dbOperations, dbReplication, m_config)
                objGoods.PartnerIDLastPrice = m_partnerID
                ' The last-sale price expression comes from the Goods nomenclature, and the
                ' partner ID is passed as the query parameter.
                priceGoodsOut = dbReplication.ExecuteDataset(String.Format("SELECT goods.ID AS GoodID, {0} AS PriceOut FROM goods WHERE ID " & condition, objGoods.GetLastSalePriceStatement(m_partnerID)), m_partnerID)
            Case CommonModule.GoodPriceGroup.lastOffered
                Dim objGoods As New Nomenclatures.Goods(dbOperations, dbReplication, m_config)
                objGoods.PartnerIDLastPrice = m_partnerID
                priceGoodsOut = dbReplication.ExecuteDataset(String.Format("SELECT goods.ID AS GoodID, {0} AS PriceOut FROM goods WHERE ID " & condition, objGoods.GetLastOfferPriceStatement(m_partnerID)), m_partnerID)
        End Select

        ' Each row gets the price of its own good by taking the first dataset row with a matching
        ' GoodID.
        For Each row In zeroPriceRows
            row("PriceOut") = priceGoodsOut.Tables(0).Select("GoodID = " & row("GoodID").ToString)(0)("PriceOut")
            If Config.VATRegistration Then
                ' When prices include VAT, the VAT is extracted: 120 at 0.2 gives 120 - 120 / 1.2
                ' = 20. Otherwise it is added on top: 100 at 0.2 gives 20. Both cases read each
                ' row's VATVAlue column.
                If Config.VATPrice Then
                    row("VatOut") = CDbl(row("PriceOut")) - (CDbl(row("PriceOut")) / (1 + CDbl(row("VATVAlue"))))
                Else
                    row("VatOut") = CDbl(row("PriceOut")) * CDbl(row("VATVAlue"))
                End If
            Else
                ' Without VAT registration the sale VAT is always zero.
                row("VatOut") = 0
            End If
        Next

    End Sub

#End Region

#End Region

End Class
End Namespace
