' Runs consignment accounting in one of two modes, chosen once in the constructor: supplier
' consignment (ReceiveConsignationAccounting, incoming prices and VAT) or customer consignment
' (outgoing prices and VAT). GetDataForOperation reads a consignment document's rows from the
' database into ConsignationOperationData objects and fills the document header from the first
' row. ValidateQuantity checks each row of UpdateTable against the quantities still held on
' consignment. UpdateStore is overridden to do nothing, and GroupSimilarItems sets each row's
' quantity to its consigned quantity rather than merging rows.
Imports System.Drawing
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports System.Collections.Generic

Namespace Operations
    Public Class ConsignationSale
        Inherits ConsignationBase

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Configuration, ByVal isConsignBySupplier As Boolean)
            ' The mode flag picks the operation type, which ValidateQuantity later checks again to
            ' decide the sign of the quantity.
            m_operType = If(isConsignBySupplier, TOperType.ReceiveConsignationAccounting, TOperType.ConsignationAccounting)
            m_operSign = 0
            operOptions.HasPayment = True
            operOptions.ReadOnlyLots = True
            ' These names the price and VAT columns for calculations: incoming values in supplier
            ' mode, outgoing values otherwise.
            calculationPrice = If(isConsignBySupplier, "PriceIn", "PriceOut")
            calculationVAT = If(isConsignBySupplier, "VatIn", "VatOut")
            Me.IsConsignBySupplier = isConsignBySupplier
            ' Discounts apply to the outgoing price in both modes.
            priceToDiscount = DiscountedPrice.PriceOut
            dbOperations = dbApp
            dbReplication = dbRepl
            m_config = currentConfig
            ' Every mode-dependent field above is set before LoadConfiguration and
            ' InitOperationTables run.
            LoadConfiguration()
            InitOperationTables()
            displayManager = New DisplaysDeviceManager()
        End Sub

        ''' <summary>
        ''' Each mode gets its own serialization file name, so the two modes store their form
        ''' settings separately.
        ''' </summary>
        Friend Overrides Function GetSerializationFileName() As String
            Return If(IsConsignBySupplier, "ConsignationSaleBySupplierForm", "ConsignationSaleForm")
        End Function

        Public Overrides Function GetCaptionText() As String
            ' Edit shows m_docNumber, the accounting number, while View shows m_consignDocNumber,
            ' the consignment document; both are zero-padded to ten digits, so 42 appears as
            ' 0000000042.
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    Return If(Me.IsConsignBySupplier, GetResource("mnuOperReceiveConsignationAccounting.Text"), GetResource("strHelpConsigAcct"))
                Case TOperationState.Edit
                    Return If(Me.IsConsignBySupplier, GetResource("strEditConsigAcctBySupplierCaption"), GetResource("strEditConsigAcctCaption")) & " " & GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate
                Case TOperationState.View
                    Return (If(IsConsignBySupplier, GetResource("mnuOperReceiveConsignationAccounting.Text"), GetResource("strHelpConsigAcct"))) & " " & GetResource("strNo") & Format(m_consignDocNumber, "0000000000") & " / " & ConsignDocDate
                Case Else
                    Return If(Me.IsConsignBySupplier, GetResource("mnuOperReceiveConsignationAccounting.Text"), GetResource("strHelpConsigAcct"))
            End Select
        End Function

        Public Overrides Function GetHelpKeyword() As String
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    Return If(Me.IsConsignBySupplier, GetResource("mnuOperReceiveConsignationAccounting.Text"), GetResource("strConsigAccountingToolbar"))
                Case TOperationState.Edit
                    Return If(Me.IsConsignBySupplier, GetResource("strHelpEditConsigAcctBySupplier"), GetResource("strHelpEditConsigAcct"))
                Case Else
                    Return If(Me.IsConsignBySupplier, GetResource("mnuOperReceiveConsignationAccounting.Text"), GetResource("strConsigAccountingToolbar"))
            End Select
        End Function

        ''' <summary>
        ''' Supplier mode keeps the base class icon, and customer mode loads its own icon from the
        ''' resources.
        ''' </summary>
        Public Overrides Function GetOperationIcon() As Icon
            Return If(Me.IsConsignBySupplier, MyBase.GetOperationIcon(), CType(RM.GetObject("IconConsignationSale", Globalization.CultureInfo.InvariantCulture), Icon))
        End Function

        ''' <summary>
        ''' Stops at the first invalid row: it stores that row's index, the Quantity column and a
        ''' message in m_invalidData, then returns False. An empty UpdateTable returns True.
        ''' </summary>
        Protected Overrides Function ValidateQuantity() As Boolean
            For Each row As DataRow In UpdateTable.Rows
                Dim goodID As Integer = CType(row("ObjectID"), Integer)
                Dim itemID As Integer = CType(row("GoodID"), Integer)
                Dim goodName As String = CType(row("GoodName"), String)
                ' The quantity is rounded to 7 decimals and negated in supplier mode, so 3 becomes
                ' -3 before the check against the consignment document.
                Dim qtty As Double = MIRound(CType(row("Quantity"), Double), 7) * If(m_operType = TOperType.ReceiveConsignationAccounting, -1, 1)
                Dim consigQtty As Double = MIRound(CType(row("ConsigQtty"), Double), 7)
                Dim rowIndex As Integer = CType(row("RowIndex"), Integer)

                Dim isValid As Boolean
                ' With lots active, the lot price, name and ID go to the check as well, so
                ' quantities are checked per lot.
                If IsLotsActive Then
                    Dim lotPrice As Double = CType(row("LotPrice"), Double)
                    Dim lotName As String = CType(row("LotName"), String)
                    Dim lotIdValue As Integer = CType(row("LotID"), Integer)
                    isValid = ValidateConsigQttyFromOperations(m_consignDocNumber, itemID, qtty, lotPrice, lotName, lotIdValue)
                Else
                    isValid = ValidateConsigQttyFromOperations(m_consignDocNumber, itemID, qtty)
                End If

                If Not isValid Then
                    m_invalidData.RowIndex = rowIndex
                    m_invalidData.ColumnName = "Quantity"
                    If IsLotsActive Then
                        ' The lot name comes from OperationTable at RowIndex, not from this row,
                        ' so RowIndex must match a row position in OperationTable.
                        m_invalidData.Message = String.Format(GetResource("strInvalidConsigQuantityLots"), goodName, OperationTable.Rows(rowIndex)("LotName"))
                    Else
                        m_invalidData.Message = String.Format(GetResource("strInvalidConsigQuantity"), goodName)
                    End If
                    Return False
                End If
            Next

            Return True
        End Function

        Protected Overrides Sub UpdateStore()
            ' do nothing
        End Sub

        ''' <summary>
        ''' Runs GetSQLForLoadConsignation with the operation type as an integer and the account
        ''' number as arguments, and turns each result row into one ConsignationOperationData in
        ''' reading order.
        ''' </summary>
        Protected Overrides Function GetDataForOperation(ByVal operType As TOperType, ByVal acct As Integer) As ArrayList
            Dim list As New ArrayList
            Dim operData As ConsignationOperationData
            Dim isHeadSet As Boolean = False
            Dim cmd As String = GetSQLForLoadConsignation()
            Dim args() As Object = {CType(operType, Integer), acct}
            Dim dr As IDataReader = dbOperations.ExecuteReader(cmd, args)
            Dim vatInTotal, vatOutTotal As Double
            Try
            While dr.Read
                ' Only the first row sets the header: consignment number, partner, object,
                ' operator, names and date. m_docNumber takes the requested acct, and
                ' originalObjectID keeps the loaded object ID.
                If Not isHeadSet Then
                    m_consignDocNumber = CType(dr.Item("ConsignDoc"), Integer)
                    ' Null IDs default to 1, null names become empty strings truncated to 255
                    ' characters, and a null date becomes today.
                    PartnerID = CType(IIf(IsDBNull(dr.Item("PartnerID")), 1, dr.Item("PartnerID")), Integer)
                    ObjectID = CType(IIf(IsDBNull(dr.Item("ObjectID")), 1, dr.Item("ObjectID")), Integer)
                    OperatorID = CType(IIf(IsDBNull(dr.Item("OperatorID")), 1, dr.Item("OperatorID")), Integer)
                    originalObjectID = ObjectID
                    m_partnerName = Truncate(CType(IIf(IsDBNull(dr.Item("PartnerCompany")), String.Empty, dr.Item("PartnerCompany")), String), 255)
                    m_objectName = Truncate(CType(IIf(IsDBNull(dr.Item("ObjectName")), String.Empty, dr.Item("ObjectName")), String), 255)
                    m_operatorName = Truncate(CType(IIf(IsDBNull(dr.Item("OperatorName")), String.Empty, dr.Item("OperatorName")), String), 255)
                    m_docDate = CType(IIf(IsDBNull(dr.Item("Date")), Date.Now.Date, dr.Item("Date")), Date)
                    m_docNumber = acct
                    isHeadSet = True
                End If

                operData = New ConsignationOperationData
                operData.GoodID = CType(IIf(IsDBNull(dr.Item("GoodID")), 1, dr.Item("GoodID")), Integer)
                operData.Code = Truncate(CType(IIf(IsDBNull(dr.Item("GoodCode")), String.Empty, dr.Item("GoodCode")), String), 255)
                operData.Barcode1 = Truncate(CType(IIf(IsDBNull(dr.Item("Barcode")), String.Empty, dr.Item("Barcode")), String), 255)
                operData.Catalog1 = Truncate(CType(IIf(IsDBNull(dr.Item("Catalog")), String.Empty, dr.Item("Catalog")), String), 255)
                operData.Name = Truncate(CType(IIf(IsDBNull(dr.Item("GoodName")), String.Empty, dr.Item("GoodName")), String), 255)
                operData.Measure = Truncate(CType(IIf(IsDBNull(dr.Item("GoodMeasure")), String.Empty, dr.Item("GoodMeasure")), String), 255)
                ' A missing item ratio defaults to 1, and missing quantities, prices, discount and
                ' VAT default to 0.
                operData.ItemRatio = CType(IIf(IsDBNull(dr.Item("ItemRatio")), 1, dr.Item("ItemRatio")), Double)
                operData.Quantity = CType(IIf(IsDBNull(dr.Item("Quantity")), 0, dr.Item("Quantity")), Double)
                operData.ConsigQuantity = CType(IIf(IsDBNull(dr.Item("ConsigQtty")), 0, dr.Item("ConsigQtty")), Double)
                operData.PriceIn = CType(IIf(IsDBNull(dr.Item("PriceIn")), 0, dr.Item("PriceIn")), Double)
                operData.PriceOut = CType(IIf(IsDBNull(dr.Item("PriceOut")), 0, dr.Item("PriceOut")), Double)
                operData.Discount = CType(IIf(IsDBNull(dr.Item("Discount")), 0, dr.Item("Discount")), Double)
                operData.VATValue = CType(IIf(IsDBNull(dr.Item("VATValue")), 0, dr.Item("VATValue")), Double)
                operData.VATIn = CType(IIf(IsDBNull(dr.Item("VATIn")), 0, dr.Item("VATIn")), Double)
                operData.VATOut = CType(IIf(IsDBNull(dr.Item("VATOut")), 0, dr.Item("VATOut")), Double)
                operData.CurrencyID = CType(IIf(IsDBNull(dr.Item("CurrencyID")), 1, dr.Item("CurrencyID")), Integer)
                operData.Currency = Truncate(CType(IIf(IsDBNull(dr.Item("Currency")), String.Empty, dr.Item("Currency")), String), 255)
                operData.Note = Truncate(CType(IIf(IsDBNull(dr.Item("DocNote")), String.Empty, dr.Item("DocNote")), String), 255)

                ' Lot columns are read only when lots are active. A null lot name becomes "NA",
                ' and missing end or production dates become Date.MinValue.
                If IsLotsActive Then
                    operData.LotID = CType(IIf(IsDBNull(dr.Item("LotID")), 1, dr.Item("LotID")), Integer)
                    operData.Lot = Truncate(CType(IIf(IsDBNull(dr.Item("LotName")), "NA", dr.Item("LotName")), String), 255)
                    operData.SerialNo = Truncate(CType(IIf(IsDBNull(dr.Item("SerialNo")), String.Empty, dr.Item("SerialNo")), String), 255)
                    operData.Location = CType(IIf(IsDBNull(dr.Item("Location")), String.Empty, dr.Item("Location")), String)
                    If dr.Item("EndDate") Is DBNull.Value Then
                        operData.EndDate = Date.MinValue
                    Else
                        operData.EndDate = CType(dr.Item("EndDate"), Date)
                    End If
                    If dr.Item("ProductionDate") Is DBNull.Value Then
                        operData.ProductionDate = Date.MinValue
                    Else
                        operData.ProductionDate = CType(dr.Item("ProductionDate"), Date)
                    End If
                End If

                list.Add(operData)

                ' The VAT totals are summed across all rows to decide VATFlag after the loop.
                vatInTotal += operData.VATIn
                vatOutTotal += operData.VATOut
            End While

            Finally
            ' The reader is closed even when a conversion inside the loop throws.
            dr.Close()
            End Try
            ' VATFlag is cleared only when both totals are zero, which includes an empty result;
            ' otherwise it keeps its current value.
            If vatInTotal = 0 AndAlso vatOutTotal = 0 Then
                VATFlag = 0
            End If

            ' If the query returns no rows, the list is empty and no header field changes.
            Return list
        End Function

        ''' <summary>
        ''' Each row's Quantity is overwritten with its ConsigQuantity, so a row with 5 units
        ''' consigned ends with quantity 5; the row count stays the same.
        ''' </summary>
        Public Overrides Sub GroupSimilarItems()
            For i As Integer = 0 To OperationTable.Rows.Count - 1
                OperationTable.Rows(i)("Quantity") = OperationTable.Rows(i)("ConsigQuantity")
            Next
        End Sub
    End Class
End Namespace
